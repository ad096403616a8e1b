' Gives the timesheet-viewing form a new layout on top of the controls it inherits from
' frmViewTimesheet. It creates a new title bar, bottom button bars, list views, date pickers and a
' breakdown grid. It undocks, shrinks, covers or hides the inherited step panels, navigation panel
' and instruction label. The new controls form four full-size step panels stacked inside Panel2,
' plus two button rows in Panel1. InitializeTimesheetControls reads the inherited controls
' directly, so they must already exist when it runs. It suspends layout on every container it
' touches, sets properties, fixes the final z-order, then resumes layout and lays the form out
' once.
Namespace WelroDex
Partial Class frmNewLookViewTimesheetCal
    Inherits frmViewTimesheet

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeTimesheetControls()
        ' Resources are looked up by the form's type, so the icon, the tiled list-view backgrounds
        ' and the scrTabs item list below all come from this form's own resource file. GetObject
        ' returns Nothing for a missing key, and CType then passes that Nothing through.
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookViewTimesheetCal))
        ' Five separate style objects are created up front and filled in later in the
        ' ngrdBreakdown section. Each grid style property gets its own instance, so changing one
        ' style at run time does not change the others.
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        ' Every new control is created before any property is set or any Controls.Add call is
        ' made, so the containers further down can take their children in any order without
        ' meeting an unset field.
        Me.ntbViewTimesheet = New WelroDex.NewTitleBar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.nckFlipTimes = New WelroDex.NewCheckBox()
        Me.nbtnPrintSummary = New WelroDex.NewButton()
        Me.npnlDetail = New System.Windows.Forms.Panel()
        Me.nlblCount = New WelroDex.NewLabel()
        Me.nlblCountHeading = New WelroDex.NewLabel()
        Me.nbtnPrint = New WelroDex.NewButton()
        Me.nbtnPrintTimesheet = New WelroDex.NewButton()
        Me.nbtnAwardCompare = New WelroDex.NewButton()
        Me.nbtnNext = New WelroDex.NewButton()
        Me.nbtnSendToTester = New WelroDex.NewButton()
        Me.nbtnPrev = New WelroDex.NewButton()
        Me.nlbClose = New WelroDex.NewButton()
        Me.nchkTickAll = New WelroDex.NewCheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.npnlStep1 = New System.Windows.Forms.Panel()
        Me.noptDateRange = New WelroDex.NewGroupOption()
        Me.ndtpTo = New WelroDex.NewDateTimePicker()
        Me.ndtpFrom = New WelroDex.NewDateTimePicker()
        Me.nlblTo = New WelroDex.NewLabel()
        Me.nlblFrom = New WelroDex.NewLabel()
        Me.noptPayPeriod = New WelroDex.NewGroupOption()
        Me.nlvwWeeks = New WelroDex.NewListView()
        Me.npnlStep3 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pnlBreakdown = New System.Windows.Forms.Panel()
        Me.ngrdBreakdown = New WelroDex.NewDataGridView()
        Me.pnlStrips = New System.Windows.Forms.Panel()
        ' Global anchors the lookup at the root namespace, so the ClientControls reference cannot
        ' be taken as a nested WelroDex namespace.
        Me.scrTabs = New Global.ClientControls.ButtonListPanel()
        Me.npnlStep2 = New System.Windows.Forms.Panel()
        Me.nlvwNames = New WelroDex.NewListView()
        Me.npnlStep0 = New System.Windows.Forms.Panel()
        Me.nlvwStores = New WelroDex.NewListView()
        Me.nlblInstruct = New WelroDex.NewLabel()
        ' The inherited containers are suspended first and resumed near the end, so their moves
        ' and resizes here cause no layout passes midway. If any inherited field were Nothing,
        ' this is where the call would fail.
        Me.pnlNavigate.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        Me.tbc2Weeks.SuspendLayout()
        Me.pnlStep0.SuspendLayout()
        Me.pnlDetail.SuspendLayout()
        Me.optDateRange.SuspendLayout()
        Me.optPayPeriod.SuspendLayout()
        Me.OneWeekTabs.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.npnlDetail.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.npnlStep1.SuspendLayout()
        Me.noptDateRange.SuspendLayout()
        Me.noptPayPeriod.SuspendLayout()
        Me.npnlStep3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlBreakdown.SuspendLayout()
        ' BeginInit batches the grid's property changes until the EndInit near the end; the five
        ' cell styles are assigned inside this window.
        CType(Me.ngrdBreakdown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.npnlStep2.SuspendLayout()
        Me.npnlStep0.SuspendLayout()
        ' The form itself is suspended last. Its matching ResumeLayout comes after every child has
        ' been resumed, and is followed by one PerformLayout for the whole form.
        Me.SuspendLayout()
        '
        'lblInstruct
        '
        Me.lblInstruct.Location = New System.Drawing.Point(297, 123)
        Me.lblInstruct.Size = New System.Drawing.Size(493, 51)
        Me.lblInstruct.Visible = False
        '
        'pnlNavigate
        '
        Me.pnlNavigate.Location = New System.Drawing.Point(13, 427)
        Me.pnlNavigate.Size = New System.Drawing.Size(773, 67)
        Me.pnlNavigate.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(688, 34)
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(607, 34)
        '
        'btnPrev
        '
        Me.btnPrev.Location = New System.Drawing.Point(526, 34)
        '
        'pnlStep1
        '
        Me.pnlStep1.Location = New System.Drawing.Point(34, 200)
        Me.pnlStep1.Size = New System.Drawing.Size(250, 71)
        '
        'pnlStep2
        '
        Me.pnlStep2.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlStep2.Location = New System.Drawing.Point(34, 354)
        Me.pnlStep2.Size = New System.Drawing.Size(247, 70)
        '
        'pnlStep3
        '
        Me.pnlStep3.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlStep3.Location = New System.Drawing.Point(34, 277)
        Me.pnlStep3.Size = New System.Drawing.Size(250, 71)
        '
        '_tbc2Weeks
        '
        Me.tbc2Weeks.Size = New System.Drawing.Size(243, 0)
        '
        'tabWeek1
        '
        Me.tabWeek1.Size = New System.Drawing.Size(235, 0)
        '
        'tabBreakdown
        '
        Me.tabBreakdown.Size = New System.Drawing.Size(235, 0)
        '
        'tabWeek2
        '
        Me.tabWeek2.Size = New System.Drawing.Size(235, -26)
        '
        'tbcHold
        '
        Me.tbcHold.Size = New System.Drawing.Size(52, 29)
        '
        'pnlStep0
        '
        Me.pnlStep0.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlStep0.Location = New System.Drawing.Point(34, 123)
        Me.pnlStep0.Size = New System.Drawing.Size(250, 71)
        Me.pnlStep0.Visible = False
        '
        'btnSendToTester
        '
        Me.btnSendToTester.Location = New System.Drawing.Point(37, 34)
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(406, 34)
        Me.btnPrint.Text = ""
        '
        'btnPrintTimesheet
        '
        Me.btnPrintTimesheet.Location = New System.Drawing.Point(288, 34)
        '
        'btnPrintSummary
        '
        Me.btnPrintSummary.Location = New System.Drawing.Point(167, 34)
        '
        'optDateRange
        '
        Me.optDateRange.Controls.SetChildIndex(Me.dtpFrom, 0)
        Me.optDateRange.Controls.SetChildIndex(Me.Label1, 0)
        Me.optDateRange.Controls.SetChildIndex(Me.dtpTo, 0)
        Me.optDateRange.Controls.SetChildIndex(Me.Label2, 0)
        '
        'optPayPeriod
        '
        Me.optPayPeriod.Controls.SetChildIndex(Me.lvwWeeks, 0)
        '
        'OneWeekTabs
        '
        Me.OneWeekTabs.Size = New System.Drawing.Size(234, 0)
        '
        'tabWeek1Only
        '
        Me.tabWeek1Only.Size = New System.Drawing.Size(226, 0)
        '
        '_TabPage3
        '
        Me.TabPage3.Size = New System.Drawing.Size(226, 0)
        '
        'btnAwardCompare
        '
        Me.btnAwardCompare.Location = New System.Drawing.Point(607, 8)
        '
        'ntbViewTimesheet
        '
        Me.ntbViewTimesheet.BackColor = System.Drawing.Color.White
        ' Each colour channel literal is converted through Byte and then back to Integer, because
        ' FromArgb(red, green, blue) takes Integer arguments.
        Me.ntbViewTimesheet.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.ntbViewTimesheet.ControlBoxImageColor = System.Drawing.Color.DarkGray
        ' The title bar docks to the top. The final SetChildIndex sequence leaves it behind
        ' nlblInstruct in z-order, so it is docked first and takes the topmost strip, and the
        ' label stacks under it.
        Me.ntbViewTimesheet.Dock = System.Windows.Forms.DockStyle.Top
        Me.ntbViewTimesheet.HighlightColor = System.Drawing.Color.DarkGray
        Me.ntbViewTimesheet.HighlightOnClick = True
        ' The icon image is loaded from resources even though IconVisible is set to No, so it
        ' stays available if the icon is turned on later.
        Me.ntbViewTimesheet.Icon = CType(resources.GetObject("ntbViewTimesheet.IconImage"), System.Drawing.Image)
        Me.ntbViewTimesheet.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.ntbViewTimesheet.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        ' The offset of (3, 3) and the width of 794 follow from the form's 3 px padding: 800 - 2 *
        ' 3 = 794.
        Me.ntbViewTimesheet.Location = New System.Drawing.Point(3, 3)
        Me.ntbViewTimesheet.Name = "ntbViewTimesheet"
        Me.ntbViewTimesheet.Resizable = True
        Me.ntbViewTimesheet.RoundedCorners = True
        Me.ntbViewTimesheet.Size = New System.Drawing.Size(794, 66)
        Me.ntbViewTimesheet.TabIndex = 25
        Me.ntbViewTimesheet.Text = "View Timesheet"
        Me.ntbViewTimesheet.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.ntbViewTimesheet.TitleVisible = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        ' Panel1 is the bottom bar. Its children are added front to back, so Panel4 is frontmost,
        ' and as the only docked child it takes the top 45 px of the bar.
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.nbtnAwardCompare)
        Me.Panel1.Controls.Add(Me.nbtnNext)
        Me.Panel1.Controls.Add(Me.nbtnSendToTester)
        Me.Panel1.Controls.Add(Me.nbtnPrev)
        Me.Panel1.Controls.Add(Me.nlbClose)
        ' With a client height of 603 and 3 px padding, docking this 92 px panel to the bottom
        ' places it at y = 603 - 3 - 92 = 508, which matches the Location below.
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 508)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(794, 92)
        Me.Panel1.TabIndex = 27
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.nckFlipTimes)
        Me.Panel4.Controls.Add(Me.nbtnPrintSummary)
        Me.Panel4.Controls.Add(Me.npnlDetail)
        Me.Panel4.Controls.Add(Me.nbtnPrint)
        Me.Panel4.Controls.Add(Me.nbtnPrintTimesheet)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(794, 45)
        Me.Panel4.TabIndex = 42
        '
        'nckFlipTimes
        '
        Me.nckFlipTimes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nckFlipTimes.AutoSize = True
        Me.nckFlipTimes.BackColor = System.Drawing.Color.Transparent
        Me.nckFlipTimes.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckFlipTimes.ForeColor = System.Drawing.Color.Transparent
        Me.nckFlipTimes.Highlight = False
        Me.nckFlipTimes.Location = New System.Drawing.Point(165, 6)
        Me.nckFlipTimes.Name = "nckFlipTimes"
        Me.nckFlipTimes.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckFlipTimes.Size = New System.Drawing.Size(158, 33)
        Me.nckFlipTimes.TabIndex = 35
        Me.nckFlipTimes.Text = ""
        Me.nckFlipTimes.UseVisualStyleBackColor = False
        '
        'nbtnPrintSummary
        '
        Me.nbtnPrintSummary.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnPrintSummary.FlatAppearance.BorderSize = 0
        Me.nbtnPrintSummary.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnPrintSummary.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnPrintSummary.Highlight = True
        Me.nbtnPrintSummary.InvertBorder = False
        Me.nbtnPrintSummary.Location = New System.Drawing.Point(355, 6)
        Me.nbtnPrintSummary.Name = "nbtnPrintSummary"
        Me.nbtnPrintSummary.OverrideButtonColours = False
        Me.nbtnPrintSummary.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnPrintSummary.Size = New System.Drawing.Size(140, 33)
        Me.nbtnPrintSummary.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnPrintSummary.TabIndex = 38
        Me.nbtnPrintSummary.Text = ""
        Me.nbtnPrintSummary.UseVisualStyleBackColor = False
        Me.nbtnPrintSummary.VeryRound = False
        '
        'npnlDetail
        '
        Me.npnlDetail.Controls.Add(Me.nlblCount)
        Me.npnlDetail.Controls.Add(Me.nlblCountHeading)
        Me.npnlDetail.Location = New System.Drawing.Point(6, 1)
        Me.npnlDetail.Name = "npnlDetail"
        Me.npnlDetail.Size = New System.Drawing.Size(115, 41)
        Me.npnlDetail.TabIndex = 39
        '
        'nlblCount
        '
        Me.nlblCount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlblCount.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblCount.Location = New System.Drawing.Point(57, 5)
        Me.nlblCount.Name = "nlblCount"
        Me.nlblCount.Size = New System.Drawing.Size(42, 26)
        Me.nlblCount.TabIndex = 38
        Me.nlblCount.Text = "0"
        '
        'nlblCountHeading
        '
        Me.nlblCountHeading.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlblCountHeading.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblCountHeading.Location = New System.Drawing.Point(3, 5)
        Me.nlblCountHeading.Name = "nlblCountHeading"
        Me.nlblCountHeading.Size = New System.Drawing.Size(73, 25)
        Me.nlblCountHeading.TabIndex = 37
        Me.nlblCountHeading.Text = "No. Selected"
        '
        'nbtnPrint
        '
        Me.nbtnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnPrint.FlatAppearance.BorderSize = 0
        Me.nbtnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnPrint.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnPrint.Highlight = True
        Me.nbtnPrint.InvertBorder = False
        Me.nbtnPrint.Location = New System.Drawing.Point(647, 6)
        Me.nbtnPrint.Name = "nbtnPrint"
        Me.nbtnPrint.OverrideButtonColours = False
        Me.nbtnPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnPrint.Size = New System.Drawing.Size(140, 33)
        Me.nbtnPrint.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnPrint.TabIndex = 33
        Me.nbtnPrint.Text = ""
        Me.nbtnPrint.UseVisualStyleBackColor = False
        Me.nbtnPrint.VeryRound = False
        '
        'nbtnPrintTimesheet
        '
        Me.nbtnPrintTimesheet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnPrintTimesheet.FlatAppearance.BorderSize = 0
        Me.nbtnPrintTimesheet.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnPrintTimesheet.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnPrintTimesheet.Highlight = True
        Me.nbtnPrintTimesheet.InvertBorder = False
        Me.nbtnPrintTimesheet.Location = New System.Drawing.Point(501, 6)
        Me.nbtnPrintTimesheet.Name = "nbtnPrintTimesheet"
        Me.nbtnPrintTimesheet.OverrideButtonColours = False
        Me.nbtnPrintTimesheet.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnPrintTimesheet.Size = New System.Drawing.Size(140, 33)
        Me.nbtnPrintTimesheet.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnPrintTimesheet.TabIndex = 34
        Me.nbtnPrintTimesheet.Text = ""
        Me.nbtnPrintTimesheet.UseVisualStyleBackColor = False
        Me.nbtnPrintTimesheet.VeryRound = False
        '
        'nbtnAwardCompare
        '
        Me.nbtnAwardCompare.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnAwardCompare.FlatAppearance.BorderSize = 0
        Me.nbtnAwardCompare.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnAwardCompare.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnAwardCompare.Highlight = True
        Me.nbtnAwardCompare.InvertBorder = False
        Me.nbtnAwardCompare.Location = New System.Drawing.Point(19, 47)
        Me.nbtnAwardCompare.Name = "nbtnAwardCompare"
        Me.nbtnAwardCompare.OverrideButtonColours = False
        Me.nbtnAwardCompare.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnAwardCompare.Size = New System.Drawing.Size(140, 33)
        Me.nbtnAwardCompare.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnAwardCompare.TabIndex = 41
        Me.nbtnAwardCompare.Text = ""
        Me.nbtnAwardCompare.UseVisualStyleBackColor = False
        Me.nbtnAwardCompare.VeryRound = False
        '
        'nbtnNext
        '
        Me.nbtnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnNext.FlatAppearance.BorderSize = 0
        Me.nbtnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnNext.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnNext.Highlight = False
        Me.nbtnNext.InvertBorder = False
        Me.nbtnNext.Location = New System.Drawing.Point(501, 48)
        Me.nbtnNext.Name = "nbtnNext"
        Me.nbtnNext.OverrideButtonColours = False
        Me.nbtnNext.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnNext.Size = New System.Drawing.Size(140, 33)
        Me.nbtnNext.Style = WelroDex.NewButton.NewButtonStyle.FORWARD
        Me.nbtnNext.TabIndex = 37
        Me.nbtnNext.Text = ""
        Me.nbtnNext.UseVisualStyleBackColor = False
        Me.nbtnNext.VeryRound = False
        '
        'nbtnSendToTester
        '
        Me.nbtnSendToTester.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnSendToTester.FlatAppearance.BorderSize = 0
        Me.nbtnSendToTester.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnSendToTester.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnSendToTester.Highlight = True
        Me.nbtnSendToTester.InvertBorder = False
        Me.nbtnSendToTester.Location = New System.Drawing.Point(165, 47)
        Me.nbtnSendToTester.Name = "nbtnSendToTester"
        Me.nbtnSendToTester.OverrideButtonColours = False
        Me.nbtnSendToTester.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnSendToTester.Size = New System.Drawing.Size(140, 33)
        Me.nbtnSendToTester.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnSendToTester.TabIndex = 40
        Me.nbtnSendToTester.Text = ""
        Me.nbtnSendToTester.UseVisualStyleBackColor = False
        Me.nbtnSendToTester.VeryRound = False
        '
        'nbtnPrev
        '
        Me.nbtnPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnPrev.FlatAppearance.BorderSize = 0
        Me.nbtnPrev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnPrev.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnPrev.Highlight = False
        Me.nbtnPrev.InvertBorder = False
        Me.nbtnPrev.Location = New System.Drawing.Point(355, 48)
        Me.nbtnPrev.Name = "nbtnPrev"
        Me.nbtnPrev.OverrideButtonColours = False
        Me.nbtnPrev.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnPrev.Size = New System.Drawing.Size(140, 33)
        Me.nbtnPrev.Style = WelroDex.NewButton.NewButtonStyle.BACK
        Me.nbtnPrev.TabIndex = 36
        Me.nbtnPrev.Text = ""
        Me.nbtnPrev.UseVisualStyleBackColor = False
        Me.nbtnPrev.VeryRound = False
        '
        'nlbClose
        '
        Me.nlbClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbClose.FlatAppearance.BorderSize = 0
        Me.nlbClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbClose.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbClose.Highlight = True
        Me.nlbClose.InvertBorder = False
        Me.nlbClose.Location = New System.Drawing.Point(647, 48)
        Me.nlbClose.Name = "nlbClose"
        Me.nlbClose.OverrideButtonColours = False
        Me.nlbClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbClose.Size = New System.Drawing.Size(140, 33)
        Me.nlbClose.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbClose.TabIndex = 32
        Me.nlbClose.Text = ""
        Me.nlbClose.UseVisualStyleBackColor = False
        Me.nlbClose.VeryRound = False
        '
        'nchkTickAll
        '
        Me.nchkTickAll.AutoSize = True
        Me.nchkTickAll.BackColor = System.Drawing.Color.Transparent
        Me.nchkTickAll.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkTickAll.ForeColor = System.Drawing.Color.Transparent
        Me.nchkTickAll.Highlight = False
        Me.nchkTickAll.Location = New System.Drawing.Point(8, 95)
        Me.nchkTickAll.Name = "nchkTickAll"
        Me.nchkTickAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkTickAll.Size = New System.Drawing.Size(95, 33)
        Me.nchkTickAll.TabIndex = 36
        Me.nchkTickAll.Text = "Tick all"
        Me.nchkTickAll.UseVisualStyleBackColor = False
        Me.nchkTickAll.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' All four step panels fill Panel2 and share the same 794x372 rectangle. Children are
        ' added front to back, so npnlStep1 (the week or date-range choice) ends up frontmost as
        ' laid out here, followed by npnlStep3, npnlStep2 and npnlStep0.
        Me.Panel2.Controls.Add(Me.npnlStep1)
        Me.Panel2.Controls.Add(Me.npnlStep3)
        Me.Panel2.Controls.Add(Me.npnlStep2)
        Me.Panel2.Controls.Add(Me.npnlStep0)
        Me.Panel2.Location = New System.Drawing.Point(3, 135)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(794, 372)
        Me.Panel2.TabIndex = 28
        '
        'npnlStep1
        '
        Me.npnlStep1.BackColor = System.Drawing.Color.White
        Me.npnlStep1.Controls.Add(Me.noptDateRange)
        Me.npnlStep1.Controls.Add(Me.noptPayPeriod)
        Me.npnlStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.npnlStep1.Location = New System.Drawing.Point(0, 0)
        Me.npnlStep1.Name = "npnlStep1"
        Me.npnlStep1.Size = New System.Drawing.Size(794, 372)
        Me.npnlStep1.TabIndex = 1
        '
        'noptDateRange
        '
        Me.noptDateRange.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.noptDateRange.BackColor = System.Drawing.Color.White
        ' The date-range option starts unchecked, while noptPayPeriod starts checked.
        Me.noptDateRange.Checked = False
        Me.noptDateRange.Controls.Add(Me.ndtpTo)
        Me.noptDateRange.Controls.Add(Me.ndtpFrom)
        Me.noptDateRange.Controls.Add(Me.nlblTo)
        Me.noptDateRange.Controls.Add(Me.nlblFrom)
        Me.noptDateRange.HideContainer = False
        Me.noptDateRange.Location = New System.Drawing.Point(5, 287)
        Me.noptDateRange.Name = "noptDateRange"
        Me.noptDateRange.Size = New System.Drawing.Size(786, 74)
        Me.noptDateRange.TabIndex = 1
        Me.noptDateRange.Text = ""
        '
        'ndtpTo
        '
        Me.ndtpTo.AllowBlank = False
        Me.ndtpTo.AutoSize = True
        Me.ndtpTo.FirstDayOfWeek = 7
        Me.ndtpTo.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.ndtpTo.Location = New System.Drawing.Point(289, 39)
        Me.ndtpTo.MaximumSize = New System.Drawing.Size(145, 33)
        Me.ndtpTo.MinimumSize = New System.Drawing.Size(145, 33)
        Me.ndtpTo.Name = "ndtpTo"
        Me.ndtpTo.SetWidth = 130
        Me.ndtpTo.Size = New System.Drawing.Size(145, 33)
        Me.ndtpTo.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.ndtpTo.TabIndex = 10
        ' Both pickers have TabStop turned off, so Tab skips them even though they are given tab
        ' indexes 9 and 10.
        Me.ndtpTo.TabStop = False
        Me.ndtpTo.UseExtendedDateFormat = False
        '
        'ndtpFrom
        '
        Me.ndtpFrom.AllowBlank = False
        Me.ndtpFrom.AutoSize = True
        Me.ndtpFrom.FirstDayOfWeek = 7
        Me.ndtpFrom.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.ndtpFrom.Location = New System.Drawing.Point(81, 39)
        Me.ndtpFrom.MaximumSize = New System.Drawing.Size(145, 33)
        Me.ndtpFrom.MinimumSize = New System.Drawing.Size(145, 33)
        Me.ndtpFrom.Name = "ndtpFrom"
        Me.ndtpFrom.SetWidth = 130
        Me.ndtpFrom.Size = New System.Drawing.Size(145, 33)
        Me.ndtpFrom.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.ndtpFrom.TabIndex = 9
        Me.ndtpFrom.TabStop = False
        Me.ndtpFrom.UseExtendedDateFormat = False
        '
        'nlblTo
        '
        Me.nlblTo.AutoSize = True
        Me.nlblTo.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblTo.Location = New System.Drawing.Point(256, 46)
        Me.nlblTo.Name = "nlblTo"
        Me.nlblTo.Size = New System.Drawing.Size(27, 18)
        Me.nlblTo.TabIndex = 8
        Me.nlblTo.Text = "To"
        '
        'nlblFrom
        '
        Me.nlblFrom.AutoSize = True
        Me.nlblFrom.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblFrom.Location = New System.Drawing.Point(27, 46)
        Me.nlblFrom.Name = "nlblFrom"
        Me.nlblFrom.Size = New System.Drawing.Size(48, 18)
        Me.nlblFrom.TabIndex = 6
        Me.nlblFrom.Text = "From"
        '
        'noptPayPeriod
        '
        Me.noptPayPeriod.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.noptPayPeriod.BackColor = System.Drawing.Color.White
        Me.noptPayPeriod.Checked = True
        Me.noptPayPeriod.Controls.Add(Me.nlvwWeeks)
        Me.noptPayPeriod.HideContainer = False
        Me.noptPayPeriod.Location = New System.Drawing.Point(5, -1)
        Me.noptPayPeriod.Name = "noptPayPeriod"
        Me.noptPayPeriod.Size = New System.Drawing.Size(786, 259)
        Me.noptPayPeriod.TabIndex = 0
        Me.noptPayPeriod.Text = ""
        '
        'nlvwWeeks
        '
        Me.nlvwWeeks.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvwWeeks.AutoSizeColumns = True
        Me.nlvwWeeks.BackColor = System.Drawing.Color.White
        Me.nlvwWeeks.BackgroundImage = CType(resources.GetObject("nlvwWeeks.BackgroundImage"), System.Drawing.Image)
        Me.nlvwWeeks.BackgroundImageTiled = True
        Me.nlvwWeeks.BorderColor = Nothing
        Me.nlvwWeeks.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvwWeeks.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvwWeeks.FontPaddingPoints = 8.0!
        Me.nlvwWeeks.ForceLeftAlign = False
        ' HeaderStyle None and HideHeaders are both set, so no column header row shows.
        Me.nlvwWeeks.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlvwWeeks.HideHeaders = True
        Me.nlvwWeeks.HideSelection = False
        Me.nlvwWeeks.Location = New System.Drawing.Point(26, 39)
        ' With MultiSelect off, at most one week row can be selected at a time.
        Me.nlvwWeeks.MultiSelect = False
        Me.nlvwWeeks.Name = "nlvwWeeks"
        Me.nlvwWeeks.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.nlvwWeeks.Size = New System.Drawing.Size(732, 190)
        Me.nlvwWeeks.TabIndex = 5
        Me.nlvwWeeks.TopBorderColor = Nothing
        Me.nlvwWeeks.UseCompatibleStateImageBehavior = False
        Me.nlvwWeeks.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvwWeeks.UseLastCharOfSubItemAsCheckboxStatus = True
        '
        'npnlStep3
        '
        Me.npnlStep3.BackColor = System.Drawing.Color.White
        Me.npnlStep3.Controls.Add(Me.Panel3)
        Me.npnlStep3.Controls.Add(Me.scrTabs)
        Me.npnlStep3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.npnlStep3.Location = New System.Drawing.Point(0, 0)
        Me.npnlStep3.Name = "npnlStep3"
        Me.npnlStep3.Size = New System.Drawing.Size(794, 372)
        Me.npnlStep3.TabIndex = 3
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ' pnlBreakdown and pnlStrips both fill Panel3 and cover the same rectangle. Which one
        ' shows depends only on z-order and visibility, and pnlBreakdown is added first, so it is
        ' in front as laid out here.
        Me.Panel3.Controls.Add(Me.pnlBreakdown)
        Me.Panel3.Controls.Add(Me.pnlStrips)
        Me.Panel3.Location = New System.Drawing.Point(0, 40)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(794, 332)
        Me.Panel3.TabIndex = 1
        '
        'pnlBreakdown
        '
        Me.pnlBreakdown.BackColor = System.Drawing.Color.White
        Me.pnlBreakdown.Controls.Add(Me.ngrdBreakdown)
        Me.pnlBreakdown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBreakdown.Location = New System.Drawing.Point(0, 0)
        Me.pnlBreakdown.Name = "pnlBreakdown"
        Me.pnlBreakdown.Size = New System.Drawing.Size(794, 332)
        Me.pnlBreakdown.TabIndex = 1
        '
        'ngrdBreakdown
        '
        Me.ngrdBreakdown.AllowUserToAddRows = False
        Me.ngrdBreakdown.AllowUserToDeleteRows = False
        Me.ngrdBreakdown.AllowUserToResizeRows = False
        ' The alternating-row style takes precedence over RowsDefaultCellStyle on odd-indexed
        ' rows. It gives those rows the pale blue-grey background, and its unset selection colour
        ' falls back to LightBlue.
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(251, Byte), Integer))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        Me.ngrdBreakdown.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ngrdBreakdown.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrdBreakdown.BackgroundColor = System.Drawing.Color.White
        Me.ngrdBreakdown.BorderStyle = System.Windows.Forms.BorderStyle.None
        ' Only vertical lines are drawn between cells. Rows are told apart by the alternating
        ' background instead of horizontal lines.
        Me.ngrdBreakdown.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.ngrdBreakdown.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        ' Header cells wrap their text, and ColumnHeadersHeightSizeMode AutoSize lets the header
        ' row grow so wrapped headers fit.
        Me.ngrdBreakdown.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.ngrdBreakdown.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        ' DefaultCellStyle is the base every cell inherits from. RowsDefaultCellStyle and the
        ' alternating style then override parts of it per row.
        Me.ngrdBreakdown.DefaultCellStyle = DataGridViewCellStyle3
        ' EditOnEnter puts a cell into edit mode as soon as it gets focus, with no extra click or
        ' key press.
        Me.ngrdBreakdown.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        ' Visual styles on the headers are turned off because, while they are on, the header
        ' BackColor of 231 grey set above would be ignored in favour of the system theme.
        Me.ngrdBreakdown.EnableHeadersVisualStyles = False
        Me.ngrdBreakdown.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrdBreakdown.GridColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer))
        ' The grid starts at y 25 and is 307 px high, so 25 + 307 = 332 fills pnlBreakdown below a
        ' 25 px strip. Anchoring on all sides keeps that strip as the panel resizes.
        Me.ngrdBreakdown.Location = New System.Drawing.Point(0, 25)
        Me.ngrdBreakdown.Name = "ngrdBreakdown"
        Me.ngrdBreakdown.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ngrdBreakdown.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        ' Row headers are hidden, so the row-header style assigned above has no visible effect
        ' unless they are shown again.
        Me.ngrdBreakdown.RowHeadersVisible = False
        Me.ngrdBreakdown.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.LightBlue
        ' RowsDefaultCellStyle sits between DefaultCellStyle and the alternating style in
        ' precedence. It sets even rows to white, with a LightBlue selection.
        Me.ngrdBreakdown.RowsDefaultCellStyle = DataGridViewCellStyle5
        ' RowTemplate height only applies to rows created after this point, so every row added
        ' later is 35 px tall.
        Me.ngrdBreakdown.RowTemplate.Height = 35
        ' Full-row selection highlights whole rows, which the LightBlue selection colours above
        ' depend on.
        Me.ngrdBreakdown.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        ' Error glyphs, tooltips and the editing pencil are all turned off, so a cell or row with
        ' ErrorText set shows nothing extra.
        Me.ngrdBreakdown.ShowCellErrors = False
        Me.ngrdBreakdown.ShowCellToolTips = False
        Me.ngrdBreakdown.ShowEditingIcon = False
        Me.ngrdBreakdown.ShowRowErrors = False
        Me.ngrdBreakdown.Size = New System.Drawing.Size(794, 307)
        Me.ngrdBreakdown.TabIndex = 0
        '
        'pnlStrips
        '
        Me.pnlStrips.AutoScroll = True
        Me.pnlStrips.BackColor = System.Drawing.Color.White
        Me.pnlStrips.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStrips.Location = New System.Drawing.Point(0, 0)
        Me.pnlStrips.Name = "pnlStrips"
        Me.pnlStrips.Size = New System.Drawing.Size(794, 332)
        Me.pnlStrips.TabIndex = 0
        '
        'scrTabs
        '
        Me.scrTabs.AutoSize = False
        Me.scrTabs.BackColor = System.Drawing.Color.White
        Me.scrTabs.SetGapSize(3)
        Me.scrTabs.SetButtonWidthValue(115)
        Me.scrTabs.Dock = System.Windows.Forms.DockStyle.Top
        Me.scrTabs.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.scrTabs.SetSearchText(Nothing)
        ' The item list is deserialized from resources and cast to List(Of String). If the
        ' resource held any other type, the cast would throw here, while the form is being built.
        Me.scrTabs.Items = CType(resources.GetObject("scrTabs.Items"), System.Collections.Generic.List(Of String))
        Me.scrTabs.Location = New System.Drawing.Point(0, 0)
        Me.scrTabs.Margin = New System.Windows.Forms.Padding(4)
        Me.scrTabs.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.scrTabs.MinimumSize = New System.Drawing.Size(375, 40)
        Me.scrTabs.Name = "scrTabs"
        Me.scrTabs.SetFontSize(9.749999!)
        Me.scrTabs.SetButtonWidth(115)
        ' SelectedIndex is set only after Items has been assigned, so index 0 refers to the first
        ' entry loaded from resources.
        Me.scrTabs.SelectedIndex = 0
        Me.scrTabs.Size = New System.Drawing.Size(794, 40)
        Me.scrTabs.TabIndex = 0
        '
        'npnlStep2
        '
        Me.npnlStep2.BackColor = System.Drawing.Color.White
        Me.npnlStep2.Controls.Add(Me.nlvwNames)
        Me.npnlStep2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.npnlStep2.Location = New System.Drawing.Point(0, 0)
        Me.npnlStep2.Name = "npnlStep2"
        Me.npnlStep2.Size = New System.Drawing.Size(794, 372)
        Me.npnlStep2.TabIndex = 2
        '
        'nlvwNames
        '
        Me.nlvwNames.AutoSizeColumns = True
        Me.nlvwNames.BackColor = System.Drawing.Color.White
        Me.nlvwNames.BackgroundImage = CType(resources.GetObject("nlvwNames.BackgroundImage"), System.Drawing.Image)
        Me.nlvwNames.BackgroundImageTiled = True
        Me.nlvwNames.BorderColor = Nothing
        Me.nlvwNames.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        ' Of the three list views, only the names list shows check boxes, so several names can be
        ' ticked even though MultiSelect is off.
        Me.nlvwNames.CheckBoxes = True
        Me.nlvwNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlvwNames.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvwNames.FontPaddingPoints = 8.0!
        Me.nlvwNames.ForceLeftAlign = False
        Me.nlvwNames.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlvwNames.HideHeaders = True
        Me.nlvwNames.HideSelection = False
        Me.nlvwNames.Location = New System.Drawing.Point(0, 0)
        Me.nlvwNames.MultiSelect = False
        Me.nlvwNames.Name = "nlvwNames"
        Me.nlvwNames.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.nlvwNames.Size = New System.Drawing.Size(794, 372)
        Me.nlvwNames.TabIndex = 3
        Me.nlvwNames.TopBorderColor = Nothing
        Me.nlvwNames.UseCompatibleStateImageBehavior = False
        Me.nlvwNames.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvwNames.UseLastCharOfSubItemAsCheckboxStatus = True
        '
        'npnlStep0
        '
        Me.npnlStep0.BackColor = System.Drawing.Color.White
        Me.npnlStep0.Controls.Add(Me.nlvwStores)
        Me.npnlStep0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.npnlStep0.Location = New System.Drawing.Point(0, 0)
        Me.npnlStep0.Name = "npnlStep0"
        Me.npnlStep0.Size = New System.Drawing.Size(794, 372)
        Me.npnlStep0.TabIndex = 0
        '
        'nlvwStores
        '
        Me.nlvwStores.AutoSizeColumns = True
        Me.nlvwStores.BackColor = System.Drawing.Color.White
        Me.nlvwStores.BackgroundImage = CType(resources.GetObject("nlvwStores.BackgroundImage"), System.Drawing.Image)
        Me.nlvwStores.BackgroundImageTiled = True
        Me.nlvwStores.BorderColor = Nothing
        Me.nlvwStores.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvwStores.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlvwStores.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvwStores.FontPaddingPoints = 8.0!
        Me.nlvwStores.ForceLeftAlign = False
        Me.nlvwStores.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlvwStores.HideHeaders = True
        Me.nlvwStores.HideSelection = False
        Me.nlvwStores.Location = New System.Drawing.Point(0, 0)
        Me.nlvwStores.MultiSelect = False
        Me.nlvwStores.Name = "nlvwStores"
        Me.nlvwStores.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.nlvwStores.Size = New System.Drawing.Size(794, 372)
        ' Ascending sorting means items are placed in text order as they are added, whatever order
        ' the code adds them in.
        Me.nlvwStores.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.nlvwStores.TabIndex = 2
        Me.nlvwStores.TopBorderColor = Nothing
        Me.nlvwStores.UseCompatibleStateImageBehavior = False
        Me.nlvwStores.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvwStores.UseLastCharOfSubItemAsCheckboxStatus = True
        '
        'nlblInstruct
        '
        Me.nlblInstruct.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlblInstruct.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblInstruct.Location = New System.Drawing.Point(3, 69)
        Me.nlblInstruct.Name = "nlblInstruct"
        Me.nlblInstruct.Size = New System.Drawing.Size(794, 37)
        Me.nlblInstruct.TabIndex = 29
        Me.nlblInstruct.Text = "Select the week or date range required..."
        '
        'frmNewLookViewTimesheetCal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.White
        ' The client area of 800x603 sits just above the 800x600 minimum. With no border, the
        ' client size and the form size are the same.
        Me.ClientSize = New System.Drawing.Size(800, 603)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.nchkTickAll)
        Me.Controls.Add(Me.nlblInstruct)
        Me.Controls.Add(Me.ntbViewTimesheet)
        Me.Controls.Add(Me.Panel1)
        ' With no border, the form relies on ntbViewTimesheet, whose Resizable is set, for its
        ' title and control-box look.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimizeBox = True
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmNewLookViewTimesheetCal"
        ' The 3 px padding insets every docked child, which is where the x = 3 and width = 794
        ' used throughout come from.
        Me.Padding = New System.Windows.Forms.Padding(3)
        ' Each call to 0 moves that control to the front, so the last call wins. Front to back the
        ' result is Panel2, pnlStep3, nchkTickAll, pnlStep2, pnlStep1, pnlNavigate, nlblInstruct,
        ' ntbViewTimesheet, lblInstruct, pnlStep0, Panel1. Docking works from back to front, so
        ' Panel1 and the title bar claim their edges before nlblInstruct, and Panel2 covers the
        ' inherited step panels.
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.pnlStep0, 0)
        Me.Controls.SetChildIndex(Me.lblInstruct, 0)
        Me.Controls.SetChildIndex(Me.ntbViewTimesheet, 0)
        Me.Controls.SetChildIndex(Me.nlblInstruct, 0)
        Me.Controls.SetChildIndex(Me.pnlNavigate, 0)
        Me.Controls.SetChildIndex(Me.pnlStep1, 0)
        Me.Controls.SetChildIndex(Me.pnlStep2, 0)
        Me.Controls.SetChildIndex(Me.nchkTickAll, 0)
        Me.Controls.SetChildIndex(Me.pnlStep3, 0)
        Me.Controls.SetChildIndex(Me.Panel2, 0)
        ' Each container is resumed with False so no layout runs per container. PerformLayout is
        ' called only for those holding AutoSize children, and the final form-level PerformLayout
        ' lays everything out once.
        Me.pnlNavigate.ResumeLayout(False)
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep3.ResumeLayout(False)
        Me.tbc2Weeks.ResumeLayout(False)
        Me.pnlStep0.ResumeLayout(False)
        Me.pnlDetail.ResumeLayout(False)
        Me.pnlDetail.PerformLayout()
        Me.optDateRange.ResumeLayout(False)
        Me.optDateRange.PerformLayout()
        Me.optPayPeriod.ResumeLayout(False)
        Me.optPayPeriod.PerformLayout()
        Me.OneWeekTabs.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.npnlDetail.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.npnlStep1.ResumeLayout(False)
        Me.noptDateRange.ResumeLayout(False)
        Me.noptDateRange.PerformLayout()
        Me.noptPayPeriod.ResumeLayout(False)
        Me.noptPayPeriod.PerformLayout()
        Me.npnlStep3.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnlBreakdown.ResumeLayout(False)
        ' EndInit closes the grid's batched initialization, so the styles and settings above take
        ' effect together.
        CType(Me.ngrdBreakdown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.npnlStep2.ResumeLayout(False)
        Me.npnlStep0.ResumeLayout(False)
        ' The form resumes last, matching its SuspendLayout, and PerformLayout then applies the
        ' docking, anchoring and z-order set above in one pass.
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace

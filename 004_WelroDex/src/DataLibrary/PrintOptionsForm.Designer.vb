Namespace DataLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintOptionsForm
    Inherits DepartmentPrinting.PrintOptionsForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintOptionsForm))
        Me.nlPanelOverlay = New System.Windows.Forms.Panel()
        Me.nlPnlFilters = New System.Windows.Forms.Panel()
        Me.nlpnlprintnames = New System.Windows.Forms.Panel()
        Me.nlchkPrintNames = New WelroDex.NewCheckBox()
        Me.nlpnldeptPerPage = New System.Windows.Forms.Panel()
        Me.nlchkDepartmentPerPage = New WelroDex.NewCheckBox()
        Me.nlPnlColors = New System.Windows.Forms.Panel()
        Me.nlchkOpt2 = New WelroDex.NewCheckBox()
        Me.nlPnlPayGroup = New System.Windows.Forms.Panel()
        Me.nlchkOpt = New WelroDex.NewCheckBox()
        Me.nlpnlshow = New System.Windows.Forms.Panel()
        Me.nlradPrintHourlyBreakdown = New WelroDex.NewRadioButton()
        Me.nlradPrintShifts = New WelroDex.NewRadioButton()
        Me.nlradstandard = New WelroDex.NewRadioButton()
        Me.nlbtnExport = New WelroDex.NewButton()
        Me.nlbtnPreview = New WelroDex.NewButton()
        Me.nlbtnPrint = New WelroDex.NewButton()
        Me.nlbtnClose = New WelroDex.NewButton()
        Me.nlbtnPageSetup = New WelroDex.NewButton()
        Me.nlpnldepts = New System.Windows.Forms.Panel()
        Me.nlchkDepartmentsList = New WelroDex.NewCheckedListBox()
        Me.nlchkSelectAll = New WelroDex.NewCheckBox()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nltitlebar = New WelroDex.NewTitleBar()
        Me.pnlDepts.SuspendLayout()
        Me.pnlFilters.SuspendLayout()
        Me.pnldeptPerPage.SuspendLayout()
        Me.pnlprintnames.SuspendLayout()
        Me.pnlColors.SuspendLayout()
        Me.pnlpaygroup.SuspendLayout()
        Me.pnlShow.SuspendLayout()
        Me.nlPanelOverlay.SuspendLayout()
        Me.nlPnlFilters.SuspendLayout()
        Me.nlpnlprintnames.SuspendLayout()
        Me.nlpnldeptPerPage.SuspendLayout()
        Me.nlPnlColors.SuspendLayout()
        Me.nlPnlPayGroup.SuspendLayout()
        Me.nlpnlshow.SuspendLayout()
        Me.nlpnldepts.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(372, 167)
        '
        'btnPreview
        '
        Me.btnPreview.Location = New System.Drawing.Point(372, 196)
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(605, 484)
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(372, 225)
        '
        'btnPageSetup
        '
        Me.btnPageSetup.Location = New System.Drawing.Point(512, 484)
        '
        'pnlDepts
        '
        Me.pnlDepts.Location = New System.Drawing.Point(12, 158)
        '
        'pnlFilters
        '
        Me.pnlFilters.Location = New System.Drawing.Point(503, 167)
        '
        'nlPanelOverlay
        '
        Me.nlPanelOverlay.BackColor = System.Drawing.Color.White
        Me.nlPanelOverlay.Controls.Add(Me.nlPnlFilters)
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnExport)
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnPreview)
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnPrint)
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnClose)
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnPageSetup)
        Me.nlPanelOverlay.Controls.Add(Me.nlpnldepts)
        Me.nlPanelOverlay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlPanelOverlay.Location = New System.Drawing.Point(3, 99)
        Me.nlPanelOverlay.Name = StringTable.StringTable.GetMessageText(912136)
        Me.nlPanelOverlay.Size = New System.Drawing.Size(689, 408)
        Me.nlPanelOverlay.TabIndex = 40
        '
        'nlPnlFilters
        '
        Me.nlPnlFilters.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlPnlFilters.Controls.Add(Me.nlpnlprintnames)
        Me.nlPnlFilters.Controls.Add(Me.nlpnldeptPerPage)
        Me.nlPnlFilters.Controls.Add(Me.nlPnlColors)
        Me.nlPnlFilters.Controls.Add(Me.nlPnlPayGroup)
        Me.nlPnlFilters.Controls.Add(Me.nlpnlshow)
        Me.nlPnlFilters.Location = New System.Drawing.Point(399, 7)
        Me.nlPnlFilters.Name = StringTable.StringTable.GetMessageText(912168)
        Me.nlPnlFilters.Size = New System.Drawing.Size(267, 331)
        Me.nlPnlFilters.TabIndex = 71
        '
        'nlpnlprintnames
        '
        Me.nlpnlprintnames.Controls.Add(Me.nlchkPrintNames)
        Me.nlpnlprintnames.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpnlprintnames.Location = New System.Drawing.Point(0, 229)
        Me.nlpnlprintnames.Name = StringTable.StringTable.GetMessageText(912196)
        Me.nlpnlprintnames.Size = New System.Drawing.Size(267, 40)
        Me.nlpnlprintnames.TabIndex = 4
        '
        'nlchkPrintNames
        '
        Me.nlchkPrintNames.AutoSize = True
        Me.nlchkPrintNames.BackColor = System.Drawing.Color.Transparent
        Me.nlchkPrintNames.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkPrintNames.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkPrintNames.Highlight = False
        Me.nlchkPrintNames.Location = New System.Drawing.Point(7, 3)
        Me.nlchkPrintNames.Name = StringTable.StringTable.GetMessageText(912230)
        Me.nlchkPrintNames.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkPrintNames.Size = New System.Drawing.Size(180, 33)
        Me.nlchkPrintNames.TabIndex = 2
        Me.nlchkPrintNames.Text = StringTable.StringTable.GetMessageText(224448)
        Me.nlchkPrintNames.UseVisualStyleBackColor = False
        '
        'nlpnldeptPerPage
        '
        Me.nlpnldeptPerPage.Controls.Add(Me.nlchkDepartmentPerPage)
        Me.nlpnldeptPerPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpnldeptPerPage.Location = New System.Drawing.Point(0, 189)
        Me.nlpnldeptPerPage.Name = StringTable.StringTable.GetMessageText(912264)
        Me.nlpnldeptPerPage.Size = New System.Drawing.Size(267, 40)
        Me.nlpnldeptPerPage.TabIndex = 3
        '
        'nlchkDepartmentPerPage
        '
        Me.nlchkDepartmentPerPage.AutoSize = True
        Me.nlchkDepartmentPerPage.BackColor = System.Drawing.Color.Transparent
        Me.nlchkDepartmentPerPage.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkDepartmentPerPage.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkDepartmentPerPage.Highlight = False
        Me.nlchkDepartmentPerPage.Location = New System.Drawing.Point(7, 3)
        Me.nlchkDepartmentPerPage.Name = StringTable.StringTable.GetMessageText(912300)
        Me.nlchkDepartmentPerPage.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkDepartmentPerPage.Size = New System.Drawing.Size(233, 33)
        Me.nlchkDepartmentPerPage.TabIndex = 2
        Me.nlchkDepartmentPerPage.Text = StringTable.StringTable.GetMessageText(224532)
        Me.nlchkDepartmentPerPage.UseVisualStyleBackColor = False
        '
        'nlPnlColors
        '
        Me.nlPnlColors.Controls.Add(Me.nlchkOpt2)
        Me.nlPnlColors.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlPnlColors.Location = New System.Drawing.Point(0, 149)
        Me.nlPnlColors.Name = StringTable.StringTable.GetMessageText(912348)
        Me.nlPnlColors.Size = New System.Drawing.Size(267, 40)
        Me.nlPnlColors.TabIndex = 2
        '
        'nlchkOpt2
        '
        Me.nlchkOpt2.AutoSize = True
        Me.nlchkOpt2.BackColor = System.Drawing.Color.Transparent
        Me.nlchkOpt2.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkOpt2.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkOpt2.Highlight = False
        Me.nlchkOpt2.Location = New System.Drawing.Point(7, 3)
        Me.nlchkOpt2.Name = StringTable.StringTable.GetMessageText(912374)
        Me.nlchkOpt2.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkOpt2.Size = New System.Drawing.Size(133, 33)
        Me.nlchkOpt2.TabIndex = 2
        Me.nlchkOpt2.Text = StringTable.StringTable.GetMessageText(224204)
        Me.nlchkOpt2.UseVisualStyleBackColor = False
        '
        'nlPnlPayGroup
        '
        Me.nlPnlPayGroup.Controls.Add(Me.nlchkOpt)
        Me.nlPnlPayGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlPnlPayGroup.Location = New System.Drawing.Point(0, 109)
        Me.nlPnlPayGroup.Name = StringTable.StringTable.GetMessageText(912396)
        Me.nlPnlPayGroup.Size = New System.Drawing.Size(267, 40)
        Me.nlPnlPayGroup.TabIndex = 1
        '
        'nlchkOpt
        '
        Me.nlchkOpt.AutoSize = True
        Me.nlchkOpt.BackColor = System.Drawing.Color.Transparent
        Me.nlchkOpt.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkOpt.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkOpt.Highlight = False
        Me.nlchkOpt.Location = New System.Drawing.Point(7, 3)
        Me.nlchkOpt.Name = StringTable.StringTable.GetMessageText(912426)
        Me.nlchkOpt.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkOpt.Size = New System.Drawing.Size(175, 33)
        Me.nlchkOpt.TabIndex = 2
        Me.nlchkOpt.Text = StringTable.StringTable.GetMessageText(224146)
        Me.nlchkOpt.UseVisualStyleBackColor = False
        '
        'nlpnlshow
        '
        Me.nlpnlshow.Controls.Add(Me.nlradPrintHourlyBreakdown)
        Me.nlpnlshow.Controls.Add(Me.nlradPrintShifts)
        Me.nlpnlshow.Controls.Add(Me.nlradstandard)
        Me.nlpnlshow.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpnlshow.Location = New System.Drawing.Point(0, 0)
        Me.nlpnlshow.Name = StringTable.StringTable.GetMessageText(912446)
        Me.nlpnlshow.Size = New System.Drawing.Size(267, 109)
        Me.nlpnlshow.TabIndex = 0
        '
        'nlradPrintHourlyBreakdown
        '
        Me.nlradPrintHourlyBreakdown.AutoSize = True
        Me.nlradPrintHourlyBreakdown.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradPrintHourlyBreakdown.Highlight = False
        Me.nlradPrintHourlyBreakdown.Location = New System.Drawing.Point(7, 73)
        Me.nlradPrintHourlyBreakdown.Name = StringTable.StringTable.GetMessageText(912468)
        Me.nlradPrintHourlyBreakdown.Size = New System.Drawing.Size(214, 33)
        Me.nlradPrintHourlyBreakdown.TabIndex = 2
        Me.nlradPrintHourlyBreakdown.Text = StringTable.StringTable.GetMessageText(224788)
        Me.nlradPrintHourlyBreakdown.UseVisualStyleBackColor = False
        '
        'nlradPrintShifts
        '
        Me.nlradPrintShifts.AutoSize = True
        Me.nlradPrintShifts.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradPrintShifts.Highlight = False
        Me.nlradPrintShifts.Location = New System.Drawing.Point(7, 40)
        Me.nlradPrintShifts.Name = StringTable.StringTable.GetMessageText(912522)
        Me.nlradPrintShifts.Size = New System.Drawing.Size(122, 33)
        Me.nlradPrintShifts.TabIndex = 1
        Me.nlradPrintShifts.Text = StringTable.StringTable.GetMessageText(224868)
        Me.nlradPrintShifts.UseVisualStyleBackColor = False
        '
        'nlradstandard
        '
        Me.nlradstandard.AutoSize = True
        Me.nlradstandard.Checked = True
        Me.nlradstandard.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradstandard.Highlight = False
        Me.nlradstandard.Location = New System.Drawing.Point(7, 5)
        Me.nlradstandard.Name = StringTable.StringTable.GetMessageText(912558)
        Me.nlradstandard.Size = New System.Drawing.Size(108, 33)
        Me.nlradstandard.TabIndex = 0
        Me.nlradstandard.TabStop = True
        Me.nlradstandard.Text = StringTable.StringTable.GetMessageText(146388)
        Me.nlradstandard.UseVisualStyleBackColor = False
        '
        'nlbtnExport
        '
        Me.nlbtnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnExport.FlatAppearance.BorderSize = 0
        Me.nlbtnExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnExport.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnExport.Highlight = False
        Me.nlbtnExport.InvertBorder = False
        Me.nlbtnExport.Location = New System.Drawing.Point(269, 85)
        Me.nlbtnExport.Name = StringTable.StringTable.GetMessageText(541708)
        Me.nlbtnExport.OverrideButtonColours = False
        Me.nlbtnExport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnExport.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnExport.Style = WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nlbtnExport.TabIndex = 70
        Me.nlbtnExport.Text = StringTable.StringTable.GetMessageText(912588)
        Me.nlbtnExport.UseVisualStyleBackColor = False
        Me.nlbtnExport.VeryRound = False
        '
        'nlbtnPreview
        '
        Me.nlbtnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnPreview.FlatAppearance.BorderSize = 0
        Me.nlbtnPreview.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPreview.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPreview.Highlight = False
        Me.nlbtnPreview.InvertBorder = False
        Me.nlbtnPreview.Location = New System.Drawing.Point(269, 46)
        Me.nlbtnPreview.Name = StringTable.StringTable.GetMessageText(635542)
        Me.nlbtnPreview.OverrideButtonColours = False
        Me.nlbtnPreview.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnPreview.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnPreview.Style = WelroDex.NewButton.NewButtonStyle.SEARCH
        Me.nlbtnPreview.TabIndex = 69
        Me.nlbtnPreview.Text = StringTable.StringTable.GetMessageText(224008)
        Me.nlbtnPreview.UseVisualStyleBackColor = False
        Me.nlbtnPreview.VeryRound = False
        '
        'nlbtnPrint
        '
        Me.nlbtnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnPrint.FlatAppearance.BorderSize = 0
        Me.nlbtnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPrint.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPrint.Highlight = False
        Me.nlbtnPrint.InvertBorder = False
        Me.nlbtnPrint.Location = New System.Drawing.Point(269, 7)
        Me.nlbtnPrint.Name = StringTable.StringTable.GetMessageText(541646)
        Me.nlbtnPrint.OverrideButtonColours = False
        Me.nlbtnPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnPrint.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnPrint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nlbtnPrint.TabIndex = 68
        Me.nlbtnPrint.Text = StringTable.StringTable.GetMessageText(223960)
        Me.nlbtnPrint.UseVisualStyleBackColor = False
        Me.nlbtnPrint.VeryRound = False
        '
        'nlbtnClose
        '
        Me.nlbtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnClose.FlatAppearance.BorderSize = 0
        Me.nlbtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnClose.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnClose.Highlight = False
        Me.nlbtnClose.InvertBorder = True
        Me.nlbtnClose.Location = New System.Drawing.Point(571, 365)
        Me.nlbtnClose.Name = StringTable.StringTable.GetMessageText(239980)
        Me.nlbtnClose.OverrideButtonColours = False
        Me.nlbtnClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnClose.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnClose.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlbtnClose.TabIndex = 67
        Me.nlbtnClose.Text = StringTable.StringTable.GetMessageText(221486)
        Me.nlbtnClose.UseVisualStyleBackColor = False
        Me.nlbtnClose.VeryRound = False
        '
        'nlbtnPageSetup
        '
        Me.nlbtnPageSetup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnPageSetup.FlatAppearance.BorderSize = 0
        Me.nlbtnPageSetup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPageSetup.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPageSetup.Highlight = False
        Me.nlbtnPageSetup.InvertBorder = True
        Me.nlbtnPageSetup.Location = New System.Drawing.Point(436, 365)
        Me.nlbtnPageSetup.Name = StringTable.StringTable.GetMessageText(912606)
        Me.nlbtnPageSetup.OverrideButtonColours = False
        Me.nlbtnPageSetup.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnPageSetup.Size = New System.Drawing.Size(129, 33)
        Me.nlbtnPageSetup.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nlbtnPageSetup.TabIndex = 66
        Me.nlbtnPageSetup.Text = StringTable.StringTable.GetMessageText(912638)
        Me.nlbtnPageSetup.UseVisualStyleBackColor = False
        Me.nlbtnPageSetup.VeryRound = False
        '
        'nlpnldepts
        '
        Me.nlpnldepts.Controls.Add(Me.nlchkDepartmentsList)
        Me.nlpnldepts.Controls.Add(Me.nlchkSelectAll)
        Me.nlpnldepts.Controls.Add(Me.NewLabel1)
        Me.nlpnldepts.Location = New System.Drawing.Point(3, 7)
        Me.nlpnldepts.Name = StringTable.StringTable.GetMessageText(912662)
        Me.nlpnldepts.Size = New System.Drawing.Size(252, 334)
        Me.nlpnldepts.TabIndex = 0
        '
        'nlchkDepartmentsList
        '
        Me.nlchkDepartmentsList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlchkDepartmentsList.BackColor = System.Drawing.Color.White
        Me.nlchkDepartmentsList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlchkDepartmentsList.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkDepartmentsList.FormattingEnabled = True
        Me.nlchkDepartmentsList.Location = New System.Drawing.Point(10, 59)
        Me.nlchkDepartmentsList.Name = StringTable.StringTable.GetMessageText(912686)
        Me.nlchkDepartmentsList.Size = New System.Drawing.Size(229, 248)
        Me.nlchkDepartmentsList.TabIndex = 2
        '
        'nlchkSelectAll
        '
        Me.nlchkSelectAll.AutoSize = True
        Me.nlchkSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.nlchkSelectAll.Checked = True
        Me.nlchkSelectAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkSelectAll.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkSelectAll.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkSelectAll.Highlight = False
        Me.nlchkSelectAll.Location = New System.Drawing.Point(7, 30)
        Me.nlchkSelectAll.Name = StringTable.StringTable.GetMessageText(912730)
        Me.nlchkSelectAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkSelectAll.Size = New System.Drawing.Size(151, 33)
        Me.nlchkSelectAll.TabIndex = 1
        Me.nlchkSelectAll.Text = StringTable.StringTable.GetMessageText(864636)
        Me.nlchkSelectAll.UseVisualStyleBackColor = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(4, 4)
        Me.NewLabel1.Name = StringTable.StringTable.GetMessageText(35434)
        Me.NewLabel1.Size = New System.Drawing.Size(216, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = StringTable.StringTable.GetMessageText(912762)
        '
        'nltitlebar
        '
        Me.nltitlebar.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.nltitlebar.ControlBoxImageColor = System.Drawing.Color.White
        Me.nltitlebar.Dock = System.Windows.Forms.DockStyle.Top
        Me.nltitlebar.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.nltitlebar.HighlightOnClick = True
        Me.nltitlebar.Icon = CType(resources.GetObject(StringTable.StringTable.GetMessageText(912822)), System.Drawing.Image)
        Me.nltitlebar.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.nltitlebar.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.nltitlebar.Location = New System.Drawing.Point(3, 3)
        Me.nltitlebar.Name = StringTable.StringTable.GetMessageText(912856)
        Me.nltitlebar.Resizable = True
        Me.nltitlebar.RoundedCorners = True
        Me.nltitlebar.Size = New System.Drawing.Size(689, 96)
        Me.nltitlebar.TabIndex = 41
        Me.nltitlebar.Text = StringTable.StringTable.GetMessageText(443304)
        Me.nltitlebar.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.nltitlebar.TitleVisible = True
        '
        'PrintOptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(695, 510)
        Me.Controls.Add(Me.nlPanelOverlay)
        Me.Controls.Add(Me.nltitlebar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(695, 510)
        Me.MinimumSize = New System.Drawing.Size(434, 510)
        Me.Name = StringTable.StringTable.GetMessageText(912880)
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Controls.SetChildIndex(Me.pnlDepts, 0)
        Me.Controls.SetChildIndex(Me.btnPageSetup, 0)
        Me.Controls.SetChildIndex(Me.btnExport, 0)
        Me.Controls.SetChildIndex(Me.btnPreview, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.pnlFilters, 0)
        Me.Controls.SetChildIndex(Me.nltitlebar, 0)
        Me.Controls.SetChildIndex(Me.nlPanelOverlay, 0)
        Me.pnlDepts.ResumeLayout(False)
        Me.pnlDepts.PerformLayout()
        Me.pnlFilters.ResumeLayout(False)
        Me.pnldeptPerPage.ResumeLayout(False)
        Me.pnlprintnames.ResumeLayout(False)
        Me.pnlColors.ResumeLayout(False)
        Me.pnlpaygroup.ResumeLayout(False)
        Me.pnlShow.ResumeLayout(False)
        Me.pnlShow.PerformLayout()
        Me.nlPanelOverlay.ResumeLayout(False)
        Me.nlPnlFilters.ResumeLayout(False)
        Me.nlpnlprintnames.ResumeLayout(False)
        Me.nlpnlprintnames.PerformLayout()
        Me.nlpnldeptPerPage.ResumeLayout(False)
        Me.nlpnldeptPerPage.PerformLayout()
        Me.nlPnlColors.ResumeLayout(False)
        Me.nlPnlColors.PerformLayout()
        Me.nlPnlPayGroup.ResumeLayout(False)
        Me.nlPnlPayGroup.PerformLayout()
        Me.nlpnlshow.ResumeLayout(False)
        Me.nlpnlshow.PerformLayout()
        Me.nlpnldepts.ResumeLayout(False)
        Me.nlpnldepts.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents nlPanelOverlay As System.Windows.Forms.Panel
    Friend WithEvents nlpnldepts As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlchkDepartmentsList As WelroDex.NewCheckedListBox
    Friend WithEvents nlchkSelectAll As WelroDex.NewCheckBox
    Friend WithEvents nlPnlFilters As System.Windows.Forms.Panel
    Friend WithEvents nlpnlshow As System.Windows.Forms.Panel
    Friend WithEvents nlradPrintHourlyBreakdown As WelroDex.NewRadioButton
    Friend WithEvents nlradPrintShifts As WelroDex.NewRadioButton
    Friend WithEvents nlradstandard As WelroDex.NewRadioButton
    Friend WithEvents nlbtnExport As WelroDex.NewButton
    Friend WithEvents nlbtnPreview As WelroDex.NewButton
    Friend WithEvents nlbtnPrint As WelroDex.NewButton
    Friend WithEvents nlbtnClose As WelroDex.NewButton
    Friend WithEvents nlbtnPageSetup As WelroDex.NewButton
    Friend WithEvents nlpnldeptPerPage As System.Windows.Forms.Panel
    Friend WithEvents nlchkDepartmentPerPage As WelroDex.NewCheckBox
    Friend WithEvents nlPnlColors As System.Windows.Forms.Panel
    Friend WithEvents nlchkOpt2 As WelroDex.NewCheckBox
    Friend WithEvents nlPnlPayGroup As System.Windows.Forms.Panel
    Friend WithEvents nlchkOpt As WelroDex.NewCheckBox
    Friend WithEvents nlpnlprintnames As System.Windows.Forms.Panel
    Friend WithEvents nlchkPrintNames As WelroDex.NewCheckBox
    Friend WithEvents nltitlebar As WelroDex.NewTitleBar
End Class
End Namespace

Namespace WelroDex
Partial Class frmNewLookClockListForRoster
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookClockListForRoster))
        Me.nlpHeader = New System.Windows.Forms.Panel()
        Me.btnRefresh = New NewButton()
        Me.nlBtnZoom = New NewButton()
        Me.nlBtnShrink = New NewButton()
        Me.nbtEditClockTimes = New NewButton()
        Me.nlbTime = New NewLabel()
        Me.nbtPrintWhosHere = New NewButton()
        Me.nlpMain = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pnlClockedIn = New System.Windows.Forms.Panel()
        Me.nlvClockedIn = New NewListView()
        Me.imlClocking = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.NewLabel2 = New NewLabel()
        Me.pnlClockedOut = New System.Windows.Forms.Panel()
        Me.nlvClockedOut = New NewListView()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.NewLabel3 = New NewLabel()
        Me.tmrHousekeep = New System.Windows.Forms.Timer(Me.components)
        Me.tmrProcessFP = New System.Windows.Forms.Timer(Me.components)
        Me.tmrFace = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTime = New System.Windows.Forms.Timer(Me.components)
        Me.pnlDepartments = New System.Windows.Forms.Panel()
        Me.NewLabel1 = New NewLabel()
        Me.cboDepartments = New NewCombo()
        Me.nlpHeader.SuspendLayout()
        Me.nlpMain.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlClockedIn.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlClockedOut.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlDepartments.SuspendLayout()
        Me.SuspendLayout()
        '
        'nlpHeader
        '
        Me.nlpHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(41, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.nlpHeader.Controls.Add(Me.btnRefresh)
        Me.nlpHeader.Controls.Add(Me.nlBtnZoom)
        Me.nlpHeader.Controls.Add(Me.nlBtnShrink)
        Me.nlpHeader.Controls.Add(Me.nbtEditClockTimes)
        Me.nlpHeader.Controls.Add(Me.nlbTime)
        Me.nlpHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpHeader.Location = New System.Drawing.Point(0, 0)
        Me.nlpHeader.Name = "nlpHeader"
        Me.nlpHeader.Size = New System.Drawing.Size(1047, 89)
        Me.nlpHeader.TabIndex = 148
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.FlatAppearance.BorderSize = 0
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnRefresh.Highlight = False
        Me.btnRefresh.InvertBorder = False
        Me.btnRefresh.Location = New System.Drawing.Point(697, 37)
        Me.btnRefresh.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.OverrideButtonColours = False
        Me.btnRefresh.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnRefresh.Size = New System.Drawing.Size(71, 27)
        Me.btnRefresh.Style = NewButton.NewButtonStyle.NORMAL
        Me.btnRefresh.TabIndex = 11
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = False
        Me.btnRefresh.VeryRound = False
        '
        'nlBtnZoom
        '
        Me.nlBtnZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlBtnZoom.FlatAppearance.BorderSize = 0
        Me.nlBtnZoom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlBtnZoom.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Bold)
        Me.nlBtnZoom.Highlight = False
        Me.nlBtnZoom.InvertBorder = False
        Me.nlBtnZoom.Location = New System.Drawing.Point(851, 37)
        Me.nlBtnZoom.Margin = New System.Windows.Forms.Padding(2)
        Me.nlBtnZoom.Name = "nlBtnZoom"
        Me.nlBtnZoom.OverrideButtonColours = False
        Me.nlBtnZoom.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlBtnZoom.Size = New System.Drawing.Size(40, 27)
        Me.nlBtnZoom.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlBtnZoom.TabIndex = 10
        Me.nlBtnZoom.Text = "+"
        Me.nlBtnZoom.UseVisualStyleBackColor = False
        Me.nlBtnZoom.VeryRound = False
        '
        'nlBtnShrink
        '
        Me.nlBtnShrink.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlBtnShrink.FlatAppearance.BorderSize = 0
        Me.nlBtnShrink.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlBtnShrink.Font = New System.Drawing.Font("Arial", 30.0!, System.Drawing.FontStyle.Bold)
        Me.nlBtnShrink.Highlight = False
        Me.nlBtnShrink.InvertBorder = False
        Me.nlBtnShrink.Location = New System.Drawing.Point(787, 37)
        Me.nlBtnShrink.Margin = New System.Windows.Forms.Padding(2)
        Me.nlBtnShrink.Name = "nlBtnShrink"
        Me.nlBtnShrink.OverrideButtonColours = False
        Me.nlBtnShrink.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlBtnShrink.Size = New System.Drawing.Size(40, 27)
        Me.nlBtnShrink.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlBtnShrink.TabIndex = 9
        Me.nlBtnShrink.Text = "-"
        Me.nlBtnShrink.UseVisualStyleBackColor = False
        Me.nlBtnShrink.VeryRound = False
        '
        'nbtEditClockTimes
        '
        Me.nbtEditClockTimes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtEditClockTimes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtEditClockTimes.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtEditClockTimes.Highlight = False
        Me.nbtEditClockTimes.InvertBorder = False
        Me.nbtEditClockTimes.Location = New System.Drawing.Point(896, 37)
        Me.nbtEditClockTimes.Name = "nbtEditClockTimes"
        Me.nbtEditClockTimes.OverrideButtonColours = False
        Me.nbtEditClockTimes.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtEditClockTimes.Size = New System.Drawing.Size(139, 32)
        Me.nbtEditClockTimes.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtEditClockTimes.TabIndex = 5
        Me.nbtEditClockTimes.Text = "Edit Clock Times"
        Me.nbtEditClockTimes.UseVisualStyleBackColor = False
        Me.nbtEditClockTimes.VeryRound = False
        '
        'nlbTime
        '
        Me.nlbTime.AutoSize = True
        Me.nlbTime.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold)
        Me.nlbTime.ForeColor = System.Drawing.Color.White
        Me.nlbTime.Location = New System.Drawing.Point(29, 33)
        Me.nlbTime.Name = "nlbTime"
        Me.nlbTime.Size = New System.Drawing.Size(442, 37)
        Me.nlbTime.TabIndex = 4
        Me.nlbTime.Text = "NewLabel1"
        '
        'nbtPrintWhosHere
        '
        Me.nbtPrintWhosHere.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtPrintWhosHere.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPrintWhosHere.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPrintWhosHere.Highlight = False
        Me.nbtPrintWhosHere.InvertBorder = True
        Me.nbtPrintWhosHere.Location = New System.Drawing.Point(896, 30)
        Me.nbtPrintWhosHere.Name = "nbtPrintWhosHere"
        Me.nbtPrintWhosHere.OverrideButtonColours = False
        Me.nbtPrintWhosHere.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPrintWhosHere.Size = New System.Drawing.Size(139, 32)
        Me.nbtPrintWhosHere.Style = NewButton.NewButtonStyle.PRINT
        Me.nbtPrintWhosHere.TabIndex = 3
        Me.nbtPrintWhosHere.Text = "Print Who's Here?"
        Me.nbtPrintWhosHere.UseVisualStyleBackColor = False
        Me.nbtPrintWhosHere.VeryRound = False
        Me.nbtPrintWhosHere.Visible = False
        '
        'nlpMain
        '
        Me.nlpMain.BackColor = System.Drawing.Color.White
        Me.nlpMain.Controls.Add(Me.SplitContainer1)
        Me.nlpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpMain.Location = New System.Drawing.Point(0, 165)
        Me.nlpMain.Name = "nlpMain"
        Me.nlpMain.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.nlpMain.Size = New System.Drawing.Size(1047, 466)
        Me.nlpMain.TabIndex = 149
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 10)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlClockedIn)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlClockedOut)
        Me.SplitContainer1.Size = New System.Drawing.Size(1047, 456)
        Me.SplitContainer1.SplitterDistance = 517
        Me.SplitContainer1.SplitterWidth = 10
        Me.SplitContainer1.TabIndex = 7
        '
        'pnlClockedIn
        '
        Me.pnlClockedIn.BackColor = System.Drawing.Color.White
        Me.pnlClockedIn.Controls.Add(Me.nlvClockedIn)
        Me.pnlClockedIn.Controls.Add(Me.Panel3)
        Me.pnlClockedIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlClockedIn.Location = New System.Drawing.Point(0, 0)
        Me.pnlClockedIn.Name = "pnlClockedIn"
        Me.pnlClockedIn.Size = New System.Drawing.Size(517, 456)
        Me.pnlClockedIn.TabIndex = 4
        '
        'nlvClockedIn
        '
        Me.nlvClockedIn.AutoSizeColumns = True
        Me.nlvClockedIn.BackColor = System.Drawing.Color.White
        Me.nlvClockedIn.BackgroundImage = CType(resources.GetObject("nlvClockedIn.BackgroundImage"), System.Drawing.Image)
        Me.nlvClockedIn.BackgroundImageTiled = True
        Me.nlvClockedIn.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvClockedIn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlvClockedIn.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvClockedIn.FontPaddingPoints = 8.0!
        Me.nlvClockedIn.ForceLeftAlign = True
        Me.nlvClockedIn.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlvClockedIn.HideHeaders = True
        Me.nlvClockedIn.HideSelection = False
        Me.nlvClockedIn.Location = New System.Drawing.Point(0, 49)
        Me.nlvClockedIn.MultiSelect = False
        Me.nlvClockedIn.Name = "nlvClockedIn"
        Me.nlvClockedIn.Size = New System.Drawing.Size(517, 407)
        Me.nlvClockedIn.SmallImageList = Me.imlClocking
        Me.nlvClockedIn.TabIndex = 2
        Me.nlvClockedIn.UseCompatibleStateImageBehavior = False
        Me.nlvClockedIn.UseLast2CharsOfSubItemAsImageIndex = True
        Me.nlvClockedIn.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'imlClocking
        '
        Me.imlClocking.ImageStream = CType(resources.GetObject("imlClocking.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlClocking.TransparentColor = System.Drawing.Color.Transparent
        Me.imlClocking.Images.SetKeyName(0, "")
        Me.imlClocking.Images.SetKeyName(1, "")
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(71, Byte), Integer))
        Me.Panel3.Controls.Add(Me.NewLabel2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(517, 49)
        Me.Panel3.TabIndex = 1
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.ForeColor = System.Drawing.Color.White
        Me.NewLabel2.Location = New System.Drawing.Point(14, 13)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(108, 22)
        Me.NewLabel2.TabIndex = 1
        Me.NewLabel2.Text = "NewLabel2"
        '
        'pnlClockedOut
        '
        Me.pnlClockedOut.Controls.Add(Me.nlvClockedOut)
        Me.pnlClockedOut.Controls.Add(Me.Panel4)
        Me.pnlClockedOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlClockedOut.Location = New System.Drawing.Point(0, 0)
        Me.pnlClockedOut.Name = "pnlClockedOut"
        Me.pnlClockedOut.Size = New System.Drawing.Size(520, 456)
        Me.pnlClockedOut.TabIndex = 5
        '
        'nlvClockedOut
        '
        Me.nlvClockedOut.AutoSizeColumns = True
        Me.nlvClockedOut.BackColor = System.Drawing.Color.White
        Me.nlvClockedOut.BackgroundImage = CType(resources.GetObject("nlvClockedOut.BackgroundImage"), System.Drawing.Image)
        Me.nlvClockedOut.BackgroundImageTiled = True
        Me.nlvClockedOut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvClockedOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlvClockedOut.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvClockedOut.FontPaddingPoints = 8.0!
        Me.nlvClockedOut.ForceLeftAlign = True
        Me.nlvClockedOut.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlvClockedOut.HideHeaders = True
        Me.nlvClockedOut.HideSelection = False
        Me.nlvClockedOut.Location = New System.Drawing.Point(0, 49)
        Me.nlvClockedOut.MultiSelect = False
        Me.nlvClockedOut.Name = "nlvClockedOut"
        Me.nlvClockedOut.Size = New System.Drawing.Size(520, 407)
        Me.nlvClockedOut.SmallImageList = Me.imlClocking
        Me.nlvClockedOut.TabIndex = 3
        Me.nlvClockedOut.UseCompatibleStateImageBehavior = False
        Me.nlvClockedOut.UseLast2CharsOfSubItemAsImageIndex = True
        Me.nlvClockedOut.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.LightGray
        Me.Panel4.Controls.Add(Me.NewLabel3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(520, 49)
        Me.Panel4.TabIndex = 2
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.ForeColor = System.Drawing.Color.Black
        Me.NewLabel3.Location = New System.Drawing.Point(14, 13)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(109, 22)
        Me.NewLabel3.TabIndex = 2
        Me.NewLabel3.Text = ""
        '
        'tmrHousekeep
        '
        Me.tmrHousekeep.Interval = 60000
        '
        'tmrProcessFP
        '
        Me.tmrProcessFP.Enabled = True
        Me.tmrProcessFP.Interval = 1000
        '
        'tmrFace
        '
        Me.tmrFace.Enabled = True
        Me.tmrFace.Interval = 40000
        '
        'tmrTime
        '
        Me.tmrTime.Interval = 5000
        '
        'pnlDepartments
        '
        Me.pnlDepartments.BackColor = System.Drawing.Color.FromArgb(CType(CType(25, Byte), Integer), CType(CType(41, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.pnlDepartments.Controls.Add(Me.NewLabel1)
        Me.pnlDepartments.Controls.Add(Me.cboDepartments)
        Me.pnlDepartments.Controls.Add(Me.nbtPrintWhosHere)
        Me.pnlDepartments.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDepartments.Location = New System.Drawing.Point(0, 89)
        Me.pnlDepartments.Name = "pnlDepartments"
        Me.pnlDepartments.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.pnlDepartments.Size = New System.Drawing.Size(1047, 76)
        Me.pnlDepartments.TabIndex = 150
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.ForeColor = System.Drawing.Color.White
        Me.NewLabel1.Location = New System.Drawing.Point(20, 7)
        Me.NewLabel1.Name = "lblRemoteID"
        Me.NewLabel1.Size = New System.Drawing.Size(205, 18)
        Me.NewLabel1.TabIndex = 8
        Me.NewLabel1.Text = "Remote ID"
        '
        'cboDepartments
        '
        Me.cboDepartments.CheckBoxes = True
        Me.cboDepartments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDepartments.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboDepartments.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboDepartments.ForceAtLeastOneCheck = False
        Me.cboDepartments.ForceRounded = False
        Me.cboDepartments.FormattingEnabled = True
        Me.cboDepartments.Highlight = False
        Me.cboDepartments.InvertBorder = False
        Me.cboDepartments.Location = New System.Drawing.Point(18, 32)
        Me.cboDepartments.Name = "cboDepartments"
        Me.cboDepartments.PopupThreshold = 0
        Me.cboDepartments.Size = New System.Drawing.Size(274, 30)
        Me.cboDepartments.Style = NewCombo.NewComboStyle.NORMAL
        Me.cboDepartments.TabIndex = 7
        Me.cboDepartments.Text = "NewCombo1"
        Me.cboDepartments.TextDisplayPrefix = ""
        '
        'frmNewLookClockListForRoster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1047, 631)
        Me.Controls.Add(Me.nlpMain)
        Me.Controls.Add(Me.pnlDepartments)
        Me.Controls.Add(Me.nlpHeader)
        Me.Name = "frmNewLookClockListForRoster"
        Me.Text = ""
        Me.nlpHeader.ResumeLayout(False)
        Me.nlpHeader.PerformLayout()
        Me.nlpMain.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlClockedIn.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlClockedOut.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlDepartments.ResumeLayout(False)
        Me.pnlDepartments.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents nlpHeader As System.Windows.Forms.Panel
    Friend WithEvents btnRefresh As NewButton
    Friend WithEvents nlBtnZoom As NewButton
    Friend WithEvents nlBtnShrink As NewButton
    Friend WithEvents nbtEditClockTimes As NewButton
    Friend WithEvents nlbTime As NewLabel
    Friend WithEvents nbtPrintWhosHere As NewButton
    Friend WithEvents nlpMain As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlClockedIn As System.Windows.Forms.Panel
    Friend WithEvents nlvClockedIn As NewListView
    Friend WithEvents imlClocking As System.Windows.Forms.ImageList
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents pnlClockedOut As System.Windows.Forms.Panel
    Friend WithEvents nlvClockedOut As NewListView
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents pnlDepartments As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents cboDepartments As NewCombo
End Class
End Namespace

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookMain))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.toolTips = New System.Windows.Forms.ToolTip(Me._components)
        Me.nfIconMesageCentre = New WelroDex.NewNotifyIcon()
        Me.nnoNotify = New WelroDex.NewNotifyIcon()
        Me.nlbClockTimes = New WelroDex.NewLineButton()
        Me.nnoNotifyAssistance = New WelroDex.NewNotifyIcon()
        Me.nnoOptions = New WelroDex.NewNotifyIcon()
        Me.nnoCalendar = New WelroDex.NewNotifyIcon()
        Me.nlbPayroll = New WelroDex.NewLineButton()
        Me.nlbDashboard = New WelroDex.NewLineButton()
        Me.nlbReports = New WelroDex.NewLineButton()
        Me.nllLogout = New WelroDex.NewLinkLabel()
        Me.nlbLoggedInAs = New WelroDex.NewLabel()
        Me.nlbTitle = New WelroDex.NewLabel()
        Me.cboSite = New WelroDex.NewCombo()
        Me.cboOptions = New WelroDex.NewCombo()
        Me.nlbStaff = New WelroDex.NewLineButton()
        Me.nlbTimesheets = New WelroDex.NewLineButton()
        Me.nlbRosters = New WelroDex.NewLineButton()
        Me.CustomTitleBar1 = New WelroDex.NewTitleBar()
        Me.nlbtnClockTimes = New WelroDex.NewLineButton()
        Me.picRebrand = New System.Windows.Forms.PictureBox()
        Me.ncbDarkMode = New WelroDex.NewCheckBox()
        Me.nckAAAMode = New WelroDex.NewCheckBox()
        CType(Me.picRebrand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(3, 131)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(1176, 594)
        Me.pnlMain.TabIndex = 11
        '
        'nfIconMesageCentre
        '
        Me.nfIconMesageCentre.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nfIconMesageCentre.Count = 0
        Me.nfIconMesageCentre.CountBackColour = System.Drawing.Color.Red
        Me.nfIconMesageCentre.CountForeColour = System.Drawing.Color.White
        Me.nfIconMesageCentre.CountLocationPercentage = New System.Drawing.Point(65, 35)
        Me.nfIconMesageCentre.CountSizePercentage = 45
        Me.nfIconMesageCentre.ForeColor = System.Drawing.Color.White
        Me.nfIconMesageCentre.Image = Global.AppResources.ImageResources.Mail_Black
        Me.nfIconMesageCentre.ImagePadding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.nfIconMesageCentre.Location = New System.Drawing.Point(878, 3)
        Me.nfIconMesageCentre.Name = "nfIconMesageCentre"
        Me.nfIconMesageCentre.Size = New System.Drawing.Size(30, 30)
        Me.nfIconMesageCentre.TabIndex = 24
        Me.toolTips.SetToolTip(Me.nfIconMesageCentre, "Message Centre")
        '
        'nnoNotify
        '
        Me.nnoNotify.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nnoNotify.Count = 0
        Me.nnoNotify.CountBackColour = System.Drawing.Color.Red
        Me.nnoNotify.CountForeColour = System.Drawing.Color.White
        Me.nnoNotify.CountLocationPercentage = New System.Drawing.Point(65, 35)
        Me.nnoNotify.CountSizePercentage = 45
        Me.nnoNotify.ForeColor = System.Drawing.Color.White
        Me.nnoNotify.Image = Global.AppResources.ImageResources.Notification_Black
        Me.nnoNotify.ImagePadding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.nnoNotify.Location = New System.Drawing.Point(954, 3)
        Me.nnoNotify.Name = "nnoNotify"
        Me.nnoNotify.Size = New System.Drawing.Size(30, 30)
        Me.nnoNotify.TabIndex = 21
        Me.toolTips.SetToolTip(Me.nnoNotify, "Notifications")
        '
        'nlbClockTimes
        '
        Me.nlbClockTimes.Animate = True
        Me.nlbClockTimes.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.nlbClockTimes.BarColor = System.Drawing.Color.Transparent
        Me.nlbClockTimes.Font = New System.Drawing.Font("Myriad Pro", 10.0!)
        Me.nlbClockTimes.ForeColor = System.Drawing.Color.White
        Me.nlbClockTimes.HoverBarColor = System.Drawing.Color.White
        Me.nlbClockTimes.HoverFontColor = System.Drawing.Color.White
        Me.nlbClockTimes.LineHeight = 5
        Me.nlbClockTimes.Location = New System.Drawing.Point(610, 25)
        Me.nlbClockTimes.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlbClockTimes.Name = "nlbClockTimes"
        Me.nlbClockTimes.Selected = False
        Me.nlbClockTimes.SelectedBackColor = System.Drawing.Color.Transparent
        Me.nlbClockTimes.SelectedColor = System.Drawing.Color.White
        Me.nlbClockTimes.SelectedHoverColor = System.Drawing.Color.White
        Me.nlbClockTimes.SelectedHoverTextColor = System.Drawing.Color.White
        Me.nlbClockTimes.SelectedTextColor = System.Drawing.Color.White
        Me.nlbClockTimes.Size = New System.Drawing.Size(92, 35)
        Me.nlbClockTimes.TabIndex = 25
        Me.nlbClockTimes.Text = "Clock Times"
        '
        'nnoNotifyAssistance
        '
        Me.nnoNotifyAssistance.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nnoNotifyAssistance.Count = 0
        Me.nnoNotifyAssistance.CountBackColour = System.Drawing.Color.Red
        Me.nnoNotifyAssistance.CountForeColour = System.Drawing.Color.White
        Me.nnoNotifyAssistance.CountLocationPercentage = New System.Drawing.Point(65, 35)
        Me.nnoNotifyAssistance.CountSizePercentage = 45
        Me.nnoNotifyAssistance.ForeColor = System.Drawing.Color.White
        Me.nnoNotifyAssistance.Image = Global.AppResources.ImageResources.Question_Mark_Black
        Me.nnoNotifyAssistance.ImagePadding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.nnoNotifyAssistance.Location = New System.Drawing.Point(1031, 3)
        Me.nnoNotifyAssistance.Name = "nnoNotifyAssistance"
        Me.nnoNotifyAssistance.Size = New System.Drawing.Size(30, 30)
        Me.nnoNotifyAssistance.TabIndex = 23
        Me.nnoNotifyAssistance.Tag = "Assistance"
        '
        'nnoOptions
        '
        Me.nnoOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nnoOptions.Count = 0
        Me.nnoOptions.CountBackColour = System.Drawing.Color.Red
        Me.nnoOptions.CountForeColour = System.Drawing.Color.White
        Me.nnoOptions.CountLocationPercentage = New System.Drawing.Point(35, 35)
        Me.nnoOptions.CountSizePercentage = 45
        Me.nnoOptions.ForeColor = System.Drawing.Color.White
        Me.nnoOptions.Image = Global.AppResources.ImageResources.Cog_Black
        Me.nnoOptions.ImagePadding = New System.Windows.Forms.Padding(5, 5, 0, 0)
        Me.nnoOptions.Location = New System.Drawing.Point(990, 3)
        Me.nnoOptions.Name = "nnoOptions"
        Me.nnoOptions.Size = New System.Drawing.Size(30, 30)
        Me.nnoOptions.TabIndex = 22
        Me.nnoOptions.Tag = "Options"
        '
        'nnoCalendar
        '
        Me.nnoCalendar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nnoCalendar.Count = 0
        Me.nnoCalendar.CountBackColour = System.Drawing.Color.Red
        Me.nnoCalendar.CountForeColour = System.Drawing.Color.White
        Me.nnoCalendar.CountLocationPercentage = New System.Drawing.Point(65, 35)
        Me.nnoCalendar.CountSizePercentage = 45
        Me.nnoCalendar.ForeColor = System.Drawing.Color.White
        Me.nnoCalendar.Image = Global.AppResources.ImageResources.Calendar_Black
        Me.nnoCalendar.ImagePadding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.nnoCalendar.Location = New System.Drawing.Point(918, 3)
        Me.nnoCalendar.Name = "nnoCalendar"
        Me.nnoCalendar.Size = New System.Drawing.Size(30, 30)
        Me.nnoCalendar.TabIndex = 20
        Me.nnoCalendar.Tag = "Calendar"
        '
        'nlbPayroll
        '
        Me.nlbPayroll.Animate = True
        Me.nlbPayroll.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.nlbPayroll.BarColor = System.Drawing.Color.Transparent
        Me.nlbPayroll.Font = New System.Drawing.Font("Myriad Pro", 10.0!)
        Me.nlbPayroll.ForeColor = System.Drawing.Color.White
        Me.nlbPayroll.HoverBarColor = System.Drawing.Color.White
        Me.nlbPayroll.HoverFontColor = System.Drawing.Color.White
        Me.nlbPayroll.LineHeight = 5
        Me.nlbPayroll.Location = New System.Drawing.Point(310, 25)
        Me.nlbPayroll.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlbPayroll.Name = "nlbPayroll"
        Me.nlbPayroll.Selected = False
        Me.nlbPayroll.SelectedBackColor = System.Drawing.Color.Transparent
        Me.nlbPayroll.SelectedColor = System.Drawing.Color.White
        Me.nlbPayroll.SelectedHoverColor = System.Drawing.Color.White
        Me.nlbPayroll.SelectedHoverTextColor = System.Drawing.Color.White
        Me.nlbPayroll.SelectedTextColor = System.Drawing.Color.White
        Me.nlbPayroll.Size = New System.Drawing.Size(92, 35)
        Me.nlbPayroll.TabIndex = 19
        Me.nlbPayroll.Text = "Payroll"
        '
        'nlbDashboard
        '
        Me.nlbDashboard.Animate = True
        Me.nlbDashboard.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.nlbDashboard.BarColor = System.Drawing.Color.Transparent
        Me.nlbDashboard.Font = New System.Drawing.Font("Myriad Pro", 10.0!)
        Me.nlbDashboard.ForeColor = System.Drawing.Color.White
        Me.nlbDashboard.HoverBarColor = System.Drawing.Color.White
        Me.nlbDashboard.HoverFontColor = System.Drawing.Color.White
        Me.nlbDashboard.LineHeight = 5
        Me.nlbDashboard.Location = New System.Drawing.Point(210, 25)
        Me.nlbDashboard.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlbDashboard.Name = "nlbDashboard"
        Me.nlbDashboard.Selected = False
        Me.nlbDashboard.SelectedBackColor = System.Drawing.Color.Transparent
        Me.nlbDashboard.SelectedColor = System.Drawing.Color.White
        Me.nlbDashboard.SelectedHoverColor = System.Drawing.Color.White
        Me.nlbDashboard.SelectedHoverTextColor = System.Drawing.Color.White
        Me.nlbDashboard.SelectedTextColor = System.Drawing.Color.White
        Me.nlbDashboard.Size = New System.Drawing.Size(92, 35)
        Me.nlbDashboard.TabIndex = 18
        Me.nlbDashboard.Text = "Dashboard"
        '
        'nlbReports
        '
        Me.nlbReports.Animate = True
        Me.nlbReports.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.nlbReports.BarColor = System.Drawing.Color.Transparent
        Me.nlbReports.Font = New System.Drawing.Font("Myriad Pro", 10.0!)
        Me.nlbReports.ForeColor = System.Drawing.Color.White
        Me.nlbReports.HoverBarColor = System.Drawing.Color.White
        Me.nlbReports.HoverFontColor = System.Drawing.Color.White
        Me.nlbReports.LineHeight = 5
        Me.nlbReports.Location = New System.Drawing.Point(710, 25)
        Me.nlbReports.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlbReports.Name = "nlbReports"
        Me.nlbReports.Selected = False
        Me.nlbReports.SelectedBackColor = System.Drawing.Color.Transparent
        Me.nlbReports.SelectedColor = System.Drawing.Color.White
        Me.nlbReports.SelectedHoverColor = System.Drawing.Color.White
        Me.nlbReports.SelectedHoverTextColor = System.Drawing.Color.White
        Me.nlbReports.SelectedTextColor = System.Drawing.Color.White
        Me.nlbReports.Size = New System.Drawing.Size(92, 35)
        Me.nlbReports.TabIndex = 17
        Me.nlbReports.Text = "Reports"
        '
        'nllLogout
        '
        Me.nllLogout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nllLogout.AutoSize = True
        Me.nllLogout.Font = New System.Drawing.Font("Myriad Pro", 8.249999!)
        Me.nllLogout.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.nllLogout.LinkColor = System.Drawing.Color.White
        Me.nllLogout.Location = New System.Drawing.Point(1125, 45)
        Me.nllLogout.Name = "nllLogout"
        Me.nllLogout.Size = New System.Drawing.Size(51, 15)
        Me.nllLogout.TabIndex = 16
        Me.nllLogout.TabStop = True
        Me.nllLogout.Text = "Sign out"
        '
        'nlbLoggedInAs
        '
        Me.nlbLoggedInAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbLoggedInAs.Font = New System.Drawing.Font("Myriad Pro", 8.249999!)
        Me.nlbLoggedInAs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(143, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.nlbLoggedInAs.Location = New System.Drawing.Point(897, 45)
        Me.nlbLoggedInAs.Name = "nlbLoggedInAs"
        Me.nlbLoggedInAs.Size = New System.Drawing.Size(223, 15)
        Me.nlbLoggedInAs.TabIndex = 15
        Me.nlbLoggedInAs.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nlbTitle
        '
        Me.nlbTitle.AutoSize = True
        Me.nlbTitle.Font = New System.Drawing.Font("Myriad Pro", 15.0!, System.Drawing.FontStyle.Bold)
        Me.nlbTitle.ForeColor = System.Drawing.Color.White
        Me.nlbTitle.Location = New System.Drawing.Point(17, 101)
        Me.nlbTitle.Name = "nlbTitle"
        Me.nlbTitle.Size = New System.Drawing.Size(493, 27)
        Me.nlbTitle.TabIndex = 14
        Me.nlbTitle.Text = "Rosters"
        Me.nlbTitle.Visible = False
        '
        'cboSite
        '
        Me.cboSite.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSite.CheckBoxes = False
        Me.cboSite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboSite.Font = New System.Drawing.Font("Myriad Pro", 8.249999!, System.Drawing.FontStyle.Bold)
        Me.cboSite.ForceAtLeastOneCheck = False
        Me.cboSite.ForceRounded = False
        Me.cboSite.FormattingEnabled = True
        Me.cboSite.Highlight = True
        Me.cboSite.InvertBorder = True
        Me.cboSite.Location = New System.Drawing.Point(994, 66)
        Me.cboSite.Name = "cboSite"
        Me.cboSite.PopupThreshold = -1
        Me.cboSite.Size = New System.Drawing.Size(182, 28)
        Me.cboSite.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.cboSite.TabIndex = 0
        Me.cboSite.TextDisplayPrefix = ""
        '
        'cboOptions
        '
        Me.cboOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboOptions.CheckBoxes = False
        Me.cboOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboOptions.Font = New System.Drawing.Font("Myriad Pro", 8.249999!, System.Drawing.FontStyle.Bold)
        Me.cboOptions.ForceAtLeastOneCheck = False
        Me.cboOptions.ForceRounded = False
        Me.cboOptions.FormattingEnabled = True
        Me.cboOptions.Highlight = True
        Me.cboOptions.InvertBorder = True
        Me.cboOptions.Location = New System.Drawing.Point(994, 102)
        Me.cboOptions.Name = "cboOptions"
        Me.cboOptions.PopupThreshold = 100
        Me.cboOptions.Size = New System.Drawing.Size(182, 28)
        Me.cboOptions.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.cboOptions.TabIndex = 13
        Me.cboOptions.TextDisplayPrefix = ""
        Me.cboOptions.Visible = False
        '
        'nlbStaff
        '
        Me.nlbStaff.Animate = True
        Me.nlbStaff.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.nlbStaff.BarColor = System.Drawing.Color.Transparent
        Me.nlbStaff.Font = New System.Drawing.Font("Myriad Pro", 10.0!)
        Me.nlbStaff.ForeColor = System.Drawing.Color.White
        Me.nlbStaff.HoverBarColor = System.Drawing.Color.White
        Me.nlbStaff.HoverFontColor = System.Drawing.Color.White
        Me.nlbStaff.LineHeight = 5
        Me.nlbStaff.Location = New System.Drawing.Point(510, 25)
        Me.nlbStaff.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlbStaff.Name = "nlbStaff"
        Me.nlbStaff.Selected = False
        Me.nlbStaff.SelectedBackColor = System.Drawing.Color.Transparent
        Me.nlbStaff.SelectedColor = System.Drawing.Color.White
        Me.nlbStaff.SelectedHoverColor = System.Drawing.Color.White
        Me.nlbStaff.SelectedHoverTextColor = System.Drawing.Color.White
        Me.nlbStaff.SelectedTextColor = System.Drawing.Color.White
        Me.nlbStaff.Size = New System.Drawing.Size(92, 35)
        Me.nlbStaff.TabIndex = 3
        Me.nlbStaff.Text = "Staff"
        '
        'nlbTimesheets
        '
        Me.nlbTimesheets.Animate = True
        Me.nlbTimesheets.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.nlbTimesheets.BarColor = System.Drawing.Color.Transparent
        Me.nlbTimesheets.Font = New System.Drawing.Font("Myriad Pro", 10.0!)
        Me.nlbTimesheets.ForeColor = System.Drawing.Color.White
        Me.nlbTimesheets.HoverBarColor = System.Drawing.Color.White
        Me.nlbTimesheets.HoverFontColor = System.Drawing.Color.White
        Me.nlbTimesheets.LineHeight = 5
        Me.nlbTimesheets.Location = New System.Drawing.Point(410, 25)
        Me.nlbTimesheets.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlbTimesheets.Name = "nlbTimesheets"
        Me.nlbTimesheets.Selected = False
        Me.nlbTimesheets.SelectedBackColor = System.Drawing.Color.Transparent
        Me.nlbTimesheets.SelectedColor = System.Drawing.Color.White
        Me.nlbTimesheets.SelectedHoverColor = System.Drawing.Color.White
        Me.nlbTimesheets.SelectedHoverTextColor = System.Drawing.Color.White
        Me.nlbTimesheets.SelectedTextColor = System.Drawing.Color.White
        Me.nlbTimesheets.Size = New System.Drawing.Size(92, 35)
        Me.nlbTimesheets.TabIndex = 2
        Me.nlbTimesheets.Text = "Timesheets"
        '
        'nlbRosters
        '
        Me.nlbRosters.Animate = True
        Me.nlbRosters.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.nlbRosters.BarColor = System.Drawing.Color.Transparent
        Me.nlbRosters.Font = New System.Drawing.Font("Myriad Pro", 10.0!)
        Me.nlbRosters.ForeColor = System.Drawing.Color.White
        Me.nlbRosters.HoverBarColor = System.Drawing.Color.White
        Me.nlbRosters.HoverFontColor = System.Drawing.Color.White
        Me.nlbRosters.LineHeight = 5
        Me.nlbRosters.Location = New System.Drawing.Point(310, 25)
        Me.nlbRosters.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlbRosters.Name = "nlbRosters"
        Me.nlbRosters.Selected = False
        Me.nlbRosters.SelectedBackColor = System.Drawing.Color.Transparent
        Me.nlbRosters.SelectedColor = System.Drawing.Color.White
        Me.nlbRosters.SelectedHoverColor = System.Drawing.Color.White
        Me.nlbRosters.SelectedHoverTextColor = System.Drawing.Color.White
        Me.nlbRosters.SelectedTextColor = System.Drawing.Color.White
        Me.nlbRosters.Size = New System.Drawing.Size(92, 35)
        Me.nlbRosters.TabIndex = 0
        Me.nlbRosters.Text = "Rosters"
        '
        'CustomTitleBar1
        '
        Me.CustomTitleBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.CustomTitleBar1.ButtonHoverBackground = System.Drawing.Color.LightBlue
        Me.CustomTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.CustomTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.CustomTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.CustomTitleBar1.HighlightOnClick = True
        Me.CustomTitleBar1.Icon = CType(resources.GetObject("CustomTitleBar1.Image"), System.Drawing.Image)
        Me.CustomTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.CustomTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.CustomTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.CustomTitleBar1.Name = "CustomTitleBar1"
        Me.CustomTitleBar1.Resizable = True
        Me.CustomTitleBar1.RoundedCorners = False
        Me.CustomTitleBar1.Size = New System.Drawing.Size(1176, 128)
        Me.CustomTitleBar1.TabIndex = 5
        Me.CustomTitleBar1.Text = "BridaTo Cloud Roster"
        Me.CustomTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.CustomTitleBar1.TitleVisible = True
        '
        'nlbtnClockTimes
        '
        Me.nlbtnClockTimes.Animate = True
        Me.nlbtnClockTimes.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.nlbtnClockTimes.BarColor = System.Drawing.Color.Transparent
        Me.nlbtnClockTimes.Font = New System.Drawing.Font("Myriad Pro", 10.0!)
        Me.nlbtnClockTimes.ForeColor = System.Drawing.Color.White
        Me.nlbtnClockTimes.HoverBarColor = System.Drawing.Color.White
        Me.nlbtnClockTimes.HoverFontColor = System.Drawing.Color.White
        Me.nlbtnClockTimes.LineHeight = 5
        Me.nlbtnClockTimes.Location = New System.Drawing.Point(610, 25)
        Me.nlbtnClockTimes.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlbtnClockTimes.Name = "nlbtnClockTimes"
        Me.nlbtnClockTimes.Selected = False
        Me.nlbtnClockTimes.SelectedBackColor = System.Drawing.Color.Transparent
        Me.nlbtnClockTimes.SelectedColor = System.Drawing.Color.White
        Me.nlbtnClockTimes.SelectedHoverColor = System.Drawing.Color.White
        Me.nlbtnClockTimes.SelectedHoverTextColor = System.Drawing.Color.White
        Me.nlbtnClockTimes.SelectedTextColor = System.Drawing.Color.White
        Me.nlbtnClockTimes.Size = New System.Drawing.Size(92, 35)
        Me.nlbtnClockTimes.TabIndex = 25
        Me.nlbtnClockTimes.Text = "Clock Times"
        '
        'picRebrand
        '
        Me.picRebrand.BackColor = System.Drawing.Color.Transparent
        Me.picRebrand.Image = CType(resources.GetObject("picRebrand.Image"), System.Drawing.Image)
        Me.picRebrand.Location = New System.Drawing.Point(6, 3)
        Me.picRebrand.Name = "picRebrand"
        Me.picRebrand.Size = New System.Drawing.Size(200, 90)
        Me.picRebrand.TabIndex = 26
        Me.picRebrand.TabStop = False
        '
        'ncbDarkMode
        '
        Me.ncbDarkMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ncbDarkMode.AutoSize = True
        Me.ncbDarkMode.BackColor = System.Drawing.Color.Transparent
        Me.ncbDarkMode.Font = New System.Drawing.Font("Myriad Pro", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncbDarkMode.ForeColor = System.Drawing.Color.Transparent
        Me.ncbDarkMode.Highlight = False
        Me.ncbDarkMode.Location = New System.Drawing.Point(815, 62)
        Me.ncbDarkMode.Name = "ncbDarkMode"
        Me.ncbDarkMode.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.ncbDarkMode.Size = New System.Drawing.Size(122, 33)
        Me.ncbDarkMode.TabIndex = 27
        Me.ncbDarkMode.Text = "LIGHTS ON"
        Me.ncbDarkMode.UseVisualStyleBackColor = False
        '
        'nckAAAMode
        '
        Me.nckAAAMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nckAAAMode.AutoSize = True
        Me.nckAAAMode.BackColor = System.Drawing.Color.Transparent
        Me.nckAAAMode.Font = New System.Drawing.Font("Myriad Pro", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckAAAMode.ForeColor = System.Drawing.Color.Transparent
        Me.nckAAAMode.Highlight = False
        Me.nckAAAMode.Location = New System.Drawing.Point(815, 97)
        Me.nckAAAMode.Name = "nckAAAMode"
        Me.nckAAAMode.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckAAAMode.Size = New System.Drawing.Size(169, 33)
        Me.nckAAAMode.TabIndex = 219
        Me.nckAAAMode.Text = "AAA"
        Me.nckAAAMode.UseVisualStyleBackColor = False
        '
        'frmNewLookMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1182, 728)
        Me.Controls.Add(Me.nckAAAMode)
        Me.Controls.Add(Me.ncbDarkMode)
        Me.Controls.Add(Me.nlbClockTimes)
        Me.Controls.Add(Me.nfIconMesageCentre)
        Me.Controls.Add(Me.nnoNotifyAssistance)
        Me.Controls.Add(Me.nnoOptions)
        Me.Controls.Add(Me.nnoNotify)
        Me.Controls.Add(Me.nnoCalendar)
        Me.Controls.Add(Me.nlbPayroll)
        Me.Controls.Add(Me.nlbDashboard)
        Me.Controls.Add(Me.nlbReports)
        Me.Controls.Add(Me.nllLogout)
        Me.Controls.Add(Me.nlbLoggedInAs)
        Me.Controls.Add(Me.nlbTitle)
        Me.Controls.Add(Me.cboSite)
        Me.Controls.Add(Me.cboOptions)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.nlbStaff)
        Me.Controls.Add(Me.nlbTimesheets)
        Me.Controls.Add(Me.nlbRosters)
        Me.Controls.Add(Me.picRebrand)
        Me.Controls.Add(Me.CustomTitleBar1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(1024, 728)
        Me.Name = "frmNewLookMain"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BridaTo Cloud Roster"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.picRebrand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace

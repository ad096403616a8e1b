' Builds a print-options dialog by hiding the older btn/chk/rad/pnl controls and placing styled
' replacements on a white overlay panel under a custom title bar. The shared helpers below feed
' InitializeComponent with localized strings, colours and title-bar settings. The final
' SetChildIndex calls leave the overlay first and the title bar second in z-order. Because
' WinForms docks from the back of the z-order, the title bar takes the top 96 pixels and the
' overlay fills what is left.
Namespace PayrollPrinting
Partial Friend Class PrintOptionsForm
    Inherits RosterPrinting.RosterPrintForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintOptionsForm))
        Me.nlTitleBar = New WelroDex.NewTitleBar()
        Me.nlPanelOverlay = New System.Windows.Forms.Panel()
        Me.nlbtnPrintByEmployee = New WelroDex.NewButton()
        Me.nlbutScrnPrint = New WelroDex.NewButton()
        Me.nlPnlFilters = New System.Windows.Forms.Panel()
        Me.PaysPanel = New System.Windows.Forms.Panel()
        Me.nlchkOnlyInclude = New WelroDex.NewCheckBox()
        Me.nlradShowTimes = New WelroDex.NewRadioButton()
        Me.nlradShowHours = New WelroDex.NewRadioButton()
        Me.nlpnlhidenames = New System.Windows.Forms.Panel()
        Me.nlchkPrintNames = New WelroDex.NewCheckBox()
        Me.nlpnldeptPerPage = New System.Windows.Forms.Panel()
        Me.nlchkDepartmentPerPage = New WelroDex.NewCheckBox()
        Me.nlPnlColors = New System.Windows.Forms.Panel()
        Me.nlchkPrintColours = New WelroDex.NewCheckBox()
        Me.nlpnlManagement = New System.Windows.Forms.Panel()
        Me.nlradManagement = New WelroDex.NewRadioButton()
        Me.nlpnlCompact = New System.Windows.Forms.Panel()
        Me.nlradCompact = New WelroDex.NewRadioButton()
        Me.StandardPanel = New System.Windows.Forms.Panel()
        Me.nlradstandard = New WelroDex.NewRadioButton()
        Me.nlbtnExport = New WelroDex.NewButton()
        Me.nlbtnPreview = New WelroDex.NewButton()
        Me.nlbtnPrint = New WelroDex.NewButton()
        Me.nlbtnClose = New WelroDex.NewButton()
        Me.nlbtnPageSetup = New WelroDex.NewButton()
        Me.DepartmentsPanel = New System.Windows.Forms.Panel()
        Me.nlchkDepartmentsList = New WelroDex.NewCheckedListBox()
        Me.nlchkSelectAll = New WelroDex.NewCheckBox()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.pnlPays.SuspendLayout()
        Me.pnldepts.SuspendLayout()
        Me.pnlFilters.SuspendLayout()
        Me.pnlstandard.SuspendLayout()
        Me.pnlmanagement.SuspendLayout()
        Me.pnlcompact.SuspendLayout()
        Me.pnlhidenames.SuspendLayout()
        Me.pnlsepdepts.SuspendLayout()
        Me.pnlcolors.SuspendLayout()
        Me.nlPanelOverlay.SuspendLayout()
        Me.nlPnlFilters.SuspendLayout()
        Me.PaysPanel.SuspendLayout()
        Me.nlpnlhidenames.SuspendLayout()
        Me.nlpnldeptPerPage.SuspendLayout()
        Me.nlPnlColors.SuspendLayout()
        Me.nlpnlManagement.SuspendLayout()
        Me.nlpnlCompact.SuspendLayout()
        Me.StandardPanel.SuspendLayout()
        Me.DepartmentsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(459, 6)
        Me.btnPrint.Visible = False
        '
        'btnPreview
        '
        Me.btnPreview.Location = New System.Drawing.Point(459, 36)
        Me.btnPreview.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(758, 518)
        Me.btnClose.Visible = False
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(459, 66)
        Me.btnExport.Visible = False
        '
        'btnPageSetup
        '
        Me.btnPageSetup.Location = New System.Drawing.Point(665, 518)
        Me.btnPageSetup.Visible = False
        '
        'chkPrintColours
        '
        Me.chkPrintColours.Visible = False
        '
        'butScrnPrint
        '
        Me.butScrnPrint.Location = New System.Drawing.Point(459, 96)
        Me.butScrnPrint.Visible = False
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Visible = False
        '
        'Label1
        '
        Me.Label1.Visible = False
        '
        'chkDepartmentsList
        '
        Me.chkDepartmentsList.Visible = False
        '
        'chkOnlyInclude
        '
        Me.chkOnlyInclude.Visible = False
        '
        'radStandard
        '
        Me.radStandard.Visible = False
        '
        'radShowTimes
        '
        Me.radShowTimes.Visible = False
        '
        'radShowHours
        '
        Me.radShowHours.Visible = False
        '
        'pnlFilters
        '
        Me.pnlFilters.Location = New System.Drawing.Point(605, 6)
        Me.pnlFilters.Visible = False
        '
        'pnlstandard
        '
        Me.pnlstandard.Visible = False
        '
        'pnlmanagement
        '
        Me.pnlmanagement.Visible = False
        '
        'pnlcompact
        '
        Me.pnlcompact.Visible = False
        '
        'pnlhidenames
        '
        Me.pnlhidenames.Visible = False
        '
        'pnlsepdepts
        '
        Me.pnlsepdepts.Visible = False
        '
        'pnlcolors
        '
        Me.pnlcolors.Visible = False
        '
        'btnPrintByEmployee
        '
        Me.btnPrintByEmployee.Location = New System.Drawing.Point(459, 127)
        Me.btnPrintByEmployee.Visible = False
        '
        'nlTitleBar
        '
        SetTitleBarButtonHoverColor(Me.nlTitleBar, System.Drawing.Color.FromArgb(63, 63, 65))
        SetTitleBarControlBoxColor(Me.nlTitleBar, GetDarkGrayColor())
        Me.nlTitleBar.Dock = System.Windows.Forms.DockStyle.Top
        SetTitleBarHighlightColor(Me.nlTitleBar, System.Drawing.Color.DarkGray)
        SetTitleBarHighlightOnClick(Me.nlTitleBar, True)
        SetTitleBarIcon(Me.nlTitleBar, CType(resources.GetObject(StringTable.StringTable.GetMessageText(912914)), System.Drawing.Image))
        SetTitleBarIconStyle(Me.nlTitleBar, WelroDex.NewTitleBar.ICON_STYLE.FarLeft)
        Me.nlTitleBar.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.nlTitleBar.Location = New System.Drawing.Point(3, 3)
        Me.nlTitleBar.Name = CStr(GetLocalizedText(221728))
        SetTitleBarResizable(Me.nlTitleBar, False)
        SetTitleBarRoundedCorners(Me.nlTitleBar, True)
        Me.nlTitleBar.Size = New System.Drawing.Size(839, 96)
        Me.nlTitleBar.TabIndex = 63
        SetTitleBarText(Me.nlTitleBar, StringTable.StringTable.GetMessageText(599072))
        SetTitleBarTextStyle(Me.nlTitleBar, WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner)
        SetTitleBarTitleVisible(Me.nlTitleBar, True)
        '
        'nlPanelOverlay
        '
        Me.nlPanelOverlay.BackColor = GetWhiteColor()
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnPrintByEmployee)
        Me.nlPanelOverlay.Controls.Add(Me.nlbutScrnPrint)
        Me.nlPanelOverlay.Controls.Add(Me.nlPnlFilters)
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnExport)
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnPreview)
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnPrint)
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnClose)
        Me.nlPanelOverlay.Controls.Add(Me.nlbtnPageSetup)
        Me.nlPanelOverlay.Controls.Add(Me.DepartmentsPanel)
        Me.nlPanelOverlay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlPanelOverlay.Location = New System.Drawing.Point(3, 99)
        Me.nlPanelOverlay.Name = CStr(GetLocalizedText(912136))
        Me.nlPanelOverlay.Size = New System.Drawing.Size(839, 446)
        Me.nlPanelOverlay.TabIndex = 66
        '
        'nlbtnPrintByEmployee
        '
        Me.nlbtnPrintByEmployee.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnPrintByEmployee.FlatAppearance.BorderSize = 0
        Me.nlbtnPrintByEmployee.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPrintByEmployee.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPrintByEmployee.Highlight = False
        Me.nlbtnPrintByEmployee.InvertBorder = False
        Me.nlbtnPrintByEmployee.Location = New System.Drawing.Point(289, 127)
        Me.nlbtnPrintByEmployee.Name = CStr(GetLocalizedText(912948))
        Me.nlbtnPrintByEmployee.OverrideButtonColours = False
        Me.nlbtnPrintByEmployee.OverrideInactiveTextColour = GetTransparentColor()
        Me.nlbtnPrintByEmployee.Size = New System.Drawing.Size(173, 33)
        Me.nlbtnPrintByEmployee.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nlbtnPrintByEmployee.TabIndex = 73
        Me.nlbtnPrintByEmployee.Text = StringTable.StringTable.GetMessageText(912992)
        Me.nlbtnPrintByEmployee.UseVisualStyleBackColor = False
        Me.nlbtnPrintByEmployee.VeryRound = False
        '
        'nlbutScrnPrint
        '
        Me.nlbutScrnPrint.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbutScrnPrint.FlatAppearance.BorderSize = 0
        Me.nlbutScrnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbutScrnPrint.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbutScrnPrint.Highlight = False
        Me.nlbutScrnPrint.InvertBorder = False
        Me.nlbutScrnPrint.Location = New System.Drawing.Point(289, 166)
        Me.nlbutScrnPrint.Name = CStr(GetLocalizedText(913030))
        Me.nlbutScrnPrint.OverrideButtonColours = False
        Me.nlbutScrnPrint.OverrideInactiveTextColour = GetTransparentColor()
        Me.nlbutScrnPrint.Size = New System.Drawing.Size(173, 33)
        Me.nlbutScrnPrint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nlbutScrnPrint.TabIndex = 72
        Me.nlbutScrnPrint.Text = CStr(GetLocalizedText(913062))
        Me.nlbutScrnPrint.UseVisualStyleBackColor = False
        Me.nlbutScrnPrint.VeryRound = False
        '
        'nlPnlFilters
        '
        Me.nlPnlFilters.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlPnlFilters.Controls.Add(Me.PaysPanel)
        Me.nlPnlFilters.Controls.Add(Me.nlpnlhidenames)
        Me.nlPnlFilters.Controls.Add(Me.nlpnldeptPerPage)
        Me.nlPnlFilters.Controls.Add(Me.nlPnlColors)
        Me.nlPnlFilters.Controls.Add(Me.nlpnlManagement)
        Me.nlPnlFilters.Controls.Add(Me.nlpnlCompact)
        Me.nlPnlFilters.Controls.Add(Me.StandardPanel)
        Me.nlPnlFilters.Location = New System.Drawing.Point(488, 8)
        Me.nlPnlFilters.Name = CStr(GetLocalizedText(912168))
        Me.nlPnlFilters.Size = New System.Drawing.Size(316, 383)
        Me.nlPnlFilters.TabIndex = 71
        '
        'PaysPanel
        '
        Me.PaysPanel.Controls.Add(Me.nlchkOnlyInclude)
        Me.PaysPanel.Controls.Add(Me.nlradShowTimes)
        Me.PaysPanel.Controls.Add(Me.nlradShowHours)
        Me.PaysPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaysPanel.Location = New System.Drawing.Point(0, 243)
        Me.PaysPanel.Name = StringTable.StringTable.GetMessageText(913090)
        Me.PaysPanel.Size = New System.Drawing.Size(316, 127)
        Me.PaysPanel.TabIndex = 5
        '
        'nlchkOnlyInclude
        '
        Me.nlchkOnlyInclude.AutoSize = True
        Me.nlchkOnlyInclude.BackColor = GetTransparentColor()
        Me.nlchkOnlyInclude.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkOnlyInclude.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkOnlyInclude.Highlight = False
        Me.nlchkOnlyInclude.Location = New System.Drawing.Point(7, 84)
        Me.nlchkOnlyInclude.Name = StringTable.StringTable.GetMessageText(913112)
        Me.nlchkOnlyInclude.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkOnlyInclude.Size = New System.Drawing.Size(293, 33)
        Me.nlchkOnlyInclude.TabIndex = 3
        Me.nlchkOnlyInclude.Text = StringTable.StringTable.GetMessageText(516076)
        Me.nlchkOnlyInclude.UseVisualStyleBackColor = False
        '
        'nlradShowTimes
        '
        Me.nlradShowTimes.AutoSize = True
        Me.nlradShowTimes.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradShowTimes.Highlight = False
        Me.nlradShowTimes.Location = New System.Drawing.Point(7, 45)
        Me.nlradShowTimes.Name = StringTable.StringTable.GetMessageText(913148)
        Me.nlradShowTimes.Size = New System.Drawing.Size(128, 33)
        Me.nlradShowTimes.TabIndex = 2
        Me.nlradShowTimes.TabStop = True
        Me.nlradShowTimes.Text = CStr(GetLocalizedText(782770))
        Me.nlradShowTimes.UseVisualStyleBackColor = False
        '
        'nlradShowHours
        '
        Me.nlradShowHours.AutoSize = True
        Me.nlradShowHours.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradShowHours.Highlight = False
        Me.nlradShowHours.Location = New System.Drawing.Point(7, 6)
        Me.nlradShowHours.Name = CStr(GetLocalizedText(913180))
        Me.nlradShowHours.Size = New System.Drawing.Size(128, 33)
        Me.nlradShowHours.TabIndex = 1
        Me.nlradShowHours.TabStop = True
        Me.nlradShowHours.Text = StringTable.StringTable.GetMessageText(782822)
        Me.nlradShowHours.UseVisualStyleBackColor = False
        '
        'nlpnlhidenames
        '
        Me.nlpnlhidenames.Controls.Add(Me.nlchkPrintNames)
        Me.nlpnlhidenames.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpnlhidenames.Location = New System.Drawing.Point(0, 203)
        Me.nlpnlhidenames.Name = StringTable.StringTable.GetMessageText(913212)
        Me.nlpnlhidenames.Size = New System.Drawing.Size(316, 40)
        Me.nlpnlhidenames.TabIndex = 4
        '
        'nlchkPrintNames
        '
        Me.nlchkPrintNames.AutoSize = True
        Me.nlchkPrintNames.BackColor = GetTransparentColor()
        Me.nlchkPrintNames.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkPrintNames.ForeColor = GetTransparentColor()
        Me.nlchkPrintNames.Highlight = False
        Me.nlchkPrintNames.Location = New System.Drawing.Point(7, 3)
        Me.nlchkPrintNames.Name = CStr(GetLocalizedText(912230))
        Me.nlchkPrintNames.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkPrintNames.Size = New System.Drawing.Size(180, 33)
        Me.nlchkPrintNames.TabIndex = 2
        Me.nlchkPrintNames.Text = CStr(GetLocalizedText(224448))
        Me.nlchkPrintNames.UseVisualStyleBackColor = False
        '
        'nlpnldeptPerPage
        '
        Me.nlpnldeptPerPage.Controls.Add(Me.nlchkDepartmentPerPage)
        Me.nlpnldeptPerPage.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpnldeptPerPage.Location = New System.Drawing.Point(0, 163)
        Me.nlpnldeptPerPage.Name = CStr(GetLocalizedText(912264))
        Me.nlpnldeptPerPage.Size = New System.Drawing.Size(316, 40)
        Me.nlpnldeptPerPage.TabIndex = 3
        '
        'nlchkDepartmentPerPage
        '
        Me.nlchkDepartmentPerPage.AutoSize = True
        Me.nlchkDepartmentPerPage.BackColor = GetTransparentColor()
        Me.nlchkDepartmentPerPage.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkDepartmentPerPage.ForeColor = GetTransparentColor()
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
        Me.nlPnlColors.Controls.Add(Me.nlchkPrintColours)
        Me.nlPnlColors.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlPnlColors.Location = New System.Drawing.Point(0, 123)
        Me.nlPnlColors.Name = CStr(GetLocalizedText(912348))
        Me.nlPnlColors.Size = New System.Drawing.Size(316, 40)
        Me.nlPnlColors.TabIndex = 2
        '
        'nlchkPrintColours
        '
        Me.nlchkPrintColours.AutoSize = True
        Me.nlchkPrintColours.BackColor = GetTransparentColor()
        Me.nlchkPrintColours.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkPrintColours.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkPrintColours.Highlight = False
        Me.nlchkPrintColours.Location = New System.Drawing.Point(7, 3)
        Me.nlchkPrintColours.Name = CStr(GetLocalizedText(913244))
        Me.nlchkPrintColours.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkPrintColours.Size = New System.Drawing.Size(133, 33)
        Me.nlchkPrintColours.TabIndex = 2
        Me.nlchkPrintColours.Text = CStr(GetLocalizedText(224204))
        Me.nlchkPrintColours.UseVisualStyleBackColor = False
        '
        'nlpnlManagement
        '
        Me.nlpnlManagement.Controls.Add(Me.nlradManagement)
        Me.nlpnlManagement.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpnlManagement.Location = New System.Drawing.Point(0, 82)
        Me.nlpnlManagement.Name = CStr(GetLocalizedText(913282))
        Me.nlpnlManagement.Size = New System.Drawing.Size(316, 41)
        Me.nlpnlManagement.TabIndex = 8
        '
        'nlradManagement
        '
        Me.nlradManagement.AutoSize = True
        Me.nlradManagement.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradManagement.Highlight = False
        Me.nlradManagement.Location = New System.Drawing.Point(8, 3)
        Me.nlradManagement.Name = CStr(GetLocalizedText(913316))
        Me.nlradManagement.Size = New System.Drawing.Size(137, 33)
        Me.nlradManagement.TabIndex = 2
        Me.nlradManagement.TabStop = True
        Me.nlradManagement.Text = CStr(GetLocalizedText(782982))
        Me.nlradManagement.UseVisualStyleBackColor = False
        '
        'nlpnlCompact
        '
        Me.nlpnlCompact.Controls.Add(Me.nlradCompact)
        Me.nlpnlCompact.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpnlCompact.Location = New System.Drawing.Point(0, 41)
        Me.nlpnlCompact.Name = CStr(GetLocalizedText(913350))
        Me.nlpnlCompact.Size = New System.Drawing.Size(316, 41)
        Me.nlpnlCompact.TabIndex = 7
        '
        'nlradCompact
        '
        Me.nlradCompact.AutoSize = True
        Me.nlradCompact.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradCompact.Highlight = False
        Me.nlradCompact.Location = New System.Drawing.Point(8, 5)
        Me.nlradCompact.Name = CStr(GetLocalizedText(913378))
        Me.nlradCompact.Size = New System.Drawing.Size(107, 33)
        Me.nlradCompact.TabIndex = 1
        Me.nlradCompact.TabStop = True
        Me.nlradCompact.Text = CStr(GetLocalizedText(783054))
        Me.nlradCompact.UseVisualStyleBackColor = False
        '
        'StandardPanel
        '
        Me.StandardPanel.Controls.Add(Me.nlradstandard)
        Me.StandardPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.StandardPanel.Location = New System.Drawing.Point(0, 0)
        Me.StandardPanel.Name = CStr(GetLocalizedText(913406))
        Me.StandardPanel.Size = New System.Drawing.Size(316, 41)
        Me.StandardPanel.TabIndex = 6
        '
        'nlradstandard
        '
        Me.nlradstandard.AutoSize = True
        Me.nlradstandard.Checked = True
        Me.nlradstandard.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradstandard.Highlight = False
        Me.nlradstandard.Location = New System.Drawing.Point(7, 6)
        Me.nlradstandard.Name = StringTable.StringTable.GetMessageText(912558)
        Me.nlradstandard.Size = New System.Drawing.Size(108, 33)
        Me.nlradstandard.TabIndex = 0
        Me.nlradstandard.TabStop = True
        Me.nlradstandard.Text = CStr(GetLocalizedText(146388))
        Me.nlradstandard.UseVisualStyleBackColor = False
        '
        'nlbtnExport
        '
        Me.nlbtnExport.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnExport.FlatAppearance.BorderSize = 0
        Me.nlbtnExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnExport.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnExport.Highlight = False
        Me.nlbtnExport.InvertBorder = False
        Me.nlbtnExport.Location = New System.Drawing.Point(289, 86)
        Me.nlbtnExport.Name = StringTable.StringTable.GetMessageText(541708)
        Me.nlbtnExport.OverrideButtonColours = False
        Me.nlbtnExport.OverrideInactiveTextColour = GetTransparentColor()
        Me.nlbtnExport.Size = New System.Drawing.Size(173, 33)
        Me.nlbtnExport.Style = WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nlbtnExport.TabIndex = 70
        Me.nlbtnExport.Text = CStr(GetLocalizedText(912588))
        Me.nlbtnExport.UseVisualStyleBackColor = False
        Me.nlbtnExport.VeryRound = False
        '
        'nlbtnPreview
        '
        Me.nlbtnPreview.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnPreview.FlatAppearance.BorderSize = 0
        Me.nlbtnPreview.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPreview.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPreview.Highlight = False
        Me.nlbtnPreview.InvertBorder = False
        Me.nlbtnPreview.Location = New System.Drawing.Point(289, 47)
        Me.nlbtnPreview.Name = CStr(GetLocalizedText(635542))
        Me.nlbtnPreview.OverrideButtonColours = False
        Me.nlbtnPreview.OverrideInactiveTextColour = GetTransparentColor()
        Me.nlbtnPreview.Size = New System.Drawing.Size(173, 33)
        Me.nlbtnPreview.Style = WelroDex.NewButton.NewButtonStyle.SEARCH
        Me.nlbtnPreview.TabIndex = 69
        Me.nlbtnPreview.Text = StringTable.StringTable.GetMessageText(224008)
        Me.nlbtnPreview.UseVisualStyleBackColor = False
        Me.nlbtnPreview.VeryRound = False
        '
        'nlbtnPrint
        '
        Me.nlbtnPrint.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnPrint.FlatAppearance.BorderSize = 0
        Me.nlbtnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPrint.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPrint.Highlight = False
        Me.nlbtnPrint.InvertBorder = False
        Me.nlbtnPrint.Location = New System.Drawing.Point(289, 8)
        Me.nlbtnPrint.Name = StringTable.StringTable.GetMessageText(541646)
        Me.nlbtnPrint.OverrideButtonColours = False
        Me.nlbtnPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnPrint.Size = New System.Drawing.Size(173, 33)
        Me.nlbtnPrint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nlbtnPrint.TabIndex = 68
        Me.nlbtnPrint.Text = StringTable.StringTable.GetMessageText(223960)
        Me.nlbtnPrint.UseVisualStyleBackColor = False
        Me.nlbtnPrint.VeryRound = False
        '
        'nlbtnClose
        '
        Me.nlbtnClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnClose.FlatAppearance.BorderSize = 0
        Me.nlbtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnClose.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnClose.Highlight = False
        Me.nlbtnClose.InvertBorder = True
        Me.nlbtnClose.Location = New System.Drawing.Point(695, 397)
        Me.nlbtnClose.Name = StringTable.StringTable.GetMessageText(239980)
        Me.nlbtnClose.OverrideButtonColours = False
        Me.nlbtnClose.OverrideInactiveTextColour = GetTransparentColor()
        Me.nlbtnClose.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnClose.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlbtnClose.TabIndex = 67
        Me.nlbtnClose.Text = StringTable.StringTable.GetMessageText(221486)
        Me.nlbtnClose.UseVisualStyleBackColor = False
        Me.nlbtnClose.VeryRound = False
        '
        'nlbtnPageSetup
        '
        Me.nlbtnPageSetup.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnPageSetup.FlatAppearance.BorderSize = 0
        Me.nlbtnPageSetup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPageSetup.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPageSetup.Highlight = False
        Me.nlbtnPageSetup.InvertBorder = True
        Me.nlbtnPageSetup.Location = New System.Drawing.Point(560, 397)
        Me.nlbtnPageSetup.Name = CStr(GetLocalizedText(912606))
        Me.nlbtnPageSetup.OverrideButtonColours = False
        Me.nlbtnPageSetup.OverrideInactiveTextColour = GetTransparentColor()
        Me.nlbtnPageSetup.Size = New System.Drawing.Size(129, 33)
        Me.nlbtnPageSetup.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nlbtnPageSetup.TabIndex = 66
        Me.nlbtnPageSetup.Text = CStr(GetLocalizedText(912638))
        Me.nlbtnPageSetup.UseVisualStyleBackColor = False
        Me.nlbtnPageSetup.VeryRound = False
        '
        'DepartmentsPanel
        '
        Me.DepartmentsPanel.Controls.Add(Me.nlchkDepartmentsList)
        Me.DepartmentsPanel.Controls.Add(Me.nlchkSelectAll)
        Me.DepartmentsPanel.Controls.Add(Me.NewLabel1)
        Me.DepartmentsPanel.Location = New System.Drawing.Point(3, 7)
        Me.DepartmentsPanel.Name = StringTable.StringTable.GetMessageText(912662)
        Me.DepartmentsPanel.Size = New System.Drawing.Size(252, 334)
        Me.DepartmentsPanel.TabIndex = 0
        '
        'nlchkDepartmentsList
        '
        Me.nlchkDepartmentsList.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.nlchkDepartmentsList.BackColor = GetWhiteColor()
        Me.nlchkDepartmentsList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlchkDepartmentsList.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkDepartmentsList.FormattingEnabled = True
        Me.nlchkDepartmentsList.Location = New System.Drawing.Point(10, 59)
        Me.nlchkDepartmentsList.Name = CStr(GetLocalizedText(912686))
        Me.nlchkDepartmentsList.Size = New System.Drawing.Size(229, 261)
        Me.nlchkDepartmentsList.TabIndex = 2
        '
        'nlchkSelectAll
        '
        Me.nlchkSelectAll.AutoSize = True
        Me.nlchkSelectAll.BackColor = GetTransparentColor()
        Me.nlchkSelectAll.Font = New System.Drawing.Font(CStr(GetLocalizedText(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkSelectAll.ForeColor = GetTransparentColor()
        Me.nlchkSelectAll.Highlight = False
        Me.nlchkSelectAll.Location = New System.Drawing.Point(7, 30)
        Me.nlchkSelectAll.Name = StringTable.StringTable.GetMessageText(912730)
        Me.nlchkSelectAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkSelectAll.Size = New System.Drawing.Size(151, 33)
        Me.nlchkSelectAll.TabIndex = 1
        Me.nlchkSelectAll.Text = CStr(GetLocalizedText(864636))
        Me.nlchkSelectAll.UseVisualStyleBackColor = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(4, 4)
        Me.NewLabel1.Name = CStr(GetLocalizedText(35434))
        Me.NewLabel1.Size = New System.Drawing.Size(216, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = StringTable.StringTable.GetMessageText(912762)
        '
        'PrintOptionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = GetWhiteColor()
        Me.ClientSize = New System.Drawing.Size(845, 548)
        Me.ControlBox = True
        Me.Controls.Add(Me.nlPanelOverlay)
        Me.Controls.Add(Me.nlTitleBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(845, 548)
        Me.MinimumSize = New System.Drawing.Size(566, 548)
        Me.Name = CStr(GetLocalizedText(913436))
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = CStr(GetLocalizedText(913436))
        Me.Controls.SetChildIndex(Me.pnldepts, 0)
        Me.Controls.SetChildIndex(Me.btnExport, 0)
        Me.Controls.SetChildIndex(Me.btnPreview, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.butScrnPrint, 0)
        Me.Controls.SetChildIndex(Me.pnlFilters, 0)
        Me.Controls.SetChildIndex(Me.btnPageSetup, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.btnPrintByEmployee, 0)
        Me.Controls.SetChildIndex(Me.nlTitleBar, 0)
        Me.Controls.SetChildIndex(Me.nlPanelOverlay, 0)
        Me.pnlPays.ResumeLayout(False)
        Me.pnlPays.PerformLayout()
        Me.pnldepts.ResumeLayout(False)
        Me.pnldepts.PerformLayout()
        Me.pnlFilters.ResumeLayout(False)
        Me.pnlstandard.ResumeLayout(False)
        Me.pnlstandard.PerformLayout()
        Me.pnlmanagement.ResumeLayout(False)
        Me.pnlmanagement.PerformLayout()
        Me.pnlcompact.ResumeLayout(False)
        Me.pnlcompact.PerformLayout()
        Me.pnlhidenames.ResumeLayout(False)
        Me.pnlsepdepts.ResumeLayout(False)
        Me.pnlcolors.ResumeLayout(False)
        Me.nlPanelOverlay.ResumeLayout(False)
        Me.nlPnlFilters.ResumeLayout(False)
        Me.PaysPanel.ResumeLayout(False)
        Me.PaysPanel.PerformLayout()
        Me.nlpnlhidenames.ResumeLayout(False)
        Me.nlpnlhidenames.PerformLayout()
        Me.nlpnldeptPerPage.ResumeLayout(False)
        Me.nlpnldeptPerPage.PerformLayout()
        Me.nlPnlColors.ResumeLayout(False)
        Me.nlPnlColors.PerformLayout()
        Me.nlpnlManagement.ResumeLayout(False)
        Me.nlpnlManagement.PerformLayout()
        Me.nlpnlCompact.ResumeLayout(False)
        Me.nlpnlCompact.PerformLayout()
        Me.StandardPanel.ResumeLayout(False)
        Me.StandardPanel.PerformLayout()
        Me.DepartmentsPanel.ResumeLayout(False)
        Me.DepartmentsPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Returns Object, so designer lines wrap it in CStr before using it as a name, text or font
    ''' family.
    ''' </summary>
    Friend Shared Function GetLocalizedText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Forwards to a WelroDex helper so every transparent back or text colour comes from one place.
    ''' </summary>
    Friend Shared Function GetTransparentColor() As Color
        Return Global.WelroDex.frmLorvoNoConfig.GetTransparentColor()
    End Function

    Friend Shared Function GetWhiteColor() As Color
        Return Global.RosterPrinting2.RosterPrintHelper.GetWhiteColor()
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is not a NewTitleBar, rather than ignoring
    ''' the call.
    ''' </summary>
    Friend Shared Sub SetTitleBarButtonHoverColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, WelroDex.NewTitleBar).ButtonHoverBackground = value
    End Sub

    Friend Shared Sub SetTitleBarControlBoxColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, WelroDex.NewTitleBar).ControlBoxImageColor = value
    End Sub

    ''' <summary>
    ''' Forwards to DayGroupForm's shared setter, so both forms style the title bar the same way.
    ''' </summary>
    Friend Shared Sub SetTitleBarHighlightColor(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarHighlightColor(target, value)
    End Sub

    Friend Shared Sub SetTitleBarIcon(ByVal target As Object, ByVal value As Object)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarIcon(target, value)
    End Sub

    Friend Shared Sub SetTitleBarIconStyle(ByVal target As Object, ByVal value As WelroDex.NewTitleBar.ICON_STYLE)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarIconStyle(target, value)
    End Sub

    Friend Shared Sub SetTitleBarResizable(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarResizable(target, value)
    End Sub

    Friend Shared Sub SetTitleBarRoundedCorners(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarRoundedCorners(target, value)
    End Sub

    Friend Shared Sub SetTitleBarText(ByVal target As Object, ByVal value As Object)
        Global.App.RosterSelection.DayGroupForm.SetTitleBarText(target, value)
    End Sub

    Friend Shared Sub SetTitleBarHighlightOnClick(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, WelroDex.NewTitleBar).HighlightOnClick = value
    End Sub

    Friend Shared Sub SetTitleBarTextStyle(ByVal target As Object, ByVal value As WelroDex.NewTitleBar.TEXT_STYLE)
        DirectCast(target, WelroDex.NewTitleBar).TextStyle = value
    End Sub

    Friend Shared Sub SetTitleBarTitleVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, WelroDex.NewTitleBar).TitleVisible = value
    End Sub

    ''' <summary>
    ''' Gives a fixed colour that InitializeComponent uses for the title bar's control-box image.
    ''' </summary>
    Friend Shared Function GetDarkGrayColor() As Color
        Return Color.DarkGray
    End Function
End Class
End Namespace

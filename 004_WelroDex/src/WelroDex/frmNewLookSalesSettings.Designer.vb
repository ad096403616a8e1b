Namespace WelroDex
Partial Class frmNewLookSalesSettings
    Inherits frmSalesSettings

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSalesSettings))
        Me.nbtDone = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.NewTitleBar1 = New NewTitleBar()
        Me.nlpnlSettings = New System.Windows.Forms.Panel()
        Me.nlpnlDepts = New System.Windows.Forms.Panel()
        Me.nlpnlDeptLinks = New System.Windows.Forms.Panel()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.nlcbMoveToDept = New NewCombo()
        Me.nllblSelectDeptToMove = New NewLabel()
        Me.nlbtnMove = New NewButton()
        Me.nlbtnRemove = New NewButton()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.nllbLinkedUnits = New NewCheckedListBox()
        Me.nllblCurrentlyLinkedUnits = New NewLabel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.nlcmbTills = New NewCombo()
        Me.nlbtnAdd = New NewButton()
        Me.nltxtPOSUnit = New NewTextBox()
        Me.nllblEnterPOSUnit = New NewLabel()
        Me.nllblSelectItems = New NewLabel()
        Me.nlcbDeptToLink = New NewCombo()
        Me.nllblDeptLink = New NewLabel()
        Me.nlbtnRemoveAll = New NewButton()
        Me.nlbtnScanPOS = New NewButton()
        Me.nllblNotLinked = New NewLabel()
        Me.nlcbDefaultDept = New NewCombo()
        Me.nllblSelectDept = New NewLabel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.nlchkLoadExternalSales = New NewCheckBox()
        Me.nlpnlTop = New System.Windows.Forms.Panel()
        Me.nlcbSalesType = New NewCombo()
        Me.nllblSelectPOS = New NewLabel()
        Me.nlpnlDoshii = New System.Windows.Forms.Panel()
        Me.ntbClientID = New NewTextBox()
        Me.nlblClientID = New NewLabel()
        Me.ntbClientSecret = New NewTextBox()
        Me.nlblClientSecret = New NewLabel()
        Me.nltxtVenueID = New NewTextBox()
        Me.NewLabel2 = New NewLabel()
        Me.nlpnlServer = New System.Windows.Forms.Panel()
        Me.nckEnableAPI = New NewGroupCheck()
        Me.ntbStoreID = New NewTextBox()
        Me.nlblStoreID = New NewLabel()
        Me.ntbStoreCode = New NewTextBox()
        Me.nlblStoreCode = New NewLabel()
        Me.nltxtServerName = New NewTextBox()
        Me.nllblServerName = New NewLabel()
        Me.nlpnlMYOB = New System.Windows.Forms.Panel()
        Me.nlbtnUnlink = New NewButton()
        Me.nllblPassword = New NewLabel()
        Me.NewLabel1 = New NewLabel()
        Me.nltxtPassword = New NewTextBox()
        Me.nltxtUsername = New NewTextBox()
        Me.nbtRefreshCompanyFiles = New NewButton()
        Me.ncbCompanyFiles = New NewCombo()
        Me.nlpnlSelect = New System.Windows.Forms.Panel()
        Me.nlchkEnableInterface = New NewCheckBox()
        Me.pnlRalderex.SuspendLayout()
        Me.tcDepts.SuspendLayout()
        Me.tpDeptLinking.SuspendLayout()
        Me.pnldeptlinks.SuspendLayout()
        Me.pnlbottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlSettings.SuspendLayout()
        Me.pnlchk.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlDoshii.SuspendLayout()
        Me.nlpnlSettings.SuspendLayout()
        Me.nlpnlDepts.SuspendLayout()
        Me.nlpnlDeptLinks.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.nlpnlTop.SuspendLayout()
        Me.nlpnlDoshii.SuspendLayout()
        Me.nlpnlServer.SuspendLayout()
        Me.nckEnableAPI.SuspendLayout()
        Me.nlpnlMYOB.SuspendLayout()
        Me.nlpnlSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(-98, 6)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(-192, 6)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        '
        'txtServerName
        '
        Me.txtServerName.Margin = New System.Windows.Forms.Padding(4)
        '
        'cbSalesType
        '
        Me.cbSalesType.Margin = New System.Windows.Forms.Padding(2)
        '
        'tcDepts
        '
        Me.tcDepts.Dock = System.Windows.Forms.DockStyle.None
        Me.tcDepts.Location = New System.Drawing.Point(100, 100)
        Me.tcDepts.Margin = New System.Windows.Forms.Padding(4)
        Me.tcDepts.Size = New System.Drawing.Size(0, 0)
        Me.tcDepts.Visible = False
        '
        'tpDeptLinking
        '
        Me.tpDeptLinking.Margin = New System.Windows.Forms.Padding(4)
        Me.tpDeptLinking.Padding = New System.Windows.Forms.Padding(4)
        Me.tpDeptLinking.Size = New System.Drawing.Size(0, 0)
        '
        'pnldeptlinks
        '
        Me.pnldeptlinks.Margin = New System.Windows.Forms.Padding(4)
        Me.pnldeptlinks.Padding = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.pnldeptlinks.Size = New System.Drawing.Size(0, 0)
        '
        'cmbDefaultDept
        '
        Me.cmbDefaultDept.Margin = New System.Windows.Forms.Padding(2)
        '
        'cmbDepttoLink
        '
        Me.cmbDepttoLink.Margin = New System.Windows.Forms.Padding(2)
        '
        'lbCurrentUnits
        '
        Me.lbCurrentUnits.Margin = New System.Windows.Forms.Padding(4)
        Me.lbCurrentUnits.Size = New System.Drawing.Size(1, 4)
        '
        'cmbMoveToDept
        '
        Me.cmbMoveToDept.Margin = New System.Windows.Forms.Padding(2)
        '
        'pnlbottom
        '
        Me.pnlbottom.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlbottom.Location = New System.Drawing.Point(100, 100)
        Me.pnlbottom.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.pnlbottom.Size = New System.Drawing.Size(0, 0)
        Me.pnlbottom.Visible = False
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlTop.Location = New System.Drawing.Point(100, 100)
        Me.pnlTop.Margin = New System.Windows.Forms.Padding(3, 32, 3, 2)
        Me.pnlTop.Size = New System.Drawing.Size(0, 0)
        Me.pnlTop.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(7, 6)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Size = New System.Drawing.Size(0, 0)
        '
        'Panel3
        '
        Me.Panel3.Location = New System.Drawing.Point(7, -61)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel3.Size = New System.Drawing.Size(0, 55)
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(7, 6)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Size = New System.Drawing.Size(0, 46)
        '
        'pnlSettings
        '
        Me.pnlSettings.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlSettings.Location = New System.Drawing.Point(100, 78)
        Me.pnlSettings.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.pnlSettings.Size = New System.Drawing.Size(0, 0)
        Me.pnlSettings.Visible = False
        '
        'pnlchk
        '
        Me.pnlchk.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlchk.Location = New System.Drawing.Point(100, 78)
        Me.pnlchk.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.pnlchk.Size = New System.Drawing.Size(0, 0)
        Me.pnlchk.Visible = False
        '
        'pnlButtons
        '
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlButtons.Location = New System.Drawing.Point(100, 78)
        Me.pnlButtons.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.pnlButtons.Size = New System.Drawing.Size(0, 0)
        Me.pnlButtons.Visible = False
        '
        'txtPosUnit
        '
        Me.txtPosUnit.Margin = New System.Windows.Forms.Padding(4)
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(742, 772)
        Me.nbtDone.Name = CStr(LookupByCode(634210))
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = CStr(LookupByCode(228930))
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(612, 772)
        Me.nbtCancel.Name = StringTable.StringTable.GetMessageText(634660)
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = StringTable.StringTable.GetMessageText(35348)
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(StringTable.StringTable.GetMessageText(443266)), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.NewTitleBar1.Name = StringTable.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(874, 61)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = StringTable.StringTable.GetMessageText(383130)
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlpnlSettings
        '
        Me.nlpnlSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpnlSettings.Controls.Add(Me.nlpnlDepts)
        Me.nlpnlSettings.Controls.Add(Me.Panel7)
        Me.nlpnlSettings.Controls.Add(Me.nlpnlTop)
        Me.nlpnlSettings.Location = New System.Drawing.Point(14, 122)
        Me.nlpnlSettings.Name = CStr(LookupByCode(918496))
        Me.nlpnlSettings.Size = New System.Drawing.Size(852, 644)
        Me.nlpnlSettings.TabIndex = 79
        '
        'nlpnlDepts
        '
        Me.nlpnlDepts.Controls.Add(Me.nlpnlDeptLinks)
        Me.nlpnlDepts.Controls.Add(Me.nlbtnRemoveAll)
        Me.nlpnlDepts.Controls.Add(Me.nlbtnScanPOS)
        Me.nlpnlDepts.Controls.Add(Me.nllblNotLinked)
        Me.nlpnlDepts.Controls.Add(Me.nlcbDefaultDept)
        Me.nlpnlDepts.Controls.Add(Me.nllblSelectDept)
        Me.nlpnlDepts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpnlDepts.Location = New System.Drawing.Point(0, 144)
        Me.nlpnlDepts.Name = CStr(LookupByCode(918526))
        Me.nlpnlDepts.Size = New System.Drawing.Size(852, 445)
        Me.nlpnlDepts.TabIndex = 2
        '
        'nlpnlDeptLinks
        '
        Me.nlpnlDeptLinks.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpnlDeptLinks.Controls.Add(Me.Panel11)
        Me.nlpnlDeptLinks.Controls.Add(Me.Panel10)
        Me.nlpnlDeptLinks.Controls.Add(Me.Panel9)
        Me.nlpnlDeptLinks.Location = New System.Drawing.Point(26, 95)
        Me.nlpnlDeptLinks.Name = CStr(LookupByCode(918550))
        Me.nlpnlDeptLinks.Size = New System.Drawing.Size(800, 335)
        Me.nlpnlDeptLinks.TabIndex = 7
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.nlcbMoveToDept)
        Me.Panel11.Controls.Add(Me.nllblSelectDeptToMove)
        Me.Panel11.Controls.Add(Me.nlbtnMove)
        Me.Panel11.Controls.Add(Me.nlbtnRemove)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel11.Location = New System.Drawing.Point(0, 255)
        Me.Panel11.Name = CStr(LookupByCode(711446))
        Me.Panel11.Size = New System.Drawing.Size(800, 80)
        Me.Panel11.TabIndex = 2
        '
        'nlcbMoveToDept
        '
        Me.nlcbMoveToDept.CheckBoxes = False
        Me.nlcbMoveToDept.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcbMoveToDept.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcbMoveToDept.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcbMoveToDept.ForceAtLeastOneCheck = False
        Me.nlcbMoveToDept.ForceRounded = False
        Me.nlcbMoveToDept.FormattingEnabled = True
        Me.nlcbMoveToDept.Highlight = False
        Me.nlcbMoveToDept.InvertBorder = False
        Me.nlcbMoveToDept.Location = New System.Drawing.Point(136, 30)
        Me.nlcbMoveToDept.Name = CStr(LookupByCode(918582))
        Me.nlcbMoveToDept.PopupThreshold = 0
        Me.nlcbMoveToDept.Size = New System.Drawing.Size(196, 30)
        Me.nlcbMoveToDept.Style = NewCombo.NewComboStyle.NORMAL
        Me.nlcbMoveToDept.TabIndex = 10
        Me.nlcbMoveToDept.TextDisplayPrefix = ""
        '
        'nllblSelectDeptToMove
        '
        Me.nllblSelectDeptToMove.AutoSize = True
        Me.nllblSelectDeptToMove.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblSelectDeptToMove.Location = New System.Drawing.Point(12, 9)
        Me.nllblSelectDeptToMove.Name = CStr(LookupByCode(918614))
        Me.nllblSelectDeptToMove.Size = New System.Drawing.Size(498, 18)
        Me.nllblSelectDeptToMove.TabIndex = 9
        Me.nllblSelectDeptToMove.Text = CStr(LookupByCode(382048))
        '
        'nlbtnMove
        '
        Me.nlbtnMove.FlatAppearance.BorderSize = 0
        Me.nlbtnMove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnMove.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnMove.Highlight = False
        Me.nlbtnMove.InvertBorder = False
        Me.nlbtnMove.Location = New System.Drawing.Point(349, 30)
        Me.nlbtnMove.Name = CStr(LookupByCode(918660))
        Me.nlbtnMove.OverrideButtonColours = False
        Me.nlbtnMove.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnMove.Size = New System.Drawing.Size(100, 33)
        Me.nlbtnMove.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnMove.TabIndex = 8
        Me.nlbtnMove.Text = StringTable.StringTable.GetMessageText(10830)
        Me.nlbtnMove.UseVisualStyleBackColor = False
        Me.nlbtnMove.VeryRound = False
        '
        'nlbtnRemove
        '
        Me.nlbtnRemove.FlatAppearance.BorderSize = 0
        Me.nlbtnRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnRemove.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnRemove.Highlight = False
        Me.nlbtnRemove.InvertBorder = False
        Me.nlbtnRemove.Location = New System.Drawing.Point(15, 30)
        Me.nlbtnRemove.Name = StringTable.StringTable.GetMessageText(918682)
        Me.nlbtnRemove.OverrideButtonColours = False
        Me.nlbtnRemove.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnRemove.Size = New System.Drawing.Size(107, 33)
        Me.nlbtnRemove.Style = NewButton.NewButtonStyle.DELETE
        Me.nlbtnRemove.TabIndex = 7
        Me.nlbtnRemove.Text = StringTable.StringTable.GetMessageText(918708)
        Me.nlbtnRemove.UseVisualStyleBackColor = False
        Me.nlbtnRemove.VeryRound = False
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.nllbLinkedUnits)
        Me.Panel10.Controls.Add(Me.nllblCurrentlyLinkedUnits)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(0, 107)
        Me.Panel10.Name = CStr(LookupByCode(710458))
        Me.Panel10.Size = New System.Drawing.Size(800, 228)
        Me.Panel10.TabIndex = 1
        '
        'nllbLinkedUnits
        '
        Me.nllbLinkedUnits.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nllbLinkedUnits.BackColor = System.Drawing.Color.White
        Me.nllbLinkedUnits.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nllbLinkedUnits.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllbLinkedUnits.FormattingEnabled = True
        Me.nllbLinkedUnits.Location = New System.Drawing.Point(15, 34)
        Me.nllbLinkedUnits.Name = CStr(LookupByCode(918724))
        Me.nllbLinkedUnits.Size = New System.Drawing.Size(768, 60)
        Me.nllbLinkedUnits.TabIndex = 4
        '
        'nllblCurrentlyLinkedUnits
        '
        Me.nllblCurrentlyLinkedUnits.AutoSize = True
        Me.nllblCurrentlyLinkedUnits.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblCurrentlyLinkedUnits.Location = New System.Drawing.Point(12, 13)
        Me.nllblCurrentlyLinkedUnits.Name = StringTable.StringTable.GetMessageText(918758)
        Me.nllblCurrentlyLinkedUnits.Size = New System.Drawing.Size(497, 18)
        Me.nllblCurrentlyLinkedUnits.TabIndex = 3
        Me.nllblCurrentlyLinkedUnits.Text = StringTable.StringTable.GetMessageText(381874)
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.nlcmbTills)
        Me.Panel9.Controls.Add(Me.nlbtnAdd)
        Me.Panel9.Controls.Add(Me.nltxtPOSUnit)
        Me.Panel9.Controls.Add(Me.nllblEnterPOSUnit)
        Me.Panel9.Controls.Add(Me.nllblSelectItems)
        Me.Panel9.Controls.Add(Me.nlcbDeptToLink)
        Me.Panel9.Controls.Add(Me.nllblDeptLink)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = CStr(LookupByCode(410242))
        Me.Panel9.Size = New System.Drawing.Size(800, 107)
        Me.Panel9.TabIndex = 0
        '
        'nlcmbTills
        '
        Me.nlcmbTills.CheckBoxes = True
        Me.nlcmbTills.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcmbTills.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcmbTills.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcmbTills.ForceAtLeastOneCheck = False
        Me.nlcmbTills.ForceRounded = False
        Me.nlcmbTills.FormattingEnabled = True
        Me.nlcmbTills.Highlight = False
        Me.nlcmbTills.InvertBorder = False
        Me.nlcmbTills.Location = New System.Drawing.Point(253, 58)
        Me.nlcmbTills.Name = StringTable.StringTable.GetMessageText(918812)
        Me.nlcmbTills.PopupThreshold = 0
        Me.nlcmbTills.Size = New System.Drawing.Size(230, 30)
        Me.nlcmbTills.Style = NewCombo.NewComboStyle.NORMAL
        Me.nlcmbTills.TabIndex = 9
        Me.nlcmbTills.Text = CStr(LookupByCode(444080))
        Me.nlcmbTills.TextDisplayPrefix = ""
        '
        'nlbtnAdd
        '
        Me.nlbtnAdd.FlatAppearance.BorderSize = 0
        Me.nlbtnAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnAdd.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnAdd.Highlight = False
        Me.nlbtnAdd.InvertBorder = False
        Me.nlbtnAdd.Location = New System.Drawing.Point(686, 58)
        Me.nlbtnAdd.Name = CStr(LookupByCode(636874))
        Me.nlbtnAdd.OverrideButtonColours = False
        Me.nlbtnAdd.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnAdd.Size = New System.Drawing.Size(96, 33)
        Me.nlbtnAdd.Style = NewButton.NewButtonStyle.ADD
        Me.nlbtnAdd.TabIndex = 8
        Me.nlbtnAdd.Text = StringTable.StringTable.GetMessageText(613586)
        Me.nlbtnAdd.UseVisualStyleBackColor = False
        Me.nlbtnAdd.VeryRound = False
        '
        'nltxtPOSUnit
        '
        Me.nltxtPOSUnit.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtPOSUnit.EditMaskActual = Nothing
        Me.nltxtPOSUnit.EnableScrollBar = False
        Me.nltxtPOSUnit.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtPOSUnit.HintText = ""
        Me.nltxtPOSUnit.Location = New System.Drawing.Point(506, 58)
        Me.nltxtPOSUnit.Multiline = True
        Me.nltxtPOSUnit.MultilineNewLook = False
        Me.nltxtPOSUnit.Name = CStr(LookupByCode(918836))
        Me.nltxtPOSUnit.ReadOnly = True
        Me.nltxtPOSUnit.ReadOnlyNewLook = False
        Me.nltxtPOSUnit.Size = New System.Drawing.Size(164, 33)
        Me.nltxtPOSUnit.TabIndex = 7
        Me.nltxtPOSUnit.TabStop = False
        Me.nltxtPOSUnit.UsePasswordChar = False
        '
        'nllblEnterPOSUnit
        '
        Me.nllblEnterPOSUnit.AutoSize = True
        Me.nllblEnterPOSUnit.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblEnterPOSUnit.Location = New System.Drawing.Point(250, 32)
        Me.nllblEnterPOSUnit.Name = StringTable.StringTable.GetMessageText(918864)
        Me.nllblEnterPOSUnit.Size = New System.Drawing.Size(429, 18)
        Me.nllblEnterPOSUnit.TabIndex = 6
        Me.nllblEnterPOSUnit.Text = CStr(LookupByCode(381496))
        '
        'nllblSelectItems
        '
        Me.nllblSelectItems.AutoSize = True
        Me.nllblSelectItems.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblSelectItems.Location = New System.Drawing.Point(250, 12)
        Me.nllblSelectItems.Name = CStr(LookupByCode(918902))
        Me.nllblSelectItems.Size = New System.Drawing.Size(285, 18)
        Me.nllblSelectItems.TabIndex = 4
        Me.nllblSelectItems.Text = CStr(LookupByCode(381790))
        '
        'nlcbDeptToLink
        '
        Me.nlcbDeptToLink.CheckBoxes = False
        Me.nlcbDeptToLink.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcbDeptToLink.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcbDeptToLink.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcbDeptToLink.ForceAtLeastOneCheck = False
        Me.nlcbDeptToLink.ForceRounded = False
        Me.nlcbDeptToLink.FormattingEnabled = True
        Me.nlcbDeptToLink.Highlight = False
        Me.nlcbDeptToLink.InvertBorder = False
        Me.nlcbDeptToLink.Location = New System.Drawing.Point(15, 58)
        Me.nlcbDeptToLink.Name = CStr(LookupByCode(918938))
        Me.nlcbDeptToLink.PopupThreshold = 0
        Me.nlcbDeptToLink.Size = New System.Drawing.Size(196, 30)
        Me.nlcbDeptToLink.Style = NewCombo.NewComboStyle.NORMAL
        Me.nlcbDeptToLink.TabIndex = 3
        Me.nlcbDeptToLink.TextDisplayPrefix = ""
        '
        'nllblDeptLink
        '
        Me.nllblDeptLink.AutoSize = True
        Me.nllblDeptLink.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblDeptLink.Location = New System.Drawing.Point(12, 32)
        Me.nllblDeptLink.Name = CStr(LookupByCode(918970))
        Me.nllblDeptLink.Size = New System.Drawing.Size(219, 18)
        Me.nllblDeptLink.TabIndex = 2
        Me.nllblDeptLink.Text = StringTable.StringTable.GetMessageText(381676)
        '
        'nlbtnRemoveAll
        '
        Me.nlbtnRemoveAll.FlatAppearance.BorderSize = 0
        Me.nlbtnRemoveAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnRemoveAll.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnRemoveAll.Highlight = False
        Me.nlbtnRemoveAll.InvertBorder = False
        Me.nlbtnRemoveAll.Location = New System.Drawing.Point(692, 33)
        Me.nlbtnRemoveAll.Name = CStr(LookupByCode(919000))
        Me.nlbtnRemoveAll.OverrideButtonColours = False
        Me.nlbtnRemoveAll.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnRemoveAll.Size = New System.Drawing.Size(134, 33)
        Me.nlbtnRemoveAll.Style = NewButton.NewButtonStyle.DELETE
        Me.nlbtnRemoveAll.TabIndex = 6
        Me.nlbtnRemoveAll.Text = CStr(LookupByCode(919032))
        Me.nlbtnRemoveAll.UseVisualStyleBackColor = False
        Me.nlbtnRemoveAll.VeryRound = False
        '
        'nlbtnScanPOS
        '
        Me.nlbtnScanPOS.FlatAppearance.BorderSize = 0
        Me.nlbtnScanPOS.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnScanPOS.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnScanPOS.Highlight = False
        Me.nlbtnScanPOS.InvertBorder = False
        Me.nlbtnScanPOS.Location = New System.Drawing.Point(535, 33)
        Me.nlbtnScanPOS.Name = CStr(LookupByCode(919056))
        Me.nlbtnScanPOS.OverrideButtonColours = False
        Me.nlbtnScanPOS.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnScanPOS.Size = New System.Drawing.Size(151, 33)
        Me.nlbtnScanPOS.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnScanPOS.TabIndex = 5
        Me.nlbtnScanPOS.Text = CStr(LookupByCode(919084))
        Me.nlbtnScanPOS.UseVisualStyleBackColor = False
        Me.nlbtnScanPOS.VeryRound = False
        '
        'nllblNotLinked
        '
        Me.nllblNotLinked.AutoSize = True
        Me.nllblNotLinked.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblNotLinked.Location = New System.Drawing.Point(29, 72)
        Me.nllblNotLinked.Name = CStr(LookupByCode(919116))
        Me.nllblNotLinked.Size = New System.Drawing.Size(317, 18)
        Me.nllblNotLinked.TabIndex = 4
        Me.nllblNotLinked.Text = StringTable.StringTable.GetMessageText(382334)
        '
        'nlcbDefaultDept
        '
        Me.nlcbDefaultDept.CheckBoxes = False
        Me.nlcbDefaultDept.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcbDefaultDept.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcbDefaultDept.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcbDefaultDept.ForceAtLeastOneCheck = False
        Me.nlcbDefaultDept.ForceRounded = False
        Me.nlcbDefaultDept.FormattingEnabled = True
        Me.nlcbDefaultDept.Highlight = False
        Me.nlcbDefaultDept.InvertBorder = False
        Me.nlcbDefaultDept.Location = New System.Drawing.Point(30, 33)
        Me.nlcbDefaultDept.Name = CStr(LookupByCode(919148))
        Me.nlcbDefaultDept.PopupThreshold = 0
        Me.nlcbDefaultDept.Size = New System.Drawing.Size(227, 30)
        Me.nlcbDefaultDept.Style = NewCombo.NewComboStyle.NORMAL
        Me.nlcbDefaultDept.TabIndex = 3
        Me.nlcbDefaultDept.TextDisplayPrefix = ""
        '
        'nllblSelectDept
        '
        Me.nllblSelectDept.AutoSize = True
        Me.nllblSelectDept.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblSelectDept.Location = New System.Drawing.Point(27, 8)
        Me.nllblSelectDept.Name = CStr(LookupByCode(919182))
        Me.nllblSelectDept.Size = New System.Drawing.Size(271, 18)
        Me.nllblSelectDept.TabIndex = 2
        Me.nllblSelectDept.Text = StringTable.StringTable.GetMessageText(381106)
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.nlchkLoadExternalSales)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel7.Location = New System.Drawing.Point(0, 589)
        Me.Panel7.Name = StringTable.StringTable.GetMessageText(410816)
        Me.Panel7.Size = New System.Drawing.Size(852, 55)
        Me.Panel7.TabIndex = 80
        '
        'nlchkLoadExternalSales
        '
        Me.nlchkLoadExternalSales.AutoSize = True
        Me.nlchkLoadExternalSales.BackColor = System.Drawing.Color.Transparent
        Me.nlchkLoadExternalSales.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkLoadExternalSales.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkLoadExternalSales.Highlight = False
        Me.nlchkLoadExternalSales.Location = New System.Drawing.Point(17, 6)
        Me.nlchkLoadExternalSales.Name = CStr(LookupByCode(919216))
        Me.nlchkLoadExternalSales.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkLoadExternalSales.Size = New System.Drawing.Size(456, 33)
        Me.nlchkLoadExternalSales.TabIndex = 1
        Me.nlchkLoadExternalSales.Text = CStr(LookupByCode(380600))
        Me.nlchkLoadExternalSales.UseVisualStyleBackColor = False
        '
        'nlpnlTop
        '
        Me.nlpnlTop.Controls.Add(Me.nlcbSalesType)
        Me.nlpnlTop.Controls.Add(Me.nllblSelectPOS)
        Me.nlpnlTop.Controls.Add(Me.nlpnlDoshii)
        Me.nlpnlTop.Controls.Add(Me.nlpnlServer)
        Me.nlpnlTop.Controls.Add(Me.nlpnlMYOB)
        Me.nlpnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpnlTop.Location = New System.Drawing.Point(0, 0)
        Me.nlpnlTop.Name = StringTable.StringTable.GetMessageText(919264)
        Me.nlpnlTop.Size = New System.Drawing.Size(852, 144)
        Me.nlpnlTop.TabIndex = 1
        '
        'nlcbSalesType
        '
        Me.nlcbSalesType.CheckBoxes = False
        Me.nlcbSalesType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcbSalesType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcbSalesType.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcbSalesType.ForceAtLeastOneCheck = False
        Me.nlcbSalesType.ForceRounded = False
        Me.nlcbSalesType.FormattingEnabled = True
        Me.nlcbSalesType.Highlight = False
        Me.nlcbSalesType.InvertBorder = False
        Me.nlcbSalesType.Items.AddRange(New Object() {LookupByCode(188930), StringTable.StringTable.GetMessageText(188946), StringTable.StringTable.GetMessageText(188970), LookupByCode(188998)})
        Me.nlcbSalesType.Location = New System.Drawing.Point(222, 12)
        Me.nlcbSalesType.Name = CStr(LookupByCode(919284))
        Me.nlcbSalesType.PopupThreshold = 0
        Me.nlcbSalesType.Size = New System.Drawing.Size(196, 30)
        Me.nlcbSalesType.Style = NewCombo.NewComboStyle.NORMAL
        Me.nlcbSalesType.TabIndex = 1
        Me.nlcbSalesType.TextDisplayPrefix = ""
        '
        'nllblSelectPOS
        '
        Me.nllblSelectPOS.AutoSize = True
        Me.nllblSelectPOS.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblSelectPOS.Location = New System.Drawing.Point(29, 21)
        Me.nllblSelectPOS.Name = StringTable.StringTable.GetMessageText(919314)
        Me.nllblSelectPOS.Size = New System.Drawing.Size(187, 18)
        Me.nllblSelectPOS.TabIndex = 0
        Me.nllblSelectPOS.Text = StringTable.StringTable.GetMessageText(381030)
        '
        'nlpnlDoshii
        '
        Me.nlpnlDoshii.Controls.Add(Me.ntbClientID)
        Me.nlpnlDoshii.Controls.Add(Me.nlblClientID)
        Me.nlpnlDoshii.Controls.Add(Me.ntbClientSecret)
        Me.nlpnlDoshii.Controls.Add(Me.nlblClientSecret)
        Me.nlpnlDoshii.Controls.Add(Me.nltxtVenueID)
        Me.nlpnlDoshii.Controls.Add(Me.NewLabel2)
        Me.nlpnlDoshii.Location = New System.Drawing.Point(19, 47)
        Me.nlpnlDoshii.Name = StringTable.StringTable.GetMessageText(919346)
        Me.nlpnlDoshii.Size = New System.Drawing.Size(826, 90)
        Me.nlpnlDoshii.TabIndex = 6
        Me.nlpnlDoshii.Visible = False
        '
        'ntbClientID
        '
        Me.ntbClientID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbClientID.EditMaskActual = Nothing
        Me.ntbClientID.EnableScrollBar = False
        Me.ntbClientID.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbClientID.HintText = ""
        Me.ntbClientID.Location = New System.Drawing.Point(463, 7)
        Me.ntbClientID.Multiline = True
        Me.ntbClientID.MultilineNewLook = False
        Me.ntbClientID.Name = CStr(LookupByCode(919372))
        Me.ntbClientID.ReadOnly = True
        Me.ntbClientID.ReadOnlyNewLook = False
        Me.ntbClientID.Size = New System.Drawing.Size(196, 33)
        Me.ntbClientID.TabIndex = 11
        Me.ntbClientID.TabStop = False
        Me.ntbClientID.UsePasswordChar = False
        Me.ntbClientID.Visible = False
        '
        'nlblClientID
        '
        Me.nlblClientID.AutoSize = True
        Me.nlblClientID.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblClientID.Location = New System.Drawing.Point(377, 14)
        Me.nlblClientID.Name = CStr(LookupByCode(919398))
        Me.nlblClientID.Size = New System.Drawing.Size(68, 18)
        Me.nlblClientID.TabIndex = 10
        Me.nlblClientID.Text = StringTable.StringTable.GetMessageText(382960)
        Me.nlblClientID.Visible = False
        '
        'ntbClientSecret
        '
        Me.ntbClientSecret.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbClientSecret.EditMaskActual = Nothing
        Me.ntbClientSecret.EnableScrollBar = False
        Me.ntbClientSecret.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbClientSecret.HintText = ""
        Me.ntbClientSecret.Location = New System.Drawing.Point(463, 50)
        Me.ntbClientSecret.Multiline = True
        Me.ntbClientSecret.MultilineNewLook = False
        Me.ntbClientSecret.Name = CStr(LookupByCode(919426))
        Me.ntbClientSecret.ReadOnly = True
        Me.ntbClientSecret.ReadOnlyNewLook = False
        Me.ntbClientSecret.Size = New System.Drawing.Size(196, 33)
        Me.ntbClientSecret.TabIndex = 11
        Me.ntbClientSecret.TabStop = False
        Me.ntbClientSecret.UsePasswordChar = False
        Me.ntbClientSecret.Visible = False
        '
        'nlblClientSecret
        '
        Me.nlblClientSecret.AutoSize = True
        Me.nlblClientSecret.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblClientSecret.Location = New System.Drawing.Point(351, 58)
        Me.nlblClientSecret.Name = StringTable.StringTable.GetMessageText(919460)
        Me.nlblClientSecret.Size = New System.Drawing.Size(97, 18)
        Me.nlblClientSecret.TabIndex = 10
        Me.nlblClientSecret.Text = StringTable.StringTable.GetMessageText(383042)
        Me.nlblClientSecret.Visible = False
        '
        'nltxtVenueID
        '
        Me.nltxtVenueID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtVenueID.EditMaskActual = Nothing
        Me.nltxtVenueID.EnableScrollBar = False
        Me.nltxtVenueID.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtVenueID.HintText = ""
        Me.nltxtVenueID.Location = New System.Drawing.Point(123, 6)
        Me.nltxtVenueID.Multiline = True
        Me.nltxtVenueID.MultilineNewLook = False
        Me.nltxtVenueID.Name = CStr(LookupByCode(919496))
        Me.nltxtVenueID.ReadOnly = True
        Me.nltxtVenueID.ReadOnlyNewLook = False
        Me.nltxtVenueID.Size = New System.Drawing.Size(196, 33)
        Me.nltxtVenueID.TabIndex = 9
        Me.nltxtVenueID.TabStop = False
        Me.nltxtVenueID.UsePasswordChar = False
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(18, 14)
        Me.NewLabel2.Name = StringTable.StringTable.GetMessageText(221648)
        Me.NewLabel2.Size = New System.Drawing.Size(70, 18)
        Me.NewLabel2.TabIndex = 8
        Me.NewLabel2.Text = CStr(LookupByCode(382552))
        '
        'nlpnlServer
        '
        Me.nlpnlServer.Controls.Add(Me.nckEnableAPI)
        Me.nlpnlServer.Controls.Add(Me.ntbStoreCode)
        Me.nlpnlServer.Controls.Add(Me.nlblStoreCode)
        Me.nlpnlServer.Controls.Add(Me.nltxtServerName)
        Me.nlpnlServer.Controls.Add(Me.nllblServerName)
        Me.nlpnlServer.Location = New System.Drawing.Point(17, 48)
        Me.nlpnlServer.Name = StringTable.StringTable.GetMessageText(919524)
        Me.nlpnlServer.Size = New System.Drawing.Size(826, 90)
        Me.nlpnlServer.TabIndex = 2
        '
        'nckEnableAPI
        '
        Me.nckEnableAPI.Controls.Add(Me.ntbStoreID)
        Me.nckEnableAPI.Controls.Add(Me.nlblStoreID)
        Me.nckEnableAPI.Font = New System.Drawing.Font(CStr(LookupByCode(213860)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckEnableAPI.HideContainer = False
        Me.nckEnableAPI.Location = New System.Drawing.Point(356, 7)
        Me.nckEnableAPI.Margin = New System.Windows.Forms.Padding(4)
        Me.nckEnableAPI.Name = StringTable.StringTable.GetMessageText(919550)
        Me.nckEnableAPI.Size = New System.Drawing.Size(391, 77)
        Me.nckEnableAPI.TabIndex = 5
        Me.nckEnableAPI.Text = CStr(LookupByCode(919578))
        Me.nckEnableAPI.Visible = False
        '
        'ntbStoreID
        '
        Me.ntbStoreID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbStoreID.EditMaskActual = Nothing
        Me.ntbStoreID.EnableScrollBar = False
        Me.ntbStoreID.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbStoreID.HintText = CStr(LookupByCode(919596))
        Me.ntbStoreID.Location = New System.Drawing.Point(149, 30)
        Me.ntbStoreID.Multiline = True
        Me.ntbStoreID.MultilineNewLook = False
        Me.ntbStoreID.Name = CStr(LookupByCode(919618))
        Me.ntbStoreID.ReadOnly = True
        Me.ntbStoreID.ReadOnlyNewLook = False
        Me.ntbStoreID.Size = New System.Drawing.Size(196, 33)
        Me.ntbStoreID.TabIndex = 9
        Me.ntbStoreID.TabStop = False
        Me.ntbStoreID.UsePasswordChar = False
        '
        'nlblStoreID
        '
        Me.nlblStoreID.AutoSize = True
        Me.nlblStoreID.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblStoreID.Location = New System.Drawing.Point(44, 38)
        Me.nlblStoreID.Name = StringTable.StringTable.GetMessageText(919642)
        Me.nlblStoreID.Size = New System.Drawing.Size(64, 18)
        Me.nlblStoreID.TabIndex = 8
        Me.nlblStoreID.Text = CStr(LookupByCode(919668))
        '
        'ntbStoreCode
        '
        Me.ntbStoreCode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbStoreCode.EditMaskActual = Nothing
        Me.ntbStoreCode.EnableScrollBar = False
        Me.ntbStoreCode.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbStoreCode.HintText = CStr(LookupByCode(89778))
        Me.ntbStoreCode.Location = New System.Drawing.Point(131, 48)
        Me.ntbStoreCode.Multiline = True
        Me.ntbStoreCode.MultilineNewLook = False
        Me.ntbStoreCode.Name = StringTable.StringTable.GetMessageText(919688)
        Me.ntbStoreCode.ReadOnly = True
        Me.ntbStoreCode.ReadOnlyNewLook = False
        Me.ntbStoreCode.Size = New System.Drawing.Size(196, 33)
        Me.ntbStoreCode.TabIndex = 4
        Me.ntbStoreCode.TabStop = False
        Me.ntbStoreCode.Text = CStr(LookupByCode(139650))
        Me.ntbStoreCode.UsePasswordChar = False
        '
        'nlblStoreCode
        '
        Me.nlblStoreCode.AutoSize = True
        Me.nlblStoreCode.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblStoreCode.Location = New System.Drawing.Point(26, 56)
        Me.nlblStoreCode.Name = CStr(LookupByCode(919716))
        Me.nlblStoreCode.Size = New System.Drawing.Size(85, 18)
        Me.nlblStoreCode.TabIndex = 3
        Me.nlblStoreCode.Text = CStr(LookupByCode(389858))
        '
        'nltxtServerName
        '
        Me.nltxtServerName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtServerName.EditMaskActual = Nothing
        Me.nltxtServerName.EnableScrollBar = False
        Me.nltxtServerName.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtServerName.HintText = CStr(LookupByCode(89778))
        Me.nltxtServerName.Location = New System.Drawing.Point(131, 6)
        Me.nltxtServerName.Multiline = True
        Me.nltxtServerName.MultilineNewLook = False
        Me.nltxtServerName.Name = CStr(LookupByCode(919746))
        Me.nltxtServerName.ReadOnly = True
        Me.nltxtServerName.ReadOnlyNewLook = False
        Me.nltxtServerName.Size = New System.Drawing.Size(196, 33)
        Me.nltxtServerName.TabIndex = 2
        Me.nltxtServerName.TabStop = False
        Me.nltxtServerName.UsePasswordChar = False
        '
        'nllblServerName
        '
        Me.nllblServerName.AutoSize = True
        Me.nllblServerName.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblServerName.Location = New System.Drawing.Point(26, 14)
        Me.nllblServerName.Name = CStr(LookupByCode(919780))
        Me.nllblServerName.Size = New System.Drawing.Size(97, 18)
        Me.nllblServerName.TabIndex = 1
        Me.nllblServerName.Text = StringTable.StringTable.GetMessageText(919814)
        '
        'nlpnlMYOB
        '
        Me.nlpnlMYOB.Controls.Add(Me.nlbtnUnlink)
        Me.nlpnlMYOB.Controls.Add(Me.nllblPassword)
        Me.nlpnlMYOB.Controls.Add(Me.NewLabel1)
        Me.nlpnlMYOB.Controls.Add(Me.nltxtPassword)
        Me.nlpnlMYOB.Controls.Add(Me.nltxtUsername)
        Me.nlpnlMYOB.Controls.Add(Me.nbtRefreshCompanyFiles)
        Me.nlpnlMYOB.Controls.Add(Me.ncbCompanyFiles)
        Me.nlpnlMYOB.Location = New System.Drawing.Point(19, 49)
        Me.nlpnlMYOB.Name = StringTable.StringTable.GetMessageText(919840)
        Me.nlpnlMYOB.Size = New System.Drawing.Size(824, 89)
        Me.nlpnlMYOB.TabIndex = 5
        Me.nlpnlMYOB.Visible = False
        '
        'nlbtnUnlink
        '
        Me.nlbtnUnlink.FlatAppearance.BorderSize = 0
        Me.nlbtnUnlink.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnUnlink.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnUnlink.Highlight = False
        Me.nlbtnUnlink.InvertBorder = False
        Me.nlbtnUnlink.Location = New System.Drawing.Point(599, 51)
        Me.nlbtnUnlink.Name = CStr(LookupByCode(919862))
        Me.nlbtnUnlink.OverrideButtonColours = False
        Me.nlbtnUnlink.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnUnlink.Size = New System.Drawing.Size(208, 33)
        Me.nlbtnUnlink.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnUnlink.TabIndex = 9
        Me.nlbtnUnlink.Text = CStr(LookupByCode(382636))
        Me.nlbtnUnlink.UseVisualStyleBackColor = False
        Me.nlbtnUnlink.VeryRound = False
        '
        'nllblPassword
        '
        Me.nllblPassword.AutoSize = True
        Me.nllblPassword.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblPassword.Location = New System.Drawing.Point(331, 16)
        Me.nllblPassword.Name = CStr(LookupByCode(859352))
        Me.nllblPassword.Size = New System.Drawing.Size(79, 18)
        Me.nllblPassword.TabIndex = 8
        Me.nllblPassword.Text = StringTable.StringTable.GetMessageText(219640)
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(11, 16)
        Me.NewLabel1.Name = CStr(LookupByCode(35434))
        Me.NewLabel1.Size = New System.Drawing.Size(81, 18)
        Me.NewLabel1.TabIndex = 7
        Me.NewLabel1.Text = StringTable.StringTable.GetMessageText(216244)
        '
        'nltxtPassword
        '
        Me.nltxtPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtPassword.EditMaskActual = Nothing
        Me.nltxtPassword.EnableScrollBar = False
        Me.nltxtPassword.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtPassword.HintText = ""
        Me.nltxtPassword.Location = New System.Drawing.Point(419, 8)
        Me.nltxtPassword.Multiline = True
        Me.nltxtPassword.MultilineNewLook = False
        Me.nltxtPassword.Name = CStr(LookupByCode(859492))
        Me.nltxtPassword.ReadOnly = True
        Me.nltxtPassword.ReadOnlyNewLook = False
        Me.nltxtPassword.Size = New System.Drawing.Size(222, 33)
        Me.nltxtPassword.TabIndex = 6
        Me.nltxtPassword.TabStop = False
        Me.nltxtPassword.UsePasswordChar = False
        '
        'nltxtUsername
        '
        Me.nltxtUsername.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtUsername.EditMaskActual = Nothing
        Me.nltxtUsername.EnableScrollBar = False
        Me.nltxtUsername.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtUsername.HintText = ""
        Me.nltxtUsername.Location = New System.Drawing.Point(96, 8)
        Me.nltxtUsername.Multiline = True
        Me.nltxtUsername.MultilineNewLook = False
        Me.nltxtUsername.Name = CStr(LookupByCode(859462))
        Me.nltxtUsername.ReadOnly = True
        Me.nltxtUsername.ReadOnlyNewLook = False
        Me.nltxtUsername.Size = New System.Drawing.Size(222, 33)
        Me.nltxtUsername.TabIndex = 5
        Me.nltxtUsername.TabStop = False
        Me.nltxtUsername.UsePasswordChar = False
        '
        'nbtRefreshCompanyFiles
        '
        Me.nbtRefreshCompanyFiles.FlatAppearance.BorderSize = 0
        Me.nbtRefreshCompanyFiles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtRefreshCompanyFiles.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtRefreshCompanyFiles.Highlight = False
        Me.nbtRefreshCompanyFiles.InvertBorder = False
        Me.nbtRefreshCompanyFiles.Location = New System.Drawing.Point(384, 51)
        Me.nbtRefreshCompanyFiles.Name = CStr(LookupByCode(919888))
        Me.nbtRefreshCompanyFiles.OverrideButtonColours = False
        Me.nbtRefreshCompanyFiles.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtRefreshCompanyFiles.Size = New System.Drawing.Size(208, 33)
        Me.nbtRefreshCompanyFiles.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtRefreshCompanyFiles.TabIndex = 3
        Me.nbtRefreshCompanyFiles.Text = CStr(LookupByCode(382752))
        Me.nbtRefreshCompanyFiles.UseVisualStyleBackColor = False
        Me.nbtRefreshCompanyFiles.VeryRound = False
        '
        'ncbCompanyFiles
        '
        Me.ncbCompanyFiles.CheckBoxes = False
        Me.ncbCompanyFiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncbCompanyFiles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncbCompanyFiles.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncbCompanyFiles.ForceAtLeastOneCheck = False
        Me.ncbCompanyFiles.ForceRounded = False
        Me.ncbCompanyFiles.FormattingEnabled = True
        Me.ncbCompanyFiles.Highlight = False
        Me.ncbCompanyFiles.InvertBorder = False
        Me.ncbCompanyFiles.Location = New System.Drawing.Point(14, 53)
        Me.ncbCompanyFiles.Name = StringTable.StringTable.GetMessageText(919936)
        Me.ncbCompanyFiles.PopupThreshold = 0
        Me.ncbCompanyFiles.Size = New System.Drawing.Size(363, 30)
        Me.ncbCompanyFiles.Style = NewCombo.NewComboStyle.NORMAL
        Me.ncbCompanyFiles.TabIndex = 4
        Me.ncbCompanyFiles.TextDisplayPrefix = ""
        '
        'nlpnlSelect
        '
        Me.nlpnlSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpnlSelect.Controls.Add(Me.nlchkEnableInterface)
        Me.nlpnlSelect.Location = New System.Drawing.Point(14, 70)
        Me.nlpnlSelect.Name = CStr(LookupByCode(919970))
        Me.nlpnlSelect.Size = New System.Drawing.Size(852, 46)
        Me.nlpnlSelect.TabIndex = 0
        '
        'nlchkEnableInterface
        '
        Me.nlchkEnableInterface.AutoSize = True
        Me.nlchkEnableInterface.BackColor = System.Drawing.Color.Transparent
        Me.nlchkEnableInterface.Font = New System.Drawing.Font(CStr(LookupByCode(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkEnableInterface.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkEnableInterface.Highlight = False
        Me.nlchkEnableInterface.Location = New System.Drawing.Point(17, 8)
        Me.nlchkEnableInterface.Name = StringTable.StringTable.GetMessageText(919996)
        Me.nlchkEnableInterface.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkEnableInterface.Size = New System.Drawing.Size(199, 33)
        Me.nlchkEnableInterface.TabIndex = 0
        Me.nlchkEnableInterface.Text = CStr(LookupByCode(382886))
        Me.nlchkEnableInterface.UseVisualStyleBackColor = False
        '
        'frmNewLookSalesSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(880, 824)
        Me.Controls.Add(Me.nlpnlSelect)
        Me.Controls.Add(Me.nlpnlSettings)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(200, 111)
        Me.Name = CStr(LookupByCode(920040))
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.Text = CStr(LookupByCode(920040))
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nlpnlSettings, 0)
        Me.Controls.SetChildIndex(Me.nlpnlSelect, 0)
        Me.Controls.SetChildIndex(Me.pnlButtons, 0)
        Me.Controls.SetChildIndex(Me.pnlchk, 0)
        Me.Controls.SetChildIndex(Me.pnlSettings, 0)
        Me.pnlRalderex.ResumeLayout(False)
        Me.pnlRalderex.PerformLayout()
        Me.tcDepts.ResumeLayout(False)
        Me.tpDeptLinking.ResumeLayout(False)
        Me.tpDeptLinking.PerformLayout()
        Me.pnldeptlinks.ResumeLayout(False)
        Me.pnlbottom.ResumeLayout(False)
        Me.pnlbottom.PerformLayout()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlSettings.ResumeLayout(False)
        Me.pnlchk.ResumeLayout(False)
        Me.pnlchk.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlDoshii.ResumeLayout(False)
        Me.pnlDoshii.PerformLayout()
        Me.nlpnlSettings.ResumeLayout(False)
        Me.nlpnlDepts.ResumeLayout(False)
        Me.nlpnlDepts.PerformLayout()
        Me.nlpnlDeptLinks.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.nlpnlTop.ResumeLayout(False)
        Me.nlpnlTop.PerformLayout()
        Me.nlpnlDoshii.ResumeLayout(False)
        Me.nlpnlDoshii.PerformLayout()
        Me.nlpnlServer.ResumeLayout(False)
        Me.nlpnlServer.PerformLayout()
        Me.nckEnableAPI.ResumeLayout(False)
        Me.nckEnableAPI.PerformLayout()
        Me.nlpnlMYOB.ResumeLayout(False)
        Me.nlpnlMYOB.PerformLayout()
        Me.nlpnlSelect.ResumeLayout(False)
        Me.nlpnlSelect.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

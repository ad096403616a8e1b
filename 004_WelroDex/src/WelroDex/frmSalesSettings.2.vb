' Lays out the sales settings dialog: interface panels above a department-linking tab, with OK and
' Cancel docked below.
Namespace WelroDex
Partial Public Class frmSalesSettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.lblServerName = New System.Windows.Forms.Label()
        Me.chkLoadExternalSales = New System.Windows.Forms.CheckBox()
        Me.cbSalesType = New System.Windows.Forms.ComboBox()
        Me.pnlRalderex = New System.Windows.Forms.Panel()
        Me.chkUseAPI = New WelroDex.uctGroupCheck()
        Me.txtStoreID = New System.Windows.Forms.TextBox()
        Me.lblStoreID = New System.Windows.Forms.Label()
        Me.txtPharmacyCode = New System.Windows.Forms.TextBox()
        Me.lblPharmacyCode = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblDeptdef = New System.Windows.Forms.Label()
        Me.tabDepts = New System.Windows.Forms.TabControl()
        Me.tpDeptLinking = New System.Windows.Forms.TabPage()
        Me.btnClearall = New System.Windows.Forms.Button()
        Me.btnScanPosUnits = New System.Windows.Forms.Button()
        Me.pnldeptlinks = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmbTills = New WelroDex.ucChkcombo()
        Me.lblForTxtTill = New System.Windows.Forms.Label()
        Me.txtPosUnit = New System.Windows.Forms.TextBox()
        Me.lblDeptLink = New System.Windows.Forms.Label()
        Me.cmbDepttoLink = New System.Windows.Forms.ComboBox()
        Me.lblforCmb = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lbCurrentUnits = New System.Windows.Forms.CheckedListBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.cmbMoveToDept = New System.Windows.Forms.ComboBox()
        Me.btnmoveUnitsTo = New System.Windows.Forms.Button()
        Me.lblposnotlinked = New System.Windows.Forms.Label()
        Me.cmbDefaultDept = New System.Windows.Forms.ComboBox()
        Me.pnlSettings = New System.Windows.Forms.Panel()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.pnlDoshii = New System.Windows.Forms.Panel()
        Me.lblVenueID = New System.Windows.Forms.Label()
        Me.txtVenueID = New System.Windows.Forms.TextBox()
        Me.pnlMYOB = New System.Windows.Forms.Panel()
        Me.btnUnlink = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.cbCompanyFiles = New System.Windows.Forms.ComboBox()
        Me.btnRefreshCompanyFiles = New System.Windows.Forms.Button()
        Me.pnlbottom = New System.Windows.Forms.Panel()
        Me.pnlchk = New System.Windows.Forms.Panel()
        Me.chkEnableInterface = New System.Windows.Forms.CheckBox()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.lblClientID = New System.Windows.Forms.Label()
        Me.txtClientID = New System.Windows.Forms.TextBox()
        Me.lblClientSecret = New System.Windows.Forms.Label()
        Me.txtSecret = New System.Windows.Forms.TextBox()
        Me.pnlRalderex.SuspendLayout()
        Me.chkUseAPI.SuspendLayout()
        Me.tabDepts.SuspendLayout()
        Me.tpDeptLinking.SuspendLayout()
        Me.pnldeptlinks.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlSettings.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlDoshii.SuspendLayout()
        Me.pnlMYOB.SuspendLayout()
        Me.pnlbottom.SuspendLayout()
        Me.pnlchk.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(703, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 21)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(609, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 21)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtServerName
        '
        Me.txtServerName.Location = New System.Drawing.Point(116, 8)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(214, 20)
        Me.txtServerName.TabIndex = 7
        Me.txtServerName.Text = ""
        '
        'lblServerName
        '
        Me.lblServerName.AutoSize = True
        Me.lblServerName.Location = New System.Drawing.Point(24, 11)
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Size = New System.Drawing.Size(72, 13)
        Me.lblServerName.TabIndex = 8
        Me.lblServerName.Text = ""
        '
        'chkLoadExternalSales
        '
        Me.chkLoadExternalSales.AutoSize = True
        Me.chkLoadExternalSales.Location = New System.Drawing.Point(13, 12)
        Me.chkLoadExternalSales.Name = "chkLoadExternalSales"
        Me.chkLoadExternalSales.Size = New System.Drawing.Size(299, 17)
        Me.chkLoadExternalSales.TabIndex = 10
        Me.chkLoadExternalSales.Text = "Load external sales data from all POS units into selected till(s)."
        Me.chkLoadExternalSales.UseVisualStyleBackColor = True
        '
        'cbSalesType
        '
        Me.cbSalesType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSalesType.FormattingEnabled = True
        Me.cbSalesType.Items.AddRange(New Object() {"Professional Pharmacy Solution", "Vision Pharmacy Solutions (Exact V4 Server Version)", "Vision Pharmacy Solutions (Vision Pharmacy)", "Sybiz POS", "Revolution POS Server", "MyPharmacy", "Cloud Phx"})
        Me.cbSalesType.Location = New System.Drawing.Point(155, 4)
        Me.cbSalesType.Name = "cbSalesType"
        Me.cbSalesType.Size = New System.Drawing.Size(193, 21)
        Me.cbSalesType.TabIndex = 11
        '
        'pnlRalderex
        '
        Me.pnlRalderex.Controls.Add(Me.chkUseAPI)
        Me.pnlRalderex.Controls.Add(Me.txtPharmacyCode)
        Me.pnlRalderex.Controls.Add(Me.lblPharmacyCode)
        Me.pnlRalderex.Controls.Add(Me.txtServerName)
        Me.pnlRalderex.Controls.Add(Me.lblServerName)
        Me.pnlRalderex.Location = New System.Drawing.Point(13, 29)
        Me.pnlRalderex.Name = "pnlRalderex"
        Me.pnlRalderex.Size = New System.Drawing.Size(565, 77)
        Me.pnlRalderex.TabIndex = 12
        '
        'chkUseAPI
        '
        Me.chkUseAPI.Controls.Add(Me.txtStoreID)
        Me.chkUseAPI.Controls.Add(Me.lblStoreID)
        Me.chkUseAPI.HideContainer = False
        Me.chkUseAPI.Location = New System.Drawing.Point(336, 7)
        Me.chkUseAPI.Name = "chkUseAPI"
        Me.chkUseAPI.Size = New System.Drawing.Size(207, 62)
        Me.chkUseAPI.TabIndex = 13
        Me.chkUseAPI.Text = ""
        '
        'txtStoreID
        '
        Me.txtStoreID.Location = New System.Drawing.Point(94, 32)
        Me.txtStoreID.Name = "txtStoreID"
        Me.txtStoreID.Size = New System.Drawing.Size(64, 20)
        Me.txtStoreID.TabIndex = 11
        '
        'lblStoreID
        '
        Me.lblStoreID.AutoSize = True
        Me.lblStoreID.Location = New System.Drawing.Point(20, 35)
        Me.lblStoreID.Name = "lblStoreID"
        Me.lblStoreID.Size = New System.Drawing.Size(49, 13)
        Me.lblStoreID.TabIndex = 12
        Me.lblStoreID.Text = ""
        '
        'txtPharmacyCode
        '
        Me.txtPharmacyCode.Location = New System.Drawing.Point(116, 35)
        Me.txtPharmacyCode.Name = "txtPharmacyCode"
        Me.txtPharmacyCode.Size = New System.Drawing.Size(64, 20)
        Me.txtPharmacyCode.TabIndex = 9
        Me.txtPharmacyCode.Text = ""
        '
        'lblPharmacyCode
        '
        Me.lblPharmacyCode.AutoSize = True
        Me.lblPharmacyCode.Location = New System.Drawing.Point(11, 38)
        Me.lblPharmacyCode.Name = "lblPharmacyCode"
        Me.lblPharmacyCode.Size = New System.Drawing.Size(85, 13)
        Me.lblPharmacyCode.TabIndex = 10
        Me.lblPharmacyCode.Text = "Pharmacy Code:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Pos Interface being used"
        '
        'lblDeptdef
        '
        Me.lblDeptdef.AutoSize = True
        Me.lblDeptdef.Location = New System.Drawing.Point(6, 3)
        Me.lblDeptdef.Name = "lblDeptdef"
        Me.lblDeptdef.Size = New System.Drawing.Size(185, 13)
        Me.lblDeptdef.TabIndex = 0
        Me.lblDeptdef.Text = ""
        '
        'tabDepts
        '
        Me.tabDepts.Controls.Add(Me.tpDeptLinking)
        Me.tabDepts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabDepts.Location = New System.Drawing.Point(0, 114)
        Me.tabDepts.Name = "tabDepts"
        Me.tabDepts.SelectedIndex = 0
        Me.tabDepts.Size = New System.Drawing.Size(799, 286)
        Me.tabDepts.TabIndex = 0
        '
        'tpDeptLinking
        '
        Me.tpDeptLinking.Controls.Add(Me.btnClearall)
        Me.tpDeptLinking.Controls.Add(Me.btnScanPosUnits)
        Me.tpDeptLinking.Controls.Add(Me.pnldeptlinks)
        Me.tpDeptLinking.Controls.Add(Me.lblposnotlinked)
        Me.tpDeptLinking.Controls.Add(Me.cmbDefaultDept)
        Me.tpDeptLinking.Controls.Add(Me.lblDeptdef)
        Me.tpDeptLinking.Location = New System.Drawing.Point(4, 22)
        Me.tpDeptLinking.Name = "tpDeptLinking"
        Me.tpDeptLinking.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDeptLinking.Size = New System.Drawing.Size(791, 260)
        Me.tpDeptLinking.TabIndex = 0
        Me.tpDeptLinking.Text = ""
        Me.tpDeptLinking.UseVisualStyleBackColor = True
        '
        'btnClearall
        '
        Me.btnClearall.Location = New System.Drawing.Point(644, 18)
        Me.btnClearall.Name = "btnClearall"
        Me.btnClearall.Size = New System.Drawing.Size(75, 24)
        Me.btnClearall.TabIndex = 8
        Me.btnClearall.Text = "Clear All"
        Me.btnClearall.UseVisualStyleBackColor = True
        '
        'btnScanPosUnits
        '
        Me.btnScanPosUnits.Location = New System.Drawing.Point(474, 18)
        Me.btnScanPosUnits.Name = "btnScanPosUnits"
        Me.btnScanPosUnits.Size = New System.Drawing.Size(134, 23)
        Me.btnScanPosUnits.TabIndex = 7
        Me.btnScanPosUnits.Text = ""
        Me.btnScanPosUnits.UseVisualStyleBackColor = True
        '
        'pnldeptlinks
        '
        Me.pnldeptlinks.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnldeptlinks.Controls.Add(Me.Panel1)
        Me.pnldeptlinks.Controls.Add(Me.Panel2)
        Me.pnldeptlinks.Controls.Add(Me.Panel3)
        Me.pnldeptlinks.Location = New System.Drawing.Point(9, 59)
        Me.pnldeptlinks.Name = "pnldeptlinks"
        Me.pnldeptlinks.Padding = New System.Windows.Forms.Padding(5)
        Me.pnldeptlinks.Size = New System.Drawing.Size(763, 199)
        Me.pnldeptlinks.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmbTills)
        Me.Panel1.Controls.Add(Me.lblForTxtTill)
        Me.Panel1.Controls.Add(Me.txtPosUnit)
        Me.Panel1.Controls.Add(Me.lblDeptLink)
        Me.Panel1.Controls.Add(Me.cmbDepttoLink)
        Me.Panel1.Controls.Add(Me.lblforCmb)
        Me.Panel1.Controls.Add(Me.btnAdd)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(5, 5)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(753, 46)
        Me.Panel1.TabIndex = 15
        '
        'cmbTills
        '
        Me.cmbTills._AllowResizing = True
        Me.cmbTills._CheckOnClick = True
        Me.cmbTills._CollapsedHeight = 22
        Me.cmbTills._DelaySelectedIndexChangeUntilCollapse = False
        Me.cmbTills._EmptylistText = ""
        Me.cmbTills._ForceBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.cmbTills._InitialDropDownItemsCount = 10
        Me.cmbTills._MimicDropDownSingleSelect = False
        Me.cmbTills._SelectedIndex = -1
        Me.cmbTills._SelectedItem = Nothing
        Me.cmbTills._ShowSelectAll = True
        Me.cmbTills._SortedList = True
        Me.cmbTills.DataSource = Nothing
        Me.cmbTills.DisplayMember = ""
        Me.cmbTills.LoadingData = False
        Me.cmbTills.Location = New System.Drawing.Point(212, 20)
        Me.cmbTills.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbTills.Name = "cmbTills"
        Me.cmbTills.Size = New System.Drawing.Size(261, 25)
        Me.cmbTills.TabIndex = 12
        Me.cmbTills.ValueMember = ""
        '
        'lblForTxtTill
        '
        Me.lblForTxtTill.AutoSize = True
        Me.lblForTxtTill.Location = New System.Drawing.Point(406, 3)
        Me.lblForTxtTill.Name = "lblForTxtTill"
        Me.lblForTxtTill.Size = New System.Drawing.Size(286, 13)
        Me.lblForTxtTill.TabIndex = 11
        Me.lblForTxtTill.Text = ""
        '
        'txtPosUnit
        '
        Me.txtPosUnit.Location = New System.Drawing.Point(498, 17)
        Me.txtPosUnit.Name = "txtPosUnit"
        Me.txtPosUnit.Size = New System.Drawing.Size(135, 20)
        Me.txtPosUnit.TabIndex = 10
        '
        'lblDeptLink
        '
        Me.lblDeptLink.AutoSize = True
        Me.lblDeptLink.Location = New System.Drawing.Point(5, 3)
        Me.lblDeptLink.Name = "lblDeptLink"
        Me.lblDeptLink.Size = New System.Drawing.Size(148, 13)
        Me.lblDeptLink.TabIndex = 2
        Me.lblDeptLink.Text = "Label3"
        '
        'cmbDepttoLink
        '
        Me.cmbDepttoLink.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDepttoLink.FormattingEnabled = True
        Me.cmbDepttoLink.Location = New System.Drawing.Point(9, 20)
        Me.cmbDepttoLink.Name = "cmbDepttoLink"
        Me.cmbDepttoLink.Size = New System.Drawing.Size(180, 21)
        Me.cmbDepttoLink.TabIndex = 3
        '
        'lblforCmb
        '
        Me.lblforCmb.AutoSize = True
        Me.lblforCmb.Location = New System.Drawing.Point(209, 2)
        Me.lblforCmb.Name = "lblforCmb"
        Me.lblforCmb.Size = New System.Drawing.Size(191, 13)
        Me.lblforCmb.TabIndex = 4
        Me.lblforCmb.Text = "Select Company file in your POS system."
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(675, 17)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 6
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.lbCurrentUnits)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(5, 5)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(753, 134)
        Me.Panel2.TabIndex = 16
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 54)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(328, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = ""
        '
        'lbCurrentUnits
        '
        Me.lbCurrentUnits.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbCurrentUnits.CheckOnClick = True
        Me.lbCurrentUnits.ColumnWidth = 150
        Me.lbCurrentUnits.FormattingEnabled = True
        Me.lbCurrentUnits.Location = New System.Drawing.Point(9, 70)
        Me.lbCurrentUnits.MultiColumn = True
        Me.lbCurrentUnits.Name = "lbCurrentUnits"
        Me.lbCurrentUnits.Size = New System.Drawing.Size(725, 19)
        Me.lbCurrentUnits.TabIndex = 11
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.btnRemove)
        Me.Panel3.Controls.Add(Me.cmbMoveToDept)
        Me.Panel3.Controls.Add(Me.btnmoveUnitsTo)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(5, 139)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(753, 55)
        Me.Panel3.TabIndex = 17
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(117, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(334, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Label2"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(9, 22)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 24)
        Me.btnRemove.TabIndex = 7
        Me.btnRemove.Text = ""
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'cmbMoveToDept
        '
        Me.cmbMoveToDept.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMoveToDept.FormattingEnabled = True
        Me.cmbMoveToDept.Location = New System.Drawing.Point(120, 25)
        Me.cmbMoveToDept.Name = "cmbMoveToDept"
        Me.cmbMoveToDept.Size = New System.Drawing.Size(180, 21)
        Me.cmbMoveToDept.TabIndex = 13
        '
        'btnmoveUnitsTo
        '
        Me.btnmoveUnitsTo.Location = New System.Drawing.Point(327, 22)
        Me.btnmoveUnitsTo.Name = "btnmoveUnitsTo"
        Me.btnmoveUnitsTo.Size = New System.Drawing.Size(75, 24)
        Me.btnmoveUnitsTo.TabIndex = 12
        Me.btnmoveUnitsTo.Text = "Move Selected Units to"
        Me.btnmoveUnitsTo.UseVisualStyleBackColor = True
        '
        'lblposnotlinked
        '
        Me.lblposnotlinked.AutoSize = True
        Me.lblposnotlinked.Location = New System.Drawing.Point(205, 23)
        Me.lblposnotlinked.Name = "lblposnotlinked"
        Me.lblposnotlinked.Size = New System.Drawing.Size(215, 13)
        Me.lblposnotlinked.TabIndex = 3
        Me.lblposnotlinked.Text = "Interface Type:"
        '
        'cmbDefaultDept
        '
        Me.cmbDefaultDept.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDefaultDept.FormattingEnabled = True
        Me.cmbDefaultDept.Location = New System.Drawing.Point(9, 20)
        Me.cmbDefaultDept.Name = "cmbDefaultDept"
        Me.cmbDefaultDept.Size = New System.Drawing.Size(180, 21)
        Me.cmbDefaultDept.TabIndex = 1
        '
        'pnlSettings
        '
        Me.pnlSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSettings.Controls.Add(Me.tabDepts)
        Me.pnlSettings.Controls.Add(Me.pnlTop)
        Me.pnlSettings.Controls.Add(Me.pnlbottom)
        Me.pnlSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSettings.Location = New System.Drawing.Point(0, 44)
        Me.pnlSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Size = New System.Drawing.Size(801, 442)
        Me.pnlSettings.TabIndex = 9
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.pnlDoshii)
        Me.pnlTop.Controls.Add(Me.Label1)
        Me.pnlTop.Controls.Add(Me.cbSalesType)
        Me.pnlTop.Controls.Add(Me.pnlRalderex)
        Me.pnlTop.Controls.Add(Me.pnlMYOB)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Margin = New System.Windows.Forms.Padding(2, 26, 2, 2)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(799, 114)
        Me.pnlTop.TabIndex = 7
        '
        'pnlDoshii
        '
        Me.pnlDoshii.Controls.Add(Me.lblClientSecret)
        Me.pnlDoshii.Controls.Add(Me.txtSecret)
        Me.pnlDoshii.Controls.Add(Me.lblClientID)
        Me.pnlDoshii.Controls.Add(Me.txtClientID)
        Me.pnlDoshii.Controls.Add(Me.lblVenueID)
        Me.pnlDoshii.Controls.Add(Me.txtVenueID)
        Me.pnlDoshii.Location = New System.Drawing.Point(14, 28)
        Me.pnlDoshii.Name = "pnlDoshii"
        Me.pnlDoshii.Size = New System.Drawing.Size(565, 77)
        Me.pnlDoshii.TabIndex = 17
        Me.pnlDoshii.Visible = False
        '
        'lblVenueID
        '
        Me.lblVenueID.AutoSize = True
        Me.lblVenueID.Location = New System.Drawing.Point(13, 10)
        Me.lblVenueID.Name = "lblVenueID"
        Me.lblVenueID.Size = New System.Drawing.Size(52, 13)
        Me.lblVenueID.TabIndex = 12
        Me.lblVenueID.Text = "VenueID:"
        '
        'txtVenueID
        '
        Me.txtVenueID.Location = New System.Drawing.Point(71, 6)
        Me.txtVenueID.Name = "txtVenueID"
        Me.txtVenueID.Size = New System.Drawing.Size(151, 20)
        Me.txtVenueID.TabIndex = 11
        '
        'pnlMYOB
        '
        Me.pnlMYOB.Controls.Add(Me.btnUnlink)
        Me.pnlMYOB.Controls.Add(Me.Label4)
        Me.pnlMYOB.Controls.Add(Me.Label3)
        Me.pnlMYOB.Controls.Add(Me.txtPassword)
        Me.pnlMYOB.Controls.Add(Me.txtUsername)
        Me.pnlMYOB.Controls.Add(Me.cbCompanyFiles)
        Me.pnlMYOB.Controls.Add(Me.btnRefreshCompanyFiles)
        Me.pnlMYOB.Location = New System.Drawing.Point(13, 28)
        Me.pnlMYOB.Name = "pnlMYOB"
        Me.pnlMYOB.Size = New System.Drawing.Size(697, 81)
        Me.pnlMYOB.TabIndex = 16
        Me.pnlMYOB.Visible = False
        '
        'btnUnlink
        '
        Me.btnUnlink.Location = New System.Drawing.Point(484, 47)
        Me.btnUnlink.Name = "btnUnlink"
        Me.btnUnlink.Size = New System.Drawing.Size(161, 23)
        Me.btnUnlink.TabIndex = 20
        Me.btnUnlink.Text = "Unlink all session details"
        Me.btnUnlink.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(230, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Label4"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(292, 10)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(152, 20)
        Me.txtPassword.TabIndex = 17
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(72, 10)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(152, 20)
        Me.txtUsername.TabIndex = 16
        '
        'cbCompanyFiles
        '
        Me.cbCompanyFiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCompanyFiles.FormattingEnabled = True
        Me.cbCompanyFiles.Location = New System.Drawing.Point(13, 49)
        Me.cbCompanyFiles.Name = "cbCompanyFiles"
        Me.cbCompanyFiles.Size = New System.Drawing.Size(286, 21)
        Me.cbCompanyFiles.TabIndex = 15
        '
        'btnRefreshCompanyFiles
        '
        Me.btnRefreshCompanyFiles.Location = New System.Drawing.Point(317, 47)
        Me.btnRefreshCompanyFiles.Name = "btnRefreshCompanyFiles"
        Me.btnRefreshCompanyFiles.Size = New System.Drawing.Size(161, 23)
        Me.btnRefreshCompanyFiles.TabIndex = 14
        Me.btnRefreshCompanyFiles.Text = "Refresh all company files"
        Me.btnRefreshCompanyFiles.UseVisualStyleBackColor = True
        '
        'pnlbottom
        '
        Me.pnlbottom.Controls.Add(Me.chkLoadExternalSales)
        Me.pnlbottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlbottom.Location = New System.Drawing.Point(0, 400)
        Me.pnlbottom.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlbottom.Name = "pnlbottom"
        Me.pnlbottom.Size = New System.Drawing.Size(799, 40)
        Me.pnlbottom.TabIndex = 8
        '
        'pnlchk
        '
        Me.pnlchk.Controls.Add(Me.chkEnableInterface)
        Me.pnlchk.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlchk.Location = New System.Drawing.Point(0, 0)
        Me.pnlchk.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlchk.Name = "pnlchk"
        Me.pnlchk.Size = New System.Drawing.Size(801, 44)
        Me.pnlchk.TabIndex = 16
        '
        'chkEnableInterface
        '
        Me.chkEnableInterface.AutoSize = True
        Me.chkEnableInterface.Location = New System.Drawing.Point(10, 14)
        Me.chkEnableInterface.Margin = New System.Windows.Forms.Padding(2)
        Me.chkEnableInterface.Name = "chkEnableInterface"
        Me.chkEnableInterface.Size = New System.Drawing.Size(133, 17)
        Me.chkEnableInterface.TabIndex = 0
        Me.chkEnableInterface.Text = ""
        Me.chkEnableInterface.UseVisualStyleBackColor = True
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 486)
        Me.pnlButtons.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(801, 36)
        Me.pnlButtons.TabIndex = 17
        '
        'lblClientID
        '
        Me.lblClientID.AutoSize = True
        Me.lblClientID.Location = New System.Drawing.Point(263, 9)
        Me.lblClientID.Name = "lblClientID"
        Me.lblClientID.Size = New System.Drawing.Size(47, 13)
        Me.lblClientID.TabIndex = 14
        Me.lblClientID.Text = ""
        Me.lblClientID.Visible = False
        '
        'txtClientID
        '
        Me.txtClientID.Location = New System.Drawing.Point(316, 6)
        Me.txtClientID.Name = "txtClientID"
        Me.txtClientID.Size = New System.Drawing.Size(151, 20)
        Me.txtClientID.TabIndex = 13
        Me.txtClientID.Visible = False
        '
        'lblClientSecret
        '
        Me.lblClientSecret.AutoSize = True
        Me.lblClientSecret.Location = New System.Drawing.Point(243, 40)
        Me.lblClientSecret.Name = "lblClientSecret"
        Me.lblClientSecret.Size = New System.Drawing.Size(67, 13)
        Me.lblClientSecret.TabIndex = 16
        Me.lblClientSecret.Text = "Client Secret:"
        Me.lblClientSecret.Visible = False
        '
        'txtSecret
        '
        Me.txtSecret.Location = New System.Drawing.Point(316, 36)
        Me.txtSecret.Name = "txtSecret"
        Me.txtSecret.Size = New System.Drawing.Size(151, 20)
        Me.txtSecret.TabIndex = 15
        Me.txtSecret.Visible = False
        '
        'frmSalesSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(801, 522)
        Me.Controls.Add(Me.pnlSettings)
        Me.Controls.Add(Me.pnlchk)
        Me.Controls.Add(Me.pnlButtons)
        Me.Name = "frmSalesSettings"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        Me.pnlRalderex.ResumeLayout(False)
        Me.pnlRalderex.PerformLayout()
        Me.chkUseAPI.ResumeLayout(False)
        Me.chkUseAPI.PerformLayout()
        Me.tabDepts.ResumeLayout(False)
        Me.tpDeptLinking.ResumeLayout(False)
        Me.tpDeptLinking.PerformLayout()
        Me.pnldeptlinks.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlSettings.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlDoshii.ResumeLayout(False)
        Me.pnlDoshii.PerformLayout()
        Me.pnlMYOB.ResumeLayout(False)
        Me.pnlMYOB.PerformLayout()
        Me.pnlbottom.ResumeLayout(False)
        Me.pnlbottom.PerformLayout()
        Me.pnlchk.ResumeLayout(False)
        Me.pnlchk.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Docked to fill, so it takes the space left between pnlTop and pnlbottom.
    ''' </summary>
    Friend WithEvents tabDepts As System.Windows.Forms.TabControl
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookProvisionOnboarding
    Inherits WelroDex.frmProvisionOnboarding

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookProvisionOnboarding))
        Me.nbtProvision = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.NewTitleBar1 = New NewTitleBar()
        Me.nlbFirstName = New NewLabel()
        Me.nlbLastName = New NewLabel()
        Me.nlbCompanyName = New NewLabel()
        Me.nlbPhoneNumber = New NewLabel()
        Me.nlbABN = New NewLabel()
        Me.nlbAddressLine1 = New NewLabel()
        Me.nlbAddressLine2 = New NewLabel()
        Me.nlbCity = New NewLabel()
        Me.nlbState = New NewLabel()
        Me.nlbPostcode = New NewLabel()
        Me.nlbSuperFund = New NewLabel()
        Me.ntbFirstName = New NewTextBox()
        Me.ntbLastName = New NewTextBox()
        Me.ntbCompanyName = New NewTextBox()
        Me.ntbPhoneNumber = New NewTextBox()
        Me.ntbABN = New NewTextBox()
        Me.ntbAddressLine1 = New NewTextBox()
        Me.ntbAddressLine2 = New NewTextBox()
        Me.ntbCity = New NewTextBox()
        Me.ntbPostcode = New NewTextBox()
        Me.ncbState = New NewCombo()
        Me.nlListSuperFunds = New NewListView()
        Me.nltxtFilterSuperFunds = New NewTextBox()
        Me.nllblFilter = New NewLabel()
        Me.SuspendLayout()
        '
        'lblCompanyName
        '
        Me.lblCompanyName.Location = New System.Drawing.Point(100, 100)
        Me.lblCompanyName.Visible = False
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(100, 100)
        Me.txtCompanyName.Size = New System.Drawing.Size(0, 20)
        Me.txtCompanyName.Visible = False
        '
        'lblFirstName
        '
        Me.lblFirstName.Location = New System.Drawing.Point(100, 100)
        Me.lblFirstName.Visible = False
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(100, 100)
        Me.txtFirstName.Size = New System.Drawing.Size(0, 20)
        Me.txtFirstName.Visible = False
        '
        'lblLastName
        '
        Me.lblLastName.Location = New System.Drawing.Point(100, 100)
        Me.lblLastName.Visible = False
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(100, 100)
        Me.txtLastName.Size = New System.Drawing.Size(0, 20)
        Me.txtLastName.Visible = False
        '
        'lblABN
        '
        Me.lblABN.Location = New System.Drawing.Point(100, 100)
        Me.lblABN.Visible = False
        '
        'txtABN
        '
        Me.txtABN.Location = New System.Drawing.Point(100, 100)
        Me.txtABN.Size = New System.Drawing.Size(0, 20)
        Me.txtABN.Visible = False
        '
        'lblAddressLine1
        '
        Me.lblAddressLine1.Location = New System.Drawing.Point(100, 100)
        Me.lblAddressLine1.Visible = False
        '
        'txtAddressLine1
        '
        Me.txtAddressLine1.Location = New System.Drawing.Point(100, 100)
        Me.txtAddressLine1.Size = New System.Drawing.Size(0, 20)
        Me.txtAddressLine1.Visible = False
        '
        'lblAddressLine2
        '
        Me.lblAddressLine2.Location = New System.Drawing.Point(100, 100)
        Me.lblAddressLine2.Visible = False
        '
        'txtAddressLine2
        '
        Me.txtAddressLine2.Location = New System.Drawing.Point(100, 100)
        Me.txtAddressLine2.Size = New System.Drawing.Size(0, 20)
        Me.txtAddressLine2.Visible = False
        '
        'lblCity
        '
        Me.lblCity.Location = New System.Drawing.Point(100, 100)
        Me.lblCity.Visible = False
        '
        'txtCity
        '
        Me.txtCity.Location = New System.Drawing.Point(100, 100)
        Me.txtCity.Size = New System.Drawing.Size(0, 20)
        Me.txtCity.Visible = False
        '
        'lblState
        '
        Me.lblState.Location = New System.Drawing.Point(100, 100)
        Me.lblState.Visible = False
        '
        'lblPostCode
        '
        Me.lblPostCode.Location = New System.Drawing.Point(100, 100)
        Me.lblPostCode.Visible = False
        '
        'txtPostcode
        '
        Me.txtPostcode.Location = New System.Drawing.Point(100, 100)
        Me.txtPostcode.Size = New System.Drawing.Size(0, 20)
        Me.txtPostcode.Visible = False
        '
        'lblPhoneNumber
        '
        Me.lblPhoneNumber.Location = New System.Drawing.Point(100, 100)
        Me.lblPhoneNumber.Visible = False
        '
        'txtPhoneNumber
        '
        Me.txtPhoneNumber.Location = New System.Drawing.Point(100, 100)
        Me.txtPhoneNumber.Size = New System.Drawing.Size(0, 20)
        Me.txtPhoneNumber.Visible = False
        '
        'lblSuperFunds
        '
        Me.lblSuperFunds.Location = New System.Drawing.Point(100, 100)
        Me.lblSuperFunds.Visible = False
        '
        'btnProvision
        '
        Me.btnProvision.Location = New System.Drawing.Point(100, 100)
        Me.btnProvision.Size = New System.Drawing.Size(0, 0)
        Me.btnProvision.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'cbState
        '
        Me.cbState.Location = New System.Drawing.Point(100, 100)
        Me.cbState.Size = New System.Drawing.Size(0, 21)
        Me.cbState.Visible = False
        '
        'lblFilter
        '
        Me.lblFilter.Location = New System.Drawing.Point(100, 100)
        Me.lblFilter.Size = New System.Drawing.Size(0, 21)
        Me.lblFilter.Visible = False
        '
        'txtSuperFundFilter
        '
        Me.txtSuperFundFilter.Location = New System.Drawing.Point(100, 100)
        Me.txtSuperFundFilter.Size = New System.Drawing.Size(0, 21)
        Me.txtSuperFundFilter.Visible = False
        '
        'lvwSuperFunds
        '
        Me.lvwSuperFunds.Location = New System.Drawing.Point(100, 100)
        Me.lvwSuperFunds.Size = New System.Drawing.Size(0, 21)
        Me.lvwSuperFunds.Visible = False
        '
        'nbtProvision
        '
        Me.nbtProvision.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.nbtProvision.FlatAppearance.BorderSize = 0
        Me.nbtProvision.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtProvision.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtProvision.Highlight = True
        Me.nbtProvision.InvertBorder = False
        Me.nbtProvision.Location = New System.Drawing.Point(652, 743)
        Me.nbtProvision.Name = StringTable.StringTable.GetMessageText(913490)
        Me.nbtProvision.OverrideButtonColours = False
        Me.nbtProvision.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtProvision.Size = New System.Drawing.Size(115, 33)
        Me.nbtProvision.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtProvision.TabIndex = 74
        Me.nbtProvision.Text = StringTable.StringTable.GetMessageText(913518)
        Me.nbtProvision.UseVisualStyleBackColor = False
        Me.nbtProvision.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(531, 743)
        Me.nbtCancel.Name = StringTable.StringTable.GetMessageText(634660)
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 83
        Me.nbtCancel.Text = StringTable.StringTable.GetMessageText(35348)
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(1, 122, 204)
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(StringTable.StringTable.GetMessageText(443266)), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = StringTable.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(790, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = StringTable.StringTable.GetMessageText(913542)
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlbFirstName
        '
        Me.nlbFirstName.AutoSize = True
        Me.nlbFirstName.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbFirstName.Location = New System.Drawing.Point(63, 73)
        Me.nlbFirstName.Name = StringTable.StringTable.GetMessageText(913586)
        Me.nlbFirstName.Size = New System.Drawing.Size(84, 18)
        Me.nlbFirstName.TabIndex = 85
        Me.nlbFirstName.Text = StringTable.StringTable.GetMessageText(320602)
        '
        'nlbLastName
        '
        Me.nlbLastName.AutoSize = True
        Me.nlbLastName.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbLastName.Location = New System.Drawing.Point(414, 73)
        Me.nlbLastName.Name = StringTable.StringTable.GetMessageText(913614)
        Me.nlbLastName.Size = New System.Drawing.Size(82, 18)
        Me.nlbLastName.TabIndex = 86
        Me.nlbLastName.Text = StringTable.StringTable.GetMessageText(371150)
        '
        'nlbCompanyName
        '
        Me.nlbCompanyName.AutoSize = True
        Me.nlbCompanyName.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbCompanyName.Location = New System.Drawing.Point(63, 141)
        Me.nlbCompanyName.Name = StringTable.StringTable.GetMessageText(913640)
        Me.nlbCompanyName.Size = New System.Drawing.Size(120, 18)
        Me.nlbCompanyName.TabIndex = 88
        Me.nlbCompanyName.Text = StringTable.StringTable.GetMessageText(371008)
        '
        'nlbPhoneNumber
        '
        Me.nlbPhoneNumber.AutoSize = True
        Me.nlbPhoneNumber.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbPhoneNumber.Location = New System.Drawing.Point(414, 141)
        Me.nlbPhoneNumber.Name = StringTable.StringTable.GetMessageText(913672)
        Me.nlbPhoneNumber.Size = New System.Drawing.Size(114, 18)
        Me.nlbPhoneNumber.TabIndex = 89
        Me.nlbPhoneNumber.Text = StringTable.StringTable.GetMessageText(371594)
        '
        'nlbABN
        '
        Me.nlbABN.AutoSize = True
        Me.nlbABN.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbABN.Location = New System.Drawing.Point(63, 207)
        Me.nlbABN.Name = StringTable.StringTable.GetMessageText(913704)
        Me.nlbABN.Size = New System.Drawing.Size(93, 18)
        Me.nlbABN.TabIndex = 90
        Me.nlbABN.Text = StringTable.StringTable.GetMessageText(371214)
        '
        'nlbAddressLine1
        '
        Me.nlbAddressLine1.AutoSize = True
        Me.nlbAddressLine1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbAddressLine1.Location = New System.Drawing.Point(66, 275)
        Me.nlbAddressLine1.Name = StringTable.StringTable.GetMessageText(913720)
        Me.nlbAddressLine1.Size = New System.Drawing.Size(106, 18)
        Me.nlbAddressLine1.TabIndex = 91
        Me.nlbAddressLine1.Text = StringTable.StringTable.GetMessageText(371288)
        '
        'nlbAddressLine2
        '
        Me.nlbAddressLine2.AutoSize = True
        Me.nlbAddressLine2.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbAddressLine2.Location = New System.Drawing.Point(63, 352)
        Me.nlbAddressLine2.Name = StringTable.StringTable.GetMessageText(913754)
        Me.nlbAddressLine2.Size = New System.Drawing.Size(109, 18)
        Me.nlbAddressLine2.TabIndex = 92
        Me.nlbAddressLine2.Text = StringTable.StringTable.GetMessageText(371388)
        '
        'nlbCity
        '
        Me.nlbCity.AutoSize = True
        Me.nlbCity.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbCity.Location = New System.Drawing.Point(63, 415)
        Me.nlbCity.Name = StringTable.StringTable.GetMessageText(913788)
        Me.nlbCity.Size = New System.Drawing.Size(36, 18)
        Me.nlbCity.TabIndex = 93
        Me.nlbCity.Text = StringTable.StringTable.GetMessageText(371472)
        '
        'nlbState
        '
        Me.nlbState.AutoSize = True
        Me.nlbState.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbState.Location = New System.Drawing.Point(298, 415)
        Me.nlbState.Name = StringTable.StringTable.GetMessageText(913806)
        Me.nlbState.Size = New System.Drawing.Size(44, 18)
        Me.nlbState.TabIndex = 94
        Me.nlbState.Text = StringTable.StringTable.GetMessageText(371502)
        '
        'nlbPostcode
        '
        Me.nlbPostcode.AutoSize = True
        Me.nlbPostcode.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbPostcode.Location = New System.Drawing.Point(537, 415)
        Me.nlbPostcode.Name = StringTable.StringTable.GetMessageText(913826)
        Me.nlbPostcode.Size = New System.Drawing.Size(74, 18)
        Me.nlbPostcode.TabIndex = 95
        Me.nlbPostcode.Text = StringTable.StringTable.GetMessageText(371542)
        '
        'nlbSuperFund
        '
        Me.nlbSuperFund.AutoSize = True
        Me.nlbSuperFund.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbSuperFund.Location = New System.Drawing.Point(63, 472)
        Me.nlbSuperFund.Name = StringTable.StringTable.GetMessageText(913852)
        Me.nlbSuperFund.Size = New System.Drawing.Size(143, 18)
        Me.nlbSuperFund.TabIndex = 96
        Me.nlbSuperFund.Text = StringTable.StringTable.GetMessageText(371684)
        '
        'ntbFirstName
        '
        Me.ntbFirstName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbFirstName.EditMaskActual = Nothing
        Me.ntbFirstName.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbFirstName.HintText = ""
        Me.ntbFirstName.Location = New System.Drawing.Point(66, 94)
        Me.ntbFirstName.Multiline = True
        Me.ntbFirstName.MultilineNewLook = False
        Me.ntbFirstName.Name = StringTable.StringTable.GetMessageText(913880)
        Me.ntbFirstName.ReadOnly = True
        Me.ntbFirstName.ReadOnlyNewLook = False
        Me.ntbFirstName.Size = New System.Drawing.Size(331, 33)
        Me.ntbFirstName.TabIndex = 97
        Me.ntbFirstName.TabStop = False
        Me.ntbFirstName.UsePasswordChar = False
        '
        'ntbLastName
        '
        Me.ntbLastName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbLastName.EditMaskActual = Nothing
        Me.ntbLastName.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbLastName.HintText = ""
        Me.ntbLastName.Location = New System.Drawing.Point(417, 94)
        Me.ntbLastName.Multiline = True
        Me.ntbLastName.MultilineNewLook = False
        Me.ntbLastName.Name = StringTable.StringTable.GetMessageText(913908)
        Me.ntbLastName.ReadOnly = True
        Me.ntbLastName.ReadOnlyNewLook = False
        Me.ntbLastName.Size = New System.Drawing.Size(331, 33)
        Me.ntbLastName.TabIndex = 98
        Me.ntbLastName.TabStop = False
        Me.ntbLastName.UsePasswordChar = False
        '
        'ntbCompanyName
        '
        Me.ntbCompanyName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbCompanyName.EditMaskActual = Nothing
        Me.ntbCompanyName.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbCompanyName.HintText = ""
        Me.ntbCompanyName.Location = New System.Drawing.Point(66, 162)
        Me.ntbCompanyName.Multiline = True
        Me.ntbCompanyName.MultilineNewLook = False
        Me.ntbCompanyName.Name = StringTable.StringTable.GetMessageText(913934)
        Me.ntbCompanyName.ReadOnly = True
        Me.ntbCompanyName.ReadOnlyNewLook = False
        Me.ntbCompanyName.Size = New System.Drawing.Size(331, 33)
        Me.ntbCompanyName.TabIndex = 100
        Me.ntbCompanyName.TabStop = False
        Me.ntbCompanyName.UsePasswordChar = False
        '
        'ntbPhoneNumber
        '
        Me.ntbPhoneNumber.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbPhoneNumber.EditMaskActual = Nothing
        Me.ntbPhoneNumber.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbPhoneNumber.HintText = ""
        Me.ntbPhoneNumber.Location = New System.Drawing.Point(417, 162)
        Me.ntbPhoneNumber.Multiline = True
        Me.ntbPhoneNumber.MultilineNewLook = False
        Me.ntbPhoneNumber.Name = StringTable.StringTable.GetMessageText(913966)
        Me.ntbPhoneNumber.ReadOnly = True
        Me.ntbPhoneNumber.ReadOnlyNewLook = False
        Me.ntbPhoneNumber.Size = New System.Drawing.Size(331, 33)
        Me.ntbPhoneNumber.TabIndex = 101
        Me.ntbPhoneNumber.TabStop = False
        Me.ntbPhoneNumber.UsePasswordChar = False
        '
        'ntbABN
        '
        Me.ntbABN.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbABN.EditMaskActual = Nothing
        Me.ntbABN.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbABN.HintText = ""
        Me.ntbABN.Location = New System.Drawing.Point(66, 228)
        Me.ntbABN.Multiline = True
        Me.ntbABN.MultilineNewLook = False
        Me.ntbABN.Name = StringTable.StringTable.GetMessageText(913998)
        Me.ntbABN.ReadOnly = True
        Me.ntbABN.ReadOnlyNewLook = False
        Me.ntbABN.Size = New System.Drawing.Size(682, 33)
        Me.ntbABN.TabIndex = 102
        Me.ntbABN.TabStop = False
        Me.ntbABN.UsePasswordChar = False
        '
        'ntbAddressLine1
        '
        Me.ntbAddressLine1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbAddressLine1.EditMaskActual = Nothing
        Me.ntbAddressLine1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbAddressLine1.HintText = ""
        Me.ntbAddressLine1.Location = New System.Drawing.Point(69, 309)
        Me.ntbAddressLine1.Multiline = True
        Me.ntbAddressLine1.MultilineNewLook = False
        Me.ntbAddressLine1.Name = StringTable.StringTable.GetMessageText(914014)
        Me.ntbAddressLine1.ReadOnly = True
        Me.ntbAddressLine1.ReadOnlyNewLook = False
        Me.ntbAddressLine1.Size = New System.Drawing.Size(679, 33)
        Me.ntbAddressLine1.TabIndex = 103
        Me.ntbAddressLine1.TabStop = False
        Me.ntbAddressLine1.UsePasswordChar = False
        '
        'ntbAddressLine2
        '
        Me.ntbAddressLine2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbAddressLine2.EditMaskActual = Nothing
        Me.ntbAddressLine2.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbAddressLine2.HintText = ""
        Me.ntbAddressLine2.Location = New System.Drawing.Point(66, 379)
        Me.ntbAddressLine2.Multiline = True
        Me.ntbAddressLine2.MultilineNewLook = False
        Me.ntbAddressLine2.Name = StringTable.StringTable.GetMessageText(914048)
        Me.ntbAddressLine2.ReadOnly = True
        Me.ntbAddressLine2.ReadOnlyNewLook = False
        Me.ntbAddressLine2.Size = New System.Drawing.Size(682, 33)
        Me.ntbAddressLine2.TabIndex = 104
        Me.ntbAddressLine2.TabStop = False
        Me.ntbAddressLine2.UsePasswordChar = False
        '
        'ntbCity
        '
        Me.ntbCity.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbCity.EditMaskActual = Nothing
        Me.ntbCity.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbCity.HintText = ""
        Me.ntbCity.Location = New System.Drawing.Point(66, 436)
        Me.ntbCity.Multiline = True
        Me.ntbCity.MultilineNewLook = False
        Me.ntbCity.Name = StringTable.StringTable.GetMessageText(914082)
        Me.ntbCity.ReadOnly = True
        Me.ntbCity.ReadOnlyNewLook = False
        Me.ntbCity.Size = New System.Drawing.Size(208, 33)
        Me.ntbCity.TabIndex = 105
        Me.ntbCity.TabStop = False
        Me.ntbCity.UsePasswordChar = False
        '
        'ntbPostcode
        '
        Me.ntbPostcode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbPostcode.EditMaskActual = Nothing
        Me.ntbPostcode.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbPostcode.HintText = ""
        Me.ntbPostcode.Location = New System.Drawing.Point(540, 436)
        Me.ntbPostcode.Multiline = True
        Me.ntbPostcode.MultilineNewLook = False
        Me.ntbPostcode.Name = StringTable.StringTable.GetMessageText(914100)
        Me.ntbPostcode.ReadOnly = True
        Me.ntbPostcode.ReadOnlyNewLook = False
        Me.ntbPostcode.Size = New System.Drawing.Size(208, 33)
        Me.ntbPostcode.TabIndex = 107
        Me.ntbPostcode.TabStop = False
        Me.ntbPostcode.UsePasswordChar = False
        '
        'ncbState
        '
        Me.ncbState.CheckBoxes = False
        Me.ncbState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncbState.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncbState.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncbState.ForceAtLeastOneCheck = False
        Me.ncbState.ForceRounded = False
        Me.ncbState.FormattingEnabled = True
        Me.ncbState.Highlight = False
        Me.ncbState.InvertBorder = False
        Me.ncbState.Items.AddRange(New Object() {StringTable.StringTable.GetMessageText(277058), StringTable.StringTable.GetMessageText(371774), StringTable.StringTable.GetMessageText(371784), StringTable.StringTable.GetMessageText(371794), StringTable.StringTable.GetMessageText(371804), StringTable.StringTable.GetMessageText(371812), StringTable.StringTable.GetMessageText(371822), StringTable.StringTable.GetMessageText(371830)})
        Me.ncbState.Location = New System.Drawing.Point(301, 437)
        Me.ncbState.Name = StringTable.StringTable.GetMessageText(914126)
        Me.ncbState.PopupThreshold = 0
        Me.ncbState.Size = New System.Drawing.Size(208, 30)
        Me.ncbState.Style = NewCombo.NewComboStyle.NORMAL
        Me.ncbState.TabIndex = 109
        Me.ncbState.TextDisplayPrefix = ""
        '
        'nlListSuperFunds
        '
        Me.nlListSuperFunds.AutoSizeColumns = False
        Me.nlListSuperFunds.BackColor = System.Drawing.Color.White
        Me.nlListSuperFunds.BackgroundImage = CType(resources.GetObject(StringTable.StringTable.GetMessageText(914146)), System.Drawing.Image)
        Me.nlListSuperFunds.BackgroundImageTiled = True
        Me.nlListSuperFunds.BorderColor = Nothing
        Me.nlListSuperFunds.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlListSuperFunds.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlListSuperFunds.FontPaddingPoints = 8.0!
        Me.nlListSuperFunds.ForceLeftAlign = False
        Me.nlListSuperFunds.FullRowSelect = True
        Me.nlListSuperFunds.HideHeaders = False
        Me.nlListSuperFunds.HideSelection = False
        Me.nlListSuperFunds.Location = New System.Drawing.Point(69, 532)
        Me.nlListSuperFunds.MultiSelect = False
        Me.nlListSuperFunds.Name = StringTable.StringTable.GetMessageText(914214)
        Me.nlListSuperFunds.RoundedBase = NewListView.RoundedBaseOptions.NONE
        Me.nlListSuperFunds.Size = New System.Drawing.Size(679, 205)
        Me.nlListSuperFunds.TabIndex = 110
        Me.nlListSuperFunds.TopBorderColor = Nothing
        Me.nlListSuperFunds.UseCompatibleStateImageBehavior = False
        Me.nlListSuperFunds.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlListSuperFunds.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nltxtFilterSuperFunds
        '
        Me.nltxtFilterSuperFunds.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtFilterSuperFunds.EditMaskActual = Nothing
        Me.nltxtFilterSuperFunds.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtFilterSuperFunds.HintText = ""
        Me.nltxtFilterSuperFunds.Location = New System.Drawing.Point(117, 493)
        Me.nltxtFilterSuperFunds.Multiline = True
        Me.nltxtFilterSuperFunds.MultilineNewLook = False
        Me.nltxtFilterSuperFunds.Name = StringTable.StringTable.GetMessageText(914250)
        Me.nltxtFilterSuperFunds.ReadOnly = True
        Me.nltxtFilterSuperFunds.ReadOnlyNewLook = False
        Me.nltxtFilterSuperFunds.Size = New System.Drawing.Size(392, 33)
        Me.nltxtFilterSuperFunds.TabIndex = 111
        Me.nltxtFilterSuperFunds.TabStop = False
        Me.nltxtFilterSuperFunds.UsePasswordChar = False
        '
        'nllblFilter
        '
        Me.nllblFilter.AutoSize = True
        Me.nllblFilter.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblFilter.Location = New System.Drawing.Point(66, 501)
        Me.nllblFilter.Name = StringTable.StringTable.GetMessageText(914296)
        Me.nllblFilter.Size = New System.Drawing.Size(45, 18)
        Me.nllblFilter.TabIndex = 112
        Me.nllblFilter.Text = StringTable.StringTable.GetMessageText(371920)
        '
        'frmNewLookProvisionOnboarding
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(796, 800)
        Me.Controls.Add(Me.nllblFilter)
        Me.Controls.Add(Me.nltxtFilterSuperFunds)
        Me.Controls.Add(Me.nlListSuperFunds)
        Me.Controls.Add(Me.ncbState)
        Me.Controls.Add(Me.ntbPostcode)
        Me.Controls.Add(Me.ntbCity)
        Me.Controls.Add(Me.ntbAddressLine2)
        Me.Controls.Add(Me.ntbAddressLine1)
        Me.Controls.Add(Me.ntbABN)
        Me.Controls.Add(Me.ntbPhoneNumber)
        Me.Controls.Add(Me.ntbCompanyName)
        Me.Controls.Add(Me.ntbLastName)
        Me.Controls.Add(Me.ntbFirstName)
        Me.Controls.Add(Me.nlbSuperFund)
        Me.Controls.Add(Me.nlbPostcode)
        Me.Controls.Add(Me.nlbState)
        Me.Controls.Add(Me.nlbCity)
        Me.Controls.Add(Me.nlbAddressLine2)
        Me.Controls.Add(Me.nlbAddressLine1)
        Me.Controls.Add(Me.nlbABN)
        Me.Controls.Add(Me.nlbPhoneNumber)
        Me.Controls.Add(Me.nlbCompanyName)
        Me.Controls.Add(Me.nlbLastName)
        Me.Controls.Add(Me.nlbFirstName)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtProvision)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = StringTable.StringTable.GetMessageText(914322)
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = StringTable.StringTable.GetMessageText(914322)
        Me.Controls.SetChildIndex(Me.nbtProvision, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nlbFirstName, 0)
        Me.Controls.SetChildIndex(Me.nlbLastName, 0)
        Me.Controls.SetChildIndex(Me.nlbCompanyName, 0)
        Me.Controls.SetChildIndex(Me.nlbPhoneNumber, 0)
        Me.Controls.SetChildIndex(Me.nlbABN, 0)
        Me.Controls.SetChildIndex(Me.nlbAddressLine1, 0)
        Me.Controls.SetChildIndex(Me.nlbAddressLine2, 0)
        Me.Controls.SetChildIndex(Me.nlbCity, 0)
        Me.Controls.SetChildIndex(Me.nlbState, 0)
        Me.Controls.SetChildIndex(Me.nlbPostcode, 0)
        Me.Controls.SetChildIndex(Me.nlbSuperFund, 0)
        Me.Controls.SetChildIndex(Me.ntbFirstName, 0)
        Me.Controls.SetChildIndex(Me.ntbLastName, 0)
        Me.Controls.SetChildIndex(Me.ntbCompanyName, 0)
        Me.Controls.SetChildIndex(Me.ntbPhoneNumber, 0)
        Me.Controls.SetChildIndex(Me.ntbABN, 0)
        Me.Controls.SetChildIndex(Me.ntbAddressLine1, 0)
        Me.Controls.SetChildIndex(Me.ntbAddressLine2, 0)
        Me.Controls.SetChildIndex(Me.ntbCity, 0)
        Me.Controls.SetChildIndex(Me.ntbPostcode, 0)
        Me.Controls.SetChildIndex(Me.txtCompanyName, 0)
        Me.Controls.SetChildIndex(Me.lblCompanyName, 0)
        Me.Controls.SetChildIndex(Me.txtFirstName, 0)
        Me.Controls.SetChildIndex(Me.lblFirstName, 0)
        Me.Controls.SetChildIndex(Me.txtLastName, 0)
        Me.Controls.SetChildIndex(Me.lblLastName, 0)
        Me.Controls.SetChildIndex(Me.txtABN, 0)
        Me.Controls.SetChildIndex(Me.lblABN, 0)
        Me.Controls.SetChildIndex(Me.txtAddressLine1, 0)
        Me.Controls.SetChildIndex(Me.lblAddressLine1, 0)
        Me.Controls.SetChildIndex(Me.txtAddressLine2, 0)
        Me.Controls.SetChildIndex(Me.lblAddressLine2, 0)
        Me.Controls.SetChildIndex(Me.txtCity, 0)
        Me.Controls.SetChildIndex(Me.lblCity, 0)
        Me.Controls.SetChildIndex(Me.cbState, 0)
        Me.Controls.SetChildIndex(Me.lblState, 0)
        Me.Controls.SetChildIndex(Me.txtPostcode, 0)
        Me.Controls.SetChildIndex(Me.lblPostCode, 0)
        Me.Controls.SetChildIndex(Me.txtPhoneNumber, 0)
        Me.Controls.SetChildIndex(Me.lblPhoneNumber, 0)
        Me.Controls.SetChildIndex(Me.lblSuperFunds, 0)
        Me.Controls.SetChildIndex(Me.btnProvision, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.ncbState, 0)
        Me.Controls.SetChildIndex(Me.nlListSuperFunds, 0)
        Me.Controls.SetChildIndex(Me.nltxtFilterSuperFunds, 0)
        Me.Controls.SetChildIndex(Me.nllblFilter, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents nbtProvision As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nlbFirstName As NewLabel
    Friend WithEvents nlbLastName As NewLabel
    Friend WithEvents nlbCompanyName As NewLabel
    Friend WithEvents nlbPhoneNumber As NewLabel
    Friend WithEvents nlbABN As NewLabel
    Friend WithEvents nlbAddressLine1 As NewLabel
    Friend WithEvents nlbAddressLine2 As NewLabel
    Friend WithEvents nlbCity As NewLabel
    Friend WithEvents nlbState As NewLabel
    Friend WithEvents nlbPostcode As NewLabel
    Friend WithEvents nlbSuperFund As NewLabel
    Friend WithEvents ntbFirstName As NewTextBox
    Friend WithEvents ntbLastName As NewTextBox
    Friend WithEvents ntbCompanyName As NewTextBox
    Friend WithEvents ntbPhoneNumber As NewTextBox
    Friend WithEvents ntbABN As NewTextBox
    Friend WithEvents ntbAddressLine1 As NewTextBox
    Friend WithEvents ntbAddressLine2 As NewTextBox
    Friend WithEvents ntbCity As NewTextBox
    Friend WithEvents ntbPostcode As NewTextBox
    Friend WithEvents ncbState As NewCombo
    Friend WithEvents nlListSuperFunds As NewListView
    Friend WithEvents nltxtFilterSuperFunds As NewTextBox
    Friend WithEvents nllblFilter As NewLabel
End Class
End Namespace

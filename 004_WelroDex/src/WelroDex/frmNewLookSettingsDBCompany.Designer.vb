Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSettingsDBCompany
    Inherits WelroDex.frmSettingsDBCompany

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsDBCompany))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nlpMYOBCloud = New System.Windows.Forms.Panel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.ncoCloudFile = New WelroDex.NewCombo()
        Me.nlpFileLocation = New System.Windows.Forms.Panel()
        Me.nbtXeroSingleAuth = New WelroDex.NewButton()
        Me.nbtCoFile = New WelroDex.NewButton()
        Me.nlbCoFile = New WelroDex.NewLabel()
        Me.ntbLocation = New WelroDex.NewTextBox()
        Me.nlbTitle = New WelroDex.NewLabel()
        Me.nlpTaldetec = New System.Windows.Forms.Panel()
        Me.ntbTaldetecCoNo = New WelroDex.NewTextBox()
        Me.nlbTaldetecCoNo = New WelroDex.NewLabel()
        Me.nckJobNumber = New WelroDex.NewGroupCheck()
        Me.ncoTrackingCats = New WelroDex.NewCombo()
        Me.ntbJobNumber = New WelroDex.NewTextBox()
        Me.nlpnlMYOBAdvanced = New System.Windows.Forms.Panel()
        Me.nltbClientSecret = New WelroDex.NewTextBox()
        Me.nlblClientSecret = New WelroDex.NewLabel()
        Me.nltbClientID = New WelroDex.NewTextBox()
        Me.nlblClientID = New WelroDex.NewLabel()
        Me.nltbAPIURL = New WelroDex.NewTextBox()
        Me.nlblAPIURL = New WelroDex.NewLabel()
        Me.chkJobNumber.SuspendLayout()
        Me.pnlMYOBCloud.SuspendLayout()
        Me.pnlFileLocation.SuspendLayout()
        Me.pnlTaldeTec.SuspendLayout()
        Me.pnlMYOBAdvanced.SuspendLayout()
        Me.nlpMYOBCloud.SuspendLayout()
        Me.nlpFileLocation.SuspendLayout()
        Me.nlpTaldetec.SuspendLayout()
        Me.nckJobNumber.SuspendLayout()
        Me.nlpnlMYOBAdvanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStore
        '
        Me.lblStore.BackColor = System.Drawing.Color.White
        Me.lblStore.ForeColor = System.Drawing.Color.White
        Me.lblStore.Location = New System.Drawing.Point(81, 95)
        Me.lblStore.Size = New System.Drawing.Size(37, 13)
        Me.lblStore.Visible = False
        '
        'btnCoFile
        '
        Me.btnCoFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(177, Byte), Integer))
        Me.btnCoFile.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnCoFile.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnCoFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCoFile.ForeColor = System.Drawing.Color.White
        Me.btnCoFile.UseVisualStyleBackColor = False
        '
        'lblCoFile
        '
        Me.lblCoFile.BackColor = System.Drawing.Color.Transparent
        Me.lblCoFile.ForeColor = System.Drawing.Color.White
        Me.lblCoFile.Size = New System.Drawing.Size(37, 13)
        '
        'chkJobNumber
        '
        Me.chkJobNumber.BackColor = System.Drawing.Color.White
        Me.chkJobNumber.ForeColor = System.Drawing.Color.White
        Me.chkJobNumber.Location = New System.Drawing.Point(81, 95)
        Me.chkJobNumber.Size = New System.Drawing.Size(10, 10)
        Me.chkJobNumber.Visible = False
        Me.chkJobNumber.Controls.SetChildIndex(Me.txtJobNumber, 0)
        Me.chkJobNumber.Controls.SetChildIndex(Me.cbTrackingCats, 0)
        '
        'txtJobNumber
        '
        Me.txtJobNumber.BackColor = System.Drawing.SystemColors.Window
        Me.txtJobNumber.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtJobNumber.Size = New System.Drawing.Size(81, 22)
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.White
        Me.btnOK.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.ForeColor = System.Drawing.Color.White
        Me.btnOK.Location = New System.Drawing.Point(-90, -35)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.UseVisualStyleBackColor = False
        Me.btnOK.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.White
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(-90, -35)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.Visible = False
        '
        'txtLocation
        '
        Me.txtLocation.BackColor = System.Drawing.SystemColors.Window
        Me.txtLocation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLocation.Size = New System.Drawing.Size(0, 22)
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        '
        'txtTaldetecCoNo
        '
        Me.txtTaldetecCoNo.BackColor = System.Drawing.SystemColors.Window
        Me.txtTaldetecCoNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTaldetecCoNo.Size = New System.Drawing.Size(0, 22)
        '
        'lblTaldetecCoNo
        '
        Me.lblTaldetecCoNo.BackColor = System.Drawing.Color.Transparent
        Me.lblTaldetecCoNo.ForeColor = System.Drawing.Color.White
        '
        'pnlMYOBCloud
        '
        Me.pnlMYOBCloud.BackColor = System.Drawing.Color.White
        Me.pnlMYOBCloud.ForeColor = System.Drawing.Color.White
        Me.pnlMYOBCloud.Location = New System.Drawing.Point(81, 95)
        Me.pnlMYOBCloud.Size = New System.Drawing.Size(10, 10)
        '
        'cboCloudFile
        '
        Me.cboCloudFile.BackColor = System.Drawing.SystemColors.Window
        Me.cboCloudFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cboCloudFile.ForeColor = System.Drawing.SystemColors.WindowText
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        '
        'pnlFileLocation
        '
        Me.pnlFileLocation.BackColor = System.Drawing.Color.White
        Me.pnlFileLocation.ForeColor = System.Drawing.Color.White
        Me.pnlFileLocation.Location = New System.Drawing.Point(81, 95)
        Me.pnlFileLocation.Size = New System.Drawing.Size(0, 10)
        '
        'pnlTaldeTec
        '
        Me.pnlTaldeTec.BackColor = System.Drawing.Color.White
        Me.pnlTaldeTec.ForeColor = System.Drawing.Color.White
        Me.pnlTaldeTec.Location = New System.Drawing.Point(81, 95)
        Me.pnlTaldeTec.Size = New System.Drawing.Size(0, 10)
        '
        'cbTrackingCats
        '
        Me.cbTrackingCats.BackColor = System.Drawing.SystemColors.Window
        Me.cbTrackingCats.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbTrackingCats.ForeColor = System.Drawing.SystemColors.WindowText
        '
        'pnlMYOBAdvanced
        '
        Me.pnlMYOBAdvanced.Location = New System.Drawing.Point(100, 100)
        Me.pnlMYOBAdvanced.Size = New System.Drawing.Size(0, 0)
        Me.pnlMYOBAdvanced.Visible = True
        '
        'lblAuthSecret
        '
        Me.lblAuthSecret.Size = New System.Drawing.Size(66, 13)
        '
        'txtAuthSecret
        '
        Me.txtAuthSecret.Size = New System.Drawing.Size(245, 22)
        '
        'lblAuthStoreID
        '
        Me.lblAuthStoreID.Size = New System.Drawing.Size(76, 13)
        '
        'txtAuthStoreID
        '
        Me.txtAuthStoreID.Size = New System.Drawing.Size(245, 22)
        '
        'lblCompanyURL
        '
        Me.lblCompanyURL.Size = New System.Drawing.Size(78, 13)
        '
        'txtCompanyURL
        '
        Me.txtCompanyURL.Size = New System.Drawing.Size(245, 22)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.SystemColors.Window
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(604, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "NewTitleBar1"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(472, 412)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Ok"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(342, 412)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nlpMYOBCloud
        '
        Me.nlpMYOBCloud.Controls.Add(Me.NewLabel1)
        Me.nlpMYOBCloud.Controls.Add(Me.ncoCloudFile)
        Me.nlpMYOBCloud.Location = New System.Drawing.Point(37, 95)
        Me.nlpMYOBCloud.Name = "nlpMYOBCloud"
        Me.nlpMYOBCloud.Size = New System.Drawing.Size(534, 61)
        Me.nlpMYOBCloud.TabIndex = 139
        Me.nlpMYOBCloud.Visible = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(3, 0)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(103, 18)
        Me.NewLabel1.TabIndex = 1
        Me.NewLabel1.Text = "Data Location"
        '
        'ncoCloudFile
        '
        Me.ncoCloudFile.CheckBoxes = False
        Me.ncoCloudFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoCloudFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoCloudFile.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ncoCloudFile.ForceAtLeastOneCheck = False
        Me.ncoCloudFile.ForceRounded = False
        Me.ncoCloudFile.FormattingEnabled = True
        Me.ncoCloudFile.Highlight = False
        Me.ncoCloudFile.InvertBorder = False
        Me.ncoCloudFile.Location = New System.Drawing.Point(1, 21)
        Me.ncoCloudFile.Name = "ncoCloudFile"
        Me.ncoCloudFile.PopupThreshold = 0
        Me.ncoCloudFile.Size = New System.Drawing.Size(520, 30)
        Me.ncoCloudFile.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoCloudFile.TabIndex = 0
        Me.ncoCloudFile.TextDisplayPrefix = ""
        '
        'nlpFileLocation
        '
        Me.nlpFileLocation.Controls.Add(Me.nbtXeroSingleAuth)
        Me.nlpFileLocation.Controls.Add(Me.nbtCoFile)
        Me.nlpFileLocation.Controls.Add(Me.nlbCoFile)
        Me.nlpFileLocation.Controls.Add(Me.ntbLocation)
        Me.nlpFileLocation.Controls.Add(Me.nlbTitle)
        Me.nlpFileLocation.Location = New System.Drawing.Point(37, 95)
        Me.nlpFileLocation.Name = "nlpFileLocation"
        Me.nlpFileLocation.Size = New System.Drawing.Size(534, 61)
        Me.nlpFileLocation.TabIndex = 140
        Me.nlpFileLocation.Visible = False
        '
        'nbtXeroSingleAuth
        '
        Me.nbtXeroSingleAuth.FlatAppearance.BorderSize = 0
        Me.nbtXeroSingleAuth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtXeroSingleAuth.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nbtXeroSingleAuth.Highlight = False
        Me.nbtXeroSingleAuth.InvertBorder = False
        Me.nbtXeroSingleAuth.Location = New System.Drawing.Point(150, 21)
        Me.nbtXeroSingleAuth.Name = "nbtXeroSingleAuth"
        Me.nbtXeroSingleAuth.OverrideButtonColours = False
        Me.nbtXeroSingleAuth.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtXeroSingleAuth.Size = New System.Drawing.Size(373, 33)
        Me.nbtXeroSingleAuth.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtXeroSingleAuth.TabIndex = 5
        Me.nbtXeroSingleAuth.Text = ""
        Me.nbtXeroSingleAuth.UseVisualStyleBackColor = False
        Me.nbtXeroSingleAuth.VeryRound = False
        Me.nbtXeroSingleAuth.Visible = False
        '
        'nbtCoFile
        '
        Me.nbtCoFile.FlatAppearance.BorderSize = 0
        Me.nbtCoFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCoFile.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nbtCoFile.Highlight = False
        Me.nbtCoFile.InvertBorder = False
        Me.nbtCoFile.Location = New System.Drawing.Point(3, 21)
        Me.nbtCoFile.Name = "nbtCoFile"
        Me.nbtCoFile.OverrideButtonColours = False
        Me.nbtCoFile.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCoFile.Size = New System.Drawing.Size(141, 33)
        Me.nbtCoFile.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtCoFile.TabIndex = 2
        Me.nbtCoFile.Text = "Select file"
        Me.nbtCoFile.UseVisualStyleBackColor = False
        Me.nbtCoFile.VeryRound = False
        '
        'nlbCoFile
        '
        Me.nlbCoFile.AutoSize = True
        Me.nlbCoFile.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nlbCoFile.Location = New System.Drawing.Point(150, 28)
        Me.nlbCoFile.Name = "nlbCoFile"
        Me.nlbCoFile.Size = New System.Drawing.Size(84, 18)
        Me.nlbCoFile.TabIndex = 4
        Me.nlbCoFile.Text = "File location"
        '
        'ntbLocation
        '
        Me.ntbLocation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbLocation.EditMaskActual = Nothing
        Me.ntbLocation.EnableScrollBar = False
        Me.ntbLocation.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ntbLocation.HintText = "Default location set in Settings/Options tab"
        Me.ntbLocation.Location = New System.Drawing.Point(150, 21)
        Me.ntbLocation.Multiline = True
        Me.ntbLocation.MultilineNewLook = False
        Me.ntbLocation.Name = "ntbLocation"
        Me.ntbLocation.ReadOnly = True
        Me.ntbLocation.ReadOnlyNewLook = False
        Me.ntbLocation.Size = New System.Drawing.Size(373, 33)
        Me.ntbLocation.TabIndex = 3
        Me.ntbLocation.TabStop = False
        Me.ntbLocation.UsePasswordChar = False
        '
        'nlbTitle
        '
        Me.nlbTitle.AutoSize = True
        Me.nlbTitle.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nlbTitle.Location = New System.Drawing.Point(147, 0)
        Me.nlbTitle.Name = "nlbTitle"
        Me.nlbTitle.Size = New System.Drawing.Size(133, 18)
        Me.nlbTitle.TabIndex = 1
        Me.nlbTitle.Text = "Company"
        '
        'nlpTaldetec
        '
        Me.nlpTaldetec.Controls.Add(Me.ntbTaldetecCoNo)
        Me.nlpTaldetec.Controls.Add(Me.nlbTaldetecCoNo)
        Me.nlpTaldetec.Location = New System.Drawing.Point(37, 171)
        Me.nlpTaldetec.Name = "nlpTaldetec"
        Me.nlpTaldetec.Size = New System.Drawing.Size(534, 61)
        Me.nlpTaldetec.TabIndex = 141
        Me.nlpTaldetec.Visible = False
        '
        'ntbTaldetecCoNo
        '
        Me.ntbTaldetecCoNo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbTaldetecCoNo.EditMaskActual = Nothing
        Me.ntbTaldetecCoNo.EnableScrollBar = False
        Me.ntbTaldetecCoNo.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ntbTaldetecCoNo.HintText = ""
        Me.ntbTaldetecCoNo.Location = New System.Drawing.Point(3, 21)
        Me.ntbTaldetecCoNo.Multiline = True
        Me.ntbTaldetecCoNo.MultilineNewLook = False
        Me.ntbTaldetecCoNo.Name = "ntbTaldetecCoNo"
        Me.ntbTaldetecCoNo.ReadOnly = True
        Me.ntbTaldetecCoNo.ReadOnlyNewLook = False
        Me.ntbTaldetecCoNo.Size = New System.Drawing.Size(520, 33)
        Me.ntbTaldetecCoNo.TabIndex = 3
        Me.ntbTaldetecCoNo.TabStop = False
        Me.ntbTaldetecCoNo.UsePasswordChar = False
        Me.ntbTaldetecCoNo.Visible = False
        '
        'nlbTaldetecCoNo
        '
        Me.nlbTaldetecCoNo.AutoSize = True
        Me.nlbTaldetecCoNo.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nlbTaldetecCoNo.Location = New System.Drawing.Point(3, 0)
        Me.nlbTaldetecCoNo.Name = "nlbTaldetecCoNo"
        Me.nlbTaldetecCoNo.Size = New System.Drawing.Size(136, 18)
        Me.nlbTaldetecCoNo.TabIndex = 1
        Me.nlbTaldetecCoNo.Text = "Company NO:"
        Me.nlbTaldetecCoNo.Visible = False
        '
        'nckJobNumber
        '
        Me.nckJobNumber.Controls.Add(Me.ncoTrackingCats)
        Me.nckJobNumber.Controls.Add(Me.ntbJobNumber)
        Me.nckJobNumber.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nckJobNumber.HideContainer = False
        Me.nckJobNumber.Location = New System.Drawing.Point(37, 248)
        Me.nckJobNumber.Margin = New System.Windows.Forms.Padding(4)
        Me.nckJobNumber.Name = "nckJobNumber"
        Me.nckJobNumber.Size = New System.Drawing.Size(534, 73)
        Me.nckJobNumber.TabIndex = 142
        Me.nckJobNumber.Text = "Show Job Number on forms"
        '
        'ncoTrackingCats
        '
        Me.ncoTrackingCats.CheckBoxes = False
        Me.ncoTrackingCats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoTrackingCats.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoTrackingCats.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ncoTrackingCats.ForceAtLeastOneCheck = False
        Me.ncoTrackingCats.ForceRounded = False
        Me.ncoTrackingCats.FormattingEnabled = True
        Me.ncoTrackingCats.Highlight = False
        Me.ncoTrackingCats.InvertBorder = False
        Me.ncoTrackingCats.Location = New System.Drawing.Point(29, 35)
        Me.ncoTrackingCats.Name = "ncoTrackingCats"
        Me.ncoTrackingCats.PopupThreshold = 0
        Me.ncoTrackingCats.Size = New System.Drawing.Size(308, 30)
        Me.ncoTrackingCats.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoTrackingCats.TabIndex = 9
        Me.ncoTrackingCats.TextDisplayPrefix = ""
        '
        'ntbJobNumber
        '
        Me.ntbJobNumber.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbJobNumber.EditMaskActual = Nothing
        Me.ntbJobNumber.EnableScrollBar = False
        Me.ntbJobNumber.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.ntbJobNumber.HintText = ""
        Me.ntbJobNumber.Location = New System.Drawing.Point(29, 35)
        Me.ntbJobNumber.Multiline = True
        Me.ntbJobNumber.MultilineNewLook = False
        Me.ntbJobNumber.Name = "ntbJobNumber"
        Me.ntbJobNumber.ReadOnly = True
        Me.ntbJobNumber.ReadOnlyNewLook = False
        Me.ntbJobNumber.Size = New System.Drawing.Size(308, 33)
        Me.ntbJobNumber.TabIndex = 8
        Me.ntbJobNumber.TabStop = False
        Me.ntbJobNumber.UsePasswordChar = False
        '
        'nlpnlMYOBAdvanced
        '
        Me.nlpnlMYOBAdvanced.Controls.Add(Me.nltbClientSecret)
        Me.nlpnlMYOBAdvanced.Controls.Add(Me.nlblClientSecret)
        Me.nlpnlMYOBAdvanced.Controls.Add(Me.nltbClientID)
        Me.nlpnlMYOBAdvanced.Controls.Add(Me.nlblClientID)
        Me.nlpnlMYOBAdvanced.Controls.Add(Me.nltbAPIURL)
        Me.nlpnlMYOBAdvanced.Controls.Add(Me.nlblAPIURL)
        Me.nlpnlMYOBAdvanced.Location = New System.Drawing.Point(38, 92)
        Me.nlpnlMYOBAdvanced.Name = "nlpnlMYOBAdvanced"
        Me.nlpnlMYOBAdvanced.Size = New System.Drawing.Size(534, 182)
        Me.nlpnlMYOBAdvanced.TabIndex = 143
        Me.nlpnlMYOBAdvanced.Visible = False
        '
        'nltbClientSecret
        '
        Me.nltbClientSecret.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltbClientSecret.EditMaskActual = Nothing
        Me.nltbClientSecret.EnableScrollBar = False
        Me.nltbClientSecret.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nltbClientSecret.HintText = ""
        Me.nltbClientSecret.Location = New System.Drawing.Point(4, 133)
        Me.nltbClientSecret.Multiline = True
        Me.nltbClientSecret.MultilineNewLook = False
        Me.nltbClientSecret.Name = "nltbClientSecret"
        Me.nltbClientSecret.ReadOnly = True
        Me.nltbClientSecret.ReadOnlyNewLook = False
        Me.nltbClientSecret.Size = New System.Drawing.Size(520, 33)
        Me.nltbClientSecret.TabIndex = 7
        Me.nltbClientSecret.TabStop = False
        Me.nltbClientSecret.UsePasswordChar = False
        '
        'nlblClientSecret
        '
        Me.nlblClientSecret.AutoSize = True
        Me.nlblClientSecret.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nlblClientSecret.Location = New System.Drawing.Point(3, 112)
        Me.nlblClientSecret.Name = "nlblClientSecret"
        Me.nlblClientSecret.Size = New System.Drawing.Size(116, 18)
        Me.nlblClientSecret.TabIndex = 6
        Me.nlblClientSecret.Text = "Client Secret:"
        '
        'nltbClientID
        '
        Me.nltbClientID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltbClientID.EditMaskActual = Nothing
        Me.nltbClientID.EnableScrollBar = False
        Me.nltbClientID.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nltbClientID.HintText = ""
        Me.nltbClientID.Location = New System.Drawing.Point(3, 76)
        Me.nltbClientID.Multiline = True
        Me.nltbClientID.MultilineNewLook = False
        Me.nltbClientID.Name = "nltbClientID"
        Me.nltbClientID.ReadOnly = True
        Me.nltbClientID.ReadOnlyNewLook = False
        Me.nltbClientID.Size = New System.Drawing.Size(520, 33)
        Me.nltbClientID.TabIndex = 5
        Me.nltbClientID.TabStop = False
        Me.nltbClientID.UsePasswordChar = False
        '
        'nlblClientID
        '
        Me.nlblClientID.AutoSize = True
        Me.nlblClientID.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nlblClientID.Location = New System.Drawing.Point(4, 58)
        Me.nlblClientID.Name = "nlblClientID"
        Me.nlblClientID.Size = New System.Drawing.Size(77, 18)
        Me.nlblClientID.TabIndex = 4
        Me.nlblClientID.Text = "Client ID:"
        '
        'nltbAPIURL
        '
        Me.nltbAPIURL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltbAPIURL.EditMaskActual = Nothing
        Me.nltbAPIURL.EnableScrollBar = False
        Me.nltbAPIURL.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nltbAPIURL.HintText = ""
        Me.nltbAPIURL.Location = New System.Drawing.Point(3, 21)
        Me.nltbAPIURL.Multiline = True
        Me.nltbAPIURL.MultilineNewLook = False
        Me.nltbAPIURL.Name = "nltbAPIURL"
        Me.nltbAPIURL.ReadOnly = True
        Me.nltbAPIURL.ReadOnlyNewLook = False
        Me.nltbAPIURL.Size = New System.Drawing.Size(520, 33)
        Me.nltbAPIURL.TabIndex = 3
        Me.nltbAPIURL.TabStop = False
        Me.nltbAPIURL.UsePasswordChar = False
        '
        'nlblAPIURL
        '
        Me.nlblAPIURL.AutoSize = True
        Me.nlblAPIURL.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nlblAPIURL.Location = New System.Drawing.Point(3, 0)
        Me.nlblAPIURL.Name = "nlblAPIURL"
        Me.nlblAPIURL.Size = New System.Drawing.Size(64, 18)
        Me.nlblAPIURL.TabIndex = 1
        Me.nlblAPIURL.Text = "API URL:"
        '
        'frmNewLookSettingsDBCompany
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(610, 465)
        Me.Controls.Add(Me.nlpnlMYOBAdvanced)
        Me.Controls.Add(Me.nckJobNumber)
        Me.Controls.Add(Me.nlpTaldetec)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlpFileLocation)
        Me.Controls.Add(Me.nlpMYOBCloud)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2568, 1441)
        Me.MinimumSize = New System.Drawing.Size(610, 430)
        Me.Name = "frmNewLookSettingsDBCompany"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookSettingsDBCompany"
        Me.Controls.SetChildIndex(Me.nlpMYOBCloud, 0)
        Me.Controls.SetChildIndex(Me.nlpFileLocation, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nlpTaldetec, 0)
        Me.Controls.SetChildIndex(Me.nckJobNumber, 0)
        Me.Controls.SetChildIndex(Me.nlpnlMYOBAdvanced, 0)
        Me.Controls.SetChildIndex(Me.pnlMYOBAdvanced, 0)
        Me.Controls.SetChildIndex(Me.lblStore, 0)
        Me.Controls.SetChildIndex(Me.chkJobNumber, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.pnlMYOBCloud, 0)
        Me.Controls.SetChildIndex(Me.pnlFileLocation, 0)
        Me.Controls.SetChildIndex(Me.pnlTaldeTec, 0)
        Me.chkJobNumber.ResumeLayout(False)
        Me.chkJobNumber.PerformLayout()
        Me.pnlMYOBCloud.ResumeLayout(False)
        Me.pnlMYOBCloud.PerformLayout()
        Me.pnlFileLocation.ResumeLayout(False)
        Me.pnlFileLocation.PerformLayout()
        Me.pnlTaldeTec.ResumeLayout(False)
        Me.pnlTaldeTec.PerformLayout()
        Me.pnlMYOBAdvanced.ResumeLayout(False)
        Me.pnlMYOBAdvanced.PerformLayout()
        Me.nlpMYOBCloud.ResumeLayout(False)
        Me.nlpMYOBCloud.PerformLayout()
        Me.nlpFileLocation.ResumeLayout(False)
        Me.nlpFileLocation.PerformLayout()
        Me.nlpTaldetec.ResumeLayout(False)
        Me.nlpTaldetec.PerformLayout()
        Me.nckJobNumber.ResumeLayout(False)
        Me.nckJobNumber.PerformLayout()
        Me.nlpnlMYOBAdvanced.ResumeLayout(False)
        Me.nlpnlMYOBAdvanced.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nlpMYOBCloud As System.Windows.Forms.Panel
    Friend WithEvents ncoCloudFile As WelroDex.NewCombo
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlpFileLocation As System.Windows.Forms.Panel
    Friend WithEvents nbtCoFile As WelroDex.NewButton
    Friend WithEvents nlbTitle As WelroDex.NewLabel
    Friend WithEvents ntbLocation As WelroDex.NewTextBox
    Friend WithEvents nlbCoFile As WelroDex.NewLabel
    Friend WithEvents nlpTaldetec As System.Windows.Forms.Panel
    Friend WithEvents ntbTaldetecCoNo As WelroDex.NewTextBox
    Friend WithEvents nlbTaldetecCoNo As WelroDex.NewLabel
    Friend WithEvents nckJobNumber As WelroDex.NewGroupCheck
    Friend WithEvents ncoTrackingCats As WelroDex.NewCombo
    Friend WithEvents ntbJobNumber As WelroDex.NewTextBox
    Friend WithEvents nbtXeroSingleAuth As WelroDex.NewButton
    Friend WithEvents nlpnlMYOBAdvanced As System.Windows.Forms.Panel
    Friend WithEvents nltbClientSecret As WelroDex.NewTextBox
    Friend WithEvents nlblClientSecret As WelroDex.NewLabel
    Friend WithEvents nltbClientID As WelroDex.NewTextBox
    Friend WithEvents nlblClientID As WelroDex.NewLabel
    Friend WithEvents nltbAPIURL As WelroDex.NewTextBox
    Friend WithEvents nlblAPIURL As WelroDex.NewLabel
End Class
End Namespace

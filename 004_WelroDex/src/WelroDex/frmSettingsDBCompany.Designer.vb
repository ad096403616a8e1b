Namespace WelroDex
Partial Class frmSettingsDBCompany
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.lblStore = New System.Windows.Forms.Label()
        Me.btnCoFile = New System.Windows.Forms.Button()
        Me.lblCoFile = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtTaldetecCoNo = New System.Windows.Forms.TextBox()
        Me.lblTaldetecCoNo = New System.Windows.Forms.Label()
        Me.txtCoFile = New System.Windows.Forms.TextBox()
        Me.pnlMYOBCloud = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboCloudFile = New System.Windows.Forms.ComboBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.pnlFileLocation = New System.Windows.Forms.Panel()
        Me.btnXeroSingleAuth = New System.Windows.Forms.Button()
        Me.pnlTaldeTec = New System.Windows.Forms.Panel()
        Me.chkJobNumber = New uctGroupCheck()
        Me.cbTrackingCats = New System.Windows.Forms.ComboBox()
        Me.txtJobNumber = New System.Windows.Forms.TextBox()
        Me.pnlMYOBAdvanced = New System.Windows.Forms.Panel()
        Me.lblAuthSecret = New System.Windows.Forms.Label()
        Me.txtAuthSecret = New System.Windows.Forms.TextBox()
        Me.lblAuthStoreID = New System.Windows.Forms.Label()
        Me.txtAuthStoreID = New System.Windows.Forms.TextBox()
        Me.lblCompanyURL = New System.Windows.Forms.Label()
        Me.txtCompanyURL = New System.Windows.Forms.TextBox()
        Me.pnlMYOBCloud.SuspendLayout()
        Me.pnlFileLocation.SuspendLayout()
        Me.pnlTaldeTec.SuspendLayout()
        Me.chkJobNumber.SuspendLayout()
        Me.pnlMYOBAdvanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStore
        '
        Me.lblStore.AutoSize = True
        Me.lblStore.Location = New System.Drawing.Point(117, 23)
        Me.lblStore.Name = "lblStore"
        Me.lblStore.Size = New System.Drawing.Size(35, 13)
        Me.lblStore.TabIndex = 1
        Me.lblStore.Text = "File:"
        '
        'btnCoFile
        '
        Me.btnCoFile.Location = New System.Drawing.Point(3, 4)
        Me.btnCoFile.Name = "btnCoFile"
        Me.btnCoFile.Size = New System.Drawing.Size(99, 23)
        Me.btnCoFile.TabIndex = 2
        Me.btnCoFile.Text = "MYOB-Cloud:"
        Me.btnCoFile.UseVisualStyleBackColor = True
        '
        'lblCoFile
        '
        Me.lblCoFile.AutoSize = True
        Me.lblCoFile.Location = New System.Drawing.Point(117, 7)
        Me.lblCoFile.Name = "lblCoFile"
        Me.lblCoFile.Size = New System.Drawing.Size(35, 13)
        Me.lblCoFile.TabIndex = 3
        Me.lblCoFile.Text = "File:"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Cloud Files (*.*)|*.*"
        Me.OpenFileDialog1.ValidateNames = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(240, 199)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 132
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(321, 199)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 133
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(1, 5)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(101, 19)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Cloud File to sell:"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtTaldetecCoNo
        '
        Me.txtTaldetecCoNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTaldetecCoNo.Location = New System.Drawing.Point(123, 2)
        Me.txtTaldetecCoNo.Name = "txtTaldetecCoNo"
        Me.txtTaldetecCoNo.Size = New System.Drawing.Size(223, 20)
        Me.txtTaldetecCoNo.TabIndex = 3
        Me.txtTaldetecCoNo.Visible = False
        '
        'lblTaldetecCoNo
        '
        Me.lblTaldetecCoNo.Location = New System.Drawing.Point(4, 6)
        Me.lblTaldetecCoNo.Name = "lblTaldetecCoNo"
        Me.lblTaldetecCoNo.Size = New System.Drawing.Size(113, 17)
        Me.lblTaldetecCoNo.TabIndex = 2
        Me.lblTaldetecCoNo.Text = "CO URL:"
        Me.lblTaldetecCoNo.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblTaldetecCoNo.Visible = False
        '
        'txtCoFile
        '
        Me.txtCoFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCoFile.Location = New System.Drawing.Point(110, 4)
        Me.txtCoFile.Name = "txtCoFile"
        Me.txtCoFile.Size = New System.Drawing.Size(223, 20)
        Me.txtCoFile.TabIndex = 1
        '
        'pnlMYOBCloud
        '
        Me.pnlMYOBCloud.Controls.Add(Me.Label3)
        Me.pnlMYOBCloud.Controls.Add(Me.cboCloudFile)
        Me.pnlMYOBCloud.Location = New System.Drawing.Point(28, 39)
        Me.pnlMYOBCloud.Name = "pnlMYOBCloud"
        Me.pnlMYOBCloud.Size = New System.Drawing.Size(354, 31)
        Me.pnlMYOBCloud.TabIndex = 135
        Me.pnlMYOBCloud.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "MYOB-Cloud:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboCloudFile
        '
        Me.cboCloudFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCloudFile.FormattingEnabled = True
        Me.cboCloudFile.Location = New System.Drawing.Point(92, 5)
        Me.cboCloudFile.Name = "cboCloudFile"
        Me.cboCloudFile.Size = New System.Drawing.Size(233, 21)
        Me.cboCloudFile.TabIndex = 1
        '
        'pnlFileLocation
        '
        Me.pnlFileLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFileLocation.Controls.Add(Me.btnXeroSingleAuth)
        Me.pnlFileLocation.Controls.Add(Me.lblCoFile)
        Me.pnlFileLocation.Controls.Add(Me.lblTitle)
        Me.pnlFileLocation.Controls.Add(Me.btnCoFile)
        Me.pnlFileLocation.Controls.Add(Me.txtCoFile)
        Me.pnlFileLocation.Location = New System.Drawing.Point(50, 41)
        Me.pnlFileLocation.Name = "pnlFileLocation"
        Me.pnlFileLocation.Size = New System.Drawing.Size(351, 31)
        Me.pnlFileLocation.TabIndex = 136
        Me.pnlFileLocation.Visible = False
        '
        'btnXeroSingleAuth
        '
        Me.btnXeroSingleAuth.Location = New System.Drawing.Point(110, 4)
        Me.btnXeroSingleAuth.Name = "btnXeroSingleAuth"
        Me.btnXeroSingleAuth.Size = New System.Drawing.Size(223, 23)
        Me.btnXeroSingleAuth.TabIndex = 139
        Me.btnXeroSingleAuth.UseVisualStyleBackColor = True
        Me.btnXeroSingleAuth.Visible = False
        '
        'pnlTaldeTec
        '
        Me.pnlTaldeTec.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTaldeTec.Controls.Add(Me.lblTaldetecCoNo)
        Me.pnlTaldeTec.Controls.Add(Me.txtTaldetecCoNo)
        Me.pnlTaldeTec.Location = New System.Drawing.Point(38, 79)
        Me.pnlTaldeTec.Name = "pnlTaldeTec"
        Me.pnlTaldeTec.Size = New System.Drawing.Size(355, 25)
        Me.pnlTaldeTec.TabIndex = 138
        Me.pnlTaldeTec.Visible = False
        '
        'chkJobNumber
        '
        Me.chkJobNumber.Controls.Add(Me.cbTrackingCats)
        Me.chkJobNumber.Controls.Add(Me.txtJobNumber)
        Me.chkJobNumber.HideContainer = True
        Me.chkJobNumber.Location = New System.Drawing.Point(27, 109)
        Me.chkJobNumber.Name = "chkJobNumber"
        Me.chkJobNumber.Size = New System.Drawing.Size(369, 45)
        Me.chkJobNumber.TabIndex = 131
        Me.chkJobNumber.Text = "Job Number"
        '
        'cbTrackingCats
        '
        Me.cbTrackingCats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTrackingCats.FormattingEnabled = True
        Me.cbTrackingCats.Location = New System.Drawing.Point(27, 21)
        Me.cbTrackingCats.Name = "cbTrackingCats"
        Me.cbTrackingCats.Size = New System.Drawing.Size(172, 21)
        Me.cbTrackingCats.TabIndex = 139
        '
        'txtJobNumber
        '
        Me.txtJobNumber.Location = New System.Drawing.Point(276, 0)
        Me.txtJobNumber.Name = "txtJobNumber"
        Me.txtJobNumber.Size = New System.Drawing.Size(81, 20)
        Me.txtJobNumber.TabIndex = 2
        '
        'pnlMYOBAdvanced
        '
        Me.pnlMYOBAdvanced.Controls.Add(Me.lblAuthSecret)
        Me.pnlMYOBAdvanced.Controls.Add(Me.txtAuthSecret)
        Me.pnlMYOBAdvanced.Controls.Add(Me.lblAuthStoreID)
        Me.pnlMYOBAdvanced.Controls.Add(Me.txtAuthStoreID)
        Me.pnlMYOBAdvanced.Controls.Add(Me.lblCompanyURL)
        Me.pnlMYOBAdvanced.Controls.Add(Me.txtCompanyURL)
        Me.pnlMYOBAdvanced.Location = New System.Drawing.Point(27, 74)
        Me.pnlMYOBAdvanced.Name = "pnlMYOBAdvanced"
        Me.pnlMYOBAdvanced.Size = New System.Drawing.Size(375, 91)
        Me.pnlMYOBAdvanced.TabIndex = 139
        Me.pnlMYOBAdvanced.Visible = False
        '
        'lblAuthSecret
        '
        Me.lblAuthSecret.AutoSize = True
        Me.lblAuthSecret.Location = New System.Drawing.Point(31, 59)
        Me.lblAuthSecret.Name = "lblAuthSecret"
        Me.lblAuthSecret.Size = New System.Drawing.Size(63, 13)
        Me.lblAuthSecret.TabIndex = 5
        Me.lblAuthSecret.Text = "Authentication:"
        '
        'txtAuthSecret
        '
        Me.txtAuthSecret.Location = New System.Drawing.Point(125, 56)
        Me.txtAuthSecret.Name = "txtAuthSecret"
        Me.txtAuthSecret.Size = New System.Drawing.Size(245, 20)
        Me.txtAuthSecret.TabIndex = 4
        '
        'lblAuthStoreID
        '
        Me.lblAuthStoreID.AutoSize = True
        Me.lblAuthStoreID.Location = New System.Drawing.Point(23, 36)
        Me.lblAuthStoreID.Name = "lblAuthStoreID"
        Me.lblAuthStoreID.Size = New System.Drawing.Size(71, 13)
        Me.lblAuthStoreID.TabIndex = 3
        Me.lblAuthStoreID.Text = "Authentication Store ID:"
        '
        'txtAuthStoreID
        '
        Me.txtAuthStoreID.Location = New System.Drawing.Point(125, 32)
        Me.txtAuthStoreID.Name = "txtAuthStoreID"
        Me.txtAuthStoreID.Size = New System.Drawing.Size(245, 20)
        Me.txtAuthStoreID.TabIndex = 2
        '
        'lblCompanyURL
        '
        Me.lblCompanyURL.AutoSize = True
        Me.lblCompanyURL.Location = New System.Drawing.Point(18, 11)
        Me.lblCompanyURL.Name = "lblCompanyURL"
        Me.lblCompanyURL.Size = New System.Drawing.Size(76, 13)
        Me.lblCompanyURL.TabIndex = 1
        Me.lblCompanyURL.Text = "Company:"
        '
        'txtCompanyURL
        '
        Me.txtCompanyURL.Location = New System.Drawing.Point(125, 8)
        Me.txtCompanyURL.Name = "txtCompanyURL"
        Me.txtCompanyURL.Size = New System.Drawing.Size(245, 20)
        Me.txtCompanyURL.TabIndex = 0
        '
        'frmSettingsDBCompany
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(409, 234)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlTaldeTec)
        Me.Controls.Add(Me.pnlMYOBAdvanced)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkJobNumber)
        Me.Controls.Add(Me.lblStore)
        Me.Controls.Add(Me.pnlFileLocation)
        Me.Controls.Add(Me.pnlMYOBCloud)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(425, 224)
        Me.Name = "frmSettingsDBCompany"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Company Settings"
        Me.pnlMYOBCloud.ResumeLayout(False)
        Me.pnlMYOBCloud.PerformLayout()
        Me.pnlFileLocation.ResumeLayout(False)
        Me.pnlFileLocation.PerformLayout()
        Me.pnlTaldeTec.ResumeLayout(False)
        Me.pnlTaldeTec.PerformLayout()
        Me.chkJobNumber.ResumeLayout(False)
        Me.chkJobNumber.PerformLayout()
        Me.pnlMYOBAdvanced.ResumeLayout(False)
        Me.pnlMYOBAdvanced.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtCoFile As System.Windows.Forms.TextBox
End Class
End Namespace

Namespace LoginDialogs2
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class LoginForm
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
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
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginForm))
            Me.btnCancel = New System.Windows.Forms.Button()
            Me.btnOK = New System.Windows.Forms.Button()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.txtPassword = New System.Windows.Forms.TextBox()
            Me.lnkForgot = New System.Windows.Forms.LinkLabel()
            Me.lblUsername = New System.Windows.Forms.Label()
            Me.cboUsername = New System.Windows.Forms.ComboBox()
            Me.chkTSAutoAuth = New System.Windows.Forms.CheckBox()
            Me.cboAction = New System.Windows.Forms.ComboBox()
            Me.SuspendLayout()
            '
            'btnCancel
            '
            Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnCancel.Location = New System.Drawing.Point(236, 110)
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.Size = New System.Drawing.Size(75, 23)
            Me.btnCancel.TabIndex = 3
            Me.btnCancel.Text = "Cancel"
            Me.btnCancel.UseVisualStyleBackColor = True
            '
            'btnOK
            '
            Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnOK.Location = New System.Drawing.Point(155, 110)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(75, 23)
            Me.btnOK.TabIndex = 2
            Me.btnOK.Text = "OK"
            Me.btnOK.UseVisualStyleBackColor = True
            '
            'Label2
            '
            Me.Label2.AutoSize = True
            Me.Label2.Location = New System.Drawing.Point(23, 54)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(56, 13)
            Me.Label2.TabIndex = 8
            Me.Label2.Text = "Password:"
            '
            'txtPassword
            '
            Me.txtPassword.Location = New System.Drawing.Point(85, 51)
            Me.txtPassword.Name = "txtPassword"
            Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
            Me.txtPassword.Size = New System.Drawing.Size(145, 20)
            Me.txtPassword.TabIndex = 1
            '
            'lnkForgot
            '
            Me.lnkForgot.AutoSize = True
            Me.lnkForgot.Location = New System.Drawing.Point(145, 74)
            Me.lnkForgot.Name = "lnkForgot"
            Me.lnkForgot.Size = New System.Drawing.Size(85, 13)
            Me.lnkForgot.TabIndex = 4
            Me.lnkForgot.TabStop = True
            Me.lnkForgot.Text = StringTable.StringTable.GetMessageText(231148)
            '
            'lblUsername
            '
            Me.lblUsername.AutoSize = True
            Me.lblUsername.Location = New System.Drawing.Point(21, 27)
            Me.lblUsername.Name = "lblUsername"
            Me.lblUsername.Size = New System.Drawing.Size(58, 13)
            Me.lblUsername.TabIndex = 10
            Me.lblUsername.Text = "Username:"
            Me.lblUsername.TextAlign = System.Drawing.ContentAlignment.TopRight
            '
            'cboUsername
            '
            Me.cboUsername.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboUsername.FormattingEnabled = True
            Me.cboUsername.Location = New System.Drawing.Point(85, 24)
            Me.cboUsername.Name = "cboUsername"
            Me.cboUsername.Size = New System.Drawing.Size(145, 21)
            Me.cboUsername.Sorted = True
            Me.cboUsername.TabIndex = 0
            '
            'chkTSAutoAuth
            '
            Me.chkTSAutoAuth.AutoSize = True
            Me.chkTSAutoAuth.Location = New System.Drawing.Point(26, 87)
            Me.chkTSAutoAuth.Name = "chkTSAutoAuth"
            Me.chkTSAutoAuth.Size = New System.Drawing.Size(90, 17)
            Me.chkTSAutoAuth.TabIndex = 11
            Me.chkTSAutoAuth.Text = "Auto-Auth"
            Me.chkTSAutoAuth.UseVisualStyleBackColor = True
            Me.chkTSAutoAuth.Visible = False
            '
            'cboAction
            '
            Me.cboAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboAction.FormattingEnabled = True
            Me.cboAction.Items.AddRange(New Object() {"Switch user account", "Add a user account...", "Delete selected user account..."})
            Me.cboAction.Location = New System.Drawing.Point(236, 24)
            Me.cboAction.Name = "cboAction"
            Me.cboAction.Size = New System.Drawing.Size(75, 21)
            Me.cboAction.TabIndex = 13
            '
            'frmLogin
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(323, 145)
            Me.ControlBox = False
            Me.Controls.Add(Me.cboAction)
            Me.Controls.Add(Me.chkTSAutoAuth)
            Me.Controls.Add(Me.cboUsername)
            Me.Controls.Add(Me.lblUsername)
            Me.Controls.Add(Me.lnkForgot)
            Me.Controls.Add(Me.btnCancel)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.txtPassword)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.KeyPreview = True
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "frmLogin"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Login"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Protected WithEvents btnCancel As System.Windows.Forms.Button
        Protected WithEvents btnOK As System.Windows.Forms.Button
        Protected WithEvents Label2 As System.Windows.Forms.Label
        Protected WithEvents txtPassword As System.Windows.Forms.TextBox
        Protected WithEvents lnkForgot As System.Windows.Forms.LinkLabel
        Protected WithEvents lblUsername As System.Windows.Forms.Label
        Protected WithEvents cboUsername As System.Windows.Forms.ComboBox
        Protected WithEvents chkTSAutoAuth As System.Windows.Forms.CheckBox
        Friend WithEvents cboAction As System.Windows.Forms.ComboBox
    End Class
End Namespace

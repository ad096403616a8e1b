Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetupMachine
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInstallCode = New System.Windows.Forms.Label()
        Me.lblUsername = New System.Windows.Forms.Label()
        Me.pnlStep1 = New System.Windows.Forms.Panel()
        Me.lnkResetPassword = New System.Windows.Forms.LinkLabel()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.txtDisplayName = New System.Windows.Forms.TextBox()
        Me.lblInstruct = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.pnlStep2 = New System.Windows.Forms.Panel()
        Me.optReinstall = New uctGroupOption()
        Me.cboExist = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.optNew = New uctGroupOption()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.pnlStep1.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.optReinstall.SuspendLayout()
        Me.optNew.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInstallCode
        '
        Me.lblInstallCode.Location = New System.Drawing.Point(34, 92)
        Me.lblInstallCode.Name = "lblInstallCode"
        Me.lblInstallCode.Size = New System.Drawing.Size(87, 13)
        Me.lblInstallCode.TabIndex = 1
        Me.lblInstallCode.Text = StringTable.StringTable.GetMessageText(212784)
        Me.lblInstallCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblUsername
        '
        Me.lblUsername.Location = New System.Drawing.Point(29, 66)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Size = New System.Drawing.Size(92, 17)
        Me.lblUsername.TabIndex = 0
        Me.lblUsername.Text = StringTable.StringTable.GetMessageText(216266)
        Me.lblUsername.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlStep1
        '
        Me.pnlStep1.Controls.Add(Me.lnkResetPassword)
        Me.pnlStep1.Controls.Add(Me.txtPassword)
        Me.pnlStep1.Controls.Add(Me.lblPassword)
        Me.pnlStep1.Controls.Add(Me.lblInstallCode)
        Me.pnlStep1.Controls.Add(Me.lblUsername)
        Me.pnlStep1.Controls.Add(Me.txtEmail)
        Me.pnlStep1.Controls.Add(Me.txtDisplayName)
        Me.pnlStep1.Location = New System.Drawing.Point(4, 54)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(344, 190)
        Me.pnlStep1.TabIndex = 134
        '
        'lnkResetPassword
        '
        Me.lnkResetPassword.AutoSize = True
        Me.lnkResetPassword.Location = New System.Drawing.Point(208, 138)
        Me.lnkResetPassword.Name = "lnkResetPassword"
        Me.lnkResetPassword.Size = New System.Drawing.Size(83, 13)
        Me.lnkResetPassword.TabIndex = 140
        Me.lnkResetPassword.TabStop = True
        Me.lnkResetPassword.Text = StringTable.StringTable.GetMessageText(227610)
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(127, 115)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(164, 20)
        Me.txtPassword.TabIndex = 139
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(17, 118)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(104, 17)
        Me.lblPassword.TabIndex = 138
        Me.lblPassword.Text = StringTable.StringTable.GetMessageText(219640)
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(127, 89)
        Me.txtEmail.MaxLength = 500
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(164, 20)
        Me.txtEmail.TabIndex = 136
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Location = New System.Drawing.Point(127, 63)
        Me.txtDisplayName.Name = "txtDisplayName"
        Me.txtDisplayName.Size = New System.Drawing.Size(164, 20)
        Me.txtDisplayName.TabIndex = 135
        '
        'lblInstruct
        '
        Me.lblInstruct.BackColor = System.Drawing.Color.White
        Me.lblInstruct.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInstruct.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.Location = New System.Drawing.Point(0, 0)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.Size = New System.Drawing.Size(353, 51)
        Me.lblInstruct.TabIndex = 135
        Me.lblInstruct.Text = StringTable.StringTable.GetMessageText(228058)
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(266, 268)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = StringTable.StringTable.GetMessageText(35228)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.Location = New System.Drawing.Point(185, 268)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 8
        Me.btnNext.Text = StringTable.StringTable.GetMessageText(228192)
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'pnlStep2
        '
        Me.pnlStep2.Controls.Add(Me.optReinstall)
        Me.pnlStep2.Controls.Add(Me.optNew)
        Me.pnlStep2.Location = New System.Drawing.Point(4, 54)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(344, 190)
        Me.pnlStep2.TabIndex = 136
        Me.pnlStep2.Visible = False
        '
        'optReinstall
        '
        Me.optReinstall.Checked = False
        Me.optReinstall.Controls.Add(Me.cboExist)
        Me.optReinstall.Controls.Add(Me.Label4)
        Me.optReinstall.Controls.Add(Me.Label3)
        Me.optReinstall.HideContainer = False
        Me.optReinstall.Location = New System.Drawing.Point(10, 87)
        Me.optReinstall.Name = "optReinstall"
        Me.optReinstall.Size = New System.Drawing.Size(324, 78)
        Me.optReinstall.TabIndex = 5
        Me.optReinstall.Text = StringTable.StringTable.GetMessageText(228256)
        '
        'cboExist
        '
        Me.cboExist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExist.FormattingEnabled = True
        Me.cboExist.Location = New System.Drawing.Point(169, 51)
        Me.cboExist.Name = "cboExist"
        Me.cboExist.Size = New System.Drawing.Size(142, 21)
        Me.cboExist.Sorted = True
        Me.cboExist.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(144, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = StringTable.StringTable.GetMessageText(228392)
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(19, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(305, 34)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = StringTable.StringTable.GetMessageText(228452)
        '
        'optNew
        '
        Me.optNew.Checked = True
        Me.optNew.Controls.Add(Me.txtLocation)
        Me.optNew.Controls.Add(Me.Label2)
        Me.optNew.HideContainer = False
        Me.optNew.Location = New System.Drawing.Point(10, 15)
        Me.optNew.Name = "optNew"
        Me.optNew.Size = New System.Drawing.Size(324, 63)
        Me.optNew.TabIndex = 3
        Me.optNew.Text = StringTable.StringTable.GetMessageText(228694)
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(169, 24)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(115, 20)
        Me.txtLocation.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = StringTable.StringTable.GetMessageText(228392)
        '
        'btnPrev
        '
        Me.btnPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrev.Enabled = False
        Me.btnPrev.Location = New System.Drawing.Point(104, 268)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(75, 23)
        Me.btnPrev.TabIndex = 137
        Me.btnPrev.Text = StringTable.StringTable.GetMessageText(228818)
        Me.btnPrev.UseVisualStyleBackColor = True
        '
        'frmSetupMachine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(353, 303)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.lblInstruct)
        Me.Controls.Add(Me.pnlStep1)
        Me.Controls.Add(Me.pnlStep2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetupMachine"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = StringTable.StringTable.GetMessageText(228876)
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep1.PerformLayout()
        Me.pnlStep2.ResumeLayout(False)
        Me.optReinstall.ResumeLayout(False)
        Me.optReinstall.PerformLayout()
        Me.optNew.ResumeLayout(False)
        Me.optNew.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

  Protected WithEvents lblUsername As System.Windows.Forms.Label
  Protected WithEvents lblInstallCode As System.Windows.Forms.Label
  Protected WithEvents pnlStep1 As System.Windows.Forms.Panel
  Protected WithEvents lblInstruct As System.Windows.Forms.Label
  Protected WithEvents btnCancel As System.Windows.Forms.Button
  Protected WithEvents btnNext As System.Windows.Forms.Button
  Protected WithEvents pnlStep2 As System.Windows.Forms.Panel
  Protected WithEvents optNew As uctGroupOption
  Protected WithEvents optReinstall As uctGroupOption
  Protected WithEvents Label3 As System.Windows.Forms.Label
  Protected WithEvents txtLocation As System.Windows.Forms.TextBox
  Protected WithEvents Label2 As System.Windows.Forms.Label
  Protected WithEvents cboExist As System.Windows.Forms.ComboBox
  Protected WithEvents Label4 As System.Windows.Forms.Label
  Protected WithEvents btnPrev As System.Windows.Forms.Button
  Protected WithEvents txtDisplayName As System.Windows.Forms.TextBox
  Protected WithEvents txtEmail As System.Windows.Forms.TextBox
  Protected WithEvents txtPassword As System.Windows.Forms.TextBox
  Protected WithEvents lblPassword As System.Windows.Forms.Label
  Protected WithEvents lnkResetPassword As System.Windows.Forms.LinkLabel
End Class
End Namespace

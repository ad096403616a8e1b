Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmXeroAuth
    Inherits System.Windows.Forms.Form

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
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtOAuth = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me._lblError = New System.Windows.Forms.Label
        Me.chkStayAuthed = New System.Windows.Forms.CheckBox
        Me.pnlold = New System.Windows.Forms.Panel
        Me.nlpnlNew = New System.Windows.Forms.Panel
        Me.nlbtnClose = New WelroDex.NewButton
        Me.nlbtnOK = New WelroDex.NewButton
        Me.nlchkStayAuthed = New WelroDex.NewCheckBox
        Me.nltxtOAuth = New WelroDex.NewTextBox
        Me.NewLabel1 = New WelroDex.NewLabel
        Me.nllblerror = New WelroDex.NewLabel
        Me.pnlold.SuspendLayout()
        Me.nlpnlNew.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(82, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(203, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Click Connect below to Start Authorisation"
        '
        'txtOAuth
        '
        Me.txtOAuth.Location = New System.Drawing.Point(86, 95)
        Me.txtOAuth.Name = "txtOAuth"
        Me.txtOAuth.Size = New System.Drawing.Size(200, 20)
        Me.txtOAuth.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(262, 170)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(343, 170)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        '_lblError
        '
        Me._lblError.AutoSize = True
        Me._lblError.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblError.ForeColor = System.Drawing.Color.Red
        Me._lblError.Location = New System.Drawing.Point(40, 43)
        Me._lblError.Name = "_lblError"
        Me._lblError.Size = New System.Drawing.Size(291, 20)
        Me._lblError.TabIndex = 3
        Me._lblError.Text = "Incorrect Authorisation Code.  Please Try Again."
        Me._lblError.Visible = False
        '
        'chkStayAuthed
        '
        Me.chkStayAuthed.AutoSize = True
        Me.chkStayAuthed.Checked = True
        Me.chkStayAuthed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStayAuthed.Location = New System.Drawing.Point(86, 121)
        Me.chkStayAuthed.Name = "chkStayAuthed"
        Me.chkStayAuthed.Size = New System.Drawing.Size(170, 17)
        Me.chkStayAuthed.TabIndex = 4
        Me.chkStayAuthed.Text = "Remember Me in the Cloud."
        Me.chkStayAuthed.UseVisualStyleBackColor = True
        Me.chkStayAuthed.Visible = False
        '
        'pnlold
        '
        Me.pnlold.Controls.Add(Me._lblError)
        Me.pnlold.Controls.Add(Me.chkStayAuthed)
        Me.pnlold.Controls.Add(Me.Label1)
        Me.pnlold.Controls.Add(Me.txtOAuth)
        Me.pnlold.Controls.Add(Me.btnCancel)
        Me.pnlold.Controls.Add(Me.btnOK)
        Me.pnlold.Location = New System.Drawing.Point(9, 10)
        Me.pnlold.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pnlold.Name = "pnlold"
        Me.pnlold.Size = New System.Drawing.Size(428, 203)
        Me.pnlold.TabIndex = 5
        '
        'nlpnlNew
        '
        Me.nlpnlNew.BackColor = System.Drawing.Color.White
        Me.nlpnlNew.Controls.Add(Me.nlbtnClose)
        Me.nlpnlNew.Controls.Add(Me.nlbtnOK)
        Me.nlpnlNew.Controls.Add(Me.nlchkStayAuthed)
        Me.nlpnlNew.Controls.Add(Me.nltxtOAuth)
        Me.nlpnlNew.Controls.Add(Me.NewLabel1)
        Me.nlpnlNew.Controls.Add(Me.nllblerror)
        Me.nlpnlNew.Location = New System.Drawing.Point(9, 218)
        Me.nlpnlNew.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.nlpnlNew.Name = "nlpnlNew"
        Me.nlpnlNew.Size = New System.Drawing.Size(428, 238)
        Me.nlpnlNew.TabIndex = 6
        '
        'nlbtnClose
        '
        Me.nlbtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnClose.FlatAppearance.BorderSize = 0
        Me.nlbtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnClose.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnClose.Highlight = False
        Me.nlbtnClose.InvertBorder = False
        Me.nlbtnClose.Location = New System.Drawing.Point(230, 198)
        Me.nlbtnClose.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.nlbtnClose.Name = "nlbtnClose"
        Me.nlbtnClose.OverrideButtonColours = False
        Me.nlbtnClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnClose.Size = New System.Drawing.Size(86, 27)
        Me.nlbtnClose.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlbtnClose.TabIndex = 5
        Me.nlbtnClose.Text = "Cancel"
        Me.nlbtnClose.UseVisualStyleBackColor = False
        Me.nlbtnClose.VeryRound = False
        '
        'nlbtnOK
        '
        Me.nlbtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnOK.FlatAppearance.BorderSize = 0
        Me.nlbtnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnOK.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnOK.Highlight = False
        Me.nlbtnOK.InvertBorder = False
        Me.nlbtnOK.Location = New System.Drawing.Point(332, 198)
        Me.nlbtnOK.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.nlbtnOK.Name = "nlbtnOK"
        Me.nlbtnOK.OverrideButtonColours = False
        Me.nlbtnOK.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnOK.Size = New System.Drawing.Size(86, 27)
        Me.nlbtnOK.Style = WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nlbtnOK.TabIndex = 4
        Me.nlbtnOK.Text = "Connect"
        Me.nlbtnOK.UseVisualStyleBackColor = False
        Me.nlbtnOK.VeryRound = False
        '
        'nlchkStayAuthed
        '
        Me.nlchkStayAuthed.AutoSize = True
        Me.nlchkStayAuthed.BackColor = System.Drawing.Color.Transparent
        Me.nlchkStayAuthed.Checked = True
        Me.nlchkStayAuthed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkStayAuthed.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkStayAuthed.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkStayAuthed.Highlight = False
        Me.nlchkStayAuthed.Location = New System.Drawing.Point(23, 141)
        Me.nlchkStayAuthed.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.nlchkStayAuthed.Name = "nlchkStayAuthed"
        Me.nlchkStayAuthed.Padding = New System.Windows.Forms.Padding(11, 0, 0, 0)
        Me.nlchkStayAuthed.Size = New System.Drawing.Size(258, 33)
        Me.nlchkStayAuthed.TabIndex = 3
        Me.nlchkStayAuthed.Text = "Remember Me in the Cloud."
        Me.nlchkStayAuthed.UseVisualStyleBackColor = False
        Me.nlchkStayAuthed.Visible = False
        '
        'nltxtOAuth
        '
        Me.nltxtOAuth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtOAuth.EditMaskActual = Nothing
        Me.nltxtOAuth.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtOAuth.HintText = ""
        Me.nltxtOAuth.Location = New System.Drawing.Point(23, 95)
        Me.nltxtOAuth.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.nltxtOAuth.Multiline = True
        Me.nltxtOAuth.MultilineNewLook = False
        Me.nltxtOAuth.Name = "nltxtOAuth"
        Me.nltxtOAuth.ReadOnly = True
        Me.nltxtOAuth.Size = New System.Drawing.Size(338, 27)
        Me.nltxtOAuth.TabIndex = 2
        Me.nltxtOAuth.TabStop = False
        Me.nltxtOAuth.UsePasswordChar = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(20, 54)
        Me.NewLabel1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(298, 18)
        Me.NewLabel1.TabIndex = 1
        Me.NewLabel1.Text = "Click Connect below to Start Authorisation"
        '
        'nllblerror
        '
        Me.nllblerror.AutoSize = True
        Me.nllblerror.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblerror.ForeColor = System.Drawing.Color.Red
        Me.nllblerror.Location = New System.Drawing.Point(20, 15)
        Me.nllblerror.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.nllblerror.Name = "nllblerror"
        Me.nllblerror.Size = New System.Drawing.Size(293, 18)
        Me.nllblerror.TabIndex = 0
        Me.nllblerror.Text = "Incorrect Authorisation Code.  Please Try Again."
        Me.nllblerror.Visible = False
        '
        'frmXeroAuth
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 217)
        Me.ControlBox = False
        Me.Controls.Add(Me.nlpnlNew)
        Me.Controls.Add(Me.pnlold)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmXeroAuth"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Please Authorise Access to your Xero Account"
        Me.pnlold.ResumeLayout(False)
        Me.pnlold.PerformLayout()
        Me.nlpnlNew.ResumeLayout(False)
        Me.nlpnlNew.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtOAuth As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents _lblError As System.Windows.Forms.Label
    Friend WithEvents chkStayAuthed As System.Windows.Forms.CheckBox
    Friend WithEvents pnlold As System.Windows.Forms.Panel
    Friend WithEvents nlpnlNew As System.Windows.Forms.Panel
    Friend WithEvents nlbtnClose As WelroDex.NewButton
    Friend WithEvents nlbtnOK As WelroDex.NewButton
    Friend WithEvents nlchkStayAuthed As WelroDex.NewCheckBox
    Friend WithEvents nltxtOAuth As WelroDex.NewTextBox
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nllblerror As WelroDex.NewLabel

End Class
End Namespace

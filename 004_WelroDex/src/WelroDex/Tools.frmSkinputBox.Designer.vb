Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSkinputBox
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
        Me.lblprompt = New System.Windows.Forms.Label()
        Me.txtAnswer = New System.Windows.Forms.TextBox()
        Me.btncancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.pnlOld = New System.Windows.Forms.Panel()
        Me.pnlNew = New System.Windows.Forms.Panel()
        Me.nlBTNCancel = New WelroDex.NewButton()
        Me.nlBtnOk = New WelroDex.NewButton()
        Me.nlTxtAnswer = New WelroDex.NewTextBox()
        Me.nllblPrompt = New WelroDex.NewLabel()
        Me.pnlOld.SuspendLayout()
        Me.pnlNew.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblprompt
        '
        Me.lblprompt.AutoSize = True
        Me.lblprompt.Location = New System.Drawing.Point(10, 7)
        Me.lblprompt.Name = "lblprompt"
        Me.lblprompt.Size = New System.Drawing.Size(39, 13)
        Me.lblprompt.TabIndex = 0
        Me.lblprompt.Text = "Label1"
        '
        'txtAnswer
        '
        Me.txtAnswer.Location = New System.Drawing.Point(13, 24)
        Me.txtAnswer.Name = "txtAnswer"
        Me.txtAnswer.Size = New System.Drawing.Size(481, 20)
        Me.txtAnswer.TabIndex = 1
        '
        'btncancel
        '
        Me.btncancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btncancel.Location = New System.Drawing.Point(436, 90)
        Me.btncancel.Name = "btncancel"
        Me.btncancel.Size = New System.Drawing.Size(75, 23)
        Me.btncancel.TabIndex = 2
        Me.btncancel.Text = "btncancel"
        Me.btncancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(344, 89)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'pnlOld
        '
        Me.pnlOld.Controls.Add(Me.txtAnswer)
        Me.pnlOld.Controls.Add(Me.btnOk)
        Me.pnlOld.Controls.Add(Me.lblprompt)
        Me.pnlOld.Controls.Add(Me.btncancel)
        Me.pnlOld.Location = New System.Drawing.Point(0, 0)
        Me.pnlOld.Name = "pnlOld"
        Me.pnlOld.Size = New System.Drawing.Size(524, 155)
        Me.pnlOld.TabIndex = 4
        '
        'pnlNew
        '
        Me.pnlNew.BackColor = System.Drawing.Color.White
        Me.pnlNew.Controls.Add(Me.nlBTNCancel)
        Me.pnlNew.Controls.Add(Me.nlBtnOk)
        Me.pnlNew.Controls.Add(Me.nlTxtAnswer)
        Me.pnlNew.Controls.Add(Me.nllblPrompt)
        Me.pnlNew.Location = New System.Drawing.Point(0, 161)
        Me.pnlNew.Name = "pnlNew"
        Me.pnlNew.Size = New System.Drawing.Size(610, 178)
        Me.pnlNew.TabIndex = 5
        '
        'nlBTNCancel
        '
        Me.nlBTNCancel.FlatAppearance.BorderSize = 0
        Me.nlBTNCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlBTNCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlBTNCancel.Highlight = False
        Me.nlBTNCancel.InvertBorder = False
        Me.nlBTNCancel.Location = New System.Drawing.Point(413, 133)
        Me.nlBTNCancel.Name = "nlBTNCancel"
        Me.nlBTNCancel.OverrideButtonColours = False
        Me.nlBTNCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlBTNCancel.Size = New System.Drawing.Size(98, 33)
        Me.nlBTNCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlBTNCancel.TabIndex = 3
        Me.nlBTNCancel.Text = "BTNCancel"
        Me.nlBTNCancel.UseVisualStyleBackColor = False
        Me.nlBTNCancel.VeryRound = False
        '
        'nlBtnOk
        '
        Me.nlBtnOk.FlatAppearance.BorderSize = 0
        Me.nlBtnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlBtnOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlBtnOk.Highlight = False
        Me.nlBtnOk.InvertBorder = False
        Me.nlBtnOk.Location = New System.Drawing.Point(524, 133)
        Me.nlBtnOk.Name = "nlBtnOk"
        Me.nlBtnOk.OverrideButtonColours = False
        Me.nlBtnOk.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlBtnOk.Size = New System.Drawing.Size(73, 33)
        Me.nlBtnOk.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlBtnOk.TabIndex = 2
        Me.nlBtnOk.Text = "Ok"
        Me.nlBtnOk.UseVisualStyleBackColor = False
        Me.nlBtnOk.VeryRound = False
        '
        'nlTxtAnswer
        '
        Me.nlTxtAnswer.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlTxtAnswer.EditMaskActual = Nothing
        Me.nlTxtAnswer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlTxtAnswer.HintText = ""
        Me.nlTxtAnswer.Location = New System.Drawing.Point(6, 34)
        Me.nlTxtAnswer.Multiline = True
        Me.nlTxtAnswer.MultilineNewLook = False
        Me.nlTxtAnswer.Name = "nlTxtAnswer"
        Me.nlTxtAnswer.ReadOnly = True
        Me.nlTxtAnswer.ReadOnlyNewLook = False
        Me.nlTxtAnswer.Size = New System.Drawing.Size(545, 33)
        Me.nlTxtAnswer.TabIndex = 1
        Me.nlTxtAnswer.TabStop = False
        Me.nlTxtAnswer.UsePasswordChar = False
        '
        'nllblPrompt
        '
        Me.nllblPrompt.AutoSize = True
        Me.nllblPrompt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblPrompt.Location = New System.Drawing.Point(3, 12)
        Me.nllblPrompt.Name = "nllblPrompt"
        Me.nllblPrompt.Size = New System.Drawing.Size(81, 18)
        Me.nllblPrompt.TabIndex = 0
        Me.nllblPrompt.Text = "lolololol"
        '
        'frmSkinputBox
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btncancel
        Me.ClientSize = New System.Drawing.Size(616, 366)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlNew)
        Me.Controls.Add(Me.pnlOld)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSkinputBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSkinputBox"
        Me.pnlOld.ResumeLayout(False)
        Me.pnlOld.PerformLayout()
        Me.pnlNew.ResumeLayout(False)
        Me.pnlNew.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblprompt As System.Windows.Forms.Label
    Friend WithEvents txtAnswer As System.Windows.Forms.TextBox
    Friend WithEvents btncancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents pnlOld As System.Windows.Forms.Panel
    Friend WithEvents pnlNew As System.Windows.Forms.Panel
    Friend WithEvents nlBTNCancel As NewButton
    Friend WithEvents nlBtnOk As NewButton
    Friend WithEvents nlTxtAnswer As NewTextBox
    Friend WithEvents nllblPrompt As NewLabel
End Class
End Namespace

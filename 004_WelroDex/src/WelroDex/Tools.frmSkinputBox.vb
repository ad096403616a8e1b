' Prompts for one line of text and hands it back through ReturnValue along with an OK or Cancel
' DialogResult. TransferControls picks the layout: during a capture it swaps the prompt, answer
' box and buttons onto the new panel and hides the old one; otherwise the form takes the old
' panel's size.
Namespace WelroDex
Public Class frmSkinputBox

    Public ReturnValue As String

    Public Sub TransferControls()

        If AppSettings.ControlHelpers.CaptureInProgress Then

            AppSettings.ControlHelpers.ReplaceTitleBar(Me)

            AppSettings.ControlHelpers.ReplaceControl(Me.lblprompt, Me.nllblPrompt)

            ' x is used only for its default Font, so both answer boxes end up with the same font.
            Dim x As New NewTextBox

            ' AutoSize must be off for the 40-pixel height to take effect.
            Me.txtAnswer.AutoSize = False
            Me.txtAnswer.Size = New Size(Me.txtAnswer.Width, 40)
            Me.nlTxtAnswer.Font = x.Font
            Me.txtAnswer.Font = x.Font

            AppSettings.ControlHelpers.ReplaceControl(Me.txtAnswer, Me.nlTxtAnswer)

            AppSettings.ControlHelpers.ReplaceControl(Me.btnOk, Me.nlBtnOk)

            AppSettings.ControlHelpers.ReplaceControl(Me.btncancel, Me.nlBTNCancel)

            Me.Size = Me.pnlNew.Size

            ' Adds 150 to the new panel's height, so a 300-high panel gives a 450-high form.
            Me.Height = Me.Height + 150

            pnlNew.Dock = DockStyle.Fill

            'NEW LOOK - make old look invisible
            Me.pnlOld.Visible = False

        Else

            Me.Size = Me.pnlOld.Size

            Me.pnlOld.Dock = DockStyle.Fill

            Me.pnlNew.Visible = False

        End If

    End Sub


    Private Sub frmSkinputBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only a single-line box is forced to 40 high, and then focus moves to it before skinning.
        If Me.txtAnswer.Multiline = False Then

            Me.txtAnswer.AutoSize = False

            Me.txtAnswer.Size = New Size(Me.txtAnswer.Width, 40)

        End If

        Me.txtAnswer.Select()

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

    End Sub


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ReturnValue = Me.txtAnswer.Text
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btncancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncancel.Click
        ' Cancel resets ReturnValue to "", so callers never read text typed before cancelling.
        ReturnValue = ""
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub


End Class
End Namespace

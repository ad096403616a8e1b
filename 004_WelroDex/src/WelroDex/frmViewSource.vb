' Shows HTML source in a rich text box; any text change marks it dirty, and Close then asks
' whether to keep the edits, returning the answer and text through public fields the caller reads
' after the dialog closes.
Namespace WelroDex
Public Class frmViewSource

    Public retUpdate As Boolean = False
    Public retNewHTML As String = ""
    Dim bTextChanged As Boolean = False
    '
    ' new source dialog
    '
    Public Sub New(HTML As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        rtbSource.Text = HTML

        ' Assigning Text raises TextChanged, so the flag is reset here; otherwise an unedited
        ' dialog would still prompt on close.
        bTextChanged = False
    End Sub

    Private Sub btnClose_Click(sender As Object, e As System.EventArgs) Handles btnClose.Click
        Dim resp As DialogResult

        If bTextChanged Then
            ' Cancel, or any answer other than Yes or No, leaves the dialog open with the edits
            ' intact.
            resp = MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(235102), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton2, Nothing)
            If resp = Windows.Forms.DialogResult.Yes Then
                retUpdate = True
                retNewHTML = rtbSource.Text
                Close()
            ElseIf resp = Windows.Forms.DialogResult.No Then
                Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As System.EventArgs) Handles btnEdit.Click
        rtbSource.ReadOnly = False
    End Sub

    Private Sub rtbSource_TextChanged(sender As Object, e As System.EventArgs) Handles rtbSource.TextChanged
        bTextChanged = True
    End Sub

    Private Sub frmViewSource_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace

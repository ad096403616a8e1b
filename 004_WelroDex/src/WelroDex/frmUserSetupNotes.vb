' Lets the user edit a long note in a resizable multi-line box and returns the result in retText.
' retText starts as the passed text and changes only when OK is clicked, so Cancel, Esc or closing
' the window leaves the original text.
Namespace WelroDex
''' <summary>
''' Edits a longer note of the roster settings (the text printed at the bottom of a roster, the
''' roster-by-employee footer) in a larger box. OK hands the edited text back in retText; Cancel
''' leaves it unchanged.
''' </summary>
Public Class frmUserSetupNotes
    Inherits System.Windows.Forms.Form

    Public retText As String

    Private WithEvents txtNotes As System.Windows.Forms.TextBox
    Private WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New(ByVal Text As String)
        txtNotes = New System.Windows.Forms.TextBox()
        btnOK = New System.Windows.Forms.Button()
        btnCancel = New System.Windows.Forms.Button()
        SuspendLayout()

        txtNotes.Multiline = True
        txtNotes.ScrollBars = ScrollBars.Vertical
        ' With AcceptsReturn, Enter inserts a line break instead of pressing a default button.
        txtNotes.AcceptsReturn = True
        txtNotes.Location = New Point(12, 12)
        txtNotes.Size = New Size(456, 200)
        txtNotes.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' Text here is the constructor parameter, not the form caption.
        txtNotes.Text = Text

        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnOK.Location = New Point(312, 222)
        btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Location = New Point(393, 222)
        btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right

        ClientSize = New Size(480, 257)
        Controls.AddRange(New Control() {txtNotes, btnOK, btnCancel})
        ' No accept button, so Enter cannot close the form while the note is being typed.
        AcceptButton = Nothing
        CancelButton = btnCancel
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        ResumeLayout(False)

        retText = Text
    End Sub

    Private Sub OnOK(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' The Click handler runs before the OK result closes the dialog, so retText holds the
        ' edited text by the time ShowDialog returns.
        retText = txtNotes.Text
    End Sub

    Private Sub OnLoad(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace

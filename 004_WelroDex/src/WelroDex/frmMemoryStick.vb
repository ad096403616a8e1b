Namespace WelroDex
''' <summary>
''' Shown when the folder to submit files to (often a memory stick) is not there: the user plugs it
''' in and carries on, or picks another folder. NewFileLocation is "" when the folder is kept.
''' </summary>
Public Class frmMemoryStick

    Public Cancelled As Boolean = True
    Public NewFileLocation As String = ""

    Private ReadOnly _oldLocation As String

    Public Sub New(ByVal Message As String, ByVal FileLocation As String)
        MyBase.New()
        InitializeComponent()
        _oldLocation = If(FileLocation, "")
        lblMessage.Text = Message
        txtLocation.Text = _oldLocation
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Using dlg As New FolderBrowserDialog
            If IO.Directory.Exists(txtLocation.Text) Then dlg.SelectedPath = txtLocation.Text
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtLocation.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If Not IO.Directory.Exists(txtLocation.Text) Then
            txtLocation.Focus()
            txtLocation.SelectAll()
            Exit Sub
        End If
        NewFileLocation = If(txtLocation.Text = _oldLocation, "", txtLocation.Text)
        Cancelled = False
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Cancelled = True
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace

' Shows a version history in a tree list, one row per version, and skins and fits the form to the
' screen once it is shown.
Namespace WelroDex
Public Class frmChangeLog
    Private Sub AddVersion(ByVal Version As String, ByVal ParamArray Changes() As String)
        Dim _node As uctTreeList.Node = Nothing
        ' One change sits on the version row itself; otherwise the row's text stays empty and each
        ' change becomes a child row with a blank key, so zero changes leaves an empty row.
        If Changes.Count = 1 Then
            Me.tlsMain.Nodes.Add(Version, New String() {Changes(0)})
        Else
            _node = Me.tlsMain.Nodes.Add(Version, New String() {""})
            For l As Integer = 0 To Changes.Count - 1
                _node.Nodes.Add("", New String() {Changes(l)})
            Next
        End If
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
            me.Close()
        End Sub
    Private Sub frmChangeLog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim frm As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub
End Class
End Namespace

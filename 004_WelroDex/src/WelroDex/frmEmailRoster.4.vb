' Part of the roster e-mail form: derives a site name from the session user name and routes the OK
' click to ProcessOKClick.
Imports C1.C1Zip
Imports Renci.SshNet
Imports System.Web.HttpUtility

Namespace WelroDex
Partial Public Class frmEmailRoster
    Inherits Form


#Region " Procedures "


    Public Function FixSiteName() As String
        Dim RosterName As String
        RosterName = Cloud.Session.modSession.Username
        ' Keeps the text after the last "=", so "x=North" gives "North"; with no "=", LastIndexOf
        ' gives -1, so the whole name is returned.
        Return RosterName.Substring(RosterName.LastIndexOf("=") + 1)
    End Function


    Private Sub HandleOkClick(sender As Object, e As EventArgs)
        ProcessOKClick()
    End Sub


#End Region

End Class
End Namespace

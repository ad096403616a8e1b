' Collects timestamped audit lines for one site and passes them as a single notification email to
' modSportal.Send_EmailsAndAttachments. Callers add lines with AddItem or AddJSON, then call
' SendEmail. SendEmail builds the body and then empties both lists, so the same object can gather
' the next batch.
Imports System.Web
Namespace WelroDex.SportalUtils
Public Class clAuditActivity
    Public EmailTo As String
    Public Subject As String
    Public ListOfActions As List(Of String)
    Public ListOfObjectsAsJson As List(Of String)
    Public SiteCode As String
    Public Sitename As String
    Public AuditName As String
    Public Sub New(SiteCode As String, Sitename As String, AuditName As String, Subject As String)
        EmailTo = "support@bridato.example"
        Me.Subject = "Total Security Alert - Brivoro Roster. Site: "
        ListOfActions = New List(Of String)
        ListOfObjectsAsJson = New List(Of String)
        Me.SiteCode = SiteCode
        Me.Sitename = Sitename
        Me.AuditName = AuditName
        ' Subject ends as the fixed prefix, then the site code, " - ", then the caller's subject.
        Me.Subject = Me.Subject & SiteCode & " - " & Subject
    End Sub
    Public Sub AddItem(ItemStr As String)
        ListOfActions.Add(Now.ToString & ": " & ItemStr)
    End Sub
    Public Sub AddJSON(ItemStr As String)
        Dim SingleLine As String
        ' The text up to its first LF goes in as a heading, then the full text with a timestamp,
        ' each followed by a blank line.
        SingleLine = ItemStr.Split(vbLf)(0)
        ListOfActions.Add(SingleLine)
        ListOfActions.Add("")
        ListOfActions.Add(Now.ToString & ": " & ItemStr)
        ListOfActions.Add("")
    End Sub
    Public Sub AuditObjects()

    End Sub
    Public Sub SendEmail()
        Dim Emailbody As String
        Emailbody = ""
        Emailbody = SiteCode & ": " & Sitename & ": " & AuditName
        For i As Integer = 0 To ListOfActions.Count - 1
            ' Each line is HTML-encoded and ended with a "||" marker. The markers later become
            ' CRLF, so a "||" inside an action's own text also turns into a line break.
            Emailbody = Emailbody & HttpUtility.HtmlEncode(ListOfActions(i)) & "||"
        Next
        Emailbody = Emailbody.Replace("||", vbCrLf)
        modSportal.Send_EmailsAndAttachments(EmailTo, EmailTo, Subject, Emailbody, New List(Of String), "", "")
        ListOfActions.Clear()
        ListOfObjectsAsJson.Clear()
    End Sub
End Class
End Namespace

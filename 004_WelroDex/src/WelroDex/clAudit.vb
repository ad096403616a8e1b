' Keeps a short, serializable history of who opened the data and from where. The parameterless
' AddEntry collects the current session's host, user and location and passes them to the full
' AddEntry, which either refreshes the last entry or appends a new one.
Imports WelroDex.Cloud.Session

Namespace WelroDex
<Serializable()> Public Class clAudit
    Public Entries As List(Of Entry)

    Sub New()
        Entries = New List(Of Entry)
    End Sub

    Public Sub AddEntry()
        Dim UserName As String = ""
        ' With no Access object, LocalUser is recorded as an empty string.
        If Access Is Nothing = False Then
            UserName = Access.UserName
        End If

        AddEntry(OrigHost, UserName, OrigUsername, OrigUserDesc, OrigLocation)
    End Sub


    Public Sub AddEntry(Server As String, LocalUser As String, UserName As String, UserDesc As String, Location As String)
        If Entries.Count > 0 Then
            Dim e As Entry = Entries(Entries.Count - 1)
            ' If every field matches the last entry on the same UTC day, only its timestamp moves
            ' forward, so repeated openings collapse into one row per day.
            If e.Server = Server AndAlso e.UserName = UserName AndAlso e.UserDesc = UserDesc AndAlso e.Location = Location AndAlso e.LocalUser = LocalUser AndAlso e.UTCDateTime.ToShortDateString = Now.ToUniversalTime.ToShortDateString Then
                e.UTCDateTime = Now.ToUniversalTime
                Exit Sub
            End If
            e = Nothing
        End If

        Dim NewEntry As New Entry
        NewEntry.Server = Server
        NewEntry.LocalUser = LocalUser
        NewEntry.UserName = UserName
        NewEntry.UserDesc = UserDesc
        NewEntry.Location = Location
        NewEntry.UTCDateTime = Now.ToUniversalTime

        Entries.Add(NewEntry)
        ' The list is capped at 20 entries by dropping the oldest first.
        If Entries.Count > 20 Then
            Entries.RemoveAt(0)
        End If
    End Sub

    <Serializable()> Public Class Entry
        Public Server As String
        Public LocalUser As String 'user's sign on
        Public UserName As String '(not the full description)
        Public UserDesc As String
        Public Location As String
        Public UTCDateTime As DateTime
    End Class
End Class
End Namespace

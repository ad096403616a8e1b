' Loads and saves a Notes object at a file under the application-data folder, but only when the
' session user matches the stored credentials. MergeSeenBy calls Read, so a user mismatch makes
' the merge return False and leaves base unchanged.
Imports WelroDex._comodFiles
Imports WelroDex._comodMain
Imports WelroDex.Cloud.Session

Imports ObsaTo.Core

Namespace CloudNotes
Module NotesSync
    Private NotesPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & ("\Station\Notes.data")
    Public Function Read(Form As Form, ByRef outNotes As Notes) As Boolean
        Read = False
        ' A different user gets an empty Notes and False; with no credentials at all, the read
        ' goes ahead.
        If AppCredentials IsNot Nothing AndAlso modSession.Username <> AppCredentials.Username Then
            outNotes = New Notes
            Return False
        End If
        outNotes = ReadAPIObject(Of Notes)(False, Form, NotesPath, NOTES_FILENAME, New Notes, True, False, Read, True, False)
    End Function
    Public Function Write(Form As Form, Notes As Notes) As Boolean
        ' A skipped write still reports success, whether credentials are missing or belong to
        ' another user.
        If AppCredentials Is Nothing Then
            Return True
        ElseIf modSession.Username = AppCredentials.Username Then
            Write = WriteAPIObject(False, Form, NotesPath, NOTES_FILENAME, Notes, True, False, "", False)
        Else
            Return True
        End If
    End Function
    Public Function MergeSeenBy(Form As Form, ByRef base As Notes) As Boolean
        Dim Response As Notes = Nothing
        If Not (Read(Form, Response)) Then Return False

        For i As Integer = 0 To base.Items.Count - 1
            For j As Integer = 0 To Response.Items.Count - 1
                If Response.Items(j).API_ID <> base.Items(i).API_ID Then Continue For

                ' Stored SeenBy entries overwrite matching keys in base and add new ones; keys
                ' found only in base are kept.
                For k As Integer = 0 To Response.Items(j).SeenBy.Count - 1
                    Dim key As Long = Response.Items(j).SeenBy.Keys(k)
                    base.Items(i).SeenBy(key) = Response.Items(j).SeenBy(key)
                Next
                ' Only the first stored item with a matching API_ID is merged.
                Exit For
            Next
        Next

        Return True
    End Function

    Public Function LocalNotesExist() As Boolean
        Return My.Computer.FileSystem.FileExists(NotesPath & StringTable.StringTable.GetMessageText(5692))
    End Function
End Module
End Namespace

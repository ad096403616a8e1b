' Reads and writes a site's notes through the v2.0 API object held by _comodMain, running each
' call inside _comodLockForm.DoProcess on the given form. Read and Write pack their inputs into a
' WriteContext and hand it to DoRead or DoWrite as the worker. They cast what DoProcess returns
' back to the expected type, treat Nothing as failure, and turn the result into a Boolean, ByRef
' note sets and message boxes. Write can ask the API to refresh local copies and, if that refresh
' fails, offers retries that call Read. Two converters copy Notes into clNotes and clNotesSeen
' shapes for printing.
Imports ObsaTo.Core

Namespace WelroDex.NoteUtilsv2_0
Public Module modAPINotesv2_0
    ''' <summary>
    ''' Carries the three out values and the Boolean of Api.GetNotes together, so they can pass back
    ''' through DoProcess as one object.
    ''' </summary>
    Private Class ReadResult
        Public OriginalNotes As Notes
        Public ChangedNotes As Notes
        Public Message As String
        Public Succeeded As Boolean
    End Class
    ''' <summary>
    ''' Used both as worker input (SiteName, Api, notes, RefreshStatus) and as DoWrite's output
    ''' (WasUpdated, FailedItems, Message, refreshed notes).
    ''' </summary>
    Private Class WriteContext
        Public SiteName As String
        Public OriginalNotes As Notes
        Public ChangedNotes As Notes
        Public RefreshStatus As LocalCopyRefresh
        Public FailedItems As List(Of String)
        Public Message As String
        Public WasUpdated As Boolean
        Public Api As ObsaTo.Core
    End Class
    ''' <summary>
    ''' Read's worker: fills a fresh ReadResult from GetNotes, whose return value becomes Succeeded.
    ''' </summary>
    Private Function DoRead(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Args As WriteContext) As ReadResult
        Dim ret As New ReadResult
        ret.Succeeded = Args.Api.GetNotes(Args.SiteName, ret.OriginalNotes, ret.ChangedNotes, ret.Message)
        Return ret
    End Function
    ''' <summary>
    ''' Write's worker. It returns a new context rather than Args, so only the update outcome, plus
    ''' the notes and refresh status when a refresh was requested, reach Write.
    ''' </summary>
    Private Function DoWrite(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Args As WriteContext) As WriteContext
        Dim ret As New WriteContext
        ret.WasUpdated = Args.Api.UpdateNotes(_comodMain.GetAuditDescription(), Args.SiteName, Args.OriginalNotes, Args.ChangedNotes, Args.RefreshStatus, ret.FailedItems, ret.Message)
        ' Without a refresh, the returned OriginalNotes and ChangedNotes stay Nothing, and Write
        ' does not read them in that case.
        If Args.RefreshStatus.DoRefresh Then
            ret.OriginalNotes = Args.OriginalNotes
            ret.ChangedNotes = Args.ChangedNotes
            ret.RefreshStatus.RefreshFailed = Args.RefreshStatus.RefreshFailed
            ret.RefreshStatus.FailReason = Args.RefreshStatus.FailReason
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Copies each note, in list order, into a clNotes.Entry: API_ID becomes a string ID, and
    ''' StaffIds are copied unchanged into Names.
    ''' </summary>
    Public Function ConvertToclNotesForPrinting(Notes As Notes) As clNotes
        Dim ret As New clNotes
        For i = 0 To Notes.Items.Count - 1
            Dim NoteEntry As Note = Notes.Items(i)
            Dim NewEntry As New clNotes.Entry
            NewEntry.ID = CStr(NoteEntry.API_ID)
            NewEntry.Departments = New List(Of String)
            For dept As Integer = 0 To NoteEntry.Departments.Count - 1
                NewEntry.Departments.Add(NoteEntry.Departments(dept))
            Next
            NewEntry.FromDate = NoteEntry.FromDate
            NewEntry.Names = New List(Of String)
            For nameIdx As Integer = 0 To NoteEntry.StaffIds.Count - 1
                NewEntry.Names.Add(NoteEntry.StaffIds(nameIdx))
            Next
            NewEntry.Note = NoteEntry.Text
            NewEntry.NoteType = NoteEntry.Type
            NewEntry.RequireConfirmation = NoteEntry.RequireConfirm
            NewEntry.ToDate = NoteEntry.ToDate
            ret.Add(NewEntry)
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Only notes with at least one SeenBy entry produce an entry. For example, three notes where
    ''' one was seen by two staff give one entry holding two clsNoteSeen items, each with the staff
    ''' key as text in StaffCode.
    ''' </summary>
    Public Function ConvertToclNotesSeenForPrinting(Notes As Notes) As clNotesSeen
        Dim ret As New clNotesSeen
        For i = 0 To Notes.Items.Count - 1
            Dim NoteEntry As Note = Notes.Items(i)
            If NoteEntry.SeenBy.Count > 0 Then
                Dim NewEntry As New clNotesSeen.Entry
                NewEntry.NoteID = NoteEntry.API_ID
                For seenIdx As Integer = 0 To NoteEntry.SeenBy.Count - 1
                    ' SeenBy is walked by position through Keys, then looked up by that key to get
                    ' the seen date.
                    Dim StaffKey As Long = NoteEntry.SeenBy.Keys(seenIdx)
                    Dim NewSeen As New clNotesSeen.clsNoteSeen
                    NewSeen.SeenDate = NoteEntry.SeenBy(StaffKey)
                    NewSeen.StaffCode = CStr(StaffKey)
                    NewEntry.SeenBy.Add(NewSeen)
                Next
                ret.Add(NewEntry)
            End If
        Next
        Return ret
    End Function
    Public Function Read(ByVal Form As Form, ByVal SiteName As String, ByRef outOrigNotes As Notes, ByRef outNotesToChange As Notes, Optional ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim va As New WriteContext
        va.SiteName = SiteName
        va.Api = _comodMain.BridaToAPIv2_0
        Dim success As ReadResult = CType(_comodLockForm.DoProcess(Form, AddressOf DoRead, va, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), ReadResult)

        If success Is Nothing Then
            Return False
        End If

        If success.Succeeded Then
            outOrigNotes = success.OriginalNotes
            outNotesToChange = success.ChangedNotes
            Return True
        Else
            ' This exact message is treated as success: the caller gets True and an empty Notes to
            ' change, while outOrigNotes keeps its previous value.
            If success.Message = "The Notes " & vbCrLf & vbCrLf & _
                    "You may need to login to the " & SiteName & " Web site and enter your responses to these notes." & vbCrLf & "The Notes MUST be confirmed or re-confirmed on The Web site and can be confirmed ONLY once per :" Then
                outNotesToChange = New Notes
                Return True
            ElseIf SuppressAllErrorMessages = False Then
                MessageBox.modMessageBox.Show(Form, success.Message, My.Application.Info.AssemblyName)
                Return False
            Else
                Return False
            End If
        End If
    End Function

    Public Function Write(ByVal Form As Form, ByVal SiteName As String, _
                          ByVal RefreshLocalCopies As Boolean, ByRef OrigNotes As Notes, _
                          ByRef ChangedNotes As Notes, Optional ReEnableControlsOnSuccess As Boolean = True, _
                          Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        Dim ret As New WriteContext
        ret.SiteName = SiteName
        ret.OriginalNotes = OrigNotes
        ret.ChangedNotes = ChangedNotes
        ret.Api = _comodMain.BridaToAPIv2_0
        ' RefreshStatus is created only when a refresh is wanted.
        If RefreshLocalCopies Then
            ret.RefreshStatus = New LocalCopyRefresh(True)
        End If
        ' ret is replaced by DoWrite's new context, so input fields such as SiteName are no longer
        ' on it after this point.
        ret = CType(_comodLockForm.DoProcess(Form, AddressOf DoWrite, ret, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), WriteContext)

        If ret Is Nothing Then
            Return False
        End If

        If Not ret.WasUpdated Then
            If SuppressAllErrorMessages = False Then
                MessageBox.modMessageBox.Show(Form, ret.Message, My.Application.Info.AssemblyName)
                Return False
            Else
                Return False
            End If
        End If

        ' On refresh failure, and only when messages are not suppressed, the user may retry. Each
        ' retry calls Read, which writes straight into OrigNotes and ChangedNotes. The loop ends
        ' on a successful read or when the user declines.
        If RefreshLocalCopies Then
            If ret.RefreshStatus.RefreshFailed Then
                If SuppressAllErrorMessages = False Then
                    If _comodLockForm.PromptForRetry(Form, ret.RefreshStatus.FailReason) Then
                        Do Until Read(Form, SiteName, OrigNotes, ChangedNotes, ReEnableControlsOnSuccess, False)
                            If Not _comodLockForm.PromptForRetry(Form, "The notes could not be read back from the server.") Then Exit Do
                        Loop
                    End If
                End If
            Else
                OrigNotes = ret.OriginalNotes
                ChangedNotes = ret.ChangedNotes
            End If
        End If

        ' Per-item failures do not change the True result. They are joined into one message, with
        ' each later item preceded by two line breaks and 132 tildes: items "A" and "B" give "A",
        ' CRLF CRLF, the tildes, then "B".
        If ret.FailedItems.Count > 0 Then
            Dim OutMsgX As String = ""
            Dim vc As Integer
            For vc = 0 To ret.FailedItems.Count - 1
                OutMsgX = OutMsgX & If(OutMsgX = "", "", vbCrLf & vbCrLf & "".PadRight(132, "~"c)) & ret.FailedItems(vc)
            Next
            If SuppressAllErrorMessages = False Then
                MessageBox.modMessageBox.Show(Form, OutMsgX, My.Application.Info.AssemblyName)
            End If
        End If

        ' True means UpdateNotes reported an update, even if the refresh or some items failed.
        Return True
    End Function
End Module
End Namespace

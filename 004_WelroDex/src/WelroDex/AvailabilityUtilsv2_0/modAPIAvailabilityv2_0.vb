' Wraps the availability read and write calls of the API client so they run through
' _comodLockForm.DoProcess against a form, and converts between the API's availability lists and
' clAvailability entries for printing. Read and ReadExcludingOldEntries pack their inputs into a
' ReadContext, which the private worker reads before returning a fresh context holding the two
' lists, a message and a success flag. Write does the same with a WriteContext and, when asked,
' takes back refreshed copies of the lists or falls back to Read until it succeeds or the user
' stops retrying. The remaining members are stateless helpers that search, sort and copy
' availability items day by day.
Imports ObsaTo.Core
Imports SolriNia

Namespace WelroDex.AvailabilityUtilsv2_0
Public Module modAPIAvailabilityv2_0

    'Reads availability details.
    '
    'Parameters:
    '
    ' *  Form                   -   The form that called this function
    ' *  SiteCode                -   The site code of the site to read availability details from
    ' *  outOrigAvailability     -   The original availabliity list.
    ' *  outAvailabilityToChange -   A duplicate of the availability list. This is the list which should then be modified before being given to the
    '                                Write function.
    ' *  ReEnableControlsOnSuccess -  True to re-enable all controls on the form when completed. False to leave the form disabled after completion. This should be true
    '                                 unless you are calling Read then Write on the same form.
    Public Function Read(Form As Form, SiteCode As String, ByRef outOrigAvailability As AvailabilityList, ByRef outAvailabilityToChange As AvailabilityList, _
                        Optional ReEnableControlsOnSuccess As Boolean = True, _
                        Optional SuppressAllErrorMessages As Boolean = False) As Boolean

        Dim pReEnableControlsOnSuccess As Boolean = ReEnableControlsOnSuccess

        Dim pCastItem As New ReadContext
        pCastItem._siteCode = SiteCode
        pCastItem._apiClient = _comodMain.BridaToAPIv2_0

        ' DoProcess is handed the form, the worker _Read and the filled context, and its result is
        ' cast back to ReadContext; the caller's ByRef lists are only assigned on success, so on
        ' failure they keep whatever they held before.
        pCastItem = CType(_comodLockForm.DoProcess(Form, AddressOf _Read, pCastItem, "", "", False, pReEnableControlsOnSuccess, SuppressAllErrorMessages), ReadContext)

        If pCastItem Is Nothing = False Then
            If pCastItem._success = True Then
                outOrigAvailability = pCastItem._origAvailability
                outAvailabilityToChange = pCastItem._availabilityToChange
                Read = True
            Else
                ' A failed read shows the message set by the API client unless suppressed; when
                ' DoProcess returns Nothing no message is shown here.
                If SuppressAllErrorMessages = False Then
                    MessageBox.modMessageBox.Show(Form, pCastItem._message, My.Application.Info.AssemblyName)
                End If
                Read = False
            End If
        Else
            Read = False
        End If

    End Function

    ''' <summary>
    ''' Same flow as Read, except the worker passes ExcludeEndDatesBefore to GetAvailability so
    ''' older entries can be left out of both returned lists.
    ''' </summary>
    Public Function ReadExcludingOldEntries(Form As Form, SiteCode As String, ExcludeEndDatesBefore As Date, ByRef outOrigAvailability As AvailabilityList, ByRef outAvailabilityToChange As AvailabilityList, _
                        Optional ReEnableControlsOnSuccess As Boolean = True, _
                        Optional SuppressAllErrorMessages As Boolean = False) As Boolean

        Dim pReEnableControlsOnSuccess As Boolean = ReEnableControlsOnSuccess

        Dim pCastItem As New ReadContext
        pCastItem._siteCode = SiteCode
        pCastItem._excludeEndDatesBefore = ExcludeEndDatesBefore
        pCastItem._apiClient = _comodMain.BridaToAPIv2_0

        pCastItem = CType(_comodLockForm.DoProcess(Form, AddressOf _ReadExcludingEndDates, pCastItem, "", "", False, pReEnableControlsOnSuccess, SuppressAllErrorMessages), ReadContext)

        If pCastItem Is Nothing = False Then
            If pCastItem._success = True Then
                outOrigAvailability = pCastItem._origAvailability
                outAvailabilityToChange = pCastItem._availabilityToChange
                ReadExcludingOldEntries = True
            Else
                If SuppressAllErrorMessages = False Then
                    MessageBox.modMessageBox.Show(Form, pCastItem._message, My.Application.Info.AssemblyName)
                End If
                ReadExcludingOldEntries = False
            End If
        Else
            ReadExcludingOldEntries = False
        End If

    End Function

    ''' <summary>
    ''' Flattens every staff item of the list into one clAvailability, one entry per availability
    ''' item; a Nothing list gives an empty clAvailability.
    ''' </summary>
    Public Function ConvertToclAvailabilityForPrinting(AvailabilityList As AvailabilityList) As clAvailability

        Dim pclAvailability As New clAvailability

        If AvailabilityList Is Nothing = False Then
            For pIndex As Integer = 0 To AvailabilityList.Items.Count - 1
                pclAvailability.AddRange(absConvertAvailabilityListItemToEntries(AvailabilityList.Items(pIndex)))
            Next
        End If

        Return pclAvailability

    End Function

    ''' <summary>
    ''' Overload for a plain list of staff items, producing the same flattened result in the same
    ''' order.
    ''' </summary>
    Public Function ConvertToclAvailabilityForPrinting(AvailabilityList As List(Of AvailabilityListItem)) As clAvailability

        Dim pclAvailability As New clAvailability

        For pIndex As Integer = 0 To AvailabilityList.Count - 1
            pclAvailability.AddRange(absConvertAvailabilityListItemToEntries(AvailabilityList(pIndex)))
        Next

        Return pclAvailability

    End Function


    Private Function absConvertAvailabilityListItemToEntries(Item As AvailabilityListItem) As List(Of clAvailability.Entry)

        Dim pReturnList As New List(Of clAvailability.Entry)

        With Item

            ' The sort is done in place on the item's own list, so after conversion the caller's
            ' item is left ordered by API_ID and the printed entries follow that order.
            .Items.Sort(Function(a, b) a.API_ID.CompareTo(b.API_ID))

            For pIdx As Integer = 0 To .Items.Count - 1
                pReturnList.Add(ConvertEntry(.StaffId, .Items(pIdx)))
            Next

        End With

        Return pReturnList

    End Function

    ''' <summary>
    ''' Copies dates, the fortnightly flag and all 14 day slots into a new AvailabilityItem;
    ''' ConvertEntry performs the reverse copy.
    ''' </summary>
    Public Function ConvertFromEntry(FromEntry As clAvailability.Entry) As AvailabilityItem

        Dim pReturnValue As New AvailabilityItem

        With FromEntry
            pReturnValue.StartDate = .StartDate
            pReturnValue.EndDate = .EndDate
            pReturnValue.IsFN = .FortnightlyCycle

            For pIdx As Integer = 0 To 13
                With .rawDays(pIdx)

                    pReturnValue.Days(pIdx).Type = .AvailabilityType
                    ' A day with no span only gets its type copied, so its time fields keep the
                    ' defaults of the new AvailabilityItem.
                    If .Span Is Nothing = False Then

                        pReturnValue.Days(pIdx).Span.StartTime.Hour = .Span.StartTime.Hour
                        pReturnValue.Days(pIdx).Span.StartTime.Minute = .Span.StartTime.Minute
                        pReturnValue.Days(pIdx).Span.EndTime.Hour = .Span.EndTime.Hour
                        pReturnValue.Days(pIdx).Span.EndTime.Minute = .Span.EndTime.Minute

                    End If

                End With
            Next
        End With

        Return pReturnValue

    End Function

    ''' <summary>
    ''' Copies one API item into a clAvailability.Entry tagged with the owning staff id, slot for
    ''' slot over the same 14 days as ConvertFromEntry.
    ''' </summary>
    Public Function ConvertEntry(StaffId As Long, FromAvailabilityListItem As AvailabilityItem) As clAvailability.Entry
        Dim pReturnValue As New clAvailability.Entry

        With FromAvailabilityListItem

            pReturnValue.StaffCode = StaffId
            pReturnValue.StartDate = .StartDate
            pReturnValue.EndDate = .EndDate
            pReturnValue.FortnightlyCycle = .IsFN

            For pIdx As Integer = 0 To 13

                pReturnValue.rawDays(pIdx).AvailabilityType = .Days(pIdx).Type

                pReturnValue.rawDays(pIdx).Span.StartTime.Hour = .Days(pIdx).Span.StartTime.Hour
                pReturnValue.rawDays(pIdx).Span.StartTime.Minute = .Days(pIdx).Span.StartTime.Minute
                pReturnValue.rawDays(pIdx).Span.EndTime.Hour = .Days(pIdx).Span.EndTime.Hour
                pReturnValue.rawDays(pIdx).Span.EndTime.Minute = .Days(pIdx).Span.EndTime.Minute

            Next

        End With


        Return pReturnValue

    End Function


    ''' <summary>
    ''' Returns the position of the first staff item whose StaffId, converted to a string, equals
    ''' StaffCode, or -1 if none does; the match is an exact string comparison, so a StaffId of 42
    ''' matches "42" but not "042".
    ''' </summary>
    Public Function IndexOf(AvailabilityList As AvailabilityList, StaffCode As String, IncludeTerminated As Boolean) As Integer
        For pIdx As Integer = 0 To AvailabilityList.Items.Count - 1
            If CStr(AvailabilityList.Items(pIdx).StaffId) = StaffCode Then
                Return pIdx
            End If
        Next

        Return -1

    End Function

    ''' <summary>
    ''' Same search over a plain list of staff items, with the same first-match and -1 rules.
    ''' </summary>
    Public Function IndexOf(AvailabilityList As List(Of AvailabilityListItem), StaffCode As String, IncludeTerminated As Boolean) As Integer
        For pIdx As Integer = 0 To AvailabilityList.Count - 1
            If CStr(AvailabilityList(pIdx).StaffId) = StaffCode Then
                Return pIdx
            End If
        Next

        Return -1

    End Function

    ''' <summary>
    ''' Sorts the items inside each staff entry by start date; the order of the staff entries
    ''' themselves is left unchanged.
    ''' </summary>
    Public Sub SortByStartDate(ByRef AvailabilityList As AvailabilityList, Reverse As Boolean)

        For pItmIdx As Integer = 0 To AvailabilityList.Items.Count - 1

            AvailabilityList.Items(pItmIdx).Items.Sort(New StartDateComparer(Reverse))

        Next

    End Sub

    ''' <summary>
    ''' Carries inputs to the read workers and results back out; _excludeEndDatesBefore is only set
    ''' by ReadExcludingOldEntries.
    ''' </summary>
    Private Class ReadContext
        Public _siteCode As String
        Public _excludeEndDatesBefore As Date
        Public _origAvailability As AvailabilityList
        Public _availabilityToChange As AvailabilityList
        Public _message As String
        Public _success As Boolean

        Public _apiClient As ObsaTo.Core
    End Class

    Private Function _Read(dUUPD As _comodLockForm.delUpdatePercentage, InputData As ReadContext) As ReadContext

        ' The worker builds a new context rather than filling the input one: its list and message
        ' fields are passed to GetAvailability, and the returned Boolean becomes the success flag.
        _Read = New ReadContext
        _Read._success = InputData._apiClient.GetAvailability(InputData._siteCode, _Read._origAvailability, _Read._availabilityToChange, _Read._message)

    End Function

    Private Function _ReadExcludingEndDates(dUUPD As _comodLockForm.delUpdatePercentage, InputData As ReadContext) As ReadContext

        _ReadExcludingEndDates = New ReadContext
        _ReadExcludingEndDates._success = InputData._apiClient.GetAvailability(InputData._siteCode, InputData._excludeEndDatesBefore, _ReadExcludingEndDates._origAvailability, _ReadExcludingEndDates._availabilityToChange, _ReadExcludingEndDates._message)

    End Function

    ''' <summary>
    ''' _refreshed holds the Boolean returned by UpdateAvailability, and _errors collects per-item
    ''' error texts that are shown even when the write succeeds.
    ''' </summary>
    Private Class WriteContext
        Public _siteName As String
        Public _origAvailability As AvailabilityList
        Public _changedAvailability As AvailabilityList
        Public _refreshResult As LocalCopyRefresh
        Public _message As String
        Public _errors As List(Of String)
        Public _refreshed As Boolean
        Public _apiClient As ObsaTo.Core

        ''' <summary>
        ''' Starting with LocalCopyRefresh(False) and an empty error list means _Write and Write can
        ''' read DoRefresh and _errors without checking for Nothing.
        ''' </summary>
        Public Sub New()
            _refreshResult = New LocalCopyRefresh(False)
            _errors = New List(Of String)
        End Sub

    End Class

    ''' <summary>
    ''' Orders availability items by StartDate, with reverse mode swapping the arguments so later
    ''' dates come first.
    ''' </summary>
    Private Class StartDateComparer
        Implements IComparer(Of AvailabilityItem)

        Private _reverse As Boolean

        Public Sub New(Reverse As Boolean)
            _reverse = Reverse
        End Sub

        Public Function Compare(x As AvailabilityItem, y As AvailabilityItem) As Integer _
        Implements IComparer(Of AvailabilityItem).Compare

            If _reverse = True Then

                ' With x starting on 1 March and y on 5 March, this compares y to x and gives a
                ' positive result, so x is placed after y.
                Return DateTime.Compare(y.StartDate, x.StartDate)

            Else

                Return DateTime.Compare(x.StartDate, y.StartDate)

            End If

        End Function
    End Class

    ''' <summary>
    ''' Sends the original and changed lists to UpdateAvailability through DoProcess; when
    ''' RefreshLocalCopies is True the caller's ByRef lists are replaced afterwards so later edits
    ''' start from the refreshed state.
    ''' </summary>
    Public Function Write(Form As Form, SiteName As String, RefreshLocalCopies As Boolean, ByRef OrigAvailability As AvailabilityList, ByRef ChangedAvailability As AvailabilityList, _
                          Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim pCastItem As New WriteContext
        Dim pMessage As String

        pCastItem._siteName = SiteName
        pCastItem._origAvailability = OrigAvailability
        pCastItem._changedAvailability = ChangedAvailability
        pCastItem._apiClient = _comodMain.BridaToAPIv2_0

        ' Only this replacement asks the worker for a refresh; otherwise the default
        ' LocalCopyRefresh(False) from the constructor is kept.
        If RefreshLocalCopies = True Then
            pCastItem._refreshResult = New LocalCopyRefresh(True)
        End If

        pCastItem = _comodLockForm.DoProcess(Form, AddressOf _Write, pCastItem, "", "", False, ReEnableControlsOnSuccess, False)

        If pCastItem Is Nothing = False Then

            ' _refreshed is the UpdateAvailability result, so False here means the write itself
            ' failed and its message is shown.
            If pCastItem._refreshed = True Then

                If RefreshLocalCopies = True Then
                    If pCastItem._refreshResult.RefreshFailed = False Then
                        OrigAvailability = pCastItem._origAvailability
                        ChangedAvailability = pCastItem._changedAvailability
                    Else
                        ' When the write succeeded but the refresh did not, the user may retry;
                        ' each failed Read shows its own message, since messages are not
                        ' suppressed, and then asks again with message 5716 until a read succeeds
                        ' or the user declines.
                        If _comodLockForm.PromptForRetry(Form, pCastItem._refreshResult.FailReason) = True Then
                            Do While Read(Form, SiteName, OrigAvailability, ChangedAvailability, ReEnableControlsOnSuccess, False) = False
                                If _comodLockForm.PromptForRetry(Form, StringTable.StringTable.GetMessageText(5716)) = False Then
                                    Exit Do
                                End If
                            Loop
                        End If
                    End If
                End If

                pCastItem._refreshed = True

                ' Error texts are joined with message 4824 between them, so errors "A" and "B"
                ' become A, that text, then B; a single error is shown alone.
                If pCastItem._errors.Count > 0 Then

                    pMessage = ""
                    For pIdx As Integer = 0 To pCastItem._errors.Count - 1
                        pMessage = pMessage & If(pMessage = "", "", StringTable.StringTable.GetMessageText(4824)) & pCastItem._errors(pIdx)
                    Next

                    MessageBox.modMessageBox.Show(Form, pMessage, My.Application.Info.AssemblyName)

                End If

                Write = True

            Else

                MessageBox.modMessageBox.Show(Form, pCastItem._message, My.Application.Info.AssemblyName)
                Write = False

            End If

        Else
            Write = False
        End If

    End Function

    ''' <summary>
    ''' The worker returns a fresh context; the lists and refresh outcome are copied back only when
    ''' a refresh was requested, so Write reads them only in that case.
    ''' </summary>
    Private Function _Write(dUUPD As _comodLockForm.delUpdatePercentage, InputData As WriteContext) As WriteContext

        _Write = New WriteContext

        _Write._refreshed = InputData._apiClient.UpdateAvailability(_comodMain.GetAuditDescription(), InputData._siteName, InputData._origAvailability, InputData._changedAvailability, _
                                       InputData._refreshResult, _Write._errors, _Write._message)

        If InputData._refreshResult.DoRefresh = True Then
            _Write._origAvailability = InputData._origAvailability
            _Write._changedAvailability = InputData._changedAvailability
            _Write._refreshResult.RefreshFailed = InputData._refreshResult.RefreshFailed
            _Write._refreshResult.FailReason = InputData._refreshResult.FailReason
        End If

    End Function


End Module
End Namespace

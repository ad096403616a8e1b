' Wraps the clock-time calls of an ObsaTo.Core API object for listing, reading and writing a
' site's clock times. It also adds helpers that lay clock times out by day of the week for
' printing and that merge one set of clock times into another. Each API operation has two
' overloads. One takes a Form, uses the module-level BridaToAPIv2_0 and reports failures in
' message boxes. The other takes the API object itself and hands failure text back through
' outError. Both overloads put their inputs in a ClockTimesRequest, run the API call inside a
' lambda passed to DoProcess, and read a small result object back, treating a Nothing result as
' failure.
Imports ObsaTo.Core
Imports ObsaTo.Core.ClockTimes
Imports AllowanceHelpers
Imports ClockTimeMapping
Imports ClockTimeOrdering
Imports StaffEntryLookup

Namespace WelroDex.ClockTimeUtilsv2_0
    Public Module modAPIClockTimev2_0
#Region "Lists"
        ''' <summary>
        ''' Fetches the site's clock-times list through the module-level API object. On success the
        ''' list goes to outClockTimesList and True is returned. On API failure the error text is
        ''' shown in a message box captioned with the assembly name and False is returned.
        ''' outClockTimesList is left untouched on every failure path.
        ''' </summary>
        Public Function List(ByVal Form As Form, ByVal SiteName As String, ByRef outClockTimesList As ClockTimesList, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim ThisRequest As New ClockTimesRequest
            ThisRequest.SiteName = SiteName
            ThisRequest.BridaToApi = BridaToAPIv2_0
            ' Nothing assigned to a Boolean is False, so any path that does not set the result
            ' explicitly returns False.
            List = Nothing
            ' The lambda makes the API call and packs its success flag, list and error text into a
            ' ClockTimesResult. The request object carries the site name and API object into it.
            Dim ThisReturn As ClockTimesResult = DoProcess(Form, _
                      Function(a As delUpdatePercentage, ByVal b As ClockTimesRequest)
                          Dim Result As New ClockTimesResult
                          Result.Succeeded = b.BridaToApi.GetClockTimes(b.SiteName, Result.Times, Result.ErrorMessage)
                          Return Result
                      End Function, ThisRequest, "", "", Nothing, ReEnableControlsOnSuccess, False)
            ' A Nothing result from DoProcess counts as failure, and no message is shown here.
            If ThisReturn IsNot Nothing Then
                If ThisReturn.Succeeded Then
                    outClockTimesList = ThisReturn.Times
                    List = True
                Else
                    MessageBox.modMessageBox.Show(Form, ThisReturn.ErrorMessage, My.Application.Info.AssemblyName)
                    List = False
                End If
            Else
                List = False
            End If
        End Function

        ''' <summary>
        ''' Headless variant that makes the same call on the supplied API object. It passes no form
        ''' to DoProcess and shows no message; the API's error text goes to outError instead. When
        ''' DoProcess returns Nothing, False is returned and outError is left as it was.
        ''' </summary>
        Public Function List(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByRef outClockTimesList As ClockTimesList, ByRef outError As String) As Boolean
            Dim ThisRequest As New ClockTimesRequest
            ThisRequest.SiteName = SiteName
            ThisRequest.BridaToApi = WL
            List = Nothing
            Dim ThisReturn As ClockTimesResult = DoProcess(Nothing, _
                      Function(a As delUpdatePercentage, ByVal b As ClockTimesRequest)
                          Dim Result As New ClockTimesResult
                          Result.Succeeded = b.BridaToApi.GetClockTimes(b.SiteName, Result.Times, Result.ErrorMessage)
                          Return Result
                      End Function, ThisRequest, "", "", Nothing, True, False)
            If ThisReturn IsNot Nothing Then
                If ThisReturn.Succeeded Then
                    outClockTimesList = ThisReturn.Times
                    List = True
                Else
                    outError = ThisReturn.ErrorMessage
                    List = False
                End If
            Else
                List = False
            End If
        End Function
#End Region
#Region "Read"
        ''' <summary>
        ''' Reads the original and changed clock times for the site between StartDate and EndDate.
        ''' Both are handed back through the ByRef parameters only on success. With
        ''' SuppressAllErrorMessages set, a failure returns False without a message box, and the
        ''' flag is also passed on to DoProcess.
        ''' </summary>
        Public Function Read(ByVal Form As Form, ByVal SiteName As String, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outOrigClockTimes As ObsaTo.Core.ClockTimes, ByRef outClockTimesToChange As ObsaTo.Core.ClockTimes, Optional ReEnableControlsOnSuccess As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim ThisRequest As New ClockTimesRequest
            ThisRequest.SiteName = SiteName
            ThisRequest.StartDate = StartDate
            ThisRequest.EndDate = EndDate
            ThisRequest.BridaToApi = BridaToAPIv2_0
            Read = Nothing
            Dim ThisReturn As ReadResult = DoProcess(Form, _
                      Function(a As delUpdatePercentage, ByVal b As ClockTimesRequest)
                          Dim Result As New ReadResult
                          Result.Succeeded = b.BridaToApi.GetClockTimes(b.SiteName, b.StartDate, b.EndDate, Result.OriginalTimes, Result.ChangedTimes, Result.ErrorText)
                          ' Only the changed set is sorted: SortTimes puts each entry's times in
                          ' order, day by day. The original set is returned as the API gave it,
                          ' and a Nothing changed set skips sorting.
                          If Result.ChangedTimes IsNot Nothing Then
                              For i As Integer = 0 To Result.ChangedTimes.Days.Count - 1
                                  ' Each day is looked up by turning its key into a string and
                                  ' back into a date before indexing Days.
                                  Dim thisdate As String = CStr(Result.ChangedTimes.Days.Keys(i))
                                  For j As Integer = 0 To Result.ChangedTimes.Days(CDate(thisdate)).Entries.Count - 1
                                      EntrySortingModule.SortTimes(Result.ChangedTimes.Days(CDate(thisdate)).Entries(j))
                                  Next
                              Next
                          End If
                          Return Result
                      End Function, ThisRequest, "", "", Nothing, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
            If ThisReturn IsNot Nothing Then
                If ThisReturn.Succeeded Then
                    outOrigClockTimes = ThisReturn.OriginalTimes
                    outClockTimesToChange = ThisReturn.ChangedTimes
                    Read = True
                Else
                    If Not SuppressAllErrorMessages Then
                        MessageBox.modMessageBox.Show(Form, ThisReturn.ErrorText, My.Application.Info.AssemblyName)
                    End If
                    Read = False
                End If
            Else
                Read = False
            End If
        End Function

        ''' <summary>
        ''' Headless Read: performs the same fetch and sorting on the given API object, and returns
        ''' the error text through outError instead of showing it.
        ''' </summary>
        Public Function Read(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outOrigClockTimes As ObsaTo.Core.ClockTimes, ByRef outClockTimesToChange As ObsaTo.Core.ClockTimes, ByRef outError As String) As Boolean
            Dim ThisRequest As New ClockTimesRequest
            ThisRequest.SiteName = SiteName
            ThisRequest.StartDate = StartDate
            ThisRequest.EndDate = EndDate
            ThisRequest.BridaToApi = WL
            Read = Nothing
            Dim ThisReturn As ReadResult = DoProcess(Nothing, _
                      Function(a As delUpdatePercentage, ByVal b As ClockTimesRequest)
                          Dim Result As New ReadResult
                          Result.Succeeded = b.BridaToApi.GetClockTimes(b.SiteName, b.StartDate, b.EndDate, Result.OriginalTimes, Result.ChangedTimes, Result.ErrorText)
                          If Result.ChangedTimes IsNot Nothing Then
                              For i As Integer = 0 To Result.ChangedTimes.Days.Count - 1
                                  Dim thisdate As String = CStr(Result.ChangedTimes.Days.Keys(i))
                                  For j As Integer = 0 To Result.ChangedTimes.Days(CDate(thisdate)).Entries.Count - 1
                                      EntrySortingModule.SortTimes(Result.ChangedTimes.Days(CDate(thisdate)).Entries(j))
                                  Next
                              Next
                          End If
                          Return Result
                      End Function, ThisRequest, "", "", Nothing, True, False)
            If ThisReturn IsNot Nothing Then
                If ThisReturn.Succeeded Then
                    outOrigClockTimes = ThisReturn.OriginalTimes
                    outClockTimesToChange = ThisReturn.ChangedTimes
                    Read = True
                Else
                    outError = ThisReturn.ErrorText
                    Read = False
                End If
            Else
                Read = False
            End If
        End Function
#End Region
#Region "Write"
        ''' <summary>
        ''' Writes the changed clock times for the week beginning StartDate. On success with
        ''' RefreshLocalCopies set, the caller's OrigClockTimes and ChangedClockTimes are replaced,
        ''' either by the refreshed sets returned with the update or by a fresh Read. Per-entry
        ''' errors are joined into outError and shown unless suppressed. True means the update call
        ''' itself succeeded, even when entry errors or a failed refresh are reported.
        ''' </summary>
        Public Function Write(ByVal Form As Form, ByVal SiteName As String, ByVal StartDate As Date, ByVal RefreshLocalCopies As Boolean, ByRef OrigClockTimes As ObsaTo.Core.ClockTimes, ByRef ChangedClockTimes As ObsaTo.Core.ClockTimes, Optional ReEnableControlsOnSuccess As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False, Optional ByRef outError As String = "") As Boolean
            Dim ThisRequest As New ClockTimesRequest
            ThisRequest.SiteName = SiteName
            ThisRequest.StartDate = StartDate
            ThisRequest.OrigClockTimes = OrigClockTimes
            ThisRequest.ChangedClockTimes = ChangedClockTimes
            ThisRequest.BridaToApi = BridaToAPIv2_0
            ' Without this the request keeps the LocalCopyRefresh(False) it was created with, so
            ' LocalCopy is never Nothing when the lambda and the code after it read it.
            If RefreshLocalCopies Then
                ThisRequest.LocalCopy = New LocalCopyRefresh(True)
            End If
            Write = Nothing
            Dim ThisReturn As ClockTimesRequest = DoProcess(Form, _
                      Function(a As delUpdatePercentage, ByVal b As ClockTimesRequest)
                          'only the week starting at the start date is sent
                          For i As Integer = b.ChangedClockTimes.Days.Count - 1 To 0 Step -1
                              Dim thisdate As Date = b.ChangedClockTimes.Days.Items.Keys(i).Date
                              ' Days are kept from StartDate up to StartDate plus six days: a
                              ' StartDate on day 1 keeps days 1 through 7 and drops day 8. The
                              ' loop runs backwards so that removing a day does not shift the
                              ' index of days still to be visited.
                              If thisdate < b.StartDate OrElse thisdate > b.StartDate.AddDays(6) Then
                                  b.ChangedClockTimes.Days.Items.Remove(thisdate)
                              End If
                          Next
                          ' A fresh ClockTimesRequest serves as the result object.
                          ' UpdateClockTimes fills its UpdateSucceeded, Errors and ErrorMessage,
                          ' and its default LocalCopy receives the refresh outcome.
                          Dim Result As New ClockTimesRequest
                          Result.UpdateSucceeded = b.BridaToApi.UpdateClockTimes(GetAuditDescription(), b.SiteName, b.StartDate, b.OrigClockTimes, b.ChangedClockTimes, b.LocalCopy, Result.Errors, Result.ErrorMessage)
                          ' When a refresh was asked for, the request's sets as they stand after
                          ' UpdateClockTimes are copied onto the result, along with whether the
                          ' refresh failed and why, so the caller can take them over.
                          If b.LocalCopy.DoRefresh Then
                              Result.OrigClockTimes = b.OrigClockTimes
                              Result.ChangedClockTimes = b.ChangedClockTimes
                              Result.LocalCopy.RefreshFailed = b.LocalCopy.RefreshFailed
                              Result.LocalCopy.FailReason = b.LocalCopy.FailReason
                          End If
                          Return Result
                      End Function, ThisRequest, "", "", Nothing, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
            ' A Nothing result from DoProcess returns False, shows no message and leaves outError
            ' unchanged.
            If ThisReturn IsNot Nothing Then
                If ThisReturn.UpdateSucceeded Then
                    ' Set only when the single silent re-read fails. It decides whether the entry
                    ' errors below are appended to that message or replace outError outright.
                    Dim RefreshReadFailed As Boolean = False
                    If RefreshLocalCopies Then
                        If ThisReturn.LocalCopy.RefreshFailed Then
                            'this refresh went wrong
                            'lets refresh again
                            If SuppressAllErrorMessages Then
                                ' With messages suppressed there is exactly one re-read attempt,
                                ' covering StartDate to the changed set's EndDate, also with
                                ' messages suppressed. On success Read overwrites both ByRef sets.
                                If Not Read(Form, SiteName, StartDate, ChangedClockTimes.EndDate, OrigClockTimes, ChangedClockTimes, ReEnableControlsOnSuccess, True) Then
                                    outError = "Refreshing Local Copy failed. " & ThisReturn.LocalCopy.FailReason
                                    RefreshReadFailed = True
                                End If
                            ElseIf PromptForRetry(Form, ThisReturn.LocalCopy.FailReason) Then
                                ' Otherwise the user is first asked whether to retry, with the
                                ' reason the refresh failed. Each failed Read shows its own
                                ' message and then asks again, and the loop ends on a successful
                                ' Read or when the user declines. A failed Read does not change
                                ' the caller's sets.
                                Do
                                    If Read(Form, SiteName, StartDate, ChangedClockTimes.EndDate, OrigClockTimes, ChangedClockTimes, ReEnableControlsOnSuccess, False) Then
                                        'there we go, all refreshed
                                        Exit Do
                                    End If
                                Loop While PromptForRetry(Form, "Refreshing Local Copy failed.")
                            End If
                        Else
                            ' The refresh inside the update worked, so the caller's sets are
                            ' replaced by the ones returned with the result.
                            OrigClockTimes = ThisReturn.OrigClockTimes
                            ChangedClockTimes = ThisReturn.ChangedClockTimes
                        End If
                    End If
                    ' Entry errors are joined one per line, so errors A and B give A, a line
                    ' break, then B. outError gets that text alone, or appended after the re-read
                    ' message and a line break when the silent re-read failed.
                    If ThisReturn.Errors.Count > 0 Then
                        'writing block didn't fail, but errors still returned
                        Dim stError As String = ""
                        For i = 0 To ThisReturn.Errors.Count - 1
                            stError = stError & If(stError = "", "", vbCrLf) & ThisReturn.Errors(i)
                        Next
                        If Not SuppressAllErrorMessages Then
                            MessageBox.modMessageBox.Show(Form, stError, My.Application.Info.AssemblyName)
                        End If
                        outError = If(RefreshReadFailed, outError & vbCrLf, "") & stError
                    End If
                    ' True is returned whenever the update call succeeded, regardless of entry
                    ' errors or refresh problems.
                    Write = True
                Else
                    ' The update itself failed, so its error message goes to outError and, unless
                    ' suppressed, to a message box.
                    If Not SuppressAllErrorMessages Then
                        MessageBox.modMessageBox.Show(Form, ThisReturn.ErrorMessage, My.Application.Info.AssemblyName)
                    End If
                    outError = ThisReturn.ErrorMessage
                    Write = False
                End If
            Else
                Write = False
            End If
        End Function

        ''' <summary>
        ''' Headless Write always asks for the local copies to be refreshed and never shows a
        ''' message or prompt. On a failed refresh it makes one Read on the same API object.
        ''' </summary>
        Public Function Write(ByVal WL As ObsaTo.Core, ByVal SiteName As String, ByVal StartDate As Date, ByVal RefreshLocalCopies As Boolean, ByRef OrigClockTimes As ObsaTo.Core.ClockTimes, ByRef ChangedClockTimes As ObsaTo.Core.ClockTimes, ByRef outError As String) As Boolean
            Dim ThisRequest As New ClockTimesRequest
            ThisRequest.SiteName = SiteName
            ThisRequest.StartDate = StartDate
            ThisRequest.OrigClockTimes = OrigClockTimes
            ThisRequest.ChangedClockTimes = ChangedClockTimes
            ThisRequest.BridaToApi = WL
            ThisRequest.LocalCopy = New LocalCopyRefresh(True)
            Write = Nothing
            Dim ThisReturn As ClockTimesRequest = DoProcess(Nothing, _
                      Function(a As delUpdatePercentage, ByVal b As ClockTimesRequest)
                          'only the week starting at the start date is sent
                          For i As Integer = b.ChangedClockTimes.Days.Count - 1 To 0 Step -1
                              Dim thisdate As Date = b.ChangedClockTimes.Days.Items.Keys(i).Date
                              If thisdate < b.StartDate OrElse thisdate > b.StartDate.AddDays(6) Then
                                  b.ChangedClockTimes.Days.Items.Remove(thisdate)
                              End If
                          Next
                          Dim Result As New ClockTimesRequest
                          Result.UpdateSucceeded = b.BridaToApi.UpdateClockTimes(GetAuditDescription(), b.SiteName, b.StartDate, b.OrigClockTimes, b.ChangedClockTimes, b.LocalCopy, Result.Errors, Result.ErrorMessage)
                          If b.LocalCopy.DoRefresh Then
                              Result.OrigClockTimes = b.OrigClockTimes
                              Result.ChangedClockTimes = b.ChangedClockTimes
                              Result.LocalCopy.RefreshFailed = b.LocalCopy.RefreshFailed
                              Result.LocalCopy.FailReason = b.LocalCopy.FailReason
                          End If
                          Return Result
                      End Function, ThisRequest, "", "", Nothing, True, False)
            If ThisReturn IsNot Nothing Then
                If ThisReturn.UpdateSucceeded Then
                    Dim RefreshReadFailed As Boolean = False
                    If ThisReturn.LocalCopy.RefreshFailed Then
                        'this refresh went wrong
                        'lets refresh again
                        If Not Read(WL, SiteName, StartDate, ChangedClockTimes.EndDate, OrigClockTimes, ChangedClockTimes, outError) Then
                            ' Read has already written its own error into outError, so that text
                            ' is kept and prefixed here.
                            outError = "Refreshing Local Copy failed. " & outError
                            RefreshReadFailed = True
                        End If
                    Else
                        ' The refresh succeeded inside the update, so the returned sets replace
                        ' the caller's.
                        OrigClockTimes = ThisReturn.OrigClockTimes
                        ChangedClockTimes = ThisReturn.ChangedClockTimes
                    End If
                    ' Per-entry errors are gathered whether or not the refresh succeeded, after
                    ' any re-read error.
                    If ThisReturn.Errors.Count > 0 Then
                        'writing block didn't fail, but error still returned
                        Dim stError As String = ""
                        For i = 0 To ThisReturn.Errors.Count - 1
                            stError = stError & If(stError = "", "", vbCrLf) & ThisReturn.Errors(i)
                        Next
                        outError = If(RefreshReadFailed, outError & vbCrLf, "") & stError
                    End If
                    Write = True
                Else
                    ' The update itself failed; only its error message is returned, with no entry
                    ' errors added.
                    outError = ThisReturn.ErrorMessage
                    Write = False
                End If
            Else
                Write = False
            End If
        End Function
#End Region
#Region "Cutom Functions"
#Region "Convert"
        ''' <summary>
        ''' Lays one week of clock times out for printing. Each day's offset from WeekStartDate
        ''' picks its slot in Days, and offsets outside 0 to 6 are skipped; for example,
        ''' WeekStartDate on day 3 and a day key on day 5 give offset 2. A Nothing input yields an
        ''' empty week carrying only WeekStartDate.
        ''' </summary>
        Public Function ConvertToclClockTimesForPrinting(ClockTimes As ObsaTo.Core.ClockTimes, WeekStartDate As Date) As clClockTimes
            Dim ThisClockTimes As New clClockTimes
            ThisClockTimes.WeekStartDate = WeekStartDate
            If ClockTimes Is Nothing Then Return ThisClockTimes
            ThisClockTimes.OptAllow = AllowanceUtils.ToRecordsFromDictionary(ClockTimes.OptAllow)
            For i As Integer = 0 To ClockTimes.Days.Count - 1
                Dim thisdate As Date = ClockTimes.Days.Keys(i).Date
                Dim totaldaycounter As TimeSpan = thisdate - WeekStartDate.Date
                ' Both dates are reduced to their date part, so the difference is a whole number
                ' of days and CInt introduces no rounding.
                Dim total As Integer = CInt(totaldaycounter.TotalDays)
                If total > -1 AndAlso total < 7 Then
                    For k As Integer = 0 To ClockTimes.Days(thisdate).Entries.Count - 1
                        Dim thisentry = ClockTimes.Days(thisdate).Entries(k)
                        Dim thisClockTimesEntry As New clClockTimes.clEntry
                        thisClockTimesEntry.StaffCode = thisentry.StaffId
                        thisClockTimesEntry.OptAllow = Clone(thisentry.Opt)
                        For l As Integer = 0 To thisentry.Times.Count - 1
                            ' Each time is mapped together with the day's date and added in its
                            ' stored order.
                            thisClockTimesEntry.ClockTimes.Add(ClockMapper.ToRosterClock(thisentry.Times(l), thisdate))
                        Next
                        ThisClockTimes.Days(total).Entries.Add(thisClockTimesEntry)
                    Next
                End If
            Next
            Return ThisClockTimes
        End Function

        ''' <summary>
        ''' Range overload for printing. Days from FromDate to ToDate, compared by date part, are
        ''' placed by their offset from FromDate, and only offsets below 7 are kept, so at most the
        ''' first seven days of the range appear. It also adjusts clashing mobile manual times
        ''' before mapping them.
        ''' </summary>
        Public Function ConvertToclClockTimesForPrinting(ClockTimes As ObsaTo.Core.ClockTimes, FromDate As Date, ToDate As Date) As clClockTimes
            Dim ThisClockTimes As New clClockTimes
            ThisClockTimes.WeekStartDate = FromDate
            ThisClockTimes.OptAllow = AllowanceUtils.ToRecordsFromDictionary(ClockTimes.OptAllow)
            For i As Integer = 0 To ClockTimes.Days.Count - 1
                Dim thisdate As Date = ClockTimes.Days.Keys(i).Date
                If thisdate >= FromDate.Date AndAlso thisdate <= ToDate.Date Then
                    Dim totaldaycounter As TimeSpan = thisdate - FromDate.Date
                    Dim total As Integer = CInt(totaldaycounter.TotalDays)
                    If total < 7 Then
                        For k As Integer = 0 To ClockTimes.Days(thisdate).Entries.Count - 1
                            Dim thisentry = ClockTimes.Days(thisdate).Entries(k)
                            Dim thisClockTimesEntry As New clClockTimes.clEntry
                            thisClockTimesEntry.StaffCode = thisentry.StaffId
                            thisClockTimesEntry.OptAllow = Clone(thisentry.Opt)
                            ' Holds this entry's previous mobile manual time, after any
                            ' adjustment, so that each mobile manual time is compared with the one
                            ' before it.
                            Dim lastMobileTime As Object = Nothing
                            For l As Integer = 0 To thisentry.Times.Count - 1
                                If thisentry.Times(l).IsMobileManual Then
                                    Dim thisTime As ClockTime = thisentry.Times(l)
                                    If lastMobileTime IsNot Nothing Then
                                        ' When a mobile manual time has the same hour and minute
                                        ' as the previous one and a second no later than it, it is
                                        ' moved on by ten seconds. For example, a previous
                                        ' 09:15:20 and a current 09:15:20 give 09:15:30. Only one
                                        ' ten-second step is applied, and times that are not
                                        ' mobile manual are neither compared nor adjusted.
                                        If thisTime.Time.Hour = lastMobileTime.Time.Hour AndAlso thisTime.Time.Minute = lastMobileTime.Time.Minute AndAlso thisTime.Time.Second <= lastMobileTime.Time.Second Then
                                            thisTime.Time = thisTime.Time.AddSeconds(10)
                                            ' The adjusted time is also written back into the
                                            ' source entry, so converting for printing changes the
                                            ' input ClockTimes.
                                            thisentry.Times(l).Time = thisTime.Time
                                        End If
                                    End If
                                    lastMobileTime = thisentry.Times(l)
                                End If
                                thisClockTimesEntry.ClockTimes.Add(ClockMapper.ToRosterClock(thisentry.Times(l), thisdate))
                            Next
                            ThisClockTimes.Days(total).Entries.Add(thisClockTimesEntry)
                        Next
                    End If
                End If
            Next
            Return ThisClockTimes
        End Function
#End Region
#Region "Merge"
        ''' <summary>
        ''' Adds the clock times of ClockTimesToAdd to SiteClockTimes for staff found in
        ''' SiteStaffList. Entries whose staff are not on the list, or that have no times, are
        ''' skipped. Otherwise the entry for that staff id in the site's same day is found, or a new
        ''' one is appended, and each time is cloned into it before its times are re-sorted.
        ''' Existing times are not checked, so merging the same set twice adds each time twice.
        ''' </summary>
        Public Sub MergeClockTimes(ByRef SiteClockTimes As ObsaTo.Core.ClockTimes, ClockTimesToAdd As ObsaTo.Core.ClockTimes, ByVal SiteStaffList As StaffList)
            For i As Integer = 0 To ClockTimesToAdd.Days.Count - 1 'each day
                Dim thisdate = ClockTimesToAdd.Days.Keys(i).Date
                For j As Integer = 0 To ClockTimesToAdd.Days(thisdate).Entries.Count - 1 'each staff member
                    ' The id is turned into a string for the staff list lookup and back into a
                    ' Long with CLng for the entry search and the new entry.
                    Dim thisstaffId As String = CStr(ClockTimesToAdd.Days(thisdate).Entries(j).StaffId)
                    If StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(SiteStaffList, thisstaffId, True) <> -1 AndAlso ClockTimesToAdd.Days(thisdate).Entries(j).Times.Count > 0 Then
                        Dim index = EntryLookupModule.FindEntryIndex(SiteClockTimes.Days(thisdate), CLng(thisstaffId))
                        ' A new Entry is created on every pass. When the staff member already has
                        ' an entry that day, it is discarded and the existing one is used instead.
                        Dim thisentry As New Entry
                        If index = -1 Then
                            thisentry.StaffId = CLng(thisstaffId)
                            SiteClockTimes.Days(thisdate).Entries.Add(thisentry)
                        Else
                            thisentry = SiteClockTimes.Days(thisdate).Entries(index)
                        End If
                        For k As Integer = 0 To ClockTimesToAdd.Days(thisdate).Entries(j).Times.Count - 1
                            Dim thisct As ClockTime
                            ' Each time is cloned before being added, with APIClone when FASTER is
                            ' set and otherwise by serialising to JSON and back.
                            If FASTER Then
                                thisct = APIClone(ClockTimesToAdd.Days(thisdate).Entries(j).Times(k))
                            Else
                                thisct = JSONDeserialise(Of ClockTime)(JSONSerialise(ClockTimesToAdd.Days(thisdate).Entries(j).Times(k)))
                            End If
                            thisentry.Times.Add(thisct)
                        Next
                        ' Sorting after all additions keeps the entry's times in order even when
                        ' the added times fall between existing ones.
                        EntrySortingModule.SortTimes(thisentry)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Same merge, but with the staff list as a SortedList keyed by staff id string, so
        ''' membership is a ContainsKey check.
        ''' </summary>
        Public Sub MergeClockTimes(ByRef SiteClockTimes As ObsaTo.Core.ClockTimes, ClockTimesToAdd As ObsaTo.Core.ClockTimes, ByVal SiteStaffList As SortedList(Of String, StaffListItem))
            For i As Integer = 0 To ClockTimesToAdd.Days.Count - 1 'each day
                Dim thisdate = ClockTimesToAdd.Days.Keys(i).Date
                For j As Integer = 0 To ClockTimesToAdd.Days(thisdate).Entries.Count - 1 'each staff member
                    Dim thisstaffId As String = CStr(ClockTimesToAdd.Days(thisdate).Entries(j).StaffId)
                    If SiteStaffList.ContainsKey(thisstaffId) AndAlso ClockTimesToAdd.Days(thisdate).Entries(j).Times.Count > 0 Then
                        Dim index = EntryLookupModule.FindEntryIndex(SiteClockTimes.Days(thisdate), CLng(thisstaffId))
                        Dim thisentry As New Entry
                        If index = -1 Then
                            thisentry.StaffId = CLng(thisstaffId)
                            SiteClockTimes.Days(thisdate).Entries.Add(thisentry)
                        Else
                            thisentry = SiteClockTimes.Days(thisdate).Entries(index)
                        End If
                        For k As Integer = 0 To ClockTimesToAdd.Days(thisdate).Entries(j).Times.Count - 1
                            Dim thisct As ClockTime
                            If FASTER Then
                                thisct = APIClone(ClockTimesToAdd.Days(thisdate).Entries(j).Times(k))
                            Else
                                thisct = JSONDeserialise(Of ClockTime)(JSONSerialise(ClockTimesToAdd.Days(thisdate).Entries(j).Times(k)))
                            End If
                            thisentry.Times.Add(thisct)
                        Next
                        EntrySortingModule.SortTimes(thisentry)
                    End If
                Next
            Next
        End Sub
#End Region
#End Region

        ''' <summary>
        ''' Result of a List call: the list, the API's error text and its success flag.
        ''' </summary>
        Private Class ClockTimesResult
            Public Times As ClockTimesList
            Public ErrorMessage As String
            Public Succeeded As Boolean
        End Class

        ''' <summary>
        ''' Result of a Read call. Only the entries of ChangedTimes are sorted before it is
        ''' returned.
        ''' </summary>
        Private Class ReadResult
            Public OriginalTimes As ObsaTo.Core.ClockTimes
            Public ChangedTimes As ObsaTo.Core.ClockTimes
            Public ErrorText As String
            Public Succeeded As Boolean
        End Class

        ''' <summary>
        ''' Carries inputs into the DoProcess lambdas for every call. For Write it also serves as
        ''' the result, carrying UpdateSucceeded, Errors, ErrorMessage and the refreshed sets back.
        ''' BridaToApi selects which API object is called.
        ''' </summary>
        Private Class ClockTimesRequest
            Public SiteName As String
            Public StartDate As Date
            Public EndDate As Date
            Public OrigClockTimes As ObsaTo.Core.ClockTimes
            Public ChangedClockTimes As ObsaTo.Core.ClockTimes
            ''' <summary>
            ''' Starts as a LocalCopyRefresh(False) so that LocalCopy is never Nothing, whether or
            ''' not a refresh was asked for.
            ''' </summary>
            Public LocalCopy As New LocalCopyRefresh(False)
            Public ErrorMessage As String
            ''' <summary>
            ''' Starts empty so that Errors.Count can be read after the update even when nothing was
            ''' added.
            ''' </summary>
            Public Errors As New List(Of String)
            Public UpdateSucceeded As Boolean
            Public BridaToApi As ObsaTo.Core
        End Class
    End Module
End Namespace

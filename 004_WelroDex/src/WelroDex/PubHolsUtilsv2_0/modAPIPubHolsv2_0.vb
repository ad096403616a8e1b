' Converts public-holiday data between the PubHols model and the clPubHols and clPeriod types,
' works out which holiday periods fall on a given day, and wraps reading and writing of a site's
' holiday lists. Reads and writes go through DoProcess, with a ReadRequest or WriteRequest
' carrying inputs in and results back, and _DoRefresh or _DoSave doing the Core call. Read and
' Write each have two overloads. The Form overloads report through message boxes and retry
' prompts. The Core overloads report through outError. WritePubHols builds on the Core overloads
' to push one edited list to the current site and then, for a payroll bureau, to other matching
' sites.
Imports C1.Win.C1Report
Imports ObsaTo
Imports ObsaTo.Core
Imports ObsaTo.Core.GarviDexSettings

Namespace WelroDex.PubHolsUtilsv2_0
Public Module modAPIPubHolsv2_0

    ''' <summary>
    ''' Carries one read through DoProcess: SiteCode, Area and Core go in, and _DoRefresh returns a
    ''' new instance holding both holiday lists, Success and ErrorMessage.
    ''' </summary>
    Private Class ReadRequest
        Public SiteCode As String
        Public Area As String
        Public OrigPubHols As PubHols
        Public ChangedPubHols As PubHols
        Public ErrorMessage As String
        Public Success As Boolean
        Public Core As Core
    End Class

    ''' <summary>
    ''' Carries one save through DoProcess. RefreshInfo defaults to no local-copy refresh, and the
    ''' caller replaces it when a refresh is wanted.
    ''' </summary>
    Private Class WriteRequest
        Public SiteName As String
        Public Area As String
        Public OrigPubHols As PubHols
        Public ChangedPubHols As PubHols
        Public RefreshInfo As New LocalCopyRefresh(False)
        Public ErrorMessage As String
        ''' <summary>
        ''' Collects error texts from UpdatePubHols that do not fail the save. Write later joins
        ''' them into a single message.
        ''' </summary>
        Public ErrorList As New List(Of String)
        Public Success As Boolean
        Public Core As Core
    End Class

    ''' <summary>
    ''' Builds a printable clPubHols with one Entry per dated key in PubHols.Items, then sorts it
    ''' with Sort(False) before returning.
    ''' </summary>
    Function ConvertToclPubHolsForPrinting(ByVal PubHols As PubHols) As clPubHols
        Dim tClPubHols As New clPubHols
        For i = 0 To PubHols.Items.Count - 1
            ' Keys are read by position, so every key is visited once and its PubHolDayParts is
            ' looked up by that date.
            Dim tDate As Date = PubHols.Items.Keys(i)
            tClPubHols.Add(ConvertToEntry(tDate, PubHols.Items(tDate)))
        Next
        tClPubHols.Sort(False)
        Return tClPubHols
    End Function

    ''' <summary>
    ''' The entry keeps only the date part of ForDate. Each Period is rebuilt from hour and minute
    ''' alone, so any seconds are dropped.
    ''' </summary>
    Private Function ConvertToEntry(ByVal ForDate As Date, ByVal DayParts As PubHolDayParts) As clPubHols.Entry
        Dim tEntry As New clPubHols.Entry
        tEntry.DateValue = ForDate.Date
        Dim tClPeriods As New List(Of clPeriod)
        Dim tPeriod As Period
        For i = 0 To DayParts.Items.Count - 1
            tPeriod = DayParts.Items(i)
            tClPeriods.Add(New clPeriod(tPeriod.StartTime.Hour, tPeriod.StartTime.Minute, tPeriod.EndTime.Hour, tPeriod.EndTime.Minute))
            tPeriod = Nothing
        Next
        tEntry.SetDayParts(tClPeriods)
        Return tEntry
    End Function

    ''' <summary>
    ''' Rebuilds a Period as a clPeriod from hours and minutes only, so that the clTime comparisons
    ''' and shifts in GetPHPartsForDay can be applied.
    ''' </summary>
    Function ConvertPeriod(ByVal PHPeriod As Period) As clPeriod
        Return New clPeriod(PHPeriod.StartTime.Hour, PHPeriod.StartTime.Minute, PHPeriod.EndTime.Hour, PHPeriod.EndTime.Minute)
    End Function

    ''' <summary>
    ''' This returns the holiday periods that affect ForDate, taken from the day before, the day
    ''' itself and the day after, with business hours taken from SiteGarviDex. An empty list means no
    ''' holiday time.
    ''' </summary>
    Function GetPHPartsForDay(ByVal ForDate As Date, ByVal PHols As PubHols, ByVal LHols As PubHols,
                              ByVal IncludeLocal As Boolean, ByVal SiteGarviDex As GarviDexSettings) As List(Of ObsaTo.Core.Timesheet.PHPart)
        Dim tClPeriod As clPeriod
        Dim tDayParts As PubHolDayParts
        tDayParts = Nothing


        Dim tList As New List(Of ObsaTo.Core.Timesheet.PHPart)
        Dim tPHPart As ObsaTo.Core.Timesheet.PHPart
        ' A Date compared with Nothing matches its default value, so an unset date gives an empty
        ' list without touching PHols or SiteGarviDex.
        If ForDate = Nothing Then
            Return tList
        End If

        ' Periods recorded on the previous day are looked up first. This is the only day lookup
        ' that runs before the business-hours bounds are read.
        If PHols.Items.ContainsKey(ForDate.AddDays(-1)) Then
            tDayParts = PHols.Items(ForDate.AddDays(-1))
        End If
        ' Both bounds come from the site's business-hours span at hour and minute precision. Only
        ' the start bound filters previous-day periods, and only the end bound filters next-day
        ' periods.
        Dim BusHoursPeriod As Period = SiteGarviDex.BusinessHours.Span
        Dim tBusHoursStart As New clTime(BusHoursPeriod.StartTime.Hour, BusHoursPeriod.StartTime.Minute)
        Dim tBusHoursEnd As New clTime(BusHoursPeriod.EndTime.Hour, BusHoursPeriod.EndTime.Minute)

        If tDayParts IsNot Nothing Then
            For Each ItemPeriod As Period In tDayParts.Items
                tClPeriod = ConvertPeriod(ItemPeriod)
                ' A previous-day period is shifted by 24 * 60 through clPeriod subtraction. It is
                ' kept only when the business-hours start is earlier than the shifted start, and
                ' its dates are then anchored on ForDate.
                If tBusHoursStart < tClPeriod.StartTime - (24 * 60) Then
                    tPHPart = New ObsaTo.Core.Timesheet.PHPart
                    tPHPart.StartDate = (tClPeriod - (24 * 60)).StartTime.ToDate(ForDate, False)
                    tPHPart.EndDate = (tClPeriod - (24 * 60)).EndTime.ToDate(ForDate, False)
                    tList.Add(tPHPart)
                End If
            Next
        End If

        ' tDayParts is cleared before each lookup. Otherwise a missing key would reuse the
        ' previous day's parts and add them a second time.
        tDayParts = Nothing
        If PHols.Items.ContainsKey(ForDate) Then
            tDayParts = PHols.Items(ForDate)
        End If
        ' Every period of ForDate itself is taken with no business-hours filter. Its start and end
        ' times are anchored on ForDate.
        If tDayParts IsNot Nothing Then
            For Each ItemPeriod As Period In tDayParts.Items
                tPHPart = New ObsaTo.Core.Timesheet.PHPart
                tClPeriod = ConvertPeriod(ItemPeriod)
                tPHPart.StartDate = tClPeriod.StartTime.ToDate(ForDate, False)
                tPHPart.EndDate = tClPeriod.EndTime.ToDate(ForDate, False)
                tList.Add(tPHPart)
            Next
        End If

        tDayParts = Nothing
        If PHols.Items.ContainsKey(ForDate.AddDays(1)) Then
            tDayParts = PHols.Items(ForDate.AddDays(1))
        End If
        If tDayParts IsNot Nothing Then
            For Each ItemPeriod As Period In tDayParts.Items
                tClPeriod = ConvertPeriod(ItemPeriod)
                ' A next-day period is shifted forward by 24 * 60. It is kept only when the
                ' business-hours end is later than the shifted start.
                If tBusHoursEnd > tClPeriod.StartTime + (24 * 60) Then
                    tPHPart = New ObsaTo.Core.Timesheet.PHPart
                    tPHPart.StartDate = (tClPeriod + (24 * 60)).StartTime.ToDate(ForDate, False)
                    tPHPart.EndDate = (tClPeriod + (24 * 60)).EndTime.ToDate(ForDate, False)
                    tList.Add(tPHPart)
                End If
            Next
        End If

        ' Local holidays repeat the same three-day pass, but only when asked and only if LHols
        ' exists. Each candidate is checked against everything gathered so far.
        If IncludeLocal Then
            If LHols IsNot Nothing Then
                tDayParts = Nothing
                If LHols.Items.ContainsKey(ForDate.AddDays(-1)) Then
                    tDayParts = LHols.Items(ForDate.AddDays(-1))
                End If
                If tDayParts IsNot Nothing Then
                    For Each ItemPeriod As Period In tDayParts.Items
                        tClPeriod = ConvertPeriod(ItemPeriod)
                        If tBusHoursStart < tClPeriod.StartTime - (24 * 60) Then
                            tPHPart = New ObsaTo.Core.Timesheet.PHPart
                            tPHPart.StartDate = (tClPeriod - (24 * 60)).StartTime.ToDate(ForDate, False)
                            tPHPart.EndDate = (tClPeriod - (24 * 60)).EndTime.ToDate(ForDate, False)
                            ' A local part counts as a duplicate only when both its start and its
                            ' end equal those of an existing part. Overlapping parts with
                            ' different bounds are both kept.
                            Dim AlreadyPresent As Boolean = False
                            For i = 0 To tList.Count - 1
                                If tPHPart.StartDate = tList(i).StartDate Then
                                    If tPHPart.EndDate = tList(i).EndDate Then
                                        AlreadyPresent = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not AlreadyPresent Then
                                tList.Add(tPHPart)
                            End If

                        End If
                    Next
                End If

                tDayParts = Nothing
                If LHols.Items.ContainsKey(ForDate) Then
                    tDayParts = LHols.Items(ForDate)
                End If
                If tDayParts IsNot Nothing Then
                    For Each ItemPeriod As Period In tDayParts.Items
                        ' For example, a local holiday from 09:00 to 17:00 on ForDate with a
                        ' public holiday of the same hours already listed produces equal dates, so
                        ' it is skipped.
                        tPHPart = New ObsaTo.Core.Timesheet.PHPart
                        tClPeriod = ConvertPeriod(ItemPeriod)
                        tPHPart.StartDate = tClPeriod.StartTime.ToDate(ForDate, False)
                        tPHPart.EndDate = tClPeriod.EndTime.ToDate(ForDate, False)
                        Dim AlreadyPresent As Boolean = False
                        For i = 0 To tList.Count - 1
                            If tPHPart.StartDate = tList(i).StartDate Then
                                If tPHPart.EndDate = tList(i).EndDate Then
                                    AlreadyPresent = True
                                    Exit For
                                End If
                            End If
                        Next
                        If Not AlreadyPresent Then
                            tList.Add(tPHPart)
                        End If
                    Next
                End If

                tDayParts = Nothing
                If LHols.Items.ContainsKey(ForDate.AddDays(1)) Then
                    tDayParts = LHols.Items(ForDate.AddDays(1))
                End If
                ' This is the same next-day filter as for public holidays, followed by the same
                ' exact-match duplicate check against the combined list.
                If tDayParts IsNot Nothing Then
                    For Each ItemPeriod As Period In tDayParts.Items
                        tClPeriod = ConvertPeriod(ItemPeriod)
                        If tBusHoursEnd > tClPeriod.StartTime + (24 * 60) Then
                            tPHPart = New ObsaTo.Core.Timesheet.PHPart
                            tPHPart.StartDate = (tClPeriod + (24 * 60)).StartTime.ToDate(ForDate, False)
                            tPHPart.EndDate = (tClPeriod + (24 * 60)).EndTime.ToDate(ForDate, False)
                            Dim AlreadyPresent As Boolean = False
                            For i = 0 To tList.Count - 1
                                If tPHPart.StartDate = tList(i).StartDate Then
                                    If tPHPart.EndDate = tList(i).EndDate Then
                                        AlreadyPresent = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not AlreadyPresent Then
                                tList.Add(tPHPart)
                            End If
                        End If
                    Next
                End If

            End If
        End If
        ' The combined list is ordered by start date only, so the public and local parts
        ' interleave chronologically whatever order they were added in.
        tList.Sort(
            Function(x As ObsaTo.Core.Timesheet.PHPart, y As ObsaTo.Core.Timesheet.PHPart) (
                x.StartDate.CompareTo(y.StartDate)))
        Return tList
    End Function

    ''' <summary>
    ''' Turns the PHParts already stored on the timesheet day for tDate into clPeriods. Each clTime
    ''' is built relative to tDate from the part's start and end dates.
    ''' </summary>
    Function GetPHPartsForDayFromTimesheet(ByVal SiteTimesheet As Timesheet, ByVal tDate As Date) As List(Of clPeriod)
        Dim tList As New List(Of clPeriod)

        Dim tPHPart As Timesheet.PHPart
        ' SiteTimesheet.Days(tDate) is looked up again on every pass instead of being kept in a
        ' variable.
        For i = 0 To SiteTimesheet.Days(tDate).PHParts.Count - 1
            tPHPart = SiteTimesheet.Days(tDate).PHParts(i)
            tList.Add(New clPeriod(New clTime(tDate, tPHPart.StartDate), New clTime(tDate, tPHPart.EndDate)))
            tPHPart = Nothing
        Next
        Return tList
    End Function

    ''' <summary>
    ''' A date counts as a holiday if it is a key in either list. SiteLocHols is only consulted when
    ''' the date is not in SitePubHols.
    ''' </summary>
    Function IsPubHol(ByVal SitePubHols As PubHols, ByVal SiteLocHols As PubHols, ByVal tDate As Date) As Boolean
        If SitePubHols.Items.ContainsKey(tDate) Then
            Return True
        ElseIf SiteLocHols.Items.ContainsKey(tDate) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' This is the interactive read. It returns True and fills both out lists only on success. If
    ''' DoProcess gives back Nothing, it returns False without any message.
    ''' </summary>
    Function Read(ByVal Form As Form, ByVal SiteCode As String, ByVal Area As String,
                            ByRef outOrigPubHols As PubHols, ByRef outPubHolsToChange As PubHols,
                            Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
                            Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim tNR As New ReadRequest
        tNR.Core = BridaToAPIv2_0
        tNR.SiteCode = SiteCode
        tNR.Area = Area

        Dim ErrorMessagesBlank As Boolean = False
        ' DoProcess runs _DoRefresh with tNR and hands back the ReadRequest that _DoRefresh built.
        Dim Ret As ReadRequest = DoProcess(Form, AddressOf _DoRefresh, tNR, "", "", ErrorMessagesBlank, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        If Ret Is Nothing Then
            Return False
        End If
        If Ret.Success Then
            outOrigPubHols = Ret.OrigPubHols
            outPubHolsToChange = Ret.ChangedPubHols
            Return True
        Else
            ' The jump only lands on the label that follows. It is used so that the failure path
            ' sits in one place.
            GoTo ReadFail
        End If
ReadFail:
        ' SuppressAllErrorMessages silences this message box and is also passed on to DoProcess.
        If Not SuppressAllErrorMessages Then
            MessageBox.modMessageBox.Show(Form, Ret.ErrorMessage, My.Application.Info.AssemblyName)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns a fresh request rather than info. GetPHols fills the two lists and the error text on
    ''' Ret, and its return value becomes Success.
    ''' </summary>
    Private Function _DoRefresh(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal info As ReadRequest) As ReadRequest
        Dim Ret As New ReadRequest
        Ret.Success = info.Core.GetPubHols(info.SiteCode, info.Area, Ret.OrigPubHols, Ret.ChangedPubHols, Ret.ErrorMessage)
        Return Ret
    End Function

    ''' <summary>
    ''' This is the interactive save. It returns False only when DoProcess gives nothing or the save
    ''' itself fails. A failed refresh still ends at _WriteSuccess and returns True.
    ''' </summary>
    Function Write(ByVal Form As Form, ByVal SiteName As String, ByVal Area As String,
                    ByVal RefreshLocalCopies As Boolean,
                    ByRef OrigPubHols As PubHols, ByRef ChangedPubHols As PubHols,
                    Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim ds As New WriteRequest
        ds.SiteName = SiteName
        ds.Area = Area
        ds.OrigPubHols = OrigPubHols
        ds.ChangedPubHols = ChangedPubHols
        ds.Core = BridaToAPIv2_0
        ' With a refresh requested, _DoSave copies the lists left on the request back out, and
        ' they replace the caller's OrigPubHols and ChangedPubHols.
        If RefreshLocalCopies Then
            ds.RefreshInfo = New LocalCopyRefresh(True)
        End If

        Dim ErrorMessagesBlank As Boolean = False
        Dim Ret As WriteRequest = DoProcess(Form, AddressOf _DoSave, ds, "", "", ErrorMessagesBlank, ReEnableControlsOnSuccess, False)
        If Ret Is Nothing Then
            Return False
        End If

        If Ret.Success Then
            If RefreshLocalCopies Then
                ' The save went through but the refreshed copy could not be read, so control moves
                ' to the retry prompts instead of taking the returned lists.
                If Ret.RefreshInfo.RefreshFailed Then
                    GoTo _WriteBadRead
                End If
                OrigPubHols = Ret.OrigPubHols
                ChangedPubHols = Ret.ChangedPubHols
            End If
        Else
            MessageBox.modMessageBox.Show(Form, Ret.ErrorMessage, My.Application.Info.AssemblyName)
            Return False
        End If

' Every successful route ends here. Non-fatal save errors are joined with message 4824 between
' them and shown together before returning True.
_WriteSuccess:
        Ret.Success = True
        If Ret.ErrorList.Count > 0 Then
            Dim outError As String = ""
            For iErrors As Integer = 0 To Ret.ErrorList.Count - 1
                outError &= If(outError = "", "", StringResources2.StringTable.GetMessageText(4824)) & Ret.ErrorList(iErrors)
            Next
            MessageBox.modMessageBox.Show(Form, outError, My.Application.Info.AssemblyName)
        End If
        Return True

' If the user declines to retry, the save still counts as done and the caller's lists stay as they
' were.
_WriteBadRead:
        If Not PromptForRetry(Form, Ret.RefreshInfo.FailReason) Then
            GoTo _WriteSuccess
        End If
_ReadRetry:
        ' A retry re-reads through the Form Read overload, which fills the caller's ByRef lists
        ' directly on success. Each failed read offers another retry with message 12250.
        If Read(Form, SiteName, Area, OrigPubHols, ChangedPubHols, ReEnableControlsOnSuccess, False) Then
            GoTo _WriteSuccess
        End If
        If PromptForRetry(Form, StringResources2.StringTable.GetMessageText(12250)) Then
            GoTo _ReadRetry
        End If
        GoTo _WriteSuccess
    End Function

    ''' <summary>
    ''' After UpdatePubHols, the lists and refresh outcome are read back from ds's own fields. This
    ''' is how whatever the refresh left there reaches the caller, and it happens only when a
    ''' refresh was requested.
    ''' </summary>
    Private Function _DoSave(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal ds As WriteRequest) As WriteRequest
        Dim Ret As New WriteRequest
        Ret.Success = ds.Core.UpdatePubHols(GetAuditDescription(), ds.SiteName, ds.Area,
                                 ds.OrigPubHols, ds.ChangedPubHols, ds.RefreshInfo, Ret.ErrorList, Ret.ErrorMessage)
        If ds.RefreshInfo.DoRefresh Then
            Ret.OrigPubHols = ds.OrigPubHols
            Ret.ChangedPubHols = ds.ChangedPubHols
            Ret.RefreshInfo.RefreshFailed = ds.RefreshInfo.RefreshFailed
            Ret.RefreshInfo.FailReason = ds.RefreshInfo.FailReason
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' This is the non-interactive read with no form. It returns True and fills both out lists on
    ''' success. outError is set only when Core reports a failure, not when DoProcess returns
    ''' Nothing.
    ''' </summary>
    Function Read(ByVal WL As Core, ByVal SiteCode As String, ByVal Area As String,
                            ByRef outOrigPubHols As PubHols, ByRef outPubHolsToChange As PubHols,
                            ByRef outError As String) As Boolean
        Dim tNR As New ReadRequest
        tNR.SiteCode = SiteCode
        tNR.Area = Area
        tNR.Core = WL

        Dim ErrorMessagesBlank As Boolean = False
        Dim Ret As ReadRequest = DoProcess(Nothing, AddressOf _DoRefresh, tNR, "", "", ErrorMessagesBlank, True, False)
        If Ret Is Nothing Then
            GoTo ReadFail
        End If
        If Ret.Success Then
            outOrigPubHols = Ret.OrigPubHols
            outPubHolsToChange = Ret.ChangedPubHols
            Return True
        Else
            outError = Ret.ErrorMessage
            GoTo ReadFail
        End If
ReadFail:
        Return False
    End Function

    ''' <summary>
    ''' This is the non-interactive save, which always requests a local-copy refresh. It returns
    ''' False only when the save fails or DoProcess gives nothing, and reports problems through
    ''' outError.
    ''' </summary>
    Function Write(ByVal WL As Core, ByVal SiteName As String, ByVal Area As String,
                    ByRef OrigPubHols As PubHols, ByRef ChangedPubHols As PubHols,
                    ByRef outError As String) As Boolean
        Dim ds As New WriteRequest
        ds.SiteName = SiteName
        ds.Area = Area
        ds.OrigPubHols = OrigPubHols
        ds.ChangedPubHols = ChangedPubHols
        ds.Core = WL
        ds.RefreshInfo = New LocalCopyRefresh(True)

        ' Changes to the DoSave Routine will require changes here as well
        ' Most importantly this sub has to pass the Information back
        ' to the caller UNCHANGED.  Otherwise the BridaTo Business Logic
        ' has no chance of doing its own thing.
        ' WE WARNED YOU !!!!

        Dim ErrorMessagesBlank As Boolean = False
        Dim Ret As WriteRequest = DoProcess(Nothing, AddressOf _DoSave, ds, "", "", ErrorMessagesBlank, True, False)
        If Ret Is Nothing Then
            GoTo _WriteFail
        End If

        If Ret.Success Then
            ' The save succeeded but its refresh did not, so the stored lists are fetched again
            ' with Read instead of taking Ret's lists.
            If Ret.RefreshInfo.RefreshFailed Then
                GoTo _WriteBadRead
            End If
        Else
            outError = Ret.ErrorMessage
            GoTo _WriteFail
        End If

        ' The caller's lists are replaced with the refreshed copies that _DoSave read back from
        ' the request.
        OrigPubHols = Ret.OrigPubHols
        ChangedPubHols = Ret.ChangedPubHols

        ' Non-fatal errors, joined with message 4824, replace outError, and the call still returns
        ' True.
        If Ret.ErrorList.Count > 0 Then
            Dim tErrors As String = ""
            For iErrors As Integer = 0 To Ret.ErrorList.Count - 1
                tErrors &= If(tErrors = "", "", StringResources2.StringTable.GetMessageText(4824)) & Ret.ErrorList(iErrors)
            Next
            outError = tErrors
        End If

        Return True
_WriteBadRead:
        ' If the re-read works, the caller's lists now hold what was stored, and True is returned
        ' as a success.
        If Read(WL, SiteName, Area, OrigPubHols, ChangedPubHols, outError) Then
            ' We read what was saved and so the writing part was a success
            Return True
        End If
        ' If the re-read fails, message 12340 is put in front of the read error, and True is still
        ' returned because the save itself went through.
        outError = StringResources2.StringTable.GetMessageText(12340) & outError
        Return True
_WriteFail:
        Return False
    End Function


    ''' <summary>
    ''' Saves the edited list for SiteName and, only at a centralised payroll bureau that is this
    ''' location, copies the same edits to each site that has no separate payroll main site and
    ''' whose area matches. Errors from every step build up in outError.
    ''' </summary>
    Sub WritePubHols(ByVal WL As Core, ByVal SiteGarviDex As GarviDexSettings,
                     ByVal SiteName As String, ByVal Area As String,
                     ByRef OrigPubHols As PubHols, ByRef ChangedPubHols As PubHols,
                     ByRef outError As String)
        ' The clone is taken first because Write replaces ChangedPubHols ByRef with the refreshed
        ' copy. The clone keeps the caller's edits for copying to other sites.
        Dim tPubHols As PubHols = Clone(ChangedPubHols)
        Dim tMax As Integer
        Dim tSite As Site
        Dim tSiteName As String
        Dim tOrigPubHols As PubHols
        Dim tChangedPubHols As PubHols
        Dim tError As String
        ' Write's Boolean result is ignored. Only the text it leaves in outError is kept, and
        ' later errors are appended after it.
        Write(WL, SiteName, Area, OrigPubHols, ChangedPubHols, outError)

        ' Now Process Locked Sites, but ONLY if this is a Payroll Bureau
        If SiteGarviDex.CentralisedPayrollBureau Then
            If SiteGarviDex.ThisLocationIsPayrollBureau Then
                tMax = SiteGarviDex.Sites.Count - 1
                For i = 0 To tMax
                    tSite = SiteGarviDex.Sites(i)
                    If tSite.SeparatePayrollForMainSite = "" Then
                        ' An empty Area matches every site. Otherwise only sites in that area are
                        ' updated.
                        If Area = "" OrElse Area = tSite.Area Then
                            tSiteName = tSite.SiteName
                            tOrigPubHols = New PubHols
                            tChangedPubHols = New PubHols
                            tError = ""
                            ' Each site's current lists are read so that its own original list is
                            ' used as the base for the write. A failed read still goes on to the
                            ' write, with its error appended.
                            Read(WL, tSiteName, Area, tOrigPubHols, tChangedPubHols, tError)
                            AppendError(outError, tError)
                            ' Each site gets a separate clone of the saved edits, because Write
                            ' may replace the list it is given.
                            tChangedPubHols = Clone(tPubHols)
                            tError = ""
                            Write(WL, tSiteName, Area, tOrigPubHols, tChangedPubHols, tError)
                            AppendError(outError, tError)
                        End If
                    End If
                    tSite = Nothing
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ignores empty errors and puts message 4824 between entries, so a single error is added with
    ''' no leading separator.
    ''' </summary>
    Private Sub AppendError(ByRef outError As String, ByVal tError As String)
        If tError <> "" Then
            outError &= If(outError = "", "", StringResources2.StringTable.GetMessageText(4824)) & tError
        End If
    End Sub


End Module
End Namespace

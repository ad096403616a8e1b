' Wraps the timesheet calls made on a request's Owner or Site. Each API function builds a new
' request object of the same kind, passes the call the incoming request's inputs plus fields of
' that new object, stores the call's boolean outcome in IsSaved, IsEnabled or IsLocked, and
' returns the new object rather than the one passed in. Before the update call, SaveTimesheet runs
' CheckForWrite on the target timesheet's first 14 days and then drops days outside the pay
' period. ReplaceTimesheetData only trims days to the timesheet's own dates. The Friend functions
' at the end forward their arguments to helpers elsewhere.
Imports ObsaTo.Core

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetv2_0

#Region "API Calls"

    Private Function LoadTimesheetAudit(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetListRequest) As TimesheetListRequest

        Dim Ret1 As TimesheetListRequest

        Ret1 = New TimesheetListRequest
        ' Only Owner, Title and SaveDate come from the incoming request; audits and note are
        ' passed as fields of the fresh result, so callers read them from the returned object.
        Ret1.IsSaved = Request.Owner.GetTimesheetAudit(Request.Title, Request.SaveDate, Ret1.Audits, Ret1.Note)

        Return Ret1

    End Function

    ''' <summary>
    ''' Let the cloud know that we've already done a transfer of accruals from Central
    ''' </summary>
    Private Function MarkAccrualsProcessed(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetRequest) As TimesheetRequest

        Dim Ret1 As TimesheetRequest

        Ret1 = New TimesheetRequest
        ' Only CopyTitle and PeriodStart are taken from the request, and GetAuditDescription
        ' supplies the description sent with the call; any explanatory text goes to CopyReason on
        ' the result.
        Ret1.IsEnabled = Request.Site.MarkAccrualsProcessedFromCentral(GetAuditDescription(), Request.CopyTitle, Request.PeriodStart, Ret1.CopyReason)

        Return Ret1

    End Function

    ''' <summary>
    ''' Get a list of timesheets
    ''' </summary>
    Private Function LoadTimesheets(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetListRequest) As TimesheetListRequest

        Dim Ret1 As TimesheetListRequest

        Ret1 = New TimesheetListRequest
        Ret1.IsSaved = Request.Owner.GetTimesheets(Request.Title, Request.TimesheetType, Ret1.Timesheets, Ret1.Note)

        Return Ret1

    End Function

    Private Function LoadTimesheetStatus(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetStatusRequest) As TimesheetStatusRequest

        Dim Ret1 As TimesheetStatusRequest

        Ret1 = New TimesheetStatusRequest
        ' The outcome here lands in IsLocked, the flag this request type uses, while statuses and
        ' reason are fields of the returned object.
        Ret1.IsLocked = Request.Owner.CheckTimesheetStatus(Request.Warnings, Request.TimesheetType, Request.StatusDate, Ret1.Statuses, Ret1.Reason)

        Return Ret1

    End Function

    Private Function LoadTimesheetsWithShifts(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetRequest) As TimesheetRequest

        Dim Ret1 As TimesheetRequest

        Ret1 = New TimesheetRequest
        ' Both timesheet slots of the result are passed for the PeriodStart to PeriodEnd range;
        ' LoadPreSubmitTimesheets makes the same call shape but uses GetTimesheetsPreSubmit.
        Ret1.IsEnabled = Request.Site.GetTimesheets(Request.CopyTitle, Request.TimesheetType, Request.PeriodStart, Request.PeriodEnd, Ret1.SourceTimesheet, Ret1.TargetTimesheet, Ret1.CopyReason)

        Return Ret1

    End Function

    ''' <summary>
    ''' Get a list of timesheets from cloud, including original timesheets
    ''' </summary>
    Private Function LoadPreSubmitTimesheets(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetRequest) As TimesheetRequest

        Dim Ret1 As TimesheetRequest

        Ret1 = New TimesheetRequest
        Ret1.IsEnabled = Request.Site.GetTimesheetsPreSubmit(Request.CopyTitle, Request.TimesheetType, Request.PeriodStart, Request.PeriodEnd, Ret1.SourceTimesheet, Ret1.TargetTimesheet, Ret1.CopyReason)

        Return Ret1

    End Function

    Private Function LoadPayrollShifts(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetRequest) As TimesheetRequest

        Dim Ret1 As TimesheetRequest

        Ret1 = New TimesheetRequest
        ' Unlike LoadShifts, no TimesheetType is passed, so this request is not narrowed by type.
        Ret1.IsEnabled = Request.Site.GetTimesheetShiftsOnlyForPayroll(Request.CopyTitle, Request.PeriodStart, Request.PeriodEnd, Ret1.Shifts, Ret1.CopyReason)

        Return Ret1

    End Function

    Private Function LoadShifts(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetRequest) As TimesheetRequest

        Dim Ret1 As TimesheetRequest

        Ret1 = New TimesheetRequest
        Ret1.IsEnabled = Request.Site.GetTimesheetShiftsOnly(Request.CopyTitle, Request.TimesheetType, Request.PeriodStart, Request.PeriodEnd, Ret1.Shifts, Ret1.CopyReason)

        Return Ret1

    End Function

    ''' <summary>
    ''' Get existing timesheet from cloud, including original timesheet
    ''' </summary>
    Private Function LoadExistingTimesheet(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetRequest) As TimesheetRequest

        Dim Ret1 As TimesheetRequest

        Ret1 = New TimesheetRequest
        ' Only PeriodStart is sent, not PeriodEnd, and IsRefreshed on the result is passed along
        ' with both timesheet slots.
        Ret1.IsEnabled = Request.Site.GetExistingTimesheet(Request.CopyTitle, Request.TimesheetType, Request.PeriodStart, Ret1.SourceTimesheet, Ret1.TargetTimesheet, Ret1.IsRefreshed, Ret1.CopyReason)

        Return Ret1

    End Function

    ''' <summary>
    ''' Sorts the splits of every shift by StartTime, but only for days whose date falls between the
    ''' timesheet's StartDate and EndDate inclusive; days outside that range keep their existing
    ''' split order.
    ''' </summary>
    Private Sub SortSplits(ByRef ToSort As Timesheet)

        Dim DayCtr As Integer
        Dim DayPointer As Date
        Dim TheDate As Date
        Dim ShiftCtr As Integer

        For DayCtr = 0 To ToSort.Days.Count - 1

            DayPointer = ToSort.Days.Items.Keys(DayCtr)
            TheDate = DayPointer.Date

            ' DateDiff by day ignores time of day, so a day on StartDate or EndDate gives 0 and is
            ' included, while one day before StartDate gives -1 and is skipped.
            If DateDiff(DateInterval.Day, ToSort.StartDate, TheDate) >= 0 Then
                If DateDiff(DateInterval.Day, TheDate, ToSort.EndDate) >= 0 Then

                    For ShiftCtr = ToSort.Days(TheDate).Shifts.Count - 1 To 0 Step -1

                        ' List.Sort is not stable, so splits with equal start times may change
                        ' relative order.
                        ToSort.Days(TheDate).Shifts(ShiftCtr).Splits.Sort(Function(A As Timesheet.Split, B As Timesheet.Split) Date.Compare(A.StartTime, B.StartTime))

                    Next

                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Tidies the 14 days starting at StartDate before a write. It removes repeated staff codes
    ''' within a day, zero-length splits carrying no amounts or spans, splits that repeat an earlier
    ''' split, and shifts left with no splits. Shifts and splits are walked from the end so each
    ''' RemoveAt shifts only entries already visited.
    ''' </summary>
    Public Sub CheckForWrite(ByRef ToCheck As Timesheet, ByVal StartDate As Date)

        Dim DayCtr As Integer
        Dim Day As Timesheet.Day
        Dim ShiftCtr As Integer
        Dim LastStaffCode As String
        Dim PrevShiftCtr, SplitCtr As Integer
        Dim NeedsBlanking As Boolean
        Dim TSCtr, ColumnPointer As Integer
        Dim aColumn As Timesheet.Column
        Dim PrevSplitCtr As Integer
        Dim Timex As TimeSpan
        Dim mSplit2 As Timesheet.Split

        ' Stamps the running application's version on the timesheet each time it is checked.
        ToCheck.SoftwareVersion = My.Application.Info.Version.ToString

        ' 0 To 13 gives 14 consecutive dates, so StartDate should be the first day of a two-week
        ' period.
        For DayCtr = 0 To 13

            Day = ToCheck.Days(StartDate.AddDays(DayCtr))

            For ShiftCtr = Day.Shifts.Count - 1 To 0 Step -1

                LastStaffCode = Day.Shifts(ShiftCtr).StaffCode

                'a staff code that appears on an earlier shift of the same day is removed
                If LastStaffCode <> "" Then
                    ' Because the outer loop runs backward and compares against lower indexes, the
                    ' first shift holding a staff code survives and later copies are dropped.
                    For PrevShiftCtr = ShiftCtr - 1 To 0 Step -1
                        If Day.Shifts(PrevShiftCtr).StaffCode = LastStaffCode Then
                            Day.Shifts.RemoveAt(ShiftCtr)
                            Exit For
                        End If
                    Next
                End If

                ' After the last shift is removed, ShiftCtr equals Count, and this guard skips the
                ' split cleanup for that index.
                If ShiftCtr <= Day.Shifts.Count - 1 Then

                    For SplitCtr = Day.Shifts(ShiftCtr).Splits.Count - 1 To 0 Step -1

                        NeedsBlanking = False
                        mSplit2 = Day.Shifts(ShiftCtr).Splits(SplitCtr)
                        mSplit2.StartTime = CDate(Format(mSplit2.StartTime, ""))
                        mSplit2.EndTime = CDate(Format(mSplit2.EndTime, ""))

                        'a split with no time span and no costs or spans is removed
                        If mSplit2.StartTime = mSplit2.EndTime Then

                            NeedsBlanking = True

                            For TSCtr = 0 To mSplit2.TSColumns.Count - 1

                                ColumnPointer = mSplit2.TSColumns.Keys(TSCtr)
                                aColumn = mSplit2.TSColumns(ColumnPointer)

                                ' Any non-zero amount or any span keeps the split. For example, a
                                ' 09:00 to 09:00 split whose only column has BonusCentsTimes1000 =
                                ' 500 stays. A zero-length split with no columns is removed,
                                ' because the flag stays True.
                                If aColumn.BeforeBonusCentsTimes1000 <> 0 OrElse aColumn.BonusCentsTimes1000 <> 0 OrElse aColumn.MinsNoSpanTimes1000 <> 0 OrElse aColumn.Spans.Count > 0 Then
                                    NeedsBlanking = False
                                    Exit For
                                End If

                                aColumn = Nothing

                            Next

                        End If

                        mSplit2 = Nothing

                        If NeedsBlanking Then

                            Day.Shifts(ShiftCtr).Splits.RemoveAt(SplitCtr)

                        Else

                            'a split that repeats an earlier split of the same shift is removed
                            For PrevSplitCtr = SplitCtr - 1 To 0 Step -1

                                ' TotalMinutes is a Double, so only an exact start and end match
                                ' counts as a repeat; a difference of a few seconds keeps both
                                ' splits.
                                Timex = Day.Shifts(ShiftCtr).Splits(PrevSplitCtr).StartTime - Day.Shifts(ShiftCtr).Splits(SplitCtr).StartTime

                                If Timex.TotalMinutes = 0 Then

                                    Timex = Day.Shifts(ShiftCtr).Splits(PrevSplitCtr).EndTime - Day.Shifts(ShiftCtr).Splits(SplitCtr).EndTime

                                    If Timex.TotalMinutes = 0 Then
                                        ' Identical times are not enough to remove a split: both
                                        ' must also have the same ReallocatedFrom.
                                        If Day.Shifts(ShiftCtr).Splits(PrevSplitCtr).ReallocatedFrom = Day.Shifts(ShiftCtr).Splits(SplitCtr).ReallocatedFrom Then
                                            Day.Shifts(ShiftCtr).Splits.RemoveAt(SplitCtr)
                                            Exit For
                                        End If
                                    End If

                                End If

                            Next

                        End If

                    Next

                    ' Applies also to shifts that had no splits to begin with, so an empty shift
                    ' is never written.
                    If Day.Shifts(ShiftCtr).Splits.Count = 0 Then Day.Shifts.RemoveAt(ShiftCtr)

                End If

            Next

            Day = Nothing

        Next

    End Sub

    Private Function SaveTimesheet(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetRequest) As TimesheetRequest

        Dim Ret1 As TimesheetRequest
        Dim DayCtr As Integer
        Dim DayPointer As Date
        Dim TheDate As Date

        ' Cleanup runs first, against PeriodStart, so the 14-day window begins at the pay period
        ' start.
        CheckForWrite(Request.TargetTimesheet, Request.PeriodStart)

        'remove any days outside the pay period
        For DayCtr = Request.TargetTimesheet.Days.Count - 1 To 0 Step -1

            ' Keys are read by position and the loop runs backward so removing a day does not skip
            ' the next one.
            DayPointer = Request.TargetTimesheet.Days.Items.Keys(DayCtr)
            TheDate = DayPointer.Date

            ' Bounds are inclusive. A day on PeriodStart or PeriodEnd is kept, while the day after
            ' PeriodEnd is removed.
            If TheDate < Request.PeriodStart OrElse TheDate > Request.PeriodEnd Then
                Request.TargetTimesheet.Days.Items.Remove(TheDate)
            End If

        Next

        Ret1 = New TimesheetRequest
        ' Both the original SourceTimesheet and the cleaned TargetTimesheet go to the site, along
        ' with the request's Refresh settings.
        Ret1.IsEnabled = Request.Site.UpdateTimesheet(GetAuditDescription(), Request.CopyTitle, Request.TimesheetType, Request.PeriodStart, Request.SourceTimesheet, Request.TargetTimesheet, Request.Refresh, Ret1.Errors, Ret1.CopyReason)

        If Ret1.IsEnabled Then
            ' Refreshed timesheets and the refresh outcome are copied from the incoming request
            ' only when the update succeeded and a refresh was asked for; otherwise the result
            ' carries just IsEnabled, Errors and CopyReason.
            If Request.Refresh.DoRefresh Then

                Ret1.SourceTimesheet = Request.SourceTimesheet
                Ret1.TargetTimesheet = Request.TargetTimesheet
                Ret1.Refresh.RefreshFailed = Request.Refresh.RefreshFailed
                Ret1.Refresh.FailReason = Request.Refresh.FailReason

            End If
        End If

        Return Ret1

    End Function

    ''' <summary>
    ''' Replaces the whole timesheet on the site. It skips CheckForWrite, so duplicate shifts or
    ''' blank splits are sent as they are.
    ''' </summary>
    Private Function ReplaceTimesheetData(ByVal GLC As _comodLockForm.delUpdatePercentage, ByVal Request As TimesheetRequest) As TimesheetRequest

        Dim Ret1 As TimesheetRequest
        Dim DayCtr As Integer
        Dim DayPointer As Date
        Dim TheDate As Date

        'remove any days outside the timesheet's own dates
        For DayCtr = Request.TargetTimesheet.Days.Count - 1 To 0 Step -1

            DayPointer = Request.TargetTimesheet.Days.Items.Keys(DayCtr)
            TheDate = DayPointer.Date

            ' Unlike SaveTimesheet, the range comes from the timesheet's own StartDate and
            ' EndDate, not from the request's pay period.
            If TheDate < Request.TargetTimesheet.StartDate OrElse TheDate > Request.TargetTimesheet.EndDate Then
                Request.TargetTimesheet.Days.Items.Remove(TheDate)
            End If

        Next

        Ret1 = New TimesheetRequest
        ' Only the target timesheet is sent; SourceTimesheet is not passed to ReplaceTimesheet.
        Ret1.IsEnabled = Request.Site.ReplaceTimesheet(GetAuditDescription(), Request.CopyTitle, Request.TimesheetType, Request.TargetTimesheet, Ret1.CopyReason)

        Return Ret1

    End Function

#End Region

    ''' <summary>
    ''' The Friend functions below add no logic of their own and return whatever the called helper
    ''' returns.
    ''' </summary>
    Friend Function LookupByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Function CountGroups(ByVal groups As Object) As Integer
        Return Global.CompilerShims.RosterHelpers.CountGroups(groups)
    End Function

    Friend Function GetActivePayGroup(ByVal groups As Object, ByVal AtPeriodStartDate As Date) As Object
        Return Global.CompilerShims.RosterHelpers.GetActivePayGroup(groups, AtPeriodStartDate)
    End Function

    Friend Function GetDayByDate(ByVal days As Object, ByVal day As Date) As Object
        Return Global.CompilerShims.RosterHelpers.GetDayByDate(days, day)
    End Function

    Friend Function GetRosterStartDate(ByVal rosterItem As Object) As Date
        Return Global.CompilerShims.RosterHelpers.GetRosterStartDate(rosterItem)
    End Function

    Friend Function GetTimesheetEndDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetEndDate(timesheet)
    End Function

    Friend Function GetTimesheetStartDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetStartDate(timesheet)
    End Function

    Friend Function GetStaffListCount(ByVal target As Object) As Integer
        ' DirectCast requires target to be a List(Of StaffListItem); any other type throws
        ' InvalidCastException instead of returning a count.
        Return DirectCast(target, Generic.List(Of StaffListItem)).Count
    End Function

    Friend Function FindGroupIndex(ByVal payGroup As Object, ByVal groupName As Object) As Integer
        ' Both arguments are cast with DirectCast to PayGroup and String, so passing other types
        ' throws rather than returning a not-found index.
        Return Global.WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfGroup(DirectCast(payGroup, PayGroup), DirectCast(groupName, String))
    End Function
End Module
End Namespace

' Fills one screen row of an end-of-day view with a staff member's header label, roster strip,
' clock strip, status total and detail label, and routes clicks on the header label to a split
' popup or a daily note. The row controls are held in parallel arrays (HeaderLabels,
' _rosterStrips, ClockStrips, StatusLabels, DetailLabels) that share the same index r.
' PopulateStrip binds the row to a staff code, then loads the staff record, clock entries,
' rostered splits and totals, and finally calls UpdateStaffShifts and RefreshDailyTotals. The
' selected day comes from mtTimesheetStartDate plus miDayIndexBase14. At either end of the period,
' the neighbouring-day lookups read _previousDay or _endDay instead of the timesheet.
Imports ObsaTo.Core
Imports WelroDex.RosterUtilsv2_0._ClockTimes
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.TimesheetUtilsv2_0._Shift
Imports WelroDex.FortnightTimesheetAPIv2_0
Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits Form

    ''' <summary>
    ''' Runs only while a capture is in progress. It finds the row by comparing the sender by
    ''' reference with each header label, because the label and strip arrays are parallel. Each
    ''' strip is read in its own Try, so a failure on one array still lets the other strip be passed
    ''' to the popup, with the failed one left as Nothing.
    ''' </summary>
    Public Sub showSplitPopup(ByVal Sender As Object,
                              e As EventArgs)
        If Not AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub

        ' Tag and Text are read late-bound from the sender; for header labels, PopulateStrip sets
        ' Tag to the staff code and Text to the row title.
        Dim Code As String = Sender.Tag

        Dim Dept As String = Sender.Text
        Dim d As Date = _selectedDate.Date
        Dim rssClock As RosterStripAPIv2_0 = Nothing
        Dim rss As RosterStripAPIv2_0 = Nothing
        Dim FoundSS As Boolean = False
        For lnN As Integer = 0 To HeaderLabels.Length - 1
            If HeaderLabels(lnN) Is Sender Then
                Try
                    rssClock = ClockStrips(lnN)
                    FoundSS = True
                Catch ex As Exception
                End Try
                Try
                    rss = _rosterStrips(lnN)
                    FoundSS = True
                Catch ex As Exception
                End Try
                Exit For
            End If
        Next

        ' A sender that matches no header label opens nothing.
        If FoundSS Then
            Call New frmTSShiftPopup(Code, _comodFiles.StaffAPI, Dept, d, rssClock, rss, _comodFiles.Groups).ShowDialog(Me)

        End If

    End Sub

    ''' <summary>
    '''  Sub procedure that is called when the mouse is clicked down to either change to popup form for the split rosters or for note for the day
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Sub HandlePopups(ByVal Sender As Object,
                     ByVal e As MouseEventArgs)
        Dim Code As String

        ' The test is for Control alone, so Ctrl+Shift or Ctrl+Alt clicks take the note branch
        ' instead of the split popup.
        If ModifierKeys = Keys.Control Then
            showSplitPopup(Sender, Nothing)
        Else
            'Display note
            Code = Sender.Tag

            ' When the staff member has no note for the day, the click does nothing.
            If DailyNoteForStaff(Code) = "" Then

            Else
                ShowNoteForStaffClick(Sender, Nothing)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Private procedure where the screen will refresh for a specific line selected
    ''' </summary>
    ''' <param name="r">Index number of line to be processed (only lines showing on the screen at the time)</param>
    ''' <param name="ChangeDay"></param>
    ''' <param name="DeptsForTimesheet"></param>
    ''' <remarks></remarks>
    Private Sub PopulateStrip(ByVal r As Integer, ByVal ChangeDay As Boolean, ByVal DeptsForTimesheet As List(Of String))
        ' Code stays empty for rows past the visible count, and UpdateStaffShifts at the end still
        ' receives that empty code with a blank staff item.
        Dim code As String = ""
        Dim shftStaff As New StaffListItem
        If _rosterStrips(r) Is Nothing Then Exit Sub
        ' The handler is removed first and added again only on the shown path, so repeated
        ' refreshes never stack handlers and hidden or filtered rows ignore clicks.
        RemoveHandler HeaderLabels(r).MouseDown, AddressOf HandlePopups
        ' The note icon bitmap created further down is disposed here before the label is
        ' refreshed, so each redraw releases the previous bitmap.
        Dim oldHeaderImage As Image = HeaderLabels(r).Image
        HeaderLabels(r).Image = Nothing
        If oldHeaderImage IsNot Nothing Then oldHeaderImage.Dispose()
        ' Trimming removes the leading space added beside the note icon on an earlier pass.
        HeaderLabels(r).Text = Trim(HeaderLabels(r).Text)

        If miTopVisibleLine + r >= _visibleLineCount Then
            _rosterStrips(r).ShiftRef = Nothing
            _rosterStrips(r).Visible = False

            ClockStrips(r).Visible = False

            HeaderLabels(r).Visible = False


            StatusLabels(r).Visible = False
            DetailLabels(r).Visible = False
        Else

            ' For example, a start date plus index 3 gives the fourth day of the period; this date
            ' is the key for both timesheet and roster Days.
            Dim day_API As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
            'Get the roster strip index
            Call BindRosterStrip(r, code, DeptsForTimesheet)

            Dim n As Integer 'Put this here as needed for Title and next line
            ' The staff record is looked up first in the file staff list, then in the timesheet's
            ' own staff list. When neither has it, n stays -1 and the title remains "<" followed
            ' by the code.
            n = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, code, True)
            If n <> -1 Then
                shftStaff = _comodFiles.StaffAPI.Items(n)
            Else
                n = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(mTimesheetAPIv2_0.Staff, code, True)
                If n <> -1 Then
                    shftStaff = mTimesheetAPIv2_0.Staff(n)
                End If
            End If
            Dim sTitle As String = "<" & code
            If n <> -1 Then
                sTitle = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(WelroDex.Cloud.Session.modSession.Username, shftStaff, Not _comodFiles.LocOpts.ShowSurnameLast, True, _comodMain.UsingXero(False), False, False, False, False, False)
                ' A known staff member whose employment lies wholly outside the timesheet period
                ' also gets a "<" prefix, giving "<" plus the full name.
                If WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WasTerminatedBefore(shftStaff, mTimesheetAPIv2_0.StartDate) OrElse WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WillStartAfter(shftStaff, mTimesheetAPIv2_0.EndDate) Then
                    sTitle = "<" & sTitle
                End If
            End If

            'If a staff filter has been placed on the display, don't load all staff anywhere
            If StaffNameFilter = "" OrElse sTitle.ToUpper.IndexOf(StaffNameFilter.ToUpper) <> -1 Then

                HeaderLabels(r).Text = sTitle
                HeaderLabels(r).Tag = code

                ' The clock strip is emptied before rostered splits are re-added to it below.
                ClockStrips(r).Clear(New List(Of ObsaTo.Core.Timesheet.PHPart), False, False)


                ' The neighbouring-day helpers return an empty Roster.Shift rather than Nothing
                ' when the staff member has no shift that day.
                Call _rosterStrips(r).PrepareForUpdate(mTimesheetAPIv2_0.Days(day_API).PHParts,
                        _rosterStrips(r).ShiftRef, FindShiftFromPreviousDay(code), FindShiftFromNextDay(code), msDepartmentFilter)

                If n <> -1 Then
                    ' The first filtered department the staff member belongs to becomes the
                    ' default for the row and for new splits. An empty filter (no filter) takes the
                    ' staff member's default department below.
                    If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso msDepartmentFilter.Count > 0 Then
                        Dim bFoundDepartment As Boolean = False
                        For mh As Integer = 0 To msDepartmentFilter.Count - 1
                            If WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsInDepartment(shftStaff, WelroDex.Cloud.Session.modSession.Username, msDepartmentFilter(mh), _comodFiles.GarviDex) Then
                                _rosterStrips(r).SetDefaultDepartment(msDepartmentFilter(mh))
                                _rosterStrips(r).SetDepartmentForNewSplits(msDepartmentFilter(mh))
                                bFoundDepartment = True
                                Exit For
                            End If
                        Next
                        If Not bFoundDepartment Then
                            ' Reached when the staff member belongs to none of the filtered
                            ' departments.
                            _rosterStrips(r).SetDefaultDepartment(msDepartmentFilter(0))
                            _rosterStrips(r).SetDepartmentForNewSplits(msDepartmentFilter(0))
                        End If
                    Else
                        ' On this path only the row's default department is set; the department
                        ' for new splits is left unchanged.
                        Dim sDefaultDepartment As String = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(shftStaff, WelroDex.Cloud.Session.modSession.Username, _comodFiles.GarviDex)
                        _rosterStrips(r).SetDefaultDepartment(sDefaultDepartment)
                    End If
                End If

                'Load the clock times (red points) on the roster lines
                Dim lstClocks As List(Of clClockTimes.clClock) = GetClockEntriesForStrip(r)
                Dim nclocks As Integer = lstClocks.Count
                ' With no clock entries, role and default department are reset to empty, which
                ' overrides any department chosen just above.
                If nclocks = 0 Then
                    ClockStrips(r).SetClockTimes(Nothing)
                    _rosterStrips(r).SetClockTimes(Nothing)
                    _rosterStrips(r).SetDefaultRole("")
                    _rosterStrips(r).SetDefaultDepartment("")
                Else
                    ' Each clock entry is copied into a clSetTimes, and the same list is passed to
                    ' both strips.
                    Dim cts As New List(Of RosterStripAPIv2_0.clSetTimes)
                    For ncl As Integer = 0 To nclocks - 1
                        With lstClocks(ncl)
                            cts.Add(New RosterStripAPIv2_0.clSetTimes(.Time, .IsAdded, .IsMobile, .IsMobileManual, .GPSx, .GPSy, .MobileTimeDiffMins, .MobileManualLocation, .Department, .ClockedIntoRole, .IsClockIn, .OptAllow))
                        End With
                    Next
                    ClockStrips(r).SetClockTimes(cts)
                    _rosterStrips(r).SetClockTimes(cts)

                    ' Role and department defaults come from the first clock entry only. The
                    ' department is applied only when it is non-empty and the staff member belongs
                    ' to it; otherwise the earlier default stays.
                    If ClockOn.Rules.ClockOnHelpers.IsRolePromptEnabled() Then
                        _rosterStrips(r).SetDefaultRole(lstClocks(0).ClockedIntoRole)
                    End If

                    If ClockOn.Rules.ClockOnHelpers.IsDeptPromptEnabled() Then
                        If lstClocks(0).Department IsNot Nothing AndAlso lstClocks(0).Department <> "" Then
                            If RosterRules2.StaffRosterHelpers.IsStaffInDepartment(WelroDex.Cloud.Session.modSession.Username, code, lstClocks(0).Department) Then
                                _rosterStrips(r).SetDefaultDepartment(lstClocks(0).Department)
                            End If
                        End If
                    End If
                End If

                ' Despite its name, this holds the index of the staff member's rostered shift for
                ' the day, or -1 when none is rostered.
                Dim IsCurrentDate As Integer = Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(_roster.Days(day_API), code)

                If IsCurrentDate <> -1 Then

                    Dim rs As Roster.Shift = _roster.Days(day_API).Shifts(IsCurrentDate)

                    ' The clock strip gets a fresh empty shift so that only the splits added below
                    ' appear on it.
                    ClockStrips(r).ShiftRef = New Roster.Shift


                    If rs.Splits.Count = 0 Then
                        ClockStrips(r).RefreshColours(ActiveBackColour, ActiveForeColour)
                    Else

                        For nSplit As Integer = 0 To rs.Splits.Count - 1
                            Dim rSplit As Roster.Split = rs.Splits(nSplit)
                            With rSplit
                                Dim DeptName As String = .Department
                                ' With a department filter, splits outside the filter are skipped;
                                ' an empty filter lets every split through.
                                If msDepartmentFilter.Count <> 0 Then
                                    If Not msDepartmentFilter.Contains(rSplit.Department) Then Continue For 'Cannot add the split in
                                End If

                                ' Only start, end and Opt are copied; the split's department is
                                ' not carried over.
                                Dim TempNewSplit As New Roster.Split
                                TempNewSplit.StartTime = .StartTime
                                TempNewSplit.EndTime = .EndTime
                                TempNewSplit.Opt = .Opt
                                ClockStrips(r).AddSplit(mTimesheetAPIv2_0.Days(day_API).PHParts, TempNewSplit, "", False, AppSettings.ControlHelpers.CaptureInProgress, "")
                            End With

                        Next

                    End If

                End If

                ' Total is in hours.
                Dim Total As Single = 0
                If _rosterStrips(r).ShiftRef Is Nothing Then
                    _rosterStrips(r).RefreshColours(
                            Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftTextColour),
                            Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftFillColour))
                    StatusLabels(r).Text = ""
                Else
                    Dim s As ObsaTo.Core.Timesheet.Shift = _rosterStrips(r).ShiftRef
                    If s.Splits.Count = 0 Then
                        _rosterStrips(r).RefreshColours(
                            Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftTextColour),
                            Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftFillColour))
                        StatusLabels(r).Text = ""
                    End If
                    ' For example, 450 minutes gives 7.5.
                    Total = TotalMinutesInclRoles(_rosterStrips(r).ShiftRef) / 60

                    ' With the checkbox ticked, the total is recomputed from split spans, skipping
                    ' splits whose Role appears in _departmentList. For example, 09:00–17:00 plus
                    ' a 30-minute split with such a role gives 8.0.
                    If chkOnlyShowWorkedHours.Checked Then
                        Total = 0
                        For n3 As Integer = 0 To s.Splits.Count - 1
                            If _departmentList.Contains(s.Splits(n3).Role) Then Continue For
                            Total += ((s.Splits(n3).EndTime - s.Splits(n3).StartTime).TotalMinutes / 60)
                        Next
                    End If

                End If

                If Total = 0 Then
                    StatusLabels(r).Text = ""
                Else

                    ' The format always shows one decimal and allows a second: 8 becomes "8.0",
                    ' 7.25 becomes "7.25" and 7.333 becomes "7.33".
                    StatusLabels(r).Text = Format(Total, "0.0#")
                End If

                If _rosterStrips(r).ShiftRef IsNot Nothing Then NormaliseSplitDepartments(_rosterStrips(r))

                ' When working by department, the staff member's departments are intersected with
                ' the filter in filter order, so an empty filter yields an empty list. Otherwise
                ' all of the staff member's departments are passed.
                If _comodFiles.GarviDex.EndOfDayByDepartment Then
                    Dim sDeptsForUser As List(Of String) = RosterRules2.StaffRosterHelpers.GetStaffDepartments(WelroDex.Cloud.Session.modSession.Username, code)
                    Dim lstDeptFilters As New List(Of String)
                    For f As Integer = 0 To msDepartmentFilter.Count - 1
                        If sDeptsForUser.Contains(msDepartmentFilter(f)) Then
                            lstDeptFilters.Add(msDepartmentFilter(f))
                        End If
                    Next
                    _rosterStrips(r).HideUnavailableDepts(lstDeptFilters)
                Else
                    _rosterStrips(r).HideUnavailableDepts(RosterRules2.StaffRosterHelpers.GetStaffDepartments(WelroDex.Cloud.Session.modSession.Username, code))
                End If
                _rosterStrips(r).HideUnavailableRoles(modRolesDepts.GetRolesAPIv2_0(False, _payGroup, App.RosterHelpers.CurrentStaff, code, _currentDayIndex, False, False), mTimesheetAPIv2_0.Days(day_API).PHParts)
                _rosterStrips(r).Visible = True
                ' The clock strip is shown only when rows have height, and detail labels are shown
                ' only in compact mode.
                If RowHeight > 0 Then
                    ClockStrips(r).Visible = True
                End If
                HeaderLabels(r).Visible = True

                StatusLabels(r).Visible = True
                DetailLabels(r).Visible = IsCompact

#Region "CHECK IF THERE IS A NOTE TO SHOW"
                AddHandler HeaderLabels(r).MouseDown, AddressOf HandlePopups
                If DailyNoteForStaff(code) <> "" Then
                    ' The icon is scaled to a square the height of the label. The leading space
                    ' keeps the text clear of the icon and is trimmed off again at the next
                    ' refresh.
                    HeaderLabels(r).Image = New Bitmap(pbnotepad.Image, New Size(HeaderLabels(r).Height, HeaderLabels(r).Height))
                    HeaderLabels(r).ImageAlign = _
    ContentAlignment.MiddleLeft
                    HeaderLabels(r).Text = " " + HeaderLabels(r).Text
                End If
#End Region
            Else
                _rosterStrips(r).ShiftRef = Nothing
                _rosterStrips(r).Visible = False

                ClockStrips(r).Visible = False

                HeaderLabels(r).Visible = False


                StatusLabels(r).Visible = False
                DetailLabels(r).Visible = False

            End If
            ' This runs for hidden rows as well, so every bound strip becomes read-only when
            ' editing is not allowed.
            If Not CanEditEndOfDay() Then _rosterStrips(r).SetReadOnlySplit(True, "")
        End If

        ' These run on every call except the early exit when the roster strip is Nothing.
        UpdateStaffShifts(r, code, shftStaff, ChangeDay)

        RefreshDailyTotals()
    End Sub


    ''' <summary>
    ''' Boolean function for returning whether a user is allowed to edit times for any day within the timesheet
    ''' </summary>
    ''' <returns>Boolean value: TRUE - Times can be edited. FALSE - Times cannot be edited.</returns>
    ''' <remarks></remarks>
    Private Function CanEditEndOfDay() As Boolean
        ' bRead starts true, meaning editable. System engineers and admins can always edit.
        ' Otherwise editing is blocked by the deny-modify permission, or by the deny-review
        ' permission once the day is confirmed.
        Dim bRead As Boolean

        If IsLoggedInAsSystemEngineer(_comodFiles.Access) Then
            Return True
        ElseIf IsAdminUser(_comodFiles.Access) Then
            Return True
        End If
        bRead = True
        If IsPermissionAllowed(_comodFiles.Access, enumUserPerm.DENY_MODIFY_END_OF_DAY) Then
            bRead = False
        End If
        If IsPermissionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) AndAlso DayIsConfirmed Then
            bRead = False
        End If
        Return bRead


    End Function

    Private Sub OnCancelClick(sender As Object, e As EventArgs)
        ' Cancelled is set before Close so that code reacting to the close can see the form was
        ' cancelled.
        Cancelled = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Function for returning the shift of the staff member on the day before the selected day
    ''' </summary>
    ''' <param name="strCode">String object containing the selected staff code</param>
    ''' <returns>Roster.Shift object containing the included shift</returns>
    ''' <remarks></remarks>
    Private Function FindShiftFromPreviousDay(ByVal strCode As String) As Roster.Shift
        ' On the first day of the period, the previous day comes from _previousDay, and the
        ' roster's own shift object is returned. Otherwise a new Roster.Shift is built from the
        ' timesheet's previous day, copying only the start and end of each split. When no shift is
        ' found, an empty shift is returned.
        Dim rs As New Roster.Shift
        If miDayIndexBase14 = 0 Then
            Dim mIndexDay As Integer = Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(_previousDay, strCode)
            If mIndexDay = -1 Then Return rs
            rs = _previousDay.Shifts(mIndexDay)
            Return rs
        End If

        Dim dPrevDay As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14 - 1)
        Dim nShift As Integer = WelroDex.TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dPrevDay), strCode)
        If nShift = -1 Then Return rs

        Dim ts As ObsaTo.Core.Timesheet.Shift = mTimesheetAPIv2_0.Days(dPrevDay).Shifts(nShift)
        For nSplit As Integer = 0 To ts.Splits.Count - 1
            Dim rSplit As New Roster.Split
            rSplit.StartTime = ts.Splits(nSplit).StartTime
            rSplit.EndTime = ts.Splits(nSplit).EndTime
            rs.Splits.Add(rSplit)
        Next
        ts = Nothing
        Return rs
    End Function

    ''' <summary>
    ''' Function for returning the shift of the staff member on the day after the selected day
    ''' </summary>
    ''' <param name="strCode">String object containing the selected staff code</param>
    ''' <returns>Roster.Shift object containing the included shift</returns>
    ''' <remarks></remarks>
    Private Function FindShiftFromNextDay(ByVal strCode As String) As Roster.Shift
        Dim rs As New Roster.Shift
        ' The last day index is 13 for a fortnightly timesheet and 6 otherwise. On that day, the
        ' next day is read from _endDay; on any other day, the next timesheet day is used and its
        ' split times are copied as in FindShiftFromPreviousDay.
        If miDayIndexBase14 = If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6) Then
            Dim mIndexDay As Integer = Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(_endDay, strCode)
            If mIndexDay = -1 Then Return rs
            rs = _endDay.Shifts(mIndexDay)
            Return rs
        End If

        Dim dNextDay As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14 + 1)
        Dim nShift As Integer = WelroDex.TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dNextDay), strCode)
        If nShift = -1 Then Return rs

        Dim ts As ObsaTo.Core.Timesheet.Shift = mTimesheetAPIv2_0.Days(dNextDay).Shifts(nShift)
        For nSplit As Integer = 0 To ts.Splits.Count - 1
            Dim rSplit As New Roster.Split
            rSplit.StartTime = ts.Splits(nSplit).StartTime
            rSplit.EndTime = ts.Splits(nSplit).EndTime
            rs.Splits.Add(rSplit)
        Next
        ts = Nothing
        Return rs
    End Function

End Class
End Namespace

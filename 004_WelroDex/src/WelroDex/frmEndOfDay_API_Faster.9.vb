' Rebuilds one on-screen staff row of the end-of-day grid for the selected day, where dt is
' mtTimesheetStartDate offset by miDayIndexBase14. RefreshStaffRow either hides the row or fills
' it: it binds the roster strip, picks default departments, loads clock times, copies rostered
' splits into the clock strip, shows hours, limits departments and roles, and adds a note icon.
' The neighbouring-day helpers give the strip its context at period boundaries, and
' CanEditEndOfDay decides whether it ends up read-only. All of this shares form state such as
' msDepartmentFilter, miTopVisibleLine and the note handler on each clock label.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    Private Sub RefreshStaffRow(miLine As Integer, bResetTimes As Boolean, sDepartmentFilter As List(Of String))
        Dim sStaffCode As String = ""
        Dim le As New clStaff.Entry
        Dim sFilterName As String

        ' Rows with no roster strip are skipped entirely, so no indicators or totals are redrawn
        ' for them.
        If _rosterStrips(miLine) Is Nothing Then Exit Sub

        ' The handler is removed first because it is added again further down on every refresh
        ' that finds a note, so it is attached at most once.
        RemoveHandler ClockLabels(miLine).Click, AddressOf ShowNoteForStaffClick

        'Because we add a note icon at run-time, we need to trim the label text so
        'that if there's a note, and then there's no note the text won't have the icon's width in spaces
        Dim oldImage As System.Drawing.Image = ClockLabels(miLine).Image
        ClockLabels(miLine).Image = Nothing
        ' A new Bitmap is created for the note icon on each refresh, so the previous one is
        ' disposed here rather than left behind.
        If oldImage IsNot Nothing Then oldImage.Dispose()
        ' Trimming strips the seven leading spaces added for the icon, so a row whose note was
        ' removed does not keep the padding.
        ClockLabels(miLine).Text = Trim(ClockLabels(miLine).Text)

        If miTopVisibleLine + miLine >= VisibleLineCount Then
            _rosterStrips(miLine).ShiftRef = Nothing
            _rosterStrips(miLine).Visible = False
            ClockStrips(miLine).Visible = False
            ClockLabels(miLine).Visible = False
            HoursLabels(miLine).Visible = False
            ConfirmedLabels(miLine).Visible = False
        Else
            Dim dt As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)

            ' sStaffCode starts empty, and everything below reads it as this row's staff code.
            ' Only BindRosterStrip gets the sDepartmentFilter parameter; the later department
            ' logic reads the msDepartmentFilter field.
            BindRosterStrip(miLine, sStaffCode, sDepartmentFilter)
            If StaffNameFilter <> "" Then
                sFilterName = StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, sStaffCode, False, False, "", False)
                ' The match is a case-insensitive substring test, so the filter "ann" matches
                ' "Joanne". A miss jumps to BlankIt, which still falls through to the read-only
                ' check.
                If sFilterName.ToUpper.IndexOf(StaffNameFilter.ToUpper) = -1 Then
                    GoTo BlankIt
                End If
            End If
            ClockLabels(miLine).Text = StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, sStaffCode, False, False, "", False)
            ClockLabels(miLine).Tag = sStaffCode

            ' The clock strip is emptied before the rostered splits are re-added further down, so
            ' splits do not pile up across refreshes.
            ClockStrips(miLine).Clear(New List(Of Timesheet.PHPart), False, False)
            _rosterStrips(miLine).PrepareForUpdate(mTimesheetAPIv2_0.Days(dt).PHParts, _rosterStrips(miLine).ShiftRef, BuildPreviousDayShift(sStaffCode), BuildNextDayShift(sStaffCode), msDepartmentFilter)

            ' If the code is not found, le stays a new empty entry and is passed as-is to
            ' DrawIndicators.
            Dim staffIndex As Integer = App.RosterHelpers.CurrentStaff.IndexOf(sStaffCode, False)
            If staffIndex <> -1 Then
                le = App.RosterHelpers.CurrentStaff(staffIndex)
                ' An empty filter (no filter) takes the staff member's default department below.
                If _comodFiles.GarviDex.EndOfDayByDepartment AndAlso msDepartmentFilter.Count > 0 Then
                    Dim bFound As Boolean = False
                    ' The first department in filter order that the staff member belongs to
                    ' becomes both the default and the department for new splits.
                    For i As Integer = 0 To msDepartmentFilter.Count - 1
                        If InDepartment(le.Code, msDepartmentFilter(i)) Then
                            _rosterStrips(miLine).SetDefaultDepartment(msDepartmentFilter(i))
                            _rosterStrips(miLine).SetDepartmentForNewSplits(msDepartmentFilter(i))
                            bFound = True
                            Exit For
                        End If
                    Next i

                    If Not bFound Then
                        'Shouldn't get here, as we hide the whole row for all staff not in any of the selected departments.
                        _rosterStrips(miLine).SetDefaultDepartment(msDepartmentFilter(0))
                        _rosterStrips(miLine).SetDepartmentForNewSplits(msDepartmentFilter(0))
                    End If
                Else
                    _rosterStrips(miLine).SetDefaultDepartment(RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(staffIndex).Code))
                End If
            End If

            Dim clockingTimes As List(Of clClockTimes.clClock)
            clockingTimes = GetClockTimes(miLine)
            ' With no clockings, the role and department defaults are reset to empty, which
            ' overrides the department chosen just above.
            If clockingTimes.Count = 0 Then
                ClockStrips(miLine).SetClockTimes(Nothing)
                _rosterStrips(miLine).SetClockTimes(Nothing)
                _rosterStrips(miLine).SetDefaultRole("")
                _rosterStrips(miLine).SetDefaultDepartment("")
            Else
                Dim listSetClockTimes As New List(Of RosterStripAPIv2_0.clSetTimes)
                Dim setTimes As RosterStripAPIv2_0.clSetTimes

                For i As Integer = 0 To clockingTimes.Count - 1
                    With clockingTimes(i)
                        ' Each clocking is converted field by field, and the same list instance is
                        ' then given to both the clock strip and the roster strip.
                        setTimes = New RosterStripAPIv2_0.clSetTimes(.Time, .IsAdded, .IsMobile, .IsMobileManual, .GPSx, .GPSy, .MobileTimeDiffMins, .MobileManualLocation, .Department, .ClockedIntoRole, .IsClockIn, Nothing)
                        listSetClockTimes.Add(setTimes)
                    End With
                Next
                ClockStrips(miLine).SetClockTimes(listSetClockTimes)
                _rosterStrips(miLine).SetClockTimes(listSetClockTimes)

                ' Only the first clocking supplies the role and department. The department is
                ' applied only if the staff member belongs to it; otherwise the earlier default
                ' stays.
                If ClockOn.Rules.ClockOnHelpers.IsRolePromptEnabled() Then _rosterStrips(miLine).SetDefaultRole((clockingTimes(0).ClockedIntoRole))

                If ClockOn.Rules.ClockOnHelpers.IsDeptPromptEnabled() AndAlso
                           Not String.IsNullOrEmpty(clockingTimes(0).Department) AndAlso
                                   RosterRules2.StaffRosterHelpers.IsStaffInDepartment(Cloud.Session.modSession.Username, sStaffCode, clockingTimes(0).Department) Then
                    _rosterStrips(miLine).SetDefaultDepartment(clockingTimes(0).Department)
                End If
            End If

            Dim iShiftIndex As Integer
            iShiftIndex = Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(_roster.Days(dt), sStaffCode)
            If iShiftIndex <> -1 Then
                With _roster.Days(dt).Shifts(iShiftIndex)
                    ' The clock strip gets a fresh shift holding only start and end times. With an
                    ' empty filter every split is copied; otherwise only splits whose department
                    ' is in the filter are copied.
                    ClockStrips(miLine).ShiftRef = New Roster.Shift
                    If .Splits.Count = 0 Then
                        ClockStrips(miLine).RefreshColours(ShiftTextColour, ShiftFillColour)
                    Else
                        For s As Integer = 0 To .Splits.Count - 1
                            With .Splits(s)
                                If msDepartmentFilter.Count = 0 OrElse msDepartmentFilter.Contains(.Department) Then
                                    Dim split As Roster.Split = New Roster.Split()
                                    split.StartTime = .StartTime
                                    split.EndTime = .EndTime
                                    ClockStrips(miLine).AddSplit(mTimesheetAPIv2_0.Days(dt).PHParts, split, "", False, AppSettings.ControlHelpers.CaptureInProgress, String.Empty)
                                End If
                            End With
                        Next s
                    End If
                End With
            End If

            'Group total

            Dim groupCost As Single              ' In hours!

            ' The total is in hours, as TotalMinutesInclRoles divided by 60; for example, 450
            ' minutes shows as 7.5.
            groupCost = 0
            If _rosterStrips(miLine).ShiftRef Is Nothing Then
                'We need this code in here to fix the bug where changing to a department with no shift the background colour remains the previous colour.
                _rosterStrips(miLine).RefreshColours((System.Drawing.Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftTextColour)),
                                                   (System.Drawing.Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftFillColour)))
                HoursLabels(miLine).Text = ""
            Else
                ' The cast assumes ShiftRef holds a Timesheet.Shift, and CType throws if it holds
                ' another type.
                Dim sh As Timesheet.Shift = CType(_rosterStrips(miLine).ShiftRef, Timesheet.Shift)
                If sh.Splits.Count = 0 Then
                    'We need this code in here to fix the bug where changing to a department with no shift the background colour remains the previous colour.
                    _rosterStrips(miLine).RefreshColours((System.Drawing.Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftTextColour)),
                                                           (System.Drawing.Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftFillColour)))
                    HoursLabels(miLine).Text = ""
                End If
                groupCost = CSng(TimesheetUtilsv2_0._Shift.modAPIShift.TotalMinutesInclRoles(CType(_rosterStrips(miLine).ShiftRef, Timesheet.Shift)) / 60)

                ' This mode recounts only splits whose role is not excluded. With 09:00–13:00 and
                ' an excluded 13:30–17:00, the total becomes 4.
                If chkOnlyShowWorkedHours.Checked Then
                    groupCost = 0
                    For i As Integer = 0 To sh.Splits.Count - 1
                        If Not ExcludedRoles.Contains(sh.Splits(i).Role) Then
                            groupCost = CSng(groupCost + (sh.Splits(i).EndTime - sh.Splits(i).StartTime).TotalMinutes / 60)
                        End If
                    Next
                End If
            End If

            ' A zero total shows a blank label rather than a formatted zero.
            If groupCost = 0 Then
                HoursLabels(miLine).Text = ""
            Else
                HoursLabels(miLine).Text = Format(groupCost, gccFormat4)
            End If

            If _rosterStrips(miLine).ShiftRef IsNot Nothing Then ValidateSplitDepartments(_rosterStrips(miLine))

            ' The departments offered are the staff member's departments that also appear in the
            ' filter, in filter order; an empty filter therefore passes an empty list.
            If _comodFiles.GarviDex.EndOfDayByDepartment Then
                Dim staffDepartments As List(Of String) = RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, sStaffCode)
                Dim commonDepartments As New List(Of String)
                For i As Integer = 0 To msDepartmentFilter.Count - 1
                    If staffDepartments.Contains(msDepartmentFilter(i)) Then commonDepartments.Add(msDepartmentFilter(i))
                Next i
                _rosterStrips(miLine).HideUnavailableDepts(commonDepartments)
            Else
                _rosterStrips(miLine).HideUnavailableDepts(RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, sStaffCode))
            End If
            _rosterStrips(miLine).HideUnavailableRoles(modRolesDepts.GetRolesAPIv2_0(False, _payGroup, App.RosterHelpers.CurrentStaff, sStaffCode, _dayOffset, False, False), mTimesheetAPIv2_0.Days(dt).PHParts)

            _rosterStrips(miLine).Visible = True
            ' The clock strip is shown only when rows have spacing, while the other row controls
            ' always become visible.
            If RowSpacing > 0 Then
                ClockStrips(miLine).Visible = True
            End If
            ClockLabels(miLine).Visible = True
            HoursLabels(miLine).Visible = True
            ConfirmedLabels(miLine).Visible = ShowConfirmedMarks

            'Note icon
            If DailyNoteForStaff(sStaffCode) <> "" Then
                AddHandler ClockLabels(miLine).Click, AddressOf ShowNoteForStaffClick
                ' The icon is scaled to a square the height of the label, and the text is padded
                ' so the name clears it.
                ClockLabels(miLine).Image = New Bitmap(pbnotepad.Image, New Size(ClockLabels(miLine).Height, ClockLabels(miLine).Height))
                ClockLabels(miLine).ImageAlign = ContentAlignment.MiddleLeft
                ClockLabels(miLine).Text = "       " & ClockLabels(miLine).Text
            End If

            ' The GoTo skips BlankIt so a filled row is not hidden again, and both paths meet at
            ' the read-only check.
            GoTo CheckReadOnly

BlankIt:
            _rosterStrips(miLine).ShiftRef = Nothing
            _rosterStrips(miLine).Visible = False
            ClockStrips(miLine).Visible = False
            ClockLabels(miLine).Visible = False
            HoursLabels(miLine).Visible = False
            ConfirmedLabels(miLine).Visible = False

CheckReadOnly:
            ' The read-only check runs for visible and blanked rows alike.
            If Not CanEditEndOfDay() Then
                _rosterStrips(miLine).SetReadOnlySplit(True, "")
            End If
        End If

        ' Indicators and daily totals are redrawn for every row that has a strip, whether it was
        ' hidden, blanked or filled.
        DrawIndicators(miLine, sStaffCode, le, bResetTimes)
        UpdateDailyTotals()
    End Sub

    ''' <summary>
    ''' Checks run in priority order: system engineers and admins can always edit,
    ''' DENY_MODIFY_END_OF_DAY blocks everyone else, and on a confirmed day
    ''' DENY_REVIEW_CONFIRMED_END_OF_DAY also blocks.
    ''' </summary>
    Private Function CanEditEndOfDay() As Boolean
        If IsSystemEngineerLoggedIn(_comodFiles.Access) Then Return True

        If _comodFiles.Access.IsAdmin() Then Return True

        ' Allowed is asked about a deny permission, so a true result means editing is refused.
        If _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_END_OF_DAY) Then
            Return False
        End If

        If DayIsConfirmed Then      ' And a  normal user
            If _comodFiles.Access.Allowed(enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) Then
                Return False
            Else
                Return True
            End If
        End If

        Return True
    End Function

    Private Function BuildPreviousDayShift(sCode As String) As Roster.Shift
        Dim dt As Date
        Dim indx As Integer
        Dim sh As Roster.Shift
        Dim tsShift As Timesheet.Shift
        Dim iLastSplit As Integer
        Dim s As Integer
        Dim sp As Roster.Split

        sh = New Roster.Shift

        ' On the first day of the period there is no earlier timesheet day, so the shift comes
        ' from PreviousDayRoster and is returned as stored.
        If miDayIndexBase14 = 0 Then
            indx = Global.Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(PreviousDayRoster, sCode)
            ' A staff member with no shift gets an empty new shift, never Nothing, so
            ' PrepareForUpdate always receives an object.
            If indx = -1 Then Return sh

            sh = PreviousDayRoster.Shifts(indx)
            Return sh
        End If

        dt = mtTimesheetStartDate.AddDays(miDayIndexBase14 - 1)

        indx = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dt), sCode)
        If indx = -1 Then Return sh

        tsShift = mTimesheetAPIv2_0.Days(dt).Shifts(indx)
        iLastSplit = tsShift.Splits.Count - 1
        ' Only start and end times are copied from the timesheet shift into roster splits; other
        ' split fields are left at their defaults.
        For s = 0 To iLastSplit
            sp = New Roster.Split
            sp.StartTime = tsShift.Splits(s).StartTime
            sp.EndTime = tsShift.Splits(s).EndTime
            sh.Splits.Add(sp)
        Next s
        tsShift = Nothing

        Return sh
    End Function

    Private Function BuildNextDayShift(sCode As String) As Roster.Shift
        Dim iShiftIndex As Integer
        Dim shRoster As Roster.Shift
        Dim nextSh As Timesheet.Shift
        Dim iLastSplit As Integer
        Dim NSpl As Integer
        Dim spRoster As Roster.Split
        Dim dtNext As Date

        shRoster = New Roster.Shift

        ' The last day index is 13 for a fortnightly timesheet and 6 otherwise. For example, index
        ' 6 in a weekly sheet falls through to NextDayRoster, and any earlier index reads the
        ' following timesheet day.
        If miDayIndexBase14 <> If(IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6) Then
            dtNext = mtTimesheetStartDate.AddDays(miDayIndexBase14 + 1)

            iShiftIndex = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dtNext), sCode)
            If iShiftIndex = -1 Then Return shRoster

            nextSh = mTimesheetAPIv2_0.Days(dtNext).Shifts(iShiftIndex)
            iLastSplit = nextSh.Splits.Count - 1
            ' As with the previous day, only split start and end times are carried into the new
            ' roster shift.
            For NSpl = 0 To iLastSplit
                spRoster = New Roster.Split
                spRoster.StartTime = nextSh.Splits(NSpl).StartTime
                spRoster.EndTime = nextSh.Splits(NSpl).EndTime
                shRoster.Splits.Add(spRoster)
            Next NSpl
            nextSh = Nothing

            Return shRoster
        End If

        iShiftIndex = Global.Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(NextDayRoster, sCode)
        ' Missing staff in the next-day roster yields the empty shift created above.
        If iShiftIndex = -1 Then Return shRoster

        shRoster = NextDayRoster.Shifts(iShiftIndex)
        Return shRoster
    End Function

    Private Sub OnCancelClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancelled is set before CloseForm, so the flag is already true when the form closes.
        Cancelled = True
        CloseForm(Me)
    End Sub

    Private Sub ResetScrollPosition()
        'Putting the scroll bar back at zero causes problems in that the daily note update is always for the staff at the
        'top of the screen.  That's not obvious to the user.  Also if the user opens a daily note could go up/down screens...
        'and get confusing.
        miTopVisibleLine = 0
        ' mbIgnoreScroll is raised only around this call, so code that checks it can tell this
        ' reset apart from a scroll made by the user.
        mbIgnoreScroll = True
        SetScrollValue(GetMainScrollBar(Me), 0)
        mbIgnoreScroll = False
    End Sub

End Class
End Namespace

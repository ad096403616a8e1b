' Checks the selected day's shifts against each pay group's minimum engagement minutes, and builds
' the sorted, filtered list of staff codes shown in the end-of-day roster strips.
' ShowMinEngageExceptions collects breaches and shows them in a dialog whose answer decides
' whether to continue. BuildStaffCodeList gathers codes from the day's shifts and the current
' staff, using IsStaffVisible and IsShiftException as filters, and then sorts them through a
' RosterBuildContext. UpdateSelectedStaffIndex stores the size of that list, and BindRosterStrip
' maps a visible strip row to a key and a shift. All of them pick the day from
' mtTimesheetStartDate plus miDayIndexBase14 and read shifts from mTimesheetAPIv2_0.
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0._Day
Imports WelroDex.AwardUtilsv2_0

Namespace WelroDex
Partial Public Class frmEndOfDay_API

    Inherits System.Windows.Forms.Form

#Region "Private Variables and Objects"

#End Region

#Region "Functions and Sub Procedures"
    ''' <summary>
    ''' Returns True when no shift breaches its minimum; otherwise it shows the breaches and returns
    ''' the dialog's retContinue. bInvokeCommand is only passed on to ShowFormForDate.
    ''' </summary>
    Private Function ShowMinEngageExceptions(ByVal bInvokeCommand As Boolean) As Boolean

        Dim breaches As List(Of frmEndOfDayMinEngage.Exception)

        Dim dt As Date
        Dim timesheet As ObsaTo.Core.Timesheet

        Dim shift As ObsaTo.Core.Timesheet.Shift

        Dim shifts As Integer

        Dim currentShift As ObsaTo.Core.Timesheet.Shift

        Dim staffCode As String

        Dim rostershift As ObsaTo.Core.Timesheet.Shift

        Dim HOShiftDetails As modAPIAwardDailyShiftv2_0.ShiftList

        Dim minsOnIssues As Integer
        Dim actualMinsWorked As Integer
        Dim breachException As frmEndOfDayMinEngage.Exception

        Dim shiftRole As Group

        Dim rolesToCountWorkedHoursFor As List(Of String)

        Dim r As Integer
        Dim c As Integer

        Dim prevTimesheetShiftIndex As Integer
        Dim prevShiftIndex As Integer
        Dim nextShiftIndex As Integer

        Dim dayIndex As Integer

        breaches = New List(Of frmEndOfDayMinEngage.Exception)

        ' The selected day is the timesheet start plus the zero-based day offset, so a Monday
        ' start with index 2 gives Wednesday.
        dt = mtTimesheetStartDate.AddDays(miDayIndexBase14)

        shift = Nothing

        timesheet = Nothing

        ' When business hours cross midnight and the first day is selected, the previous day
        ' belongs to the prior timesheet, so that timesheet is loaded here; in every other case
        ' timesheet stays Nothing.
        If _comodMain.BusinessHoursIncludeMidnight(_comodFiles.GarviDex) = True Then
            If miDayIndexBase14 = 0 Then
                timesheet = ShowFormForDate(Me, BaseDate, bInvokeCommand)
            End If
        End If

        shifts = mTimesheetAPIv2_0.Days(dt).Shifts.Count - 1

        For r = 0 To shifts

            currentShift = mTimesheetAPIv2_0.Days(dt).Shifts(r)

            staffCode = currentShift.StaffCode
            shiftRole = _comodMain.GetPayGroup(App.RosterHelpers.CurrentStaff, staffCode, _payGroup)

            ' Staff with no pay group for _payGroup are skipped entirely.
            If (shiftRole Is Nothing) = False Then

                ' Resetting here stops one staff member's previous-day shift from being reused for
                ' the next staff member.
                shift = Nothing

                ' Day 0 takes the previous-day shift from the prior timesheet's day before
                ' mtTimesheetStartDate; later days take it from this timesheet's day before dt.
                If miDayIndexBase14 = 0 Then

                    If (timesheet Is Nothing) = False Then
                        prevTimesheetShiftIndex = modAPIDay.IndexOfShift(timesheet.Days(mtTimesheetStartDate.AddDays(-1)), staffCode)

                        If prevTimesheetShiftIndex <> -1 Then
                            shift = timesheet.Days(mtTimesheetStartDate.AddDays(-1)).Shifts(prevTimesheetShiftIndex)
                        End If
                    End If

                Else

                    prevShiftIndex = modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dt.AddDays(-1)), staffCode)

                    If prevShiftIndex <> -1 Then
                        shift = mTimesheetAPIv2_0.Days(dt.AddDays(-1)).Shifts(prevShiftIndex)
                    End If

                End If

                rostershift = Nothing

                ' A next-day shift is only looked up before the last day, which is index 13 for a
                ' fortnightly timesheet and 6 otherwise. A weekly timesheet at index 6 therefore
                ' leaves rostershift as Nothing.
                If miDayIndexBase14 < If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6) Then

                    nextShiftIndex = modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dt.AddDays(1)), staffCode)

                    If nextShiftIndex <> -1 Then
                        rostershift = mTimesheetAPIv2_0.Days(dt.AddDays(1)).Shifts(nextShiftIndex)
                    End If

                End If

                ' The current shift's splits are combined with the previous and next days' splits,
                ' or Nothing where there is no such shift, using the business-hours span and the
                ' split break differential.
                HOShiftDetails = modAPIAwardDailyShiftv2_0.GetShiftDetailsFromSplitDetails(_comodFiles.GarviDex.BusinessHours.Span, GetSplitBreakDifferential(_comodFiles.GarviDex), dt, currentShift.Splits, If(shift Is Nothing, Nothing, shift.Splits), If(rostershift Is Nothing, Nothing, rostershift.Splits))

                rolesToCountWorkedHoursFor = _comodMain.GetRolesCountedInWorkedHours(_payGroup, False, True)

                For c = 0 To HOShiftDetails.Count - 1

                    ' Indexing an entry by the role list gives the minutes worked in the roles
                    ' counted as worked hours.
                    actualMinsWorked = HOShiftDetails(c)(rolesToCountWorkedHoursFor)

                    minsOnIssues = 0

                    ' With ShowAllShifts the public-holiday minimum is used, and -1 means there is
                    ' none. Otherwise the minimum comes from the Monday-based day index, and an
                    ' index of -1 leaves the minimum at 0, so no breach can be raised.
                    If ShowAllShifts = True Then

                        If shiftRole.MinEngage.MinsOnPH <> -1 Then
                            minsOnIssues = shiftRole.MinEngage.MinsOnPH
                        End If

                    Else

                        dayIndex = _comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, _currentDayIndex)

                        If dayIndex <> -1 Then
                            minsOnIssues = shiftRole.MinEngage.MinsOnDay(dayIndex)
                        End If

                    End If

                    ' A breach needs some work but less than the minimum, so zero minutes never
                    ' counts. A minimum of 180 against 120 worked gives MinEngage 3 and ActEngage
                    ' 2. Exit For records at most one breach per staff shift.
                    If actualMinsWorked > 0 AndAlso actualMinsWorked < minsOnIssues Then

                        breachException = New frmEndOfDayMinEngage.Exception

                        breachException.Name = _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, staffCode, False, False, "", False)

                        ' The / operator divides as floating point, so 90 minutes becomes 1.5
                        ' hours.
                        breachException.MinEngage = minsOnIssues / 60
                        breachException.ActEngage = actualMinsWorked / 60

                        breaches.Add(breachException)

                        Exit For

                    End If

                Next

            End If

            currentShift = Nothing

        Next

        If breaches.Count > 0 Then

            Using fMinEngage As New frmEndOfDayMinEngage(breaches)

                fMinEngage.ShowDialog(Me)

                ' retContinue is read before the Using block disposes the dialog.
                Return fMinEngage.retContinue

            End Using

        End If

        Return True
    End Function

#End Region

    Private Sub UpdateSelectedStaffIndex()

        ' The whole list is rebuilt just to count it.
        _visibleLineCount = BuildStaffCodeList().Count

    End Sub
    ''' <summary>
    ''' Strip row i shows list position miTopVisibleLine + i; with a top line of 5, row 2 shows the
    ''' key at index 7. msKey stays unchanged when that position is past the end of the list or no
    ''' timesheet is loaded. When the staff member has no shift that day, ShiftRef is Nothing and
    ''' Tag is -1.
    ''' </summary>
    Private Sub BindRosterStrip(ByVal i As Integer, ByRef msKey As String, ByVal colKeysAvailable As List(Of String))

        Dim dtDay As Date

        Dim iShiftNo As Integer

        Dim iShift As Integer

        ' CALCULATE TIMESHEET DATE
        If (mTimesheetAPIv2_0 Is Nothing) = False Then
            For iShiftNo = 0 To colKeysAvailable.Count - 1
                If (miTopVisibleLine + i) = iShiftNo Then
                    msKey = colKeysAvailable.Item(iShiftNo)
                    dtDay = mtTimesheetStartDate.AddDays(miDayIndexBase14)
                    iShift = modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dtDay), colKeysAvailable.Item(iShiftNo))
                    _rosterStrips(i).ShiftRef = If(iShift = -1, Nothing, mTimesheetAPIv2_0.Days(dtDay).Shifts(iShift))
                    _rosterStrips(i).Tag = iShift
                    Exit Sub
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' The list is built in three passes, and Contains checks keep each code to one entry. The
    ''' first pass takes staff whose shift IsShiftException accepts. The second takes staff with a
    ''' shift who are in the current staff list and are visible. The third takes visible,
    ''' non-terminated current staff. ShiftsByKey keeps each code's first shift, or a blank shift,
    ''' for use by the comparer.
    ''' </summary>
    Private Function BuildStaffCodeList() As List(Of String)
        Dim context As RosterBuildContext

        context = New RosterBuildContext(Nothing)

        context.Owner = Me

        Dim dtDay As Date


        dtDay = mtTimesheetStartDate.AddDays(miDayIndexBase14)

        Dim colKeys As List(Of String)

        colKeys = New List(Of String)

        context.ShiftsByKey = New SortedList(Of String, ObsaTo.Core.Timesheet.Shift)

        If (mTimesheetAPIv2_0 Is Nothing) = False Then

            For i As Integer = 0 To mTimesheetAPIv2_0.Days(dtDay).Shifts.Count - 1

                With mTimesheetAPIv2_0.Days(dtDay)
                    ' The empty branch skips codes already listed, but their shift can still reach
                    ' ShiftsByKey below.
                    If colKeys.Contains(.Shifts(i).StaffCode) Then
                    ElseIf IsShiftException(.Shifts(i), .Shifts(i).StaffCode) Then

                        ' The name filter is a case-insensitive substring match on the formatted
                        ' name, and an empty filter admits everyone.
                        If Me.StaffNameFilter = "" OrElse _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, .Shifts(i).StaffCode, False, False, "", False).ToUpper.IndexOf(Me.StaffNameFilter.ToUpper) <> -1 Then
                            colKeys.Add(.Shifts(i).StaffCode)
                        End If

                    End If

                    If context.ShiftsByKey.ContainsKey(.Shifts(i).StaffCode) = False Then
                        context.ShiftsByKey.Add(.Shifts(i).StaffCode, .Shifts(i))

                    End If
                End With
            Next
        End If

        ' An upper bound of -1 makes the loop run zero times when no timesheet is loaded.
        For i = 0 To If(mTimesheetAPIv2_0 Is Nothing, -1, mTimesheetAPIv2_0.Days(dtDay).Shifts.Count - 1)

            Dim x As Integer
            '----------------

            x = App.RosterHelpers.CurrentStaff.IndexOf(mTimesheetAPIv2_0.Days(dtDay).Shifts(i).StaffCode, True)

            ' Codes on the day's shifts that are not in the current staff list are skipped.
            If x = -1 Then
                Continue For
            End If

            If colKeys.Contains(App.RosterHelpers.CurrentStaff(x).Code) Then
                Continue For
            End If

            If IsStaffVisible(App.RosterHelpers.CurrentStaff(x)) = False Then
                Continue For
            End If
            '----------------
            If Me.StaffNameFilter = "" Then
            ElseIf _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, App.RosterHelpers.CurrentStaff.Item(x).Code, False, False, "", False).ToUpper.IndexOf(Me.StaffNameFilter.ToUpper) = -1 Then
                Continue For
            End If
            '----------------
            colKeys.Add(App.RosterHelpers.CurrentStaff.Item(x).Code)

        Next

        For iX = 0 To App.RosterHelpers.CurrentStaff.Count - 1
            If App.RosterHelpers.CurrentStaff.Item(iX).IsTerminated = False Then
                If IsStaffVisible(App.RosterHelpers.CurrentStaff.Item(iX)) = False Then
                    Continue For
                End If
                If colKeys.Contains(App.RosterHelpers.CurrentStaff.Item(iX).Code) = False Then
                    If Me.StaffNameFilter = "" OrElse _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, App.RosterHelpers.CurrentStaff.Item(iX).Code, False, False, "", False).ToUpper().IndexOf(Me.StaffNameFilter.ToUpper()) <> -1 Then
                        colKeys.Add(App.RosterHelpers.CurrentStaff.Item(iX).Code)
                    End If

                    ' A blank shift with an empty split list is added even when the name filter
                    ' left the code out of colKeys.
                    If context.ShiftsByKey.ContainsKey(App.RosterHelpers.CurrentStaff.Item(iX).Code) = False Then
                        Dim s As New ObsaTo.Core.Timesheet.Shift
                        s.StaffCode = App.RosterHelpers.CurrentStaff.Item(iX).Code
                        s.Splits = New ObsaTo.Core.APIIDList(Of ObsaTo.Core.Timesheet.Split)
                        context.ShiftsByKey.Add(App.RosterHelpers.CurrentStaff.Item(iX).Code, s)
                    End If
                End If
            End If
        Next

        context.NameFormat = Cloud.Session.modSession.Username

        context.IncludeRosterCode = _comodMain.UsingXero(False)

        context.IncludeDepartment = False

        Dim gslis = _comodFiles.StaffAPI

        context.StaffItemsByKey = New SortedList(Of String, ObsaTo.Core.StaffListItem)

        ' SortedList.Add throws if StaffAPI holds a duplicate code. Timesheet staff then only fill
        ' in codes that are still missing.
        For i = 0 To _comodFiles.StaffAPI.Items.Count - 1

            context.StaffItemsByKey.Add(_comodFiles.StaffAPI.Items(i).Code, _comodFiles.StaffAPI.Items(i))
        Next

        For iX = 0 To If(mTimesheetAPIv2_0 Is Nothing, -1, mTimesheetAPIv2_0.Staff.Count - 1)
            Dim sCode As String

            sCode = mTimesheetAPIv2_0.Staff(iX).Code

            If context.StaffItemsByKey.ContainsKey(sCode) Then
            Else
                context.StaffItemsByKey.Add(sCode, mTimesheetAPIv2_0.Staff(iX))
            End If
        Next iX

        context.StaffCodes = New List(Of String)

        ' When there is no roster, StaffCodes stays empty, and roster-name ordering is switched to
        ' plain ROSTER order on the form's TimeSortOrder itself.
        If (_roster Is Nothing) = False Then
            context.StaffCodes = _roster.StaffCodeOrder
        End If

        If TimeSortOrder = modEnums.enmTimeSort.ROSTER_STAFF_NAME_ORDER AndAlso context.StaffCodes.Count = 0 Then
            TimeSortOrder = modEnums.enmTimeSort.ROSTER
        End If

        context.IncludeRole = True

        ' Role takes part in the comparison unless departments exist and end-of-day is not sorted
        ' by name.
        If _comodFiles.GarviDex.Departments.Count > 0 AndAlso Not _comodFiles.GarviDex.SortEndOfDayByName Then
            context.IncludeRole = False
        End If

        ' CompareEntries reads the context, so every context field has to be set before this sort.
        colKeys.Sort(AddressOf context.CompareEntries)

        Return colKeys


    End Function

    ''' <summary>
    ''' With a timesheet loaded, the result is IsShiftException on the staff member's shift for the
    ''' day, or on Nothing if there is none. Without a timesheet, staff are visible only when Show
    ''' All Staff is checked and they were not terminated before the start date. They must also be
    ''' in msDepartmentFilter when department mode is on.
    ''' </summary>
    Private Function IsStaffVisible(ByVal staffEntry As clStaff.Entry) As Boolean
        Dim dtDay As Date
        Dim day As ObsaTo.Core.Timesheet.Day
        Dim iShift As Integer

        If (mTimesheetAPIv2_0 Is Nothing) = False Then

            dtDay = mtTimesheetStartDate.AddDays(miDayIndexBase14)

            iShift = modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dtDay), staffEntry.Code)

            If iShift <> -1 Then
                day = mTimesheetAPIv2_0.Days(dtDay)
                Return IsShiftException(day.Shifts(iShift), day.Shifts(iShift).StaffCode)
            End If

            Return IsShiftException(Nothing, staffEntry.Code)

        End If

        If GetShowAllStaffRadio(Me).Checked Then
            If Not staffEntry.WasTerminatedBefore(mtTimesheetStartDate) Then
                If Not _comodFiles.GarviDex.EndOfDayByDepartment Then
                    Return True
                End If
                If _comodMain.InDepartment(staffEntry.Code, msDepartmentFilter) Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function

End Class
End Namespace

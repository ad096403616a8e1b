' Supports the end-of-day screen for one day of a weekly or fortnightly timesheet, the day being
' mtTimesheetStartDate plus miDayIndexBase14. BuildStaffList decides which staff appear and in
' what order, RefreshStaffCount turns that list into VisibleLineCount, and BindRosterStrip maps
' each visible strip to a staff code and that person's shift by offsetting with miTopVisibleLine.
' IsStaffRostered, called by BuildStaffList, combines the show-all radio, the department filter
' and ShouldPayShift. RunEndOfDayCheck scans the day's shifts for worked time below the pay
' group's minimum engagement and lets a dialog decide whether to continue. All of them read the
' shared timesheet in mTimesheetAPIv2_0; RunEndOfDayCheck reads it without a Nothing check.
Imports WelroDex.Cloud.Session
Imports WelroDex.AwardUtilsv2_0.modAPIAwardDailyShiftv2_0
Imports WelroDex.TimesheetUtilsv2_0._Day

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits Form

#Region "Form Variables"

#End Region

    ''' <summary>
    ''' Returns True at once when no shift falls short; otherwise it shows frmEndOfDayMinEngage with
    ''' the collected exceptions and returns that dialog's retContinue after the user closes it, the
    ''' Using block disposing the dialog afterwards.
    ''' </summary>
    Private Function RunEndOfDayCheck(ByVal pblnForPay As Boolean) As Boolean
        Dim CurDayList As New List(Of frmEndOfDayMinEngage.Exception)
        Dim dtCurDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
        Dim guiPrevDayCurShift As ObsaTo.Core.Timesheet.Shift = Nothing
        Dim tPrevTimesheet As ObsaTo.Core.Timesheet = Nothing
        Dim sStaffCode As String
        Dim iMinEngage As Integer
        Dim guiCurShift As ObsaTo.Core.Timesheet.Shift
        Dim guiNextDayCurShift As ObsaTo.Core.Timesheet.Shift
        Dim miDay As Integer
        Dim iPrevDayShift As Integer
        Dim iNextDayShift As Integer

        Dim tWkDayList As WelroDex.AwardUtilsv2_0.modAPIAwardDailyShiftv2_0.ShiftList
        Dim iMaxDayHTimes As Integer
        Dim lstRolesCounted As List(Of String)
        Dim ThisOne As ObsaTo.Core.Group
        Dim miActEngage As Integer

        ' On day 0 the previous day lies outside mTimesheetAPIv2_0, so the earlier timesheet is
        ' fetched once here, only when business hours include midnight, to supply the prior
        ' night's shift below.
        If _comodMain.BusinessHoursIncludeMidnight(_comodFiles.GarviDex) AndAlso miDayIndexBase14 = 0 Then
            tPrevTimesheet = Global.App.RosterHelpers.GetTimesheetForDate(Me, BaseDate, pblnForPay)
        End If

        ' Each shift on the current day is checked; staff whose pay group cannot be found are
        ' skipped.
        For j = 0 To mTimesheetAPIv2_0.Days(dtCurDate).Shifts.Count - 1
            guiCurShift = mTimesheetAPIv2_0.Days(dtCurDate).Shifts(j)
            sStaffCode = guiCurShift.StaffCode

            ThisOne = _comodMain.GetPayGroup(Global.App.RosterHelpers.CurrentStaff, sStaffCode, _payGroup)

            If ThisOne Is Nothing Then Continue For

            guiPrevDayCurShift = Nothing

            ' The previous day's shift for the same staff comes from this timesheet from day 1
            ' onward, or from the earlier timesheet's day before the start date on day 0; it stays
            ' Nothing when there is no such shift or no earlier timesheet was loaded.
            If miDayIndexBase14 <> 0 Then
                iPrevDayShift = modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dtCurDate.AddDays(-1)), sStaffCode)
                If iPrevDayShift <> -1 Then
                    guiPrevDayCurShift = mTimesheetAPIv2_0.Days(dtCurDate.AddDays(-1)).Shifts(iPrevDayShift)
                End If
            ElseIf tPrevTimesheet IsNot Nothing Then
                iPrevDayShift = modAPIDay.IndexOfShift(tPrevTimesheet.Days(mtTimesheetStartDate.AddDays(-1)), sStaffCode)
                If iPrevDayShift <> -1 Then
                    guiPrevDayCurShift = tPrevTimesheet.Days(mtTimesheetStartDate.AddDays(-1)).Shifts(iPrevDayShift)
                End If
            End If

            guiNextDayCurShift = Nothing

            ' The next day is looked up only before the last day, index 13 for a fortnightly
            ' timesheet and 6 for a weekly one, so day 6 of a weekly sheet gets no next-day shift.
            If miDayIndexBase14 < If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6) Then
                iNextDayShift = modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dtCurDate.AddDays(1)), sStaffCode)
                If iNextDayShift <> -1 Then
                    guiNextDayCurShift = mTimesheetAPIv2_0.Days(dtCurDate.AddDays(1)).Shifts(iNextDayShift)
                End If
            End If

            ' The current shift's splits become a list of worked periods, with the neighbouring
            ' days' splits (or Nothing) passed alongside, using the business-hours span and the
            ' split-break differential.
            tWkDayList = AwardUtilsv2_0.modAPIAwardDailyShiftv2_0.GetShiftDetailsFromSplitDetails(_comodFiles.GarviDex.BusinessHours.Span, GetSplitBreakDifferential(_comodFiles.GarviDex), dtCurDate,
                                                         guiCurShift.Splits,
                                                         If(guiPrevDayCurShift Is Nothing, Nothing, guiPrevDayCurShift.Splits),
                                                         If(guiNextDayCurShift Is Nothing, Nothing, guiNextDayCurShift.Splits))

            lstRolesCounted = GetRolesCountedInWorkedHours(_payGroup, False, True)

            iMaxDayHTimes = tWkDayList.Count - 1
            ' Each worked period's minutes for the counted roles are compared with the minimum; a
            ' period with zero minutes is never flagged.
            For counter = 0 To iMaxDayHTimes
                miActEngage = tWkDayList(counter)(lstRolesCounted)

                iMinEngage = 0
                ' On a public holiday MinsOnPH applies unless it is -1, which leaves the minimum
                ' at 0 so nothing can fall short; otherwise the weekday is made Monday-based from
                ' _dayOffset and MinsOnDay is used, with -1 meaning no minimum.
                If _includePublicHolidays Then
                    If ThisOne.MinEngage.MinsOnPH <> -1 Then
                        iMinEngage = ThisOne.MinEngage.MinsOnPH
                    End If
                Else
                    miDay = _comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, _dayOffset)
                    If miDay <> -1 Then
                        iMinEngage = ThisOne.MinEngage.MinsOnDay(miDay)
                    End If
                End If

                ' Example: a minimum of 180 and 120 actual minutes gives an exception showing 3.0
                ' and 2.0 hours. Exit For stops at the first short period, so each shift adds at
                ' most one exception.
                If miActEngage > 0 Then
                    If miActEngage >= iMinEngage Then Continue For

                    Dim gbEx As New frmEndOfDayMinEngage.Exception

                    gbEx.Name = StaffName(Global.App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, sStaffCode, False, False, "", False)
                    gbEx.MinEngage = CSng(iMinEngage / 60)
                    gbEx.ActEngage = CSng(miActEngage / 60)
                    CurDayList.Add(gbEx)
                    Exit For
                End If
            Next
        Next

        If CurDayList.Count > 0 Then
            Using f As New frmEndOfDayMinEngage(CurDayList)
                f.ShowDialog(Me)
                RunEndOfDayCheck = f.retContinue
            End Using
        Else
            RunEndOfDayCheck = True
        End If
    End Function

    ''' <summary>
    ''' Finds the staff code for strip iStripInd at list position miTopVisibleLine + iStripInd and
    ''' points the strip at that staff member's shift on the current day. When the position is past
    ''' the end of sStaffCodes, neither the strip nor psStaffAtLoc changes.
    ''' </summary>
    Private Sub BindRosterStrip(ByVal iStripInd As Integer,
                                ByRef psStaffAtLoc As String,
                                sStaffCodes As List(Of String))
        If mTimesheetAPIv2_0 Is Nothing Then Exit Sub

        For iStaffCodeInd = 0 To sStaffCodes.Count - 1
            If miTopVisibleLine + iStripInd <> iStaffCodeInd Then Continue For

            psStaffAtLoc = sStaffCodes(iStaffCodeInd)

            Dim dtCurDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
            Dim iIndexOfShift As Integer = modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dtCurDate), sStaffCodes(iStaffCodeInd))

            ' Tag holds the shift index, -1 when the staff has no shift that day and ShiftRef is
            ' Nothing.
            _rosterStrips(iStripInd).ShiftRef = If(iIndexOfShift = -1, Nothing, mTimesheetAPIv2_0.Days(dtCurDate).Shifts(iIndexOfShift))
            _rosterStrips(iStripInd).Tag = iIndexOfShift

            Exit For
        Next
    End Sub

    ''' <summary>
    ''' The full list is rebuilt just to count it, so the count follows the current name filter,
    ''' radio and department state.
    ''' </summary>
    Private Sub RefreshStaffCount()
        VisibleLineCount = BuildStaffList().Count
    End Sub

    ''' <summary>
    ''' Builds the current day's staff codes in three passes, each skipping codes already added so
    ''' none appears twice: staff whose shift ShouldPayShift accepts, then staff on the day's shifts
    ''' found in CurrentStaff who pass IsStaffRostered, then every non-terminated staff member who
    ''' passes IsStaffRostered. In each pass a non-empty StaffNameFilter keeps only staff whose
    ''' displayed name contains it, ignoring case.
    ''' </summary>
    Private Function BuildStaffList() As List(Of String)
        Dim dtDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
        ' lstStr maps each staff code to a shift for the sort comparison and is filled whatever
        ' the filters decide.
        Dim lstStr As New SortedList(Of String, ObsaTo.Core.Timesheet.Shift)

        Dim liAllStaffOnRoster As New List(Of String)

        If mTimesheetAPIv2_0 IsNot Nothing Then
            For preshiftnum As Integer = 0 To mTimesheetAPIv2_0.Days(dtDate).Shifts.Count - 1

                If liAllStaffOnRoster.Contains(mTimesheetAPIv2_0.Days(dtDate).Shifts(preshiftnum).StaffCode) = False AndAlso
                    ShouldPayShift(mTimesheetAPIv2_0.Days(dtDate).Shifts(preshiftnum),
                                   mTimesheetAPIv2_0.Days(dtDate).Shifts(preshiftnum).StaffCode) Then

                    If StaffNameFilter <> "" Then
                        If StaffName(Global.App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast,
                                     mTimesheetAPIv2_0.Days(dtDate).Shifts(preshiftnum).StaffCode, False, False, "", False).ToUpper.IndexOf(StaffNameFilter.ToUpper) <> -1 Then
                            liAllStaffOnRoster.Add(mTimesheetAPIv2_0.Days(dtDate).Shifts(preshiftnum).StaffCode)
                        End If
                    Else
                        liAllStaffOnRoster.Add(mTimesheetAPIv2_0.Days(dtDate).Shifts(preshiftnum).StaffCode)
                    End If
                End If

                ' The first shift found for a staff code is the one kept.
                If lstStr.ContainsKey(mTimesheetAPIv2_0.Days(dtDate).Shifts(preshiftnum).StaffCode) = False Then
                    lstStr.Add(mTimesheetAPIv2_0.Days(dtDate).Shifts(preshiftnum).StaffCode, mTimesheetAPIv2_0.Days(dtDate).Shifts(preshiftnum))
                End If
            Next
        End If

        For iStaffInd As Integer = 0 To If(mTimesheetAPIv2_0 Is Nothing, -1, mTimesheetAPIv2_0.Days(dtDate).Shifts.Count - 1)
            Dim iStaffAll_ind As Integer = Global.App.RosterHelpers.CurrentStaff.IndexOf(mTimesheetAPIv2_0.Days(dtDate).Shifts(iStaffInd).StaffCode, True)

            If iStaffAll_ind <> -1 AndAlso
                liAllStaffOnRoster.Contains(Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code) = False AndAlso
                IsStaffRostered(Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind)) Then
                If StaffNameFilter <> "" Then
                    If StaffName(Global.App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast,
                                 Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code, False, False, "", False).ToUpper.IndexOf(StaffNameFilter.ToUpper) <> -1 Then
                        liAllStaffOnRoster.Add(Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code)
                    Else
                        Continue For
                    End If
                Else
                    liAllStaffOnRoster.Add(Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code)
                End If
            End If
        Next

        For iStaffAll_ind As Integer = 0 To Global.App.RosterHelpers.CurrentStaff.Count - 1
            If Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).IsTerminated = False AndAlso
                IsStaffRostered(Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind)) Then
                If liAllStaffOnRoster.Contains(Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code) = False Then
                    If StaffNameFilter <> "" Then
                        If StaffName(Global.App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast,
                                     Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code, False, False, "", False).ToUpper.IndexOf(StaffNameFilter.ToUpper) <> -1 Then
                            liAllStaffOnRoster.Add(Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code)
                        End If
                    Else
                        liAllStaffOnRoster.Add(Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code)
                    End If

                    ' Staff with no shift that day get a placeholder shift with an empty split
                    ' list, so every code that reaches the sort has an entry in lstStr.
                    If lstStr.ContainsKey(Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code) = False Then
                        Dim tsShift As New ObsaTo.Core.Timesheet.Shift

                        tsShift.StaffCode = Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code
                        tsShift.Splits = New ObsaTo.Core.APIIDList(Of ObsaTo.Core.Timesheet.Split)

                        lstStr.Add(Global.App.RosterHelpers.CurrentStaff(iStaffAll_ind).Code, tsShift)
                    End If
                End If
            End If
        Next

        Dim sUserName As String = modSession.Username
        Dim blnUsingXero As Boolean = UsingXero(False)
        Dim blnShowAll As Boolean = False
        Dim staffApi = _comodFiles.StaffAPI

        ' The function result refers to the same list that Sort reorders below, so callers receive
        ' the sorted order.
        BuildStaffList = liAllStaffOnRoster

        Dim lstStaffNames As New List(Of String)
        If _roster IsNot Nothing Then
            lstStaffNames = _roster.StaffCodeOrder
        End If
        ' Falls back to roster order when name order is requested but the roster gives no staff
        ' order; the change stays in _sortOrder for later calls.
        If _sortOrder = modEnums.enmTimeSort.ROSTER_STAFF_NAME_ORDER AndAlso lstStaffNames.Count = 0 Then _sortOrder = modEnums.enmTimeSort.ROSTER

        Dim blnStaffHaveToken As Boolean = True
        ' This flag reaches the comparer as IsExpanded and is cleared only when departments exist
        ' and end-of-day is not sorted by name.
        If _comodFiles.GarviDex.Departments.Count > 0 AndAlso _comodFiles.GarviDex.SortEndOfDayByName = False Then
            blnStaffHaveToken = False
        End If

        ' The staff codes are ordered by the comparison that FormStateCopy holds for these shifts.
        Dim sortState As New FormStateCopy With {.Shifts = lstStr, .LocationCode = sUserName, .Staff = staffApi, .IsLocked = blnUsingXero, .IsVisible = blnShowAll, .Names = lstStaffNames, .IsExpanded = blnStaffHaveToken, .Form = Me}
        BuildStaffList.Sort(AddressOf sortState.CompareShifts)
    End Function

    ''' <summary>
    ''' Returns the index of the first split whose Role is non-empty, or -1 when none has one,
    ''' including a shift with no splits.
    ''' </summary>
    Private Function FirstUnroledSplitIndex(ByVal giCurShift As ObsaTo.Core.Timesheet.Shift) As Integer
        Dim ThisInd As Integer = -1

        For i As Integer = 0 To giCurShift.Splits.Count - 1
            If giCurShift.Splits(i).Role <> "" Then
                Return i
            End If
        Next

        Return ThisInd
    End Function

    ''' <summary>
    ''' With the show-all radio checked, staff not terminated before the timesheet start count as
    ''' rostered outright, unless end-of-day is filtered by department and they are outside
    ''' msDepartmentFilter; those fall through to the shift test.
    ''' </summary>
    Private Function IsStaffRostered(ByVal staffEntry As clStaff.Entry) As Boolean
        If IsRadioChecked(GetShowAllStaffRadio(Me)) AndAlso Not staffEntry.WasTerminatedBefore(mtTimesheetStartDate) Then
            If Not _comodFiles.GarviDex.EndOfDayByDepartment Then Return True
            If _comodMain.InDepartment(staffEntry.Code, msDepartmentFilter) Then Return True
        End If

        ' Otherwise the answer is ShouldPayShift on the staff member's shift for the current day,
        ' or on Nothing when they have none.
        If mTimesheetAPIv2_0 Is Nothing Then Return False

        Dim dtCurDate As Date = mtTimesheetStartDate.AddDays(miDayIndexBase14)
        Dim iIndexOfShift As Integer = modAPIDay.IndexOfShift(mTimesheetAPIv2_0.Days(dtCurDate), staffEntry.Code)

        If iIndexOfShift <> -1 Then
            Dim tDay As ObsaTo.Core.Timesheet.Day = mTimesheetAPIv2_0.Days(dtCurDate)
            Return ShouldPayShift(tDay.Shifts(iIndexOfShift), tDay.Shifts(iIndexOfShift).StaffCode)
        End If

        Return ShouldPayShift(Nothing, staffEntry.Code)
    End Function
End Class
End Namespace

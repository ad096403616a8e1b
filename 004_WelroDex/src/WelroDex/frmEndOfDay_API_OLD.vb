' Builds a costing copy of the working timesheet for the end-of-day form and runs award
' interpretation on it. It also refreshes the day's hours and cost labels, and handles the
' clock-flip option and mouse-wheel scrolling of the timesheet. AllocatePaidShifts fills
' _costingTimesheet with department-filtered shifts, then gives the interpreter a roster that
' CloneThisRoster rebuilds from that costing timesheet, so the costing timesheet must be filled
' first. RefreshDailyTotals takes the day at miDayIndexBase14, with cost from the costing copy and
' hours from mTimesheetAPIv2_0. The period is 7 or 14 days, as FortnightlyTimesheetFromDates
' decides.
Option Strict Off
Option Explicit On

#Region "Imports"
Imports ObsaTo
#End Region

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

#Region "Classwide Declarations"

    'Classwide Variables For The Timesheet

    'Classwide storage for the "Written In" and "Written Out" View Strips
    'Classwide storage for the start and end days of the Timesheet under construction
    'Department Filter

    Private mbFlipClockTimes As Boolean

    ''' <summary>
    ''' Pushes the flip setting down to each clock strip, so strips always match the stored flag
    ''' after a set.
    ''' </summary>
    Protected Overridable Property FlipClockTimes() As Boolean
        Get
            FlipClockTimes = Me.mbFlipClockTimes
        End Get

        Set(ByVal Value As Boolean)
            Dim V As Integer
            ' The flag is stored before the Nothing check, so a value set before the strips exist
            ' is still returned by the getter.
            Me.mbFlipClockTimes = Value
            'SET THE FLIPPED PROPERTY OF EVERY CONTROL IN THE TIMESHEET TO SHOW A TIMESTRIP ONLY
            If Me.ClockStrips Is Nothing Then Exit Property

            ' Both loops run over _rosterStrips.Count but write into ClockStrips by the same
            ' index, so the two collections are expected to line up.
            If Me.mbFlipClockTimes Then
                For V = 0 To Me._rosterStrips.Count - 1
                    With Me.ClockStrips(V)
                        .ClockTimeDisplay = RosterStripAPIv2_0.enmClockTimeDisplay.FLIPPED
                    End With
                Next V
            Else
                For V = 0 To Me._rosterStrips.Count - 1
                    With Me.ClockStrips(V)
                        .ClockTimeDisplay = RosterStripAPIv2_0.enmClockTimeDisplay.NORMAL
                    End With
                Next V
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Rebuilds _costingTimesheet from the working timesheet and asks the award interpreter to
    ''' allocate paid shifts to pay minutes for the period.
    ''' </summary>
    Private Sub AllocatePaidShifts()

        Dim iDayC As Integer
        Dim tDate As Date
        Dim ShiftC, iLastDay As Integer
        Dim DayC As ObsaTo.Core.Timesheet.Day
        Dim x As Integer
        Dim ix As Integer
        Dim customAward As ObsaTo.Core.CustomisedAward
        Dim api_ROSTER_clone As ObsaTo.Core.Roster
        Dim intecokS1 As WelroDex.AwardUtilsv2_0.modAPIAwardv2_0.Interpreter

        ' Costing runs only when cost-per-shift is ticked or overtime indication is on; with both
        ' off nothing is rebuilt.
        If Not chkCostPerShift.Checked Then
            If Not _comodFiles.Colours.IndicateOT Then Return
        End If

        ' A fresh DayList drops any shifts left from an earlier run, so repeated calls do not
        ' double shifts.
        _costingTimesheet.Days = New Core.Timesheet.DayList

        ' Public holiday parts are copied for all 14 days, even when the period is weekly.
        For iDayC = 0 To 13
            tDate = mtTimesheetStartDate.AddDays(iDayC)
            _costingTimesheet.Days(tDate).PHParts = _comodMain.Clone(Of List(Of Core.Timesheet.PHPart))(Me.mTimesheetAPIv2_0.Days(tDate).PHParts)
        Next iDayC

        ' Fortnightly periods give 13, covering offsets 0 to 13; weekly periods give 6, covering
        ' offsets 0 to 6.
        iLastDay = CInt(IIf(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.mtTimesheetStartDate, Me.mtTimesheetEndDate), 13, 6))

        For ShiftC = 0 To iLastDay
            DayC = Me.mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(ShiftC))

            For ix = 0 To DayC.Shifts.Count - 1
                Dim oStaff As New clStaff.Entry

                x = App.RosterHelpers.CurrentStaff.IndexOf(DayC.Shifts(ix).StaffCode, True)
                If x <> -1 Then
                    oStaff = App.RosterHelpers.CurrentStaff(x)
                End If

                ' Only shifts whose staff pass InDepartment for msDepartmentFilter reach the
                ' costing timesheet, each passed through _comodMain.Clone.
                If _comodMain.InDepartment(DayC.Shifts(ix).StaffCode, msDepartmentFilter) Then
                    _costingTimesheet.Days(mtTimesheetStartDate.AddDays(ShiftC)).Shifts.Add(
                        _comodMain.Clone(Of Core.Timesheet.Shift)(DayC.Shifts(ix)))
                End If
            Next

            DayC = Nothing
        Next

        ' Optional allowances come from the user settings only while the timesheet is unsubmitted.
        If _comodFiles.GarviDex.Custom.UsesOptAllow Then
            If Not mTimesheetAPIv2_0.IsSubmitted Then
                _costingTimesheet.OptAllow = AllowanceHelpers.AllowanceUtils.CloneToDictionary(_comodFiles.UserSettings.OptAllow)
            End If
        End If

        intecokS1 = New WelroDex.AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(Me._costingTimesheet)

        ' The FASTER flag picks which clone routine copies the roster.
        If ObsaTo.Core.FASTER Then
            api_ROSTER_clone = ObsaTo.Core.APIClone(Of ObsaTo.Core.Roster)(Me._roster)
        Else
            api_ROSTER_clone = _comodMain.Clone(Of ObsaTo.Core.Roster)(Me._roster)
        End If

        customAward = UseCustomisedAward(mTimesheetAPIv2_0, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' A submitted timesheet is costed against its own Staff list; otherwise
        ' _comodFiles.StaffAPI is used. The last three flags also differ between the branches.
        If mTimesheetAPIv2_0.IsSubmitted Then
            intecokS1.AllocateAllPaidShiftsToPayMinutes(
                Me,
                Cloud.Session.modSession.Username,
                mTimesheetAPIv2_0.Staff,
                Me.mtTimesheetStartDate,
                chkCostPerShift.Checked,
                Me._workingTimesheet,
                CloneThisRoster(api_ROSTER_clone, ""),
                Me._awardBase,
                True,
                Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.mtTimesheetStartDate, Me.mtTimesheetEndDate),
                customAward,
                False,
                True,
                False)
        Else
            intecokS1.AllocateAllPaidShiftsToPayMinutes(
                Me,
                Cloud.Session.modSession.Username,
                _comodFiles.StaffAPI,
                Me.mtTimesheetStartDate,
                chkCostPerShift.Checked,
                Me._workingTimesheet,
                CloneThisRoster(api_ROSTER_clone, ""),
                Me._awardBase,
                True,
                Not _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.mtTimesheetStartDate, Me.mtTimesheetEndDate),
                customAward,
                False,
                False,
                True)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the roster's shifts for confirmed days from the costing timesheet's merged splits.
    ''' It also records each day's confirmation on the costing timesheet, and returns the roster.
    ''' </summary>
    Private Function CloneThisRoster(ByVal roster As ObsaTo.Core.Roster, Optional ByVal sStaffCode As String = "") As ObsaTo.Core.Roster

        Dim DAYC As Integer
        Dim iLastDay As Integer
        Dim tDate As Date
        Dim ShiftC As Integer
        Dim api_TimesheetShift As ObsaTo.Core.Timesheet.Shift
        Dim api_RosterShift As ObsaTo.Core.Roster.Shift
        Dim api_allDaySplits As List(Of ObsaTo.Core.Timesheet.Split)
        Dim daySplitIdx As Integer
        Dim api_SplitShift As ObsaTo.Core.Timesheet.Split
        Dim objRoster_Split As ObsaTo.Core.Roster.Split

        Dim api_ROSTER_clone As ObsaTo.Core.Roster
        api_ROSTER_clone = roster

        iLastDay = If(_comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.mtTimesheetStartDate, Me.mtTimesheetEndDate), 13, 6)

        For DAYC = 0 To iLastDay
            tDate = mtTimesheetStartDate.AddDays(DAYC)
            ' Confirmation comes from DayIsConfirmed by day offset, so it is refreshed on every
            ' call.
            _costingTimesheet.Days(tDate).IsConfirmed = DayIsConfirmed(DAYC)

            If _costingTimesheet.Days(tDate).IsConfirmed Then
                ' Only confirmed days have their roster shifts replaced; unconfirmed days keep the
                ' roster's existing shifts.
                api_ROSTER_clone.Days(tDate).Shifts = New ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Shift)

                For ShiftC = 0 To _costingTimesheet.Days(tDate).Shifts.Count - 1
                    ' An empty staff code takes every shift on the day; otherwise only that staff
                    ' member's shifts are rebuilt.
                    If sStaffCode = "" OrElse _costingTimesheet.Days(tDate).Shifts(ShiftC).StaffCode = sStaffCode Then

                        api_TimesheetShift = _costingTimesheet.Days(tDate).Shifts(ShiftC)

                        'GATHER ALL SPLIT COMPLETE SHIFT DETAILS, INCLUDING LUNCH
                        api_allDaySplits = WelroDex.TimesheetUtilsv2_0._Shift.modAPIShift.GetMergedSplits(
                            _costingTimesheet.Days(tDate).Shifts(ShiftC), _costingTimesheet.PayGroups.Columns)

                        api_RosterShift = New ObsaTo.Core.Roster.Shift
                        api_RosterShift.StaffCode = api_TimesheetShift.StaffCode

                        'Loop over whole day
                        For daySplitIdx = 0 To api_allDaySplits.Count - 1
                            ' Each merged split, lunch included, becomes a roster split carrying
                            ' only its start, end, role and department.
                            api_SplitShift = api_allDaySplits(daySplitIdx)

                            objRoster_Split = New ObsaTo.Core.Roster.Split
                            objRoster_Split.StartTime = api_SplitShift.StartTime
                            objRoster_Split.EndTime = api_SplitShift.EndTime
                            objRoster_Split.Role = api_SplitShift.Role
                            objRoster_Split.Department = api_SplitShift.Department
                            api_RosterShift.Splits.[Add](objRoster_Split)

                            api_SplitShift = Nothing
                        Next daySplitIdx

                        api_ROSTER_clone.Days(tDate).Shifts.Add(api_RosterShift)
                        api_TimesheetShift = Nothing
                    End If
                Next
            End If
        Next

        ' The current day is marked confirmed only after the loop, so its roster shifts were
        ' rebuilt above only if DayIsConfirmed already returned True.
        _costingTimesheet.Days(Me.mtTimesheetStartDate.AddDays(Me.miDayIndexBase14)).IsConfirmed = True

        Return api_ROSTER_clone
    End Function

    ''' <summary>
    ''' Updates the hours and cost labels for the current day, then recalculates the wage-to-sales
    ''' percentage.
    ''' </summary>
    Private Sub RefreshDailyTotals()

        Dim AData As Single
        Dim dt As Date
        Dim customAward As ObsaTo.Core.CustomisedAward

        ' The per-role counter is reset first so the day's totals do not add onto earlier counts.
        GetRolesCountedInWorkedHours(Me._payGroup, False, True) 'RESET THE TOTALS PER ROLE COUNTER

        'GET THE DATA FOR TODAY
        dt = mtTimesheetStartDate.AddDays(miDayIndexBase14)

        ' Cost is shown only on the compact layout to users allowed to see financials; otherwise
        ' the cost label is hidden and zeroed.
        If Me.IsCompact AndAlso _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) = True Then
            ' The font-size check makes the layout switch happen once: the label moves up 5 and
            ' shrinks to 9 only while at 12, and the other branch reverses this only while at 9.
            If Me.lblDailyHours.Font.Size = 12 Then
                Me.lblDailyHours.Top = Me.lblDailyHours.Top - 5
                Me.lblDailyHours.Font = New Font(Me.lblDailyHours.Font.Name, 9, FontStyle.Bold)
                Me.lblDailyCost.Visible = True
            End If

            customAward = UseCustomisedAward(Me._costingTimesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
            AData = TimesheetUtilsv2_0._Day.modAPIDay.Wage(_costingTimesheet.Days(dt), Cloud.Session.modSession.Username,
                         Me._payGroup.Columns,
                         _comodFiles.StaffAPI,
                         Me.msDepartmentFilter, True, customAward)
            ' Adds the budget loading, e.g. a wage of 1000 with a factor of 0.1 gives 1100, shown
            ' as "1,100.00".
            AData = AData + (AData * Me._budgetLoadingFactor)
            Me.lblDailyCost.Text = Format(AData, tFormats.CurrencyNoDollar)
        Else
            If Me.lblDailyHours.Font.Size = 9 Then
                Me.lblDailyHours.Top = Me.lblDailyHours.Top + 5
                Me.lblDailyHours.Font = New Font(Me.lblDailyHours.Font.Name, 12, FontStyle.Bold)
                Me.lblDailyCost.Visible = False
            End If

            Me.lblDailyCost.Text = Format(0, tFormats.CurrencyNoDollar)
        End If

        ' Paid minutes for the filtered departments become hours, e.g. 450 minutes shows "7.50"
        ' and 445 shows "7.417".
        Me.lblDailyHours.Text = Format(TimesheetUtilsv2_0._Day.modAPIDay.MinutesPaidForDepartments(mTimesheetAPIv2_0.Days(dt), Me.msDepartmentFilter) / 60, tFormats.Hours)

        CalcWageSalesPcnt()
    End Sub

    ''' <summary>
    ''' Saves the flip-times checkbox into the local options. The stored options are read first so
    ''' the write goes out with the rest of them as they were stored.
    ''' </summary>
    Private Sub SyncLocalOptions2(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.Time.FlipClockTimes = Me.chkFlipTimes.Checked
        _comodSerialise.WriteLocOpts(Me)
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Scrolls the timesheet by mouse wheel, moving the top visible line within the scroller's
    ''' range and redrawing.
    ''' </summary>
    Private Sub OnTimesheetMouseWheel(sender As Object, e As MouseEventArgs)

        Dim iTopVisibleLine As Integer
        ' mbIgnoreScroll is held True while the scroller is moved and the form redrawn, and is
        ' cleared on every exit path.
        Me.mbIgnoreScroll = True

        'REMEMBER WHERE THE CURRENT SHIFT IS IN THE VSCROLLER IN RELATION TO THE TOP OF THE LIST
        iTopVisibleLine = CInt(Me.vscMain.Value)
        ' Integer division turns the wheel delta into lines, e.g. a delta of 120 moves up 1 line
        ' and -240 moves down 2.
        iTopVisibleLine = iTopVisibleLine - e.Delta \ 100

        If iTopVisibleLine < 0 Then
            Me.mbIgnoreScroll = False
            Exit Sub
        End If

        ' The lower bound leaves room for the shift selectors, e.g. a Maximum of 50 with 10
        ' selectors stops at 43 or more.
        If iTopVisibleLine >= CInt(Me.vscMain.Maximum) - Me.SHIFT_SELECTOR_COUNT + 3 Then
            Me.mbIgnoreScroll = False
            Exit Sub
        End If

        Me.vscMain.Value = iTopVisibleLine
        'REMEMBER THE VALUE OF THE VERTICAL SCROLLER
        Me.miTopVisibleLine = iTopVisibleLine

        ' The redraw argument is True when the roster bridge is not supported for the current
        ' user.
        Me.RefreshMe(Not RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username))

        Me.mbIgnoreScroll = False

    End Sub

    ''' <summary>
    ''' The formats of the daily totals, as the faster end-of-day form shows them: the cost with
    ''' thousands separators and no currency sign, the hours to two or three decimals.
    ''' </summary>
    Private NotInheritable Class tFormats
        Public Const CurrencyNoDollar As String = "#,##0.00"
        Public Const Hours As String = "0.00#"
    End Class
End Class
End Namespace

' A WinForms user control that holds a roster (mRoster) and serves it to roster, day-picker and
' report forms through the interfaces it implements. Its main work is copying precalculated
' timesheet costs from mtshCost into a roster, removing splits for departments that have been
' deleted, and sizing the shift-selector arrays from the control's dimensions. mRoster is shared
' by these routines and is replaced whenever ExtInitialise or UpdateRosterObjectRef runs.
' mbBlockCallsToRefreshMe and miLastSelectedTabIndex hold view state for other code to read.
Option Explicit On
Option Strict On

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0

    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

    ''' <summary>
    ''' Each day of the roster period is processed in two passes: rostered shifts get the costs of
    ''' the matching timesheet shift, then timesheet shifts for unrostered staff are added as budget
    ''' shifts. Both mtshCost and IntoRoster must have a Day for every date in the period.
    ''' </summary>
    Public Sub ExtPopulateRosterCostsFromtshCost(ByRef IntoRoster As ObsaTo.Core.Roster)
        'The timesheet costs are already calculated, and have been saved into the tshcost file
        'Puts timesheet costs into roster

        Dim Count As Integer
        Dim LastDayCount As Integer
        Dim StaffCodeList As List(Of String)
        Dim FromDate As Date
        Dim RosterDay As ObsaTo.Core.Roster.Day
        Dim ShiftCount As Integer
        Dim RosterShift As ObsaTo.Core.Roster.Shift
        Dim SplitCount As Integer
        Dim CurrentShiftCount As Integer
        Dim tsCostRosterShift As ObsaTo.Core.Timesheet.Shift
        Dim RosterSplit As ObsaTo.Core.Roster.Split
        Dim RosterSplitCount As Integer
        Dim tsSplitCount As Integer
        Dim tsCostTShiftDay As ObsaTo.Core.Timesheet.Day
        Dim tsShiftCount As Integer
        Dim tsCostShift As ObsaTo.Core.Timesheet.Shift
        Dim tsSplitIndex As Integer
        Dim NewShift As ObsaTo.Core.Roster.Shift
        Dim NewSplit As ObsaTo.Core.Roster.Split

        ' A fortnightly roster covers days 0 to 13 (14 days), and any other roster covers days 0
        ' to 6 (7 days).
        If _comodFiles.GarviDex.FortnightlyRoster = True Then
            LastDayCount = 13
        Else
            LastDayCount = 6
        End If

        For Count = 0 To LastDayCount
            ' This list is rebuilt for each day and records who has a roster shift, so the second
            ' pass can skip those staff.
            StaffCodeList = New List(Of String)

            ' Dates count from App.RosterHelpers.RosterDate, not from IntoRoster, so Count = 3 is
            ' the fourth day of the period.
            FromDate = App.RosterHelpers.RosterDate.AddDays(Count)

            'Roster day
            RosterDay = IntoRoster.Days(FromDate)

            For ShiftCount = 0 To RosterDay.Shifts.Count - 1
                RosterShift = RosterDay.Shifts(ShiftCount)

                'Clear the existing roster costs
                For SplitCount = 0 To RosterShift.Splits.Count - 1
                    ' Costs are cleared on every shift, staffed or not, because AddRosterCosts
                    ' adds with += and running this again would otherwise double the totals.
                    RosterShift.Splits(SplitCount).TSColumns.Clear()
                Next

                If RosterShift.StaffCode <> "" Then
                    'Add this staff code
                    StaffCodeList.Add(RosterShift.StaffCode)

                    'Find the corresponding timesheet shift so can allocate columns to splits
                    CurrentShiftCount = mtshCost.Days(FromDate).IndexOfStaffCode(RosterShift.StaffCode)

                    ' A result of -1 means this staff member has no timesheet shift that day, so
                    ' their splits keep the emptied columns.
                    If CurrentShiftCount <> -1 Then
                        tsCostRosterShift = mtshCost.Days(FromDate).Shifts(CurrentShiftCount)

                        ' A zero-length split at midnight of the day is created to hold the costs,
                        ' using the department and role of the first timesheet split. Only that
                        ' first split's costs are added.
                        If RosterShift.Splits.Count = 0 AndAlso tsCostRosterShift.Splits.Count > 0 Then
                            'Roster shift has no splits, so add one for the day and give it the timesheet costs
                            RosterSplit = New ObsaTo.Core.Roster.Split
                            With tsCostRosterShift.Splits(0)
                                RosterSplit.Department = .Department
                                RosterSplit.EndTime = FromDate.Date
                                RosterSplit.Role = .Role
                                RosterSplit.StartTime = FromDate.Date
                            End With
                            IntoRoster.Days(FromDate).Shifts(ShiftCount).Splits.Add(RosterSplit)
                            AddRosterCosts(RosterSplit, tsCostRosterShift.Splits(0))
                        Else
                            'Allocate each timesheet split to the roster split it falls within
                            For RosterSplitCount = 0 To RosterShift.Splits.Count - 1
                                For tsSplitCount = 0 To tsCostRosterShift.Splits.Count - 1
                                    ' A timesheet split counts only if it lies wholly inside the
                                    ' roster split. For example, with a roster split of
                                    ' 09:00–17:00, a timesheet split of 09:00–12:00 is added but
                                    ' 08:30–12:00 is not. A split that straddles a boundary is
                                    ' added nowhere, and one inside two overlapping roster splits
                                    ' is added to both.
                                    If tsCostRosterShift.Splits(tsSplitCount).StartTime >= RosterShift.Splits(RosterSplitCount).StartTime AndAlso tsCostRosterShift.Splits(tsSplitCount).EndTime <= RosterShift.Splits(RosterSplitCount).EndTime Then
                                        AddRosterCosts(RosterShift.Splits(RosterSplitCount), tsCostRosterShift.Splits(tsSplitCount))
                                    End If
                                Next
                            Next
                        End If
                    End If
                End If

                RosterShift = Nothing
            Next

            RosterDay = Nothing

            'Timesheet shifts for staff not in the roster are added as budget shifts
            tsCostTShiftDay = mtshCost.Days(FromDate)

            ' Staff with timesheet costs but no roster shift that day become shifts flagged
            ' AddedForBudget.
            For tsShiftCount = 0 To tsCostTShiftDay.Shifts.Count - 1
                tsCostShift = tsCostTShiftDay.Shifts(tsShiftCount)

                If tsCostShift.StaffCode <> "" Then
                    If Not StaffCodeList.Contains(tsCostShift.StaffCode) Then
                        NewShift = New ObsaTo.Core.Roster.Shift
                        NewShift.AddedForBudget = True
                        NewShift.StaffCode = tsCostShift.StaffCode

                        For tsSplitIndex = 0 To tsCostShift.Splits.Count - 1
                            ' Only zero-length timesheet splits (StartTime = EndTime) that carry
                            ' at least one cost column are copied. A timed split such as
                            ' 09:00–17:00 for unrostered staff is skipped.
                            If tsCostShift.Splits(tsSplitIndex).StartTime = tsCostShift.Splits(tsSplitIndex).EndTime AndAlso tsCostShift.Splits(tsSplitIndex).TSColumns.Count > 0 Then
                                NewSplit = New ObsaTo.Core.Roster.Split
                                With tsCostShift.Splits(tsSplitIndex)
                                    NewSplit.Department = .Department
                                    NewSplit.EndTime = .EndTime
                                    NewSplit.Role = .Role
                                    NewSplit.StartTime = .StartTime
                                End With
                                NewShift.Splits.Add(NewSplit)
                                AddRosterCosts(NewSplit, tsCostShift.Splits(tsSplitIndex))
                            End If
                        Next

                        ' The shift is added only if at least one split qualified, so no empty
                        ' budget shifts are created.
                        If NewShift.Splits.Count > 0 Then
                            IntoRoster.Days(FromDate).Shifts.Add(NewShift)
                        End If
                    End If
                End If

                tsCostShift = Nothing
            Next

            tsCostTShiftDay = Nothing
        Next

    End Sub

    ''' <summary>
    ''' For each column id in FromSplit, the three cost totals are added into the column with the
    ''' same id in IntoSplit, and its spans are appended. The totals accumulate instead of being
    ''' overwritten, so callers clear TSColumns first. Keys(Count) walks the columns by position to
    ''' get each id.
    ''' </summary>
    Private Sub AddRosterCosts(ByRef IntoSplit As ObsaTo.Core.Roster.Split, ByVal FromSplit As ObsaTo.Core.Timesheet.Split)
        Dim Count As Integer, id As Integer, TempSplit As ObsaTo.Core.Timesheet.Column
        For Count = 0 To FromSplit.TSColumns.Count - 1
            id = FromSplit.TSColumns.Keys(Count)
            TempSplit = FromSplit.TSColumns(id)
            With TempSplit
                IntoSplit.TSColumns(id).BeforeBonusCentsTimes1000 += .BeforeBonusCentsTimes1000
                IntoSplit.TSColumns(id).BonusCentsTimes1000 += .BonusCentsTimes1000
                IntoSplit.TSColumns(id).MinsNoSpanTimes1000 += .MinsNoSpanTimes1000

                IntoSplit.TSColumns(id).Spans.AddRange(.Spans)
            End With
            TempSplit = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Every split whose department is in WhichDepartments is removed from every day. A shift is
    ''' removed only when this call emptied it, so shifts that were already without splits are kept.
    ''' </summary>
    Public Sub ExtDeleteSplitsForDepartment(ByVal WhichDepartments As List(Of String)) Implements RosterForms.RosterForm.ILeaveView.ExtDeleteSplitsForDepartment
        'This is called after editing and saving department name/changes to Settings
        'Deletes the splits for the deleted departments, and removes shifts left without splits

        Dim KK As Integer
        Dim XX As Integer, YY As Integer

        Dim preRoster As ObsaTo.Core.Roster
        Dim ChangesMade As Boolean
        Dim Day As Date
        Dim shiftFound As Boolean

        preRoster = mRoster
        ChangesMade = False

        For YY = 0 To preRoster.Days.Count - 1

            Day = preRoster.Days.Keys(YY)

            ' Shifts and splits are walked from last to first so RemoveAt does not shift the
            ' positions of items not yet visited.
            For XX = preRoster.Days(Day).Shifts.Count - 1 To 0 Step -1

                shiftFound = False

                For KK = preRoster.Days(Day).Shifts(XX).Splits.Count - 1 To 0 Step -1

                    If WhichDepartments.Contains(preRoster.Days(Day).Shifts(XX).Splits(KK).Department) Then
                        preRoster.Days(Day).Shifts(XX).Splits.RemoveAt(KK)
                        shiftFound = True
                        ChangesMade = True

                    End If
                Next

                If shiftFound Then
                    'Remove if has no splits
                    If preRoster.Days(Day).Shifts(XX).Splits.Count = 0 Then
                        preRoster.Days(Day).Shifts.RemoveAt(XX)
                    End If
                End If

            Next
        Next


        ' The leave view, tab strips and refresh are redone only when a split was actually
        ' removed.
        If ChangesMade = True Then
            populateLeave()
            ExtSetupTabAndRosterStrips()

            CallRefresh()
        End If

        preRoster = Nothing
    End Sub

    ''' <summary>
    ''' The event receives all three roster representations so handlers can use whichever one
    ''' applies to RosterType.
    ''' </summary>
    Protected Sub OnUpdateAlerts(GlobalAlerts As Boolean, RosterStartDate As Date, RosterType As modEnums.enumRosterType, Roster As clRoster, Roster_APIv1 As SolriNia.Core.Roster, Roster_APIv2 As ObsaTo.Core.Roster)
        RaiseEvent UpdateAlerts(GlobalAlerts, RosterStartDate, RosterType, Roster, Roster_APIv1, Roster_APIv2)
    End Sub

    ''' <summary>
    ''' Only the stored references are replaced here. No refresh is triggered, so the caller must
    ''' redraw if needed.
    ''' </summary>
    Public Sub UpdateRosterObjectRef(ByRef Roster As ObsaTo.Core.Roster, Submitted As clSubmitted, TimesheetAPIv2_0 As ObsaTo.Core.Timesheet)
        mRoster = Roster
        mSubmitted = Submitted
        mTimesheetAPIv2_0 = TimesheetAPIv2_0

    End Sub

    ''' <summary>
    ''' The neighbouring days are only stored here for other code to read.
    ''' </summary>
    Public Sub RefreshLastAndFirstDays(ByVal lastDayOfPrevRosterOrTS As ObsaTo.Core.Roster.Day, firstDayOfNextRosterOrTS As ObsaTo.Core.Roster.Day)
        mLastDayOfPrevRosterOrTS = lastDayOfPrevRosterOrTS
        mFirstDayOfNextRosterOrTS = firstDayOfNextRosterOrTS
    End Sub

    Public Sub BlockCallsToRefreshMe() Implements RosterForms.RosterForm.ILeaveView.BlockCallsToRefreshMe
        'Disable RefreshMe() in panels until found user has selected a staff member (only for new rosters)
        mbBlockCallsToRefreshMe = True
    End Sub

    Public Overrides Property Dock As System.Windows.Forms.DockStyle Implements RosterForms.RosterForm.ILeaveView.Dock
        Get
            Return MyBase.Dock
        End Get
        Set(value As System.Windows.Forms.DockStyle)
            MyBase.Dock = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is cleared before RefreshMe runs, so the requested refresh runs with calls already
    ''' unblocked.
    ''' </summary>
    Public Sub UnblockCallsToRefreshMe(ByVal AndThenCallRefreshMe As Boolean) Implements RosterForms.RosterForm.ILeaveView.UnblockCallsToRefreshMe
        'Enable RefreshMe() in panels once user has selected a staff member (only for new rosters)
        mbBlockCallsToRefreshMe = False
        If AndThenCallRefreshMe Then RefreshMe(True, 0, Nothing)
    End Sub

    ''' <summary>
    ''' Replaces mRoster and rebuilds the selector arrays from NewWidth and NewHeight, then loads
    ''' the department list and full staff list. mbInitialised is set only after all of this has
    ''' finished.
    ''' </summary>
    Public Sub ExtInitialise(ByRef Roster As ObsaTo.Core.Roster, NewWidth As Integer, NewHeight As Integer)
        ' Welcome to spaghetti-junction!

        Dim DeptName As clGarviDexSettings.clDepartment

        mRoster = Roster

        mbIgnoreScroll = False
        If _comodFiles.LocOpts.Roster.LastSelectedViewtimesOnHoursTab Then
            radTimes.Checked = True
        Else
            radHours.Checked = True
        End If

        ' The selector width is the control width minus a fixed offset.
        SHIFT_SELECTOR_WIDTH = NewWidth - SHIFT_SELECTOR_WIDTH_OFFSET

        ' The selector count is worked out from the available height, and the seven parallel
        ' arrays below are all given that many slots. For example, a count of 10 gives indices 0
        ' to 9 in each array.
        MAX_SHIFT_SELECTOR_COUNT = GetMaxVisibleShiftSelectorCount(NewHeight, False)
        SHIFT_SELECTOR_COUNT = MAX_SHIFT_SELECTOR_COUNT

        ReDim mbtnStaff(SHIFT_SELECTOR_COUNT - 1)
        ReDim mbtnQualifications(SHIFT_SELECTOR_COUNT - 1)
        ReDim SelectedQualifications(SHIFT_SELECTOR_COUNT - 1)
        ReDim mroShift(SHIFT_SELECTOR_COUNT - 1)
        ReDim mlblDate(SHIFT_SELECTOR_COUNT - 1)
        ReDim mlblShiftHours(SHIFT_SELECTOR_COUNT - 1)
        ReDim mlblShiftCost(SHIFT_SELECTOR_COUNT - 1)

        mbIndicateOT = _comodFiles.Colours.IndicateOT

        If _comodFiles.Depts.Use Then
            If _comodFiles.Depts.Items.Count > 0 Then

                ' Department names are de-duplicated and then sorted. sortedDeptsList is not
                ' cleared first, so calling this again keeps names added earlier.
                For Each DeptName In _comodFiles.Depts.Items
                    If Not sortedDeptsList.Contains(DeptName.Name) Then
                        sortedDeptsList.Add(DeptName.Name)
                    End If
                Next
                sortedDeptsList.Sort()
            End If
        End If

        chkShowRatio.Checked = _comodFiles.LocOpts.Roster.SetRatio

        Call SetupFullStaffList()

        mbInitialised = True

    End Sub

    ''' <summary>
    ''' Shadows lets the interface member map directly onto the base control's Visible.
    ''' </summary>
    Public Shadows Property Visible As Boolean Implements RosterForms.RosterForm.ILeaveView.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Sub SetBounds(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer) Implements RosterForms.RosterForm.ILeaveView.SetBounds
        MyBase.SetBounds(x, y, width, height)
    End Sub

    Public Shadows Property Anchor As System.Windows.Forms.AnchorStyles Implements RosterForms.RosterForm.ILeaveView.Anchor
        Get
            Return MyBase.Anchor
        End Get
        Set(value As System.Windows.Forms.AnchorStyles)
            MyBase.Anchor = value
        End Set
    End Property

    ''' <summary>
    ''' Only the index is recorded here. Nothing in this method changes the visible tab.
    ''' </summary>
    Public Sub SelectTab(TabIndex As Integer) Implements RosterForms.RosterForm.ILeaveView.SelectTab
        miLastSelectedTabIndex = TabIndex
    End Sub
End Class
End Namespace

' Recomputes the cost of one rostered shift and shows it on the roster control's cost labels.
' UpdateShiftCost first decides whether costing is needed at all. It then picks a staff list: the
' submitted timesheet's staff if there are any, otherwise the site list. It may rebuild the
' costing timesheet mtshCost from mRoster's splits for one staff code, runs the award interpreter,
' and reads back a wage for each day. The 14-slot wage array is then written either to one label
' per visible day or to the single label at ControlIndex, and the overtime indicator is refreshed
' when it is enabled.
Imports ObsaTo.Core

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl
    Implements frmStaffSelect_API.iParent
    Implements RosterForms.RosterForm.ILeaveView
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget
    Implements ReportLibrary.DayRosterForm.IRosterCopier

#Region "Refresh roster display"
    ''' <summary>
    ''' ControlIndex selects both the shift control in mroShift and its label in mlblShiftCost.
    ''' RefreshCostingSubmitted asks for mtshCost to be rebuilt from mRoster and interpreted again;
    ''' when it is False, wages are read from mtshCost as it stands.
    ''' </summary>
    Private Sub UpdateShiftCost(ByVal ControlIndex As Integer, ByVal RefreshCostingSubmitted As Boolean)

        Dim staffl As StaffList
        Dim staffe As clStaff

        If mroShift(ControlIndex).ShiftRef Is Nothing Then
            mlblShiftCost(ControlIndex).Text = ""

            Exit Sub
        End If

        ' With overtime indication on, the method carries on even without permission or with the
        ' cost box unchecked, so the overtime marker still updates. Without SEE_FINANCIALS the
        ' wage reads below are skipped, so the labels end up blank.
        If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) OrElse Not GetCostPerShiftCheckBox(Me).Checked Then
            If Not mbIndicateOT Then
                Exit Sub
            End If
        End If

        ' In by-day mode, a day index past the last roster day (6 for weekly, 13 for fortnightly)
        ' leaves early, which keeps the later ShiftWage(GetCurrentDayIndex()) read in range.
        If mbRosterByEmployee Then
            If GetRosterTabControl(Me).SelectedTab.Name = GetHoursTab(Me).Name Then
                Exit Sub
            End If
        Else
            If GetCurrentDayIndex() > IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                Exit Sub
            End If
        End If

        ' With automatic breaks on, costing is always rebuilt, so the break-splitting logic below
        ' runs on every call.
        If _comodFiles.SiteSettings.Breaks.Use Then
            RefreshCostingSubmitted = True
        End If

        staffl = _comodFiles.StaffAPI

        ' Staff from a submitted timesheet replace the site list. The same list is passed to the
        ' allowance fill and to the interpreter below.
        If mTimesheetAPIv2_0 IsNot Nothing Then
            If mTimesheetAPIv2_0.IsSubmitted Then
                If mTimesheetAPIv2_0.Staff.Count > 0 Then
                    staffl = New StaffList
                    For iStaff As Integer = 0 To mTimesheetAPIv2_0.Staff.Count - 1
                        staffl.Items.Add(mTimesheetAPIv2_0.Staff(iStaff))
                    Next
                End If
            End If
        End If

        staffe = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(staffl)

        Dim ShiftWage() As Single

        ' ReDim(13) gives slots 0 to 13, one for each day of a fortnight; a weekly roster reads
        ' only 0 to 6.
        ReDim ShiftWage(13)

        Dim s As String

        ' An empty staff code skips all costing, so every wage stays zero and the labels are
        ' cleared.
        s = CType(mroShift(ControlIndex).ShiftRef.GetStaffCodeByAction, String)

        If s <> "" Then

            Dim i As Integer = staffe.IndexOf(s, True)
            Dim currentStaffEntry As clStaff.Entry = If(i = -1, Nothing, staffe(i))

            ' The costing block runs when the code is missing from the staff list (i = -1) or when
            ' the view check for the current user returns False; otherwise every wage stays zero.
            If i = -1 OrElse Not RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, currentStaffEntry, False, False) Then

                ' r1 is the customised award used by both the interpreter and TotalWage.
                Dim r1 As CustomisedAward = DirectCast(UseCustomisedAwardFromTimesheetOrServer(mtshCost, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), CustomisedAward)

                If RefreshCostingSubmitted Then

                    Dim maxColtoStopLookingAt As Integer = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

                    For iDay As Integer = 0 To maxColtoStopLookingAt
                        Dim datec As Date = App.RosterHelpers.RosterDate.AddDays(iDay)

                        Dim shiftindex As Integer = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(mtshCost.Days(datec), s)

                        ' A staff member with no shift in mtshCost on that day gets an empty one
                        ' appended, so each rebuilt day has a shift to hold splits and to be found
                        ' again when wages are read.
                        If shiftindex = -1 Then
                            Dim newShift As New Timesheet.Shift()
                            newShift.StaffCode = s
                            mtshCost.Days(datec).Shifts.Add(newShift)
                            shiftindex = mtshCost.Days(datec).Shifts.Count - 1
                        End If

                        ' Existing splits are discarded, so repeated calls do not pile up splits;
                        ' a day with no rostered shift ends with an empty split list.
                        mtshCost.Days(datec).Shifts(shiftindex).Splits = New APIIDList(Of Timesheet.Split)

                        Dim rosterShiftIndex As Integer = Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(mRoster.Days(datec), s)

                        If rosterShiftIndex <> -1 Then

                            For i2 As Integer = 0 To mRoster.Days(datec).Shifts(rosterShiftIndex).Splits.Count - 1
                                With mRoster.Days(datec).Shifts(rosterShiftIndex).Splits(i2)

                                    Dim starts As Date = .StartTime
                                    Dim ends As Date = .EndTime
                                    ' The options are cloned once per roster split; when the split
                                    ' is cut in two, both halves share this one cloned list.
                                    Dim opts As List(Of OptAllowance.Input) = AllowanceHelpers.AllowanceUtils.CloneViaJson(.Opt)

                                    ' A split longer than the break threshold is costed as two
                                    ' splits, with a gap of InsertMinutes placed in its middle.
                                    If _comodFiles.SiteSettings.Breaks.Use AndAlso (.EndTime - .StartTime).TotalMinutes > _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then

                                        Dim shiftlen As TimeSpan = .EndTime - .StartTime

                                        Dim shiftlenmins As Double = shiftlen.TotalMinutes

                                        ' Half of the time left after the break. Example: a
                                        ' 480-minute split from 09:00 with a 30-minute break gives
                                        ' (480 - 30) / 2 = 225, so the halves run 09:00–12:45 and
                                        ' 13:15–17:00.
                                        Dim breaklen As Integer = CInt(((.EndTime - .StartTime).TotalMinutes - _comodFiles.SiteSettings.Breaks.InsertMinutes) / 2)

                                        Dim starto As Date = .StartTime.AddMinutes(breaklen)

                                        Dim split1 As New Timesheet.Split
                                        split1.StartTime = starts
                                        split1.EndTime = starto
                                        split1.Department = .Department

                                        ' A role that appears in the site's allowance list is
                                        ' stored as Job rather than Role; every split built here
                                        ' follows this rule.
                                        If _comodFiles.SiteSettings.Allowances.IndexOf(.Role) <> -1 Then
                                            split1.Job = .Role
                                        Else
                                            split1.Role = .Role
                                        End If

                                        split1.Opt = opts

                                        mtshCost.Days(datec).Shifts(shiftindex).Splits.Add(split1)

                                        starts = starto.AddMinutes(_comodFiles.SiteSettings.Breaks.InsertMinutes)
                                        ends = .EndTime

                                        Dim split2 As New Timesheet.Split
                                        split2.StartTime = starts
                                        split2.EndTime = ends
                                        split2.Department = .Department

                                        If _comodFiles.SiteSettings.Allowances.IndexOf(.Role) <> -1 Then
                                            split2.Job = .Role
                                        Else
                                            split2.Role = .Role
                                        End If

                                        split2.Opt = opts

                                        mtshCost.Days(datec).Shifts(shiftindex).Splits.Add(split2)
                                    Else
                                        ' Splits at or under the threshold, and all splits when
                                        ' breaks are off, are copied across as they are.
                                        Dim split0 As New Timesheet.Split
                                        split0.StartTime = .StartTime
                                        split0.EndTime = .EndTime
                                        split0.Department = .Department

                                        If _comodFiles.SiteSettings.Allowances.IndexOf(.Role) <> -1 Then
                                            split0.Job = .Role
                                        Else
                                            split0.Role = .Role
                                        End If

                                        split0.Opt = opts

                                        mtshCost.Days(datec).Shifts(shiftindex).Splits.Add(split0)
                                    End If

                                End With
                            Next

                        End If
                    Next

                    Dim intr As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(mtshCost)

                    Dim rowAward = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRow(mtshCost, s)

                    Dim hasManual As Boolean = False

                    ' Allowances are filled from the staff list only when at least one pay group
                    ' column is manual.
                    For i2 As Integer = 0 To mtshCost.PayGroups.Columns.Count - 1
                        If mtshCost.PayGroups.Columns(i2).IsManual Then
                            hasManual = True
                            Exit For
                        End If
                    Next

                    If hasManual Then
                        App.RosterHelpers.FillTimesheetAllowances(mtshCost, staffl)
                    End If

                    ' This allocation sets the pay minutes that TotalWage reads below; the weekly
                    ' flag passed is the negation of the fortnightly-timesheet setting.
                    intr.AllocatePaidShiftsToPayMinutesForRow(Me.FindForm, Cloud.Session.modSession.Username, staffl, rowAward, App.RosterHelpers.RosterDate,
                        True, Nothing, mRoster, mEightOrFourWeekBaseTS, Not _comodFiles.GarviDex.FortnightlyTimesheet,
                        r1, False, False)

                    ' All 14 days are read whatever the roster length; a day with no shift for
                    ' this code keeps a zero wage. TotalWage counts only departments matching
                    ' msNewDepartmentFilter.
                    If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                        For iDay As Integer = 0 To 13
                            Dim rstd As Date = App.RosterHelpers.RosterDate.AddDays(iDay)

                            Dim iControlDay As Integer = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(mtshCost.Days(rstd), s)

                            If iControlDay <> -1 Then
                                ShiftWage(iDay) = TimesheetUtilsv2_0._Shift.modAPIShift.TotalWage(mtshCost.Days(rstd).Shifts(iControlDay), msNewDepartmentFilter, mtshCost.PayGroups.Columns, r1, True)
                            End If
                        Next
                    End If

                Else

                    ' Without a rebuild, wages come from mtshCost as it was left by earlier
                    ' calculations.
                    If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                        For iDay As Integer = 0 To 13
                            Dim rstd As Date = App.RosterHelpers.RosterDate.AddDays(iDay)

                            Dim iControlDay As Integer = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(mtshCost.Days(rstd), s)

                            If iControlDay <> -1 Then
                                ShiftWage(iDay) = TimesheetUtilsv2_0._Shift.modAPIShift.TotalWage(mtshCost.Days(rstd).Shifts(iControlDay), msNewDepartmentFilter, mtshCost.PayGroups.Columns, r1, True)
                            End If
                        Next
                    End If

                End If
            End If
        End If

        ' In by-employee mode each label is one day row, offset by the scrolled top line;
        ' ControlIndex is not used for display here.
        If mbRosterByEmployee Then

            For iLabel As Integer = 0 To mlblShiftCost.Count() - 1
                Dim index As Integer = miTopVisibleLine + iLabel

                ' Label rows past the last roster day (7 or 14 days) are not touched.
                If index < IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) Then
                    If mlblShiftCost(iLabel) IsNot Nothing Then

                        If ShiftWage(index) <> 0 Then
                            Dim wage As Single = ShiftWage(index)
                            ' Budget loading is added as a percentage of the wage: 200.00 with a
                            ' loading of 10 becomes 220.00, shown in the current culture's
                            ' currency format.
                            wage += wage * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100.0F)
                            mlblShiftCost(iLabel).Text = Format(wage, "C")
                        Else
                            mlblShiftCost(iLabel).Text = ""
                        End If

                        If mbIndicateOT Then
                            UpdateOvertimeIndicator(iLabel)
                        End If

                    End If
                End If
            Next

        Else

            ' By-day mode shows only the current day's wage, on the single label for this shift
            ' control.
            If ShiftWage(GetCurrentDayIndex()) <> 0 Then
                Dim wage As Single = ShiftWage(GetCurrentDayIndex())
                wage += wage * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100.0F)
                mlblShiftCost(ControlIndex).Text = Format(wage, "C")
            Else
                mlblShiftCost(ControlIndex).Text = ""
            End If

            If mbIndicateOT Then
                UpdateOvertimeIndicator(ControlIndex)
            End If

        End If
    End Sub

#End Region

End Class
End Namespace

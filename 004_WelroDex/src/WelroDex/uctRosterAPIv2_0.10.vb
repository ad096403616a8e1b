' Keeps the roster control's row count, buttons and shift rows in step with the loaded roster, the
' view mode (by employee or by day) and the department filter. RefreshFilteredRowCount sets
' miFilteredRowCount and the Clear Day and Copy From buttons. RefreshMe then redraws each shift
' row from StartIndex, marks the last row, updates daily hours and scroll range, and raises
' DateSelected for the current day. RefreshSplitDepartment finishes by choosing a department for
' new splits on each row. Setting mbBlockCallsToRefreshMe turns RefreshMe into a no-op.
Imports ObsaTo.Core

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl
    Implements frmStaffSelect_API.iParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier
    ' Repeats DateSelected of uctRosterAPIv2_0.vb (line 38), the copy that is built.
#If False Then
    Public Event DateSelected As RosterForms.RosterForm.ILeaveView.DateSelectedHandler Implements RosterForms.RosterForm.ILeaveView.DateSelected
#End If

    Private Sub RefreshFilteredRowCount()
        Dim bConfirmed As Boolean
        Dim iLastDay As Integer
        Dim iDay As Integer
        Dim iDayIndex As Integer
        Dim dtDay As Date
        Dim iShift As Integer
        Dim iLastShift As Integer

        ' Reset first, so every early exit (no roster, hours tab, day index past the period)
        ' leaves a count of zero.
        miFilteredRowCount = 0
        lblChildCount.Visible = _comodFiles.GarviDex.ShowRatios AndAlso Not mbRosterByEmployee
        GetChildRatio().Visible = _comodFiles.GarviDex.ShowRatios AndAlso Not mbRosterByEmployee
        If mRoster Is Nothing Then Exit Sub

        If mbRosterByEmployee Then
            If tbcRoster.SelectedTab IsNot Nothing OrElse (AppSettings.ControlHelpers.CaptureInProgress AndAlso NewLookDayStrip().ItemCount > 0) Then
                If tbcRoster.SelectedTab Is Nothing OrElse tbcRoster.SelectedTab.Name <> tabHours.Name Then
                    ' In employee mode there is one row per roster day, 14 for a fortnightly
                    ' roster and 7 otherwise. The hours tab exits before the button is touched.
                    miFilteredRowCount = If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)
                Else
                    Exit Sub
                End If
            End If

            ' Inclusive upper index: 13 covers the 14 days of a fortnight.
            iLastDay = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
            For iDay = 0 To iLastDay
                iDayIndex = GetDayIndex(App.RosterHelpers.RosterDate.AddDays(iDay))
                bConfirmed = mSubmitted.DayIsConfirmed(iDayIndex)
                ' The loop stops at the first confirmed day. For example, if day 3 of a weekly
                ' roster is confirmed, it exits at iDay = 3 with bConfirmed True, which disables
                ' Clear Day for the whole period.
                If bConfirmed Then Exit For
            Next

            If RosterIsFinalised() OrElse bConfirmed Then
                btnClearDay.Enabled = False
            Else
                btnClearDay.Enabled = True
            End If
        Else
            ' A current day past the last day of the period has nothing to count, so the count
            ' stays 0 and the buttons keep their state.
            If GetCurrentDayIndex() > If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then Exit Sub

            dtDay = App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())
            iLastShift = mRoster.Days(dtDay).Shifts.Count - 1
            For iShift = 0 To iLastShift
                ' An empty list of just-selected staff codes is passed, so the count is taken
                ' without any such selection.
                If ShiftMatchesFilter(mRoster.Days(dtDay).Shifts(iShift), New List(Of String)) Then
                    miFilteredRowCount += 1
                End If
            Next

            ' The child count is set only when exactly one department is filtered; with none or
            ' several, the value is left as it was.
            If msNewDepartmentFilter.Count = 1 Then
                GetChildRatio().Value = mRoster.Days(dtDay).DepartmentInfo(msNewDepartmentFilter(0)).ChildCount
            End If

            ' In day mode, only the current day's confirmation matters, and it disables both Clear
            ' Day and Copy From.
            If RosterIsFinalised() OrElse mSubmitted.DayIsConfirmed(GetCurrentDayIndex()) Then
                btnClearDay.Enabled = False
                btnCopyFrom.Enabled = False
            Else
                btnClearDay.Enabled = True
                btnCopyFrom.Enabled = True
            End If
        End If
    End Sub

    Private Function GetStaffCodeForRosterByEmployee() As String
        Dim sStaffCode As String
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' During capture, the staff code is the item data of the strip's selected item.
            sStaffCode = CStr(NewLookDayStrip().GetItemData(NewLookDayStrip().SelectedIndex))
        Else
            ' Otherwise it is the text after the first underscore of the tab name, so the selected
            ' tab's name must contain an underscore.
            sStaffCode = tbcRoster.SelectedTab.Name.Split("_"c)(1)
        End If
        Return sStaffCode
    End Function

    Private Function ShiftMatchesFilter(Shift As ObsaTo.Core.Roster.Shift, JustSelectedStaffCodes As List(Of String)) As Boolean
        Dim bMatches As Boolean
        ' In employee mode every shift matches. In day mode, a shift without splits matches when
        ' it has no staff or its staff is in a filtered department, and a shift with splits is
        ' decided by ShiftIsInDepartment.
        If Not mbRosterByEmployee Then
            If Shift.Splits.Count = 0 Then
                bMatches = Shift.StaffCode = "" OrElse _comodMain.InDepartment(Shift.StaffCode, msNewDepartmentFilter)
            Else
                bMatches = RosterUtilsv2_0._Shift.modAPIShift.ShiftIsInDepartment(Shift, msNewDepartmentFilter, JustSelectedStaffCodes)
            End If
        Else
            bMatches = True
        End If
        Return bMatches
    End Function

    Public Sub ExtSetRosterByEmployee(ByEmployee As Boolean) Implements RosterForms.RosterForm.ILeaveView.ExtSetRosterByEmployee
        ' The control is covered by the transparent panel while the tabs and strips are rebuilt;
        ' tmrHidePanel hides the panel again on its first tick.
        miTopVisibleLine = 0
        miLastSelectedTabIndex = 0
        mTransparentPanel.Parent = Me
        mTransparentPanel.Dock = DockStyle.Fill
        mTransparentPanel.Visible = True
        mTransparentPanel.BringToFront()
        ' Dragging tabs or strip items is allowed only in employee mode.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            NewLookDayStrip().AllowDrag = ByEmployee
        Else
            tbcRoster.AllowDrag = ByEmployee
            tbcRoster.AllowDragLastTab = ByEmployee
        End If
        ' Set before the refresh calls below, because RefreshMe reads mbRosterByEmployee.
        mbRosterByEmployee = ByEmployee
        App.RosterHelpers.CurrentStaff.Sort(Not _comodFiles.LocOpts.ShowSurnameLast, False)
        ExtSetupTabAndRosterStrips()
        RefreshHoursAndCostLabelPositions()
        ' Cost and submitted figures are refilled only when the options do not hide costs.
        RefreshMe(Not _comodFiles.LocOpts.Roster.HideCosts, 0, Nothing)
        tmrHidePanel.Enabled = True
    End Sub

    Private Sub tmrHidePanel_Tick(sender As Object, e As EventArgs) Handles tmrHidePanel.Tick
        mTransparentPanel.Visible = False
        ' One-shot timer: it disables itself after hiding the panel.
        tmrHidePanel.Enabled = False
    End Sub

    Public Sub CallRefresh()
        ' The count is refreshed first, because RefreshMe uses miFilteredRowCount for last-row
        ' marking and RefreshSplitDepartment uses it for row bounds.
        RefreshFilteredRowCount()
        RefreshHoursAndCostLabelPositions()
        RefreshMe(True, 0, Nothing)
    End Sub

    Private Sub RefreshMe(RefillCostSubmitted As Boolean, Optional StartIndex As Integer = 0, Optional JustSelectedStaffCodes As List(Of String) = Nothing)
        If Not mbBlockCallsToRefreshMe Then
            ' A normal roster takes the pay group in force at the roster date; other roster types
            ' take the current group.
            mpayUse = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(If(App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, _comodFiles.Groups.GetPayGroupAt(App.RosterHelpers.RosterDate), _comodFiles.Groups.Current))
            RefreshDailyNotes()
            ' The ratio is shown only with zero or one filtered department, and only in day mode
            ' with ShowRatios on. More than one department always hides it.
            If msNewDepartmentFilter.Count = 0 OrElse msNewDepartmentFilter.Count = 1 Then
                If _comodFiles.GarviDex.ShowRatios AndAlso Not mbRosterByEmployee Then
                    GetChildRatio().Visible = True
                    lblChildCount.Visible = True
                End If
            Else
                GetChildRatio().Visible = False
                lblChildCount.Visible = False
            End If

            ' AndAlso binds tighter than OrElse, so the test is: a tab is selected, or a capture
            ' is running with at least one strip item.
            If tbcRoster.SelectedTab IsNot Nothing OrElse AppSettings.ControlHelpers.CaptureInProgress AndAlso NewLookDayStrip().ItemCount > 0 Then
                If tbcRoster.SelectedTab IsNot Nothing AndAlso tbcRoster.SelectedTab.Name = tabHours.Name Then
                    RefreshHours()
                Else
                    If RefillCostSubmitted Then
                        FillCostSubmitted(False)
                    End If
                    ' The field is reset only when no codes are passed; a non-empty list leaves
                    ' mJustSelectedStaffCodes unchanged.
                    If JustSelectedStaffCodes Is Nothing OrElse JustSelectedStaffCodes.Count = 0 Then
                        mJustSelectedStaffCodes = New List(Of String)
                    End If
                    ' Reset before the row loop; after the loop its value picks which row is
                    ' flagged as last.
                    MAX_SHIFTS_FOR_DAY = 0
                    For iIndex As Integer = StartIndex To SHIFT_SELECTOR_COUNT - 1
                        RefreshShiftControlFromRoster(iIndex, False, If(JustSelectedStaffCodes, New List(Of String)))
                    Next
                    ' With MAX_SHIFTS_FOR_DAY at 0, row 0 is flagged only when exactly one row
                    ' passes the filter.
                    If MAX_SHIFTS_FOR_DAY > 0 OrElse miFilteredRowCount = 1 Then
                        mroShift(MAX_SHIFTS_FOR_DAY).mbIsLastRow = True
                        mroShift(MAX_SHIFTS_FOR_DAY).Refresh()
                    End If
                    UpdateDailyHours()
                    RecalcScrollMax()
                End If

                If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                    ' A normal roster sends the current day formatted with two string-table
                    ' formats; other roster types send an empty second value.
                    RaiseEvent DateSelected(Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), StringTable.StringTable.GetMessageText(246184)), Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), StringTable.StringTable.GetMessageText(219148)))
                Else
                    RaiseEvent DateSelected(Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), StringTable.StringTable.GetMessageText(246184)), "")
                End If
            End If

            RefreshSplitDepartment()
            UpdateAlertButton()
            ' The repaint is skipped while a capture is in progress.
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                Me.Refresh()
            End If
        End If
    End Sub

    Private Sub RefreshSplitDepartment()
        Dim iLine As Integer
        Dim sStaffCode As String
        Dim sHomeDepartment As String
        Dim sMatchedDepartment As String
        Dim iDept As Integer

        ' Departments for new splits are set only when departments exist, are in use, and the view
        ' is by day.
        If _comodFiles.Depts.Items.Count > 0 Then
            If _comodFiles.Depts.Use AndAlso Not mbRosterByEmployee Then
                For iLine = 0 To mroShift.Length - 1
                    If mroShift(iLine) IsNot Nothing Then
                        If msNewDepartmentFilter.Count = 0 Then
                            ' With no filter, new splits get an empty department.
                            mroShift(iLine).SetDepartmentForNewSplits("")
                        Else
                            sStaffCode = ""
                            ' miTopVisibleLine + iLine is the row's position in the filtered list;
                            ' rows past miFilteredRowCount are treated as having no staff.
                            If miTopVisibleLine + iLine < miFilteredRowCount Then
                                If mroShift(iLine).ShiftRef IsNot Nothing Then
                                    ' The value is read by a late-bound property get on the row's
                                    ' shift reference.
                                    sStaffCode = CStr(CallByName(mroShift(iLine).ShiftRef, LookupByIndex(67442), CallType.Get))
                                End If
                            End If

                            ' Rows with no staff get the first filtered department.
                            If sStaffCode = "" Then
                                mroShift(iLine).SetDepartmentForNewSplits(msNewDepartmentFilter(0))
                            Else
                                ' The first entry of the staff member's department list is taken
                                ' as the home department, so that list must not be empty.
                                sHomeDepartment = RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, sStaffCode)(0)
                                If RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, sStaffCode).Contains(msNewDepartmentFilter(0)) Then
                                    mroShift(iLine).SetDepartmentForNewSplits(msNewDepartmentFilter(0))
                                ElseIf StaffMemberCanWorkInDepartmentSpecifiedInDepartmentFilter(sStaffCode) Then
                                    sMatchedDepartment = ""
                                    ' When the staff member is not in the first filtered
                                    ' department, the home department is preferred if it is
                                    ' filtered. Otherwise the first filtered department the staff
                                    ' member belongs to is used. For example, with filter {A, B,
                                    ' C}, staff departments {D, C} and home D, D is not filtered,
                                    ' so the loop picks C.
                                    If msNewDepartmentFilter.Contains(sHomeDepartment) Then
                                        mroShift(iLine).SetDepartmentForNewSplits(sHomeDepartment)
                                    Else
                                        For iDept = 0 To msNewDepartmentFilter.Count - 1
                                            If RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, sStaffCode).Contains(msNewDepartmentFilter(iDept)) Then
                                                sMatchedDepartment = msNewDepartmentFilter(iDept)
                                                Exit For
                                            End If
                                        Next
                                        If sMatchedDepartment <> "" Then
                                            mroShift(iLine).SetDepartmentForNewSplits(sMatchedDepartment)
                                        Else
                                            ' If no filtered department matches, the fallback is
                                            ' the first filtered department.
                                            mroShift(iLine).SetDepartmentForNewSplits(msNewDepartmentFilter(0))
                                        End If
                                    End If
                                Else
                                    ' Staff who cannot work in any filtered department also get
                                    ' the first filtered department.
                                    mroShift(iLine).SetDepartmentForNewSplits(msNewDepartmentFilter(0))
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

End Class
End Namespace

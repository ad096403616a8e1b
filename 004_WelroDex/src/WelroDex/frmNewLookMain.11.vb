' Reacts to a change in the cboOptions drop-down before it takes effect, reading the selected item
' according to the current view mode. In alert view it compares the item with string table text to
' choose a new _alertLoadState or to open the hours or accruals dialog. In department view it
' switches the timesheet departments and may save them to local options. In payroll bureau view it
' applies a print setting or changes _departmentMode. A reload of the main view happens only at
' the end, and only if one of these state fields actually changed.
Imports CompressWrap.CloudMsg

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    Private Sub ProcessOptionSelection(ByVal sender As Object, ByVal previousIndex As Integer, ByVal selectedIndex As Integer, ByRef handled As Boolean) Handles cboOptions.SelectedIndexChanging
        ' Set only by the alert and payroll-mode branches, to whether the chosen state differs
        ' from the current one. Picking the state already active leaves it False, so no reload
        ' happens.
        Dim reload As Boolean = False

        Select Case _viewMode
            Case ViewMode.Alerts
                ' Items are matched by their displayed text, so the current state's group decides
                ' how an item is read. The entries 880528 and 880556 appear in the roster, leave
                ' and timesheet groups and map to that group's own pending or rejected state.
                Select Case _alertLoadState
                    Case AlertLoadState.AllAlerts, AlertLoadState.OpenAlerts, AlertLoadState.ClosedAlerts, AlertLoadState.ArchivedAlerts
                        Dim alertItem As Object = cboOptions.Items(selectedIndex)
                        ' The item is an Object compared with a String, so the = here is a
                        ' late-bound comparison. An item matching none of the entries leaves both
                        ' the state and reload unchanged.
                        If alertItem = StringTable.StringTable.GetMessageText(880620) Then
                            reload = (_alertLoadState <> AlertLoadState.AllAlerts)
                            _alertLoadState = AlertLoadState.AllAlerts
                        ElseIf alertItem = StringTable.StringTable.GetMessageText(880638) Then
                            reload = (_alertLoadState <> AlertLoadState.OpenAlerts)
                            _alertLoadState = AlertLoadState.OpenAlerts
                        ElseIf alertItem = StringTable.StringTable.GetMessageText(880660) Then
                            reload = (_alertLoadState <> AlertLoadState.ClosedAlerts)
                            _alertLoadState = AlertLoadState.ClosedAlerts
                        ElseIf alertItem = StringTable.StringTable.GetMessageText(880682) Then
                            reload = (_alertLoadState <> AlertLoadState.ArchivedAlerts)
                            _alertLoadState = AlertLoadState.ArchivedAlerts
                        End If

                    Case AlertLoadState.RosterAll, AlertLoadState.RosterPending, AlertLoadState.RosterApproved, AlertLoadState.RosterRejected
                        Dim rosterItem As Object = cboOptions.Items(selectedIndex)
                        If rosterItem = StringTable.StringTable.GetMessageText(880472) Then
                            reload = (_alertLoadState <> AlertLoadState.RosterAll)
                            _alertLoadState = AlertLoadState.RosterAll
                            ' The department filter is fetched here, but its result is not used.
                            GetRosterView().GetDepartmentFilter()
                        ElseIf rosterItem = StringTable.StringTable.GetMessageText(880528) Then
                            reload = (_alertLoadState <> AlertLoadState.RosterPending)
                            _alertLoadState = AlertLoadState.RosterPending
                        ElseIf rosterItem = StringTable.StringTable.GetMessageText(880544) Then
                            reload = (_alertLoadState <> AlertLoadState.RosterApproved)
                            _alertLoadState = AlertLoadState.RosterApproved
                        ElseIf rosterItem = StringTable.StringTable.GetMessageText(880556) Then
                            reload = (_alertLoadState <> AlertLoadState.RosterRejected)
                            _alertLoadState = AlertLoadState.RosterRejected
                        ElseIf rosterItem = StringTable.StringTable.GetMessageText(880570) Then
                            ' The roster hours dialog takes the group found by GetGroupAt for the
                            ' roster date. The leave and timesheet branches pass
                            ' _comodFiles.Groups.Current instead.
                            Dim hoursForm As New frmNewLookHours(GetRosterView().GetDepartmentFilter(), App.RosterHelpers.RosterDate, GetRosterView().GetRoster(), GetGroupAt(_comodFiles.Groups, App.RosterHelpers.RosterDate), True)
                            hoursForm.ShowDialog(Me)
                            ' Opening a dialog sets handled to True and exits before the reload
                            ' check, so _alertLoadState keeps its previous value.
                            handled = True
                            Exit Sub
                        ElseIf rosterItem = StringTable.StringTable.GetMessageText(880584) Then
                            Dim accrualsForm As New frmNewLookCheckAccruals(GetRosterView().GetRoster(), GetRosterView().GetDepartmentFilter())
                            accrualsForm.ShowDialog(Me)
                            handled = True
                            Exit Sub
                        End If

                    Case AlertLoadState.LeaveAll, AlertLoadState.LeavePending, AlertLoadState.LeaveRejected
                        Dim leaveItem As Object = cboOptions.Items(selectedIndex)
                        If leaveItem = StringTable.StringTable.GetMessageText(880488) Then
                            reload = (_alertLoadState <> AlertLoadState.LeaveAll)
                            _alertLoadState = AlertLoadState.LeaveAll
                        ElseIf leaveItem = StringTable.StringTable.GetMessageText(880528) Then
                            reload = (_alertLoadState <> AlertLoadState.LeavePending)
                            _alertLoadState = AlertLoadState.LeavePending
                        ElseIf leaveItem = StringTable.StringTable.GetMessageText(880556) Then
                            reload = (_alertLoadState <> AlertLoadState.LeaveRejected)
                            _alertLoadState = AlertLoadState.LeaveRejected
                        ElseIf leaveItem = StringTable.StringTable.GetMessageText(880570) Then
                            Dim hoursForm As New frmNewLookHours(GetRosterView().GetDepartmentFilter(), App.RosterHelpers.RosterDate, GetRosterView().GetRoster(), _comodFiles.Groups.Current, True)
                            hoursForm.ShowDialog(Me)
                            handled = True
                            Exit Sub
                        End If

                    Case AlertLoadState.TimesheetAll, AlertLoadState.TimesheetPending, AlertLoadState.TimesheetRejected
                        Dim timesheetItem As Object = cboOptions.Items(selectedIndex)
                        If timesheetItem = StringTable.StringTable.GetMessageText(880508) Then
                            reload = (_alertLoadState <> AlertLoadState.TimesheetAll)
                            _alertLoadState = AlertLoadState.TimesheetAll
                        ElseIf timesheetItem = StringTable.StringTable.GetMessageText(880528) Then
                            reload = (_alertLoadState <> AlertLoadState.TimesheetPending)
                            _alertLoadState = AlertLoadState.TimesheetPending
                        ElseIf timesheetItem = StringTable.StringTable.GetMessageText(880556) Then
                            reload = (_alertLoadState <> AlertLoadState.TimesheetRejected)
                            _alertLoadState = AlertLoadState.TimesheetRejected
                        ElseIf timesheetItem = StringTable.StringTable.GetMessageText(880570) Then
                            Dim hoursForm As New frmNewLookHours(GetRosterView().GetDepartmentFilter(), App.RosterHelpers.RosterDate, GetRosterView().GetRoster(), _comodFiles.Groups.Current, True)
                            hoursForm.ShowDialog(Me)
                            handled = True
                            Exit Sub
                        End If
                End Select

            Case ViewMode.Departments
                ' Runs only when departments are in use and at least one exists, and when
                ' multi-department mode is off or SitesWantSingleSelect returns True.
                If _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0 Then
                    If Not _comodFiles.GlobalSettings.Roster.MultiDepts OrElse SitesWantSingleSelect() Then
                        If GetBudgetList(Me) IsNot Nothing Then
                            Dim departments As New List(Of String)
                            Dim selectAll As Boolean = False
                            If selectedIndex <> -1 Then
                                ' An item equal to entry 211430 means every department. With
                                ' selectedIndex -1 nothing is selected and the list stays empty.
                                If cboOptions.Items(selectedIndex) = StringTable.StringTable.GetMessageText(211430) Then
                                    selectAll = True
                                End If
                            End If

                            If selectAll Then
                                ' The loop starts at 1, so item 0 is never added. For items [entry
                                ' 211430, "A", "B"], choosing item 0 gives departments = ["A",
                                ' "B"].
                                For index As Integer = 1 To cboOptions.Items.Count - 1
                                    departments.Add(CStr(cboOptions.Items(index)))
                                Next
                            ElseIf selectedIndex <> -1 AndAlso cboOptions.Items.Count <> 0 AndAlso Not cboOptions.Items(0) = "" Then
                                departments.Add(CStr(cboOptions.Items(selectedIndex)))
                            End If

                            ' The choice is saved only if SwitchDepartments returns True, and then
                            ' only in multi-department mode or when at most one department was
                            ' chosen.
                            If GetTimesheetView().SwitchDepartments(departments) Then
                                If _comodFiles.GlobalSettings.Roster.MultiDepts OrElse departments.Count <= 1 Then
                                    ' Local options are read again before the department list is
                                    ' set and saved. This way SaveLocalOptions writes the newly
                                    ' read options with only this field changed.
                                    _comodSerialise.ReadLocOpts(Me, "", "")
                                    _comodFiles.LocOpts.Time.LastSelectedEndOfDayDepartments = departments
                                    SaveLocalOptions(Me)
                                End If
                            End If
                        End If
                    End If
                End If

            Case ViewMode.PayrollBureau
                If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                    If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        ' The overlay is shown while the setting is applied and is disposed by the
                        ' Using block, even if ApplyStringSetting throws. At a bureau location the
                        ' item must be an OptionItem, and its Code is what gets applied.
                        Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                            Dim itm As OptionItem = cboOptions.Items(selectedIndex)
                            ApplyStringSetting(_printSettings, itm.Code)
                        End Using
                    ElseIf cboOptions.Items(selectedIndex) = StringTable.StringTable.GetMessageText(880714) Then
                        ' Outside a bureau location, the 880714 and 880728 entries switch between
                        ' payroll and non-payroll department mode. They trigger a reload only when
                        ' the mode really changes.
                        reload = (_departmentMode <> DeptMode.Payroll)
                        _departmentMode = DeptMode.Payroll
                    ElseIf cboOptions.Items(selectedIndex) = StringTable.StringTable.GetMessageText(880728) Then
                        reload = (_departmentMode <> DeptMode.NonPayroll)
                        _departmentMode = DeptMode.NonPayroll
                    End If
                End If
        End Select

        ' The department and bureau-location branches never set reload. LoadMainView therefore
        ' runs only after an alert state or department mode change, and it is given Date.MinValue
        ' for both dates.
        If reload Then
            LoadMainView(Date.MinValue, Date.MinValue)
        End If
    End Sub

End Class
End Namespace

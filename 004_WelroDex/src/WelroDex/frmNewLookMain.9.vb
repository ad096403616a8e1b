' Swaps the content shown in the main window's panel to match the current view mode and its
' sub-state. LoadMainView works in two passes. First it closes every embedded form or view that
' does not belong to the new mode and clears its stored reference. Then it builds and docks the
' form the mode needs, reusing one that survived the first pass. The state fields _viewMode,
' _alertLoadState, _currentState and _departmentMode must be set before the call, and the
' timesheet detail path resets them and calls itself again when opening fails.
Imports WelroDex.Cloud.Session


Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both dates are only read in the timesheet detail branch. A Date parameter defaulting to
    ''' Nothing becomes Date.MinValue, so a call without arguments formats and passes 1 January of
    ''' year 1 there.
    ''' </summary>
    Private Sub LoadMainView(Optional TimesheetStartDate As Date = Nothing, Optional TimesheetEndDate As Date = Nothing)
        ' The overlay stays up for the whole rebuild and is disposed at End Using, including on
        ' each early Return. A recursive call nests a second overlay inside this one.
        Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            pnlMain.BackgroundImage = Nothing
            nlbTitle.Visible = False

            ' The teardown pass runs before the Select below because the build code only creates a
            ' form when its getter returns Nothing. A form left open here is reused as it is; a
            ' form closed here is rebuilt.
            If _viewMode <> ViewMode.Payroll AndAlso GetPayrollForm() IsNot Nothing Then
                GetPayrollForm().Close()
                ' After closing, Nothing is handed to the same call that later installs a new
                ' form, so the Is Nothing check in the Payroll case builds a fresh one.
                OpenPayrollApi(Me, Nothing)
            End If

            ' Roster sub-forms are kept only while both the mode and the roster sub-state still
            ' match. For example, moving from Roster/RosterList to Roster/TemplateList closes the
            ' roster list but keeps an open template list.
            If (_viewMode <> ViewMode.Roster OrElse _alertLoadState <> AlertLoadState.RosterList) AndAlso GetRosterListForm() IsNot Nothing Then
                GetRosterListForm().Close()
                OpenRosterList(Me, Nothing)
            End If

            If (_viewMode <> ViewMode.Roster OrElse _alertLoadState <> AlertLoadState.TemplateList) AndAlso GetTemplateListForm() IsNot Nothing Then
                GetTemplateListForm().Close()
                OpenTemplateList(Me, Nothing)
            End If

            If (_viewMode <> ViewMode.Roster OrElse _alertLoadState <> AlertLoadState.RotationList) AndAlso GetRotationListForm() IsNot Nothing Then
                GetRotationListForm().Close()
                ShowRotationList(Me, Nothing)
            End If

            If (_viewMode <> ViewMode.Roster OrElse _alertLoadState <> AlertLoadState.LeaveTemplates) AndAlso GetLeaveTemplateListForm() IsNot Nothing Then
                GetLeaveTemplateListForm().Close()
                SetLeaveTemplateListForm(Nothing)
            End If

            ' The timesheet list and detail view are each kept only for their own DisplayState. A
            ' state change from Detail to List therefore closes the detail view here.
            If (_viewMode <> ViewMode.Timesheet OrElse _currentState <> DisplayState.List) AndAlso GetTimesheetListForm() IsNot Nothing Then
                GetTimesheetListForm().Close()
                OpenTimesheetList(Me, Nothing)
            End If

            If (_viewMode <> ViewMode.Timesheet OrElse _currentState <> DisplayState.Detail) AndAlso GetTimesheetView() IsNot Nothing Then
                GetTimesheetView().Close()
                SetTimesheetView(Nothing)
            End If

            ' The staff form's wrapped StaffList has to be read before Close. It is stored in
            ' _comodFiles.StaffAPI and converted for printing into App.RosterHelpers.CurrentStaff.
            If (_viewMode <> ViewMode.Staff OrElse _departmentMode <> DeptMode.Payroll) AndAlso _printSettings IsNot Nothing Then
                _comodFiles.StaffAPI = CType(GetWrappedObject(_printSettings), ObsaTo.Core.StaffList)
                App.RosterHelpers.CurrentStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(_comodFiles.StaffAPI)
                _printSettings.Close()
                _printSettings = Nothing
            End If

            If (_viewMode <> ViewMode.Staff OrElse _departmentMode <> DeptMode.NonPayroll) AndAlso StaffNonPayrollForm IsNot Nothing Then
                StaffNonPayrollForm.Close()
                StaffNonPayrollForm = Nothing
            End If

            If _viewMode <> ViewMode.Reports AndAlso ReportsForm IsNot Nothing Then
                ReportsForm.Close()
                ReportsForm = Nothing
            End If

            If _viewMode <> ViewMode.ClockTimes AndAlso ClockListForm IsNot Nothing Then
                ClockListForm.Close()
                ClockListForm = Nothing
            End If

            ' The build pass. Each list-style form is created only when absent; it then clears
            ' pnlMain, becomes a non-top-level child docked to fill the panel and takes this
            ' window's BackColor.
            Select Case _viewMode
                Case ViewMode.Payroll
                    If GetPayrollForm() Is Nothing Then
                        pnlMain.Controls.Clear()
                        OpenPayrollApi(Me, New frmNewLookPayroll_API())
                        GetPayrollForm().TopLevel = False
                        GetPayrollForm().Parent = pnlMain
                        GetPayrollForm().Dock = DockStyle.Fill
                        GetPayrollForm().Visible = True
                    End If

                Case ViewMode.Roster
                    Select Case _alertLoadState
                        Case AlertLoadState.RosterList
                            DisposeOldUCTRosterControl()
                            If GetRosterListForm() Is Nothing Then
                                pnlMain.Controls.Clear()
                                OpenRosterList(Me, New frmNewLookRosterList())
                                GetRosterListForm().TopLevel = False
                                GetRosterListForm().Parent = pnlMain
                                GetRosterListForm().BackColor = Me.BackColor
                                GetRosterListForm().Dock = DockStyle.Fill
                                GetRosterListForm().Show()
                                ' TSDates is passed in empty and read afterwards, so the call
                                ' supplies its contents alongside the returned roster dates.
                                Dim TSDates As New List(Of String)
                                Dim RosterDates As List(Of String) = _comodMain.GetRosterFileDates(Me, Nothing, False, False, False, True, modSession.enumStatus.OK, True, True, TSDates)
                                GetRosterListForm().RefreshList(RosterDates, TSDates)
                            End If
                            ' This runs whether or not the list was just built, so the roster
                            ' control is refreshed even when an existing list form is reused.
                            DisposeOldUCTRosterControl()
                            GetUCTRosterControl()

                        Case AlertLoadState.TemplateList
                            If GetTemplateListForm() Is Nothing Then
                                pnlMain.Controls.Clear()
                                OpenTemplateList(Me, New frmNewLookTemplateList())
                                GetTemplateListForm().TopLevel = False
                                GetTemplateListForm().Parent = pnlMain
                                GetTemplateListForm().BackColor = Me.BackColor
                                GetTemplateListForm().Dock = DockStyle.Fill
                                GetTemplateListForm().Show()
                                Dim TSDates As New List(Of String)
                                Dim DotNetDates As List(Of String) = _comodMain.GetRosterFileDates(Me, Nothing, False, False, False, True, modSession.enumStatus.OK, True, True, TSDates)
                                ' The loop walks backwards so that RemoveAt does not shift
                                ' unvisited items. With three entries it checks index 2, then 1,
                                ' then 0; removing index 1 only moves index 2, which has already
                                ' been checked.
                                For index As Integer = TSDates.Count - 1 To 0 Step -1
                                    If TSDates(index).Contains(CStr(GetResourceByIndex(837146))) Then
                                        TSDates.RemoveAt(index)
                                    End If
                                Next
                                GetTemplateListForm().RefreshList(DotNetDates, TSDates)
                            End If
                            DisposeOldUCTRosterControl()
                            GetUCTRosterControl()

                        Case AlertLoadState.RotationList
                            If GetRotationListForm() Is Nothing Then
                                pnlMain.Controls.Clear()
                                SetRotationListForm(New frmNewLookRotationList())
                                GetRotationListForm().TopLevel = False
                                GetRotationListForm().Parent = pnlMain
                                GetRotationListForm().BackColor = Me.BackColor
                                GetRotationListForm().Dock = DockStyle.Fill
                                GetRotationListForm().Show()
                                GetRotationListForm().RefreshList()
                            End If
                            DisposeOldUCTRosterControl()
                            GetUCTRosterControl()

                        ' All three roster sub-states share the same view and differ only in the
                        ' title text. The period title includes _retryCount as text.
                        Case AlertLoadState.Roster, AlertLoadState.MyRoster, AlertLoadState.PeriodRoster
                            If _alertLoadState = AlertLoadState.Roster Then
                                nlbTitle.Text = CStr(GetResourceByIndex(779372) & IIf(_comodFiles.GarviDex.FortnightlyTimesheet, GetResourceByIndex(125882), GetResourceByIndex(125904)) & GetResourceByIndex(125916) & Format(App.RosterHelpers.RosterDate, CStr(GetResourceByIndex(247118))))
                                nlbTitle.Visible = True
                            ElseIf _alertLoadState = AlertLoadState.MyRoster Then
                                nlbTitle.Text = _loggedInUser & CStr(GetResourceByIndex(764808))
                                nlbTitle.Visible = True
                            ElseIf _alertLoadState = AlertLoadState.PeriodRoster Then
                                nlbTitle.Text = CStr(If(_comodFiles.GarviDex.FortnightlyRoster, GetResourceByIndex(247068), GetResourceByIndex(247056))) & CStr(GetResourceByIndex(4832)) & CStr(_retryCount) & CStr(GetResourceByIndex(880766))
                                nlbTitle.Visible = True
                            End If
                            ' Unlike the list forms, the roster view is not rebuilt and pnlMain is
                            ' not cleared. It is reparented and brought to the front, so any older
                            ' controls remain underneath it.
                            InvokeAction(GetRosterView())
                            GetRosterView().SetParent(pnlMain)
                            GetRosterView().Dock = DockStyle.Fill
                            GetRosterView().BringToFront()

                        ' Budget, chart and sales all draw on the roster view's current data and
                        ' API objects. Each control is reparented and re-initialised every time
                        ' its case runs.
                        Case AlertLoadState.Budget, AlertLoadState.MyBudget, AlertLoadState.PeriodBudget
                            BudgetControl.Parent = pnlMain
                            BudgetControl.Dock = DockStyle.Fill
                            BudgetControl.BringToFront()
                            BudgetControl.Initialise(DirectCast(GetRosterData(GetRosterView()), clRoster), GetRosterView().GetRosterAPIv1_0(), GetRosterView().GetRosterAPIv2_0(), GetRosterView().GetDepartmentFilter())
                            BudgetControl.Show()

                        Case AlertLoadState.Chart
                            _chartModel.Parent = pnlMain
                            _chartModel.Dock = DockStyle.Fill
                            _chartModel.BringToFront()
                            ' The chart alone also receives the panel's current width and height,
                            ' read at this moment.
                            _chartModel.LoadRoster(DirectCast(GetRosterData(GetRosterView()), clRoster), GetRosterView().GetRosterAPIv1_0(), GetRosterView().GetRosterAPIv2_0(), pnlMain.Width, pnlMain.Height)
                            _chartModel.Show()

                        Case AlertLoadState.Sales, AlertLoadState.MySales, AlertLoadState.PeriodSales
                            SalesControl.Parent = pnlMain
                            SalesControl.Dock = DockStyle.Fill
                            SalesControl.BringToFront()
                            SalesControl.Initialise(DirectCast(GetRosterData(GetRosterView()), clRoster), GetRosterView().GetRosterAPIv1_0(), GetRosterView().GetRosterAPIv2_0(), GetRosterView().GetDepartmentFilter())
                            SalesControl.Show()

                        Case AlertLoadState.LeaveTemplates
                            If GetLeaveTemplateListForm() Is Nothing Then
                                pnlMain.Controls.Clear()
                                SetLeaveTemplateListForm(New frmNewLookLeaveTemplateList())
                                GetLeaveTemplateListForm().TopLevel = False
                                GetLeaveTemplateListForm().Parent = pnlMain
                                GetLeaveTemplateListForm().BackColor = Me.BackColor
                                GetLeaveTemplateListForm().Dock = DockStyle.Fill
                                GetLeaveTemplateListForm().Show()
                                ReloadLeaveTemplates(GetLeaveTemplateListForm())
                            End If
                            DisposeOldUCTRosterControl()
                            GetUCTRosterControl()
                    End Select

                Case ViewMode.Timesheet
                    ' Every timesheet visit renews the roster control before branching on
                    ' DisplayState, whereas the list branch only builds the form when it is
                    ' absent.
                    DisposeOldUCTRosterControl()
                    GetUCTRosterControl()
                    Select Case _currentState
                        Case DisplayState.List
                            If GetTimesheetListForm() Is Nothing Then
                                pnlMain.Controls.Clear()
                                OpenTimesheetList(Me, New frmNewLookTimesheetList())
                                GetTimesheetListForm().TopLevel = False
                                GetTimesheetListForm().Parent = pnlMain
                                GetTimesheetListForm().BackColor = Me.BackColor
                                GetTimesheetListForm().Dock = DockStyle.Fill
                                GetTimesheetListForm().Show()
                                GetTimesheetListForm().RefreshList(_comodMain.GetTimesheetFileDates(Me, True, True, modSession.enumStatus.OK, True))
                            End If

                        Case DisplayState.Detail
                            ' The title is set even when an existing detail view is reused, and it
                            ' uses TimesheetStartDate as passed. For a call without dates, that is
                            ' Date.MinValue.
                            nlbTitle.Text = CStr(GetResourceByIndex(880788) & IIf(_comodFiles.GarviDex.FortnightlyTimesheet, GetResourceByIndex(125882), GetResourceByIndex(125904)) & GetResourceByIndex(125916) & Format(TimesheetStartDate, CStr(GetResourceByIndex(247118))))
                            nlbTitle.Visible = True
                            If GetTimesheetView() Is Nothing Then
                                pnlMain.Controls.Clear()
                                Dim SelectedDepts As New List(Of String)
                                RefreshOptionsView(False)
                                ' Departments are gathered only when end of day is per department;
                                ' otherwise the list stays empty. With multi-select, items A, B
                                ' and C, and only B checked, the list is [B]; with none checked it
                                ' is [A, B, C]; with single select it is the combo's text.
                                If _comodFiles.GarviDex.EndOfDayByDepartment Then
                                    If _comodFiles.GlobalSettings.Roster.MultiDepts AndAlso Not SitesWantSingleSelect() Then
                                        If cboOptions.CheckedItems.Count = 0 Then
                                            For itemIndex As Integer = 0 To cboOptions.Items.Count - 1
                                                SelectedDepts.Add(CStr(cboOptions.Items(itemIndex)))
                                            Next
                                        Else
                                            For checkedIndex As Integer = 0 To cboOptions.CheckedItems.Count - 1
                                                SelectedDepts.Add(cboOptions.CheckedItems(checkedIndex))
                                            Next
                                        End If
                                    Else
                                        SelectedDepts.Add(cboOptions.Text)
                                    End If
                                End If

                                ' The result of ValidateInputString on the session user name
                                ' decides which of the two timesheet view classes is built; both
                                ' receive the same department list.
                                If ValidateInputString(modSession.Username) Then
                                    ShowTimesheet(Me, New frmNewLookTimesheet_API_Faster(SelectedDepts))
                                Else
                                    ShowTimesheet(Me, New frmNewLookTimesheet_API(SelectedDepts))
                                End If

                                If Not IsReferenceType(GetTimesheetView()) Then
                                    Return
                                End If

                                GetTimesheetView().TopLevel = False
                                GetTimesheetView().Parent = pnlMain
                                ' pnlMain.Size is applied before docking. Converting Point(0, 0)
                                ' gives Size.Empty, which in WinForms removes the minimum and
                                ' maximum size limits.
                                DirectCast(GetTimesheetView(), Form).Size = pnlMain.Size
                                DirectCast(GetTimesheetView(), Form).MinimumSize = CType(New Point(0, 0), Size)
                                DirectCast(GetTimesheetView(), Form).MaximumSize = CType(New Point(0, 0), Size)

                                ' If the period cannot be opened, the state is set to the
                                ' timesheet list and the method calls itself. That call's teardown
                                ' closes this detail view, because _currentState is no longer
                                ' Detail, and then builds the list.
                                If Not OpenTimesheetForPeriod(GetTimesheetView(), TimesheetStartDate, TimesheetEndDate) Then
                                    _viewMode = ViewMode.Timesheet
                                    _currentState = DisplayState.List
                                    LoadMainView()
                                    Return
                                End If

                                ' The view can be gone after opening, either as Nothing or
                                ' disposed. Both outcomes fall back to the list in the same way as
                                ' a failed open.
                                Try
                                    If GetTimesheetView() Is Nothing Then
                                        _viewMode = ViewMode.Timesheet
                                        _currentState = DisplayState.List
                                        LoadMainView()
                                    Else
                                        GetTimesheetView().Dock = DockStyle.Fill
                                        GetTimesheetView().Visible = True
                                    End If

                                Catch ex As ObjectDisposedException
                                    'some kind of error happens here, and as a band aid, go back to the timesheet list
                                    _viewMode = ViewMode.Timesheet
                                    _currentState = DisplayState.List
                                    LoadMainView()
                                End Try
                                ' Return leaves the Using block, which disposes the overlay, and
                                ' skips the final RefreshOptionsView. The options were already
                                ' refreshed at the start of this branch, and the fallback paths
                                ' refresh them in their own recursive call.
                                Return
                            End If
                    End Select

                Case ViewMode.Staff
                    DisposeOldUCTRosterControl()
                    GetUCTRosterControl()
                    ' Staff content needs MODIFY_STAFF_LIST permission. The non-payroll form is
                    ' chosen only for a centralised payroll bureau set-up viewed from a non-bureau
                    ' location in NonPayroll mode; every other case uses the staff form held in
                    ' _printSettings.
                    If IsPermitted(_comodFiles.Access, enumUserPerm.MODIFY_STAFF_LIST) Then
                        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso _departmentMode = DeptMode.NonPayroll Then
                            If StaffNonPayrollForm Is Nothing Then
                                pnlMain.Controls.Clear()
                                StaffNonPayrollForm = New frmNewLookStaffNonPayroll_API()
                                StaffNonPayrollForm.TopLevel = False
                                StaffNonPayrollForm.Parent = pnlMain
                                StaffNonPayrollForm.BackColor = Me.BackColor
                                StaffNonPayrollForm.Dock = DockStyle.Fill
                                StaffNonPayrollForm.Show()
                                ' Messages are pumped until the form reports itself shown, so the
                                ' UI keeps processing events while the method waits here.
                                Do Until IsNewLookFormShown(StaffNonPayrollForm)
                                    My.Application.DoEvents()
                                Loop
                            End If
                        Else
                            If _printSettings Is Nothing Then
                                pnlMain.Controls.Clear()
                                _printSettings = New RosterForms3.NewLookStaffForm()
                                _printSettings.TopLevel = False
                                _printSettings.Parent = pnlMain
                                _printSettings.BackColor = Me.BackColor
                                _printSettings.Dock = DockStyle.Fill
                                _printSettings.Show()
                                Do Until CheckStateFlag(_printSettings)
                                    My.Application.DoEvents()
                                Loop
                            End If
                        End If
                    Else
                        ' Without permission, only a message is shown. The teardown pass has
                        ' already closed any staff forms, and nothing new is added to the panel.
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceByIndex(880828)), MsgBoxStyle.OkOnly, Nothing)
                    End If

                Case ViewMode.ClockTimes
                    DisposeOldUCTRosterControl()
                    GetUCTRosterControl()
                    ' Access is granted unless the DENY flag is set, and admin users or system
                    ' engineers pass regardless of it.
                    If Not IsPermitted(_comodFiles.Access, enumUserPerm.DENY_MODIFY_CLOCK_TIMES) OrElse IsAdminUser(_comodFiles.Access) OrElse _comodFiles.Access.IsSystemEngineer Then
                        ' An existing clock list is closed first, so the check below always builds
                        ' a new one. Each visit therefore shows a freshly loaded list without a
                        ' border.
                        If ClockListForm IsNot Nothing Then
                            ClockListForm.Close()
                            ClockListForm = Nothing
                        End If
                        If ClockListForm Is Nothing Then
                            pnlMain.Controls.Clear()
                            ClockListForm = New frmNewLookClockListForRoster()
                            ClockListForm.FormBorderStyle = FormBorderStyle.None
                            ClockListForm.TopLevel = False
                            ClockListForm.Parent = pnlMain
                            ClockListForm.BackColor = Me.BackColor
                            ClockListForm.Dock = DockStyle.Fill
                            ClockListForm.Show()
                        End If
                    End If

                Case ViewMode.Reports
                    DisposeOldUCTRosterControl()
                    GetUCTRosterControl()
                    ' Reports use the same deny-unless-admin rule as clock times, but an existing
                    ' reports form is reused rather than rebuilt.
                    If Not IsPermitted(_comodFiles.Access, enumUserPerm.DENY_ACCESS_REPORT) OrElse IsAdminUser(_comodFiles.Access) OrElse _comodFiles.Access.IsSystemEngineer Then
                        If ReportsForm Is Nothing Then
                            pnlMain.Controls.Clear()
                            ReportsForm = New frmNewLookReports()
                            ReportsForm.TopLevel = False
                            ReportsForm.Parent = pnlMain
                            ReportsForm.BackColor = Me.BackColor
                            ReportsForm.Dock = DockStyle.Fill
                            ReportsForm.Show()
                        End If
                    Else
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceByIndex(880828)), MsgBoxStyle.OkOnly, Nothing)
                    End If
            End Select
        End Using

        ' This runs after the overlay is disposed, and only on paths that reach the end without
        ' returning early.
        RefreshOptionsView(False)
    End Sub

End Class
End Namespace

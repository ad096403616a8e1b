' Keeps the roster form's department checklist and its saved selection in step, and rebuilds the
' roster when the user picks a new start date. Checking the item whose text matches message 419118
' ticks or clears every other item. Other items add or remove single names in
' _selectedDepartments. When access is restricted, an empty selection falls back to the logged-in
' user's accessible departments. The handler detaches itself around each programmatic
' SetItemChecked. RefreshRosterData blocks roster refreshes, reloads roster and leave data from
' the create dialog's choices, and then saves both roster objects through SyncRosters.
Imports WelroDex
Imports WelroDex._comodFiles

Namespace RosterForms
    Partial Friend Class RosterForm
        Inherits System.Windows.Forms.Form

        Private Sub OnDepartmentItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) _
            Handles UctComboboxChecklist1.ItemCheck

            ' Nothing is tracked unless _allDepartments is True, and the list is created lazily so
            ' that the Contains and Clear calls below never meet Nothing.
            If Not _allDepartments Then Exit Sub

            If _selectedDepartments Is Nothing Then
                _selectedDepartments = New List(Of String)
            End If

            If UctComboboxChecklist1.Items(e.Index) = StringTable.StringTable.GetMessageText(419118) Then
                ' Detached so that the SetItemChecked calls below do not fire this handler again
                ' for each item; it is reattached once the branch ends.
                RemoveHandler UctComboboxChecklist1.ItemCheck, AddressOf OnDepartmentItemCheck

                For itemIndex As Integer = 1 To UctComboboxChecklist1.Items.Count - 1
                    ' Item 0 is skipped, and CBool maps Checked to True and Unchecked to False, so
                    ' every other item takes the new state.
                    UctComboboxChecklist1.SetItemChecked(itemIndex, CBool(e.NewValue))
                Next

                'if the combobox has been checked
                If e.NewValue = CheckState.Checked Then
                    For itemIndex As Integer = 1 To UctComboboxChecklist1.Items.Count - 1
                        If Not _selectedDepartments.Contains(CStr(UctComboboxChecklist1.Items(itemIndex))) Then
                            'add the element to the array
                            _selectedDepartments.Add(CStr(UctComboboxChecklist1.Items(itemIndex)))
                        End If
                    Next
                Else
                    ' After a clear-all, a user limited to some departments keeps their accessible
                    ' ones, so the selection is not left empty for them.
                    _selectedDepartments.Clear()
                    If Not Access.AllDepartmentsAccessible() Then
                        If HasInaccessibleDepartments() Then
                            For deptIndex As Integer = 0 To Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                                If Not _selectedDepartments.Contains(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(deptIndex)) Then
                                    _selectedDepartments.Add(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(deptIndex))
                                End If
                            Next
                        End If
                    End If
                End If

                AddHandler UctComboboxChecklist1.ItemCheck, AddressOf OnDepartmentItemCheck
            Else
                If UctComboboxChecklist1.CheckedItems.Count = 0 Then
                    _selectedDepartments.Clear()
                End If

                If e.Index <> 0 Then
                    'if the combobox has been checked
                    If e.NewValue = CheckState.Checked Then
                        If Not _selectedDepartments.Contains(CStr(UctComboboxChecklist1.Items(e.Index))) Then
                            'add the element to the array
                            _selectedDepartments.Add(CStr(UctComboboxChecklist1.Items(e.Index)))
                        End If
                    Else
                        'if the element has been unchecked
                        'remove the element from the array
                        For t As Integer = _selectedDepartments.Count - 1 To 0 Step -1
                            ' The loop runs backwards so that RemoveAt does not shift entries not
                            ' yet visited, and every matching duplicate is removed.
                            If UctComboboxChecklist1.Items(e.Index) = _selectedDepartments(t) Then
                                _selectedDepartments.RemoveAt(t)
                            End If
                        Next
                    End If

                    ' This is the same fallback as in the clear-all branch: when access is
                    ' restricted, an empty selection becomes the user's accessible departments.
                    If _selectedDepartments.Count = 0 Then
                        If Not Access.AllDepartmentsAccessible() Then
                            If HasInaccessibleDepartments() Then
                                For deptIndex As Integer = 0 To Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                                    If Not _selectedDepartments.Contains(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(deptIndex)) Then
                                        _selectedDepartments.Add(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(deptIndex))
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If

            ' The sorting, saving, filtering and item 0 update below run only while
            ' _departmentsLoading is True.
            If Not _departmentsLoading Then Exit Sub

            _selectedDepartments.Sort(AddressOf CompareChecklistItems)
            _comodSerialise.ReadLocOpts(Me, "", "")

            ' For example, 6 selected out of 6 departments gives True, and the saved list is then
            ' kept unless the restricted-user branch below rebuilds it.
            LocOpts.Roster.AllDepartmentsSelected = _selectedDepartments.Count = GarviDex.Departments.Count

            If Not LocOpts.Roster.AllDepartmentsSelected AndAlso _selectedDepartments.Count <> 0 Then
                LocOpts.Roster.LastSelectedDepartments = _selectedDepartments
            ElseIf Not Access.AllDepartmentsAccessible() Then
                ' Restricted users on the main site get their accessible departments stored,
                ' without duplicates, in a fresh list.
                If App.RosterHelpers.DefaultSiteName = Access.MainSiteName Then
                    LocOpts.Roster.LastSelectedDepartments = New List(Of String)
                    For deptIndex As Integer = 0 To Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Count - 1
                        If Not LocOpts.Roster.LastSelectedDepartments.Contains(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(deptIndex)) Then
                            LocOpts.Roster.LastSelectedDepartments.Add(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments(deptIndex))
                        End If
                    Next
                End If
            End If

            SaveFormLayout(Me)
            ' The filter runs after the options are saved, so it sees the sorted selection.
            ApplyDepartmentFilter(False)

            ' Item 0 is shown checked only when every other item is selected, for example 5 items
            ' with 4 selected; the handler is detached so this does not re-run the select-all
            ' branch.
            If _selectedDepartments.Count = UctComboboxChecklist1.Items.Count - 1 Then
                RemoveHandler UctComboboxChecklist1.ItemCheck, AddressOf OnDepartmentItemCheck
                UctComboboxChecklist1.SetItemChecked(0, True)
                AddHandler UctComboboxChecklist1.ItemCheck, AddressOf OnDepartmentItemCheck
            Else
                RemoveHandler UctComboboxChecklist1.ItemCheck, AddressOf OnDepartmentItemCheck
                UctComboboxChecklist1.SetItemChecked(0, False)
                AddHandler UctComboboxChecklist1.ItemCheck, AddressOf OnDepartmentItemCheck
            End If
        End Sub

        Private Sub RefreshRosterData()
            Dim rosterStartDate As DateTime

            ' The DelayCursor is disposed when the Using block ends, including on the early Return
            ' when ConfirmSaveChanges gives False.
            Using cur As New DelayCursor(Me)
                If Not ConfirmSaveChanges() Then
                    Return
                End If

                ' This starting value is replaced by the dialog's chosen date when the roster is
                ' rebuilt.
                rosterStartDate = Now

                Dim frmCreate As New RosterDialogs.CreateRosterForm(_comodMain.GetRosterFileDates(Me, App.RosterHelpers.RosterDate, App.RosterHelpers.IsLocked, False, False, False, WelroDex.Cloud.Session.modSession.enumStatus.None, True, False, Nothing), App.RosterHelpers.GetTemplateNames(Me, False), False)
                frmCreate.ShowDialog(Me)

                With frmCreate
                    ' The roster is rebuilt only when _proceedWithSave is False; refreshes stay
                    ' blocked until UnblockRefreshCalls at the end of this branch.
                    If Not ._proceedWithSave Then
                        BlockRefreshCalls(GetRosterControl())

                        If Access.LoadAllSites Then
                            ' With all sites loaded, the entries are emptied before RunSiteSync
                            ' fills them for the chosen start date.
                            App.RosterHelpers.RosterEntries = New List(Of App.RosterHelpers.RosterEntry)
                            RunSiteSync(.SelectedStartDate)
                        End If

                        ShowRoster(.SelectedStartDate, ._resetNames, .PreviousRosterDate, .CopyNames, ._templateRadioSelected, .TemplateName)

                        rosterStartDate = .SelectedStartDate
                        ' Leave dates load for the calendar year of the chosen start date. The
                        ' form must then implement ILeaveView, or CType throws, before it
                        ' repopulates its leave view.
                        _comodMain.LoadLeaveDates(App.RosterHelpers.CurrentStaff, Nothing, rosterStartDate.Year.ToString(), False, False)
                        CType(GetFormInstance(Me), ILeaveView).populateLeave()

                        ' Undo and redo history is reset against the newly shown roster before
                        ' that roster is saved.
                        ResetUndoRedo(_comodMain.rstUndoRedo)
                        SyncRosters()
                        UnblockRefreshCalls(GetRosterControl(), True)
                    End If
                End With

                ' This runs whether or not the roster was rebuilt, but not when ConfirmSaveChanges
                ' returned False.
                RunStartupTasks()
            End Using
        End Sub

        Private Sub SyncRosters()
            ' Saves both the legacy and the current roster objects together with the current
            ' roster type.
            App.RosterHelpers.SaveRoster(Me, _legacyRoster, _currentRoster2, App.RosterHelpers.RosterType)
        End Sub
    End Class
End Namespace

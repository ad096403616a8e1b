' Maintains the roster editor's department picker and the department filter that follows from it.
' LoadDepartments fills cboDepartments from the full department list, narrowed by the logged-in
' user's access, ticks the remembered departments, adds a leading message 211430 entry in
' single-department mode and then hands off to BuildDepartmentFilter. BuildDepartmentFilter and
' OnDepartmentItemCheck both rewrite msNewDepartmentFilter, the shared list of departments in
' effect, and fall back to the user's accessible departments when it would otherwise be empty. The
' check handler ends in LoadDepartmentFilter, while BuildDepartmentFilter refreshes labels and
' search text and finally UpdateDeleteButton, whose caption depends on how the filter compares
' with the listed departments.
Imports WelroDex
Imports WelroDex.modEnums

Namespace RosterForms2
    Partial Friend Class RosterEditor
        Inherits WelroDex.uctRosterAPIv2_0

        ''' <summary>
        ''' Refreshes the list of departments that can be selected
        ''' </summary>
        Public Sub LoadDepartments(ByVal ConnectionDown As Boolean)
            Dim sTemp As String
            Dim D As New List(Of String)
            Dim i As Integer
            Dim iOldCount As Integer
            Dim blnCheckedItem As Boolean

            ' Both the combo and _selectedDepartments are rebuilt from scratch, so repeated calls
            ' don't accumulate entries.
            cboDepartments.Items.Clear()
            _selectedDepartments = New List(Of String)
            ' D is the logged-in user's accessible department list; when it is empty the loop
            ' below skips no departments.
            D = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments
            iOldCount = _comodFiles.GarviDex.Departments.Count - 1

            For i = 0 To iOldCount
                sTemp = _comodFiles.GarviDex.Departments(i).Name
                ' System engineer users and users with an empty access list see every department;
                ' others are listed only if they pass the two checks below.
                If IsSystemEngineerUser(_comodFiles.Access) = False Then
                    If D.Count <> 0 Then
                        If _comodFiles.Access.RestrictDepartments = False Then Continue For
                        If D.Contains(sTemp) = False Then Continue For
                    End If
                End If
                ' A department starts ticked when it is among the last selected departments saved
                ' in the local options.
                blnCheckedItem = _comodFiles.LocOpts.Roster.LastSelectedDepartments.Contains(sTemp)
                cboDepartments.AddItem(sTemp, blnCheckedItem)
                ' _selectedDepartments receives every listed department, ticked or not.
                _selectedDepartments.Add(sTemp)
                SetComboItemChecked(cboDepartments, cboDepartments.Items.Count - 1, blnCheckedItem)
            Next i

            ' In single-department mode a message 211430 entry is inserted at index 0 ahead of the
            ' departments, but only when at least one department was listed.
            If cboDepartments.Items.Count > 0 Then
                If _comodFiles.GlobalSettings.Roster.MultiDepts = False Then
                    cboDepartments.InsertItem(0, StringTable.StringTable.GetMessageText(211430), True)
                End If
            End If

            ' With no departments listed the picker is hidden and no filter is built.
            If cboDepartments.Items.Count <= 0 Then
                cboDepartments.Visible = False
                Exit Sub
            End If

            ' Single-department mode selects the remembered department when exactly one was saved,
            ' otherwise index 0, which is the 211430 entry inserted above.
            If _comodFiles.GlobalSettings.Roster.MultiDepts = False Then
                If _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count = 1 Then
                    cboDepartments.SelectedItem = _comodFiles.LocOpts.Roster.LastSelectedDepartments(0)
                Else
                    cboDepartments.SelectedIndex = 0
                End If
            End If

            If IsNothing(_comodFiles.LocOpts.Roster.LastSelectedDepartments) Then Exit Sub

            ' With nothing remembered and the all-departments flag clear, the method stops here
            ' for users who can access all departments, so no filter is built for them.
            If _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count <= 0 Then
                If _comodFiles.LocOpts.Roster.AllDepartmentsSelected = False Then
                    If _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count <> 0 Then Exit Sub
                    If AreAllDepartmentsAccessible(_comodFiles.Access) Then Exit Sub
                End If
            End If

            ' ConnectionDown is passed as BuildDepartmentFilter's SelectionManuallyChanged
            ' argument, so True runs its branch that refills an empty filter from the accessible
            ' list.
            BuildDepartmentFilter(ConnectionDown)
        End Sub

        Private Sub UpdateDeleteButton()
            Dim iDepartmentsListed As Integer

            ' A hidden picker means no departments were listed, so the caption is left unchanged.
            If Me.cboDepartments.Visible = False Then Exit Sub

            ' iDepartmentsListed holds the number of listed departments, not ticked ones; the
            ' entry for message 211430 is taken off so it compares with the department count.
            iDepartmentsListed = Me.cboDepartments.Items.Count
            If Me.cboDepartments.Items.Contains(StringTable.StringTable.GetMessageText(211430)) Then
                iDepartmentsListed = iDepartmentsListed - 1
            End If

            ' Only when every department is listed can the button offer the full clear or delete;
            ' for example, with 5 departments listed in multi-department mode and 3 in the filter
            ' the caption is message 998218, while a filter of 0 or 5 falls through to the
            ' roster-type captions.
            If iDepartmentsListed = _comodFiles.Depts.Items.Count Then
                If Me.cboDepartments.Items.Count <> msNewDepartmentFilter.Count Then
                    If msNewDepartmentFilter.Count <> 0 Then
                        Me.btnDelete.Text = StringTable.StringTable.GetMessageText(998218)
                        Exit Sub
                    End If
                End If

                If App.RosterHelpers.RosterType = enumRosterType.TEMPLATE Then
                    Me.btnDelete.Text = "Clear Template"
                Else
                    Me.btnDelete.Text = "Delete Schedule"
                End If
            Else
                ' Fewer listed than exist means the user sees only part of the departments, so the
                ' 998218 caption is used.
                Me.btnDelete.Text = StringTable.StringTable.GetMessageText(998218)
            End If
        End Sub

        Private Sub OnDepartmentItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs)
            Dim i As Integer
            Dim iCheckedItems As Integer
            Dim iCheckedCounter As Integer
            Dim iOldCheckedCount As Integer
            Dim iAvailableDepts As Integer
            Dim D As List(Of String)

            ' The filter is shared with BuildDepartmentFilter and may not exist yet when the first
            ' check event arrives.
            If Me.msNewDepartmentFilter Is Nothing Then
                Me.msNewDepartmentFilter = New List(Of String)
            End If

            ' An index of -1 rebuilds the filter wholesale from the currently checked items
            ' instead of applying a single change.
            If e.Index = -1 Then
                Me.msNewDepartmentFilter = New List(Of String)
                iCheckedItems = Me.cboDepartments.CheckedItems.Count - 1
                For iCheckedCounter = 0 To iCheckedItems
                    Me.msNewDepartmentFilter.Add(Me.cboDepartments.CheckedItems(iCheckedCounter))
                Next iCheckedCounter
            Else
                ' On a check, each checked item missing from the filter is appended, keeping the
                ' existing order and avoiding duplicates.
                If e.NewValue = CheckState.Checked Then
                    iCheckedItems = Me.cboDepartments.CheckedItems.Count - 1
                    For iCheckedCounter = 0 To iCheckedItems
                        If msNewDepartmentFilter.Contains(Me.cboDepartments.CheckedItems(iCheckedCounter)) = False Then
                            Me.msNewDepartmentFilter.Add(Me.cboDepartments.CheckedItems(iCheckedCounter))
                        End If
                    Next iCheckedCounter
                End If

                ' Entries no longer checked are removed; iterating backwards keeps RemoveAt from
                ' shifting entries not yet visited.
                iOldCheckedCount = Me.msNewDepartmentFilter.Count - 1
                For i = iOldCheckedCount To 0 Step -1
                    If Me.cboDepartments.CheckedItems.Contains(Me.msNewDepartmentFilter(i)) = True Then Continue For

                    Me.msNewDepartmentFilter.RemoveAt(i)
                Next i

                ' An emptied filter is refilled with the user's accessible departments when the
                ' user can't access all departments and has at least one, so unticking everything
                ' falls back to the user's own departments.
                If Me.msNewDepartmentFilter.Count = 0 Then
                    If AreAllDepartmentsAccessible(_comodFiles.Access) = False Then
                        If App.RosterHelpers.HasAccessibleDepartment() Then
                            D = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments
                            iAvailableDepts = D.Count - 1
                            For i = 0 To iAvailableDepts
                                If Me.msNewDepartmentFilter.Contains(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i)) = False Then
                                    Me.msNewDepartmentFilter.Add(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(i))
                                End If
                            Next i
                        End If
                    End If
                End If
            End If

            ' LoadDepartmentFilter runs on every path, including the -1 rebuild.
            LoadDepartmentFilter()
        End Sub

        Private Sub BuildDepartmentFilter(ByVal SelectionManuallyChanged As Boolean)
            Dim i As Integer
            Dim iCount As Integer
            Dim sTemp As String
            Dim D As New List(Of String)

            Dim c As Integer 'counts the amount of accessible departments
            Dim w As Integer 'counts the amount of last selected departments
            Dim z As Integer
            D = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments

            If SelectionManuallyChanged = True Then
                ' When all departments were selected last time, the filter is emptied so the
                ' refill below can run.
                If _comodFiles.LocOpts.Roster.AllDepartmentsSelected Then msNewDepartmentFilter.Clear()

                ' For users limited to some departments, and only when CheckRemoteStatus returns
                ' True, an empty filter is filled with the accessible departments, skipping
                ' duplicates.
                If msNewDepartmentFilter.Count = 0 Then
                    If AreAllDepartmentsAccessible(_comodFiles.Access) = False Then
                        If CheckRemoteStatus() Then
                            c = D.Count - 1
                            For z = 0 To c 'loop through every department the user has access to
                                If Me.msNewDepartmentFilter.Contains(D(z)) = True Then Continue For

                                Me.msNewDepartmentFilter.Add(D(z))
                            Next z

                            ' The combo's ticks are then synced to the filter, each item ticked
                            ' exactly when its text is in it.
                            iCount = Me.cboDepartments.Items.Count - 1
                            ' Starts at 1 in single-department mode, so the entry at index 0 keeps its check state.
                            For i = If(_comodFiles.GlobalSettings.Roster.MultiDepts, 0, 1) To iCount
                                SetComboItemChecked(cboDepartments, i, msNewDepartmentFilter.Contains(CStr(cboDepartments.Items(i))))
                            Next i
                        End If
                    End If
                End If
            End If

            ' Choosing the 211430 entry resets both lists; for a restricted user with an
            ' accessible department both are filled with D, otherwise both stay empty.
            If cboDepartments.SelectedItem = StringTable.StringTable.GetMessageText(211430) Then
                msNewDepartmentFilter = New List(Of String)
                _selectedDepartments = New List(Of String)

                If AreAllDepartmentsAccessible(_comodFiles.Access) = False Then
                    If App.RosterHelpers.HasAccessibleDepartment() Then
                        c = D.Count - 1
                        For z = 0 To c
                            If Me.msNewDepartmentFilter.Contains(D(z)) = True Then Continue For

                            Me.msNewDepartmentFilter.Add(D(z))
                            Me._selectedDepartments.Add(D(z))
                        Next z
                    End If
                End If
            ElseIf _comodFiles.GlobalSettings.Roster.MultiDepts Then
                ' In multi-department mode the filter is replaced only when something was
                ' remembered; with nothing saved the existing filter is kept and the loop adds
                ' nothing.
                If _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count > 0 Then
                    msNewDepartmentFilter = New List(Of String)
                End If

                w = _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count - 1
                For i = 0 To w 'loop through every last selected department
                    sTemp = _comodFiles.LocOpts.Roster.LastSelectedDepartments(i)
                    ' Remembered departments go through access checks like those in
                    ' LoadDepartments, here through IsDepartmentRestricted, and must also be
                    ' present in the combo and not already in the filter.
                    If IsSystemEngineerUser(_comodFiles.Access) = False Then
                        If D.Count <> 0 Then
                            If IsDepartmentRestricted(_comodFiles.Access) = False Then Continue For
                            If D.Contains(sTemp) = False Then Continue For
                        End If
                    End If
                    If Me.cboDepartments.Items.Contains(sTemp) = False Then Continue For
                    If Me.msNewDepartmentFilter.Contains(sTemp) = True Then Continue For

                    Me.msNewDepartmentFilter.Add(sTemp)
                Next i
            Else
                ' In single-department mode with a specific department chosen, the first
                ' remembered department is reselected and the filter is left as it is.
                If _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count > 0 Then
                    Me.cboDepartments.SelectedItem = _comodFiles.LocOpts.Roster.LastSelectedDepartments(0)
                End If
            End If

            UpdateHoursAndCostLabels()

            ' The search hint depends on whether the roster is listed by staff member, using
            ' message 996858 or 32112.
            If chkRosterByStaffMember.Checked Then
                scrDays.SetSearchText(StringTable.StringTable.GetMessageText(996858))
            Else
                CType(GetDaysScrollBar(Me), ClientControls.ButtonListPanel).SetSearchText(StringTable.StringTable.GetMessageText(32112))
            End If

            ' UpdateDeleteButton reads msNewDepartmentFilter, so it has to run after the filter
            ' changes above.
            UpdateDeleteButton()
        End Sub
    End Class
End Namespace

' Handles the roster form's menu-style actions: the staff availability and leave dialogs, the
' change and audit logs, and the department filter checklist. LoadDepartments fills
' UctComboboxChecklist1 from the department file, respecting user restrictions and the last saved
' selection. It may call ApplyDepartmentFilter, which copies the checked names into
' _selectedDepartments and passes them to whichever view's radio button is checked.
' RefreshDeleteButton reads the list count and _selectedDepartments to relabel btnDelete, so it
' runs after both.
Imports WelroDex

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits Form

    Private Sub ShowStaffAvailability()
        Dim thisStaff As clStaff
        Dim staffList As ObsaTo.Core.StaffList

        thisStaff = New clStaff
        staffList = New ObsaTo.Core.StaffList
        ' The staff availability dialog opens only when ReadStaff returns True; otherwise nothing
        ' is shown. The loaded staffList is converted into the clStaff the dialog takes, replacing
        ' the empty instance created above.
        If _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, "", thisStaff, Nothing, staffList, False, False, False, False, True, False, True, Nothing, False) Then
            thisStaff = CType(ConvertToPrintingStaff(staffList), clStaff)

            ShowDialogOwned(New frmAvailability(thisStaff), Me)
        End If

    End Sub

    Private Sub ShowLeaveForms()
        Dim payGroup As clGroups.clPayGroup
        Dim roleFound As Boolean
        Dim iEnd As Integer
        Dim iCounter As Integer

        ' A user who has the deny-leave permission is stopped here unless they are an admin.
        If IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_ACCESS_LEAVE) Then
            If Not IsAdminUser(_comodFiles.Access) Then
                ShowMessage(Me, LoadResourceString(777164), StringTable.GetMessageText(681770), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
        End If

        roleFound = False
        ' Leave can only be booked if the pay group in effect right now has at least one role with
        ' AllowBook set; the loop stops at the first such role.
        payGroup = CType(GetGroupsAt(_comodFiles.Groups, GetCurrentDateTime()), clGroups.clPayGroup)

        iEnd = payGroup.Roles.Count - 1
        iCounter = 0
        Do While iCounter <= iEnd
            If payGroup.Roles.Item(iCounter).AllowBook = True Then
                roleFound = True
                Exit Do
            End If
            iCounter = iCounter + 1
        Loop

        ' When a debugger is attached, the missing-role check is skipped so the form can still be
        ' opened.
        If roleFound = False AndAlso Not IsDebuggerAttached() Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LoadResourceString(777268)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Leave dates are cleared before either dialog opens. The site setting then picks the
        ' separate leave form or the combined leave and unavailability form.
        ClearLeaveDates(_comodMain.gLeaveDates)
        If _comodFiles.SiteSettings.UseCombinedLeaveForm = False Then
            Dim newFrmLeave As New frmLeave()
            newFrmLeave.ShowDialog(Me)
        Else
            Dim newFrmCombined As New frmCombinedLeaveUnavailability()
            newFrmCombined.ShowDialog(Me)
        End If

    End Sub

    Private Sub ShowChangeLog()
        ShowDialogOwned(New frmChangeLog(), Me)
    End Sub

    Private Sub ShowAuditLog()
        ShowDialogOwned(New frmAuditLog(), Me)
    End Sub

    Private Sub CloseForm()
        Me.Close()
    End Sub

    Private Sub LoadDepartments()
        Dim iCounter As Integer
        Dim sDeptName As String

        ' Only template and normal rosters show the delete button; any other roster type hides it.
        If App.RosterHelpers.RosterType = modEnums.enumRosterType.TEMPLATE Then
            SetButtonText(btnDelete, LoadResourceString(777490))
            SetControlVisible(btnDelete, True)
        ElseIf App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
            SetButtonText(btnDelete, LoadResourceString(776508))
            SetControlVisible(btnDelete, True)
        Else
            btnDelete.Visible = False
        End If

        ClearListItems(GetChecklistItems(UctComboboxChecklist1))
        _addedDepartments = New List(Of String)
        ctlBudget.AllDepartments = New List(Of String)
        ctlPays.AllDepartments = New List(Of String)
        ' _departmentsLoading stays False while departments are added and is set True only after
        ' the header item is inserted below.
        _departmentsLoading = False

        For iCounter = 0 To GetDepartmentCount(_comodFiles.GarviDex.Departments) - 1
            sDeptName = _comodFiles.GarviDex.Departments(iCounter).Name

            ' A department is skipped when restrictions apply to a non-engineer user whose
            ' accessible list is non-empty and lacks this name. An empty accessible list means no
            ' department is skipped.
            If GetRestrictDepartments(_comodFiles.Access) AndAlso Not IsSystemEngineer(_comodFiles.Access) _
                AndAlso _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Count <> 0 _
                AndAlso Not _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(sDeptName) Then
                Continue For
            End If

            ' With no saved selection, or "all selected" saved, every visible department is added
            ' checked. Otherwise only saved names are checked. Unchecked names stay out of
            ' _addedDepartments and the budget and pays lists.
            If _comodFiles.LocOpts.Roster.LastSelectedDepartments Is Nothing _
                OrElse GetStringListCount(_comodFiles.LocOpts.Roster.LastSelectedDepartments) = 0 _
                OrElse _comodFiles.LocOpts.Roster.AllDepartmentsSelected Then
                CType(GetChecklistItems(UctComboboxChecklist1), CheckedListBox.ObjectCollection).Add(sDeptName, True)
                _addedDepartments.Add(sDeptName)
                ctlBudget.AllDepartments.Add(sDeptName)
                ctlPays.AllDepartments.Add(sDeptName)
            ElseIf _comodFiles.LocOpts.Roster.LastSelectedDepartments.Contains(sDeptName) Then
                AddCheckedItem(UctComboboxChecklist1.Items, sDeptName, True)
                _addedDepartments.Add(sDeptName)
                ctlBudget.AllDepartments.Add(sDeptName)
                ctlPays.AllDepartments.Add(sDeptName)
            Else
                UctComboboxChecklist1.Items.Add(sDeptName, False)
            End If
        Next

        ' The filter is applied only when a saved selection exists and is non-empty or marked
        ' all-selected. This also meets ApplyDepartmentFilter's need for a non-Nothing
        ' LastSelectedDepartments.
        If _comodFiles.LocOpts.Roster.LastSelectedDepartments IsNot Nothing Then
            If GetStringListCount(_comodFiles.LocOpts.Roster.LastSelectedDepartments) > 0 _
                OrElse _comodFiles.LocOpts.Roster.AllDepartmentsSelected Then
                ApplyDepartmentFilter(True)
            End If
        End If

        _departmentsLoading = True
        InsertListItem(UctComboboxChecklist1.Items, 0, LoadResourceString(419118))
        ' The header item at index 0 is checked only when every department is checked. The count
        ' is taken before index 0 is set, so it covers departments only. Example: 3 departments
        ' all checked gives 3 = 4 - 1, so it is checked; 2 of 3 gives 2 ≠ 3, so it is not.
        SetChecklistItemChecked(UctComboboxChecklist1, 0, GetCheckedItemCount(UctComboboxChecklist1.CheckedItems) = GetListItemCount(GetChecklistItems(UctComboboxChecklist1)) - 1)

        RefreshDeleteButton()
    End Sub

    Private Sub ApplyDepartmentFilter(bNewValue As Boolean)
        Dim iCounter As Integer, iEnd As Integer

        If bNewValue Then
            ' Reads LastSelectedDepartments.Count directly, so when bNewValue is True that list
            ' must not be Nothing.
            If _comodFiles.LocOpts.Roster.LastSelectedDepartments.Count > 0 _
                OrElse _comodFiles.LocOpts.Roster.AllDepartmentsSelected Then
                iEnd = GetCheckedItemCount(GetCheckedItems(UctComboboxChecklist1)) - 1
                For iCounter = 0 To iEnd
                    ' Skips the header entry by comparing with its text and adds only names not
                    ' already in _selectedDepartments, so repeated calls add no duplicates.
                    If Not (CType(GetCheckedItems(UctComboboxChecklist1), CheckedListBox.CheckedItemCollection)(iCounter) = StringTable.GetMessageText(419118)) Then
                        If Not _selectedDepartments.Contains(DirectCast(CType(GetCheckedItems(UctComboboxChecklist1), CheckedListBox.CheckedItemCollection)(iCounter), String)) Then
                            _selectedDepartments.Add(CStr(GetCheckedItemAt(UctComboboxChecklist1.CheckedItems, iCounter)))
                        End If
                    End If
                Next
            End If

            ' If nothing ended up selected for a user limited to some departments, all of the
            ' user's accessible departments are selected. Every checklist item from index 1 on is
            ' then checked.
            If _selectedDepartments.Count = 0 AndAlso Not IsAllDepartmentsAccessible(_comodFiles.Access) AndAlso HasInaccessibleDepartments() Then
                For iCounter = 0 To _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Count - 1
                    If Not _selectedDepartments.Contains(_comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments(iCounter)) Then
                        _selectedDepartments.Add(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments(iCounter))
                    End If
                Next
                For iCounter = 1 To GetListItemCount(GetChecklistItems(UctComboboxChecklist1)) - 1
                    SetChecklistItemChecked(UctComboboxChecklist1, iCounter, True)
                Next
            End If
        End If

        ' Each view gets the filter only while its radio button is checked.
        If IsRadioChecked(radRoster) Then
            GetRosterControl().NewDepartmentFilter = _selectedDepartments
        End If
        If IsRadioChecked(radPays) Then
            ctlPays.NewDepartmentFilter = _selectedDepartments
        End If
        If IsRadioChecked(radBudget) Then
            ctlBudget.SetDepartmentFilter(_selectedDepartments, False)
        End If
        If radSales.Checked Then
            ctlSales.SetDepartmentFilter(_selectedDepartments)
        End If

        RefreshDeleteButton()
    End Sub

    Public Sub RefreshDeleteButton()
        ' Does nothing on an empty list, for example before LoadDepartments has run.
        If GetListItemCount(GetChecklistItems(UctComboboxChecklist1)) <= 0 Then Exit Sub

        ' Item count minus the header differs from the department file count when restricted
        ' departments were left out. Example: 4 departments with 1 hidden gives 3 + 1 items, and 3
        ' ≠ 4 selects the 777524 label.
        If UctComboboxChecklist1.Items.Count - 1 <> _comodFiles.Depts.Items.Count Then
            SetButtonText(btnDelete, LoadResourceString(777524))
            Exit Sub
        End If

        ' A partial selection also selects 777524. Example: 4 listed and 2 selected gives 4 ≠ 2.
        ' An empty selection counts as all and falls through to the roster-type label.
        If GetListItemCount(GetChecklistItems(UctComboboxChecklist1)) - 1 <> GetStringListCount(_selectedDepartments) _
            AndAlso GetStringListCount(_selectedDepartments) <> 0 Then
            SetButtonText(btnDelete, LoadResourceString(777524))
            Exit Sub
        End If

        If App.RosterHelpers.RosterType = modEnums.enumRosterType.TEMPLATE Then
            SetButtonText(btnDelete, StringTable.GetMessageText(777490))
        ElseIf App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
            SetButtonText(btnDelete, LoadResourceString(776508))
        Else
            SetButtonText(btnDelete, StringTable.GetMessageText(776508))
        End If

    End Sub

    ''' <summary>
    ''' Returns True as soon as any checklist item, including the header at index 0, is in the
    ''' logged-in user's accessible departments. It returns False for an empty list or when no item
    ''' matches.
    ''' </summary>
    Private Function HasInaccessibleDepartments() As Boolean
        Dim i As Integer, iEnd As Integer

        iEnd = CType(GetChecklistItems(UctComboboxChecklist1), ListBox.ObjectCollection).Count - 1
        For i = 0 To iEnd
            If _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(CStr(GetListItemAt(UctComboboxChecklist1.Items, i))) Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
End Namespace

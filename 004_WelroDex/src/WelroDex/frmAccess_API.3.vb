' Converts a grid of per-site permission checkboxes into permission flags, detects unsaved access
' edits, and handles switching the user selected in the users combo box, including adding a new
' user through a dialog. When the selection changes, OnChangeEmailClick asks HasAccessChanges
' whether edits are pending, offers to save or discard them, and then either adds a user or
' reloads the grid through LoadUserSites. IsBusy guards programmatic combo changes so the handler
' does not re-run, and _selectedUserIndex holds the last committed selection so that a cancel or a
' failed save can restore it.
Namespace WelroDex
Partial Public Class frmAccess_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the flag set for one grid row by reading each checkbox cell at index `row`.
    ''' userAccess starts at zero, so a flag ends up set only where SetPermissionFlag allows it.
    ''' </summary>
    Private Function GetUserPermissions(row As Integer) As enumUserPerm
        Dim userAccess As enumUserPerm

        Call SetPermissionFlag(userAccess, enumUserPerm.SEE_FINANCIALS, CBool(grdSites(FinancialsRow, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.SEE_ADMIN_FINANCIALS, CBool(grdSites(AdminFinancialsRow, row).Value))

        ' DENY_ flags are stored inverted: a ticked box gives Not True = False, which clears the
        ' deny flag and so grants the action.
        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_MODIFY_ROSTERS, Not CBool(grdSites(5, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_UNFINALISE_ROSTERS, Not CBool(grdSites(6, row).Value))

        Call SetPermissionFlag(userAccess, enumUserPerm.SUBMIT_TIMESHEETS, CBool(grdSites(RowLimit, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.COMPLETE_END_OF_DAY, CBool(grdSites(ColumnCount, row).Value))

        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_MODIFY_END_OF_DAY, Not CBool(grdSites(ModifyEndOfDayRow, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY, Not CBool(grdSites(Offset, row).Value))

        Call SetPermissionFlag(userAccess, enumUserPerm.MODIFY_STAFF_LIST, CBool(grdSites(11, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.PROCESS_PAYROLLS, CBool(grdSites(12, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_ROSTER_SETUP, Not CBool(grdSites(13, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_TIMESHEET_SETTINGS, Not CBool(grdSites(14, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_TIME_SETTINGS, Not CBool(grdSites(15, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.SHOW_SALES_PERCENTAGE, CBool(grdSites(16, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_MODIFY_CLOCK_TIMES, Not CBool(grdSites(17, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_ACCESS_LEAVE, Not CBool(grdSites(18, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_ASSIGN_STAFF_DEPT, Not CBool(grdSites(19, row).Value))
        Call SetPermissionFlag(userAccess, enumUserPerm.DENY_ACCESS_REPORT, Not CBool(grdSites(20, row).Value))
        Return userAccess

    End Function

    ''' <summary>
    ''' Passing perms ByRef updates the caller's value in place. For example, with perms 0, flag 4
    ''' and allow True the result is 0 Or 4 = 4; a later call with allow False gives 4 And Not 4 =
    ''' 0.
    ''' </summary>
    Private Sub SetPermissionFlag(ByRef perms As enumUserPerm, ByVal flag As enumUserPerm, allow As Boolean)
        If allow Then
            perms = perms Or flag
        Else
            perms = perms And Not flag
        End If
    End Sub

    ''' <summary>
    ''' Always assigns changes, even when it returns False. Returns True on the first pending item
    ''' it finds: modifications, removals, IsDirty, typed email input, then an MFA checkbox that
    ''' differs from the user's stored setting.
    ''' </summary>
    Private Function HasAccessChanges(ByRef user As UserInfo, ByRef changes As SecurityUtilsv2_0.modAPISecurityv2_0.UserSiteAccessChanges) As Boolean
        changes = BuildAccessChanges(user, New List(Of String))
        If changes.ToModify.Count > 0 Then
            Return True
        ElseIf changes.ToRemove.Count > 0 Then
            Return True
        ElseIf IsDirty Then
            Return True
        ElseIf EmailInput <> "" Then
            Return True
        ElseIf user IsNot Nothing Then
            ' The MFA comparison only runs when user is not Nothing after BuildAccessChanges.
            Return Not (chkMFA.Checked = user.ForceMFA)
        End If
        Return False
    End Function

    ''' <summary>
    ''' OnChangeEmailClick returns at once while IsBusy is set, so this programmatic selection does
    ''' not re-enter it.
    ''' </summary>
    Private Sub SetSelectedUserIndex(index As Integer)
        IsBusy = True
        Me.cboUsers.SelectedIndex = index
        IsBusy = False
    End Sub

    Private Sub SetUserComboText(text As String)
        IsBusy = True
        Me.cboUsers.Text = text
        IsBusy = False
    End Sub

    Private Sub OnChangeEmailClick(sender As Object, e As EventArgs)
        Dim existingUser As UserInfo
        Dim accessChanges As SecurityUtilsv2_0.modAPISecurityv2_0.UserSiteAccessChanges
        Dim result As DialogResult
        Dim usersList As List(Of UserInfo)
        Dim newUser As UserInfo
        Dim accessAdd As frmAccess_API_AddUser

        ' Ignores changes made while IsBusy is set, and also re-selection of the already committed
        ' index, such as the restore done after a cancel.
        If IsBusy Then
            Exit Sub
        End If
        If cboUsers.SelectedIndex = _selectedUserIndex Then
            Exit Sub
        End If

        existingUser = Nothing
        accessChanges = Nothing
        ' Cancel (the default via DefaultButton3) restores the previous selection. Yes saves and
        ' restores the selection if saving fails. No passes existingUser to CopyUserInfo and
        ' carries on with the new selection.
        If HasAccessChanges(existingUser, accessChanges) Then
            result = MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(211488) & SelectedEmail & StringTable.StringTable.GetMessageText(23088), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton3, Nothing)
            If result = DialogResult.Cancel Then
                Call SetSelectedUserIndex(_selectedUserIndex)
                Exit Sub
            ElseIf result = DialogResult.Yes Then
                If Not SaveUserAccess(accessChanges) Then
                    Call SetSelectedUserIndex(_selectedUserIndex)
                    Exit Sub
                End If
            ElseIf result = DialogResult.No Then
                Call CopyUserInfo(existingUser)
            End If
        End If
        ' Cleared after the prompt so that typed email input does not count as a pending change
        ' for the newly selected user.
        EmailInput = ""

        ' Combo text equal to string table entry 211444 triggers the add-user path, which is fed
        ' the users currently in the combo.
        If Me.cboUsers.Text = StringTable.StringTable.GetMessageText(211444) Then
            usersList = ReadUsersFromCombo()
            accessAdd = New frmAccess_API_AddUser(usersList, False, "")
            accessAdd.ShowDialog(Me)
            If accessAdd.retCancelled Then
                Call SetSelectedUserIndex(_selectedUserIndex)
                Exit Sub
            End If
            ' The new user starts with empty auth details. It is appended and the combo
            ' repopulated, then the combo text is set to its email without re-running this
            ' handler.
            newUser = New UserInfo(New SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails)
            newUser.Email = accessAdd.retEmail

            usersList.Add(newUser)
            Call PopulateUsers(usersList)
            Call SetUserComboText(newUser.Email)
            Call LoadUserSites(False)
            chkMFA.Enabled = True
            btnMFA.Visible = False
            btnChangeEmail.Enabled = False
            CType(GetDeleteUserButton(Me), Control).Enabled = False
            ' Marks the new, unsaved user dirty so that leaving it later raises the save prompt
            ' through HasAccessChanges.
            IsDirty = True
        Else
            IsDirty = False
            Call ClearRowAddInfo(grdSites.usrRows)
            ' A SelectedIndex of -1 means nothing is selected, so the user-specific buttons and
            ' MFA checkbox are disabled.
            If cboUsers.SelectedIndex <> -1 Then
                Call LoadUserSites(False)
                btnChangeEmail.Enabled = True
                CType(GetDeleteUserButton(Me), Control).Enabled = True
                chkMFA.Enabled = True
                ' The MFA button shows only when the selected user's email matches the user name
                ' of the current access session.
                btnMFA.Visible = TypeOf cboUsers.SelectedItem Is UserInfo AndAlso GetUserName(_comodFiles.Access) = DirectCast(cboUsers.SelectedItem, UserInfo).Email
                btnMFA.Enabled = True
            Else
                btnChangeEmail.Enabled = False
                CType(GetDeleteUserButton(Me), Control).Enabled = False
                chkMFA.Enabled = False
                btnMFA.Visible = False
            End If
        End If

        ' Commits the selection so later events can compare against it. -1 is stored when the item
        ' is not a UserInfo.
        If TypeOf cboUsers.SelectedItem Is UserInfo Then
            _selectedUserIndex = cboUsers.SelectedIndex
            SelectedEmail = DirectCast(cboUsers.SelectedItem, UserInfo).Email
        Else
            _selectedUserIndex = -1
        End If
        EmailChanged = False
        Call AutoSizeColumns()
    End Sub

    ''' <summary>
    ''' Requires a UserInfo in the combo, because the cast result is dereferenced at once. Resets
    ''' row data, syncs the MFA checkbox and button caption, and then adds one row per site.
    ''' </summary>
    Private Sub LoadUserSites(Optional reorder As Boolean = False)
        Dim existingUser As UserInfo
        Dim strMFA As String
        Dim userList As List(Of String)
        Dim j As Integer

        Call ClearRowAddInfo(grdSites.usrRows)
        existingUser = DirectCast(Me.cboUsers.SelectedItem, UserInfo)
        Me.chkMFA.Checked = existingUser.ForceMFA

        If existingUser.MFAIsSetUp Then
            strMFA = StringTable.StringTable.GetMessageText(211564)
        Else
            strMFA = StringTable.StringTable.GetMessageText(211108)
        End If
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' Upper-cases the caption while a capture is in progress.
            strMFA = UCase(strMFA)
        End If
        btnMFA.Text = strMFA

        ' Default order: the main site (when available), then each site; the grid is then sorted
        ' by its first column ascending.
        If Not reorder Then
            If _comodFiles.Access.MainSiteIsAvailable() Then
                Call RefreshUserRow(existingUser, _comodFiles.AppCredentials.Username, _comodFiles.Access.MainSiteName)
            End If
            For j = 0 To _comodFiles.Access.Sites.Count - 1
                Call RefreshUserRow(existingUser, _comodFiles.Access.Sites(j).Username, _comodFiles.Access.Sites(j).Name)
            Next
            grdSites.usrSort(0, SortOrder.Ascending, -1)
        Else
            ' Reorder mode collects the distinct names from the user's items, sorts Sites by name,
            ' then adds the sites whose Username is among those names before the rest. For
            ' example, with items {A} and sites B (user A) and C (user Z), B's row comes before
            ' C's.
            userList = New List(Of String)
            For j = 0 To existingUser.Items.Count - 1
                If Not userList.Contains(existingUser.Items(j).Name) Then
                    userList.Add(existingUser.Items(j).Name)
                End If
            Next

            _comodFiles.Access.Sites.Sort(AddressOf RosterComparers.Default.CompareSites)

            If _comodFiles.Access.MainSiteIsAvailable() Then
                If userList.Contains(_comodFiles.AppCredentials.Username) Then
                    Call RefreshUserRow(existingUser, _comodFiles.AppCredentials.Username, _comodFiles.Access.MainSiteName)
                End If
            End If
            For j = 0 To _comodFiles.Access.Sites.Count - 1
                If userList.Contains(_comodFiles.Access.Sites(j).Username) Then
                    Call RefreshUserRow(existingUser, _comodFiles.Access.Sites(j).Username, _comodFiles.Access.Sites(j).Name)
                End If
            Next

            ' This second pass adds the sites not matched above, so every available site still
            ' gets a row.
            If _comodFiles.Access.MainSiteIsAvailable() Then
                If Not userList.Contains(_comodFiles.AppCredentials.Username) Then
                    Call RefreshUserRow(existingUser, _comodFiles.AppCredentials.Username, _comodFiles.Access.MainSiteName)
                End If
            End If
            For j = 0 To _comodFiles.Access.Sites.Count - 1
                If Not userList.Contains(_comodFiles.Access.Sites(j).Username) Then
                    Call RefreshUserRow(existingUser, _comodFiles.Access.Sites(j).Username, _comodFiles.Access.Sites(j).Name)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The order the access grid lists sites in: by site name.
    ''' </summary>
    Private NotInheritable Class RosterComparers
        ''' <summary>
        ''' A shared instance that serves as the target for the comparison delegate passed to
        ''' List.Sort.
        ''' </summary>
        Public Shared ReadOnly [Default] As New RosterComparers

        ''' <summary>
        ''' Compares by name, ignoring case under the current culture. A negative result places x
        ''' before y.
        ''' </summary>
        Public Function CompareSites(ByVal x As clAccess.Site, ByVal y As clAccess.Site) As Integer
            Return String.Compare(x.Name, y.Name, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class
End Class
End Namespace

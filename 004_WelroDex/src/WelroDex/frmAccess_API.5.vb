' Manages a selected user's API site permissions on this form: it can revoke access to every
' listed site, replace the user through a child dialog, keep dependent checkbox cells in the site
' grid consistent, and save, discard or close. The user is chosen by _selectedUserIndex in
' cboUsers, and each grdSites row carries a site identifier in its Tag. ValidateEmailAccess blocks
' revoking and replacing when the user holds protected rights on a listed site. The close, save
' and reset handlers first call HasAccessChanges, which fills the user snapshot and change set
' that SaveUserAccess and CopyUserInfo then consume.
Namespace WelroDex
Partial Public Class frmAccess_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' remove user from API access permissions
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnSaveClicked(sender As Object, e As EventArgs)
        Dim changes As SecurityUtilsv2_0.modAPISecurityv2_0.UserSiteAccessChanges
        Dim lastRow As Integer
        ' Reads the user through _selectedUserIndex rather than the combo's SelectedIndex, so that
        ' field must point at an existing combo item.
        Dim sInfo As frmAccess_API.UserInfo = CType(Me.cboUsers.Items(Me._selectedUserIndex), frmAccess_API.UserInfo)

        ' Compares against the lowercased sign-in name, so the signed-in account cannot strip its
        ' own access.
        If sInfo.Email = _comodFiles.Access.UserName.ToLower() Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(211838), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If Not Me.ValidateEmailAccess(CStr(StringTable.StringTable.GetMessageText(211920))) Then
            Exit Sub
        End If

        ' DefaultButton2 makes Cancel the default, so pressing Enter does not confirm the removal.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(StringTable.StringTable.GetMessageText(211936) & sInfo.Email & StringTable.StringTable.GetMessageText(23088)), MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.OK Then
            Exit Sub
        Else
            changes = New SecurityUtilsv2_0.modAPISecurityv2_0.UserSiteAccessChanges

            ' Every grid row is queued for removal, so one UpdateUser call revokes the user's
            ' access to all listed sites together.
            lastRow = Me.grdSites.usrRows.Count - 1
            For i As Integer = 0 To lastRow
                changes.ToRemove.Add(CStr(Me.grdSites.usrRows(i).Tag))
            Next

            If SecurityUtilsv2_0.modAPISecurityv2_0.UpdateUser(Me, _comodFiles.Access.UserName, CStr(_comodFiles.Access.Password), _comodFiles.Access.PureAPIMasqueradingAs, sInfo.Email, "", changes, True, False) Then
                ' The handler is detached so that removing the item and clearing the selection do
                ' not run OnChangeEmailClick on the intermediate index changes; it is reattached
                ' afterwards.
                RemoveHandler Me.cboUsers.SelectedIndexChanged, AddressOf Me.OnChangeEmailClick
                Me.cboUsers.Items.RemoveAt(Me.cboUsers.SelectedIndex)
                Me.cboUsers.SelectedIndex = -1
                AddHandler Me.cboUsers.SelectedIndexChanged, AddressOf Me.OnChangeEmailClick
                ' Resetting to -1 makes OnAddUserClicked exit early until another user is
                ' selected.
                Me._selectedUserIndex = -1
                Me.grdSites.usrRows.Clear()
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(StringTable.StringTable.GetMessageText(212004)), MsgBoxStyle.OkOnly, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first row whose site gives the selected user CanCreateAdmins, or
    ''' IsAdmin on a site missing from UserNames, and names that site from column 0 in the message.
    ''' The email parameter is only message text. Example: rows tagged A and B, the user is admin on
    ''' B, and UserNames holds only A; the check stops at B and returns False.
    ''' </summary>
    Private Function ValidateEmailAccess(email As String) As Boolean
        Dim hgi As frmAccess_API.UserInfo
        Dim lastRow As Integer
        Dim tag As String
        Dim itemIndex As Integer

        hgi = CType(Me.cboUsers.Items(Me._selectedUserIndex), frmAccess_API.UserInfo)
        lastRow = Me.grdSites.usrRows.Count - 1

        For j As Integer = 0 To lastRow
            tag = CStr(Me.grdSites.usrRows(j).Tag)
            ' An index of -1 means the user has no entry for this site, so the row is skipped.
            itemIndex = hgi.IndexOf(tag)

            If itemIndex <> -1 Then
                ' CanCreateAdmins is tested first, so it blocks the action whatever UserNames
                ' contains.
                If hgi.Items(itemIndex).Permissions.CanCreateAdmins Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(StringTable.StringTable.GetMessageText(212032) & email & CStr(StringTable.StringTable.GetMessageText(212088)) & Me.grdSites(0, j).Value), MsgBoxStyle.OkOnly, Nothing)
                    Return False
                ElseIf hgi.Items(itemIndex).Permissions.IsAdmin Then
                    If Not Me.UserNames.Contains(tag) Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(CStr(StringTable.StringTable.GetMessageText(212032)) & email & StringTable.StringTable.GetMessageText(212136) & Me.grdSites(0, j).Value), MsgBoxStyle.OkOnly, Nothing)
                        Return False
                    End If
                End If
            End If
        Next

        Return True
    End Function

    Private Sub OnAddUserClicked(sender As Object, e As EventArgs) Handles btnChangeEmail.Click
        If Me._selectedUserIndex = -1 Then
            Exit Sub
        End If

        ' The rights check is skipped when the selected entry is the signed-in account itself.
        If CType(Me.cboUsers.Items(Me._selectedUserIndex), frmAccess_API.UserInfo).Email <> _comodFiles.Access.UserName.ToLower() Then
            If Not Me.ValidateEmailAccess(CStr(StringTable.StringTable.GetMessageText(212186))) Then
                Exit Sub
            End If
        End If

        Dim l As List(Of frmAccess_API.UserInfo) = Me.ReadUsersFromCombo()

        Dim fAddUsr As frmAccess_API_AddUser = New frmAccess_API_AddUser(l, True, Me.cboUsers.Text)
        fAddUsr.ShowDialog(Me)

        If fAddUsr.retCancelled = True Then
            Exit Sub
        Else
            ' The delete button is disabled before the combo entry is replaced in place with the
            ' user returned by GrabAccessUser for the new email.
            CType(GetDeleteUserButton(Me), Control).Enabled = False
            Me.EmailInput = fAddUsr.retEmail
            Me.IsBusy = True
            Me.cboUsers.Items(Me.cboUsers.SelectedIndex) = Me.GrabAccessUser(Me.EmailInput)
            Me.IsBusy = False
        End If
    End Sub

    ''' <summary>
    ''' siteToAllAccess is a grid row index; permission cells start at column 3.
    ''' </summary>
    Private Sub SetSiteRowAccess(siteToAllAccess As Integer, toggleon As Boolean)
        Dim hWidth As Integer
        Dim lSiteHeight As Integer

        ' The ReadOnly loop runs one column further than the value loop below. With 10 columns,
        ' columns 3 to 7 are locked or unlocked, but only columns 3 to 6 are checked.
        lSiteHeight = Me.grdSites.usrColumns.Count - 3

        For j As Integer = 3 To lSiteHeight
            Me.grdSites(j, siteToAllAccess).ReadOnly = toggleon
        Next

        hWidth = Me.grdSites.usrColumns.Count - 4

        For i As Integer = 3 To hWidth
            ' Only switching on sets values; switching off unlocks the cells and leaves their
            ' checks unchanged.
            Select Case toggleon
                Case True
                    Me.grdSites(i, siteToAllAccess).Value = True
            End Select
        Next

        If toggleon Then
            ' Turning the option on replaces the PanelWidth cell's tag with an empty list and
            ' shows fixed text in that cell.
            Me.grdSites(Me.PanelWidth, siteToAllAccess).Tag = New List(Of String)
            Me.grdSites(Me.PanelWidth, siteToAllAccess).Value = StringTable.StringTable.GetMessageText(211802)
        End If
    End Sub

    ''' <summary>
    ''' lcUsrType is used as the column of the edited cell, lcColumnIndex as its row, and lcVal as
    ''' the new value in text form. Each branch applies the dependency rule for one column.
    ''' </summary>
    Private Sub ApplyRowPermissions(lcUsrType As Integer, lcColumnIndex As Integer, lcDesc As String, lcVal As String, ByRef cancelOp As Boolean)
        Dim lcMsg As String
        Dim lcState As Object
        Dim lcMax As Integer

        If lcUsrType = Me.StartPage Then
            If CBool(lcVal) Then
                lcState = StringTable.StringTable.GetMessageText(212294)
            Else
                lcState = StringTable.StringTable.GetMessageText(212280)
            End If
            lcMsg = CStr(StringTable.StringTable.GetMessageText(212246) & lcState & StringTable.StringTable.GetMessageText(212304))

            ' Any answer other than Yes leaves the rest of the row untouched.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, lcMsg, MsgBoxStyle.YesNo, StringTable.StringTable.GetMessageText(212366)) <> DialogResult.Yes Then
                Exit Sub
            End If

            lcMax = Me.grdSites.usrColumns.Count - 4
            ' Copies the new value into every permission column from 3 to Count-4.
            For i As Integer = 3 To lcMax
                Me.grdSites(i, lcColumnIndex).Value = CBool(lcVal)
            Next

        ElseIf lcUsrType = Me.ErrorCode Then
            Me.SetSiteRowAccess(lcColumnIndex, CBool(lcVal))

        ElseIf lcUsrType = Me.AdminFinancialsRow Then
            ' Checking forces the FinancialsRow cell on and locks it; unchecking only unlocks it,
            ' so it stays checked.
            If CBool(lcVal) Then
                Me.grdSites(Me.FinancialsRow, lcColumnIndex).Value = True
                Me.grdSites(Me.FinancialsRow, lcColumnIndex).ReadOnly = True
            Else
                Me.grdSites(Me.FinancialsRow, lcColumnIndex).ReadOnly = False
            End If

        ElseIf lcUsrType = Me.RowLimit Then
            ' RowLimit on forces ColumnCount and Offset on and locks them; off unlocks them
            ' without clearing them.
            If CBool(lcVal) Then
                Me.grdSites(Me.ColumnCount, lcColumnIndex).Value = True
                Me.grdSites(Me.Offset, lcColumnIndex).Value = True
            End If
            Me.grdSites(Me.ColumnCount, lcColumnIndex).ReadOnly = CBool(lcVal)
            Me.grdSites(Me.Offset, lcColumnIndex).ReadOnly = CBool(lcVal)

        ElseIf lcUsrType = Me.ColumnCount Then
            ' ColumnCount off clears and locks ModifyEndOfDayRow and Offset; on unlocks them and
            ' keeps their values.
            If Not CBool(lcVal) Then
                Me.grdSites(Me.ModifyEndOfDayRow, lcColumnIndex).Value = False
                Me.grdSites(Me.Offset, lcColumnIndex).Value = False
            End If
            Me.grdSites(Me.ModifyEndOfDayRow, lcColumnIndex).ReadOnly = Not CBool(lcVal)
            Me.grdSites(Me.Offset, lcColumnIndex).ReadOnly = Not CBool(lcVal)
        End If
    End Sub

    Private Sub OnRemoveUserClicked(sender As Object, e As EventArgs)
        Dim cUsrInfo As frmAccess_API.UserInfo = Nothing
        Dim changes As SecurityUtilsv2_0.modAPISecurityv2_0.UserSiteAccessChanges = Nothing
        Dim oBtn As System.Windows.Forms.DialogResult

        ' The prompt appears only when there are pending edits; otherwise the form closes
        ' directly.
        If Me.HasAccessChanges(cUsrInfo, changes) Then
            oBtn = MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(211488) & Me.SelectedEmail & StringTable.StringTable.GetMessageText(23088), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton3, Nothing)

            If oBtn = DialogResult.Cancel Then
                Exit Sub
            End If

            ' A failed save keeps the form open. No restores the snapshot, and any other answer
            ' closes the form without saving or restoring.
            If oBtn = DialogResult.Yes Then
                If Not Me.SaveUserAccess(changes) Then
                    Exit Sub
                End If
            ElseIf oBtn = DialogResult.No Then
                Me.CopyUserInfo(cUsrInfo)
            End If
        End If

        Me.Close()
    End Sub

    Private Sub OnValidateClicked(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim changes As SecurityUtilsv2_0.modAPISecurityv2_0.UserSiteAccessChanges = Nothing
        Dim cUsrInfo As frmAccess_API.UserInfo = Nothing

        ' Saves only when HasAccessChanges reports edits; otherwise the user is told there is
        ' nothing to save.
        If Me.HasAccessChanges(cUsrInfo, changes) Then
            If Me.SaveUserAccess(changes) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(StringTable.StringTable.GetMessageText(212384)), MsgBoxStyle.OkOnly, Nothing)
            End If
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(StringTable.StringTable.GetMessageText(212516)), MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    Private Sub OnResetClicked(sender As Object, e As EventArgs)
        Dim cUsrInfo As frmAccess_API.UserInfo = Nothing
        Dim changes As SecurityUtilsv2_0.modAPISecurityv2_0.UserSiteAccessChanges = Nothing

        ' With pending edits, the snapshot is restored, the email input is cleared and the grid is
        ' reloaded; with none, the form simply closes.
        If Me.HasAccessChanges(cUsrInfo, changes) Then
            Me.CopyUserInfo(cUsrInfo)
            Me.EmailInput = ""
            Me.LoadUserSites(False)
        Else
            Me.Close()
        End If
    End Sub

End Class
End Namespace

' Saves and shows one user's access rights across sites, using the grdSites grid as the working
' copy. SaveUserAccess requires at least one ticked row, then creates or updates the user through
' the security module. It then replaces the user's combo entry with a record rebuilt from the grid
' by GrabAccessUser, and renames the stored login through ApplyEmailChanges. RefreshUserRow goes
' the other way, adding one grid row per site from a loaded user record. All of them share
' grdSites, SelectedEmail, EmailInput and the login held in _comodFiles.Access.
Namespace WelroDex
Partial Public Class frmAccess_API
    Inherits System.Windows.Forms.Form

#Region "Module Level Variables"
#End Region

    Private Function SaveUserAccess(validResponses As SecurityUtilsv2_0.modAPISecurityv2_0.UserSiteAccessChanges) As Boolean
        'begin comments
        'This routine saves the access rights of the selected user, creating the user first when it is new
        'end comments
        Dim setOK As Boolean = False, vlIHome As Integer, vlI As Integer
        ' A user must hold at least one ticked StartPage cell; otherwise nothing is sent to the
        ' security module.
        vlIHome = grdSites.usrRows.Count - 1
        For vlI = 0 To vlIHome
            If CBool(grdSites(StartPage, vlI).Value) Then
                setOK = True
                Exit For
            End If
        Next vlI
        ' With no ticked row, control jumps to setErrorHandler, shows the message and returns
        ' False.
        If Not setOK Then GoTo setErrorHandler
SetUser:
        ' IsDirty marks a user not yet created, so it goes through CreateUser; otherwise
        ' UpdateUser, which also takes EmailInput for a possible address change.
        If IsDirty Then
            If Not SecurityUtilsv2_0.modAPISecurityv2_0.CreateUser(Me, _comodFiles.Access.UserName, _comodFiles.Access.Password, _comodFiles.Access.PureAPIMasqueradingAs, SelectedEmail, validResponses, True, False) Then Return False
            ' Clearing IsDirty sends the next save down the UpdateUser path, and the change-email
            ' and delete controls are enabled now that the user exists.
            IsDirty = False
            CType(GetChangeEmailButton(Me), Control).Enabled = True
            btnDeleteUser.Enabled = True
        Else
            If Not SecurityUtilsv2_0.modAPISecurityv2_0.UpdateUser(Me, _comodFiles.Access.UserName, _comodFiles.Access.Password, _comodFiles.Access.PureAPIMasqueradingAs, SelectedEmail, EmailInput, validResponses, True, False) Then Return False
        End If
UpdatedNow:     'By now basic details - such as username & e-mail address will have been updated
        IsBusy = True
        ' The combo entry is keyed by the new address when one was typed: SelectedEmail "a@x" with
        ' EmailInput "b@x" stores a record for "b@x", and an empty EmailInput keeps "a@x".
        CType(GetUsersComboBox(Me), ComboBox).Items(_selectedUserIndex) = GrabAccessUser(If(EmailInput = "", SelectedEmail, EmailInput))
        IsBusy = False
        ' Runs only after the security module accepted the change, so LocOpts is never renamed for
        ' a failed save.
        ApplyEmailChanges()
        btnDeleteUser.Enabled = True
SetComplete:
        Return True

setErrorHandler:
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Error: API Changes not saved correctly, please log as user that created this low level user and try again.", MsgBoxStyle.OkOnly, Nothing)
        Return False
    End Function

    Private Sub ApplyEmailChanges()
        'begin comments
        'This routine updates the LocOpts XML file
        'end comments
        If EmailInput <> "" Then
            ' LocOpts is read again before editing, so the write below carries the current file
            ' contents plus the rename.
            _comodSerialise.ReadLocOpts(Me, "", "")
            ' new code, as decided to provided email address, keep user names in record: v1.5.0
            For vlI As Integer = 0 To _comodFiles.LocOpts.APILogins.Count - 1
                ' Every login whose email equals SelectedEmail is renamed, not just the first.
                If _comodFiles.LocOpts.APILogins(vlI).Email = SelectedEmail Then
                    _comodFiles.LocOpts.APILogins(vlI).Email = EmailInput
                End If
            Next vlI
            _comodSerialise.WriteLocOpts(Me)
            ' When the renamed user is the current login, Access.UserName follows, so later calls
            ' such as UpdateUser use the new name.
            If SelectedEmail = _comodFiles.Access.UserName Then _comodFiles.Access.UserName = EmailInput
        End If
    End Sub

    Private Function GrabAccessUser(ByVal AccessUserEmail As String) As UserInfo
        'begin comments
        'This routine takes the access rights from the grid for the user specified in the parameter and returns them as a new record
        'end comments
        Dim CurrentAccessUser As UserInfo
        ' Each grid row with a ticked StartPage cell becomes one Item named by that row's Tag, so
        ' three rows with rows 0 and 2 ticked give two Items.
        CurrentAccessUser = New UserInfo(New SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails)
        Dim vlUser As SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails.Item, vlIpHome As Integer, vlI As Integer
        With CurrentAccessUser
            .Email = AccessUserEmail
            .ForceMFA = chkMFA.Checked
            vlIpHome = grdSites.usrRows.Count - 1
            For vlI = 0 To vlIpHome
                If CBool(grdSites(StartPage, vlI).Value) Then
                    vlUser = New SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails.Item()
                    vlUser.Name = CStr(grdSites.usrRows(vlI).Tag)
                    vlUser.Permissions.IsAdmin = CBool(grdSites(ErrorCode, vlI).Value)
                    vlUser.Permissions.Desktop = GetUserPermissions(vlI)
                    ' The department list kept in the PanelWidth cell's Tag is placed into the
                    ' record as is.
                    vlUser.Permissions.Depts = CType(grdSites(PanelWidth, vlI).Tag, List(Of String))
                    vlUser.CrossRosterCheck = CBool(grdSites(Priority, vlI).Value)
                    vlUser.CrossAvailCheck = CBool(grdSites(Mode, vlI).Value)
                    .Items.Add(vlUser)
                End If
            Next
        End With
        Return CurrentAccessUser
    End Function

    Private Sub RefreshUserRow(ByVal LoadedAccessUser As UserInfo, ByVal AccessName As String, ByVal AccessEmail As String)
        'begin comments
        'This routine adds the grid row of the given site, filled with the access rights that the given user holds there
        'end comments
        Dim vlIHome As Integer, vlI As Integer, vlDeptText As String
        vlIHome = LoadedAccessUser.Items.Count - 1
        For vlI = 0 To vlIHome
            ' Only the first Item whose Name matches the site is shown; Exit Sub below stops the
            ' search there.
            With LoadedAccessUser.Items(vlI)
                If .Name = AccessName Then
                    With .Permissions
                        vlDeptText = ""
                        If .Depts.Count > 0 Then
                            If Not .IsAdmin Then vlDeptText = ""
                        End If
                        ' The values go to grdSites.usrRows.Add in row order. Allow flags keep the
                        ' masked bit value, while DENY flags are inverted with = 0, so a set
                        ' DENY_MODIFY_ROSTERS bit gives an unticked cell.
                        grdSites.usrRows.Add(AccessName, New Object() {AccessEmail, True, .IsAdmin,
                             (.Desktop And enumUserPerm.SEE_FINANCIALS),
                             (.Desktop And enumUserPerm.SEE_ADMIN_FINANCIALS),
                             (.Desktop And enumUserPerm.DENY_MODIFY_ROSTERS) = 0,
                             (.Desktop And enumUserPerm.DENY_UNFINALISE_ROSTERS) = 0, (.Desktop And enumUserPerm.SUBMIT_TIMESHEETS),
                             (.Desktop And enumUserPerm.COMPLETE_END_OF_DAY), (.Desktop And enumUserPerm.DENY_MODIFY_END_OF_DAY) = 0,
                             (.Desktop And enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) = 0, (.Desktop And enumUserPerm.MODIFY_STAFF_LIST),
                             (.Desktop And enumUserPerm.PROCESS_PAYROLLS), (.Desktop And enumUserPerm.DENY_ROSTER_SETUP) = 0,
                             (.Desktop And enumUserPerm.DENY_TIMESHEET_SETTINGS) = 0, (.Desktop And enumUserPerm.DENY_TIME_SETTINGS) = 0,
                             (.Desktop And enumUserPerm.SHOW_SALES_PERCENTAGE), (.Desktop And enumUserPerm.DENY_MODIFY_CLOCK_TIMES) = 0,
                             (.Desktop And enumUserPerm.DENY_ACCESS_LEAVE) = 0, (.Desktop And enumUserPerm.DENY_ASSIGN_STAFF_DEPT) = 0,
                             (.Desktop And enumUserPerm.DENY_ACCESS_REPORT) = 0, vlDeptText, LoadedAccessUser.Items(vlI).CrossRosterCheck, LoadedAccessUser.Items(vlI).CrossAvailCheck})
                        ' The row stays hidden unless the site appears in SiteNames or UserNames.
                        If Not SiteNames.Contains(AccessName) Then
                            If Not UserNames.Contains(AccessName) Then grdSites.usrRows(grdSites.usrRows.Count - 1).Visible = False
                        End If
                        ' Admins get an empty department list, so any departments stored for them
                        ' are dropped from the grid.
                        grdSites(PanelWidth, grdSites.usrRows.Count - 1).Tag =
                            If(.IsAdmin, New List(Of String)(), .Depts)
                        ' For an admin who can create admins, or whose site is not in UserNames,
                        ' or who is the current identity (the masquerade name when set, else the
                        ' login), the StartPage and ErrorCode cells are locked.
                        If .IsAdmin Then
                            'includes a proper check for ultimate's sake v2.3.1.114
                            If .CanCreateAdmins OrElse Not UserNames.Contains(AccessName) OrElse
                                LoadedAccessUser.Email = If(_comodFiles.Access.PureAPIMasqueradingAs <> "", _comodFiles.Access.PureAPIMasqueradingAs, _comodFiles.Access.UserName) Then
                                grdSites(StartPage, grdSites.usrRows.Count - 1).ReadOnly = True
                                grdSites(ErrorCode, grdSites.usrRows.Count - 1).ReadOnly = True
                                ' Priority and Mode stay editable only when the loaded user is
                                ' that current identity.
                                If LoadedAccessUser.Email = If(_comodFiles.Access.PureAPIMasqueradingAs <> "", _comodFiles.Access.PureAPIMasqueradingAs, _comodFiles.Access.UserName) AndAlso (.IsAdmin OrElse .CanCreateAdmins) Then
                                    grdSites(Priority, grdSites.usrRows.Count - 1).ReadOnly = False
                                    grdSites(Mode, grdSites.usrRows.Count - 1).ReadOnly = False
                                Else
                                    grdSites(Priority, grdSites.usrRows.Count - 1).ReadOnly = True
                                    grdSites(Mode, grdSites.usrRows.Count - 1).ReadOnly = True
                                End If
                            End If
                        Else
                            If Not UserNames.Contains(AccessName) Then grdSites(ErrorCode, grdSites.usrRows.Count - 1).ReadOnly = True
                        End If
                        ' SetSiteRowAccess is given the new last row index and the admin flag.
                        SetSiteRowAccess(grdSites.usrRows.Count - 1, .IsAdmin)
                    End With
                    Exit Sub
                End If
            End With
        Next vlI
        ' With no matching Item, the site still gets a row with every flag unticked and empty
        ' department text.
        grdSites.usrRows.Add(AccessName, New Object() {AccessEmail, False, False, False, False, False, False, False, False, False, False,
             False, False, False, False, False, False, False, False, False, False, "", False, False})
        If Not SiteNames.Contains(AccessName) Then
            If Not UserNames.Contains(AccessName) Then grdSites.usrRows(grdSites.usrRows.Count - 1).Visible = False
        End If
        ' ErrorCode is locked for sites not in UserNames, as in the matched branch, and the empty
        ' list keeps the PanelWidth Tag non-null for GrabAccessUser.
        If Not UserNames.Contains(AccessName) Then grdSites(ErrorCode, grdSites.usrRows.Count - 1).ReadOnly = True
        grdSites(PanelWidth, grdSites.usrRows.Count - 1).Tag = New List(Of String)()
    End Sub

End Class
End Namespace

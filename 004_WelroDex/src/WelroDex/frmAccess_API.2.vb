' Sets up and reads an access editor form that grants users access to sites. On load it fetches
' the user list and marks the sites where the signed-in or masqueraded account can create admins
' or is admin. It fills the user combo, loads site departments and builds the optional site combo
' from those permitted sites. BuildAccessChanges later compares grid rows with the selected user's
' current entries to produce additions, modifications and removals, using DepartmentsChanged for
' department lists.
Imports WelroDex.Cloud.Session.modSession
Imports WelroDex.SecurityUtilsv2_0.modAPISecurityv2_0

Namespace WelroDex
Partial Public Class frmAccess_API
    Inherits System.Windows.Forms.Form

    Private Sub HandleFormLoad(sender As Object, e As EventArgs)
        Dim i As Integer
        Dim j As Integer
        Dim _users As List(Of UserInfo)
        Dim Auth As AuthDetails.Item

        ' Runs before the designer check, so the percentage setting is also applied at design
        ' time; everything after it runs only at run time.
        SetColWidthIsPercentage(grdSites, False)
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Return

        ' While a capture is in progress, the header grows by 10 and every column by 40.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            grdSites.usrColHeaderHeight = grdSites.usrColHeaderHeight + 10
            For i = 0 To grdSites.usrColumns.Count - 1
                grdSites.ResizeColumn(grdSites.usrColumns(i).Width + 40, i)
            Next
        End If

        ' When GetUserList returns False, the user and department loading below is skipped and the
        ' form still goes on to size columns and set up the site combo.
        If GetUserList(Me, Username, _comodFiles.Access.Username, _comodFiles.Access.Password, _comodFiles.Access.PureAPIMasqueradingAs, UserList, False, False) Then
            If UserList.Items.Count = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(211204), MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
                Return
            End If
            _users = New List(Of UserInfo)
            For i = 0 To UserList.Items.Count - 1
                _users.Add(New UserInfo(UserList.Items(i)))
                ' Only the entry whose Email matches the masqueraded account, or the login
                ' username when no masquerade is set, adds to UserNames and SiteNames.
                If UserList.Items(i).Email = If(_comodFiles.Access.PureAPIMasqueradingAs <> "", _comodFiles.Access.PureAPIMasqueradingAs, _comodFiles.Access.Username) Then
                    For j = 0 To UserList.Items(i).Items.Count - 1
                        Auth = UserList.Items(i).Items(j)
                        If Auth.Permissions.CanCreateAdmins Then
                            UserNames.Add(Auth.Name)
                        End If
                        If Auth.Permissions.IsAdmin Then
                            SiteNames.Add(Auth.Name)
                        End If
                        Auth = Nothing
                    Next
                End If
            Next
            ' The form closes if that account has neither right at any site, since no site could
            ' then be offered.
            If UserNames.Count = 0 AndAlso SiteNames.Count = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(211308), MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
                Return
            End If
            ' Sorting and the trailing combo entry are handled here; ReadUsersFromCombo relies on
            ' that entry being last.
            PopulateUsers(_users)
            If Not GetSitesDepartmentList(Me, _comodFiles.Access.Username, _comodFiles.Access.Password, _comodFiles.Access.PureAPIMasqueradingAs, SiteDepartments, True, False) Then
                Me.Close()
                Return
            End If
        End If

        AutoSizeColumns()
        If _comodFiles.Access.Sites.Count > 0 Then
            cboSites.Visible = True
            lblSites.Visible = True
            ' The message text always occupies index 0, which SelectedIndex = 0 below selects by
            ' default.
            cboSites.Items.Add(StringTable.StringTable.GetMessageText(211430))
            ' At this point only the message text is in the combo, so the main site is added only
            ' when it is available and the AppCredentials user holds one of the two rights.
            If Not cboSites.Items.Contains(_comodFiles.Access.MainSiteName) AndAlso _comodFiles.Access.MainSiteIsAvailable() Then
                If SiteNames.Contains(_comodFiles.AppCredentials.Username) OrElse UserNames.Contains(_comodFiles.AppCredentials.Username) Then
                    cboSites.Items.Add(_comodFiles.Access.MainSiteName)
                End If
            End If
            ' A site is listed only when its Username is in SiteNames or UserNames, and each name
            ' is added only once.
            For i = 0 To _comodFiles.Access.Sites.Count - 1
                If SiteNames.Contains(_comodFiles.Access.Sites(i).Username) OrElse UserNames.Contains(_comodFiles.Access.Sites(i).Username) Then
                    If Not cboSites.Items.Contains(_comodFiles.Access.Sites(i).Name) Then
                        cboSites.Items.Add(_comodFiles.Access.Sites(i).Name)
                    End If
                End If
            Next
            cboSites.SelectedIndex = 0
        Else
            cboSites.Visible = False
            lblSites.Visible = False
        End If
    End Sub

    Private Sub AutoSizeColumns()
        Dim i As Integer
        Dim w As Integer
        Dim x As Integer
        Dim W1 As Integer
        Dim Fnt As System.Drawing.Font

        Fnt = grdSites.Font
        If grdSites.usrColumns.Count > 0 Then
            ' Column 0 takes the widest of its header and every cell text, each with 15 of
            ' padding; for example header 60, cells 80 and 50 give 95.
            w = _comodMain.measureStringWidth(grdSites.usrColumns(0).HeaderText, Fnt) + 15
            For x = 0 To grdSites.usrRows.Count - 1
                W1 = _comodMain.measureStringWidth(CStr(grdSites(0, x).Value), Fnt) + 15
                If w < W1 Then w = W1
            Next
            grdSites.ResizeColumn(w, 0)
            ' The middle columns are sized to their header text alone, and the last column keeps
            ' its current width.
            For i = 1 To grdSites.usrColumns.Count - 2
                W1 = _comodMain.measureStringWidth(grdSites.usrColumns(i).HeaderText, Fnt) + 15
                grdSites.ResizeColumn(W1, i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Collects the department names of every SiteDepartments entry whose _id equals Key, so an
    ''' unknown key yields an empty list.
    ''' </summary>
    Private Function GetDepartmentsForSite(Key As String) As List(Of String)
        Dim i As Integer
        Dim x As Integer
        Dim _comp As List(Of String)

        _comp = New List(Of String)
        For i = 0 To SiteDepartments.Items.Count - 1
            If SiteDepartments.Items(i)._id = Key Then
                For x = 0 To SiteDepartments.Items(i).Departments.Count - 1
                    _comp.Add(SiteDepartments.Items(i).Departments(x).Name)
                Next
            End If
        Next
        Return _comp
    End Function

    Private Sub PopulateUsers(users As List(Of UserInfo))
        Dim i As Integer

        users.Sort(Function(x, y)
                       Return x.Name.CompareTo(y.Name)
                   End Function)
        cboUsers.Items.Clear()

        For i = 0 To users.Count - 1
            cboUsers.Items.Add(users(i))
        Next
        cboUsers.Items.Add(StringTable.StringTable.GetMessageText(211444))
    End Sub

    Private Function ReadUsersFromCombo() As List(Of UserInfo)
        Dim _users As List(Of UserInfo)
        Dim i As Integer

        _users = New List(Of UserInfo)

        ' Stops one short of the end to skip the message text that PopulateUsers appends after the
        ' users.
        For i = 0 To cboUsers.Items.Count - 2
            _users.Add(cboUsers.Items(i))
        Next
        Return _users
    End Function

    ''' <summary>
    ''' _nosites is always replaced with a new list. _user is set only when a user is selected; with
    ''' no selection, the result holds just the ForceMFA flag.
    ''' </summary>
    Private Function BuildAccessChanges(ByRef _user As UserInfo, ByRef _nosites As List(Of String)) As UserSiteAccessChanges
        Dim _siteChanges As UserSiteAccessChanges
        Dim i1 As Integer
        Dim _site As String
        Dim Chk As Boolean
        Dim admin As Boolean
        Dim access As enumUserPerm
        Dim depts As List(Of String)
        Dim _save As Boolean
        Dim usrCalc As Boolean
        Dim _useLoc As Integer
        Dim Auth As AuthDetails.Item

        _siteChanges = New UserSiteAccessChanges
        _nosites = New List(Of String)

        If _selectedUserIndex <> -1 Then
            _user = cboUsers.Items(_selectedUserIndex)
            For i1 = 0 To grdSites.usrRows.Count - 1
                _site = CStr(grdSites.usrRows(i1).Tag)
                ' Each row's site key comes from the row Tag, and its settings from the columns
                ' indexed by StartPage, ErrorCode, PanelWidth, Priority and Mode.
                Chk = CBool(grdSites(StartPage, i1).Value)
                admin = CBool(grdSites(ErrorCode, i1).Value)
                access = GetUserPermissions(i1)
                depts = grdSites(PanelWidth, i1).Tag
                _save = CBool(grdSites(Priority, i1).Value)
                usrCalc = CBool(grdSites(Mode, i1).Value)
                _useLoc = _user.findSite(_site)

                ' A checked site the user already has is modified only if a setting differs, and a
                ' checked site the user lacks is always added as a modification. An unchecked site
                ' the user has is removed, and _nosites records every site touched.
                If Chk Then
                    If _useLoc <> -1 Then
                        Auth = _user.Items(_useLoc)
                        ' Desktop permission is compared only for non-admin rows, so changing it
                        ' on an admin row alone records no change.
                        If Auth.CrossRosterCheck <> _save OrElse Auth.CrossAvailCheck <> usrCalc OrElse Auth.Permissions.IsAdmin <> admin OrElse (Not admin AndAlso Auth.Permissions.Desktop <> access) OrElse DepartmentsChanged(Auth.Permissions.Depts, depts) Then
                            _siteChanges.ToModify.Add(New UserSiteAccessChanges.Modification(_site, admin, access, depts, _save, usrCalc))
                            _nosites.Add(_site)
                        End If
                        Auth = Nothing
                    Else
                        _siteChanges.ToModify.Add(New UserSiteAccessChanges.Modification(_site, admin, access, depts, _save, usrCalc))
                        _nosites.Add(_site)
                    End If
                ElseIf _useLoc <> -1 Then
                    _siteChanges.ToRemove.Add(_site)
                    _nosites.Add(_site)
                End If
            Next
        End If
        _siteChanges.ForceMFA = chkMFA.Checked
        Return _siteChanges
    End Function

    ''' <summary>
    ''' Compares the lists as sets after a count check, so order is ignored. For example, A,A
    ''' against A,B differs because B is missing, while A,A,B against A,B,B counts as unchanged.
    ''' </summary>
    Private Function DepartmentsChanged(_olddepts As List(Of String), _newdepts As List(Of String)) As Boolean
        Dim i As Integer

        If _olddepts.Count <> _newdepts.Count Then Return True
        For i = 0 To _olddepts.Count - 1
            If Not _newdepts.Contains(_olddepts(i)) Then Return True
        Next
        For i = 0 To _newdepts.Count - 1
            If Not _olddepts.Contains(_newdepts(i)) Then Return True
        Next
        Return False
    End Function

End Class

End Namespace

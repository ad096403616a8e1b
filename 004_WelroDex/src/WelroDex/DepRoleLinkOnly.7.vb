' Links departments to roles on a form and persists the links. The tree shows either departments
' with roles beneath them or roles with departments beneath them, depending on UserView.
' SaveDepRoleLink turns either layout into one department-to-roles map and writes it onto the
' _comodFiles.Depts items. It then saves roles, converts the departments into the default user
' settings, writes the settings and sends the links with the session username. The save handler
' and RemoveSelectedRoles both depend on which items are checked in RoleListView.
Imports Helpers2
Imports MessageDialogs

Namespace WelroDex
Partial Public Class DepRoleLinkOnly
    Inherits System.Windows.Forms.Form

#Region " Variables "

    ''' <summary>
    ''' SaveDEpRoleLink
    ''' </summary>
    Public Sub SaveDepRoleLink()
        Dim DeptNode As TreeNode
        Dim LegacyFormat As Boolean = False
        Dim RolesLinked As List(Of String)

        ' Maps each department name to a List(Of String) of role names. SortedList.Add throws on a
        ' duplicate key, so two department nodes with the same text would fail here.
        Dim newDeptstoAdd As New SortedList
        If UserView = tUserView.DepartmentTree Then
            For Each DeptNode In DepartmentTree2.Nodes(0).Nodes
                If DeptNode.Nodes.Count > 0 Then
                    RolesLinked = New List(Of String)
                    For Each RoleNode As TreeNode In DeptNode.Nodes
                        RolesLinked.Add(RoleNode.Text)
                    Next
                    newDeptstoAdd.Add(DeptNode.Text, RolesLinked)
                End If
            Next
        Else
            ' In role view the tree is inverted, so roles are appended to each department's
            ' existing entry. For example, roles A and B both under department X give X → [A, B].
            For Each RoleNode As TreeNode In DepartmentTree2.Nodes(0).Nodes
                If RoleNode.Nodes.Count > 0 Then
                    For Each DeptNode In RoleNode.Nodes
                        If newDeptstoAdd.Contains(DeptNode.Text) Then
                            ' The SortedList indexer returns Object, so this Add is a late-bound
                            ' call on the stored List.
                            newDeptstoAdd(DeptNode.Text).Add(RoleNode.Text)
                        Else
                            RolesLinked = New List(Of String)
                            RolesLinked.Add(RoleNode.Text)
                            newDeptstoAdd.Add(DeptNode.Text, RolesLinked)
                        End If
                    Next
                End If
            Next
        End If
        ' Every department absent from the map gets LinkedRoles set to Nothing, which clears any
        ' links it had before.
        For i As Integer = 0 To _comodFiles.Depts.Items.Count - 1
            If newDeptstoAdd.Contains(_comodFiles.Depts.Items(i).Name) Then
                _comodFiles.Depts.Items(i).LinkedRoles = newDeptstoAdd(_comodFiles.Depts.Items(i).Name)
            Else
                _comodFiles.Depts.Items(i).LinkedRoles = Nothing
            End If
        Next
        SaveRole()
        ' Legacy format is used only when payroll is centralised and this location is itself the
        ' bureau.
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            LegacyFormat = _comodFiles.GarviDex.ThisLocationIsPayrollBureau
        Else
            LegacyFormat = False
        End If
        ' Departments are converted into the default settings before the write so that the written
        ' settings carry the new links.
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclDepartments(_defaultUserSettings, _comodFiles.Depts)
        ' are we saving it to sportal so they can sync with sportal
        _comodSerialise.WriteUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, _currentUserSettings, _defaultUserSettings, False, LegacyFormat)
        modSportal.Send_LinkedRolesToSportal(Cloud.Session.modSession.Username, _comodFiles.Depts)
    End Sub

    ''' <summary>
    ''' LoadInformation
    ''' </summary>
    Public Sub LoadInformation()
        ' The original back colour is kept so it can be restored after the loops.
        Dim originalBackColor As Color = BackColor
        ' The outer loop runs 100 times and the inner loop 100 times, giving 10,000 passes. Each
        ' pass sets the title to the outer counter, pumps messages with DoEvents and changes the
        ' back colour between LockWindowUpdate calls.
        For r As Integer = 1 To 100
            SkinModule.LockWindowUpdate(Handle.ToInt32())
            BackColor = Color.Red
            SkinModule.LockWindowUpdate(0)
            For indx As Integer = 1 To 100
                Text = "" & r.ToString() & ""
                Application.DoEvents()
                SkinModule.LockWindowUpdate(Handle.ToInt32())
                BackColor = Color.Green
                SkinModule.LockWindowUpdate(0)
            Next
            SkinModule.LockWindowUpdate(0)
        Next
        SkinModule.LockWindowUpdate(0)

        BackColor = originalBackColor
        Return
    End Sub

#End Region

#Region " Events "

    Private Sub RunLoadWithProgress(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Runs LoadInformation inside a modal progress dialog.
        Call New ProgressDlg("Loading Department / Role Linking.", AddressOf LoadInformation, True).ShowDialog()
    End Sub

    Private Sub OnSaveClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Saving runs only when no role is left checked. Otherwise focus moves to the add-role button and
        ' nothing is saved.
        If RoleListView.CheckedItems.Count = 0 Then
            ' After saving, the tree is rebuilt from the stored data and the form is marked clean.
            SaveDepRoleLink()
            RebuildTree(sender, e)
            _isDirty = False
            MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
        Else
            ' When any role is still checked, nothing is saved and focus moves to the add-role
            ' button.
            MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            butAddRole.Select()
        End If
    End Sub

    Private Sub HandleCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Private Sub HandleAddRoleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AddSelectedRoles()
    End Sub

    Private Sub HandleRemoveRoleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RemoveSelectedRoles()
    End Sub

    ''' <summary>
    ''' Removes A Role From a Dept
    ''' </summary>
    Public Sub RemoveSelectedRoles()
        Dim SelectedNode As TreeNode
        Dim DeptSelected As String
        Dim RoleSelected As String
        DeptSelected = ""
        RoleSelected = ""
        SelectedNode = DepartmentTree2.SelectedNode
        ' Climbs to the level-1 ancestor, so selecting a deeper node acts on its parent. No
        ' selection or the root (level 0) is rejected below.
        Do While SelectedNode IsNot Nothing AndAlso SelectedNode.Level > 1
            SelectedNode = SelectedNode.Parent
        Loop
        If SelectedNode Is Nothing OrElse SelectedNode.Level = 0 Then
            MessageBoxCompat.ShowMessage(Me, "No Department are Selected", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        If RoleListView.CheckedItems.Count = 0 Then
            MessageBoxCompat.ShowMessage(Me, "No roles selected to unlink.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        ' Checked items are roles in department view and departments in role view. Each pair is
        ' passed to LinkDeptRole with the remove action.
        If UserView = tUserView.DepartmentTree Then
            DeptSelected = SelectedNode.Text
            For Each one In RoleListView.CheckedItems
                RoleSelected = CStr(one.Text)
                LinkDeptRole(DeptSelected, RoleSelected, tEditActions.remove)
            Next
        Else
            RoleSelected = SelectedNode.Text
            For Each one In RoleListView.CheckedItems
                DeptSelected = CStr(one.Text)
                LinkDeptRole(DeptSelected, RoleSelected, tEditActions.remove)
            Next
        End If
    End Sub

#End Region

End Class
End Namespace

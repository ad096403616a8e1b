' Keeps department-to-role links in step across three stores: the tree view, the _userTable rows
' of Department/Allowance pairs, and the LinkedRoles lists in _comodFiles.Depts.
' AddRoleToDepartment and OnRemoveRoleClick take the department and role from the selected tree
' node, swapping them according to UserView, and pass them to LinkDeptRole. LinkDeptRole updates
' the tree, then the table, then the department list through AddRoleFromDepts or
' RemoveRoleFromDepts. ReloadInfo and SelectSiteAndLoad reload everything in the same order and
' then rebuild the tree. ConfirmClose treats any pending table change as unsaved work.
Imports WelroDex.modGeneral
Imports WelroDex.CloudAPIDirect
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class DepRoleLinkOnly
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In department view the top nodes are departments and their children are roles; in the other
    ''' view this is reversed, so FindText and NodeText swap. Act becomes the image index for the
    ''' new child node. If the parent node is not found, the sub returns before the table or the
    ''' department list is touched.
    ''' </summary>
    Public Sub LinkDeptRole(ByVal Dept As String, ByVal Role As String, Action As tEditActions)
        Dim tn As TreeNode
        Dim FindText As String
        Dim i As Integer
        Dim Act As Integer
        Dim tnSelected As TreeNode
        Dim NodeText As String
        Dim rw As DataRow
        Dim rw1() As DataRow

        NodeText = ""
        If UserView = tUserView.DepartmentTree Then
            FindText = Dept
            NodeText = Role
            tn = FindNode(FindText)
        Else
            FindText = Role
            NodeText = Dept
            tn = FindNode(FindText)
        End If

        If UserView = tUserView.DepartmentTree Then
            Act = 1
        Else
            Act = 2
        End If

        If tn Is Nothing Then Exit Sub

        tnSelected = tn
        ' The child key is its own text. It is added only when absent and removed only when
        ' present, so repeated calls never create duplicate nodes.
        If tnSelected.Nodes.ContainsKey(NodeText) Then
            If Action = tEditActions.Remove Then
                tnSelected.Nodes.RemoveByKey(NodeText)
            End If
        Else
            If Action = tEditActions.Add Then
                tnSelected.Nodes.Add(NodeText, NodeText, Act)
                tnSelected.Expand()
            End If
        End If

        If Action = tEditActions.Add Then
            ' Single quotes are doubled so that a name containing an apostrophe does not break the
            ' Select filter expression.
            rw1 = _userTable.Select("Department='" & Replace(Dept, "'", "''") & "' and Allowance='" & Replace(Role, "'", "''") & "'")
            ' A row is added only when no matching pair exists. Columns 0 and 1 are written by
            ' position, so they must be the Department and Allowance columns named in the filter.
            If rw1.Length = 0 Then
                rw = _userTable.NewRow
                rw.Item(0) = Dept
                rw.Item(1) = Role
                _userTable.Rows.Add(rw)
            End If
            AddRoleFromDepts(Dept, Role)
        Else
            ' Any action other than Add takes this branch. Delete only marks the rows, which keeps
            ' them visible to GetChanges in ConfirmClose until the table is accepted or saved.
            rw1 = _userTable.Select("Department='" & Replace(Dept, "'", "''") & "' and Allowance='" & Replace(Role, "'", "''") & "'")
            i = 0
            Do Until i >= rw1.Length
                rw1(i).Delete()
                i = i + 1
            Loop
            RemoveRoleFromDepts(Dept, Role)
        End If

        tnSelected = Nothing
        ' The list view is refreshed from the parent node's Tag, not from NodeText.
        RefreshListView(CStr(tn.Tag))
    End Sub


    ''' <summary>
    ''' Finds the first department whose name matches Dept ignoring case. It adds Role to that
    ''' department unless it is already linked under any casing, and creates the list if it is
    ''' Nothing.
    ''' </summary>
    Public Sub AddRoleFromDepts(ByVal Dept As String, ByVal Role As String)
        Dim i As Integer
        Dim icnt As Integer
        Dim boolDept As Boolean
        Dim iRole As Integer
        Dim intMaxRole As Integer

        boolDept = False
        icnt = _comodFiles.Depts.Items.Count - 1
        i = 0
        Do Until i > icnt
            If _comodFiles.Depts.Items(i).Name.ToUpper = Dept.ToUpper Then

                If _comodFiles.Depts.Items(i).LinkedRoles Is Nothing = False Then
                    iRole = 0
                    intMaxRole = _comodFiles.Depts.Items(i).LinkedRoles.Count - 1
                    Do Until iRole > intMaxRole
                        If _comodFiles.Depts.Items(i).LinkedRoles.Item(iRole).ToUpper = Role.ToUpper Then
                            boolDept = True
                            Exit Do
                        End If
                        iRole = iRole + 1
                    Loop
                End If

                If boolDept = False Then
                    If _comodFiles.Depts.Items(i).LinkedRoles IsNot Nothing Then
                        _comodFiles.Depts.Items(i).LinkedRoles.Add(Role)
                    Else
                        _comodFiles.Depts.Items(i).LinkedRoles = New List(Of String)
                        _comodFiles.Depts.Items(i).LinkedRoles.Add(Role)
                    End If
                    Exit Do
                End If
            End If
            i = i + 1
        Loop

    End Sub

    ''' <summary>
    ''' Removes only the first case-insensitive match of Role, from the first department whose name
    ''' matches, then stops searching.
    ''' </summary>
    Public Sub RemoveRoleFromDepts(ByVal Dept As String, ByVal Role As String)

        Dim i As Integer
        Dim icnt As Integer
        Dim iRole As Integer
        Dim intMaxRole As Integer

        icnt = _comodFiles.Depts.Items.Count - 1
        i = 0
        Do Until i > icnt
            If _comodFiles.Depts.Items(i).Name.ToUpper = Dept.ToUpper Then
                'now we have found the department we remove the selected role from this department.
                intMaxRole = _comodFiles.Depts.Items(i).LinkedRoles.Count - 1
                iRole = 0
                Do Until iRole > intMaxRole
                    If _comodFiles.Depts.Items(i).LinkedRoles.Item(iRole).ToUpper = Role.ToUpper Then
                        _comodFiles.Depts.Items(i).LinkedRoles.RemoveAt(iRole)
                        Exit Do
                    End If
                    iRole = iRole + 1
                Loop
                Exit Do
            End If
            i = i + 1
        Loop
    End Sub

    ''' <summary>
    ''' A top-level selection does nothing. A level 1 node is used as the parent, and a level 2 node
    ''' is replaced by its parent. In the non-department view, Role is passed as the department and
    ''' the node's text as the role, because the top nodes there are roles.
    ''' </summary>
    Public Sub AddRoleToDepartment(ByRef Role As String)
        Dim tn As TreeNode
        tn = Nothing
        If DepartmentTree2.SelectedNode.Level = 0 Then
            Exit Sub
        Else
            If DepartmentTree2.SelectedNode.Level = 1 Then
                'Node is a first level node.
                tn = DepartmentTree2.SelectedNode
            ElseIf DepartmentTree2.SelectedNode.Level = 2 Then
                tn = DepartmentTree2.SelectedNode.Parent
            End If
        End If

        If UserView = tUserView.DepartmentTree Then
            LinkDeptRole(CStr(tn.Tag), Role, tEditActions.Add)
        Else
            LinkDeptRole(Role, tn.Text, tEditActions.Add)
        End If

    End Sub

    Private Sub OnRemoveRoleClick(sender As Object, e As EventArgs)

        Dim Link2 As String
        Dim ReturnedText As String
        Dim tnSelected As TreeNode

        Link2 = ""
        ReturnedText = ""
        tnSelected = DepartmentTree2.SelectedNode

        ' Only child nodes (level 2) carry a pair. The parent's Tag and the node's Tag supply the
        ' two names, ordered by the current view.
        If tnSelected.Level = 1 Or DepartmentTree2.SelectedNode.Level = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Sorry - this option is only available for roles when you are not in Departmet/Role view", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        Link2 = CStr(tnSelected.Parent.Tag)
        ReturnedText = CStr(tnSelected.Tag)
        If UserView = tUserView.DepartmentTree Then
            LinkDeptRole(Link2, ReturnedText, tEditActions.Remove)
        Else
            LinkDeptRole(ReturnedText, Link2, tEditActions.Remove)
        End If

    End Sub

    Public Sub SaveRole()

    End Sub


    Public Sub LoadSettingsFromServer()
        Dim boolIsBureauUser As Boolean
        Dim ret As Boolean


        ' The location counts as a bureau only when centralised payroll is switched on.
        If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then
            boolIsBureauUser = _comodFiles.GarviDex.ThisLocationIsPayrollBureau
        Else
            boolIsBureauUser = False
        End If

        ret = ReadUserSettingsAPI2_0(Me, Cloud.Session.modSession.Username, _currentUserSettings, _defaultUserSettings, True, boolIsBureauUser)
        ' When the read returns True the sub exits early, so CheckRunForms runs only when the read
        ' returns False.
        If ret = True Then Exit Sub

        Call CheckRunForms(Me)

    End Sub

    Public Sub DeptFormDeptChanged(Sender As Object, e As EventArgs)
        ReloadInfo()
    End Sub

    Public Sub ReloadInfo()

        ' The flag stays True while the loaders run, so CycleUserView returns at once if it fires
        ' during the load. It is cleared before the combo is reset to index 0.
        _hasChanges = True

        LoadRoles_forLink()
        LoadDepartments()
        LoadRoles()
        LoadLinks()
        _hasChanges = False
        ViewByCombo.SelectedIndex = 0
        Call RebuildTree(Nothing, Nothing)
    End Sub

    Private Sub ConfirmClose(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        'If changes have taken place.
        If _userTable.GetChanges Is Nothing = False Then
            ' DefaultButton2 makes No the default. Any answer other than Yes cancels the close and
            ' returns focus to the form.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You have chosen to exit with unsaved role changes. " & vbCrLf & "Are you sure you wish to exit without saving.", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.Yes Then
                Me.Select()
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub SelectSiteAndLoad(ByVal sender As Object, ByVal e As EventArgs)
        Dim siteList As List(Of frmSelectSite.clSite)
        Dim i As Integer
        Dim frmSite As frmSelectSite
        Dim icnt As Integer
        Dim frmSetup As DepartmentSetup2.DepartmentSetupForm

        _hasChanges = True
        Control.CheckForIllegalCrossThreadCalls = False

        ' Unless _loadStage is 1, the department setup runs first. Only sites with an empty
        ' SeparatePayrollForMainSite are offered. Each entry keeps its index i so that a choice
        ' maps back into Sites.
        If _loadStage <> 1 Then
            siteList = New List(Of frmSelectSite.clSite)
            icnt = _comodFiles.GarviDex.Sites.Count - 1
            i = 0
            Do Until i > icnt
                If _comodFiles.GarviDex.Sites(i).SeparatePayrollForMainSite = "" Then
                    siteList.Add(New frmSelectSite.clSite(_comodFiles.GarviDex.Sites(i).FullSiteName, i, _comodFiles.GarviDex.Sites(i).SiteName))
                End If
                i = i + 1
            Loop

            ' With exactly one eligible site, setup opens for it directly. Otherwise the picker is
            ' shown, and cancelling it skips setup but still reloads.
            If siteList.Count = 1 Then
                frmSetup = New DepartmentSetup2.DepartmentSetupForm(_comodFiles.GarviDex.Sites(siteList(0).Index))
                frmSetup.ShowDialog(Me)
            Else
                frmSite = New frmSelectSite(siteList)
                frmSite.ShowDialog(Me)
                If Not frmSite.retCancelled Then
                    frmSetup = New DepartmentSetup2.DepartmentSetupForm(_comodFiles.GarviDex.Sites(frmSite.retIndex))
                    frmSetup.ShowDialog(Me)
                End If
            End If
        End If

        LoadSettingsFromServer()
        LoadRoles_forLink()
        LoadDepartments()
        LoadRoles()
        LoadLinks()
        _hasChanges = False
        ViewByCombo.SelectedIndex = 0
        Call RebuildTree(Nothing, e)
    End Sub

    Private Sub CloseThisForm(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As Form
        frm = Me
        ' Passes this form to SkinFormAndFitScreen with True. Nothing in this handler closes the
        ' form.
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub

    Private Sub CycleUserView(sender As Object, e As EventArgs)
        If _hasChanges Then Exit Sub

        ' The combo's zero-based index is shifted by one to reach the enum, so index 0 maps to
        ' tUserView value 1.
        UserView = CType(ViewByCombo.SelectedIndex + 1, tUserView)
        Call RebuildTree(sender, e)
    End Sub

    Private Sub OnShown(sender As Object, e As EventArgs)
        Call CheckRunForms(Me)
    End Sub

End Class


End Namespace

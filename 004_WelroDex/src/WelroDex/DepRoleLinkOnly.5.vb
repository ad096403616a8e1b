' Fills the role list view of a department and role linking form and reads back what the user
' picked. RefreshListView filters the user table by the chosen tree label and gathers the matching
' values into a quoted list. It uses that list to split the rows of one of two tables into an
' "Accessing" group and an "Assigned" group. AddSelectedRoles relies on the "Assigned" group key,
' and on item keys that equal their text, to skip entries that are already linked. The selection
' helpers read either the list view or DepartmentTree2, depending on UserView, and both need a
' list item to be selected.
Namespace WelroDex
Partial Public Class DepRoleLinkOnly
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds RoleListView for WhichOne; the columns, headers, filters, source table and icon all
    ''' switch on whether UserView is the department tree.
    ''' </summary>
    Public Sub RefreshListView(WhichOne As String)
        Dim UsersList_dv As System.Data.DataView
        Dim UserRow As Object
        Dim InList As String

        Dim Com As String
        Dim GroupCom As String

        Dim roleView_dv As System.Data.DataRow()
        Dim tpv As System.Data.DataView
        Dim ND As System.Data.DataTable

        Dim Gp2 As System.Windows.Forms.ListViewGroup

        Dim Gp As System.Windows.Forms.ListViewGroup

        Dim RIconIndex As Integer

        With RoleListView
            .BeginUpdate()
            .Items.Clear()
            .View = View.LargeIcon
            .LargeImageList = ImageList1
            .SmallImageList = ImageList1
            .Columns.Clear()
            .Groups.Clear()

            Gp = New System.Windows.Forms.ListViewGroup("Accessing", "Roles")

            Gp2 = New System.Windows.Forms.ListViewGroup("Assigned", CStr(LoadResourceObject(308242)) & WhichOne)

            ' DefaultView belongs to the table, so the RowFilter set below stays on _userTable
            ' after this call returns.
            UsersList_dv = _userTable.DefaultView

            If UserView = tUserView.DepartmentTree Then
                ' Single quotes are doubled so the name stays inside the filter literal; for
                ' example, O'Neil becomes 'O''Neil'.
                UsersList_dv.RowFilter = "Department = '" & Replace(WhichOne, "'", "''") & "'"
                Gp.Header = "Roles"
                .Columns.Add("Role", 300, HorizontalAlignment.Left)
                Gp2.Header = CStr(LoadResourceObject(308304)) & WhichOne
                lblDesc.Text = CStr(LoadResourceObject(308390)) & WhichOne
            Else
                .Columns.Add("Department", 300, HorizontalAlignment.Left)
                UsersList_dv.RowFilter = StringResources2.StringTable.GetMessageText(308434) & Replace(WhichOne, "'", "''") & "'"
                Gp.Header = CStr(LoadResourceObject(308454))
                Gp2.Header = CStr(LoadResourceObject(308500)) & WhichOne
                lblDesc.Text = CStr(LoadResourceObject(308596)) & WhichOne
            End If

            InList = CStr(LoadResourceObject(16838))
            ' Takes column 1 of each filtered row in the department tree view and column 0
            ' otherwise, quoting and escaping each value the same way as the filter.
            For Each UserRow In UsersList_dv
                If UserView = tUserView.DepartmentTree Then
                    InList = InList & ("'" & Replace(UserRow(1) & "", "'", "''") & CStr(LoadResourceObject(308628)))
                Else
                    InList = InList & ("'" & Replace(UserRow(0) & "", "'", "''") & StringResources2.StringTable.GetMessageText(308628))
                End If
            Next

            ' Drops the last character, which was added after the final value.
            InList = Strings.Left(InList, Len(InList) - 1)
            If InList = "" Then
                InList = CStr(LoadResourceObject(16838))
            End If
            InList = InList & StringResources2.StringTable.GetMessageText(16844)

            ' When the built list equals a fixed resource text, separate resource filters are used
            ' instead of appending InList.
            If InList = StringResources2.StringTable.GetMessageText(308636) Then
                Com = CStr(LoadResourceObject(308644))
                GroupCom = CStr(LoadResourceObject(308678))
            Else
                Com = CStr(LoadResourceObject(308718)) & InList
                GroupCom = StringResources2.StringTable.GetMessageText(308746) & InList
            End If

            ' ND is the table that both groups are drawn from; the department tree view reads
            ' _departmentTable and the other view reads _departmentTable2.
            If UserView = tUserView.DepartmentTree Then
                ND = _departmentTable
            Else
                ND = _departmentTable2
            End If

            Dim roleRow As System.Data.DataRow

            roleView_dv = ND.Select(GroupCom)
            For Each roleRow In roleView_dv
                Gp2.Items.Add(CStr(roleRow(0)))
            Next

            roleView_dv = ND.Select(Com)
            For Each roleRow In roleView_dv
                Gp.Items.Add(CStr(roleRow(0)))
            Next

            .Groups.Add(Gp)
            .Groups.Add(Gp2)
            .ShowGroups = True

            tpv = ND.DefaultView
            ' Icon 1 marks entries in the department tree view and icon 2 marks entries in the
            ' other view.
            RIconIndex = 1
            If UserView = tUserView.DepartmentTree Then
                RIconIndex = 1
            Else
                RIconIndex = 2
            End If

            Dim tRoles() As Data.DataRow
            Dim ID As String

            ' Each item is added with ID as both key and text, which lets AddSelectedRoles find it
            ' by text with ContainsKey.
            tRoles = tpv.Table.Select(Com)
            For Each roleRow In tRoles
                ID = CStr(roleRow(0))
                .Items.Add(ID, ID, RIconIndex).Group = Gp
            Next

            Dim assignedRoles() As Data.DataRow

            assignedRoles = ND.DefaultView.Table.Select(GroupCom)
            For Each roleRow In assignedRoles
                ID = CStr(roleRow(0))
                .Items.Add(ID, ID, RIconIndex).Group = Gp2
            Next

            .ShowGroups = True
            .EndUpdate()
            .EndUpdate()
            .EndUpdate()
        End With

    End Sub

    Public Sub AddSelectedRoles()

        ' Only checked items not already in the group keyed "Assigned" are passed to
        ' AddRoleToDepartment, so checking an entry that is already linked adds nothing.
        For Each Item As ListViewItem In RoleListView.CheckedItems

            If RoleListView.Groups("Assigned").Items.ContainsKey(Item.Text) = False Then
                AddRoleToDepartment(Item.Text)
            End If

        Next
    End Sub

    Private Sub OnAddRolesClicked(ByVal sender As System.Object, ByVal e As System.EventArgs)

        AddSelectedRoles()

    End Sub

    ''' <summary>
    ''' Compares upper-cased texts so the match ignores case, and searches only the direct children
    ''' of the first root node; it returns Nothing for a Nothing label or when nothing matches.
    ''' </summary>
    Public Function FindNode(Label As String) As System.Windows.Forms.TreeNode

        If Label Is Nothing Then
            Return Nothing
        End If


        For Each N As System.Windows.Forms.TreeNode In DepartmentTree2.Nodes(0).Nodes

            If UCase(N.Text) = UCase(Label) Then
                Return N
            End If

        Next N
        Return Nothing

    End Function

    ''' <summary>
    ''' Throws if no list item is selected, because SelectedItems(0) is read before the view is
    ''' checked. Outside the department tree view the tree node is used, moved up one level when it
    ''' is deeper than level 1, so a level 2 node yields its level 1 parent.
    ''' </summary>
    Public Function SelectedRole() As String
        Dim TN As System.Windows.Forms.TreeNode = DepartmentTree2.SelectedNode
        Dim L As System.Windows.Forms.ListViewItem

        L = RoleListView.SelectedItems(0)

        If UserView = tUserView.DepartmentTree Then
            SelectedRole = L.Text
            Exit Function
        End If

        If TN.Level > 1 Then
            TN = TN.Parent
        End If

        SelectedRole = TN.Text
    End Function
    ''' <summary>
    ''' Works like SelectedRole with the view test inverted: it returns the list item text outside
    ''' the department tree view and the tree node text inside it.
    ''' </summary>
    Public Function SelectedDepartment() As String
        Dim TN As System.Windows.Forms.TreeNode = DepartmentTree2.SelectedNode
        Dim L As System.Windows.Forms.ListViewItem

        L = RoleListView.SelectedItems(0)

        If UserView <> tUserView.DepartmentTree Then
            SelectedDepartment = L.Text
            Exit Function
        End If

        If TN.Level > 1 Then
            TN = TN.Parent
        End If

        SelectedDepartment = TN.Text
    End Function

End Class
End Namespace

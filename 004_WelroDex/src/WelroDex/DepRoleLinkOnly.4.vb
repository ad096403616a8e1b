' Builds a two-level tree of users grouped by department or by role, and refreshes the list view
' when a node is selected. RebuildTree picks the grouping from its sender and clears the list and
' the tree. It then adds a root, one node per group row, and one child per user row matched
' through a filtered DataView. Each group node's key is its name, which OnTreeNodeSelected passes
' to RefreshListView, so both methods depend on that key staying the group name.
Namespace WelroDex
Partial Public Class DepRoleLinkOnly
    Inherits System.Windows.Forms.Form

#Region "Private component declarations"

    ''' <summary>
    ''' Rebuilds the tree for the current view, by department or by role, and clears the list view.
    ''' </summary>
    Private Sub RebuildTree(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim rootNode As TreeNode
        Dim deptName As String
        Dim deptNode As TreeNode
        Dim deptView As DataView
        Dim roleName As String
        Dim roleNode As TreeNode
        Dim roleView As DataView

        ' The sender sets the view: no sender or the OK button gives the department tree,
        ' ViewByCombo keeps the current UserView, and any other sender gives the role tree.
        If sender Is Nothing Then
            Me.UserView = tUserView.DepartmentTree
        ElseIf sender IsNot ViewByCombo Then
            If sender Is GetOkButton(Me) Then
                Me.UserView = tUserView.DepartmentTree
            Else
                Me.UserView = tUserView.RoleTree
            End If
        End If

        ' Keeps the selected node highlighted while the tree does not have focus.
        DepartmentTree2.HideSelection = False
        ' The list view stays empty until a node is selected again, so it never shows users from
        ' the previous tree.
        RoleListView.Items.Clear()

        With GetTreeView(Me)
            .Nodes.Clear()

            If Me.UserView = tUserView.DepartmentTree Then
                .Nodes.Add(StringResources2.StringTable.GetMessageText(302606), StringResources2.StringTable.GetMessageText(302606), StringResources2.StringTable.GetMessageText(307102), StringResources2.StringTable.GetMessageText(307102))
                rootNode = .Nodes(0)
                rootNode.EnsureVisible()

                For Each department As Object In _departmentTable2.Rows
                    deptName = CStr(department(StringResources2.StringTable.GetMessageText(29224)))
                    ' The key and the text are both the department name, and that key is what a
                    ' later selection hands to RefreshListView.
                    deptNode = rootNode.Nodes.Add(deptName, deptName, StringResources2.StringTable.GetMessageText(307102), StringResources2.StringTable.GetMessageText(307102))
                    ' DefaultView is the one shared view of _userTable, so each pass replaces the
                    ' filter set for the previous group.
                    deptView = _userTable.DefaultView
                    deptView.RowFilter = StringResources2.StringTable.GetMessageText(308102) & deptName & StringResources2.StringTable.GetMessageText(32296)

                    For Each userRow As Object In deptView
                        ' User nodes take column 1 as key and text here, while the role branch
                        ' uses column 0.
                        deptNode.Nodes.Add(userRow(1).ToString(), userRow(1).ToString(), StringResources2.StringTable.GetMessageText(304676), StringResources2.StringTable.GetMessageText(304676))
                    Next
                Next
            Else
                .Nodes.Add(StringResources2.StringTable.GetMessageText(308134), StringResources2.StringTable.GetMessageText(308134), StringResources2.StringTable.GetMessageText(304676), StringResources2.StringTable.GetMessageText(304676))
                rootNode = .Nodes(0)
                rootNode.EnsureVisible()

                For Each role As Object In _departmentTable.Rows
                    roleName = CStr(role(StringResources2.StringTable.GetMessageText(29224)))
                    roleNode = rootNode.Nodes.Add(roleName, roleName, StringResources2.StringTable.GetMessageText(304676), StringResources2.StringTable.GetMessageText(304676))
                    roleView = _userTable.DefaultView
                    roleView.RowFilter = StringResources2.StringTable.GetMessageText(308148) & roleName & StringResources2.StringTable.GetMessageText(32296)

                    For Each userRow As Object In roleView
                        roleNode.Nodes.Add(userRow(0).ToString(), userRow(0).ToString(), StringResources2.StringTable.GetMessageText(307102), StringResources2.StringTable.GetMessageText(307102))
                    Next
                Next
            End If

            If chkShowAll.Checked Then
                ' Expand opens only the root's direct children, so user nodes stay collapsed.
                GetTreeView(Me).Nodes(0).Expand()
            End If
        End With

    End Sub

    ''' <summary>
    ''' Event handler for selected treeview node label to refresh listview with the department roles within dataview.
    ''' </summary>
    Private Sub OnTreeNodeSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

        Dim node As TreeNode = e.Node
        ' The root has no parent, so selecting it does nothing.
        If node.Parent IsNot Nothing Then
            ' A group node refreshes with its own key, and a user node uses its parent group's
            ' key, so both show the same list. Deeper nodes are ignored.
            If node.Parent.Level = 0 Then
                RefreshListView(node.Name)
            ElseIf node.Parent.Level = 1 Then
                RefreshListView(node.Parent.Name)
            End If
            node = Nothing
        End If

    End Sub

#End Region

End Class
End Namespace

' Filters a right-click menu of roles and departments from a search box that shows an italic
' "SEARCH" placeholder while idle. As the user types, role items from FIRST_ROLE_MENU_INDEX on are
' hidden unless their text contains the search text, ignoring case. Every item the filter touches
' is recorded by its text in VisibleRolesAndDepartments. Emptying the box, or calling
' ResetRightClickRoles, re-shows the recorded items and clears that list, and the KeyUp handler
' expects the list to already exist (ResetRightClickRoles creates it).
Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

#Region " Menu Building  "

    ''' <summary>
    ''' Every focus clears the text, both the placeholder and any filter text left from before,
    ''' while menu visibility is left unchanged.
    ''' </summary>
    Private Sub tstbSearch_GotFocus(sender As Object, e As EventArgs)
        SetSearchBox(False)
    End Sub

    Private Sub ResetRightClickRoles()
        If VisibleRolesAndDepartments Is Nothing Then
            'initialize the visible list
            VisibleRolesAndDepartments = New List(Of String)
        End If
        Dim YIndx As Integer
        ' Items before FIRST_ROLE_MENU_INDEX are not role entries and the filter never touches
        ' them.
        For YIndx = FIRST_ROLE_MENU_INDEX To mnuRightClick.Items.Count - 1
            ' Matching is by caption, so items sharing a caption are restored together; only
            ' top-level entries are re-shown here, not drop-down children.
            If VisibleRolesAndDepartments.Contains(mnuRightClick.Items(YIndx).Text) Then
                mnuRightClick.Items(YIndx).Visible = True
            End If
        Next
        'forget the remembered roles and departments
        VisibleRolesAndDepartments.Clear()
    End Sub


    'event to handle special searching functionality
    Private Sub tstbSearch_KeyUp(sender As Object, e As KeyEventArgs)
        Dim ShowAllOptions As Boolean = False
        Dim ShowMenuItem As Boolean

        Dim DeptUserWasAssignedTo As ToolStripMenuItem
        Dim YIndx As Integer
        Dim ZIndx As Integer
        For YIndx = FIRST_ROLE_MENU_INDEX To mnuRightClick.Items.Count - 1
            ' An empty box means the filter was erased, so each remembered item and its remembered
            ' children are shown again, and the list is cleared after the loop.
            If tstbSearch.Text = "" Then
                If VisibleRolesAndDepartments.Contains(mnuRightClick.Items(YIndx).Text) Then
                    mnuRightClick.Items(YIndx).Visible = True
                    If TypeOf mnuRightClick.Items(YIndx) Is ToolStripMenuItem Then
                        DeptUserWasAssignedTo = CType(mnuRightClick.Items(YIndx), ToolStripMenuItem)
                        For ZIndx = 0 To DeptUserWasAssignedTo.DropDownItems.Count - 1
                            If VisibleRolesAndDepartments.Contains(DeptUserWasAssignedTo.DropDownItems(ZIndx).Text) Then
                                DeptUserWasAssignedTo.DropDownItems(ZIndx).Visible = True
                            End If
                        Next
                    End If
                End If
                ShowAllOptions = True
            Else
                ' An item is filtered if it is shown now or was hidden earlier by this search, so
                ' widening the text can bring it back; items hidden before the search began stay
                ' hidden.
                If mnuRightClick.Items(YIndx).Visible OrElse VisibleRolesAndDepartments.Contains(mnuRightClick.Items(YIndx).Text) Then
                    If VisibleRolesAndDepartments.Contains(mnuRightClick.Items(YIndx).Text) = False Then
                        VisibleRolesAndDepartments.Add(mnuRightClick.Items(YIndx).Text)
                    End If
                    ' Case-insensitive substring test, e.g. "nur" keeps "Nurse" and hides
                    ' "Cardiology".
                    mnuRightClick.Items(YIndx).Visible = mnuRightClick.Items(YIndx).Text.ToUpper.Contains(tstbSearch.Text.ToUpper)

                    ' With linked roles on, a parent whose own caption fails can stay visible
                    ' through a child: typing "lead" hides "Cardiology" itself, but its child
                    ' "Nurse Lead" matches, so both are shown.
                    If _comodFiles.SiteSettings.UseLinkedRoles Then
                        If TypeOf mnuRightClick.Items(YIndx) Is ToolStripMenuItem Then
                            If mnuRightClick.Items(YIndx).Visible = False Then
                                DeptUserWasAssignedTo = CType(mnuRightClick.Items(YIndx), ToolStripMenuItem)
                                If DeptUserWasAssignedTo.DropDownItems.Count > 0 Then
                                    ShowMenuItem = False
                                    For ZIndx = 0 To DeptUserWasAssignedTo.DropDownItems.Count - 1
                                        If DeptUserWasAssignedTo.DropDownItems(ZIndx).Text.ToUpper.Contains(tstbSearch.Text.ToUpper) Then
                                            ShowMenuItem = True
                                            DeptUserWasAssignedTo.DropDownItems(ZIndx).Visible = True
                                            If VisibleRolesAndDepartments.Contains(DeptUserWasAssignedTo.DropDownItems(ZIndx).Text) = False Then
                                                VisibleRolesAndDepartments.Add(DeptUserWasAssignedTo.DropDownItems(ZIndx).Text)
                                            End If
                                        Else
                                            ' Available gives the item's own setting rather than
                                            ' whether it is currently displayed, so children of a
                                            ' closed drop-down are judged by that; only available
                                            ' ones are remembered for restoring.
                                            If DeptUserWasAssignedTo.DropDownItems(ZIndx).Available AndAlso VisibleRolesAndDepartments.Contains(DeptUserWasAssignedTo.DropDownItems(ZIndx).Text) = False Then
                                                VisibleRolesAndDepartments.Add(DeptUserWasAssignedTo.DropDownItems(ZIndx).Text)
                                            End If
                                            DeptUserWasAssignedTo.DropDownItems(ZIndx).Visible = False
                                        End If
                                    Next
                                    ' The parent is remembered even when no child matched, so
                                    ' clearing the search re-shows it.
                                    If VisibleRolesAndDepartments.Contains(DeptUserWasAssignedTo.Text) = False Then
                                        VisibleRolesAndDepartments.Add(DeptUserWasAssignedTo.Text)
                                    End If
                                    DeptUserWasAssignedTo.Visible = ShowMenuItem
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next YIndx

        ' Clearing only after the loop keeps the list intact for every item's restore check.
        If ShowAllOptions Then
            VisibleRolesAndDepartments.Clear()
        End If
    End Sub

    Private Sub tstbSearch_LostFocus(sender As Object, e As EventArgs)
        ' Only an empty box gets the placeholder back; typed filter text stays in place.
        If tstbSearch.Text = "" Then
            Me.SetSearchBox(True)
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    'reset search options
    Private Sub SetSearchBox(ByVal ReadyToSearch As Boolean)
        ' A new Font is built from the current one, so only the style changes between placeholder
        ' and editing states.
        If ReadyToSearch = True Then
            tstbSearch.Font = New Font(tstbSearch.Font, FontStyle.Italic)
            tstbSearch.ForeColor = SystemColors.InactiveCaption
            tstbSearch.Text = "SEARCH"
            Exit Sub
        Else
            Me.tstbSearch.Font = New Font(tstbSearch.Font, FontStyle.Regular)
            Me.tstbSearch.ForeColor = SystemColors.ControlText
            Me.tstbSearch.Text = ""
            Exit Sub
        End If
    End Sub
#End Region
End Class
End Namespace

' Filters a right-click menu of roles as the user types in a toolstrip search box, and restores
' the menu when the search is cleared. VisibleRolesAndDepartments records the text of every item
' the filter has considered, so the items can be shown again later. The KeyUp handler does the
' filtering, while ResetRightClickRoles and an empty search both restore those recorded items and
' then empty the list. SetSearchBox switches the box between an italic placeholder prompt and an
' empty, regular-styled input state.
Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Switches the box to its empty input state so the placeholder text is not kept as part of the
    ''' search.
    ''' </summary>
    Private Sub tstbSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        SetSearchBox(False)
    End Sub

    ''' <summary>
    ''' Shows again only the top-level items whose text was recorded, leaving their drop-down
    ''' children as they are, then empties the record. The list is created first if it does not
    ''' exist yet.
    ''' </summary>
    Private Sub ResetRightClickRoles()
        Dim I As Integer
        If VisibleRolesAndDepartments Is Nothing Then
            VisibleRolesAndDepartments = New List(Of String)
        End If

        For I = FIRST_ROLE_MENU_INDEX To mnuRightClick.Items.Count - 1
            If VisibleRolesAndDepartments.Contains(mnuRightClick.Items(I).Text) Then mnuRightClick.Items(I).Visible = True
        Next I

        VisibleRolesAndDepartments.Clear()

    End Sub

    ''' <summary>
    ''' Only items from FIRST_ROLE_MENU_INDEX onward are filtered, so the menu entries before that
    ''' index stay unchanged.
    ''' </summary>
    Private Sub tstbSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tstbSearch.KeyUp
        Dim Role As ToolStripMenuItem
        Dim I, II As Integer
        Dim Found, VisibleEmployee As Boolean

        Found = False
        For I = FIRST_ROLE_MENU_INDEX To mnuRightClick.Items.Count - 1
            ' With an empty search, recorded items and their recorded children are shown again,
            ' and Found marks that the record can be discarded.
            If tstbSearch.Text = "" Then
                If VisibleRolesAndDepartments.Contains(mnuRightClick.Items(I).Text) Then mnuRightClick.Items(I).Visible = True
                If TypeOf mnuRightClick.Items(I) Is ToolStripMenuItem Then
                    Role = CType(mnuRightClick.Items(I), ToolStripMenuItem)
                    For II = 0 To Role.DropDownItems.Count - 1
                        If VisibleRolesAndDepartments.Contains(Role.DropDownItems(II).Text) Then Role.DropDownItems(II).Visible = True
                    Next
                End If
                Found = True
            ElseIf mnuRightClick.Items(I).Visible OrElse VisibleRolesAndDepartments.Contains(mnuRightClick.Items(I).Text) Then
                If Not VisibleRolesAndDepartments.Contains(mnuRightClick.Items(I).Text) Then VisibleRolesAndDepartments.Add(mnuRightClick.Items(I).Text)
                ' The match is a case-insensitive substring test, so "nur" matches "Nurse" because
                ' "NURSE" contains "NUR".
                mnuRightClick.Items(I).Visible = mnuRightClick.Items(I).Text.ToUpper.Contains(tstbSearch.Text.ToUpper)
                ' With linked roles on, a role hidden by its own name stays visible if any of its
                ' children match. For example, "Ward A" with a child "Nurse Jones" stays shown for
                ' the search "nur".
                If _comodFiles.SiteSettings.UseLinkedRoles Then
                    If TypeOf mnuRightClick.Items(I) Is ToolStripMenuItem Then
                        If Not mnuRightClick.Items(I).Visible Then
                            Role = CType(mnuRightClick.Items(I), ToolStripMenuItem)
                            If Role.DropDownItems.Count > 0 Then
                                VisibleEmployee = False
                                For II = 0 To Role.DropDownItems.Count - 1
                                    If Role.DropDownItems(II).Text.ToUpper.Contains(tstbSearch.Text.ToUpper) Then
                                        VisibleEmployee = True
                                        Role.DropDownItems(II).Visible = True
                                        If Not VisibleRolesAndDepartments.Contains(Role.DropDownItems(II).Text) Then VisibleRolesAndDepartments.Add(Role.DropDownItems(II).Text)
                                    Else
                                        ' Children that are about to be hidden are recorded if
                                        ' they were available, so that clearing the search can
                                        ' show them again.
                                        If Role.DropDownItems(II).Available AndAlso Not VisibleRolesAndDepartments.Contains(Role.DropDownItems(II).Text) Then VisibleRolesAndDepartments.Add(Role.DropDownItems(II).Text)
                                        Role.DropDownItems(II).Visible = False
                                    End If
                                Next
                                If Not VisibleRolesAndDepartments.Contains(Role.Text) Then VisibleRolesAndDepartments.Add(Role.Text)
                                Role.Visible = VisibleEmployee
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The record is cleared only after the whole loop, because every iteration in the
        ' empty-search branch reads it.
        If Found Then VisibleRolesAndDepartments.Clear()
    End Sub

    Private Sub tstbSearch_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tstbSearch.LostFocus
        ' The placeholder returns only when the user left the box empty, so any typed search text
        ' is kept.
        If tstbSearch.Text = "" Then SetSearchBox(True)
    End Sub

#Region "SetSearchBox"
    ''' <summary>
    ''' True shows the grey italic prompt, and False clears the box and restores the regular font
    ''' and normal text colour.
    ''' </summary>
    Private Sub SetSearchBox(ByVal ReadyToSearch As Boolean)
        If ReadyToSearch Then
            tstbSearch.Font = New Font(tstbSearch.Font, FontStyle.Italic)
            tstbSearch.ForeColor = SystemColors.InactiveCaption
            tstbSearch.Text = "Type Here to Search"
        Else
            tstbSearch.Font = New Font(tstbSearch.Font, FontStyle.Regular)
            tstbSearch.ForeColor = SystemColors.ControlText
            tstbSearch.Text = ""
        End If
    End Sub
#End Region

End Class
End Namespace

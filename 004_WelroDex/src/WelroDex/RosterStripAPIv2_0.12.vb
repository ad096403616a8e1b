' Filters and restores the role entries of the right-click menu as the user types in the search
' box, and builds the tooltip text for one split of a shift. VisibleRolesAndDepartments records
' every menu entry whose visibility the filter changed, so clearing the search can restore exactly
' those entries. The search box shows an italic placeholder while empty and unfocused. Focus
' events switch between that placeholder and an empty, editable box.
#Region "Imports"

Imports WelroDex._StaticMethods._Application_EventLogger
Imports WelroDex._StaticMethods
Imports WelroDex._StaticMethods._Validators

#End Region

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl


    ''' <summary>
    ''' Clears the box for typing only when it is empty or shows the placeholder, so text the user
    ''' already typed survives a refocus.
    ''' </summary>
    Private Sub tstbSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not tstbSearch.Text = "" AndAlso Not tstbSearch.Text = "search roles..." Then Return
        SetSearchBox(False)
    End Sub
    ''' <summary>
    ''' Makes every top-level role entry recorded in the list visible again, then empties the list.
    ''' It creates the list when it is missing, which the key-up handler needs because it uses the
    ''' list without a null check.
    ''' </summary>
    Private Sub ResetRightClickRoles()
        If (VisibleRolesAndDepartments Is Nothing) Then
            VisibleRolesAndDepartments = New List(Of String)()
        End If
        ' Items before FIRST_ROLE_MENU_INDEX are not role entries and are never shown or hidden
        ' here. Drop-down children are not restored by this loop.
        For ChildMenu = FIRST_ROLE_MENU_INDEX To mnuRightClick.Items.Count - 1
            If Not VisibleRolesAndDepartments.Contains(mnuRightClick.Items(ChildMenu).Text) Then Continue For
            mnuRightClick.Items(ChildMenu).Visible = True
        Next
        VisibleRolesAndDepartments.Clear()
    End Sub
    ''' <summary>
    ''' Runs the filter after every key release. An empty box restores the recorded entries. Any
    ''' other text hides the entries that do not contain it, recording each one it touches.
    ''' </summary>
    Private Sub tstbSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Dim ResetRoles As Boolean = False
        Dim ShowParent As Boolean
        Dim mnuParent As ToolStripMenuItem

        For ChildMenu = FIRST_ROLE_MENU_INDEX To Me.mnuRightClick.Items.Count - 1
            ' This branch runs for every item, so the restore also covers children recorded under
            ' linked-role parents.
            If tstbSearch.Text = "" Then
                If VisibleRolesAndDepartments.Contains(Me.mnuRightClick.Items(ChildMenu).Text) Then
                    Me.mnuRightClick.Items(ChildMenu).Visible = True
                    If TypeOf Me.mnuRightClick.Items(ChildMenu) Is ToolStripMenuItem Then
                        For Each mnuChildItem As ToolStripItem In CType(Me.mnuRightClick.Items(ChildMenu), ToolStripMenuItem).DropDownItems
                            If VisibleRolesAndDepartments.Contains(mnuChildItem.Text) Then mnuChildItem.Visible = True
                        Next
                    End If
                End If
                ResetRoles = True
            Else
                ' An item that was already hidden and is not recorded was hidden by something
                ' other than the search, so the filter leaves it hidden.
                If Not Me.mnuRightClick.Items(ChildMenu).Visible AndAlso Not VisibleRolesAndDepartments.Contains(Me.mnuRightClick.Items(ChildMenu).Text) Then Continue For
                If Not VisibleRolesAndDepartments.Contains(Me.mnuRightClick.Items(ChildMenu).Text) Then
                    ' The entry is recorded before it may be hidden, so a later empty search can
                    ' show it again. Entries are matched by text, so two entries with the same
                    ' text share one record.
                    VisibleRolesAndDepartments.Add(Me.mnuRightClick.Items(ChildMenu).Text)
                End If
                ' The match ignores case and accepts any substring. For example, typing "nur"
                ' shows "Nursing" because "NURSING" contains "NUR".
                Me.mnuRightClick.Items(ChildMenu).Visible = Me.mnuRightClick.Items(ChildMenu).Text.ToUpper.Contains(Me.tstbSearch.Text.ToUpper)

                ' With linked roles, a parent whose own name does not match stays visible when any
                ' of its drop-down children matches. A parent that matches by name keeps its
                ' children as they are.
                If _comodFiles.SiteSettings.UseLinkedRoles AndAlso TypeOf Me.mnuRightClick.Items(ChildMenu) Is ToolStripMenuItem AndAlso Not Me.mnuRightClick.Items(ChildMenu).Visible Then
                    mnuParent = CType(Me.mnuRightClick.Items(ChildMenu), ToolStripMenuItem)
                    If mnuParent.DropDownItems.Count > 0 Then
                        ShowParent = False
                        For mnuChild = 0 To mnuParent.DropDownItems.Count - 1
                            If mnuParent.DropDownItems(mnuChild).Text.ToUpper.Contains(Me.tstbSearch.Text.ToUpper) Then
                                ShowParent = True
                                mnuParent.DropDownItems(mnuChild).Visible = True
                                If Not VisibleRolesAndDepartments.Contains(mnuParent.DropDownItems(mnuChild).Text) Then
                                    VisibleRolesAndDepartments.Add(mnuParent.DropDownItems(mnuChild).Text)
                                End If
                            Else
                                ' Only children that are currently Available are recorded before
                                ' they are hidden, so children that were already hidden are not
                                ' restored later.
                                If mnuParent.DropDownItems(mnuChild).Available AndAlso Not VisibleRolesAndDepartments.Contains(mnuParent.DropDownItems(mnuChild).Text) Then VisibleRolesAndDepartments.Add(mnuParent.DropDownItems(mnuChild).Text)
                                mnuParent.DropDownItems(mnuChild).Visible = False
                            End If
                        Next

                        If Not VisibleRolesAndDepartments.Contains(mnuParent.Text) Then
                            VisibleRolesAndDepartments.Add(mnuParent.Text)
                        End If
                        ' The parent is shown only when at least one child matched the search.
                        mnuParent.Visible = ShowParent
                    End If
                End If
            End If
        Next

        ' The list is cleared after the loop rather than inside it, so every item can still be
        ' checked against it during the restore.
        If ResetRoles Then
            VisibleRolesAndDepartments.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Puts the placeholder back only when the user left the box empty.
    ''' </summary>
    Private Sub tstbSearch_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not tstbSearch.Text = "" Then Return
        SetSearchBox(True)
    End Sub
    ''' <summary>
    ''' True shows the italic placeholder; False gives an empty box in regular text. The placeholder
    ''' string must match the one the focus handler checks for.
    ''' </summary>
    Private Sub SetSearchBox(ByVal ReadyToSearch As Boolean)
        If ReadyToSearch Then
            Me.tstbSearch.Font = New Font(Me.tstbSearch.Font, FontStyle.Italic)
            Me.tstbSearch.ForeColor = SystemColors.InactiveCaption
            Me.tstbSearch.Text = "search roles..."
        Else
            Me.tstbSearch.Font = New Font(Me.tstbSearch.Font, FontStyle.Regular)
            Me.tstbSearch.ForeColor = SystemColors.ControlText
            Me.tstbSearch.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string when the split is Nothing. Otherwise it builds "start - finish
    ''' (description)", followed by the notes and then each role name on its own line. For example,
    ''' a split from 9:00 to 17:00 described as "Day" gives "9:00am - 5:00pm (Day)".
    ''' </summary>
    Public Function GetToolTipTextWhenDoingNothing(iSplit As Integer) As String
        Dim _Summary As String
        Dim _Description As String
        Dim _Notes As String
        Dim _Roles As String
        Dim _StartTime As String
        Dim _FinishTime As String
        Dim RoleID As Object
        Dim RoleName As String

        If ShiftRef.Splits(iSplit) Is Nothing Then Return ""

        _Description = CStr(ShiftRef.Splits(iSplit).Description)
        _Notes = CStr(ShiftRef.Splits(iSplit).Notes)
        _Roles = ""
        _StartTime = LCase(Format(ShiftRef.Splits(iSplit).StartTime, "h:mmtt"))
        _FinishTime = Format(ShiftRef.Splits(iSplit).FinishTime, "h:mmtt").ToLower

        If _Description <> "" Then _Description = " (" & _Description & ")"

        _Summary = _StartTime & " - " & _FinishTime
        _Summary = _Summary & If(_Description <> "", _Description, "")

        ' Without notes the summary is trimmed here. With notes, the notes start on a new line.
        If _Notes = "" Then
            _Summary = Trim(_Summary)
        Else
            _Summary = _Summary & vbNewLine & _Notes
        End If

        ' Any exception while looking up roles is swallowed. The roles are added only after the
        ' loop finishes, so one failed lookup drops every role name from the tooltip.
        Try
            If ShiftRef.Splits(iSplit).Roles Is Nothing Then
                _Roles = ""
            ElseIf ShiftRef.Splits(iSplit).Roles.Count > 0 Then
                _Roles = ""
                For RoleIndex As Integer = 0 To ShiftRef.Splits(iSplit).Roles.Count - 1
                    RoleID = ShiftRef.Splits(iSplit).Roles(RoleIndex).RoleID
                    RoleName = AllowanceHelpers.AllowanceUtils.GetRoleNameById(_comodFiles.UserSettings.OptAllow, CLng(RoleID))
                    _Roles = _Roles & vbNewLine & RoleName
                Next
            Else
                _Roles = ""
            End If
            _Summary += _Roles
        Catch ex As Exception
        End Try

        ' This removes the leading and trailing whitespace and line breaks left over from the
        ' pieces joined above.
        _Summary = _Summary.Trim
        Return _Summary
    End Function
End Class
End Namespace

' Handles a mouse press on the roster strip and decides what the press means. In read-only mode it
' only shows a message, or starts a process for a mobile clock mark. Otherwise a right press over
' a qualifying split, or any right press, sets up and shows the mnuRightClick menu. A left press
' does one of three things: it starts an external action for a clock mark, raises ManualEntry, or
' records a resize, move or clock action in mAction. On empty strip space it creates a split
' instead. Other mouse-button, mouse-move and menu handlers are expected to read the mAction
' fields set here, such as Origin, FirstMinute and OriginIndex.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

#Region "Interactive Events - mouse up mouse down etc"
    ''' <summary>
    ''' Each branch ends with Exit Sub, so exactly one outcome is applied per press. The order of
    ''' the checks decides which outcome wins when several apply.
    ''' </summary>
    Friend Sub RosterStrip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim mouseDown As Boolean
        Dim clickedOnSplit As Integer
        Dim clickedOnCategory As Integer
        Dim menuItem As ToolStripMenuItem
        Dim subMenuItem As ToolStripMenuItem
        Dim buttons As MouseButtons
        Dim ms As Boolean

        If ReadOnlySplit Then
            ' During a capture the press is also forwarded to Refer_MouseDown listeners. Handling
            ' then goes on below, so the read-only behaviour still runs.
            If AppSettings.ControlHelpers.CaptureInProgress Then
                RaiseEvent Refer_MouseDown(sender, e)
            End If
            If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
            Dim index As Integer
            ' PointIsOverMobileClockIndex returns -1 when the point is not over a clock mark, and
            ' otherwise an index into mClockMarks.
            index = PointIsOverMobileClockIndex(e.X, e.Y)
            If index = -1 Then
                ' With no read-only text set, a press away from a clock mark does nothing at all.
                If ReadOnlySplitText = "" Then Exit Sub
                MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, ReadOnlySplitText, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
            ' Manual clock marks have no action. Holding Ctrl also suppresses it, so Ctrl+click on
            ' a mark is a no-op here.
            If mClockMarks(index).IsMobileManual Then Exit Sub
            If My.Computer.Keyboard.CtrlKeyDown Then Exit Sub
            ' Builds a string from two looked-up resource strings and the mark's GPSx and GPSy,
            ' formatted by FloatToString, and hands it to Process.Start.
            Process.Start(CStr(LookupResourceObject(303350)) & FloatToString(mClockMarks(index).GPSx) & CStr(LookupResourceObject(21468)) & FloatToString(mClockMarks(index).GPSy))
            Exit Sub
        End If

        ' SplitContaining gives a negative value when e.X lies in no split. The AndAlso below then
        ' skips both late-bound CallByName lookups.
        clickedOnSplit = SplitContaining(e.X)
        mouseDown = False
        If clickedOnSplit >= 0 AndAlso CallByName(Me, CStr(LookupResourceObject(304474)), CallType.Get, CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get, clickedOnSplit)) Then
            mouseDown = True
            ' A press on such a split is consumed here unless it is a right press. Left and middle
            ' presses never reach the normal editing code below.
            If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
        End If

        If mouseDown Then
            If Not (ShiftRef Is Nothing) Then
                ' The nested CallByName reads a count-like property from ShiftRef. A value above
                ' zero means there is content to clear or insert into.
                If clickedOnSplit >= 0 AndAlso CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) > 0 Then
                    Dim d As String
                    d = GetDeptName(DeptIndex(clickedOnSplit))
                    ' The department is allowed when restrictions are off, when the user is a
                    ' system engineer, when the user's AccessibleDepartments list is empty, or
                    ' when it contains the split's department name.
                    If Not _comodFiles.Access.RestrictDepartments OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(d) Then
                        ' FirstMinute holds the clicked split's index, so the clear and insert
                        ' menu actions know which split they target.
                        mAction.FirstMinute = clickedOnSplit
                        tsmiClear.Text = CStr(LookupResourceObject(32270))
                        tsmiClear.Visible = True
                        tsmiInsertIntoShift.Visible = True
                    Else
                        'hide everything when the staff member has no access to the department
                        For i As Integer = 0 To mnuRightClick.Items.Count - 1
                            mnuRightClick.Items(i).Visible = False
                        Next
                    End If
                ElseIf mInit.IsPublished Then
                    tsmiClear.Text = msActionText
                    tsmiClear.Visible = True
                    tsmiInsertIntoShift.Visible = False
                Else
                    tsmiClear.Visible = False
                    tsmiInsertIntoShift.Visible = False
                End If
                tsmiCut.Visible = False
                tsmiCopy.Visible = False
                tsmiPaste.Visible = False
                tsmiInsertIntoShift.Visible = False
                tsmiClear.Visible = False
                For i As Integer = FIRST_ROLE_MENU_INDEX To Last_Role_Menu_Index()
                    mnuRightClick.Items(i).Visible = False
                    ' A role item is enabled when a split was clicked or when the looked-up count
                    ' equals exactly 1.
                    mnuRightClick.Items(i).Enabled = clickedOnSplit >= 0 OrElse CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) = 1
                Next
            End If
            ' With the searching menu enabled, the role list is reset and the search box turned on
            ' before each showing. This prevents a previous search from persisting.
            If _comodFiles.GlobalSettings.Roster.EnableSearchingContextMenu Then
                ResetRightClickRoles()
                SetSearchBox(True)
            End If
            ' The menu opens at the press position, relative to this control.
            mnuRightClick.Show(Me, e.X, e.Y)
            Exit Sub
        End If

        buttons = e.Button
        If buttons = Windows.Forms.MouseButtons.Left Then
            Dim index As Integer
            index = PointIsOverMobileClockIndex(e.X, e.Y)
            If index <> -1 Then
                If mClockMarks(index).IsMobileManual Then Exit Sub
                If My.Computer.Keyboard.CtrlKeyDown Then Exit Sub
                Process.Start(CStr(LookupResourceObject(303350)) & FloatToString(mClockMarks(index).GPSx) & CStr(LookupResourceObject(21468)) & FloatToString(mClockMarks(index).GPSy))
                Exit Sub
            End If

            ' The current cursor, not a hit test, decides that the press starts an edge drag.
            If Me.Cursor = Cursors.SizeWE Then
                ' Shift+Ctrl always takes priority and asks listeners for manual entry instead of
                ' dragging.
                If My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown Then
                    RaiseEvent ManualEntry(Me)
                    Exit Sub
                End If
                ' When manual time is enabled and mShiftType matches the type resolved from the
                ' token, dragging is also replaced by ManualEntry.
                If _comodFiles.GlobalSettings.Roster.EnableManualTime AndAlso mShiftType = Type.GetTypeFromHandle(GetTypeHandleFromToken(16777435)) Then
                    RaiseEvent ManualEntry(Me)
                    Exit Sub
                End If
                ' Ctrl on an edge starts a mobile clock action and keeps the press x in
                ' OriginIndex. A plain press on an edge starts a resize.
                If My.Computer.Keyboard.CtrlKeyDown Then
                    mAction.Origin = ActionState.ActionStateValue._4_MobileClockEvent
                    mAction.OriginIndex = e.X
                Else
                    mAction.Origin = ActionState.ActionStateValue._3_ResizeSplit
                End If
                Exit Sub
            End If

            Dim leftSplit As Integer
            leftSplit = SplitContaining(e.X)
            If leftSplit >= 0 Then
                If My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown Then
                    RaiseEvent ManualEntry(Me)
                    Exit Sub
                End If
                If _comodFiles.GlobalSettings.Roster.EnableManualTime AndAlso mShiftType = Type.GetTypeFromHandle(GetTypeHandleFromToken(16777435)) Then
                    RaiseEvent ManualEntry(Me)
                    Exit Sub
                End If
                ' A press inside a split starts a move. FirstMinute holds the split index and
                ' OriginIndex the start x, so a later handler can compute the drag distance from
                ' e.X.
                mAction.Origin = ActionState.ActionStateValue._2_MoveSplit
                mAction.FirstMinute = leftSplit
                mAction.OriginIndex = e.X
                Exit Sub
            End If

            If My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown Then
                RaiseEvent ManualEntry(Me)
                Exit Sub
            End If
            If _comodFiles.GlobalSettings.Roster.EnableManualTime AndAlso mShiftType = Type.GetTypeFromHandle(GetTypeHandleFromToken(16777435)) Then
                RaiseEvent ManualEntry(Me)
                Exit Sub
            End If
            Dim block As Integer
            ' BlockContaining returns a negative value when no block is under the pointer. In that
            ' case no split is created and the press is ignored.
            block = BlockContaining(e.X)
            If block >= 0 Then
                CreateSplit(block)
            End If
            Exit Sub
        ElseIf buttons = Windows.Forms.MouseButtons.Right Then
            ' Without ShiftRef, only the clear and insert items are hidden. The rest of the menu
            ' keeps its previous state.
            If ShiftRef Is Nothing Then
                tsmiClear.Visible = False
                tsmiInsertIntoShift.Visible = False
            Else
                clickedOnCategory = SplitContaining(e.X)
                tsmiCut.Visible = True
                tsmiCopy.Visible = True
                tsmiPaste.Visible = True
                tsmiInsertIntoShift.Visible = True
                tsmiClear.Visible = True
                If clickedOnCategory >= 0 AndAlso CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) > 0 Then
                    mAction.FirstMinute = clickedOnCategory
                    tsmiClear.Text = CStr(LookupResourceObject(32270))
                    tsmiClear.Visible = True
                    tsmiInsertIntoShift.Visible = True
                ElseIf mInit.IsPublished Then
                    tsmiClear.Text = msActionText
                    tsmiClear.Visible = True
                    tsmiInsertIntoShift.Visible = False
                Else
                    tsmiClear.Visible = False
                    tsmiInsertIntoShift.Visible = False
                End If

                For i As Integer = FIRST_ROLE_MENU_INDEX To Last_Role_Menu_Index()
                    ' Tag holds a role index. Items with no Tag, or with a Tag of -1 or less, are
                    ' not roles and keep their visibility, though their Enabled flag is still set
                    ' below.
                    If mnuRightClick.Items(i).Tag IsNot Nothing AndAlso mnuRightClick.Items(i).Tag > -1 Then
                        Dim roleIndex As Integer = CInt(mnuRightClick.Items(i).Tag)
                        ms = True
                        ' With one split, the rules are checked against split 0 wherever the press
                        ' landed. With several splits, the check happens only when a split was
                        ' clicked. For example, with SplitCount = 3 and a press outside all
                        ' splits, clickedOnCategory is negative and visibility is left untouched.
                        If SplitCount = 1 Then
                            ' A role is shown only if RoleMeetsPHRule passes for the split's span
                            ' on mInit.Date and mbRoleVisible allows that role.
                            ms = RoleMeetsPHRule(roleIndex, GetSpan(0, mInit.[Date]))
                            If Not mbRoleVisible(roleIndex) Then ms = False
                            mnuRightClick.Items(i).Visible = ms
                        ElseIf clickedOnCategory >= 0 Then
                            ms = RoleMeetsPHRule(roleIndex, GetSpan(clickedOnCategory, mInit.[Date]))
                            If Not mbRoleVisible(roleIndex) Then ms = False
                            mnuRightClick.Items(i).Visible = ms
                        End If
                    End If
                    mnuRightClick.Items(i).Enabled = clickedOnCategory >= 0 OrElse CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) = 1
                Next

                ' Items after the role range are submenus whose drop-down entries carry role Tags.
                ' They get the same visibility rules, one nesting level deeper.
                For j As Integer = Last_Role_Menu_Index() + 1 To mnuRightClick.Items.Count - 1
                    If TypeOf mnuRightClick.Items(j) Is ToolStripMenuItem Then
                        menuItem = CType(mnuRightClick.Items(j), ToolStripMenuItem)
                        ' When the session username and the item name both match looked-up values,
                        ' roles sit two levels down, inside sub-submenus.
                        If modSession.Username = CStr(LookupResourceObject(302538)) AndAlso menuItem.Name = CStr(LookupResourceObject(302558)) Then
                            For k As Integer = 0 To menuItem.DropDownItems.Count - 1
                                subMenuItem = CType(menuItem.DropDownItems(k), ToolStripMenuItem)
                                For t As Integer = 0 To subMenuItem.DropDownItems.Count - 1
                                    If subMenuItem.DropDownItems(t).Tag IsNot Nothing AndAlso subMenuItem.DropDownItems(t).Tag > -1 Then
                                        Dim roleIndex As Integer = CInt(subMenuItem.DropDownItems(t).Tag)
                                        Dim roleVisible As Boolean = True
                                        If SplitCount = 1 Then
                                            roleVisible = RoleMeetsPHRule(roleIndex, GetSpan(0, mInit.[Date]))
                                            If Not mbRoleVisible(roleIndex) Then roleVisible = False
                                            subMenuItem.DropDownItems(t).Visible = roleVisible
                                        ElseIf clickedOnCategory >= 0 Then
                                            roleVisible = RoleMeetsPHRule(roleIndex, GetSpan(clickedOnCategory, mInit.[Date]))
                                            If Not mbRoleVisible(roleIndex) Then roleVisible = False
                                            subMenuItem.DropDownItems(t).Visible = roleVisible
                                        End If
                                    End If
                                    ' Nested role items are enabled by SplitCount = 1 rather than
                                    ' by the ShiftRef count used for the top-level role items.
                                    subMenuItem.DropDownItems(t).Enabled = clickedOnCategory >= 0 OrElse SplitCount = 1
                                Next
                            Next
                        Else
                            For k As Integer = 0 To menuItem.DropDownItems.Count - 1
                                If menuItem.DropDownItems(k).Tag IsNot Nothing AndAlso menuItem.DropDownItems(k).Tag > -1 Then
                                    Dim roleIndex As Integer = CInt(menuItem.DropDownItems(k).Tag)
                                    Dim roleVisible As Boolean = True
                                    If SplitCount = 1 Then
                                        roleVisible = RoleMeetsPHRule(roleIndex, GetSpan(0, mInit.[Date]))
                                        If Not mbRoleVisible(roleIndex) Then roleVisible = False
                                        menuItem.DropDownItems(k).Visible = roleVisible
                                    ElseIf clickedOnCategory >= 0 Then
                                        roleVisible = RoleMeetsPHRule(roleIndex, GetSpan(clickedOnCategory, mInit.[Date]))
                                        If Not mbRoleVisible(roleIndex) Then roleVisible = False
                                        menuItem.DropDownItems(k).Visible = roleVisible
                                    End If
                                End If
                                ' Same enable rule as the two-level case: a split was clicked, or
                                ' the shift has exactly one split.
                                menuItem.DropDownItems(k).Enabled = clickedOnCategory >= 0 OrElse SplitCount = 1
                            Next
                        End If
                    End If
                Next
            End If

            If _comodFiles.GlobalSettings.Roster.EnableSearchingContextMenu Then
                ResetRightClickRoles()
                SetSearchBox(True)
            End If
            mnuRightClick.Show(Me, e.X, e.Y)
            Exit Sub
        Else
            ' Middle and extra mouse buttons are ignored in editing mode.
            Exit Sub
        End If
    End Sub
#End Region

End Class
End Namespace

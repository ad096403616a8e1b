' Handles a mouse press on the roster strip, branching first on read-only mode and then on whether
' the split under the pointer is locked. In read-only mode a left click over a mobile clock mark
' passes that mark's GPS coordinates to Process.Start, and a click anywhere else shows
' ReadOnlySplitText. Otherwise a left click starts a split action by writing State, Index and
' BreakMinutes into mAction, and a right click works out which context-menu items are visible and
' enabled before showing mnuRightClick. Role visibility on the menu, its drop-downs and nested
' drop-downs comes from RoleMeetsPHRule combined with mbRoleVisible.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The e.X and e.Y coordinates are relative to this control and are passed unchanged to the hit
    ''' tests and to mnuRightClick.Show.
    ''' </summary>
    Friend Sub RosterStrip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim iReadOnlyClock As Integer
        Dim iSplit As Integer
        Dim bLocked As Boolean
        Dim sDeptName As String
        Dim iMobileClock As Integer
        Dim iSplitClicked As Integer
        Dim iBlock As Integer
        Dim iSplitSelected As Integer
        Dim iRole As Integer
        Dim bVisible As Boolean
        Dim mnuItem As ToolStripMenuItem
        Dim mnuSubItem As ToolStripMenuItem
        Dim iSubRole As Integer
        Dim bSubVisible As Boolean
        Dim iChildRole As Integer
        Dim bChildVisible As Boolean

        If ReadOnlySplit Then ' READ ONLY SPLIT
            ' While a capture is in progress, Refer_MouseDown is re-raised first, and the
            ' read-only handling below still runs afterwards.
            If AppSettings.ControlHelpers.CaptureInProgress Then RaiseEvent Refer_MouseDown(sender, e)
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    ' A result of -1 means the point is not over any mobile clock mark, so the
                    ' click falls through to the read-only message.
                    iReadOnlyClock = PointIsOverMobileClockIndex(e.X, e.Y)
                    If iReadOnlyClock = -1 Then
                        ' An empty ReadOnlySplitText makes a click away from clock marks do
                        ' nothing.
                        If ReadOnlySplitText <> "" Then
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, ReadOnlySplitText, MsgBoxStyle.OkOnly, Nothing)
                        End If
                    ElseIf Not mClockMarks(iReadOnlyClock).IsMobileManual Then
                        ' Manual marks (IsMobileManual) are ignored; for the others GPSx and GPSy
                        ' are formatted by FloatToString and joined between two message-table
                        ' strings.
                        Process.Start(StringTable.StringTable.GetMessageText(303350) & FloatToString(mClockMarks(iReadOnlyClock).GPSx) & StringTable.StringTable.GetMessageText(21468) & FloatToString(mClockMarks(iReadOnlyClock).GPSy))
                    End If
            End Select
        Else
            ' SplitContaining gives a negative value when x lies outside every split, which is why
            ' each use below checks for >= 0.
            iSplit = SplitContaining(e.X)
            bLocked = False
            If iSplit >= 0 AndAlso Splits(iSplit).SplitLocked Then
                bLocked = True
                ' A locked split accepts only the right button; left and middle presses end here
                ' with no action.
                If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub
            End If

            If bLocked And e.Button = Windows.Forms.MouseButtons.Right Then
                If iSplit >= 0 AndAlso SplitCount > 0 Then
                    sDeptName = GetDeptName(Splits(iSplit).DeptIndex)
                    ' Access is granted when department restriction is off, the user is a system
                    ' engineer, the logged-in user's department list is empty, or that list
                    ' contains this split's department, so an empty list means no restriction.
                    If Not _comodFiles.Access.RestrictDepartments OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Contains(sDeptName) Then
                        ' BreakMinutes carries the selected split index here, not a duration.
                        mAction.BreakMinutes = iSplit
                        tsmiClear.Text = StringTable.StringTable.GetMessageText(32270)
                        tsmiClear.Visible = True
                        tsmiInsertIntoShift.Visible = True
                    Else
                        ' Without access every item, search box included, is hidden before the
                        ' code below runs.
                        For iItem As Integer = 0 To mnuRightClick.Items.Count - 1
                            mnuRightClick.Items(iItem).Visible = False
                        Next
                    End If
                Else
                    ' With no split under the pointer, a locked mInit keeps Clear available with
                    ' the msActionText caption.
                    If mInit.IsLocked Then
                        tsmiClear.Text = msActionText
                        tsmiClear.Visible = True
                    Else
                        tsmiClear.Visible = False
                    End If
                    tsmiInsertIntoShift.Visible = False
                End If

                ' For a locked split these five edit items always end hidden, whatever the branch
                ' above set, so only items outside this set and the role range keep their earlier
                ' visibility.
                tsmiCut.Visible = False
                tsmiCopy.Visible = False
                tsmiPaste.Visible = False
                tsmiInsertIntoShift.Visible = False
                tsmiClear.Visible = False

                For iRoleItem As Integer = FIRST_ROLE_MENU_INDEX To Last_Role_Menu_Index()
                    mnuRightClick.Items(iRoleItem).Visible = False
                    ' Enabled is still computed while hidden: true when a split was hit or when
                    ' the strip holds exactly one split.
                    mnuRightClick.Items(iRoleItem).Enabled = iSplit >= 0 OrElse SplitCount = 1
                Next

                ' Runs after the visibility settings above, so ResetRightClickRoles and
                ' SetSearchBox act on the menu as already prepared.
                If _comodFiles.GlobalSettings.Roster.EnableSearchingContextMenu Then
                    tstbSearchSeperator.Visible = True
                    tstbSearch.Visible = True
                    ResetRightClickRoles()
                    SetSearchBox(True)
                End If
                mnuRightClick.Show(Me, e.X, e.Y)
            Else
                Select Case e.Button
                    Case Windows.Forms.MouseButtons.Left
                        iMobileClock = PointIsOverMobileClockIndex(e.X, e.Y)
                        If iMobileClock <> -1 Then
                            If Not mClockMarks(iMobileClock).IsMobileManual Then
                                Process.Start(StringTable.StringTable.GetMessageText(303350) & FloatToString(mClockMarks(iMobileClock).GPSx) & StringTable.StringTable.GetMessageText(21468) & FloatToString(mClockMarks(iMobileClock).GPSy))
                            End If
                        ElseIf Me.Cursor = System.Windows.Forms.Cursors.SizeWE Then
                            ' Ctrl+Shift held, or the EnableManualTime setting, raises ManualEntry
                            ' instead of starting any drag; the same test decides this again in
                            ' the two branches below.
                            If (My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown) OrElse _comodFiles.GlobalSettings.Roster.EnableManualTime Then
                                RaiseEvent ManualEntry(Me)
                            ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                                ' Ctrl alone on a split edge divides it, and mAction.Index keeps
                                ' the press x position for the later step.
                                mAction.State = ActionState.ButtonState.DivideSplit
                                mAction.Index = e.X
                            Else
                                ' A plain press on an edge only marks a resize; no position or
                                ' split index is recorded.
                                mAction.State = ActionState.ButtonState.ResizeSplit
                            End If
                        Else
                            iSplitClicked = SplitContaining(e.X)
                            If iSplitClicked < 0 Then
                                If (My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown) OrElse _comodFiles.GlobalSettings.Roster.EnableManualTime Then
                                    RaiseEvent ManualEntry(Me)
                                Else
                                    ' A press outside all splits creates a split only inside a
                                    ' block; a negative BlockContaining result leaves the strip
                                    ' unchanged.
                                    iBlock = BlockContaining(e.X)
                                    If iBlock >= 0 Then
                                        CreateSplit(iBlock)
                                    End If
                                End If
                            ElseIf (My.Computer.Keyboard.ShiftKeyDown AndAlso My.Computer.Keyboard.CtrlKeyDown) OrElse _comodFiles.GlobalSettings.Roster.EnableManualTime Then
                                RaiseEvent ManualEntry(Me)
                            Else
                                ' Moving records the split index in BreakMinutes and the starting
                                ' x in Index, so the distance moved can be measured from there.
                                mAction.State = ActionState.ButtonState.MoveSplit
                                mAction.BreakMinutes = iSplitClicked
                                mAction.Index = e.X
                            End If
                        End If

                    Case Windows.Forms.MouseButtons.Right
                        ' All edit items start visible and are then narrowed by whether a split
                        ' was hit.
                        tsmiCut.Visible = True
                        tsmiCopy.Visible = True
                        tsmiPaste.Visible = True
                        tsmiInsertIntoShift.Visible = True
                        tsmiClear.Visible = True

                        iSplitSelected = SplitContaining(e.X)
                        ' The SplitCount > 0 test stops an empty strip from indexing Splits.
                        If iSplitSelected >= 0 AndAlso SplitCount > 0 Then
                            'there is a split selected - allow modification of this split.
                            mAction.BreakMinutes = iSplitSelected
                            tsmiClear.Text = StringTable.StringTable.GetMessageText(32270)
                            tsmiClear.Visible = True
                            tsmiInsertIntoShift.Visible = True
                        Else
                            If mInit.IsLocked Then
                                tsmiClear.Text = msActionText
                                tsmiClear.Visible = True
                            Else
                                tsmiClear.Visible = False
                            End If
                            tsmiInsertIntoShift.Visible = False
                        End If

                        For iRoleItem As Integer = FIRST_ROLE_MENU_INDEX To Last_Role_Menu_Index()
                            ' Only items whose Tag is set and above -1 are role items; untagged or
                            ' negative-tag entries keep their visibility but still get Enabled set
                            ' below.
                            If mnuRightClick.Items(iRoleItem).Tag IsNot Nothing AndAlso mnuRightClick.Items(iRoleItem).Tag > -1 Then
                                iRole = CInt(mnuRightClick.Items(iRoleItem).Tag)
                                bVisible = True
                                ' With one split its span is tested even if the click missed it;
                                ' with, say, three splits and a click between them, no branch runs
                                ' and visibility stays as it was.
                                If SplitCount = 1 Then
                                    bVisible = RoleMeetsPHRule(iRole, Splits(0).Span)
                                    ' A false mbRoleVisible entry hides the role even when
                                    ' RoleMeetsPHRule allows it.
                                    If Not mbRoleVisible(iRole) Then bVisible = False
                                    mnuRightClick.Items(iRoleItem).Visible = bVisible
                                ElseIf iSplitSelected >= 0 Then
                                    bVisible = RoleMeetsPHRule(iRole, Splits(iSplitSelected).Span)
                                    If Not mbRoleVisible(iRole) Then bVisible = False
                                    mnuRightClick.Items(iRoleItem).Visible = bVisible
                                End If
                            End If
                            mnuRightClick.Items(iRoleItem).Enabled = iSplitSelected >= 0 OrElse SplitCount = 1
                        Next

                        ' Items after the role range are checked for role drop-downs; separators
                        ' and other non-ToolStripMenuItem entries are skipped.
                        For iMenu As Integer = Last_Role_Menu_Index() + 1 To mnuRightClick.Items.Count - 1
                            If TypeOf mnuRightClick.Items(iMenu) Is ToolStripMenuItem Then
                                mnuItem = CType(mnuRightClick.Items(iMenu), ToolStripMenuItem)
                                ' When the session user name and the item name both match their
                                ' message-table strings, the item is handled as two levels deep:
                                ' the role entries sit in the drop-downs of its drop-down items.
                                If modSession.Username = StringTable.StringTable.GetMessageText(302538) AndAlso mnuItem.Name = StringTable.StringTable.GetMessageText(302558) Then
                                    For iSub As Integer = 0 To mnuItem.DropDownItems.Count - 1
                                        ' This cast requires every drop-down entry of that item to
                                        ' be a ToolStripMenuItem, otherwise it throws
                                        ' InvalidCastException.
                                        mnuSubItem = CType(mnuItem.DropDownItems(iSub), ToolStripMenuItem)
                                        For iSubItem As Integer = 0 To mnuSubItem.DropDownItems.Count - 1
                                            If mnuSubItem.DropDownItems(iSubItem).Tag IsNot Nothing AndAlso mnuSubItem.DropDownItems(iSubItem).Tag > -1 Then
                                                iSubRole = CInt(mnuSubItem.DropDownItems(iSubItem).Tag)
                                                bSubVisible = True
                                                If SplitCount = 1 Then
                                                    bSubVisible = RoleMeetsPHRule(iSubRole, Splits(0).Span)
                                                    If Not mbRoleVisible(iSubRole) Then bSubVisible = False
                                                    mnuSubItem.DropDownItems(iSubItem).Visible = bSubVisible
                                                ElseIf iSplitSelected >= 0 Then
                                                    bSubVisible = RoleMeetsPHRule(iSubRole, Splits(iSplitSelected).Span)
                                                    If Not mbRoleVisible(iSubRole) Then bSubVisible = False
                                                    mnuSubItem.DropDownItems(iSubItem).Visible = bSubVisible
                                                End If
                                            End If
                                            mnuSubItem.DropDownItems(iSubItem).Enabled = iSplitSelected >= 0 OrElse SplitCount = 1
                                        Next
                                    Next
                                Else
                                    ' Other items hold role entries directly in their own
                                    ' drop-down, tested by the same Tag, PH-rule and mbRoleVisible
                                    ' rules.
                                    For iChild As Integer = 0 To mnuItem.DropDownItems.Count - 1
                                        If mnuItem.DropDownItems(iChild).Tag IsNot Nothing AndAlso mnuItem.DropDownItems(iChild).Tag > -1 Then
                                            iChildRole = CInt(mnuItem.DropDownItems(iChild).Tag)
                                            bChildVisible = True
                                            If SplitCount = 1 Then
                                                bChildVisible = RoleMeetsPHRule(iChildRole, Splits(0).Span)
                                                If Not mbRoleVisible(iChildRole) Then bChildVisible = False
                                                mnuItem.DropDownItems(iChild).Visible = bChildVisible
                                            ElseIf iSplitSelected >= 0 Then
                                                bChildVisible = RoleMeetsPHRule(iChildRole, Splits(iSplitSelected).Span)
                                                If Not mbRoleVisible(iChildRole) Then bChildVisible = False
                                                mnuItem.DropDownItems(iChild).Visible = bChildVisible
                                            End If
                                        End If
                                        mnuItem.DropDownItems(iChild).Enabled = iSplitSelected >= 0 OrElse SplitCount = 1
                                    Next
                                End If
                            End If
                        Next

                        If _comodFiles.GlobalSettings.Roster.EnableSearchingContextMenu Then
                            tstbSearchSeperator.Visible = True
                            tstbSearch.Visible = True
                            ResetRightClickRoles()
                            SetSearchBox(True)
                        End If
                        ' The menu opens at the press point after every visibility and Enabled
                        ' flag has been set.
                        mnuRightClick.Show(Me, e.X, e.Y)
                End Select
            End If
        End If
    End Sub

End Class
End Namespace

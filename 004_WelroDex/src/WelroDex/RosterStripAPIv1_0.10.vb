' Handles a mouse press on a roster strip control, turning it into an immediate action, a pending
' edit or a configured right-click menu. Read-only strips forward the event while a capture is in
' progress and react to left clicks on mobile clock marks. On editable strips, a left click leads
' to manual entry, a resize, a move or split creation, and the pending edit is recorded in
' mAction. A right click builds a context menu. Menu visibility and enabled states are recomputed
' on every press from the split under the cursor, lock state, department access and role rules.
Namespace WelroDex
	Partial Public Class RosterStripAPIv1_0
		Inherits System.Windows.Forms.UserControl

#Region "Context Menu"
		''' <summary>
		''' Order matters here: the read-only branch returns before any split lookup, and a locked
		''' split under the cursor lets only the right button through.
		''' </summary>
		Private Sub RosterStrip_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
			If ReadOnlySplit Then
				' The event is raised for any button during a capture, before the left-button
				' filter, so handlers also receive right and middle presses.
				If AppSettings.ControlHelpers.CaptureInProgress Then
					RaiseEvent Refer_MouseDown(sender, e)
				End If

				Dim button As MouseButtons = GetMouseButton(e)
				If button <> MouseButtons.Left Then Return

				'CHECK FOR MOBILE CLOCKS
				Dim iMobileClock As Integer = PointIsOverMobileClockIndex(e.X, e.Y)
				' A result of -1 means no clock mark is under the point, so the read-only text is
				' shown as a message box instead, but only when that text is non-empty.
				If iMobileClock = -1 Then
					If ReadOnlySplitText = "" Then Return
					MessageDialogs.MessageBoxCompat.ShowMessage(GetParentForm(Me), ReadOnlySplitText, MsgBoxStyle.OkOnly, Nothing)
					Return
				End If

				' Manual clock marks start nothing; other marks start a process with a string
				' built from two texts and the mark's GPSx and GPSy.
				If mClockMarks(iMobileClock).IsMobileManual Then Return
				StartProcess(ConcatFourStrings(StringTable.StringTable.GetMessageText(303350), FloatToString(mClockMarks(iMobileClock).GPSx), GetResourceString(21468), FloatToString(mClockMarks(iMobileClock).GPSy)))
				Return
			End If

			' A negative index means the x position lies outside every split; this index drives
			' both the lock check and the menu setup that follows.
			Dim iSplit As Integer = SplitContaining(GetMouseX(e))
			Dim bLocked As Boolean = False
			If iSplit >= 0 AndAlso IsLocked(ShiftRef.Splits(iSplit)) Then
				bLocked = True
				If GetMouseButton(e) <> MouseButtons.Right Then Return
			End If

			If bLocked Then
				If ShiftRef IsNot Nothing Then
					If iSplit >= 0 AndAlso GetSplitGroupCount(ShiftRef.Splits) > 0 Then
						Dim deptName As String = GetDeptName(DeptIndex(iSplit))
						Dim bAccess As Boolean
						' Access is granted when department restriction is off, the user is a
						' system engineer, or the logged-in user's accessible-department list is
						' empty; only otherwise must the split's department name appear in that
						' list.
						If Not GetRestrictDepartments(_comodFiles.Access) OrElse _comodFiles.Access.IsSystemEngineer OrElse GetStringListCount(_comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments) = 0 Then
							bAccess = True
						Else
							bAccess = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(deptName)
						End If

						If bAccess Then
							mAction.StartIndex = iSplit
							SetItemText(tsmiClear, GetResourceString(32270))
							GetClearMenuItem(Me).Visible = True
							SetItemVisible(GetInsertIntoShiftMenuItem(Me), True)
						Else
							' Without access, every item in the right-click menu is hidden,
							' leaving only any search items that are enabled further down.
							Dim lastItem As Integer = GetArrangedElementCount(GetToolStripItems(GetRightClickMenu(Me))) - 1
							For iItem As Integer = 0 To lastItem
								GetToolStripItemAt(mnuRightClick.Items, iItem).Visible = False
							Next
						End If
					Else
						If mInit.IsLocked Then
							SetItemText(tsmiClear, msActionText)
							GetClearMenuItem(Me).Visible = True
						Else
							GetClearMenuItem(Me).Visible = False
						End If
						SetItemVisible(tsmiInsertIntoShift, False)
					End If

					SetItemVisible(GetCutMenuItem(Me), False)
					GetCopyMenuItem(Me).Visible = False
					SetItemVisible(tsmiPaste, False)
					SetItemVisible(GetInsertIntoShiftMenuItem(Me), False)
					tsmiClear.Visible = False

					' Role items are enabled only when a split was hit or the shift has exactly
					' one split group; for example, a click in a gap between two groups leaves
					' them disabled.
					For iLockedRole As Integer = FIRST_ROLE_MENU_INDEX To Last_Role_Menu_Index()
						SetItemVisible(GetRightClickMenu(Me).Items(iLockedRole), False)
						GetToolStripItemAt(GetRightClickMenu(Me).Items, iLockedRole).Enabled = iSplit >= 0 OrElse GetSplitGroupCount(ShiftRef.Splits) = 1
					Next
				End If

				' Search controls are set up after every other item, just before the menu opens.
				If _comodFiles.GlobalSettings.Roster.EnableSearchingContextMenu Then
					SetItemVisible(GetSearchSeparator(Me), True)
					SetItemVisible(tstbSearch, True)
					ResetRightClickRoles()
					SetSearchBox(True)
				End If

				ShowDropDown(GetRightClickMenu(Me), Me, e.X, GetMouseY(e))
				Return
			End If

			Dim mouse As MouseButtons = GetMouseButton(e)

			If mouse = MouseButtons.Left Then
				'CHECK FOR MOBILE CLOCKS
				Dim iClock As Integer = PointIsOverMobileClockIndex(GetMouseX(e), GetMouseY(e))
				If iClock <> -1 Then
					If Not mClockMarks(iClock).IsMobileManual Then
						Process.Start(CStr(ConcatFourStrings(GetResourceString(303350), FloatToString(mClockMarks(iClock).GPSx), StringTable.StringTable.GetMessageText(21468), FloatToString(mClockMarks(iClock).GPSy))))
					End If
					Return
				End If
				'-------------------------

				If AreCursorsEqual(GetCursor(Me), Cursors.SizeWE) Then
					If IsShiftKeyDown(GetKeyboard(GetDefaultValue())) AndAlso IsCtrlKeyDown(GetKeyboard(My.Computer)) Then
						RaiseEvent ManualEntry(Me)
						Return
					End If

					If _comodFiles.GlobalSettings.Roster.EnableManualTime Then
						RaiseEvent ManualEntry(Me)
						Return
					End If

					' Holding Ctrl makes the resize a linked resize and stores the press x as its
					' offset; a plain resize stores no offset.
					If IsCtrlKeyDown(GetKeyboard(GetDefaultValue())) Then
						mAction.Kind = RosterAction.ActionKind.ResizeLinked
						mAction.Offset = e.X
					Else
						mAction.Kind = RosterAction.ActionKind.Resize
					End If
					Return
				End If

				Dim iLeftSplit As Integer = SplitContaining(e.X)
				' Outside any split, a left click either requests manual entry or creates a split
				' when BlockContaining finds a block at x, and it records no mAction.
				If iLeftSplit < 0 Then
					If IsShiftKeyDown(GetKeyboard(My.Computer)) AndAlso IsCtrlKeyDown(GetDefaultValue().Keyboard) Then
						RaiseEvent ManualEntry(Me)
						Return
					End If

					If _comodFiles.GlobalSettings.Roster.EnableManualTime Then
						RaiseEvent ManualEntry(Me)
						Return
					End If

					'CHECK FOR MOBILE DROP POINT
					Dim iMobile As Integer = BlockContaining(e.X)
					If iMobile >= 0 Then
						CreateSplit(iMobile)
					End If
					Return
				End If

				If IsShiftKeyDown(GetDefaultValue().Keyboard) AndAlso IsCtrlKeyDown(GetKeyboard(GetDefaultValue())) Then
					RaiseEvent ManualEntry(Me)
					Return
				End If

				If _comodFiles.GlobalSettings.Roster.EnableManualTime Then
					RaiseEvent ManualEntry(Me)
					Return
				End If

				' Only the grabbed split and the press x are stored in mAction; nothing moves
				' inside this handler.
				mAction.Kind = RosterAction.ActionKind.Move
				mAction.StartIndex = iLeftSplit
				mAction.Offset = e.X
				Return
			ElseIf mouse <> MouseButtons.Right Then
				Return
			End If

			'RIGHT CLICK FOR BOTH CHECKED OUT AND FREE ROSTERS
			tsmiCut.Visible = True
			GetCopyMenuItem(Me).Visible = True
			GetPasteMenuItem(Me).Visible = True
			SetItemVisible(GetInsertIntoShiftMenuItem(Me), True)
			SetItemVisible(GetClearMenuItem(Me), True)

			' With no ShiftRef there is nothing to clear or insert into, and role items keep
			' whatever visibility they had before.
			If ShiftRef Is Nothing Then
				SetItemVisible(GetClearMenuItem(Me), False)
				GetInsertIntoShiftMenuItem(Me).Visible = False
			Else
				Dim iRightSplit As Integer = SplitContaining(GetMouseX(e))
				If iRightSplit >= 0 AndAlso GetSplitGroupCount(ShiftRef.Splits) > 0 Then
					mAction.StartIndex = iRightSplit
					SetItemText(GetClearMenuItem(Me), GetResourceString(32270))
					SetItemVisible(tsmiClear, True)
					GetInsertIntoShiftMenuItem(Me).Visible = True
				Else
					' Outside a split, Clear is offered only when mInit is locked, and it then
					' uses msActionText as its caption instead of the split-clear text.
					If mInit.IsLocked Then
						SetItemText(GetClearMenuItem(Me), msActionText)
						GetClearMenuItem(Me).Visible = True
					Else
						GetClearMenuItem(Me).Visible = False
					End If
					SetItemVisible(GetInsertIntoShiftMenuItem(Me), False)
				End If

				'ASSIGN ROLES
				For iRoleItem As Integer = FIRST_ROLE_MENU_INDEX To Last_Role_Menu_Index()
					' Role items carry their role index in Tag; an item with no tag, or a tag not
					' greater than -1, is skipped for visibility but still gets its enabled state
					' below.
					If GetToolStripItemAt(GetToolStripItems(mnuRightClick), iRoleItem).Tag IsNot Nothing AndAlso IsObjectGreater(GetItemTag(GetToolStripItemAt(GetToolStripItems(mnuRightClick), iRoleItem)), -1, False) Then
						Dim iRole As Integer = CInt(GetItemTag(GetToolStripItemAt(GetRightClickMenu(Me).Items, iRoleItem)))
						Dim bRole As Boolean = True
						' With a single split, span 0 is tested even when the click missed it;
						' with several splits and no hit, visibility is left unchanged. A role
						' stays visible only if it passes RoleMeetsPHRule for the span and its
						' mbRoleVisible flag is set.
						If SplitCount = 1 Then
							bRole = RoleMeetsPHRule(iRole, GetSpan(0, mInit.ShiftDate))
							If Not mbRoleVisible(iRole) Then bRole = False
							SetItemVisible(GetToolStripItemAt(GetToolStripItems(GetRightClickMenu(Me)), iRoleItem), bRole)
						ElseIf iRightSplit >= 0 Then
							bRole = RoleMeetsPHRule(iRole, GetSpan(iRightSplit, mInit.ShiftDate))
							If Not mbRoleVisible(iRole) Then bRole = False
							SetItemVisible(GetToolStripItemAt(GetRightClickMenu(Me).Items, iRoleItem), bRole)
						End If
					End If
					GetToolStripItems(GetRightClickMenu(Me))(iRoleItem).Enabled = iRightSplit >= 0 OrElse GetSplitGroupCount(ShiftRef.Splits) = 1
				Next

				'Menus each represent a GROUPING of roles.
				For iMenu As Integer = Last_Role_Menu_Index() + 1 To GetArrangedElementCount(GetRightClickMenu(Me).Items) - 1
					If TypeOf GetToolStripItemAt(GetToolStripItems(mnuRightClick), iMenu) Is ToolStripMenuItem Then
						Dim groupMenu As ToolStripMenuItem = GetToolStripItems(GetRightClickMenu(Me))(iMenu)
						For iGroupItem As Integer = 0 To GetDropDownItems(groupMenu).Count - 1
							If GetToolStripItemAt(groupMenu.DropDownItems, iGroupItem).Tag IsNot Nothing AndAlso IsObjectGreater(GetItemTag(GetToolStripItemAt(groupMenu.DropDownItems, iGroupItem)), -1, False) Then
								Dim iGroupRole As Integer = CInt(GetToolStripItemAt(GetDropDownItems(groupMenu), iGroupItem).Tag)
								Dim bGroupRole As Boolean = True
								If SplitCount = 1 Then
									bGroupRole = RoleMeetsPHRule(iGroupRole, GetSpan(0, mInit.ShiftDate))
									If Not mbRoleVisible(iGroupRole) Then bGroupRole = False
									GetDropDownItems(groupMenu)(iGroupItem).Visible = bGroupRole
								ElseIf iRightSplit >= 0 Then
									bGroupRole = RoleMeetsPHRule(iGroupRole, GetSpan(iRightSplit, mInit.ShiftDate))
									If Not mbRoleVisible(iGroupRole) Then bGroupRole = False
									SetItemVisible(GetToolStripItemAt(GetDropDownItems(groupMenu), iGroupItem), bGroupRole)
								End If
							End If
							' Group children are enabled on SplitCount = 1, whereas top-level role
							' items test the shift's split group count.
							SetItemEnabled(GetToolStripItemAt(GetDropDownItems(groupMenu), iGroupItem), iRightSplit >= 0 OrElse SplitCount = 1)
						Next
					End If
				Next
			End If

			If _comodFiles.GlobalSettings.Roster.EnableSearchingContextMenu Then
				GetSearchSeparator(Me).Visible = True
				GetSearchTextBox(Me).Visible = True
				ResetRightClickRoles()
				SetSearchBox(True)
			End If

			' The menu opens at the press location, in this control's coordinates.
			ShowDropDown(mnuRightClick, Me, GetMouseX(e), GetMouseY(e))
		End Sub
#End Region

	End Class
End Namespace

' Handles mouse movement over the roster strip, choosing the cursor and tooltip or driving a drag
' that is under way. In read-only mode it only shows tooltips: for a mobile clock mark, a message
' built from an optional proximity check, a manual-location or time-difference note, and the
' formatted time; for a plain clock mark, just the time; otherwise, text for the split under the
' pointer. In editable mode, mAction.Origin (set elsewhere) decides whether the move only updates
' hover feedback or passes X to the size, move or resize routines. Most tooltips are set only when
' none is showing, so RemoveAll is what lets new text appear.
Namespace WelroDex
Partial Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

    Friend Sub RosterStrip_MouseMove(sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' clockIndex is found from X alone, while mobile marks are hit-tested with both X and Y; a
        ' mobile hit takes priority when both match.
        Dim clockIndex As Integer = PointIsOverClockIndex(e.X)

        If ReadOnlySplit Then
            ' While any action is active in read-only mode nothing changes, so the cursor and
            ' tooltip stay as they were.
            If mAction.Origin <> ActionState.ActionStateValue.None Then Exit Sub
            Me.Cursor = Cursors.Default
            Dim iHovering As Integer = PointIsOverMobileClockIndex(e.X, e.Y)
            If iHovering <> -1 OrElse clockIndex <> -1 Then
                If iHovering <> -1 Then
                    Dim msg As String = ""
                    ' Over a mobile mark, the cursor comes from GetLookupDefaultValue rather than
                    ' a fixed Cursors member.
                    Me.Cursor = GetLookupDefaultValue()
                    Dim activeEntry As ClockMark = mClockMarks(iHovering)
                    If _comodFiles.SiteSettings.EnableMobileClockProximityCheck = True Then
                        If _comodFiles.GarviDex.EnableMobileApp = True Then
                            Dim dept As String = mClockMarks(iHovering).Department
                            Dim role As String = mClockMarks(iHovering).Role
                            ' dept and role are passed by reference to a helper that may take them
                            ' from a neighbouring clock entry before CheckProximity uses them; msg
                            ' stays empty unless both settings are True.
                            GetDepartmentAndRoleFromPreviousOrNextClockEntry(dept, role, mClockMarks, iHovering)
                            msg = CheckProximity(mClockMarks(iHovering), dept, role)
                        End If
                    End If

                    If activeEntry.IsMobileManual Then
                        ' The separator resource is added only when msg already has text, so an
                        ' empty proximity result adds no leading separator.
                        If msg <> "" Then msg &= LookupResourceObject(4824)
                        msg = msg & LookupResourceObject(303432) & activeEntry.MobileManualLocation
                    ElseIf Math.Abs(activeEntry.MobileTimeDiffMins) > 5 Then
                        If msg <> "" Then msg &= LookupResourceObject(4824)
                        ' The sign picks the word: with -8 the absolute value 8 is above 5, so the
                        ' text gives 8 mins and Early; with 3, or exactly 5, the final branch is
                        ' used instead.
                        msg = msg & "Time Difference: " & CStr(Math.Abs(activeEntry.MobileTimeDiffMins)) & " mins " & If((activeEntry.MobileTimeDiffMins > 0), "Late", "Early") & LookupResourceObject(303608)
                    Else
                        If msg <> "" Then msg &= LookupResourceObject(4824)
                        msg &= LookupResourceObject(303706)
                    End If
                    msg = msg & "Time: " & SoftwareManagementModule.ConvertIntToTimeIntMS(mClockMarks(iHovering).Time)

                    Dim currentTip As String = tipMain.GetToolTip(Me)
                    ' Unlike the other branches, this one replaces the tip whenever its text
                    ' differs, so moving from one mobile mark to another updates it.
                    If String.IsNullOrEmpty(currentTip) OrElse currentTip <> msg Then
                        tipMain.SetToolTip(Me, msg)
                    End If
                    activeEntry = Nothing
                ElseIf clockIndex <> -1 Then
                    Dim timeText As String = SoftwareManagementModule.ConvertIntToTimeIntMS(mClockMarks(clockIndex).Time)
                    ' For a plain clock mark, the tooltip is set only when empty, so a tip left
                    ' from an earlier hover stays until it is cleared.
                    If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                        tipMain.SetToolTip(Me, timeText)
                    End If
                Else
                    tipMain.RemoveAll()
                End If
            Else
                ' Away from all marks, the pointer must be over a split; off every split, the
                ' tooltip is cleared and handling ends.
                Dim splitIndex As Integer = SplitContaining(e.X)
                If splitIndex = -1 Then
                    tipMain.RemoveAll()
                    Exit Sub
                End If
                If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                    ' IsInvalid's text is tried first; if it leaves the tip empty, the default
                    ' split text below applies.
                    tipMain.SetToolTip(Me, IsInvalid(splitIndex))
                End If
                If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                    tipMain.SetToolTip(Me, GetToolTipTextWhenDoingNothing(splitIndex))
                End If
            End If
            ' Read-only handling ends here, so none of the drag logic below can run.
            Exit Sub
        End If

        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' During capture, the move is also raised as Refer_MouseMove before normal handling
            ' continues.
            RaiseEvent Refer_MouseMove(sender, e)
        End If

        Select Case mAction.Origin
            Case ActionState.ActionStateValue.None
                If PointIsOverSplitHandle(e.X) Then
                    ' The lock check calls a method on this control by a name looked up at
                    ' runtime, passing a value read by name from ShiftRef for mAction.FirstMinute;
                    ' the Object result is tested with Not through late binding.
                    Dim isLocked As Object = CallByName(Me, LookupResourceObject(304474), CallType.Method, CallByName(ShiftRef, LookupResourceObject(304364), CallType.Get, mAction.FirstMinute))
                    If Not isLocked Then
                        Me.Cursor = Cursors.SizeWE
                        ' Over a handle, the tooltip is cleared only when no clock mark is under
                        ' the pointer, so clock tooltips set below can still appear.
                        If PointIsOverMobileClockIndex(e.X, e.Y) = -1 AndAlso clockIndex = -1 Then
                            tipMain.RemoveAll()
                        End If
                    Else
                        ' The lock message is shown only for the shift type resolved from this
                        ' type token; for other types a locked handle just keeps the default
                        ' cursor.
                        If mShiftType = ResolveTypeFromHandle(GetTypeHandleFromToken(16777438)) Then
                            If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                                tipMain.SetToolTip(Me, LookupResourceObject(303754))
                            End If
                        End If
                        Me.Cursor = Cursors.Default
                    End If
                Else
                    Dim blockSplit As Integer = SplitContaining(e.X)
                    Dim isLocked As Boolean = False
                    If blockSplit <> -1 AndAlso ShiftRef IsNot Nothing Then
                        ' A split is checked for a lock only when ShiftRef exists and the property
                        ' read by name from its member is above zero; otherwise isLocked stays
                        ' False.
                        If CallByName(CallByName(ShiftRef, LookupResourceObject(304364), CallType.Get), LookupResourceObject(29330), CallType.Get) > 0 Then
                            isLocked = CBool(CallByName(Me, LookupResourceObject(304474), CallType.Method, CallByName(ShiftRef, LookupResourceObject(304364), CallType.Get, blockSplit)))
                        End If
                    End If
                    If isLocked Then
                        If mShiftType = ResolveTypeFromHandle(GetTypeHandleFromToken(16777438)) Then
                            If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                                tipMain.SetToolTip(Me, LookupResourceObject(303754))
                            End If
                        End If
                        Me.Cursor = Cursors.Default
                    Else
                        Me.Cursor = Cursors.Default
                    End If
                End If

                ' Once the cursor is chosen, the same mobile and plain clock tooltips as in
                ' read-only mode are built, but here the tip is set only when empty.
                Dim iHovering As Integer = PointIsOverMobileClockIndex(e.X, e.Y)
                If iHovering <> -1 OrElse clockIndex <> -1 Then
                    If iHovering <> -1 Then
                        Dim msg As String = ""
                        Dim activeEntry As ClockMark = mClockMarks(iHovering)
                        If _comodFiles.SiteSettings.EnableMobileClockProximityCheck = True Then
                            If _comodFiles.GarviDex.EnableMobileApp = True Then
                                Dim dept As String = mClockMarks(iHovering).Department
                                Dim role As String = mClockMarks(iHovering).Role
                                GetDepartmentAndRoleFromPreviousOrNextClockEntry(dept, role, mClockMarks, iHovering)
                                msg = CheckProximity(mClockMarks(iHovering), dept, role)
                            End If
                        End If

                        If activeEntry.IsMobileManual Then
                            If msg <> "" Then msg &= LookupResourceObject(4824)
                            msg = msg & LookupResourceObject(303432) & activeEntry.MobileManualLocation
                        ElseIf Math.Abs(activeEntry.MobileTimeDiffMins) > 5 Then
                            If msg <> "" Then msg &= LookupResourceObject(4824)
                            msg = msg & "Time Difference: " & CStr(Math.Abs(activeEntry.MobileTimeDiffMins)) & " mins " & If((activeEntry.MobileTimeDiffMins > 0), "Late", "Early") & LookupResourceObject(303608)
                        Else
                            If msg <> "" Then msg &= LookupResourceObject(4824)
                            msg &= LookupResourceObject(303706)
                        End If
                        msg = msg & "Time: " & SoftwareManagementModule.ConvertIntToTimeIntMS(mClockMarks(iHovering).Time)

                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, msg)
                        End If
                        activeEntry = Nothing
                    ElseIf clockIndex <> -1 Then
                        ' This plain clock tooltip uses the Time value's own ToString, not the
                        ' formatted time used in read-only mode.
                        Dim msg As String = mClockMarks(clockIndex).Time.ToString
                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, msg)
                        End If
                    End If
                Else
                    Dim splitIndex As Integer = SplitContaining(e.X)
                    If splitIndex = -1 Then
                        tipMain.RemoveAll()
                        Exit Sub
                    End If
                    If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                        tipMain.SetToolTip(Me, IsInvalid(splitIndex))
                    End If
                    If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                        tipMain.SetToolTip(Me, GetToolTipTextWhenDoingNothing(splitIndex))
                    End If
                End If

            Case ActionState.ActionStateValue.Size_Split
                ' While sizing, the block under X is passed to SizeSplit on every move.
                SizeSplit(BlockContaining(e.X))

            Case ActionState.ActionStateValue.Move_Split
                ' Holding Shift while dragging moves the whole shift instead of a single split;
                ' the choice is made again on each move.
                If My.Computer.Keyboard.ShiftKeyDown Then
                    MoveShift(e.X)
                Else
                    MoveSplit(e.X)
                End If

            Case ActionState.ActionStateValue.Resize_Split, ActionState.ActionStateValue.Micro_Resize_Split
                ' Resizing uses the same by-name lock check as hovering over a handle, keyed on
                ' mAction.FirstMinute.
                Dim isLocked As Object = CallByName(Me, LookupResourceObject(304474), CallType.Method, CallByName(ShiftRef, LookupResourceObject(304364), CallType.Get, mAction.FirstMinute))
                If Not isLocked Then
                    tipMain.RemoveAll()
                    ' Pressing Ctrl during a normal resize switches once to micro mode: X becomes
                    ' the new origin, and Time2 takes the span's start time when SourceSlot is 0,
                    ' otherwise its end time. Later moves stay in micro mode even after Ctrl is
                    ' released.
                    If My.Computer.Keyboard.CtrlKeyDown Then
                        If mAction.Origin = ActionState.ActionStateValue.Resize_Split Then
                            mAction.Origin = ActionState.ActionStateValue.Micro_Resize_Split
                            mAction.OriginIndex = e.X
                            Dim selected As clPeriod = GetSpan(mAction.FirstMinute, Me.mInit.[Date])
                            If mAction.SourceSlot = 0 Then
                                mAction.Time2 = selected.StartTime
                            Else
                                mAction.Time2 = selected.EndTime
                            End If
                        End If
                        MicroResizeSplit(e.X)
                    ElseIf mAction.Origin = ActionState.ActionStateValue.Micro_Resize_Split Then
                        MicroResizeSplit(e.X)
                    Else
                        ResizeSplit(e.X)
                    End If
                ElseIf mShiftType = ResolveTypeFromHandle(GetTypeHandleFromToken(16777438)) Then
                    ' A locked split stops resizing and, for the same shift type, shows the lock
                    ' message if no tip is showing.
                    If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                        tipMain.SetToolTip(Me, LookupResourceObject(303754))
                    End If
                End If

        End Select
    End Sub

End Class
End Namespace

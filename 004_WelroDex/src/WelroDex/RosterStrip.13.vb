' Reacts to mouse movement over the strip by setting the cursor and tooltip or by driving an edit
' that is already under way. In read-only mode it gives hover feedback only, forwards the move
' through Refer_MouseMove while a capture is in progress, and then exits. Otherwise it branches on
' mAction.State: with no button action it gives the same hover feedback, and in the other states
' it calls the size, move/shift and resize helpers. Most tooltip writes happen only when no tip is
' set, so the first text shown stays until RemoveAll or an empty SetToolTip clears it. For
' resizing, this method can itself switch mAction into micro-resize and record its anchor values.
Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

    'REFERENCES BACK TO THE MAIN FORM


    Friend Sub RosterStrip_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Worked out once from X alone and used by both paths; -1 means the pointer is not over a
        ' clock line.
        Dim iClock As Integer = PointIsOverClockIndex(e.X) 'A clock line/panel

        ' Read-only strips never reach the drag cases below, because this branch always ends in
        ' Exit Sub.
        If ReadOnlySplit Then
            If AppSettings.ControlHelpers.CaptureInProgress Then
                RaiseEvent Refer_MouseMove(sender, e)
            End If
            ' Hover feedback is given only when no button action is active.
            If mAction.State = ActionState.ButtonState.None Then
                Me.Cursor = Windows.Forms.Cursors.Default
                ' The mobile-clock test uses X and Y, and it wins over a plain clock line when
                ' both match.
                Dim iMobileClock As Integer = PointIsOverMobileClockIndex(e.X, e.Y)
                If iMobileClock <> -1 OrElse iClock <> -1 Then
                    Dim tmp As String = ""
                    If iMobileClock <> -1 Then
                        Me.Cursor = Windows.Forms.Cursors.Hand
                        Dim CM As ClockMark = mClockMarks(iMobileClock)
                        ' Proximity text is built only when both settings are on; otherwise tmp
                        ' starts empty and the tip begins with the mobile part.
                        If _comodFiles.SiteSettings.EnableMobileClockProximityCheck AndAlso _comodFiles.GarviDex.EnableMobileApp Then
                            Dim D1Loc As String = mClockMarks(iMobileClock).Department
                            Dim R1Loc As String = mClockMarks(iMobileClock).Role
                            ' The mark's own department and role are the starting values, passed
                            ' with the full mark list and index before CheckProximity uses them.
                            GetDepartmentAndRoleFromPreviousOrNextClockEntry(D1Loc, R1Loc, mClockMarks, iMobileClock) 'It previous or next (you can hover over the left or right half of a mark
                            tmp = CheckProximity(mClockMarks(iMobileClock), D1Loc, R1Loc)
                        End If
                        ' Three cases. A manual mark shows its location. A difference within five
                        ' minutes either way (-5 to 5, including 0) gets one fixed message. Any
                        ' other difference shows its absolute value plus a direction text chosen
                        ' by its sign: for -12 this gives "12" and message 303576, because -12 is
                        ' not greater than 0.
                        If CM.IsMobileManual Then
                            ' The separator is added only after proximity text, so the tip never
                            ' starts with it.
                            If tmp <> "" Then
                                tmp = tmp & StringTable.StringTable.GetMessageText(4824)
                            End If
                            tmp = tmp & StringTable.StringTable.GetMessageText(303432) & CM.MobileManualLocation
                        ElseIf Math.Abs(CM.MobileTimeDiffMins) <= 5 Then
                            If tmp <> "" Then
                                tmp &= StringTable.StringTable.GetMessageText(4824)
                            End If
                            tmp = tmp & StringTable.StringTable.GetMessageText(303706)
                        Else
                            If tmp <> "" Then
                                tmp = tmp & StringTable.StringTable.GetMessageText(4824)
                            End If
                            tmp = tmp & StringTable.StringTable.GetMessageText(303472) & CStr(Math.Abs(CM.MobileTimeDiffMins)) & StringTable.StringTable.GetMessageText(303554) & If(CM.MobileTimeDiffMins > 0, StringTable.StringTable.GetMessageText(303594), StringTable.StringTable.GetMessageText(303576)) & StringTable.StringTable.GetMessageText(303608)
                        End If
                        ' Every mobile tip ends with the mark's time, whichever case was chosen
                        ' above.
                        tmp = tmp & StringTable.StringTable.GetMessageText(4832) & mClockMarks(iMobileClock).Time.ToString()
                        ' In read-only mode an existing tip is kept, so moving straight from one
                        ' mobile mark to another does not change its text.
                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, tmp)
                        End If
                        CM = Nothing
                    ElseIf iClock <> -1 Then
                        ' A plain clock line shows only its time.
                        tmp = CStr(mClockMarks(iClock).Time)
                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, tmp)
                        End If
                    End If
                Else
                    ' Over no clock: the split's Invalid text is tried first, and the idle text is
                    ' used only if the tip is still empty after that.
                    Dim iSplit As Integer = SplitContaining(e.X)
                    If iSplit <> -1 Then
                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, Splits(iSplit).Invalid)
                        End If
                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, GetToolTipTextWhenDoingNothing(iSplit))
                        End If
                    Else
                        ' Nothing lies under the pointer, so all tips are cleared and the next
                        ' hover can set fresh text.
                        tipMain.RemoveAll()
                    End If
                End If
            End If
            Exit Sub
        End If

        'DETERMINE WHAT TO DO WITH THE MOUSE
        Select Case mAction.State
            Case ActionState.ButtonState.None
                'FIRSTLY: CHANGE THE MOUSEPOINTER ICON TO BE APPROPRIATE
                If PointIsOverSplitHandle(e.X) Then
                    ' The lock test uses the split at index mAction.BreakMinutes rather than the
                    ' split under the pointer.
                    If Not Splits(mAction.BreakMinutes).SplitLocked Then
                        Me.Cursor = Windows.Forms.Cursors.SizeWE
                        ' The resize cursor takes priority here, and any tip is dropped when the
                        ' handle also overlaps a mobile mark.
                        If PointIsOverMobileClockIndex(e.X, e.Y) <> -1 Then
                            tipMain.RemoveAll()
                        End If
                    Else
                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, StringTable.StringTable.GetMessageText(303754))
                        End If
                        Me.Cursor = Windows.Forms.Cursors.Default
                    End If
                Else
                    Dim iSplitLocked As Integer = SplitContaining(e.X)
                    ' The list checks come after SplitContaining has already returned an index
                    ' other than -1.
                    If iSplitLocked <> -1 AndAlso Splits IsNot Nothing AndAlso Splits.Count > 0 AndAlso Splits(iSplitLocked).SplitLocked Then
                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, StringTable.StringTable.GetMessageText(303754))
                        End If
                        Me.Cursor = Windows.Forms.Cursors.Default
                    Else
                        ' Unlocked or empty areas get the default cursor with no tooltip change.
                        Me.Cursor = Windows.Forms.Cursors.Default
                    End If
                End If

                'SECONDLY: DETERMINE THE TOOLTIP (PROXIMITY AND MOBILE INFO)
                Dim iMobileClock As Integer = PointIsOverMobileClockIndex(e.X, e.Y)
                If iMobileClock <> -1 OrElse iClock <> -1 Then
                    Dim tmp As String = ""
                    If iMobileClock <> -1 Then
                        Dim CM As ClockMark = mClockMarks(iMobileClock)
                        If _comodFiles.SiteSettings.EnableMobileClockProximityCheck AndAlso _comodFiles.GarviDex.EnableMobileApp Then
                            Dim D1Loc As String = mClockMarks(iMobileClock).Department
                            Dim R1Loc As String = mClockMarks(iMobileClock).Role
                            GetDepartmentAndRoleFromPreviousOrNextClockEntry(D1Loc, R1Loc, mClockMarks, iMobileClock) 'It previous or next (you can hover over the left or right half of a mark
                            tmp = CheckProximity(mClockMarks(iMobileClock), D1Loc, R1Loc)
                        End If
                        If CM.IsMobileManual Then
                            If tmp <> "" Then
                                tmp = tmp & StringTable.StringTable.GetMessageText(4824)
                            End If
                            tmp = tmp & StringTable.StringTable.GetMessageText(303432) & CM.MobileManualLocation
                        ElseIf Math.Abs(CM.MobileTimeDiffMins) <= 5 Then
                            If tmp <> "" Then
                                tmp &= StringTable.StringTable.GetMessageText(4824)
                            End If
                            tmp = tmp & StringTable.StringTable.GetMessageText(303706)
                        Else
                            If tmp <> "" Then
                                tmp &= StringTable.StringTable.GetMessageText(4824)
                            End If
                            tmp = tmp & StringTable.StringTable.GetMessageText(303472) & CStr(Math.Abs(CM.MobileTimeDiffMins)) & StringTable.StringTable.GetMessageText(303554) & If(CM.MobileTimeDiffMins > 0, StringTable.StringTable.GetMessageText(303594), StringTable.StringTable.GetMessageText(303576)) & StringTable.StringTable.GetMessageText(303608)
                        End If
                        tmp = tmp & StringTable.StringTable.GetMessageText(4832) & mClockMarks(iMobileClock).Time.ToString()
                        Dim sCurrentTip As String = tipMain.GetToolTip(Me)
                        If String.IsNullOrEmpty(sCurrentTip) OrElse sCurrentTip <> tmp Then
                            tipMain.SetToolTip(Me, tmp)
                        End If
                        CM = Nothing
                    ElseIf iClock <> -1 Then
                        tmp = CStr(mClockMarks(iClock).Time)
                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, tmp)
                        End If
                    End If
                Else
                    Dim iSplit As Integer = SplitContaining(e.X)
                    If iSplit <> -1 Then
                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, Splits(iSplit).Invalid)
                        End If
                        If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                            tipMain.SetToolTip(Me, GetToolTipTextWhenDoingNothing(iSplit))
                        End If
                    Else
                        tipMain.RemoveAll()
                    End If
                End If
            ' Each drag case hands the pointer position, or the block under it, to the matching
            ' helper on every move.
            Case ActionState.ButtonState.SizeSplit
                SizeSplit(BlockContaining(e.X))
            Case ActionState.ButtonState.MoveSplit
                ' Holding Shift during a move drags the shift instead of the single split.
                If My.Computer.Keyboard.ShiftKeyDown Then
                    MoveShift(e.X)
                Else
                    MoveSplit(e.X)
                End If
            Case ActionState.ButtonState.ResizeSplit, ActionState.ButtonState.MicroResizeSplit
                ' A locked split is never resized; only the locked message is shown.
                If Splits(mAction.BreakMinutes).SplitLocked Then
                    If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                        tipMain.SetToolTip(Me, StringTable.StringTable.GetMessageText(303754))
                    End If
                Else
                    ' An unlocked resize clears the tip so it does not stay up during the drag.
                    tipMain.SetToolTip(Me, "")
                    ' The first move with Ctrl held turns a normal resize into a micro-resize. It
                    ' stores X as the anchor and takes the start time from the split's end when
                    ' Previous is nonzero, or from its start otherwise.
                    If My.Computer.Keyboard.CtrlKeyDown Then
                        If mAction.State = ActionState.ButtonState.ResizeSplit Then
                            mAction.State = ActionState.ButtonState.MicroResizeSplit
                            mAction.Index = e.X
                            If mAction.Previous <> 0 Then
                                mAction.StartTime = Splits(mAction.BreakMinutes).Span.EndTime
                            Else
                                mAction.StartTime = Splits(mAction.BreakMinutes).Span.StartTime
                            End If
                        End If
                        MicroResizeSplit(e.X)
                    ElseIf mAction.State = ActionState.ButtonState.MicroResizeSplit Then
                        MicroResizeSplit(e.X)
                    Else
                        ResizeSplit(e.X)
                    End If
                End If
            ' Any other action state leaves the cursor and tooltip as they are.
            Case Else
                'Do nothing
        End Select

    End Sub

End Class
End Namespace

' Handles mouse movement over the roster strip, updating the cursor, tooltips and any drag in
' progress. When ReadOnlySplit is set, only hover feedback runs: a clock mark under the pointer
' gets a proximity, location or timing message, and a split gets the text from IsInvalid.
' Otherwise the event is first forwarded while a capture is in progress, then dispatched on
' mAction.Kind, which selects idle hover feedback, block sizing, moving, or resizing. The helper
' below may replace a clock mark's department and role with those of its paired entry before
' CheckProximity uses them.
Imports SolriNia.Core

Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
   Inherits System.Windows.Forms.UserControl


   Private Sub RosterStrip_MouseMove(ByVal sender As System.Object, _
                                     ByVal e As System.Windows.Forms.MouseEventArgs)
      Dim s As Integer, n As Integer, sspan As clPeriod, _
         cDept As String, thisRole As String
      Dim sMsgClocks As String, idxClock As Integer, thisClock As ClockMark
      Dim roClockIdx As Integer, roSplit As Integer, roMsg As String, roClock As ClockMark, _
         roDept As String, roRole As String, sTip As String

      ' In read-only mode only the Idle kind is handled, and the Exit Sub stops the editing code
      ' below from running for any action kind.
      If ReadOnlySplit Then
         Select Case mAction.Kind
            Case RosterAction.ActionKind.Idle
               ' A result of -1 means no clock mark lies under the pointer.
               roClockIdx = PointIsOverMobileClockIndex(e.X, e.Y)
               If roClockIdx <> -1 Then
                  roMsg = ""
                  Me.Cursor = GetExternalValue()
                  roClock = mClockMarks(roClockIdx)

                  ' Proximity text is built only when both flags are on; otherwise roMsg stays
                  ' empty and only the location or timing text follows.
                  If _comodFiles.SiteSettings.EnableMobileClockProximityCheck Then
                     If _comodFiles.GarviDex.EnableMobileApp Then
                        ' Prepare tooltip text but do not display yet
                        roDept = mClockMarks(roClockIdx).Department
                        roRole = mClockMarks(roClockIdx).Role
                        ' Department and role are passed ByRef, so the helper may overwrite them
                        ' with those of the neighbouring clock entry before the proximity check.
                        GetDepartmentAndRoleFromPreviousOrNextClockEntry(roDept, roRole, mClockMarks, roClockIdx)
                        roMsg = CheckProximity(mClockMarks(roClockIdx), roDept, roRole)
                     End If
                  End If

                  ' Exactly one of three branches adds text. A manual mobile clock shows its
                  ' location, a difference of more than 5 minutes either way shows the size and
                  ' direction, and anything else gets the in-range text. Resource 4824 is inserted
                  ' as a separator only when proximity text is already present. For example,
                  ' MobileTimeDiffMins = -8 gives Abs 8 > 5, so 8 is shown with the resource
                  ' 303576 text, because the value is not positive.
                  If roClock.IsMobileManual Then
                     If roMsg <> "" Then
                        roMsg &= CStr(GetResourceString(4824))
                     End If
                     roMsg = roMsg & "Mobile Clocking Location: " & roClock.MobileManualLocation
                  ElseIf Math.Abs(roClock.MobileTimeDiffMins) > 5 Then
                     ' Setup message if mobile clock is more than alotted number of mintues from the split shift end or start
                     If roMsg <> "" Then
                        roMsg &= CStr(GetResourceString(4824))
                     End If
                     roMsg = roMsg & CStr(GetResourceString(303472)) & CStr(Math.Abs(roClock.MobileTimeDiffMins)) & _
                        CStr(GetResourceString(303554)) & _
                        CStr(If(roClock.MobileTimeDiffMins > 0, GetResourceString(303594), GetResourceString(303576))) & _
                        CStr(GetResourceString(303608))
                  Else
                     If roMsg <> "" Then
                        roMsg &= CStr(GetResourceString(4824))
                     End If
                     roMsg &= CStr(GetResourceString(303706))
                  End If

                  ' The tooltip is replaced when it is empty or differs from the new text, so
                  ' moving between clock marks updates it without resetting identical text on
                  ' every move event.
                  sTip = tipMain.GetToolTip(Me)
                  If String.IsNullOrEmpty(sTip) OrElse sTip <> roMsg Then
                     tipMain.SetToolTip(Me, roMsg)
                  End If
                  roClock = Nothing
               Else
                  ' Away from clock marks the cursor returns to default, and the split tooltip is
                  ' only attached if no tooltip is already present.
                  Me.Cursor = Cursors.Default
                  roSplit = SplitContaining(e.X)
                  If roSplit <> -1 Then
                     If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                        tipMain.SetToolTip(Me, IsInvalid(roSplit))
                     End If
                  Else
                     ' Remove any attached tooltips
                     tipMain.RemoveAll()
                  End If
               End If
         End Select
         Exit Sub
      End If

      ' Listeners receive the event during a capture, but local handling still continues
      ' afterwards.
      If AppSettings.ControlHelpers.CaptureInProgress Then
         RaiseEvent Refer_MouseMove(sender, e)
      End If

      Select Case mAction.Kind

         Case RosterAction.ActionKind.Idle
            ' Over a split edge, a locked split gets the lock tooltip and the default cursor, and
            ' an unlocked one gets the horizontal resize cursor.
            If PointIsOverSplitHandle(e.X) Then
               ' Check Lock status of specified Split
               If IsLocked(ShiftRef.Splits.Item(mAction.StartIndex)) Then
                  If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                     tipMain.SetToolTip(Me, CStr(GetResourceString(303754)))
                  End If
                  Me.Cursor = Cursors.Default
               Else
                  Me.Cursor = Cursors.SizeWE
                  ' Tooltips are cleared here so that the clock tooltip built below, which is set
                  ' only when none is attached, can appear.
                  If PointIsOverMobileClockIndex(e.X, e.Y) <> -1 Then
                     tipMain.RemoveAll()
                  End If
               End If
            Else
               s = SplitContaining(e.X)
               ' s, ShiftRef and the split count are checked before Splits is indexed.
               If s <> -1 AndAlso ShiftRef IsNot Nothing AndAlso ShiftRef.Splits.Count > 0 AndAlso IsLocked(ShiftRef.Splits.Item(s)) Then
                  If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                     tipMain.SetToolTip(Me, CStr(GetResourceString(303754)))
                  End If
                  Me.Cursor = Cursors.Default
               Else
                  Me.Cursor = Cursors.Default
               End If
            End If

            ' Display or clear the Mobile Clock Tooltip
            idxClock = PointIsOverMobileClockIndex(e.X, e.Y)
            ' This builds the same message as the read-only path, but here it is set only when no
            ' tooltip is attached, so earlier text stays until RemoveAll clears it.
            If idxClock <> -1 Then
               sMsgClocks = ""
               thisClock = mClockMarks(idxClock)

               If _comodFiles.SiteSettings.EnableMobileClockProximityCheck Then
                  If _comodFiles.GarviDex.EnableMobileApp Then
                     ' Prepare tooltip text but do not display yet
                     cDept = mClockMarks(idxClock).Department
                     thisRole = mClockMarks(idxClock).Role
                     GetDepartmentAndRoleFromPreviousOrNextClockEntry(cDept, thisRole, mClockMarks, idxClock)
                     sMsgClocks = CheckProximity(mClockMarks(idxClock), cDept, thisRole)
                  End If
               End If

               If thisClock.IsMobileManual Then
                  If sMsgClocks <> "" Then
                     sMsgClocks &= CStr(GetResourceString(4824))
                  End If
                  sMsgClocks = sMsgClocks & "Mobile Clocking Location: " & thisClock.MobileManualLocation
               ElseIf Math.Abs(thisClock.MobileTimeDiffMins) > 5 Then
                  ' Setup message if mobile clock is more than alotted number of mintues from the split shift end or start
                  If sMsgClocks <> "" Then
                     sMsgClocks &= CStr(GetResourceString(4824))
                  End If
                  sMsgClocks = sMsgClocks & CStr(GetResourceString(303472)) & CStr(Math.Abs(thisClock.MobileTimeDiffMins)) & _
                     CStr(GetResourceString(303554)) & _
                     CStr(If(thisClock.MobileTimeDiffMins > 0, GetResourceString(303594), GetResourceString(303576))) & _
                     CStr(GetResourceString(303608))
               Else
                  If sMsgClocks <> "" Then
                     sMsgClocks &= CStr(GetResourceString(4824))
                  End If
                  sMsgClocks &= CStr(GetResourceString(303706))
               End If

               If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                  tipMain.SetToolTip(Me, sMsgClocks)
               End If
               thisClock = Nothing
            Else
               ' When the pointer is over neither a clock mark nor a split, all tooltips are
               ' removed.
               n = SplitContaining(e.X)
               If n <> -1 Then
                  If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                     tipMain.SetToolTip(Me, IsInvalid(n))
                  End If
               Else
                  ' Remove any attached tooltips
                  tipMain.RemoveAll()
               End If
            End If

         Case RosterAction.ActionKind.SizeBlock
            ' Block sizing works from whichever block lies under the pointer.
            Call SizeSplit(BlockContaining(e.X))

         Case RosterAction.ActionKind.Move
            ' Shift is read on every move event, so holding or releasing it mid-drag switches
            ' between moving the whole shift and moving only the split.
            If My.Computer.Keyboard.ShiftKeyDown Then
               Call MoveShift(e.X)
            Else
               Call MoveSplit(e.X)
            End If

         Case RosterAction.ActionKind.Resize, RosterAction.ActionKind.MicroResize 'moving a split to change start or end time (resize)
            ' A locked split is never resized; it only receives the lock tooltip.
            If IsLocked(ShiftRef.Splits.Item(mAction.StartIndex)) Then
               If String.IsNullOrEmpty(tipMain.GetToolTip(Me)) Then
                  tipMain.SetToolTip(Me, CStr(GetResourceString(303754)))
               End If
            Else
               ' Remove any attached tooltips
               tipMain.RemoveAll()
               ' The first Ctrl-held move switches to MicroResize. Offset records the X where the
               ' switch happened, and Time is seeded from the span's start when Mode is 0,
               ' otherwise from its end.
               If My.Computer.Keyboard.CtrlKeyDown Then
                  If mAction.Kind = RosterAction.ActionKind.Resize Then
                     mAction.Kind = RosterAction.ActionKind.MicroResize
                     mAction.Offset = e.X
                     sspan = GetSpan(mAction.StartIndex, mInit.ShiftDate)
                     If mAction.Mode = 0 Then
                        mAction.Time = sspan.StartTime
                     Else
                        mAction.Time = sspan.EndTime
                     End If
                  End If
                  Call MicroResizeSplit(e.X)
               ElseIf mAction.Kind = RosterAction.ActionKind.MicroResize Then
                  Call MicroResizeSplit(e.X)
               Else
                  ' Without Ctrl, and when not already in micro mode, a plain resize follows the
                  ' pointer.
                  Call ResizeSplit(e.X)
               End If
            End If
      End Select

   End Sub

   ''' <summary>
   ''' Adjusts the department and role used for the proximity check from an adjacent clock entry. A
   ''' ProximityType of 0 leaves both unchanged. If clock-out prompting is enabled, a clock-in takes
   ''' the values of the following entry, provided that entry is a clock-out. Otherwise a clock-out
   ''' takes the values of the preceding entry, provided that entry is a clock-in. For example, with
   ''' marks [in, out] and prompting at clock-out, index 0 takes the department and role of index 1.
   ''' </summary>
   Private Sub GetDepartmentAndRoleFromPreviousOrNextClockEntry(ByRef Department As String, ByRef Role As String, _
                                                                ByVal ClockMarks() As ClockMark, ByVal ClockIndex As Integer)

      If _comodFiles.SiteSettings.ProximityType <> 0 Then
         If _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept Then
            If ClockMarks(ClockIndex).IsClockIn Then
               ' Comparing against Count - 1 keeps ClockIndex + 1 in range, so the last entry
               ' keeps its own values.
               If ClockIndex < (mClockMarks.Count - 1) AndAlso Not mClockMarks(ClockIndex + 1).IsClockIn Then
                  Department = mClockMarks(ClockIndex + 1).Department
                  Role = mClockMarks(ClockIndex + 1).Role
               End If
            End If
         Else
            ' Set Role and Department of previous clock entry
            If Not mClockMarks(ClockIndex).IsClockIn Then
               ' The ClockIndex > 0 test stops the first entry from reading before the start of
               ' the array.
               If ClockIndex > 0 AndAlso mClockMarks(ClockIndex - 1).IsClockIn Then
                  Department = mClockMarks(ClockIndex - 1).Department
                  Role = mClockMarks(ClockIndex - 1).Role
               End If
            End If
         End If
      End If

   End Sub

End Class
End Namespace

' Edits and exports the splits of one shift shown in a user control, and resizes a split by
' dragging one of its edges. CopyToClipboard builds delimited text from the splits the logged-in
' user may see. MicroResizeSplit turns mouse movement into a new period and clamps it to the block
' bounds and a minimum length. It then passes the period to MaxSpanSize, which keeps it clear of
' other splits, the linked split and the neighbouring days, and writes the result back to
' ShiftRef.Splits. Both resize methods read the drag state in mAction and the settings in mInit,
' which must be set before the drag.
Imports SolriNia
Imports SolriNia.Core
Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

#Region "Variables"

#End Region

#Region "Events"

#End Region

#Region "Functionality"
    ''' <summary>
    ''' One handler serves two menu items, told apart by their caption. The item whose text equals
    ''' msActionText is passed to the owner. Any other item deletes the split at mAction.StartIndex.
    ''' Either way a backup event follows.
    ''' </summary>
    Private Sub tsmiClear_Click(sender As System.Object, e As System.EventArgs)
        If CType(sender, ToolStripMenuItem).Text = msActionText Then
            RaiseEvent ActionClicked(Me)
        Else
            ShiftRef.Splits.RemoveAt(mAction.StartIndex)
            ' End types depend on which split is last, so they are recomputed after the removal
            ' and before the redraw.
            SetShiftEndType()
            Refresh()
            RaiseEvent SelectionChanged(Me)
        End If
        RaiseEvent BackupRosterStrip(Me, Nothing)
    End Sub

    Private Sub RosterStrip_ParentChanged(sender As Object, e As System.EventArgs)
        Try
            ' A null parent, or any other failure, is swallowed, so the control keeps its current
            ' colour.
            Me.BackColor = CType(Me.Parent, Control).BackColor
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tsmiCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CopyToClipboard()
    End Sub

    ''' <summary>
    ''' Builds one line of fields per split: start minute, end minute, department, role group and
    ''' end type, all joined by the same resource separator. Nothing reaches the clipboard when no
    ''' split qualifies.
    ''' </summary>
    Private Sub CopyToClipboard()
        Dim sClipboardText As String = ""
        If ShiftRef Is Nothing Then
            Exit Sub
        End If

        Dim sDeptName As String
        Dim sTempSpan As clPeriod
        For iSpanIdx As Integer = 0 To ShiftRef.Splits.Count - 1
            sDeptName = GetDeptName(Me.DeptIndex(iSpanIdx))
            ' A split is exported only if department restriction is off, the user is a system
            ' engineer, the user's department list is empty, or that list contains the split's
            ' department.
            If Not _comodFiles.Access.RestrictDepartments _
            OrElse IsSystemEngineerUser(_comodFiles.Access) _
            OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 _
            OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(sDeptName) Then
                If IsLocked(ShiftRef.Splits(iSpanIdx)) = False Then
                    sTempSpan = GetSpan(iSpanIdx, mInit.ShiftDate)

                    ' The separator goes before every split except the first, so splits are joined
                    ' with no leading delimiter.
                    If sClipboardText <> "" Then
                        sClipboardText &= StringTable.StringTable.GetMessageText(33444)
                    End If
                    sClipboardText &= GetMinutesSinceMidnight(sTempSpan.StartTime).ToString()
                    sClipboardText = sClipboardText & CStr(GetResourceString(33444)) & GetMinutesSinceMidnight(sTempSpan.EndTime).ToString()
                    sClipboardText &= CStr(GetResourceString(33444))
                    ' An index of -1 means no department or role, which leaves an empty field but
                    ' keeps the separators in place.
                    If Me.DeptIndex(iSpanIdx) <> -1 Then
                        sClipboardText &= msDeptList(Me.DeptIndex(iSpanIdx))
                    End If
                    sClipboardText &= StringTable.StringTable.GetMessageText(33444)

                    'Get the role group that this cell belongs to
                    If Me(iSpanIdx) <> -1 Then
                        sClipboardText &= msRoleList(Me(iSpanIdx)).Name
                    End If
                    sClipboardText &= CStr(GetResourceString(33444))
                    sClipboardText &= CStr(ShiftRef.Splits(iSpanIdx).EndShiftType)
                End If
            End If
        Next

        If sClipboardText = "" Then
            Exit Sub
        End If
        ' A clipboard failure, for example when another process holds the clipboard, shows a
        ' message instead of throwing.
        Try
            My.Computer.Clipboard.SetText(sClipboardText)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(303974)), MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub
#End Region

#Region "Span Modifying Functions"
    ''' <summary>
    ''' Returns NewSpan shrunk so that it neither crosses nor touches its neighbours. mInit.RowIndex
    ''' is the gap kept between splits. mInit.EndX is the length a linked split must keep.
    ''' </summary>
    Private Function MaxSpanSize(ByVal NewSpan As clPeriod, Optional ByVal ForceCheckBothSides As Boolean = False) As clPeriod
        Dim tStart As clTime
        Dim tEnd As clTime
        Dim iEndMargin As Integer
        Dim iStartMargin As Integer

        Dim spLinked As clPeriod
        Dim spCheck As clPeriod
        Dim tsPrev As SolriNia.Core.Split
        Dim spPrev As clPeriod
        Dim tsNext As SolriNia.Core.Split
        Dim spNext As clPeriod

        tStart = New clTime(NewSpan.StartTime)
        tEnd = New clTime(NewSpan.EndTime)
        iEndMargin = 0
        iStartMargin = 0

        'Leave the linked split at least its minimum length
        If mAction.TargetIndex <> -1 Then
            spLinked = GetSpan(mAction.TargetIndex, mInit.ShiftDate)
            ' With a following link, the end can grow no closer than EndX to the linked split's
            ' end. Otherwise the start is held EndX after the linked split's start.
            If mAction.PreviousMode = LinkDirection.Following Then
                iEndMargin = mInit.EndX
                If tEnd > spLinked.EndTime - iEndMargin Then
                    tEnd = spLinked.EndTime - iEndMargin
                End If
            Else
                iStartMargin = mInit.EndX
                If tStart < spLinked.StartTime + iStartMargin Then
                    tStart = spLinked.StartTime + iStartMargin
                End If
            End If
        End If

        'Stop at the other splits of the day
        For iSpanIdx As Integer = 0 To ShiftRef.Splits.Count - 1
            If iSpanIdx <> mAction.StartIndex AndAlso iSpanIdx <> mAction.TargetIndex Then
                spCheck = GetSpan(iSpanIdx, mInit.ShiftDate)
                ' A left-edge drag can only collide with splits that end before the span. A
                ' right-edge drag can only collide with splits that start after it.
                If mAction.Mode = DragMode.LeftEdge Then
                    If spCheck.EndTime < tEnd Then
                        If tStart < spCheck.EndTime + mInit.RowIndex + iStartMargin Then
                            tStart = spCheck.EndTime + mInit.RowIndex + iStartMargin
                        End If
                    End If
                Else
                    If spCheck.StartTime > tStart Then
                        If tEnd > spCheck.StartTime - mInit.RowIndex - iEndMargin Then
                            tEnd = spCheck.StartTime - mInit.RowIndex - iEndMargin
                        End If
                    End If
                End If
            End If
        Next

        'Stop at the last split of the previous day
        If mFixedPrevDay.Splits.Count > 0 AndAlso (ForceCheckBothSides OrElse mAction.Mode = DragMode.LeftEdge) Then
            tsPrev = mFixedPrevDay.Splits(mFixedPrevDay.Splits.Count - 1)
            spPrev = New clPeriod(mInit.ShiftDate, tsPrev.StartTime, tsPrev.EndTime)
            If NewSpan.StartTime <= spPrev.EndTime Then
                If tStart < spPrev.EndTime + mInit.RowIndex + iStartMargin Then
                    tStart = spPrev.EndTime + mInit.RowIndex + iStartMargin
                End If
            End If
            tsPrev = Nothing
        End If

        'Stop at the first split of the next day
        If mFixedNextDay.Splits.Count > 0 AndAlso (ForceCheckBothSides OrElse mAction.Mode = DragMode.RightEdge) Then
            tsNext = mFixedNextDay.Splits(0)
            spNext = New clPeriod(mInit.ShiftDate, tsNext.StartTime, tsNext.EndTime)
            If NewSpan.EndTime >= spNext.StartTime Then
                If tEnd > spNext.StartTime - mInit.RowIndex - iEndMargin Then
                    tEnd = spNext.StartTime - mInit.RowIndex - iEndMargin
                End If
            End If
            tsNext = Nothing
        End If

        Return New clPeriod(tStart, tEnd)
    End Function

    Private Sub MicroResizeSplit(ByVal X As Integer)
        Dim iPixelsMoved As Integer

        Dim TimeSpan As clPeriod 'this is the actions selected period
        Dim NewTime As clPeriod

        TimeSpan = Me.GetSpan(mAction.StartIndex, mInit.ShiftDate)
        NewTime = New clPeriod(TimeSpan)
        ' Movement is measured from the pixel where the drag began, and every 15 pixels move the
        ' edge one unit. Fix truncates toward zero. With Offset 300 and X 271, 29 pixels give 1
        ' unit, so a left edge moves one unit earlier. Dragging right makes the value negative,
        ' which moves the edge later.
        iPixelsMoved = mAction.Offset - X

        If mAction.Mode = DragMode.LeftEdge Then
            NewTime.StartTime = mAction.Time - CInt(Fix(iPixelsMoved / 15))
            If NewTime.StartTime < mBlocks.StartTime Then
                NewTime.StartTime = mBlocks.StartTime
            ElseIf GetPeriodMinutes(NewTime) < mInit.EndX Then
                NewTime.StartTime = NewTime.EndTime - mInit.EndX
            End If
        Else
            NewTime.EndTime = mAction.Time - CInt(Fix(iPixelsMoved / 15))
            If NewTime.EndTime > mBlocks.EndTime Then
                NewTime.EndTime = mBlocks.EndTime
            ElseIf GetPeriodMinutes(NewTime) < mInit.EndX Then
                NewTime.EndTime = NewTime.StartTime + mInit.EndX
            End If
        End If

        NewTime = MaxSpanSize(NewTime, False)

        ' The splits are written and events raised only when the clamped period differs from the
        ' current one, so small movements cost no redraw.
        If NewTime <> TimeSpan Then
            ShiftRef.Splits(mAction.StartIndex).StartTime = NewTime.StartTime.ToDate(mInit.ShiftDate, False)
            ShiftRef.Splits(mAction.StartIndex).EndTime = NewTime.EndTime.ToDate(mInit.ShiftDate, False)
            ' The linked split shares the moved boundary: a following link takes the new end as
            ' its start, and a preceding link takes the new start as its end.
            If mAction.TargetIndex <> -1 Then
                If mAction.PreviousMode = LinkDirection.Following Then
                    ShiftRef.Splits(mAction.TargetIndex).StartTime = NewTime.EndTime.ToDate(mInit.ShiftDate, False)
                Else
                    ShiftRef.Splits(mAction.TargetIndex).EndTime = NewTime.StartTime.ToDate(mInit.ShiftDate, False)
                End If
            End If
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
        End If
    End Sub
#End Region

End Class
End Namespace

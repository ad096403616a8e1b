Imports SolriNia.Core

Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

#Region "Roster Strip Events"
#End Region

#Region "Private Methods"

    Private Sub CreateSplit(ByVal BlockClicked As Integer)

        Dim NewSplitStartTime As clTime
        Dim NewSplitEndTime As clTime

        Dim NewSplit As SolriNia.Core.Split
        Dim iNewSplitIndex As Integer

        Dim OldShiftsSpan As clPeriod
        Dim StartClashSpan As clPeriod
        Dim EndClashSpan As clPeriod

        Dim prevSplit As SolriNia.Core.Split
        Dim fprevSpan As clPeriod
        Dim nextSplit As SolriNia.Core.Split
        Dim fnextSpan As clPeriod

        Dim i As Integer

        'Splits cannot be created on a read only strip
        If ReadOnlySplit Then Exit Sub

        'New split covers the block clicked
        NewSplitStartTime = New clTime(mBlocks(BlockClicked).Span.StartTime)
        NewSplitEndTime = New clTime(mBlocks(BlockClicked).Span.StartTime + mInit.StartX)

        'If clicking at end of day, keep the new split inside the day
        If (NewSplitEndTime > mBlocks.EndTime) Then
            NewSplitEndTime = mBlocks.EndTime
            ' Moving the start back keeps the new split one full interval long when the clicked
            ' block runs past the end of the day.
            NewSplitStartTime = mBlocks.EndTime - mInit.StartX
        End If

        'Do not create a split too close to an existing split
        If (Not ShiftRef Is Nothing) Then
            For i = 0 To ShiftRef.Splits.Count - 1
                OldShiftsSpan = New clPeriod(mInit.ShiftDate, ShiftRef.Splits(i).StartTime, ShiftRef.Splits(i).EndTime)

                ' The two ranges are offset by one minute so a new split may start exactly
                ' MinSplitGap after an existing split ends, or end exactly MinSplitGap before one
                ' starts, but no closer.
                StartClashSpan = New clPeriod(OldShiftsSpan.StartTime - mInit.RowIndex, OldShiftsSpan.EndTime + mInit.RowIndex - 1)
                EndClashSpan = New clPeriod(OldShiftsSpan.StartTime - mInit.RowIndex + 1, OldShiftsSpan.EndTime + mInit.RowIndex)

                If StartClashSpan.Contains(NewSplitStartTime, True) Then Exit Sub
                If EndClashSpan.Contains(NewSplitEndTime, True) Then Exit Sub
            Next
        End If

        'New split must begin after the gap following the prior day's last split
        If (mFixedPrevDay.Splits.Count > 0) Then
            prevSplit = mFixedPrevDay.Splits(mFixedPrevDay.Splits.Count - 1)
            fprevSpan = New clPeriod(mInit.ShiftDate, prevSplit.StartTime, prevSplit.EndTime)

            If (NewSplitStartTime < fprevSpan.EndTime + mInit.RowIndex) Then
                NewSplitStartTime = fprevSpan.EndTime + mInit.RowIndex
            End If
            prevSplit = Nothing
        End If

        'New split must end before the gap preceding the next day's first split
        If (mFixedNextDay.Splits.Count > 0) Then
            nextSplit = mFixedNextDay.Splits(0)
            fnextSpan = New clPeriod(mInit.ShiftDate, nextSplit.StartTime, nextSplit.EndTime)

            If (NewSplitEndTime > fnextSpan.StartTime - mInit.RowIndex) Then
                NewSplitEndTime = fnextSpan.StartTime - mInit.RowIndex
            End If
            nextSplit = Nothing
        End If

        'Nothing to create if no time, or too little, is left
        If (NewSplitEndTime <= NewSplitStartTime) OrElse NewSplitEndTime - NewSplitStartTime < Math.Min(mInit.EndX, mInit.StartX) Then Exit Sub

        'Create New Split
        NewSplit = New SolriNia.Core.Split
        NewSplit.StartTime = NewSplitStartTime.ToDate(mInit.ShiftDate, False)
        NewSplit.EndTime = NewSplitEndTime.ToDate(mInit.ShiftDate, False)

        ' The action is set up as sizing from the clicked block, so later mouse moves stretch the
        ' new split through SizeSplit.
        mAction.Kind = RosterAction.ActionKind.NewSplit
        mAction.Offset = BlockClicked
        mAction.Mode = DragMode.Sizing

        'Ask for a shift to hold the split if there is none
        If (ShiftRef Is Nothing) Then
            ' A handler must set ShiftRef here, since the split is added to it next.
            RaiseEvent GetNewShiftRef(Me, ShiftRef)
        End If

        'Insert new split in Shift Ref, at end of list
        Me.ShiftRef.Splits.Add(NewSplit)
        iNewSplitIndex = Me.ShiftRef.Splits.Count - 1

        'Set Role of new split, default role if not blank
        Me(iNewSplitIndex) = Me.GetRoleIndexForForcedRole()
        If (msDefaultRole <> "") Then
            Me(iNewSplitIndex) = Me.GetRoleIndex(msDefaultRole)
        End If

        'Set Dept of new split
        If (msDeptForNewSplits <> "") Then
            Me.DeptIndex(iNewSplitIndex) = Me.GetDeptIndex(msDeptForNewSplits)
        ElseIf (msDefaultDepartment <> "") Then
            Me.DeptIndex(iNewSplitIndex) = Me.GetDeptIndex(msDefaultDepartment)
        ElseIf (msSoleDepartment <> "") Then
            Me.DeptIndex(iNewSplitIndex) = Me.GetDeptIndex(msSoleDepartment)
        Else
            Me.DeptIndex(iNewSplitIndex) = Me.GetFirstVisibleDeptIndex()
        End If

        SortSplits()

        'Find the new split after sorting
        For i = 0 To Me.ShiftRef.Splits.Count - 1
            ' Sorting can change the new split's index, so it is found again by its start time.
            If (GetSpan(i, mInit.ShiftDate).StartTime = NewSplitStartTime) Then
                mAction.StartIndex = i
                Exit For
            End If
        Next

        SetShiftEndType()

        Me.Refresh()

        RaiseEvent SelectionChanged(Me)

    End Sub

    Private Sub SizeSplit(ByVal CurrentBlock As Integer)

        'Size Split changes the End Time of the split defined in the mAction Structure
        'based upon the block currently under the mouse

        Dim tmpSplitTimes As clPeriod

        ' Dragging left of the block where sizing began is ignored, so a split can only grow or
        ' shrink from its start.
        If (CurrentBlock < mAction.Offset) Then
            Exit Sub
        End If

        ' The span runs from the start of the origin block to the end of the current block. With
        ' 15 minute blocks at 09:00 and 10:00 this gives 09:00 to 10:15.
        tmpSplitTimes = New clPeriod(mBlocks.Items(mAction.Offset).Span)
        tmpSplitTimes.EndTime = mBlocks.Items(CurrentBlock).Span.EndTime

        'Evaluate Span Constraints
        tmpSplitTimes = MaxSpanSize(tmpSplitTimes, False)

        If (tmpSplitTimes <> GetSpan(mAction.StartIndex, mInit.ShiftDate)) Then

            ' Sizes shorter than one interval are not applied.
            If (tmpSplitTimes.Minutes >= mInit.StartX) Then
                Me.ShiftRef.Splits.Item(mAction.StartIndex).StartTime = tmpSplitTimes.StartTime.ToDate(mInit.ShiftDate, False)
                Me.ShiftRef.Splits.Item(mAction.StartIndex).EndTime = tmpSplitTimes.EndTime.ToDate(mInit.ShiftDate, False)

                Me.Refresh()

                RaiseEvent SelectionChanged(Me)
            End If

        End If

    End Sub

    Private Sub MoveShift(ByVal X As Integer)

        Dim BlocksMove As Integer, BlocksMoveAbsolute As Integer
        Dim OldShiftTimes As clPeriod, ShiftTimes As clPeriod
        Dim ShiftMoved As Boolean
        Dim i As Integer

        'Calculate how far shifts must move
        BlocksMove = CInt(Fix((X - mAction.Offset) / mBlocks.IntervalWidth))

        Select Case (BlocksMove)

            Case Is = 0 'Nothing to do, exit!
                Exit Sub

            ' Moving right tests the last split and moving left tests the first, because
            ' MaxBlocksMove checks only the split at mAction.StartIndex against the day edges.
            Case Is > 0 'Move to the right
                mAction.StartIndex = Me.SplitCount - 1

            Case Is < 0 'Move To the left
                mAction.StartIndex = 0

        End Select

        'Initiate move test
        BlocksMoveAbsolute = MaxBlocksMove(BlocksMove)

        ' Origin advances only by the blocks actually allowed, so the rest of the drag still
        ' counts on the next mouse move.
        mAction.Offset += mBlocks.IntervalWidth * BlocksMoveAbsolute
        ShiftMoved = False

        Dim LastIntervalIndex As Integer
        LastIntervalIndex = Me.SplitCount - 1
        For i = 0 To LastIntervalIndex

            'Do not move splits that are locked
            If (Not IsLocked(Me.ShiftRef.Splits(i))) Then

                OldShiftTimes = GetSpan(i, mInit.ShiftDate)
                ' Adding minutes moves both the start and the end of the period.
                ShiftTimes = OldShiftTimes + (BlocksMoveAbsolute * mInit.StartX)

                If (ShiftTimes <> OldShiftTimes) Then
                    Me.ShiftRef.Splits(i).StartTime = ShiftTimes.StartTime.ToDate(mInit.ShiftDate, False)
                    Me.ShiftRef.Splits(i).EndTime = ShiftTimes.EndTime.ToDate(mInit.ShiftDate, False)
                    ShiftMoved = True
                End If

            End If

        Next

        If ShiftMoved Then
            Me.Refresh()

            RaiseEvent SelectionChanged(Me)
        End If

    End Sub

    Private Sub MoveSplit(ByVal X As Integer)

        Dim BlocksMove As Integer, BlocksMoveAbsolute As Integer
        Dim oldSplitTimes As clPeriod, splitTimes As clPeriod

        'Calculate how far split must move
        BlocksMove = CInt(Fix((X - mAction.Offset) / mBlocks.IntervalWidth))

        If (BlocksMove = 0) Then Exit Sub

        'Initiate move test
        BlocksMoveAbsolute = MaxBlocksMove(BlocksMove)

        oldSplitTimes = GetSpan(mAction.StartIndex, mInit.ShiftDate)
        splitTimes = oldSplitTimes + (BlocksMoveAbsolute * mInit.StartX)

        ' Origin moves even when the split is locked.
        mAction.Offset += mBlocks.IntervalWidth * BlocksMoveAbsolute

        'Locked splits are not moved
        If (Not IsLocked(Me.ShiftRef.Splits(mAction.StartIndex))) Then

            If (splitTimes <> oldSplitTimes) Then
                Me.ShiftRef.Splits.Item(mAction.StartIndex).StartTime = splitTimes.StartTime.ToDate(mInit.ShiftDate, False)
                Me.ShiftRef.Splits.Item(mAction.StartIndex).EndTime = splitTimes.EndTime.ToDate(mInit.ShiftDate, False)

                Me.Refresh()

                RaiseEvent SelectionChanged(Me)
            End If

        End If

        ' Runs after every move attempt, even when nothing changed.
        SetShiftEndType()

    End Sub

    Private Sub SetShiftEndType()

        'Set the shift end type of the first and last splits from the first split with a special end type

        Dim blnEndTypeFound As Boolean
        Dim EndType As modEnums.enmSplitEnds
        Dim iLastSplitIndex As Integer
        Dim iThisSplit As Integer
        Dim iTargetSplit As Integer

        ' With zero or one split there are no first and last splits to pair.
        If (Me.ShiftRef.Splits.Count <= 1) Then Exit Sub

        blnEndTypeFound = False
        EndType = modEnums.enmSplitEnds.NORMAL

        iLastSplitIndex = Me.ShiftRef.Splits.Count - 1

        For iThisSplit = 0 To iLastSplitIndex
            If (Me.ShiftRef.Splits(iThisSplit).EndShiftType = SolriNia.Core.ShiftEndType.FROM_OPEN_UNTIL_CLOSE) OrElse _
               (Me.ShiftRef.Splits(iThisSplit).EndShiftType = SolriNia.Core.ShiftEndType.FROM_OPEN_UNTIL_REQUIRED) OrElse _
               (Me.ShiftRef.Splits(iThisSplit).EndShiftType = SolriNia.Core.ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE) OrElse _
               (Me.ShiftRef.Splits(iThisSplit).EndShiftType = SolriNia.Core.ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED) Then
                blnEndTypeFound = True
                ' This cast and the casts back below rely on both enums using the same underlying
                ' values.
                EndType = CType(Me.ShiftRef.Splits(iThisSplit).EndShiftType, modEnums.enmSplitEnds)
                Exit For
            End If
        Next iThisSplit

        If (Not blnEndTypeFound) Then Exit Sub

        Me.ShiftRef.Splits(0).EndShiftType = CType(EndType, SolriNia.Core.ShiftEndType)

        iTargetSplit = 0
        ' For the UNTIL_CLOSE types the last split gets the end type. For the others it goes to
        ' the split from GetNextValidSplitIndex.
        If (EndType = modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE) OrElse (EndType = modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE) Then
            iTargetSplit = Me.ShiftRef.Splits.Count - 1
        Else
            iTargetSplit = GetNextValidSplitIndex()
        End If

        ' A target of 0 or less leaves the first split as the only one carrying the end type.
        If (iTargetSplit > 0) Then
            Me.ShiftRef.Splits(iTargetSplit).EndShiftType = CType(EndType, SolriNia.Core.ShiftEndType)
        End If
    End Sub

    Private Function MaxBlocksMove(ByVal TryMove As Integer) As Integer

        'Calculates how far the split may move, returning the maximum blocks move
        Dim BlocksMove As Integer, ShiftTimes As clPeriod

        BlocksMove = TryMove
        'Set shift times based on split indicated in the action
        ShiftTimes = GetSpan(mAction.StartIndex, mInit.ShiftDate)

        ' A zero move is treated as moving right.
        If (TryMove >= 0) Then 'Moving Right
            BlocksMove = MaxBlocksMoveRight(Math.Abs(TryMove))
        Else                   'Moving Left
            BlocksMove = MaxBlocksMoveLeft(Math.Abs(TryMove))
        End If

        ' Only one limit is applied: a move that would end past the day is cut back, otherwise a
        ' move that would start before the day is cut forward. With an end 4 intervals before
        ' mBlocks.EndTime and BlocksMove 6, BlocksMove becomes 4.
        If ((ShiftTimes.EndTime + (BlocksMove * mInit.StartX)) > mBlocks.EndTime) Then

            'Time move not allowed if finishing later than allowed
            Do
                BlocksMove -= 1
            Loop While ((ShiftTimes.EndTime + (BlocksMove * mInit.StartX)) > mBlocks.EndTime)

        Else

            'Time move not allowed if starting earlier than allowed
            Do While ((ShiftTimes.StartTime + (BlocksMove * mInit.StartX)) < mBlocks.StartTime)
                BlocksMove += 1
            Loop

        End If

        Return (BlocksMove)

    End Function

#End Region

End Class

End Namespace

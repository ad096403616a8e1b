Option Explicit On

Imports C1.C1Schedule
Imports C1.Win.C1Schedule
Imports System.Drawing.Drawing2D

Namespace WelroDex
Partial Public Class RosterStrip : Inherits UserControl

#Region "Setup"

    ' Holds the fixed periods of the previous day; new splits may not start inside them.
    ' Holds the fixed periods of the next day; new splits may not end inside them.

#End Region

#Region "Functions"

#Region "Subs"

	Private Sub CreateSplit(ByVal BlockClicked As Integer)
		' ACTION: Create New Split at the block clicked.

		Dim StartTime As clTime
		Dim EndTime As clTime
		Dim FixedSplit As clPeriod
		Dim NextFixedSplit As clPeriod
		Dim StartRange As clPeriod
		Dim EndRange As clPeriod
		Dim NewSplit As SplitInfo

		If ReadOnlySplit Then Exit Sub

		NewSplit = New SplitInfo()

		' Set up new split according to block clicked.
		StartTime = New clTime(mBlocks(BlockClicked).Span.StartTime)
		' A new split starts with the minimum length LastIndex, counted from the clicked block.
		EndTime = New clTime(CType(mBlocks(BlockClicked).Span.StartTime + mInit.LastIndex, clTime))

		' Keep the new split inside the strip.
		If EndTime > mBlocks.EndTime Then
			EndTime = mBlocks.EndTime
			' When clamped to the strip end, the start moves back so the length stays LastIndex.
			StartTime = CType(mBlocks.EndTime - mInit.LastIndex, clTime)
		End If

		' Do nothing if the new split would run into an existing one.
		For Counter As Integer = 0 To Splits.Count - 1
			If Splits(Counter).Span IsNot Nothing Then
				' Each existing split is widened by FirstIndex on both sides, which keeps at least
				' that gap between splits. The start range stops one before the widened end, and
				' the end range starts one after the widened start, so the new split may begin or
				' end exactly at the gap.
				StartRange = New clPeriod(CType(Splits(Counter).Span.StartTime - mInit.FirstIndex, clTime), CType((Splits(Counter).Span.EndTime + mInit.FirstIndex) - 1, clTime))
				EndRange = New clPeriod(CType((Splits(Counter).Span.StartTime - mInit.FirstIndex) + 1, clTime), CType(Splits(Counter).Span.EndTime + mInit.FirstIndex, clTime))

				If StartRange.Contains(StartTime, True) Then Exit Sub
				If EndRange.Contains(EndTime, True) Then Exit Sub
			End If
		Next

		' Keep clear of the fixed periods of the previous day...
		If mFixedPrevDay.Count > 0 Then
			' Only the last previous-day period is checked; the start must lie at least FirstIndex
			' after its end.
			FixedSplit = mFixedPrevDay(mFixedPrevDay.Count - 1)

			If StartTime < FixedSplit.EndTime + mInit.FirstIndex Then
				StartTime = CType(FixedSplit.EndTime + mInit.FirstIndex, clTime)
			End If

			FixedSplit = Nothing
		End If

		' ...and of the next day.
		If mFixedNextDay.Count > 0 Then
			' Only the first next-day period is checked; the end must lie at least FirstIndex
			' before its start.
			NextFixedSplit = mFixedNextDay(0)

			If EndTime > NextFixedSplit.StartTime - mInit.FirstIndex Then
				EndTime = CType(NextFixedSplit.StartTime - mInit.FirstIndex, clTime)
			End If

			NextFixedSplit = Nothing
		End If

		' No room left for a split.
		If EndTime <= StartTime Then Exit Sub

		NewSplit.Span = New clPeriod(StartTime, EndTime)
		If NewSplit.Span.Minutes < Math.Min(mInit.EndMinute, mInit.LastIndex) Then Exit Sub

		' The button-down state with SPLIT_SIZING lets the drag that follows resize the new split.
		mAction.State = ActionState.ButtonState.BUTTON_DOWN
		mAction.Index = BlockClicked
		mAction.Previous = ActionMode.SPLIT_SIZING

		If msDefaultRole = "" Then
			NewSplit.RoleIndex = GetRoleIndexForForcedRole()
		Else
			NewSplit.RoleIndex = GetRoleIndex(msDefaultRole)
		End If

		If msDeptForNewSplits <> "" Then
			NewSplit.DeptIndex = GetDeptIndex(msDeptForNewSplits)
		ElseIf msDefaultDepartment <> "" Then
			NewSplit.DeptIndex = GetDeptIndex(msDefaultDepartment)
			If NewSplit.DeptIndex = -1 Then
				NewSplit.DeptIndex = GetFirstVisibleDeptIndex()
			End If
		ElseIf msSoleDepartment <> "" Then
			NewSplit.DeptIndex = GetDeptIndex(msSoleDepartment)
		Else
			NewSplit.DeptIndex = GetFirstVisibleDeptIndex()
		End If

		Splits.Add(NewSplit)
		' Sorting can change the new split's position, so it is found again by its start time and
		' its index is stored in mAction.BreakMinutes.
		Splits.Sort(New SplitInfoComparer())

		' Select the new split.
		For Counter As Integer = 0 To Splits.Count - 1
			If Splits(Counter).Span.StartTime = StartTime Then
				mAction.BreakMinutes = Counter
				Exit For
			End If
		Next

		SetShiftEndType()

		Me.Refresh()

		RaiseEvent SelectionChanged(Me)

	End Sub

	Private Sub SizeSplit(ByVal CurrentBlock As Integer)
		' ACTION: Increase or Decrease Split size.

		Dim NewSplit As clPeriod

		' Resizing only extends from the anchor block, so dragging left of it is ignored.
		If CurrentBlock < mAction.Index Then Exit Sub

		NewSplit = New clPeriod(mBlocks(mAction.Index).Span)
		NewSplit.EndTime = mBlocks(CurrentBlock).Span.EndTime

		NewSplit = MaxSpanSize(NewSplit, False)

		If NewSplit <> Splits(mAction.BreakMinutes).Span Then
			' Do not shrink below the minimum split length.
			If NewSplit.Minutes >= mInit.LastIndex Then
				Splits(mAction.BreakMinutes).Span = NewSplit

				Me.Refresh()

				RaiseEvent SelectionChanged(Me)
			End If
		End If

	End Sub

	Private Sub MoveShift(ByVal X As Integer)

		' ACTION: Move an entire shift.

		Dim BlocksToMove As Integer
		Dim Changed As Boolean
		Dim BlockOffset As Integer
		Dim LastSplit As Integer
		Dim Counter As Integer
		Dim SpanTest As clPeriod

		' Fix truncates toward zero, so only whole blocks count: with IntervalWidth 10, a drag of
		' -15 pixels moves -1 block and the rest carries over.
		BlocksToMove = CInt(Fix((X - mAction.Index) / mBlocks.IntervalWidth))
		If BlocksToMove = 0 Then Exit Sub

		' The split furthest in the direction of the move limits the move.
		If BlocksToMove >= 0 Then
			mAction.BreakMinutes = SplitCount - 1
		Else
			mAction.BreakMinutes = 0
		End If

		BlockOffset = MaxBlocksMove(BlocksToMove)

		' mAction.Index holds the drag anchor in pixels and advances only by the blocks actually
		' applied, so a clamped move does not lose pointer tracking.
		mAction.Index += mBlocks.IntervalWidth * BlockOffset

		Changed = False
		LastSplit = SplitCount - 1

		For Counter = 0 To LastSplit
			' Locked splits stay in place while the rest of the shift moves.
			If Not Splits(Counter).SplitLocked Then
				' Blocks times StartMinute gives the offset, e.g. 2 blocks of 15 make 30.
				SpanTest = CType(Splits(Counter).Span + (BlockOffset * mInit.StartMinute), clPeriod)

				If SpanTest <> Splits(Counter).Span Then
					Splits(Counter).Span = New clPeriod(SpanTest)
					Changed = True
				End If
			End If
		Next

		If Changed Then
			Me.Refresh()

			RaiseEvent SelectionChanged(Me)
		End If

	End Sub

	Private Sub MoveSplit(ByVal X As Integer)

		' ACTION: Move a single split.

		Dim BlocksToMove As Integer
		Dim SplitToChange As clPeriod
		Dim BlockOffset As Integer

		BlocksToMove = CInt(Fix((X - mAction.Index) / mBlocks.IntervalWidth))

		If BlocksToMove = 0 Then Exit Sub

		BlockOffset = MaxBlocksMove(BlocksToMove)
		SplitToChange = CType(Splits(mAction.BreakMinutes).Span + (BlockOffset * mInit.StartMinute), clPeriod)

		' The anchor advances even when the split is locked.
		mAction.Index += mBlocks.IntervalWidth * BlockOffset

		If Not Splits(mAction.BreakMinutes).SplitLocked Then

			If SplitToChange <> Splits(mAction.BreakMinutes).Span Then
				Splits(mAction.BreakMinutes).Span = New clPeriod(SplitToChange)

				Me.Refresh()

				RaiseEvent SelectionChanged(Me)
			End If

		End If

		SetShiftEndType()

	End Sub

	Private Sub SetShiftEndType()
		' Finds the first split with a special shift end and passes that end type on
		' to the first split and to the split that should carry it.

		Dim Found As Boolean
		Dim LastSplitIndex As Integer
		Dim RunningIndex As Integer
		Dim TargetIndex As Integer
		Dim EndType As modEnums.enmSplitEnds

		If Splits.Count <= 1 Then Exit Sub

		Found = False
		EndType = modEnums.enmSplitEnds.NORMAL
		LastSplitIndex = Splits.Count - 1

		For RunningIndex = 0 To LastSplitIndex
			If Splits(RunningIndex).EndShiftType = modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE _
			   OrElse Splits(RunningIndex).EndShiftType = modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED _
			   OrElse Splits(RunningIndex).EndShiftType = modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE _
			   OrElse Splits(RunningIndex).EndShiftType = modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED Then
				Found = True
				EndType = Splits(RunningIndex).EndShiftType
				Exit For
			End If
		Next

		If Not Found Then Exit Sub

		' The first split always takes the found end type.
		Splits(0).EndShiftType = EndType

		TargetIndex = 0

		' Shift ends running until close belong to the last valid split, the others to the next one.
		If EndType = modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE _
		   OrElse EndType = modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE Then
			TargetIndex = GetLastValidSplitIndex()
		Else
			TargetIndex = GetNextValidSplitIndex()
		End If

		' Only an index above zero is written, since the first split already carries the type.
		If TargetIndex > 0 Then
			Splits(TargetIndex).EndShiftType = EndType
		End If

    End Sub

	Private Function MaxBlocksMove(ByVal TryMove As Integer) As Integer

		' Returns how many blocks the selected split can be moved without leaving the strip.

		Dim BlocksToMove As Integer
		Dim Span As clPeriod

		BlocksToMove = TryMove

		Span = Splits(mAction.BreakMinutes).Span

		If TryMove >= 0 Then
			BlocksToMove = MaxBlocksMoveRight(Math.Abs(TryMove))
		Else
			BlocksToMove = MaxBlocksMoveLeft(Math.Abs(TryMove))
		End If

		' Move one block less (or more) while the split would run off the strip.
		If (Span.EndTime + (BlocksToMove * mInit.StartMinute)) > mBlocks.EndTime Then
			' With the end at 23:30, a strip ending at 24:00 and StartMinute 15, a try of +3 steps
			' back to +2.
			Do
				BlocksToMove -= 1
			Loop While (Span.EndTime + (BlocksToMove * mInit.StartMinute)) > mBlocks.EndTime
		ElseIf (Span.StartTime + (BlocksToMove * mInit.StartMinute)) < mBlocks.StartTime Then
			Do
				BlocksToMove += 1
			Loop While (Span.StartTime + (BlocksToMove * mInit.StartMinute)) < mBlocks.StartTime
		End If

		Return BlocksToMove

	End Function

#End Region

#End Region
End Class
End Namespace

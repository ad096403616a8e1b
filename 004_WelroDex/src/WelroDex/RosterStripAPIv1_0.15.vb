' Works out how the splits of a shift on the strip can be grabbed and dragged by their edges.
' PointIsOverSplitHandle hit-tests an X coordinate against each split's block bounds, records in
' mAction which split and edge is held, and looks for an unlocked split that shares that edge.
' ResizeSplit then reads that state to snap the dragged edge to a block, write the new times back
' to ShiftRef.Splits and carry the shared edge of the adjoining split along. MaxBlocksMoveLeft and
' MaxBlocksMoveRight clamp a requested move against the other splits and the neighbouring days'
' fixed splits; they read mAction.StartIndex, so a hit-test must have set it first.
Imports SolriNia.Core

Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits UserControl

#Region "Private variables"

#End Region

#Region "Events"
#End Region

#Region "Shift objects"

#End Region

#Region "Moving and resizing split functions"


    'These two functions work out how far a break can be moved

    Private Function MaxBlocksMoveLeft(ByVal TryMove As Integer) As Integer
        Dim result As Integer
        Dim movedBlock As clPeriod
        Dim blockOnLeft As clPeriod
        Dim prevDayPeriod As clPeriod
        Dim s As Split
        Dim n As Integer
        Dim m As Integer
        Dim prevDayMove As Integer

        ' The result starts at the requested move and can only shrink. If nothing lies to the
        ' left, the caller gets -TryMove back.
        result = TryMove

        movedBlock = GetSpan(mAction.StartIndex, mInit.ShiftDate)

        'to fit on the left, it must not overlap an earlier split
        For n = 0 To ShiftRef.Splits.Count - 1
            If n <> mAction.StartIndex Then
                blockOnLeft = GetSpan(n, mInit.ShiftDate)

                ' Only splits lying wholly before the moved one count; a split that overlaps it is
                ' ignored.
                If blockOnLeft.EndTime <= movedBlock.StartTime Then
                    ' The gap is turned into a block count. With a gap of 35, StartX 15 and
                    ' RowIndex 5: 35 / 15 truncates to 2, minus 1 gives 1, and 35 Mod 15 = 5 is at
                    ' least 5, so m becomes 2.
                    m = CInt(Math.Truncate((movedBlock.StartTime - blockOnLeft.EndTime) / mInit.StartX) - 1)
                    If (movedBlock.StartTime - blockOnLeft.EndTime) Mod mInit.StartX >= mInit.RowIndex Then
                        m += 1
                    End If

                    If m < result Then
                        ' A split that touches or nearly touches gives a negative m, which is
                        ' clamped to 0. For example, a gap of 0 gives -1 when RowIndex is above 0.
                        ' The limit is therefore never a move in the wrong direction.
                        result = Math.Max(m, 0)
                    End If
                End If
            End If
        Next n

        'continue into previous day
        If mFixedPrevDay.Splits.Count > 0 Then
            ' Only the last split of the previous day is checked. Its period is built on
            ' mInit.ShiftDate, so it is compared as if it fell on the same date as the moved
            ' block.
            s = mFixedPrevDay.Splits(mFixedPrevDay.Splits.Count - 1)

            prevDayPeriod = New clPeriod(mInit.ShiftDate, s.StartTime, s.EndTime)

            If prevDayPeriod.EndTime <= movedBlock.StartTime Then
                prevDayMove = CInt(Math.Truncate((movedBlock.StartTime - prevDayPeriod.EndTime) / mInit.StartX) - 1)
                If (movedBlock.StartTime - prevDayPeriod.EndTime) Mod mInit.StartX >= mInit.RowIndex Then
                    prevDayMove += 1
                End If

                If prevDayMove < result Then
                    result = Math.Max(prevDayMove, 0)
                End If
            End If

            s = Nothing
        End If

        ' The result is negated so the caller gets a leftward offset, while the limit itself is
        ' worked out as a positive count.
        Return -result

    End Function


    ''' <summary>
    ''' Mirrors MaxBlocksMoveLeft, but it measures from the moved block's end to each later split's
    ''' start and returns a positive count.
    ''' </summary>
    Private Function MaxBlocksMoveRight(ByVal TryMove As Integer) As Integer
        Dim result As Integer
        Dim movedBlock As clPeriod
        Dim blockOnRight As clPeriod
        Dim nextDayPeriod As clPeriod
        Dim s As Split
        Dim n As Integer
        Dim m As Integer
        Dim nextDayMove As Integer

        result = TryMove

        movedBlock = GetSpan(mAction.StartIndex, mInit.ShiftDate)

        'to fit on the right, it must not overlap a later split
        For n = 0 To ShiftRef.Splits.Count - 1
            If n <> mAction.StartIndex Then
                blockOnRight = GetSpan(n, mInit.ShiftDate)

                If blockOnRight.StartTime >= movedBlock.EndTime Then
                    m = CInt(Math.Truncate((blockOnRight.StartTime - movedBlock.EndTime) / mInit.StartX) - 1)
                    If (blockOnRight.StartTime - movedBlock.EndTime) Mod mInit.StartX >= mInit.RowIndex Then
                        m += 1
                    End If

                    If m < result Then
                        result = Math.Max(m, 0)
                    End If
                End If
            End If
        Next n

        'continue into next day
        If mFixedNextDay.Splits.Count > 0 Then
            ' Only the first split of the next day can limit a rightward move.
            s = mFixedNextDay.Splits(0)

            nextDayPeriod = New clPeriod(mInit.ShiftDate, s.StartTime, s.EndTime)

            If nextDayPeriod.StartTime >= movedBlock.EndTime Then
                nextDayMove = CInt(Math.Truncate((nextDayPeriod.StartTime - movedBlock.EndTime) / mInit.StartX) - 1)
                If (nextDayPeriod.StartTime - movedBlock.EndTime) Mod mInit.StartX >= mInit.RowIndex Then
                    nextDayMove += 1
                End If

                If nextDayMove < result Then
                    result = Math.Max(nextDayMove, 0)
                End If
            End If

            s = Nothing
        End If

        Return result

    End Function

    Private Function PointIsOverSplitHandle( _
        ByVal X As Integer _
        ) As Boolean

        ' Returns true if the point is over a split handle, and sets
        ' mAction to the split and the edge being moved.

        PointIsOverSplitHandle = False

        ' Cleared on every call so that an adjoining split found by an earlier hit-test is not
        ' carried into ResizeSplit.
        mAction.TargetIndex = -1

        ' With no shift, the result is False and TargetIndex stays -1.
        If ShiftRef Is Nothing Then Exit Function

        Dim n As Integer
        Dim Span As clPeriod
        Dim Block As clBlocks.Boundary
        Dim LeftLimit As Integer
        Dim RightLimit As Integer
        Dim other As Integer
        Dim OtherSplit As clPeriod

        For n = 0 To ShiftRef.Splits.Count - 1

            Span = GetSpan(n, mInit.ShiftDate)

            Block = mBlocks.Bounds(Span)

            ' Handles reach past the block edge unless another split adjoins it
            LeftLimit = Block.Left - 8
            ' Each handle reaches 8 pixels outside the block edge and 8 inside it. With Left at
            ' 100, the start handle covers 92 to 108, or 100 to 108 when another split ends
            ' exactly at this start. The pointer over the neighbour's block then is not claimed
            ' here.
            RightLimit = Block.Right + 8

            For other = 0 To ShiftRef.Splits.Count - 1
                If other <> n Then
                    OtherSplit = GetSpan(other, mInit.ShiftDate)

                    If OtherSplit.EndTime = Span.StartTime Then
                        LeftLimit = Block.Left
                    End If

                    If OtherSplit.StartTime = Span.EndTime Then
                        RightLimit = Block.Right
                    End If
                End If
            Next other

            ' Start handle
            If X >= LeftLimit AndAlso X <= Block.Left + 8 Then
                ' The start handle is tested before the end handle and splits are tested in index
                ' order. On a block 16 pixels wide or less, where both ranges overlap, the start
                ' edge wins.
                mAction.StartIndex = n
                mAction.Mode = DragMode.MoveStart
                mAction.Time = Span.StartTime

                CheckForSplitWithEndAt(Span.StartTime)

                PointIsOverSplitHandle = True
                Exit Function
            End If

            ' End handle
            If X <= RightLimit AndAlso X >= Block.Right - 8 Then
                mAction.StartIndex = n
                mAction.Mode = DragMode.MoveEnd
                mAction.Time = Span.EndTime

                CheckForSplitWithStartAt(Span.EndTime)

                PointIsOverSplitHandle = True
                Exit Function
            End If

        Next n

    End Function


    ''' <summary>
    ''' Records the first unlocked split ending at the given time as the one to drag along. Locked
    ''' splits are skipped, so they never follow a drag, and TargetIndex stays -1 when no split
    ''' matches.
    ''' </summary>
    Private Sub CheckForSplitWithEndAt(EndTime As clTime)
        Dim Split As Integer

        For Split = 0 To ShiftRef.Splits.Count - 1
            If IsLocked(ShiftRef.Splits(Split)) = False Then

                If GetSpan(Split, mInit.ShiftDate).EndTime = EndTime Then
                    mAction.TargetIndex = Split
                    mAction.PreviousMode = DragMode.MoveEnd
                    Exit Sub
                End If
            End If
        Next Split
    End Sub

    ''' <summary>
    ''' Counterpart for a dragged end edge: the first unlocked split starting at that time becomes
    ''' the target.
    ''' </summary>
    Private Sub CheckForSplitWithStartAt(StartTime As clTime)
        Dim Split As Integer

        For Split = 0 To ShiftRef.Splits.Count - 1
            If IsLocked(ShiftRef.Splits(Split)) = False Then

                If GetSpan(Split, mInit.ShiftDate).StartTime = StartTime Then
                    mAction.TargetIndex = Split
                    mAction.PreviousMode = DragMode.MoveStart
                    Exit Sub
                End If
            End If
        Next Split
    End Sub


    Private Sub ResizeSplit(ByVal X As Integer)

        Dim CurrentUnit As clPeriod = GetSpan(mAction.StartIndex, mInit.ShiftDate)
        Dim NewSpan As clPeriod = New clPeriod(CurrentUnit)
        Dim StartBlock As Integer
        Dim EndBlock As Integer

        If mAction.Mode = DragMode.MoveStart Then

            ' A pointer left of the strip pins the start to the strip's start. A pointer right of
            ' it pulls the start back to mInit.EndX before the end.
            If X < 0 Then
                NewSpan.StartTime = mBlocks.StartTime
            ElseIf X > mBlocks.Right Then
                NewSpan.StartTime = NewSpan.EndTime - mInit.EndX
            Else
                ' When BlockContaining finds no block (-1), the start keeps its current time.
                StartBlock = BlockContaining(X)
                If StartBlock > -1 Then
                    NewSpan.StartTime = mBlocks.Items(StartBlock).Span.StartTime
                End If

                ' Too small, put it back
                If NewSpan.Minutes < mInit.EndX Then
                    NewSpan.StartTime = NewSpan.EndTime - mInit.EndX
                End If
            End If

        Else

            If X > mBlocks.Right Then
                NewSpan.EndTime = mBlocks.EndTime
            ElseIf X < 0 Then
                NewSpan.EndTime = NewSpan.StartTime + mInit.EndX
            Else
                ' Same snapping for the end edge: the end takes the end time of the block under
                ' the pointer.
                EndBlock = BlockContaining(X)
                If EndBlock > -1 Then
                    NewSpan.EndTime = mBlocks.Items(EndBlock).Span.EndTime
                End If

                ' Too small, put it back
                If NewSpan.Minutes < mInit.EndX Then
                    NewSpan.EndTime = NewSpan.StartTime + mInit.EndX
                End If
            End If

        End If

        ' Clamped through MaxSpanSize before the comparison, so a clamped span equal to the
        ' current one changes nothing.
        NewSpan = MaxSpanSize(NewSpan, False)

        ' Splits are written back, repainted and the event raised only on a real change, not on
        ' every pointer move within the same block.
        If NewSpan <> CurrentUnit Then
            ShiftRef.Splits(mAction.StartIndex).StartTime = NewSpan.StartTime.ToDate(mInit.ShiftDate, False)
            ShiftRef.Splits(mAction.StartIndex).EndTime = NewSpan.EndTime.ToDate(mInit.ShiftDate, False)

            ' Move the adjoining split along with it
            If mAction.TargetIndex <> -1 Then
                ' MoveStart here means the target's start matched this split's end, so it follows
                ' the new end. Otherwise the target's end follows the new start, keeping the two
                ' splits adjoined.
                If mAction.PreviousMode = DragMode.MoveStart Then
                    ShiftRef.Splits(mAction.TargetIndex).StartTime = NewSpan.EndTime.ToDate(mInit.ShiftDate, False)
                Else
                    ShiftRef.Splits(mAction.TargetIndex).EndTime = NewSpan.StartTime.ToDate(mInit.ShiftDate, False)
                End If
            End If

            ' Re-Draw area.
            Me.Refresh()

            ' Raised after the repaint, so handlers see the updated times already drawn.
            RaiseEvent SelectionChanged(Me)
        End If

    End Sub

#End Region
End Class
End Namespace

' Handles dragging the edges of split spans on the roster strip. PointIsOverSplitHandle hit-tests
' an X pixel position and records in mAction which split is grabbed (BreakMinutes), which edge
' (Previous), and any unlocked split sharing that edge (SelectedIndex, Next). ResizeSplit then
' snaps the dragged edge to a block, applies the minimum length and MaxSpanSize, and moves the
' neighbour's shared edge with it. MaxBlocksMoveLeft and MaxBlocksMoveRight read the same mAction
' state, so the hit-test must run before any of them.
Imports WelroDex.clBlocks.Block
Imports WelroDex.clBlocks
Imports System.Drawing.Drawing2D
Imports C1.Win.C1FlexGrid
Imports WelroDex.RosterDataSet

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits UserControl

#Region " Events "

#End Region

#Region " Split "

    ''' <summary>
    ''' Lowers TryMove to the number of whole mInit.StartMinute steps between the grabbed split's
    ''' start and the end of every other split ending at or before it, plus the last fixed
    ''' previous-day period. Worked example: a gap of 35 with StartMinute 15 and FirstIndex 5 gives
    ''' Truncate(35/15)-1 = 1, and remainder 5 &gt;= 5 adds one, so 2.
    ''' </summary>
    Private Function MaxBlocksMoveLeft(ByVal TryMove As Integer) As Integer

        Dim Result As Integer
        Dim Split As Integer
        Dim Period As clPeriod
        Dim WillMove As Integer
        Dim Blocks As Integer

        Result = TryMove
        For Split = 0 To Splits.Count - 1
            If Split <> mAction.BreakMinutes Then
                If Splits(Split).Span IsNot Nothing Then
                    Period = New clPeriod(Splits(Split).Span)
                    If Period.EndTime <= Splits(mAction.BreakMinutes).Span.StartTime Then
                        WillMove = CInt(Math.Truncate((Splits(mAction.BreakMinutes).Span.StartTime - Period.EndTime) / mInit.StartMinute) - 1)
                        If (Splits(mAction.BreakMinutes).Span.StartTime - Period.EndTime) Mod mInit.StartMinute >= mInit.FirstIndex Then WillMove += 1
                        ' Result only ever shrinks, and Math.Max clamps a negative count to zero,
                        ' so a gap smaller than one step gives no move rather than a move the
                        ' other way.
                        If WillMove < Result Then Result = Math.Max(WillMove, 0)
                    End If
                End If
            End If
        Next Split

        ' Only the last entry of mFixedPrevDay is compared, using the same step rule as the loop
        ' above.
        If mFixedPrevDay.Count > 0 Then
            With mFixedPrevDay(mFixedPrevDay.Count - 1)
                If .EndTime <= Splits(mAction.BreakMinutes).Span.StartTime Then
                    Blocks = CInt(Math.Truncate((Splits(mAction.BreakMinutes).Span.StartTime - .EndTime) / mInit.StartMinute) - 1)
                    If (Splits(mAction.BreakMinutes).Span.StartTime - .EndTime) Mod mInit.StartMinute >= mInit.FirstIndex Then Blocks += 1
                    If Blocks < Result Then Result = Math.Max(Blocks, 0)
                End If
            End With
        End If

        ' Returned negated, so a leftward limit comes back as a negative count while
        ' MaxBlocksMoveRight returns a positive one.
        Return -Result

    End Function

    ''' <summary>
    ''' Mirror of MaxBlocksMoveLeft: measures from the grabbed split's end to the start of each
    ''' split beginning at or after it, and to the first fixed next-day period.
    ''' </summary>
    Private Function MaxBlocksMoveRight(ByVal TryMove As Integer) As Integer

        Dim Result As Integer
        Dim Split As Integer
        Dim Period As clPeriod
        Dim Blocks As Integer
        Dim WillMove As Integer

        Result = TryMove
        For Split = 0 To Splits.Count - 1
            If Split <> mAction.BreakMinutes Then
                If Splits(Split).Span IsNot Nothing Then
                    ' Unlike the left-hand version this uses the span itself rather than a copy;
                    ' it is only read here.
                    Period = Splits(Split).Span
                    If Period.StartTime >= Splits(mAction.BreakMinutes).Span.EndTime Then
                        WillMove = CInt(Math.Truncate((Period.StartTime - Splits(mAction.BreakMinutes).Span.EndTime) / mInit.StartMinute) - 1)
                        If (Period.StartTime - Splits(mAction.BreakMinutes).Span.EndTime) Mod mInit.StartMinute >= mInit.FirstIndex Then WillMove += 1
                        If WillMove < Result Then Result = Math.Max(WillMove, 0)
                    End If
                End If
            End If
        Next Split

        If mFixedNextDay.Count > 0 Then
            With mFixedNextDay(0)
                If .StartTime >= Splits(mAction.BreakMinutes).Span.EndTime Then
                    Blocks = CInt(Math.Truncate((.StartTime - Splits(mAction.BreakMinutes).Span.EndTime) / mInit.StartMinute) - 1)
                    If (.StartTime - Splits(mAction.BreakMinutes).Span.EndTime) Mod mInit.StartMinute >= mInit.FirstIndex Then Blocks += 1
                    If Blocks < Result Then Result = Math.Max(Blocks, 0)
                End If
            End With
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Pairs the block holding the split's start with the block holding its end; the True and False
    ''' flags tell BlockContaining which edge each time is.
    ''' </summary>
    Private Function BlockBoundaries(ByVal Split As Integer) As Boundary
        Return New Boundary(BlockContaining(Splits(Split).Span.StartTime, True), BlockContaining(Splits(Split).Span.EndTime, False))
    End Function

    ''' <summary>
    ''' Each edge gets a grab zone of 8 pixels either side. Where another split abuts that edge, the
    ''' outer half is dropped so the zone stays inside this split. The first split that matches
    ''' wins, and the left edge is tested before the right.
    ''' </summary>
    Private Function PointIsOverSplitHandle(ByVal X As Integer) As Boolean

        Dim Result As Boolean
        Dim Split As Integer
        Dim Boundary As Boundary
        Dim SplitLeft As Integer
        Dim SplitRight As Integer
        Dim i As Integer

        Result = False
        ' Cleared first so that a neighbour found by an earlier hit-test is not carried into this
        ' one.
        mAction.SelectedIndex = -1

        For Split = 0 To Splits.Count - 1
            If Splits(Split).Span IsNot Nothing Then
                Boundary = mBlocks.Bounds(Splits(Split).Span)
                SplitLeft = Boundary.Left - 8
                SplitRight = Boundary.Right + 8
                ' Looks for other splits touching this one exactly, end to start, to decide
                ' whether each outer zone is dropped.
                For i = 0 To Splits.Count - 1
                    If i <> Split Then
                        If Splits(i).Span IsNot Nothing Then
                            If Splits(i).Span.EndTime = Splits(Split).Span.StartTime Then SplitLeft = Boundary.Left
                            If Splits(i).Span.StartTime = Splits(Split).Span.EndTime Then SplitRight = Boundary.Right
                        End If
                    End If
                Next i
                If X >= SplitLeft AndAlso X <= Boundary.Left + 8 Then
                    mAction.BreakMinutes = Split
                    mAction.Previous = ActionMode.moveAtLeft
                    mAction.StartTime = Splits(Split).Span.StartTime
                    ' A split ending where this one starts is recorded so that its end follows the
                    ' dragged start.
                    CheckForSplitWithEndAt(Splits(Split).Span.StartTime)
                    Result = True
                    Exit For
                ElseIf X <= SplitRight AndAlso X >= Boundary.Right - 8 Then
                    mAction.BreakMinutes = Split
                    mAction.Previous = ActionMode.moveAtRight
                    mAction.StartTime = Splits(Split).Span.EndTime
                    CheckForSplitWithStartAt(Splits(Split).Span.EndTime)
                    Result = True
                    Exit For
                End If
            End If
        Next Split

        Return Result
    End Function

    ''' <summary>
    ''' Stores the first unlocked split ending at EndTime as the neighbour; Next is moveAtRight
    ''' because its right edge will follow. Locked splits are skipped and never move.
    ''' </summary>
    Private Sub CheckForSplitWithEndAt(ByVal EndTime As clTime)

        Dim Split As Integer

        For Split = 0 To Splits.Count - 1
            If Splits(Split).Span IsNot Nothing Then
                If Not Splits(Split).SplitLocked Then
                    If Splits(Split).Span.EndTime = EndTime Then
                        mAction.SelectedIndex = Split
                        mAction.Next = ActionMode.moveAtRight
                        Exit Sub
                    End If
                End If
            End If
        Next Split

    End Sub

    ''' <summary>
    ''' Mirror of CheckForSplitWithEndAt: stores the first unlocked split starting at StartTime,
    ''' whose left edge will follow.
    ''' </summary>
    Private Sub CheckForSplitWithStartAt(ByVal StartTime As clTime)

        Dim Split As Integer

        For Split = 0 To Splits.Count - 1
            If Splits(Split).Span IsNot Nothing Then
                If Not Splits(Split).SplitLocked Then
                    If Splits(Split).Span.StartTime = StartTime Then
                        mAction.SelectedIndex = Split
                        mAction.Next = ActionMode.moveAtLeft
                        Exit Sub
                    End If
                End If
            End If
        Next Split

    End Sub

    ''' <summary>
    ''' Works on a copy of the grabbed span. A pointer before the strip pins the edge to the strip's
    ''' outer limit, while one past the opposite side collapses the span to mInit.EndMinute. Inside
    ''' the strip the edge snaps to the pointed block, then is pushed back if the span would be
    ''' shorter than mInit.EndMinute.
    ''' </summary>
    Private Sub ResizeSplit(ByVal X As Integer)

        Dim StartBlock As Integer
        Dim EndBlock As Integer
        Dim DragPeriod As clPeriod

        DragPeriod = New clPeriod(Splits(mAction.BreakMinutes).Span)
        If mAction.Previous = ActionMode.moveAtLeft Then

            If X < 0 Then
                DragPeriod.StartTime = mBlocks.StartTime
            ElseIf X > mBlocks.Right Then
                DragPeriod.StartTime = DragPeriod.EndTime - mInit.EndMinute
            Else
                StartBlock = BlockContaining(X)
                If StartBlock > -1 Then DragPeriod.StartTime = mBlocks(StartBlock).Span.StartTime
                If DragPeriod.Minutes < mInit.EndMinute Then DragPeriod.StartTime = DragPeriod.EndTime - mInit.EndMinute
            End If

        Else

            If X > mBlocks.Right Then
                DragPeriod.EndTime = mBlocks.EndTime
            ElseIf X < 0 Then
                DragPeriod.EndTime = DragPeriod.StartTime + mInit.EndMinute
            Else
                EndBlock = BlockContaining(X)
                If EndBlock > -1 Then DragPeriod.EndTime = mBlocks(EndBlock).Span.EndTime
                If DragPeriod.Minutes < mInit.EndMinute Then DragPeriod.EndTime = DragPeriod.StartTime + mInit.EndMinute
            End If

        End If

        ' The snapped period is passed through MaxSpanSize before it is compared with the current
        ' span.
        DragPeriod = MaxSpanSize(DragPeriod, False)
        ' Writes and redraws only when the span really changed, so moving within one block raises
        ' no repeated SelectionChanged events.
        If DragPeriod <> Splits(mAction.BreakMinutes).Span Then
            Splits(mAction.BreakMinutes).Span = New clPeriod(DragPeriod)

            ' The neighbour's shared edge is set to the new edge so the two stay adjacent; its
            ' other edge is kept.
            If mAction.SelectedIndex <> -1 Then
                If mAction.Next = ActionMode.moveAtLeft Then
                    Splits(mAction.SelectedIndex).Span = New clPeriod(DragPeriod.EndTime, Splits(mAction.SelectedIndex).Span.EndTime)
                Else
                    Splits(mAction.SelectedIndex).Span = New clPeriod(Splits(mAction.SelectedIndex).Span.StartTime, DragPeriod.StartTime)
                End If
            End If

            Refresh()
            RaiseEvent SelectionChanged(Me)
        End If

    End Sub

#End Region

End Class
End Namespace

' Works out how far a selected roster span may be dragged, in whole blocks, and which span edge
' the mouse is over for a split drag. MaxBlocksMove chooses the left or right search for the span
' indexed by mAction.FirstMinute, then clamps the result to mBlocks' overall start and end.
' PointIsOverSplitHandle runs the hit test, which fills mAction, and then hands off to the
' CheckForSplit routines to find an adjoining span. The shared state is mAction, mInit, mBlocks,
' ShiftRef and the fixed neighbouring-day collections.
Option Explicit On
Imports System.Math

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns a signed block count no larger in size than TryMove, with negative meaning left. The
    ''' span's shifted period is then pulled back inside mBlocks, one block at a time. For example,
    ''' with FirstSlot 15, an end of 1000, a limit of 1020 and a result of 3, it steps 1045, 1030,
    ''' 1015 and returns 1.
    ''' </summary>
    Private Function MaxBlocksMove(TryMove As Integer) As Integer

        Dim ReturnValue As Integer
        Dim CurrentPeriod As clPeriod

        ReturnValue = TryMove
        ' mAction.FirstMinute must already index the span being moved, as PointIsOverSplitHandle
        ' sets it.
        CurrentPeriod = GetSpan(mAction.FirstMinute, mInit.Date)
        If TryMove < 0 Then
            ' The helpers take a positive distance; MaxBlocksMoveLeft negates its answer itself.
            ReturnValue = MaxBlocksMoveLeft(Abs(TryMove))
        Else
            ReturnValue = MaxBlocksMoveRight(Abs(TryMove))
        End If
        ' Only one side can overflow for a given direction, so the two loops are exclusive; each
        ' runs only after its condition is already true.
        If (CurrentPeriod.EndTime + (ReturnValue * mInit.FirstSlot)) > mBlocks.EndTime Then
            Do
                ReturnValue -= 1
            Loop While (CurrentPeriod.EndTime + (ReturnValue * mInit.FirstSlot)) > mBlocks.EndTime
        ElseIf (CurrentPeriod.StartTime + (ReturnValue * mInit.FirstSlot)) < mBlocks.StartTime Then
            Do
                ReturnValue += 1
            Loop While (CurrentPeriod.StartTime + (ReturnValue * mInit.FirstSlot)) < mBlocks.StartTime
        End If
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Shrinks TryMove to the smallest gap in blocks between the current span's start and the end
    ''' of any earlier span. It also checks the last fixed span of the previous day, floors the
    ''' result at zero and returns it negated.
    ''' </summary>
    Private Function MaxBlocksMoveLeft(TryMove As Integer) As Integer

        Dim ReturnValue As Integer

        Dim CurrentPeriod As clPeriod
        Dim LastSpan As Integer
        Dim TestSpan As Integer
        Dim TestPeriod As clPeriod
        Dim TestValue As Integer
        Dim EndOfLastDay As clPeriod
        Dim PrevDayValue As Integer
        Dim EndOfPrevDay As Object

        ReturnValue = TryMove
        CurrentPeriod = GetSpan(mAction.FirstMinute, mInit.Date)
        ' The value read through these two late-bound gets, less one, is the last index walked
        ' below. Zero items makes it -1, so the loop does not run.
        LastSpan = CInt(CallByName(CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(29330), CallType.Get) - 1)
        TestSpan = 0
        Do Until TestSpan > LastSpan
            ' The span being moved is skipped so it is not measured against itself.
            If TestSpan <> mAction.FirstMinute Then
                TestPeriod = GetSpan(TestSpan, mInit.Date)
                If TestPeriod.EndTime <= CurrentPeriod.StartTime Then
                    ' The gap is converted into whole blocks, minus one. For example, a gap of 50
                    ' with FirstSlot 15 gives Fix(3.33) - 1 = 2. The remainder 5 then meets a
                    ' SlotCount of 5, so one block is added back, giving 3.
                    TestValue = CInt(Fix((CurrentPeriod.StartTime - TestPeriod.EndTime) / mInit.FirstSlot) - 1)
                    If (CurrentPeriod.StartTime - TestPeriod.EndTime) Mod mInit.FirstSlot >= mInit.SlotCount Then
                        TestValue += 1
                    End If
                    If TestValue < ReturnValue Then
                        ' Max keeps a negative count (a gap shorter than a block) from turning
                        ' into a move the other way.
                        ReturnValue = Max(TestValue, 0)
                    End If
                End If
            End If
            TestSpan += 1
        Loop

        ' The previous day is consulted only when its collection holds at least one item, so
        ' indexing count - 1 below stays in range.
        If CallByName(CallByName(mFixedPrevDay, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(29330), CallType.Get) > 0 Then
            EndOfPrevDay = CallByName(mFixedPrevDay, StringResources2.StringTable.GetMessageText(304364), CallType.Get, CallByName(CallByName(mFixedPrevDay, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(29330), CallType.Get) - 1)
            ' The prior day's last span is rebuilt on mInit.Date so its end can be compared
            ' directly with today's start.
            EndOfLastDay = New clPeriod(mInit.Date, CDate(CallByName(EndOfPrevDay, StringResources2.StringTable.GetMessageText(63434), CallType.Get)), CDate(CallByName(EndOfPrevDay, StringResources2.StringTable.GetMessageText(304380), CallType.Get)))
            If EndOfLastDay.EndTime <= CurrentPeriod.StartTime Then
                PrevDayValue = CInt(Fix((CurrentPeriod.StartTime - EndOfLastDay.EndTime) / mInit.FirstSlot) - 1)
                If (CurrentPeriod.StartTime - EndOfLastDay.EndTime) Mod mInit.FirstSlot >= mInit.SlotCount Then
                    PrevDayValue += 1
                End If
                If PrevDayValue < ReturnValue Then
                    ReturnValue = Max(PrevDayValue, 0)
                End If
            End If
            EndOfPrevDay = Nothing
        End If

        Return -ReturnValue

    End Function

    ''' <summary>
    ''' Mirror of MaxBlocksMoveLeft. It measures from the current span's end to the start of every
    ''' later span and of the first fixed span of the next day, and returns a positive count.
    ''' </summary>
    Private Function MaxBlocksMoveRight(TryMove As Integer) As Integer

        Dim ReturnValue As Integer

        Dim CurrentPeriod As clPeriod
        Dim LastSpan As Integer
        Dim TestSpan As Integer
        Dim TestPeriod As clPeriod
        Dim TestValue As Integer
        Dim NextDaySpan As Object
        Dim BeginningOfNextDay As clPeriod
        Dim NextDayValue As Integer

        ReturnValue = TryMove
        CurrentPeriod = GetSpan(mAction.FirstMinute, mInit.Date)
        LastSpan = CInt(CallByName(CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(29330), CallType.Get) - 1)
        TestSpan = 0
        Do Until TestSpan > LastSpan
            If TestSpan <> mAction.FirstMinute Then
                TestPeriod = GetSpan(TestSpan, mInit.Date)
                If TestPeriod.StartTime >= CurrentPeriod.EndTime Then
                    TestValue = CInt(Fix((TestPeriod.StartTime - CurrentPeriod.EndTime) / mInit.FirstSlot) - 1)
                    If (TestPeriod.StartTime - CurrentPeriod.EndTime) Mod mInit.FirstSlot >= mInit.SlotCount Then
                        TestValue += 1
                    End If
                    If TestValue < ReturnValue Then
                        ReturnValue = Max(TestValue, 0)
                    End If
                End If
            End If
            TestSpan += 1
        Loop

        If CallByName(CallByName(mFixedNextDay, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(29330), CallType.Get) > 0 Then
            ' Index 0 is the first item of the next day, which is the one nearest the current
            ' span's end.
            NextDaySpan = CallByName(mFixedNextDay, StringResources2.StringTable.GetMessageText(304364), CallType.Get, 0)
            BeginningOfNextDay = New clPeriod(mInit.Date, CDate(CallByName(NextDaySpan, StringResources2.StringTable.GetMessageText(63434), CallType.Get)), CDate(CallByName(NextDaySpan, StringResources2.StringTable.GetMessageText(304380), CallType.Get)))
            If BeginningOfNextDay.StartTime >= CurrentPeriod.EndTime Then
                NextDayValue = CInt(Fix((BeginningOfNextDay.StartTime - CurrentPeriod.EndTime) / mInit.FirstSlot) - 1)
                If (BeginningOfNextDay.StartTime - CurrentPeriod.EndTime) Mod mInit.FirstSlot >= mInit.SlotCount Then
                    NextDayValue += 1
                End If
                If NextDayValue < ReturnValue Then
                    ReturnValue = Max(NextDayValue, 0)
                End If
            End If
            NextDaySpan = Nothing
        End If

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Hit-tests pixel X against every span's left and right edges. On a hit it records the span,
    ''' the handle side and the edge time in mAction, then looks for a span that meets that edge.
    ''' Spans are tried in index order and the left edge before the right, so the first match wins.
    ''' </summary>
    Private Function PointIsOverSplitHandle(X As Integer) As Boolean

        Dim ReturnValue As Boolean

        Dim TestSpan As Integer
        Dim LastSpan As Integer
        Dim CurrentPeriod As clPeriod
        Dim BlockBoundaries As clBlocks.Boundary
        Dim LeftX As Integer
        Dim RightX As Integer
        Dim OtherLastSpan As Integer
        Dim OtherSpan As Integer
        Dim OtherPeriod As clPeriod

        ReturnValue = False
        ' Reset first, so a stale partner from an earlier hit does not survive when no partner is
        ' found.
        mAction.LastMinute = -1
        If ShiftRef Is Nothing Then Exit Function
        LastSpan = CInt(CallByName(CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(29330), CallType.Get) - 1)
        TestSpan = 0
        Do Until TestSpan > LastSpan
            CurrentPeriod = GetSpan(TestSpan, mInit.Date)
            BlockBoundaries = CType(mBlocks.Bounds(CurrentPeriod), clBlocks.Boundary)
            ' Each edge gets an 8-pixel zone on both sides. For a block spanning 100 to 200, hits
            ' fall in 92 to 108 on the left and 192 to 208 on the right.
            LeftX = BlockBoundaries.Left - 8
            RightX = BlockBoundaries.Right + 8
            OtherLastSpan = CInt(CallByName(CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(29330), CallType.Get) - 1)
            OtherSpan = 0
            Do Until OtherSpan > OtherLastSpan
                If OtherSpan <> TestSpan Then
                    OtherPeriod = GetSpan(OtherSpan, mInit.Date)
                    ' When another span touches this edge, the outer half of the zone is dropped.
                    ' The neighbour's own handle then owns that side, so for the example the left
                    ' zone becomes 100 to 108.
                    If OtherPeriod.EndTime = CurrentPeriod.StartTime Then
                        LeftX = BlockBoundaries.Left
                    End If
                    If OtherPeriod.StartTime = CurrentPeriod.EndTime Then
                        RightX = BlockBoundaries.Right
                    End If
                End If
                OtherSpan += 1
            Loop
            If X >= LeftX Then
                If X <= BlockBoundaries.Left + 8 Then
                    mAction.FirstMinute = TestSpan
                    ' A left-edge hit stores SplitHandleIsRight; the right-edge case below stores
                    ' SplitHandleIsLeft.
                    mAction.SourceSlot = RosterStripAPIv2_0.ClickMode.SplitHandleIsRight
                    mAction.Time2 = CurrentPeriod.StartTime
                    CheckForSplitWithEndAt(CurrentPeriod.StartTime)
                    Return True
                End If
            End If
            If X <= RightX Then
                If X >= BlockBoundaries.Right - 8 Then
                    mAction.FirstMinute = TestSpan
                    mAction.SourceSlot = RosterStripAPIv2_0.ClickMode.SplitHandleIsLeft
                    mAction.Time2 = CurrentPeriod.EndTime
                    CheckForSplitWithStartAt(CurrentPeriod.EndTime)
                    Return True
                End If
            End If
            TestSpan += 1
        Loop
        Return ReturnValue

    End Function

    ''' <summary>
    ''' Finds the first span whose end equals EndTime and for which the late-bound method on Me
    ''' returns False for that item. It stores that span in mAction.LastMinute with
    ''' AcceptSplitBefore. When nothing matches, LastMinute keeps the -1 set by
    ''' PointIsOverSplitHandle.
    ''' </summary>
    Private Sub CheckForSplitWithEndAt(EndTime As clTime)

        Dim TestSpan As Integer
        Dim LastSpan As Integer

        LastSpan = CInt(CallByName(CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(29330), CallType.Get) - 1)
        TestSpan = 0
        Do Until TestSpan > LastSpan
            If Not CallByName(Me, StringResources2.StringTable.GetMessageText(304474), CallType.Method, CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get, TestSpan)) Then
                If GetSpan(TestSpan, mInit.Date).EndTime = EndTime Then
                    mAction.LastMinute = TestSpan
                    mAction.TargetSlot = RosterStripAPIv2_0.ClickMode.AcceptSplitBefore
                    Exit Sub
                End If
            End If
            TestSpan += 1
        Loop

    End Sub

    ''' <summary>
    ''' Counterpart of CheckForSplitWithEndAt that matches a span's start against StartTime. It
    ''' records the first qualifying span as LastMinute with AcceptSplitAfter.
    ''' </summary>
    Private Sub CheckForSplitWithStartAt(StartTime As clTime)

        Dim TestSpan As Integer
        Dim LastSpan As Integer

        LastSpan = CInt(CallByName(CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get), StringResources2.StringTable.GetMessageText(29330), CallType.Get) - 1)
        TestSpan = 0
        Do Until TestSpan > LastSpan
            If Not CallByName(Me, StringResources2.StringTable.GetMessageText(304474), CallType.Method, CallByName(ShiftRef, StringResources2.StringTable.GetMessageText(304364), CallType.Get, TestSpan)) Then
                If GetSpan(TestSpan, mInit.Date).StartTime = StartTime Then
                    mAction.LastMinute = TestSpan
                    mAction.TargetSlot = RosterStripAPIv2_0.ClickMode.AcceptSplitAfter
                    Exit Sub
                End If
            End If
            TestSpan += 1
        Loop

    End Sub

End Class
End Namespace

' Moves a roster strip's whole shift or one of its splits by whole interval blocks, based on a
' mouse X position measured from mAction.OriginIndex. Each moved split's period is offset by the
' blocks moved times mInit.FirstSlot, then turned back into dates on mInit.Date. MoveShift moves
' every unlocked split together. MoveSplit moves only the split at index mAction.FirstMinute, then
' calls SetShiftEndType to copy a saved end type onto the first split and a later split. Both
' methods advance OriginIndex by the distance actually moved, so repeated calls add up only new
' movement.
Imports WelroDex
Imports Core = SolriNia.Core
Imports IntervalEnums = ObsaTo.Core
Imports C1.C1Schedule
Imports C1.C1SuperTooltip
Imports C1.Win.C1Command

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

#Region " Private Vars "

#End Region

#Region " Private Subs "
    Private Sub MoveShift(ByVal X As Integer)
        Dim steps As Integer
        Dim blocksMoved As Integer
        Dim bModified As Boolean

        Dim iLoop As Integer
        Dim iEndOfIndex As Integer

        Dim sSpan As clPeriod
        Dim sNewSpan As clPeriod

        ' Fix truncates toward zero, so only whole intervals count. With OriginIndex 100 and
        ' IntervalWidth 12, X of 130 gives 2.5, which becomes 2, and X of 70 gives -2.5, which
        ' becomes -2.
        steps = CInt(Fix((X - mAction.OriginIndex) / mBlocks.IntervalWidth))

        If steps = 0 Then
            Exit Sub
        End If

        ' Steps cannot be zero here. A positive move stores the last split index and a negative
        ' move stores 0, and this is set before MaxBlocksMove is called.
        If steps >= 0 Then
            mAction.FirstMinute = SplitCount - 1
        Else
            mAction.FirstMinute = 0
        End If

        blocksMoved = MaxBlocksMove(steps)

        ' The origin moves by the blocks MaxBlocksMove returned, not by the raw steps, so a later
        ' call measures only the movement still left over.
        mAction.OriginIndex += mBlocks.IntervalWidth * blocksMoved

        bModified = False

        iEndOfIndex = SplitCount - 1

        For iLoop = 0 To iEndOfIndex
            If Not IsLocked(ShiftRef.Splits(iLoop)) Then
                sSpan = GetSpan(iLoop, mInit.[Date])

                ' Locked splits are skipped and keep their times, while every other split moves by
                ' the same offset.
                sNewSpan = sSpan + (blocksMoved * mInit.FirstSlot)

                If sNewSpan <> sSpan Then
                    ShiftRef.Splits(iLoop).StartTime = sNewSpan.StartTime.ToDate(mInit.[Date], False)
                    ShiftRef.Splits(iLoop).EndTime = sNewSpan.EndTime.ToDate(mInit.[Date], False)
                    bModified = True
                End If
            End If
        Next

        ' Refresh and the event happen once after the loop, and only if at least one split's times
        ' changed.
        If bModified Then
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
        End If
    End Sub

    Private Sub MoveSplit(ByVal X As Integer)
        Dim steps As Integer
        Dim blocksMoved As Integer
        Dim sShiftSpan As clPeriod
        Dim sSpan As clPeriod

        steps = CInt(Fix((X - mAction.OriginIndex) / mBlocks.IntervalWidth))
        If steps = 0 Then
            Exit Sub
        End If

        blocksMoved = MaxBlocksMove(steps)

        ' Here FirstMinute is used as the index of the split being moved.
        sSpan = GetSpan(mAction.FirstMinute, mInit.[Date])

        sShiftSpan = sSpan + (blocksMoved * mInit.FirstSlot)

        ' The origin advances even when the split is locked and nothing changes.
        mAction.OriginIndex += mBlocks.IntervalWidth * blocksMoved

        If Not IsLocked(ShiftRef.Splits(mAction.FirstMinute)) Then
            If sShiftSpan <> sSpan Then
                ShiftRef.Splits(mAction.FirstMinute).StartTime = sShiftSpan.StartTime.ToDate(mInit.[Date], False)
                ShiftRef.Splits(mAction.FirstMinute).EndTime = sShiftSpan.EndTime.ToDate(mInit.[Date], False)
                Me.Refresh()
                RaiseEvent SelectionChanged(Me)
            End If
        End If

        ' This runs after every nonzero step, whether or not the split moved.
        SetShiftEndType()
    End Sub

    ''' <summary>
    ''' Sets the (@shiftEndType) of the first and last splits after a split has been dragged
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetShiftEndType()
        Dim newEndType As IntervalEnums.ShiftEndType

        'Find the end type saved on one of the splits
        Dim HasPreviousShiftEnd As Boolean = False
        Dim tmpIndex As Integer
        Dim lastIndex As Integer
        Dim lastSubIndex As Integer

        ' Only roster shifts with two or more splits are adjusted.
        If mShiftType = GetType(ObsaTo.Core.Roster.Shift) Then
            If ShiftRef.Splits.Count > 1 Then
                HasPreviousShiftEnd = False
                newEndType = IntervalEnums.ShiftEndType.NORMAL

                lastIndex = CInt(ShiftRef.Splits.Count - 1)

                For tmpIndex = 0 To lastIndex
                    ' The first split holding one of these four types supplies the type. Any later
                    ' matches are ignored.
                    If ShiftRef.Splits(tmpIndex).ShiftEndType = IntervalEnums.ShiftEndType.FROM_OPEN_UNTIL_CLOSE OrElse _
                       ShiftRef.Splits(tmpIndex).ShiftEndType = IntervalEnums.ShiftEndType.FROM_OPEN_UNTIL_REQUIRED OrElse _
                       ShiftRef.Splits(tmpIndex).ShiftEndType = IntervalEnums.ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE OrElse _
                       ShiftRef.Splits(tmpIndex).ShiftEndType = IntervalEnums.ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED Then
                        HasPreviousShiftEnd = True
                        newEndType = CType(ShiftRef.Splits(tmpIndex).ShiftEndType, IntervalEnums.ShiftEndType)
                        Exit For
                    End If
                Next

                If Not HasPreviousShiftEnd Then
                    Exit Sub
                End If

                ShiftRef.Splits(0).ShiftEndType = newEndType

                lastSubIndex = 0

                ' The two UNTIL_CLOSE types go onto the final split. The UNTIL_REQUIRED types go
                ' onto the index GetNextValidSplitIndex returns.
                If newEndType = IntervalEnums.ShiftEndType.FROM_OPEN_UNTIL_CLOSE OrElse _
                   newEndType = IntervalEnums.ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE Then
                    lastSubIndex = CInt(ShiftRef.Splits.Count - 1)
                Else
                    lastSubIndex = Me.GetNextValidSplitIndex()
                End If

                ' An index of zero or less writes nothing more, so split 0 keeps the value set
                ' above.
                If lastSubIndex > 0 Then
                    ShiftRef.Splits(lastSubIndex).ShiftEndType = newEndType
                End If
            End If
        End If

    End Sub

#End Region
End Class
End Namespace

' Context-menu handlers that rewrite the EndType of splits in ShiftRef.Splits, using
' mAction.FirstMinute as the index of the split being acted on. On an empty list each handler
' changes nothing and raises no events. Otherwise it changes end types, repaints the control, then
' raises SelectionChanged followed by BackupRosterStrip. The until and from-open handlers first
' reset the acted-on split to NORMAL, then give the new end type to the split PrintSplitDetails
' approves.
Imports WelroDex._comodMain
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

    Private Sub tsmiUntilTime_Click(sender As Object, e As EventArgs)
        If ShiftRef.Splits.Count > 0 Then
            For i As Int32 = 0 To ShiftRef.Splits.Count - 1
                ' Only the four combined open-or-first-patient end types are cleared here;
                ' UNTIL_CLOSE, UNTIL_REQUIRED and FROM_OPEN marks on other splits stay as they
                ' are.
                If ShiftRef.Splits(i).EndType = ShiftEndType.FROM_OPEN_UNTIL_CLOSE OrElse ShiftRef.Splits(i).EndType = ShiftEndType.FROM_OPEN_UNTIL_REQUIRED OrElse ShiftRef.Splits(i).EndType = ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE OrElse ShiftRef.Splits(i).EndType = ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED Then
                    ShiftRef.Splits(i).EndType = ShiftEndType.NORMAL
                End If
            Next
            ' mAction.FirstMinute is used as a list index, so it must lie between 0 and Count - 1
            ' or this line throws.
            ShiftRef.Splits(mAction.FirstMinute).EndType = ShiftEndType.NORMAL
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub
    Private Sub tsmiUntilClose_Click(sender As Object, e As EventArgs)
        If ShiftRef.Splits.Count > 0 Then
            ShiftRef.Splits(mAction.FirstMinute).EndType = ShiftEndType.NORMAL
            ' At most one split is marked: the first index from FirstMinute onward for which
            ' PrintSplitDetails returns True. With five splits, FirstMinute 2 and the first True
            ' at 3, split 3 gets UNTIL_CLOSE and split 4 is untouched; if none returns True, only
            ' the reset above applies.
            For i As Int32 = mAction.FirstMinute To ShiftRef.Splits.Count - 1
                If PrintSplitDetails(ShiftRef.Splits, i, mInit.Date, ShiftEndType.UNTIL_CLOSE) Then
                    ShiftRef.Splits(i).EndType = ShiftEndType.UNTIL_CLOSE
                    Exit For
                End If
            Next
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub
    Private Sub tsmiUntilRequired_Click(sender As Object, e As EventArgs)
        If ShiftRef.Splits.Count > 0 Then
            ShiftRef.Splits(mAction.FirstMinute).EndType = ShiftEndType.NORMAL
            For i As Int32 = mAction.FirstMinute To ShiftRef.Splits.Count - 1
                If PrintSplitDetails(ShiftRef.Splits, i, mInit.Date, ShiftEndType.UNTIL_REQUIRED) Then
                    ShiftRef.Splits(i).EndType = ShiftEndType.UNTIL_REQUIRED
                    Exit For
                End If
            Next
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub
    Private Sub tsmiFromOpen_Click(sender As Object, e As EventArgs)
        If ShiftRef.Splits.Count > 0 Then
            ShiftRef.Splits(mAction.FirstMinute).EndType = ShiftEndType.NORMAL
            ' Only split 0 is tested, whatever FirstMinute is.
            If PrintSplitDetails(ShiftRef.Splits, 0, mInit.Date, ShiftEndType.FROM_OPEN) Then
                ShiftRef.Splits(0).EndType = ShiftEndType.FROM_OPEN
            End If
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub
End Class
End Namespace

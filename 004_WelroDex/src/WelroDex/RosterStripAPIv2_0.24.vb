' Context-menu click handlers for the roster strip control that change the end type of the current
' shift's splits or pass row actions to listeners. Each split handler acts only when ShiftRef has
' at least one split. It resets the split indexed by mAction.FirstMinute to NORMAL, marks the
' first split and sometimes a later one, and repaints. It then raises SelectionChanged followed by
' BackupRosterStrip.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl


    Private Sub tsmiOpenUntilClose_Click(sender As System.Object, e As System.EventArgs)
        ' With no splits nothing changes and no events fire, so no backup is requested for an
        ' untouched strip.
        If ShiftRef.getSplits.Count > 0 Then
            ' Clears the previous special end type at the index held in mAction.FirstMinute before
            ' the new type is assigned; if that index is 0, the next line overwrites it.
            ShiftRef.getSplits(mAction.FirstMinute).EndType = ShiftEndType.NORMAL
            ShiftRef.getSplits(0).EndType = ShiftEndType.FROM_OPEN_UNTIL_CLOSE
            If ShiftRef.getSplits.Count > 1 Then
                ' The last split also gets the type, so a two-split shift marks indexes 0 and 1,
                ' while a single split marks only index 0.
                ShiftRef.getSplits(ShiftRef.getSplits.Count - 1).EndType = ShiftEndType.FROM_OPEN_UNTIL_CLOSE
            End If

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub

    Private Sub tsmiOpenUntilRequired_Click(sender As System.Object, e As System.EventArgs)
        If ShiftRef.getSplits.Count > 0 Then
            ShiftRef.getSplits(mAction.FirstMinute).EndType = ShiftEndType.NORMAL
            ShiftRef.getSplits(0).EndType = ShiftEndType.FROM_OPEN_UNTIL_REQUIRED

            ' Unlike the until-close handlers, the second split comes from GetNextValidSplitIndex
            ' rather than the last index; it is computed even for a single split but used only
            ' when there are at least two.
            Dim tNewIdx As Integer = GetNextValidSplitIndex()
            If ShiftRef.getSplits.Count > 1 Then
                ShiftRef.getSplits(tNewIdx).EndType = ShiftEndType.FROM_OPEN_UNTIL_REQUIRED
            End If

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub

    Private Sub tsmiFromFirstPatient_Click(sender As System.Object, e As System.EventArgs)
        If ShiftRef.getSplits.Count > 0 Then
            ShiftRef.getSplits(mAction.FirstMinute).EndType = ShiftEndType.NORMAL

            ' The first split becomes FIRST_PATIENT only when PrintSplitDetails returns True;
            ' otherwise the reset above stands and the events still fire.
            If _comodMain.PrintSplitDetails(ShiftRef.getSplits, 0, mInit.Date, ShiftEndType.FIRST_PATIENT) Then
                ShiftRef.getSplits(0).EndType = ShiftEndType.FIRST_PATIENT
            End If

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub

    Private Sub tsmiFromPatientUntilClose_Click(sender As System.Object, e As System.EventArgs)
        If ShiftRef.getSplits.Count > 0 Then
            ShiftRef.getSplits(mAction.FirstMinute).EndType = ShiftEndType.NORMAL
            ShiftRef.getSplits(0).EndType = ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE
            If ShiftRef.getSplits.Count > 1 Then
                ShiftRef.getSplits(ShiftRef.getSplits.Count - 1).EndType = ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE
            End If

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub

    Private Sub tsmiFromPatientUntilRequired_Click(sender As System.Object, e As System.EventArgs)
        If ShiftRef.getSplits.Count > 0 Then
            ShiftRef.getSplits(mAction.FirstMinute).EndType = ShiftEndType.NORMAL
            ShiftRef.getSplits(0).EndType = ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED

            ' Same index choice as tsmiOpenUntilRequired_Click, applied with
            ' FIRST_PATIENT_UNTIL_REQUIRED.
            Dim tNewIdx As Integer = GetNextValidSplitIndex()
            If ShiftRef.getSplits.Count > 1 Then
                ShiftRef.getSplits(tNewIdx).EndType = ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED
            End If

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub

    Private Sub tsmiInsertRow_Click(sender As System.Object, e As System.EventArgs)

        ' The control does not insert the row itself; the InsertRow handler does, and the backup
        ' event follows.
        RaiseEvent InsertRow(Me)

        RaiseEvent BackupRosterStrip(Me, Nothing)

    End Sub

    Private Sub tsmiCopyAcross_Click(sender As Object, e As System.EventArgs)

        ' Copying is left to CopyAcrossRosterClicked listeners, followed by the same backup
        ' request as the other handlers.
        RaiseEvent CopyAcrossRosterClicked(Me)

        RaiseEvent BackupRosterStrip(Me, Nothing)
    End Sub

End Class

End Namespace

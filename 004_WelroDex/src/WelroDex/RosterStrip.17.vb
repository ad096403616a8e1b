' Context-menu handlers for the roster strip edit its list of splits: paste rebuilds splits from
' tilde-separated clipboard records, cut copies and then clears, and the other handlers change the
' end type of splits. Paste trims each pasted period around the splits already present, so it only
' fills gaps between them. The end-type handlers start from the split at index
' mAction.BreakMinutes, reset it to NORMAL, and then ask _comodMain.PrintSplitDetails which split
' may take the new type. Each handler that gets past its guard ends by raising BackupRosterStrip,
' and the end-type handlers also refresh the control and raise SelectionChanged.
Option Explicit On

Imports System.Collections.Generic
Imports C1.Win.C1Command
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.ServiceModel
Imports C1.Win.C1Report

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits UserControl


#Region "Context Menu"


    Private Sub tsmiPaste_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmiPaste.Click
        ' The clipboard holds records of five tilde-separated fields: start time, end time, a
        ' value passed through to AddSplit, role name, and end type.
        Dim SpitArray() As String = My.Computer.Clipboard.GetText().Split(New Char() {"~"c})
        Dim NoSplits As Boolean
        Dim SplitType As String
        Dim MaxAlpha As Integer
        Dim PasteStart As clTime
        Dim PasteEnd As clTime
        Dim RIndex As Integer
        Dim i As Integer
        Dim tSplit As SplitInfo
        Dim TempStart As clTime
        Dim TempEnd As clTime
        Dim TempRoleName As String

        ' A field count that is not a multiple of five is not a set of whole records, so nothing
        ' is cleared or pasted.
        If SpitArray.Length Mod 5 <> 0 Then Exit Sub

        ' The strip is cleared with its fourth argument False, where cut passes True.
        ClearInternal(False, mDayPHParts, True, False)

        ' The strip-wide end type comes only from the first record's fifth field, which may be a
        ' numeric enum value or an enum name. A number is first turned into its enum name. A value
        ' that matches no case leaves SplitEndType unchanged.
        SplitType = If(IsNumeric(SpitArray(4)), CType(CInt(SpitArray(4)), enmSplitEnds).ToString, SpitArray(4))
        Select Case SplitType
            Case enmSplitEnds.NORMAL.ToString
                SplitEndType = enmSplitEnds.NORMAL
            Case enmSplitEnds.UNTIL_CLOSE.ToString
                SplitEndType = enmSplitEnds.UNTIL_CLOSE
            Case enmSplitEnds.UNTIL_REQUIRED.ToString
                SplitEndType = enmSplitEnds.UNTIL_REQUIRED
            Case enmSplitEnds.FROM_OPEN.ToString
                SplitEndType = enmSplitEnds.FROM_OPEN
            Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE.ToString
                SplitEndType = enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
            Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED.ToString
                SplitEndType = enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
            Case enmSplitEnds.FIRST_PATIENT.ToString
                SplitEndType = enmSplitEnds.FIRST_PATIENT
            Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE.ToString
                SplitEndType = enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
            Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED.ToString
                SplitEndType = enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
        End Select

        ' This is read after the clear, so it reflects whatever splits ClearInternal left. With
        ' none left, each record is added whole with no overlap checks.
        NoSplits = Splits.Count = 0

        MaxAlpha = SpitArray.Length - 5
        i = 0
        ' i steps by five, so it always points at a record's start field. MaxAlpha is the index of
        ' the last record's start.
        Do While i <= MaxAlpha
            ' Any exception for a record, such as a non-numeric time, skips that record and moves
            ' on to the next.
            Try
                PasteStart = New clTime(CInt(SpitArray(i)))
                PasteEnd = New clTime(CInt(SpitArray(i + 1)))

                TempRoleName = SpitArray(i + 3)
                ' An empty role name falls back to the forced role when GetRoleIndexForForcedRole
                ' finds one; otherwise it stays empty.
                If TempRoleName = "" Then
                    RIndex = GetRoleIndexForForcedRole()
                    If RIndex <> -1 Then
                        TempRoleName = msRoleList(RIndex).Name
                    End If
                End If

                If NoSplits Then
                    AddSplit(mDayPHParts, New clPeriod(PasteStart, PasteEnd), TempRoleName, "", _
                             SpitArray(i + 2), True, CType(SpitArray(i + 4), enmSplitEnds), False, False, "")
                Else
                    Dim EndSplit As Integer = Splits.Count - 1
                    For j As Integer = 0 To EndSplit
                        ' PasteStart and PasteEnd are narrowed in place as this loop runs, so
                        ' later splits are compared with the already trimmed period.
                        tSplit = _comodMain.Clone(Splits(j))

                        ' A pasted period lying wholly inside an existing split is dropped.
                        If tSplit.Span IsNot Nothing AndAlso PasteStart >= tSplit.Span.StartTime AndAlso PasteEnd <= tSplit.Span.EndTime Then
                            Exit For
                        End If

                        If tSplit.Span IsNot Nothing Then
                            If PasteStart <= tSplit.Span.StartTime Then
                                If PasteEnd > tSplit.Span.StartTime Then
                                    If PasteEnd <= tSplit.Span.EndTime Then
                                        ' This is an overlap at the split's start: the pasted end
                                        ' is cut back to it. With times taken as their integer
                                        ' values, pasting 5–15 over a split of 10–20 adds 5–10.
                                        PasteEnd = tSplit.Span.StartTime
                                        AddSplit(mDayPHParts, New clPeriod(PasteStart, PasteEnd), TempRoleName, "", _
                                                 SpitArray(i + 2), True, CType(SpitArray(i + 4), enmSplitEnds), False, False, "")
                                        Exit For
                                    Else
                                        ' The pasted period encloses the split, so the pieces on
                                        ' either side are added. Pasting 5–25 over 10–20 adds 5–10
                                        ' and 20–25.
                                        TempStart = tSplit.Span.StartTime
                                        TempEnd = tSplit.Span.EndTime
                                        AddSplit(mDayPHParts, New clPeriod(PasteStart, TempStart), TempRoleName, "", _
                                                 SpitArray(i + 2), True, CType(SpitArray(i + 4), enmSplitEnds), False, False, "")
                                        AddSplit(mDayPHParts, New clPeriod(TempEnd, PasteEnd), TempRoleName, "", _
                                                 SpitArray(i + 2), True, CType(SpitArray(i + 4), enmSplitEnds), False, False, "")
                                        Exit For
                                    End If
                                ElseIf j = EndSplit Then
                                    ' The pasted period ends before this split. It is only added
                                    ' once the last split has been checked, so earlier iterations
                                    ' could still trim it.
                                    AddSplit(mDayPHParts, New clPeriod(PasteStart, PasteEnd), TempRoleName, "", _
                                             SpitArray(i + 2), True, CType(SpitArray(i + 4), enmSplitEnds), False, False, "")
                                End If
                            ElseIf PasteEnd > tSplit.Span.EndTime Then
                                ' The pasted period starts inside or after this split and runs
                                ' past its end, so its start moves to the split's end. For
                                ' example, 15–25 against 10–20 becomes 20–25, which is added after
                                ' the last split is checked.
                                If PasteStart < tSplit.Span.EndTime Then
                                    PasteStart = tSplit.Span.EndTime
                                End If
                                If j = EndSplit Then
                                    AddSplit(mDayPHParts, New clPeriod(PasteStart, PasteEnd), TempRoleName, "", _
                                             SpitArray(i + 2), True, CType(SpitArray(i + 4), enmSplitEnds), False, False, "")
                                End If
                            Else
                                PasteEnd = tSplit.Span.StartTime
                                AddSplit(mDayPHParts, New clPeriod(PasteStart, PasteEnd), TempRoleName, "", _
                                         SpitArray(i + 2), True, CType(SpitArray(i + 4), enmSplitEnds), False, False, "")
                            End If
                        ElseIf j = EndSplit Then
                            ' A split without a span is passed over, and the period is added if
                            ' this was the last split.
                            AddSplit(mDayPHParts, New clPeriod(PasteStart, PasteEnd), TempRoleName, "", _
                                     SpitArray(i + 2), True, CType(SpitArray(i + 4), enmSplitEnds), False, False, "")
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try

            i += 5

        Loop

        ' This is raised for any text that passed the record check, even if every record was
        ' skipped.
        RaiseEvent BackupRosterStrip(Me, Nothing)
    End Sub
    Private Sub tsmiCut_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The clipboard is filled before the clear, so the removed content can be pasted back.
        CopyToClipboard()

        ClearInternal(False, mDayPHParts, True, True)

        RaiseEvent BackupRosterStrip(Me, Nothing)
    End Sub
    Private Sub tsmiUntilTime_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim MaxSplit As Integer
        Dim TempIndex As Integer

        If Splits.Count > 0 Then
            MaxSplit = Splits.Count - 1
            ' Only the from-open and first-patient variants that carry an until type are reset.
            ' Plain UNTIL_CLOSE and UNTIL_REQUIRED on other splits stay.
            For TempIndex = 0 To MaxSplit
                If Splits(TempIndex).EndShiftType = enmSplitEnds.FROM_OPEN_UNTIL_CLOSE OrElse _
                   Splits(TempIndex).EndShiftType = enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED OrElse _
                   Splits(TempIndex).EndShiftType = enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE OrElse _
                   Splits(TempIndex).EndShiftType = enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED Then
                    Splits(TempIndex).EndShiftType = enmSplitEnds.NORMAL
                End If
            Next
            ' The split at index mAction.BreakMinutes is reset whatever its type; an index outside
            ' Splits throws.
            Splits(mAction.BreakMinutes).EndShiftType = enmSplitEnds.NORMAL
            SplitEndType = enmSplitEnds.NORMAL
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If

    End Sub
    Private Sub tsmiUntilClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim MaxSplit As Integer
        Dim TempIndex As Integer

        If Splits.Count > 0 Then
            ' The split at index mAction.BreakMinutes is cleared first. Then splits from that
            ' index onward are offered to PrintSplitDetails, and the first one it accepts takes
            ' UNTIL_CLOSE. If none is accepted, no split carries it.
            Splits(mAction.BreakMinutes).EndShiftType = enmSplitEnds.NORMAL

            TempIndex = mAction.BreakMinutes
            MaxSplit = Splits.Count - 1
            Do While TempIndex <= MaxSplit

                If _comodMain.PrintSplitDetails(Splits, TempIndex, enmSplitEnds.UNTIL_CLOSE) Then
                    Splits(TempIndex).EndShiftType = enmSplitEnds.UNTIL_CLOSE
                    Exit Do
                End If
                TempIndex += 1
            Loop
            ' The strip-wide end type goes back to NORMAL whichever split, if any, took the new
            ' type.
            SplitEndType = enmSplitEnds.NORMAL

            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If

    End Sub
    Private Sub tsmiUntilRequired_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim MaxSplit As Integer
        Dim TempIndex As Integer

        If Splits.Count > 0 Then
            ' This runs the same search as the until-close handler, starting at index
            ' mAction.BreakMinutes, but for UNTIL_REQUIRED.
            Splits(mAction.BreakMinutes).EndShiftType = enmSplitEnds.NORMAL

            TempIndex = mAction.BreakMinutes
            MaxSplit = Splits.Count - 1
            Do While TempIndex <= MaxSplit

                If _comodMain.PrintSplitDetails(Splits, TempIndex, enmSplitEnds.UNTIL_REQUIRED) Then
                    Splits(TempIndex).EndShiftType = enmSplitEnds.UNTIL_REQUIRED
                    Exit Do
                End If
                TempIndex += 1
            Loop
            SplitEndType = enmSplitEnds.NORMAL
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub
    Private Sub tsmiFromOpen_Click(ByVal sender As Object, ByVal e As EventArgs)

        If Splits.Count > 0 Then
            Splits(mAction.BreakMinutes).EndShiftType = enmSplitEnds.NORMAL

            ' Only the first split is offered FROM_OPEN. If PrintSplitDetails declines it, nothing
            ' changes beyond the reset above.
            If _comodMain.PrintSplitDetails(Splits, 0, enmSplitEnds.FROM_OPEN) Then
                Splits(0).EndShiftType = enmSplitEnds.FROM_OPEN
            End If

            SplitEndType = enmSplitEnds.NORMAL
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub

#End Region


End Class
End Namespace

' Context-menu handlers for a roster strip user control that edit the splits held in ShiftRef.
' Paste reads "~"-separated clipboard text as five-field records, clears the strip and adds each
' record as a split, trimming or dividing it around existing splits so they don't overlap. Cut
' copies and then clears. The until and from handlers reset the chosen split at mAction.StartIndex
' to NORMAL, give one split a new end type when PrintSplitDetails returns True for it, and reset
' SplitEndType. Every handler that runs to its end raises BackupRosterStrip.
Option Explicit On

Imports System.Web.Script.Serialization
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports C1.C1Pdf
Imports C1.C1Report
Imports System.ComponentModel

Namespace WelroDex

    Partial Public Class RosterStripAPIv1_0
        Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "


#End Region

#Region "Enums & Structures & Classes"

#End Region

#Region " Methods & Functions "

#Region "User Interface Related"

#Region "Context Menu Items"

        Private Sub tsmiPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim sClip() As String
            Dim i As Integer, j As Integer
            Dim sType As String
            Dim x As SolriNia.Core.Split
            Dim oExisting As SolriNia.Core.Split
            Dim xSecond As SolriNia.Core.Split
            Dim bEmpty As Boolean
            Dim bAnyValid As Boolean
            Dim tStart As clTime, tEnd As clTime
            Dim sRole As String
            Dim iRoleIndex As Integer

            ' Fields are joined by "~" with no record separator, so records are recovered by
            ' counting five fields each: start, end, department, role and end type. A field count
            ' that isn't a multiple of five, such as 7, leaves the strip untouched.
            sClip = My.Computer.Clipboard.GetText().Split("~"c)

            If (sClip.Length Mod 5) <> 0 Then
                Exit Sub
            End If

            ' Text in which no record has numeric start and end times also exits before the clear.
            bAnyValid = False
            For j = 0 To sClip.Length - 5 Step 5
                If IsNumeric(sClip(j)) AndAlso IsNumeric(sClip(j + 1)) Then bAnyValid = True
            Next
            If Not bAnyValid Then
                Exit Sub
            End If

            ' The clear runs only after both checks pass, so rejected text never empties the
            ' strip.
            ClearInternal(False, mDayPHParts, True, False)

            ' The fifth field of the first record sets SplitEndType; the copy writes the number, read
            ' here as its name. A value matching none of these names leaves SplitEndType unchanged.
            sType = If(IsNumeric(sClip(4)), CType(CInt(sClip(4)), modEnums.enmSplitEnds).ToString, sClip(4))
            Select Case sType
                Case modEnums.enmSplitEnds.NORMAL.ToString
                    SplitEndType = modEnums.enmSplitEnds.NORMAL
                Case modEnums.enmSplitEnds.UNTIL_CLOSE.ToString
                    SplitEndType = modEnums.enmSplitEnds.UNTIL_CLOSE
                Case modEnums.enmSplitEnds.UNTIL_REQUIRED.ToString
                    SplitEndType = modEnums.enmSplitEnds.UNTIL_REQUIRED
                Case modEnums.enmSplitEnds.FROM_OPEN.ToString
                    SplitEndType = modEnums.enmSplitEnds.FROM_OPEN
                Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE.ToString
                    SplitEndType = modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED.ToString
                    SplitEndType = modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                Case modEnums.enmSplitEnds.FIRST_PATIENT.ToString
                    SplitEndType = modEnums.enmSplitEnds.FIRST_PATIENT
                Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE.ToString
                    SplitEndType = modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED.ToString
                    SplitEndType = modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
            End Select

            If ShiftRef Is Nothing Then
                ShiftRef = New SolriNia.Core.Shift
            End If

            ' bEmpty is taken once, before any record is added. When the shift starts with no
            ' splits, every pasted record goes straight to AddSplit with no overlap checks, even
            ' against records pasted before it.
            bEmpty = (ShiftRef.Splits.Count = 0)

            For j = 0 To sClip.Length - 5 Step 5
                ' Any failure inside a record, such as a non-numeric time, is swallowed. Only that
                ' record is dropped, and the remaining records are still processed.
                Try
                    tStart = New clTime(CInt(sClip(j)))
                    tEnd = New clTime(CInt(sClip(j + 1)))
                    sRole = sClip(j + 3)

                    ' An empty role falls back to the forced role. When GetRoleIndexForForcedRole
                    ' returns -1, the split keeps an empty role.
                    If sRole = "" Then
                        iRoleIndex = GetRoleIndexForForcedRole()
                        If iRoleIndex <> -1 Then
                            sRole = msRoleList(iRoleIndex).Name
                        End If
                    End If

                    'Setup and add a split
                    x = New SolriNia.Core.Split
                    ' The integer start and end fields become times on mInit.ShiftDate through
                    ' clTime.
                    x.StartTime = tStart.ToDate(mInit.ShiftDate, False)
                    x.EndTime = tEnd.ToDate(mInit.ShiftDate, False)
                    x.Department = sClip(j + 2)
                    x.Role = sRole
                    ' Unlike SplitEndType above, this field goes straight through CInt. A record
                    ' whose fifth field is a name rather than a number throws here and is skipped
                    ' by the Catch.
                    x.EndShiftType = CInt(sClip(j + 4))

                    If bEmpty Then
                        AddSplit(mDayPHParts, x, "", True, False, "")
                    Else
                        ' Existing splits are tested in list order, and the first one that decides
                        ' the case ends the loop. The pasted split may be shortened as it passes
                        ' splits it starts after.
                        For i = 0 To ShiftRef.Splits.Count - 1
                            oExisting = ShiftRef.Splits(i)

                            ' The record is fully covered by an existing split, so it is dropped.
                            If x.StartTime >= oExisting.StartTime And x.EndTime <= oExisting.EndTime Then
                                Exit For
                            ElseIf x.StartTime > oExisting.StartTime Then
                                If x.EndTime <= oExisting.EndTime Then
                                    x.EndTime = oExisting.StartTime
                                    AddSplit(mDayPHParts, x, "", True, False, "")
                                Else
                                    ' The record starts after this split starts and runs past its
                                    ' end, so its start moves to that end. For example, existing
                                    ' 09:00–12:00 and pasted 10:00–14:00 becomes 12:00–14:00. It
                                    ' is added only if this was the last split; otherwise the next
                                    ' split is tested.
                                    If x.StartTime < oExisting.EndTime Then x.StartTime = oExisting.EndTime
                                    If i = ShiftRef.Splits.Count - 1 Then AddSplit(mDayPHParts, x, "", True, False, "")
                                End If
                            ElseIf x.EndTime <= oExisting.StartTime Then
                                ' The record ends at or before this split starts, so it fits whole
                                ' in front of it.
                                AddSplit(mDayPHParts, x, "", True, False, "")
                                Exit For
                            ElseIf x.EndTime > oExisting.EndTime Then
                                ' The record starts at or before this split and ends after it, so
                                ' it is cut in two around it. For example, existing 09:00–12:00
                                ' and pasted 08:00–14:00 give a cloned 08:00–09:00 and
                                ' 12:00–14:00.
                                xSecond = _comodMain.Clone(Of SolriNia.Core.Split)(x)
                                xSecond.EndTime = oExisting.StartTime
                                x.StartTime = oExisting.EndTime
                                AddSplit(mDayPHParts, x, "", True, False, "")
                                AddSplit(mDayPHParts, xSecond, "", True, False, "")
                                Exit For
                            Else
                                ' The record starts at or before this split and ends inside it, so
                                ' its end is cut back to this split's start.
                                x.EndTime = oExisting.StartTime
                                AddSplit(mDayPHParts, x, "", True, False, "")
                                Exit For
                            End If
                        Next
                    End If

                Catch ex As Exception
                End Try
            Next

            ' Raised even when every record was dropped.
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End Sub

        Private Sub tsmiCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' The copy must precede ClearInternal so it reads the strip before the clear. The
            ' final True argument is the only difference from the clear used by paste.
            CopyToClipboard()

            ClearInternal(False, mDayPHParts, True, True)

            RaiseEvent BackupRosterStrip(Me, Nothing)
        End Sub

        Private Sub tsmiUntilTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiUntilTime.Click
            Dim i As Integer, j As Integer

            If ShiftRef.Splits.Count <= 0 Then
                Exit Sub
            End If

            i = ShiftRef.Splits.Count - 1
            ' Every split with a combined from/until end type loses it. Plain FROM_OPEN,
            ' FIRST_PATIENT, UNTIL_CLOSE and UNTIL_REQUIRED types on other splits are kept.
            For j = 0 To i
                Select Case ShiftRef.Splits(j).EndShiftType
                    Case SolriNia.Core.ShiftEndType.FROM_OPEN_UNTIL_CLOSE,
                         SolriNia.Core.ShiftEndType.FROM_OPEN_UNTIL_REQUIRED,
                         SolriNia.Core.ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE,
                         SolriNia.Core.ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED
                        ShiftRef.Splits(j).EndShiftType = SolriNia.Core.ShiftEndType.NORMAL
                End Select
            Next

            ' mAction.StartIndex must be a valid index into Splits.
            ShiftRef.Splits(mAction.StartIndex).EndShiftType = SolriNia.Core.ShiftEndType.NORMAL

            ' SplitEndType goes back to NORMAL and the control repaints. SelectionChanged is
            ' raised before the backup event.
            SplitEndType = modEnums.enmSplitEnds.NORMAL
            Me.Refresh()

            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End Sub

        Private Sub tsmiUntilClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim j As Integer

            If ShiftRef.Splits.Count <= 0 Then
                Exit Sub
            End If

            ' The chosen split is reset first, so it ends NORMAL if no split passes the test
            ' below.
            ShiftRef.Splits(mAction.StartIndex).EndShiftType = SolriNia.Core.ShiftEndType.NORMAL

            ' Scans forward from the chosen split. The first split for which PrintSplitDetails
            ' returns True under UNTIL_CLOSE takes that end type; if none passes, no split is
            ' marked.
            For j = mAction.StartIndex To ShiftRef.Splits.Count - 1
                If _comodMain.PrintSplitDetails(ShiftRef.Splits, j, mInit.ShiftDate, modEnums.enmSplitEnds.UNTIL_CLOSE) Then
                    ShiftRef.Splits(j).EndShiftType = SolriNia.Core.ShiftEndType.UNTIL_CLOSE
                    Exit For
                End If
            Next

            ' SplitEndType is reset to NORMAL even when a split was marked, because the mark is
            ' kept on the split itself.
            SplitEndType = modEnums.enmSplitEnds.NORMAL
            Me.Refresh()

            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End Sub

        Private Sub tsmiUntilRequired_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim j As Integer

            If ShiftRef.Splits.Count <= 0 Then
                Exit Sub
            End If

            ' Same flow as the until-close handler, with UNTIL_REQUIRED as both the test and the
            ' type given.
            ShiftRef.Splits(mAction.StartIndex).EndShiftType = SolriNia.Core.ShiftEndType.NORMAL

            For j = mAction.StartIndex To ShiftRef.Splits.Count - 1
                If _comodMain.PrintSplitDetails(ShiftRef.Splits, j, mInit.ShiftDate, modEnums.enmSplitEnds.UNTIL_REQUIRED) Then
                    ShiftRef.Splits(j).EndShiftType = SolriNia.Core.ShiftEndType.UNTIL_REQUIRED
                    Exit For
                End If
            Next

            SplitEndType = modEnums.enmSplitEnds.NORMAL
            Me.Refresh()

            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End Sub

        Private Sub tsmiFromOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiFromOpen.Click
            If ShiftRef.Splits.Count <= 0 Then
                Exit Sub
            End If

            ShiftRef.Splits(mAction.StartIndex).EndShiftType = SolriNia.Core.ShiftEndType.NORMAL

            ' Only the first split is tested and marked, whichever split was chosen. If the chosen
            ' split is index 0 and the test fails, it is left NORMAL.
            If _comodMain.PrintSplitDetails(ShiftRef.Splits, 0, mInit.ShiftDate, modEnums.enmSplitEnds.FROM_OPEN) Then
                ShiftRef.Splits(0).EndShiftType = SolriNia.Core.ShiftEndType.FROM_OPEN
            End If

            SplitEndType = modEnums.enmSplitEnds.NORMAL
            Me.Refresh()

            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End Sub

#End Region

#End Region

#End Region

#Region "Properties & Subs & Functions"

#Region "Public To Us"
#End Region

#Region "Friend To Us"

#End Region

#Region "Private To Us"

#End Region

#End Region

    End Class

End Namespace

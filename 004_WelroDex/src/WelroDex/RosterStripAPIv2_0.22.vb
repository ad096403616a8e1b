' Copies, cuts and pastes a day's shift splits through the clipboard as flat "~"-separated text,
' five fields per split: start minutes since midnight, end minutes, a department list entry, role
' name, and, for roster shifts, the split's own department. Paste reads that layout back in groups
' of five and checks it before touching the strip. It then clears the strip, fits each pasted
' split around the splits already present and adds it. Cut is a copy followed by a clear, and both
' cut and paste raise BackupRosterStrip when done.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

#Region "Copy/Cut/Paste"

    Private Sub CopyToClipboard()
        Dim count As Integer
        Dim strTemp As String = ""
        Dim deptName As String
        Dim span As clPeriod

        If ShiftRef Is Nothing = True Then Exit Sub

        '/// returns a string.  splits are separated by ~
        count = ShiftRef.Splits.Count - 1

        For i = 0 To count
            deptName = GetDeptName(Me.DeptIndex(i))

            ' A split is copied when departments aren't restricted, the user is a system engineer,
            ' the user has no accessible-department list, or that list contains this split's
            ' department name.
            If Not _comodFiles.Access.RestrictDepartments OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(deptName) Then
                If Not IsBlankSplit(ShiftRef.Splits(i)) Then
                    span = GetSpan(i, mInit.Date)
                    With span
                        ' The separator goes only between records, so two splits give
                        ' "s~e~d~r~x~s~e~d~r~x", ten fields, a multiple of five as paste requires.
                        If strTemp <> "" Then strTemp &= "~"
                        strTemp &= .StartTime.MinutesSinceMidnight.ToString
                        strTemp &= "~" & .EndTime.MinutesSinceMidnight.ToString
                        strTemp &= "~"
                    End With

                    '/// if dept index is -1, then it is NO DEPT.
                    '/// therefore, instead of putting it in, let's ignore it...
                    '/// coz if we put it in, we reckon there is a department with
                    '/// no name
                    If Me.DeptIndex(i) <> -1 Then strTemp &= msDeptList(Me.DeptIndex(i))
                    ' This separator is written even when no department is added, so an empty
                    ' field keeps the later fields in position.
                    strTemp &= "~"

                    If Me.RoleIndex(i) <> -1 Then strTemp &= msRoleList(Me.RoleIndex(i)).Name
                    strTemp &= "~"

                    ' Timesheet splits leave the fifth field empty.
                    If mShiftType Is GetType(Roster.Shift) Then
                        strTemp &= ShiftRef.Splits(i).Department
                    End If
                End If
            End If
        Next i

        ' With nothing visible to copy, the clipboard is left as it was.
        If strTemp = "" Then Exit Sub

        Try
            My.Computer.Clipboard.SetText(strTemp)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, " can't save to clipboard", MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

    Private Sub tsmiPaste_Click(sender As Object, e As EventArgs)
        Dim i As Integer
        Dim lStart As clTime
        Dim lEnd As clTime
        Dim sRole As String
        Dim newSplits As Object
        Dim iRoleIndex As Integer
        Dim objTemp As Object
        Dim objClone As Object
        Dim iCount As Object
        Dim a$()
        Dim bNoSplits As Boolean
        Dim iMaxStartIndex As Integer

        a = My.Computer.Clipboard.GetText().Split("~"c)
        ' Malformed text is rejected here, before ClearInternal runs, so bad clipboard contents
        ' leave the strip unchanged.
        If a.Length Mod 5 <> 0 Then Exit Sub
        For i = 0 To a.Length - 5 Step 5
            If Not IsNumeric(a(i)) OrElse Not IsNumeric(a(i + 1)) Then Exit Sub
        Next

        ClearInternal(False, mDayPHParts, True, False)

        '/// if no shift has been created for this day yet, let's create
        '/// one, otherwise our pasting will be a waste of time :?
        If (ShiftRef Is Nothing) Then
            ' Asks a listener for a shift when the day has none yet.
            RaiseEvent GetNewShiftRef(Me, ShiftRef)
        End If

        ' Checked once, so when the shift starts empty every record is added untrimmed, even
        ' against splits added earlier in this paste.
        bNoSplits = ShiftRef.Splits.Count = 0
        iMaxStartIndex = a.Length - 5

        For i = 0 To iMaxStartIndex Step 5
            '/// add the times
            Try
                ' A record that fails to convert or add is skipped by the empty Catch, and the
                ' remaining records still paste.
                lStart = New clTime(CInt(a(i)))
                lEnd = New clTime(CInt(a(i + 1)))

                sRole = a(i + 3)
                ' An empty role falls back to the forced role, when there is one.
                If sRole = "" Then
                    iRoleIndex = GetRoleIndexForForcedRole()
                    If iRoleIndex <> -1 Then
                        sRole = msRoleList(iRoleIndex).Name
                    End If
                End If

                If mShiftType Is GetType(Roster.Shift) Then
                    newSplits = New Roster.Split
                Else
                    newSplits = New Timesheet.Split
                End If

                newSplits.StartTime = lStart.ToDate(mInit.Date, False)
                newSplits.EndTime = lEnd.ToDate(mInit.Date, False)
                ' The third field goes into LeaveCodeID.
                newSplits.LeaveCodeID = a(i + 2)
                newSplits.Role = sRole

                If mShiftType Is GetType(Roster.Shift) Then
                    newSplits.Department = a(i + 4)
                End If

                If bNoSplits Then
                    AddSplit(mDayPHParts, newSplits, "", True, False, "")
                Else
                    For iCount = 0 To ShiftRef.Splits.Count - 1
                        objTemp = ShiftRef.Splits(iCount)
                        ' A pasted split lying wholly inside an existing one is dropped. With an
                        ' existing split 9:00-12:00, a paste of 8:00-10:00 is cut to 8:00-9:00,
                        ' and a paste of 8:00-13:00 is added twice, as a clone for 8:00-9:00 and
                        ' the original for 12:00-13:00.
                        If newSplits.StartTime >= objTemp.StartTime And newSplits.EndTime <= objTemp.EndTime Then
                            Exit For
                        ElseIf newSplits.StartTime <= objTemp.StartTime Then
                            If newSplits.EndTime > objTemp.StartTime Then
                                If newSplits.EndTime <= objTemp.EndTime Then
                                    newSplits.EndTime = objTemp.StartTime
                                    AddSplit(mDayPHParts, newSplits, "", True, False, "")
                                Else
                                    objClone = _comodMain.Clone(newSplits)
                                    objClone.EndTime = objTemp.StartTime
                                    newSplits.StartTime = objTemp.EndTime
                                    AddSplit(mDayPHParts, newSplits, "", True, False, "")
                                    AddSplit(mDayPHParts, objClone, "", True, False, "")
                                End If
                            Else
                                AddSplit(mDayPHParts, newSplits, "", True, False, "")
                            End If
                            Exit For
                        Else
                            ' A split running past this one has its start moved to this one's end.
                            ' It is added only at the last existing split; otherwise the loop
                            ' checks it against the next one.
                            If newSplits.EndTime > objTemp.EndTime Then
                                If newSplits.StartTime < objTemp.EndTime Then
                                    newSplits.StartTime = objTemp.EndTime
                                End If
                                If iCount = ShiftRef.Splits.Count - 1 Then AddSplit(mDayPHParts, newSplits, "", True, False, "")
                            Else
                                newSplits.EndTime = objTemp.StartTime
                                AddSplit(mDayPHParts, newSplits, "", True, False, "")
                            End If
                        End If
                    Next
                End If

            Catch ex As Exception

            End Try

        Next

        ' Raised once, after all records are processed.
        RaiseEvent BackupRosterStrip(Me, Nothing)
    End Sub

    Private Sub tsmiCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ShiftRef Is Nothing Then Exit Sub

        CopyToClipboard()

        ' The clear runs even if the copy found nothing visible to put on the clipboard.
        ClearInternal(False, mDayPHParts, True, True)
        RaiseEvent BackupRosterStrip(Me, Nothing)
    End Sub

#End Region
End Class
End Namespace

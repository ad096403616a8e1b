Imports SolriNia.Core
Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits UserControl

#Region "Menu Events"
    ''' <summary>
    ''' Occurs when the openshift is changed to open until close.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub tsmiOpenUntilClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The selected split is reset before split 0 is marked, so when the selection is split 0
        ' it still ends up marked. With one split only split 0 is marked; with more, the last
        ' split is marked too.
        If Me.ShiftRef.Splits.Count > 0 Then
            Me.ShiftRef.Splits(Me.mAction.StartIndex).EndShiftType = ShiftEndType.NORMAL
            Me.ShiftRef.Splits(0).EndShiftType = ShiftEndType.FROM_OPEN_UNTIL_CLOSE

            If Me.ShiftRef.Splits.Count > 1 Then
                Me.ShiftRef.Splits(Me.ShiftRef.Splits.Count - 1).EndShiftType = ShiftEndType.FROM_OPEN_UNTIL_CLOSE

            End If

            Me.SplitEndType = modEnums.enmSplitEnds.NORMAL

            ' The strip is repainted and both events are raised only after the splits have been
            ' changed, so handlers see the new end types.
            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

            RaiseEvent BackupRosterStrip(Me, Nothing)  'raise the event

        End If

    End Sub
    ''' <summary>
    ''' Occurs when the opentershift is changed to open until NEXT required period.
    ''' </summary>
    Private Sub tsmiOpenUntilRequired_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Me.ShiftRef.Splits.Count > 0 Then
            Me.ShiftRef.Splits(Me.mAction.StartIndex).EndShiftType = ShiftEndType.NORMAL
            Me.ShiftRef.Splits(0).EndShiftType = ShiftEndType.FROM_OPEN_UNTIL_REQUIRED

            ' Computed even for a single split but only used when there are at least two.
            Dim iNext As Integer = Me.GetNextValidSplitIndex()

            If Me.ShiftRef.Splits.Count > 1 Then
                Me.ShiftRef.Splits(iNext).EndShiftType = ShiftEndType.FROM_OPEN_UNTIL_REQUIRED

            End If

            Me.SplitEndType = modEnums.enmSplitEnds.NORMAL

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

            RaiseEvent BackupRosterStrip(Me, Nothing)  'raise the event

        End If

    End Sub

    ''' <summary>
    ''' Occurs when the user clicks the insert row menu option 
    ''' </summary>
    Private Sub tsmiInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiInsertRow.Click

        ' The backup event is raised after the insert event, once its handlers have run.
        RaiseEvent InsertRow(Me)

        RaiseEvent BackupRosterStrip(Me, Nothing)

    End Sub
    ''' <summary>
    ''' Occurs when the user clicks the copy across roster sub menu.
    ''' </summary>
    Private Sub tsmiCopyAcross_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        RaiseEvent CopyAcrossRosterClicked(Me)

        RaiseEvent BackupRosterStrip(Me, Nothing)

    End Sub
    ''' <summary>
    ''' Occurs when the user clicks the insert into sub menu.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub tsmiInsertIntoShift_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not Me.ShiftRef Is Nothing AndAlso Me.mAction.StartIndex <= Me.ShiftRef.Splits.Count - 1 Then

            Dim prdInsert As clPeriod = Me.GetSpan(Me.mAction.StartIndex, Me.mInit.ShiftDate)

            ' Only periods longer than 60 minutes can be split; a period of exactly 60 minutes
            ' gets the message.
            If prdInsert.Minutes > 60 Then

                Dim myRoleInfo As frmInsertInto.clRoleInfo

                Dim lvList As New List(Of frmInsertInto.clRoleInfo)
                Dim lvPos As Integer = 0

                ' Indexes into msRoleList, mcolRoleText and mcolRoleFill by the mbRoleVisible
                ' position, so those lists must be at least as long as mbRoleVisible. Only visible
                ' roles that pass RoleMeetsPHRule for the selected span are offered.
                If Not Me.mbRoleVisible Is Nothing Then
                    For lvPos = 0 To Me.mbRoleVisible.Length - 1
                        If mbRoleVisible(lvPos) = True AndAlso Me.RoleMeetsPHRule(lvPos, Me.GetSpan(Me.mAction.StartIndex, Me.mInit.ShiftDate)) Then
                            myRoleInfo = New frmInsertInto.clRoleInfo
                            myRoleInfo.Name = Me.msRoleList(lvPos).Name
                            myRoleInfo.ForeColour = Me.mcolRoleText(lvPos)
                            myRoleInfo.BackColour = Me.mcolRoleFill(lvPos)

                            lvList.Add(myRoleInfo)

                        End If

                    Next

                End If

                Dim lvMinutes As Integer

                ' Without a read callback the dialog starts at 0 minutes. Without a save callback
                ' the chosen minutes are not kept for next time.
                If Not Me.mcbReadLastInsertIntoMinutes Is Nothing Then
                    lvMinutes = Me.mcbReadLastInsertIntoMinutes.Invoke()

                End If

                Dim frmRole As New frmInsertInto(lvList, prdInsert, lvMinutes, Me.mInit.EndX)

                frmRole.ShowDialog(Me)

                If frmRole.RetCancelled = False Then
                    '                 New split to be tacked on the end of the shift
                    Dim tsplit As SolriNia.Core.Split = New SolriNia.Core.Split
                    ' The remainder split starts where the inserted period ends and keeps the
                    ' selected split's old end. For example, a 09:00–17:00 split with start 12:00
                    ' and 30 minutes becomes 09:00–12:00, then the new role 12:00–12:30, then
                    ' 12:30–17:00.
                    tsplit.StartTime = (frmRole.RetStartTime + frmRole.RetMinutes).ToDate(Me.mInit.ShiftDate, False)
                    tsplit.EndTime = Me.ShiftRef.Splits(Me.mAction.StartIndex).EndTime
                    Me.ShiftRef.Splits(Me.mAction.StartIndex).EndTime = frmRole.RetStartTime.ToDate(Me.mInit.ShiftDate, False)

                    ' Each split insert needs an msInvalid entry at the same index so the two
                    ' lists stay aligned. The remainder copies the department and role of the
                    ' split it was cut from.
                    Me.ShiftRef.Splits.Insert(Me.mAction.StartIndex + 1, tsplit)
                    Me.msInvalid.Insert(Me.mAction.StartIndex + 1, "")
                    Me.DeptIndex(Me.mAction.StartIndex + 1) = Me.DeptIndex(Me.mAction.StartIndex)
                    Me(Me.mAction.StartIndex + 1) = Me(Me.mAction.StartIndex)

                    ' With no role name, only the remainder is inserted, so the chosen minutes
                    ' between the two splits are covered by no split.
                    If frmRole.RetRoleName <> "" Then
                        'split that is being inserted - 
                        Dim newsplit As SolriNia.Core.Split = New SolriNia.Core.Split
                        newsplit.StartTime = frmRole.RetStartTime.ToDate(Me.mInit.ShiftDate, False)
                        newsplit.EndTime = (frmRole.RetStartTime + frmRole.RetMinutes).ToDate(Me.mInit.ShiftDate, False)

                        ' Inserting at the same index again pushes the remainder one place down,
                        ' giving the order original, inserted role, remainder.
                        Me.ShiftRef.Splits.Insert(Me.mAction.StartIndex + 1, newsplit)
                        Me.DeptIndex(Me.mAction.StartIndex + 1) = Me.DeptIndex(Me.mAction.StartIndex)
                        Me(Me.mAction.StartIndex + 1) = Me.GetRoleIndex(frmRole.RetRoleName)
                        Me.msInvalid.Insert(Me.mAction.StartIndex + 1, "")

                    End If

                    lvMinutes = frmRole.RetMinutes

                    If Not Me.mcbSaveLastInsertIntoMinutes Is Nothing Then
                        Me.mcbSaveLastInsertIntoMinutes.Invoke(lvMinutes)

                    End If

                    Me.Refresh()

                    RaiseEvent SelectionChanged(Me)

                    RaiseEvent BackupRosterStrip(Me, Nothing)

                End If
                frmRole.Dispose()

            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, "This period can not be split.", MsgBoxStyle.OkOnly, Nothing)
                Exit Sub

            End If

        End If

    End Sub


#End Region

#Region "Shift End Functions"
    ''' <summary>
    ''' sets this row to be the first patient
    ''' </summary>
    Private Sub tsmiFromFirstPatient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiFromFirstPatient.Click

        If Me.ShiftRef.Splits.Count > 0 Then

            Me.ShiftRef.Splits(Me.mAction.StartIndex).EndShiftType = ShiftEndType.NORMAL

            ' Split 0 is marked only when PrintSplitDetails returns True. Otherwise it keeps its
            ' old end type, unless it was the selected split and was just reset to NORMAL.
            If PrintSplitDetails(Me.ShiftRef.Splits, 0, Me.mInit.ShiftDate, modEnums.enmSplitEnds.FIRST_PATIENT) Then
                Me.ShiftRef.Splits(0).EndShiftType = ShiftEndType.FIRST_PATIENT

            End If

            Me.SplitEndType = modEnums.enmSplitEnds.NORMAL

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

            RaiseEvent BackupRosterStrip(Me, Nothing)  'raise the event

        End If

    End Sub
    '''<summary>
    ''' Sets the specified row to be the first patient period until close of trading
    ''' </summary>
    Private Sub tsmiFromPatientUntilClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Me.ShiftRef.Splits.Count > 0 Then
            Me.ShiftRef.Splits(Me.mAction.StartIndex).EndShiftType = ShiftEndType.NORMAL
            Me.ShiftRef.Splits(0).EndShiftType = ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE

            If Me.ShiftRef.Splits.Count > 1 Then
                Me.ShiftRef.Splits(Me.ShiftRef.Splits.Count - 1).EndShiftType = ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE

            End If

            Me.SplitEndType = modEnums.enmSplitEnds.NORMAL

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

            RaiseEvent BackupRosterStrip(Me, Nothing)  'raise the event

        End If

    End Sub
    ''' <summary>
    ''' sets this row to be the FIRST PATIENT until NEXT required FROM row
    ''' </summary>
    Private Sub tsmiFromPatientUntilRequired_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Same steps as the open-until-required handler, using the first-patient end types.
        If Me.ShiftRef.Splits.Count > 0 Then
            Me.ShiftRef.Splits(Me.mAction.StartIndex).EndShiftType = ShiftEndType.NORMAL
            Me.ShiftRef.Splits(0).EndShiftType = ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED

            Dim iNext As Integer = Me.GetNextValidSplitIndex()

            If Me.ShiftRef.Splits.Count > 1 Then
                Me.ShiftRef.Splits(iNext).EndShiftType = ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED

            End If

            Me.SplitEndType = modEnums.enmSplitEnds.NORMAL

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)

            RaiseEvent BackupRosterStrip(Me, Nothing)  'raise the event

        End If

    End Sub
#End Region

#Region "Shift End Checks"
    ''' <summary>
    ''' SafeChecks to see if the item isnt nothing, else returns "" incase it errors out
    ''' </summary>
    ''' <param name="Item">the row to check its not nothing</param>
    ''' <returns>the string representation of the content</returns>
    ''' <remarks>used for not-null checking when doing like equality checks</remarks>
    Public Function SafeCheck(ByVal Item As Object) As String
        ' Nothing gives an empty string, so callers can compare text without a null check.
        If Item Is Nothing Then
            Return ""
        Else
            Return Item.ToString
        End If
    End Function

#End Region

#Region "Read / Save Shifts"
    ''' <summary>
    ''' returns the index of the mobile clock mark that lies under the given X/Y coordinate
    ''' </summary>
    ''' <param name="x">X coordinate of the mouse</param>
    ''' <param name="y">Y coordinate of the mouse</param>
    ''' <returns>the index of the mobile clock mark under the given x and y coordinate, or -1 if there is none</returns>
    Private Function PointIsOverMobileClockIndex(ByVal x As Integer, ByVal y As Integer) As Integer
        Dim iResult As Integer
        Dim iHigh As Integer
        Dim iPos As Integer


        ' Returns -1 when there are no clock marks. Only mobile marks are hit-tested, and the
        ' first match in array order wins.
        If Not Me.mClockMarks Is Nothing Then
            iHigh = Me.mClockMarks.Count - 1

            For iPos = 0 To iHigh

                If Me.mClockMarks(iPos).IsMobile = False Then
                    Continue For

                End If

                ' The hit box spans 4 pixels either side of the mark's offset, inclusive. For
                ' example, offset 100 accepts x from 96 to 104, with y from 2 to 10.
                If x >= Me.mClockMarks(iPos).Offset - 4 AndAlso x <= Me.mClockMarks(iPos).Offset + 4 Then

                    If y >= 2 AndAlso y <= 10 Then

                        iResult = iPos
                        Return iResult

                    End If


                End If

            Next


        End If

        iResult = -1
        Return iResult

    End Function
#End Region

End Class

End Namespace

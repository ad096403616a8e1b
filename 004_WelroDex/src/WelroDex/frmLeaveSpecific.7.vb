' Saves and redisplays per-day leave for one staff member on the leave form. RefreshLeaveGrid
' fills one roster strip per day from the LeaveDates entries of the selected staff, starting at
' the request dated LastPayDate2, and tags each strip with its request id. ApplyLeaveDates reads
' the strips back with the same start index. It turns each non-empty strip into a new LeaveDates
' entry and flags the entries of emptied days for deletion. Both rely on LeaveRequests,
' _rosterStrips and LeaveDates keeping their positions between the two calls.
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    ' Repeats PortalLeaveRequestId of frmLeaveSpecific.vb (line 56), the copy that is built.
#If False Then
    Public Property PortalLeaveRequestId As String
#End If

    ''' <summary>
    ''' When a capture is running, SaveInfo runs inside a waiting overlay; the Using block disposes
    ''' the overlay even if SaveInfo throws.
    ''' </summary>
    Private Sub SaveLeaveInfo(ByVal sender As Object, ByVal e As EventArgs)
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using wo As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                SaveInfo()
            End Using
        Else
            SaveInfo()
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when the user cancels the negative-balance warning, and in that case it
    ''' returns before LeaveDates is touched; otherwise it rebuilds entries from the strips and
    ''' returns True.
    ''' </summary>
    Private Function ApplyLeaveDates(ByVal staffCode As String, ByVal pShowMessages As Boolean, Optional ByVal strip As Integer = -1) As Boolean
        Dim staffPos As Integer
        Dim staffName As String
        Dim count As Integer
        Dim saveLeave As Boolean
        Dim gRow As Integer
        Dim PayRate As Single, RoleId As String, grp As clGroups.clGroup, AccrualPos As Integer
        Dim reqPos As Integer
        Dim stripCol As Integer
        Dim newStartTime As Date
        Dim newPd As clPeriod
        Dim newNewLeave As modSubmitted.clShiftStruct
        Dim newRosterHourEntry As clSubmitted.clPaidSplit
        Dim splitPeriod As clPeriod
        Dim newDayLeave As clsLeaveDates.clsLeaveDate, existingEntry As clsLeaveDates.clsLeaveDate
        Dim daysReduced As Integer

        count = 0
        saveLeave = True
        staffName = ""
        If pShowMessages Then
            ' Starts at row 1, so row 0 of the grid is never read as data.
            For gRow = 1 To Me.grdLeaveInfo.Rows.Count - 1
                RoleId = CStr(Me.grdLeaveInfo.Item(gRow, CStr(GetLookupValue(774632))))
                PayRate = CSng(CDbl(Me.grdLeaveInfo.Item(gRow, StringTable.StringTable.GetMessageText(774650))))
                grp = CType(Me.grdLeaveInfo.GetUserData(gRow, CStr(GetLookupValue(774632))), clGroups.clGroup)
                ' staffPos depends only on staffCode, not on the row, so every name added to the
                ' warning is the same staff member's.
                staffPos = App.RosterHelpers.CurrentStaff.IndexOf(staffCode, True)
                ' The value is rounded to the group's accrual decimals before the sign test, so
                ' with 2 decimals a value of -0.004 rounds to zero and raises no warning.
                If Math.Round(PayRate, _comodFiles.Groups.Current.RoundAccrualsToDP) < 0 Then
                    If grp IsNot Nothing Then
                        AccrualPos = grp.IndexOfAccrual(RoleId)
                        If AccrualPos <> -1 Then
                            If Not String.IsNullOrEmpty(RoleId) Then
                                If Not grp.Accruals(AccrualPos).AllowNegativeBalance Then
                                    staffName = staffName & App.RosterHelpers.CurrentStaff(staffPos).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, True, False) & CStr(GetLookupValue(4994)) & RoleId & CStr(GetLookupValue(774680)) & Format(PayRate, CStr(GetLookupValue(4932))) & CStr(GetLookupValue(242186))
                                End If
                            End If
                        End If
                    End If
                End If
            Next gRow
            If staffName <> "" Then
                ' Only OK keeps saveLeave True; Cancel or closing the dialog stops the save.
                saveLeave = (MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(774708) & staffName & CStr(GetLookupValue(4824)), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, Nothing) = DialogResult.OK)
            End If
        End If
        If Not saveLeave Then Return saveLeave

        ' If no request has LastPayDate2 as its date, count stays 0 and strip 0 maps to the first
        ' request, as in RefreshLeaveGrid.
        For reqPos = 0 To Me.LeaveRequests.Count - 1
            If Me.LeaveRequests(reqPos).Date = Me.LastPayDate2 Then
                count = reqPos
                Exit For
            End If
        Next reqPos

        For daysReduced = 0 To Me._rosterStrips.Length - 1
            ' Strips past the last request have no date to map to, so the loop ends there.
            If daysReduced + count > Me.LeaveRequests.Count - 1 Then Exit For
            newStartTime = Me.LeaveRequests(daysReduced + count).Date
            If Me._rosterStrips(daysReduced).SplitCount > 0 Then
                ' The first split always seeds the shift, whatever its role type; later splits are
                ' added only when they carry a role type.
                newPd = New clPeriod(CType(Me._rosterStrips(daysReduced).GetSplit(0), clPeriod).StartTime, Me._rosterStrips(daysReduced).GetSplit(0).EndTime)
                newNewLeave = New modSubmitted.clShiftStruct(New clSubmitted.clPaidSplit(newPd, Me._rosterStrips(daysReduced).RoleType(0), Me._rosterStrips(daysReduced).Department(0), "", False, False, Nothing))
                If Me._rosterStrips(daysReduced).SplitCount > 1 Then
                    For stripCol = 1 To Me._rosterStrips(daysReduced).SplitCount - 1
                        If Me._rosterStrips(daysReduced).RoleType(stripCol) <> "" Then
                            splitPeriod = New clPeriod(Me._rosterStrips(daysReduced).GetSplit(stripCol).StartTime, CType(Me._rosterStrips(daysReduced).GetSplit(stripCol), clPeriod).EndTime)
                            newRosterHourEntry = New clSubmitted.clPaidSplit(splitPeriod, Me._rosterStrips(daysReduced).RoleType(stripCol), Me._rosterStrips(daysReduced).Department(stripCol), "", False, False, Nothing)
                            newNewLeave.AddMinutes(newRosterHourEntry, False)
                        End If
                    Next stripCol
                End If
                If newNewLeave.ContainedSplits.Count > 0 Then
                    newDayLeave = New clsLeaveDates.clsLeaveDate(staffCode, newStartTime, newNewLeave)
                    ' The Tag holds the ReqId that RefreshLeaveGrid stored when it loaded this
                    ' strip.
                    If Me._rosterStrips(daysReduced).Tag IsNot Nothing AndAlso IsNumeric(Me._rosterStrips(daysReduced).Tag) Then
                        newDayLeave.ReqId = CLng(CDbl(Me._rosterStrips(daysReduced).Tag))
                    End If
                    ' A non-zero portal id always overrides the tag: Tag 12 with portal id 40
                    ' gives 40, while Tag 12 with portal id 0 keeps 12.
                    If newDayLeave.ReqId = 0 OrElse Val(Me.PortalLeaveRequestId) <> 0 Then
                        newDayLeave.ReqId = CLng(Val(Me.PortalLeaveRequestId))
                    End If
                    ' The new entry is added alongside any existing entry for the same date and is
                    ' marked as kept.
                    Me.LeaveDates.Add(newDayLeave)
                    newDayLeave.DeleteThisDate = False
                End If
            Else
                ' A strip with no splits means the day was cleared, so only the first existing
                ' entry for that date and staff is flagged for deletion.
                For Each existingEntry In Me.LeaveDates
                    If existingEntry.getDateOfLeave = newStartTime And existingEntry.getStaffCode = staffCode Then
                        existingEntry.DeleteThisDate = True
                        Exit For
                    End If
                Next
            End If
        Next daysReduced

        Return saveLeave
    End Function

    Private Sub RefreshLeaveGrid()
        Dim loopDateCol As Integer
        Dim insertDate As Date
        Dim loopDayCol As Integer
        Dim tmpNextDate As Date
        Dim staffCode As String
        Dim rolesForStaff As List(Of String)
        Dim departmentsForStaff As List(Of String)
        Dim lastDateCol As Integer
        Dim lastDayCol As Integer
        Dim newPeriods As List(Of clPeriod)
        Dim existingEntry As clsLeaveDates.clsLeaveDate
        Dim existing As clRoster.clSplit
        Dim lastSplit As Integer
        Dim splitCount As Integer
        Dim RowTotal As Single
        Dim negativeAtStart As Boolean

        negativeAtStart = False
        loopDateCol = 0
        insertDate = Me.LastPayDate2
        ' With no staff selected, the strips and labels are left as they are.
        If Me.cboStaff(False) < 0 Then Return

        For loopDayCol = 0 To Me.LeaveRequests.Count - 1
            ' If LastPayDate2 matches no request, the loop ends with loopDayCol equal to Count, so
            ' the strips start from the first request, as ApplyLeaveDates does.
            If Me.LeaveRequests(loopDayCol).Date = insertDate Then Exit For
        Next
        loopDateCol = If(loopDayCol < Me.LeaveRequests.Count, loopDayCol, 0)
        tmpNextDate = insertDate

        staffCode = CStr(Me.cboStaff.KeyValue(Me.cboStaff(False)))
        rolesForStaff = Me.AvailableRolesForStaff(staffCode, True)
        departmentsForStaff = Me.AvailableDeptsForStaff(staffCode)

        lastDateCol = rolesForStaff.Count - 1
        For loopDayCol = 0 To lastDateCol
            ' Only the text before the first "~" is kept, so "NURSE~2" becomes "NURSE", matching
            ' the plain role names the strips compare against.
            rolesForStaff(loopDayCol) = rolesForStaff(loopDayCol).Split(New Char() {"~"c})(0)
        Next

        lastDayCol = Me._rosterStrips.Length - 1
        For loopDayCol = 0 To lastDayCol
            tmpNextDate = tmpNextDate.AddDays(loopDayCol)
            ' Index Count-1 and any later index fall to the Else branch, so trailing strips repeat
            ' the date of the last request.
            If loopDayCol + loopDateCol < Me.LeaveRequests.Count - 1 Then
                tmpNextDate = Me.LeaveRequests(loopDayCol + loopDateCol).Date
            Else
                tmpNextDate = Me.LeaveRequests(Me.LeaveRequests.Count - 1).Date
            End If
            ' These day parts, which depend on public and local holidays, lay out the strip for
            ' Clear, the role and department hiding, and AddSplit alike.
            newPeriods = _comodMain.GetDaysParts(tmpNextDate, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)

            'Clear the leave rows
            Me._rosterStrips(loopDayCol).Clear(newPeriods, False, False)
            Me.DateLabels(loopDayCol).Text = Format(tmpNextDate, StringTable.StringTable.GetMessageText(773986))
            Me._rosterStrips(loopDayCol).HideUnavailableRoles(rolesForStaff, newPeriods)
            Me._rosterStrips(loopDayCol).HideUnavailableDepts(departmentsForStaff)

            'Find corresponding Leave Request
            If Me.LeaveDates.Count > 0 Then
                ' Every matching entry not flagged for deletion adds its splits, so the Tag ends
                ' up holding the ReqId of the last such entry that has splits.
                For Each existingEntry In Me.LeaveDates
                    If tmpNextDate.Date = existingEntry.getDateOfLeave.Date And staffCode = existingEntry.getStaffCode Then
                        If Not existingEntry.DeleteThisDate Then
                            If existingEntry.getLeaveShiftStruct.ContainedSplits IsNot Nothing Then
                                For Each existing In existingEntry.getLeaveShiftStruct.ContainedSplits
                                    Me._rosterStrips(loopDayCol).AddSplit(newPeriods, existing.Span, existing.RoleType, "", existing.Department, False, modEnums.enmSplitEnds.NORMAL, negativeAtStart, False, "")
                                    Me._rosterStrips(loopDayCol).Tag = existingEntry.ReqId
                                Next
                            End If
                        End If
                    End If
                Next
            End If

            'add hours to header
            RowTotal = 0
            lastSplit = Me._rosterStrips(loopDayCol).SplitCount - 1
            For splitCount = 0 To lastSplit
                ' Each split adds its hours, minus one break when breaks are on and it is longer
                ' than the threshold: a 480-minute split with threshold 300 and a 30-minute break
                ' gives 8 - 0.5 = 7.5.
                RowTotal += CType(Me._rosterStrips(loopDayCol).GetSplit(splitCount), clPeriod).Minutes / 60
                If _comodFiles.SiteSettings.Breaks.Use Then
                    If CType(Me._rosterStrips(loopDayCol).GetSplit(splitCount), clPeriod).Minutes > _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then
                        RowTotal -= _comodFiles.SiteSettings.Breaks.InsertMinutes / 60
                    End If
                End If
            Next

            Me.HoursLabels(loopDayCol).Text = Format(RowTotal, StringTable.StringTable.GetMessageText(17134))
        Next loopDayCol

        ' Totals are recalculated once, after every strip has been refilled.
        Me.CalculateLeaveTotals()
    End Sub

    Private Sub OnCloseClick(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub FormPaint(ByVal sender As Object, ByVal e As EventArgs)
        ' Painting the strips is delegated entirely to PaintFormStrips.
        Me.PaintFormStrips()
    End Sub

End Class
End Namespace

' Summarises and declines staff leave requests shown in the request grid. GetLeaveinfoString turns
' leave dates into an HTML summary and totals the minutes on leave. Declining starts at the button
' handler, which runs PerformDecline either inline under a waiting overlay or through a progress
' dialog. PerformDecline checks the flagged rows and asks for confirmation. It then sends portal
' declines through DeclinePortalLeaveRequest and availability updates for rows in the excluded
' status, and finally rebuilds and refilters the grids.
Imports WelroDex.Cloud.Sportal
Imports WelroDex.Cloud.Session
Imports C1.Win.C1FlexGrid
Imports Helpers2
Imports MessageDialogs
Imports AppSettings
Imports GridRowUtilities

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Global.Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

    ''' <summary>
    ''' Builds one HTML fragment for each leave date that has splits, and adds up the minutes on
    ''' leave for dates not marked for deletion. TotalMinutesOnLeave is written only when some text
    ''' was produced, so when no date has splits the caller's value is left as it was.
    ''' </summary>
    Function GetLeaveinfoString(ByVal AllReqList As List(Of clsLeaveDates.clsLeaveDate), _
                                     ByRef TotalMinutesOnLeave As Integer, _
                                     Optional ByVal ListOfChangedDates As List(Of clsLeaveDates.clsLeaveDate) = Nothing) _
                                   As String

        Dim strHTML As String = ""
        Dim NumMins As Integer = 0
        For Each x In AllReqList
            Dim intTot As Integer = x.getLeaveShiftStruct.ContainedSplits.Count
            If intTot > 0 Then
                strHTML &= "On " & x.getDateOfLeave.ToString("dddd d MMM")
                'Sort the leave into roletype order:
                Dim srtListRolx As New clUnSortedList(Of String, List(Of clRoster.clSplit))
                ' Groups the date's splits by role type so each role gets its own time range and
                ' hours in the text.
                For digt As Integer = 0 To intTot - 1
                    Dim strRoleType = x.getLeaveShiftStruct.ContainedSplits(digt).RoleType
                    If srtListRolx.ContainsKey(strRoleType) = False Then srtListRolx.Add(strRoleType, New List(Of clRoster.clSplit))
                    srtListRolx.Item(strRoleType).Add(x.getLeaveShiftStruct.ContainedSplits(digt))
                Next
                For irm As Long = 0 To srtListRolx.Count - 1

                    Dim strRoleType = srtListRolx.Keys(irm)
                    Dim firstSpl As clRoster.clSplit = srtListRolx.Item(strRoleType).Item(0)
                    Dim LastSpl = srtListRolx.Item(strRoleType).Item(srtListRolx.Item(strRoleType).Count - 1)
                    Dim NumMinsOnLeave As Integer = 0
                    Dim tot As Integer = srtListRolx.Item(strRoleType).Count - 1
                    ' Minutes are summed over every split in the group, and a break is then taken
                    ' off once per role group. For example, 480 minutes with breaks on, a
                    ' 360-minute threshold and 30 break minutes gives 450, shown as "7.5 hours".
                    For irm2 As Integer = 0 To tot
                        NumMinsOnLeave += srtListRolx.Item(strRoleType).Item(irm2).Span.Minutes
                    Next
                    'If we have included a break then... Subtract the break!
                    If SiteSettings.Breaks.Use _
                    AndAlso NumMinsOnLeave > SiteSettings.Breaks.InsertWhenLongerThan Then
                        'Subtract the break
                        NumMinsOnLeave -= SiteSettings.Breaks.InsertMinutes
                    End If
                    ' Deleted dates still appear in the text with their hours, but their minutes
                    ' are left out of the total.
                    If x.DeleteThisDate = False Then
                        NumMins += NumMinsOnLeave
                    End If
                    ' The range runs from the start of the first split added to the group until
                    ' the end of the last one, so any gaps between splits lie inside the printed
                    ' range.
                    strHTML &= " from " & firstSpl.Span.StartTime.ToString
                    strHTML &= " until " & LastSpl.Span.EndTime.ToString
                    strHTML &= " as a " & strRoleType & " (" & Format(NumMinsOnLeave / 60, "0.0") & " hours)"
                    If irm < srtListRolx.Count - 1 Then
                        strHTML &= " and " & " "
                    End If
                Next
                If x.DeleteThisDate Then
                    strHTML &= " will be <b>deleted</b></p>"
                Else
                    ' A date is reported as changed when the changed list holds an entry with the
                    ' same staff code and leave date.
                    If ListOfChangedDates IsNot Nothing Then
                        For Each y In ListOfChangedDates
                            If x.getStaffCode = y.getStaffCode _
                            AndAlso x.getDateOfLeave = y.getDateOfLeave Then
                                strHTML &= " will be <b>changed</b></p>"
                            End If
                        Next
                    End If
                End If
                strHTML &= "</p>"
            End If
        Next
        If strHTML <> "" Then TotalMinutesOnLeave = NumMins
        Return strHTML

    End Function

    Sub DeclinePortalLeaveRequest(Optional ByVal Rowindex As Integer = -1)

        Dim strReasonForRejection As String

        If Not modSportal.SiteUsingPortal(GetSportalSiteCode()) Then
            Exit Sub
        End If
        ' The reason is sent to the server with each declined request. An empty answer stops the
        ' whole decline before any row is touched.
        strReasonForRejection = SkinModule.PromptInput("OPTIONAL: Please type in any reason you may wish to supply for declining the request", "Decline request", CStr(LookupString(687960)))
        If strReasonForRejection = "" Then
            MessageBoxCompat.ShowMessage(Me, CStr(LookupString(688030)), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        Dim FromIndex As Integer
        Dim ToIndex As Integer
        ' With the default of -1, every grid row from 1 to the last is considered. A given index
        ' limits the loop to that one row.
        ToIndex = grdRequests.Rows.Count - 1
        FromIndex = 1
        If Rowindex <> -1 Then
            ToIndex = Rowindex
            FromIndex = Rowindex
        End If
        ' Rows are walked from the bottom up because RemoveItem shifts the indices of the rows
        ' below the one removed.
        For idig As Integer = ToIndex To FromIndex Step -1
            If CBool(grdRequests(idig, "EasternCode")) _
            AndAlso grdRequests.Rows(idig).Visible _
            AndAlso grdRequests(idig, "Status") <> _excludedStatus Then
                Dim strPID As String = grdRequests(idig, "ID").ToString
                ' Rows whose cell holds this text are dropped from the grid without a server call.
                ' Other rows are removed only when the status update succeeds, so rows that fail
                ' stay visible.
                If grdRequests(idig, CStr(LookupString(114424))).ToString.Contains(StringTable.StringTable.GetMessageText(576372)) Then
                    grdRequests.RemoveItem(idig)
                ElseIf Send_UpdateLeaveRequestStatus(Me, CInt(strPID), _
                        CStr(LookupString(23586)), _
                        "", strReasonForRejection, True, DisableChangesToDataOnServer) Then
                    grdRequests.RemoveItem(idig)
                End If
            End If
        Next

        Dim sw As New Stopwatch
        sw.Start()
        ' After the per-row updates, the portal's queued batch commands are run under a modal
        ' progress dialog.
        Dim RunBatch As System.Threading.ThreadStart = AddressOf PortalLeaveCallbacks.Instance.RunBatchCommandsFirst
        Dim dlgProgress As New ProgressDlg(CStr(LookupString(687742)), RunBatch, True)
        SkinModule.SkinFormAndFitScreen(dlgProgress, True)
        dlgProgress.ShowDialog()
        sw.Stop()

    End Sub

    Sub PerformDecline()

        ' Every row flagged in the EasternCode column counts toward the number shown in the
        ' confirmation, whatever its status.
        Dim SelRows As List(Of Row) = GridRowHelper.FindRowsWithColumnFlag(grdRequests, "EasternCode", True)
        Dim NumDeclined As Integer = SelRows.Count

        Dim HasRowsToDecline As Boolean = False
        Dim HasExcludedRows As Boolean = False

        Dim West As Integer
        Dim East As Integer

        If NumDeclined > 0 Then
            West = 0
            East = SelRows.Count - 1
            ' The scan stops once both kinds of row have been seen, since only these two flags are
            ' needed.
            For idig As Integer = West To East
                If grdRequests(SelRows(idig).Index, "Status") = _excludedStatus Then
                    HasExcludedRows = True
                ElseIf grdRequests(SelRows(idig).Index, "Status") <> _excludedStatus Then
                    HasRowsToDecline = True
                End If
                If HasRowsToDecline And HasExcludedRows Then
                    Exit For
                End If
            Next
        Else
            MessageBoxCompat.ShowMessage(Me, "Sorry: you must select some rows to DECLINE", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' DefaultButton2 makes No the default answer, so pressing Enter cancels.
        If MessageBoxCompat.ShowMessage(Me, CStr(LookupString(688214)) & NumDeclined.ToString & StringTable.StringTable.GetMessageText(686674), _
                MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.Yes Then
            Exit Sub
        End If

        ' Declines run first and skip rows in the excluded status, so those rows are still in the
        ' grid when the availability update reads the selection.
        If HasRowsToDecline Then
            DeclinePortalLeaveRequest(-1)
        End If
        If HasExcludedRows Then
            UpdateSportalAvailabilityForSelected(grdRequests, StringTable.StringTable.GetMessageText(23586))
        End If

        ' The grids are rebuilt and reloaded after the changes so that removed or updated rows
        ' reflect the current filters.
        _filtersApplied = True
        _gridsReady = True
        InitRequestGrids()
        LoadRequestsGrid(True, True)
        ApplyFilters()

    End Sub

    Private Sub DeclineButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles butDecline.Click
        ' The button is disabled while the work runs so a second click cannot start another
        ' decline. It is enabled again when either path returns.
        butDecline.Enabled = False
        If ControlHelpers.CaptureInProgress Then
            Using overlay As New ControlHelpers.WaitingOverlay(Me)
                PerformDecline()
            End Using
        Else
            Dim DeclineWork As System.Threading.ThreadStart = AddressOf PerformDecline
            Call New ProgressDlg("Processing leave declines...", DeclineWork, False).ShowDialog()
        End If
        butDecline.Enabled = True
    End Sub

End Class
End Namespace

' Approves the portal leave requests ticked in grdRequests and merges them into the global leave
' dates. Selected grid rows are filtered by their decision flags, and their keys are joined into a
' filter on _leaveTable. The matching rows get decision columns copied back from the grid. Each
' request is then applied to a cloned working set of leave dates, optionally trimmed around public
' holidays or weekends, and its resulting leave is collected per request id. The work is done on a
' copy of _comodMain.gLeaveDates and written back before the portal status updates, batch
' commands, save and roster rebuild.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits Form

#Region "Portal Leave Requests"

    ''' <summary>
    ''' Does nothing when server changes are disabled or the site code from GetSportalSiteCode does
    ''' not use the portal. Otherwise it always finishes by saving leave and regenerating the
    ''' roster, even if no request survives the filtering.
    ''' </summary>
    Public Sub ApprovePortalLeaveRequest(Optional ByVal RowIndex As Integer = -1)
        'Approve the selected portal leave requests and merge them into the leave dates

        'Nothing is sent while changes to the server are disabled
        If modSession.DisableChangesToDataOnServer Then Exit Sub
        If Not modSportal.SiteUsingPortal(GetSportalSiteCode()) Then Exit Sub

        ' dtRequests stays Nothing unless the key filter matches at least one row of _leaveTable,
        ' and every later request step is guarded on it.
        Dim dtRequests As DataTable = Nothing
        ' dtLeave refers to the same table object as _leaveTable, so Select reads the form's
        ' current leave table.
        Dim dtLeave As DataTable = _leaveTable
        Dim strFilter As String = ""
        Dim blnAnySelected As Boolean = False
        Dim gridDT As DataTable = Nothing
        Dim dCheckDate As Date

        'Make list of selected rows
        Dim sRows As List(Of C1.Win.C1FlexGrid.Row) = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdRequests, CStr(LookupString(320574)), True)
        ' The flagged rows are put in the order defined by the shared comparer before the loop
        ' visits them.
        sRows.Sort(AddressOf PortalLeaveCallbacks.Instance.CompareRowsByIndexCopy)

        For nRow As Integer = 0 To sRows.Count - 1
            Dim gridRow As Integer = sRows(nRow).Index

            ' Rows whose status column equals _excludedStatus are skipped entirely and do not
            ' count as a selection.
            If grdRequests(gridRow, CStr(LookupString(178570))) <> _excludedStatus Then
                blnAnySelected = True

                ' A row whose column text contains this message text is removed from the grid and
                ' contributes no key.
                If grdRequests(gridRow, CStr(LookupString(114424))).ToString().Contains(StringTable.StringTable.GetMessageText(67582)) Then
                    grdRequests.RemoveItem(gridRow)
                Else
                    Dim dRowFrom As Date = CDate(grdRequests(gridRow, CStr(LookupString(67464))))
                    Dim dRowTo As Date = CDate(grdRequests(gridRow, CStr(LookupString(67484))))
                    Dim blnRowSelected As Boolean = CBool(grdRequests(gridRow, CStr(LookupString(682660))))
                    Dim blnCurrentSet As Boolean = CBool(grdRequests(gridRow, CStr(LookupString(682780))))
                    Dim blnProposedSet As Boolean = CBool(grdRequests(gridRow, StringTable.StringTable.GetMessageText(682844)))
                    Dim blnApproveSet As Boolean = CBool(grdRequests(gridRow, StringTable.StringTable.GetMessageText(682734)))
                    Dim sCurrent As String = grdRequests(gridRow, CStr(LookupString(683510))).ToString()
                    Dim sProposed As String = grdRequests(gridRow, StringTable.StringTable.GetMessageText(683548)).ToString()
                    Dim blnKeep As Boolean = True
                    Dim sKey As String = CStr(grdRequests(gridRow, StringTable.StringTable.GetMessageText(682916)))

                    ' An approve flag always keeps the row. Otherwise a set current or proposed
                    ' flag whose decision text matches the compared string drops it, and any other
                    ' combination keeps it. For example, approve False with current True and
                    ' matching text removes the row.
                    If blnApproveSet Then
                        blnKeep = True
                    ElseIf blnCurrentSet AndAlso sCurrent = StringTable.StringTable.GetMessageText(86720) Then
                        blnKeep = False
                    ElseIf blnProposedSet AndAlso sProposed = CStr(LookupString(86720)) Then
                        blnKeep = False
                    End If

                    If blnKeep Then
                        ' Each kept key is followed by the separator string, and the trailing
                        ' separator is trimmed after the loop.
                        strFilter &= sKey & CStr(LookupString(21468))
                    Else
                        grdRequests.RemoveItem(gridRow)
                    End If
                End If
            End If
        Next 'nRow

        ' If every flagged row was excluded by status, nothing is merged, saved or regenerated.
        If Not blnAnySelected Then Exit Sub

        ' The filter is empty when every selected row was removed from the grid. dtRequests then
        ' stays Nothing and only the write-back, batch run and save below take place.
        If strFilter <> "" Then
            'Trim off the last separator
            strFilter = Strings.Left(strFilter, strFilter.Length - 1)
            ' Strings.Left drops exactly one character, so the separator is expected to be one
            ' character long. For keys 12 and 15 the list becomes "12", separator, "15", wrapped
            ' in the prefix and suffix strings.
            strFilter = CStr(LookupString(16838)) & strFilter & StringTable.StringTable.GetMessageText(16844)

            'Filter selected requests
            Dim drSelected() As DataRow = dtLeave.Select(CStr(LookupString(686792)) & strFilter)
            If drSelected.Length > 0 Then
                ' CopyToDataTable throws on an empty array, so it runs only when at least one row
                ' matched.
                dtRequests = drSelected.CopyToDataTable()
            End If
        End If

        ' gridDT is the same object as dtRequests, so the columns and values set through it are
        ' the ones the request loop reads later.
        gridDT = dtRequests

        If gridDT IsNot Nothing Then
            'Add the decision columns
            gridDT.Columns.Add(CStr(LookupString(683510)))
            gridDT.Columns.Add(CStr(LookupString(683548)))
            gridDT.Columns.Add(CStr(LookupString(682734)), GetType(Boolean))
            gridDT.Columns.Add(CStr(LookupString(682780)), GetType(Boolean))
            gridDT.Columns.Add(StringTable.StringTable.GetMessageText(682844), GetType(Boolean))
            gridDT.Columns.Add(CStr(LookupString(67372)))

            'Copy the decisions from the grid
            For Each gridRowData As Object In gridDT.Rows
                Dim sReqKey As String = gridRowData(LookupString(67428)).ToString()
                ' FindRow searches the key column from row 1. A result of zero or less leaves the
                ' default decisions set just below.
                Dim nGridRow As Integer = grdRequests.FindRow(sReqKey, 1, grdRequests.Cols.IndexOf(CStr(LookupString(682916))), False, True, False)
                ' These defaults apply to a request row that has no matching grid row: both
                ' decisions get the default text and all three flags are False.
                Dim sCurrentDecision As String = CStr(LookupString(86720))
                Dim sProposedDecision As String = StringTable.StringTable.GetMessageText(86720)
                Dim blnApproveFlag As Boolean = False
                Dim blnCurrentFlag As Boolean = False
                Dim blnProposedFlag As Boolean = False

                If nGridRow > 0 Then
                    sCurrentDecision = CStr(grdRequests(nGridRow, CStr(LookupString(683510))))
                    sProposedDecision = CStr(grdRequests(nGridRow, StringTable.StringTable.GetMessageText(683548)))
                    blnApproveFlag = CBool(grdRequests(nGridRow, StringTable.StringTable.GetMessageText(682734)))
                    blnCurrentFlag = CBool(grdRequests(nGridRow, StringTable.StringTable.GetMessageText(682780)))
                    blnProposedFlag = CBool(grdRequests(nGridRow, StringTable.StringTable.GetMessageText(682844)))
                End If

                gridRowData(LookupString(683510)) = sCurrentDecision
                gridRowData(LookupString(683548)) = sProposedDecision
                gridRowData(StringTable.StringTable.GetMessageText(682734)) = blnApproveFlag
                gridRowData(LookupString(682780)) = blnCurrentFlag
                gridRowData(StringTable.StringTable.GetMessageText(682844)) = blnProposedFlag
            Next 'gridRowData
        End If

        ' Clearing gridDT only drops the alias; dtRequests keeps the added columns and values.
        gridDT = Nothing

        Dim watch As New Stopwatch()
        watch.Start()

        ' Requests are applied to a clone, so gLeaveDates is unchanged until the working set is
        ' written back after the loop.
        Dim workLeaveDates As clsLeaveDates = _comodMain.Clone(Of clsLeaveDates)(_comodMain.gLeaveDates)

        Dim arrNewRequests As New List(Of String)
        Dim arrUpdatedRequests As New List(Of String)
        ' Holds the collected leave per request id. Keys are strings, so they sort as text, for
        ' example "10" before "9".
        Dim sl As New SortedList(Of String, List(Of clsLeaveDates.clsLeaveDate))
        Dim arrProcessed As New List(Of String)
        Dim arrReplaced As New List(Of String)

        If dtRequests IsNot Nothing AndAlso dtRequests.Rows.Count > 0 Then

            ' The working leave dates are put in the comparer's order before any request is merged
            ' into them.
            workLeaveDates.Sort(AddressOf PortalLeaveCallbacks.Instance.CompareLeaveDatesByDate)

            For nRequest As Integer = 0 To dtRequests.Rows.Count - 1
                Dim dr As DataRow = dtRequests.Rows(nRequest)

                Dim sStaffCode As String = dr(CStr(LookupString(67442))).ToString()
                Dim sLeaveType As String = CStr(dr(StringTable.StringTable.GetMessageText(67560)))
                Dim dStartDate As Date = CDate(dr(CStr(LookupString(67464))))
                Dim dEndDate As Date = CDate(dr(StringTable.StringTable.GetMessageText(67484)))
                ' blnAdd is True only when this column equals the lookup string. blnOverwrite is
                ' always True for this call.
                Dim blnAdd As Boolean = (dr(CStr(LookupString(67514))) = LookupString(12138))
                Dim blnOverwrite As Boolean = True
                Dim sReqId As String = CStr(dr(CStr(LookupString(67428))))

                'All rows of this request
                Dim dtRequestRows As DataTable = dtRequests.Select(StringTable.StringTable.GetMessageText(686814) & sReqId & StringTable.StringTable.GetMessageText(32296)).CopyToDataTable()

                Dim blnProposedRow As Boolean = CBool(dr(CStr(LookupString(682844))))
                Dim sCurrentDec As String = CStr(dr(CStr(LookupString(683510))))
                Dim sProposedDec As String = CStr(dr(StringTable.StringTable.GetMessageText(683548)))
                Dim blnApproveRow As Boolean = CBool(dr(StringTable.StringTable.GetMessageText(682734)))
                Dim blnCurrentRow As Boolean = CBool(dr(StringTable.StringTable.GetMessageText(682780)))

                ' Merges this request's rows into the working set before any trimming below.
                modSportal.AddLeaveRequstsToLeaveDates(Me, dtRequestRows, False, workLeaveDates)

                ' When any of the request's rows matches this filter, the first row's value is
                ' stored on dr and the request is logged as updated. The rest of the loop is then
                ' skipped, so no templates, trimming or sl entry, and no portal status below,
                ' apply to it.
                If dtRequestRows.Select(CStr(LookupString(686834))).Length > 0 Then
                    dr(CStr(LookupString(67372))) = dtRequestRows.Rows(0)(StringTable.StringTable.GetMessageText(686878))
                    arrUpdatedRequests.Add(CStr((sReqId & StringTable.StringTable.GetMessageText(33444)) + dr(CStr(LookupString(67372)))))
                    Continue For
                End If

                ' For a new request, the value taken from the first request row is written to dr
                ' as well, so the notice message can show it.
                arrNewRequests.Add(sReqId)
                dr(CStr(LookupString(67372))) = dtRequestRows.Rows(0)(CStr(LookupString(686878)))

                'Get all shift templates for this staffcode
                Dim aryShiftTemplates As New List(Of clStaffExt.clShiftTemplate)
                ' The site's leave template setting chooses where shift templates come from.
                ' ProcessLeaveRequests runs only when the staff member has at least one template,
                ' and a successful run records the id once in arrProcessed.
                If _comodFiles.SiteSettings.LeaveTemplate.Use Then
                    aryShiftTemplates = App.RosterHelpers.BuildShiftTemplates(sStaffCode)
                Else
                    aryShiftTemplates = RosterRules2.StaffRosterHelpers.GetStaffShiftTemplates(sStaffCode)
                End If

                If aryShiftTemplates.Count > 0 Then
                    Dim arrMessages As List(Of String) = Nothing
                    If App.RosterHelpers.ProcessLeaveRequests(Me, workLeaveDates, sStaffCode, sLeaveType, dStartDate, dEndDate, arrMessages, blnAdd, blnOverwrite, CLng(sReqId)) Then
                        If Not arrProcessed.Contains(sReqId) Then
                            arrProcessed.Add(sReqId)
                        End If
                    End If
                End If

                'Remove or trim existing leave of this staff member around public holidays
                If blnProposedRow Then
                    ' Walks backwards so that RemoveAt does not shift entries that have not been
                    ' checked yet. Only this staff member's leave is touched.
                    If sProposedDec = StringTable.StringTable.GetMessageText(684382) Then
                        For nLeave As Integer = workLeaveDates.Count - 1 To 0 Step -1

                            If workLeaveDates(nLeave).getStaffCode <> sStaffCode Then Continue For

                            Dim arrPHols As New List(Of clPubHols.Entry)
                            Dim sPHols As String = Nothing
                            ' A leave day that PHolOverlap reports as overlapping a holiday is
                            ' removed outright, and its request id is recorded once in arrReplaced
                            ' for the status message.
                            If modSportal.PHolOverlap(CStr(DateToString(workLeaveDates(nLeave).getDateOfLeave)), CStr(DateToString(workLeaveDates(nLeave).getDateOfLeave)), sPHols, arrPHols, False) Then

                                If Not String.IsNullOrEmpty(CStr(workLeaveDates(nLeave).ReqId)) Then
                                    If Not arrReplaced.Contains(CStr(workLeaveDates(nLeave).ReqId)) Then
                                        arrReplaced.Add(CStr(workLeaveDates(nLeave).ReqId))
                                    End If
                                End If
                                workLeaveDates.RemoveAt(nLeave)

                            Else

                                Dim dDate As Date = workLeaveDates(nLeave).getDateOfLeave
                                ' On days PHolOverlap does not report, a public holiday entry for
                                ' the date, if any, is used to cut the leave's shift splits around
                                ' each of its day parts.
                                Dim PH As clPubHols.Entry = _comodFiles.PubHols.PubHolEntry(dDate)
                                Dim shiftStruct As modSubmitted.clShiftStruct = CType(GetLeaveShiftStruct(workLeaveDates(nLeave)), modSubmitted.clShiftStruct)

                                If PH IsNot Nothing Then
                                    For nPart As Integer = 0 To PH.rawDayParts.Count - 1
                                        Dim dayPart As clPeriod = PH.rawDayParts(nPart)

                                        ' A VB For evaluates its end value once, so a split added
                                        ' inside this loop is not revisited for the same day part.
                                        For nSplit As Integer = 0 To shiftStruct.ContainedSplits.Count - 1
                                            Dim split As clRoster.clSplit = shiftStruct.ContainedSplits(nSplit)

                                            ' A split that spans the whole part is cut in two
                                            ' around it. For example, 08:00–17:00 with a
                                            ' 12:00–13:00 part becomes 08:00–12:00 plus a new
                                            ' split 13:00–17:00 with the same department, role and
                                            ' end shift type.
                                            If split.Span.Contains(dayPart, True) Then
                                                'Split the shift around the holiday part
                                                Dim splitEnd As clTime = split.Span.EndTime
                                                split.Span.EndTime = dayPart.StartTime
                                                Dim newSplit As New clRoster.clSplit
                                                newSplit.Department = split.Department
                                                newSplit.RoleType = split.RoleType
                                                newSplit.EndShiftType = split.EndShiftType
                                                newSplit.Span = New clPeriod(dayPart.EndTime, splitEnd)
                                                shiftStruct.ContainedSplits.Add(newSplit)
                                            ElseIf split.Span.EndTime <= dayPart.EndTime AndAlso split.Span.StartTime < dayPart.StartTime Then
                                                If split.Span.EndTime > dayPart.StartTime Then
                                                    split.Span.EndTime = dayPart.StartTime
                                                End If
                                            ElseIf split.Span.EndTime > dayPart.EndTime AndAlso split.Span.StartTime >= dayPart.StartTime Then
                                                If split.Span.StartTime < dayPart.EndTime Then
                                                    split.Span.StartTime = dayPart.EndTime
                                                End If
                                            End If

                                            ' This only clears the local reference; the split
                                            ' stays in ContainedSplits.
                                            split = Nothing
                                        Next 'nSplit
                                    Next 'nPart
                                End If 'PH IsNot Nothing

                            End If
                        Next 'nLeave
                    End If
                End If 'blnProposedRow

                'Remove existing leave of this staff member that covers weekends
                If blnCurrentRow Then
                    ' With the current decision matching, each leave day of this staff member that
                    ' NoOfWeekends counts as a weekend is removed and its request id recorded
                    ' once. Iteration runs backwards for the same reason as above.
                    If sCurrentDec = StringTable.StringTable.GetMessageText(684382) Then
                        For nExisting As Integer = workLeaveDates.Count - 1 To 0 Step -1

                            If workLeaveDates(nExisting).getStaffCode <> sStaffCode Then Continue For
                            If modSportal.NoOfWeekends(workLeaveDates(nExisting).getDateOfLeave, workLeaveDates(nExisting).getDateOfLeave) <= 0 Then Continue For

                            If Not String.IsNullOrEmpty(CStr(workLeaveDates(nExisting).ReqId)) Then
                                If Not arrReplaced.Contains(CStr(workLeaveDates(nExisting).ReqId)) Then
                                    arrReplaced.Add(CStr(workLeaveDates(nExisting).ReqId))
                                End If
                            End If
                            workLeaveDates.RemoveAt(nExisting)

                        Next 'nExisting
                    End If
                End If 'blnCurrentRow

                If sl Is Nothing Then sl = New SortedList(Of String, List(Of clsLeaveDates.clsLeaveDate))

                'Skip if requestId already added
                If sl.ContainsKey(sReqId) Then Continue For

                'Keep the leave of this request within the requested dates
                Dim reqLeaveDates As List(Of clsLeaveDates.clsLeaveDate) = workLeaveDates.getLeaveFromRequestId(CLng(sReqId))
                ' Keeps only this staff member's entries dated from the start date to the end date
                ' inclusive, compared by date alone. For a 3–5 March request, entries on 2 March
                ' and 6 March are dropped and a 5 March entry at 18:00 stays.
                If reqLeaveDates IsNot Nothing Then
                    For nDate As Integer = reqLeaveDates.Count - 1 To 0 Step -1
                        If reqLeaveDates(nDate).getStaffCode = sStaffCode Then
                            dCheckDate = reqLeaveDates(nDate).getDateOfLeave
                            If Date.Compare(dCheckDate.Date, dStartDate.Date) < 0 Then
                                reqLeaveDates.RemoveAt(nDate)
                            Else
                                dCheckDate = reqLeaveDates(nDate).getDateOfLeave
                                If Date.Compare(dCheckDate.Date, dEndDate.Date) > 0 Then
                                    reqLeaveDates.RemoveAt(nDate)
                                End If
                            End If
                        Else
                            reqLeaveDates.RemoveAt(nDate)
                        End If
                    Next 'nDate
                End If

                ' Because of the key check above, only the first row with a given request id is
                ' stored here. Later rows with that id still run the merge and trimming steps but
                ' add nothing.
                sl.Add(sReqId, reqLeaveDates)

            Next 'nRequest

            ' If any request matched the notice filter, a message is shown first, then one line
            ' per such row built from its columns and the start and end dates. Otherwise the grid
            ' is unbound and cut to a single row.
            Dim drNotices() As DataRow = dtRequests.Select(StringTable.StringTable.GetMessageText(686834))
            If drNotices.Length > 0 Then
                ShowMessage(Me, LookupString(686898))

                Dim sMsg As String = ""
                For nNotice As Integer = 0 To drNotices.Length - 1
                    Dim drNotice As DataRow = drNotices(nNotice)
                    sMsg &= (drNotice(StringTable.StringTable.GetMessageText(272256)) & StringTable.StringTable.GetMessageText(4832) & drNotice(CStr(LookupString(67372))) & LookupString(4832) & drNotice(CStr(LookupString(67464))) & LookupString(63582) & drNotice(CStr(LookupString(67484))) & StringTable.StringTable.GetMessageText(12150)).ToString()
                Next 'nNotice

                ShowMessage(Me, sMsg, LookupString(687102))
            Else
                grdRequests.DataSource = Nothing
                grdRequests.Rows.Count = 1
            End If

            ' The endpoint batch list is emptied before the status updates for this pass are sent.
            modSportal.EndPointBatchList.Clear()

            'Report the status of each request to the portal
            For nReq As Integer = 0 To sl.Count - 1
                Dim nMinutes As Integer = 0
                Dim sEndPointReqID As String = sl.Keys(nReq)
                Dim EndPointLeaveDates As List(Of clsLeaveDates.clsLeaveDate) = sl.Values(nReq)
                ' nMinutes starts at zero and is read back after this call. For example, 450
                ' minutes is formatted as 7.5 hours with the lookup format.
                Dim sLeaveInfo As String = GetLeaveinfoString(EndPointLeaveDates, nMinutes, Nothing)
                Dim sStatusMsg As String = ""

                ' Requests that still have leave text get one status containing the text, the
                ' hours and a timestamp. The rest get the other status, whose message depends on
                ' their membership in arrProcessed and arrReplaced.
                If sLeaveInfo <> "" Then
                    sLeaveInfo = CStr(LookupString(687634)) & sLeaveInfo
                    sLeaveInfo = sLeaveInfo & StringTable.StringTable.GetMessageText(687704) & Format(nMinutes / 60, CStr(LookupString(17134))) & StringTable.StringTable.GetMessageText(242170)
                    sStatusMsg = sStatusMsg & CStr(LookupString(12150)) & sLeaveInfo & StringTable.StringTable.GetMessageText(687516) & Format(Now, StringTable.StringTable.GetMessageText(687582))
                    ' The final argument is always False here, because the method exits at the
                    ' start when server changes are disabled.
                    modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(sEndPointReqID), StringTable.StringTable.GetMessageText(23612), "", sStatusMsg, False, modSession.DisableChangesToDataOnServer)
                Else
                    If arrProcessed.Contains(sEndPointReqID) Then
                        sStatusMsg = CStr(LookupString(687118))
                    End If

                    If arrReplaced.Contains(sEndPointReqID) Then
                        If sStatusMsg <> "" Then
                            sStatusMsg &= CStr(LookupString(12150))
                        End If
                        sStatusMsg &= CStr(LookupString(687284))
                    End If

                    ' For an id in both lists, the message is the processed text, a separator, the
                    ' replaced text, this closing text and then the timestamp. An id in neither
                    ' list gets only the timestamp part.
                    If arrReplaced.Contains(sEndPointReqID) OrElse arrProcessed.Contains(sEndPointReqID) Then
                        sStatusMsg &= CStr(LookupString(687406))
                    End If

                    sStatusMsg = sStatusMsg & CStr(LookupString(687516)) & Format(Now, CStr(LookupString(687582)))
                    modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(sEndPointReqID), StringTable.StringTable.GetMessageText(23586), "", sStatusMsg, False, modSession.DisableChangesToDataOnServer)
                End If
            Next 'nReq

        End If 'dtRequests has rows

        ' The global leave gets its own copy of the working set, so later changes to
        ' workLeaveDates do not reach it.
        _comodMain.gLeaveDates = _comodMain.Clone(Of clsLeaveDates)(workLeaveDates)

        ' While a capture is in progress, batch commands run synchronously under a waiting
        ' overlay. Otherwise they run through a modal progress dialog using the shared callback.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                ProcessBatchCommands()
            End Using
        Else
            Dim sProgressTitle As Object = LookupString(687742)
            Dim threadStart As System.Threading.ThreadStart = AddressOf PortalLeaveCallbacks.Instance.RunBatchCommandsFirst
            Dim frmProgress As Form = New ProgressDlg(CStr(sProgressTitle), threadStart, True)
            Helpers2.SkinModule.SkinFormAndFitScreen(frmProgress, True)
            CType(frmProgress, ProgressDlg).ShowDialog()
            watch.Stop()
        End If

        'Save and rebuild the leave roster
        dCheckDate = Now
        ' The save year comes from the current clock, not from the leave dates. Approving in
        ' December for January leave still saves under the current year.
        Dim nYear As Integer = dCheckDate.Year
        _comodMain.SaveLeaveDates(nYear.ToString(), Nothing, Nothing)

        ' LeaveDates receives a separate clone of the working set, and the roster is rebuilt from
        ' that state.
        LeaveDates = _comodMain.Clone(Of clsLeaveDates)(workLeaveDates)

        GenerateLeaveRoster()

    End Sub

#End Region

End Class
End Namespace

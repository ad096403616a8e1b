' Builds a SQL query from string-table fragments, runs it on the Sportal server and returns the
' leave requests as a DataTable, or just a count when CountOnly is set. A second method takes such
' a table and turns each qualifying request into one leave date per day. It can insert breaks into
' long days using the site break settings in _comodFiles. It adds each day to the given
' clsLeaveDates and writes an outcome back into the row. When asked, it also sends one status
' update per request to Sportal, and ProcessBatchCommands is called once after all rows are
' handled.
Imports WelroDex.Cloud.Session

Namespace WelroDex
    Partial Module modSportal

        ''' <summary>
        ''' The query text is built by concatenation, so fragment order matters: a header (full or
        ''' count), fixed clauses, an optional terminated-staff clause, a status clause with the
        ''' list made from StatusCodes, the site code, and a closing fragment.
        ''' </summary>
        Public Function Get_LeaveRequestsFromSportal(StatusCodes As List(Of String), Optional IncludeTerminated As Boolean = False, Optional CountOnly As Boolean = False, Optional LoadActioned As Boolean = False) As DataTable
            ' The third constructor argument evaluates to 600000.
            Dim S As New clsSportalAPI(WhichSportalServer, True, 60 * 1000 * 10)

            Dim d = _comodFiles.PubHols
            Dim SQL As String = ""
            Dim StList As String = StringTable.StringTable.GetMessageText(64024)
            ' MakeSqlSelList turns StatusCodes into the fragment appended right after the status
            ' clause further down.
            StList = MakeSqlSelList(StatusCodes)
            ' A full query is assembled from twenty header fragments; a count query uses a single
            ' one, and everything after this block is shared by both.
            If Not CountOnly Then
                SQL = StringTable.StringTable.GetMessageText(65008)
                SQL &= StringTable.StringTable.GetMessageText(65096)
                SQL &= StringTable.StringTable.GetMessageText(65152)
                SQL &= StringTable.StringTable.GetMessageText(65210)
                SQL &= StringTable.StringTable.GetMessageText(65264)
                SQL &= StringTable.StringTable.GetMessageText(65396)
                SQL &= StringTable.StringTable.GetMessageText(65424)
                SQL &= StringTable.StringTable.GetMessageText(65482)
                SQL &= StringTable.StringTable.GetMessageText(65556)
                SQL &= StringTable.StringTable.GetMessageText(65690)
                SQL &= StringTable.StringTable.GetMessageText(65816)
                SQL &= StringTable.StringTable.GetMessageText(65876)
                SQL &= StringTable.StringTable.GetMessageText(65972)
                SQL &= StringTable.StringTable.GetMessageText(66100)
                SQL &= StringTable.StringTable.GetMessageText(66166)
                SQL &= StringTable.StringTable.GetMessageText(66212)
                SQL &= StringTable.StringTable.GetMessageText(66366)
                SQL &= StringTable.StringTable.GetMessageText(66516)
                SQL &= StringTable.StringTable.GetMessageText(66702)
                SQL &= StringTable.StringTable.GetMessageText(67070)
            Else
                SQL = StringTable.StringTable.GetMessageText(64048)
            End If
            SQL &= StringTable.StringTable.GetMessageText(64114)
            SQL &= StringTable.StringTable.GetMessageText(64216)
            SQL &= StringTable.StringTable.GetMessageText(64302)
            ' The extra clause is appended only when IncludeTerminated is False, so passing True
            ' widens the result.
            If Not IncludeTerminated Then SQL &= StringTable.StringTable.GetMessageText(64500)
            ' LoadActioned chooses which fragment precedes the status list and adds one more
            ' fragment after it.
            If LoadActioned Then
                SQL = SQL & StringTable.StringTable.GetMessageText(67098) & StList
                SQL &= StringTable.StringTable.GetMessageText(67154)
            Else
                SQL = SQL & StringTable.StringTable.GetMessageText(64556) & StList
            End If
            If Debugger.IsAttached Then
                Command()
                SQL = SQL & StringTable.StringTable.GetMessageText(64604) & SiteCodeForSportal() & StringTable.StringTable.GetMessageText(32296)
            Else
                ' SiteCodeForSportal's value is embedded directly in the query text between two
                ' fragments.
                SQL = SQL & StringTable.StringTable.GetMessageText(64604) & SiteCodeForSportal() & StringTable.StringTable.GetMessageText(32296)
            End If

            SQL &= StringTable.StringTable.GetMessageText(67266)
            ' The closing fragment is added only for the full query; the count query ends with the
            ' fragment before it.
            If Not CountOnly Then
                SQL &= StringTable.StringTable.GetMessageText(67310)
            End If
            ' TryCast yields Nothing when the API result is not a DataTable, and
            ' AddLeaveRequstsToLeaveDates returns at once on Nothing.
            Return TryCast(S.RunAPIQuery(SQL, clsSportalAPI_Base.eApiCallType.SQLQuery, clsSportalAPI_Base.eReturnAs.VbDatatable, 2), DataTable)
        End Function

        Public Sub AddLeaveRequstsToLeaveDates(ParentForm As Form, DT As DataTable, UpdateSportalAsUpdated As Boolean, LeaveDateList As clsLeaveDates)
            If DT Is Nothing Then Exit Sub
            Dim UpdatesAdded As New List(Of String)
            Dim TempDt As DataTable = DT
            ' The result column is removed and re-added so each call starts with an empty String
            ' column; TempDt refers to the same table as DT, not a copy.
            If TempDt.Columns.Contains(StringTable.StringTable.GetMessageText(67372)) Then TempDt.Columns.Remove(StringTable.StringTable.GetMessageText(67372))
            TempDt.Columns.Add(StringTable.StringTable.GetMessageText(67372))
            TempDt.Columns(TempDt.Columns.Count - 1).DataType = GetType(String)
            TempDt = Nothing

            For Each R As DataRow In DT.Rows

                ' Rows are processed only when their status, upper-cased, equals one of three
                ' string-table values; every other row is skipped untouched.
                If Not (R(StringTable.StringTable.GetMessageText(67392)).ToString.ToUpper = StringTable.StringTable.GetMessageText(67422) _
                    Or UCase(R(StringTable.StringTable.GetMessageText(67392)).ToString) = StringTable.StringTable.GetMessageText(52328) _
                    Or R(StringTable.StringTable.GetMessageText(67392)).ToString.ToUpper = StringTable.StringTable.GetMessageText(23586)) Then
                    Continue For
                End If

                ' These assignments convert the row values implicitly; ReqIdNo is later passed
                ' through CLng and CInt, so it must hold a number.
                Dim ReqIdNo As String = R(StringTable.StringTable.GetMessageText(67428))
                Dim StaffNo As String = R(StringTable.StringTable.GetMessageText(67442))
                Dim LeaveStart As Date = R(StringTable.StringTable.GetMessageText(67464))
                Dim LeaveEnd As Date = R(StringTable.StringTable.GetMessageText(67484))
                ' The timestamps are formatted and re-parsed, and the results are appended after
                ' each day's formatted date to build MergedStart and MergedEnd.
                Dim dLeaveStart As Date = CDate(LeaveStart.ToString(StringTable.StringTable.GetMessageText(67500)))
                Dim dLeaveEnd As Date = CDate(LeaveEnd.ToString(StringTable.StringTable.GetMessageText(67500)))
                Dim LeaveDur As TimeSpan = dLeaveEnd - dLeaveStart
                ' A zero-length request whose column matches the given value gets 7.6 hours (456
                ' minutes) added to its end, e.g. 09:00 to 09:00 becomes 09:00 to 16:36.
                If LeaveDur.TotalMinutes = 0 Then
                    If R(StringTable.StringTable.GetMessageText(67514)) = StringTable.StringTable.GetMessageText(12132) Then
                        dLeaveEnd = dLeaveEnd.AddHours(7.6)
                    End If
                End If

                ' DateDiff counts day boundaries and the loop runs from 0 to LeaveDays inclusive,
                ' so a same-day request gives one day and a Monday to Wednesday request gives
                ' three.
                Dim LeaveDays As Integer = DateDiff(DateInterval.Day, LeaveStart, LeaveEnd)

                For D As Integer = 0 To LeaveDays
                    Dim CurDate As Date = LeaveStart.AddDays(D)

                    Dim MergedStart As Date = CDate(Format(CurDate, StringTable.StringTable.GetMessageText(67538)) & StringTable.StringTable.GetMessageText(4832) & dLeaveStart)
                    Dim MergedEnd As Date = CDate(Format(CurDate, StringTable.StringTable.GetMessageText(67538)) & StringTable.StringTable.GetMessageText(4832) & dLeaveEnd)

                    Dim dur As Integer = DateDiff(DateInterval.Minute, MergedStart, MergedEnd)

                    Dim Breaks As New List(Of clSubmitted.clPaidSplit)
                    Dim bs As modSubmitted.clShiftStruct

                    ' Splitting happens only when the custom auto-break option and site breaks are
                    ' both on and the day is longer than the threshold; otherwise the day is one
                    ' part.
                    If _comodFiles.GarviDex.Custom.ApplyAutoBreakOnPortalLeave AndAlso _comodFiles.SiteSettings.Breaks.Use AndAlso dur > _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then
                        'split the leave into parts with a break inserted between them.
                        Dim SplitStart As Date = MergedStart
                        ' Example: dur 456, threshold 300, break 30 gives breakCount 1 and parts
                        ' of at most 270 minutes. The first part covers minutes 0 to 270 and the
                        ' second starts at 300, clipped to end at 456, for 426 paid minutes.
                        Dim breakCount As Integer = dur \ _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan
                        Dim LeaveMaxMinutes As Integer = _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan - _comodFiles.SiteSettings.Breaks.InsertMinutes

                        For BrCount As Integer = 0 To breakCount
                            Dim BreakSplit As New clSubmitted.clPaidSplit
                            ' Clipping keeps the last part from running past the day's merged end.
                            Dim SplitEnd As Date = SplitStart.AddMinutes(LeaveMaxMinutes)
                            If SplitEnd > MergedEnd Then SplitEnd = MergedEnd
                            With BreakSplit
                                .RoleType = R(StringTable.StringTable.GetMessageText(67560))
                                .Department = If(Not IsDBNull(R(StringTable.StringTable.GetMessageText(44968))), R(StringTable.StringTable.GetMessageText(44968)), "")
                                .Span = New clPeriod(CurDate.Date, SplitStart, SplitEnd)
                            End With
                            Breaks.Add(BreakSplit)

                            SplitStart = SplitEnd.AddMinutes(_comodFiles.SiteSettings.Breaks.InsertMinutes)
                            ' The loop can stop early once no time remains, so there may be fewer
                            ' than breakCount + 1 parts.
                            If SplitStart >= MergedEnd Then Exit For
                        Next

                        ' Breaks always holds at least one part because the loop body runs for
                        ' BrCount 0. The first part seeds the shift and the others are added with
                        ' AddShiftMinutes.
                        bs = New modSubmitted.clShiftStruct(Breaks(0))
                        For i As Integer = 1 To Breaks.Count - 1
                            AddShiftMinutes(bs, Breaks(i), False)
                        Next
                    Else
                        Dim LeaveSplit As New clSubmitted.clPaidSplit
                        With LeaveSplit
                            .RoleType = R(StringTable.StringTable.GetMessageText(67560))
                            .Department = If(IsDBNull(R(StringTable.StringTable.GetMessageText(44968))), "", R(StringTable.StringTable.GetMessageText(44968)))
                            .Span = New clPeriod(CurDate.Date, MergedStart, MergedEnd)
                        End With
                        bs = New modSubmitted.clShiftStruct(LeaveSplit)
                    End If

                    ' One leave date is made per staff member per day, tagged with the request id.
                    Dim LeaveDate As New clsLeaveDates.clsLeaveDate(StaffNo, CurDate.Date, bs)
                    LeaveDate.ReqId = CLng(ReqIdNo)

                    ' There are three outcomes: the day has zero minutes, the day is newly added,
                    ' or LeaveDatesAddIfNew returns False. Each writes a result and a status into
                    ' the row, and later days of the same request overwrite them.
                    If GetTotalMinutes(bs) = 0 Then
                        If UpdateSportalAsUpdated Then
                            ' UpdatesAdded ensures at most one status update per request id,
                            ' although the day loop visits a request once per day.
                            If Not UpdatesAdded.Contains(ReqIdNo) Then
                                UpdatesAdded.Add(ReqIdNo)
                                Send_UpdateLeaveRequestStatus(ParentForm, CInt(ReqIdNo), StringTable.StringTable.GetMessageText(23586), "", StringTable.StringTable.GetMessageText(67644), True, DisableChangesToDataOnServer)
                            End If
                        End If
                        R(StringTable.StringTable.GetMessageText(67372)) = StringTable.StringTable.GetMessageText(67644)
                        R(StringTable.StringTable.GetMessageText(67392)) = StringTable.StringTable.GetMessageText(23586)
                    ElseIf LeaveDatesAddIfNew(LeaveDate, LeaveDateList) Then
                        If UpdateSportalAsUpdated Then
                            If Not UpdatesAdded.Contains(ReqIdNo) Then
                                UpdatesAdded.Add(ReqIdNo)
                                Send_UpdateLeaveRequestStatus(ParentForm, CInt(ReqIdNo), StringTable.StringTable.GetMessageText(23612), "", "", True, DisableChangesToDataOnServer)
                            End If
                        End If
                        R(StringTable.StringTable.GetMessageText(67372)) = StringTable.StringTable.GetMessageText(67582)
                        R(StringTable.StringTable.GetMessageText(67392)) = StringTable.StringTable.GetMessageText(23612)
                    Else
                        If UpdateSportalAsUpdated Then
                            If Not UpdatesAdded.Contains(ReqIdNo) Then
                                UpdatesAdded.Add(ReqIdNo)
                                Send_UpdateLeaveRequestStatus(ParentForm, CInt(ReqIdNo), StringTable.StringTable.GetMessageText(23586), "", StringTable.StringTable.GetMessageText(67598), True, DisableChangesToDataOnServer)
                            End If
                        End If
                        R(StringTable.StringTable.GetMessageText(67372)) = StringTable.StringTable.GetMessageText(67598)
                        R(StringTable.StringTable.GetMessageText(67392)) = StringTable.StringTable.GetMessageText(23586)
                    End If
                Next
            Next

            ' Queued updates are processed once after every row, and only when
            ' UpdateSportalAsUpdated is True, matching the guarded sends above.
            If UpdateSportalAsUpdated Then
                ProcessBatchCommands()
            End If
        End Sub

    End Module
End Namespace

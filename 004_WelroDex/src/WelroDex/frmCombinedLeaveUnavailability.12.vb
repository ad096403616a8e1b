' Builds the rows for one of two request grids by merging leave requests and availability
' requests, fetched through modSportal, into a single DataTable whose columns copy the target
' grid's columns. LoadCurrent chooses both the fetch arguments and the target: grdRequests when it
' is set, grdConfirmedDeclinedRequests otherwise. A current leave load also works out, for each
' request, its clashes with other staff and stores them in btnShowCollisions.Tag, and the row loop
' later reads that Tag to add clash dates to the message text. The fields _leaveTable,
' _unavailabilityTable and _attachments keep results between calls, and the whole load runs under
' a lock on grdRequests.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
    Partial Public Class frmCombinedLeaveUnavailability
        Inherits Form

#Region "Grid Requests"

        ''' <summary>
        ''' Runs in three stages: fetch leave and availability data, translate each source row into
        ''' a row of one shared table, then sort and bind that table to the chosen grid. Leave rows
        ''' are added before availability rows, but the final sort by column 682702 decides the
        ''' order the user sees.
        ''' </summary>
        Public Sub DoloadRequestsGrid(ShowIfAny As Boolean, LoadCurrent As Boolean)
            ' Both grids are loaded under the lock on grdRequests, so two calls never build and
            ' bind at the same time; a second call waits until the first has finished binding.
            SyncLock grdRequests
                ' This local starts at -1 on each call, so the limit check further down passes and
                ' the limit is fetched on every current leave load.
                Dim iLeaveCountLimit As Integer = -1
                Dim bExcludeLeave As Boolean = False
                Dim bExcludeAvailability As Boolean = False
                Dim dt As DataTable = Nothing
                Dim dt2 As DataTable = Nothing
                Dim cycleReq As New List(Of String)

                ' The two checkbox states are read once, so the whole load follows one consistent
                ' choice even if the user changes a box while it runs.
                bExcludeLeave = chkExcludeLeaveBooking.Checked
                bExcludeAvailability = chkExcludeUnAvailability.Checked

                'Load new requests
                If _leaveBookingEnabled AndAlso Not bExcludeLeave Then
                    ' cycleReq is shared by the leave fetch and the availability fetch, so it is
                    ' cleared before each one to keep the two status lists apart.
                    cycleReq.Clear()
                    cycleReq.Add(StringTable.StringTable.GetMessageText(52322))
                    cycleReq.Add(StringTable.StringTable.GetMessageText(52328))
                    cycleReq.Add(StringTable.StringTable.GetMessageText(67422))
                    ' The same three status texts are sent whatever LoadCurrent is; only the last
                    ' argument, the inverse of LoadCurrent, differs between a current load and a
                    ' history load.
                    dt = modSportal.Get_LeaveRequestsFromSportal(cycleReq, False, False, Not LoadCurrent)
                    ' A current load keeps its result in _leaveTable and any other load keeps it
                    ' in _unavailabilityTable. DataTable.Copy makes a separate table, so later
                    ' changes to dt do not reach either field.
                    If LoadCurrent Then
                        _leaveTable = dt.Copy()
                        If iLeaveCountLimit < 0 Then
                            iLeaveCountLimit = modSportal.Get_LeaveCountLimit(GetSportalSiteCode())
                            ' The collisions button is shown when the site's leave count limit is
                            ' above zero.
                            btnShowCollisions.Visible = (iLeaveCountLimit > 0)
                            ' The clash scan runs only when the fetch returned at least one row.
                            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                Dim qCollisions As New SortedList(Of String, SortedList(Of String, List(Of Date)))
                                For Each dr As Object In dt.Rows
                                    Dim dtStart As Date = CDate(dr(StringTable.StringTable.GetMessageText(67464)))
                                    Dim dtEnd As Date = CDate(dr(StringTable.StringTable.GetMessageText(67484)))
                                    Dim RequestID As String = CStr(dr(StringTable.StringTable.GetMessageText(67428)))
                                    Dim StaffID As String = CStr(dr(StringTable.StringTable.GetMessageText(67442)))
                                    ' Each request is checked for clashes against existing leave
                                    ' of other staff members; only requests with at least one
                                    ' clash get an entry.
                                    Dim collisions As SortedList(Of String, List(Of Date)) = GetLeaveCollisions(dtStart, dtEnd, StaffID)
                                    If collisions.Count > 0 Then
                                        ' When a request ID appears twice, the first set of
                                        ' clashes is kept and the later one is skipped, which also
                                        ' avoids the exception SortedList.Add raises on a
                                        ' duplicate key.
                                        If Not qCollisions.ContainsKey(RequestID) Then
                                            qCollisions.Add(RequestID, collisions)
                                        End If
                                    End If
                                Next
                                ' The Tag carries the clash lookup to the row loop further down,
                                ' where it is cast back to the same nested SortedList type.
                                btnShowCollisions.Tag = qCollisions
                                btnShowCollisions.Visible = True
                            End If
                        End If
                    Else
                        _unavailabilityTable = dt.Copy()
                    End If
                Else
                    ' With leave disabled or excluded, both cached tables are cleared so no leave
                    ' data from an earlier load remains in them.
                    dt = Nothing
                    _leaveTable = Nothing
                    _unavailabilityTable = Nothing
                End If

                'Load availability
                If AvailabilityOff AndAlso Not bExcludeAvailability Then
                    cycleReq.Clear()
                    If LoadCurrent Then
                        cycleReq.Add(StringTable.StringTable.GetMessageText(52322))
                        cycleReq.Add(StringTable.StringTable.GetMessageText(52364))
                    Else
                        cycleReq.Add(StringTable.StringTable.GetMessageText(23586))
                        cycleReq.Add(StringTable.StringTable.GetMessageText(23478))
                    End If
                    ' Here the inverse of LoadCurrent is the second argument, while in the leave
                    ' fetch it is the fourth.
                    dt2 = modSportal.Get_AvailabilityRequestsFromSportal(cycleReq, Not LoadCurrent, False)
                Else
                    dt2 = Nothing
                End If

                ' ds gets one column per grid column, named by the column's caption; a column
                ' without a DataType becomes a String column. Every drNew and drAvail assignment
                ' below uses a column name from this set, so a name missing from the grid captions
                ' makes that assignment throw.
                Dim ds As New DataTable
                Dim dsColumns As DataTable = ds
                For x As Integer = 0 To grdRequests.Cols.Count - 1
                    If grdRequests.Cols(x).DataType Is Nothing Then
                        dsColumns.Columns.Add(grdRequests.Cols(x).Caption)
                    Else
                        dsColumns.Columns.Add(grdRequests.Cols(x).Caption, grdRequests.Cols(x).DataType)
                    End If
                Next
                ' dsColumns was only a second reference to ds; setting it to Nothing leaves ds and
                ' its columns in place.
                dsColumns = Nothing

                If dt IsNot Nothing Then
                    For Each dr As Object In dt.Rows
                        Dim drNew As DataRow = ds.NewRow
                        ' Column 682166 takes the request ID as it came from the source row.
                        drNew(StringTable.StringTable.GetMessageText(682166)) = dr(StringTable.StringTable.GetMessageText(67428))
                        ' Attachment lists are cached in _attachments by request ID across
                        ' loads, so each list is built once per ID.
                        If CBool(dr(StringTable.StringTable.GetMessageText(682972))) Then
                            drNew(StringTable.StringTable.GetMessageText(682142)) = StringTable.StringTable.GetMessageText(682200)
                            Dim wb As ListOfLeaveRequestAttachments = Nothing
                            ' The ContainsKey check comes before Add because Dictionary-style Add
                            ' throws on a key that is already present.
                            If Not _attachments.ContainsKey(CStr(dr(StringTable.StringTable.GetMessageText(67428)))) Then
                                wb = modSportal.Get_AttachmentsFromLeaveRequest(GetSportalSiteCode(), CStr(dr(StringTable.StringTable.GetMessageText(67428))))
                                _attachments.Add(CStr(dr(StringTable.StringTable.GetMessageText(67428))), wb)
                            Else
                                wb = _attachments(CStr(dr(StringTable.StringTable.GetMessageText(67428))))
                            End If
                        End If
                        drNew(StringTable.StringTable.GetMessageText(320574)) = False
                        drNew(StringTable.StringTable.GetMessageText(682068)) = dr(StringTable.StringTable.GetMessageText(272256))

                        ' A negative index means the staff ID from the row is not in CurrentStaff.
                        ' Missing staff and terminated staff both get message 16318 put in front
                        ' of the name column.
                        Dim staffIdx As Integer = FindStaffIndex(App.RosterHelpers.CurrentStaff, dr(StringTable.StringTable.GetMessageText(67442)).ToString(), True)
                        If staffIdx < 0 Then
                            drNew(StringTable.StringTable.GetMessageText(682068)) = StringTable.StringTable.GetMessageText(16318) + drNew(StringTable.StringTable.GetMessageText(682068))
                        ElseIf App.RosterHelpers.CurrentStaff(staffIdx).IsTerminated Then
                            drNew(StringTable.StringTable.GetMessageText(682068)) = StringTable.StringTable.GetMessageText(16318) + drNew(StringTable.StringTable.GetMessageText(682068))
                        End If

                        Dim dl As String = ""
                        Dim sl As String = ""
                        ' The shown date comes from column 683002 when it has a value, else from
                        ' column 683032, and falls back to today's date when both are DBNull.
                        Dim dtNow As Date = Now
                        Dim dtShow As Date = dtNow.Date
                        If Not IsDBNull(dr(StringTable.StringTable.GetMessageText(683002))) Then
                            dtShow = CDate(dr(StringTable.StringTable.GetMessageText(683002)))
                        ElseIf Not IsDBNull(dr(StringTable.StringTable.GetMessageText(683032))) Then
                            dtShow = CDate(dr(StringTable.StringTable.GetMessageText(683032)))
                        End If

                        ' ms starts the tooltip text with message 683078 and the shown date
                        ' formatted with 658382; clash dates and, in capture mode, the notes text
                        ' are added to it later.
                        Dim ms As String = StringTable.StringTable.GetMessageText(683078) & Format(dtShow, StringTable.StringTable.GetMessageText(658382))

                        ' UCase makes this an upper-case comparison against message 12138. When
                        ' the value matches, the line starts with message 683110 and uses date
                        ' formats 683132 and 137286; otherwise it uses format 69968 for both
                        ' dates. The same comparison fills column 682660 further down.
                        If UCase(dr(StringTable.StringTable.GetMessageText(67514)).ToString()) <> StringTable.StringTable.GetMessageText(12138) Then
                            dl = CStr(dr(StringTable.StringTable.GetMessageText(67560)))
                            ' In capture mode, a row whose 114424 value equals message 568314 gets
                            ' message 4832 in place of the bracketed 114424 value.
                            If AppSettings.ControlHelpers.CaptureInProgress AndAlso dr(StringTable.StringTable.GetMessageText(114424)) = StringTable.StringTable.GetMessageText(568314) Then
                                dl = dl & StringTable.StringTable.GetMessageText(4832)
                            Else
                                dl = dl & (StringTable.StringTable.GetMessageText(5448) + dr(StringTable.StringTable.GetMessageText(114424)) + StringTable.StringTable.GetMessageText(12150))
                            End If
                            ' Outside capture mode an extra 12150 separator is added before the
                            ' dates; in capture mode it is left out.
                            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                                dl = dl & StringTable.StringTable.GetMessageText(12150)
                            End If
                            ' Start and end dates are joined by message 63582.
                            dl = dl & Format(CDate(dr(StringTable.StringTable.GetMessageText(67464))), StringTable.StringTable.GetMessageText(69968)) & StringTable.StringTable.GetMessageText(63582)
                            dl = dl & Format(CDate(dr(StringTable.StringTable.GetMessageText(67484))), StringTable.StringTable.GetMessageText(69968))
                            drNew(StringTable.StringTable.GetMessageText(495742)) = dl
                        Else
                            dl = CStr(StringTable.StringTable.GetMessageText(683110) + dr(StringTable.StringTable.GetMessageText(67560)))
                            If AppSettings.ControlHelpers.CaptureInProgress AndAlso dr(StringTable.StringTable.GetMessageText(114424)) = StringTable.StringTable.GetMessageText(568314) Then
                                dl = dl & StringTable.StringTable.GetMessageText(4832)
                            Else
                                dl = dl & (StringTable.StringTable.GetMessageText(5448) + dr(StringTable.StringTable.GetMessageText(114424)) + StringTable.StringTable.GetMessageText(12150))
                            End If
                            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                                dl = dl & StringTable.StringTable.GetMessageText(12150)
                            End If
                            dl = dl & Format(CDate(dr(StringTable.StringTable.GetMessageText(67464))), StringTable.StringTable.GetMessageText(683132)) & StringTable.StringTable.GetMessageText(63582)
                            dl = dl & Format(CDate(dr(StringTable.StringTable.GetMessageText(67484))), StringTable.StringTable.GetMessageText(137286))
                            drNew(StringTable.StringTable.GetMessageText(495742)) = dl
                        End If

                        Dim notes As String = ""
                        Dim reply As String = ""
                        ' Notes and reply are stored as plain text made from their HTML; a DBNull
                        ' source leaves each as an empty string.
                        If Not IsDBNull(dr(StringTable.StringTable.GetMessageText(568048))) Then
                            notes = _utils.HTMLToText(dr(StringTable.StringTable.GetMessageText(568048)).ToString())
                        End If
                        If Not IsDBNull(dr(StringTable.StringTable.GetMessageText(682478))) Then
                            reply = _utils.HTMLToText(dr(StringTable.StringTable.GetMessageText(682478)).ToString())
                        End If
                        drNew(StringTable.StringTable.GetMessageText(682444)) = notes
                        drNew(StringTable.StringTable.GetMessageText(682478)) = reply
                        ' Column 681664 is blank for leave rows; only availability rows fill it.
                        drNew(StringTable.StringTable.GetMessageText(681664)) = ""
                        If Not IsDBNull(drNew(StringTable.StringTable.GetMessageText(682444))) OrElse notes <> "" Then
                            sl = sl & (StringTable.StringTable.GetMessageText(30732) & drNew(StringTable.StringTable.GetMessageText(682444)))
                        End If

                        drNew(StringTable.StringTable.GetMessageText(178570)) = dr(StringTable.StringTable.GetMessageText(67560))
                        drNew(StringTable.StringTable.GetMessageText(178582)) = dr(StringTable.StringTable.GetMessageText(683182))
                        drNew(StringTable.StringTable.GetMessageText(114424)) = dr(StringTable.StringTable.GetMessageText(114424))
                        ' The dates go through CDate so the typed grid columns receive Date values
                        ' and not raw objects.
                        drNew(StringTable.StringTable.GetMessageText(67464)) = CDate(dr(StringTable.StringTable.GetMessageText(67464)))
                        drNew(StringTable.StringTable.GetMessageText(67484)) = CDate(dr(StringTable.StringTable.GetMessageText(67484)))
                        drNew(StringTable.StringTable.GetMessageText(682660)) = (UCase(dr(StringTable.StringTable.GetMessageText(67514)).ToString()) = StringTable.StringTable.GetMessageText(12138))
                        drNew(StringTable.StringTable.GetMessageText(682916)) = dr(StringTable.StringTable.GetMessageText(67428)).ToString()
                        drNew(StringTable.StringTable.GetMessageText(682702)) = dr(StringTable.StringTable.GetMessageText(683002))
                        drNew(StringTable.StringTable.GetMessageText(566910)) = dr(StringTable.StringTable.GetMessageText(567334))
                        drNew(StringTable.StringTable.GetMessageText(682780)) = False
                        drNew(StringTable.StringTable.GetMessageText(682844)) = False

                        Dim pubhol As String = ""
                        Dim rc As Boolean = False
                        Dim rs As Boolean = False
                        Dim weekendText As String = ""
                        ' The dates are passed as strings, so CStr formats them with the current
                        ' culture. After the call pubhol and weekendText are read: a non-empty
                        ' text sets its flag, is added to extra with a 12150 separator, goes into
                        ' sl between separators, and is put in front of the reply column. With
                        ' only a public holiday found, column 682844 is True, column 682780 stays
                        ' False, and extra holds only the holiday text.
                        If modSportal.HasWeekend_Or_HasPubHols(CStr(drNew(StringTable.StringTable.GetMessageText(67464))), CStr(drNew(StringTable.StringTable.GetMessageText(67484))), pubhol, weekendText) Then
                            drNew(StringTable.StringTable.GetMessageText(682844)) = Not rs AndAlso pubhol <> ""
                            drNew(StringTable.StringTable.GetMessageText(682780)) = Not rc AndAlso weekendText <> ""
                            Dim extra As String = ""
                            If CBool(drNew(StringTable.StringTable.GetMessageText(682844))) Then
                                extra = extra & pubhol & StringTable.StringTable.GetMessageText(12150)
                            End If
                            If CBool(drNew(StringTable.StringTable.GetMessageText(682780))) Then
                                extra = extra & weekendText & StringTable.StringTable.GetMessageText(12150)
                            End If
                            sl = sl & StringTable.StringTable.GetMessageText(12150) & extra & StringTable.StringTable.GetMessageText(12150)
                            drNew(StringTable.StringTable.GetMessageText(682478)) = extra & drNew(StringTable.StringTable.GetMessageText(682478))
                        End If

                        Dim ts As List(Of clStaffExt.clShiftTemplate) = New List(Of clStaffExt.clShiftTemplate)
                        Dim smc As Integer = 0
                        ' The site's leave template setting decides where the staff member's shift
                        ' templates come from; with it on, the split count is summed over every
                        ' day of every template.
                        If _comodFiles.SiteSettings.LeaveTemplate.Use Then
                            ts = App.RosterHelpers.BuildShiftTemplates(dr(StringTable.StringTable.GetMessageText(67442)).ToString())
                            For t As Integer = 0 To ts.Count - 1
                                For xx As Integer = 0 To ts(t).Days.Count - 1
                                    smc += ts(t).Days(xx).Splits.Count
                                Next
                            Next
                        Else
                            ts = RosterRules2.StaffRosterHelpers.GetStaffShiftTemplates(dr(StringTable.StringTable.GetMessageText(67442)).ToString())
                            smc = CInt(dr(StringTable.StringTable.GetMessageText(67442)).ToString())
                        End If
                        ' Column 682734 is True only when at least one template was found and the
                        ' staff ID converts to a number above zero; CInt throws when the ID is not
                        ' numeric.
                        drNew(StringTable.StringTable.GetMessageText(682734)) = ts.Count > 0 AndAlso CInt(dr(StringTable.StringTable.GetMessageText(67442)).ToString()) > 0

                        drNew(StringTable.StringTable.GetMessageText(43298)) = dr(StringTable.StringTable.GetMessageText(43298))
                        drNew(StringTable.StringTable.GetMessageText(514416)) = dr(StringTable.StringTable.GetMessageText(514416))

                        ' reqID is read from column 682916, which was just filled with the request
                        ' ID as a string, so it matches the keys of the clash lookup.
                        Dim reqID As String = CStr(drNew(StringTable.StringTable.GetMessageText(682916)))
                        ' The Tag keeps whatever the last current leave load stored, so while the
                        ' button is visible a history load also looks up clashes in it.
                        If btnShowCollisions.Visible AndAlso btnShowCollisions.Tag IsNot Nothing Then
                            Dim shownCollisions As SortedList(Of String, SortedList(Of String, List(Of Date))) = CType(btnShowCollisions.Tag, SortedList(Of String, SortedList(Of String, List(Of Date))))
                            Dim collisionText As String = ""
                            ' The clash lookup has two levels. The outer key is the request ID, and
                            ' every clash date stored under it is listed.
                            If shownCollisions.ContainsKey(reqID) Then
                                collisionText = StringTable.StringTable.GetMessageText(683212)
                                For Each clashDates As List(Of Date) In shownCollisions(reqID).Values
                                    For i As Integer = 0 To clashDates.Count - 1
                                        ' Each clash date is formatted with 17108 and followed by
                                        ' message 4832.
                                        collisionText = collisionText & Format(clashDates(i), StringTable.StringTable.GetMessageText(17108)) & StringTable.StringTable.GetMessageText(4832)
                                    Next
                                Next
                            End If
                            ms = ms & collisionText
                        End If

                        ' In capture mode the description column shows only the request line and
                        ' the notes text goes into the tooltip text; otherwise the notes text is
                        ' joined onto the description.
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            drNew(StringTable.StringTable.GetMessageText(495742)) = dl
                            ms = ms & sl
                        Else
                            drNew(StringTable.StringTable.GetMessageText(495742)) = dl & sl
                        End If
                        ' Column 683366 gets the tooltip text with both 30732 and 12150 replaced
                        ' by 12504.
                        drNew(StringTable.StringTable.GetMessageText(683366)) = ms.Replace(StringTable.StringTable.GetMessageText(30732), StringTable.StringTable.GetMessageText(12504)).Replace(StringTable.StringTable.GetMessageText(12150), StringTable.StringTable.GetMessageText(12504))

                        ds.Rows.Add(drNew)
                    Next
                End If

                If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                    ' The seven day-column names are indexed 0 to 6 by every day loop below, and
                    ' the first three characters of each name serve as its label.
                    Dim dayColumns As String() = {StringTable.StringTable.GetMessageText(683382), StringTable.StringTable.GetMessageText(683398), StringTable.StringTable.GetMessageText(683416), StringTable.StringTable.GetMessageText(683438), StringTable.StringTable.GetMessageText(683458), StringTable.StringTable.GetMessageText(683474), StringTable.StringTable.GetMessageText(683494)}

                    For Each dra As Object In dt2.Rows
                        Dim drAvail As DataRow = ds.NewRow
                        ' Availability rows share the grid's column set with leave rows; columns
                        ' 683510 and 683548 both get message 86720.
                        drAvail(StringTable.StringTable.GetMessageText(320574)) = False
                        drAvail(StringTable.StringTable.GetMessageText(682068)) = dra(StringTable.StringTable.GetMessageText(272256))
                        drAvail(StringTable.StringTable.GetMessageText(683510)) = StringTable.StringTable.GetMessageText(86720)
                        drAvail(StringTable.StringTable.GetMessageText(683548)) = StringTable.StringTable.GetMessageText(86720)

                        ' Availability rows look up staff by column 683584, not 67442 as leave
                        ' rows do; an unknown or terminated staff member still gets the 16318
                        ' prefix.
                        Dim staffIdx As Integer = FindStaffIndex(App.RosterHelpers.CurrentStaff, dra(StringTable.StringTable.GetMessageText(683584)).ToString(), True)
                        If staffIdx >= 0 Then
                            If App.RosterHelpers.CurrentStaff(staffIdx).IsTerminated Then
                                drAvail(StringTable.StringTable.GetMessageText(682068)) = StringTable.StringTable.GetMessageText(16318) + drAvail(StringTable.StringTable.GetMessageText(682068))
                            End If
                        Else
                            drAvail(StringTable.StringTable.GetMessageText(682068)) = StringTable.StringTable.GetMessageText(16318) + drAvail(StringTable.StringTable.GetMessageText(682068))
                        End If

                        ' _excludedStatus starts the line and also fills column 178570 further
                        ' down.
                        Dim status As String = _excludedStatus
                        Dim txtLine As String = ""
                        Dim ms2 As String = ""
                        Dim durationText As String = ""
                        txtLine = status
                        ' In capture mode a row whose 114424 value equals message 282216 gets
                        ' message 5448 alone, without the bracketed value.
                        If AppSettings.ControlHelpers.CaptureInProgress AndAlso dra(StringTable.StringTable.GetMessageText(114424)) = StringTable.StringTable.GetMessageText(282216) Then
                            txtLine = txtLine & StringTable.StringTable.GetMessageText(5448)
                        Else
                            txtLine = txtLine & (StringTable.StringTable.GetMessageText(5448) + dra(StringTable.StringTable.GetMessageText(114424)) + StringTable.StringTable.GetMessageText(12150))
                        End If
                        If Not AppSettings.ControlHelpers.CaptureInProgress Then
                            txtLine = txtLine & StringTable.StringTable.GetMessageText(12150)
                        End If
                        ' Availability dates are joined by message 683614, not the 63582 used for
                        ' leave.
                        txtLine = txtLine & Format(CDate(dra(StringTable.StringTable.GetMessageText(67464))), StringTable.StringTable.GetMessageText(69968)) & StringTable.StringTable.GetMessageText(683614)
                        txtLine = txtLine & Format(CDate(dra(StringTable.StringTable.GetMessageText(67484))), StringTable.StringTable.GetMessageText(69968))

                        ' DateDiff counts whole days and "/" is floating division, so the result
                        ' keeps a fraction. Example: start on the 1st, end on the 10th gives 9
                        ' days, and (1 + 9)/7 = 1.4286 weeks.
                        Dim weeks As Double = (1 + DateDiff(DateInterval.Day, CDate(dra(StringTable.StringTable.GetMessageText(67464))), CDate(dra(StringTable.StringTable.GetMessageText(67484))))) / 7
                        ' This text uses the whole weeks count with format 683642.
                        If Int(weeks) > 0 Then
                            durationText = durationText & StringTable.StringTable.GetMessageText(683626) & Int(weeks).ToString(StringTable.StringTable.GetMessageText(683642)) & StringTable.StringTable.GetMessageText(683652)
                        End If
                        ' Int truncates. In the example Int(1.4286) = 1, so days = 0.4286 * 7 = 3.0.
                        Dim days As Single = CSng((weeks - Int(weeks)) * 7)
                        ' A span that is an exact number of weeks leaves no remainder: the 1st to
                        ' the 14th gives (1 + 13)/7 = 2, Int(2) = 2, days = 0, so only the weeks
                        ' text appears.
                        If days > 0 Then
                            If Int(weeks) > 0 Then
                                durationText = durationText & StringTable.StringTable.GetMessageText(526726)
                            Else
                                durationText = durationText & StringTable.StringTable.GetMessageText(683626)
                            End If
                            durationText = durationText & days.ToString(StringTable.StringTable.GetMessageText(5324)) & StringTable.StringTable.GetMessageText(23886)
                        End If

                        ' In capture mode the duration text is kept off the description and added
                        ' to the tooltip text later on.
                        If AppSettings.ControlHelpers.CaptureInProgress Then
                            drAvail(StringTable.StringTable.GetMessageText(495742)) = txtLine
                        Else
                            drAvail(StringTable.StringTable.GetMessageText(495742)) = txtLine & durationText
                        End If

                        Dim daysText As String = StringTable.StringTable.GetMessageText(683668)
                        ' A row with week number 1 and a 299088 value equal to message 12138 heads
                        ' a two-week group; its days text is built from both week rows of that
                        ' group.
                        If dra(StringTable.StringTable.GetMessageText(587632)) = 1 AndAlso dra(StringTable.StringTable.GetMessageText(299088)) = StringTable.StringTable.GetMessageText(12138) Then
                            Dim startDate As Date = CDate(dra(StringTable.StringTable.GetMessageText(67464)))
                            Dim weekNo As Integer = CInt(dra(StringTable.StringTable.GetMessageText(587632)))
                            Dim groupID As Integer = CInt(dra(StringTable.StringTable.GetMessageText(683714)))
                            ' The group's rows are picked by the 683714 group ID, and the loop
                            ' below reads weekRows(0) and weekRows(1), so the group needs at least
                            ' two rows.
                            Dim weekRows As DataRow() = dt2.Select(StringTable.StringTable.GetMessageText(683732) & groupID.ToString())
                            ' dayValues holds one value per day and week; an empty or DBNull
                            ' source cell stays Nothing and is concatenated as an empty string.
                            Dim dayValues(6, 1) As String
                            For w As Integer = 0 To 1
                                startDate = startDate.AddDays(w * 7)
                                Dim weekRow As DataRow = weekRows(w)
                                weekNo = w + 1
                                For d As Integer = 0 To 6
                                    If Not IsDBNull(weekRow(dayColumns(d))) AndAlso weekRow(dayColumns(d)) <> "" Then
                                        dayValues(d, weekNo - 1) = CStr(weekRow(dayColumns(d)))
                                    End If
                                Next
                            Next
                            ' For a two-week group every one of the seven days is listed with both
                            ' week values, including empty ones.
                            For d As Integer = 0 To 6
                                daysText = daysText & If(daysText = "", "", StringTable.StringTable.GetMessageText(12150))
                                daysText = daysText & StringTable.StringTable.GetMessageText(257310) & Strings.Left(dayColumns(d), 3)
                                For p As Integer = 0 To 1
                                    daysText = daysText & StringTable.StringTable.GetMessageText(12144) & dayValues(d, p)
                                Next
                            Next
                        Else
                            ' A single-week row lists only days whose column has a non-empty
                            ' value.
                            For d As Integer = 0 To 6
                                If Not IsDBNull(dra(dayColumns(d))) AndAlso dra(dayColumns(d)) <> "" Then
                                    daysText = daysText & If(daysText = "", "", StringTable.StringTable.GetMessageText(12150))
                                    daysText = daysText & (StringTable.StringTable.GetMessageText(257310) & ((Strings.Left(dayColumns(d), 3) & StringTable.StringTable.GetMessageText(12144)) + dra(dayColumns(d))))
                                End If
                            Next
                        End If

                        drAvail(StringTable.StringTable.GetMessageText(682444)) = daysText
                        ' The days text is added to durationText after a 12150 separator, so in
                        ' capture mode it also reaches the tooltip text.
                        If Not IsDBNull(drAvail(StringTable.StringTable.GetMessageText(682444))) Then
                            durationText = durationText & (StringTable.StringTable.GetMessageText(12150) & drAvail(StringTable.StringTable.GetMessageText(682444)))
                        End If

                        drAvail(StringTable.StringTable.GetMessageText(178570)) = status
                        drAvail(StringTable.StringTable.GetMessageText(178582)) = dra(StringTable.StringTable.GetMessageText(178582))
                        drAvail(StringTable.StringTable.GetMessageText(114424)) = dra(StringTable.StringTable.GetMessageText(114424))
                        drAvail(StringTable.StringTable.GetMessageText(67464)) = CDate(dra(StringTable.StringTable.GetMessageText(67464)))
                        drAvail(StringTable.StringTable.GetMessageText(67484)) = CDate(dra(StringTable.StringTable.GetMessageText(67484)))
                        drAvail(StringTable.StringTable.GetMessageText(682660)) = False
                        ' The request ID comes from column 683756, and the 683774 value fills
                        ' column 682702, which the final sort uses, and also the tooltip date
                        ' below.
                        drAvail(StringTable.StringTable.GetMessageText(682916)) = dra(StringTable.StringTable.GetMessageText(683756)).ToString()
                        drAvail(StringTable.StringTable.GetMessageText(682478)) = ""
                        drAvail(StringTable.StringTable.GetMessageText(682702)) = dra(StringTable.StringTable.GetMessageText(683774))
                        drAvail(StringTable.StringTable.GetMessageText(566910)) = DBNull.Value
                        drAvail(StringTable.StringTable.GetMessageText(682780)) = False
                        drAvail(StringTable.StringTable.GetMessageText(682844)) = False
                        drAvail(StringTable.StringTable.GetMessageText(43298)) = dra(StringTable.StringTable.GetMessageText(43298))
                        drAvail(StringTable.StringTable.GetMessageText(514416)) = dra(StringTable.StringTable.GetMessageText(683584))
                        drAvail(StringTable.StringTable.GetMessageText(681664)) = ""

                        ms2 = StringTable.StringTable.GetMessageText(683078) & Format(dra(StringTable.StringTable.GetMessageText(683774)), StringTable.StringTable.GetMessageText(658382))

                        ' Entries of current availability are looked up by the row's staff value
                        ' in column 67442.
                        Dim availEntries As List(Of clAvailability.Entry) = _comodFiles.Avail.CurrentAvailabilityByStaff(CStr(drAvail(StringTable.StringTable.GetMessageText(67442))))
                        If availEntries IsNot Nothing AndAlso availEntries.Count > 0 Then
                            Dim currentText As String = ""
                            For i As Integer = 0 To availEntries.Count - 1
                                ' Only entries whose end date is not before today are
                                ' considered.
                                If Date.Compare(availEntries(i).EndDate.Date, Now.Date) >= 0 Then
                                    ' CallByName reads the property named by message 85914 from
                                    ' each stored date by late binding. An entry is listed only
                                    ' when it lies inside the request span: for a request from the
                                    ' 1st to the 10th, an entry from the 3rd to the 5th is listed,
                                    ' while one from the 3rd to the 12th is not.
                                    If CallByName(drAvail(StringTable.StringTable.GetMessageText(67464)), StringTable.StringTable.GetMessageText(85914), CallType.Get) <= availEntries(i).StartDate.Date AndAlso CallByName(drAvail(StringTable.StringTable.GetMessageText(67484)), StringTable.StringTable.GetMessageText(85914), CallType.Get) >= availEntries(i).EndDate.Date Then
                                        ' The heading 683818 is added once, before the first
                                        ' matching entry.
                                        If currentText = "" Then
                                            currentText = StringTable.StringTable.GetMessageText(683818)
                                        End If
                                        currentText = currentText & Format(availEntries(i).StartDate.Date, StringTable.StringTable.GetMessageText(17108)) & StringTable.StringTable.GetMessageText(63582) & Format(availEntries(i).EndDate.Date, StringTable.StringTable.GetMessageText(17108)) & StringTable.StringTable.GetMessageText(12504)
                                    End If
                                End If
                            Next
                            If availEntries.Count > 0 And currentText <> "" Then
                                ms2 = ms2 & currentText
                            End If
                        End If

                        ' The week-two row of a two-week group is not added as its own grid row;
                        ' its raw values are added to the field text of the last row in ds. This
                        ' depends on that row coming straight after its week-one partner in dt2.
                        If Not (dra(StringTable.StringTable.GetMessageText(299088)) = StringTable.StringTable.GetMessageText(12138) AndAlso dra(StringTable.StringTable.GetMessageText(587632)) = 2) Then
                            ds.Rows.Add(drAvail)
                            Dim fieldText As String = ""
                            ' Column 682952 is built as a header of dt2's column names joined by
                            ' 33444, then a 12150 separator, then the row's values joined by
                            ' 33444.
                            For col As Integer = 0 To dt2.Columns.Count - 1
                                If col <> 0 Then
                                    fieldText = fieldText & StringTable.StringTable.GetMessageText(33444)
                                End If
                                fieldText = fieldText & dt2.Columns(col).ColumnName
                            Next
                            fieldText = fieldText & StringTable.StringTable.GetMessageText(12150)
                            Dim fieldIdx As Object
                            ' The member named by 683990 is read from the row by late binding, and
                            ' its member named by 35746 gives the loop bound; each value is then
                            ' read by index through the same member.
                            For fieldIdx = 0 To CallByName(CallByName(dra, StringTable.StringTable.GetMessageText(683990), CallType.Get), StringTable.StringTable.GetMessageText(35746), CallType.Get) - 1
                                If fieldIdx <> 0 Then
                                    fieldText = fieldText & StringTable.StringTable.GetMessageText(33444)
                                End If
                                fieldText = fieldText & CallByName(dra, StringTable.StringTable.GetMessageText(683990), CallType.Get, fieldIdx).ToString()
                            Next
                            drAvail(StringTable.StringTable.GetMessageText(682952)) = fieldText
                            If AppSettings.ControlHelpers.CaptureInProgress Then
                                ms2 = ms2 & durationText
                            End If
                            ' Column 681664 gets the tooltip text with 30732 and 12150 replaced by
                            ' 12504, as the leave rows do for column 683366.
                            drAvail(StringTable.StringTable.GetMessageText(681664)) = ms2.Replace(StringTable.StringTable.GetMessageText(30732), StringTable.StringTable.GetMessageText(12504)).Replace(StringTable.StringTable.GetMessageText(12150), StringTable.StringTable.GetMessageText(12504))
                        Else
                            ' The week-two values become a second value line under the partner
                            ' row's existing header and week-one values.
                            Dim prevText As String = CStr(ds.Rows(ds.Rows.Count - 1)(StringTable.StringTable.GetMessageText(682952)))
                            prevText = prevText & StringTable.StringTable.GetMessageText(12150)
                            Dim valueIdx As Object
                            For valueIdx = 0 To CallByName(CallByName(dra, StringTable.StringTable.GetMessageText(683990), CallType.Get), StringTable.StringTable.GetMessageText(35746), CallType.Get) - 1
                                If valueIdx <> 0 Then
                                    prevText = prevText & StringTable.StringTable.GetMessageText(33444)
                                End If
                                prevText = prevText & CallByName(dra, StringTable.StringTable.GetMessageText(683990), CallType.Get, valueIdx).ToString()
                            Next
                            ds.Rows(ds.Rows.Count - 1)(StringTable.StringTable.GetMessageText(682952)) = prevText
                        End If
                    Next
                End If

                ' The lock object stays grdRequests even when the history grid is the one being
                ' filled.
                Dim tdGrid As C1FlexGrid = grdRequests
                If Not LoadCurrent Then
                    tdGrid = grdConfirmedDeclinedRequests
                End If

                ' Drawing is paused while the data source changes and turned back on only if it
                ' was on before, so a caller that had already paused drawing keeps it paused.
                Dim bRedraw As Boolean = tdGrid.Redraw
                tdGrid.Redraw = False
                ' The empty check is needed because CopyToDataTable throws on a sequence with no
                ' rows. Select with an empty filter keeps every row and sorts it by column 682702.
                If ds.Rows.Count > 0 Then
                    ds = ds.Select("", StringTable.StringTable.GetMessageText(682702)).CopyToDataTable()
                End If
                ' After binding, row and column sizes are fitted and the checkbox columns are set
                ' up for the grid and load type.
                tdGrid.DataSource = ds
                ReqGridAutoSizeRowsAndCols(tdGrid)
                DocheckBoxStuff(tdGrid, LoadCurrent)
                If bRedraw Then
                    tdGrid.Redraw = True
                End If
            End SyncLock
        End Sub

#End Region

    End Class
End Namespace

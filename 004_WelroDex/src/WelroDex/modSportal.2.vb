' Checks a requested date range against public holidays and weekends, and counts pending leave and
' availability requests held on the Sportal server. PHolOverlap scans a sorted copy of the shared
' holiday list, writes any clashing dates into the caller's message text, and calls NoOfWeekends
' when weekend checking is asked for. NumberOf_RequestsPending runs the leave and availability
' queries in count form and reads the single count cell of each result; RequestsPending turns that
' count into a yes/no. The query functions build SQL text from fixed text, stored message texts,
' status codes and the escaped site code. They return Nothing whenever the API result is not a
' DataTable.
Namespace WelroDex
Partial Public Module modSportal

    ''' <summary>
    ''' Returns True when a holiday (or, with CheckWeekendsToo, a weekend) falls in the range; msg
    ''' is appended to, never cleared. On the early return below, msg and ListOfPHolEntry are left
    ''' exactly as the caller passed them.
    ''' </summary>
    Function PHolOverlap(ByVal FromDate As String, ByVal ToDate As String, ByRef msg As String, ByRef ListOfPHolEntry As List(Of clPubHols.Entry), Optional CheckWeekendsToo As Boolean = False) As Boolean
        Dim AnyFound As Boolean
        AnyFound = False
        If FromDate = Global.StringTable.StringTable.GetMessageText(17108) Then
            Return AnyFound
        End If
        Dim ListOfEntry As New List(Of clPubHols.Entry)
        Dim PH As clPubHols
        Dim Ptr, I, J As Integer
        Dim DateStart As Date
        Dim DateEnd As Date
        Dim Period As clPeriod
        Dim StartTimeSportal As Date
        Dim EndTimeSportal As Date
        Dim DateStartSportal As Date


        ' The Exit For in the loop stops at the first entry dated before DateStart, so the scan
        ' only reaches every entry inside the range when PH is ordered newest first.
        PH = _comodMain.Clone(_comodFiles.PubHols)
        SortPubHols(PH, False)

        ' These are cut to midnight for the date window, but the partial-day check at
        ' DateRangesOverlap still uses the full FromDate and ToDate with their times.
        DateStart = CDate(FromDate).Date
        DateEnd = CDate(ToDate).Date
        With _comodFiles.PubHols

        End With

        Ptr = PH.Count - 1
        For I = 0 To Ptr

            If PH(I).DateValue >= DateStart Then
                If PH(I).DateValue >= CDate(FromDate).Date And PH(I).DateValue <= CDate(ToDate).Date Then

                    'the main thing to check now is that we have a whole day over each date that we are looking at
                    If PH(I).rawDayParts.Count > 0 Then

                        ' Only the first day part is examined; an entry with no day parts never
                        ' matches. A part from minute 0 to minute 1440 (24 * 60) counts as a
                        ' whole-day holiday and matches without any time comparison.
                        If PH(I).rawDayParts(0).EndTime.MinutesSinceMidnight - PH(I).rawDayParts(0).StartTime.MinutesSinceMidnight = 24 * 60 Then
                            AnyFound = True
                            ListOfEntry.Add(PH(I))
                        Else
                            ' For a partial day, minutes since midnight are added to the holiday
                            ' date. For example, start 540 and end 1020 give 09:00 to 17:00 on
                            ' that date, which is then tested against the request's own times.
                            Period = PH(I).rawDayParts(0)

                            DateStartSportal = PH(I).DateValue
                            StartTimeSportal = DateStartSportal.AddMinutes(Period.StartTime.MinutesSinceMidnight)
                            EndTimeSportal = DateStartSportal.AddMinutes(Period.EndTime.MinutesSinceMidnight)

                            If DateRangesOverlap(CDate(FromDate), CDate(ToDate), StartTimeSportal, EndTimeSportal) Then
                                AnyFound = True
                                ListOfEntry.Add(PH(I))
                            End If
                        End If
                    End If
                End If
            Else
                Exit For
            End If

        Next

        ' Always replaced with a new list, so callers get an empty list when nothing matched, not
        ' their old contents.
        ListOfPHolEntry = New List(Of clPubHols.Entry)

        If AnyFound AndAlso ListOfEntry.Count > 0 Then
            ' The message is a header, two line texts, then one line per matched date, with each
            ' date formatted by a stored format text.
            msg = msg & Global.StringTable.StringTable.GetMessageText(51844)
            msg = msg & Global.StringTable.StringTable.GetMessageText(12150)
            msg = msg & Global.StringTable.StringTable.GetMessageText(12150)
            For J = 0 To ListOfEntry.Count - 1
                msg = msg & Global.StringTable.StringTable.GetMessageText(51978) & Format(ListOfEntry(J).DateValue, Global.StringTable.StringTable.GetMessageText(51992))
                msg = msg & Global.StringTable.StringTable.GetMessageText(12150)
            Next

            If CheckWeekendsToo Then
                ' Here AnyFound is already True, so the weekend count only adds wording to msg and
                ' cannot change the result.
                Dim FoundItems As Integer = NoOfWeekends(CDate(FromDate), CDate(ToDate))
                If FoundItems > 1 Then
                    ' More than one weekend uses this literal with the count, exactly one uses the
                    ' stored text, and zero adds nothing.
                    msg = msg & "The request you are trying to add overlaps by " & FoundItems.ToString & " weekends" & vbNewLine
                ElseIf FoundItems = 1 Then
                    msg = msg & Global.StringTable.StringTable.GetMessageText(52212)
                End If
                AnyFound = AnyFound Or FoundItems > 0
            End If

            ListOfPHolEntry = ListOfEntry
        Else
            'There is a chance that the pubhol lies over the weekend hence we need to drop the check that matches the time exactly and just check for the dates
            If CheckWeekendsToo Then
                ' With no holiday found, weekends alone can make the function return True.
                Dim FoundItems As Integer = NoOfWeekends(CDate(FromDate), CDate(ToDate))
                If FoundItems > 1 Then
                    msg = msg & "The request you are trying to add overlaps by " & FoundItems.ToString & " weekends" & vbNewLine
                ElseIf FoundItems = 1 Then
                    msg = msg & Global.StringTable.StringTable.GetMessageText(52212)
                End If
                AnyFound = AnyFound Or FoundItems > 0
            End If
        End If

        Return AnyFound
    End Function

    ''' <summary>
    ''' Walks day by day from FromDate up to and including ToDate, comparing full date-time values.
    ''' When it lands on a Saturday or Sunday it counts one and jumps two days. From Friday to
    ''' Monday, Friday is skipped, Saturday counts and the walk jumps to Monday, giving 1. A range
    ''' starting on a Sunday counts that Sunday as a weekend. If FromDate is after ToDate the result
    ''' is 0.
    ''' </summary>
    Function NoOfWeekends(ByVal FromDate As Date, ByVal ToDate As Date) As Integer
        Dim DateCheck As Date
        NoOfWeekends = 0
        DateCheck = FromDate
        Do While DateCheck <= ToDate
            ' The day of week is read directly, so the current culture does not affect the match.
            If DateCheck.DayOfWeek = DayOfWeek.Saturday Or
            DateCheck.DayOfWeek = DayOfWeek.Sunday Then
                DateCheck = DateCheck.AddDays(1)
                DateCheck = DateCheck.AddDays(1)
                NoOfWeekends = NoOfWeekends + 1
            Else
                DateCheck = DateCheck.AddDays(1)
            End If
        Loop

    End Function

    ''' <summary>
    ''' Each table is fetched only when its feature is enabled; a disabled or failed query counts as
    ''' 0. Any WhichType other than leave or availability returns the sum, e.g. 3 leave plus 2
    ''' availability gives 5.
    ''' </summary>
    Function NumberOf_RequestsPending(ByVal WhichType As eRequestsTypes, leaveBookingEnabled As Boolean, availabilityEnabled As Boolean) As Integer
        Dim StatusCodes As List(Of String)
        Dim TempInt, L, A As Integer
        Dim t As DataTable = Nothing, at As DataTable = Nothing

        'call both functions
        If leaveBookingEnabled Then
            ' Leave counts statuses Waiting and Ticked, while availability counts Waiting and
            ' Provisional.
            StatusCodes = New List(Of String)
            StatusCodes.Add("Waiting")
            StatusCodes.Add("Ticked")
            t = Get_LeaveRequestsFromSportal(StatusCodes, False, True, False)
        End If
        If availabilityEnabled Then
            StatusCodes = New List(Of String)
            StatusCodes.Add("Waiting")
            StatusCodes.Add("Provisional")
            at = Get_AvailabilityRequestsFromSportal(StatusCodes, ShowOld:=False, CountOnly:=True)
        End If

        If Not t Is Nothing Then
            ' Reading Rows(0)(0) requires the returned table to hold at least one row with the
            ' count in its first column.
            L = CInt(t.Rows(0)(0))
        Else
            L = 0
        End If

        If Not at Is Nothing Then
            A = CInt(at.Rows(0)(0))
        Else
            A = 0
        End If
        If WhichType = eRequestsTypes.LeaveRequests Then
            TempInt = L
        ElseIf WhichType = eRequestsTypes.AvailabilityRequests Then
            TempInt = A
        Else
            TempInt = L + A
        End If

        NumberOf_RequestsPending = TempInt
    End Function

    ''' <summary>
    ''' Any non-zero count, from either source allowed by WhichType, gives True.
    ''' </summary>
    Function RequestsPending(ByVal WhichType As eRequestsTypes, leaveBookingEnabled As Boolean, availabilityEnabled As Boolean) As Boolean
        RequestsPending = NumberOf_RequestsPending(WhichType, leaveBookingEnabled, availabilityEnabled) <> 0
    End Function


    ''' <summary>
    ''' Builds a count over roster types 1 to 4 for this site, optionally limited to rows from now
    ''' on and to the given statuses.
    ''' </summary>
    Function Get_AvailabilityRequestsCountFromSportal(StatusCodes As List(Of String), ShowOld As Boolean) As DataTable
        Dim SQlSelList, sql As String
        Dim Result As Object
        Dim SP As New clsSportalAPI(WhichSportalServer, True, 600000)
        With _comodFiles.PubHols

        End With

        sql = ""
        SQlSelList = ""
        SQlSelList = MakeSqlSelList(StatusCodes)

        sql = "SELECT Count (*) FROM view_AvailabilityDateTimes WHERE "

        sql = sql & "(Roster_Type = '1' or Roster_Type  = '2' or Roster_Type  = '3' or Roster_Type  = '4') AND "

        ' Both branches append the same site filter; under a debugger Command() is also called
        ' first. Single quotes in the site code are doubled so the value stays inside its SQL
        ' literal.
        If System.Diagnostics.Debugger.IsAttached Then
            Command()
            sql = sql & "(Site_Code='" & Replace(SiteCodeForSportal(), "'", "''") & "') "
        Else
            sql = sql & "(Site_Code='" & Replace(SiteCodeForSportal(), "'", "''") & "') "
        End If
        If Not ShowOld Then
            sql = sql & "AND (Roster_Date >= GETDATE()) "
        End If

        If SQlSelList <> "" Then
            ' No closing brackets are added here for the two opened, so the finished SQL relies on
            ' SQlSelList to supply them.
            sql = sql & "AND (Request_Status IN (" & SQlSelList
        End If

        ' Any result that is not a DataTable becomes Nothing, so callers must test for Nothing
        ' before reading rows.
        Result = SP.RunAPIQuery(sql, clsSportalAPI_Base.eApiCallType.SQLQuery, clsSportalAPI_Base.eReturnAs.VbDatatable, 2)
        If TypeOf Result Is DataTable Then
            Get_AvailabilityRequestsCountFromSportal = CType(Result, DataTable)
        Else
            Get_AvailabilityRequestsCountFromSportal = Nothing
        End If
    End Function

    ''' <summary>
    ''' Follows the same pattern as the count query, but almost all SQL text comes from stored
    ''' message texts. CountOnly swaps the long column list for a single count head and drops the
    ''' closing tail text. NumberOf_RequestsPending calls it with CountOnly True and reads cell
    ''' (0,0).
    ''' </summary>
    Function Get_AvailabilityRequestsFromSportal(StatusCodes As List(Of String), ShowOld As Boolean, Optional CountOnly As Boolean = False) As DataTable
        Dim SQlSelList, sql As String
        Dim Result As Object
        Dim SP As New clsSportalAPI(WhichSportalServer, True, 600000)
        With _comodFiles.PubHols

        End With

        sql = ""
        SQlSelList = ""
        SQlSelList = MakeSqlSelList(StatusCodes)

        If CountOnly = False Then
            sql = Global.StringTable.StringTable.GetMessageText(52698)
            sql = sql & Global.StringTable.StringTable.GetMessageText(52932)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53028)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53124)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53186)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53232)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53282)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53308)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53336)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53368)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53398)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53424)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53454)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53480)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53514)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53592)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53690)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53770)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53850)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53908)
            sql = sql & Global.StringTable.StringTable.GetMessageText(53968)
            sql = sql & Global.StringTable.StringTable.GetMessageText(54048)
            sql = sql & Global.StringTable.StringTable.GetMessageText(54130)
        Else
            sql = Global.StringTable.StringTable.GetMessageText(54186)
        End If

        sql = sql & Global.StringTable.StringTable.GetMessageText(54290)
        sql = sql & Global.StringTable.StringTable.GetMessageText(54410)
        sql = sql & Global.StringTable.StringTable.GetMessageText(54508)
        sql = sql & Global.StringTable.StringTable.GetMessageText(54592)
        sql = sql & Global.StringTable.StringTable.GetMessageText(54660)
        sql = sql & Global.StringTable.StringTable.GetMessageText(54754)
        sql = sql & Global.StringTable.StringTable.GetMessageText(54830)
        sql = sql & Global.StringTable.StringTable.GetMessageText(54894)

        If System.Diagnostics.Debugger.IsAttached Then
            Command()
            ' The site code is escaped the same way in both branches before being placed inside
            ' the stored filter text.
            sql = sql & Global.StringTable.StringTable.GetMessageText(54944) & Replace(SiteCodeForSportal(), "'", "''") & "') "
        Else
            sql = sql & Global.StringTable.StringTable.GetMessageText(54944) & Replace(SiteCodeForSportal(), "'", "''") & "') "
        End If
        ' Unlike the count query, ShowOld True adds a stored clause of its own rather than adding
        ' nothing.
        If Not ShowOld Then
            sql = sql & "AND (Roster_Date >= GETDATE()) "
        Else
            sql = sql & Global.StringTable.StringTable.GetMessageText(54988)
        End If
        If SQlSelList <> "" Then
            sql = sql & Global.StringTable.StringTable.GetMessageText(55074) & SQlSelList
        End If

        ' The tail text is added only when full rows are requested, so count queries end at the
        ' status filter.
        If CountOnly = False Then
            sql = sql & Global.StringTable.StringTable.GetMessageText(55122)
        End If

        ' A non-DataTable result is returned as Nothing, as in the count query.
        Result = SP.RunAPIQuery(sql, clsSportalAPI_Base.eApiCallType.SQLQuery, clsSportalAPI_Base.eReturnAs.VbDatatable, 2)
        If TypeOf Result Is DataTable Then
            Get_AvailabilityRequestsFromSportal = CType(Result, DataTable)
        Else
            Get_AvailabilityRequestsFromSportal = Nothing
        End If
    End Function

End Module
End Namespace

' Downloads public-holiday calendars for eight Australian sources from a web service, one request
' per source, for a single requested year. It parses each calendar into a date-keyed list and
' stores that list under the source's ID. The constructor checks the year and loads every calendar
' straight away. The indexer then returns one state's list, and NationalPublicHolidays
' cross-checks all stored lists for dates shared by every source.
Namespace WelroDex
Public Class clsPubHolWebImport
#Region "--------------------------------------------------------------Private Variables----------------------------------------------------------------------------"

    Dim mSrcID() As String
    Dim mURL As String
    ''' <summary>
    ''' Actually {yyyy}
    ''' </summary>
    ''' <remarks>made into string as must be inserted into a url query string</remarks>
    Dim mReqYear As String

    ''' <summary>
    ''' dissected calendars: Key=state name; Value = dissected public holidays (Key=date as yyyyMMdd; Value=holiday title)
    ''' </summary>
    ''' <remarks></remarks>
    Dim mHolsByState As SortedList(Of String, SortedList(Of String, String))

#End Region

#Region "------------------------------------------------------------Initialisation---------------------------------------------------------------------------------"

    Sub New(ExcludePartDayHolidays As Boolean,
            WhichYear As Integer)
        ' The order here must match AuStates, because HolidaysFor uses the enum's ordinal as an
        ' index into this array.
        mSrcID = {"SA", "Australian_Capital_Territory", "Qld", "New_South_Wales", "Vic", "Tas", "Northern_Territory", "Western_Australia"}
        mURL = "http://www.officeholidays.com/ics/ics_country.php?tbl_country=Australia&region={REGION}{YEAR}{START}"
        ' This default is overwritten when the year check passes; otherwise the constructor throws
        ' before using it.
        mReqYear = Year(Now).ToString
        mHolsByState = New SortedList(Of String, SortedList(Of String, String))
        ' There is an upper bound only: if the current year is Y, then Y+2 is accepted and Y+3
        ' throws. Earlier years pass unchecked.
        If WhichYear <= Year(Now) + 2 Then
            mReqYear = CStr(WhichYear)
        Else
            Throw New Exception("Provided WhichYear is more than 2 past the current year.")
        End If

        ' An empty state loads all eight sources during construction, so network errors from
        ' LoadCals propagate out of New.
        LoadCals(ExcludePartDayHolidays, "")

    End Sub
#End Region

#Region "------------------------------------------------------------Public Methods---------------------------------------------------------------------------------"

    Default Public ReadOnly Property HolidaysFor(WhichState As AuStates) As SortedList(Of String, String)
        Get
            ' An enum value outside 0–7 would throw IndexOutOfRangeException. Returns Nothing when
            ' that source's calendar was never stored.
            Dim tSrcID As String = mSrcID(CType(WhichState, Integer))

            If mHolsByState.ContainsKey(tSrcID) Then
                Return mHolsByState(tSrcID)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Enum AuStates
        South_Australia
        Australian_Capital_Territory
        Queensland
        New_South_Wales
        Victoria
        Tasmania
        Northern_Territory
        Western_Australia
    End Enum

    ''' <summary>
    ''' Returns a list of National Public holidays days for the download request year, or a specific date
    ''' </summary>
    ''' <param name="ForDate"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' This method determines NATIONAL holidays (as in ALL states and territories have an entry) holidays.
    ''' This does not mean that the list returned is the absolute fullest of ALL possible national public holidays available from these web services for the given date.
    ''' </remarks>
    Public Function NationalPublicHolidays(Optional ForDate As Date = #1/1/1900#) As List(Of Date)
        ' Passing the 1/1/1900 default means no date filter: every date from every state is
        ' collected.
        Dim StateHolidaysByDate As New SortedList(Of Date, List(Of String))
        'key=date, value= list of state ids
        For Each State In mHolsByState.Keys
            For Each szDateYYYYMMDDPubHolTitle In mHolsByState(State).Keys
                ' The yyyyMMdd key is rebuilt with slashes before CDate parses it, e.g. "20240126"
                ' becomes "2024/01/26".
                Dim dDate As Date = CDate(szDateYYYYMMDDPubHolTitle.Substring(0, 4) & "/" & szDateYYYYMMDDPubHolTitle.Substring(4, 2) & "/" & szDateYYYYMMDDPubHolTitle.Substring(6, 2)).Date
                If ForDate = #1/1/1900# OrElse dDate = ForDate.Date Then
                    If Not StateHolidaysByDate.ContainsKey(dDate) Then
                        StateHolidaysByDate.Add(dDate, New List(Of String))
                    End If
                    If Not StateHolidaysByDate(dDate).Contains(State) Then
                        StateHolidaysByDate(dDate).Add(State)
                    End If
                End If
            Next
        Next
        'Remove all dates with less than 8 state entries
        Dim Result As New List(Of Date)
        ' Iterating backwards lets entries be removed by index without shifting the ones not yet
        ' visited. As a result, Result comes out in descending date order.
        For i = StateHolidaysByDate.Count - 1 To 0 Step -1
            Dim NationalHolDate = StateHolidaysByDate.Keys(i)
            ' A date is kept only when all eight source keys list it. A date found in seven states
            ' is dropped.
            If StateHolidaysByDate(NationalHolDate).Count <> 8 Then
                StateHolidaysByDate.Remove(NationalHolDate)
            Else
                Result.Add(NationalHolDate)
            End If
        Next
        Return Result
    End Function

#End Region

#Region "------------------------------------------------------------Private Methods---------------------------------------------------------------------------------"
    Public Sub LoadCals(ExcludePartDayHolidays As Boolean,
                        State As String)
        ' Both query parameters use the same year string, which the constructor has already
        ' validated.
        Dim YearParam As String = "&tbl_year=" & mReqYear
        Dim StartParam As String = "&dtstart=" & mReqYear

        Dim mThisUrl As String

        'Get next public holiday set
        Dim req As Net.HttpWebRequest
        Dim RespStream As IO.StreamReader
        Dim resp As Net.WebResponse

        Dim buf As String
        Dim LastNdx As Integer = mSrcID.Length - 1

        Dim StateFullName As String
        For ndx As Integer = 0 To LastNdx
            StateFullName = mSrcID(ndx)
            ' A non-empty State overrides the array entry and the loop exits after one pass, so
            ' only that calendar is fetched.
            If State <> "" Then
                StateFullName = State
            End If

            ' For example, region "SA" and year "2024" produce
            ' "...&region=SA&tbl_year=2024&dtstart=2024".
            mThisUrl = Replace(Replace(Replace(mURL, "{YEAR}", YearParam), "{START}", StartParam), "{REGION}", Replace(StateFullName, " ", "_"))

            ' The request is synchronous and its exceptions are not caught here. A failed download
            ' aborts the remaining states.
            req = CType(Net.WebRequest.Create(New Uri(mThisUrl)), Net.HttpWebRequest)
            resp = req.GetResponse
            RespStream = New IO.StreamReader(resp.GetResponseStream)
            buf = RespStream.ReadToEnd
            RespStream.Close()
            resp.Close()

            'dissect raw calendar to the state key
            DissectICalIntoList(ExcludePartDayHolidays, StateFullName, mHolsByState, buf)

            If State <> "" Then
                Exit Sub
            End If
        Next

    End Sub

    Public Function DissectICalIntoList(ExcludePartDayHolidays As Boolean, StateName As String, ToThisList As SortedList(Of String, SortedList(Of String, String)), icalTxt As String) As Boolean
        Dim tSuccess As Boolean = True
        Try

            ' Lines are split on LF only, so CRLF lines keep a trailing CR. The Trim calls below
            ' strip it from titles.
            Dim mBl_A As String() = Split(icalTxt, vbLf)
            Dim HolidayList As New SortedList(Of String, String)
            For HolNdx As Integer = 0 To mBl_A.Length - 1
                Dim HolDate As String
                Dim HolTit As String = ""
                Dim PartDayInfo As String = ""

                If mBl_A(HolNdx).ToString.Contains("DTSTART;VALUE=DATE:") Then
                    ' SUMMARY and CATEGORIES are searched within the enclosing VEVENT only, so
                    ' they cannot be picked up from a neighbouring event.
                    Dim tt As String = EventTextAt(mBl_A, HolNdx)
                    ' This takes the eight characters after the marker, e.g.
                    ' "DTSTART;VALUE=DATE:20240126" gives "20240126".
                    HolDate = Mid(mBl_A(HolNdx), InStr(mBl_A(HolNdx), "DTSTART;VALUE=DATE:") + Len("DTSTART;VALUE=DATE:"), 8)
                    HolTit = Mid(tt, InStr(tt, "SUMMARY:") + Len("SUMMARY:")).Split(vbLf)(0).Trim
                    If tt.Contains("CATEGORIES:") Then
                        PartDayInfo = Mid(tt, InStr(tt, "CATEGORIES:") + Len("CATEGORIES:")).Split(vbLf)(0).Trim
                        ' The category text is appended to the title, so part-day holidays are
                        ' recognisable in the stored value.
                        HolTit &= " - Starts " & PartDayInfo & ", ends24:00 Hrs"
                    Else
                        PartDayInfo = ""
                    End If

                    ' Events whose category contains "Start-of-Month" in exactly this case are
                    ' skipped. Other casings reach the inner branch, which adds them only when
                    ' part-day holidays are not excluded.
                    If Not PartDayInfo.Contains("Start-of-Month") Then
                        If PartDayInfo.ToUpper.Contains("START-OF-MONTH") Then
                            If (Not HolidayList.ContainsKey(HolDate)) AndAlso (Not ExcludePartDayHolidays) Then HolidayList.Add(HolDate, HolTit)
                        Else
                            ' If two events share a date, the first one seen is kept.
                            If Not HolidayList.ContainsKey(HolDate) Then HolidayList.Add(HolDate, HolTit)
                        End If
                    End If
                End If
            Next

            ' Reloading a state replaces its whole list rather than merging into it.
            If ToThisList.ContainsKey(StateName) Then
                ToThisList.Remove(StateName)
            End If
            ToThisList.Add(StateName, HolidayList)

        Catch ex As Exception
            tSuccess = False
        End Try

        Return tSuccess

    End Function

    ''' <summary>
    ''' Scans backwards to BEGIN:VEVENT and forwards to END:VEVENT, and returns the lines between
    ''' them inclusive. If either marker is missing, the scan stops at the first or last line.
    ''' </summary>
    Private Function EventTextAt(Lines As String(), Ndx As Integer) As String
        Dim First As Integer = Ndx
        Do While First > 0 AndAlso Not Lines(First).StartsWith("BEGIN:VEVENT")
            First -= 1
        Loop
        Dim Last As Integer = Ndx
        Do While Last < Lines.Length - 1 AndAlso Not Lines(Last).StartsWith("END:VEVENT")
            Last += 1
        Loop
        Return String.Join(vbLf, Lines, First, Last - First + 1)
    End Function

#End Region

End Class
End Namespace

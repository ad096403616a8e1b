' Queries a Sportal data source and turns the results into tables, counts and lists.
' Get_SportalTable is the read path used by every other function here; it hands the query text to
' Run_SportalQuery. Run_SportalSqlCmd is a separate path for SQL commands and retries them on its
' own API client. Readers fall back to an empty table, zero or an empty list when no table or no
' rows come back.
Option Explicit On

Namespace WelroDex
Partial Public Module modSportal


    ''' <summary>
    ''' Builds a four-column table with one row per fetched row, then sorts it by entry_datetime.
    ''' When the query returns Nothing, the empty four-column table is returned as is.
    ''' </summary>
    Public Function GetSportalTravelLogBookForStaff(SiteCode As String, StaffCode As String, ForDate As Date) As DataTable

        Dim Utils As New Utils
        Dim LogBookData As DataTable = New DataTable

        Dim FltData As DataTable = Nothing

        With LogBookData.Columns.Add
            .ColumnName = "entry_datetime"
        End With

        With LogBookData.Columns.Add
            .ColumnName = "entered_by"
        End With

        With LogBookData.Columns.Add
            .ColumnName = "entry_text"
        End With

        With LogBookData.Columns.Add
            .ColumnName = "hours_Used"
            ' Only hours_Used is typed as Single; the other columns keep the default column type.
            .DataType = GetType(Single)
        End With

        Dim SqlT As String = ""

        Dim MyCodes As New List(Of String)
        MyCodes.Add(StaffCode)

        Dim StaffCodes As String = Utils.MakeSel(MyCodes)

        FltData = Get_SportalTable(SqlT.Replace("", SiteCode).Replace("", StaffCodes).Replace("", ForDate.Date.ToString("")).Replace("", ForDate.Date.ToString("")))

        If FltData IsNot Nothing Then
            For Each Row In FltData.Rows

                Dim NewRow As DataRow = LogBookData.NewRow

                Dim entry_datetime As String = ""
                Dim entered_by As String = ""
                Dim entry_text As String = ""
                ' These locals are declared inside the loop, so each row starts from zero. A
                ' missing start or end time therefore leaves HoursUsed at 0 rather than carrying
                ' over the previous row's value.
                Dim Start_time As Single = 0
                Dim End_time As Single = 0
                Dim HoursUsed As Single = 0

                If IsDBNull(Row("")) = False Then
                    entry_datetime = LCase(Format(CDate(Row("")), ""))
                Else
                    entry_datetime = ""
                End If

                If IsDBNull(Row("")) = False Then
                    entry_datetime &= "" & LCase(Format(CDate(Row("")), ""))
                Else
                    entry_datetime &= ""
                End If

                NewRow("entry_datetime") = entry_datetime

                If IsDBNull(Row("")) = False Then
                    entered_by = CStr(Row(""))
                Else
                    entered_by = ""
                End If

                If IsDBNull(Row("")) = False Then
                    entered_by &= "" & Utils.DBValue(Row(""))
                Else
                    entered_by &= ""
                End If

                NewRow("entered_by") = entered_by

                If IsDBNull(Row("start_time")) = False Then
                    ' Stored times are divided by 10000; for example, a stored 93000 becomes 9.3.
                    Start_time = Row("start_time") / 10000
                    entry_text = Start_time.ToString("")
                Else
                    entry_text = ""
                End If

                If IsDBNull(Row("end_time")) = False Then
                    End_time = Row("end_time") / 10000
                    entry_text &= "" & End_time.ToString("")

                    If IsDBNull(Row("start_time")) = False Then
                        ' Hours are filled only when both times are present. For example, a start
                        ' of 80000 and an end of 170000 give 8 and 17, so HoursUsed is 9.
                        HoursUsed = (End_time - Start_time)
                    End If
                Else
                    entry_text &= ""
                End If

                NewRow("entry_text") = entry_text
                ' The name differs in case from the hours_Used column. DataColumnCollection lookup
                ' falls back to a case-insensitive match, so this still reaches that column.
                NewRow("hours_used") = HoursUsed

                LogBookData.Rows.Add(NewRow)
            Next

            ' CopyToDataTable throws when its source has no rows, so the sort is done only after
            ' at least one row was added.
            If FltData.Rows.Count > 0 Then
                LogBookData = LogBookData.Select("", "entry_datetime").CopyToDataTable
            End If
        End If


        Return LogBookData

    End Function

    ''' <summary>
    ''' Sends the command up to five times and returns the first result that is a String. If no
    ''' attempt gives a String, it returns the last result's ToString, or an empty string when that
    ''' result was Nothing.
    ''' </summary>
    Public Function Run_SportalSqlCmd(SqlT As String) As String

        Dim Result As Object = Nothing
        Dim Attempts As Integer

        Dim ApiClient As New clsSportalAPI(WhichSportalServer, True, 600000)

        Attempts = 0
        Do
            Result = ApiClient.RunAPIQuery(SqlT, clsSportalAPI_Base.eApiCallType.SqlCommand, clsSportalAPI_Base.eReturnAs.TabString, 2)

            If TypeOf Result Is String Then
                Return Result
            End If

            ' Only non-string results reach this point; the loop stops after the fifth one.
            Attempts += 1
        Loop While Attempts < 5

        Dim ResultString As String = ""

        If Result IsNot Nothing Then
            ResultString = Result.ToString
        Else
            ResultString = ""
        End If

        Result = ResultString

        Return Result
    End Function

    Public Function Get_SportalTable(SqlT As String) As DataTable


        Dim Result As DataTable = Nothing

        Dim ApiClient As New clsSportalAPI(WhichSportalServer, True, 600000)

        Result = Run_SportalQuery(SqlT)

        Return Result

    End Function

    ''' <summary>
    ''' Returns the site's Leave_Count_Limit. It returns 0 for an empty or null site code, a missing
    ''' table or no rows. Val reads leading digits, so "12abc" gives 12 and non-numeric text gives
    ''' 0.
    ''' </summary>
    Public Function Get_LeaveCountLimit(SiteCode As String) As Integer

        Dim Utils As New Utils
        Dim FltData As DataTable = Nothing
        Dim Result As Integer = 0

        If String.IsNullOrEmpty(SiteCode) = False Then

            FltData = Get_SportalTable("select Leave_Count_Limit from Site_Directory where Site_Code = '" & Utils.DBValue(SiteCode) & "'")


            If FltData IsNot Nothing Then
                If FltData.Rows.Count > 0 Then
                    Result = Val(Utils.DBValue(FltData.Rows(0)("Leave_Count_Limit")))
                End If
            End If

        End If

        Return Result

    End Function

    ''' <summary>
    ''' Counts pending NOT AVAILABLE REQUEST rows entered by head office and mirrored to the given
    ''' site.
    ''' </summary>
    Public Function GetUnavailabilityRequestCountForSite(ForSite As String) As Integer

        Dim Result As Integer

        Dim FltData As DataTable = Nothing
        Dim SqlT As String

        ' Single quotes in the site are doubled, so O'Neil becomes O''Neil inside the literal. The
        ' Hdr.line_no = 1 test keeps one detail row per request, so extra detail lines don't
        ' inflate the count. It also drops requests that have no detail row, because the left
        ' join's nulls fail the test.
        SqlT = "Select count(*) as CountThem from Roster_Leave_Request left join Roster_Leave_Request_Details as Hdr on " &
            "Hdr.Request_Id = Roster_Leave_Request.Request_Id " &
            "Where " &
            "mirror_to_site = '" & Replace(ForSite, "'", "''") & "' and " &
            "lower(request_source) = 'headofficeentry' and " &
            "Roster_Leave_Request.request_type = 'NOT AVAILABLE REQUEST' and " &
            "(Roster_Leave_Request.request_status = 'Pending') and " &
            "Hdr.line_no = 1"

        FltData = Get_SportalTable(SqlT)

        If FltData IsNot Nothing Then
            If FltData.Rows.Count > 0 Then
                Result = Val(_dataUtils.DBValue(FltData.Rows(0).Item(0)))
            Else
                Result = 0
            End If
        Else
            Result = 0
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Follows the same pattern as GetUnavailabilityRequestCountForSite, but matches on
    ''' Roster_Leave_Request.site and on the statuses Pending, New and Parsed. It has no filter on
    ''' request source.
    ''' </summary>
    Public Function GetLeaveRequestCountForSite(Forsite As String) As Integer

        Dim Result As Integer

        Dim FltData As DataTable = Nothing

        Dim SqlT As String = "select count(*) as CountThem from Roster_Leave_Request left join Roster_Leave_Request_Details as Header on Header.Request_Id = Roster_Leave_Request.Request_Id " &
"where (Roster_Leave_Request.site = '" & Replace(Forsite, "'", "''") & "') and (Roster_Leave_Request.request_type = 'LEAVE REQUEST') " &
"and (Roster_Leave_Request.request_status in ('Pending','New','Parsed')) and (Header.line_no = 1)"

        FltData = Get_SportalTable(SqlT)

        If FltData IsNot Nothing Then
            If FltData.Rows.Count > 0 Then
                Result = Val(_dataUtils.DBValue(FltData.Rows(0).Item(0)))
            Else
                Result = 0
            End If
        Else
            Result = 0
        End If

        Return Result

    End Function

    Public Function Get_AttachmentsFromLeaveRequest(SiteCode As String, ReqId As String) As ListOfLeaveRequestAttachments

        Dim Result As New ListOfLeaveRequestAttachments
        Dim FltData As DataTable = Nothing
        Dim ResultData As String


        Dim RequestIdValue As Long
        ' The id is parsed with the invariant culture, so "42" or " -7 " pass and "4,2" fails. A
        ' failed parse returns the empty list without querying.
        If Not Long.TryParse(ReqId, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, RequestIdValue) Then
            Return Result
        End If

        ' The id put into the SQL is rewritten from the parsed Long, so only digits and a sign
        ' reach the query.
        FltData = Get_SportalTable("select * from Roster_Leave_Request_Attach where Request_Id = " & RequestIdValue.ToString(Globalization.CultureInfo.InvariantCulture) & "" & _dataUtils.DBValue(SiteCode))


        If FltData IsNot Nothing Then
            If FltData.Rows.Count > 0 Then


                ' Only the first row's Attachment_json is read.
                ResultData = FltData.Rows(0)("Attachment_json")

                If ResultData <> "" Then

                    ' The JSON replaces the empty list. When the text is empty, the new empty list
                    ' from the start is returned.
                    Result = JSONUtils.JSON_Deserialise(ResultData, GetType(ListOfLeaveRequestAttachments))

                End If

            End If
        End If

        Return Result

    End Function

End Module
End Namespace

' Pushes a site's public and local holidays to the Sportal server, loads that site's Sportal
' parameters, and reads its customer-site record. Holidays first clear the site's holiday rows
' with a direct API call. Then one upsert statement per current or future holiday is queued on
' EndPointBatchList, and RunBatchCommands sends the whole queue. LoadSiteInfo shares the
' module-level SportalSiteRec as a cache, reusing it while its SiteCode matches and refreshing it
' from the GetSiteParameters procedure otherwise.
Namespace WelroDex
Partial Public Module modSportal

    ' Repeats WhichSportalServer of modSportal.vb (line 310), the copy that is built.
#If False Then
    Public Property WhichSportalServer As String
#End If

    ' ==============================================================================================
    Public Sub Send_PublicHolidaysToSportal(SiteCode As String, DisableChangesToDataOnServer As Boolean)

        ' When changes are disabled, nothing is deleted or queued unless
        ' OverrideDisableChangesToDataOnServer is set.
        If DisableChangesToDataOnServer And Not OverrideDisableChangesToDataOnServer Then Exit Sub

        Dim SqlHead As String
        Dim SqlString As String
        Dim DateString As String
        Dim StartTimeString As String
        Dim EndTimeString As String

        ' for local holidays
        Dim shiftstring As String
        Dim shiftDate As String
        Dim shiftTime As String
        Dim shiftEndTime As String
        Dim PubHol As clPubHols.Entry
        Dim LocHol As clPubHols.Entry

        Dim API As New clsSportalAPI(WhichSportalServer, True, 600000)
        Dim SQLstmt As String = ""

        '-- Setup the SQL Command and the properties/config for sql client
        SqlHead = "if not exists (select * from HoursAndPay where SiteCode = '[SiteCode]' and HPType = 'H' and HPCode = '[Date]')" & vbCrLf

        Dim util As New Utils

        SqlHead = SqlHead & "	insert into HoursAndPay (Sitecode ,HPType,HPCode , HPStartTime,  HPEndTime, HPPartDay) values  (" & vbCrLf
        SqlHead = SqlHead & "'[SiteCode]','H','[Date]','[StartTime]','[EndTime]','[PartDay]')" & vbCrLf
        SqlHead = SqlHead & "else" & vbCrLf
        SqlHead = SqlHead & "	update HoursAndPay set HPStartTime = '[StartTime]', HPEndTime = '[EndTime]', HPPartDay = '[PartDay]'" & vbCrLf
        SqlHead = SqlHead & " where SiteCode = '[SiteCode]' and HPType = 'H'"
        SqlHead = SqlHead & " and HPCode = '[Date]'" & vbCrLf

        ' The delete runs at once through the API, while the upserts below only run later in
        ' RunBatchCommands, so the clear always comes before the re-inserts.
        SQLstmt = "delete from HoursAndPay"
        SQLstmt = SQLstmt & " where HPType = 'H'"
        SQLstmt = SQLstmt & " and SiteCode = " & util.Squote(SiteCode)

        '-- This one is not essential, but it gets the SQL query file sent to the site
        Try
            API.RunAPIQuery(SQLstmt, clsSportalAPI_Base.eApiCallType.SqlCommand, clsSportalAPI_Base.eReturnAs.VbDatatable, 2)
        Catch ex As Exception
        End Try

        For Each PubHol In _comodFiles.PubHols
            ' Each holiday starts from a fresh copy of the template, so earlier replacements never
            ' leak into the next statement.
            SqlString = SqlHead
            DateString = Format$(PubHol.DateValue, "yyyy-MM-dd")

            ' Holidays dated before the current calendar year are skipped, so after the delete
            ' they are not written back.
            If PubHol.DateValue.Year >= Now.Year Then
                StartTimeString = DateString & "; "
                EndTimeString = DateString & " " & "23:59"
                SqlString = Replace(SqlString, "[Date]", DateString)
                ' Single quotes are doubled to keep the SQL literal intact, for example a site
                ' code AB'C becomes AB''C.
                SqlString = Replace(SqlString, "[SiteCode]", Replace(SiteCode, "'", "''"))

                ' With no day parts the holiday is a full day, so PartDay is N and the end time is
                ' 23:59 on that date.
                If PubHol.rawDayParts.Count = 0 Then
                    SqlString = Replace(SqlString, "[PartDay]", "N")
                    SqlString = SqlString.Replace("[StartTime]", StartTimeString)
                    SqlString = Replace(SqlString, "[EndTime]", EndTimeString)
                Else
                    ' Only the first day part is used. For example, 25 Dec 2024 with a part
                    ' starting at 9:05 gives "2024-12-25 09:05".
                    StartTimeString = DateString & " " & PubHol.rawDayParts(0).StartTime.Hour.ToString("00") & ":" & PubHol.rawDayParts(0).StartTime.Minute.ToString("00")
                    ' An end hour of 24 is written as 23:59, the same end used for full days.
                    If PubHol.rawDayParts(0).EndTime.Hour = 24 Then
                        EndTimeString = DateString & " " & "23:59"
                    Else
                        EndTimeString = DateString & " " & PubHol.rawDayParts(0).EndTime.Hour.ToString("00") & ":" & PubHol.rawDayParts(0).EndTime.Minute.ToString("00")
                    End If
                    SqlString = Replace(SqlString, "[PartDay]", "Y")
                    SqlString = Replace(SqlString, "[StartTime]", StartTimeString)
                    SqlString = SqlString.Replace("[EndTime]", EndTimeString)
                End If

                ' The statement is queued here and not yet sent.
                EndPointBatchList.Add(SqlString)
            End If
        Next
        '--- write any local holidays

        For Each LocHol In _comodFiles.LocHols
            ' Local holidays go through the same template, so they are also stored as type 'H'. A
            ' local holiday on the same date as a public one updates that row when the batch runs.
            shiftstring = SqlHead
            shiftDate = Format$(LocHol.DateValue, "yyyy-MM-dd")

            If LocHol.DateValue.Year >= Now.Year Then
                shiftTime = shiftDate & "; "
                shiftEndTime = shiftDate & " " & "23:59"
                shiftstring = Replace(shiftstring, "[Date]", shiftDate)
                shiftstring = shiftstring.Replace("[SiteCode]", Replace(SiteCode, "'", "''"))

                If LocHol.rawDayParts.Count = 0 Then
                    shiftstring = Replace(shiftstring, "[PartDay]", "N")
                    shiftstring = Replace(shiftstring, "[StartTime]", shiftTime)
                    shiftstring = shiftstring.Replace("[EndTime]", shiftEndTime)
                Else
                    shiftTime = shiftDate & " " & LocHol.rawDayParts(0).StartTime.Hour.ToString("00") & ":" & LocHol.rawDayParts(0).StartTime.Minute.ToString("00")
                    If LocHol.rawDayParts(0).EndTime.Hour = 24 Then
                        shiftEndTime = shiftDate & " " & "23:59"
                    Else
                        shiftEndTime = shiftDate & " " & LocHol.rawDayParts(0).EndTime.Hour.ToString("00") & ":" & LocHol.rawDayParts(0).EndTime.Minute.ToString("00")
                    End If
                    shiftstring = shiftstring.Replace("[PartDay]", "Y")
                    shiftstring = Replace(shiftstring, "[StartTime]", shiftTime)
                    shiftstring = Replace(shiftstring, "[EndTime]", shiftEndTime)
                End If

                EndPointBatchList.Add(shiftstring)
            End If
        Next

        ' This sends every queued upsert, public holidays first and then local ones.
        RunBatchCommands()
    End Sub

    ' ==============================================================================================
    Public Function LoadSiteInfo(SiteCode As String, Optional UseSportalSiteRec As SportalSiteInfo = Nothing) As Boolean

        ' Passing no record means the call works on the module-level SportalSiteRec, which is
        ' replaced at CopyOutLoc.
        Dim CleanDataEntryPass As Boolean = (UseSportalSiteRec Is Nothing)
        LoadSiteInfo = False

        Dim dt As Object

        If CleanDataEntryPass Then
            UseSportalSiteRec = SportalSiteRec
        End If

        If Not UseSportalSiteRec Is Nothing Then
            ' A record for a different site is discarded so the server is queried instead.
            If UseSportalSiteRec.SiteCode <> SiteCode Then
                UseSportalSiteRec = Nothing
            End If
        End If

        Dim util As New Utils

        ' A record that matches the site code returns True without any server call.
        If Not UseSportalSiteRec Is Nothing Then
            LoadSiteInfo = True
            GoTo CopyOutLoc
        End If

        UseSportalSiteRec = New SportalSiteInfo

        Dim API As New clsSportalAPI(GetSportalServer(), True, 600000)
        Dim SQlstmt As String = ""
        SQlstmt = "exec GetSiteParameters"
        SQlstmt = SQlstmt & " " & QuoteValue(SiteCode)
        ' Runs the GetSiteParameters procedure with the site code quoted by QuoteValue.
        dt = API.RunAPIQuery(SQlstmt, clsSportalAPI_Base.eApiCallType.SQLQuery, clsSportalAPI_Base.eReturnAs.VbDatatable, 2)

        ' check return value for this site code exists and if not just return
        If dt Is Nothing Then
            LoadSiteInfo = False
            GoTo CopyOutLoc
        End If

        ' A result that is not a DataTable, or a table with no rows, falls through to the "N"
        ' defaults.
        If Not TypeOf dt Is DataTable Then GoTo NotThere

        If Not (dt.Rows.Count > 0) Then GoTo NotThere

        With UseSportalSiteRec
            .SiteCode = SiteCode
            ' Only the first row is read. These five flags are assigned directly, while the last
            ' three go through util.DBValue.
            .SiteEnabled = dt.Rows(0)("SiteEnabled")
            .SiteIsLive = dt.Rows(0)("SiteIsLive")
            .SiteUsingHosting = dt.Rows(0)("SiteUsingHosting")
            .LeaveBookingEnabled = dt.Rows(0)("LeaveBookingEnabled")
            .AvailabilityEnabled = dt.Rows(0)("AvailabilityEnabled")
            .StateCode = util.DBValue(dt.Rows(0)("StateCode"))
            .SiteUsesDailyNotes = util.DBValue(dt.Rows(0)("SiteUsesDailyNotes"))
            .RostersEnabled = util.DBValue(dt.Rows(0)("RostersEnabled"))
        End With

        LoadSiteInfo = True
        GoTo CopyOutLoc

' Every flag is set to "N" and StateCode stays unset, so callers see the site as disabled and get
' False.
NotThere:
        UseSportalSiteRec.SiteCode = SiteCode
        UseSportalSiteRec.SiteEnabled = "N"
        UseSportalSiteRec.SiteIsLive = "N"
        UseSportalSiteRec.SiteUsingHosting = "N"
        UseSportalSiteRec.LeaveBookingEnabled = "N"
        UseSportalSiteRec.AvailabilityEnabled = "N"
        UseSportalSiteRec.SiteUsesDailyNotes = "N"
        UseSportalSiteRec.RostersEnabled = "N"
        LoadSiteInfo = False

CopyOutLoc:
        ' The loaded record is only stored in SportalSiteRec when no record was passed in.
        If CleanDataEntryPass Then
            SportalSiteRec = UseSportalSiteRec
        End If

    End Function

    ''' <summary>
    ''' Reads the customer site over the session's connection and returns the filled object, or
    ''' Nothing when ReadCustomerSite fails.
    ''' </summary>
    Public Function GetSportalSiteRec(SiteCode As String) As cls_WlCustomerSitesList

        Dim dbConn As clsSqlConnection

        dbConn = GetSessionState()

        Dim obj = New cls_WlCustomerSitesList(dbConn.Connection, "", "", False)

        If Not obj.ReadCustomerSite(SiteCode) Then GoTo FalseExit

        Return obj

FalseExit:
        Return Nothing

    End Function

End Module
End Namespace

' Builds an HTML availability e-mail for one roster code and clinic, and holds small helpers for
' HTML tag stripping, SQL IN-list quoting, server reachability checks and blob reads and writes
' through the API client. GetEmailText fills a row template once per weekday, replacing
' placeholders with dates and split times, and switches between one and two dates per row on the
' shared FortnightlyRoster setting. The API availability flag _sessionFlag is shared state:
' checkSportalAPI and MonitorSportal set it, and SportalAPI_IsUp reads it. GetSetBlobData sends a
' tagged request and turns the reply into a value or an exception.
Imports System.Text
Imports System.Text.RegularExpressions
Imports WelroDex.clsSportalAPI_Base
Imports WelroDex.clsSportalAPI


Namespace WelroDex
Partial Public Module modSportal

    ' The markers the portal roster e-mail shows in place of a time, as the printed roster shows
    ' them (clHoursRoster), written for HTML.
    Private Const DO_OPEN As String = "^"
    ''' <summary>
    ''' Entity-escaped so the mail client shows the angle brackets as text, so FP&amp;gt; renders as
    ''' FP&gt; and &amp;lt;UC&amp;gt; renders as &lt;UC&gt;, instead of being parsed as tags.
    ''' </summary>
    Private Const DO_FIRSTP As String = "FP&gt;"
    Private Const DO_CLOSE As String = "&lt;UC&gt;"
    Private Const DO_REQUIRED As String = "REQ"

    ''' <summary>
    ''' Needs at least 7 rows in clProws, or 14 when FortnightlyRoster is set, because the
    ''' second-week row for day i is read at index i + 7. The {FULLNAME} placeholder is not replaced
    ''' here, so it stays in the returned text.
    ''' </summary>
    Private Function GetEmailText(ByVal RosterCode As String, ByVal ClinicName As String, ByVal WeekStart As Date, ByVal clProws As List(Of clRoster.clRow), ByVal UseDepartments As Boolean) As String
        '*** Generic HTML formatted

        RosterCode = RosterCode.Trim
        Dim buf As String = ""
        buf = "<DOCTYPE! html ><html><head></head><body><table border='1' style='border-style: solid; border-width: 0 1 0 0; font-family:Courier New;font-size:10pt'>"
        buf += "<tr><td width='140' valign='bottom'><p align='center'>Roster:</td><td><p align='center'><b>" & ClinicName & "</b></td></tr>"
        buf += "<tr><td bgcolor='#00FFFF' align='center' colspan='2'><b><font face='Arial' style='font-size: 11pt'>" & RosterCode & " Available Hours</font></b></td></tr>"
        buf += "<tr><td bgcolor='#FFFFFF' height='34' align='center' colspan='2'><font face='Arial' style='font-size: 10pt'>Availability Week Commencing " & Format(WeekStart, "MMMM dd, yyyy")
        ' The end date is 6 days after WeekStart for a weekly roster and 13 days after it for a
        ' fortnight, so a week starting March 03 ends March 09 and a fortnight ends March 16.
        buf += " to " & Format(WeekStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster = True, 13, 6)), "MMMM dd, yyyy")
        buf += "</font></td></tr>"
        buf += "<tr><td colspan='2' > "

        If _comodFiles.GarviDex.FortnightlyRoster = True Then
            buf += "<table border='1' style='font-family:Courier New;font-size:10pt ' width='100%' >" & vbCrLf
            buf += "<tr bgcolor='#00FF00'><td colspan='3' align='center'>{FULLNAME}</td></tr>"
            buf += "{DATAROWS}"
            buf += "</table>"
        Else
            buf += "<table border='1' style='font-family:Courier New;font-size:10pt ' width='100%' >" & vbCrLf & "<tr bgcolor='#00FF00'><td colspan='3' align='center'>{FULLNAME}</td></tr>{DATAROWS}"
            buf += "</table>"
        End If

        Dim sDataRow As String = ""
        If _comodFiles.GarviDex.FortnightlyRoster = True Then
            ' Fortnightly rows pair each weekday of week one with the same weekday of week two, so
            ' each cell holds two dates and two split lists stacked with line breaks.
            sDataRow = "<tr style='background-color:{BACKCOLOUR}'><td width='100'>{WEEKDAY}&nbsp;{WEEKENDING}<br/>&nbsp;&nbsp;&nbsp;{WEEKENDING2}</td><td align='center'>{SPLITTIME}<br/>{SPLITTIME2}</td></tr>"
        Else
            sDataRow = "<tr style='background-color:{BACKCOLOUR}'><td width='100'>{WEEKDAY}&nbsp;{WEEKENDING}</td><td align='center'>{SPLITTIME}</td></tr>"
        End If

        Dim clsRow As clRoster.clRow = clProws(0)
        For i As Integer = 0 To 6
            Dim TempTable As String = sDataRow
            ' Odd i (the 2nd, 4th and 6th days) get the tinted background and even i stay white,
            ' which gives alternating stripes.
            If (i + 1) Mod 2 = 0 Then
                TempTable = TempTable.Replace("{BACKCOLOUR}", "rgb(240,240,200)")
            Else
                TempTable = TempTable.Replace("{BACKCOLOUR}", "#FFFFFF")
            End If

            If _comodFiles.GarviDex.FortnightlyRoster = True Then
                Dim StartDate As Date = WeekStart.AddDays(i)
                ' This is the same weekday one week later, shown on the second line of the date
                ' cell.
                Dim EndDate As Date = WeekStart.AddDays(i + 7)
                TempTable = TempTable.Replace("{WEEKENDING}", StartDate.ToString("MMM dd"))
                TempTable = TempTable.Replace("{WEEKENDING2}", EndDate.ToString("MMM dd"))
            Else
                Dim EndDate As Date = WeekStart.AddDays(i)
                TempTable = TempTable.Replace("{WEEKENDING}", EndDate.ToString("MMM dd"))
            End If

            ' w is only ever 0 for weekly rosters; for fortnightly ones, w = 1 fills {SPLITTIME2}
            ' from the row seven days on.
            For w As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster = True, 1, 0)
                Dim clRow As clRoster.clRow = clProws(i + (w * 7))
                ' A day with no splits, or a null split list, is shown as blocked rather than left
                ' with a raw placeholder.
                If clRow.Splits Is Nothing OrElse clRow.Splits.Count = 0 Then
                    If w = 0 Then
                        TempTable = TempTable.Replace("{SPLITTIME}", "Blocked Rostered")
                    Else
                        TempTable = TempTable.Replace("{SPLITTIME2}", "Blocked Rostered")
                    End If
                Else
                    Dim sSplitTime As String = ""
                    With clRow.Splits
                        For X As Integer = 0 To .Count - 1
                            If sSplitTime <> "" Then
                                sSplitTime += "<br/>"
                            End If
                            Dim STime As String = .Item(X).Span.StartTime.ToString(False, False)
                            Dim ETime As String = .Item(X).Span.EndTime.ToString(False, False)
                            ' The row-wide end type sets the end marker for every split first; the
                            ' split's own end type below can then override it.
                            Select Case clRow.EndOfShiftType
                                Case enmSplitEnds.UNTIL_CLOSE
                                    ETime = DO_CLOSE
                                Case enmSplitEnds.UNTIL_REQUIRED
                                    ETime = DO_REQUIRED
                            End Select

                            Select Case .Item(X).EndShiftType
                                Case enmSplitEnds.UNTIL_CLOSE
                                    ETime = DO_CLOSE
                                Case enmSplitEnds.UNTIL_REQUIRED
                                    ETime = DO_REQUIRED
                                ' Open and first-patient markers replace only the first split's
                                ' start, and close markers replace only the last split's end, so
                                ' inner splits in a day keep their real times.
                                Case enmSplitEnds.FROM_OPEN
                                    'Only if first one
                                    If X = 0 Then
                                        STime = DO_OPEN
                                    End If
                                Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                    If X = 0 Then
                                        STime = DO_OPEN
                                    End If
                                    'Only if last one
                                    If X = .Count - 1 Then
                                        ETime = DO_CLOSE
                                    End If
                                Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                    If X = 0 Then
                                        STime = DO_OPEN
                                    End If
                                    ' REQ is shown when this is the only or last split, or when
                                    ' the break before the next split exceeds
                                    ' SplitBreakDifferential. For example, if one split ends 12:00
                                    ' and the next starts 13:30, the 1:30 gap exceeds a 1:00
                                    ' differential and the first split is marked REQ. OrElse stops
                                    ' before reading Item(X + 1) on the last split.
                                    If .Count = 1 OrElse X = .Count - 1 OrElse (.Item(X + 1).Span.StartTime - .Item(X).Span.EndTime > _comodFiles.GarviDex.SplitBreakDifferential) Then
                                        ETime = DO_REQUIRED
                                    End If
                                Case enmSplitEnds.FIRST_PATIENT
                                    'Only if first one
                                    If X = 0 Then
                                        STime = DO_FIRSTP
                                    End If
                                Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                    If X = 0 Then
                                        STime = DO_FIRSTP
                                    End If
                                    'Only if last one
                                    If X = .Count - 1 Then
                                        ETime = DO_CLOSE
                                    End If
                                Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                    If X = 0 Then
                                        STime = DO_FIRSTP
                                    End If
                                    If .Count = 1 OrElse X = .Count - 1 OrElse (.Item(X + 1).Span.StartTime - .Item(X).Span.EndTime > _comodFiles.GarviDex.SplitBreakDifferential) Then
                                        ETime = DO_REQUIRED
                                    End If
                            End Select


                            Dim s2 As String = ""
                            ' With departments the suffix reads Department, RoleType; without them
                            ' it is RoleType alone, since s2 is still empty at that point. Either
                            ' way a non-empty suffix is wrapped in parentheses after the times.
                            If UseDepartments Then
                                s2 = .Item(X).Department.Trim
                                If .Item(X).RoleType <> "" Then
                                    s2 += If(s2 <> "", ", ", "") & .Item(X).RoleType
                                End If
                            Else
                                s2 += If(s2 <> "", "<br/>", "") & .Item(X).RoleType
                            End If

                            If s2 <> "" Then
                                s2 = "&nbsp;&nbsp;(" & s2 & ")"
                            End If


                            ' Each split becomes one line of start, " to ", end and suffix, and
                            ' later splits are preceded by <br/>.
                            sSplitTime += STime & " to " & ETime & s2
                        Next
                    End With
                    If w = 0 Then
                        TempTable = TempTable.Replace("{SPLITTIME}", sSplitTime)
                    Else
                        TempTable = TempTable.Replace("{SPLITTIME2}", sSplitTime)
                    End If
                End If
                clRow = Nothing
            Next


            buf &= TempTable
        Next

        ' Closes the inner table and the cell that holds it before the footer text is appended.
        buf += "</table></td></tr>"

        Dim sText As String = ""
        If _comodFiles.LocOpts.Roster.UseEmailText = True Then
            sText = _comodFiles.LocOpts.Roster.EmailText & "<br/><br/>"
        End If
        sText &= "Powered by the Wageloch scheduling system provided by Sample Vendor Ltd."
        ' Line breaks in the configured text become <br/> so they survive in HTML.
        sText = sText.Replace(vbCrLf, "<br/>")

        buf &= sText


        Return buf
    End Function


    ''' <summary>
    ''' The lazy .*? ends each match at the first &gt;, so &lt;b&gt;Hi&lt;/b&gt; becomes Hi. Because
    ''' . does not match newlines, a tag split across lines is left in place.
    ''' </summary>
    Public Function StripTags(ByVal html As String) As String
        ' Remove HTML tags.
        Return Regex.Replace(html, "<.*?>", "")
    End Function

    ''' <summary>
    ''' Builds a parenthesised, comma-separated list of quoted values for a SQL IN clause, so {a,
    ''' O'Neil} gives ('a','O''Neil'). An empty list returns an empty string, not ().
    ''' </summary>
    Public Function MakeSqlSelList(ByVal FromList As List(Of String)) As String
        Dim strList As String = ""

        For Each i As String In FromList
            strList += Squote(i) + ","
        Next
        If strList <> "" Then
            ' Drops the trailing comma left by the loop.
            strList = "(" + Left(strList, Len(strList) - 1) + ")"
        End If
        Return strList
    End Function

    Public Function Squote(ByVal ITem As String) As String
        ' Doubling each single quote keeps the value inside its SQL string literal.
        Return String.Format("'{0}'", Replace(ITem, "'", "''"))
    End Function


    Public Function SportalServerIsUp(Optional ByVal OtherServer As String = "") As Boolean
        Dim result As Boolean = True
        Try
            If OtherServer = "" Then
                ' Keeps only the host part before any colon, so host:8080 is pinged as host.
                OtherServer = WhichSportalServer.Split(":")(0)
            End If


            Dim SportalServer As String = OtherServer
            If My.Computer.Network.Ping(SportalServer) Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            ' Any failure during lookup or ping is reported as the server being down rather than
            ' thrown.
            result = False
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Returns the last stored result of checkSportalAPI. The flag is refreshed only when
    ''' ForceCheck is True or when checkSportalAPI or MonitorSportal is called.
    ''' </summary>
    Public ReadOnly Property SportalAPI_IsUp(Optional ByVal ForceCheck As Boolean = False) As Boolean
        Get
            If ForceCheck Then
                checkSportalAPI()
            End If
            Return _sessionFlag
        End Get
    End Property

    Public Sub checkSportalAPI()
        ' Stores into the shared flag read by SportalAPI_IsUp whether a new client for the current
        ' server answers IsApiAvailable.
        _sessionFlag = IsApiAvailable(New clsSportalAPI(CStr(GetSportalServer()), True, 600000))

    End Sub

    Public Sub MonitorSportal()
        checkSportalAPI()
    End Sub
    ''' <summary>
    ''' Reads through a SportalBlob for the site only when the action is GetData; any other action
    ''' leaves BlobData as it was.
    ''' </summary>
    Public Sub GetSetBlobData(ByVal SiteCode As String, ByVal BlobAction As clsSportalAPI_Base.eBlobactions, ByVal BlobID As String, ByRef BlobData As String)
        With New SportalBlob(SiteCode)
            If BlobAction = clsSportalAPI_Base.eBlobactions.GetData Then
                BlobData = .Read(BlobID)
            End If
        End With

    End Sub
    Public Sub GetSetBlobData(ByVal BlobAction As clsSportalAPI_Base.eBlobactions, ByVal BlobID As String, ByRef BlobData As String)
        ' Sends the blob id, the action name and the payload as URL-encoded tagged fields, with an
        ' empty user code.
        Dim sXml As String = ""
        Dim oRet
        Dim sErr As String
        With New clsSportalAPI(WhichSportalServer, True, 600000)
            sXml = "<D_user_code>"
            sXml &= "</D_user_code><D_blob>" & EncodeUrl(BlobID)
            sXml &= "</D_blob><F_action>" & EncodeUrl(BlobAction.ToString)
            sXml &= "</F_action><PAYLOAD>" & EncodeUrl(BlobData) & "</PAYLOAD>"
            oRet = .RunAPIQuery(sXml, clsSportalAPI_Base.eApiCallType.EndPoint, clsSportalAPI_Base.eReturnAs.XmlString, 2)
        End With

        ' For reads, the raw reply is handed back without the success check below.
        If BlobAction = clsSportalAPI_Base.eBlobactions.GetData Then
            BlobData = oRet
            Return
        End If

        If oRet Is Nothing Then
            oRet = ""
        End If

        ' A non-string reply is decoded as UTF-8 bytes. If decoding fails, support is e-mailed the
        ' request and the exception, and the reply is treated as empty.
        If Not TypeOf (oRet) Is String Then
            Try
                oRet = System.Text.Encoding.UTF8.GetString(oRet)
                If oRet.Success("") Then

                End If

            Catch ex As Exception
                sErr = ""
                sErr = "" & sXml & ""
                sErr += ex.ToString
                Send_EmailsAndAttachments("Support", "Error reading BLOB", "", sErr, New List(Of String), "", "")
                oRet = ""
            End Try
        End If

        ' Writes whose reply does not pass Success raise an exception carrying the server text, so
        ' callers must be ready to handle it.
        If oRet.Success("") Then
            Return
        Else
            Throw New Exception("Error saving/getting BLOB DATA: Server MSG:" & oRet.ToString)
        End If


    End Sub

End Module

End Namespace

' Builds HTML email digests of survey responses and sends them. FormatAnswers turns one
' SurveyAnswers record into an HTML table, one row per answer, by filling placeholder text taken
' from StringTable messages. Email_Outstanding_Emails reads every answer record for a survey and
' picks responses either inside a requested date range or, by default, those not yet emailed and
' at least a day old. It joins their tables into one body, sends it, and then runs SQL commands
' built from the current time and each response group ID. GroupSurveysByRecipient collects
' email-enabled surveys under their SendTo value so a caller can handle one recipient's surveys
' together.
Imports System.Net
Imports WelroDex

Namespace SurveyReporting
Module ReportHelpers
#Region "Survey_Emailing"
    ''' <summary>
    ''' Each answer row is made by copying RowTemplate and replacing three placeholders: question,
    ''' response and row style. The rows are then put in place of a marker inside the outer Html
    ''' skeleton, whose header placeholder is first replaced with survey name, staff name and answer
    ''' time.
    ''' </summary>
    Public Function FormatAnswers(ByVal ThisSurveyAnswer As SurveyAnswers) As String
        Dim RowTemplate As String
        Dim TableStyle, EvenSurveyRowStyle, OddSurveyRowStyle As String
        Dim Html As String
        Dim AnswersSortedOnQno As List(Of String)
        Dim Current As SurveyAnswers
        Dim ResponseHeader As String
        Dim SurveyAnswerLoop, SurveyAnswerLoopMax As Integer
        Dim ThisAnswerKey As String
        Dim ThisSurveyQuestion, ThisResponse As String
        Dim ThisRowSurveyQuestionUnderline As String
        Dim ThisRowHtml As String
        Dim SortedSurveysAnswers As List(Of String)
        Dim CumulativeResponses As String
        Dim IdxInt As Integer
        Dim IdxMax As Integer

100:
        RowTemplate = ""
105:
        TableStyle = StringTable.StringTable.GetMessageText(305446)
110:
        EvenSurveyRowStyle = "background-color:#DBEAF9;"
200:
        OddSurveyRowStyle = "background-color:#EAEAEA;"
210:
        ' The row template is joined from eight message fragments. Later replacements depend on it
        ' holding the placeholder texts for messages 606328, 606350 and 606372.
        RowTemplate = RowTemplate & StringTable.StringTable.GetMessageText(605444)
211:
        RowTemplate = RowTemplate & StringTable.StringTable.GetMessageText(33286)
212:
        RowTemplate = RowTemplate & StringTable.StringTable.GetMessageText(605584)
213:
        RowTemplate = RowTemplate & StringTable.StringTable.GetMessageText(33298)
214:
        RowTemplate = RowTemplate & StringTable.StringTable.GetMessageText(33286)
215:
        RowTemplate = RowTemplate & StringTable.StringTable.GetMessageText(605650)
216:
        RowTemplate = RowTemplate & StringTable.StringTable.GetMessageText(33298)
217:
        RowTemplate = RowTemplate & StringTable.StringTable.GetMessageText(33312)
300:
        ' Message 606108 is joined into the skeleton here and is replaced only at 7400. It acts as
        ' the spot where all row HTML is inserted, so it must stay unique within the other
        ' fragments.
        Html = (StringTable.StringTable.GetMessageText(605682) & StringTable.StringTable.GetMessageText(605842) & StringTable.StringTable.GetMessageText(605992) & StringTable.StringTable.GetMessageText(606024) & StringTable.StringTable.GetMessageText(33358) & StringTable.StringTable.GetMessageText(33312) & StringTable.StringTable.GetMessageText(606108) & StringTable.StringTable.GetMessageText(33326)).Replace(StringTable.StringTable.GetMessageText(606136), TableStyle)
400:
        AnswersSortedOnQno = New List(Of String)
410:
        ' Rows are emitted in the order of this copied key list, not re-sorted by Qno here.
        AnswersSortedOnQno = _comodMain.Clone(Of List(Of String))(ThisSurveyAnswer.Answers.Keys)

500:
        Current = ThisSurveyAnswer
510:
        ResponseHeader = ""
520:
        ResponseHeader = Current.SurveyName
600:
        ' Anonymous responses show "[Unknown]" instead of StaffName, so the digest never carries
        ' the name for them.
        ResponseHeader = ResponseHeader & StringTable.StringTable.GetMessageText(70422) & If(Current.IsAnonymous, "[Unknown]", Current.StaffName)
610:
        ' Only the exact status "EXITED" picks the alternate label. Any other status, including
        ' empty, gets the normal label. Both use the same day-and-time format.
        If Current.ResponseStatus = "EXITED" Then
620:
            ResponseHeader = ResponseHeader & StringTable.StringTable.GetMessageText(606208) & Current.WhenAnswered.ToString("dddd, MM/dd/yyyy HH:mm")
        Else
630:
            ResponseHeader = ResponseHeader & StringTable.StringTable.GetMessageText(606282) & Current.WhenAnswered.ToString("dddd, MM/dd/yyyy HH:mm")
        End If
700:
        Html = Html.Replace(StringTable.StringTable.GetMessageText(606312), ResponseHeader)
800:
        SortedSurveysAnswers = New List(Of String)

900:
        SurveyAnswerLoopMax = AnswersSortedOnQno.Count - 1

1500:
        For SurveyAnswerLoop = 0 To SurveyAnswerLoopMax
1600:
            ThisAnswerKey = AnswersSortedOnQno(SurveyAnswerLoop)
            Dim ThisSurveyAnswerId As String = ThisSurveyAnswer.Answers(ThisAnswerKey).Qno

2510:
            ThisSurveyQuestion = ""
3530:
            ThisResponse = ""
3600:
            ThisRowSurveyQuestionUnderline = OddSurveyRowStyle
3700:
            ' Parity is taken on the 1-based row number. Index 0 gives (0+1) Mod 2 = 1, so the
            ' first row stays grey (odd). Index 1 gives 0, so the second row turns blue.
            If (SurveyAnswerLoop + 1) Mod 2 = 0 Then
3710:
                ThisRowSurveyQuestionUnderline = EvenSurveyRowStyle
            End If
4010:
            ThisSurveyQuestion = ThisSurveyAnswerId
4020:
            ThisSurveyQuestion = ThisSurveyQuestion & StringTable.StringTable.GetMessageText(17374)
4500:
            ThisSurveyQuestion = ThisSurveyQuestion & "<br />" & System.Net.WebUtility.HtmlEncode(ThisSurveyAnswer.Answers(ThisAnswerKey).Prompt)

5000:
            ' The text is encoded before line breaks become "<br />". In the reverse order the
            ' inserted tags would themselves be encoded and shown as literal text.
            ThisResponse = System.Net.WebUtility.HtmlEncode(ThisSurveyAnswer.Answers(ThisAnswerKey).Response)
5130:
            ThisResponse = ThisResponse.Replace(vbLf, "<br />")
5140:
            ThisResponse = ThisResponse.Replace(StringTable.StringTable.GetMessageText(12150), "<br />")

6900:
            ThisRowHtml = RowTemplate
6901:
            ThisRowHtml = ThisRowHtml.Replace(StringTable.StringTable.GetMessageText(606328), ThisSurveyQuestion)
6902:
            ThisRowHtml = ThisRowHtml.Replace(StringTable.StringTable.GetMessageText(606350), ThisResponse)
6903:
            ThisRowHtml = ThisRowHtml.Replace(StringTable.StringTable.GetMessageText(606372), ThisRowSurveyQuestionUnderline)
7300:
            SortedSurveysAnswers.Add(ThisRowHtml)
        Next
7310:
        CumulativeResponses = ""
7320:
        IdxMax = SortedSurveysAnswers.Count - 1
7330:
        For IdxInt = 0 To IdxMax
7340:
            ' Each row is followed by message 12150, the same separator used between SQL commands
            ' below.
            CumulativeResponses = CumulativeResponses & SortedSurveysAnswers(IdxInt) & StringTable.StringTable.GetMessageText(12150)
        Next
7400:
        Html = Html.Replace(StringTable.StringTable.GetMessageText(606108), CumulativeResponses)
7450:
        Current = Nothing
7500:
        Return Html
    End Function

    ''' <summary>
    ''' If neither AlternateEmail nor the survey's SendTo gives a recipient, nothing is read or
    ''' sent. The default FromDate value chooses the mode: default means only unemailed, matured
    ''' responses with update commands; any other value means a resend of the FromDate..ToDate range
    ''' with no commands.
    ''' </summary>
    Public Sub Email_Outstanding_Emails(ThisSurvey As Surveys.Survey, Optional AlternateEmail As String = "", Optional DisableChangesToDataOnServer As Boolean = True, Optional FromDate As Date = #1/1/1900#, Optional ToDate As Date = #1/1/1900#)
        Dim Utilities As WelroDex.Utils
        Dim SubjectText As String
        Dim EmailTo As String
        Dim EmailFrom As String
        Dim BodyHtml As String
        Dim AllAnswers As List(Of SurveyAnswers)
        Dim ThisSurveyId, ThisResponseGroupID, ThisCommand, AllCommands As String
        Dim SurveyAnswerLoop, SurveyAnswerLoopMax As Integer
        Dim ThisResponseDate As Date
        Dim IsWithinDateRange As Boolean
101:
        Utilities = New Utils
110:
        With ThisSurvey
130:
            EmailTo = .SendTo
150:
            If AlternateEmail <> "" Then
160:
                EmailTo = AlternateEmail
170:
            End If
180:
            If EmailTo = "" Then
190:
                Exit Sub
            End If
200:
            SubjectText = StringTable.StringTable.GetMessageText(606402) & .Name
210:
            EmailFrom = StringTable.StringTable.GetMessageText(6004)
220:
            BodyHtml = ""
230:
            ThisSurveyId = .Id
1268:
            ' DisableChangesToDataOnServer is passed straight to ReadAllAnswers and is not used
            ' elsewhere in this method.
            AllAnswers = SurveyAnswers.ReadAllAnswers(.SiteCode, ThisSurvey, DisableChangesToDataOnServer)
1269:
            AllCommands = ""
1270:
            SurveyAnswerLoopMax = AllAnswers.Count - 1
1271:
            For SurveyAnswerLoop = 0 To SurveyAnswerLoopMax
1280:
                ' In default mode a response already carrying a real ResponseEmailed value is
                ' skipped. In date-range mode it is included again.
                If Not IsDBNull(AllAnswers(SurveyAnswerLoop).ResponseEmailed) Then
1281:
                    If AllAnswers(SurveyAnswerLoop).ResponseEmailed <> Date.MinValue Then
1282:
                        If FromDate = #1/1/1900# Then
1283:
                            Continue For
                        End If
                    End If
                End If
1312:
                ' The due time is the response's day plus SendAfter's hour and minute. A response
                ' on some day with SendAfter 08:30 becomes due at 08:30 that day.
                ThisResponseDate = AllAnswers(SurveyAnswerLoop).ResponseDate.Date
1322:
                ThisResponseDate = ThisResponseDate.AddHours(.SendAfter.Hour)
1323:
                ThisResponseDate = ThisResponseDate.AddMinutes(.SendAfter.Minute)
1324:
                IsWithinDateRange = False
1325:
                If FromDate <> #1/1/1900# Then
1326:
                    ' Both bounds are inclusive and compared by date only. A ToDate left at its
                    ' default would make the range end before any later FromDate, so nothing
                    ' matches.
                    If ThisResponseDate.Date >= FromDate.Date And ThisResponseDate.Date <= ToDate.Date Then
1327:
                        IsWithinDateRange = True
                    End If
                End If
1330:
                If Not IsWithinDateRange Then
                    If FromDate <> #1/1/1900# Then
                        Continue For
                    End If
1331:
                    ' In default mode a response from today gives a DateDiff of 0 and waits.
                    ' Yesterday's gives 1 and passes. The next check then only holds back due
                    ' times still in the future.
                    If DateDiff(DateInterval.Day, ThisResponseDate.Date, Now.Date) < 1 Then
1332:
                        Continue For
                    End If
1333:
                    If Now < ThisResponseDate Then
1334:
                        Continue For
                    End If
                End If
1340:
                BodyHtml = BodyHtml & FormatAnswers(AllAnswers(SurveyAnswerLoop))
1341:
                BodyHtml = BodyHtml & "<br />"
1342:
                ThisResponseGroupID = AllAnswers(SurveyAnswerLoop).ResponseGroupID
1343:
                ThisCommand = ""
1344:
                ' Update commands are built only in default mode. In range mode ThisCommand stays
                ' empty, but the separator is still appended below.
                If FromDate = #1/1/1900# Then
1345:
                    ThisCommand = StringTable.StringTable.GetMessageText(606446)
1346:
                    ThisCommand = ThisCommand & StringTable.StringTable.GetMessageText(606540) & Utilities.Squote(Now.ToString(StringTable.StringTable.GetMessageText(44156)))
1347:
                    ThisCommand = ThisCommand & StringTable.StringTable.GetMessageText(606590) & Utilities.Squote(ThisResponseGroupID)
                End If
1350:
                AllCommands = AllCommands & ThisCommand & StringTable.StringTable.GetMessageText(12150)
            Next
        End With
1355:
        ' AllCommands is non-empty once any response is selected, even in range mode. The inner
        ' check strips the separators so that a string of separators alone is never run as SQL.
        If AllCommands <> "" Then
1356:
            If AllAnswers.Count > 0 Then
                Try
1357:
                    ' The SQL runs only after the send returns. If sending throws, the commands
                    ' are skipped, so in default mode the same responses are picked up again next
                    ' time.
                    Send_Emails_ViaSportal(EmailTo, EmailFrom, SubjectText, BodyHtml, False)
1358:
                    If AllCommands.Replace(StringTable.StringTable.GetMessageText(12150), "").Trim() <> "" Then
1359:
                        Run_SportalSqlCmd(AllCommands)
                    End If
                Catch ex As Exception
1360:
                    ' Any failure in sending or running the SQL is reported by a second email that
                    ' carries the exception text, and is not rethrown.
                    Send_Emails_ViaSportal(StringTable.StringTable.GetMessageText(12578), EmailFrom, StringTable.StringTable.GetMessageText(606644), ex.ToString(), False)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Surveys with SendEmail off are left out. Each recipient key, including an empty SendTo, gets
    ''' a list in SurveyList key order. SortedList keeps the recipient keys ordered.
    ''' </summary>
    Public Function GroupSurveysByRecipient(AllSurveys As Surveys) As SortedList(Of String, List(Of Surveys.Survey))
        Dim Surveys_sorted_by_SendTo As SortedList(Of String, List(Of Surveys.Survey))
        Dim LoopMax, Idx As Integer
        Dim SurveyIdx As String
        Dim ThisSurvey As Surveys.Survey
        Dim SendTo As String

100:
        Surveys_sorted_by_SendTo = New SortedList(Of String, List(Of Surveys.Survey))

200:
        LoopMax = AllSurveys.SurveyList.Count - 1
300:
        For Idx = 0 To LoopMax
400:
            SurveyIdx = AllSurveys.SurveyList.Keys(Idx)
500:
            ThisSurvey = AllSurveys.SurveyList(SurveyIdx)

510:
            If ThisSurvey.SendEmail Then

520:
                SendTo = ThisSurvey.SendTo
530:
                If Not Surveys_sorted_by_SendTo.ContainsKey(SendTo) Then
                    Surveys_sorted_by_SendTo.Add(SendTo, New List(Of Surveys.Survey))
                End If
540:
                Surveys_sorted_by_SendTo(SendTo).Add(ThisSurvey)
550:
            End If
1000:
        Next
2000:
        Return Surveys_sorted_by_SendTo
    End Function
#End Region

End Module
End Namespace

' Holds one staff member's answers to one survey and saves or loads them as rows of the
' ivw_survey_answers table. A caller builds an instance from a Survey, fills Answers through
' AddAnswer keyed by question number, then calls WriteAnswers, which turns Answers into JSON and
' sends it with the identity fields and a status to the ivw_save_survey_answers procedure. The two
' shared readers go the other way: they turn each matching row back into an instance and rebuild
' Answers from its JSON. The Survey given to the constructor is kept in pSurvey and read again
' when writing.
Namespace WelroDex
<Serializable()> _
Public Class SurveyAnswers

    Public SurveyID As String
    Public SiteCode As String
    Public StaffCode As String
    Public StaffName As String
    Public ResponseDate As Date
    Public WhenAnswered As Date
    Public ResponseGroupID As String
    Public SurveyName As String
    ''' <summary>
    ''' The readers leave this at the default Date when the row's response_emailed column holds no
    ''' value.
    ''' </summary>
    Public ResponseEmailed As Date
    Public IsAnonymous As Boolean
    Public ResponseStatus As String 'Pending or Completed

    ''' <summary>
    ''' One entry per question number, because AddAnswer reuses an existing key. The whole
    ''' collection is serialised into the single answers column.
    ''' </summary>
    Public Answers As New clUnSortedList(Of String, Answer)

    ''' <summary>
    ''' This is set only by the constructor and is excluded from serialization. WriteAnswers reads
    ''' WhenToShow from it, so the instance being written must have been built through New.
    ''' </summary>
    <NonSerialized()> Private pSurvey As Surveys.Survey
    Private insUtils As New Utils

    Public Sub New(Survey As Surveys.Survey, SiteCode As String, StaffCode As String, StaffName As String)
        pSurvey = Survey

        Me.SurveyID = Survey.Id
        Me.SurveyName = Survey.Name
        Me.SiteCode = SiteCode
        Me.StaffCode = StaffCode
        Me.StaffName = StaffName
    End Sub

    ''' <summary>
    ''' If Qno is already present, the stored Answer is updated in place and no second entry is
    ''' added. The method returns the stored Answer, so a caller's later changes to it reach what
    ''' WriteAnswers sends.
    ''' </summary>
    Public Function AddAnswer(Qno As String, Qtext As String, Response As String) As Answer
        If Not Answers.ContainsKey(Qno) Then
            Answers.Add(Qno, New Answer)
        End If

        With Answers(Qno)
            .Qno = Qno
            .Prompt = Qtext
            .Response = Response
        End With

        Return Answers(Qno)
    End Function

    ''' <summary>
    ''' Joins several responses into one string separated by a spaced middle dot, then stores it
    ''' through the single-response overload. For example, {"Red","Blue","Green"} becomes "Red ·
    ''' Blue · Green", one item gives just that item, and an empty list gives "".
    ''' </summary>
    Public Function AddAnswer(Qno As String, Qtext As String, Responses As List(Of String)) As Answer
        Dim Response As String = ""

        For x As Integer = 0 To Responses.Count - 1
            Response &= Responses(x)
            If x < Responses.Count - 1 Then Response &= " " & ChrW(&HB7) & " "
        Next

        Return AddAnswer(Qno, Qtext, Response)
    End Function

    ''' <summary>
    ''' The Action text is passed to the procedure unchanged, and it also selects the status.
    ''' "Complete" and "Completed" both give "Complete", "Busy" gives "Busy", and any other value
    ''' keeps the default "Complete". The call returns True whenever it gets past the command.
    ''' </summary>
    Public Function WriteAnswers(Action As String) As Boolean

        Dim SQL As String = ""
        Dim Status As String = "Complete"

        Select Case Action

            Case "Complete"
                Status = "Complete"

            Case "Busy"
                Status = "Busy"

            Case "Completed"
                Status = "Complete"

        End Select

        SQL = "Exec ivw_save_survey_answers "
        SQL &= insUtils.Squote(insUtils.EscapeSql(Action))
        SQL &= ", " & insUtils.Squote(insUtils.EscapeSql(SiteCode))
        SQL &= ", " & insUtils.Squote(insUtils.EscapeSql(SurveyID))
        SQL &= ", " & insUtils.Squote(insUtils.EscapeSql(StaffCode))
        SQL &= ", " & insUtils.Squote(insUtils.EscapeSql(StaffName))
        ' ResponseDate keeps milliseconds here and is read back from the "key" column.
        ' WhenAnswered is cut to whole seconds.
        SQL &= ", " & insUtils.Squote(ResponseDate.ToString("yyyy-MM-dd HH:mm:ss.fff"))
        SQL &= ", " & insUtils.Squote(WhenAnswered.ToString("yyyy-MM-dd HH:mm:ss"))

        Dim jsSerializer As New System.Web.Script.Serialization.JavaScriptSerializer
        ' If serialization throws, the exception is rethrown unchanged and no command is run.
        Try
            Dim json As String = jsSerializer.Serialize(Answers)
            SQL &= ", " & insUtils.Squote(insUtils.EscapeSql(json))

        Catch ex As Exception
            Throw
        End Try

        ' WhenToShow is sent as its integer value rather than its name.
        SQL &= ", " & insUtils.Squote(CInt(pSurvey.WhenToShow).ToString)
        SQL &= ", " & insUtils.Squote(insUtils.EscapeSql(ResponseGroupID))
        SQL &= ", " & insUtils.Squote(insUtils.EscapeSql(Status))

        Run_SportalSqlCmd(SQL)

        Return True
    End Function

    ''' <summary>
    ''' Returns one instance per row for this site and survey, or an empty list when the query gives
    ''' no table. UnSentOnly limits the rows to those with no response_emailed value.
    ''' </summary>
    Public Shared Function ReadAllAnswers(SiteCode As String, Survey As Surveys.Survey, Optional UnSentOnly As Boolean = False) As List(Of SurveyAnswers)

        Dim insUtils As New Utils
        Dim SurveyID = Survey.Id

        Dim SQL As String
        Dim Response As SurveyAnswers
        Dim Responses As New List(Of SurveyAnswers)

        ' Change tracking is switched on for the table every time this method runs, before the
        ' select.
        Run_SportalSqlCmd("ALTER TABLE ivw_survey_answers ENABLE CHANGE_TRACKING")

        SQL = "Select * From ivw_survey_answers"
        SQL &= " Where Site_Code = " & insUtils.Squote(insUtils.EscapeSql(SiteCode))
        SQL &= " and Survey_ID = " & insUtils.Squote(insUtils.EscapeSql(SurveyID))
        If UnSentOnly Then SQL &= " and response_emailed is null"

        Dim dt = Get_SportalTable(SQL)

        If Not dt Is Nothing Then
            For Each dr In dt.Rows
                Dim StaffCode As String = insUtils.DBValue(dr("Staff_Code"))
                Dim StaffName As String = insUtils.DBValue(dr("Staff_Name"))

                Response = New SurveyAnswers(Survey, SiteCode, StaffCode, StaffName)

                With Response

                    .ResponseDate = insUtils.DBValue(dr("key"))
                    .WhenAnswered = insUtils.DBValue(dr("last_answered"))
                    .ResponseGroupID = insUtils.DBValue(dr("Response_Group_ID"))
                    If Not IsDBNull(dr("response_emailed")) Then .ResponseEmailed = dr("response_emailed")
                    .SurveyName = Survey.Name
                    .IsAnonymous = Survey.Anonymous

                    ' Only a stored "Complete" maps to "Completed". Any other status, "Busy"
                    ' included, is reported as "Pending".
                    If insUtils.DBValue(dr("status")) = "Complete" Then
                        .ResponseStatus = "Completed"
                    Else
                        .ResponseStatus = "Pending"
                    End If

                    Dim json As String = insUtils.DBValue(dr("answers"))

                    Dim jsSerializer As New System.Web.Script.Serialization.JavaScriptSerializer
                    ' If a row's JSON cannot be turned back into the list, that response is still
                    ' returned, but with an empty Answers list.
                    Try
                        .Answers = jsSerializer.Deserialize(json, .Answers.GetType)
                    Catch ex As Exception
                        .Answers = New clUnSortedList(Of String, Answer)
                    End Try

                    Responses.Add(Response)

                End With


            Next
        End If

        Return Responses

    End Function

    ''' <summary>
    ''' Uses the same row mapping as ReadAllAnswers, but skips rows with no staff code or no
    ''' answers. It keeps only rows whose last_answered is at or after ResponseDate, compared using
    ''' the same millisecond text format WriteAnswers uses. It does not switch on change tracking.
    ''' </summary>
    Public Shared Function ReadAllAnswersForResponseDate(SiteCode As String, Survey As Surveys.Survey, ResponseDate As Date, Optional UnSentOnly As Boolean = False) As List(Of SurveyAnswers)

        Dim insUtils As New Utils
        Dim SurveyID = Survey.Id

        Dim SQL As String
        Dim Response As SurveyAnswers
        Dim Responses As New List(Of SurveyAnswers)

        SQL = "Select * From ivw_survey_answers"
        SQL &= " Where staff_code is not null"
        SQL &= " and Site_Code = " & insUtils.Squote(insUtils.EscapeSql(SiteCode))
        SQL &= " and Survey_ID = " & insUtils.Squote(insUtils.EscapeSql(SurveyID))
        SQL &= " and answers is not null"
        If UnSentOnly Then SQL &= " and response_emailed is null"

        SQL &= " and last_answered >= " & insUtils.Squote(ResponseDate.ToString("yyyy-MM-dd HH:mm:ss.fff"))

        Dim dt = Get_SportalTable(SQL)

        If Not dt Is Nothing Then
            For Each dr In dt.Rows
                Dim StaffCode As String = insUtils.DBValue(dr("Staff_Code"))
                Dim StaffName As String = insUtils.DBValue(dr("Staff_Name"))

                Response = New SurveyAnswers(Survey, SiteCode, StaffCode, StaffName)

                With Response

                    .ResponseDate = insUtils.DBValue(dr("key"))
                    .WhenAnswered = insUtils.DBValue(dr("last_answered"))
                    .ResponseGroupID = insUtils.DBValue(dr("Response_Group_ID"))
                    .ResponseEmailed = insUtils.DBValue(dr("response_emailed"))
                    .SurveyName = Survey.Name
                    .IsAnonymous = Survey.Anonymous

                    If insUtils.DBValue(dr("status")) = "Complete" Then
                        .ResponseStatus = "Completed"
                    Else
                        .ResponseStatus = "Pending"
                    End If

                    Dim json As String = insUtils.DBValue(dr("answers"))

                    Dim jsSerializer As New System.Web.Script.Serialization.JavaScriptSerializer
                    Try
                        .Answers = jsSerializer.Deserialize(json, .Answers.GetType)
                    Catch ex As Exception
                        .Answers = New clUnSortedList(Of String, Answer)
                    End Try

                    Responses.Add(Response)
                End With

            Next
        End If

        Return Responses

    End Function

    <Serializable()> _
    Public Class Answer
        Public Qno As String
        Public Prompt As String
        Public Response As String

        ''' <summary>
        ''' The fields start as empty strings rather than Nothing, so a newly added entry always
        ''' serialises with three string values.
        ''' </summary>
        Public Sub New()
            Qno = ""
            Prompt = ""
            Response = ""
        End Sub

    End Class


End Class
End Namespace

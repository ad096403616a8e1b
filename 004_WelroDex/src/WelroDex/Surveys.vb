' Keeps a site's surveys in memory and moves them to and from a survey table as SQL text. Surveys
' holds a site code and a list keyed by survey Id: Read fills that list from rows, Add puts one
' survey in, and Write turns every entry into one batch of statements sent in a single call.
' Survey tracks its own edits through SurveyChanged and owns a tree of numbered SurveyQuestion
' objects, whose numbers AddQuestion, RemoveQuestion and ResequenceQuestions keep in step. The
' shared getActiveSurveys and GetUnansweredSurveys map rows the same way as Read but return new
' lists instead of filling SurveyList, and every query goes through Get_DramerexTable.
Imports ObsaTo
Imports System.Web.Script.Serialization
Namespace WelroDex
<Serializable>
Public Class Surveys
    Public SiteCode As String = ""
    ''' <summary>
    ''' Quoting and escaping helper for Read and Write; the shared functions cannot reach an
    ''' instance field, so each creates its own Utils.
    ''' </summary>
    Dim u As New Utils
    ''' <summary>
    ''' Keyed by survey Id, so Add and Read overwrite an entry with the same Id instead of adding a
    ''' second one.
    ''' </summary>
    Public SurveyList As New Core.APIDictionaryList(Of String, Survey)

    Public Sub New()
    End Sub
    Public Sub New(SiteCode As String)
        Me.SiteCode = SiteCode
    End Sub
    Public Sub Add(thisSurvey As Survey)
        ' Id must be set before calling, because it is the key: two surveys whose Id is still ""
        ' collapse into one entry and the later one wins.
        SurveyList(thisSurvey.Id) = thisSurvey
    End Sub

    <Serializable>
    Partial Public Class Survey
        ''' <summary>
        ''' Write stores this as its integer value and the loaders read it back the same way, so
        ''' member order fixes the stored numbers: FirstDailyClockOn is 0 and EveryClockOff is 5.
        ''' Reordering the members changes what existing rows mean.
        ''' </summary>
        Public Enum eWhentoShow
            FirstDailyClockOn
            LastDailyClockOff
            OnceOffClockOn
            OnceOffClockOff
            EveryClockOn
            EveryClockOff
        End Enum
        Public Enum eSurveyAnswerLayout
            ShowAllQuestions_HideSubUntilNeeded
            ShowAsWizard
        End Enum
        Private _Id As String = ""
        Private _Name As String = ""
        ''' <summary>
        ''' The start defaults to a later date than the end, so no moment falls between them until
        ''' both are set.
        ''' </summary>
        Private _StartDate As Date = #1/1/3000#
        Private _EndDate As Date = #1/1/1900#
        Private _SurveyQuestions As List(Of SurveyQuestion) = New List(Of SurveyQuestion)
        Private _ShowToDepartments As List(Of String) = New List(Of String)
        Private _Mandatory As Boolean = True
        Private _Anonymous As Boolean = False
        ''' <summary>
        ''' A new survey is shown at the last daily clock-off unless WhenToShow is set.
        ''' </summary>
        Private _WhenToShow As eWhentoShow = eWhentoShow.LastDailyClockOff
        Public SendEmail As Boolean = False
        Public SendAfter As Date
        Public SendTo As String = ""
        Public WhoChanged As String = ""
        Public WhenChanged As Date
        Public SiteCode As String
        Public SurveyAnswerLayout As eSurveyAnswerLayout = eSurveyAnswerLayout.ShowAllQuestions_HideSubUntilNeeded
        Public ShowAllQuestions As Boolean = False
        Public ShowPromptForFirstOrLast As Boolean = True

        ''' <summary>
        ''' Flattens top-level questions and their direct sub-questions into one list sorted by Qno
        ''' with the default string order. Numbers sort as text, so "1", "2", "10" come out as "1",
        ''' "10", "2". Sub-questions below the second level are not included.
        ''' </summary>
        Public Function QuestionsByQno() As SortedList(Of String, SurveyQuestion)
            Dim SQL As New SortedList(Of String, SurveyQuestion)
            For i As Integer = 0 To Me.SurveyQuestions.Count - 1
                Dim SQ As SurveyQuestion = SurveyQuestions(i)
                ' On a duplicate Qno the first question seen is kept and later ones are dropped
                ' without error.
                If SQL.ContainsKey(SQ.Qno) = False Then
                    SQL.Add(SQ.Qno, SQ)
                End If
                If SQ.SubQuestions.Count > 0 Then
                    For s As Integer = 0 To SQ.SubQuestions.Count - 1
                        Dim sSq As SurveyQuestion = SQ.SubQuestions(s)
                        If SQL.ContainsKey(sSq.Qno) = False Then
                            SQL.Add(sSq.Qno, sSq)
                        End If
                    Next
                End If
            Next
            Return SQL
        End Function
        ''' <summary>
        ''' Returns a sorted copy, so sorting never reorders SurveyQuestions itself; the setter
        ''' stores nothing and the order is always recomputed.
        ''' </summary>
        Public Property SortedSurveyQuestions As List(Of SurveyQuestion)
            Get
                Dim retval As New List(Of SurveyQuestion)
                retval.AddRange(SurveyQuestions)
                ' Each Qno is joined after the same message-text prefix and the rightmost 20
                ' characters are compared as strings, so once the joined text is longer than 20
                ' characters only its tail decides the order.
                retval.Sort(Function(q1, q2) (Right(StringTable.StringTable.GetMessageText(1056960) & q1.Qno, 20).CompareTo(Right(StringTable.StringTable.GetMessageText(1056960) & q2.Qno, 20))))
                Return retval
            End Get
            Set(value As List(Of SurveyQuestion))

            End Set
        End Property
        Public Property Id As String
            Get
                Return _Id
            End Get
            Set(value As String)
                ' This and the scalar setters below set SurveyChanged only when the value differs,
                ' and none of them clears it; only code outside the setters sets it back to False.
                If _Id <> value Then SurveyChanged = True
                _Id = value
            End Set
        End Property
        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(value As String)
                If _Name <> value Then SurveyChanged = True
                _Name = value
            End Set
        End Property
        Public Property StartDate As Date
            Get
                Return _StartDate
            End Get
            Set(value As Date)
                If _StartDate <> value Then SurveyChanged = True
                _StartDate = value
            End Set
        End Property
        Public Property EndDate As Date
            Get
                Return _EndDate
            End Get
            Set(value As Date)
                If _EndDate <> value Then SurveyChanged = True
                _EndDate = value
            End Set
        End Property

        Public Property SurveyQuestions As List(Of SurveyQuestion)
            Get
                Return _SurveyQuestions
            End Get
            Set(value As List(Of SurveyQuestion))
                ' Going from Nothing to a list, or from a list to Nothing, counts as a change
                ' without comparing contents.
                If _SurveyQuestions Is Nothing AndAlso value IsNot Nothing Then
                    SurveyChanged = True
                ElseIf _SurveyQuestions IsNot Nothing AndAlso value Is Nothing Then
                    SurveyChanged = True
                Else
                    Try
                        ' Contents are compared by their JSON text, so the same questions in a
                        ' different order count as a change. If serialising fails, the flag keeps
                        ' its current value.
                        Dim old As String = Core.JSONSerialise(_SurveyQuestions)
                        Dim newS As String = Core.JSONSerialise(value)
                        If old <> newS Then SurveyChanged = True
                    Catch ex As Exception

                    End Try
                End If
                ' The list is stored by reference, so later edits made through that list skip this
                ' setter and leave SurveyChanged as it is.
                _SurveyQuestions = value
            End Set
        End Property
        ''' <summary>
        ''' Compared the same way as SurveyQuestions: a null transition or a change in JSON text
        ''' marks the survey as changed.
        ''' </summary>
        Public Property ShowToDepartments As List(Of String)
            Get
                Return _ShowToDepartments
            End Get
            Set(value As List(Of String))
                If _ShowToDepartments Is Nothing AndAlso value IsNot Nothing Then
                    SurveyChanged = True
                ElseIf _ShowToDepartments IsNot Nothing AndAlso value Is Nothing Then
                    SurveyChanged = True
                Else
                    Try
                        Dim old As String = Core.JSONSerialise(_ShowToDepartments)
                        Dim newS As String = Core.JSONSerialise(value)
                        If old <> newS Then SurveyChanged = True
                    Catch ex As Exception

                    End Try
                End If
                _ShowToDepartments = value
            End Set
        End Property
        Public Property Mandatory As Boolean
            Get
                Return _Mandatory
            End Get
            Set(value As Boolean)
                If _Mandatory <> value Then SurveyChanged = True
                _Mandatory = value
            End Set
        End Property
        Public Property Anonymous As Boolean
            Get
                Return _Anonymous
            End Get
            Set(value As Boolean)
                If _Anonymous <> value Then SurveyChanged = True
                _Anonymous = value
            End Set
        End Property
        Public Property WhenToShow As eWhentoShow
            Get
                Return _WhenToShow
            End Get
            Set(value As eWhentoShow)
                If _WhenToShow <> value Then SurveyChanged = True
                _WhenToShow = value
            End Set
        End Property


        ''' <summary>
        ''' Starts True, so a newly built survey counts as changed. Neither flag is kept by binary
        ''' serialisation.
        ''' </summary>
        <NonSerialized> Public SurveyChanged As Boolean = True
        ''' <summary>
        ''' Write checks this against sql.ActionDelete; any other value, including "", is written
        ''' with the other action code.
        ''' </summary>
        <NonSerialized> Public Action As String = ""
        ''' <summary>
        ''' An empty survey, filled afterwards from a stored one.
        ''' </summary>
        Sub New()
        End Sub
        ''' <summary>
        ''' The Id comes from the current time formatted with a message-text pattern, so two surveys
        ''' created in the same formatted instant would share an Id and replace each other in a
        ''' Surveys list.
        ''' </summary>
        Sub New(SiteCode As String, Name As String, WhoChanged As String, StartDate As Date, EndDate As Date)
            Dim d As Date = Now
            Me.Id = d.ToString(StringTable.StringTable.GetMessageText(611634))
            Me.Name = Name
            ' .Date drops the time of day, so both bounds are stored at midnight.
            Me.StartDate = StartDate.Date
            Me.EndDate = EndDate.Date
            Me.WhoChanged = WhoChanged
            Me.SiteCode = SiteCode
        End Sub
        ''' <summary>
        ''' Adds a question, or replaces the top-level question with the same Qno, and numbers its
        ''' direct sub-questions from the parent. Marks the survey changed even when nothing
        ''' differs.
        ''' </summary>
        Public Sub AddQuestion(q As SurveyQuestion)
            Dim FoundAndquestionSet As Boolean
            SurveyChanged = True
            If q.Qno = "" Then
                ' An empty Qno becomes Count + 1: with three questions the new one is "4". If
                ' numbers have gaps, for example "1" and "3", the new number "3" already exists
                ' and that question is replaced instead of appended.
                Dim n As Integer = SurveyQuestions.Count + 1
                q.Qno = n.ToString
            End If
            FoundAndquestionSet = False
            For i As Integer = 0 To SurveyQuestions.Count - 1
                ' Only top-level questions are searched; a sub-question with the same Qno is not
                ' replaced.
                If SurveyQuestions(i).Qno = q.Qno Then
                    SurveyQuestions(i) = q
                    FoundAndquestionSet = True
                    Exit For
                End If
            Next
            ' Sub-questions are renumbered as the parent number, a non-breaking space (Chr(160))
            ' and a 1-based index, so parent "3" gives its two sub-questions "3 1" and "3 2".
            ' Their own sub-questions are not renumbered here.
            For ii As Integer = 0 To q.SubQuestions.Count - 1
                Dim subq As SurveyQuestion = q.SubQuestions(ii)
                subq.Qno = q.Qno & Chr(160) & (ii + 1).ToString
            Next
            If FoundAndquestionSet = False Then
                SurveyQuestions.Add(q)
            End If
        End Sub
        ''' <summary>
        ''' Without an argument, numbers top-level questions 1..n in list order and then every
        ''' nested level below them. With a parent, numbers only that parent's subtree from its
        ''' current Qno.
        ''' </summary>
        Public Sub ResequenceQuestions(Optional ParentQuestion As SurveyQuestion = Nothing)
            If ParentQuestion Is Nothing Then
                For i As Integer = 0 To SurveyQuestions.Count - 1
                    Dim n As Integer = i + 1
                    Dim NewQno As String = n.ToString
                    SurveyQuestions(i).Qno = NewQno
                    If SurveyQuestions(i).SubQuestions.Count > 0 Then
                        ResequenceQuestions(SurveyQuestions(i))
                    End If
                Next
            Else
                For i As Integer = 0 To ParentQuestion.SubQuestions.Count - 1
                    Dim subq As SurveyQuestion = ParentQuestion.SubQuestions(i)
                    ' After question "2" is removed from "1", "2", "3", the old "3" becomes "2"
                    ' and its sub-questions "3 1", "3 2" become "2 1", "2 2".
                    Dim NewQno As String = ParentQuestion.Qno & Chr(160) & (i + 1).ToString
                    subq.Qno = NewQno
                    ' The subtree is renumbered once for each grandchild; every pass gives the
                    ' same numbers, and a sub-question with no children of its own is not visited
                    ' again.
                    For ii As Integer = 0 To subq.SubQuestions.Count - 1
                        ResequenceQuestions(subq)
                    Next
                Next
            End If
        End Sub
        ''' <summary>
        ''' Removes a top-level question matched by Qno, not by reference, and then renumbers what
        ''' is left. SurveyChanged is set before any check, so even a call that removes nothing
        ''' marks the survey changed.
        ''' </summary>
        Public Sub RemoveQuestion(q As SurveyQuestion)
            SurveyChanged = True
            If q.Qno = "" Then Exit Sub
            Dim Found As Boolean = False
            ' Scans from the end and stops at the first match, so if Qnos are duplicated only the
            ' last of them is removed.
            For i As Integer = SurveyQuestions.Count - 1 To 0 Step -1
                If SurveyQuestions(i).Qno = q.Qno Then
                    SurveyQuestions.RemoveAt(i)
                    Found = True
                    Exit For
                End If
            Next
            If Found Then
                ' Renumbering runs only after a removal, so existing gaps stay when nothing
                ' matched.
                ResequenceQuestions()
            End If
        End Sub
    End Class

    <Serializable>
    Public Class SurveyQuestion
        Public Enum QuestionTypes
            FreeText
            SingleChoice
            MultipleChoice
            Message
        End Enum
        Private _Qno As String
        Public PromptText As String
        Public QuestionType As QuestionTypes
        Public Required As Boolean
        Public MultipleOptions As List(Of String)
        Public MultiLineText As Boolean
        Public IsSubQuestion As Boolean
        ''' <summary>
        ''' Links a sub-question to a key on its parent; SubQuestionsForKey selects by exact match
        ''' on this value.
        ''' </summary>
        Public ParentKeyForsubquestions As String
        Public SubQuestions As List(Of SurveyQuestion)
        Public Property Qno As String
            Get
                Return _Qno
            End Get
            Set(value As String)
                _Qno = value
            End Set
        End Property
        ''' <summary>
        ''' Defaults: no number, required, single-line text and empty option and sub-question lists,
        ''' so callers can add to the lists without null checks.
        ''' </summary>
        Sub New()
            _Qno = ""
            PromptText = ""
            Required = True
            MultipleOptions = New List(Of String)
            MultiLineText = False
            IsSubQuestion = False
            ParentKeyForsubquestions = ""
            SubQuestions = New List(Of SurveyQuestion)
        End Sub
        ''' <summary>
        ''' Sets the same defaults as the constructor above and then assigns the given number
        ''' through the Qno property.
        ''' </summary>
        Sub New(QuestionNumber As String)
            _Qno = ""
            PromptText = ""
            Required = True
            MultipleOptions = New List(Of String)
            MultiLineText = False
            IsSubQuestion = False
            ParentKeyForsubquestions = ""
            SubQuestions = New List(Of SurveyQuestion)
            Qno = QuestionNumber
        End Sub
        ''' <summary>
        ''' Returns a new list of the direct sub-questions whose key equals ParentKey; deeper levels
        ''' are not searched, and no match gives an empty list.
        ''' </summary>
        Public Function SubQuestionsForKey(ParentKey As String) As List(Of SurveyQuestion)
            Dim retval As New List(Of SurveyQuestion)
            For i As Integer = 0 To SubQuestions.Count - 1
                If SubQuestions(i).ParentKeyForsubquestions = ParentKey Then retval.Add(SubQuestions(i))
            Next
            Return retval
        End Function
    End Class


    Public Enum eSurveyStatus
        Active
        Expired
        Future
        CurrentRequiringEmail
        ''' <summary>
        ''' Read adds no date condition for All, so every survey of the site is returned.
        ''' </summary>
        All = 99
    End Enum
    ''' <summary>
    ''' Returns the site's surveys whose start and end dates enclose the current time, earliest
    ''' start first, as a new list. A failing query returns an empty list instead of throwing.
    ''' </summary>
    Public Shared Function getActiveSurveys(SiteCode As String) As List(Of Survey)
        Dim u As New Utils
        Dim retval As New List(Of Survey)
        Dim s As String = sql.sap_readActiveSurveys
        s &= sql.andClause & sql.fld_SiteCode & " = " & u.Squote(u.EscapeSql(SiteCode))
        ' For site "S1" at 2024-05-01 10:00:00 the query ends: Site_Code = 'S1' and '2024-05-01
        ' 10:00:00' between Start_Date and End_Date and '2024-05-01 10:00:00' <= End_Date Order By
        ' Start_Date Asc.
        s &= " and " & u.Squote(Now.ToString(sql.sqlDateTimeFormat)) & " between " & sql.sqlStartDate & " and " & sql.sqlEndDate
        s &= " and " & u.Squote(Now.ToString(sql.sqlDateTimeFormat)) & " <= " & sql.sqlEndDate & sql.orderByStartDateAsc
        Dim dt As DataTable = Nothing
        Try
            dt = Get_DramerexTable(s)
        Catch ex As Exception
            Return retval
        End Try

        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim dr As DataRow = dt.Rows(i)
                    Dim ns As New Survey
                    With ns
                        .SiteCode = dr(sql.fld_SiteCode)
                        .SurveyChanged = False
                        ' Flags are read by comparing the column with "True"; any other value
                        ' reads as False, matching what Write stores through sql.boolTrue.
                        .Anonymous = If(dr(sql.fld_SurveyAnonymous) = "True", True, False)
                        ' The date is cut to its short date text and parsed again, which drops the
                        ' time of day.
                        .EndDate = CDate(dr(sql.fld_SurveyEndDate).ToShortDateString)
                        .Id = dr(sql.fld_SurveyId)
                        .Mandatory = If(dr(sql.fld_SurveyMandatory) = "True", True, False)
                        .Name = dr(sql.fld_SurveyName)
                        ' Departments are not read from the row, so every loaded survey has an
                        ' empty department list.
                        .ShowToDepartments = New List(Of String)
                        .StartDate = CDate(dr(sql.fld_SurveyStartDate).ToShortDateString)
                        Dim sQ As String = dr(sql.fld_SurveyQuestions)
                        Dim SD As New JavaScriptSerializer
                        ' Question JSON that cannot be parsed leaves the survey with no questions
                        ' instead of failing the whole load.
                        Try
                            .SurveyQuestions = SD.Deserialize(Of List(Of SurveyQuestion))(sQ)
                        Catch cx As Exception
                            .SurveyQuestions = New List(Of SurveyQuestion)
                        End Try
                        .WhenChanged = dr(sql.fld_WhenChanged)
                        .WhoChanged = dr(sql.fld_WhoChanged)
                        ' The stored integer is converted to the enum, so a value outside 0 to 5
                        ' is kept as an unnamed enum value.
                        .WhenToShow = dr(sql.fld_Survey_WhenToShow)
                        .ShowPromptForFirstOrLast = If(dr(sql.fld_Survey_ShowPromptForFirstOrLast) = "True", True, False)
                    End With
                    retval.Add(ns)
                Next
            End If
        End If
        Return retval
    End Function
    ''' <summary>
    ''' Same filter and mapping as getActiveSurveys, with an extra condition over the answers table
    ''' to leave out surveys that this staff code has answered at or before the current time.
    ''' </summary>
    Public Shared Function GetUnansweredSurveys(Sitecode As String, StaffCode As String) As List(Of Survey)
        Dim u As New Utils
        Dim retval As New List(Of Survey)
        Dim s As String = sql.sap_readActiveSurveys
        s &= sql.andClause & sql.fld_SiteCode & " = " & u.Squote(u.EscapeSql(Sitecode))
        s &= " and " & u.Squote(Now.ToString(sql.sqlDateTimeFormat)) & " between " & sql.sqlStartDate & " and " & sql.sqlEndDate
        s &= " and " & u.Squote(Now.ToString(sql.sqlDateTimeFormat)) & " <= " & sql.sqlEndDate
        ' The answers subquery joins on Survey_ID and filters by Staff_Code and When_Changed,
        ' using the same escaping and date format as the outer query.
        s &= sql.andClause & sql.fld_SurveyId & " not in (select c." & sql.fld_SurveyId
        s &= " from " & sql.tbl_StaffSurveyAnswers & " as c"
        s &= sql.whereClause & "c." & sql.fld_StaffCode & " = " & u.Squote(u.EscapeSql(StaffCode))
        s &= sql.andClause & "c." & sql.fld_WhenChanged & " <=" & u.Squote(Now.ToString(sql.sqlDateTimeFormat)) & ")"
        s &= " group by c." & sql.fld_SurveyId & ")"
        s &= sql.orderByStartDateAsc
        Dim dt As DataTable = Nothing
        Try
            dt = Get_DramerexTable(s)
        Catch ex As Exception
            Return retval
        End Try

        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim dr As DataRow = dt.Rows(i)
                    Dim ns As New Survey
                    With ns
                        .SiteCode = dr(sql.fld_SiteCode)
                        .SurveyChanged = False
                        .Anonymous = If(dr(sql.fld_SurveyAnonymous) = "True", True, False)
                        .EndDate = CDate(dr(sql.fld_SurveyEndDate).ToShortDateString)
                        .Id = dr(sql.fld_SurveyId)
                        .Mandatory = If(dr(sql.fld_SurveyMandatory) = "True", True, False)
                        .Name = dr(sql.fld_SurveyName)
                        .ShowToDepartments = New List(Of String)
                        .StartDate = CDate(dr(sql.fld_SurveyStartDate).ToShortDateString)
                        Dim sQ As String = dr(sql.fld_SurveyQuestions)
                        Dim SD As New JavaScriptSerializer
                        Try
                            .SurveyQuestions = SD.Deserialize(Of List(Of SurveyQuestion))(sQ)
                        Catch cx As Exception
                            .SurveyQuestions = New List(Of SurveyQuestion)
                        End Try
                        .WhenChanged = dr(sql.fld_WhenChanged)
                        .WhoChanged = dr(sql.fld_WhoChanged)
                        .WhenToShow = dr(sql.fld_Survey_WhenToShow)
                        .ShowPromptForFirstOrLast = If(dr(sql.fld_Survey_ShowPromptForFirstOrLast) = "True", True, False)
                    End With
                    retval.Add(ns)
                Next
            End If
        End If
        Return retval
    End Function
    ''' <summary>
    ''' Fills SurveyList with the site's surveys for the given status and returns False only when
    ''' the query throws. Conditions for each status come from message texts and are added after the
    ''' site condition.
    ''' </summary>
    Public Function Read(Status As eSurveyStatus) As Boolean
        Dim s As String = StringTable.StringTable.GetMessageText(601492)
        s &= sql.andClause & sql.fld_SiteCode & " = " & u.Squote(u.EscapeSql(SiteCode))
        Select Case Status
            Case eSurveyStatus.Active
                s &= " and " & u.Squote(Now.ToString(sql.sqlDateTimeFormat))
                s &= StringTable.StringTable.GetMessageText(125730) & u.Squote(Now.ToString(sql.sqlDateTimeFormat))
                s &= StringTable.StringTable.GetMessageText(601586)
            Case eSurveyStatus.Expired
                s &= StringTable.StringTable.GetMessageText(125730) & u.Squote(Now.ToString(sql.sqlDateTimeFormat))
                s &= StringTable.StringTable.GetMessageText(601638)
            Case eSurveyStatus.Future
                s &= StringTable.StringTable.GetMessageText(125730) & u.Squote(Now.ToString(sql.sqlDateTimeFormat))
                s &= StringTable.StringTable.GetMessageText(601688)
            Case eSurveyStatus.CurrentRequiringEmail
                s &= " and " & u.Squote(Now.ToString(sql.sqlDateTimeFormat))
                s &= StringTable.StringTable.GetMessageText(125730)
                s &= StringTable.StringTable.GetMessageText(601742) & u.Squote(Now.ToString(sql.sqlDateTimeFormat))
                s &= StringTable.StringTable.GetMessageText(601586)
                s &= StringTable.StringTable.GetMessageText(601750)
                s &= ")"
                s &= StringTable.StringTable.GetMessageText(602064)
            ' No condition is added, so the query keeps only the base text and the site filter.
            Case eSurveyStatus.All

        End Select
        Dim dt As DataTable = Nothing
        Try
            dt = Get_DramerexTable(s)
        Catch ex As Exception
            ' On a query error SurveyList is left as it was.
            Return False
        End Try

        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                ' The list is replaced only when rows come back; with no rows the previous
                ' SurveyList stays in place and Read still returns True.
                SurveyList = New Core.APIDictionaryList(Of String, Survey)
                For i As Integer = 0 To dt.Rows.Count - 1
                    Dim dr As DataRow = dt.Rows(i)
                    Dim ns As New Survey
                    With ns
                        .SiteCode = dr(sql.fld_SiteCode)
                        .SurveyChanged = False
                        .Anonymous = If(dr(sql.fld_SurveyAnonymous) = "True", True, False)
                        .EndDate = CDate(dr(sql.fld_SurveyEndDate).ToShortDateString)
                        .Id = dr(sql.fld_SurveyId)
                        .Mandatory = If(dr(sql.fld_SurveyMandatory) = "True", True, False)
                        .Name = dr(sql.fld_SurveyName)
                        .ShowToDepartments = New List(Of String)
                        .StartDate = CDate(dr(sql.fld_SurveyStartDate).ToShortDateString)
                        Dim sQ As String = dr(sql.fld_SurveyQuestions)
                        Dim SD As New JavaScriptSerializer
                        Try
                            .SurveyQuestions = SD.Deserialize(Of List(Of SurveyQuestion))(sQ)
                        Catch cx As Exception
                            .SurveyQuestions = New List(Of SurveyQuestion)
                        End Try
                        .SendTo = dr(StringTable.StringTable.GetMessageText(602114))
                        .SendEmail = dr(StringTable.StringTable.GetMessageText(602132)) = "True"
                        ' SendAfter is built by joining the current time in one message-text
                        ' format, a second message text and the row's column, then parsing the
                        ' result with CDate. A value that does not parse throws out of Read,
                        ' because only the fetch sits inside the Try.
                        .SendAfter = CDate(Now.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(4832) & dr(StringTable.StringTable.GetMessageText(602160)))
                        .WhenChanged = dr(sql.fld_WhenChanged)
                        .WhoChanged = dr(sql.fld_WhoChanged)
                        .WhenToShow = dr(sql.fld_Survey_WhenToShow)
                        .ShowPromptForFirstOrLast = If(dr(sql.fld_Survey_ShowPromptForFirstOrLast) = "True", True, False)
                    End With
                    ' Keyed by Id, so a duplicate Id in the rows leaves only the later row.
                    Me.SurveyList(ns.Id) = ns
                Next
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds one statement per survey in SurveyList and sends them all in one call. It returns
    ''' True whatever the call returns; an empty list sends an empty string.
    ''' </summary>
    Public Function Write() As Boolean
        Dim AllSql As String = ""
        ' Keys are read by index, so statements follow the list's key order.
        For i As Integer = 0 To SurveyList.Count - 1
            Dim Key As String = SurveyList.Keys(i)
            Dim Nsql As String = ""
            Nsql = StringTable.StringTable.GetMessageText(602178)
            Dim s As Survey = SurveyList(Key)
            ' Only sql.ActionDelete is passed through; every other Action value, including "", is
            ' written as the other action code.
            Select Case s.Action
                Case sql.ActionDelete
                    Nsql &= u.Squote(sql.ActionDelete)
                Case Else
                    Nsql &= u.Squote(StringTable.StringTable.GetMessageText(23702))
            End Select
            ' The collection's SiteCode is written, not each survey's own SiteCode, so a survey
            ' loaded from another site is saved under this one.
            Nsql &= "," & u.Squote(u.EscapeSql(SiteCode))
            Nsql &= "," & u.Squote(u.EscapeSql(s.Id))
            Nsql &= "," & u.Squote(u.EscapeSql(s.Name))
            Nsql &= "," & u.Squote(s.StartDate.ToString(sql.sqlDateTimeFormat))
            Nsql &= "," & u.Squote(s.EndDate.ToString(sql.sqlDateTimeFormat))
            Nsql &= "," & u.Squote(If(s.Mandatory, sql.boolTrue, sql.boolFalse))
            Nsql &= "," & u.Squote(If(s.Anonymous, sql.boolTrue, sql.boolFalse))
            ' Stored as the enum's integer text, for example EveryClockOff as '5', which the
            ' loaders convert back.
            Nsql &= "," & u.Squote(CInt(s.WhenToShow).ToString)
            Nsql &= "," & u.Squote(u.EscapeSql(s.WhoChanged))
            ' The change time is always the moment of writing, formatted with a message-text
            ' pattern; s.WhenChanged is not used.
            Nsql &= "," & u.Squote(Now.ToString(StringTable.StringTable.GetMessageText(44156)))
            Dim js As New JavaScriptSerializer
            Dim q As String = ""
            ' If serialising fails, q stays "" and an empty Questions value is written, which the
            ' loaders read back as no questions.
            Try
                q = js.Serialize(s.SurveyQuestions)
            Catch e As Exception

            End Try
            Nsql &= "," & u.Squote(u.EscapeSql(q))
            Nsql &= "," & u.Squote(If(s.SendEmail = True, sql.boolTrue, sql.boolFalse))
            ' SendAfter is written through a message-text format pattern, so its layout must match
            ' what Read parses from that column.
            Nsql &= "," & u.Squote(Format(s.SendAfter, StringTable.StringTable.GetMessageText(67500)))
            Nsql &= "," & u.Squote(u.EscapeSql(s.SendTo))
            Nsql &= "," & u.Squote(If(s.ShowPromptForFirstOrLast = True, sql.boolTrue, sql.boolFalse))
            AllSql &= Nsql
            s = Nothing
        Next
        ' All statements go in one request, so how a failure in one of them affects the others
        ' depends on the called method.
        Run_DramerexSqlCmd(AllSql)
        Return True
    End Function

    ''' <summary>
    ''' Every survey query goes through here to the REST module's table reader.
    ''' </summary>
    Friend Shared Function Get_DramerexTable(ByVal SqlT As String) As DataTable
        Return Global.WelroDex.SportalRestAPI.restModSportal.Get_SportalTable(SqlT)
    End Function

    ''' <summary>
    ''' Sends the batch built by Write to the REST module's command runner and returns its result
    ''' text unchanged.
    ''' </summary>
    Friend Shared Function Run_DramerexSqlCmd(ByVal SqlT As String) As String
        Return Global.WelroDex.SportalRestAPI.restModSportal.Run_SportalSqlCmd(SqlT)
    End Function

    ''' <summary>
    ''' Table, column and clause texts for the survey queries above. Surveys are kept in the Sportal
    ''' database beside ivw_survey_answers (see SurveyAnswers), in the same column style. Dates go
    ''' in the format SurveyAnswers writes, and flags as the "True"/"False" text the loaders test for.
    ''' </summary>
    Private NotInheritable Class sql
        ''' <summary>
        ''' The private constructor keeps this constants holder from being instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

        Friend Const tbl_Surveys As String = "ivw_surveys"
        Friend Const tbl_StaffSurveyAnswers As String = "ivw_survey_answers"

        Friend Const fld_SiteCode As String = "Site_Code"
        Friend Const fld_StaffCode As String = "Staff_Code"
        Friend Const fld_SurveyId As String = "Survey_ID"
        Friend Const fld_SurveyName As String = "Survey_Name"
        Friend Const fld_SurveyStartDate As String = "Start_Date"
        Friend Const fld_SurveyEndDate As String = "End_Date"
        Friend Const fld_SurveyMandatory As String = "Mandatory"
        Friend Const fld_SurveyAnonymous As String = "Anonymous"
        Friend Const fld_SurveyQuestions As String = "Questions"
        Friend Const fld_WhenChanged As String = "When_Changed"
        Friend Const fld_WhoChanged As String = "Who_Changed"
        Friend Const fld_Survey_WhenToShow As String = "When_To_Show"
        Friend Const fld_Survey_ShowPromptForFirstOrLast As String = "Show_Prompt_For_First_Or_Last"

        ' Used as bare column names in "<now> between Start_Date and End_Date".
        Friend Const sqlStartDate As String = fld_SurveyStartDate
        Friend Const sqlEndDate As String = fld_SurveyEndDate
        ''' <summary>
        ''' Twenty-four-hour sortable layout, so the quoted current time compares correctly against
        ''' the date columns in the queries above.
        ''' </summary>
        Friend Const sqlDateTimeFormat As String = "yyyy-MM-dd HH:mm:ss"

        Friend Const whereClause As String = " Where "
        Friend Const andClause As String = " and "
        Friend Const orderByStartDateAsc As String = " Order By " & fld_SurveyStartDate & " Asc"

        ' Every survey row; the callers add the site and date conditions with andClause.
        Friend Const sap_readActiveSurveys As String = "Select * From " & tbl_Surveys & " Where 1 = 1"

        ' Survey.Action as set by frmSurveySettings: "N" new, "D" delete, "" unchanged.
        Friend Const ActionDelete As String = "D"

        ''' <summary>
        ''' Written as text and matched by the loaders' comparison with "True", so both sides must
        ''' keep this exact spelling.
        ''' </summary>
        Friend Const boolTrue As String = "True"
        Friend Const boolFalse As String = "False"
    End Class
End Class
End Namespace

' Talks to a paged JSON web service for payroll data. It reads employees with their pay rates, pay
' elements, cost centres, leave categories and balances, payrolls and timesheets. It also writes
' pay rates and timesheets and deletes timesheet transactions. SetCompanyInfo should run first,
' because it fills the module fields (site name, organisation values, URL flags) that every
' request URL and the login prompt read. Every public call goes through CreateWebRequest, which
' logs in again through PromptForLogin when the shared token is empty or four minutes old, builds
' the URL, sends the request and logs it to the debug window if that window is open. Paged readers
' fetch a first page with no page number, then pages 1 to totalPages-1, and JSON_Deserialise turns
' each body into the nested classes at the end of the module.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports WelroDex.Xero.modXero

Namespace WelroDex.IPayroll
Public Module _comodIPayroll
    ''' <summary>
    ''' The token appended to every request URL; an empty value makes the next CreateWebRequest call
    ''' log in first.
    ''' </summary>
    Dim AuthToken As String = ""
    ''' <summary>
    ''' ClientID, ClientSecret and AuthCode take SetCompanyInfo's Username, Password and CompanyCode
    ''' arguments.
    ''' </summary>
    Dim ClientID As String = ""
    Dim ClientSecret As String = ""
    ''' <summary>
    ''' Despite its name, this holds the time the token was obtained: AuthenticateWithIPayroll sets
    ''' it to Now, and CreateWebRequest treats the token as stale four minutes after that.
    ''' </summary>
    Dim AccessTokenExpiry As Date = Now
    Dim AuthCode As String = ""
    ''' <summary>
    ''' Set by SetCompanyInfo; PromptForLogin tests this field to decide whether to ask about
    ''' ForceUSWeb-style access on each login pass.
    ''' </summary>
    Dim SiteName As String = ""
    ''' <summary>
    ''' Both start from the string table and both go into every base URL; SetCompanyInfo overwrites
    ''' OrganisationID when ForceUSWeb is set and Organisation when IsNZ is passed.
    ''' </summary>
    Dim OrganisationID As String = StringTable.StringTable.GetMessageText(250220)
    Dim Organisation As String = StringTable.StringTable.GetMessageText(250238)
    ''' <summary>
    ''' Chooses between two URL segments in CreateWebRequest; SetCompanyInfo sets it True when IsNZ
    ''' is passed, and nothing shown sets it back to False.
    ''' </summary>
    Dim WasUK As Boolean = False
    ''' <summary>
    ''' Once True it stays True for the life of the module, so SetCompanyInfo stops asking the
    ''' question and keeps the alternative OrganisationID on every later call.
    ''' </summary>
    Dim ForceUSWeb As Boolean = False

    ''' <summary>
    ''' Stores the settings that later requests read and always returns an empty string. It makes no
    ''' request, so wrong credentials only show up when the first CreateWebRequest call logs in.
    ''' </summary>
    Public Function SetCompanyInfo(ByVal SiteName As String, ByVal CompanyCode As String, ByVal Username As String, ByVal Password As String, ByVal IsNZ As Boolean) As String
        _comodIPayroll.SiteName = SiteName
        ' When the argument equals this string-table value, the session user name is stored
        ' instead. The site-name tests below still use the argument, because the unqualified
        ' SiteName there is the parameter and not the field.
        If _comodIPayroll.SiteName = StringTable.StringTable.GetMessageText(25274) Then _comodIPayroll.SiteName = WelroDex.Cloud.Session.modSession.Username
        AuthCode = CompanyCode
        ClientID = Username
        ClientSecret = Password
        If Not ForceUSWeb Then
            ' The question is asked only while ForceUSWeb is False, so a Yes answer is never asked
            ' for again. The last case also requires the first site's full name to match a
            ' string-table value.
            If SiteName.Contains(StringTable.StringTable.GetMessageText(178244)) OrElse SiteName.Contains(StringTable.StringTable.GetMessageText(178256)) OrElse SiteName = StringTable.StringTable.GetMessageText(178268) OrElse SiteName = StringTable.StringTable.GetMessageText(178288) OrElse (SiteName = StringTable.StringTable.GetMessageText(25274) AndAlso _comodFiles.GarviDex.Sites(0).FullSiteName = StringTable.StringTable.GetMessageText(250266)) Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, StringTable.StringTable.GetMessageText(250298), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then ForceUSWeb = True
            End If
        End If

        ' IsNZ False leaves Organisation and WasUK as earlier calls left them, so switching
        ' companies does not reset these two.
        If IsNZ Then
            Organisation = StringTable.StringTable.GetMessageText(250438)
            WasUK = True
        End If

        If ForceUSWeb Then
            OrganisationID = StringTable.StringTable.GetMessageText(250458)
        End If

        ' System engineers get the debug window. A new form is made when none exists or the old
        ' one was closed and disposed, and CreateWebRequest adds a row to it for each request
        ' while it stays open.
        If _comodFiles.Access.LoggedInAsSystemEngineer() Then
            If _comodMain.gfrmDebugAPI Is Nothing OrElse _comodMain.gfrmDebugAPI.IsDisposed Then
                _comodMain.gfrmDebugAPI = New frmDebugAPI
            End If
            _comodMain.gfrmDebugAPI.Show()
        End If

        Return ""
    End Function

    ''' <summary>
    ''' The entry point every caller in this module uses. It always makes the private overload
    ''' authenticate and append the token, and it passes PostData through unchanged.
    ''' </summary>
    Public Function CreateWebRequest(ByVal Form As Form, ByVal CommandString As String, ByVal Method As String, ByVal ExtraInfo As String, ByVal PageNumber As Integer, ByRef outInfo As String, ByVal isPostOrPut As Boolean, ByVal PostData As Object, ByRef outError As String) As Boolean
        Return CreateWebRequest(Form, False, CommandString, Method, ExtraInfo, PageNumber, outInfo, isPostOrPut, PostData, outError)
    End Function

    ''' <summary>
    ''' With UseInfoAuth True, this skips the login check and leaves the final base segment, the
    ''' token, ExtraInfo and the page text off the URL. It returns True only when a response body
    ''' was read into outInfo. On any failure it returns False with the message in outError and lets
    ''' no exception escape.
    ''' </summary>
    Private Function CreateWebRequest(ByVal Form As Form, ByVal UseInfoAuth As Boolean, ByVal CommandString As String, ByVal Method As String, ByVal ExtraInfo As String, ByVal PageNumber As Integer, ByRef outInfo As Object, ByVal isPostOrPut As Boolean, ByVal PostData As String, ByRef outError As String) As Boolean
        Dim wrStatus As Boolean = False
        Dim StopWatchRequest As New Stopwatch
        StopWatchRequest.Start()

        If Not UseInfoAuth Then
            'Authenticate again when there is no token or it is more than 4 minutes old
            Dim CheckTime As Date = Now
            ' Example: a token obtained at 10:00 is reused by a request at 10:03, because
            ' CheckTime 9:59 is earlier than 10:00. At 10:04 CheckTime is 10:00, so a new login
            ' runs. A failed login returns before any URL is built.
            CheckTime = CheckTime.AddMinutes(-4)
            If AuthToken = "" OrElse CheckTime >= AccessTokenExpiry Then
                If Not AuthenticateWithIPayroll(Form, outError) Then Return False
            End If
        End If

        ' The base URL joins string-table pieces around OrganisationID and Organisation. WasUK
        ' picks one of two segments, and the last segment is added only when the token will be
        ' appended.
        Dim BaseUrl As String = StringTable.StringTable.GetMessageText(15580) & OrganisationID & StringTable.StringTable.GetMessageText(17374) & Organisation & If(WasUK, StringTable.StringTable.GetMessageText(250490), StringTable.StringTable.GetMessageText(250470)) & If(UseInfoAuth, "", StringTable.StringTable.GetMessageText(250508))
        Dim PageNumberText As String
        ' A PageNumber of 0 or less sends no page parameter; each paged reader uses this for its
        ' first request.
        If PageNumber > 0 Then
            PageNumberText = StringTable.StringTable.GetMessageText(250526) & PageNumber.ToString
        Else
            PageNumberText = ""
        End If
        ' ExtraInfo and the page text are each joined with the same separator text. Example, with
        ' ExtraInfo "x" and PageNumber 2: base, command, token prefix, token, separator, "x",
        ' separator, page prefix, "2". With an empty ExtraInfo, the first separator and "x" are
        ' left out.
        Dim url As String = BaseUrl & CommandString & If(UseInfoAuth, "", StringTable.StringTable.GetMessageText(250540) & AuthToken & If(ExtraInfo = "", "", StringTable.StringTable.GetMessageText(30276) & ExtraInfo) & If(PageNumberText = "", "", StringTable.StringTable.GetMessageText(30276) & PageNumberText))

        Try
            Dim request As HttpWebRequest = WebRequest.Create(url)
            request.Method = Method
            ' The body has to be written to the request stream before GetResponse sends the
            ' request; PostData is encoded as UTF-8.
            If isPostOrPut Then
                Using postStream As Stream = request.GetRequestStream
                    Dim postBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(PostData)
                    postStream.Write(postBytes, 0, postBytes.Length)
                    postStream.Close()
                End Using
            End If

            ' GetResponse throws a WebException for HTTP error statuses, so only successful
            ' replies reach this block.
            Using wr As HttpWebResponse = request.GetResponse()
                Using sr As New StreamReader(wr.GetResponseStream)
                    outInfo = sr.ReadToEnd
                    StopWatchRequest.Stop()
                    If _comodMain.gfrmDebugAPI IsNot Nothing AndAlso Not _comodMain.gfrmDebugAPI.IsDisposed Then
                        Dim item = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(StopWatchRequest.ElapsedMilliseconds))
                        item.SubItems.Add(url)
                        ' The third column shows what was sent for writes and what came back for
                        ' reads; the Tag always keeps the response body.
                        item.SubItems.Add(If(isPostOrPut, PostData, outInfo))
                        item.Tag = outInfo
                    End If
                    wrStatus = True
                End Using
            End Using
        Catch webEx As WebException
            ' When the server answered with an error status, its body is appended to the exception
            ' message. GetCostCentres and DeleteEmployeeTimesheetTransactions depend on this,
            ' because they search outError for server texts.
            If webEx.Response IsNot Nothing Then
                Using errorStream As Stream = webEx.Response.GetResponseStream
                    Using errorSR As New StreamReader(errorStream)
                        Dim Detail As String = errorSR.ReadToEnd()
                        outError = webEx.Message & StringTable.StringTable.GetMessageText(4824) & Detail
                    End Using
                End Using
            Else
                ' A WebException with no response means no reply was received, for example after a
                ' connection failure or timeout, so only the prefixed exception message is
                ' available.
                outError = StringTable.StringTable.GetMessageText(180582) & webEx.Message
            End If
            StopWatchRequest.Stop()
            If _comodMain.gfrmDebugAPI IsNot Nothing AndAlso Not _comodMain.gfrmDebugAPI.IsDisposed Then
                Dim item2 = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(StopWatchRequest.ElapsedMilliseconds))
                item2.SubItems.Add(url)
                item2.SubItems.Add(outError)
                item2.Tag = outError
            End If
            wrStatus = False
        Catch ex As Exception
            outError = ex.Message
            StopWatchRequest.Stop()
            If _comodMain.gfrmDebugAPI IsNot Nothing AndAlso Not _comodMain.gfrmDebugAPI.IsDisposed Then
                Dim item3 = _comodMain.gfrmDebugAPI.lvwMain.Items.Add(CStr(StopWatchRequest.ElapsedMilliseconds))
                item3.SubItems.Add(url)
                item3.SubItems.Add(outError)
                item3.Tag = outError
            End If
            wrStatus = False
        End Try

        Return wrStatus
    End Function

    ''' <summary>
    ''' Loops until the token call no longer asks for a browser login. It returns False when the
    ''' token call fails or the user cancels the login prompt.
    ''' </summary>
    Private Function PromptForLogin(ByVal Form As Form) As Boolean
        Dim OpenLoginPage As Boolean = False
        Dim LoginUrl As String = ""
        Dim UseUSWeb As Boolean
        Do
            UseUSWeb = False
            ' This is worked out again on each pass. UseUSWeb starts False and becomes True only
            ' if the site-name field matches and the user answers Yes. Unlike SetCompanyInfo, this
            ' ignores ForceUSWeb.
            If SiteName.Contains(StringTable.StringTable.GetMessageText(178244)) OrElse SiteName.Contains(StringTable.StringTable.GetMessageText(178256)) OrElse SiteName = StringTable.StringTable.GetMessageText(178268) OrElse SiteName = StringTable.StringTable.GetMessageText(178288) Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, StringTable.StringTable.GetMessageText(250298), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then UseUSWeb = True
            End If

            ' AuthToken, OpenLoginPage and LoginUrl are handed to the token call, and the loop
            ' takes its exit condition and the browser address from the last two afterwards. A
            ' False result ends the login at once.
            If Not WelroDex.OAuthUtilsv2_0.modAPIOAuthv2_0.GetIPayrollToken(Form, SiteName, UseUSWeb, _comodFiles.UserSettings.DB.AllocTSToStartOfPeriod, OpenLoginPage, LoginUrl, AuthToken, True, False) Then Return False

            If OpenLoginPage Then
                ' Opens LoginUrl with the shell's default handler, then waits for OK before the
                ' token call is tried again; Cancel gives up the login.
                Process.Start(LoginUrl)
                If MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(250572), MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then Return False
            End If
        Loop While OpenLoginPage
        Return True
    End Function

    ''' <summary>
    ''' Runs a full login and stamps the time used by CreateWebRequest's four-minute reuse check. If
    ''' the login succeeds but leaves AuthToken empty, the stamp is not updated and True is still
    ''' returned. The next request will then log in again.
    ''' </summary>
    Public Function AuthenticateWithIPayroll(ByVal Form As Form, ByRef OutError As String) As Boolean
        If _comodFiles.Access.LoggedInAsSystemEngineer() Then
            If _comodMain.gfrmDebugAPI Is Nothing OrElse _comodMain.gfrmDebugAPI.IsDisposed Then
                _comodMain.gfrmDebugAPI = New frmDebugAPI
            End If
            _comodMain.gfrmDebugAPI.Show()
        End If

        If Not PromptForLogin(Form) Then Return False

        If AuthToken <> "" Then
            AccessTokenExpiry = Now
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads the paged employee list, then makes two more requests per employee: one for full
    ''' details and one for pay rates. A failed per-employee request does not stop the loop: that
    ''' employee is still added, with employeeInfo Nothing or an empty PayRates list. In that case
    ''' outError can hold the last such error while True is returned. Only a failed list-page
    ''' request returns False.
    ''' </summary>
    Public Function GetEmployees(ByVal Form As Form, ByRef outEmployeeInfo As List(Of EmployeeInfoExtraDetail), ByRef outError As String) As Boolean
        Dim CurrentInfo As Employees
        Dim CurrentPage As Employees
        Dim TotalPages As Integer?
        Dim usingMorePages As Boolean?
        Dim pageCount As Integer
        Dim Info As String = ""
        Dim PageInfo As String

        outEmployeeInfo = New List(Of EmployeeInfoExtraDetail)
        If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253036), StringTable.StringTable.GetMessageText(25018), "", 0, Info, False, Nothing, outError) Then Return False

        'Deserialise the Info
        CurrentInfo = JSONUtils.JSON_Deserialise(Of Employees)(Info)
        ' A body that does not deserialise counts as success with an empty list.
        If CurrentInfo Is Nothing Then Return True

        TotalPages = CurrentInfo.page.totalPages
        ' A null totalPages makes this comparison null, and If treats a null Boolean? as False, so
        ' only the first page is used. Example: totalPages 3 makes the loop fetch pages 1 and 2
        ' after the first response.
        usingMorePages = TotalPages > 1
        If usingMorePages Then
            TotalPages = CurrentInfo.page.totalPages
            TotalPages = TotalPages - 1
            For pageCount = 1 To TotalPages
                PageInfo = ""
                If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253036), StringTable.StringTable.GetMessageText(25018), "", pageCount, PageInfo, False, Nothing, outError) Then Return False
                CurrentPage = JSONUtils.JSON_Deserialise(Of Employees)(PageInfo)
                If CurrentPage IsNot Nothing Then
                    ' Later pages are appended to the first page's content list, so the detail
                    ' loop below covers the employees from all pages.
                    CurrentInfo.content.AddRange(CopyEmployees(CurrentPage.content))
                End If
            Next
        End If

        If CurrentInfo.content.Count > 0 Then
            For searchCount As Integer = 0 To CurrentInfo.content.Count - 1
                Dim CurrentInfoExtraDetail As New EmployeeInfoExtraDetail
                Dim InfoDet As String = ""
                ' The employee path plus employeeId gives the detail address; a parsed reply
                ' becomes the record kept for that employee.
                If CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253058) & CurrentInfo.content(searchCount).employeeId, StringTable.StringTable.GetMessageText(25018), "", 0, InfoDet, False, Nothing, outError) Then
                    Dim Employee As EmployeeInfo = JSONUtils.JSON_Deserialise(Of EmployeeInfo)(InfoDet)
                    If Employee IsNot Nothing Then
                        CurrentInfoExtraDetail.employeeInfo = Employee
                    End If
                End If

                ' PayRates starts as an empty list, so consumers never see Nothing. It is replaced
                ' only when the rates reply has at least one entry.
                CurrentInfoExtraDetail.PayRates = New List(Of PayRateInfo)
                Dim RateInfo As String = ""
                If CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253058) & CurrentInfo.content(searchCount).employeeId & StringTable.StringTable.GetMessageText(253082), StringTable.StringTable.GetMessageText(25018), "", 0, RateInfo, False, Nothing, outError) Then
                    Dim EmployeePayRates = JSONUtils.JSON_Deserialise(Of PayRates)(RateInfo)
                    If EmployeePayRates IsNot Nothing Then
                        If EmployeePayRates.content.Count > 0 Then
                            CurrentInfoExtraDetail.PayRates = EmployeePayRates.content
                        End If
                    End If
                End If

                outEmployeeInfo.Add(CurrentInfoExtraDetail)
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds a new list holding the same EmployeeInfo references; the objects themselves are not
    ''' cloned.
    ''' </summary>
    Private Function CopyEmployees(ByVal Source As List(Of EmployeeInfo)) As List(Of EmployeeInfo)
        Dim Result As New List(Of EmployeeInfo)
        For i As Integer = 0 To Source.Count - 1
            Result.Add(Source(i))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Serialises the whole EmployeeInfoExtraDetail, pay rates included, and sends it to the
    ''' employee path keyed by employeeInfo.id; the response body is thrown away. employeeInfo must
    ''' be set, and GetEmployees sets it only when that employee's detail request succeeded.
    ''' </summary>
    Public Function UpdateEmployeePayRate(ByVal Form As Form, ByRef EmployeeInfo As EmployeeInfoExtraDetail, ByRef outError As String) As Boolean
        Dim Info As String = ""
        Dim PostData = JSONUtils.JSON_Serialise(EmployeeInfo)
        If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253058) & EmployeeInfo.employeeInfo.id.ToString, StringTable.StringTable.GetMessageText(25028), "", 0, Info, True, PostData, outError) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Uses the same first-page-then-pages-1-to-N-1 paging as GetEmployees, passing each page
    ''' through DeserialisePayCats. If a later page fails, False is returned and the earlier pages
    ''' stay in PayCategories.
    ''' </summary>
    Public Function GetPayCats(ByVal Form As Form, ByRef PayCategories As List(Of clsPayCat), ByRef outError As String) As Boolean
        Dim TotalPages As Integer?
        Dim usingMorePages As Boolean?
        Dim CurrentInfo As PayElements
        Dim CurrentPage As PayElements
        Dim pageCount As Integer
        Dim PageInfo As String
        PayCategories = New List(Of clsPayCat)
        Dim Info As String = ""
        If CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253104), StringTable.StringTable.GetMessageText(25018), "", 0, Info, False, Nothing, outError) Then
            'Deserialise the info
            CurrentInfo = JSONUtils.JSON_Deserialise(Of PayElements)(Info)
        Else
            Return False
        End If
        If CurrentInfo Is Nothing Then Return True

        PayCategories.AddRange(DeserialisePayCats(CurrentInfo))
        TotalPages = CurrentInfo.page.totalPages
        usingMorePages = TotalPages > 1
        If usingMorePages Then
            TotalPages = CurrentInfo.page.totalPages
            TotalPages = TotalPages - 1
            For pageCount = 1 To TotalPages
                PageInfo = ""
                If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253104), StringTable.StringTable.GetMessageText(25018), "", pageCount, PageInfo, False, Nothing, outError) Then Return False
                CurrentPage = JSONUtils.JSON_Deserialise(Of PayElements)(PageInfo)
                If CurrentPage IsNot Nothing Then
                    PayCategories.AddRange(DeserialisePayCats(CurrentPage))
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only entries whose expired value is False are kept. Because expired is a Boolean?, Not
    ''' applied to a missing value stays Nothing, which If treats as False, so entries with no
    ''' expired value are skipped too. Each kept entry passes description, type and id to clsPayCat.
    ''' </summary>
    Private Function DeserialisePayCats(ByVal Info As PayElements) As List(Of clsPayCat)
        Dim PayCats As New List(Of clsPayCat)
        For i As Integer = 0 To Info.content.Count - 1
            If Not Info.content(i).expired Then
                PayCats.Add(New clsPayCat(Info.content(i).description, Info.content(i).type, Info.content(i).id))
            End If
        Next
        Return PayCats
    End Function

    ''' <summary>
    ''' Paged like the other readers, and cost centres are added without filtering, inactive ones
    ''' included.
    ''' </summary>
    Public Function GetCostCentres(ByVal Form As Form, ByRef outCostCentre As List(Of CostCentreInfo), ByRef outError As String) As Boolean
        Dim TotalPages As Integer?
        Dim usingMorePages As Boolean?
        Dim CurrentInfo As CostCentres
        Dim CurrentPage As CostCentres
        Dim pageCount As Integer
        Dim PageInfo As String

        outCostCentre = New List(Of CostCentreInfo)
        Dim Info As String = ""
        If CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253130), StringTable.StringTable.GetMessageText(25018), "", 0, Info, False, Nothing, outError) Then
            'Deserialise the Info
            CurrentInfo = JSONUtils.JSON_Deserialise(Of CostCentres)(Info)
        Else
            ' A failure whose text contains this string-table value is accepted: the error is
            ' cleared and True is returned with an empty list. This works only because
            ' CreateWebRequest puts the server's error body into outError.
            If outError.Contains(StringTable.StringTable.GetMessageText(253156)) Then
                outError = ""
                Return True
            End If
            Return False
        End If
        If CurrentInfo Is Nothing Then Return True

        outCostCentre.AddRange(CurrentInfo.content)
        TotalPages = CurrentInfo.page.totalPages
        usingMorePages = TotalPages > 1
        If usingMorePages Then
            TotalPages = CurrentInfo.page.totalPages
            TotalPages = TotalPages - 1
            For pageCount = 1 To TotalPages
                PageInfo = ""
                If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253130), StringTable.StringTable.GetMessageText(25018), "", pageCount, PageInfo, False, Nothing, outError) Then Return False
                'Deserialise the Info
                CurrentPage = JSONUtils.JSON_Deserialise(Of CostCentres)(PageInfo)
                If CurrentPage IsNot Nothing Then
                    outCostCentre.AddRange(CurrentPage.content)
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Leave categories arrive as a plain JSON array with no page block, so one request returns all
    ''' of them. The loop walks indexes 0 to Count-1, so pageCount is an item index here, and an
    ''' empty array adds nothing. The leave type name is passed as both the first and third
    ''' clsPayCat arguments.
    ''' </summary>
    Public Function GetLeaveCategories(ByVal Form As Form, ByRef LeaveCategories As List(Of clsPayCat), ByRef outError As String) As Boolean
        Dim CurrentInfo As List(Of LeaveBalanceType)
        Dim pageCount As Integer
        Dim TotalPages As Integer
        LeaveCategories = New List(Of clsPayCat)
        Dim Info = ""
        If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253244), StringTable.StringTable.GetMessageText(25018), "", 0, Info, False, Nothing, outError) Then
            Return False
        End If
        'Deserialise the Info
        CurrentInfo = JSONUtils.JSON_Deserialise(Of List(Of LeaveBalanceType))(Info)
        If CurrentInfo IsNot Nothing Then
            TotalPages = CurrentInfo.Count - 1
            pageCount = 0
            While pageCount <= TotalPages
                LeaveCategories.Add(New clsPayCat(CurrentInfo(pageCount).name, CurrentInfo(pageCount).leaveType, CurrentInfo(pageCount).name))
                pageCount += 1
            End While
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same paging as the other readers; balances are added exactly as deserialised.
    ''' </summary>
    Public Function GetLeaveBalances(ByVal Form As Form, ByRef LeaveBalanceInfo As List(Of LeaveBalanceInfo), ByRef outError As String) As Boolean
        Dim info As String
        Dim CurrentInfo As LeaveBalances
        Dim TotalPages As Integer?
        Dim usingMorePages As Boolean?
        Dim pageCount As Integer
        Dim CurrentPage As LeaveBalances
        Dim PageInfo As String
        LeaveBalanceInfo = New List(Of LeaveBalanceInfo)
        info = ""
        If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253282), StringTable.StringTable.GetMessageText(25018), "", 0, info, False, Nothing, outError) Then Return False
        'Deserialise the info
        CurrentInfo = JSONUtils.JSON_Deserialise(Of LeaveBalances)(info)
        If CurrentInfo Is Nothing Then Return True

        LeaveBalanceInfo.AddRange(CurrentInfo.content)
        TotalPages = CurrentInfo.page.totalPages
        usingMorePages = TotalPages > 1
        If usingMorePages Then
            TotalPages = CurrentInfo.page.totalPages
            TotalPages = TotalPages - 1
            For pageCount = 1 To TotalPages
                PageInfo = ""
                If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253282), StringTable.StringTable.GetMessageText(25018), "", pageCount, PageInfo, False, Nothing, outError) Then
                    Return False
                End If
                'Deserialise the info
                CurrentPage = JSONUtils.JSON_Deserialise(Of LeaveBalances)(PageInfo)
                If CurrentPage IsNot Nothing Then
                    LeaveBalanceInfo.AddRange(CurrentPage.content)
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False only when the first request fails, a later page fails, or the first matching
    ''' payroll has the blocked status. Every other outcome returns True, including finding no
    ''' match. PayrollInfo keeps every payroll read, whatever the result.
    ''' </summary>
    Public Function CheckCurrentPayrollOpenStatus(ByVal Form As Form, ByRef PayrollInfo As List(Of PayrollInfo), ByVal PayrollStartDate As Date, ByVal PayrollEndDate As Date, ByRef outError As String) As Boolean
        Dim info As String
        Dim CurrentInfo As Payrolls
        Dim TotalPages As Integer?
        Dim usingMorePages As Boolean?
        Dim pageCount As Integer
        Dim CurrentPage As Payrolls
        Dim SearchCount As Integer
        Dim MatchingPayroll As PayrollInfo
        Dim transCount As Integer
        Dim PageInfo As String

        PayrollInfo = New List(Of PayrollInfo)
        info = ""
        ' The first request filters by both dates, formatted with the same string-table pattern.
        ' On failure, outError is replaced with a fixed message, so the server's detail is not
        ' passed on.
        If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253316), StringTable.StringTable.GetMessageText(25018), StringTable.StringTable.GetMessageText(253336) & PayrollStartDate.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(253358) & PayrollEndDate.ToString(StringTable.StringTable.GetMessageText(131112)), 0, info, False, Nothing, outError) Then
            outError = StringTable.StringTable.GetMessageText(253656)
            Return False
        End If
        CurrentInfo = JSONUtils.JSON_Deserialise(Of Payrolls)(info)
        If CurrentInfo Is Nothing Then Return True

        PayrollInfo.AddRange(CurrentInfo.content)
        TotalPages = CurrentInfo.page.totalPages
        usingMorePages = TotalPages > 1
        If usingMorePages Then
            TotalPages = CurrentInfo.page.totalPages
            TotalPages = TotalPages - 1
            For pageCount = 1 To TotalPages
                PageInfo = ""
                ' Later pages carry a different filter prefix with only the end date.
                If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253316), StringTable.StringTable.GetMessageText(25018), StringTable.StringTable.GetMessageText(253378) & PayrollEndDate.ToString(StringTable.StringTable.GetMessageText(131112)), pageCount, PageInfo, False, Nothing, outError) Then Return False
                CurrentPage = JSONUtils.JSON_Deserialise(Of Payrolls)(PageInfo)
                If CurrentPage IsNot Nothing Then
                    PayrollInfo.AddRange(CurrentPage.content)
                End If
            Next
        End If

        ' The first included frequency whose paidToDate parses and equals PayrollEndDate decides
        ' the result, and later payrolls are not looked at. The comparison uses the full Date
        ' value, so a PayrollEndDate with a time of day never matches a date-only paidToDate.
        ' IsDate and CDate parse using the current culture.
        For SearchCount = 0 To PayrollInfo.Count - 1
            MatchingPayroll = PayrollInfo(SearchCount)
            If MatchingPayroll.payFrequencies IsNot Nothing Then
                For transCount = 0 To MatchingPayroll.payFrequencies.Count - 1
                    ' A missing included value counts as False, so that frequency is skipped.
                    If MatchingPayroll.payFrequencies(transCount).included Then
                        If IsDate(MatchingPayroll.payFrequencies(transCount).paidToDate) Then
                            If CDate(MatchingPayroll.payFrequencies(transCount).paidToDate) = PayrollEndDate Then
                                ' The status is upper-cased before the comparison; on a match, the
                                ' message built for outError names the payroll id and its status.
                                If MatchingPayroll.status.ToUpper = StringTable.StringTable.GetMessageText(253396) Then
                                    outError = StringTable.StringTable.GetMessageText(253412) & MatchingPayroll.id & StringTable.StringTable.GetMessageText(253496) & MatchingPayroll.status & StringTable.StringTable.GetMessageText(253538)
                                    Return False
                                End If
                                Return True
                            End If
                        End If
                    End If
                Next
            End If
            MatchingPayroll = Nothing
        Next

        Return True
    End Function

    ''' <summary>
    ''' Unlike the payroll check, every page is requested with the same two-date filter. Only
    ''' request failures return False; empty or unparsed bodies give an empty list.
    ''' </summary>
    Public Function GetTimesheets(ByVal Form As Form, ByRef TimesheetInfo As List(Of Timesheet), ByVal PayrollStartDate As Date, ByVal PayrollEndDate As Date, ByRef outError As String) As Boolean
        Dim info As String
        Dim CurrentInfo As Timesheets
        Dim TotalPages As Integer?
        Dim usingMorePages As Boolean?
        Dim pageCount As Integer
        Dim CurrentPage As Timesheets
        Dim CurrentPeople As Integer
        Dim PageInfo As String

        TimesheetInfo = New List(Of Timesheet)
        info = ""
        If CreateWebRequest(Form, StringTable.StringTable.GetMessageText(238526), StringTable.StringTable.GetMessageText(25018), StringTable.StringTable.GetMessageText(253336) & PayrollStartDate.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(253358) & PayrollEndDate.ToString(StringTable.StringTable.GetMessageText(131112)), 0, info, False, Nothing, outError) Then
            'Deserialise the info
            CurrentInfo = JSONUtils.JSON_Deserialise(Of Timesheets)(info)
        Else
            Return False
        End If

        If CurrentInfo IsNot Nothing Then
            TimesheetInfo.AddRange(CurrentInfo.content)
            TotalPages = CurrentInfo.page.totalPages
            usingMorePages = TotalPages > 1
            If usingMorePages Then
                TotalPages = CurrentInfo.page.totalPages
                TotalPages = TotalPages - 1
                For pageCount = 1 To TotalPages
                    PageInfo = ""
                    If CreateWebRequest(Form, StringTable.StringTable.GetMessageText(238526), StringTable.StringTable.GetMessageText(25018), StringTable.StringTable.GetMessageText(253336) & PayrollStartDate.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(253358) & PayrollEndDate.ToString(StringTable.StringTable.GetMessageText(131112)), pageCount, PageInfo, False, Nothing, outError) Then
                        'Deserialise the info
                        CurrentPage = JSONUtils.JSON_Deserialise(Of Timesheets)(PageInfo)
                        If CurrentPage IsNot Nothing Then
                            TimesheetInfo.AddRange(CurrentPage.content)
                        End If
                    Else
                        Return False
                    End If
                Next
            End If
        End If

        'Remove timesheets outside the payroll period
        For CurrentPeople = TimesheetInfo.Count - 1 To 0 Step -1
            If IsDate(TimesheetInfo(CurrentPeople).paidFromDate) AndAlso CDate(TimesheetInfo(CurrentPeople).paidFromDate) < PayrollStartDate Then
                TimesheetInfo.RemoveAt(CurrentPeople)
            ElseIf IsDate(TimesheetInfo(CurrentPeople).paidToDate) AndAlso CDate(TimesheetInfo(CurrentPeople).paidToDate) > PayrollEndDate Then
                TimesheetInfo.RemoveAt(CurrentPeople)
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Overload for a single pay-rate record. It posts to its own path with a different
    ''' string-table method, and only the success flag is returned.
    ''' </summary>
    Public Function UpdateEmployeePayRate(ByVal Form As Form, ByVal PayRate As PayRateUpdate, ByRef outError As String) As Boolean
        Dim PostData = JSONUtils.JSON_Serialise(PayRate)
        Dim info As String = ""
        If CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253884), StringTable.StringTable.GetMessageText(15884), "", 0, info, True, PostData, outError) Then
            'Updated successfully
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Deletes each transaction of each given timesheet, one request at a time, with the timesheet
    ''' id and timesheetTransactionId in the path. A literal empty string is passed as outInfo, so
    ''' the reply is discarded, and an empty body is written. A failure whose text contains either
    ''' string-table value is cleared and skipped. Any other failure returns False, and the
    ''' deletions already made stay done.
    ''' </summary>
    Public Function DeleteEmployeeTimesheetTransactions(ByVal Form As Form, ByVal EmployeeTimesheet As List(Of Timesheet), ByRef outError As String) As Boolean
        For i = 0 To EmployeeTimesheet.Count - 1
            For j = 0 To EmployeeTimesheet(i).transactions.Count - 1
                If Not CreateWebRequest(Form, StringTable.StringTable.GetMessageText(253904) & EmployeeTimesheet(i).id & StringTable.StringTable.GetMessageText(253930) & EmployeeTimesheet(i).transactions(j).timesheetTransactionId, StringTable.StringTable.GetMessageText(185458), "", 0, "", True, "", outError) Then
                    If outError.Contains(StringTable.StringTable.GetMessageText(253962)) OrElse outError.Contains(StringTable.StringTable.GetMessageText(254048)) Then
                        outError = ""
                    Else
                        Return False
                    End If
                End If
            Next
        Next
        Return True
    End Function

    Public Function CreateEmployeeTimesheets(ByVal Form As Form, ByVal EmployeeTimesheet As List(Of EmployeeTimesheet), ByRef outError As String) As Boolean
        ' When the session blocks changes to server data, this reports success without sending
        ' anything.
        If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer Then Return True
        Dim info As String = ""
        Dim PostData = JSONUtils.JSON_Serialise(EmployeeTimesheet)
        If CreateWebRequest(Form, StringTable.StringTable.GetMessageText(238526), StringTable.StringTable.GetMessageText(15884), "", 0, info, True, PostData, outError) Then
            'Created successfully
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same as CreateEmployeeTimesheets, but the posted transactions carry a rate.
    ''' </summary>
    Public Function CreateEmployeeTimesheetsWithRates(ByVal Form As Form, ByVal EmployeeTimesheet As List(Of EmployeeTimesheetWithRates), ByRef outError As String) As Boolean
        If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer Then Return True
        Dim info As String = ""
        Dim PostData = JSONUtils.JSON_Serialise(EmployeeTimesheet)
        If CreateWebRequest(Form, StringTable.StringTable.GetMessageText(238526), StringTable.StringTable.GetMessageText(15884), "", 0, info, True, PostData, outError) Then
            'Created successfully
            Return True
        End If

        Return False
    End Function


#Region "Deserialisation"
    ''' <summary>
    ''' JSON_Deserialise fills these classes by field name, so each name has to match its JSON key
    ''' exactly. Nullable types let a missing or null value stay Nothing instead of becoming zero or
    ''' False.
    ''' </summary>
    Public Class AuthenticationToken
        Public access_token As String
        Public token_type As String
        Public refresh_token As String
        Public expires_in As Integer
        Public scope As String
    End Class
    Public Class Address
        Public addressLine1 As String
        Public addressLine2 As String
        Public suburb As String
        Public state As String
        Public stateName As String
        Public postCode As String
        Public country As String
    End Class

    ''' <summary>
    ''' Serves as both the summary row in the employee list and the full detail record. employeeId
    ''' builds the detail and pay-rate paths in GetEmployees, while id builds the update path in
    ''' UpdateEmployeePayRate.
    ''' </summary>
    Public Class EmployeeInfo
        Public surname As String
        Public firstNames As String
        Public preferredName As String
        Public employeeId As String
        Public address As Address
        Public startDate As String
        Public birthDate As String
        Public userDefinedGroup As String
        Public email As String
        Public defaultCostCentre As String
        Public phone As String
        Public title As String
        Public workState As String
        Public gender As String
        Public payFrequency As String
        Public fullTimeHoursWeek As Double?
        Public organisation As Integer?
        Public paymentMethod As String
        Public taxNumber As String
        Public taxScale As String
        Public hasDebt As Boolean?
        Public medicareLevyVariationDeclaration As Boolean?
        Public hasSpouse As Boolean?
        Public incomeLessThanRelevantAmount As Boolean?
        Public payrollTaxExempt As Boolean?
        Public dependentChildren As Integer?
        Public proprietorStatus As String
        Public defineSetHoursPerDay As Boolean?
        Public workPattern As String
        Public status As String
        Public employmentBasisType As String
        Public residenceType As String
        Public taxTreatmentType As String
        Public workOverseasCountry As String
        Public taxFreeThresholdType As String
        Public lastModifiedDate As String
        Public links As List(Of Link)
        Public id As String

    End Class
    ''' <summary>
    ''' Rows of a pay-rates reply; GetEmployees stores them in EmployeeInfoExtraDetail.PayRates.
    ''' </summary>
    Public Class PayRateInfo
        Public hourlyRate As Double?
        Public annualRate As Double?
        Public rate As Double?
        Public code As String
        Public divisor As String
        Public employeeId As String
        Public links As List(Of Link)
        Public id As String
    End Class

    ''' <summary>
    ''' Request body for the single-record UpdateEmployeePayRate; rate is a String here, unlike the
    ''' Double? in PayRateInfo.
    ''' </summary>
    Public Class PayRateUpdate
        Public employeeId As String
        Public code As String
        Public divisor As String
        Public rate As String
        Public payScale As String
    End Class
    ''' <summary>
    ''' DeserialisePayCats reads only description, type, id and expired from these entries.
    ''' </summary>
    Public Class PayElementInfo 'used in PayElements
        Public code As String
        Public description As String
        Public payslipDescription As String
        Public displayValue As String
        Public calculationRule As String
        Public group As String
        Public type As String
        Public multiplier As Double?
        Public rateAmount As String
        Public expired As Boolean?
        Public priority As Integer?
        Public leaveBalanceType As LeaveBalanceType
        Public isCashOut As Boolean?
        Public availableForLeaveRequest As Boolean?
        Public leaveTaxType As String
        Public derivedFrom As String
        Public employmentTerminationPaymentNoLumpD As Boolean?
        Public payableOnFinalPay As Boolean?
        Public unusedLeavePayment As Boolean?
        Public employmentTerminationPayment As Boolean?
        Public rdoLiable As Boolean?
        Public lslLiable As Boolean?
        Public payrollTaxLiable As Boolean?
        Public casLiable As Boolean?
        Public holidayPayLiable As Boolean?
        Public superableEarning As Boolean?
        Public links As List(Of Link)
        Public id As String
        Public rules As List(Of Rule)
        Public allowPartialDeduction As Boolean?
        Public consolidateTransactions As Boolean?
        Public reduceSuperable As Boolean?
        Public paymentMethod As String
        Public itemisedOnPaymentSummary As Boolean?
        Public reducing As Boolean?
        Public isReimbursement As Boolean?
        Public paymentGroup As String
        Public lumpeLiable As Boolean?
        Public payeeReference As String
        Public calculationAccumulator As String
        Public itemisedCategory As String
    End Class
    Public Class Rule
        Public startsAfterYears As Integer?
        Public startsAfterMonths As Integer?
        Public frequencyYears As Integer?
        Public frequencyMonths As Integer?
        Public entitlementDays As Double?
        Public entitlementMaxDays As Double?
        Public leaveAccrualMethod As String
        Public accrualPercentage As String
    End Class
    ''' <summary>
    ''' GetLeaveBalances collects these rows without filtering; leaveBalanceType ties each balance
    ''' to a leave category.
    ''' </summary>
    Public Class LeaveBalanceInfo
        Public employeeId As String
        Public entitled As Double?
        Public accrued As Double?
        Public taken As Double?
        Public balance As Double?
        Public committedEntitled As Double?
        Public committedAccrued As Double?
        Public committedTaken As Double?
        Public committedBalance As Double?
        Public leaveBalanceType As LeaveBalanceType
        Public nextAnniversaryDate As String
        Public lastAnniversaryDate As String
        Public approvedQuantity As Double?
        Public links As List(Of Link)
        Public id As String
    End Class
    ''' <summary>
    ''' One element of the list posted by CreateEmployeeTimesheets; the list is serialised as a
    ''' whole in one request.
    ''' </summary>
    Public Class EmployeeTimesheet
        Public daysInPeriod As Integer?
        Public employeeId As String
        Public paidToDate As String
        Public message As String
        Public transactions As List(Of TimesheetTransaction)
    End Class
    Public Class EmployeeTimesheetWithRates
        Public daysInPeriod As Integer?
        Public employeeId As String
        Public paidToDate As String
        Public message As String
        Public transactions As List(Of TimesheetTransactionWithRates)
    End Class
    ''' <summary>
    ''' The transaction form that gets posted; unlike Transaction, it has no id or amount.
    ''' </summary>
    Public Class TimesheetTransaction
        Public costCentre As String
        Public leaveDays As String
        Public leaveFrom As String
        Public leaveTo As String
        Public payElement As String
        Public quantity As Double?
        Public reason As String
    End Class
    Public Class TimesheetTransactionWithRates
        Public costCentre As String
        Public leaveDays As String
        Public leaveFrom As String
        Public leaveTo As String
        Public payElement As String
        Public quantity As Double?
        Public rate As Double?
        Public reason As String
    End Class
    ''' <summary>
    ''' status and payFrequencies are what CheckCurrentPayrollOpenStatus examines; a null
    ''' payFrequencies list is skipped.
    ''' </summary>
    Public Class PayrollInfo
        Public payrollNumber As String
        Public payDate As String
        Public status As String
        Public payrollType As String
        Public payFrequencies As List(Of PayrollPayFrequency)
        Public links As List(Of Link)
        Public id As String
    End Class
    ''' <summary>
    ''' paidToDate is kept as text and parsed with IsDate and CDate only when a check needs it.
    ''' </summary>
    Public Class PayrollPayFrequency
        Public payFrequency As String
        Public included As Boolean?
        Public paidToDate As String
    End Class
    Public Class CostCentreInfo
        Public costCentreId As Integer?
        Public code As String
        Public description As String
        Public displayValue As String
        Public active As Boolean?
        Public links As List(Of Link)
        Public id As String
    End Class
    ''' <summary>
    ''' Read back inside timesheets; DeleteEmployeeTimesheetTransactions puts timesheetTransactionId
    ''' into each delete path.
    ''' </summary>
    Public Class Transaction
        Public timesheetTransactionId As Integer?
        Public amount As Double?
        Public quantity As Double?
        Public rate As Double?
        Public description As String
        Public payElement As String
        Public links As List(Of Link)
    End Class
    ''' <summary>
    ''' GetTimesheets trims on paidFromDate and paidToDate; id and transactions drive
    ''' DeleteEmployeeTimesheetTransactions.
    ''' </summary>
    Public Class Timesheet
        Public employeeId As String
        Public totalHours As Double?
        Public transactions As List(Of Transaction)
        Public paidToDate As String
        Public paidFromDate As String
        Public message As String
        Public links As List(Of Link)
        Public id As String
    End Class
    ''' <summary>
    ''' Built by GetEmployees, one per employee, and serialised whole by the first
    ''' UpdateEmployeePayRate overload.
    ''' </summary>
    Public Class EmployeeInfoExtraDetail
        Public employeeInfo As EmployeeInfo
        Public PayRates As List(Of PayRateInfo)
    End Class

#End Region

#Region "Paging Deserialisation"
    ''' <summary>
    ''' Every paged wrapper in this region has the same shape; the readers use only content and
    ''' page.totalPages.
    ''' </summary>
    Public Class Employees
        Public links As List(Of Link)
        Public content As List(Of EmployeeInfo)
        Public page As Page
    End Class
    Public Class PayRates
        Public links As List(Of Link)
        Public content As List(Of PayRateInfo)
        Public page As Page
    End Class
    Public Class PayElements
        Public links As List(Of Link)
        Public content As List(Of PayElementInfo)
        Public page As Page
    End Class
    Public Class LeaveBalances
        Public links As List(Of Link)
        Public content As List(Of LeaveBalanceInfo)
        Public page As Page
    End Class

    Public Class CostCentres
        Public links As List(Of Link)
        Public content As List(Of CostCentreInfo)
        Public page As Page
    End Class
    Public Class Payrolls
        Public links As List(Of Link)
        Public content As List(Of PayrollInfo)
        Public page As Page
    End Class
    Public Class Timesheets
        Public links As List(Of Link)
        Public content As List(Of Timesheet)
        Public page As Page
    End Class

    Public Class Link
        Public rel As String
        Public href As String
    End Class
    ''' <summary>
    ''' Only totalPages is read. The numbered requests go up to totalPages-1 because the unnumbered
    ''' first request counts as one page.
    ''' </summary>
    Public Class Page
        Public size As Integer?
        Public totalElements As Integer?
        Public totalPages As Integer?
        Public number As Integer?
    End Class
    ''' <summary>
    ''' GetLeaveCategories reads name and leaveType; the same type is nested inside pay elements and
    ''' leave balances.
    ''' </summary>
    Public Class LeaveBalanceType
        Public leaveType As String
        Public name As String
        Public unit As String
        Public organisationSpecific As Boolean?
    End Class

#End Region

End Module
End Namespace

' Wraps a token-authenticated JSON web API for payroll data: employees with their details and
' standard pays, pay items, pay runs and onboarding. Every public call goes through
' CreateWebRequest into ExecuteWebRequest. That method first gets a new session token from
' AuthenticateWithHR3 when the token is empty or more than four minutes old, then sends the
' request and returns the response body as a string. Login state lives in module fields shared by
' all callers: the organisation, the access value from SetAccessToken, and the token with its
' timestamp. SetAccessToken supplies the access value that the login headers carry; without it
' they carry an empty one. The nested classes are the shapes the JSON responses are deserialised
' into.
Imports System
Imports System.Net
Imports System.IO
Imports System.Text

Namespace WelroDex.HR3
Module _comodHR3

    ''' <summary>
    ''' Session token sent as X-AUTH on each authenticated request; an empty value means the next
    ''' such request logs in first.
    ''' </summary>
    Private WebRequestHR3Token As String = ""
    ''' <summary>
    ''' Organisation the current token belongs to; SetAccessToken clears the token when this
    ''' changes.
    ''' </summary>
    Private WebRequestHR3Org As String = ""
    ''' <summary>
    ''' Access value included in both login requests and in the hashed string; it is set only by
    ''' SetAccessToken with a non-empty organisation.
    ''' </summary>
    Private WebRequestHR3Access As String
    ''' <summary>
    ''' Time the token was last obtained, used for the four-minute reuse window. Its starting value
    ''' does not matter, because an empty token forces a login anyway.
    ''' </summary>
    Private WebRequestHR3TokenDT As Date = Now

    ''' <summary>
    ''' Switching to a different organisation discards the token, so the next request logs in again
    ''' with the new access value; calling again with the same organisation keeps the token. An
    ''' empty OrgName still records the organisation but leaves the previous access value in place.
    ''' The return value is always an empty string. For a user logged in as a system engineer, the
    ''' debug form is created if needed and shown, so later requests add rows to it.
    ''' </summary>
    Public Function SetAccessToken(OrgName As String, AccessToken As String) As String

        If OrgName <> WebRequestHR3Org Then WebRequestHR3Token = ""
        WebRequestHR3Org = OrgName
        SetAccessToken = ""

        If OrgName <> "" Then WebRequestHR3Access = AccessToken
        If _comodFiles.Access.LoggedInAsSystemEngineer() Then
            If gfrmDebugAPI Is Nothing OrElse gfrmDebugAPI.IsDisposed Then gfrmDebugAPI = New frmDebugAPI
            gfrmDebugAPI.Show()
        End If
    End Function

    ''' <summary>
    ''' Authenticated entry point used by every public call here. It passes no extra headers and
    ''' lets ExecuteWebRequest log in first when needed. On success outInfo holds the raw response
    ''' body; on failure the result is False and outError holds the message.
    ''' </summary>
    Public Function CreateWebRequest(ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UseIP As Boolean, ByVal IPAddress As String, ByVal CommandString As String, ByVal Method As String, ByRef outInfo As String, ByVal isPostOrPut As Boolean, ByVal PostData As Object, ByRef outError As String) As Boolean

        Return ExecuteWebRequest(False, Mappings, UseIP, IPAddress, CommandString, Method, "", outInfo, isPostOrPut, PostData, outError)

    End Function

    ''' <summary>
    ''' Sends one request and reads the whole response as text. SkipAuthentication is True only for
    ''' the two login calls, which would otherwise call back into AuthenticateWithHR3. Headers is a
    ''' comma-separated list of Name:Value entries, so no value may contain a comma. Returns True
    ''' only when a response arrives without an exception; HTTP error statuses raise WebException
    ''' and return False.
    ''' </summary>
    Private Function ExecuteWebRequest(ByVal SkipAuthentication As Boolean, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UseIP As Boolean, ByVal IPAddress As String, ByVal CommandString As String, ByVal Method As String, ByVal Headers As String, ByRef outInfo As Object, ByVal isPostOrPut As Boolean, ByVal PostData As String, ByRef outError As String) As Boolean

        Dim strEx As String
        Dim RequestURL As String
        Dim dtCheck As Date
        Dim sw As New Stopwatch
        sw.Start()

        'Check token
        If Not SkipAuthentication Then
            ' The token is reused for four minutes. Example: with the token stamped 10:00, a call
            ' at 10:03 gives dtCheck 09:59, which is not later, so no login happens; a call at
            ' 10:05 gives 10:01, which is later, so AuthenticateWithHR3 runs first. A failed login
            ' returns False with its message in outError, and no request is sent.
            dtCheck = Now.AddMinutes(-4)
            If WebRequestHR3Token = "" OrElse dtCheck > WebRequestHR3TokenDT Then
                If Not AuthenticateWithHR3(Mappings, UseIP, IPAddress, outError) Then Return False
            End If
        End If

        ' UseIP picks a fixed base address; otherwise IPAddress is used as a host prefix. In both
        ' cases CommandString is appended to the base, for example employees/ followed by an id.
        If UseIP Then
            RequestURL = "https://hr3.payroll.example/api/v1/"
        Else
            RequestURL = IPAddress & ".kount.com.au/api/v1/"
        End If

        Try

            Dim wreq As HttpWebRequest = CType(WebRequest.Create(RequestURL & CommandString), HttpWebRequest)

            wreq.Method = Method

            ' Each entry is passed whole to Headers.Add, which takes the text before the first
            ' colon as the header name. An entry without a colon makes Add throw, which ends in
            ' the general catch.
            If Headers <> "" Then
                Dim i As Integer
                Dim aHeaders() As String
                aHeaders = Headers.Split(",")
                Dim hCount As Integer

                hCount = aHeaders.Count - 1

                For i = 0 To hCount
                    wreq.Headers.Add(aHeaders(i))
                Next
            End If

            ' During login AuthenticateWithHR3 has already emptied the token, so the login calls
            ' carry no X-AUTH header.
            If WebRequestHR3Token <> "" Then
                wreq.Headers.Add("X-AUTH: " & WebRequestHR3Token)
            End If

            ' Set on every request, including GETs that have no body.
            wreq.ContentType = "application/json"

            ' PostData is encoded as UTF-8 and written before GetResponse. It must not be Nothing
            ' when isPostOrPut is True, or GetBytes throws and the general catch returns False.
            If isPostOrPut Then
                Using ds As Stream = wreq.GetRequestStream()
                    Dim b() As Byte
                    b = System.Text.Encoding.UTF8.GetBytes(PostData)
                    ds.Write(b, 0, b.Length)
                    ds.Close()
                End Using
            End If

            Using webresp As HttpWebResponse = DirectCast(wreq.GetResponse(), HttpWebResponse)

                Using sr As New StreamReader(webresp.GetResponseStream)
                    ' The whole body is read as text; callers deserialise it themselves.
                    outInfo = sr.ReadToEnd

                    sw.Stop()

                    ' When the debug form is open, one row is added with the elapsed milliseconds,
                    ' the full URL, and either the sent body for POST/PUT or the response
                    ' otherwise. The row's Tag keeps the response for inspection.
                    If gfrmDebugAPI IsNot Nothing Then
                        If Not gfrmDebugAPI.IsDisposed Then

                            Dim li As ListViewItem
                            li = gfrmDebugAPI.lvwMain.Items.Add(CStr(sw.ElapsedMilliseconds))
                            li.SubItems.Add(RequestURL & CommandString)
                            li.SubItems.Add(If(isPostOrPut, PostData, outInfo))
                            li.Tag = outInfo

                        End If
                    End If

                    ' Returning inside the Using blocks still disposes the reader and the
                    ' response.
                    Return True

                End Using

            End Using

        Catch webex As WebException
            ' With no response, as when the connection fails, only the exception message is
            ' available. Otherwise the server's body is appended, so error text from the service
            ' reaches the caller.
            If webex.Response Is Nothing Then
                outError = "Web error: " & webex.Message
            Else
                Using ds As Stream = webex.Response.GetResponseStream()
                    Using DataReader As New StreamReader(ds)
                        strEx = DataReader.ReadToEnd
                        outError = webex.Message & ":" & vbCrLf & "Response: " & strEx
                    End Using
                End Using

            End If

            sw.Stop()

            ' Failures are logged to the debug form the same way, with the error text in place of
            ' the response.
            If gfrmDebugAPI IsNot Nothing Then
                If Not gfrmDebugAPI.IsDisposed Then

                    Dim li As ListViewItem
                    li = gfrmDebugAPI.lvwMain.Items.Add(CStr(sw.ElapsedMilliseconds))
                    li.SubItems.Add(RequestURL & CommandString)
                    li.SubItems.Add(outError)
                    li.Tag = outError

                End If
            End If

            Return False

        Catch ex As Exception
            ' Any other exception, such as a malformed URL, returns False with only its message.
            outError = ex.Message

            sw.Stop()

            If gfrmDebugAPI IsNot Nothing Then
                If Not gfrmDebugAPI.IsDisposed Then

                    Dim li As ListViewItem
                    li = gfrmDebugAPI.lvwMain.Items.Add(CStr(sw.ElapsedMilliseconds))
                    li.SubItems.Add(RequestURL & CommandString)
                    li.SubItems.Add(outError)
                    li.Tag = outError

                End If
            End If

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Two-step nonce login. The first GET to login sends the username and access value and gets
    ''' back a nonce. The second sends the username, the nonce and an MD5 hex hash of nonce,
    ''' password and access, and gets back the session token. The result is True only when both
    ''' calls succeed.
    ''' </summary>
    Public Function AuthenticateWithHR3(ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UseIP As Boolean, ByVal IPAddress As String, ByRef OutError As String) As Boolean

        ' Same debug-form step as in SetAccessToken, so both login calls are logged for system
        ' engineers.
        If _comodFiles.Access.LoggedInAsSystemEngineer() Then
            If gfrmDebugAPI Is Nothing OrElse gfrmDebugAPI.IsDisposed Then gfrmDebugAPI = New frmDebugAPI
            gfrmDebugAPI.Show()
        End If

        Dim strUsername As String = GetMyMYOBEmailForPayrollSystem(Mappings)
        Dim strPassword As String = GetMyMYOBPasswordForPayrollSystem(Mappings)
        Dim strAccess As String = WebRequestHR3Access

        ' Cleared before the first call so that no stale X-AUTH header is sent. It also means a
        ' failed login leaves the token empty, and the next request tries to log in again.
        WebRequestHR3Token = ""

        Dim outinfo As String = ""

        Dim strHeaders As String
        strHeaders = "X-USERNAME:" & strUsername & ",X-ACCESS:" & strAccess
        Dim blnLoginOK As Boolean = ExecuteWebRequest(True, Mappings, UseIP, IPAddress, "login", "GET", strHeaders, outinfo, False, Nothing, OutError)

        ' Equals signs are removed from the nonce before it is hashed and sent back. If the first
        ' call failed, outinfo is still empty here.
        outinfo = outinfo.Replace("=", "")

        ' ExecuteWebRequest writes OutError only on failure, so this test and the one below use
        ' its result instead of OutError.
        If blnLoginOK Then

            Dim HashGrant As String
            ' The hash input is a plain concatenation with no separators; for example, nonce abc,
            ' password pw and access xy hash the text abcpwxy.
            HashGrant = ComputeHashString(outinfo & strPassword & strAccess)

            Dim strLoginHeaders As String
            strLoginHeaders = "X-USERNAME:" & strUsername & ",X-HASH:" & HashGrant & ",X-NONCE:" & outinfo

            ' The token is written straight into the module field through the ByRef argument.
            blnLoginOK = ExecuteWebRequest(True, Mappings, UseIP, IPAddress, "login", "GET", strLoginHeaders, WebRequestHR3Token, False, Nothing, OutError)

            If blnLoginOK Then
                WebRequestHR3Token = WebRequestHR3Token.Replace("=", "")
                ' The timestamp moves only for a non-empty token. An empty reply still returns
                ' True, but the next request logs in again.
                If WebRequestHR3Token <> "" Then WebRequestHR3TokenDT = Now
                AuthenticateWithHR3 = True
            Else
                AuthenticateWithHR3 = False
            End If

        Else

            AuthenticateWithHR3 = False

        End If

    End Function

    ''' <summary>
    ''' Hashes the ASCII bytes of Text with MD5 and writes each of the 16 bytes as two lowercase hex
    ''' digits, giving a 32-character string. Characters outside ASCII are encoded as question marks
    ''' before hashing.
    ''' </summary>
    Private Function ComputeHashString(ByVal Text As String) As String
        ComputeHashString = ""
        For Each HashByte In New Security.Cryptography.MD5CryptoServiceProvider().ComputeHash(Encoding.ASCII.GetBytes(Text))
            ComputeHashString &= HashByte.ToString("x2")
        Next
    End Function

    ''' <summary>
    ''' Fetches the employee list, then makes one details request per employee. When
    ''' PopulateStandardPays is True it also makes one standard-pays request each, so 3 employees
    ''' cost 1 + 3 + 3 = 7 requests. outEmployees must already exist, since it is only appended to.
    ''' A failed list or details request returns False at once and leaves the employees added so far
    ''' in outEmployees.
    ''' </summary>
    Public Function GetEmployees(ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UseIP As Boolean, ByVal IPAddress As String, ByRef outEmployees As List(Of Employees), ByVal PopulateStandardPays As Boolean, ByRef outError As String) As Boolean

        Dim outInfo As String = ""
        Dim outInfoDetails As String
        Dim outInfoStandardPays As String

        If Not CreateWebRequest(Mappings, UseIP, IPAddress, "employees", "GET", outInfo, False, Nothing, outError) Then
            Return False
        End If

        Dim lstEmployees As List(Of Employee)
        lstEmployees = JSONUtils.JSON_Deserialise(Of List(Of Employee))(outInfo)

        Dim emp As EmployeeDetails
        Dim EmployeeStandardPays As List(Of EmployeeStandardPays)

        Dim d As Integer
        Dim dt As Integer

        ' An empty list gives dt = -1, so the loop does not run and the result is True with
        ' nothing added.
        dt = lstEmployees.Count - 1

        For d = 0 To dt

            outInfoDetails = ""
            emp = New EmployeeDetails

            If Not CreateWebRequest(Mappings, UseIP, IPAddress, "employees/" & lstEmployees.Item(d).Employee_Details_Id, "GET", outInfoDetails, False, Nothing, outError) Then
                Return False
            End If

            emp = JSONUtils.JSON_Deserialise(Of EmployeeDetails)(outInfoDetails)

            outInfoStandardPays = ""
            EmployeeStandardPays = New List(Of EmployeeStandardPays)

            ' A failed standard-pays request is not fatal: the employee is added with an empty
            ' list, though outError may still hold that request's message.
            If PopulateStandardPays Then

                If CreateWebRequest(Mappings, UseIP, IPAddress, "employees/" & lstEmployees.Item(d).Employee_Details_Id & "/standardpays", "GET", outInfoStandardPays, False, Nothing, outError) Then
                    EmployeeStandardPays = JSONUtils.JSON_Deserialise(Of List(Of EmployeeStandardPays))(outInfoStandardPays)
                End If

            End If

            outEmployees.Add(New Employees(lstEmployees.Item(d), emp, EmployeeStandardPays))

        Next

        Return True


    End Function


    ''' <summary>
    ''' Posts OnboardInfo as the JSON body to onboarding. The response body is discarded and only
    ''' success or failure is reported.
    ''' </summary>
    Public Function OnboardEmployee(ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UseIP As Boolean, ByVal IPAddress As String, ByVal OnboardInfo As String, ByRef outError As String) As Boolean

        Dim outInfo As String = ""

        If Not CreateWebRequest(Mappings, UseIP, IPAddress, "onboarding", "POST", outInfo, True, OnboardInfo, outError) Then
            OnboardEmployee = False
            Exit Function
        End If

        OnboardEmployee = True


    End Function


    Public Function GetPayItems(ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UseIP As Boolean, ByVal IPAddress As String, ByRef outPayCats As List(Of WelroDex.Xero.modXero.clsPayCat), ByRef outError As String) As Boolean

        Dim outInfo As String = ""

        ' Replaced with a new list before the request, so on failure it is empty rather than
        ' holding earlier results.
        outPayCats = New List(Of WelroDex.Xero.modXero.clsPayCat)

        If Not CreateWebRequest(Mappings, UseIP, IPAddress, "payitems", "GET", outInfo, False, Nothing, outError) Then
            Return False
        End If

        Dim lstPayitems As List(Of PayItems)

        lstPayitems = JSONUtils.JSON_Deserialise(Of List(Of PayItems))(outInfo)

        Dim x As Integer
        Dim xc As Integer
        Dim PayCat As WelroDex.Xero.modXero.clsPayCat

        xc = lstPayitems.Count - 1
        For x = 0 To xc

            ' Only pay items of type L, E, T or F are kept, each becoming a clsPayCat built from
            ' its description, type and code; items of any other type are dropped. For example,
            ' items of types E, X and T give two entries.
            If lstPayitems.Item(x).Pay_Item_Type = "L" OrElse lstPayitems.Item(x).Pay_Item_Type = "E" Then
                PayCat = New WelroDex.Xero.modXero.clsPayCat(lstPayitems.Item(x).PayDesc, lstPayitems.Item(x).Pay_Item_Type, lstPayitems.Item(x).PayItem)
                outPayCats.Add(PayCat)
            Else
                If lstPayitems.Item(x).Pay_Item_Type = "T" OrElse lstPayitems.Item(x).Pay_Item_Type = "F" Then
                    PayCat = New WelroDex.Xero.modXero.clsPayCat(lstPayitems.Item(x).PayDesc, lstPayitems.Item(x).Pay_Item_Type, lstPayitems.Item(x).PayItem)
                    outPayCats.Add(PayCat)
                End If
            End If

        Next

        Return True


    End Function

    ''' <summary>
    ''' Posts PayRunData to payruns; as with onboarding, only the success of the call is returned.
    ''' </summary>
    Public Function CreatePayRun(ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UseIP As Boolean, ByVal IPAddress As String, ByVal PayRunData As String, ByRef outError As String) As Boolean

        Dim outInfo As String = ""

        If Not CreateWebRequest(Mappings, UseIP, IPAddress, "payruns", "POST", outInfo, True, PayRunData, outError) Then
            Return False
        End If

        Return True
    End Function

    Public Function GetPayRun(ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UseIP As Boolean, ByVal IPAddress As String, ByRef PayRunData As String, ByRef outError As String) As Boolean

        Dim outInfo As String = ""

        ' A failed request returns False, with the message in outError. On success PayRunData
        ' receives the pay run JSON as the service sends it.
        If Not CreateWebRequest(Mappings, UseIP, IPAddress, "payruns", "GET", outInfo, False, Nothing, outError) Then
            Return False
        End If

        PayRunData = outInfo
        Return True

    End Function

#Region "Classes"


    ''' <summary>
    ''' Groups one list entry with its detail record and standard pays, as GetEmployees builds them.
    ''' </summary>
    Public Class Employees

        Public Employee As Employee
        Public EmployeeDetails As EmployeeDetails
        Public EmployeeStandardPays As List(Of EmployeeStandardPays)

        Public Sub New(ByVal Employee As Employee, ByVal EmployeeDetails As EmployeeDetails, ByVal EmployeeStandardPays As List(Of EmployeeStandardPays))
            Me.Employee = Employee
            Me.EmployeeDetails = EmployeeDetails
            Me.EmployeeStandardPays = EmployeeStandardPays
        End Sub

    End Class

    ''' <summary>
    ''' Summary row from the employees list; Employee_Details_Id is the key GetEmployees puts into
    ''' the per-employee URLs.
    ''' </summary>
    Public Class Employee

        Public company_code As String
        Public Employee_Details_Id As String

        Public Empno As String
        Public Archived As String
        Public Termdate As Date?
        Public Surname As String
        Public Firstname As String
        Public HiredDate As Date?
        Public Update_Date As Date?

    End Class

    ''' <summary>
    ''' One custom field on an employee record, held as name, caption and value, all as text.
    ''' </summary>
    Public Class UDFsData
        Public fieldname As String
        Public caption As String
        Public value As String
    End Class

    ''' <summary>
    ''' Full record from the per-employee request. Date and number fields are nullable so they can
    ''' hold no value, except zonereb, which is a plain Double and so defaults to zero.
    ''' </summary>
    Public Class EmployeeDetails


        Public Employee_details_id As String
        Public Empno As String
        Public Company_id As String
        Public Company_code As String
        Public Firstname As String
        Public Initial As String
        Public Surname As String
        Public Printname As String
        Public Preferredname As String
        Public sex As String
        Public Birthdate As Date?
        Public Employee_level As String
        Public Employment_status_id As String
        Public Employment_status As String
        Public Suspend_reasons_id As String
        Public suspend_reasons As String
        Public Classifications_id As String
        Public Classifications As String
        Public Terminate_reasons_id As String
        Public Terminate_reasons As String
        Public Departments_Id As String
        Public Departments_code As String
        Public Departments As String
        Public Prevfirstname As String
        Public Previnitial As String
        Public Employee_suspend As String
        Public Apprentice As String
        Public Accredtrainee As String
        Public Cdep As String
        Public Smoker As String
        Public Lastpaid As Date?
        Public Acrrueleave As String
        Public Annentdate As Date?
        Public Annenthrs As Double?
        Public Annprodate As Date?
        Public Annprohrs As Double?
        Public Personaldate As Date?
        Public Personalenthrs As Double?
        Public Longdate As Date?
        Public Longent78 As Double?
        Public Longent93 As Double?
        Public Longentcurr As Double?
        Public Longpro93 As Double?
        Public Longprocurr As Double?
        Public Longprodate As Date?
        Public Flexenthrs As Double?
        Public Rdoenthrs As Double?
        Public Flexitime As String
        Public Accrualdate As Date?
        Public Lastleavedate As Date?
        Public Persqualdate As Date?
        Public Rdo As String
        Public Archived As String
        Public Termdate As Date?
        Public Termnote As String
        Public Hecs As String
        Public Package As Double?
        Public Paytype As String
        Public Recomdate As Date?
        Public Sacrifice As Double?
        Public Salary As Double?
        Public Sfss As String
        Public Stdhours As Double?
        Public Stdrate As Double?
        Public Weeklyfactor As Double?
        Public Annualincperhr As Double?
        Public Annualdays As Double?
        Public Update_Date As Date?

        Public Title_id As String
        Public title As String
        Public pay_points_id As String
        Public pay_points As String
        Public asco_id As String
        Public asco_code As String
        Public asco As String
        Public tax_header_id As String
        Public tax_header_code As String
        Public tax_header As String
        Public nationality_id As String
        Public nationality_code As String
        Public nationality As String
        Public empcond_header_id As String
        Public empcond_header As String
        Public pay_periods_id As String
        Public pay_periods As String
        Public workerscomp_class_id As String
        Public workerscomp_class As String
        Public pay_period_cycle_set As String
        Public pay_period_cycle_set_id As String
        Public security_group_id As String
        Public security_group As String
        Public template_header_id As String
        Public template_header As String
        Public payrolltax_state_id As String
        Public payrolltax As String
        Public payrolltax_state As String

        Public tfnnot As String
        Public ftbamount As Double?

        Public zonerebate As String
        Public zonereb As Double
        Public emailpayslip As String
        Public empabn As String
        Public withholdrate As Double?
        Public paynote As String
        Public centrelink_registered As String
        Public centrelink_consent As String
        Public centrelink_crn As String
        Public active_in_external As String
        Public timeclock_identifier As Integer?
        Public tfnnz As String

        Public Driverslic As String
        Public Licenseno As String
        Public Passport As String
        Public Hireddate As Date?
        Public Passexpires As Date?
        Public Email As String
        Public Email_other As String
        Public TaxAvg As String
        Public TaxExempt As String
        Public Resident As String
        Public BasisOfPayment As String
        Public TaxFreeClaimed As String
        Public AnnuityRebate As String
        Public SignaturePresent As String
        Public DeclaredDate As Date?
        Public TaxVariation As String
        Public TaxVarStart As String
        Public TaxVarFinish As String
        Public TaxVarRate As Double?

        Public Spouse As String
        Public NumberDep As Integer?
        Public TaxType As String
        Public costingtype As String
        Public AutoPay As String
        Public AutoAmt As Double?
        Public Last_prov_date As Date?
        Public Last_ann_prov_hours As Double?
        Public Last_ann_prov_amount As Double?
        Public Last_pers_prov_hours As Double?
        Public Last_pers_prov_amount As Double?
        Public Last_long_prov_hours As Double?
        Public Last_long_prov_amount As Double?
        Public Last_flex_prov_hours As Double?
        Public Last_flex_prov_amount As Double?
        Public Last_rdo_prov_hours As Double?
        Public Last_rdo_prov_amount As Double?
        Public GrpCert As String
        Public WarnIf1 As Double?
        Public WarnIf2 As Double?
        Public DefaultOnCost As Double?
        Public Salarypayslipoption As String
        Public Publish_to_web As String
        Public Emailpaymentsummary As String
        Public Occupational_status As String

        Public WorkingHolidayMaker As String

        Public UDFsData As List(Of UDFsData)

        Public final_payment_year As String
        Public final_payment_done As String
        Public Last_stp_date As Date?
        Public Last_stp_batch As String
        Public NZ_ESCTTaxRatePerc As Double?

    End Class

    ''' <summary>
    ''' Costing line attached to a standard pay, keyed by department, with a percentage, hours or
    ''' units, and an amount.
    ''' </summary>
    Public Class EmployeeCosting
        Public Departments_Id As Integer?
        Public DeptDesc As String
        Public PercSplit As Double?
        Public HrsUnits As Double?
        Public Amount As Double?
    End Class


    ''' <summary>
    ''' Standard pay line from the standardpays request. Commenced and FinalDate are declared
    ''' without a type, so they are Object and hold whatever the deserialiser gives them.
    ''' </summary>
    Public Class EmployeeStandardPays

        Public Pay_Items_Id As Integer?
        Public Employee_costing As List(Of EmployeeCosting)
        Public Employee_Pay_Id As Integer?
        Public Employee_Details_Id As Integer?
        Public Pay_item_code As String
        Public IsPercentage As String

        Public SeqNo As Integer?
        Public HrsUnits As Double?
        Public Rate As Double?
        Public Chargeout As Double?
        Public Commenced
        Public FinalDate
        Public Balance As Double?
        Public Update_Date As Date?
        Public Job_Code As String

    End Class

    ''' <summary>
    ''' Pay item from the payitems request; GetPayItems reads only PayDesc, Pay_Item_Type and
    ''' PayItem from it.
    ''' </summary>
    Public Class PayItems

        Public Company_Code As String
        Public Unit_measure_ID As String
        Public UOM_Description As String
        Public Super_fund_ID As String
        Public FundDesc As String
        Public Factor As Double?
        Public PayShortDesc As String
        Public AccrueLeave As String
        Public AccrueSuper As String
        Public AccrueRDO As String
        Public AccrueWComp As String
        Public AcctName As String
        Public AcctNo As String
        Public BankStateBranch_Id As String
        Public BSB As String
        Public Branch As String
        Public BankCode As String
        Public BankName As String
        Public PercType As String
        Public Taxable As String
        Public LodgeRef As String
        Public ReservedType As String
        Public gldebitcode As String
        Public glcreditcode As String
        Public glpostingtype As String
        Public gst_percentage As Double?
        Public ReportableFBT As String
        Public FBTGrossUP As Double?
        Public SGCFactor As Double?
        Public OTHERLEAVE_TYPE_ID As String
        Public REDUCENORMALTIME As String
        Public Statistics_Reporting As String
        Public POST_PROVISIONS As String
        Public PROVISION_ONCOST As Double?
        Public PROV_GL_DEBIT As String
        Public PROV_GL_CREDIT As String
        Public PROV_GL_DEB_STRUCTURE As String
        Public PROV_GL_CRED_STRUCTURE As String
        Public Workplace_giving As String
        Public allowance As String
        Public FixedRate As String
        Public FixedAmount As Double?
        Public RESC As String
        Public IsAbsenteeism As String
        Public UNIONASSOC As String
        Public Equivalence_Item As String
        Public Linked_Leave_ID As String
        Public Backpaytaxcalc As String
        Public Update_Date As Date?
        Public Pay_Items_Id As String
        Public PayItem As String

        Public PayDesc As String
        Public Pay_Item_Type As String

    End Class

    ''' <summary>
    ''' Pay run shape with a description, period end, employee count and data lines kept as plain
    ''' strings.
    ''' </summary>
    Public Class PayRuns
        Public Description As String
        Public PeriodEnd As Date?
        Public NoofEmps As Integer?

        Public DataLines As List(Of String)

    End Class

    ''' <summary>
    ''' Time allocated to one pay item on a timesheet day, held both as text and as a nullable whole
    ''' number.
    ''' </summary>
    Public Class TimesheetPayItem
        Public Pay_items_id As String
        Public AllocatedTimeString As String

        Public AllocatedValue As Integer?

    End Class

    ''' <summary>
    ''' One day of a timesheet. Its times are kept as text, and PayItems lists how the day's time is
    ''' split across pay items.
    ''' </summary>
    Public Class TimesheetDay

        Public timesheet_day As Date?
        Public start_time As String
        Public finish_time As String
        Public total_time As String
        Public break_time As String
        Public notes As String
        Public PayItems As List(Of TimesheetPayItem)

    End Class

    ''' <summary>
    ''' Weekly timesheet for one employee, declared with properties rather than the public fields
    ''' the other classes use.
    ''' </summary>
    Public Class Timesheet
        Public Property weekending As Date?
        Public Property employee_details_id As String
        Public Property Notes As String
        Public Property Days As List(Of TimesheetDay)

    End Class

#End Region


End Module

End Namespace

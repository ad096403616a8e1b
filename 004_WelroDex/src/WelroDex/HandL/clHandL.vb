' Fetches a venue's sales rows from a remote REST service and totals them by day, either as profit
' from sale lines or as tender amounts. Every HTTP call goes through GetDataSiteIDVenueID, which
' first gets a token through CreateLicense when the cached one is missing or past pExpires.
' Responses are read 500 rows at a time into SalesTransactions, grouped by transaction_id into
' TransactionGroup objects, and summed into arrays indexed by day offset from StartDate. The
' overloads differ in where the site code comes from, how rows are grouped, and whether totals are
' also split by location.
Imports System.Net.WebRequestMethods
Imports System.Net

Imports WelroDex.Cloud.Session

Namespace WelroDex.HandL
Public Class clHandL

    ''' <summary>
    ''' Cached token sent on every data request made by this instance. It is set only by
    ''' CreateLicense, and an empty value forces a new token.
    ''' </summary>
    Private pAccessToken As String
    ''' <summary>
    ''' Local time after which a new token is fetched. The caller sets it to 23 hours after a
    ''' successful CreateLicense, not from expires_in.
    ''' </summary>
    Private pExpires As Date

#Region "JSON classes"
    ''' <summary>
    ''' Shape of the token response. Only access_token is read.
    ''' </summary>
    Public Class AccessToken
        Public access_token As String
        Public scope As String
        Public expires_in As Integer?
        Public token_type As String
    End Class

    ''' <summary>
    ''' One deserialised page of rows. The constructor creates the list so that AddRange works on an
    ''' instance built here.
    ''' </summary>
    Public Class SalesTransactions
        Public total_results As Integer?
        Public results As List(Of Result)

        Public Sub New()

            results = New List(Of Result)

        End Sub
    End Class

    ''' <summary>
    ''' One flat row shared by account, sale and tender records, with doc_type telling them apart.
    ''' This class reads only doc_type, transaction_id, transaction_time, profit, tender_amount,
    ''' location_name and tender_location_name.
    ''' </summary>
    Public Class Result
        Public doc_type As String
        Public id As Integer?
        Public venue_id As Integer?
        Public site_id As Integer?
        Public site_name As String
        Public docket_number As Integer?
        Public transaction_id As String
        Public utc As Date?
        Public transaction_time As Date?
        Public number_items As Integer?
        Public account_id As Integer?
        Public account_name As String
        Public member_id As Integer?
        Public member_card_number As String
        Public member_name As String
        Public cash_change As Double?
        Public rounding As Double?
        Public tips As Double?
        Public guest_id As Integer?
        Public sale_total As Double?
        Public station_id As Integer?
        Public station_name As String
        Public user_id As Integer?
        Public user_name As String
        Public table_id As Integer?
        Public table_number As Integer?
        Public table_total As Double?
        Public _id As String
        Public plu As Integer?
        Public plu_long_name As String
        Public plu_quantity As Double?
        Public plu_price As Double?
        Public plu_price_ex_tax As Double?
        Public plu_cost As Double?
        Public tax_gst As Double?
        Public tax_1 As Double?
        Public tax_2 As Double?
        Public tax_3 As Double?
        Public tax_code As String
        Public location_id As Integer?
        Public location_name As String
        Public points As Double?
        Public price_level As Integer?
        Public discount As Double?
        Public barcode As String
        Public surcharge As Double?
        Public revenue_group_id As Integer?
        Public revenue_group_name As String
        Public revenue_group_restricted As Boolean?
        Public offer_id As Integer?
        Public offer_name As String
        Public profit_margin As Double?
        Public profit As Double?
        Public sale_items_count As Integer?
        Public line_total_extax As Double?
        Public course_id As Object
        Public course_name As Object
        Public ticket_number As String
        Public ticket_description As String
        Public ticket_quantity As String
        Public ticket_expiry_date As Date?
        Public ticket_valid_date As Date?
        Public table_booking_id As Integer?
        Public table_bookbook_id As String
        Public event_id As Integer?
        Public event_description As String
        Public event_group As String
        Public event_type As String
        Public transaction_type As String
        Public tender_type_id As Integer?
        Public tender_type_name As String
        Public tender_amount As Double?
        Public tender_surcharges As Double?
        Public tender_tip As Double?
        Public tender_customer_data As String
        Public tender_card_number As String
        Public tender_room_number As String
        Public tender_room_index As Integer?
        Public tender_points_redeemed As Double?
        Public tender_gl_code As String
        Public tender_group_id As Integer?
        Public tender_group_name As String
        Public tender_location_id As Integer?
        Public tender_location_name As String
        Public account_type_id As String
        Public account_type_name As String
        Public account_category_id As Integer?
        Public account_category_name As String
        Public account_club_id As Integer?
        Public account_club_name As String
    End Class

    ''' <summary>
    ''' Rows that share one transaction_id. SaleLine is the dtAccount row, ProfitLines holds dtSale
    ''' rows and TenderLines holds dtTender rows.
    ''' </summary>
    Private Class TransactionGroup
        Public SaleLine As Result
        Public ProfitLines As List(Of Result)
        Public TenderLines As List(Of Result)

        Public Sub New()

            ProfitLines = New List(Of Result)
            TenderLines = New List(Of Result)

        End Sub
    End Class
#End Region
#Region "NEW METHOD'S"
    ''' <summary>
    ''' get array of transaction sales grouped by days
    ''' </summary>
    ''' <param name="GetGrossProfit">pass true to sum gross profit, else tender amounts</param>
    Public Function GetSalesData(ByVal SiteCode As String, ClientID As String, Secret As String, VenueID As String,
                             GetGrossProfit As Boolean, ByVal StartDate As Date, ByVal DaysIndex As Integer,
                             ByRef outSales As Double(), ByRef outError As String) As Boolean
        Dim strJson As String = ""

        ' The range covers DaysIndex+1 whole days. For example, StartDate 3 Mar 14:00 with
        ' DaysIndex 6 gives ToDate 10 Mar 00:00 and EndDate 9 Mar 23:59, so EndDateWithTime is 9
        ' Mar 23:59:59.
        Dim ToDate As Date = StartDate.Date
        ToDate = ToDate.AddDays(DaysIndex + 1)
        Dim EndDate As Date = ToDate.AddMinutes(-1)
        Dim EndDateWithTime As Date = New Date(EndDate.Year, EndDate.Month, EndDate.Day, 23, 59, 59)

        ' Two site codes match as substrings and two only by exact equality. IsOpenLast selects
        ' the alternate API base address and the closed_last token scope in GetDataSiteIDVenueID.
        Dim IsOpenLast As Boolean = False
        If SiteCode.Contains(BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeLP) OrElse
           SiteCode.Contains(BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeMP2) OrElse
           SiteCode = BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeMP3 OrElse
           SiteCode = BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeRPH Then
            IsOpenLast = True
        End If

        ' Both dates are sent as "ddd dd MMM", which holds the weekday, day and month only. A page
        ' value of 0 adds no page parameter.
        If Not GetDataSiteIDVenueID(False, ClientID, Secret, VenueID, IsOpenLast, BridaTo_API_1_0.BridaToAPI.Tables.Sales,
                                    "day_start=" & StartDate.ToString("ddd dd MMM") & "&period2_end=" & EndDateWithTime.ToString("ddd dd MMM"),
                                    BridaTo_API_1_0.BridaToAPI.Methods.GET, strJson, "", outError, 0) Then Return False

        Dim TransactionsList As New SalesTransactions
        TransactionsList.results = New List(Of Result)

        Dim Transactions As SalesTransactions = JSONUtils.JSON_Deserialise(Of SalesTransactions)(strJson)
        TransactionsList.results.AddRange(Transactions.results)

        ' A page of 500 or more rows is taken to mean more may follow. The page value grows 500,
        ' 1000 and so on, and the loop stops at the first page with fewer than 500 rows, so a
        ' total that is an exact multiple of 500 costs one extra request.
        Dim GetNextData As Boolean = Transactions.results.Count >= 500
        Dim Page As Integer = 500
        While GetNextData
            Transactions = New SalesTransactions
            ' Any failed page returns False and drops the rows already gathered. outError then
            ' holds the server's text.
            If Not GetDataSiteIDVenueID(False, ClientID, Secret, VenueID, IsOpenLast, BridaTo_API_1_0.BridaToAPI.Tables.Sales,
                                        "day_start=" & StartDate.ToString("ddd dd MMM") & "&period2_end=" & EndDateWithTime.ToString("ddd dd MMM"),
                                        BridaTo_API_1_0.BridaToAPI.Methods.GET, strJson, "", outError, Page) Then Return False

            Page += 500
            Transactions = JSONUtils.JSON_Deserialise(Of SalesTransactions)(strJson)

            TransactionsList.results.AddRange(Transactions.results)

            GetNextData = Transactions.results.Count >= 500
        End While

        ' The array has DaysIndex+1 slots, indexed 0 through DaysIndex, matching the fetched
        ' range.
        outSales = New Double(DaysIndex) {}

        Dim Groupped As New List(Of TransactionGroup)
        Dim TransactionId As String = ""

        ' Each dtAccount row starts a group. The full list is then scanned twice to collect tender
        ' and sale rows with the same transaction_id. Rows whose transaction has no account row
        ' are never counted, and two account rows sharing an id would each get the same lines,
        ' counting them twice.
        For i = 0 To TransactionsList.results.Count - 1
            If TransactionsList.results(i).doc_type = BridaTo_API_1_0.BridaToAPI.DocTypes.dtAccount Then
                TransactionId = TransactionsList.results(i).transaction_id
                Dim t As New TransactionGroup
                t.SaleLine = TransactionsList.results(i)
                t.ProfitLines = New List(Of Result)
                t.TenderLines = New List(Of Result)

                For k = 0 To TransactionsList.results.Count - 1
                    If TransactionsList.results(k).doc_type = BridaTo_API_1_0.BridaToAPI.DocTypes.dtTender Then
                        If TransactionsList.results(k).transaction_id = TransactionId Then
                            t.TenderLines.Add(TransactionsList.results(k))
                        End If
                    End If
                Next

                For k = 0 To TransactionsList.results.Count - 1
                    If TransactionsList.results(k).doc_type = BridaTo_API_1_0.BridaToAPI.DocTypes.dtSale Then
                        If TransactionsList.results(k).transaction_id = TransactionId Then
                            t.ProfitLines.Add(TransactionsList.results(k))
                        End If
                    End If
                Next

                Groupped.Add(t)
            End If
        Next

        'fill
        For xDayIndex = 0 To DaysIndex
            ' A group belongs to a day by its account row's transaction_time, not by the dates of
            ' its own lines. Example: StartDate 3 Mar and xDayIndex 2 compare against 5 Mar. The
            ' account row must carry a transaction_time, or .Value throws.
            outSales(xDayIndex) = 0
            Dim xDate = StartDate.Date.AddDays(xDayIndex)
            For iRowGroup = 0 To Groupped.Count - 1
                If Groupped(iRowGroup).SaleLine.transaction_time.Value.Date = xDate Then
                    ' GetGrossProfit adds profit from each sale line, otherwise tender_amount from
                    ' each tender line.
                    If GetGrossProfit Then
                        For iRowSale = 0 To Groupped(iRowGroup).ProfitLines.Count - 1
                            outSales(xDayIndex) += Groupped(iRowGroup).ProfitLines(iRowSale).profit
                        Next
                    Else
                        For iRowSale = 0 To Groupped(iRowGroup).TenderLines.Count - 1
                            outSales(xDayIndex) += Groupped(iRowGroup).TenderLines(iRowSale).tender_amount
                        Next
                    End If
                End If
            Next
        Next

        ' outSales is assigned only on success. Every early return leaves it as the caller passed
        ' it.
        Return True
    End Function


    ''' <summary>
    ''' get list of sales transactions for the period
    ''' </summary>
    Public Function GetSalesData(
                            ClientID As String, Secret As String, VenueID As String,
                            GetGrossProfit As Boolean, ByVal StartDate As Date, ByVal DaysIndex As Integer,
                            ByRef outSalesTransactions As SalesTransactions,
                            ByRef outError As String
                            ) As Boolean
        ' Same fetch and paging as the first overload, but the collected rows are returned
        ' ungrouped and untotalled.
        Dim TransactionsList As SalesTransactions
        Dim outStr As String = ""
        Dim xDate = StartDate.Date
        xDate = xDate.AddDays(DaysIndex + 1)
        Dim xEndDate As Date = xDate.AddMinutes(-1)
        ' Same end-of-range rule: the last day is StartDate plus DaysIndex, ending at 23:59:59.
        Dim tDateWithTime As Date = New Date(xEndDate.Year, xEndDate.Month, xEndDate.Day, 23, 59, 59)

        Dim withoutClosed As Boolean = False

        ' The site code is taken from the session's Username instead of a parameter, with the same
        ' substring and exact matches as the first overload.
        If modSession.Username.Contains(BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeLP) OrElse
            modSession.Username.Contains(BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeMP2) OrElse
            modSession.Username = BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeMP3 OrElse
            modSession.Username = BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeRPH Then
            withoutClosed = True
        End If

        If Not GetDataSiteIDVenueID(False, ClientID, Secret, VenueID, withoutClosed, BridaTo_API_1_0.BridaToAPI.Tables.Sales,
                                  "day_start=" & StartDate.ToString("ddd dd MMM") & "&period2_end=" & tDateWithTime.ToString("ddd dd MMM"),
                                    BridaTo_API_1_0.BridaToAPI.Methods.GET, outStr, "", outError, 0) Then Return False

        TransactionsList = New SalesTransactions
        TransactionsList.results = New List(Of Result)

        Dim ReportDataJson As SalesTransactions = JSONUtils.JSON_Deserialise(Of SalesTransactions)(outStr)
        TransactionsList.results.AddRange(ReportDataJson.results)

        ' Paging follows the same rule: keep requesting while a page returns 500 or more rows,
        ' passing 500, 1000 and so on as the page value.
        Dim GetNextData As Boolean = (ReportDataJson.results.Count >= 500)
        Dim iPage As Integer = 500
        While GetNextData
            ReportDataJson = New SalesTransactions
            If Not GetDataSiteIDVenueID(False, ClientID, Secret, VenueID, withoutClosed, BridaTo_API_1_0.BridaToAPI.Tables.Sales,
                                      "day_start=" & StartDate.ToString("ddd dd MMM") & "&period2_end=" & tDateWithTime.ToString("ddd dd MMM"),
                                        BridaTo_API_1_0.BridaToAPI.Methods.GET, outStr, "", outError, iPage) Then Return False

            iPage += 500
            ReportDataJson = JSONUtils.JSON_Deserialise(Of SalesTransactions)(outStr)
            TransactionsList.results.AddRange(ReportDataJson.results)

            GetNextData = (ReportDataJson.results.Count >= 500)
        End While

        ' outSalesTransactions is set only here. Any failed request returns False before it and
        ' leaves it unchanged.
        outSalesTransactions = TransactionsList
        Return True
    End Function

    ''' <returns>
    ''' <para>KEY in SortedList is location name ("" for the total), VALUE[DaysCount(ex.7)] is array of sales data by day</para>
    ''' </returns>
    Public Function GetSalesDataWeb(
                            SiteName As String, ClientID As String, Secret As String, VenueID As String,
                            GetGrossProfit As Boolean, ByVal StartDate As Date, ByVal days As Integer,
                            ByRef outError As String
                            ) As SortedList(Of String, Double())
        ' Key "" holds the venue total and every other key is a location name. Each value array
        ' has days+1 slots.
        Dim salesByLocation As New SortedList(Of String, Double())

        Dim EndDate As Date = StartDate.Date
        EndDate = EndDate.AddDays(days + 1)
        ' Example: StartDate 3 Mar and days 6 give 10 Mar 00:00. One minute earlier is 9 Mar, so
        ' the range ends 9 Mar 23:59:59.
        Dim EndDateWithTime As Date = New Date(EndDate.AddMinutes(-1).Year, EndDate.AddMinutes(-1).Month, EndDate.AddMinutes(-1).Day, 23, 59, 59)

        Dim withoutClosed As Boolean = False

        If SiteName.Contains(BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeLP) OrElse
            SiteName.Contains(BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeMP2) OrElse
            SiteName = BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeMP3 OrElse
            SiteName = BridaTo_API_1_0.BridaToAPI.SiteCode.SiteCodeRPH Then
            withoutClosed = True
        End If

        ' Paging starts at page 0 and uses the same 500-row continuation test. On a failed request
        ' control jumps to ExitFunction before the "" entry exists, so the caller gets an empty
        ' list with outError set.
        Dim TransactionsList As New SalesTransactions
        Dim GetNextData As Boolean = True
        Dim iPage As Integer = 0
        While GetNextData
            Dim outStr As String = ""
            If Not GetDataSiteIDVenueID(False, ClientID, Secret, VenueID, withoutClosed, BridaTo_API_1_0.BridaToAPI.Tables.Sales,
                                  "day_start=" & StartDate.ToString("ddd dd MMM") & "&period2_end=" & EndDateWithTime.ToString("ddd dd MMM"),
                                        BridaTo_API_1_0.BridaToAPI.Methods.GET, outStr, "", outError, iPage) Then GoTo ExitFunction
            Dim ReportDataJson = JSONUtils.JSON_Deserialise(Of SalesTransactions)(outStr)

            TransactionsList.results.AddRange(ReportDataJson.results)

            iPage += 500
            GetNextData = (ReportDataJson.results.Count >= 500)
        End While

        ' Rows are grouped in one pass keyed by transaction_id. Every id gets a group, even one
        ' with no account row, and SaleLine is not read below, so such groups still count.
        Dim Groupped As New Dictionary(Of String, TransactionGroup)

        For i = 0 To TransactionsList.results.Count - 1
            Dim transId As String = TransactionsList.results(i).transaction_id
            If Not Groupped.ContainsKey(transId) Then
                Dim t As New TransactionGroup
                Groupped.Add(transId, t)
            End If

            Select Case TransactionsList.results(i).doc_type
                Case BridaTo_API_1_0.BridaToAPI.DocTypes.dtAccount
                    Groupped(transId).SaleLine = TransactionsList.results(i)

                Case BridaTo_API_1_0.BridaToAPI.DocTypes.dtTender
                    Groupped(transId).TenderLines.Add(TransactionsList.results(i))

                Case BridaTo_API_1_0.BridaToAPI.DocTypes.dtSale
                    Groupped(transId).ProfitLines.Add(TransactionsList.results(i))

            End Select
        Next

        '3 get amount by day&location
        Dim daySalesGross As Double() = New Double(days) {}
        salesByLocation.Add("", daySalesGross)
        ' Every group is visited once per day, and LocationsSales picks out lines whose own
        ' transaction_time falls on that day. Unlike the first overload, the day here comes from
        ' each line, not from the account row.
        For xDayIndex As Integer = 0 To days
            daySalesGross(xDayIndex) = 0
            For j As Integer = 0 To Groupped.Count - 1
                Dim t As TransactionGroup = Groupped.Values(j)
                Dim xTransactions As List(Of Result)

                If GetGrossProfit Then
                    xTransactions = t.ProfitLines
                Else
                    xTransactions = t.TenderLines
                End If

                ' The time part of StartDate is dropped, so day xDayIndex always means that whole
                ' calendar date.
                Dim EndDate2 As Date = StartDate.AddDays(xDayIndex)
                LocationsSales(salesByLocation, xTransactions, EndDate2.Date, days, xDayIndex, GetGrossProfit)

                t = Nothing
            Next
        Next


' Reached both after normal completion and when a page request fails.
ExitFunction:
        Return salesByLocation
    End Function

    ''' <summary>
    ''' Adds each line dated DayStart into slot i of the "" total and of its location's array. The
    ''' location comes from location_name for profit and from tender_location_name for tenders.
    ''' Example: GetGross true, profit 12.5, location "Bar", i 2 adds 12.5 to salesByLocation("")(2)
    ''' and to salesByLocation("Bar")(2).
    ''' </summary>
    Private Sub LocationsSales(ByRef salesByLocation As SortedList(Of String, Double()), _
                               ByVal TransactionsList As List(Of Result), _
                               ByVal DayStart As Date, _
                               ByVal MaxCountDay As Integer, _
                               ByVal i As Integer, _
                               ByVal GetGross As Boolean)

        For j = 0 To TransactionsList.Count - 1
            Dim xTransaction1 As Result = TransactionsList(j)
            If xTransaction1.transaction_time.Value.Date = DayStart.Date Then
                ' Val turns the nullable amount into a plain Double before it is added.
                Dim ValueTotal As Double = Val(If(GetGross, xTransaction1.profit, xTransaction1.tender_amount))

                salesByLocation("")(i) += ValueTotal

                Dim LocationName = If(GetGross, xTransaction1.location_name, xTransaction1.tender_location_name)

                ' Lines with no location still count toward the total above but get no location
                ' entry.
                If String.IsNullOrEmpty(LocationName) Then Continue For
                If salesByLocation.ContainsKey(LocationName) = False Then
                    ' A new location array has MaxCountDay+1 slots, matching the "" array. Its
                    ' slots start at zero, so days before the location first appears stay 0.
                    Dim t(MaxCountDay) As Double
                    salesByLocation.Add(LocationName, t)
                End If
                salesByLocation.Item(LocationName)(i) += ValueTotal
                xTransaction1 = Nothing
            End If
        Next
    End Sub
#End Region
#Region "FUNCTIONS"

    ''' <summary>
    ''' Central HTTP call. With ReCreateToken False it makes sure a token is cached and then
    ''' requests table data for VenueID. With ReCreateToken True it is the token request itself, as
    ''' made by CreateLicense, and it skips the token check to avoid calling back into
    ''' CreateLicense.
    ''' </summary>
    Private Function GetDataSiteIDVenueID(
                             ReCreateToken As Boolean,
                             ClientID As String, Secret As String, VenueID As String,
                             IsOpenLast As Boolean,
                             table As String,
                             ExtendQuery As String,
                             methodName As String, ByRef outJson As String, CustomParameters As String,
                             ByRef outError As String, Optional number As Integer = 0) As Boolean
        Dim stopWatch As New Stopwatch()
        stopWatch.Start()

        ' Only POST and PUT send CustomParameters as a body. For those, ExtendQuery and the page
        ' number are left out of the address.
        Dim HasBody As Boolean = False
        If methodName = "POST" OrElse methodName = "PUT" Then
            HasBody = True
        End If

        If Not ReCreateToken Then
            Dim NowDate As Date = Now
            ' Comparing with "" is also True when pAccessToken is Nothing, so a token response
            ' without access_token leads to a new token on the next call.
            If pAccessToken = "" OrElse NowDate > pExpires Then
                If Not CreateLicense(ClientID, Secret, IsOpenLast) Then Return False
                pExpires = Now.AddHours(23)
            End If
        End If

        ' IsOpenLast chooses between two base addresses for both token and data requests, so the
        ' token and the data calls always use the same one.
        Dim Query As String
        If ReCreateToken Then
            If IsOpenLast Then
                Query = "https://api2.handl-labs.com/2/oauth2/token"
            Else
                Query = "https://api2.handl-labs.com/v1/oauth2/token"
            End If
        Else
            If IsOpenLast Then
                Query = "https://api2.handl-labs.com/2/"
            Else
                Query = "https://api2.handl-labs.com/v1/"
            End If
        End If

        ' The leading ampersand is needed because venue_id already opens the query string.
        Dim QueryParams As String = If(HasBody, "", "&" & ExtendQuery)

        'set page number if above 500
        Dim PageParam As String = If(Not HasBody AndAlso number > 0, "&page=" & number.ToString, "")

        ' For data requests the address becomes base + table + "?venue_id=" + VenueID + "&" +
        ' ExtendQuery, plus "&page=N" when N > 0. Token requests use the bare token address.
        Query = Query & If(ReCreateToken, "", table & "?venue_id=" & VenueID & QueryParams & PageParam)

        Dim bResult As Boolean = False

        Try
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(Query), HttpWebRequest)

            ' The system default proxy is used with the current user's default credentials.
            Dim webProxy As System.Net.IWebProxy = System.Net.WebRequest.DefaultWebProxy
            webProxy.Credentials = System.Net.CredentialCache.DefaultCredentials

            ' This sets the protocol for the whole process, not just this request, so it also
            ' affects other connections the program opens afterwards.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

            request.Proxy = webProxy
            request.UseDefaultCredentials = True
            request.KeepAlive = False
            request.Accept = "application/json"

            If Not ReCreateToken Then
                ' Data requests carry the cached token after an "HMAC " prefix. Token requests
                ' have no Authorization header.
                request.Headers.Add("Authorization", "HMAC " & pAccessToken)
            End If

            request.Method = methodName
            request.ContentType = "application/json"

            If HasBody Then
                ' The body is written as UTF-8 before GetResponse is called, which the request
                ' needs for POST and PUT.
                Using requestStream As IO.Stream = request.GetRequestStream()
                    Dim formData() As Byte = System.Text.Encoding.UTF8.GetBytes(CustomParameters)
                    ' Write the data to the request stream.
                    requestStream.Write(formData, 0, formData.Length)
                    ' Close the Stream object.
                    requestStream.Close()
                End Using
            End If

            ' outJson is written only here, on a successful response. On failure it keeps whatever
            ' the caller passed in.
            Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                Using reader As New IO.StreamReader(response.GetResponseStream())
                    outJson = reader.ReadToEnd()
                    stopWatch.Stop()
                    bResult = True
                End Using
            End Using

        Catch we As WebException
            ' HttpWebRequest throws WebException for error statuses. When the server answered, its
            ' response body becomes outError. When no response exists, as on a connection failure,
            ' a fixed prefix plus the exception message is used.
            If we.Response IsNot Nothing Then
                Using errorStream As IO.Stream = we.Response.GetResponseStream()
                    Using errorReader As New IO.StreamReader(errorStream)
                        outError = errorReader.ReadToEnd()
                    End Using
                End Using
            Else
                outError = "The server could not be reached" & we.Message
            End If
            stopWatch.Stop()
            bResult = False

        Catch ex As Exception
            ' Any other exception reports only its message and returns False.
            outError = ex.Message
            stopWatch.Stop()
            bResult = False

        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Requests a client-credentials token and caches access_token in pAccessToken. The caller,
    ''' GetDataSiteIDVenueID, then sets pExpires.
    ''' </summary>
    Private Function CreateLicense(ClientID As String, Secret As String, IsOpenLast As Boolean) As Boolean
        Dim outStr As String = ""
        Dim outError As String = ""
        Dim lToken As AccessToken
        Dim json As String

        ' The body is built by string joining, and ClientID and Secret are inserted as they are.
        ' They must hold no quote or backslash characters for the JSON to stay valid.
        json = "{"
        json += """grant_type"": ""client_credentials"", "
        ' The scope follows IsOpenLast and matches the base address chosen for the same flag.
        json += """scope"": """ & If(IsOpenLast, "closed_last", "sales") & """, "
        json += """client_id"": """ & ClientID & """, "
        json += """client_secret"": """ & Secret & """"
        json += "}"

        ' Posts through the shared helper with ReCreateToken True. That bypasses the token check,
        ' so VenueID and table are not used.
        If GetDataSiteIDVenueID(True, ClientID, Secret, "", IsOpenLast, "", "", "POST", outStr, json, outError, 0) = False Then
            Return False
        End If

        ' An empty reply counts as failure, so pAccessToken and pExpires are left unchanged.
        If outStr = "" Then Return False

        lToken = JSONUtils.JSON_Deserialise(Of AccessToken)(outStr)

        ' Only access_token is kept. expires_in is ignored, and expiry is a fixed 23 hours set by
        ' the caller.
        pAccessToken = lToken.access_token

        Return True
    End Function

#End Region
End Class
End Namespace

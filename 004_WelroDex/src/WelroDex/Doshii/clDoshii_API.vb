' Fetches a venue's sale records from the Doshii v2 sales endpoint for a date window, pages
' through them 200 at a time, and either returns them raw or folds them into per-day totals. The
' nested classes mirror the JSON payload that JSONUtils deserialises. Each public entry point
' builds an epoch-second query URL and calls GetSalesDataAPI, which signs each request with a
' fresh token from JWT. It then repeats the call with growing offsets until a page comes back with
' fewer than 200 rows. When a debugger is attached, the per-day paths also pass the merged rows to
' SaveSalesData, which writes a comma-separated dump file.
Imports System.IO
Imports System.Net
Imports System.Text

Namespace WelroDex.Doshii
''' <summary>
''' Holds no fields; the methods work only from their arguments and the session username, so they
''' can be called in any order.
''' </summary>
Public Class clDoshii_API

    '########################################## Data Classes ###########################################
    Class SalesData
        ''' <summary>
        ''' Page envelope. Callers read only rows, and a page holding 200 or more rows is what makes
        ''' them request the next offset.
        ''' </summary>
        Public count As Integer?
        Public rows As List(Of Row)
        Public offset As String
        Public limit As String
    End Class
    ''' <summary>
    ''' One sale. It counts toward totals only when updatedAt has a value, its posCreatedAt
    ''' converted from UTC to local time falls on the target day, and status is ACKNOWLEDGED or
    ''' COMPLETED in any letter case.
    ''' </summary>
    Class Row
        Public id As String
        Public posRef As String
        Public locationId As String
        Public status As String
        Public type As String
        Public items As List(Of Item)
        Public surcounts As List(Of Surcount)
        Public unapprovedItems As List(Of UnapprovedItem)
        Public notes As String
        Public transactions As List(Of Transaction)
        Public requiredAt As Object
        Public availableEta As Object
        Public manuallyProcessed As Boolean?
        Public checkinId As Object
        Public posTerminalId As String
        Public uri As String
        ''' <summary>
        ''' Treated as UTC. Its local calendar date picks the day bucket in every aggregation below.
        ''' </summary>
        Public posCreatedAt As DateTime?
        Public version As String
        Public createdAt As DateTime?
        Public updatedAt As DateTime?
    End Class
    ''' <summary>
    ''' Line of a sale. The money fields are strings that callers convert with CDbl, which reads
    ''' them using the current culture's number format.
    ''' </summary>
    Class Item
        Public name As String
        Public type As String
        Public uuid As String
        Public posId As String
        Public taxes As List(Of Taxis)
        Public options As List(Of [Option])
        Public quantity As Integer?
        Public surcounts As List(Of Surcount)
        Public unitPrice As String
        Public lastAction As LastAction
        Public description As String
        Public totalAfterSurcounts As String
        Public totalBeforeSurcounts As String
    End Class
    ''' <summary>
    ''' Per-item tax. The totals add value as it is stored. Daily figures take only INCLUSIVE
    ''' entries, while the dump's GST columns sum every entry.
    ''' </summary>
    Class Taxis
        Public name As String
        Public type As String
        Public posId As String
        Public value As Integer?
        Public amount As Integer?
        Public taxType As String
    End Class
    ''' <summary>
    ''' Only deviceName is read: SaveSalesData labels a sale with the first non-empty device name
    ''' among its items.
    ''' </summary>
    Class LastAction
        Public audit As String
        Public logId As String
        Public action As List(Of String)
        Public deviceRef As String
        Public performedAt As DateTime?
        Public employeeName As String
        Public employeePosRef As String
        Public deviceName As String
    End Class
    ''' <summary>
    ''' Option and Variant are bracketed because both are reserved words in Visual Basic.
    ''' </summary>
    Class [Option]
        Public name As String
        Public posId As String
        Public variants As List(Of [Variant])
    End Class
    ''' <summary>
    ''' Surcharge entry. On a Row, each entry's value is summed as that sale's service charge.
    ''' </summary>
    Class Surcount
        Public name As String
        Public type As String
        Public value As String
        Public amount As String
    End Class
    Class [Variant]
        Public name As String
        Public posId As String
        Public price As String
    End Class
    ''' <summary>
    ''' Payment against a sale. Its tip feeds the tip deduction in the per-day totals, and its
    ''' amount feeds the dump's Doshii_Total_Item column.
    ''' </summary>
    Class Transaction
        Public id As String
        Public status As String
        Public amount As String
        Public method As String
        Public acceptLess As Boolean?
        Public partnerInitiated As Boolean?
        Public orderId As String
        Public reference As String
        Public invoice As Object
        Public prepaid As Boolean?
        Public surcounts As List(Of Surcount)
        Public tip As String
        Public posTerminalId As String
        Public trn As String
        Public version As String
        Public uri As String
        Public createdAt As DateTime?
        Public updatedAt As DateTime?
    End Class
    Class UnapprovedItem
        Public name As String
        Public type As String
        Public uuid As String
        Public posId As String
        Public taxes As List(Of Taxis)
        Public status As String
        Public options As List(Of Object)
        Public quantity As Integer?
        Public surcounts As List(Of Object)
        Public unitPrice As String
        Public lastAction As LastAction
        Public description As String
        Public totalAfterSurcounts As String
        Public totalBeforeSurcounts As String
    End Class
    '########################################## Data Classes ###########################################

    Public Function GetSalesData(ClientID As String, Secret As String, VenueID As String, GetGrossProfit As Boolean,
                                 StartDate As Date, DaysIndex As Integer, ByRef outSales() As Double,
                                 FilePath As String, ByRef outError As String) As Boolean
        ' Returns False as soon as any page request fails, with outError set and outSales
        ' untouched. Otherwise it fills outSales with DaysIndex + 1 daily totals starting at
        ' StartDate.
        Dim Success As Boolean = True

        Dim strResult As String = ""
        Dim DateTo As Date
        ' The query opens at midnight one day before StartDate. Rows are later kept by their local
        ' creation date, so the extra day only widens what is fetched.
        Dim DoshiiStart As Date = StartDate.Date.AddDays(-1)

        ' With DaysIndex 6, StartDate + 7 days at 00:00, minus one minute, gives day 6 at 23:59.
        ' The next line pins it to 23:59:59, the last second of the final day.
        DateTo = StartDate.Date.AddDays(DaysIndex + 1).AddMinutes(-1)
        DateTo = New Date(DateTo.Year, DateTo.Month, DateTo.Day, 23, 59, 59)

        Dim UseDefaultCredentials As Boolean = False

        ' For a fixed set of session usernames (two matched as substrings, two exactly), the
        ' alternate client credential pair signs the requests.
        If Cloud.Session.modSession.Username.Contains("Dinosaur Designs") OrElse
            Cloud.Session.modSession.Username.Contains("Somma") OrElse
            Cloud.Session.modSession.Username = "T1 |Lounge" OrElse
            Cloud.Session.modSession.Username = "Outback Jacks" Then
            UseDefaultCredentials = True
        End If

        ' Both bounds are sent as seconds since 1970-01-01 with no time-zone adjustment. Both
        ' dates sit on whole seconds, so TotalSeconds prints as a whole number.
        Dim ApiQueryUrl As String = String.Format("{0}{1}&end_updated={2}", "https://api.doshii.com/v2/venues/sales?start_updated=",
                                DoshiiStart.Date.Subtract(New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString(),
                                (DateTo - New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString())

        ' First page, sent without an offset.
        If GetSalesDataAPI(ClientID, Secret, VenueID, UseDefaultCredentials, True, ApiQueryUrl, "GET", strResult, "", outError) = False Then Return False

        Dim APIData As New SalesData
        APIData.rows = New List(Of Row)

        ' Each page is deserialised separately and its rows are appended to APIData, which
        ' accumulates the whole result set.
        Dim SaleData As SalesData = JSONUtils.JSON_Deserialise(Of SalesData)(strResult)
        APIData.rows.AddRange(SaleData.rows)
        ' Paging stops at the first short page. For example, 450 matching rows come back as pages
        ' of 200, 200 and 50. With exactly 400 rows, a third request returns 0 rows and ends the
        ' loop.
        Dim ContinueGetData As Boolean = SaleData.rows.Count >= 200
        Dim GetSaleDataOffset As Integer = 200
        While ContinueGetData
            SaleData = New SalesData
            ' The URL is rebuilt unchanged. Paging comes only from the offset argument, which
            ' GetSalesDataAPI appends as an offset parameter.
            ApiQueryUrl = String.Format("{0}{1}&end_updated={2}", "https://api.doshii.com/v2/venues/sales?start_updated=",
                                DoshiiStart.Date.Subtract(New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString(),
                                (DateTo - New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString())

            If GetSalesDataAPI(ClientID, Secret, VenueID, UseDefaultCredentials, True, ApiQueryUrl, "GET", strResult, "", outError, GetSaleDataOffset) = False Then Return False

            ' The offset advances only after a successful call, so requests go out with offsets
            ' 200, 400, 600 and so on.
            GetSaleDataOffset += 200
            SaleData = JSONUtils.JSON_Deserialise(Of SalesData)(strResult)
            APIData.rows.AddRange(SaleData.rows)
            ContinueGetData = SaleData.rows.Count >= 200
        End While

        ' ReDim creates DaysIndex + 1 slots (0 to DaysIndex), replacing whatever array the caller
        ' passed in.
        ReDim outSales(DaysIndex)

        Dim DateFrom As Date

        ' Each day index scans every merged row, so the work grows with days times rows. A row can
        ' match only one day, because its local date is fixed.
        For idx As Integer = 0 To DaysIndex
            outSales(idx) = 0.0
            For RowCount As Integer = 0 To APIData.rows.Count - 1
                If APIData.rows(RowCount).updatedAt.HasValue Then
                    ' The creation time is converted from UTC to the machine's local zone before
                    ' taking the date. For example, a sale created at 20:00 UTC lands on the
                    ' following local day in a zone ten hours ahead.
                    Dim rowDate As Date = TimeZoneInfo.ConvertTime(APIData.rows(RowCount).posCreatedAt.Value, TimeZoneInfo.Utc, TimeZoneInfo.Local).Date
                    DateFrom = StartDate.AddDays(idx)
                    If rowDate = DateFrom.Date Then
                        ' ToUpper makes the status test case-insensitive. Rows with any other
                        ' status contribute nothing.
                        If APIData.rows(RowCount).status.ToUpper = "ACKNOWLEDGED" OrElse APIData.rows(RowCount).status.ToUpper = "COMPLETED" Then
                            Dim TotalBeforeSurcounts As Double = 0.0
                            Dim tax As Double = 0.0
                            Dim tips As Single = 0.0

                            For ItemCount As Integer = 0 To APIData.rows(RowCount).items.Count - 1
                                ' The accumulator collects each item's totalAfterSurcounts,
                                ' whatever its own name says.
                                TotalBeforeSurcounts += CDbl(APIData.rows(RowCount).items(ItemCount).totalAfterSurcounts)

                                For TaxCount As Integer = 0 To APIData.rows(RowCount).items(ItemCount).taxes.Count - 1
                                    ' Only INCLUSIVE taxes are added here. The value field is
                                    ' already numeric, so it is summed without CDbl.
                                    If APIData.rows(RowCount).items(ItemCount).taxes(TaxCount).taxType.ToUpper = "INCLUSIVE" Then
                                        Dim tmpTax As Double = tax
                                        tax = tmpTax + APIData.rows(RowCount).items(ItemCount).taxes(TaxCount).value
                                    End If
                                Next
                            Next
                            ' Tips come from the sale's transactions, not from its items.
                            For TranCount As Integer = 0 To APIData.rows(RowCount).transactions.Count - 1
                                tips += CDbl(APIData.rows(RowCount).transactions(TranCount).tip)
                            Next
                            Dim serviceCharge As Double = 0.0
                            For ServCount As Integer = 0 To APIData.rows(RowCount).surcounts.Count - 1
                                serviceCharge += CDbl(APIData.rows(RowCount).surcounts(ServCount).value)
                            Next
                            ' Example: items after surcounts total 1500, row surcounts 200,
                            ' inclusive tax 136 and tips 100. The plain figure is (1500 + 200 +
                            ' 136) / 100 = 18.36, and with GetGrossProfit it is (1836 - 100) / 100
                            ' = 17.36.
                            If GetGrossProfit Then
                                outSales(idx) += (TotalBeforeSurcounts + serviceCharge + tax - tips) / 100.0
                            Else
                                outSales(idx) += (TotalBeforeSurcounts + serviceCharge + tax) / 100.0
                            End If

                        End If
                    End If
                End If

            Next
        Next

        ' The dump is written only under a debugger, using the session username as the site part
        ' of the file name. SaveSalesData has no error handling, so a write failure propagates out
        ' of this method.
        If Debugger.IsAttached Then
            SaveSalesData(Cloud.Session.modSession.Username, StartDate, DaysIndex, APIData, FilePath)
        End If

        ' Success is never changed from True; every failure path has already returned False.
        Return Success
    End Function

    Public Function GetSalesData(ClientID As String, Secret As String, VenueID As String, GetGrossProfit As Boolean,
                                 StartDate As Date, DaysIndex As Integer, ByRef outSalesData As SalesData,
                                 ByRef outError As String) As Boolean
        ' Uses the same fetch and paging as the per-day overload, but hands back every merged row
        ' unfiltered. That includes rows from the widened window and rows of any status, so
        ' aggregation is left to the caller.
        Dim Success As Boolean = True

        Dim strResult As String = ""
        Dim DateTo As Date
        Dim DoshiiStart As Date = StartDate.Date.AddDays(-1)

        ' Here the end bound is midnight at the start of the day after the final day. With
        ' DaysIndex 6 that is StartDate + 7 days at 00:00:00, one second later than the 23:59:59
        ' bound of the other overload.
        DateTo = StartDate.Date.AddDays(DaysIndex + 1)
        DateTo = New Date(DateTo.Year, DateTo.Month, DateTo.Day, 0, 0, 0)

        Dim UseDefaultCredentials As Boolean = False

        If Cloud.Session.modSession.Username.Contains("Dinosaur Designs") OrElse
            Cloud.Session.modSession.Username.Contains("Somma") OrElse
            Cloud.Session.modSession.Username = "T1 |Lounge" OrElse
            Cloud.Session.modSession.Username = "Outback Jacks" Then
            UseDefaultCredentials = True
        End If

        ' Builds the same URL as the other overloads, using concatenation instead of
        ' String.Format.
        Dim ApiQueryUrl As String = "https://api.doshii.com/v2/venues/sales?start_updated=" &
                                (DoshiiStart.Date.Subtract(New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString()) &
                                "&end_updated=" & ((DateTo - New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString())

        If GetSalesDataAPI(ClientID, Secret, VenueID, UseDefaultCredentials, True, ApiQueryUrl, "GET", strResult, "", outError) = False Then Return False

        Dim APIData As New SalesData
        APIData.rows = New List(Of Row)

        Dim SaleData As SalesData = JSONUtils.JSON_Deserialise(Of SalesData)(strResult)
        APIData.rows.AddRange(SaleData.rows)
        Dim ContinueGetData As Boolean = SaleData.rows.Count >= 200
        Dim GetSaleDataOffset As Integer = 200
        While ContinueGetData
            SaleData = New SalesData
            ApiQueryUrl = "https://api.doshii.com/v2/venues/sales?start_updated=" &
                                (DoshiiStart.Date.Subtract(New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString()) &
                                "&end_updated=" & ((DateTo - New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString())

            If GetSalesDataAPI(ClientID, Secret, VenueID, UseDefaultCredentials, True, ApiQueryUrl, "GET", strResult, "", outError, GetSaleDataOffset) = False Then Return False

            GetSaleDataOffset += 200
            SaleData = JSONUtils.JSON_Deserialise(Of SalesData)(strResult)
            APIData.rows.AddRange(SaleData.rows)
            ContinueGetData = SaleData.rows.Count >= 200
        End While

        ' outSalesData is assigned only on success. After a failed page, the caller's reference is
        ' left as it was.
        outSalesData = APIData

        Return Success
    End Function

    Public Function GetSalesDataWeb(
            SiteName As String,
            ClientID As String,
            Secret As String,
            VenueID As String,
            GetGrossProfit As Boolean,
            StartDate As Date,
            DaysIndex As Integer,
            FilePath As String,
            ByRef outError As String
    ) As SortedList(Of String, Double())
        ' Takes the site name as an argument instead of reading the session username. Results come
        ' back through a SortedList holding a single entry, keyed by an empty string, whose value
        ' is the daily totals array.
        Dim result As New SortedList(Of String, Double())

        Dim strResult As String = ""
        Dim DateTo As Date
        Dim DoshiiStart As Date

        DateTo = StartDate.Date.AddDays(DaysIndex + 1)
        DateTo = New Date(DateTo.Year, DateTo.Month, DateTo.Day, 0, 0, 0)
        DoshiiStart = StartDate.Date.AddDays(-1)

        Dim UseDefaultCredentials As Boolean = False

        If SiteName.Contains("Dinosaur Designs") OrElse
            SiteName.Contains("Somma") OrElse
            SiteName = "T1 |Lounge" OrElse
            SiteName = "Outback Jacks" Then
            UseDefaultCredentials = True
        End If

        Dim ApiQueryUrl As String = "https://api.doshii.com/v2/venues/sales?start_updated=" &
                                (DoshiiStart.Date.Subtract(New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString()) &
                                "&end_updated=" & ((DateTo - New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString())

        ' If the first page fails, the returned list is empty and outError carries the reason.
        If GetSalesDataAPI(ClientID, Secret, VenueID, UseDefaultCredentials, True, ApiQueryUrl, "GET",
                           strResult, "", outError, 0) = False Then Return result
        Dim APIData As New SalesData
        APIData.rows = New List(Of Row)

        ' The array is sized DaysIndex + 1 and stored in the list before it is filled. Arrays are
        ' reference types, so the loop below writes directly into the list's entry. If a later
        ' page fails, the list therefore comes back holding an all-zero array.
        Dim outSales(DaysIndex) As Double
        result.Add("", outSales)

        ' Same accumulate-then-page pattern as GetSalesData. Here the explicit offset of 0 on the
        ' first call appends nothing to the URL.
        Dim LastData As SalesData = JSONUtils.JSON_Deserialise(Of SalesData)(strResult)
        APIData.rows.AddRange(LastData.rows)

        Dim ContinueGetData As Boolean = LastData.rows.Count >= 200
        Dim Offset As Integer = 200
        While ContinueGetData
            LastData = New SalesData
            ApiQueryUrl = "https://api.doshii.com/v2/venues/sales?start_updated=" &
                                (DoshiiStart.Date.Subtract(New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString()) &
                                "&end_updated=" & ((DateTo - New Date(1970, 1, 1, 0, 0, 0)).TotalSeconds.ToString())
            If GetSalesDataAPI(ClientID, Secret, VenueID, UseDefaultCredentials, True, ApiQueryUrl, "GET",
                           strResult, "", outError, Offset) = False Then Return result
            Offset += 200
            LastData = JSONUtils.JSON_Deserialise(Of SalesData)(strResult)
            APIData.rows.AddRange(LastData.rows)

            ContinueGetData = LastData.rows.Count >= 200
        End While

        ' Same per-day filter and arithmetic as the first GetSalesData overload, writing into the
        ' array already held by result.
        For idx As Integer = 0 To DaysIndex
            outSales(idx) = 0.0
            For RowCount As Integer = 0 To APIData.rows.Count - 1
                If APIData.rows(RowCount).updatedAt.HasValue Then
                    Dim rowDate As Date = TimeZoneInfo.ConvertTime(APIData.rows(RowCount).posCreatedAt.Value, TimeZoneInfo.Utc, TimeZoneInfo.Local).Date
                    If rowDate = StartDate.AddDays(idx).Date Then
                        If APIData.rows(RowCount).status.ToUpper = "ACKNOWLEDGED" OrElse APIData.rows(RowCount).status.ToUpper = "COMPLETED" Then
                            Dim TotalBeforeSurcounts As Double = 0.0
                            Dim tax As Double = 0.0
                            Dim tips As Single = 0.0

                            For ItemCount As Integer = 0 To APIData.rows(RowCount).items.Count - 1
                                TotalBeforeSurcounts += CDbl(APIData.rows(RowCount).items(ItemCount).totalAfterSurcounts)

                                For TaxCount As Integer = 0 To APIData.rows(RowCount).items(ItemCount).taxes.Count - 1
                                    If APIData.rows(RowCount).items(ItemCount).taxes(TaxCount).taxType.ToUpper = "INCLUSIVE" Then
                                        Dim tmpTax As Double = tax
                                        tax = tmpTax + APIData.rows(RowCount).items(ItemCount).taxes(TaxCount).value
                                    End If
                                Next
                            Next
                            For TranCount As Integer = 0 To APIData.rows(RowCount).transactions.Count - 1
                                tips += CDbl(APIData.rows(RowCount).transactions(TranCount).tip)
                            Next
                            Dim serviceCharge As Double = 0.0
                            For ServCount As Integer = 0 To APIData.rows(RowCount).surcounts.Count - 1
                                serviceCharge += CDbl(APIData.rows(RowCount).surcounts(ServCount).value)
                            Next
                            If GetGrossProfit Then
                                outSales(idx) += (TotalBeforeSurcounts + serviceCharge + tax - tips) / 100.0
                            Else
                                outSales(idx) += (TotalBeforeSurcounts + serviceCharge + tax) / 100.0
                            End If
                        End If
                    End If
                End If

            Next
        Next

        ' The dump uses SiteName in its file name, so this path does not depend on session state.
        If Debugger.IsAttached Then
            SaveSalesData(SiteName, StartDate, DaysIndex, APIData, FilePath)
        End If

        Return result

    End Function

    ''' <summary>
    ''' Writes one line per qualifying sale, using the same day and status filter as the totals but
    ''' with raw amounts that are not divided by 100. The file is
    ''' FilePath_Site_Doshii_TempList_start_to_end.txt, and any existing file is overwritten.
    ''' </summary>
    Private Sub SaveSalesData(Site As String, StartDate As Date, DaysIndex As Integer, Data As SalesData, FilePath As String)
        Dim table As New DataTable

        table.Columns.Add("Doshii_DateTime", GetType(String))
        table.Columns.Add("Doshii_UpdatedDateTime", GetType(String))
        ' Columns added without a type default to String, so the numeric sums below are stored as
        ' text and the later sort is textual.
        table.Columns.Add("Doshii_uuid")
        table.Columns.Add("Doshii_Posref")
        table.Columns.Add("Doshii_item_Posref")
        table.Columns.Add("Doshii_Type")
        table.Columns.Add("Doshii_Status")
        table.Columns.Add("Doshii_DeviceName")
        table.Columns.Add("Doshii_Net_Sales")
        table.Columns.Add("Doshii_Total_Item")
        table.Columns.Add("Doshii_Gross_Sales")
        table.Columns.Add("Doshii_Total_surcharge")
        table.Columns.Add("Doshii_Total_tips")
        table.Columns.Add("Doshii_Transaction_ID")
        table.Columns.Add("Doshii_Total_GST")
        table.Columns.Add("Doshii_Column16")
        table.Columns.Add("Doshii_Column17")
        table.Columns.Add("Doshii_Column18")
        table.Columns.Add("Doshii_Total_Tender")
        table.Columns.Add("Doshii_Column20")
        Dim LineItem As DataRow

        Dim DateFrom As Date
        For idx As Integer = 0 To DaysIndex

            For RowCount As Integer = 0 To Data.rows.Count - 1
                If Data.rows(RowCount).updatedAt.HasValue Then
                    DateFrom = TimeZoneInfo.ConvertTime(Data.rows(RowCount).posCreatedAt.Value, TimeZoneInfo.Utc, TimeZoneInfo.Local)

                    If DateFrom.Date = StartDate.AddDays(idx).Date Then
                        If Data.rows(RowCount).status.ToUpper = "ACKNOWLEDGED" OrElse
                                Data.rows(RowCount).status.ToUpper = "COMPLETED" Then
                            LineItem = table.NewRow
                            Dim CreatedAt As Date = TimeZoneInfo.ConvertTime(Data.rows(RowCount).posCreatedAt.Value, TimeZoneInfo.Utc, TimeZoneInfo.Local)
                            Dim UpdatedAt As Date = TimeZoneInfo.ConvertTime(Data.rows(RowCount).updatedAt.Value, TimeZoneInfo.Utc, TimeZoneInfo.Local)
                            ' dd-MMM-yyyy uses the current culture's month abbreviations.
                            LineItem.Item("Doshii_DateTime") = CreatedAt.ToString("dd-MMM-yyyy")
                            LineItem.Item("Doshii_UpdatedDateTime") = UpdatedAt.ToString("dd-MMM-yyyy")
                            LineItem.Item("Doshii_uuid") = Data.rows(RowCount).id
                            LineItem.Item("Doshii_Posref") = Data.rows(RowCount).posRef
                            LineItem.Item("Doshii_item_Posref") = Data.rows(RowCount).posRef
                            LineItem.Item("Doshii_Type") = Data.rows(RowCount).type
                            LineItem.Item("Doshii_Status") = Data.rows(RowCount).status

                            Dim DeviceName As String = ""
                            Dim TotalAfterSurcounts As Double = 0.0
                            Dim TotalBeforeSurcounts As Double = 0.0
                            Dim TotalTransaction As Double = 0.0
                            Dim tax As Double = 0.0
                            Dim taxtotal As Double = 0.0
                            Dim tips As Double = 0.0
                            Dim serviceCharge As Double = 0.0
                            Dim TotalTips As Double = 0.0

                            ' Sums both item totals per sale. Gross_Sales takes the
                            ' before-surcount sum, while Net_Sales and Total_Tender build on the
                            ' after-surcount sum.
                            For ItemCount As Integer = 0 To Data.rows(RowCount).items.Count - 1
                                TotalBeforeSurcounts += CDbl(Data.rows(RowCount).items(ItemCount).totalBeforeSurcounts)
                                TotalAfterSurcounts += CDbl(Data.rows(RowCount).items(ItemCount).totalAfterSurcounts)

                                ' Inclusive taxes go to tax, which is used in Net_Sales. Every
                                ' tax, whatever its type, goes to taxtotal, which feeds the three
                                ' GST-style columns.
                                For TaxCount As Integer = 0 To Data.rows(RowCount).items(ItemCount).taxes.Count - 1
                                    If Data.rows(RowCount).items(ItemCount).taxes(TaxCount).taxType.ToUpper = "INCLUSIVE" Then
                                        tax += Data.rows(RowCount).items(ItemCount).taxes(TaxCount).value
                                    End If
                                    taxtotal += Data.rows(RowCount).items(ItemCount).taxes(TaxCount).value
                                Next
                                tips += CDbl(Data.rows(RowCount).items(ItemCount).unitPrice)

                                ' Keeps the first non-empty device name found across the sale's
                                ' items.
                                If DeviceName = "" AndAlso Data.rows(RowCount).items(ItemCount).lastAction.deviceName <> "" Then
                                    DeviceName = Data.rows(RowCount).items(ItemCount).lastAction.deviceName
                                End If
                            Next
                            For ServCount As Integer = 0 To Data.rows(RowCount).surcounts.Count - 1
                                serviceCharge += CDbl(Data.rows(RowCount).surcounts(ServCount).value)
                            Next

                            For TranCount As Integer = 0 To Data.rows(RowCount).transactions.Count - 1
                                TotalTransaction += CDbl(Data.rows(RowCount).transactions(TranCount).amount)
                                TotalTips += CDbl(Data.rows(RowCount).transactions(TranCount).tip)
                            Next

                            LineItem.Item("Doshii_DeviceName") = DeviceName
                            ' Using the earlier example (1500 after surcounts, surcharge 200,
                            ' inclusive tax 136), Net_Sales is 1836. That matches the sale's
                            ' daily-total contribution before the division by 100.
                            LineItem.Item("Doshii_Net_Sales") = TotalAfterSurcounts + serviceCharge + tax
                            LineItem.Item("Doshii_Total_Item") = TotalTransaction
                            LineItem.Item("Doshii_Gross_Sales") = TotalBeforeSurcounts
                            LineItem.Item("Doshii_Total_surcharge") = serviceCharge
                            LineItem.Item("Doshii_Total_tips") = TotalTips
                            LineItem.Item("Doshii_Transaction_ID") = 0
                            LineItem.Item("Doshii_Total_GST") = taxtotal
                            LineItem.Item("Doshii_Column16") = taxtotal
                            LineItem.Item("Doshii_Column17") = 0
                            LineItem.Item("Doshii_Column18") = taxtotal
                            ' Total_Tender subtracts every tax, not just inclusive ones. In the
                            ' same example with taxtotal 136, it is 1500 + 200 - 136 = 1564.
                            LineItem.Item("Doshii_Total_Tender") = TotalAfterSurcounts + serviceCharge - taxtotal
                            LineItem.Item("Doshii_Column20") = ""
                            table.Rows.Add(LineItem)
                        End If
                    End If
                End If
            Next

        Next
        ' The sort is textual because the column is a String, so "10" sorts before "9". ToTable
        ' copies the rows out in the view's order.
        table.DefaultView.Sort = "Doshii_Posref"
        table = table.DefaultView.ToTable

        Dim sql As String = ""
        ' The header line joins the column captions, which equal the column names because no
        ' caption is set.
        For i As Integer = 0 To table.Columns.Count - 1
            If sql <> "" Then sql += ", "
            sql += table.Columns.Item(i).Caption
        Next

        ' Each sale goes on its own CRLF-separated line, with cell values joined by ", " exactly
        ' as they stand: no quoting or escaping.
        For RowIndex As Integer = 0 To table.Rows.Count - 1
            If sql <> "" Then sql += vbCrLf

            Dim sqlvalues As String = ""
            For i As Integer = 0 To table.Columns.Count - 1
                If sqlvalues <> "" Then sqlvalues += ", "
                sqlvalues &= table.Rows(RowIndex).Item(i)
            Next
            sql += sqlvalues
        Next

        ' Encoding.ASCII writes any non-ASCII character, such as one in a site name or device
        ' name, as '?'. Passing False overwrites rather than appends.
        My.Computer.FileSystem.WriteAllText(FilePath & "_" & Site & "_Doshii_TempList_" & StartDate.ToString("yyyyMMdd") & "_to_" & StartDate.AddDays(DaysIndex).ToString("yyyyMMdd") & ".txt", sql, False, System.Text.Encoding.ASCII)
    End Sub

    ''' <summary>
    ''' Sends one HTTP request and returns the response body through strResult. FilePath is used as
    ''' the request body text and is sent only for POST or an empty method; for GET it is ignored.
    ''' </summary>
    Private Function GetSalesDataAPI(ClientID As String, Secret As String, VenueID As String, UseDefaultCredentials As Boolean, UsePrefix As Boolean,
                                     APIQuery As String, RequestMethod As String, ByRef strResult As String,
                                     FilePath As String, ByRef outError As String, Optional GetSalesOffset As Integer = 0) As Boolean

        Dim Success As Boolean = True

        Dim catch_time As Stopwatch = New Stopwatch()
        catch_time.Start()

        Dim SendBody As Boolean = False
        If RequestMethod = "POST" OrElse RequestMethod = "" Then
            SendBody = True
        End If

        ' Example: a GET with offset 400 whose query already contains "?" gets "&offset=400"
        ' appended. An offset of 0 or less, or a request that sends a body, appends nothing.
        Dim OffsetQuery As String = If(SendBody OrElse GetSalesOffset <= 0, "", If(APIQuery.Contains("?"), "&", "?") & "offset=" & GetSalesOffset.ToString())
        Dim RequestUrl As String = "" & If(UsePrefix, "", "") & If(UseDefaultCredentials, "", "") & "" & APIQuery & OffsetQuery

        Try
            Dim request As HttpWebRequest = DirectCast(WebRequest.Create(RequestUrl), HttpWebRequest)

            Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
            proxy.Credentials = CredentialCache.DefaultCredentials
            ' SecurityProtocol is a process-wide setting, so assigning it affects every later
            ' connection. This request has not connected yet, so it is covered too.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            request.Proxy = proxy
            ' Windows default credentials are always attached here. The UseDefaultCredentials
            ' argument instead chooses which API credential pair signs the token below.
            request.UseDefaultCredentials = True

            '#################################################################################
            'Now send requests to Doshii.
            request.KeepAlive = False
            request.Accept = "application/json; charset=utf-8"
            ' Gzip-compressed response bodies are decompressed automatically before being read.
            request.AutomaticDecompression = DecompressionMethods.GZip
            request.Headers.Add("", VenueID)

            Dim ApiClientID As String = "DOSHII_CLIENT_ID"
            Dim ApiSecret As String = "DOSHII_CLIENT_SECRET"
            ' The alternate pair is selected for the sites flagged by the callers; every other
            ' site uses the standard pair.
            If UseDefaultCredentials Then
                ApiClientID = "DOSHII_ALT_CLIENT_ID"
                ApiSecret = "DOSHII_ALT_CLIENT_SECRET"
            End If

            ' A new token is created for each request, so its issued-at time is always current.
            request.Headers.Add("authorization", "Bearer " & JWT(ApiClientID, ApiSecret))
            request.Method = RequestMethod
            request.ContentType = "application/json; charset=utf-8"

            If SendBody Then
                Using requestStream As Stream = request.GetRequestStream()
                    Dim b As Byte() = Encoding.UTF8.GetBytes(FilePath)
                    requestStream.Write(b, 0, b.Length)
                    requestStream.Close()
                End Using
            End If

            ' HttpWebRequest throws a WebException for error status codes, so only successful
            ' responses reach this block.
            Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)

                Using sr As New StreamReader(response.GetResponseStream())
                    strResult = sr.ReadToEnd
                    catch_time.Stop()
                    Success = True
                End Using
            End Using
        Catch ex As WebException
            ' When the server sent an error response, its body text becomes outError unchanged.
            ' Otherwise the exception message is used, with a prefix added.
            If ex.Response IsNot Nothing Then
                Using ErrorResp As Stream = ex.Response.GetResponseStream
                    Using sr As New StreamReader(ErrorResp)
                        Dim result = sr.ReadToEnd
                        outError = result
                    End Using
                End Using
            Else
                outError = "Doshii API Error : " + ex.Message
            End If
            catch_time.Stop()
            Success = False
        Catch ex As Exception
            ' Other failures, such as a malformed URL rejected by WebRequest.Create, report only
            ' the exception message.
            outError = ex.Message
            catch_time.Stop()
            Success = False
        End Try
        '#################################################################################

        Return Success
    End Function

    ''' <summary>
    ''' Builds a token payload with the client id as iss and the current Unix time as iat, then has
    ''' JWTEncode sign it with the UTF-8 bytes of the secret. Math.Round uses banker's rounding, so
    ''' 90.4 seconds becomes 90 and 90.5 becomes 90, since halves go to the even neighbour.
    ''' </summary>
    Private Function JWT(ApiKey As String, secret As String) As String
        Dim epoch As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        Dim ts As TimeSpan = DateTime.UtcNow - epoch
        Dim me_stamp As Double = Math.Round(ts.TotalSeconds)

        Dim MyPayload As New Dictionary(Of String, Object) From {
            {"iss", ApiKey},
            {"iat", me_stamp}
            }
        Dim key As String = secret

        Return New JWTEncode().Encode(MyPayload, System.Text.Encoding.UTF8.GetBytes(key))

    End Function


End Class
End Namespace

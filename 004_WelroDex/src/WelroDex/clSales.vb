' Loads daily sales totals from several point-of-sale back ends and returns them with one value
' per day, from currentDate through daysIndex days later. LoadSales picks a loader by the
' enmSalesType value. The SQL loaders query the configured server, the Ralderex loader calls a
' legacy data service once per day and once per sale, and the other loaders hand an array to API
' client classes to fill. SiteSettings.UseSales switches which figure the SQL and Ralderex loaders
' take. Only the Bluize back end can split sales by department; it returns a list keyed by sales
' department name, resolved through the POS unit mapping.
Imports WelroDex.Ralderex
Imports WelroDex.PosUnit
Imports WelroDex.Utilities


Imports WelroDex.Cloud.Session.modSession

Namespace WelroDex

''' <summary>
''' Holds no instance state. Each loader builds its own connection or client on every call and reads
''' its configuration from GlobalSettings, SiteSettings and LocOpts, so calls need no set-up and can
''' come in any order.
''' </summary>
Public Class clSales

    ' Columns of the POS sales report table and the messages of the sales import.
    Private Const LANGUAGE_DEPARTMENT_SALES_CODE As String = "Department Code"
    Private Const LANGUAGE_DEPARTMENT_SALES_BUSINESS_DATE As String = "Business Date"
    Private Const LANGUAGE_DEPARTMENT_NAME2 As String = "Department Name"
    Private Const LANGUAGE_DEPARTMENT_SALES_COGS As String = "COGS"
    Private Const LANGUAGE_DEPARTMENT_SALES_NET_SALES As String = "Net Sales"
    Private Const LANGUAGE_SALES_TIME_8am As String = "8:00 AM"
    Private Const LANGUAGE_THIS_POS_SYSTEM_DOES_NOT_SUPPORT_SALES_DEPARTS As String = "This POS system does not support sales by department."
    Private Const LANGUAGE_UNABLE_TO_LOAD_SALES_DATE As String = "Unable to load the sales data: "
    Private Const LANGUAGE_UNABLE_TO_OPEN_BLUIZE_DB As String = "Unable to open the POS database: "
    Private Const LANGUAGE_UNABLE_OBTAIN_COMPLETE_SALES_DATA As String = "Unable to obtain complete sales data."

    ''' <summary>
    ''' Figures for one sale record read by LoadRalderexSales. The daily total uses only NetSales,
    ''' SalesDiscount, CostOfGoods and Rounding; SaleDate, GrossSales and GST are filled but not
    ''' summed.
    ''' </summary>
    Public Class clsRalderexData
        Public SaleDate As Date
        Public GrossSales As Double
        Public GST As Double
        Public SalesDiscount As Double
        Public NetSales As Double
        Public CostOfGoods As Double
        Public Rounding As Double
    End Class


    ''' <summary>
    ''' Only BLUIZE gives True; every other enmSalesType gives False. LoadSalesForDepartment uses
    ''' the same split.
    ''' </summary>
    Public ReadOnly Property SupportsSalesByDeptartment(ForWhatInterface As WelroDex.modEnums.enmSalesType) As Boolean
        Get
            Dim BridaToPOS_POS As WelroDex.modEnums.enmSalesType

            BridaToPOS_POS = ForWhatInterface


            Select Case BridaToPOS_POS
                Case modEnums.enmSalesType.BLUIZE
                    Return True
                Case Else
                    Return False
            End Select

        End Get
    End Property



    ''' <summary>Whether the POS type's sales come split by department (SupportsSalesByDeptartment).</summary>
    Default Public ReadOnly Property HasSalesByDepartment(ForWhatInterface As WelroDex.modEnums.enmSalesType) As Boolean
        Get
            Return SupportsSalesByDeptartment(ForWhatInterface)
        End Get
    End Property

    ''' <summary>
    ''' Same result as SupportsSalesByDeptartment: True only for BLUIZE.
    ''' </summary>
    Public Function HasSalesOfType(ForWhatInterface As WelroDex.modEnums.enmSalesType) As Boolean
        Return SupportsSalesByDeptartment(ForWhatInterface)
    End Function

    ''' <summary>The day's sales figures from the POS type (LoadSales).</summary>
    Public Function LoadSalesForDay(ForWhatInterface As WelroDex.modEnums.enmSalesType, currentDate As Date, daysIndex As Integer) As Double()
        Return LoadSales(ForWhatInterface, currentDate, daysIndex)
    End Function

    ''' <summary>
    ''' Dispatches on the interface type and returns one Double per day, where index 0 is
    ''' currentDate and index daysIndex is the last day, so daysIndex 6 yields seven values. An
    ''' interface with no matching case returns Nothing.
    ''' </summary>
    Public Function LoadSales(ForWhatInterface As WelroDex.modEnums.enmSalesType, currentDate As Date, daysIndex As Integer) As Double()
        Dim OurSales As Double() = Nothing, BridaToPOS_POS As WelroDex.modEnums.enmSalesType
        Dim getAllSales As clUnSortedList(Of String, Double())

        BridaToPOS_POS = ForWhatInterface

        Select Case BridaToPOS_POS
            Case modEnums.enmSalesType.BRIDATO_API
                Return LoadSalesFromBridaToAPI(currentDate, daysIndex)
            Case modEnums.enmSalesType.BLUIZE
                Call GetWeekStartOffset(currentDate)
                ' An empty department list means no filter, so every row is summed. When
                ' department splitting is off, all rows collect under the empty name, which is the
                ' entry read back here.
                getAllSales = LoadBluizeSales(New List(Of String), currentDate, daysIndex)
                If getAllSales IsNot Nothing Then
                    Return getAllSales("")
                End If
                ' Nothing here means no Bluize connection could be built.
                Return Nothing
            ' Case expressions are evaluated with bitwise Or, so these arms match only an
            ' interface value equal to one of the combined flags. Such a value returns Nothing
            ' before the single-type arms below are tried.
            Case modEnums.enmSalesType.Z_SOFTWARE Or modEnums.enmSalesType.MYOB, _
                modEnums.enmSalesType.BRIDATO_API Or modEnums.enmSalesType.MYOB
                Return Nothing
            Case modEnums.enmSalesType.RALDEREX
                Return LoadRalderexSales(currentDate, daysIndex)
            Case modEnums.enmSalesType.Z_SOFTWARE
                Return LoadZSales(currentDate, daysIndex)
            Case modEnums.enmSalesType.MYOB
                Return LoadMYOBSales(currentDate, daysIndex)
            Case modEnums.enmSalesType.DOSHII
                Return LoadDoshiiSales(currentDate, daysIndex)
            Case modEnums.enmSalesType.LOTS
                Return LoadLOTSSales(currentDate, daysIndex)
            Case modEnums.enmSalesType.HANDL
                Return LoadHandLSales(currentDate, daysIndex)
        End Select
        Return OurSales
    End Function


    ''' <summary>
    ''' Only BLUIZE can split by department. For any other type the user sees a message box and
    ''' Nothing comes back, so callers must check the result. The returned list maps each sales
    ''' department name to an array of daysIndex + 1 daily values.
    ''' </summary>
    Public Function LoadSalesForDepartment(ForWhatInterface As WelroDex.modEnums.enmSalesType, currentDate As Date, daysIndex As Integer, ForDepartments As List(Of String)) As clUnSortedList(Of String, Double())

        Dim BridaToPOS_POS As WelroDex.modEnums.enmSalesType

        BridaToPOS_POS = ForWhatInterface

        Select Case BridaToPOS_POS
            Case modEnums.enmSalesType.BLUIZE
                Return LoadBluizeSales(ForDepartments, currentDate, daysIndex)
            Case Else
                MsgBox(LANGUAGE_THIS_POS_SYSTEM_DOES_NOT_SUPPORT_SALES_DEPARTS, vbOKOnly)
                Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' Hands a zeroed array of daysIndex + 1 entries to the Kounta client to fill. No error message
    ''' is captured here, unlike the Doshii and HandL loaders, so a day the client does not set
    ''' stays 0.
    ''' </summary>
    Public Function LoadKountaSales(ByVal CurrentDate As Date, daysIndex As Integer) As Double()
        Dim rtVals() As Double
        ReDim rtVals(daysIndex)

        Dim k As New _coclsKounta
        ' An empty interface store code falls back to the Ralderex store code.
        Dim storeID As String = If(GlobalSettings.POSInterfaceSettings.StoreCode = "", LocOpts.RalderexStoreCode, GlobalSettings.POSInterfaceSettings.StoreCode)

        k.GetSalesData(Nothing, storeID, CurrentDate, daysIndex, rtVals, "")

        Return rtVals


    End Function


    ''' <summary>
    ''' Passes the interface credentials, the store ID and the inverse of SiteSettings.UseSales to
    ''' the Doshii client, together with the user's desktop folder path. The client fills rtVals and
    ''' reports failure through ErrorMessage.
    ''' </summary>
    Public Function LoadDoshiiSales(ByVal CurrentDate As Date, daysIndex As Integer) As Double()
        Dim rtVals() As Double

        ReDim rtVals(daysIndex)

        Dim ErrorMessage As String = ""
        Dim d As New Doshii.clDoshii_API


        d.GetSalesData(GlobalSettings.POSInterfaceSettings.Credentials.Username, GlobalSettings.POSInterfaceSettings.Credentials.Password, GlobalSettings.POSInterfaceSettings.StoreID, Not SiteSettings.UseSales, CurrentDate, daysIndex, rtVals, My.Computer.FileSystem.SpecialDirectories.Desktop, ErrorMessage)
        ' Any error text from the client becomes an exception, so a reported failure reaches the
        ' caller instead of an array of zeros.
        If ErrorMessage <> "" Then Throw New Exception(ErrorMessage)


        Return rtVals

    End Function

    ''' <summary>
    ''' Follows the same pattern as LoadDoshiiSales, but the HandL client also receives the
    ''' signed-in session user name alongside the POS interface credentials.
    ''' </summary>
    Public Function LoadHandLSales(ByVal CurrentDate As Date, daysIndex As Integer) As Double()
        Dim rtVals() As Double
        ReDim rtVals(daysIndex)
        Dim ErrorMessage As String = ""
        Dim h As New HandL.clHandL
        Dim Username As String = GlobalSettings.POSInterfaceSettings.Credentials.Username
        Dim Password As String = GlobalSettings.POSInterfaceSettings.Credentials.Password

        ' The local Username variable shadows the imported modSession.Username. The fully
        ' qualified name is therefore needed to pass the session user as the first argument.
        h.GetSalesData(Cloud.Session.modSession.Username, Username, Password, GlobalSettings.POSInterfaceSettings.StoreID, Not SiteSettings.UseSales, CurrentDate, daysIndex, rtVals, ErrorMessage)
        If ErrorMessage <> "" Then Throw New Exception(ErrorMessage)

        Return rtVals
    End Function

    ''' <summary>
    ''' Queries the Ralderex service once per day for the store's sold items, then once more per
    ''' included item for its cost rows, and sums each day into OurSales. A failure within a day
    ''' zeroes only that day. A failure outside the day loop is swallowed, and the array comes back
    ''' as filled so far.
    ''' </summary>
    Public Function LoadRalderexSales(currentDate As Date, daysIndex As Integer) As Double()
        Dim OurSales As Double()
        ReDim OurSales(daysIndex)

        Try

            Dim legacyClient As Ralderex.LegacyDataAccessServiceClient

            legacyClient = New Ralderex.LegacyDataAccessServiceClient()

            legacyClient.ClientCredentials.UserName.UserName = "RALDEREX_USERNAME"
            legacyClient.ClientCredentials.UserName.Password = "RALDEREX_PASSWORD"

            If legacyClient Is Nothing Then
            Else
                Dim DeptField() As Ralderex.Field
                Dim EndField() As Ralderex.Field
                Dim StoreCode As String

                Dim request As Ralderex.FindRecordsRequest, response As Ralderex.FindRecordsResponse
                Dim SalesArray As List(Of clsRalderexData)

                For counter As Integer = 0 To daysIndex
                    Try
                        If GlobalSettings.POSInterfaceSettings.StoreCode = "" Then
                            StoreCode = LocOpts.RalderexStoreCode
                        Else
                            StoreCode = GlobalSettings.POSInterfaceSettings.StoreCode
                        End If

                        SalesArray = New List(Of clsRalderexData)

                        request = New Ralderex.FindRecordsRequest()
                        request.Table = "RETAIL-ITEMS-SOLD"
                        request.KeyNumber = 2

                        request.MaximumCount = 150000000

                        ReDim DeptField(1)

                        DeptField(0) = MakeArrayField("STORE", StoreCode)
                        ' Dates go to the service as dd-MMM-yyyy. Format is given no culture, so
                        ' the month abbreviation comes from the current culture.
                        DeptField(1) = MakeArrayField("DATE-OF-SALE", Format(currentDate.AddDays(counter).Date, "dd-MMM-yyyy"))

                        ReDim EndField(2)
                        EndField(0) = MakeArrayField("STORE", StoreCode)
                        EndField(1) = MakeArrayField("DATE-OF-SALE", Format(currentDate.Date.AddDays(counter + 1), "dd-MMM-yyyy"))
                        EndField(2) = MakeArrayField("RECORD-TYPE", "GN")

                        ' Key 2 is searched from store plus this day's date up to store plus the
                        ' next day's date with record type GN.
                        request.BeginKeyFields = DeptField
                        request.EndKeyFields = EndField
                        response = legacyClient.LegacyFindRecords(request)

                        If response.Records Is Nothing Then
                            OurSales(counter) = 0
                        Else
                            Dim SalesRecords As Ralderex.Record()
                            SalesRecords = response.Records
                            Dim LightCurrentSale As clsRalderexData = Nothing
                            Dim currentRounding As Double
                            Dim currentGross As Double
                            For Each currentSale As Ralderex.Record In SalesRecords

                                ' Records whose fourth field holds one of the three excluded type
                                ' codes are skipped: they are neither counted nor looked up for
                                ' cost.
                                If currentSale.Fields(3).Value <> "EXCLUDED_TYPE_1" AndAlso currentSale.Fields(3).Value <> "EXCLUDED_TYPE_2" AndAlso currentSale.Fields(3).Value <> "EXCLUDED_TYPE_3" Then

                                    LightCurrentSale = New clsRalderexData
                                    currentRounding = 0
                                    LightCurrentSale.SaleDate = CDate(currentSale.Fields(6).Value)

                                    currentGross = 0
                                    ' Gross is the first non-zero value of fields 12, 13 and 14. A
                                    ' record with 0 in field 12 and 7.5 in field 13 gets 7.5; if
                                    ' all three are zero, gross stays 0.
                                    If CDbl(currentSale.Fields(12).Value) <> 0 Then
                                        currentGross = CDbl(currentSale.Fields(12).Value)
                                    ElseIf CDbl(currentSale.Fields(13).Value) <> 0 Then
                                        currentGross = CDbl(currentSale.Fields(13).Value)
                                    ElseIf CDbl(currentSale.Fields(14).Value) <> 0 Then
                                        currentGross = CDbl(currentSale.Fields(14).Value)
                                    End If
                                    LightCurrentSale.GrossSales = currentGross

                                    LightCurrentSale.NetSales = CDbl(currentSale.Fields(10).Value)
                                    LightCurrentSale.SalesDiscount = CDbl(currentSale.Fields(11).Value)
                                    LightCurrentSale.GST = CDbl(currentSale.Fields(15).Value)

                                    ' Field 1 holds the transaction number that keys the cost
                                    ' lookup. A non-numeric value throws here, and the catch below
                                    ' sets the whole day to 0.
                                    Dim transactionNo As Integer = CInt(currentSale.Fields(1).Value)

                                    ' Each included sale triggers its own service call, so a day
                                    ' with n included records costs n + 1 requests.
                                    Dim costRequest As New Ralderex.FindRecordsRequest()
                                    costRequest.Table = "COST_TABLE"
                                    costRequest.KeyNumber = 1
                                    costRequest.MaximumCount = 150000000

                                    Dim costBeginFields(1) As Ralderex.Field
                                    costBeginFields(0) = MakeArrayField("STORE", StoreCode)
                                    ' Begin and end keys are identical, so only cost rows for
                                    ' exactly this store and transaction number match.
                                    costBeginFields(1) = MakeArrayField("RECORD-TYPE", CStr(transactionNo))

                                    Dim costEndFields(1) As Ralderex.Field
                                    costEndFields(0) = MakeArrayField("STORE", StoreCode)
                                    costEndFields(1) = MakeArrayField("RECORD-TYPE", CStr(transactionNo))

                                    costRequest.BeginKeyFields = costBeginFields
                                    costRequest.EndKeyFields = costEndFields
                                    Dim costResponse As Ralderex.FindRecordsResponse = legacyClient.LegacyFindRecords(costRequest)

                                    If costResponse.Records Is Nothing Then
                                        currentRounding += 0
                                        LightCurrentSale.CostOfGoods += 0
                                    Else
                                        For Each costRecord As Ralderex.Record In costResponse.Records
                                            ' Cost rows with 1 in field 2 add field 4 to the
                                            ' rounding amount. Every cost row adds field 6 to
                                            ' CostOfGoods.
                                            If CDbl(costRecord.Fields(2).Value) = 1 Then
                                                currentRounding += CDbl(costRecord.Fields(4).Value)
                                            End If
                                            LightCurrentSale.CostOfGoods += CDbl(costRecord.Fields(6).Value)
                                        Next
                                    End If

                                    LightCurrentSale.Rounding = currentRounding

                                    SalesArray.Add(LightCurrentSale)
                                End If

                            Next


                            For SACounter As Integer = 0 To SalesArray.Count - 1
                                ' Each sale adds NetSales + SalesDiscount, minus CostOfGoods and
                                ' Rounding when UseSales is off, rounded to four decimals through
                                ' a formatted string before summing. Example: net 100, discount 5,
                                ' cost 40 and rounding 0.02 give 105 with UseSales on and 64.98
                                ' with it off.
                                OurSales(counter) += CDbl(Format((SalesArray(SACounter).NetSales + SalesArray(SACounter).SalesDiscount) - If(SiteSettings.UseSales = True, 0, SalesArray(SACounter).CostOfGoods) - If(SiteSettings.UseSales = True, 0, SalesArray(SACounter).Rounding), "0.0000"))

                                If OurSales(counter) > Double.MaxValue Then
                                    OurSales(counter) = Double.MaxValue
                                ElseIf OurSales(counter) < Double.MinValue Then
                                    OurSales(counter) = Double.MinValue
                                End If
                            Next
                        End If

                    Catch ex As Exception
                        ' A failure anywhere in this day's requests or parsing discards the
                        ' partial sum and records 0 for the day. Later days are still tried.
                        OurSales(counter) = 0
                    End Try
                Next
            End If


        Catch ex As Exception

        End Try

        Return OurSales

    End Function

    ''' <summary>
    ''' Reads one pre-aggregated totals row per day from a_PosSalesAggregates in the ZCOMPosDb
    ''' database on the configured server's SQLEXPRESS instance.
    ''' </summary>
    Public Function LoadZSales(currentDate As Date, daysIndex As Integer) As Double()
        Dim OurSales As Double()
        ReDim OurSales(daysIndex)


        Try
            Dim sqlConn As New SqlClient.SqlConnection
            Dim errMsg As String


            Dim cmdSql As SqlClient.SqlDataAdapter
            Dim dsGetSales As DataSet

            Dim util As New Utils


            Dim sqlUsername As String = ""
            Dim sqlPassword As String = ""
            Dim sqlServername As String = ""
            With GlobalSettings
                sqlUsername = "DB_USERNAME"
                sqlPassword = "DB_PASSWORD"
                sqlServername = .POSInterfaceSettings.ServerName


                ' ServerName is expected without an instance name, since \SQLEXPRESS is appended
                ' here.
                sqlServername &= "\SQLEXPRESS"


                errMsg = ""
                sqlConn = util.MakeSqlClientCon(sqlServername, sqlUsername, sqlPassword, "", "ZCOMPosDb", "", errMsg)
                ' When no connection can be built, the user sees the error text and every day
                ' stays 0; no exception is raised.
                If sqlConn Is Nothing Then
                    MsgBox(LANGUAGE_UNABLE_TO_LOAD_SALES_DATE + errMsg, vbOKOnly)
                    Return OurSales
                End If
            End With

            For counter As Integer = 0 To daysIndex
                ' Each day is bounded as [day, next day) using yyyyMMdd literals. Only the row for
                ' cashier Total in sales group Totals is read.
                cmdSql = New SqlClient.SqlDataAdapter("SELECT *" & vbCrLf & _
                    "FROM [ZCOMPOSDB].[dbo].[a_PosSalesAggregates]" & vbCrLf & _
                    "WHERE [DateOfSale] >= '" & currentDate.AddDays(counter).Date.ToString("yyyyMMdd") & "' And [DateOfSale] < '" & currentDate.AddDays(counter + 1).Date.ToString("yyyyMMdd") & "' And [CashierCode] ='Total' And Salesgroup = 'Totals'" & vbCrLf, sqlConn)

                dsGetSales = New DataSet
                Try

                    ' Fill opens the connection itself when it is closed and closes it again
                    ' afterwards. Closing it in the handler therefore does not stop later days
                    ' from querying.
                    cmdSql.Fill(dsGetSales, "a_PosSalesAggregates")

                Catch ex20 As Exception
                    If sqlConn.State = ConnectionState.Open Then
                        sqlConn.Close()
                    End If
                End Try

                Try
                    ' UseSales picks the first column of the first row; otherwise the second
                    ' column is used. A missing row or table, including after a failed Fill,
                    ' throws here and the day becomes 0.
                    OurSales(counter) = Math.Round(CDbl(If(SiteSettings.UseSales = True, dsGetSales.Tables(0).Rows(0).Item(0), dsGetSales.Tables(0).Rows(0).Item(1))), 4)
                Catch ex As Exception
                    OurSales(counter) = 0
                End Try

            Next

            'Close connection
            If sqlConn.State = ConnectionState.Open Then
                sqlConn.Close()
            End If


        Catch ex As Exception
            ' Errors outside the per-day handlers reach the caller, whereas the Ralderex loader
            ' swallows them.
            Throw
        End Try

        Return OurSales
    End Function


    ''' <summary>
    ''' Returns daysIndex + 1 zeros without contacting any source.
    ''' </summary>
    Public Function LoadMYOBSales(currentDate As Date, daysIndex As Integer) As Double()
        Dim OurSales As Double()
        ReDim OurSales(daysIndex)
        Return OurSales
    End Function

    ''' <summary>
    ''' Loads every line in the range with one query against the SalesReceiverV3 table named by
    ''' SalesID, then walks the rows once per day to total the lines dated that day. Customer lines
    ''' and lines whose barcode starts with DB or PB are excluded. A line is kept only if its
    ''' transaction has at least one line inside the range.
    ''' </summary>
    Public Function LoadLOTSSales(currentDate As Date, daysIndex As Integer) As Double()
        Dim OurSales As Double()
        ReDim OurSales(daysIndex)

        Dim sqlConn As New SqlClient.SqlConnection
        Dim errMsg As String
        'Open salesreceiver database connection
        Try
            Dim cmdSql As SqlClient.SqlDataAdapter
            Dim dsGetSales As DataSet
            Dim curDate As Date
            Dim SaleValue As Double

            Dim sqlUsername As String = "LOTS_DB_USERNAME"
            Dim sqlPassword As String = "LOTS_DB_PASSWORD"
            Dim sqlServername As String = GlobalSettings.POSInterfaceSettings.ServerName
            sqlServername &= "\SQLEXPRESS"

            errMsg = ""
            Dim SalesID As String = "70954"

            Dim util As New Utils

            sqlConn = util.MakeSqlClientCon(sqlServername, sqlUsername, sqlPassword, "", "SalesReceiverV3", "", errMsg)
            If sqlConn IsNot Nothing Then

                'Get total Department sales
                cmdSql = New SqlClient.SqlDataAdapter("SELECT * FROM [" & SalesID & "] " & _
                            "WHERE Left([Plu_Barcode],13) <> 'CUSTOMER LINE'  AND (NOT ((Left([Plu_Barcode],2) = 'DB') OR (Left([Plu_Barcode],2)='PB'))) " & _
                            "AND [ShopperTransNo] IN (SELECT [ShopperTransNo] FROM [" & SalesID & "] " & _
                            "WHERE [TransactionTime] >= '" & currentDate.Date.ToString("yyyy-MM-dd") & "' " & _
                            "AND [TransactionTime] < '" & currentDate.AddDays(daysIndex + 1).Date.ToString("yyyy-MM-dd") & "') " & _
                            "ORDER BY [TransactionTime]", sqlConn)
                dsGetSales = New DataSet
                Try
                    cmdSql.Fill(dsGetSales, "a_PosSalesAggregates")

                Catch ex2 As Exception
                    If sqlConn.State = ConnectionState.Open Then
                        sqlConn.Close()
                    End If
                End Try


                ' Rows are scanned once per day, so the work is (daysIndex + 1) times the row
                ' count. Rows whose third column is not a date are ignored.
                For dayCounter As Integer = 0 To daysIndex
                    For Counter1 As Integer = 0 To dsGetSales.Tables(0).Rows.Count - 1

                        'Checks if current Sales date is a date
                        If IsDate(dsGetSales.Tables(0).Rows(Counter1).Item(2)) Then

                            curDate = CDate(dsGetSales.Tables(0).Rows(Counter1).Item(2))

                            If curDate.Date = currentDate.AddDays(dayCounter).Date Then
                                Dim SalesTarget As Double = 0
                                Dim Discount As Double = 0
                                Dim SalesCost As Double = 0
                                Dim QuantitySold As Integer = 0
                                Dim sold As Boolean = False

                                ' Money columns are stored in hundredths, so a price column value
                                ' of 250 reads as 2.50.
                                SalesTarget = CDbl(dsGetSales.Tables(0).Rows(Counter1).Item(5)) / 100
                                QuantitySold = Math.Abs(CInt(dsGetSales.Tables(0).Rows(Counter1).Item(6)))
                                Discount = CDbl(dsGetSales.Tables(0).Rows(Counter1).Item(8))
                                SalesCost = CDbl(dsGetSales.Tables(0).Rows(Counter1).Item(4)) / 100
                                SaleValue = CDbl(dsGetSales.Tables(0).Rows(Counter1).Item(9)) / 100
                                sold = dsGetSales.Tables(0).Rows(Counter1).Item(12).ToString = "SOLD"

                                Dim departmentCode As String = dsGetSales.Tables(0).Rows(Counter1).Item(3).ToString

                                Dim grossSales As Double = SalesTarget * QuantitySold
                                ' Discount is a percentage of gross. Price 2.50 times quantity 4
                                ' gives 10, and a discount of 10 then gives a net of 9. Quantity
                                ' is taken as an absolute value, so the sign comes only from the
                                ' SOLD flag.
                                Dim netSales As Double = If(Discount > 0, grossSales - Discount * grossSales / 100, grossSales)
                                Dim netCOGS As Double = SalesCost

                                ' Lines in the SKIP_DEPARTMENT department are left out. SOLD lines
                                ' subtract from the day and all other lines add to it, using net
                                ' sales when UseSales is on and the cost column otherwise.
                                If departmentCode <> "SKIP_DEPARTMENT" Then
                                    If sold Then
                                        OurSales(dayCounter) -= Math.Round(If(SiteSettings.UseSales = True, netSales, netCOGS), 4)
                                    Else
                                        OurSales(dayCounter) += Math.Round(If(SiteSettings.UseSales = True, netSales, netCOGS), 4)
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            End If

            ' Daily totals are rounded to two decimals here, whereas the other loaders keep four.
            For x As Integer = 0 To OurSales.Count - 1
                OurSales(x) = Math.Round(OurSales(x), 2)
            Next

        Catch ex As Exception
            Throw
        End Try

        ' Reached only when no exception occurred, since the catch above rethrows.
        If sqlConn IsNot Nothing AndAlso sqlConn.State = ConnectionState.Open Then
            sqlConn.Close()
        End If

        Return OurSales
    End Function

    ''' <summary>
    ''' Matches department names ignoring case and surrounding spaces. Returns the stored name
    ''' trimmed, or an empty string when nothing matches.
    ''' </summary>
    Private Function DeptName(fromDeptStr As String) As String
        For x As Integer = 0 To Depts.Items.Count - 1
            If Depts.Items(x).Name.Trim.ToUpper = fromDeptStr.ToUpper.Trim Then
                Return Depts.Items(x).Name.Trim
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Maps a POS department code or name to a sales department name through the POS unit mapping.
    ''' The result starts as the first department's name and becomes an empty string when site-level
    ''' sales by department is off. When the mapping has no POS unit for the input, the result is
    ''' the •CCPOS marker if defToFirstDept is True, or the mapping's DefDeptorCC otherwise;
    ''' LoadBluizeSales relies on this to detect a first-pass miss.
    ''' </summary>
    Private Function FindSalesDepartmentName(forDepartment As String, defToFirstDept As Boolean) As String
        Dim foundName As String = Depts.Items(0).Name

        If SiteSettings.SiteLevelSalesByDepartment = True Then
            With GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping
                If .PosUnitExists(forDepartment, foundName) = False Then
                    If defToFirstDept = True Then
                        foundName = "•CCPOS"
                    Else
                        foundName = CStr(.DefDeptorCC)
                    End If
                End If
            End With
        Else
            foundName = ""
        End If

        Return foundName
    End Function

    ''' <summary>
    ''' Weekday counted from Monday gives 1 to 7, so DaysThisWeek runs from 0 for Monday to 6 for
    ''' Sunday, and the result shifts this by StartingWeekDayIndex modulo 7. Example: Wednesday
    ''' gives 2, and with StartingWeekDayIndex 1 the result is (6 + 2) Mod 7 = 1.
    ''' </summary>
    Private Function GetWeekStartOffset(forDate As Date) As Integer
        Dim DaysThisWeek As Integer = Weekday(forDate, FirstDayOfWeek.Monday) - 1
        Return ((7 - GarviDex.StartingWeekDayIndex) + DaysThisWeek) Mod 7
    End Function


    ''' <summary>
    ''' Builds a seven-column table from a text block, splitting it into rows on carriage returns
    ''' and into cells on tabs. A row with any empty cell is dropped. Cells fill columns by
    ''' position, so a row with more than seven cells throws.
    ''' </summary>
    Private Function BuildSalesTable() As DataTable
        Dim rtTable As New DataTable, rows() As String, cols() As String
        Dim counter1 As Integer, counter2 As Integer, cDataTableRow As DataRow, isComplete As Boolean
        Dim dataTableCols As Integer

        With rtTable
            .Columns.Add("")
            .Columns.Add(LANGUAGE_DEPARTMENT_SALES_CODE)
            .Columns.Add(LANGUAGE_DEPARTMENT_SALES_BUSINESS_DATE)
            .Columns.Add("Department Name")
            .Columns.Add("Sales")
            .Columns.Add(LANGUAGE_DEPARTMENT_SALES_COGS)
            .Columns.Add(LANGUAGE_DEPARTMENT_SALES_NET_SALES)
        End With

        rows = "SAMPLE_SALES_DATA".Split(New Char() {ControlChars.Cr})

        For counter1 = 0 To rows.Length - 1
            cols = rows(counter1).Split(New Char() {ControlChars.Tab})
            cDataTableRow = rtTable.NewRow
            isComplete = True
            dataTableCols = cols.Length - 1

            For counter2 = 0 To dataTableCols
                If cols(counter2) = "" Then
                    isComplete = False
                End If
                cDataTableRow(counter2) = cols(counter2)
            Next

            If isComplete = True Then
                rtTable.Rows.Add(cDataTableRow)
            End If
        Next

        Return rtTable
    End Function

    ''' <summary>
    ''' Runs the Insight_Sales_Report procedure on the Bluize database once for the whole range.
    ''' Each row's value is added into a per-department array of daysIndex + 1 days, keyed by sales
    ''' department name. Returns Nothing if no connection can be built; after any later failure it
    ''' returns the list as built so far, and each failure is reported by message box.
    ''' </summary>
    Private Function LoadBluizeSales(ForDepartments As List(Of String), currentDate As Date, daysIndex As Integer) As clUnSortedList(Of String, Double())
        Dim RtSales As New clUnSortedList(Of String, Double())
        Try
            Dim sqlConn As New SqlClient.SqlConnection

            Dim util As New Utils


            Dim sqlUsername As String = ""
            Dim sqlPassword As String = ""
            Dim sqlServername As String = ""

            With GlobalSettings
                sqlUsername = .POSInterfaceSettings.Credentials.Username
                sqlPassword = .POSInterfaceSettings.Credentials.Password
                sqlServername = .POSInterfaceSettings.ServerName

                Dim errMsg As String = ""
                sqlConn = util.MakeSqlClientCon(sqlServername, sqlUsername, sqlPassword, "", "Bluize", "", errMsg)
                If sqlConn Is Nothing Then
                    MsgBox(LANGUAGE_UNABLE_TO_OPEN_BLUIZE_DB & sqlServername, vbOKOnly)
                    Return Nothing
                End If

                If sqlConn.State <> ConnectionState.Open Then
                    Try
                        sqlConn.Open()
                    Catch ex As Exception
                        MsgBox(LANGUAGE_UNABLE_TO_OPEN_BLUIZE_DB & ex.ToString, vbOKOnly)
                        Return RtSales
                    End Try
                End If


            End With

            ' Start and end are round-tripped through the current culture's short date format.
            ' eDate ends one day after the last requested day: a start on the 3rd with daysIndex 6
            ' gives the 10th.
            Dim sDate As String = currentDate.ToString("d")
            Dim eDate As String = currentDate.AddDays(daysIndex).ToString("d")
            eDate = CDate(eDate).AddDays(1).ToString("d")

            'Get total Department sales
            Dim strSql As String = "Exec Insight_Sales_Report " & "'" & CDate(sDate).ToString("yyyyMMdd") & "'" & "," & "'" & CDate(eDate).ToString("yyyyMMdd") & "'"

            ' tdates lists each requested day at midnight; a row's position in this list picks its
            ' array slot.
            Dim tdates As New List(Of Date)
            For dayCounter As Integer = 0 To daysIndex
                tdates.Add(CDate(sDate).Date.AddDays(dayCounter))
            Next

            Dim salesTable As DataTable = util.GetDataSet(CType(Nothing, Form), strSql, sqlConn).Tables(0)

            If salesTable Is Nothing Then
                MsgBox(LANGUAGE_UNABLE_OBTAIN_COMPLETE_SALES_DATA, vbOKOnly)
                Return RtSales
            End If


            Dim gD1 As New SortedDictionary(Of String, Double)

            If salesTable.Columns.Contains(LANGUAGE_DEPARTMENT_NAME2) = False Then
                salesTable.Columns.Add(LANGUAGE_DEPARTMENT_NAME2, GetType(Double))
            End If


            ' System engineers first see the raw procedure result in a modal grid. Processing
            ' continues only after that window is closed.
            If Access.IsSystemEngineer = True Then
                Dim Form1 As New Form
                Dim c1 As New C1.Win.C1FlexGrid.C1FlexGrid()
                c1.DataSource = salesTable
                Form1.Controls.Add(c1)
                c1.Dock = DockStyle.Fill
                Form1.ShowDialog()
            End If
            For Each salesRow As DataRow In salesTable.Rows
                Dim deptCode As String = CStr(util.DBValue(salesRow(LANGUAGE_DEPARTMENT_SALES_CODE)))
                Dim departmentName As String = CStr(util.DBValue(salesRow(LANGUAGE_DEPARTMENT_NAME2)))

                Dim SalesDepartmentName As String = ""

                ' Splitting first looks up the department code and falls back to the department
                ' name only when the code misses (the •CCPOS marker). A miss on the name yields
                ' DefDeptorCC. FindSalesDepartmentName returns an empty name when site-level sales
                ' by department is off, so with only SeparateSalesByDepartment on, every row still
                ' collects under the empty name.
                If SiteSettings.SiteLevelSalesByDepartment = True OrElse GarviDex.SeparateSalesByDepartment = True Then
                    Dim bDeptName As String = FindSalesDepartmentName(deptCode, True)
                    If bDeptName = "•CCPOS" Then bDeptName = FindSalesDepartmentName(departmentName, False)
                    SalesDepartmentName = bDeptName
                End If

                ' An empty ForDepartments list accepts every row; otherwise only rows whose
                ' resolved name is listed are accepted.
                If ForDepartments.Count = 0 OrElse ForDepartments.Contains(SalesDepartmentName) = True Then

                    Dim busDate As Date = CDate(salesRow(LANGUAGE_DEPARTMENT_SALES_BUSINESS_DATE)).Date

                    ' The filter admits dates up to eDate itself, which is one day past the
                    ' requested range. Such rows still create their department entry, but they
                    ' find no slot in tdates and add nothing.
                    If busDate >= CDate(sDate).Date AndAlso busDate < CDate(eDate).Date.AddDays(1) Then
                        Dim deptSales As Single = 0
                        If SiteSettings.UseSales = True Then
                            deptSales = Val(util.DBValue(salesRow(LANGUAGE_DEPARTMENT_SALES_NET_SALES)))
                        Else
                            ' Without UseSales the value is net sales minus COGS: 200 net and 80
                            ' COGS give 120. When COGS is zero, net sales is taken unchanged.
                            deptSales = If(Val(util.DBValue(salesRow(LANGUAGE_DEPARTMENT_SALES_COGS))) <> 0, Val(util.DBValue(salesRow(LANGUAGE_DEPARTMENT_SALES_NET_SALES))) - Val(util.DBValue(salesRow(LANGUAGE_DEPARTMENT_SALES_COGS))), Val(util.DBValue(salesRow(LANGUAGE_DEPARTMENT_SALES_NET_SALES))))
                        End If


                        Dim dIndex As Integer = -1

                        If busDate = CDate(LANGUAGE_SALES_TIME_8am) Then
                            If gD1.ContainsKey(SalesDepartmentName) = False Then
                                gD1.Add(SalesDepartmentName, 0.0)
                            End If
                            gD1(SalesDepartmentName) += deptSales
                        End If

                        dIndex = tdates.IndexOf(busDate)


                        ' Each accepted department gets a zero-filled array of daysIndex + 1
                        ' entries the first time it is seen. A department seen only outside the
                        ' range therefore still appears, with all zeros.
                        If RtSales.ContainsKey(SalesDepartmentName) = False Then
                            Dim newlst(daysIndex) As Double
                            For listCounter As Integer = 0 To newlst.Length - 1
                                newlst(listCounter) = 0
                            Next
                            RtSales.Add(SalesDepartmentName, newlst)
                        End If
                        If dIndex >= 0 AndAlso dIndex <= daysIndex Then

                            RtSales(SalesDepartmentName)(dIndex) += deptSales
                        End If
                    End If
                End If
            Next

            'CalculateSales
            For counter2 As Long = 0 To RtSales.Count - 1
                ' Totals are rounded to four decimals per department and day once all rows have
                ' been summed.
                Dim lel As String = RtSales.Keys(CInt(counter2))
                For valueCounter As Integer = 0 To RtSales(lel).Length - 1
                    RtSales(lel)(valueCounter) = Math.Round(RtSales(lel)(valueCounter), 4)
                Next
            Next

            If sqlConn.State = ConnectionState.Open Then
                sqlConn.Close()
            End If

        Catch ex As Exception
            ' Any failure after connecting, including a query error, shows the message and returns
            ' the departments summed so far.
            MsgBox(LANGUAGE_UNABLE_TO_OPEN_BLUIZE_DB & ex.ToString, vbOKOnly)
            Return RtSales
        End Try

        Return RtSales
    End Function

    ''' <summary>
    ''' A failed read reaches the caller. A day whose value cannot be read stays 0.
    ''' </summary>
    Public Function LoadSalesFromBridaToAPI(currentDate As Date, daysIndex As Integer) As Double()
        Dim OurSales As Double()
        ReDim OurSales(daysIndex)


        Try
            Dim TheRtSales As New ObsaTo.Core.SalesList
            ' Reads the whole range for the session user in one call, and the call fills
            ' TheRtSales.
            Call SalesUtilsv2_0.modAPISalesv2_0.Read(Nothing, Username, currentDate, currentDate.AddDays(daysIndex), TheRtSales, True)

            For counter As Integer = 0 To daysIndex
                For SalesCounter As Integer = 0 To TheRtSales.Items.Count - 1
                    ' Dates are compared as full values, time of day included. Only the first item
                    ' matching a day is used; later items for the same day are ignored.
                    If TheRtSales.Items(SalesCounter).Date = currentDate.AddDays(counter) Then
                        Try
                            OurSales(counter) = Math.Round(TheRtSales.Items(SalesCounter).Sales, 4)
                        Catch ex As Exception
                            OurSales(counter) = 0
                        End Try
                        Exit For
                    End If
                Next
            Next

        Catch ex As Exception
            Throw
        End Try

        Return OurSales
    End Function

    ''' <summary>
    ''' Builds one named key field for a Ralderex request; it is used for both begin and end keys.
    ''' </summary>
    Private Function MakeArrayField(fieldName As String, fieldValue As String) As Ralderex.Field
        Dim elT As New Ralderex.Field()
        elT.Name = fieldName
        elT.Value = fieldValue

        Return elT
    End Function

End Class


End Namespace

' Loads sales figures for the date range set in the two date pickers from whichever point-of-sale
' source the global settings select, shows them in DataGrid1 and can export the shown table to
' CSV. btnGo picks one loader by PosInterfaceType. Each loader replaces the shared DT field with a
' new table, fills it from a remote service, a SQL Server query or an external module, and most
' then bind it to the grid. btnExport reads DT as it stands, so the file holds whatever the last
' loader left there, or an empty table before any load. Two Ralderex loaders read the same
' transaction range: one lists every record, and the other builds a per-transaction summary with
' totals.
Imports System.Data.SqlClient
Imports ObsaTo.Core
Namespace WelroDex
Public Class frmSales

#Region "Variables"
    ''' <summary>
    ''' Shared between the loaders and btnExport. Each loader assigns a new table here, and GetCSV
    ''' serialises whatever this holds when Export is clicked.
    ''' </summary>
    Private DT As New DataTable
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Sets the end picker to tomorrow's date. The full-sales checkbox is pre-ticked for one
    ''' session username.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        DateTimePicker2.Value = Now.Date.AddDays(1)

        ' The checkbox is read only in the RALDEREX branch of btnGo, so ticking it has no effect
        ' for the other sources.
        If Cloud.Session.modSession.Username = "POCEditor" Then

            chkFullSalesData.Checked = True

        End If

    End Sub
#End Region

#Region "Query Sales"
    ''' <summary>
    ''' Builds the CSV text before the dialog opens, so the text is built even when the user
    ''' cancels.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExport.Click

        Dim RetStr As String

        RetStr = GetCSV(DT)

        Dim MySaveFileDialog1 As New SaveFileDialog

        MySaveFileDialog1.DefaultExt = "csv"
        ' With DefaultExt set, the suggested name is offered as csv.csv in the dialog.
        MySaveFileDialog1.FileName = "csv"

        If MySaveFileDialog1.ShowDialog() = DialogResult.OK Then

            ' ExceptionToo is False, so a write failure shows a message box and is not thrown back
            ' to this handler.
            WriteFile(MySaveFileDialog1.FileName, RetStr, False)

        End If
    End Sub

    ''' <summary>
    ''' Chooses one loader from the POS interface type in the global settings. An enum value with no
    ''' Case here does nothing, so the grid and DT keep their previous contents.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGo.Click

        Select Case _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType

            Case modEnums.enmSalesType.RALDEREX
                If chkFullSalesData.Checked Then
                    LoadRalderexFullSales()
                Else
                    LoadRalderexSales()
                End If
            Case modEnums.enmSalesType.Z_SOFTWARE
                LoadZSoftwareSales()
            Case modEnums.enmSalesType.BRIDATO_API
                LoadAPISales()
            Case modEnums.enmSalesType.MYOB
                LoadMYOBSales()
            Case modEnums.enmSalesType.DOSHII
                LoadDoshiiSales()
            Case modEnums.enmSalesType.LOTS
                LoadLOTSSales()
            Case modEnums.enmSalesType.HANDL
                LoadHandLSales()

        End Select
    End Sub

    ''' <summary>
    ''' Builds one name/value key field for the Begin and End key arrays of a Ralderex
    ''' FindRecordsRequest.
    ''' </summary>
    Private Function MakeField(ByVal FieldName As String, ByVal FieldValue As String) As Ralderex.Field

        Dim NewField As New Ralderex.Field

        NewField.Name = FieldName
        NewField.Value = FieldValue

        Return NewField

    End Function

    ''' <summary>
    ''' Lists every transaction record of every type in the date range, one row each. Unlike
    ''' LoadRalderexSales, it makes no per-line request and adds no totals row.
    ''' </summary>
    Private Sub LoadRalderexFullSales()

        Dim client As New Ralderex.LegacyDataAccessServiceClient
        DirectCast(client.ClientCredentials, System.ServiceModel.Description.ClientCredentials).UserName.UserName = "Service"
        DirectCast(client.ClientCredentials, System.ServiceModel.Description.ClientCredentials).UserName.Password = "<password>"

        ' DT is recreated before the request, so a failed call still leaves an empty table with
        ' these headers bound to the grid.
        DT = New DataTable

        With DT
            .Columns.Add("Till ID", GetType(Integer))
            .Columns.Add("Trans Type")
            .Columns.Add("Receipt Nbr", GetType(Integer))
            .Columns.Add("Invoice Nbr")
            .Columns.Add("Sale Date", GetType(Date))
            .Columns.Add("Sale Time")
            .Columns.Add("Gross Sales", GetType(Double))
            .Columns.Add("Net Sales", GetType(Double))
            .Columns.Add("Sales Discount", GetType(Double))
            .Columns.Add("GST", GetType(Double))
        End With

        If client IsNot Nothing Then

            Try

                Dim MinfStoreName As String = _comodFiles.LocOpts.RalderexStoreCode

                ' Reads the SHORTCHG table by key 2. The begin and end key arrays bound the range
                ' by store code and by TRANS_DATE.
                Dim request As New Ralderex.FindRecordsRequest()
                request.Table = "SHORTCHG"
                request.KeyNumber = 2
                request.MaximumCount = 150000000

                Dim Fields(1) As Ralderex.Field
                Fields(0) = MakeField("STORELOC_CODE", MinfStoreName)
                ' Dates are sent as eight-digit year-month-day text taken from the date part of
                ' each picker, so the time of day is ignored.
                Fields(1) = MakeField("TRANS_DATE", Format(DateTimePicker1.Value.Date, "yyyyMMdd"))

                Dim Fields2(2) As Ralderex.Field
                Fields2(0) = MakeField("STORELOC_CODE", MinfStoreName)
                Fields2(1) = MakeField("TRANS_DATE", Format(DateTimePicker2.Value.Date, "yyyyMMdd"))
                ' The end key has a third field, TRANS_NUMBER, set to "000000", while the begin
                ' key has only the two.
                Fields2(2) = MakeField("TRANS_NUMBER", "000000")

                request.BeginKeyFields = Fields
                request.EndKeyFields = Fields2

                Dim response As Ralderex.FindRecordsResponse = client.LegacyFindRecords(request)

                If response.Records IsNot Nothing Then

                    Dim Records As Ralderex.Record() = response.Records

                    For CNT As Integer = 0 To Records.Length - 1

                        Dim dr As Ralderex.Record
                        dr = Records(CNT)

                        ' Record fields are read by position: 1 is the till/transaction number, 3
                        ' the transaction code, 4 the receipt, 5 the invoice, 6 the date and 7 the
                        ' time.
                        Dim Till_SerNbr As Integer = CInt(dr.Fields(1).Value)
                        Dim Trans_Type As String = GetTransType(dr.Fields(3).Value)
                        Dim Receipt_Nbr As Integer = CInt(dr.Fields(4).Value)
                        Dim Invoice_Nbr As String = dr.Fields(5).Value
                        Dim SaleDate As Date = CDate(dr.Fields(6).Value)

                        Dim sTime As String = dr.Fields(7).Value

                        ' The time text is split from the right. With "93015", Mid from position 4
                        ' gives seconds 15, Mid from position 2 gives minutes 30 and Left(…, 1)
                        ' gives hour 9, so the row shows "9:30:15". Parts are not zero-padded, so
                        ' "90503" shows as "9:5:3". Text shorter than five characters leaves an
                        ' empty hour string, and CInt then throws; that ends the loop through the
                        ' Catch below, and rows already added stay.
                        Dim trxnSec As Integer = CInt(Mid(sTime, sTime.Length - 1, 2))
                        Dim trxnMin As Integer = CInt(Mid(sTime, sTime.Length - 3, 2))
                        Dim trxnHour As Integer = CInt(Strings.Left(sTime, sTime.Length - 4))

                        ' Gross is the sum of fields 12, 13 and 14. If they hold 0, 5 and 3, gross
                        ' here is 8, while LoadRalderexSales takes only the first non-zero value
                        ' and gets 5.
                        Dim GrossSales As Double = 0

                        If CDbl(dr.Fields(12).Value) <> 0 Then
                            GrossSales += CDbl(dr.Fields(12).Value)
                        End If

                        If CDbl(dr.Fields(13).Value) <> 0 Then
                            GrossSales += CDbl(dr.Fields(13).Value)
                        End If

                        If CDbl(dr.Fields(14).Value) <> 0 Then
                            GrossSales += CDbl(dr.Fields(14).Value)
                        End If

                        Dim NetSale As Double = CDbl(dr.Fields(10).Value)
                        Dim Discount As Double = CDbl(dr.Fields(11).Value)
                        Dim Tax As Double = CDbl(dr.Fields(15).Value)

                        ' The values follow the column order set above. The time goes in as text
                        ' built from the three parsed parts.
                        DT.Rows.Add(New Object() {Till_SerNbr, Trans_Type, Receipt_Nbr, Invoice_Nbr, SaleDate, trxnHour & ":" & trxnMin & ":" & trxnSec, GrossSales, NetSale, Discount, Tax})

                    Next

                End If

            Catch ex As Exception

                ' The error text and any inner error text are shown together. The grid is still
                ' bound afterwards, with any rows added before the failure.
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message & vbNewLine & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""), MsgBoxStyle.OkOnly, Nothing)

            End Try

        End If

        DataGrid1.DataSource = DT

    End Sub

    ''' <summary>
    ''' Turns a transaction code into a display label. Any code not listed, including an empty one,
    ''' becomes "Other".
    ''' </summary>
    Private Function GetTransType(ByVal TransCode As String) As String

        Dim RetStr As String

        Select Case TransCode
            Case "CODE_A"
                RetStr = "Type A"
            Case "CODE_B"
                RetStr = "Type B"
            Case "CODE_C"
                RetStr = "Type C"
            Case "CODE_D"
                RetStr = "Type D"
            Case "CODE_E"
                RetStr = "Type E"
            Case "CODE_F"
                RetStr = "Type F"
            Case "CODE_G"
                RetStr = "Type G"
            Case "CODE_H"
                RetStr = "Type H"
            Case "CODE_I"
                RetStr = "Type I"
            Case "CODE_J"
                RetStr = "Type J"
            Case Else
                RetStr = "Other"
        End Select

        Return RetStr

    End Function

    ''' <summary>
    ''' Builds one summary row per transaction in the range and skips codes CODE_B, CODE_D and
    ''' CODE_E. For each kept transaction, a second request reads its lines for cost and rounding. A
    ''' blank row and a totals row are then appended. There is one extra service call per kept
    ''' transaction.
    ''' </summary>
    Private Sub LoadRalderexSales()

        Dim RalderexList As New List(Of clsRalderexData)

        DT = New DataTable

        With DT
            .Columns.Add("Sale Date", GetType(Date))
            .Columns.Add("Sale Time")
            .Columns.Add("Gross Sales", GetType(Double))
            .Columns.Add("GST", GetType(Double))
            .Columns.Add("Discount", GetType(Double))
            .Columns.Add("Net Sales", GetType(Double))
            .Columns.Add("Cost", GetType(Double))
            .Columns.Add("Rounding", GetType(Double))
            .Columns.Add("GP", GetType(Double))
            .Columns.Add("Net", GetType(Double))
        End With

        Dim client As New Ralderex.LegacyDataAccessServiceClient
        DirectCast(client.ClientCredentials, System.ServiceModel.Description.ClientCredentials).UserName.UserName = "Service"
        DirectCast(client.ClientCredentials, System.ServiceModel.Description.ClientCredentials).UserName.Password = "<password>"

        If client IsNot Nothing Then

            Try

                Dim MinfStoreName As String = _comodFiles.LocOpts.RalderexStoreCode

                Dim request As New Ralderex.FindRecordsRequest()
                request.Table = "SHORTCHG"
                request.KeyNumber = 2
                request.MaximumCount = 150000000

                Dim Fields(1) As Ralderex.Field
                Fields(0) = MakeField("STORELOC_CODE", MinfStoreName)
                Fields(1) = MakeField("TRANS_DATE", Format(DateTimePicker1.Value.Date, "yyyyMMdd"))

                Dim Fields2(2) As Ralderex.Field
                Fields2(0) = MakeField("STORELOC_CODE", MinfStoreName)
                Fields2(1) = MakeField("TRANS_DATE", Format(DateTimePicker2.Value.Date, "yyyyMMdd"))
                Fields2(2) = MakeField("TRANS_NUMBER", "000000")

                request.BeginKeyFields = Fields
                request.EndKeyFields = Fields2

                Dim response As Ralderex.FindRecordsResponse = client.LegacyFindRecords(request)

                If response.Records IsNot Nothing Then

                    Dim Records As Ralderex.Record() = response.Records

                    For CNT As Integer = 0 To Records.Length - 1

                        Dim dr As Ralderex.Record
                        dr = Records(CNT)

                        ' Records with these three codes are left out of both the rows and the
                        ' totals.
                        If dr.Fields(3).Value <> "CODE_B" AndAlso dr.Fields(3).Value <> "CODE_D" AndAlso dr.Fields(3).Value <> "CODE_E" Then

                            Dim MinfData As New clsRalderexData

                            Dim Rounding As Double = 0

                            MinfData.SaleDate = CDate(dr.Fields(6).Value)

                            Dim sTime As String = dr.Fields(7).Value

                            Dim trxnSec As Integer = CInt(Mid(sTime, sTime.Length - 1, 2))
                            Dim trxnMin As Integer = CInt(Mid(sTime, sTime.Length - 3, 2))
                            Dim trxnHour As Integer = CInt(Strings.Left(sTime, sTime.Length - 4))

                            MinfData.SaleTime = trxnHour & ":" & trxnMin & ":" & trxnSec

                            Dim GrossSales As Double = 0

                            ' Takes the first non-zero value from fields 12, 13 and 14, in that
                            ' order. If all three are zero, gross stays 0.
                            If CDbl(dr.Fields(12).Value) <> 0 Then
                                GrossSales = CDbl(dr.Fields(12).Value)
                            ElseIf CDbl(dr.Fields(13).Value) <> 0 Then
                                GrossSales = CDbl(dr.Fields(13).Value)
                            ElseIf CDbl(dr.Fields(14).Value) <> 0 Then
                                GrossSales = CDbl(dr.Fields(14).Value)
                            End If

                            MinfData.GrossSales = GrossSales
                            MinfData.NetSales = CDbl(dr.Fields(10).Value)
                            MinfData.SalesDiscount = CDbl(dr.Fields(11).Value)
                            MinfData.GST = CDbl(dr.Fields(15).Value)

                            ' Field 1 is the number used to look up this transaction's lines. The
                            ' full listing shows the same field as Till ID.
                            Dim TransNbr As Integer = CInt(dr.Fields(1).Value)

                            ' Reads SHORTLINE by key 1, with identical begin and end keys (store
                            ' plus this transaction number), so the range covers just this
                            ' transaction's lines.
                            Dim LineRequest As New Ralderex.FindRecordsRequest()
                            LineRequest.Table = "SHORTLINE"
                            LineRequest.KeyNumber = 1
                            LineRequest.MaximumCount = 150000000

                            Dim LineFields(1) As Ralderex.Field
                            LineFields(0) = MakeField("STORELOC_CODE", MinfStoreName)
                            ' The number goes through CInt and then CStr, so leading zeros are
                            ' dropped: "000123" is sent as "123".
                            LineFields(1) = MakeField("TRANS_NUMBER", CStr(TransNbr))

                            Dim LineFields2(1) As Ralderex.Field
                            LineFields2(0) = MakeField("STORELOC_CODE", MinfStoreName)
                            LineFields2(1) = MakeField("TRANS_NUMBER", CStr(TransNbr))

                            LineRequest.BeginKeyFields = LineFields
                            LineRequest.EndKeyFields = LineFields2

                            Dim LineResponse As Ralderex.FindRecordsResponse = client.LegacyFindRecords(LineRequest)

                            If LineResponse.Records IsNot Nothing Then

                                Dim LineRecords As Ralderex.Record() = LineResponse.Records

                                For LineCnt As Integer = 0 To LineRecords.Length - 1

                                    Dim lr As Ralderex.Record = LineRecords(LineCnt)

                                    ' Only lines whose field 2 equals 1 add their field 4 to
                                    ' rounding. Every line adds its field 6 to cost of goods.
                                    If CDbl(lr.Fields(2).Value) = 1 Then
                                        Rounding += CDbl(lr.Fields(4).Value)
                                    End If

                                    MinfData.CostOfGoods += CDbl(lr.Fields(6).Value)

                                Next

                            End If

                            MinfData.Rounding = Rounding

                            RalderexList.Add(MinfData)

                        End If

                    Next

                End If

            Catch ex As Exception

                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message & vbNewLine & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""), MsgBoxStyle.OkOnly, Nothing)

            End Try

        End If

        ' These running totals feed the single totals row added after the blank separator.
        Dim dgTotal As Double = 0
        Dim dgVat As Double = 0
        Dim dgDiscount As Double = 0
        Dim dgNet As Double = 0
        Dim TotalCost As Double = 0
        Dim TotalRounding As Double = 0
        Dim TotalGP As Double = 0
        Dim NetMinusCog As Double = 0

        For inc As Integer = 0 To RalderexList.Count - 1

            ' GP is NetSales + SalesDiscount formatted to two places. Net is that same sum minus
            ' cost, formatted to two places, then minus rounding. With net 10, discount 1.5, cost
            ' 4.256 and rounding 0.05, GP is 11.50 and Net is 7.24 − 0.05 = 7.19. GP goes in as
            ' text, and the Double column converts it.
            DT.Rows.Add(New Object() {RalderexList(inc).SaleDate, RalderexList(inc).SaleTime, RalderexList(inc).GrossSales, RalderexList(inc).GST, RalderexList(inc).SalesDiscount, RalderexList(inc).NetSales, _
                                      RalderexList(inc).CostOfGoods, RalderexList(inc).Rounding, Format(RalderexList(inc).NetSales + RalderexList(inc).SalesDiscount, "0.00"), _
                                      CDbl(Format(RalderexList(inc).NetSales + RalderexList(inc).SalesDiscount - RalderexList(inc).CostOfGoods, "0.00")) - RalderexList(inc).Rounding})

            dgTotal += RalderexList(inc).GrossSales

            dgVat += RalderexList(inc).GST

            dgDiscount += RalderexList(inc).SalesDiscount

            dgNet += RalderexList(inc).NetSales

            TotalCost += RalderexList(inc).CostOfGoods

            TotalRounding += RalderexList(inc).Rounding

            ' The GP and Net totals add up the per-row two-place values, so they match the sums of
            ' the displayed columns.
            TotalGP += CDbl(Format(RalderexList(inc).NetSales + RalderexList(inc).SalesDiscount, "0.00"))

            NetMinusCog += CDbl(Format(RalderexList(inc).NetSales + RalderexList(inc).SalesDiscount - RalderexList(inc).CostOfGoods, "0.00")) - RalderexList(inc).Rounding

        Next

        ' An empty value array adds a row with every column null. It serves as a blank separator
        ' and is added even when the list is empty.
        DT.Rows.Add(New Object() {})

        ' The totals row is added only when at least one transaction was kept. It carries the last
        ' transaction's date, and each total is rounded to two places.
        If RalderexList.Count > 0 Then

            DT.Rows.Add(New Object() {RalderexList(RalderexList.Count - 1).SaleDate, "", Math.Round(dgTotal, 2), Math.Round(dgVat, 2), Math.Round(dgDiscount, 2), Math.Round(dgNet, 2), _
                                      Math.Round(TotalCost, 2), Math.Round(TotalRounding, 2), Math.Round(TotalGP, 2), Math.Round(NetMinusCog, 2)})

        End If

        DataGrid1.DataSource = DT
    End Sub

    ''' <summary>
    ''' Reads line items from the Z software SQL Server database for the range. DT ends up as either
    ''' the filled query table or, if the fill fails, the empty three-column table set up here.
    ''' </summary>
    Private Sub LoadZSoftwareSales()

        Dim Cn As SqlConnection

        Dim SDA As SqlDataAdapter

        Dim DS As DataSet

        Dim M As String

        Dim StrError As String

        DT = New DataTable

        With DT
            .Columns.Add("Sale Date", GetType(Date))
            .Columns.Add("GP", GetType(Double))
            .Columns.Add("Net", GetType(Double))
        End With

        Cn = New SqlConnection()

        StrError = ""

        ' The server name comes from the POS settings with a fixed instance suffix. Database and
        ' login are fixed values.
        Cn = New Utils().MakeSqlClientCon(_comodFiles.GlobalSettings.POSInterfaceSettings.ServerName & "\<instance>", "<database>", "<username>", "<password>", "<option>", "", StrError)

        ' GP is Total + Discount, and Net is Total + Discount − Cost − Rounding, the same
        ' arithmetic the Ralderex summary uses. Both date bounds are inclusive.
        M = "Select SaleDate,SaleTime,Total,Tax,Discount,NetSale,Cost,Rounding," _
        & "Total+Discount as 'GP',SalesLineItems.PaidAmount,Total+Discount-Cost-Rounding as 'Net' " _
        & "From SalesLineItems " _
        & "Where SaleDate>=@DateFrom " _
        & "AND SaleDate<=@DateTo " _
        & "Order by SaleDate,SaleTime,SalesLineItemID"

        SDA = New SqlDataAdapter(M, Cn)

        ' Only the date part of each picker is sent, so @DateTo matches the end day itself.
        SDA.SelectCommand.Parameters.AddWithValue("@DateFrom", DateTimePicker1.Value.Date)
        SDA.SelectCommand.Parameters.AddWithValue("@DateTo", DateTimePicker2.Value.Date)

        DS = New DataSet

        Try

            SDA.Fill(DS, "SalesLineItems")

            ' The filled table replaces DT, so the grid shows the query's columns, not the three
            ' declared above.
            DT = DS.Tables("SalesLineItems")

        Catch ex As Exception

            ' A failed fill only closes the connection. No message is shown, and the empty
            ' three-column table is bound.
            If Cn IsNot Nothing Then Cn.Close()

        End Try

        If Cn IsNot Nothing Then Cn.Close()

        DataGrid1.DataSource = DT

    End Sub
    ''' <summary>
    ''' Asks the API sales module to fill a SalesList for the picker range and, when it reports
    ''' success, adds one row per item with sales rounded to two places. When Read returns False, an
    ''' empty two-column table is bound.
    ''' </summary>
    Private Sub LoadAPISales()

        Dim List As SalesList

        DT = New DataTable

        With DT
            .Columns.Add("Sale Date", GetType(Date))
            .Columns.Add("Total Amount", GetType(Double))
        End With

        List = New SalesList

        If SalesUtilsv2_0.modAPISalesv2_0.Read(Me, Cloud.Session.modSession.Username, DateTimePicker1.Value, DateTimePicker2.Value, List, True) Then

            Try

                ' Any error inside the loop is swallowed, and rows added before it remain.
                For CNTT As Integer = 0 To List.Items.Count - 1

                    DT.Rows.Add(New Object() {List.Items(CNTT).Date, Math.Round(List.Items(CNTT).Sales, 2)})

                Next

            Catch ex As Exception

            End Try

        End If

        DataGrid1.DataSource = DT

    End Sub
    ''' <summary>
    ''' Signs in to MYOB with the configured options, optionally asking for credentials first,
    ''' selects the company file and requests service invoices for the range into CashupList.
    ''' Failures at either step show the returned message.
    ''' </summary>
    Private Sub LoadMYOBSales()

        Dim UserID As String
        Dim Password As String

        Dim UserMode As String

        Dim FileLoc As String

        Dim StrMessage As String

        Dim CashupList As List(Of MYOB._ServiceInvoiceList.Item)

        Dim MyFrm As frmPromptCred

        Dim opts As clGlobalSettings.MyobSettings

        ' DT is replaced here, before any prompt, so a later Export after this call writes this
        ' two-column table.
        DT = New DataTable

        With DT
            .Columns.Add("Sale Date", GetType(Date))
            .Columns.Add("Total Amount", GetType(Double))
        End With

        opts = _comodFiles.GlobalSettings.MYOB

        UserID = ""
        Password = ""
        UserMode = ""
        FileLoc = ""

        ' When PromptCred is off, the user ID and password stay empty strings for
        ' SelectCompanyFile.
        If opts.PromptCred Then

            MyFrm = New frmPromptCred(_comodFiles.GarviDex.PayrollFormat)

            MyFrm.ShowDialog(Me)

            ' Cancelling the prompt leaves before any MYOB call is made.
            If MyFrm.retCancelled Then Exit Sub

            UserID = MyFrm.retUserID
            Password = MyFrm.retPassword

        End If

        StrMessage = ""

        ' UserMode and FileLoc are passed as empty strings. The timeout flag is True whenever
        ' RequestTimeoutSeconds is non-zero.
        MYOB.modMYOBAPI.SetLoginDetails(Me, UserMode, FileLoc, True, opts.UseManualXeroAuth, opts.EnableTimeout, opts.RequestTimeoutSeconds <> 0, opts.RemoteIPAddress, "")

        ' The POS server name setting is passed as the company file target. On failure the message
        ' is shown and no invoices are requested.
        If Not MYOB.modMYOBAPI.SelectCompanyFile(Me, _comodFiles.GlobalSettings.POSInterfaceSettings.ServerName, UserID, Password, StrMessage, False, True) Then

            WelroDex.MessageBox.modMessageBox.Show(Me, StrMessage)
            Exit Sub

        End If

        CashupList = New List(Of MYOB._ServiceInvoiceList.Item)

        If Not MYOB.modMYOBAPI.GetServiceInvoices(Me, _comodFiles.GarviDex.PayrollFormat, DateTimePicker1.Value.Date, DateTimePicker2.Value.Date, CashupList, StrMessage, True) Then

            WelroDex.MessageBox.modMessageBox.Show(Me, StrMessage)

        End If

        opts = Nothing

    End Sub

    ''' <summary>
    ''' Gets per-day totals from the Doshii API for each day from the start date to the end date,
    ''' both included, and binds one row per day.
    ''' </summary>
    Public Sub LoadDoshiiSales()

        ' 17-05-2017 - Doshii Integration...

        DT = New DataTable

        ' Counts whole days between the picker dates. From the 1st to the 3rd gives 2, and the
        ' array below then has indexes 0 to 2, one per day.
        Dim DayDiff As Integer = (DateTimePicker2.Value.Date - DateTimePicker1.Value.Date).Days
        Dim StrMessage As String = ""
        Dim DoshiiAPI As New Doshii.clDoshii_API
        Dim DoshiiUsername As String = _comodFiles.GlobalSettings.POSInterfaceSettings.Credentials.Username
        Dim DoshiiPassword As String = _comodFiles.GlobalSettings.POSInterfaceSettings.Credentials.Password
        Dim DoshiiStoreID As String = _comodFiles.GlobalSettings.POSInterfaceSettings.StoreID
        Dim SalesArray(DayDiff) As Double
        ' The current user's desktop folder path is passed to GetSalesData as the location
        ' argument.
        Dim DoshiiLocID As String = My.Computer.FileSystem.SpecialDirectories.Desktop

        ' The inverted UseSales site setting is passed. SalesArray is filled by the call.
        Dim GotData As Boolean = DoshiiAPI.GetSalesData(DoshiiUsername, DoshiiPassword, DoshiiStoreID, Not _comodFiles.SiteSettings.UseSales, DateTimePicker1.Value.Date, DayDiff, SalesArray, DoshiiLocID, StrMessage)

        ' Columns are added only when data came back, so a failed call binds a table with no
        ' columns.
        If GotData Then

            DT.Columns.Add("Sale Date", GetType(Date))
            DT.Columns.Add("Total Amount", GetType(Double))

            Try

                ' Row CNT is dated start date + CNT days, so index 0 is the start date itself.
                For CNT As Integer = 0 To DayDiff
                    DT.Rows.Add(New Object() {DateTimePicker1.Value.Date.AddDays(CNT), Math.Round(SalesArray(CNT), 2)})
                Next

            Catch ex As Exception

            End Try

        End If

        DataGrid1.DataSource = DT

    End Sub

    ''' <summary>
    ''' Follows the same per-day pattern as LoadDoshiiSales. It also passes the session username and
    ''' has no location argument.
    ''' </summary>
    Public Sub LoadHandLSales()

        ' 18-07-2017 - H&L Integration...

        DT = New DataTable

        Dim DayDiff As Integer = (DateTimePicker2.Value.Date - DateTimePicker1.Value.Date).Days
        Dim StrMessage As String = ""
        Dim HandLAPI As New HandL.clHandL
        Dim HandLUsername As String = _comodFiles.GlobalSettings.POSInterfaceSettings.Credentials.Username
        Dim HandLPassword As String = _comodFiles.GlobalSettings.POSInterfaceSettings.Credentials.Password
        Dim HandLStoreID As String = _comodFiles.GlobalSettings.POSInterfaceSettings.StoreID
        Dim SalesArray(DayDiff) As Double

        ' On success SalesArray holds one total per day, with index 0 for the start date.
        Dim GotData As Boolean = HandLAPI.GetSalesData(Cloud.Session.modSession.Username, HandLUsername, HandLPassword, HandLStoreID, Not _comodFiles.SiteSettings.UseSales, DateTimePicker1.Value.Date, DayDiff, SalesArray, StrMessage)

        ' A failed call binds a table with no columns.
        If GotData Then

            DT.Columns.Add("Sale Date", GetType(Date))
            DT.Columns.Add("Total Amount", GetType(Double))

            Try

                For CNT As Integer = 0 To DayDiff
                    DT.Rows.Add(New Object() {DateTimePicker1.Value.Date.AddDays(CNT), Math.Round(SalesArray(CNT), 2)})
                Next

            Catch ex As Exception

            End Try

        End If

        DataGrid1.DataSource = DT

    End Sub

    ''' <summary>
    ''' Reads daily totals from the LOTS summary database. Errors from building the connection are
    ''' rethrown, while query and table errors are swallowed.
    ''' </summary>
    Public Sub LoadLOTSSales()

        Dim Cn As SqlConnection = Nothing
        Dim Servername As String
        Dim Database As String
        Dim User As String
        Dim StrError As String
        Dim DBName As String
        Dim M As String

        Dim SDA As SqlDataAdapter

        Dim DS As DataSet

        DT = New DataTable

        Cn = New SqlConnection()

        Try

            Database = "ETSummary"

            User = "<username>"

            Servername = _comodFiles.GlobalSettings.POSInterfaceSettings.ServerName

            Servername = Servername & "\<instance>"

            StrError = ""

            DBName = "ETSummary"

            Cn = New Utils().MakeSqlClientCon(Servername, Database, User, "<password>", "<option>", "", StrError)

            If Cn IsNot Nothing Then

                ' Each day's GST and goods totals come from range descriptions with the 'Summary
                ' 1: ' prefix removed and converted to a date. NetAmount is Total plus the day's
                ' summed surcharge, and TotalWithCommission adds a tenth of that: a total of 100
                ' with a surcharge of 10 gives 110 and 121.
                M = "Select Convert(date,black) as SaleDate,ISNULL(Goods_Sold_Total_Amt,0) as GoodsSoldTotalAmt, " _
                & "ISNULL(Gst_Total_Amt,0) as GSTTotalAmt, ISNULL(Total,0) as Total,Sum(ISNULL(Surcharge_Amt,0)) as SurchargeAmt,(Total+Sum(ISNULL(Surcharge_Amt,0))) as NetAmount, (((Total+Sum(ISNULL(Surcharge_Amt,0)))/10)+Total+Sum(ISNULL(Surcharge_Amt,0))) as TotalWithCommission " _
                & "From Retail_Goods_sold a " _
                & "Left Join (SELECT CONVERT(date, REPLACE(lrr.Lots_Rep_Range_Type_Desc, 'Summary 1: ', '')) AS requested_range_date, " _
                & "SUM(ISNULL(lrrs.Gst_Total_Amt, 0)) as Gst_Total_Amt,SUM(ISNULL(lrrs.Goods_Sold_Total_Amt, 0)) as Goods_Sold_Total_Amt, " _
                & "SUM(lrrs.Goods_Sold_Total_Amt + lrrs.Gst_Total_Amt) AS Total " _
                & "FROM " & DBName & ".dbo.Lots_Rep_Range_Type lrr With (NoLock) " _
                & "LEFT OUTER JOIN " & DBName & ".dbo.Lots_Rep_Range_Sales lrrs WITH (NOLOCK) ON lrr.Lots_Rep_Range_Type_Code = lrrs.Lots_Rep_Range_Type_Code " _
                & "WHERE LOTS_Trans_Type_code = 'Total         ' " _
                & "Group By CONVERT(date, REPLACE(lrr.Lots_Rep_Range_Type_Desc, 'Summary 1: ', '')) " _
                & ") as b " _
                & "On Convert(date,a.black,103) = b.requested_range_date " _
                & "Left Join (SELECT * FROM LotsWare.[dbo].[Fees_Tab] fees WITH (NOLOCK) " _
                & "WHERE Fee_Code = 'TIMES FEE') as c " _
                & "ON b.requested_range_date between c.Start_Date and c.End_Date " _
                & "Where CONVERT(date,a.black,103)>=@DateFrom " _
                & "AND CONVERT(date,a.black,103)<=@DateTo " _
                & "Group BY convert(date,black),Goods_Sold_Total_Amt,Gst_Total_Amt,Total Order By convert(date,black)"

                SDA = New SqlDataAdapter(M, Cn)

                SDA.SelectCommand.Parameters.AddWithValue("@DateFrom", DateTimePicker1.Value.Date)
                ' The upper bound is the day after the end picker, and the comparison is
                ' inclusive, so rows for that next day are included as well.
                SDA.SelectCommand.Parameters.AddWithValue("@DateTo", DateTimePicker2.Value.AddDays(1).Date)

                DS = New DataSet

                Try

                    SDA.Fill(DS, "SalesLineItems")

                Catch ex As Exception

                    ' A failed fill closes the connection and carries on. The DS.Tables(0) access
                    ' below then throws into the next Catch, leaving DT as the empty table.
                    If Cn.State = ConnectionState.Open Then

                        Cn.Close()

                    End If

                End Try

                Try

                    ' Set the Column Names (Headers) for the dataGridView.
                    With DT
                        ' Every added column gets the type of Caption, which is String.
                        For CNTT As Integer = 0 To DS.Tables(0).Columns.Count - 1

                            .Columns.Add(DS.Tables(0).Columns(CNTT).Caption, DS.Tables(0).Columns(CNTT).Caption.GetType)

                        Next
                    End With

                    ' When the fill succeeded, DT becomes the filled table itself, with the
                    ' query's own column types.
                    DT = DS.Tables("SalesLineItems")

                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception

            ' Rethrown errors escape this method before DataGrid1 is rebound.
            Throw

        End Try

        ' Closes the connection only when it is still open.
        If Cn IsNot Nothing AndAlso Cn.State = ConnectionState.Open Then

            Cn.Close()

        End If

        DataGrid1.DataSource = DT

    End Sub

#End Region

    ''' <summary>
    ''' Writes the column names, each followed by a comma, then one line per row in the same form.
    ''' Null cells become empty fields. Columns A and B with the row (1, null) give "A,B," then
    ''' "1,,". Values use ToString, so dates and numbers follow the current culture.
    ''' </summary>
    Private Function GetCSV(ByVal TabData As DataTable) As String

        Dim StrRet As String = ""

        ' This local hides the DT field, so the method reads only the table passed in.
        Dim DT As DataTable = TabData

        ' Headers are included in the CSV export

        Dim HeadColsCount As Integer = DT.Columns.Count - 1

        Dim RowCount As Integer

        Dim TotalRows As Integer

        For CntheadRow As Integer = 0 To HeadColsCount

            StrRet += DT.Columns(CntheadRow).ColumnName + ","

        Next

        StrRet += Environment.NewLine

        TotalRows = DT.Rows.Count - 1


        ' loop through the table columns

        Dim ColCount As Integer

        Dim ColTotalCount As Integer

        For RowCount = 0 To TotalRows

            ColTotalCount = DT.Columns.Count

            For ColCount = 0 To ColTotalCount - 1

                If Not IsDBNull(DT.Rows(RowCount)(ColCount)) Then

                    StrRet += DT.Rows(RowCount)(ColCount).ToString() + ","

                Else

                    ' A blank separator row from the Ralderex summary becomes a line of commas
                    ' only.
                    StrRet += "" + ","

                End If

            Next

            StrRet += Environment.NewLine

        Next

        Return StrRet

    End Function

    ''' <summary>
    ''' Writes Content to Path, replacing any existing file, and returns True. On failure it shows
    ''' the error unless ExceptionToo is True, then returns False.
    ''' </summary>
    Private Function WriteFile(ByVal Path As String, ByVal Content As String, Optional ByVal ExceptionToo As Boolean = False) As Boolean
        Try

            Dim sw As New System.IO.StreamWriter(Path)
            sw.Write(Content)
            sw.Flush()
            sw.Close()
            Return True

        Catch ex As Exception
            If ExceptionToo = False Then
                Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Keeps the end picker after the start picker. If the start moves to the 10th while the end
    ''' shows the 8th, the end becomes the 11th. Only changes to the start picker are checked.
    ''' </summary>
    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        If DateTimePicker2.Value > DateTimePicker1.Value Then Exit Sub

        DateTimePicker2.Value = DateTimePicker1.Value.AddDays(1)
    End Sub

    Private Sub frmSales_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skips skinning and settings access while the form is shown in the designer.
        If Global.ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        Global.Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' The box shows only when LocOpts.SalesType is RALDEREX. btnGo reads it only when
        ' POSInterfaceSettings.PosInterfaceType is RALDEREX, and the two settings are read
        ' separately.
        chkFullSalesData.Visible = (_comodFiles.LocOpts.SalesType = modEnums.enmSalesType.RALDEREX)

    End Sub

    ''' <summary>
    ''' Holds one Ralderex transaction for the summary grid. The parameterless constructor, used by
    ''' LoadRalderexSales, stores values as set. The full constructor rounds each amount to two
    ''' places, so 3.14159 becomes 3.14.
    ''' </summary>
    Public Class clsRalderexData

        Public SaleDate As Date
        ''' <summary>
        ''' Set by LoadRalderexSales as hours, minutes and seconds joined by colons, without zero
        ''' padding.
        ''' </summary>
        Public SaleTime As String
        Public GrossSales As Double
        Public GST As Double
        Public SalesDiscount As Double
        Public NetSales As Double
        ''' <summary>
        ''' Summed from field 6 of every line of the transaction.
        ''' </summary>
        Public CostOfGoods As Double
        ''' <summary>
        ''' Summed from field 4 of the lines whose field 2 equals 1.
        ''' </summary>
        Public Rounding As Double

        Public Sub New()

        End Sub

        Public Sub New(ByVal SaleDate As Date, ByVal SaleTime As String, ByVal GrossSales As Double, ByVal GST As Double, ByVal SalesDiscount As Double, ByVal NetSales As Double, ByVal CostOfGoods As Double, ByVal Rounding As Double)

            Me.SaleDate = SaleDate
            Me.SaleTime = SaleTime
            Me.GrossSales = CDbl(Format(GrossSales, "0.00"))
            Me.GST = CDbl(Format(GST, "0.00"))
            Me.SalesDiscount = CDbl(Format(SalesDiscount, "0.00"))
            Me.NetSales = CDbl(Format(NetSales, "0.00"))
            Me.CostOfGoods = CDbl(Format(CostOfGoods, "0.00"))
            Me.Rounding = CDbl(Format(Rounding, "0.00"))

        End Sub

    End Class

End Class
End Namespace

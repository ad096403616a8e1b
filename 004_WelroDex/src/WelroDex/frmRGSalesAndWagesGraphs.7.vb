Imports C1.C1Report
Imports C1.Win.C1FlexGrid


Namespace WelroDex
Partial Public Class frmRGSalesAndWagesGraphs
    Inherits frmRGBaseReport




    ' Use a data table instead of a class so that this code template is not site specific - the data can be applied to any business sites.
    Private Sub LoadSalesAndWagesData()

        MakeLists()

        Dim lsDate As Date
        Dim leDate As Date

        lsDate = _dateRangeSelection.dtpStart.Value.Date
        leDate = _dateRangeSelection.dtpEnd.Value.Date

        Dim SalesAndWagesQueryTable As DataTable = BuildWagesTable(lsDate, leDate, False)

        Dim sDateLastYear As Date
        Dim eDateLastYear As Date

        ' AddYears keeps the same calendar day a year back, except 29 February, which becomes 28
        ' February.
        sDateLastYear = lsDate.AddYears(-1)
        eDateLastYear = leDate.AddYears(-1)

        Dim SalesAndWagesQueryTable_LY As DataTable = BuildWagesTable(sDateLastYear, eDateLastYear, True)
        Dim KeyColumns(1) As String
        KeyColumns(0) = "SiteCode"
        KeyColumns(1) = "Period"

        ' Last year's rows are brought into this year's table, so both years' figures sit in one
        ' table for the grouping below.
        CompilerShims.RosterHelpers.MergeTableData(SalesAndWagesQueryTable, SalesAndWagesQueryTable_LY, KeyColumns, KeyColumns)

        Dim view As DataView = SalesAndWagesQueryTable.DefaultView
        view.RowFilter = ""
        view.Sort = ("SiteName ASC, Period ASC")
        ' ToTable fixes the sorted order into a new table, so the loop below walks rows by site
        ' name, then period.
        SalesAndWagesQueryTable = view.ToTable

        If rdWeekly.Checked OrElse rdMonthly.Checked Then

            Dim X As Integer
            ' On an empty table this is -1, so the loop does not run.
            Dim Bookmark As Integer = SalesAndWagesQueryTable.Rows.Count - 1

            Dim StartDate As String
            Dim PeriodDate As Date
            Dim DayOfWeekNo As Integer

            For X = 0 To Bookmark

                ' Period must convert to a date with CDate before any relabelling.
                StartDate = CStr(SalesAndWagesQueryTable.Rows(X).Item("Period"))

                PeriodDate = CDate(StartDate)

                If rdWeekly.Checked Then

                    ' With Monday as the first day, Monday is 1 and Sunday is 7.
                    DayOfWeekNo = Weekday(PeriodDate, FirstDayOfWeek.Monday)
                    ' The label is the Sunday ending that week: a Wednesday (3) moves forward 4
                    ' days. Every day in one week gets the same label.
                    StartDate = PeriodDate.AddDays(7 - DayOfWeekNo).Date.ToString("dd/MMM/yyyy")

                ElseIf rdMonthly.Checked Then

                    StartDate = PeriodDate.ToString("") & "" & PeriodDate.ToString("")

                End If

                ' Rows sharing a relabelled period collapse into one group below, where their
                ' sales and wages are summed.
                SalesAndWagesQueryTable.Rows(X).Item("Period") = StartDate

            Next

        End If

        ' The graph table has the same columns as the query table.
        Dim GraphTable As DataTable = SalesAndWagesQueryTable.Clone()

        ' With no rows, the report table keeps its columns but stays empty.
        If SalesAndWagesQueryTable.Rows.Count > 0 Then

            ' Use VB Linq to group the data according to site and date - because it makes sense to graph/chart a day of data across a number of sites.
            Dim groupedData = (From row In SalesAndWagesQueryTable.AsEnumerable()
                               Group row By SiteCode = row.Item("SiteCode"), SiteName = row.Item("SiteName"), Period = row.Item("Period") Into Group
                               Order By SiteName, Period
                               Select SiteCode, SiteName, Period,
                                      Sales_TY = Group.Sum(Function(r) CDec(r.Item("Sales (This Year) $"))),
                                      TotalWages_TY = Group.Sum(Function(r) CDec(r.Item("Wages (This Year) $"))),
                                      Sales_LY = Group.Sum(Function(r) CDec(r.Item("Sales (Last Year) $"))),
                                      TotalWages_LY = Group.Sum(Function(r) CDec(r.Item("Wages (Last Year) $")))).ToList()

            ' Cycle through the grouped data and place the data in a simple data row.
            For Each Grp In groupedData

                ' Create a new data row
                Dim GraphRecord As DataRow = GraphTable.NewRow()

                ' Put the store information in the data row.
                GraphRecord.Item("SiteCode") = Grp.SiteCode
                GraphRecord.Item("Store") = Grp.SiteName

                ' Insert the period description.
                GraphRecord.Item("Period") = Grp.Period

                GraphRecord.Item("Sales (This Year) $") = Grp.Sales_TY
                GraphRecord.Item("Wages (This Year) $") = Grp.TotalWages_TY
                ' Skips division by zero. When sales are zero, the percentage keeps the column
                ' default. Wages 2,500 on sales 10,000 gives 25.
                If Grp.Sales_TY > 0 Then
                    GraphRecord.Item("Wages/Sales (This Year) %") = Format(100 * Grp.TotalWages_TY / Grp.Sales_TY, "")
                End If

                GraphRecord.Item("Sales (Last Year) $") = Grp.Sales_LY
                GraphRecord.Item("Wages (Last Year) $") = Grp.TotalWages_LY
                If Grp.Sales_LY > 0 Then
                    GraphRecord.Item("Wages/Sales (Last Year) %") = Format(100 * Grp.TotalWages_LY / Grp.Sales_LY, "")
                End If

                ' finally insert the data row into the data table
                GraphTable.Rows.Add(GraphRecord)

            Next

        End If

        _reportTable = GraphTable

    End Sub


    ' Use a data table instead of a class so that this code template is not site specific - the data can be applied to any business sites.
    Private Function BuildGraphColumns(Pivot As Boolean) As DataTable

        Dim graphtable As New DataTable

        Dim columns As DataColumnCollection = graphtable.Columns

        columns.Add("SiteCode")
        columns.Add("Store")

        ' The Period column is the bar grouping on the graph  
        columns.Add("Period")

        ' Only one year's set of sales and wages columns goes into each table.
        If Pivot = True Then
            columns.Add("Sales (Last Year) $", GetType(Decimal)).DefaultValue = 0
            columns.Add("Wages (Last Year) $", GetType(Decimal)).DefaultValue = 0
            columns.Add("Wages/Sales (Last Year) %", GetType(String)).DefaultValue = 0
        Else
            ' This data is not included in the bar packed graphs - 
            ' but can be used to check that the last weeks data and this year's weeks data are correct. 
            columns.Add("Sales (This Year) $", GetType(Decimal)).DefaultValue = 0
            columns.Add("Wages (This Year) $", GetType(Decimal)).DefaultValue = 0
            columns.Add("Wages/Sales (This Year) %", GetType(String)).DefaultValue = 0
        End If

        columns = Nothing

        Return graphtable

    End Function

End Class
End Namespace

' Builds and fills the in-memory table behind a sales report. MakeDataTable must run first. It
' creates SportalTable with descriptive columns and one Single column per day, week-ending date or
' month-ending date in the selected range. It also adds week total columns for daily ranges and a
' Total column. It records in _lookupLists which columns feed each total. AddToTable then finds or
' creates the row for a site, department, row name and row number, and adds a value into the
' column for one date.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGSalesAndWages
    Inherits frmRGBaseReport

    ''' <summary>
    ''' WeekEndson is compared with the start of each formatted column name, so it must match the
    ''' abbreviated day name that "ddd" produces.
    ''' </summary>
    Public Sub MakeDataTable(Optional ByVal WeekEndson As String = "Sun")
        Dim DS As DataTable
        Dim i As Integer
        Dim DoRateColumns As Boolean
        Dim ColumnNames As List(Of String)
        Dim GCL As List(Of String)
        Dim DateList As List(Of Date)
        Dim Period As frmRGDateRangeOrPeriodSelection.ePeriodType
        Dim dc As Long
        Dim DiffWk As Long
        Dim DiffDay As Long
        Dim od As Long
        Dim dd As Date
        Dim DiffM As Long
        Dim mc As Long
        Dim md As Date
        Dim ew As String
        Dim cn As String

        SportalTable = New DataTable
        _lookupLists = New SortedList(Of String, List(Of String))

        DS = SportalTable
        DS.Columns.Add("SiteName")
        DS.Columns.Add("Dept")
        DS.Columns.Add("RowName")

        i = 1
        DoRateColumns = False
        ColumnNames = New List(Of String)
        GCL = New List(Of String)
        DateList = New List(Of Date)
        Period = _dateRangeSelection.DatePeriodType

        'Add date columns
        Select Case Period
            Case frmRGDateRangeOrPeriodSelection.ePeriodType.Day
                ' The count is inclusive, so a start on the 1st and an end on the 7th gives 6 and
                ' the loop adds seven days. A start after the end adds none.
                DiffDay = DateDiff(DateInterval.Day, _dateRangeSelection.dtpStart.Value.Date, _dateRangeSelection.dtpEnd.Value.Date, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                dc = 0
                Do While dc <= DiffDay
                    DateList.Add(_dateRangeSelection.dtpStart.Value.AddDays(dc))
                    dc = dc + 1
                Loop
            Case frmRGDateRangeOrPeriodSelection.ePeriodType.Week
                'Add Week Columns
                DiffWk = DateDiff(DateInterval.Day, _dateRangeSelection.dtpStart.Value.Date, _dateRangeSelection.dtpEnd.Value.Date, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                od = 0
                Do While od <= DiffWk
                    ' Every day in the range goes through EOWDate, and only distinct results are
                    ' kept, so days that share a week-ending date produce one column.
                    dd = _reportHelper.EOWDate(_dateRangeSelection.dtpStart.Value.AddDays(od))
                    If Not DateList.Contains(dd) Then
                        DateList.Add(dd)
                    End If
                    od = od + 1
                Loop
            Case frmRGDateRangeOrPeriodSelection.ePeriodType.Month
                DiffM = DateDiff(DateInterval.Day, _dateRangeSelection.dtpStart.Value.Date, _dateRangeSelection.dtpEnd.Value.Date, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
                mc = 0
                Do While mc <= DiffM
                    ' Walks day by day like the week case, keeping each distinct month-ending date
                    ' once.
                    md = _reportHelper.EOMDate(_dateRangeSelection.dtpStart.Value.AddDays(mc))
                    If Not DateList.Contains(md) Then
                        DateList.Add(md)
                    End If
                    mc = mc + 1
                Loop
        End Select

        For Each DateCol As Date In DateList
            ' Reset for each date, so after the loop it is True only if the last date closed a
            ' week.
            DoRateColumns = False
            ' AddToTable builds the same string to find the cell, so both formats must stay
            ' identical.
            cn = Format(DateCol, "ddd dd/MM/yyyy")
            DS.Columns.Add(cn, GetType(System.Single))
            ColumnNames.Add(cn)

            'Add week ending total after the last day of each week
            If cn.StartsWith(WeekEndson) AndAlso _dateRangeSelection.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Day Then
                ew = "WeekEnding" & i.ToString & " Total"
                SportalTable.Columns.Add(ew, GetType(System.Single))
                i = i + 1
                DoRateColumns = True
                ' A copy is stored because ColumnNames is cleared next and reused for the
                ' following week.
                Dim DoColNames As New List(Of String)
                DoColNames.AddRange(ColumnNames)
                _lookupLists.Add(ew, DoColNames)
                ColumnNames.Clear()
                GCL.Add(ew)
            ElseIf _dateRangeSelection.DatePeriodType <> frmRGDateRangeOrPeriodSelection.ePeriodType.Day Then
                ' In Week or Month mode, each date column feeds the grand total directly.
                GCL.Add(cn)
            End If
        Next

        'Add the last part week
        If Not DoRateColumns AndAlso _dateRangeSelection.DatePeriodType = frmRGDateRangeOrPeriodSelection.ePeriodType.Day Then
            ew = "WeekEnding" & i.ToString & " Total"
            SportalTable.Columns.Add(ew, GetType(System.Single))
            i = i + 1
            DoRateColumns = True
            _lookupLists.Add(ew, ColumnNames)
            GCL.Add(ew)
        End If

        DS.Columns.Add("Total", GetType(System.Single))
        ' In Day mode GCL holds the week totals, and otherwise it holds the date columns.
        _lookupLists.Add("Total", GCL)
        DS.Columns.Add("Sitecode")
        DS.Columns.Add("RowNumber", GetType(System.Int32))

        DS = Nothing

    End Sub

    Public Sub AddToTable(ByVal Sitecode As String,
                          ByVal Sitename As String, ByVal Dept As String,
                          ByVal RowName As String,
                          ByVal DateCol As Date, ByVal Salesval As Single, ByVal RowEnum As clsSiteFiles.clSalesInfo.eSalesCols)
        Dim RowSearch As String
        Dim TS As DataTable
        Dim DataRow As DataRow
        Dim DateStr As String

        ' Values are trimmed before both the search and the store, so later calls match stored
        ' rows.
        Sitename = Sitename.Trim()
        Dept = Dept.Trim()
        RowName = RowName.Trim()

        ' Each value passes through EscapeSql and Squote before going into the DataTable.Select
        ' filter.
        RowSearch = "Sitename = " + _reportHelper.Squote(_reportHelper.EscapeSql(Sitename))
        RowSearch = RowSearch + " and Dept = " + _reportHelper.Squote(_reportHelper.EscapeSql(Dept))
        RowSearch = RowSearch + " and RowName = " + _reportHelper.Squote(_reportHelper.EscapeSql(RowName))
        RowSearch = RowSearch + " and RowNumber = " + CInt(RowEnum).ToString

        'Find row 
        TS = SportalTable
        ' Only the first match is used.
        Dim dr As DataRow() = TS.Select(RowSearch)
        DateStr = Format(DateCol, "ddd dd/MM/yyyy")

        'Add row if not there
        If dr.Length = 0 Then
            DataRow = TS.NewRow
            TS.Rows.Add(DataRow)
            ' New cells start as DBNull, so the date cell is zeroed before adding.
            DataRow(DateStr) = 0
        Else
            DataRow = dr(0)
            If IsDBNull(DataRow(DateStr)) Then
                DataRow(DateStr) = 0
            End If
        End If

        DataRow.Item("SiteName") = Sitename
        DataRow.Item("Sitecode") = Sitecode
        DataRow.Item("Dept") = Dept
        DataRow.Item("RowName") = RowName
        DataRow.Item("RowNumber") = RowEnum

        ' Repeated calls accumulate, so 10.5 then 4 gives 14.5. DateCol must land on a column that
        ' MakeDataTable created, such as a week-ending date in Week mode.
        DataRow(DateStr) = DataRow(DateStr) + Salesval

        TS = Nothing

    End Sub


End Class

End Namespace

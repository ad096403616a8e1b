' Recalculates sales-per-labour-hour figures in the sales grid by calling _calSalesPerLabourHrs
' once per target column. The targets are the passed actual column and one other column, plus two
' budget columns when the roster is fortnightly. With site-level sales by department, that set
' runs for a start row and again for a row past all department blocks. Otherwise it runs once from
' row zero.
Imports System.Data.SqlClient
Imports SolriNia.Core


Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

#Region "Public Methods"

#End Region

#Region "Private Methods and Functions"

    Private Sub _RecalSalesPerLabourHrs(ByVal TopRowIndex As Integer, SalesLineOffset As Integer, LaburHrsLineOffset As Integer, PCLineOffset As Integer, Actual_ColIndex As Integer)

        ' Column indexes are looked up late-bound through CallByName on grdSales.Cols, with member
        ' and argument names taken from the string table, so a wrong name only fails at run time.
        Dim budgetColIndex = CallByName(grdSales.Cols, StringResources2.StringTable.GetMessageText(16690), CallType.Get, StringResources2.StringTable.GetMessageText(522296))
        Dim budgetColIndex2 = CallByName(grdSales.Cols, StringResources2.StringTable.GetMessageText(16690), CallType.Get, StringResources2.StringTable.GetMessageText(522338))
        Dim otherColIndex = CallByName(grdSales.Cols, StringResources2.StringTable.GetMessageText(16690), CallType.Get, StringResources2.StringTable.GetMessageText(181262))

        ' Need to calc both budget and actual all th way across
        If _comodFiles.SiteSettings.SiteLevelSalesByDepartment = True Then
            ' Moves the start up one row unless it is already zero, e.g. 5 becomes 4 and 0 stays
            ' 0.
            TopRowIndex = IIf(TopRowIndex > 0, TopRowIndex - 1, TopRowIndex)

            ' Equals the full span of department blocks, e.g. 3 departments at 10 lines each gives
            ' row 30.
            Dim lastRowIndex As Integer = LINES_PER_DEPARTMENT * _comodFiles.GarviDex.Departments.Count

            ' Calc Sales per Labour hour
            _calSalesPerLabourHrs(TopRowIndex, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, Actual_ColIndex)
            _calSalesPerLabourHrs(TopRowIndex, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, otherColIndex)
            ' The two budget columns are only recalculated for fortnightly rosters.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                _calSalesPerLabourHrs(TopRowIndex, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, budgetColIndex)
                _calSalesPerLabourHrs(TopRowIndex, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, budgetColIndex2)
            End If

            ' Same column set again, now for the row after all department blocks.
            _calSalesPerLabourHrs(lastRowIndex, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, Actual_ColIndex)
            _calSalesPerLabourHrs(lastRowIndex, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, otherColIndex)
            If _comodFiles.GarviDex.FortnightlyRoster Then
                _calSalesPerLabourHrs(lastRowIndex, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, budgetColIndex)
                _calSalesPerLabourHrs(lastRowIndex, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, budgetColIndex2)
            End If

        Else
            ' Calc Sales per Labour hour
            _calSalesPerLabourHrs(0, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, Actual_ColIndex)
            ' Without department breakdown TopRowIndex is ignored and the calculation always
            ' starts at row 0.
            _calSalesPerLabourHrs(0, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, otherColIndex)
            If _comodFiles.GarviDex.FortnightlyRoster Then
                _calSalesPerLabourHrs(0, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, budgetColIndex)
                _calSalesPerLabourHrs(0, SalesLineOffset, LaburHrsLineOffset, PCLineOffset, budgetColIndex2)
            End If

        End If

    End Sub
#End Region

End Class
End Namespace

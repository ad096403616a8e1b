Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGRosterHoursRENNEVEL
        Friend Shared Sub RemoveFilterRow3(ByVal target As Object)
            DirectCast(target, FlexGroupControl).RemoveFilterRow()
        End Sub
    End Class

    Partial Public Class frmRGIsuzujobCosting
        ''' <summary>
        ''' Whether the paid total may show: financials are visible to the user, the same check
        ''' GetData makes when it sums the paid values and adds their column.
        ''' </summary>
        Private Shared Function IsFlagSet() As Boolean
            Return CompilerShims.RosterHelpers.CanSeeFinancials()
        End Function
    End Class

    Partial Public Class frmRGConfirmedDays
        ''' <summary>
        ''' Adds one row of the confirmed-days report: the site (code and name), the department
        ''' ("" when the site closes days as a whole), the day (Nothing for a site with no
        ''' timesheets) and its status. The columns are made on the first row.
        ''' </summary>
        Private Sub AddRow(ByVal SiteCode As String, ByVal SiteName As String, ByVal Department As String, ByVal Day As Date?, ByVal Status As String)
            If TimeSheetDT.Columns.Count = 0 Then
                TimeSheetDT.Columns.Add("SiteCode", GetType(String))
                TimeSheetDT.Columns.Add("Site", GetType(String))
                TimeSheetDT.Columns.Add("Department", GetType(String))
                TimeSheetDT.Columns.Add("Date", GetType(Date))
                TimeSheetDT.Columns.Add("Status", GetType(String))
            End If
            Dim row As DataRow = TimeSheetDT.NewRow()
            row("SiteCode") = SiteCode
            row("Site") = SiteName
            row("Department") = Department
            row("Date") = If(Day.HasValue, CObj(Day.Value), DBNull.Value)
            row("Status") = Status
            TimeSheetDT.Rows.Add(row)
        End Sub
    End Class

End Class
End Namespace

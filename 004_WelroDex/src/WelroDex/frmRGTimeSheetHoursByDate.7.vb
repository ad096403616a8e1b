' Adds one time-sheet entry to the report table as a staff detail row and, when spreadsheet output
' is selected, also adds the site and department summary rows that go with it. Every row comes
' from getDataRowFromReportTable, keyed by an xlRowType and a code built from looked-up text
' joined to the site code and department. The same hours are passed to each summary row except the
' site blank row, which gets zeros. Some rows then have a range of value columns cleared or reset
' and their identifying columns rewritten.
Imports C1.C1Report
Imports WelroDex.frmRGTimeSheetHoursByDate


Namespace WelroDex
Partial Public Class frmRGTimeSheetHoursByDate

    Inherits frmRGBaseReport


    ' this procedure takes the information in row form and adds it to the report table

    Public Sub AddTimeSheetInfo(ByVal SiteCode As String, ByVal Sitename As String, ByVal StaffCode As String, ByVal Staffname As String, ByVal PayGroup As String, ByVal Department As String, ByVal WorkDate As Date, ByVal SplitRole As String, ByVal ColumnHours As Single, ByVal HoursWorked As Single, ByVal HoursPaid As Single, ByVal OTHours As Single, ByVal ColumnName As String)
        Dim xlColumn As Integer
        Dim xlColumnStart As Integer
        Dim xlColumnEnd As Integer
        Dim newRow As DataRow
        Dim DeptCode As String
        Dim DeptName As String
        Dim DeptText As String
        Dim sfcode As String = ""

        ' Lets the form process pending UI messages, since this method is called once per
        ' time-sheet entry and a long run would otherwise freeze the window.
        Application.DoEvents()

        ' The staff detail row is always requested first. If it comes back Nothing, the method
        ' exits and no site or department rows are added for this entry.
        newRow = getDataRowFromReportTable(xlRowType.StaffDetail, SiteCode, Sitename, StaffCode, Staffname, Department, PayGroup, SplitRole, WorkDate, ColumnHours, HoursWorked, HoursPaid, OTHours)
        If newRow Is Nothing Then Exit Sub

        ' Only spreadsheet output gets the summary rows. Other output stops after the staff detail
        ' row.
        If Not rdSpreadsheet.Checked Then Exit Sub

        ' add the site total rows

        DeptName = CStr(LookupValue(589578)) & Sitename
        DeptCode = CStr(LookupValue(589630)) & SiteCode
        DeptText = ""
        sfcode = ""

        newRow = getDataRowFromReportTable(xlRowType.SiteTotal, SiteCode, Sitename, DeptCode, DeptName, DeptText, sfcode, SplitRole, WorkDate, ColumnHours, HoursWorked, HoursPaid, OTHours)

        DeptName = ""
        DeptText = ""

        ' The blank row passes zero for all hours. BlankColumnValues then resets its value
        ' columns, and only the site identity columns are written back.
        newRow = getDataRowFromReportTable(xlRowType.SiteTotalBlank, SiteCode, Sitename, DeptCode, "", "", "", SplitRole, WorkDate, 0, 0, 0, 0)
        If newRow IsNot Nothing Then
            BlankColumnValues(newRow)
            newRow("Site Name") = Sitename
            newRow(CStr(LookupValue(588868))) = ""
            newRow("Dept") = CStr(LookupValue(589630)) & SiteCode
            newRow("Site Code") = SiteCode
            newRow(CStr(LookupValue(588846))) = ""
        End If

        ' add the totals row

        DeptName = CStr(LookupValue(34404)) & Department & CStr(LookupValue(589646))
        ' The DeptSS, DeptWL and DeptDiff rows are built from the same DeptCode and differ only in
        ' row type and DeptName. The blank row uses its own prefix.
        DeptCode = CStr(LookupValue(589666)) & SiteCode & CStr(LookupValue(25248)) & Department
        DeptText = Department
        sfcode = ""

        newRow = getDataRowFromReportTable(xlRowType.DeptSS, SiteCode, Sitename, DeptCode, DeptName, DeptText, sfcode, SplitRole, WorkDate, ColumnHours, HoursWorked, HoursPaid, OTHours)
        ' The bounds are column positions looked up by name, and the loop runs inclusively between
        ' them. If the end comes before the start, nothing is cleared.
        xlColumnStart = _reportTable.Columns.IndexOf(CStr(LookupValue(588846)))
        xlColumnEnd = _reportTable.Columns.IndexOf(CStr(LookupValue(588802)))
        If newRow IsNot Nothing Then
            For xlColumn = xlColumnStart To xlColumnEnd
                newRow(xlColumn) = DBNull.Value
            Next
            newRow("Site Name") = Sitename
            newRow(CStr(LookupValue(588868))) = DeptName
            newRow("Dept") = DeptCode
            newRow("Site Code") = SiteCode
            newRow(CStr(LookupValue(588846))) = ""
        End If

        DeptName = CStr(LookupValue(34404)) & Department & CStr(LookupValue(589686))
        DeptCode = CStr(LookupValue(589666)) & SiteCode & CStr(LookupValue(25248)) & Department
        DeptText = Department
        sfcode = ""

        ' Unlike the DeptSS and DeptDiff rows, this row has no columns cleared or rewritten, so it
        ' keeps whatever values getDataRowFromReportTable put there.
        newRow = getDataRowFromReportTable(xlRowType.DeptWL, SiteCode, Sitename, DeptCode, DeptName, DeptText, sfcode, SplitRole, WorkDate, ColumnHours, HoursWorked, HoursPaid, OTHours)

        DeptName = CStr(LookupValue(589716))
        DeptCode = CStr(LookupValue(589666)) & SiteCode & CStr(LookupValue(25248)) & Department
        DeptText = Department
        sfcode = ""

        ' The DeptDiff row gets the same column-range clearing and identity columns as the DeptSS
        ' row above.
        newRow = getDataRowFromReportTable(xlRowType.DeptDiff, SiteCode, Sitename, DeptCode, DeptName, DeptText, sfcode, SplitRole, WorkDate, ColumnHours, HoursWorked, HoursPaid, OTHours)
        If newRow IsNot Nothing Then
            xlColumnStart = _reportTable.Columns.IndexOf(CStr(LookupValue(588846)))
            xlColumnEnd = _reportTable.Columns.IndexOf(CStr(LookupValue(588802)))
            For xlColumn = xlColumnStart To xlColumnEnd
                newRow(xlColumn) = DBNull.Value
            Next
            newRow("Site Name") = Sitename
            newRow(CStr(LookupValue(588868))) = DeptName
            newRow("Dept") = DeptCode
            newRow("Site Code") = SiteCode
            newRow(CStr(LookupValue(588846))) = ""
        End If

        ' add blank line

        DeptName = ""
        DeptCode = CStr(LookupValue(589728)) & SiteCode & CStr(LookupValue(25248)) & Department
        DeptText = Department
        sfcode = ""

        newRow = getDataRowFromReportTable(xlRowType.DeptBlank, SiteCode, Sitename, DeptCode, DeptName, DeptText, sfcode, SplitRole, WorkDate, ColumnHours, HoursWorked, HoursPaid, OTHours)
        ' This is the last step, so exiting on Nothing only skips filling in the blank separator
        ' row.
        If newRow Is Nothing Then Exit Sub

        BlankColumnValues(newRow)
        newRow("Site Name") = Sitename
        newRow(CStr(LookupValue(588868))) = ""
        newRow("Dept") = DeptCode
        newRow("Site Code") = SiteCode
        newRow(CStr(LookupValue(588846))) = ""

    End Sub
End Class
End Namespace

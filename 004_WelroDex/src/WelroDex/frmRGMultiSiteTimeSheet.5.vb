' Merges one timesheet entry into the in-memory ReportTable, one row per site and staff member
' (optionally per department) and per work day or per timesheet period depending on the view mode.
' AddTimeSheet looks for a matching row. It reuses a single match or adds a new row with the
' identifying fields filled in. Entries for columns listed in ColumnHeadings2 write text into that
' column and stop there. All other entries add their hours and pay to the row totals and to the
' "<ColumnName>hours" and "<ColumnName>pay" columns where the table has them.
Imports WelroDex.ObsaTo
Imports C1.C1Pdf
Namespace WelroDex
Partial Public Class frmRGMultiSiteTimeSheet
  Inherits frmRGBaseReport
  Public Sub AddTimeSheet(ByVal Sitename As String, ByVal Staffname As String, ByVal PayrollCode As String, ByVal BaseRate As Single, ByVal Department As String, ByVal TSPeriod As String, _
                             ByVal Startdate As Date, ByVal EndDate As Date, ByVal WorkDay As String, ByVal WorkDate As Date, ByVal ColumnHours As Single, _
                             ByVal HoursWorked As Single, ByVal HoursPaid As Single, ByVal ColumnName As String, _
                             ByVal ColumnPay As Single, ByVal PayWorked As Single, ByVal PayPaid As Single, _
                             ByVal SiteCode As String, ByVal Rtype As Integer, _
                             ByVal StaffCode As String, ByVal PayGroup As String, Optional ByVal txtInfoOrNote As String = "")
    Dim DateFilter As String = ""
    Dim row As DataRow
    Dim ColumnH As String
    Dim ColumnP As String
    Dim SelectedRowCollection As DataRow()
    ' Lets the form process pending window messages between entries.
    Application.DoEvents()
    ' The filter is built for DataTable.Select, and the conditions added below narrow it to the
    ' row this entry belongs to.
    DateFilter = "Sitecode=" & LookupHelper.Squote(SiteCode) & " and StaffCode=" & LookupHelper.Squote(LookupHelper.EscapeSql(StaffCode))
    If chkIncDept.Checked Then
      DateFilter = DateFilter & " and Department=" & LookupHelper.Squote(Department)
    End If
    ' Replaces the passed-in TSPeriod with a label of the form "dd/MM/yyyy - dd/MM/yyyy" from the
    ' two dates. New rows store this label, and the summary filter matches on it.
    TSPeriod = Format(Startdate, "dd/MM/yyyy") & " - " & Format(EndDate, "dd/MM/yyyy")
    If Viewmode = eViewMode.Detailed Then
      ' DataTable.Select expects date literals wrapped in # characters.
      DateFilter = DateFilter & " and Startdate=#" & Format(WorkDate, "MMM-dd-yyyy") & "#"
      DateFilter = DateFilter & " and Workday='" & WorkDay & "'"
    Else
      DateFilter = DateFilter & " and Timeperiod='" & TSPeriod & "'"
    End If
    SelectedRowCollection = ReportTable.Select(DateFilter)
    row = Nothing
    ' For example, a ColumnName of "Overtime" targets the columns "Overtimehours" and
    ' "Overtimepay".
    ColumnH = ColumnName & "hours"
    ColumnP = ColumnName & "pay"
    '
    If SelectedRowCollection.Length = 1 And Rtype > 0 Then
      row = SelectedRowCollection(0)
      row.Item("Rtype") = Rtype
      If ColumnHeadings2.Contains(ColumnName) Then
        If IsDBNull(row.Item(ColumnName)) Then row.Item(ColumnName) = ""
      Else
        If ReportTable.Columns.Contains(ColumnH) Then
          If IsDBNull(row.Item(ColumnH)) Then row.Item(ColumnH) = 0
        End If
        If ReportTable.Columns.Contains(ColumnP) Then
          If IsDBNull(row.Item(ColumnP)) Then row.Item(ColumnP) = 0
        End If
      End If
      ' Null totals become 0 so that the += additions below start from a number. This matters for
      ' rows first created by a text entry, which leaves these totals unset.
      If IsDBNull(row.Item("HoursWorked")) Then row.Item("HoursWorked") = 0
      If IsDBNull(row.Item("HoursPaid")) Then row.Item("HoursPaid") = 0
      If IsDBNull(row.Item("PayWorked")) Then row.Item("PayWorked") = 0
      If IsDBNull(row.Item("PayPaid")) Then row.Item("PayPaid") = 0
    Else 'New One
      row = ReportTable.NewRow
      If Not ColumnHeadings2.Contains(ColumnName) Then
        row.Item("HoursWorked") = 0
        row.Item("HoursPaid") = 0
        row.Item("PayWorked") = 0
        row.Item("PayPaid") = 0
        If ReportTable.Columns.Contains(ColumnH) Then row.Item(ColumnH) = 0
        If ReportTable.Columns.Contains(ColumnP) Then row.Item(ColumnP) = 0
      End If
      row.Item("Sitename") = Sitename
      row.Item("Sitecode") = SiteCode
      row.Item("StaffCode") = StaffCode
      row.Item("Staffname") = Staffname
      row.Item("Startdate") = Startdate
      row.Item("EndDate") = EndDate
      row.Item("Workday") = WorkDay
      row.Item("WorkDate") = WorkDate
      ' PayGroup is only filled when the pay group option is ticked.
      If chkshowPayGroup.Checked Then row.Item("PayGroup") = PayGroup
      row.Item("Rtype") = Rtype
      row.Item("Timeperiod") = TSPeriod
      row.Item("Department") = Department
      row.Item("BaseRate") = BaseRate
      ReportTable.Rows.Add(row)
    End If
    'Text columns
    If ColumnHeadings2.Contains(ColumnName) Then
      ' Other text columns keep only the latest value. Notes collect every value by plain
      ' concatenation, with nothing added between them.
      If ColumnName <> "Notes" Then
        row.Item(ColumnName) = txtInfoOrNote
      ElseIf IsDBNull(row.Item("Notes")) Then
        row.Item("Notes") = txtInfoOrNote
      Else
        row.Item("Notes") += txtInfoOrNote
      End If
      ' Text entries never change hours or pay.
      Exit Sub
    End If
    'Update calculation
    row.Item("HoursWorked") += HoursWorked
    row.Item("HoursPaid") += HoursPaid
    row.Item("PayWorked") += PayWorked
    row.Item("PayPaid") += PayPaid
    If ReportTable.Columns.Contains(ColumnH) Then
      row.Item(ColumnH) += ColumnHours
    End If
    If ReportTable.Columns.Contains(ColumnP) Then
      row.Item(ColumnP) += ColumnPay
    End If
    ' Code ends up holding the payroll code of the last entry merged into the row.
    If chkShowPayrollCode.Checked Then row.Item("Code") = PayrollCode
  End Sub
End Class
End Namespace

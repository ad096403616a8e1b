' Builds and fills the in-memory table behind an accruals report, in one of two layouts chosen by
' a radio button. In the by-site layout each accrual becomes its own row, with the accrual named
' in a type column. In the by-group layout each staff member at a site gets one row, with a column
' for each accrual name found across the pay groups. MakeDatatable must run before AddAccrualRow,
' because rows are written into the columns it creates. Both methods read the same checkboxes and
' financial-visibility check, so those settings must not change between the calls.
Imports WelroDex.clGroups

Namespace WelroDex
Partial Public Class frmRGAccruals
    Inherits WelroDex.frmRGBaseReport

#Region "Datatable functions"

    Public Sub MakeDatatable()
        AccrualTable = New DataTable
        ' AccrualNames is filled only in the by-group layout. Clearing it here, along with
        ' replacing the table, stops columns from an earlier run carrying over.
        AccrualNames.Clear()
        Call LoadPayGroupsForSites() 'call this method to refill the PayGroups collection

        If rdAcrrualsUnder.Checked Then 'by site
            With AccrualTable
                .Columns.Add("Site Name")
                .Columns.Add("Staff Name")
                ' Cost columns need both the checkbox and the financials check. AddAccrualRow
                ' tests the same pair before writing to them.
                If chkIncludeEstimatedCost.Checked AndAlso CompilerShims.RosterHelpers.CanSeeFinancials() Then
                    .Columns.Add("Base Rate", GetType(Single))
                End If
                .Columns.Add("Department")
                .Columns.Add("Accrual Type")
                .Columns.Add("Total Mins", GetType(Single))
                If chkIncludeEstimatedCost.Checked AndAlso CompilerShims.RosterHelpers.CanSeeFinancials() Then
                    .Columns.Add("Accrual Value", GetType(Single))
                End If
                .Columns.Add("Adj date", GetType(Date))
                ' The transaction columns exist only while this box is ticked. AddAccrualRow
                ' checks the same flag before filling them.
                If chkShowTransactions.Checked Then
                    .Columns.Add("Adj description")
                    .Columns.Add("Adj Value", GetType(Single))
                End If
                .Columns.Add("Booked hrs", GetType(Single))
                .Columns.Add("Term date", GetType(Date))
                ' In the by-group layout these two key columns are how AddAccrualRow finds an
                ' existing row to merge into.
                .Columns.Add("pay_site_code")
                .Columns.Add("Staff Code")
            End With
        Else 'by group
            Dim grp As clGroups
            Dim pg As clPayGroup
            Dim c, accrualcodeM As Integer
            Dim colname As String

            With AccrualTable
                .Columns.Add("Site Name")
                .Columns.Add("Staff Name")
                If chkIncludeEstimatedCost.Checked AndAlso CompilerShims.RosterHelpers.CanSeeFinancials() Then
                    .Columns.Add("Base Rate", GetType(Single))
                End If
                .Columns.Add("Department")
                .Columns.Add("Adj date", GetType(Date))
                For Each grp In GroupList.Values
                    ' Only the pay group in effect right now contributes columns.
                    pg = grp.At(Now)
                    For c = 0 To pg.Groups.Count - 1
                        For accrualcodeM = 0 To pg.Groups(c).Accruals.Count - 1
                            colname = pg.Groups(c).Accruals(accrualcodeM).Name
                            ' Accrual names that repeat across groups share one column. For
                            ' example, if two groups both have "Annual Leave", the table gets one
                            ' "Annual Leave" column, one value column and one "Annual Leave -
                            ' Booked hrs" column.
                            If .Columns.IndexOf(colname) < 0 Then
                                .Columns.Add(colname, GetType(Single))
                                AccrualNames.Add(colname)
                                If chkIncludeEstimatedCost.Checked AndAlso CompilerShims.RosterHelpers.CanSeeFinancials() Then
                                    .Columns.Add(colname & " - Value", GetType(Single))
                                End If
                            End If
                            ' The booked-hours column is checked on its own, so it is added once
                            ' per name like its partner.
                            colname = colname & " - Booked hrs"
                            If .Columns.IndexOf(colname) < 0 Then
                                .Columns.Add(colname, GetType(Single))
                            End If
                        Next
                    Next
                Next
                If chkIncludeEstimatedCost.Checked AndAlso CompilerShims.RosterHelpers.CanSeeFinancials() Then
                    .Columns.Add("Total Value", GetType(Single))
                End If
                .Columns.Add("Term date", GetType(Date))
                .Columns.Add("pay_site_code")
                .Columns.Add("Staff Code")
            End With
        End If
    End Sub

    ''' <summary>
    ''' In the by-site layout each call appends a row. In the by-group layout each call merges one
    ''' accrual type into the single row for its site and staff pair.
    ''' </summary>
    Public Sub AddAccrualRow(ByVal SiteCode As String, ByVal StaffCode As String, ByVal StaffName As String, _
                           ByVal BaseRate As Single, ByVal SiteName As String, ByVal Department As String, _
                           ByVal AccrualType As String, ByVal TotalMins As Single, ByVal AccrualValue As Single, _
                           ByVal BookedMins As Single, Optional ByVal AdjustmentDate As Date = #1/1/1900#, _
                           Optional ByVal AdjustmentDescription As String = "", Optional ByVal AdjustmentValue As Single = 0.0, Optional ByVal TermDate As Date = #1/1/1900#)

        If rdAcrrualsUnder.Checked Then 'by site
            Dim row As DataRow = AccrualTable.NewRow
            row.Item("pay_site_code") = SiteCode
            row.Item("Staff Code") = StaffCode
            row.Item("Site Name") = SiteName
            row.Item("Department") = Department
            row.Item("Staff Name") = StaffName
            ' When no date is passed, the 1/1/1900 default is stored as it stands. Term date, by
            ' contrast, is left empty when it has that value.
            row.Item("Adj date") = AdjustmentDate
            If chkShowTransactions.Checked AndAlso AdjustmentDescription <> "" Then
                row.Item("Adj description") = AdjustmentDescription
                row.Item("Adj Value") = AdjustmentValue
            End If
            If chkIncludeEstimatedCost.Checked AndAlso CompilerShims.RosterHelpers.CanSeeFinancials() Then
                row.Item("Base Rate") = BaseRate
                row.Item("Accrual Value") = AccrualValue
            End If
            row.Item("Accrual Type") = AccrualType
            row.Item("Total Mins") = TotalMins
            ' Booked minutes are stored as hours, so 90 minutes becomes 1.5.
            row.Item("Booked hrs") = BookedMins / 60
            If TermDate <> #1/1/1900# Then
                row.Item("Term date") = TermDate
            End If

            AccrualTable.Rows.Add(row)
        Else 'by group
            Dim grouprow As DataRow = Nothing
            Dim r As Integer
            ' The scan covers every row, so the cost of each call grows with the table. If several
            ' rows match, the last one wins.
            For r = 0 To AccrualTable.Rows.Count - 1
                If AccrualTable.Rows(r).Item("pay_site_code") = SiteCode And AccrualTable.Rows(r).Item("Staff Code") = StaffCode Then
                    grouprow = AccrualTable.Rows(r)
                End If
            Next
            If grouprow Is Nothing Then
                grouprow = AccrualTable.NewRow
                ' The row is added before its fields are set. Those later assignments still reach
                ' the table because the same DataRow object is being filled.
                AccrualTable.Rows.Add(grouprow)
            End If

            grouprow.Item("pay_site_code") = SiteCode
            grouprow.Item("Staff Code") = StaffCode
            grouprow.Item("Site Name") = SiteName
            grouprow.Item("Department") = Department
            grouprow.Item("Staff Name") = StaffName
            ' Each call overwrites these shared fields, so the row keeps the values from the last
            ' call.
            grouprow.Item("Adj date") = AdjustmentDate
            If chkIncludeEstimatedCost.Checked AndAlso CompilerShims.RosterHelpers.CanSeeFinancials() Then
                grouprow.Item("Base Rate") = BaseRate
                ' AccrualType must match a column name built in MakeDatatable, or the DataRow
                ' indexer throws.
                grouprow.Item(AccrualType & " - Value") = AccrualValue
                ' Total Value starts as DBNull, so the first accrual sets it and later ones add to
                ' it. For example, 100 then 50 gives 150.
                If IsDBNull(grouprow.Item("Total Value")) Then
                    grouprow.Item("Total Value") = AccrualValue
                Else
                    grouprow.Item("Total Value") += AccrualValue
                End If
            End If
            If TermDate <> #1/1/1900# Then
                grouprow.Item("Term date") = TermDate
            End If
            ' The minutes for a type are assigned, not added, so a second call for the same type
            ' replaces the first.
            grouprow.Item(AccrualType) = TotalMins
            grouprow.Item(AccrualType & " - Booked hrs") = BookedMins / 60
        End If

    End Sub
#End Region

End Class
End Namespace

' Builds and fills rows of a timesheet hours-by-date report held in _reportTable.
' getDataRowFromReportTable takes one timesheet entry, picks a per-date column from which role
' lists its split role belongs to, finds or creates the target row, and adds the hours to that
' column and to running total columns. Department header and summary rows get row numbers derived
' from the department's position in _departmentList. BlankColumnValues clears a row apart from its
' department. Both role-list fields must be filled before the function runs, because it calls
' Contains on them for every entry.
Namespace WelroDex
Partial Public Class frmRGTimeSheetHoursByDate
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Split role names whose hours are written to the per-date pay column, using HoursPaid instead
    ''' of worked hours.
    ''' </summary>
    Private listSplitsThatHavePayColumn As List(Of String)
    ''' <summary>
    ''' Split role names whose ColumnHours are added to TOTAL_GREY on staff and site-total rows.
    ''' </summary>
    Private listGreyHeaders As List(Of String)

#Region "BlankColumns"
    ''' <summary>
    ''' Sets every column except the department column to DBNull. Column names are upper-cased
    ''' before the comparison, so the department column is kept only if ColumnID.DEPARTMENT is
    ''' itself upper case.
    ''' </summary>
    Public Sub BlankColumnValues(ByRef thisRow As DataRow)

        Dim thisColumn As Integer

        For thisColumn = 0 To _reportTable.Columns.Count - 1
            If _reportTable.Columns.Item(thisColumn).ColumnName.ToUpper() <> ColumnID.DEPARTMENT Then
                thisRow.Item(thisColumn) = DBNull.Value
            End If
        Next
    End Sub
#End Region

#Region "ConvertTableToReportTable"

    Public Function getDataRowFromReportTable(ByVal RowType As xlRowType, _
                                              ByVal SiteCode As String, ByVal SiteName As String, _
                                              ByVal StaffCode As String, ByVal StaffName As String, _
                                              ByVal Department As String, ByVal PayGroup As String, _
                                              ByVal SplitRole As String, ByVal WorkDate As Date, _
                                              ByVal ColumnHours As Single, ByVal HoursWorked As Single, _
                                              ByVal HoursPaid As Single, ByVal OTHours As Single) As DataRow
        ' if count > 1000 it will be a Split 

        Dim row As DataRow
        Dim xlRowsSelect As DataRow()
        Dim filterStr As String
        Dim Colcnt As Integer
        Dim rowNo As Integer
        Dim dateColStr As String
        Dim columnName As String = ""
        Dim columnValue As Single = 0
        Dim doesSplitGoInTotalColumn As Boolean
        Dim doesSplitGoInTotalColumnOnly As Boolean
        Dim isDiffSplit As Boolean
        Dim doesSplitGoInPayColumn As Boolean
        Dim isSplitSite As Boolean
        Dim isOvertimeSplit As Boolean
        Dim addHours As Boolean
        Dim DeptCnt As Integer
        Dim DeptSumCount As Integer

        ' The date prefix is joined to SLASH_HOURS and a column kind to form the name of the
        ' target column.
        dateColStr = MakeDateColStr(WorkDate)

        columnName = ""
        If HoursWorked <> 0 Then
            If SplitRole = "" Then
                doesSplitGoInTotalColumn = True
            Else
                doesSplitGoInTotalColumn = WorkedRoleNames.Contains(SplitRole)
            End If
        Else
            doesSplitGoInTotalColumn = False
        End If
        isSplitSite = DateHeaderNames.Contains(SplitRole)
        isDiffSplit = LeaveRoleNames.Contains(SplitRole)
        doesSplitGoInPayColumn = listSplitsThatHavePayColumn.Contains(SplitRole)

        columnValue = 0
        doesSplitGoInTotalColumnOnly = listGreyHeaders.Contains(SplitRole)
        isOvertimeSplit = _overtimeRoles.Contains(SplitRole)

        ' These checks run in order, so a later match replaces an earlier one: pay wins over
        ' difference, which wins over split site, which wins over delivered.
        If doesSplitGoInTotalColumn Then
            columnName = ColumnID.DELIVERED
            columnValue = HoursWorked
        End If

        If isSplitSite Then
            columnName = ColumnID.DELIVERED_BY_BRIDATO
            columnValue = ColumnHours
        End If

        If isDiffSplit Then
            columnName = ColumnID.DIFFERENCE
            columnValue = ColumnHours
        End If

        If doesSplitGoInPayColumn Then
            columnName = ColumnID.PAY
            columnValue = HoursPaid
        End If

        ' If no flag matched, the name is just the date prefix plus SLASH_HOURS. Any name the
        ' table lacks makes the function return Nothing without touching any row.
        columnName = dateColStr & ColumnID.SLASH_HOURS & columnName

        If Not _reportTable.Columns.Contains(columnName) Then
            Return Nothing
        End If

        addHours = True
        ' Rows are identified by site code plus ROWNO, and for staff rows also by staff code.
        ' Repeated calls for the same key therefore hit the same row and accumulate.
        filterStr = ColumnID.SITECODE & " = " & _queryUtils.Squote(SiteCode)
        rowNo = RowType

        ' Place the item in the correct position in the table.
        Select Case RowType
            Case 0
                filterStr = filterStr & " AND " & ColumnID.STAFFCODE & " = " & _queryUtils.Squote(StaffCode)
            Case xlRowType.SiteTotal
            Case xlRowType.DeptHeader, xlRowType.DeptBlank
                ' A department not yet in the list is added first so it gets a position. The
                ' offset is that position plus one, so an empty department gives offset 0. For
                ' example, with the department at index 2 and a RowType value of 5000, rowNo is 3
                ' * 1000 + 5 = 3005.
                DeptCnt = _departmentList.IndexOf(Department)
                If DeptCnt < 0 And Department <> "" Then
                    AddDeptToList(Department, Color.Black, Color.White)
                    DeptCnt = _departmentList.IndexOf(Department)
                End If
                DeptCnt = DeptCnt + 1
                rowNo = CInt(rowNo / 1000)
                rowNo = DeptCnt * 1000 + rowNo
                addHours = False
                ' Cleared so the summary row stores a blank department instead of the name.
                Department = ""
            Case xlRowType.DeptSS, xlRowType.DeptWL, xlRowType.DeptDiff
                DeptSumCount = _departmentList.IndexOf(Department)
                If DeptSumCount < 0 And Department <> "" Then
                    AddDeptToList(Department, Color.Black, Color.White)
                    DeptSumCount = _departmentList.IndexOf(Department)
                End If
                DeptSumCount = DeptSumCount + 1
                rowNo = CInt(rowNo / 1000)
                rowNo = (1 + _departmentList.IndexOf(Department)) * 1000 + rowNo
                Department = ""
                addHours = True
                ' Of the department summary kinds, only DeptWL accumulates hours.
                If RowType = xlRowType.DeptSS OrElse RowType = xlRowType.DeptDiff Then
                    addHours = False
                End If
            Case Else
                addHours = False
        End Select

        filterStr = filterStr & " AND " & ColumnID.ROWNO & " = " & rowNo.ToString()
        xlRowsSelect = _reportTable.Select(filterStr)
        ' The first matching row is reused. Otherwise a new row is appended and given its ROWNO,
        ' so the next lookup with the same filter finds it.
        If xlRowsSelect.Length <> 0 Then
            row = xlRowsSelect(0)
        Else
            row = _reportTable.NewRow()
            _reportTable.Rows.Add(row)
            row.Item(ColumnID.ROWNO) = rowNo
        End If

        row.Item(ColumnID.STAFFCODE) = StaffCode
        row.Item(ColumnID.SITECODE) = SiteCode
        row.Item(ColumnID.SITENAME) = SiteName

        ' A department header row is filled with column labels: each column between PAYGROUP and
        ' OVERALL_TOTAL gets the part of its own name before the first "|". It returns before any
        ' names or hours are written.
        If RowType = xlRowType.DeptHeader Then
            For Colcnt = _reportTable.Columns.IndexOf(ColumnID.PAYGROUP) + 1 To _reportTable.Columns.IndexOf(ColumnID.OVERALL_TOTAL) - 1
                row.Item(Colcnt) = _reportTable.Columns(Colcnt).ColumnName.Split("|"c)(0)
            Next
            Return row
        End If

        row.Item(ColumnID.STAFFNAME) = StaffName
        row.Item(ColumnID.DEPARTMENT) = Department
        row.Item(ColumnID.PAYGROUP) = PayGroup

        If addHours Then
            row.Item(columnName) = row.Item(columnName) + columnValue
        End If

        If addHours Then
            row.Item(ColumnID.OVERALL_TOTAL) = row.Item(ColumnID.OVERALL_TOTAL) + columnValue
        End If

        ' This removal from ColumnNames happens even when addHours is False.
        If doesSplitGoInPayColumn Then
            If ColumnNames.Contains(columnName) Then
                ColumnNames.Remove(columnName)
            End If
        End If

        ' Per-kind totals are kept only on staff rows and site-total rows.
        If RowType = 0 OrElse RowType = xlRowType.SiteTotal Then
            If isSplitSite AndAlso addHours Then
                row.Item(ColumnID.TOTAL_SPLIT_SITE) = row.Item(ColumnID.TOTAL_SPLIT_SITE) + columnValue
            End If

            If isDiffSplit AndAlso addHours Then
                row.Item(ColumnID.TOTAL_DIFFERENCE) = row.Item(ColumnID.TOTAL_DIFFERENCE) + columnValue
            End If

            ' Overtime is split out of the delivered total. For example, 8 hours worked with 2
            ' overtime, and no other flag set, adds 6 to TOTAL_DELIVERED, 2 to TOTAL_OVERTIME and
            ' 8 to OVERALL_TOTAL.
            If doesSplitGoInTotalColumn AndAlso addHours Then
                row.Item(ColumnID.TOTAL_DELIVERED) = row.Item(ColumnID.TOTAL_DELIVERED) + (columnValue - OTHours)
                row.Item(ColumnID.TOTAL_OVERTIME) = row.Item(ColumnID.TOTAL_OVERTIME) + OTHours
            End If

            If doesSplitGoInPayColumn AndAlso addHours Then
                ' The pay total adds HoursPaid, as the date pay column does.
                row.Item(ColumnID.TOTAL_PAY) = row.Item(ColumnID.TOTAL_PAY) + HoursPaid
                ColumnNames.Remove(ColumnID.TOTAL_PAY)
            End If

            ' The grey total adds ColumnHours regardless of which value went into the date column.
            If doesSplitGoInTotalColumnOnly AndAlso addHours Then
                row.Item(ColumnID.TOTAL_GREY) = row.Item(ColumnID.TOTAL_GREY) + ColumnHours
            End If

            ' Overtime roles add paid hours, not worked hours, to their total.
            If isOvertimeSplit AndAlso addHours Then
                row.Item(ColumnID.TOTAL_OVERTIME_PAY) = row.Item(ColumnID.TOTAL_OVERTIME_PAY) + HoursPaid
            End If
        End If

        Return row

    End Function

#End Region
End Class
End Namespace

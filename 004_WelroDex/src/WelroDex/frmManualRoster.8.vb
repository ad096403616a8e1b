' Places shift splits into a C1FlexGrid week roster and lets the user change a split's department
' or role from a context menu. AddSplit finds or creates a staff member's block of rows, claims
' three free rows under the date's column (department, role, times), stores the Split as user data
' on the times row, then refreshes the day and staff hour totals. SetDeptRole later finds that
' Split by its user data near the clicked cell, so both depend on this three-row layout. Both take
' named cell styles from grdWeek1, and a nested helper supplies name comparers for sorting colour
' lists.
Imports ObsaTo
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core.Roster

Namespace WelroDex
Partial Public Class frmManualRoster
    Inherits Form

    Sub AddSplit(ByVal WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal WhichDate As Date, ByVal StaffCode As String, ByVal ThisSplit As Split, ByVal SiteCode As String)

        Dim Rw As Integer
        Dim FromRow As Integer
        Dim ToRow As Integer
        Dim Col As Integer
        Dim theText As String
        Dim ColName As String
        Dim ThisGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim RowData As String
        Dim FirstEmptyRow As Integer
        Dim RowsToAdd As Integer
        Dim SiteName As String
        Dim ThisRange As C1.Win.C1FlexGrid.CellRange
        Dim NewRowCounter As Integer
        Dim NewRow As Integer
        Dim ExtraRowCounter As Integer
        Dim ExtraRow As Integer
        Dim ClearRow As Integer
        Dim RowOffset As Integer
        Dim DeptColOffset As Integer
        Dim RoleColOffset As Integer
        Dim SumRow As Integer
        Dim ThisStaff As clStaff
        Dim TotalHours As Double

        Rw = 0
        FromRow = 0
        ToRow = 0
        Col = 0
        theText = ""

        'Find the column for the required date.
        ColName = Format(WhichDate, ConfigValue)
        ' The date column is found by formatting the date with ConfigValue, so the column names
        ' must have been built with the same format; the times go in this column, the end time and
        ' hours in the next two, and the site code in the third one after it.
        Col = WhichGrid.Cols(ColName).Index
        ' The two columns that carry each row's staff code and its site-and-staff key are hidden;
        ' they exist only to group and find rows.
        SetRowColVisible(WhichGrid.Cols(StringResources2.StringTable.GetMessageText(537026)), False)
        SetRowColVisible(WhichGrid.Cols(CStr(LookupString(702424))), False)

        ' The default site's staff list is loaded first and replaced when a site code is given; an
        ' empty site code also becomes the default site before the row key is built.
        ThisStaff = StaffByName(SiteCodeForSportal())
        If SiteCode = "" Then
            SiteCode = SiteCodeForSportal()
        Else
            ThisStaff = StaffByName(SiteCode)
        End If

        ThisGrid = WhichGrid
        RowData = SiteCode & CStr(LookupString(33444)) & StaffCode

        'can we find the staff name in the roster?
        Rw = ThisGrid.FindRow(StaffCode, 0, ThisGrid.Cols(CStr(LookupString(514416))).Index, False, True, False)

        If Rw <= 0 Then
            'The staff is not on the roster, so add the staff rows.
            Rw = ThisGrid.AddItem("").Index
            ThisGrid(Rw, StringResources2.StringTable.GetMessageText(537026)) = StaffCode
            ThisGrid(Rw, CStr(LookupString(702424))) = RowData
            For NewRowCounter = 0 To 2
                NewRow = ThisGrid.AddItem("", Rw).Index
                ThisGrid(NewRow, CStr(LookupString(537026))) = StaffCode
                ThisGrid(NewRow, CStr(LookupString(702424))) = RowData
            Next
        End If

        'run through the staff rows to find the first row with no split on this date.
        FromRow = Rw
        ToRow = Rw
        FirstEmptyRow = -1
        ' Staff rows are taken to be contiguous, so the walk stops at the first row with another
        ' staff code. The date column's user data marks a row as used, and a used row after an
        ' empty one resets the search, so only a trailing run of empty rows counts.
        While ToRow <= ThisGrid.Rows.Count - 1
            If ThisGrid(ToRow, CStr(LookupString(537026))) <> StaffCode Then
                Exit While
            End If
            If FirstEmptyRow < 0 AndAlso ThisGrid.GetUserData(ToRow, Col) Is Nothing Then
                FirstEmptyRow = ToRow
            ElseIf FirstEmptyRow > 0 AndAlso ThisGrid.GetUserData(ToRow, Col) IsNot Nothing Then
                FirstEmptyRow = -1
            End If
            ToRow += 1
        End While
        ToRow -= 1

        'Add the rows needed for this split.
        RowsToAdd = 2
        ' Ensures at least three empty rows at the end of the block. With no empty run, three rows
        ' are inserted after the last staff row. With one empty row, ToRow minus FirstEmptyRow is
        ' 0, so RowsToAdd is 1 and the loop adds two. With two it adds one; with three or more
        ' RowsToAdd is negative and nothing is added.
        If FirstEmptyRow < 0 Then
            FirstEmptyRow = ToRow + 1
        Else
            RowsToAdd = 1 - (ToRow - FirstEmptyRow)
        End If
        For ExtraRowCounter = 0 To RowsToAdd
            ExtraRow = ThisGrid.AddItem("", FirstEmptyRow).Index
            ThisGrid(ExtraRow, CStr(LookupString(537026))) = StaffCode
            ThisGrid(ExtraRow, CStr(LookupString(702424))) = RowData
        Next
        Rw = FirstEmptyRow

        If ThisStaff.IndexOf(StaffCode, True) >= 0 Then
            theText = ThisStaff(ThisStaff.IndexOf(StaffCode, True)).FullName(True, True, True, False)
        Else
            theText = StaffCode
        End If
        theText = If(ObfuscateData, CStr(LookupString(702628)) & ThisStaff.IndexOf(StaffCode, True).ToString(), theText)
        SiteName = SiteNames(SiteCode)

        'Add the split into the staff rows: department, role, then the times and hours.
        For RowOffset = 0 To 2
            ThisGrid(Rw + RowOffset, CStr(LookupString(523330))) = theText
            ThisGrid(Rw + RowOffset, Col + 3) = SiteCode
            ThisGrid.Rows(Rw + RowOffset).AllowEditing = False
            Select Case RowOffset
                Case 0
                    For DeptColOffset = 0 To 1
                        'You must activate merging for the display to merge the cells.
                        ThisGrid.Cols(Col + DeptColOffset).AllowMerging = True
                        ThisGrid.Rows(Rw + RowOffset).AllowMerging = True
                        ThisGrid(Rw + RowOffset, Col + DeptColOffset) = If(SiteName = "", "", SiteName & CStr(LookupString(12150))) & ThisSplit.Department
                        If grdWeek1.Styles.Contains(SiteCode & CStr(LookupString(33444)) & ThisSplit.Department) Then
                            ThisGrid.SetCellStyle(Rw + RowOffset, Col + DeptColOffset, grdWeek1.Styles(SiteCode & CStr(LookupString(33444)) & ThisSplit.Department))
                        Else
                            ' A department without a site-specific style gets a default style;
                            ' roles without one keep their current style.
                            ThisGrid.SetCellStyle(Rw + RowOffset, Col + DeptColOffset, grdWeek1.Styles(StringResources2.StringTable.GetMessageText(702514)))
                        End If
                    Next
                    ThisGrid.SetUserData(Rw + RowOffset, Col, LookupString(702462))
                    ThisGrid.Rows(Rw + RowOffset).AllowEditing = False
                Case 1
                    For RoleColOffset = 0 To 1
                        ThisGrid.Cols(Col + RoleColOffset).AllowMerging = True
                        ThisGrid.Rows(Rw + RowOffset).AllowMerging = True
                        ' An empty role leaves both cells blank even when a site name exists.
                        ThisGrid(Rw + RowOffset, Col + RoleColOffset) = If(ThisSplit.Role = "", "", If(SiteName = "", "", SiteName & CStr(LookupString(12150))) & ThisSplit.Role)
                        If grdWeek1.Styles.Contains(SiteCode & StringResources2.StringTable.GetMessageText(33444) & ThisSplit.Role) Then
                            ThisGrid.SetCellStyle(Rw + RowOffset, Col + RoleColOffset, grdWeek1.Styles(SiteCode & StringResources2.StringTable.GetMessageText(33444) & ThisSplit.Role))
                        End If
                    Next
                    ThisGrid.SetUserData(Rw + RowOffset, Col, StringResources2.StringTable.GetMessageText(702474))
                    ThisGrid.Rows(Rw + RowOffset).AllowEditing = False
                Case 2
                    ThisGrid(Rw + RowOffset, Col) = ThisSplit.StartTime.ToString(CStr(LookupString(67500)))
                    ThisGrid(Rw + RowOffset, Col + 1) = ThisSplit.EndTime.ToString(CStr(LookupString(67500)))
                    ' Hours come from whole minutes divided by 60, so 09:00 to 17:30 gives 510
                    ' minutes and 8.5 hours; an end before the start gives a negative figure.
                    ThisGrid(Rw + RowOffset, Col + 2) = (DateDiff(DateInterval.Minute, ThisSplit.StartTime, ThisSplit.EndTime) / 60).ToString(StringResources2.StringTable.GetMessageText(17134))
                    ' Storing the Split itself on the times row is what SetDeptRole looks for to
                    ' find the split later.
                    ThisGrid.SetUserData(Rw + RowOffset, Col, ThisSplit)
                    ThisGrid.Rows(Rw + RowOffset).AllowEditing = True
                    'total the hours of the day into row 2
                    ThisGrid(2, Col + 2) = ThisGrid.Aggregate(AggregateEnum.Sum, ThisGrid.Rows.Fixed + 1, Col + 2, ThisGrid.Rows.Count - 1, Col + 2).ToString(StringResources2.StringTable.GetMessageText(17134))
            End Select
        Next

        ToRow = Rw + 2
        HideBlankDeptsRoles(WhichGrid, Rw)

        'Total the staff hours into the last staff row.
        ThisRange = New CellRange
        ' The range runs from the staff block's first row down to the times row of the split just
        ' added, in the hours column.
        ThisRange.c1 = Col + 2
        ThisRange.c2 = Col + 2
        ThisRange.r1 = FromRow
        ThisRange.r2 = ToRow
        TotalHours = 0
        TotalHours = ThisGrid.Aggregate(AggregateEnum.Sum, ThisRange, CType(32, AggregateFlags))
        ' Earlier per-row totals in the range are cleared first, so the staff total appears only
        ' once, on that times row.
        For ClearRow = FromRow To ToRow
            ThisGrid(ClearRow, CStr(LookupString(181262))) = ""
        Next
        ThisGrid(ToRow, CStr(LookupString(181262))) = TotalHours

        'total the rows for row 2
        TotalHours = 0
        ' Sums the staff totals column over all data rows; cells that fail to parse, such as the
        ' blanks just cleared, are skipped by the empty Catch.
        For SumRow = ThisGrid.Rows.Fixed + 1 To ThisGrid.Rows.Count - 1
            Try
                TotalHours += ClockOnRoleReport.ParseNumber(ThisGrid(SumRow, StringResources2.StringTable.GetMessageText(181262)))
            Catch ex As Exception
            End Try
        Next
        ThisGrid(2, CStr(LookupString(181262))) = TotalHours

        TotalStaffHours(WhichGrid, StaffCode)

        ' Clears only the local reference; the grid passed in is unchanged.
        ThisGrid = Nothing
    End Sub

    ''' <summary>
    ''' A department or role chosen from the grid's menu: the split under the clicked cell takes
    ''' it, and its department or role row shows it in that site's colours. Menu item names are
    ''' the department or role prefix, the site code, the separator and the name, as
    ''' LoadDeptandRoles builds them. A cell that is not part of a split is left alone.
    ''' </summary>
    Private Sub SetDeptRole(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ToolStripItem = TryCast(sender, ToolStripItem)
        If item Is Nothing Then Exit Sub
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(cxtMenu.SourceControl, C1.Win.C1FlexGrid.C1FlexGrid)
        If grid Is Nothing OrElse grid.Row < grid.Rows.Fixed OrElse grid.Col < 0 Then Exit Sub

        Dim deptPrefix As String = StringResources2.StringTable.GetMessageText(702408)
        Dim rolePrefix As String = StringResources2.StringTable.GetMessageText(702416)
        Dim separator As String = CStr(LookupString(33444))
        Dim isDepartment As Boolean = item.Name.StartsWith(deptPrefix)
        Dim key As String = item.Name.Substring(If(isDepartment, deptPrefix, rolePrefix).Length)
        ' With an empty separator, or a name lacking one, the site code is empty and the item's
        ' display text is used as the value.
        Dim separatorAt As Integer = If(separator = "", -1, key.IndexOf(separator))
        Dim siteCode As String = If(separatorAt < 0, "", key.Substring(0, separatorAt))
        Dim value As String = If(separatorAt < 0, item.Text, key.Substring(separatorAt + separator.Length))

        ' A split takes three rows (department, role, times) and its date column holds the split
        ' on the times row; the clicked cell may be any of the three rows or the next two columns.
        Dim timesRow As Integer = -1
        Dim splitCol As Integer = -1
        ' Searches from the clicked column left by up to two columns and from the clicked row down
        ' by up to two rows. A click on the department row's second cell, for example, finds the
        ' Split two rows down and one column left.
        For col As Integer = grid.Col To Math.Max(grid.Col - 2, 0) Step -1
            For row As Integer = grid.Row To Math.Min(grid.Row + 2, grid.Rows.Count - 1)
                If TypeOf grid.GetUserData(row, col) Is Split Then
                    timesRow = row
                    splitCol = col
                    Exit For
                End If
            Next
            If timesRow >= 0 Then Exit For
        Next
        ' Covers both a click outside any split, where timesRow stays -1, and a times row too high
        ' to have its department row two rows above it.
        If timesRow < 2 Then Exit Sub

        Dim theSplit As Split = DirectCast(grid.GetUserData(timesRow, splitCol), Split)
        Dim targetRow As Integer
        If isDepartment Then
            ' The Split object itself is changed, so the new value goes wherever that object is
            ' later read, not only into the grid text.
            theSplit.Department = value
            targetRow = timesRow - 2
        Else
            theSplit.Role = value
            targetRow = timesRow - 1
        End If

        ' An unknown site code gives no site name prefix rather than raising an error.
        Dim siteName As String = If(SiteNames.ContainsKey(siteCode), SiteNames(siteCode), "")
        Dim styleName As String = siteCode & separator & value
        For offset As Integer = 0 To 1
            grid(targetRow, splitCol + offset) = If(siteName = "", "", siteName & CStr(LookupString(12150))) & value
            If grdWeek1.Styles.Contains(styleName) Then
                grid.SetCellStyle(targetRow, splitCol + offset, grdWeek1.Styles(styleName))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The start date of the roster being edited, or no date before one is loaded.
    ''' </summary>
    Private Shared Function CurrentPayWeekStartDate(ByVal roster As ObsaTo.Core.Roster) As Date
        ' Callers get Date.MinValue instead of an exception when no roster is loaded.
        If roster Is Nothing Then Return Date.MinValue
        Return roster.StartDate
    End Function

    ''' <summary>
    ''' The orders of the colour lists in the department and role menus: by name.
    ''' </summary>
    Private NotInheritable Class clFunctions
        Public Shared Function SortDepts(ByVal x As clColours.clDeptColour, ByVal y As clColours.clDeptColour) As Integer
            ' Returns a negative, zero or positive value in the shape List.Sort expects; names
            ' differing only in case compare equal, and their relative order is not kept because
            ' that sort is not stable.
            Return String.Compare(x.DepartmentName, y.DepartmentName, StringComparison.CurrentCultureIgnoreCase)
        End Function

        Public Shared Function SortRoles(ByVal x As clColours.clRoleColour, ByVal y As clColours.clRoleColour) As Integer
            Return String.Compare(x.RoleName, y.RoleName, StringComparison.CurrentCultureIgnoreCase)
        End Function

        Public Shared Function SortGroups(ByVal x As clColours.clGroupColour, ByVal y As clColours.clGroupColour) As Integer
            ' Sorts pay groups by their pay group column name under the same case-insensitive
            ' rule.
            Return String.Compare(x.PayGroupColName, y.PayGroupColName, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class
End Class
End Namespace

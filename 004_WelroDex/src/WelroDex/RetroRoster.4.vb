' Fills the week-1 and week-2 roster grids with shift cells and keeps the per-staff summary grid
' grdStaff in step. AddGridRow places one shift's start, end and hours under its date column in a
' staff row. It colours those cells through AddDepartmentOrRole, re-sorts the grid and refreshes
' the day's header total, then calls AddStaff. AddStaff adds the hours to that staff member's week
' column in grdStaff and recomputes their total and the column sums. It then copies the week
' totals back into each week grid's total column and header row.
Imports Renci.SshNet

Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.Web
Imports App

Namespace WelroDex
Partial Public Class RetroRoster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A staff member can take several consecutive rows, one per shift on the same day. A new shift
    ''' goes into the first row of that run whose date cell is still empty.
    ''' </summary>
    Public Sub AddGridRow(ByRef WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid, Staffcode As String, thisspan As clRoster.clSplit, WhichDate As Date)
        Dim tempRow As Integer = -1
        Dim ColumnFind As Integer = 1
        Dim NextRow As Integer

        With WhichGrid
            ' The header row holds dates as dd/MM/yyyy text. ColumnFind stops at the matching
            ' day's start column, and the next two columns hold the end time and the hours.
            For ColumnFind = 1 To .Cols.Count - 1
                If WhichDate.ToString("dd/MM/yyyy") = .Item(0, ColumnFind) Then
                    Exit For
                End If
            Next

            ' The search starts at the last fixed row and needs an exact, case-sensitive match. A
            ' staff member who isn't found gets a new row, named from CurrentStaff or left blank
            ' if CurrentStaff doesn't know the code.
            tempRow = .FindRow(Staffcode, .Rows.Fixed - 1, .Cols("Code").Index, False, True, False)
            If tempRow < 0 Then
                tempRow = .AddItem("").Index
                Dim StaffName As String = ""
                If RosterHelpers.CurrentStaff.IndexOf(Staffcode, True) >= 0 Then
                    StaffName = RosterHelpers.CurrentStaff(RosterHelpers.CurrentStaff.IndexOf(Staffcode, True)).FullName(True, True, True, False)
                End If
                WhichGrid(tempRow, "Staff") = StaffName
                WhichGrid(tempRow, "StaffCode") = Staffcode
            End If

            If tempRow > 1 Then
                NextRow = tempRow
                ' Walk down from the staff's first row, passing rows of the same staff whose date
                ' cell or UserData is already taken. For example, with two shifts already on this
                ' date, the walk stops at the third row.
                Do
                    If (WhichGrid.Rows(NextRow).UserData IsNot Nothing OrElse WhichGrid(NextRow, ColumnFind) IsNot Nothing) AndAlso WhichGrid(NextRow, "StaffCode") = Staffcode Then
                        NextRow = NextRow + 1
                    Else
                        Exit Do
                    End If
                Loop While NextRow <= .Rows.Count - 1
                tempRow = NextRow

                ' The walk ran past the last row, so a new row is appended; otherwise one is
                ' inserted when the next row's code differs.
                If tempRow = .Rows.Count OrElse WhichGrid(NextRow, "Code") <> Staffcode Then
                    If tempRow = .Rows.Count Then
                        tempRow = .AddItem("").Index
                    Else
                        ' Inserting at tempRow puts the new row straight after the staff's earlier
                        ' rows, not at the end of the grid.
                        tempRow = .AddItem("", tempRow).Index
                    End If
                    If RosterHelpers.CurrentStaff.IndexOf(Staffcode, True) >= 0 Then
                        WhichGrid(tempRow, "Staff") = RosterHelpers.CurrentStaff(RosterHelpers.CurrentStaff.IndexOf(Staffcode, True)).FullName(True, True, True, False)
                    Else
                        WhichGrid(tempRow, "Staff") = Staffcode
                    End If
                    WhichGrid(tempRow, "StaffCode") = Staffcode
                End If
            Else
                ' When the staff row index is 1 or less, the walk is skipped and the shift goes
                ' into the last row of the grid.
                tempRow = .Rows.Count - 1
            End If

            WhichGrid(tempRow, ColumnFind) = thisspan.Span.StartTime.ToString()
            WhichGrid(tempRow, ColumnFind + 1) = thisspan.Span.EndTime.ToString()
            ' Hours are the minutes divided by 60 and shown to two decimals, so 450 minutes gives
            ' 7.50.
            WhichGrid(tempRow, ColumnFind + 2) = (thisspan.Span.Minutes / 60).ToString("0.00")
            WhichGrid.Rows(tempRow).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

            If thisspan.RoleType <> "" Then
                AddDepartmentOrRole("Role", WhichGrid, Staffcode, thisspan.RoleType, tempRow, ColumnFind, False)
            End If
            If thisspan.Department <> "" Then
                AddDepartmentOrRole("Department", WhichGrid, Staffcode, thisspan.Department, tempRow, ColumnFind, False)
            End If

            ' Sorting by code after every insert keeps each staff member's rows together, and the
            ' downward walk relies on that on the next call.
            WhichGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, .Cols("Code").Index)

            ' The last fixed row above the data shows the day's total hours, summed over every
            ' data row of the hours column.
            WhichGrid(.Rows.Fixed - 1, ColumnFind + 2) = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, .Rows.Fixed, ColumnFind + 2, .Rows.Count - 1, ColumnFind + 2)

            AddStaff(Staffcode, thisspan.Span.Minutes / 60, WhichGrid)
        End With
    End Sub

    Public Sub AddStaff(ByVal StaffCode As String, Hours As Single, WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim tempStaff As String
        Dim tempCode As String
        Dim FoundColumnd As Integer

        With grdStaff
            ' grdStaff keeps one row per staff code. A new row starts both week columns at 0, so
            ' the additions below always add to a number.
            y = .FindRow(StaffCode, .Rows.Fixed - 1, .Cols("Code").Index, False, True, False)
            If y < 0 Then
                y = .AddItem("").Index
                tempStaff = ""
                If RosterHelpers.CurrentStaff.IndexOf(StaffCode, True) >= 0 Then
                    tempStaff = RosterHelpers.CurrentStaff(RosterHelpers.CurrentStaff.IndexOf(StaffCode, True)).FullName(True, True, True, False)
                End If
                grdStaff.Item(y, "Staff") = tempStaff
                grdStaff.Item(y, "StaffCode") = StaffCode
                grdStaff.Item(y, "Week 1") = 0
                grdStaff.Item(y, "week2") = 0
            End If

            ' The week is chosen by comparing grid names, so any grid other than grdWeek1 counts
            ' toward week 2.
            If WhichGrid.Name = grdWeek1.Name Then
                grdStaff.Item(y, "Week 1") += Hours
            Else
                grdStaff.Item(y, "week2") += Hours
            End If

            grdStaff.Item(y, "Total") = grdStaff.Item(y, "Week 1") + grdStaff.Item(y, "week2")

            grdStaff.AutoSizeCols()

            .Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, .Cols("Code").Index)

            ' The sum of every column from 1 onward is written into the header row, which gives
            ' grand totals for Week 1, week2 and Total.
            For z = 1 To .Cols.Count - 1
                grdStaff(.Rows.Fixed - 1, z) = grdStaff.Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, .Rows.Fixed, z, .Rows.Count - 1, z)
            Next
        End With

        For x = grdStaff.Rows.Fixed To grdStaff.Rows.Count - 1
            tempCode = grdStaff.Item(x, "StaffCode")
            ' FindRow starts at row 0, and a match is written only when it lies below row 0. In
            ' each week grid, only the first row of a staff member gets the week total.
            FoundColumnd = grdWeek1.FindRow(tempCode, 0, grdWeek1.Cols("StaffCode").Index, False, True, False)
            If FoundColumnd > 0 Then
                grdWeek1.Item(FoundColumnd, "total") = grdStaff.Item(x, "Week 1")
            End If
            FoundColumnd = grdWeek2.FindRow(tempCode, 0, grdWeek2.Cols("StaffCode").Index, False, True, False)
            If FoundColumnd > 0 Then
                grdWeek2.Item(FoundColumnd, "total") = grdStaff.Item(x, "week2")
            End If
        Next

        With grdWeek1
            ' The header total is skipped when a week grid has no data rows.
            If .Rows.Count > .Rows.Fixed Then
                .Item(.Rows.Fixed - 1, "total") = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, .Rows.Fixed, .Cols("total").Index, .Rows.Count - 1, .Cols("total").Index).ToString("0.00")
            End If
        End With

        With grdWeek2
            If .Rows.Count > .Rows.Fixed Then
                .Item(.Rows.Fixed - 1, "total") = .Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, .Rows.Fixed, .Cols("total").Index, .Rows.Count - 1, .Cols("total").Index).ToString("0.00")
            End If
        End With

        SplitContOuter.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' Colours the three cells of one shift (start, end, hours) with the legend style of its
    ''' department or role. The styles are made in InitLegendGrid on the week-1 grid, named by
    ''' the department prefix (702408) or the role prefix (702416) and the name; another grid
    ''' gets its own copy of the style on first use. A name with no legend style leaves the cells
    ''' as they are. Unless Overwrite is set, a cell that already carries a style keeps it, so
    ''' the role (applied first) wins over the department.
    ''' </summary>
    Private Sub AddDepartmentOrRole(ByVal Kind As String, ByVal WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal StaffCode As String, ByVal Name As String, ByVal Row As Integer, ByVal ColumnFind As Integer, ByVal Overwrite As Boolean)
        Dim prefix As String = If(Kind = "Department", StringResources2.StringTable.GetMessageText(702408), StringResources2.StringTable.GetMessageText(702416))
        Dim styleName As String = prefix & Name
        ' Each grid has its own style collection, so the target grid is searched first. A style
        ' copied there on an earlier call is reused.
        Dim style As C1.Win.C1FlexGrid.CellStyle = WhichGrid.Styles(styleName)
        If style Is Nothing Then
            Dim legendStyle As C1.Win.C1FlexGrid.CellStyle = grdWeek1.Styles(styleName)
            If legendStyle Is Nothing Then Exit Sub
            style = WhichGrid.Styles.Add(styleName, legendStyle)
        End If
        ' Math.Min keeps the three-cell span inside the grid when the date column is one of the
        ' last two columns.
        For col As Integer = ColumnFind To Math.Min(ColumnFind + 2, WhichGrid.Cols.Count - 1)
            If Overwrite OrElse WhichGrid.GetCellStyle(Row, col) Is Nothing Then
                WhichGrid.SetCellStyle(Row, col, style)
            End If
        Next
    End Sub
End Class
End Namespace

' Shows the rows queued for import in the staff list view, colouring each item by its record
' status and marking the cells that changed. PopulateStaffList resets the four counters and orders
' the column headings by their index. It then hands each row to AddToListView by its RecordStatus,
' and afterwards resizes columns, applies column visibility and writes the counts to the labels.
' AddToListView looks up a key built from name, pay item and location in ColsChanged to decide
' which cells of an Update row are shown orange.
Imports WelroDex.clsReportLib
Imports System.Data.OleDb
Imports WelroDex.BridaToServices
Imports System.Math
Imports WelroDex.BridaToDBFunctions
Imports System.Web.Script.Serialization

Namespace WelroDex
    Partial Public Class frmBulkImport_API
        Inherits System.Windows.Forms.Form

        Private Sub PopulateStaffList(dt As DataTable)
            'display what we are queued to import in the list view
            Dim SortedColHeadingOrder As SortedList(Of Integer, String)
            Dim KeyName As String

            ' Runs before ColumnHeadingIndexes is read below.
            GetColumnIndexes()

            ' Counters restart at zero so a repeated call does not add to earlier totals;
            ' TotalCount counts Add rows and InsertCount counts rows with an empty status, which
            ' are shown as Suspect.
            TotalCount = 0
            UpdateCount = 0
            DeleteCount = 0
            InsertCount = 0

            'create sorted List of column headings
            SortedColHeadingOrder = New SortedList(Of Integer, String)

            ' Inverts heading name to position, so the SortedList yields names in column order,
            ' e.g. {"Surname":2, "First Name":1} becomes {1:"First Name", 2:"Surname"}; when two
            ' names share a position only the first one seen is kept.
            For C As Integer = 0 To ColumnHeadingIndexes.Count - 1
                KeyName = ColumnHeadingIndexes.Keys(C)
                If Not SortedColHeadingOrder.ContainsKey(ColumnHeadingIndexes(KeyName)) Then
                    SortedColHeadingOrder.Add(ColumnHeadingIndexes(KeyName), KeyName)
                End If
            Next

            ' The four status checks are independent, so a row whose RecordStatus matches none of
            ' them is neither listed nor counted.
            For i As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(i)("RecordStatus") = "Add" Then
                    AddToListView(dt.Rows(i), SortedColHeadingOrder, "Add")
                    TotalCount += 1
                End If

                If dt.Rows(i)("RecordStatus") = "Update" Then
                    AddToListView(dt.Rows(i), SortedColHeadingOrder, "Update")
                    UpdateCount += 1
                End If

                If dt.Rows(i)("RecordStatus") = "Delete" Then
                    AddToListView(dt.Rows(i), SortedColHeadingOrder, "Delete")
                    DeleteCount += 1
                End If

                If dt.Rows(i)("RecordStatus") = "" Then
                    AddToListView(dt.Rows(i), SortedColHeadingOrder, "Suspect")
                    InsertCount += 1
                End If
            Next

            ResizeColumns()
            ApplyColumnVisibility()
            UpdateTotals()
        End Sub

        ''' <summary>
        ''' The Add count goes to lblCreate and the empty-status count to lblInvalid.
        ''' </summary>
        Public Overridable Sub UpdateTotals()
            'a record is a row with 'new, update, delete'

            lblCreate.Text = "Count: " & TotalCount.ToString
            lblUpdate.Text = "Count: " & UpdateCount.ToString
            lblDelete.Text = "Count: " & DeleteCount.ToString
            lblInvalid.Text = "Count: " & InsertCount.ToString
            'now display these numbers in the labels for next step, before the import is actually carried out.

        End Sub

        Public Overridable Sub ResizeColumns()
            'adjust the columns of the listview to the data
            lvwStaff.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
            ' The header-size pass runs last, so its widths are the ones kept.
            lvwStaff.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        End Sub

        Public Overridable Sub AddToListView(DataGridRow As DataRow, SortedColHeadingOrder As SortedList(Of Integer, String), Status As String)

            ' The item text stays blank, so the row's values all go into subitems.
            Dim li As ListViewItem = lvwStaff.Items.Add("")

            'sets the color based on the import status
            Select Case Status
                Case "Add"
                    li.BackColor = Color.Blue
                    li.ForeColor = Color.White
                    Exit Select
                Case "Update"
                    li.BackColor = Color.Green
                    li.ForeColor = Color.White
                    Exit Select
                Case "Delete"
                    li.BackColor = Color.Orange
                    li.ForeColor = Color.White
                    Exit Select
                Case "Suspect"
                    li.BackColor = Color.Red
                    li.ForeColor = Color.White
                    Exit Select
            End Select

            ' Each lookup falls back to an empty string if the column is missing, so the key below
            ' still forms, e.g. "Jo_Smith__L2" with no pay item column.
            Dim fName As String = ""
            Try
                fName = DataGridRow("First Name").ToString
            Catch ex As Exception
            End Try

            Dim surname As String = ""
            Try
                surname = DataGridRow("Surname").ToString
            Catch ex As Exception
            End Try

            Dim payItemCode As String = ""
            Try
                payItemCode = DataGridRow("Pay Item Code").ToString
            Catch ex As Exception
            End Try

            Dim location As String = ""
            Try
                location = DataGridRow("Location Code").ToString
            Catch ex As Exception
            End Try

            ' This key must match the keys of ColsChanged for changed cells to be highlighted.
            Dim searchKey As String = fName & "_" & surname & "_" & payItemCode & "_" & location

            'CHECK HERE FOR if columns are to be changed

            Dim anyChangesInRow As Boolean = False


            ' Starts at 1, so the heading at the lowest position gets no subitem; with positions 0
            ' to 5 this adds five subitems beside the blank item text.
            For col As Integer = 1 To SortedColHeadingOrder.Count - 1
                Dim colName As String = SortedColHeadingOrder.Values(col)

                'check everytime
                Dim isChanged As Boolean = False

                ' Only Update rows can have highlighted cells; other statuses keep every cell in
                ' the item colours.
                If Status = "Update" AndAlso ColsChanged.ContainsKey(searchKey) Then
                    If ColsChanged(searchKey).Contains(colName) Then
                        'yep, changed this column
                        isChanged = True
                        ' anyChangesInRow is shared by all three column loops and decides at the
                        ' end whether subitems keep their own colours.
                        anyChangesInRow = True
                    End If
                End If

                ' A changed cell gets an orange background; an unchanged one takes the item's
                ' status colour.
                li.SubItems.Add(DataGridRow(colName), li.ForeColor, If(isChanged, Color.Orange, li.BackColor), li.Font)
            Next

            ' The primary key in Tag lets other code tie the list item back to its row.
            li.Tag = DataGridRow("Pkey") 'this needs the pKey of the row it represents.

            ' The checkbox is ticked only when Manual Payslip is exactly "Y".
            li.Checked = DataGridRow("Manual Payslip") = "Y"

            'here we add additional columns if they exist in the datatable.

            If PayrollFormatSupportsAltRates() Then
                'add the alts too.
                For alts As Integer = 0 To mAltRates.Count - 1
                    ' Alternate rate values follow the standard columns in mAltRates order, so the
                    ' list view columns must follow the same order.
                    Dim isaltChanged As Boolean = False

                    If Status = "Update" AndAlso ColsChanged.ContainsKey(searchKey) Then
                        If ColsChanged(searchKey).Contains(mAltRates(alts)) Then
                            'yep, changed this column
                            isaltChanged = True
                            anyChangesInRow = True
                        End If
                    End If

                    li.SubItems.Add(DataGridRow(mAltRates(alts)), li.ForeColor, If(isaltChanged, Color.Orange, li.BackColor), li.Font)
                Next
            End If

            If PayrollFormatSupportsAllowances() Then
                ' Allowance values come after the alternate rates, in mAllowances order.
                For alls As Integer = 0 To mAllowances.Count - 1

                    Dim isaltChanged As Boolean = False

                    If Status = "Update" AndAlso ColsChanged.ContainsKey(searchKey) Then
                        If ColsChanged(searchKey).Contains(mAllowances(alls)) Then
                            'yep, changed this column
                            isaltChanged = True
                            anyChangesInRow = True
                        End If
                    End If

                    ' With no changed cell, UseItemStyleForSubItems stays on and the whole row
                    ' shows the status colour.
                    li.SubItems.Add(DataGridRow(mAllowances(alls)), li.ForeColor, If(isaltChanged, Color.Orange, li.BackColor), li.Font)

                Next
            End If

            'ignore the item style when a row is changed, so the user can see exactly what has changed
            li.UseItemStyleForSubItems = Not anyChangesInRow

        End Sub

        Private Sub ApplyColumnVisibility()
            Try
                ' For users who are neither system engineer nor admin but do have
                ' SEE_ADMIN_FINANCIALS, the first column with empty header text is collapsed to
                ' zero width; only that one column is hidden, and any exception leaves the widths
                ' unchanged.
                If Not IsSystemEngineerUser(_comodFiles.Access) AndAlso Not _comodFiles.Access.IsAdmin() AndAlso IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                    For col As Integer = 0 To lvwStaff.Columns.Count - 1
                        If lvwStaff.Columns(col).Text = "" Then
                            lvwStaff.Columns(col).Width = 0
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Class
End Namespace

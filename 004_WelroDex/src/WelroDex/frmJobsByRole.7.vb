' Filters a cached jobs table by the staff entry chosen in the combo box, sorts the matching rows,
' and binds a copy of them to a FlexGrid. It then builds a subtotal tree over the leading group
' columns and sums each listed job column at every level. When the time-sheet checkbox is ticked
' it hides job columns that total zero. It then hides the columns that trail the data. DoFiltering
' always ends by calling ToggleExpansion, which can also be called alone to change the tree depth
' without rebuilding the grid.
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports System.Data.OleDb
Imports System.ServiceModel

Namespace WelroDex
Partial Public Class frmJobsByRole
    Inherits Form

    Public Sub DoFiltering()

        Try
            Dim strRowFilter As String = ""

            ' JobsTable is loaded lazily through RefreshInfo; if it is still Nothing afterwards,
            ' the Select below throws and the Catch reports the message.
            If JobsTable Is Nothing Then
                RefreshInfo()
            End If
            TableMissing = True

            ' An empty staff selection leaves the filter empty, so Select returns every row,
            ' sorted.
            If cmbStaffList.Text <> "" Then
                strRowFilter = LookupItem(515572) & cmbStaffList.Text & LookupItem(515610)
            End If

            Me.Cursor = Cursors.WaitCursor
            Dim dt As DataTable = Nothing
            Dim dr() As DataRow = JobsTable.Select(strRowFilter, LookupItem(515618))
            ' CopyToDataTable throws on an empty array, so with no matches dt stays Nothing and
            ' all formatting and subtotal work is skipped.
            If dr.Length > 0 Then
                dt = dr.CopyToDataTable()
            End If

            With grdTimeSheets
                ' Unbinding and clearing before rebinding keeps rows, styles and filters from the
                ' previous pass from carrying over.
                .DataSource = Nothing
                .Clear()
                .ClearFilter()
                .DataSource = dt
                If dt IsNot Nothing Then
                    .Cols(LookupItem(515218)).Format = LookupItem(496520)
                    .Cols(LookupItem(515242)).Format = StringResources2.StringTable.GetMessageText(23478)
                End If
            End With

            If dt IsNot Nothing Then
                With grdTimeSheets
                    .Tree.Column = 0
                    .Tree.Style = TreeStyleFlags.CompleteLeaf
                    ' Existing subtotal rows are removed first so they are not summed again as
                    ' data.
                    .Subtotal(AggregateEnum.Clear)

                    ' Group levels run from 0 to the column before the named one; if that column
                    ' sits at index 3, levels 0, 1 and 2 are grouped. Showing staff names extends
                    ' the range up to another named column instead.
                    Dim iLastGroup As Integer = .Cols(StringResources2.StringTable.GetMessageText(515180)).Index - 1
                    If chkShowStaffNames.Checked Then
                        iLastGroup = .Cols(StringResources2.StringTable.GetMessageText(45532)).Index
                    End If

                    For iGroup As Integer = 0 To iLastGroup
                        .Subtotal(AggregateEnum.Sum, iGroup, iGroup, .Cols(LookupItem(515218)).Index, StringResources2.StringTable.GetMessageText(90944))
                        .Subtotal(AggregateEnum.Sum, iGroup, iGroup, .Cols(StringResources2.StringTable.GetMessageText(515242)).Index, StringResources2.StringTable.GetMessageText(90944))
                    Next

                    ' Every column in ColumnNames gets the same format and a sum at each group
                    ' level.
                    For iCol As Integer = 0 To ColumnNames.Count - 1
                        .Cols(ColumnNames(iCol)).Format = LookupItem(496520)
                        For iLevel As Integer = 0 To iLastGroup
                            .Subtotal(AggregateEnum.Sum, iLevel, iLevel, .Cols(ColumnNames(iCol)).Index, LookupItem(90944))
                        Next
                    Next

                    For iHide As Integer = .Cols(LookupItem(43298)).Index To .Cols.Count - 1
                        .Cols(iHide).Visible = False
                    Next

                    Dim lstCols As New List(Of String)
                    lstCols.AddRange(ColumnNames)
                    lstCols.Add(LookupItem(515242))

                    If chkShowTimeSheetCols.Checked Then
                        For iJob As Integer = 0 To lstCols.Count - 1
                            Dim bHide As Boolean = True
                            Dim iJobCol As Integer = .Cols(lstCols(iJob)).Index
                            Dim rngJob As CellRange = Nothing
                            .Cols(iJobCol).Format = StringResources2.StringTable.GetMessageText(515728)
                            rngJob.c1 = iJobCol
                            rngJob.c2 = iJobCol
                            rngJob.r1 = .Rows.Fixed
                            rngJob.r2 = .Rows.Count - 1
                            ' ExcludeNodes sums only data rows from the first non-fixed row down,
                            ' so subtotal rows do not double the figure; a zero total hides the
                            ' column.
                            If .Aggregate(AggregateEnum.Sum, rngJob, AggregateFlags.ExcludeNodes) <> 0 Then
                                bHide = False
                            Else
                                bHide = True
                            End If
                            .Cols(iJobCol).Visible = Not bHide
                        Next
                    End If

                    ' This runs after the visibility pass, so columns from this index to the end
                    ' stay hidden whatever their totals.
                    For iTSCol As Integer = .Cols(LookupItem(43298)).Index To .Cols.Count - 1
                        .Cols(iTSCol).Visible = False
                    Next
                End With
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' The cursor is also reset here so that an error does not leave the wait cursor
            ' showing.
            Me.Cursor = Cursors.Default
            MessageBox.modMessageBox.Show(Me, ex.Message)
        End Try

        ' These calls sit outside the Try, so sizing and expansion still run after a reported
        ' error.
        grdTimeSheets.AutoSizeRows()
        grdTimeSheets.AutoSizeCols()
        ToggleExpansion()
    End Sub

    Public Sub ToggleExpansion()
        ' The first ticked box wins, checked in the order date, staff, site; the tree shows down
        ' to level 4, 3, 1, or 0 when none is ticked.
        If chkExpDate.Checked Then
            grdTimeSheets.Tree.Show(4)
        ElseIf chkexpstaff.Checked Then
            grdTimeSheets.Tree.Show(3)
        ElseIf chkExpSite.Checked Then
            grdTimeSheets.Tree.Show(1)
        Else
            grdTimeSheets.Tree.Show(0)
        End If
    End Sub

End Class
End Namespace

' DoFiltering binds grdExceptions to a sorted DataView of the given table. For Summary reports, it
' can limit the view to the selected departments. It then formats and arranges the columns and
' groups the rows into subtotal tree nodes that sum the CIS column. Role reports get two grouping
' levels with styled node rows, and other report types get three. It finishes with EndUpdate and
' size fitting, then calls ToggleExpansion, which shows tree levels according to the expansion
' checkboxes.
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class ClockOnRoleReport
    Inherits System.Windows.Forms.Form

    Public Sub ReadLeave()


    End Sub


    Public Sub DoFiltering(ByVal UseTable As DataTable)
        Dim curView As New DataView(UseTable), curFilter As String = ""
        If _reportType = eReportType.Summary Then
            If SelectedItems.Count > 0 Then
                curFilter = ""
                For Each dep As String In SelectedItems
                    ' Single quotes are doubled so that a department name containing an apostrophe
                    ' stays a valid filter literal, and each term ends with " OR".
                    curFilter = curFilter & " Department = '" & dep.Replace("'", "''") & "' OR"
                Next
                ' Removes the trailing " OR", so A and B give " Department = 'A' OR Department =
                ' 'B'".
                curFilter = Mid(curFilter, 1, Len(curFilter) - 3)
                curView.RowFilter = curFilter
            End If
            curView.Sort = "Department, ContractorID Asc"
        Else
            curView.Sort = "Department,  ContractorID Asc"
        End If
        grdExceptions.DataSource = curView
        With grdExceptions
            .Cols("Hours").Format = "N2"
            .Cols("Overtime").Format = "N2"
            .Cols("CIS").Format = "N0"
            .Cols("Name").Visible = True
            .Cols("Gang").Visible = False
            If chkDepts.Checked Then
                .Cols("ContractorID").Caption = "Department"
            End If
        End With
        If _reportType = eReportType.Summary Then
            With grdExceptions
                ' The removal must come first, because it shifts later indexes, and the moves look
                ' indexes up afterwards.
                .Cols.Remove(1)
                .Cols.Move(.Cols("Department").Index, 1)
                .Cols.Move(.Cols("ContractorID").Index, 2)
            End With
        End If
        If _reportType = eReportType.RoleReport Then
            With grdExceptions
                .Tree.Column = 0
                .AllowMerging = AllowMergingEnum.Nodes
                .Tree.Style = TreeStyleFlags.SimpleLeaf
                ' The first call groups on column 0 at level 0, and the second groups on column 1
                ' at level 1, each summing CIS.
                .Subtotal(AggregateEnum.Sum, 0, 0, .Cols("CIS").Index, "")
                .Subtotal(AggregateEnum.Sum, 1, 1, .Cols("CIS").Index, "")
                ' Each node row is styled by its level, and on level 0 rows the ContractorID cell
                ' is blanked.
                For iRow As Integer = .Rows.Fixed To .Rows.Count - 1
                    If .Rows(iRow).IsNode Then
                        If .Rows(iRow).Node.Level = 0 Then
                            .Rows(iRow).Style = .Styles("Subtotal0")
                            .SetCellStyle(iRow, .Cols("ContractorID").Index, .Styles("EmptyCell"))
                        ElseIf .Rows(iRow).Node.Level = 1 Then
                            .Rows(iRow).Style = .Styles("Subtotal1")
                        ElseIf .Rows(iRow).Node.Level > 1 Then
                            .Rows(iRow).Style = .Styles("EmptyCell")
                        End If
                    End If
                Next
                .Cols("Timesheet").Visible = False
            End With
        Else
            With grdExceptions
                .Tree.Column = 0
                .AllowMerging = AllowMergingEnum.Nodes
                .Tree.Style = TreeStyleFlags.SimpleLeaf
                .Subtotal(AggregateEnum.Sum, 0, 0, .Cols("CIS").Index, "")
                .Subtotal(AggregateEnum.Sum, 1, 1, .Cols("CIS").Index, "")
                .Subtotal(AggregateEnum.Sum, 2, 2, .Cols("CIS").Index, "")
            End With
        End If
        Me.grdExceptions.EndUpdate()
        grdExceptions.AutoSizeRows()
        grdExceptions.AutoSizeCols()
        ToggleExpansion()
    End Sub

    Public Sub ToggleExpansion()
        grdExceptions.BeginUpdate()
        ' Level 1 is always shown, and each checkbox opens one deeper level.
        grdExceptions.Tree.Show(1)
        If chkExpSite.Checked Then
            grdExceptions.Tree.Show(2)
        End If
        If chkExpStaff.Checked Then
            grdExceptions.Tree.Show(3)
        End If
        Me.grdExceptions.EndUpdate()
    End Sub
End Class
End Namespace

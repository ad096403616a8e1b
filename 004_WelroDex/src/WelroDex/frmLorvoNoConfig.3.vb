' Rebuilds the grouped tree view of one of the form's three FlexGrids (staff on both sides of the
' mapping, and site mappings) after its data or sort order changes. The caller passes the grid to
' rebuild and, when a header click triggered it, the sort event; passing Nothing keeps the current
' row order and only regroups. Every branch follows the same order: hide helper columns, set
' per-column sort flags, optionally sort, turn on tree merging, insert subtotal node rows,
' auto-size, then collapse the tree.
Imports C1.Win.C1FlexGrid
Imports WelroDex.LorvoNo

Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits Form

    Public Sub RedoGrouping(ByVal whichGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs)
        ' Redraw is suspended on all three grids, not only the target, so the column, sort and
        ' subtotal changes below paint once when it is restored at the end.
        grdBridaToStaff.Redraw = False
        grdSSStaff.Redraw = False
        grdSiteMappings.Redraw = False

        If whichGrid Is grdBridaToStaff Then
            With whichGrid
                Dim staffTable As DataTable = CType(.DataSource, DataTable)

                ' Helper key columns stay visible while a debugger is attached, which lets the
                ' underlying codes and IDs be inspected.
                If Not Debugger.IsAttached Then
                    .Cols(BridaToClasses.StaffDTNames.CentralSiteCode).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.SiteCode).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.CompanyId).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.DomeCompanyId).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.Select).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.PayrollSitename).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.Sitename).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.FullName).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.Partname).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.StaffCode).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.StaffLinkID).Visible = False
                End If
                ' This column follows the checkbox whether or not a debugger is attached, so the
                ' checkbox's handler can call this method to refresh it.
                .Cols(BridaToClasses.StaffDTNames.Terminated).Visible = chkIncTerminatedStaff.Checked

                'sort
                For i As Integer = 0 To .Cols.Count - 1
                    .Cols(i).Sort = SortFlags.AsDisplayed
                Next
                ' Columns 0 and 1 are the two grouping keys, so they always sort ascending and
                ' keep identical keys adjacent before Subtotal groups them.
                .Cols(0).Sort = SortFlags.Ascending
                .Cols(1).Sort = SortFlags.Ascending

                If e IsNot Nothing Then
                    ' Only a header click sorts: the clicked column takes the requested order, and
                    ' UseColSort then sorts across all columns using each column's own flag. If
                    ' the click was on column 0 or 1, that key's direction is replaced.
                    .Cols(e.Col).Sort = e.Order
                    .Sort(SortFlags.UseColSort, 0, .Cols.Count - 1)
                End If

                .Tree.Column = .Cols(BridaToClasses.StaffDTNames.FirstName).Index
                ' Freezing up to the tree column keeps the node captions in view while scrolling
                ' horizontally.
                .Cols.Frozen = .Cols(BridaToClasses.StaffDTNames.FirstName).Index
                .AllowMerging = AllowMergingEnum.Nodes
                .Tree.Style = TreeStyleFlags.SimpleLeaf

                ' Level 0 groups on column 0 and level 1 on column 1; both counts are written in
                ' the FirstName column, so a level-1 row shows how many staff share both keys.
                .Subtotal(AggregateEnum.Count, 0, 0, .Cols(BridaToClasses.StaffDTNames.FirstName).Index, "Group Total:")
                .Subtotal(AggregateEnum.Count, 1, 1, .Cols(BridaToClasses.StaffDTNames.FirstName).Index, "Group Total:")

                .AutoSizeCols()

                'Collapse Nodes
                .Tree.Show(2)
            End With
        End If

        If whichGrid Is grdSSStaff Then
            With whichGrid
                ' Sizing happens before the hidden columns are set and again after the subtotal
                ' rows are added, so the final widths include the node captions.
                .AutoSizeCols()

                If Not Debugger.IsAttached Then
                    .Cols(BridaToClasses.StaffDTNames.CentralSiteCode).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.SiteCode).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.DomeCompanyId).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.CompanyId).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.Select).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.PayrollSitename).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.Sitename).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.FullName).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.Partname).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.StaffCode).Visible = False
                    .Cols(BridaToClasses.StaffDTNames.StaffLinkID).Visible = False
                    ' Unlike grdBridaToStaff, Terminated is always hidden here, whatever the
                    ' checkbox says.
                    .Cols(BridaToClasses.StaffDTNames.Terminated).Visible = False
                End If

                .Tree.Column = .Cols(BridaToClasses.StaffDTNames.FirstName).Index
                .Cols.Frozen = .Cols(BridaToClasses.StaffDTNames.FirstName).Index
                .AllowMerging = AllowMergingEnum.Nodes
                .Tree.Style = TreeStyleFlags.SimpleLeaf

                'sort
                For i As Integer = 0 To .Cols.Count - 1
                    .Cols(i).Sort = SortFlags.AsDisplayed
                Next
                ' Same two-key ascending order as the other staff grid, required for the two
                ' subtotal levels below to group correctly.
                .Cols(0).Sort = SortFlags.Ascending
                .Cols(1).Sort = SortFlags.Ascending

                If e IsNot Nothing Then
                    .Cols(e.Col).Sort = e.Order
                    .Sort(SortFlags.UseColSort, 0, .Cols.Count - 1)
                End If

                .Subtotal(AggregateEnum.Count, 0, 0, .Cols(BridaToClasses.StaffDTNames.FirstName).Index, "Group Total:")
                .Subtotal(AggregateEnum.Count, 1, 1, .Cols(BridaToClasses.StaffDTNames.FirstName).Index, "Group Total:")

                .AutoSizeCols()

                'Collapse Nodes
                .Tree.Show(2)
            End With
        End If

        If whichGrid Is grdSiteMappings Then
            With whichGrid
                ' These columns are hidden even with a debugger attached, unlike the staff grids.
                .Cols(BridaToClasses.SiteDTNames.CentralSiteCode).Visible = False
                .Cols(BridaToClasses.SiteDTNames.IsCentral).Visible = False
                .Cols(BridaToClasses.SiteDTNames.SiteCode).Visible = False
                .Cols(BridaToClasses.SiteDTNames.SiteLinkID).Visible = False
                .Cols(BridaToClasses.SiteDTNames.PayrollSitename).Visible = False

                'sort
                For i As Integer = 0 To .Cols.Count - 1
                    .Cols(i).Sort = SortFlags.AsDisplayed
                Next
                .Cols(0).Sort = SortFlags.Ascending
                ' Enable is reset to AsDisplayed after column 0 is set, so this line takes effect
                ' if Enable is column 0.
                .Cols(BridaToClasses.SiteDTNames.Enable).Sort = SortFlags.AsDisplayed

                If e IsNot Nothing Then
                    .Cols(e.Col).Sort = e.Order
                    .Sort(SortFlags.UseColSort, 0, .Cols.Count - 1)
                End If

                ' The tree is drawn in the column after PayrollSitename rather than in a column
                ' looked up by name.
                .Tree.Column = .Cols(BridaToClasses.SiteDTNames.PayrollSitename).Index + 1
                .Cols.Frozen = 2
                .AllowMerging = AllowMergingEnum.Nodes
                .Tree.Style = TreeStyleFlags.SimpleLeaf

                ' AggregateEnum.None inserts one header node per distinct value in column 0,
                ' captioned in column 1, with no count, so this grid has a single grouping level.
                .Subtotal(AggregateEnum.None, 0, 0, 1, "Group Total:")

                .AutoSizeCols()

                'Collapse Nodes
                .Tree.Show(2)
            End With
        End If

        ' Restoring Redraw on all three grids repaints each one once with its final layout.
        grdBridaToStaff.Redraw = True
        grdSSStaff.Redraw = True
        grdSiteMappings.Redraw = True
    End Sub

End Class
End Namespace

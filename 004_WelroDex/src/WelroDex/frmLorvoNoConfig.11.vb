Imports System.ServiceModel
Imports C1.Win.C1FlexGrid
Imports WelroDex.SolriNia.SolriNia
Imports WelroDex.LorvoNo.BridaToClasses

Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits Form

    Private Sub BuildRosterTypeControls(sender As Object, e As EventArgs)
        Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            mSilkConfig.LoadRoleMappingsList()

            DisposeRosterTypeControls()

            For Each r In mSilkConfig.RosterRoleMappings.Items.Values
                Dim sub1 = (New uct_SimpleSalonRosterTypeToRoleMapping(r, mSilkConfig.BridaToUserRoles, mSilkConfig.BridaToTSRoles, mSilkConfig.BridaToLeaveRoles))
                fpRosterTypes.Controls.Add(sub1)
                Application.DoEvents()
            Next
        End Using
        ControlTools.ControlLayout.Apply(fpRosterTypes)
    End Sub

    ''' <summary>
    ''' Disposes every roster type mapping control. Disposing a control also removes it from
    ''' fpRosterTypes, so the panel is left empty.
    ''' </summary>
    Private Sub DisposeRosterTypeControls()
        For i As Integer = fpRosterTypes.Controls.Count - 1 To 0 Step -1
            fpRosterTypes.Controls(i).Dispose()
        Next
    End Sub

    Private Sub OnLoadSitesRequested(sender As Object, e As EventArgs)
        Loadsites()
    End Sub

    Sub Loadsites()
        LoadBridaToSites()
        Me.LoadSiteGrid()
    End Sub

#Region "Staff"

    Private Sub OnFilterChanged(sender As Object, e As EventArgs) Handles chkIncTerminatedStaff.CheckedChanged
        ApplyStaffGridFiltering()
    End Sub

    Sub ApplyStaffGridFiltering()
        Dim hideMatched As Boolean = GetCheckBoxChecked(GetHideMatchedCheckBox(Me))
        ' A search box holding only spaces counts as no search.
        Dim hasSearchString = Not (txtWlSearch.Text.Trim = "")
        Dim filterWLSearch As String = txtWlSearch.Text.Trim.ToUpper
        Dim excludeTerminated = Not chkIncTerminatedStaff.Checked

        Dim grdList As List(Of NewFlexGrid) = New List(Of NewFlexGrid) From {grdBridaToStaff, grdSSStaff}
        Dim notVisColNames As List(Of String) = New List(Of String) From {StaffDTNames.DomeOperatorId, StaffDTNames.StaffCode}
        ' This index comes from grdBridaToStaff but is used on both grids, so Terminated must sit
        ' at the same column position in grdSSStaff.
        Dim termColIndx As Integer = grdBridaToStaff.Cols.IndexOf(StaffDTNames.Terminated)
        IgnoreGridDataSource(grdBridaToStaff.DataSource)

        Dim r As Row, rows As Integer
        Dim nameMatches As Boolean

        For gridIdx = 0 To grdList.Count - 1
            'performance improvement with no visibility recalc
            grdList(gridIdx).Redraw = False
            grdList(gridIdx).Cols(StaffDTNames.Terminated).Visible = Not excludeTerminated

            rows = grdList(gridIdx).Rows.Count - 1
            For rowIdx = grdList(gridIdx).Rows.Fixed To rows
                r = grdList(gridIdx).Rows(rowIdx)
                r.Visible = True
                ' Group node rows are left visible here. HideGroupRowsAsRequired decides their
                ' visibility once their child rows are filtered.
                If r.IsNode Then Continue For

                r.Visible = True
                If hideMatched Then
                    ' Each grid is checked against its own link column, in the same order as
                    ' grdList: DomeOperatorId for grdBridaToStaff, StaffCode for grdSSStaff. An
                    ' empty link value means the row is unmatched.
                    r.Visible = r.Visible And r(notVisColNames(gridIdx)) = ""
                End If
                If hasSearchString Then
                    nameMatches = r(StaffDTNames.FullName).ToString.ToUpper.Contains(filterWLSearch)
                    r.Visible = r.Visible And nameMatches
                End If
                If excludeTerminated Then
                    r.Visible = r.Visible AndAlso Not r(termColIndx)
                End If
            Next
            HideGroupRowsAsRequired(grdList(gridIdx))
            ' Redraw must be turned back on for every grid, or the grid stops repainting.
            grdList(gridIdx).Redraw = True
        Next

    End Sub

    Private Sub SyncStaffSelection2(sender As Object, e As EventArgs)
        If grdBridaToStaff.Row > 0 Then
            Dim staffRow As Row = grdBridaToStaff.Rows(grdBridaToStaff.Row)
            If staffRow.Index > 0 Then
                If grdBridaToStaff.Cols.IndexOf(StaffDTNames.SiteCode) > 0 AndAlso grdSSStaff.Cols.IndexOf(StaffDTNames.SiteCode) > 0 Then
                    Dim rowSiteCode As String = staffRow(StaffDTNames.SiteCode).ToString
                    Dim surname As String = staffRow(StaffDTNames.Surname).ToString
                    ' Finds the first row whose site code matches exactly (case-insensitive, no
                    ' wrap), searching from row 1.
                    Dim siteRowIdx As Integer = grdSSStaff.FindRow(rowSiteCode, 1, grdSSStaff.Cols.IndexOf(StaffDTNames.SiteCode), False, True, False)
                    If siteRowIdx > 0 Then
                        grdSSStaff.Row = siteRowIdx
                        ' Walk up to the nearest group node and scroll it to the top, so the site
                        ' header stays in view above the selected row.
                        For groupRowIdx = siteRowIdx To 0 Step -1
                            If grdSSStaff.Rows(groupRowIdx).IsNode Then
                                grdSSStaff.TopRow = groupRowIdx
                                Exit For
                            End If
                        Next
                        ' The surname search starts at the site's first row. The site code check
                        ' below stops a match that has run into a later site's block.
                        Dim foundRowIdx As Integer = grdSSStaff.FindRow(surname, siteRowIdx, grdSSStaff.Cols.IndexOf(StaffDTNames.Surname), False, True, False)
                        If foundRowIdx > 0 Then
                            If grdSSStaff.Rows(foundRowIdx)(StaffDTNames.SiteCode) = rowSiteCode Then
                                grdSSStaff.ShowCell(foundRowIdx, 0)
                                grdSSStaff.Row = foundRowIdx
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    Private Sub ReloadRosterTypes(sender As Object, e As EventArgs)
        ' Replaced with a new empty mappings object so the reload starts from nothing.
        mSilkConfig.RosterRoleMappings = New clSimpleSalonRosterRoleMappings()
        BuildRosterTypeControls(sender, e)
    End Sub

    Private Sub OnSortColumn(sender As Object, e As SortColEventArgs) Handles grdSSStaff.AfterSort
        RedoGrouping(DirectCast(sender, C1FlexGrid), e)
    End Sub

    Private Sub OnRefreshRequested(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
End Class
End Namespace

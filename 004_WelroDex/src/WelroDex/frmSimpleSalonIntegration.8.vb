' Event handlers for the salon integration form, which pairs BridaTo staff with salon staff in two
' side-by-side grids grouped by site. Staff rows can be hidden once matched, searched by name, and
' kept lined up by site as the BridaTo selection moves. Saving rebuilds each site's operator
' mappings from the BridaTo grid and runs the site update script. It then drops those sites from
' the LoadedBridaToStaff cache before LoadStaffGrids reloads, so the grids show the saved data.
Imports ObsaTo
Imports ObsaTo.BridaToTypes.BridaToDataTypes
Imports ObsaTo.wlInterface
Imports C1.Win.C1FlexGrid
Imports WelroDex.SimpleSalonAPI
Imports WelroDex.ExternalInterfaces
Imports WelroDex.ExtIntegrationMatching
Imports BridaToSync
Imports MessageDialogs

Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 0 is the BridaTo grid, matched by operator id; index 1 is the salon grid, matched by
    ''' staff code. Row 0 is skipped as the header.
    ''' </summary>
    Private Sub FilterStaffGridRows(sender As Object, e As EventArgs)
        Dim aGrids As NewFlexGrid() = {grdBridaToStaff, grdExtIntStaff}
        Dim staffCodeCol As Integer = grdExtIntStaff.Cols(StaffListsMatching.col_Name_STAFFCODE).Index
        Dim i As Integer
        Dim c As Integer
        Dim r As C1.Win.C1FlexGrid.Row

        For i = 0 To 1
            ' Redraw stays off while visibility changes row by row, so the grid repaints once when
            ' it is restored below.
            aGrids(i).Redraw = False
            For c = 1 To aGrids(i).Rows.Count - 1
                r = aGrids(i).Rows(c)
                ' Each row is reset to visible first, so clearing the checkbox shows everything
                ' again, and unmatched rows stay visible either way.
                r.Visible = True
                If i = 1 Then
                    'SS Staff
                    If Not String.IsNullOrEmpty(CStr(r.Item(StaffListsMatching.col_Name_STAFFCODE))) Then
                        r.Visible = Not chkHideMatched.Checked
                    End If
                ElseIf i = 0 Then
                    'BridaTo staff
                    If Not String.IsNullOrEmpty(r.Item(StaffListsMatching.col_Name_OperatorId).ToString) Then
                        r.Visible = Not chkHideMatched.Checked
                    End If
                End If
            Next
            aGrids(i).Redraw = True
        Next
    End Sub

    Private Sub BuildOperatorMappings(sender As Object, e As EventArgs)
        Dim lastSiteCode As String = ""
        Dim siteIndex As Integer = -1
        Dim siteCodes As New List(Of String)
        Dim siteInfos As List(Of SimpleSalonSiteInfo) = BridaToSync.RosterSync2.LoadSiteInfos(AccessibleSites, False, False)
        Dim i As Integer
        Dim j As Integer
        Dim r As C1.Win.C1FlexGrid.Row
        Dim siteCode As Object
        Dim staffCode As Object
        Dim operatorId As Object
        Dim company As Object
        Dim errorText As String

        ' Rows must be grouped by site, because a site's mapping list is replaced whenever the
        ' site code differs from the previous row; a site split into two runs would keep only the
        ' last run's mappings.
        For i = 1 To grdBridaToStaff.Rows.Count - 1
            r = grdBridaToStaff.Rows(i)
            ' Group rows carry no staff data and are skipped.
            If r.IsNode Then Continue For

            siteCode = r.Item(StaffListsMatching.col_Name_SITECODE)
            staffCode = r.Item(StaffListsMatching.col_Name_STAFFCODE)
            operatorId = r.Item(StaffListsMatching.col_Name_OperatorId)
            company = r.Item(StaffListsMatching.col_Name_SSCOMPANY)

            If siteCode IsNot Nothing OrElse siteCode <> "" Then
                If lastSiteCode <> siteCode Then
                    'new site: start its operator mappings afresh
                    siteIndex = BridaToSync.RosterSync2.IndexOfSiteCode(siteInfos, siteCode.ToString)
                    ' The mappings loaded with the site are discarded, so the grid becomes the
                    ' complete mapping set for every site it contains.
                    siteInfos(siteIndex).OperatorMappings = New SimpleSalonOperatorMapping
                    siteInfos(siteIndex).OperatorMappings.Items = New List(Of SimpleSalonOperatorCodeMap)
                    siteInfos(siteIndex).OperatorMappings.Items.Clear()
                    ' Each saved site is recorded once, so its cached staff can be dropped after
                    ' the update.
                    If Not siteCodes.Contains(siteCode.ToString) Then siteCodes.Add(siteCode)
                    lastSiteCode = siteCode.ToString
                End If

                errorText = ""
                ' Only rows with both a staff code and an operator id become mappings, so clearing
                ' either side of a match removes it on save.
                If staffCode <> "" AndAlso operatorId <> "" Then
                    If staffCode Is Nothing Then Stop
                    siteInfos(siteIndex).OperatorMappings.Add(company, staffCode, operatorId, errorText)
                End If
            End If
        Next

        ' Writes the rebuilt mappings for the loaded sites in one call, before the cache is
        ' cleared and the grids reloaded.
        BridaToSync.RosterSync2.RunSiteUpdateScript(siteInfos)

        ' The cached BridaTo staff of each saved site is dropped so LoadStaffGrids reloads it from
        ' the updated data.
        For j = 0 To siteCodes.Count - 1
            If StaffListsMatching.LoadedBridaToStaff.ContainsKey(siteCodes(j)) Then
                StaffListsMatching.LoadedBridaToStaff.Remove(siteCodes(j))
            End If
        Next

        MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
        LoadStaffGrids(True)
    End Sub

    Private Sub SearchStaffGrid(sender As Object, e As EventArgs)
        Dim txtBox As TextBox = sender
        Dim txt As String = txtBox.Text.ToUpper
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = grdBridaToStaff
        Dim r As Integer
        Dim c As Integer
        Dim h As Boolean

        If sender Is txtssSearch Then
            g = grdExtIntStaff
        End If

        g.Redraw = False

        ' Runs bottom-up so a group row's staff rows below it already have their final visibility.
        ' With group rows 1 and 4 and staff rows 2, 3 and 5, rows 5, 4, 3, 2, 1 are handled in
        ' that order.
        For r = g.Rows.Count - 1 To 1 Step -1
            If g.Rows(r).IsNode Then
                'show the group row only when one of its staff rows is visible
                h = False
                ' Scans only this group's rows, stopping at the next group row.
                For c = r + 1 To g.Rows.Count - 1
                    If g.Rows(c).IsNode Then Exit For
                    If g.Rows(c).Visible Then
                        h = True
                        Exit For
                    End If
                Next
                g.Rows(r).Visible = h
            ElseIf txt = "" OrElse g.Rows(r).Item(StaffListsMatching.col_Name_STAFFNAME).ToString.ToUpper.Contains(txt) OrElse g.Rows(r).Item(StaffListsMatching.col_Name_DISPLAYNAME).ToString.ToUpper.Contains(txt) Then
                g.Rows(r).Visible = True
            Else
                g.Rows(r).Visible = False
            End If
        Next

        g.Redraw = True
    End Sub

    Private Sub HandleUnusedEvent(sender As Object, e As EventArgs)
    End Sub

    Private Sub UpdateSiteMappingFlags(sender As Object, e As EventArgs)
        Dim colEnabled As String = _siteMapping.col_Name_ENABLED
        Dim colCompany As String = _siteMapping.col_Name_SSCOMPANY
        Dim i As Integer

        ' Unchecking disables every site; checking enables only rows whose salon company is
        ' filled. Sites with companies in rows 1 and 3 and none in row 2 give True, False, True.
        For i = 1 To grdExtIntSiteMappings.Rows.Count - 1
            'a site is enabled only when it has a salon company
            grdExtIntSiteMappings.Rows.Item(i)(colEnabled) = chkEnable.Checked AndAlso grdExtIntSiteMappings.Rows.Item(i)(colCompany) IsNot Nothing AndAlso Not String.IsNullOrEmpty(CStr(grdExtIntSiteMappings.Rows.Item(i)(colCompany)))
        Next
    End Sub

    Private Sub SyncStaffSelection(sender As Object, e As RangeEventArgs)
        'detect change of a selection in bridato staff grid and line up the salon staff grid at the new site
        Dim oldRow As Integer = e.OldRange.r1
        Dim newRow As Integer = e.NewRange.r1
        ' Header or no-selection ranges are ignored.
        If oldRow <= 0 OrElse newRow <= 0 Then Exit Sub

        Dim strOldSiteCode As String = ""
        Dim strSiteCode As String = ""
        Dim strFindSiteCode As String
        Dim childNode As C1.Win.C1FlexGrid.Node
        Dim cp As Integer
        Dim ssTopRow As Integer

        ' Leaving a group row keeps the old site code empty, so moving from a group row always
        ' repositions the salon grid unless the new site code is also empty.
        If grdBridaToStaff.Rows(oldRow).IsNode Then
            If grdBridaToStaff.Rows(oldRow).Node.Children > 0 Then
                childNode = grdBridaToStaff.Rows(oldRow).Node.FirstChild
            End If
        Else
            strOldSiteCode = grdBridaToStaff.Rows(oldRow).Item(StaffListsMatching.col_Name_SITECODE).ToString
        End If

        If grdBridaToStaff.Rows(newRow).IsNode Then
            If grdBridaToStaff.Rows(newRow).Node.Children > 0 Then
                childNode = grdBridaToStaff.Rows(newRow).Node.FirstChild
            Else
                ' A group row without children steps to the next row, unless it is the last row.
                newRow = If(newRow >= grdBridaToStaff.Rows.Count - 1, newRow, newRow + 1)
                strSiteCode = grdBridaToStaff.Rows(newRow).Item(StaffListsMatching.col_Name_SITECODE)
            End If
        Else
            strSiteCode = grdBridaToStaff.Rows(newRow).Item(StaffListsMatching.col_Name_SITECODE).ToString
        End If
        ' The site code is read again here, so it comes from newRow in every case, including a
        ' group row with children.
        strSiteCode = grdBridaToStaff.Rows(newRow).Item(StaffListsMatching.col_Name_SITECODE).ToString

        If strOldSiteCode <> strSiteCode Then
            With grdBridaToStaff
                If newRow > 0 Then
                    strFindSiteCode = .Rows(newRow).Item(StaffListsMatching.col_Name_SITECODE)

                    'find the sitecode column index in the salon staff grid
                    cp = grdExtIntStaff.Cols(StaffListsMatching.col_Name_SITECODE).Index
                    ' Finds the first salon grid row, from row 1, whose site-code column holds
                    ' this site code.
                    ssTopRow = grdExtIntStaff.FindRow(strFindSiteCode, 1, cp, False)

                    ' TopRow is set one row above the match, so the row before the site's first
                    ' match is also in view.
                    If ssTopRow > 0 Then
                        'we located the site, so position the staff grid for it to be visible
                        grdExtIntStaff.TopRow = ssTopRow - 1
                    End If
                End If
            End With
        End If

        ' Focus handling runs after every accepted selection change, whether or not the site
        ' changed.
        DoFocus(sender, e)
    End Sub

    Private Sub OpenInterfaceRoster(sender As Object, e As EventArgs)
        ' Does nothing unless the active interface is SimpleSalon.
        If Not WhichInterface = enExternalInterfaces.SimpleSalon Then Exit Sub

        'show the salon software status and options
        ShowSimpleSalonRoster()
        MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
    End Sub

End Class
End Namespace

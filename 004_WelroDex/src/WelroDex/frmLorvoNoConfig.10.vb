' Copies edits from the site and staff mapping grids on this configuration form into the site and
' staff mapping collections held in mSilkConfig, together with the Dome credentials typed into the
' text boxes. Tab visibility changes load each grid the first time it is shown and then push every
' grid row into the mappings, while the row-change handlers push only the edited row.
' updateSiteMapFromGrid and updateStaffMapFromGrid are the shared per-row paths used by the bulk
' sync, the row handlers and the enable toggle.
Imports C1.Win.C1FlexGrid
Imports System.Web.Script.Serialization
Imports C1.Win.C1Command
Imports System.Web
Imports WelroDex.LorvoNo
Imports WelroDex.LorvoNo.BridaToClasses
Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used only for DBValue, which converts the link ID cell values before CStr turns them into
    ''' strings.
    ''' </summary>
    Dim mUtils As Utils

#Region "Grid Clicks"

    ''' <summary>
    ''' Acts only when manual matching is on and the current cell is in the Select column, assigning
    ''' that cell's value back to the row through the column-name indexer.
    ''' </summary>
    Private Sub SyncStaffSelection(sender As Object, e As EventArgs)
        If chkManualMatch.Checked Then
            If grdSSStaff.Col = grdSSStaff.Cols.IndexOf(BridaToClasses.StaffDTNames.Select) Then
                grdSSStaff.Rows(grdSSStaff.Row)(BridaToClasses.StaffDTNames.Select) = grdSSStaff(grdSSStaff.Row, BridaToClasses.StaffDTNames.Select)
            End If

        End If

    End Sub

#End Region

#Region "Tabs and mapping"

    ''' <summary>
    ''' A grid whose row count is 1 is treated as not yet loaded, so loading happens once, and it
    ''' happens before MapChangesToDataStructures so the sync loops see the rows. Roster type
    ''' controls are built only while the panel is empty, so revisiting the tab does not duplicate
    ''' them.
    ''' </summary>
    Private Sub grdSSMap_VisibleChanged(sender As Object, e As EventArgs)

        If tcMain.SelectedTab Is tpSiteMapping Then
            If grdSiteMappings.Rows.Count = 1 Then

                LoadSiteGrid()

            End If
            MapChangesToDataStructures()
        End If
        If tcMain.SelectedTab Is tpStaffMapping Then
            If grdBridaToStaff.Rows.Count = 1 Then LoadStaffGrids()
            MapChangesToDataStructures()
        End If
        If tcMain.SelectedTab Is tpRoleMappings Then
            If fpRosterTypes.Controls.Count = 0 Then BuildRosterTypeControls(sender, Nothing)
        End If


    End Sub

    Public Sub MapChangesToDataStructures()

        ' With no Dome company ID nothing is synced, and the credentials and mappings keep their
        ' previous values.
        If txtDomeCompanyID.Text = "" Then Exit Sub

        ' Redraw is turned off for the bulk loops, and the Finally block turns it back on even if
        ' a row update throws.
        grdSiteMappings.Redraw = False
        grdBridaToStaff.Redraw = False

        Try
            Using overlay As New Global.AppSettings.ControlHelpers.WaitingOverlay(Me)

                With mSilkConfig.DomeCredentials
                    .CompanyId = Trim(txtDomeCompanyID.Text)
                    .UserId = Trim(txtDomeUserId.Text)
                    .Password = Trim(txtDomePassword.Text)
                End With

                Dim emg As NewFlexGrid = grdSiteMappings
                ' The loop starts at Rows.Fixed to skip the header rows, and node rows are skipped
                ' because only data rows map to a site.
                For uRG As Integer = emg.Rows.Fixed To emg.Rows.Count - 1
                    Dim thisrow As Row = emg.Rows(uRG)
                    If thisrow.IsNode Then
                        Continue For
                    End If
                    updateSiteMapFromGrid(thisrow)
                Next
                emg = Nothing

                ' Every site mapping is stamped, including any that has no grid row. The untrimmed
                ' text is used here, so " 42 " gives the credentials "42" but gives each mapping "
                ' 42 ".
                For Each site As clSimpleSalonSiteMappings.clSiteMapping In mSilkConfig.SiteMappings.Items
                    site.DomeCompanyID = txtDomeCompanyID.Text
                Next

                Dim efg As NewFlexGrid = grdBridaToStaff
                For uRG As Integer = efg.Rows.Fixed To efg.Rows.Count - 1
                    Dim thisrow As Row = efg.Rows(uRG)
                    If thisrow.IsNode Then
                        Continue For
                    End If
                    updateStaffMapFromGrid(thisrow)
                Next
                efg = Nothing

                For Each staff As clSimpleSalonStaffMappings.clStaffMapping In mSilkConfig.StaffMappings.Items
                    staff.DomeCompanyID = txtDomeCompanyID.Text
                Next
            End Using
        Finally
            grdSiteMappings.Redraw = True
            grdBridaToStaff.Redraw = True
        End Try

    End Sub

#End Region

#Region "Mapping individual sites"

    Private Sub OnSiteGridRowChanged(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        ' Row 0 is skipped.
        If e.Row > 0 Then
            Dim thisrow As Row = grdSiteMappings.Rows(e.Row)
            updateSiteMapFromGrid(thisrow)
        End If
    End Sub

    Public Sub updateSiteMapFromGrid(ByVal thisrow As C1.Win.C1FlexGrid.Row)
        ' IndexOf returns -1 for a missing column, so rows are ignored until the grid has a link
        ' ID column.
        If grdSiteMappings.Cols.IndexOf(BridaToClasses.SiteDTNames.SiteLinkID) > 0 Then
            Dim silklinkid As String = CStr(mUtils.DBValue(thisrow.Item(BridaToClasses.SiteDTNames.SiteLinkID)))

            Dim psiteCode As String = CStr(thisrow.Item(BridaToClasses.SiteDTNames.SiteCode))

            ' Site mappings are looked up by site code and only updated here, never added, so a
            ' row with no matching mapping changes nothing.
            Dim dsiteMapping As clSimpleSalonSiteMappings.clSiteMapping = mSilkConfig.SiteMappings(psiteCode)

            If dsiteMapping IsNot Nothing Then
                Dim sitemapping As clSimpleSalonSiteMappings.clSiteMapping = dsiteMapping

                ' The company ID is read through a late-bound property get on the cell value, with
                ' the member name and argument taken from the string tables.
                sitemapping.SiteCompanyID = CStr(CallByName(thisrow.Item(BridaToClasses.SiteDTNames.CompanyId), GetResourceString(25204), CallType.Get, Global.StringTable.StringTable.GetMessageText(4832), ""))

                sitemapping.DomeCompanyID = txtDomeCompanyID.Text

                sitemapping.SiteEnabled = CBool(thisrow.Item(BridaToClasses.SiteDTNames.Enable))

                sitemapping = Nothing
            End If
        End If

    End Sub

    Private Sub OnStaffGridRowChanged(sender As Object, e As RowColEventArgs)
        If e.Row > 0 Then
            Dim thisrow As Row = grdBridaToStaff.Rows(e.Row)
            updateStaffMapFromGrid(thisrow)
        End If
    End Sub

    ''' <summary>
    ''' Depending on the row, a staff mapping is created, updated or left alone, with the staff code
    ''' as the key.
    ''' </summary>
    Public Sub updateStaffMapFromGrid(ByVal thisrow As C1.Win.C1FlexGrid.Row)

        If grdBridaToStaff.Cols.IndexOf(BridaToClasses.StaffDTNames.StaffLinkID) > 0 Then

            Dim silklinkid As String = CStr(mUtils.DBValue(thisrow.Item(BridaToClasses.StaffDTNames.StaffLinkID)))
            Dim staffcode As String = CStr(thisrow.Item(BridaToClasses.StaffDTNames.StaffCode))
            Dim domeopid As String = CStr(thisrow.Item(BridaToClasses.StaffDTNames.DomeOperatorId))
            Dim operatorid As String = CStr(thisrow.Item(BridaToClasses.StaffDTNames.OperatorId))
            Dim siteCompanyId As String = CStr(thisrow.Item(BridaToClasses.StaffDTNames.CompanyId))
            Dim centralSiteCode As String = CStr(thisrow.Item(BridaToClasses.StaffDTNames.CentralSiteCode))
            Dim terminated As Boolean = CBool(thisrow.Item(BridaToClasses.StaffDTNames.Terminated))
            Dim siteCode As String = CStr(thisrow.Item(BridaToClasses.StaffDTNames.SiteCode))

            Dim emapping As clSimpleSalonStaffMappings.clStaffMapping = mSilkConfig.StaffMappings.getMappingByStaffCode(staffcode)
            Dim fullname As String = CStr(thisrow.Item(BridaToClasses.StaffDTNames.FullName))

            ' With no mapping and an active staff member, a new mapping is added. With no mapping
            ' and a terminated staff member, nothing happens. An existing mapping is overwritten.
            If emapping Is Nothing And Not terminated Then
                emapping = New clSimpleSalonStaffMappings.clStaffMapping

                'Fill in the variables
                emapping.DomeCompanyID = txtDomeCompanyID.Text
                emapping.DomeOperatorID = domeopid
                emapping.OperatorID = operatorid
                emapping.StaffCode = staffcode
                emapping.StaffLinkID = silklinkid
                emapping.SiteCompanyID = siteCompanyId
                emapping.CentralSiteCode = centralSiteCode
                emapping.Sitecode = siteCode

                mSilkConfig.StaffMappings.Items.Add(emapping)
                ' Returning here skips the update block, because the new mapping already holds the
                ' same values.
                Return
            End If

            If emapping Is Nothing Then Return

            'Fill in the variables
            emapping.DomeCompanyID = txtDomeCompanyID.Text

            ' For a terminated row with an existing mapping, the Dome operator, operator and site
            ' company IDs become "", while the staff code, link ID, central site code and site
            ' code are still copied.
            emapping.DomeOperatorID = If(terminated, "", domeopid)
            emapping.OperatorID = If(terminated, "", operatorid)
            emapping.StaffCode = staffcode
            emapping.StaffLinkID = silklinkid

            emapping.SiteCompanyID = If(terminated, "", siteCompanyId)
            emapping.CentralSiteCode = centralSiteCode
            emapping.Sitecode = siteCode
        End If

    End Sub


#End Region

    Private Sub OnPlaceholderClick(sender As Object, e As EventArgs)

    End Sub


    Private Sub ApplyEnableToggleToSites(sender As Object, e As EventArgs)
        ' Each data row's Enable cell is set to the checkbox state, but only where the company ID
        ' cell is non-empty. For example, a checked toggle still leaves a row with a blank company
        ' ID disabled. Each row is then pushed to its mapping at once, without waiting for the
        ' next full sync.
        Dim uRG0 As Integer = grdSiteMappings.Rows.Count - 1
        For uRG As Integer = grdSiteMappings.Rows.Fixed To uRG0

            Dim thisrow As Row = grdSiteMappings.Rows(uRG)
            If thisrow.IsNode Then
                Continue For
            End If
            thisrow.Item(BridaToClasses.SiteDTNames.Enable) = chkEnableToggle.Checked AndAlso CBool(thisrow.Item(BridaToClasses.SiteDTNames.CompanyId) <> "")
            updateSiteMapFromGrid(thisrow)

        Next


    End Sub

End Class
End Namespace

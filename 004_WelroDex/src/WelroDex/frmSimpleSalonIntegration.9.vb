' Fills grids on the SimpleSalon integration form: a staff roster for the selected site and a
' per-site list of SimpleSalon resources. For the roster, RosterSync2.BuildRosterBySite returns
' roster entries keyed by "staff:resource" strings, and each entry is merged into a DataTable with
' one row per company set, key and day before the table is sorted and bound to a tree-style
' FlexGrid. LoadLists chooses a list routine from the list-type combo text. ShowSSResourcesList
' picks either every loaded site or only the selected one, then calls the SimpleSalon API for each
' enabled non-master site while updating a progress bar.
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.SimpleSalonAPI


Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits Form

    Public Sub ShowSimpleSalonRoster()

        Dim wlDateFrom As Date = dtRosterstartDate.Value
        wlDateFrom.AddDays(6)

        Dim siteCode As String = CType(cboRosterSiteList.SelectedItem, String)

        Dim ut As New Utils
        Dim rosterData As New DataTable

        With rosterData
            .Columns.Add("Facility")
            .Columns.Add(StringTable.StringTable.GetMessageText(272234))
            .Columns.Add(StringTable.StringTable.GetMessageText(670482), GetType(Date))
            .Columns.Add(StringTable.StringTable.GetMessageText(226426), GetType(String))
            .Columns.Add("CompanyID")
            .Columns.Add(StringTable.StringTable.GetMessageText(665058))
            .Columns.Add(StringTable.StringTable.GetMessageText(67442))
            .Columns.Add(StringTable.StringTable.GetMessageText(670506))
            .Columns.Add(StringTable.StringTable.GetMessageText(670530))
        End With

        Dim ssErrors = New List(Of SSError)

        Dim rosterBySite As SortedList(Of String, List(Of SSRoster))

        ' The returned keys are "staffID:resourceID" strings, which the loop below splits apart.
        rosterBySite = BridaToSync.RosterSync2.BuildRosterBySite(siteCode, wlDateFrom, ssErrors, Nothing, Nothing)

        rosterData.Rows.Clear()

        Dim roserKeyStaff As String
        Dim staffMemberID As String
        Dim resourceID As String
        Dim ownerID As String
        Dim staffMemberName As String
        Dim siteInfo As SimpleSalonSiteInfo
        Dim staffSiteCode As String
        Dim staffList As StaffList
        Dim searchMask As String
        Dim foundRows As DataRow()
        Dim row As DataRow

        For roserKeyStaff_idx As Integer = 0 To rosterBySite.Keys.Count - 1
            roserKeyStaff = rosterBySite.Keys(roserKeyStaff_idx)
            ' A key with no colon would make the index 1 lookup on the next line throw.
            staffMemberID = roserKeyStaff.Split(":")(0)
            resourceID = roserKeyStaff.Split(":")(1)

            ' Placeholder text stays as owner and name unless an operator mapping is found below.
            ownerID = StringTable.StringTable.GetMessageText(670550)
            staffMemberName = StringTable.StringTable.GetMessageText(670550)

            ' Site info comes from the selected site code rather than from the key, and it is read
            ' again for every key; if the read fails, all of that key's entries are skipped.
            siteInfo = New SimpleSalonSiteInfo(siteCode)

            If Not siteInfo.doRead() Then
                Continue For
            End If

            staffSiteCode = siteInfo.SiteCode
            staffList = ExternalInterfaces.BridatoData.ReadStaffForSite(staffSiteCode)

            ' An empty mapping result means the resource and staff pair has no linked code, so the
            ' placeholders are kept.
            If CStr(siteInfo.OperatorMappings.BridaToCode(resourceID, staffMemberID)) <> "" Then
                ownerID = CStr(siteInfo.OperatorMappings.BridaToCode(resourceID, staffMemberID))
                staffMemberName = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(staffSiteCode, staffList, True, True, ownerID, False, False, False, False, "", False, False)
            End If

            For roster_row = 0 To rosterBySite(roserKeyStaff).Count - 1

                Dim r = CType(rosterBySite(roserKeyStaff)(roster_row).roster, SimpleSalonAPI.Roster)

                Dim rosDate = r.StrictLocal_time_start().Date
                Dim rosStart = r.StrictLocal_time_start()
                Dim rosFinish = r.StrictLocal_time_end()
                Dim rosType = r.roster_type.name

                ' The filter matches company IDs, key and date, so shifts on the same day for the
                ' same key land in one row. For example, two shifts for key "12:3" on one date
                ' give a single row holding both time ranges.
                searchMask = StringTable.StringTable.GetMessageText(670572) & ut.MakeSel(siteInfo.CompanyIDs)
                searchMask = searchMask & StringTable.StringTable.GetMessageText(670602) & ut.Squote(roserKeyStaff)
                searchMask = searchMask & StringTable.StringTable.GetMessageText(670642) & ut.Squote(rosDate.ToString(StringTable.StringTable.GetMessageText(12760)))

                foundRows = rosterData.Select(searchMask)

                ' The first match is reused; otherwise a new row is made and its identifying
                ' columns are filled once.
                If foundRows.Length <> 0 Then
                    row = foundRows(0)
                Else
                    row = rosterData.NewRow

                    row.Item("CompanyID") = staffSiteCode
                    row.Item("Facility") = siteInfo.SiteName
                    row.Item(StringTable.StringTable.GetMessageText(665058)) = BridaToSync.RosterSync2.JoinWithSeparator(siteInfo.CompanyIDs)
                    row.Item(StringTable.StringTable.GetMessageText(67442)) = ownerID
                    row.Item(StringTable.StringTable.GetMessageText(670506)) = roserKeyStaff
                    row.Item(StringTable.StringTable.GetMessageText(272234)) = staffMemberName
                    row.Item(StringTable.StringTable.GetMessageText(670482)) = rosDate
                    row.Item(StringTable.StringTable.GetMessageText(226426)) = ""

                    rosterData.Rows.Add(row)
                End If

                ' A separator goes in only when the cell already holds an earlier shift, so the
                ' first shift has none in front of it.
                If row.Item(StringTable.StringTable.GetMessageText(597858)) <> "" Then
                    row.Item(StringTable.StringTable.GetMessageText(597858)) &= StringTable.StringTable.GetMessageText(21468)
                End If

                ' Each shift is appended as start, finish and roster type name, using the same
                ' time format for both times.
                row.Item(StringTable.StringTable.GetMessageText(597858)) &= rosStart.ToString(StringTable.StringTable.GetMessageText(670682))
                row.Item(StringTable.StringTable.GetMessageText(597858)) &= StringTable.StringTable.GetMessageText(5448) & rosFinish.ToString(StringTable.StringTable.GetMessageText(670682)) & StringTable.StringTable.GetMessageText(44902) & rosType & StringTable.StringTable.GetMessageText(173226)

            Next


        Next

        ' No columns are fixed, so the tree column at index 0 is not drawn as a header column.
        grdExternalRoster.Cols.Fixed = 0

        ' CopyToDataTable throws on an empty row set, so sorting is done only when rows exist.
        If rosterData.Rows.Count > 0 Then

            ' An empty filter with a sort expression returns every row in sorted order, copied
            ' into a new table for binding.
            rosterData = rosterData.Select("", StringTable.StringTable.GetMessageText(670700)).CopyToDataTable

        End If

        With grdExternalRoster

            .DataSource = rosterData

            .Cols(StringTable.StringTable.GetMessageText(670482)).Format = StringTable.StringTable.GetMessageText(670762)
            ' Key and ID columns stay in the data for lookups but are hidden from the user.
            .Cols("CompanyID").Visible = False
            .Cols(StringTable.StringTable.GetMessageText(665058)).Visible = False
            .Cols(StringTable.StringTable.GetMessageText(67442)).Visible = False
            .Cols(StringTable.StringTable.GetMessageText(670506)).Visible = False

            .AutoSizeCols()
            .Tree.Column = 0

            .Cols.Frozen = 6

            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free

            .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.SimpleLeaf

            ' Subtotal with no aggregate adds group nodes only, at levels 0 and 1, grouping on the
            ' first two columns without computing totals.
            .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 0, 0, 0, "0.00")
            .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 1, 1, 1, "0.00")

            .AutoSizeCols()

            ' Expands the tree so nodes down to level 2 are shown.
            .Tree.Show(2)

        End With

    End Sub

    Private Sub OnListsRequested(sender As System.Object, e As EventArgs)
        LoadLists()
    End Sub

    Public Sub LoadLists()

        ' Only these two exact texts are handled; any other text does nothing.
        Select Case CType(cboSSListTypes.Text, String)

            Case "Resources"
                ShowSSResourcesList()
            Case "Roster Types"
                ShowSSRosterTypesList()
        End Select


    End Sub


    Public Sub ShowSSResourcesList()

        Dim siteList = BridaToSync.RosterSync2.LoadSiteInfos(AccessibleSites, False, False)

        Dim masterSite = BridaToSync.RosterSync2.FindMasterSite(siteList)

        Dim currented_site As String = CType(Me.cboListsSiteList.SelectedItem, String)
        Dim siteID = currented_site
        Dim ut As New Utils

        ' The site list is converted to JSON and back into a new list, used when the selected site
        ' is the master.
        Dim se = JsonHelpers.JsonHelper.FROMJS(Of List(Of SimpleSalonSiteInfo))(JsonHelpers.JsonHelper.JS(siteList))

        ' When there is no master site, or the selection is not the master, only the selected site
        ' is loaded, so all sites are processed only when the master is selected.
        If masterSite Is Nothing OrElse masterSite.SiteCode <> currented_site Then
            se = New List(Of SimpleSalonSiteInfo)()
            se = BridaToSync.RosterSync2.LoadSiteInfos(New List(Of String) From {currented_site}, True, False)
        End If

        Dim ssResources = New SortedList(Of String, List(Of SimpleSalonAPI.Resources))
        Dim ssErrors = New SortedList(Of String, List(Of SSError))

        Dim siteInfo As SimpleSalonSiteInfo
        Dim siteSettings As clGarviDexSettings
        Dim savedSettings As clGarviDexSettings
        Dim sres As Object

        For row_idx As Integer = 0 To se.Count - 1

            pbload.Maximum = se.Count
            pbload.Value = row_idx + 1
            ' DoEvents lets the progress bar and label repaint during the long loop.
            Application.DoEvents()

            ' Master and disabled sites are counted in the progress bar but are never queried.
            If se(row_idx).IsMasterSite Then
                Continue For
            End If

            If Not se(row_idx).Enabled Then
                Continue For
            End If

            siteID = se(row_idx).SiteCode
            siteInfo = se(row_idx)

            ' The label shows the zero-based index against Count - 1; for three sites it runs from
            ' 0 to 2.
            lblProgress.Text = StringTable.StringTable.GetMessageText(670784) & row_idx.ToString() & StringTable.StringTable.GetMessageText(17368) & (se.Count - 1).ToString() & StringTable.StringTable.GetMessageText(4832) & siteInfo.SiteName
            Application.DoEvents()

            siteSettings = ReadGarvidexData(siteID)

            ' The shared GarviDex settings are cloned before the API call and assigned back after
            ' it, so each site's call starts from the same shared settings.
            savedSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

            sres = New SimpleSalonAPI(siteInfo, siteSettings).getSSResourcesList(False)

            ' The call returns either Resources or an SSError, and each is filed under the site
            ' code; any other result is ignored.
            If TypeOf sres Is SimpleSalonAPI.Resources Then
                If Not ssResources.ContainsKey(siteID) Then
                    ssResources.Add(siteID, New List(Of SimpleSalonAPI.Resources))
                End If
                ssResources(siteID).Add(CType(sres, SimpleSalonAPI.Resources))
            ElseIf TypeOf sres Is SSError Then
                If Not ssErrors.ContainsKey(siteID) Then
                    ssErrors.Add(siteID, New List(Of SSError))
                End If
                ssErrors(siteID).Add(CType(sres, SSError))
            End If

            _comodFiles.GarviDex = savedSettings

        Next


    End Sub


End Class

End Namespace

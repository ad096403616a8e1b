' Checks edits in the site-mapping grid, asks before closing when mappings have changed, and turns
' the grid rows into site info objects for the Simple Salon integration. Any cell change after
' initialisation sets the configmodified flag, which the closing handler reads to decide whether
' to ask before closing. BuildSiteinfoListFromGrid first loads stored site infos for every site
' code in the grid. When the shared Dome credentials are in use, it gets or reuses one token for
' the master site. It then builds one info per row, reusing stored infos and their operator
' mappings where they exist.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports WelroDex.SimpleSalonAPI
Imports WelroDex.ExtIntegrationMatching

Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    Private Sub OnGridRowColChanging(sender As Object, e As RowColEventArgs)
        Dim colIndex As Integer
        Dim row As Integer
        Dim siteCode As String
        Dim siteName As String

        ' Changes made while the grid is still being filled are ignored, so loading does not mark
        ' the configuration as modified.
        If Not _siteMapping.Initialised Then
            Return
        End If

        ' This is set for a change to any column, not only the company column, so any edit makes
        ' the close prompt appear.
        _siteMapping.configmodified = True
        grdExtIntSiteMappings.AutoSizeCols()
        colIndex = grdExtIntSiteMappings.Cols.IndexOf(_siteMapping.col_Name_SSCOMPANY)
        If e.Col <> colIndex Then
            Return
        End If

        siteCode = grdExtIntSiteMappings(e.Row, e.Col).ToString
        ' The search starts at row 1 and moves past each hit with row + 1, so every row holding
        ' the same company value is visited. The first match on a row other than the one being
        ' edited blocks the change, names that row's site, and blanks the edited cell.
        row = grdExtIntSiteMappings.FindRow(siteCode, 1, colIndex, False, True, False)
        Do While row > 0
            If row <> e.Row Then
                siteName = grdExtIntSiteMappings(row, _siteMapping.col_Name_SITENAME)
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(669494) & siteName, MsgBoxStyle.OkOnly, Nothing)
                e.Cancel = True
                grdExtIntSiteMappings(e.Row, e.Col) = ""
                Return
            End If
            row = grdExtIntSiteMappings.FindRow(siteCode, row + 1, colIndex, False, True, False)
        Loop
    End Sub

    Private Overloads Sub OnFormClosing(sender As Object, e As CancelEventArgs)
        If _siteMapping IsNot Nothing Then
            If _siteMapping.configmodified Then
                ' Only a Yes answer lets the form close and discard the changes.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetIndexedValue(669574), MsgBoxStyle.YesNo, GetIndexedValue(666260)) <> DialogResult.Yes Then
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    Public Function BuildSiteinfoListFromGrid() As List(Of SimpleSalonSiteInfo)
        Dim rlist As New List(Of SimpleSalonSiteInfo)

        Dim authInfo As New SortedList(Of String, AuthTokenInfo)
        Dim useDomeCredentials As Boolean = chkUseDomeCred.Checked
        Dim domeUsername As String = txtDomeUsername.Text
        Dim domePassword As String = txtDomePassword.Text
        Dim domeID As String = txtDomeId.Text
        Dim masterSiteCode As String = cboSiteMappingsiteList.SelectedValue
        Dim codelist As New List(Of String)

        ' Row 0 is skipped by this loop and the row-building loop below, so only the rows from 1
        ' onward are treated as site rows.
        For i As Integer = 1 To grdExtIntSiteMappings.Rows.Count - 1
            Dim sitecode As String = grdExtIntSiteMappings.Rows(i).Item(_siteMapping.col_Name_SITECODE)
            codelist.Add(sitecode)
        Next

        ' Stored infos are preloaded so that existing records and their operator mappings can be
        ' reused below.
        Dim infolist As List(Of SimpleSalonSiteInfo) = BridaToSync.RosterSync2.LoadSiteInfos(codelist, False, True)

        If useDomeCredentials Then
            'read site info in db
            Dim masterinfo As SimpleSalonSiteInfo = BridaToSync.RosterSync2.LoadSiteInfo(masterSiteCode)

            ' When no stored record exists for the selected code, the master is searched for among
            ' the loaded infos instead.
            If masterinfo Is Nothing Then
                masterinfo = BridaToSync.RosterSync2.FindMasterSite(infolist)
            End If

            'get authtoken
            Dim authToken As AuthTokenInfo = Nothing
            ' A new token is requested only when there is no master record or it has no saved
            ' token. Otherwise the saved token is reused without contacting the service.
            If masterinfo Is Nothing OrElse masterinfo.LastAuthToken Is Nothing Then
                If masterinfo Is Nothing Then
                    'create a new master site
                    masterinfo = New SimpleSalonSiteInfo(masterSiteCode)
                    masterinfo.UserName = domeUsername
                    masterinfo.Password = domePassword
                    masterinfo.IsMasterSite = True
                    masterinfo.SiteCodeForMasterSite = masterSiteCode

                    masterinfo.SiteName = If(_siteNames.ContainsKey(masterSiteCode), _siteNames(masterSiteCode), masterSiteCode)

                    masterinfo.UseMasterSiteAuthentication = useDomeCredentials
                    ' Replacing the loaded entry makes the row loop below reuse this new master
                    ' object. It is written before authentication, so it is saved even when
                    ' authentication then fails.
                    Dim replaceIndex = BridaToSync.RosterSync2.IndexOfSiteCode(infolist, masterSiteCode)
                    If (replaceIndex >= 0) Then
                        infolist(replaceIndex) = masterinfo
                    End If
                    masterinfo.doWrite()
                End If
                Dim authReq As New AuthTokenRequest(domeUsername, domePassword, domeID)
                Dim authRes As AuthTokenRes = authReq.Authenticate
                ' On failure the function returns Nothing rather than an empty list, so callers
                ' must check for it.
                If Not authRes.success Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(669698), MsgBoxStyle.OkOnly, Nothing)
                    Return Nothing
                End If

                authToken = New AuthTokenInfo()
                authToken.RequestItem = authReq
                authToken.TokenItem = authRes
            Else
                authToken = masterinfo.LastAuthToken
            End If

            authInfo.Add(masterSiteCode, authToken)

        End If

        For i As Integer = 1 To grdExtIntSiteMappings.Rows.Count - 1

            Dim row As C1.Win.C1FlexGrid.Row = grdExtIntSiteMappings.Rows(i)
            Dim sitecode As String = row.Item(_siteMapping.col_Name_SITECODE)
            Dim dbName As String = row.Item(_siteMapping.col_Name_SSCOMPANY)
            Dim username As String = row.Item(_siteMapping.col_Name_SSUSERNAME)
            Dim password As String = row.Item(_siteMapping.col_Name_SSPASSWORD)
            Dim verified As Boolean = row.Item(_siteMapping.col_Name_VERIFIED)
            Dim enabled As Boolean = row.Item(_siteMapping.col_Name_ENABLED)
            Dim sitename As String = row.Item(_siteMapping.col_Name_SITENAME)
            Dim info As New SimpleSalonSiteInfo
            Dim authtoken As AuthTokenInfo = Nothing
            ' With shared credentials every row gets the master token. Otherwise each row
            ' authenticates with its own username, password and company value as the database
            ' name.
            If useDomeCredentials AndAlso authInfo.ContainsKey(masterSiteCode) Then
                authtoken = authInfo.Item(masterSiteCode)
            Else
                authtoken = New AuthTokenInfo
                Dim authreq As New AuthTokenRequest(username, password, dbName)
                Dim authresp As AuthTokenRes = authreq.Authenticate
                authtoken.RequestItem = authreq
                authtoken.TokenItem = authresp
            End If

            Dim replaceIndex = BridaToSync.RosterSync2.IndexOfSiteCode(infolist, sitecode)
            ' A new site starts with empty operator mappings, while an existing site keeps its
            ' stored ones.
            Dim opmaps As New SimpleSalonOperatorMapping()
            If replaceIndex >= 0 Then
                opmaps = infolist(replaceIndex).OperatorMappings
                info = infolist(replaceIndex)
            Else
                info = New SimpleSalonSiteInfo(sitecode)
            End If

            With info
                ' The company cell may hold a comma-separated list. For example, "12,15" gives two
                ' IDs, and an empty cell gives an empty list.
                .CompanyIDs = If(dbName = "", New List(Of String), dbName.Split(",").ToList)
                .Enabled = enabled
                .IsMasterSite = sitecode = masterSiteCode
                .LastAuthToken = authtoken
                .OperatorMappings = opmaps
                .Password = password
                .SiteCode = sitecode
                .SiteCodeForMasterSite = If(useDomeCredentials, masterSiteCode, "")
                .UseMasterSiteAuthentication = useDomeCredentials
                .UserName = username
                .SiteName = sitename
                ' The master row always takes the Dome username and password, overriding whatever
                ' its grid row contains.
                If .IsMasterSite Then
                    .UserName = domeUsername
                    .Password = domePassword
                End If

            End With
            rlist.Add(info)


        Next

        ' The result holds one entry per grid row from row 1 onward, in grid order.
        Return rlist
    End Function
End Class

End Namespace

' Builds and fills a C1FlexGrid for per-site external integration settings, one row per site.
' InitGrid creates the columns, named by the public name fields, and adds named cell styles.
' LoadInfo loads the site records, fills in blank names, sorts them, and writes each record into a
' row with the record kept as the row's UserData. LoadInfo calls InitGrid only when Initialised is
' False, so columns and styles are added once per instance. Loading is True while LoadInfo writes
' rows and is public, so other code can check it.
Imports WelroDex.SimpleSalonAPI
Imports C1.Win.C1FlexGrid

Namespace WelroDex.ExtIntegrationMatching

    Public Class ExternalIntegrationSiteMapping

        ''' <summary>
        ''' Each value is used both as a column's Name and its Caption, and as the key for Cols(...)
        ''' and row indexers in LoadInfo, so changing one renames the column and updates its lookups
        ''' together.
        ''' </summary>
        Public col_Name_ENABLED As String = "Enabled"
        Public col_Name_VERIFIED As String = "Verified"
        Public col_Name_SITECODE As String = "SiteCode"
        Public col_Name_SITENAME As String = "Site"
        Public col_Name_SSCOMPANY As String = "SimpleSalon.ComapnyIDs"
        Public col_Name_SSUSERNAME As String = "SimpleSalon.UserName"
        Public col_Name_SSPASSWORD As String = "Simple Salon.Password"
        Public col_Name_SSMESSAGES As String = "Simple Salon.Messages"
        Public col_Name_SSOPERATORS As String = "Simple Salon.Operators"
        Public col_Name_SSROSTERS As String = "Simple Salon.Rosters"
        Public col_Name_UseDomeCredentials As String = "UseDomeCredentials"

        Public Initialised As Boolean = False
        Public Loading As Boolean = False

        Public MyGrid As C1FlexGrid

        ''' <summary>
        ''' Clears the grid down to the header row and no columns, then adds ten columns in the
        ''' order they appear on screen.
        ''' </summary>
        Public Sub InitGrid(ByRef grdExtSiteMappings As C1FlexGrid, ByVal SiteList As List(Of SimpleSalonSiteInfo))

            With grdExtSiteMappings
                .Rows.Count = 1
                .Cols.Count = 0
                .AllowEditing = True
            End With
            ' The site returned here is used only for the UseMasterSiteAuthentication check; if
            ' none is found, a blank SimpleSalonSiteInfo is used so that check never runs on
            ' Nothing.
            Dim siteInfo As SimpleSalonSiteInfo = BridaToSync.RosterSync2.FindMasterSite(SiteList)

            If siteInfo Is Nothing Then siteInfo = New SimpleSalonSiteInfo

            Dim col_siteCode As Column = grdExtSiteMappings.Cols.Add
            With col_siteCode
                .Name = col_Name_SITECODE
                .Caption = .Name
                ' The site code column is shown only to system engineers; LoadInfo applies this
                ' rule again on every load.
                .Visible = _comodFiles.Access.IsSystemEngineer
                .AllowEditing = False
                .TextAlign = TextAlignEnum.LeftCenter
            End With

            Dim col_verified As Column = grdExtSiteMappings.Cols.Add
            With col_verified
                .Name = col_Name_VERIFIED
                .Caption = .Name
                ' Boolean columns show as check boxes; Verified is read-only while Enabled can be
                ' edited.
                .DataType = GetType(Boolean)
                .AllowEditing = False
                .TextAlign = TextAlignEnum.LeftCenter
            End With


            Dim col_enabled As Column = grdExtSiteMappings.Cols.Add
            With col_enabled
                .Name = col_Name_ENABLED
                .Caption = .Name
                .DataType = GetType(Boolean)
                .AllowEditing = True
                .TextAlign = TextAlignEnum.LeftCenter
            End With

            Dim col_sitename As Column = grdExtSiteMappings.Cols.Add
            With col_sitename
                .Name = col_Name_SITENAME
                .Caption = .Name
                .AllowEditing = False
                .TextAlign = TextAlignEnum.LeftCenter
            End With

            Dim col_SScompanyIDs As Column = grdExtSiteMappings.Cols.Add
            With col_SScompanyIDs
                .Name = col_Name_SSCOMPANY
                .Caption = .Name
                .AllowEditing = True
                .TextAlign = TextAlignEnum.LeftCenter
            End With

            Dim col_SSusername As Column = grdExtSiteMappings.Cols.Add
            With col_SSusername
                .Name = col_Name_SSUSERNAME
                .Caption = .Name
                .AllowEditing = True
                .TextAlign = TextAlignEnum.LeftCenter
            End With

            Dim col_SSPassword As Column = grdExtSiteMappings.Cols.Add
            With col_SSPassword
                .Name = col_Name_SSPASSWORD
                .Caption = .Name
                .AllowEditing = True
                .TextAlign = TextAlignEnum.LeftCenter
            End With

            Dim col_SSOPERATORS As Column = grdExtSiteMappings.Cols.Add
            With col_SSOPERATORS
                .Name = col_Name_SSOPERATORS
                .Caption = .Name
                .DataType = GetType(Boolean)
                .AllowEditing = False
                .TextAlign = TextAlignEnum.LeftCenter
            End With


            Dim col_SSROSTERS As Column = grdExtSiteMappings.Cols.Add
            With col_SSROSTERS
                .Name = col_Name_SSROSTERS
                .Caption = .Name
                .DataType = GetType(Boolean)
                .AllowEditing = False
                .TextAlign = TextAlignEnum.LeftCenter
            End With

            Dim col_SSMessages As Column = grdExtSiteMappings.Cols.Add
            With col_SSMessages
                .Name = col_Name_SSMESSAGES
                .Caption = .Name
                .AllowEditing = False
                .WidthDisplay = 200
                .TextAlign = TextAlignEnum.LeftCenter
            End With

            ' The credential columns are only hidden here; LoadInfo still writes the user name and
            ' password into them.
            If siteInfo.UseMasterSiteAuthentication Then
                grdExtSiteMappings.Cols(col_Name_SSUSERNAME).Visible = False
                grdExtSiteMappings.Cols(col_Name_SSPASSWORD).Visible = False
            End If
            ' These named styles are created but not applied to any cell by this class, so other
            ' code can apply them by name.
            Dim cs As C1.Win.C1FlexGrid.CellStyle
            cs = grdExtSiteMappings.Styles.Add("Verified")
            cs.BackColor = Color.LightGreen
            cs = grdExtSiteMappings.Styles.Add("Error")
            cs.BackColor = Color.MistyRose
            cs.WordWrap = True
            cs = grdExtSiteMappings.Styles.Add("VerifyButton")
            cs.ImageAlign = ImageAlignEnum.CenterCenter
            cs = grdExtSiteMappings.Styles.Add("Information")
            cs.ImageAlign = ImageAlignEnum.Hide

            Initialised = True

        End Sub

        ''' <summary>
        ''' Loads and prepares the site list, builds the grid on first use, then rebuilds all data
        ''' rows with the InitialSitecode site placed first.
        ''' </summary>
        Public Sub LoadInfo(ByVal InitialSitecode As String, ByVal ConfigGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal ForSites As List(Of String), ByVal SiteNames As SortedList(Of String, String))

            Dim siteList As List(Of SimpleSalonSiteInfo) = BridaToSync.RosterSync2.LoadSiteInfos(ForSites, False, True)

            For i = 0 To siteList.Count - 1

                ' A blank name is filled from SiteNames by site code, or set to "Unknown Name";
                ' for example, code "S01" with entry "S01"→"Central" becomes "Central".
                If siteList(i).SiteName = "" Then
                    Dim sitename As String = "Unknown Name"
                    If SiteNames.ContainsKey(siteList(i).SiteCode) Then sitename = SiteNames(siteList(i).SiteCode)
                    siteList(i).SiteName = sitename
                End If

            Next

            ' Sorting happens before any rows are written, so rows follow this order, apart from
            ' the initial site.
            BridaToSync.RosterSync2.RemoveNullsAndSort(siteList)
            Loading = True

            ' The freshly loaded list is passed to InitGrid, so the master site is looked for
            ' among these sites.
            If Not Me.Initialised Then InitGrid(ConfigGrid, siteList)

            With ConfigGrid
                ' Redraw stays off until the rows are written and sized at the end; setting
                ' Rows.Count to 1 removes the old data rows but keeps the header.
                .Redraw = False
                .Rows.Count = 1
                .Cols(Me.col_Name_SITECODE).Visible = _comodFiles.Access.IsSystemEngineer

                For i = 0 To siteList.Count - 1
                    Dim sitemap As SimpleSalonSiteInfo = siteList(i)

                    Dim DR As Row
                    ' Inserting at index 1 puts this site directly under the header; with sites A,
                    ' B(initial), C the order becomes B, A, C.
                    If sitemap.SiteCode = InitialSitecode Then
                        DR = .Rows.Insert(1)
                    Else
                        DR = .Rows.Add
                    End If


                    DR(Me.col_Name_ENABLED) = sitemap.Enabled
                    DR(Me.col_Name_SITECODE) = sitemap.SiteCode
                    ' Decodes only the &amp; and &quot; entities for display; for example, "Smith
                    ' &amp; Co" shows as "Smith & Co".
                    DR(Me.col_Name_SITENAME) = sitemap.SiteName.Replace("&amp;", "&").Replace("&quot;", """")

                    ' The company IDs are joined into a single cell string.
                    DR(Me.col_Name_SSCOMPANY) = BridaToSync.RosterSync2.JoinWithSeparator(sitemap.CompanyIDs)
                    DR(Me.col_Name_SSPASSWORD) = sitemap.Password
                    DR(Me.col_Name_SSUSERNAME) = sitemap.UserName

                    ' The Verified, Operators and Rosters flags are reset to False on every load,
                    ' whatever their state before.
                    DR(Me.col_Name_VERIFIED) = False
                    DR(col_Name_SSOPERATORS) = False
                    DR(col_Name_SSROSTERS) = False

                    ' Keeps the source record on the row so later code can get the full object
                    ' back from a grid row.
                    DR.UserData = sitemap

                Next

            End With

            ' Loading is cleared before the columns and rows are auto-sized and the grid is
            ' redrawn.
            Loading = False
            Me.Initialised = True

            ConfigGrid.AutoSizeCols()
            ConfigGrid.AutoSizeRows()
            ConfigGrid.Redraw = True

        End Sub
        Public configmodified As Boolean = False

    End Class

End Namespace

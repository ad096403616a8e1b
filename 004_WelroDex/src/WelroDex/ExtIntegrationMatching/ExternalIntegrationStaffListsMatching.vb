' Builds two side-by-side staff lists so that BridaTo staff can be matched against SimpleSalon
' operators for every enabled, non-master site. MakeDatatables creates two tables with the same
' column set, and InitGrid binds each grid to its table and styles the columns. LoadInfo fills
' both tables from per-site caches, calling the external sources only when a cache entry is
' missing, empty or a reload is requested. It then sorts both tables, rebinds the grids and groups
' rows by site when more than one site was loaded. InitGrid runs once, on the first LoadInfo, and
' the two caches must already exist before LoadInfo is called.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report
Imports ObsaTo.Core
Imports BridaToAPI

Namespace WelroDex.ExtIntegrationMatching
''' <summary>
''' Holds the column names, the two bound tables and the per-site staff caches that InitGrid and
''' LoadInfo share across calls.
''' </summary>
Public Class ExternalIntegrationStaffListsMatching
#Region "Initialisation"
    ''' <summary>
    ''' Each col_Name_ value is used as a DataTable column name, as a grid column key after binding,
    ''' and inside the sort string, so renaming one changes all three together.
    ''' </summary>
    Public col_Name_SITECODE As String = "SITECODE"
    Public col_Name_SITENAME As String = "SITENAME"
    Public col_Name_SSCOMPANY As String = "SSCOMPANY"
    Public col_Name_STAFFCODE As String = "STAFFCODE"
    Public col_Name_STAFFNAME As String = "STAFFNAME"
    Public col_Name_PARTIALSTAFFNAME As String = "PARTIALSTAFFNAME"
    Public col_Name_STAFFFIRSTNAME As String = "STAFFFIRSTNAME"
    Public col_Name_STAFFLASTNAME As String = "STAFFLASTNAME"
    Public col_Name_STAFFDOB As String = "STAFFDOB"
    Public col_Name_STAFFGENDER As String = "STAFFGENDER"
    Public col_Name_STAFFEMAIL As String = "STAFFEMAIL"
    Public col_Name_OperatorId As String = "OperatorId"
    Public col_Name_Terminated As String = "Terminated"
    Public col_Name_DISPLAYNAME As String = "DISPLAYNAME"
    Public col_Name_ExistingMatch As String = "ExistingMatch"
    Public col_Name_SELECT As String = "SELECT"
    Public col_name_USEROBJECT As String = "USEROBJECT"
    Public col_name_COMPID_OPID As String = "COMPID_OPID"
    ''' <summary>
    ''' Set by InitGrid and again at the end of LoadInfo, so later LoadInfo calls reuse the existing
    ''' tables and grid setup instead of rebuilding them.
    ''' </summary>
    Public Initialised As Boolean
    ''' <summary>
    ''' True only while LoadInfo is refilling the tables and grids.
    ''' </summary>
    Public Loading As Boolean
    Public MyGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Public configmodified As Boolean

    ''' <summary>
    ''' Cache of BridaTo staff keyed by site code, kept across LoadInfo calls. LoadInfo calls
    ''' ContainsKey on it directly, so the list must be created before the first call.
    ''' </summary>
    Public LoadedBridaToStaff As SortedList(Of String, StaffList)
    ''' <summary>
    ''' Cache of SimpleSalon operator results keyed by site code, handled the same way as the
    ''' BridaTo cache; entries are also refetched when the stored result did not succeed.
    ''' </summary>
    Public LoadedSSStaff As SortedList(Of String, SimpleSalonAPI.SSoperators)
    ''' <summary>
    ''' Raised once per site in LoadInfo, skipped sites included. For example, three sites give
    ''' (1,3), (2,3) and (3,3).
    ''' </summary>
    Public Event SiteProcess(ByVal Done As Integer, ByVal todo As Integer)

    Public Sub New()
    End Sub
#End Region
    Public BridaToStaffDT As DataTable
    Public SSStaffDT As DataTable


    ''' <summary>
    ''' Both tables get the identical column list, so one set of column keys and one sort string
    ''' serve both grids.
    ''' </summary>
    Public Sub MakeDatatables()
        Dim DTs As DataTable() = {BridaToStaffDT, SSStaffDT}
        For DTCount As Integer = 0 To DTs.Length - 1
            DTs(DTCount) = New DataTable
            Dim DT As DataTable = DTs(DTCount)
            DT.Columns.Add(col_Name_SITENAME)
            ' SELECT is the only column with a default value, so new rows start with False here
            ' and not DBNull.
            With DT.Columns.Add(col_Name_SELECT)
                .DataType = GetType(Boolean)
                .DefaultValue = False
            End With

            DT.Columns.Add(col_Name_SSCOMPANY)
            DT.Columns.Add(col_Name_STAFFCODE)

            DT.Columns.Add(col_Name_OperatorId)
            DT.Columns.Add(col_Name_STAFFFIRSTNAME)
            DT.Columns.Add(col_Name_STAFFLASTNAME)
            DT.Columns.Add(col_Name_DISPLAYNAME)
            DT.Columns.Add(col_Name_STAFFDOB)
            DT.Columns.Add(col_Name_STAFFGENDER)
            DT.Columns.Add(col_Name_Terminated).DataType = GetType(Date)
            DT.Columns.Add(col_Name_STAFFNAME)
            DT.Columns.Add(col_Name_PARTIALSTAFFNAME)

            DT.Columns.Add(col_Name_ExistingMatch).DataType = GetType(Boolean)
            DT.Columns.Add(col_Name_SITECODE)
            DT.Columns.Add(col_name_COMPID_OPID)
            DT.Columns.Add(col_name_USEROBJECT)
        Next

        ' MakeDatatables fills the local array, not the fields. The two new tables reach
        ' BridaToStaffDT and SSStaffDT only through these assignments; without them both fields
        ' keep their old values.
        BridaToStaffDT = DTs(0)
        SSStaffDT = DTs(1)
    End Sub
    ''' <summary>
    ''' Binding each grid to its table creates grid columns named after the table columns, and only
    ''' then can the named .Cols lookups below find them.
    ''' </summary>
    Public Sub InitGrid(ByRef grdBridaToStaff As C1FlexGrid, ByRef grdSSStaff As C1FlexGrid)
        Dim Grids As C1FlexGrid() = {grdBridaToStaff, grdSSStaff}
        MakeDatatables()
        Dim DTs As DataTable() = {BridaToStaffDT, SSStaffDT}
        For DTCount As Integer = 0 To Grids.Length - 1
            With Grids(DTCount)
                ' The grid is reset to a single fixed row and no columns before binding, so
                ' nothing from an earlier layout carries over.
                .Rows.Count = 1
                .Cols.Count = 0
                .AllowEditing = False

                .DataSource = DTs(DTCount)
                With .Cols(col_Name_SITENAME)
                    .AllowEditing = False
                    .TextAlign = TextAlignEnum.LeftCenter
                End With


                With .Cols(col_Name_SSCOMPANY)
                    .Visible = True
                    .AllowEditing = False
                    .TextAlign = TextAlignEnum.LeftCenter

                End With


                With .Cols(col_Name_STAFFCODE)
                    .AllowEditing = False
                    .Visible = False
                    .TextAlign = TextAlignEnum.LeftCenter
                End With

                ' OperatorId is the only column set to editable, but the grid itself has
                ' AllowEditing False just above.
                With .Cols(col_Name_OperatorId)
                    .AllowEditing = True
                    .TextAlign = TextAlignEnum.LeftCenter
                End With

                With .Cols(col_Name_STAFFFIRSTNAME)
                    .AllowEditing = False
                    .TextAlign = TextAlignEnum.LeftCenter
                End With

                With .Cols(col_Name_STAFFLASTNAME)
                    .AllowEditing = False
                    .TextAlign = TextAlignEnum.LeftCenter
                End With

                With .Cols(col_Name_DISPLAYNAME)
                    .AllowEditing = False
                    .TextAlign = TextAlignEnum.LeftCenter
                End With


                With .Cols(col_Name_STAFFDOB)
                    .AllowEditing = False
                    .TextAlign = TextAlignEnum.LeftCenter
                End With


                With .Cols(col_Name_STAFFGENDER)
                    .AllowEditing = False
                    .TextAlign = TextAlignEnum.LeftCenter
                End With

                ' The grid column is typed as Date to match the table column, so terminated values
                ' show as dd/MM/yyyy.
                With .Cols(col_Name_Terminated)
                    .AllowEditing = False
                    .DataType = GetType(Date)
                    .Format = "dd/MM/yyyy"
                    .TextAlign = TextAlignEnum.LeftCenter
                End With


                With .Cols(col_Name_STAFFNAME)
                    .AllowEditing = False
                    .Visible = False
                    .TextAlign = TextAlignEnum.LeftCenter
                End With


                With .Cols(col_Name_ExistingMatch)
                    .DataType = GetType(Boolean)
                    .AllowEditing = False
                    .TextAlign = TextAlignEnum.LeftCenter
                End With

                With .Cols(col_Name_SITECODE)
                    .Visible = True
                    .AllowEditing = False
                    .TextAlign = TextAlignEnum.LeftCenter
                End With


                With .Cols(col_name_USEROBJECT)
                    .Visible = False
                    .AllowEditing = False
                End With


                With .Cols(col_name_COMPID_OPID)
                    .Visible = False
                    .AllowEditing = False
                End With


                ' Named styles for matched and unmatched rows and their buttons are only defined
                ' here; nothing in this class applies them to cells.
                Dim s As CellStyle = .Styles.Add("ExistingMatch")
                s.BackColor = Color.LightGreen
                Dim s1 As CellStyle = .Styles.Add("NoMatch")
                s1.BackColor = Color.MistyRose
                s1.WordWrap = True


                .Styles.Add("ExistingMatchButton").ImageAlign = ImageAlignEnum.CenterCenter
                .Styles.Add("NoMatchButton").ImageAlign = ImageAlignEnum.Hide

            End With
        Next
        Initialised = True
    End Sub
    ''' <summary>
    ''' Clears and refills both tables site by site, then replaces each table with a sorted copy and
    ''' rebinds. The search lists are cleared and get one entry for every row added.
    ''' </summary>
    Public Sub LoadInfo(ByRef BridaToImportGrid As C1FlexGrid, ByRef SSStaffGrid As C1FlexGrid, SiteGarvidex As clGarviDexSettings, siteAccess As clAccess, SiteList As List(Of SimpleSalonAPI.SimpleSalonSiteInfo), ByRef BridaToSearchlist As StaffSearch, ByRef SSSearchlist As StaffSearch, ReloadStaffLists As Boolean)
        Loading = True
        If Not Initialised Then
            ' InitGrid is needed before the Rows.Clear calls below, because it is what creates the
            ' two tables.
            InitGrid(BridaToImportGrid, SSStaffGrid)
        End If
        BridaToStaffDT.Rows.Clear()
        SSStaffDT.Rows.Clear()
        ' The grids are unbound and redraw is off while rows are added, so the grids do not
        ' repaint for each new row.
        BridaToImportGrid.DataSource = Nothing
        SSStaffGrid.DataSource = Nothing
        BridaToImportGrid.Redraw = False
        BridaToImportGrid.Rows.Count = 1

        SSStaffGrid.Redraw = False
        SSStaffGrid.Rows.Count = 1

        BridaToSearchlist.Clear()
        SSSearchlist.Clear()
        Dim tmputils As New Utils

        Dim SiteCount As Integer = 0

        For Site As Integer = 0 To SiteList.Count - 1
            Dim NewRow As DataRow = Nothing
            With SiteList(Site)
                ' Reports progress before the filter below, so disabled sites and master sites
                ' still count toward the total.
                RaiseEvent SiteProcess(Site + 1, SiteList.Count)

                ' Only enabled sites with at least one company ID that are not master sites get
                ' rows. SiteCount counts these sites and later decides whether rows are grouped.
                If .Enabled AndAlso .CompanyIDs.Count > 0 AndAlso Not .IsMasterSite Then
                    SiteCount += 1

                    Select Case .SiteCode
                        Case "UNIFY"
                        Case "ATAGENTS"
                        Case Else
                    End Select


                    Dim WLStaff As StaffList
                    Dim SSStaff As SimpleSalonAPI.SSoperators

                    Dim callgetstaff As Boolean = False
                    ' The cached BridaTo list is reused unless the key is missing or the stored
                    ' list is Nothing or empty; ReloadStaffLists forces a fresh read either way.
                    If LoadedBridaToStaff.ContainsKey(.SiteCode) Then
                        If LoadedBridaToStaff(.SiteCode) Is Nothing OrElse LoadedBridaToStaff(.SiteCode).Items.Count = 0 Then
                            callgetstaff = True
                        End If
                    Else
                        callgetstaff = True
                    End If
                    If callgetstaff OrElse ReloadStaffLists Then
                        WLStaff = WelroDex.ExternalInterfaces.BridatoData.ReadStaffForSite(.SiteCode)
                        ' A placeholder key is added first so that the indexer assignment on the
                        ' next line can set the value.
                        If Not LoadedBridaToStaff.ContainsKey(.SiteCode) Then LoadedBridaToStaff.Add(.SiteCode, Nothing)
                        LoadedBridaToStaff(.SiteCode) = WLStaff

                    End If
                    ' Always read back from the cache, so both the freshly read list and the
                    ' reused list take the same path from here.
                    WLStaff = LoadedBridaToStaff(.SiteCode)

                    Dim tmpsimplesalon As New SimpleSalonAPI(SiteList(Site), _comodFiles.GarviDex)

                    ' The site's operator mappings link a BridaTo staff code to a SimpleSalon ID
                    ' in both directions and drive the ExistingMatch flag and the cross-reference
                    ' columns.
                    Dim mymappings = .OperatorMappings

                    Dim errorinfo As SimpleSalonAPI.SSError = Nothing

                    If WLStaff IsNot Nothing Then
                            ' Sorts by first name and surname joined without a separator. For
                            ' example, "Ann"+"Smith" compares as "AnnSmith" against "Anne"+"Lee"
                            ' as "AnneLee".
                            WLStaff.Items.Sort(
                                Function (a, b) _
                                String.Concat(a.FirstName.ToString, a.Surname.ToString).CompareTo(String.Concat(b.FirstName.ToString, b.Surname.ToString)))

                            With BridaToImportGrid
                                For Staff As Integer = 0 To WLStaff.Items.Count - 1
                                    With WLStaff.Items(Staff)
                                    Dim Match As String = ""

                                        ' Staff with a termination date set are left out, so every
                                        ' BridaTo row added here has DBNull in Terminated.
                                        If Not .TerminationDate.Set Then
                                            ' A member is included if the current site code is in
                                            ' their site list, or if the first entry is "ALL".
                                            ' Sites {"X","ALL"} for site "Y" is therefore
                                            ' excluded, because only the first entry is checked
                                            ' for "ALL".
                                            If .Sites.Contains(SiteList(Site).SiteCode) OrElse (.Sites.Count > 0 AndAlso .Sites(0) = "ALL") Then

                                                Dim wcode As String = .Code

                                                Dim osid As String = mymappings.ExtSysId(wcode)

                                                NewRow = BridaToStaffDT.NewRow

                                                ' The row is added to the table before its cells are
                                                ' filled; this is the same DataRow object, so the
                                                ' values set below appear in the table.
                                                BridaToStaffDT.Rows.Add(NewRow)
                                                NewRow(col_name_USEROBJECT) = WLStaff.Items(Staff)
                                                NewRow(col_Name_SITECODE) = SiteList(Site).SiteCode
                                                ' The first Replace turns "BridaTo" into "Roma", then
                                                ' every "Roma" becomes message text 4832, so both
                                                ' words show as the same text. For example, "BridaTo
                                                ' North" becomes "Roma North" and then that text
                                                ' followed by " North".
                                                NewRow(col_Name_SITENAME) = SiteList(Site).SiteName.Replace("BridaTo", "Roma").Replace("Roma", StringTable.StringTable.GetMessageText(4832)).Trim
                                                ' The site's company IDs are joined into one string
                                                ' here, and the search list entry below uses the
                                                ' same joined text.
                                                NewRow(col_Name_SSCOMPANY) = BridaToSync.RosterSync2.JoinWithSeparator(SiteList(Site).CompanyIDs)
                                                NewRow(col_Name_OperatorId) = osid
                                                ' VB string comparison treats Nothing as "", so a
                                                ' mapping that returns either Nothing or "" gives
                                                ' False.
                                                NewRow(col_Name_ExistingMatch) = osid <> ""
                                                NewRow(col_Name_STAFFCODE) = wcode
                                                ' An unset DOB is stored as an empty string and not
                                                ' as DBNull, because the STAFFDOB column is untyped
                                                ' text.
                                                NewRow(col_Name_STAFFDOB) = If(.DOB.Set, .DOB.Value.ToString("dd/MM/yyyy"), "")
                                                NewRow(col_Name_STAFFFIRSTNAME) = .FirstName
                                                NewRow(col_Name_STAFFGENDER) = .Gender
                                                NewRow(col_Name_STAFFLASTNAME) = .Surname
                                                NewRow(col_Name_DISPLAYNAME) = Match
                                                If .TerminationDate.Set Then
                                                    NewRow(col_Name_Terminated) = .TerminationDate.Value.ToString("dd/MM/yyyy")
                                                Else
                                                    NewRow(col_Name_Terminated) = DBNull.Value
                                                End If
                                                Dim tPartialName As String = .FirstName.Trim + .Surname.Trim
                                                ' STAFFNAME and PARTIALSTAFFNAME come from the same
                                                ' helper and differ only in its last flag; both
                                                ' columns are hidden later.
                                                NewRow(col_Name_STAFFNAME) = BridaToSync.RosterSync2.BuildSeparatedString(.FirstName, .Surname, False)
                                                NewRow(col_Name_PARTIALSTAFFNAME) = BridaToSync.RosterSync2.BuildSeparatedString(.FirstName, .Surname, True)
                                                NewRow(col_name_COMPID_OPID) = ""
                                            ' A search entry is added for each row, keyed by site
                                            ' code, joined company IDs, name and staff code.
                                            BridaToSearchlist.Add(SiteList(Site).SiteCode, BridaToSync.RosterSync2.JoinWithSeparator(SiteList(Site).CompanyIDs), .FirstName, .Surname, .Code)

                                        End If
                                        End If
                                    End With
                                Next
                                End With
                            BridaToImportGrid.Cols(col_name_USEROBJECT).Visible = False

                        End If
                    callgetstaff = False
                    If LoadedSSStaff.ContainsKey(.SiteCode) Then
                        ' A cached SimpleSalon result is reused only if it exists, reported
                        ' success and holds at least one operator; any other cached result is
                        ' fetched again.
                        If LoadedSSStaff(.SiteCode) Is Nothing OrElse Not LoadedSSStaff(.SiteCode).success OrElse LoadedSSStaff(.SiteCode).operators.Count = 0 Then
                            callgetstaff = True
                        End If
                    Else
                        callgetstaff = True
                    End If


                    If callgetstaff OrElse ReloadStaffLists Then
                        ' errorinfo is passed in, but it is not read afterwards, so a failed call
                        ' only shows up through success being False.
                        SSStaff = tmpsimplesalon.getSSOperatorsList(errorinfo, False)

                        If Not LoadedSSStaff.ContainsKey(.SiteCode) Then LoadedSSStaff.Add(.SiteCode, Nothing)
                        LoadedSSStaff(.SiteCode) = SSStaff

                    End If
                    SSStaff = LoadedSSStaff(.SiteCode)

                    ' A result with success False or no operator list adds no rows for this site,
                    ' although the BridaTo side may still have added rows.
                    If SSStaff IsNot Nothing AndAlso SSStaff.success AndAlso SSStaff.operators IsNot Nothing Then

                            SSStaff.operators.Sort(Function (a, b) String.Concat(a.firstname.ToString, a.lastname.ToString).CompareTo(String.Concat(b.firstname.ToString, b.lastname.ToString)))
                            With SSStaffGrid
                                For Staff As Integer = 0 To SSStaff.operators.Count - 1
                                    With SSStaff.operators(Staff)

                                            ' Only operators whose company_id belongs to this
                                            ' site's companies are listed, so operators from other
                                            ' companies in the same result are dropped.
                                            If SiteList(Site).CompanyIDs.Contains(.company_id) Then
                                                ' This is the reverse lookup of the BridaTo mapping;
                                                ' the BridaTo code it returns goes into STAFFCODE
                                                ' for this operator.
                                                Dim osid As String = mymappings.BridaToCode(.company_id, .operator_id)
                                                NewRow = SSStaffDT.NewRow


                                                SSStaffDT.Rows.Add(NewRow)
                                                NewRow(col_name_USEROBJECT) = SSStaff.operators(Staff)
                                                NewRow(col_Name_SITECODE) = SiteList(Site).SiteCode

                                                NewRow(col_Name_SSCOMPANY) = .company_id
                                                NewRow(col_Name_OperatorId) = .operator_id
                                                NewRow(col_Name_STAFFCODE) = osid
                                                ' Site names go through the same transform as on the
                                                ' BridaTo side, so both tables sort and group by
                                                ' identical SITENAME text.
                                                NewRow(col_Name_SITENAME) = SiteList(Site).SiteName.Replace("BridaTo", "Roma").Replace("Roma", StringTable.StringTable.GetMessageText(4832)).Trim

                                                Dim tmpdob As String = ""

                                                NewRow(col_Name_STAFFDOB) = tmpdob
                                                NewRow(col_Name_STAFFFIRSTNAME) = .firstname
                                                NewRow(col_Name_STAFFGENDER) = .gender
                                                NewRow(col_Name_STAFFLASTNAME) = .lastname
                                                NewRow(col_Name_DISPLAYNAME) = .display_name
                                                NewRow(col_Name_Terminated) = DBNull.Value
                                                Dim tmpName As String = (.firstname.Trim + .lastname.Trim).Replace(StringTable.StringTable.GetMessageText(4832), "")
                                                ' The company ID prefix keeps same-named operators
                                                ' from different companies apart. For example,
                                                ' company 12 and operator 5 give COMPID_OPID "12 5".
                                                NewRow(col_Name_STAFFNAME) = CStr(.company_id) + " " + BridaToSync.RosterSync2.BuildSeparatedString(.firstname, .lastname, False)
                                                NewRow(col_Name_PARTIALSTAFFNAME) = CStr(.company_id) + " " + BridaToSync.RosterSync2.BuildSeparatedString(.firstname, .lastname, True)
                                                NewRow(col_name_COMPID_OPID) = CStr(.company_id) + " " + CStr(.operator_id)
                                                SSSearchlist.Add(SiteList(Site).SiteCode, .company_id, .firstname, .lastname, .operator_id)
                                            End If

                                    End With

                                Next

                            End With
                        SSStaffGrid.Cols(col_name_USEROBJECT).Visible = False
                    End If
                    ' Lets the UI process pending messages, such as the progress from SiteProcess,
                    ' between sites.
                    Application.DoEvents()
                    BridaToImportGrid.Redraw = True
                    SSStaffGrid.Redraw = True

                End If
            End With
        Next


        ' The brackets let the column names be used in a DataTable sort expression. The sort is
        ' ascending by site name, then first name, then last name.
        Dim StrAlphaSortString As String = "[" + col_Name_SITENAME + "], [" + col_Name_STAFFFIRSTNAME + "], [" + col_Name_STAFFLASTNAME + "]"
        Dim tmpSortString = If(StrAlphaSortString, "")
        If tmpSortString Is Nothing Then
            tmpSortString = ""
        End If
        Dim newDT As DataTable
        StrAlphaSortString = tmpSortString
        ' CopyToDataTable throws on an empty row array, so an empty table is kept as it is and not
        ' replaced.
        If BridaToStaffDT.Rows.Count Then
            Dim rows As DataRow() = BridaToStaffDT.[Select]("", StrAlphaSortString)
            newDT = rows.CopyToDataTable()
            ' The field now points to a new sorted table with the same columns; the next LoadInfo
            ' clears and refills this copy.
            BridaToStaffDT = newDT
        End If
        If SSStaffDT.Rows.Count Then
            Dim rows As DataRow() = SSStaffDT.[Select]("", StrAlphaSortString)
            newDT = rows.CopyToDataTable()
            SSStaffDT = newDT
        End If
        Loading = False
        Initialised = True
        ' The grids are rebound to the sorted tables, so the DataSource must be set again after
        ' the field replacement above.
        BridaToImportGrid.DataSource = BridaToStaffDT
        SSStaffGrid.DataSource = SSStaffDT
        ' BridaTo rows keep Terminated and ExistingMatch visible, while the helper columns and the
        ' object column are hidden.
        With BridaToImportGrid
            .Cols(col_Name_SITECODE).Visible = False
            .Cols(col_Name_STAFFCODE).Visible = False
            .Cols(col_Name_STAFFNAME).Visible = False
            .Cols(col_Name_PARTIALSTAFFNAME).Visible = False
            .Cols(col_name_USEROBJECT).Visible = False
            .Cols(col_Name_DISPLAYNAME).Visible = False
            .Cols(col_Name_SELECT).Visible = False
            .Cols(col_name_COMPID_OPID).Visible = False
        End With

        ' The operator grid also hides Terminated, ExistingMatch and STAFFDOB, which its rows fill
        ' only with DBNull, unset or empty values.
        With SSStaffGrid
            .Cols(col_Name_SITECODE).Visible = False
            .Cols(col_Name_STAFFCODE).Visible = False
            .Cols(col_Name_STAFFNAME).Visible = False
            .Cols(col_Name_PARTIALSTAFFNAME).Visible = False
            .Cols(col_name_USEROBJECT).Visible = False
            .Cols(col_Name_Terminated).Visible = False
            .Cols(col_Name_ExistingMatch).Visible = False
            .Cols(col_Name_STAFFDOB).Visible = False
            .Cols(col_Name_SELECT).Visible = False
            .Cols(col_name_COMPID_OPID).Visible = False
        End With

        BridaToImportGrid.AutoSizeCols()
        BridaToImportGrid.AutoSizeRows()
        BridaToImportGrid.Redraw = True
        SSStaffGrid.AutoSizeCols()
        SSStaffGrid.AutoSizeRows()
        ' With more than one site loaded, rows are grouped into a tree with one subtotal row per
        ' value in grid column 0, captioned "Site {0}". A single site stays as a flat list.
        If SiteCount > 1 Then
            With BridaToImportGrid
                .Tree.Column = 0
                ' Keeps the first six scrollable columns in view while the grid scrolls sideways.
                .Cols.Frozen = 6
                .AllowMerging = AllowMergingEnum.Free
                .Tree.Style = TreeStyleFlags.Lines Or TreeStyleFlags.Symbols Or TreeStyleFlags.Leaf
                .Subtotal(AggregateEnum.None, 0, 0, 0, "Site {0}")
                .AutoSizeCols()
                .Tree.Show(2)
            End With

            With SSStaffGrid
                .Tree.Column = 0
                .Cols.Frozen = 6
                .AllowMerging = AllowMergingEnum.Free
                .Tree.Style = TreeStyleFlags.Lines Or TreeStyleFlags.Symbols Or TreeStyleFlags.Leaf
                .Subtotal(AggregateEnum.None, 0, 0, 0, "Site {0}")
                .AutoSizeCols()
                .Tree.Show(2)
            End With
        End If
        SSStaffGrid.Redraw = True
        ' Shown once both grids are filled; it uses message text 675092 as its caption.
        MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, "Waiting for matches", MsgBoxStyle.OkOnly, StringTable.StringTable.GetMessageText(675092))
    End Sub
End Class
End Namespace

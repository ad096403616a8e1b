' Shows staff exceptions for the session's site in a C1 FlexGrid and lets the user link each
' excepted staff member to an existing staff code, mark them for adding, or ignore them. A second
' mode lists processing alert messages read-only. In exception mode, Shown fills the grid from
' StaffExceptions and from a picklist built by PossibleStaffList. That picklist table is kept as
' the link column's UserData, and its code-to-name pairs become the column's DataMap. Done runs
' ValidInput, which asks the user to confirm adds, surname mismatches and ignored rows, then
' UpdateSSStaff, which rereads the configuration, adds the current site to each linked staff
' member's site lists through a multisiteStaffUpdate cache, records staff mappings and saves both.
' The caller sets StaffExceptions and SilkConfig before showing the form, and reads
' StaffLinkedOrAdded and DialogResult afterwards.
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.LorvoNo
Imports WelroDex.LorvoNo.BridaToClasses
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.Cloud.Session
Imports MessageDialogs
Imports RosterSync2
Imports RosterComparisons

Namespace WelroDex
Public Class frmSSStaffExceptions

    ''' <summary>
    ''' Assigned by the caller before the form is shown; its MakeDataTable result becomes the grid's
    ''' data source, and Shown closes the form at once when both this and ProcessingAlertInfo are
    ''' Nothing.
    ''' </summary>
    Public StaffExceptions As clSimpleSalonStaffMappings.clExceptionInfo
    Public SilkConfig As clLorvoNoConfig
    ''' <summary>
    ''' Becomes True only after Done passes validation and UpdateSSStaff has run, so the caller can
    ''' tell whether anything was saved.
    ''' </summary>
    Public StaffLinkedOrAdded As Boolean = False

    ''' <summary>
    ''' Messages shown one per row when InfoMode is True; only the two-argument constructor sets
    ''' InfoMode, which switches both Shown and Done to the read-only path.
    ''' </summary>
    Public ProcessingAlertInfo As List(Of String)
    Public InfoMode As Boolean = False

    ''' <summary>
    ''' Controls whether PossibleStaffList offers staff who have a termination date set; with False
    ''' only staff without one are listed.
    ''' </summary>
    Private IncludeTerminated As Boolean = False

    ''' <summary>
    ''' The current site code is the session user name; PossibleStaffList reads modSession.Username
    ''' directly for the same purpose.
    ''' </summary>
    Public ReadOnly Property SiteCode() As String
        Get
            Return modSession.Username
        End Get
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Opens the form in information mode, with the title taken from a resource and repeated on the
    ''' title bar.
    ''' </summary>
    Public Sub New(ByVal silkConfig As clLorvoNoConfig, ProcessingAlertInfo As List(Of String))

        InitializeComponent()

        Me.Text = My.Resources.SilkExceptionHeader
        Me.TitleBar.Text = Me.Text
        Me.ProcessingAlertInfo = ProcessingAlertInfo
        InfoMode = True
        Me.SilkConfig = silkConfig

    End Sub

    ''' <summary>
    ''' Loading runs here rather than in a constructor, so public fields assigned after construction
    ''' are already in place.
    ''' </summary>
    Private Sub frmSSStaffExceptions_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        If StaffExceptions Is Nothing Then

            If ProcessingAlertInfo Is Nothing Then

                Me.Close()
                Exit Sub

            End If

        End If

        If InfoMode Then

            LoadProcessingInfo()

        Else

            LoadExceptionInfo()

        End If

    End Sub

    ''' <summary>
    ''' Builds the picklist for the link column: one row per distinct staff code across the current
    ''' site and the sites sharing its central site code, plus two leading choice rows. The Boolean
    ''' column records whether a termination date is set, and the site column keeps its SilkAdd
    ''' default unless the staff member is found through another site.
    ''' </summary>
    Public Function PossibleStaffList() As DataTable

        Dim Ut As New Utils

        Dim StaffList As StaffList = Nothing
        Dim StaffListItem As StaffListItem = Nothing

        Dim dt As DataTable
        Dim dr As DataRow = Nothing
        Dim fr As DataRow

        Dim Sites As SortedList(Of String, String) = Nothing
        Dim SiteName As String

        Dim SiteMappingCentralCode As String
        Dim SiteMappings As List(Of clSimpleSalonSiteMappings.clSiteMapping)

        Dim SMIdx As Integer
        Dim MaxSiteMaps As Integer

        Dim ItemIdx As Integer
        Dim MaxStaff As Integer

        Dim itr As Integer
        Dim maxItr As Integer

        Dim foundRows() As DataRow
        Dim SelectStr As String

        Dim Restarted As Boolean

        Dim thisSite As clSimpleSalonSiteMappings.clSiteMapping

        dt = New DataTable

        With dt
            .Columns.Add().ColumnName = My.Resources.SilkHeader
            .Columns.Add().ColumnName = My.Resources.SilkFullName
            .Columns.Add().ColumnName = My.Resources.SilkNewSiteCode
            With .Columns.Add()
                .ColumnName = "SITE_COLUMN"
                .DefaultValue = My.Resources.SilkAdd
            End With
            With .Columns.Add()
                .ColumnName = My.Resources.SilkTerminationDate
                .DataType = GetType(Boolean)
                .DefaultValue = False
            End With
        End With

        ' The session site's mapping supplies the central site code that groups its sibling sites.
        thisSite = SilkConfig.SiteMappings(modSession.Username)
        SiteMappingCentralCode = thisSite.CentralSiteCode

        SiteMappings = SilkConfig.SiteMappings.FilterListToCentralCode(SiteMappingCentralCode)
        Restarted = False

        ' Maps every configured site code under the same central code to its name, for labelling
        ' staff found through another site; SortedList.Add throws if a site code repeats.
        Sites = New SortedList(Of String, String)

        maxItr = SilkConfig.SiteMappings.Items.Count - 1
        itr = 0
        Do While itr <= maxItr

            If SilkConfig.SiteMappings.Items(itr).CentralSiteCode = SiteMappingCentralCode Then

                Sites.Add(SilkConfig.SiteMappings.Items(itr).Sitecode, SilkConfig.SiteMappings.Items(itr).Sitename)

            End If

            itr += 1

        Loop

        ' Pass 0 reads the session site's own list; passes 1 and up read SiteMappings(1),
        ' SiteMappings(2) and so on, so entry 0 of SiteMappings is reached only through the
        ' restart below. If SiteMappings is empty, no list is read and the table holds just the
        ' two choice rows added at the end.
        MaxSiteMaps = SiteMappings.Count - 1
        SMIdx = 0
        Do While SMIdx <= MaxSiteMaps

            StaffList = Nothing
            ' Lets the form process pending window messages between the list fetches.
            Application.DoEvents()

            If SMIdx = 0 Then
                StaffList = RosterSyncHelpers.GetStaffList(thisSite.Sitecode)
            Else
                StaffList = RosterSyncHelpers.GetStaffList(SiteMappings(SMIdx).Sitecode)
            End If

' Target of the single restart in pass 0, which processes a second list without advancing SMIdx.
RestartProc:
            MaxStaff = StaffList.Items.Count - 1
            ItemIdx = 0

            Do While ItemIdx <= MaxStaff

                StaffListItem = StaffList.Items(ItemIdx)

                ' Terminated staff are skipped unless IncludeTerminated is set.
                If Not StaffListItem.TerminationDate.Set OrElse (StaffListItem.TerminationDate.Set AndAlso IncludeTerminated) Then

                    ' Filter built from the staff code; a code already present from an earlier
                    ' site or pass is not added again, so the first list that holds a code decides
                    ' its row.
                    SelectStr = My.Resources.SilkID & Ut.Squote(StaffListItem.Code)

                    If dt.Select(SelectStr).Length = 0 Then

                        fr = dt.NewRow
                        fr(My.Resources.SilkHeader) = StaffListItem.Code
                        fr(My.Resources.SilkFullName) = RosterComparison.FormatStaffName(StaffListItem, False, False)
                        ' The staff member's first site becomes the new site code that AfterEdit
                        ' copies into the exception row when this entry is chosen.
                        fr(My.Resources.SilkNewSiteCode) = StaffListItem.Sites(0)
                        fr(My.Resources.SilkTerminationDate) = StaffListItem.TerminationDate.Set

                        SiteName = ""

                        ' Only staff read in passes after the first, whose first site is a sibling
                        ' site, get the site name appended to their display name and the
                        ' OTHER_SITE marker; staff found in pass 0, including the restart, keep
                        ' the default.
                        If Sites.ContainsKey(CStr(StaffListItem.Sites(0))) AndAlso SMIdx <> 0 Then

                            SiteName = Sites(CStr(StaffListItem.Sites(0)))
                            fr(My.Resources.SilkFullName) = fr(My.Resources.SilkFullName) & ("SITE_PREFIX" & SiteName & "SITE_SUFFIX")
                            fr("SITE_COLUMN") = "OTHER_SITE"

                        End If

                        dt.Rows.Add(fr)

                    End If

                End If

                ItemIdx += 1
            Loop

            ' At the end of pass 0, a site whose IsJV returns True stops here, so only its own
            ' staff are offered; otherwise the list for SiteMappings(0) is processed once through
            ' RestartProc. Example: session site A with SiteMappings [A, B] reads A, then A again
            ' (all duplicates dropped), then B in pass 1.
            If SMIdx = 0 Then

                If thisSite.IsJV() Then Exit Do

                If Not Restarted Then

                    StaffList = RosterSyncHelpers.GetStaffList(SiteMappings(SMIdx).Sitecode)
                    Restarted = True
                    GoTo RestartProc

                End If

            End If

            SMIdx += 1

        Loop

        foundRows = dt.Select("", "SORT_ORDER")

        ' CopyToDataTable throws on an empty array, hence the length check; with no rows the
        ' original empty table is kept.
        If foundRows.Length > 0 Then
            dt = foundRows.CopyToDataTable()
        End If

        ' Both choice rows are inserted at position 0, so the SilkAdd row ends up first and the
        ' IGNORE_CODE row second, ahead of all staff.
        dr = dt.NewRow
        dr(My.Resources.SilkHeader) = "IGNORE_CODE"
        dr(My.Resources.SilkFullName) = "IGNORE_TEXT"
        dt.Rows.InsertAt(dr, 0)

        dr = dt.NewRow
        dr(My.Resources.SilkHeader) = My.Resources.SilkAdd
        dr(My.Resources.SilkFullName) = "ADD_TEXT"
        dt.Rows.InsertAt(dr, 0)

        Return dt

    End Function

    ''' <summary>
    ''' Shows ProcessingAlertInfo as a read-only single-column list, one message per row below the
    ''' fixed header row.
    ''' </summary>
    Public Sub LoadProcessingInfo()

        Dim Grid As NewFlexGrid

        Dim msg As Integer
        Dim maxmsgs As Integer

        Grid = grdExceptions

        Grid.AllowEditing = False
        Grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None

        Grid.Rows.Count = 1
        Grid.Cols.Count = 1

        Grid.Cols(0).Name = "MESSAGE_COLUMN"
        Grid.Cols(0).StyleNew.WordWrap = True

        maxmsgs = ProcessingAlertInfo.Count - 1
        msg = 0
        Do While msg <= maxmsgs

            Grid.AddItem(ProcessingAlertInfo.Item(msg))

            msg += 1

        Loop

        Grid.AutoSizeCols()

        ' The width is pinned to the grid after auto-sizing so long messages wrap instead of
        ' widening the column; AutoSizeRows must follow so row heights fit the wrapped text.
        Grid.Cols(0).Width = Grid.Width - 10
        Grid.ExtendLastCol = True

        Grid.AutoSizeRows()

        Grid = Nothing

    End Sub

    ''' <summary>
    ''' Fills the grid with the exception rows for editing; both tables are built inside a modal
    ''' progress dialog and must exist before the map and grid setup below.
    ''' </summary>
    Public Sub LoadExceptionInfo()

        Dim ExStafflist As DataTable = Nothing
        Dim PossibleStaff As DataTable = Nothing

        Dim Grid As NewFlexGrid

        Dim bridaToStaffList As Dictionary(Of String, String)

        Call New ProgressDlg("LOADING_MESSAGE", Sub()
                                                    ExStafflist = StaffExceptions.MakeDataTable()
                                                    PossibleStaff = PossibleStaffList()
                                                End Sub, False).ShowDialog()

        bridaToStaffList = New Dictionary(Of String, String)

        ' Codes from column 0 map to names from column 1, so the link column stores a code while
        ' showing a name; Dictionary.Add throws if two rows share a code.
        For Each StaffRow As Object In PossibleStaff.Rows
            bridaToStaffList.Add(CStr(StaffRow(0)), CStr(StaffRow(1)))
        Next

        Dim Ut As New Utils

        ' Clears any earlier binding and columns so rebinding starts from a single fixed row.
        With grdExceptions
            .DataSource = Nothing
            .Cols.Count = 0
            .Rows.Fixed = 1
            .Rows.Count = 1
            .DataSource = Nothing
        End With

        Grid = grdExceptions

        Grid.ExtendLastCol = True
        Grid.DataSource = ExStafflist
        Grid.AllowEditing = True

        ' The whole picklist table is kept on the column's UserData so AfterEdit can look up the
        ' chosen code's site.
        Grid.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.BridaToEmployee).UserData = PossibleStaff
        Grid.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.BridaToEmployee).DataMap = bridaToStaffList

        ' Hides the code and key columns that ValidInput and UpdateSSStaff still read from each
        ' row.
        Grid.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.CurrentSiteCode).Visible = False
        Grid.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.DomeId).Visible = False
        Grid.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.eName).Visible = False
        Grid.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.eType).Visible = False
        Grid.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.NewSiteCode).Visible = False
        Grid.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.StaffCode).Visible = False

        ' Subtotal inserts a group node row for each distinct value of column 0, with no
        ' aggregate, shown as a tree on the first-name column; ValidInput and UpdateSSStaff skip
        ' these node rows.
        Grid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Nodes
        Grid.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.eName).AllowMerging = True

        Grid.Tree.Column = Grid.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.FirstName).Index
        Grid.Cols.Frozen = 2
        Grid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf

        Grid.Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 0, 0, 1, "SUBTOTAL_CAPTION")

        Grid.AutoSizeCols()

        Grid = Nothing

    End Sub

    ''' <summary>
    ''' Walks every data row and asks the user to confirm risky choices; any No returns False, and
    ''' Done then leaves the form open with nothing saved. Rows with no link choice are skipped,
    ''' each SilkAdd row needs its own confirmation, and IGNORE_CODE rows are confirmed together at
    ''' the end. Linked codes whose stored surname has a different soundex3 key also need
    ''' confirmation.
    ''' </summary>
    Public Function ValidInput() As Boolean

        Dim r As Integer

        Dim Row As C1.Win.C1FlexGrid.Row

        Dim Staff As String

        Dim FirstName As String
        Dim Surname As String

        Dim AddCount As Integer
        Dim IgnoreCount As Integer

        Dim Ut As Utils

        Dim Site As clSimpleSalonSiteMappings.clSiteMapping

        Dim StaffUpdates As multisiteStaffUpdate
        Dim BridaToStaffIdx As Integer

        Dim SSFirstName As String
        Dim SSSurname As String

        Dim msOutStr As String
        Dim outStr As String
        Dim UnLinkedStr As String

        Dim UnLinkedRows As List(Of C1.Win.C1FlexGrid.Row)
        Dim UnLinkedNames As List(Of String)

        Dim UnLinkedFirstName As String
        Dim UnLinkedSurname As String

        IgnoreCount = 0
        AddCount = 0

        ' Configuration is read afresh for the organisation instead of reusing SilkConfig, and the
        ' site's staff list is read once into StaffUpdates.
        Dim SiteConfig As New clLorvoNoConfig
        SiteConfig.ReadConfig(SilkConfig.OrgName)
        Dim StaffMappings = SiteConfig.StaffMappings

        Site = SiteConfig.SiteMappings(SiteCode)

        StaffUpdates = New multisiteStaffUpdate
        StaffUpdates.ReadStaffForsite(Site.Sitecode, Site)

        Ut = New Utils

        UnLinkedRows = New List(Of C1.Win.C1FlexGrid.Row)

        For r = Me.grdExceptions.Rows.Fixed To Me.grdExceptions.Rows.Count - 1

            Row = Me.grdExceptions.Rows(r)

            If Row.IsNode Then Continue For

            Staff = CStr(Row(clSimpleSalonStaffMappings.clExceptionInfo.clCols.StaffCode))
            Staff = CStr(Row(clSimpleSalonStaffMappings.clExceptionInfo.clCols.BridaToEmployee))

            FirstName = CStr(Row(clSimpleSalonStaffMappings.clExceptionInfo.clCols.FirstName))
            ' Surname is trimmed and upper-cased to match the form of the stored surname it is
            ' compared with.
            Surname = Row(clSimpleSalonStaffMappings.clExceptionInfo.clCols.Surname).ToString.Trim.ToUpper

            If String.IsNullOrEmpty(Staff) Then Continue For

            If Staff = My.Resources.SilkAdd Then

                AddCount += 1

                msOutStr = "STAFF_PREFIX" & FirstName & "NAME_SEPARATOR" & Surname
                msOutStr = msOutStr & "ADD_SUFFIX"
                msOutStr = msOutStr & "CONFIRM_SUFFIX"

                If MessageBoxCompat.ShowMessage(Me, msOutStr, MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.No Then
                    Return False
                End If

            ElseIf Staff = "IGNORE_CODE" Then

                IgnoreCount += 1
                UnLinkedRows.Add(Row)

            Else

                ' Looks the chosen code up in the site's editable list; a code not found there is
                ' accepted without a name check.
                BridaToStaffIdx = modAPIStaffv2_0.IndexOf(StaffUpdates(Site.Sitecode).changedStaffList, Staff, True)

                If BridaToStaffIdx >= 0 Then

                    With StaffUpdates(Site.Sitecode).changedStaffList.Items(BridaToStaffIdx)
                        SSFirstName = .FirstName
                        SSSurname = .Surname.ToString.Trim.ToUpper
                    End With

                    ' Names are compared phonetically rather than exactly, so only surnames whose
                    ' soundex3 keys differ prompt the user.
                    If Ut.soundex3(SSSurname) <> Ut.soundex3(Surname) Then

                        outStr = "STAFF_PREFIX" & FirstName & "NAME_SEPARATOR" & Surname & "LINE_END"
                        outStr = outStr & "MATCHED_PREFIX" & SSFirstName & "NAME_SEPARATOR" & SSSurname
                        outStr = outStr & "CONFIRM_SUFFIX"

                        If MessageBoxCompat.ShowMessage(Me, outStr, MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.No Then
                            Return False
                        End If

                    End If

                End If

            End If

        Next

        ' Ignored staff are gathered and shown in one prompt, one name per line, after every row
        ' has been checked.
        If UnLinkedRows.Count > 0 Then

            UnLinkedNames = New List(Of String)

            For Each UnLinkedRow As C1.Win.C1FlexGrid.Row In UnLinkedRows
                UnLinkedFirstName = CStr(UnLinkedRow(clSimpleSalonStaffMappings.clExceptionInfo.clCols.FirstName))
                UnLinkedSurname = UnLinkedRow(clSimpleSalonStaffMappings.clExceptionInfo.clCols.Surname).ToString.Trim
                UnLinkedNames.Add(UnLinkedFirstName & "NAME_SEPARATOR" & UnLinkedSurname)
            Next

            UnLinkedStr = "UNLINKED_HEADER"

            For Each UnLinkedName As String In UnLinkedNames
                UnLinkedStr = UnLinkedStr & "LIST_PREFIX" & UnLinkedName & "LINE_END"
            Next

            UnLinkedStr = UnLinkedStr & "CONFIRM_SUFFIX"

            If MessageBoxCompat.ShowMessage(Me, UnLinkedStr, MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.No Then
                Return False
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' In information mode Done only closes with OK. Otherwise nothing is saved unless ValidInput
    ''' returns True, and StaffLinkedOrAdded is set only after UpdateSSStaff completes.
    ''' </summary>
    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click

        If InfoMode Then

            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub

        End If

        If Not ValidInput() Then Exit Sub

        UpdateSSStaff()
        StaffLinkedOrAdded = True
        DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

    ''' <summary>
    ''' Applies the links chosen in the grid: for each row linked to an existing code, the session
    ''' site is added to that staff member's site list and a staff mapping is recorded. SilkAdd and
    ''' IGNORE_CODE rows are skipped, so nothing is written for them here. Changed staff lists and
    ''' the reread configuration are saved together at the end.
    ''' </summary>
    Public Sub UpdateSSStaff()

        Dim StaffUpdates As multisiteStaffUpdate

        Dim StaffMapping As clSimpleSalonStaffMappings.clStaffMapping

        Dim Site As clSimpleSalonSiteMappings.clSiteMapping
        Dim SiteMapping As clSimpleSalonSiteMappings.clSiteMapping = Nothing

        Dim UpdateSilkConfig As clLorvoNoConfig

        Dim BridaToStaffIdx As Integer
        Dim OSBridaToStaffIdx As Integer

        Dim Row As C1.Win.C1FlexGrid.Row

        Dim exStaffCode As String
        Dim exNewSiteCode As String
        Dim DomeId As String

        Dim BridaToStaff As StaffListItem
        Dim OSBridaToStaff As StaffListItem

        Dim OSLochSiteInfo As SiteInfo
        Dim SSLochSiteInfo As SiteInfo

        UpdateSilkConfig = New clLorvoNoConfig
        UpdateSilkConfig.ReadConfig(SilkConfig.OrgName)

        Dim StaffMappings = UpdateSilkConfig.StaffMappings
        Site = UpdateSilkConfig.SiteMappings(SiteCode)

        StaffUpdates = New multisiteStaffUpdate

        For r As Integer = grdExceptions.Rows.Fixed To grdExceptions.Rows.Count - 1

            Row = grdExceptions.Rows(r)

            If Row.IsNode Then Continue For

            exStaffCode = CStr(Row(clSimpleSalonStaffMappings.clExceptionInfo.clCols.StaffCode))
            exStaffCode = CStr(Row(clSimpleSalonStaffMappings.clExceptionInfo.clCols.BridaToEmployee))

            If String.IsNullOrEmpty(exStaffCode) Then Continue For

            exNewSiteCode = CStr(Row(clSimpleSalonStaffMappings.clExceptionInfo.clCols.NewSiteCode))
            DomeId = CStr(Row(clSimpleSalonStaffMappings.clExceptionInfo.clCols.DomeId))

            If exStaffCode = My.Resources.SilkAdd Then Continue For
            If exStaffCode = "IGNORE_CODE" Then Continue For

            SiteMapping = UpdateSilkConfig.SiteMappings(exNewSiteCode)

            ' ReadStaffForsite returns at once when the site is already cached, so repeating it
            ' per row costs one read in total and keeps earlier edits to the same list.
            StaffUpdates.ReadStaffForsite(Site.Sitecode, Site)
            BridaToStaffIdx = modAPIStaffv2_0.IndexOf(StaffUpdates(Site.Sitecode).changedStaffList, exStaffCode, True)

            If BridaToStaffIdx >= 0 Then

                BridaToStaff = StaffUpdates(Site.Sitecode).changedStaffList.Items(BridaToStaffIdx)

                ' Only a record that lacks the session site is changed: it gets the site code and
                ' an empty SiteInfo entry, and ListChanged marks the list for writing.
                If Not BridaToStaff.Sites.Contains(Site.Sitecode) Then

                    BridaToStaff.Sites.Add(Site.Sitecode)

                    If Not BridaToStaff.SiteInfo.ContainsKey(Site.Sitecode) Then
                        SSLochSiteInfo = New SiteInfo
                        BridaToStaff.SiteInfo(Site.Sitecode) = SSLochSiteInfo
                    End If

                    StaffUpdates(Site.Sitecode).ListChanged = True

                End If

            End If

            ' When the chosen staff member's site is a different site under the same central code,
            ' that site's own copy of the record is updated the same way. Example: session site A
            ' and a row whose new site is B with the same central code leave both A's and B's
            ' lists carrying A.
            If SiteMapping.CentralSiteCode = Site.CentralSiteCode AndAlso SiteMapping.Sitecode <> Site.Sitecode Then

                StaffUpdates.ReadStaffForsite(SiteMapping.Sitecode, SiteMapping)
                OSBridaToStaffIdx = modAPIStaffv2_0.IndexOf(StaffUpdates(SiteMapping.Sitecode).changedStaffList, exStaffCode, True)

                If OSBridaToStaffIdx >= 0 Then

                    OSBridaToStaff = StaffUpdates(SiteMapping.Sitecode).changedStaffList.Items(OSBridaToStaffIdx)

                    If Not OSBridaToStaff.Sites.Contains(Site.Sitecode) Then

                        OSBridaToStaff.Sites.Add(Site.Sitecode)

                        If Not OSBridaToStaff.SiteInfo.ContainsKey(Site.Sitecode) Then
                            OSLochSiteInfo = New SiteInfo
                            OSBridaToStaff.SiteInfo(Site.Sitecode) = OSLochSiteInfo
                        End If

                        StaffUpdates(SiteMapping.Sitecode).ListChanged = True

                    End If

                End If

            End If

            ' The mapping ties the chosen staff code to the row's DomeId for the session site;
            ' AddIfNew leaves existing mappings alone.
            StaffMapping = New clSimpleSalonStaffMappings.clStaffMapping()

            StaffMapping.StaffCode = exStaffCode
            StaffMapping.CentralSiteCode = Site.CentralSiteCode
            StaffMapping.DomeOperatorID = DomeId
            StaffMapping.DomeCompanyID = UpdateSilkConfig.DomeCredentials.CompanyId
            StaffMapping.SiteCompanyID = Site.SiteCompanyID
            StaffMapping.Sitecode = Site.Sitecode

            UpdateSilkConfig.StaffMappings.AddIfNew(StaffMapping)

        Next

        ' Writes only the lists flagged as changed, then the configuration, inside a modal
        ' progress dialog.
        Call New ProgressDlg("SAVING_MESSAGE", Sub()
                                                   StaffUpdates.WriteStaffLists()
                                                   UpdateSilkConfig.WriteConfig(UpdateSilkConfig.OrgName)
                                               End Sub, False).ShowDialog()

    End Sub

    ''' <summary>
    ''' Limits editing to the link column by cancelling every other cell edit; when the link column
    ''' is missing or first, the check is skipped.
    ''' </summary>
    Private Sub grdExceptions_BeforeEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdExceptions.BeforeEdit

        If grdExceptions.Cols.IndexOf(clSimpleSalonStaffMappings.clExceptionInfo.clCols.BridaToEmployee) <= 0 Then Exit Sub

        If grdExceptions.Col <> grdExceptions.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.BridaToEmployee).Index Then
            e.Cancel = True

        End If

    End Sub

    ''' <summary>
    ''' After a link choice, looks the chosen code up in the picklist kept in the column's UserData
    ''' and copies that staff member's site code into the hidden NewSiteCode cell, which
    ''' UpdateSSStaff reads; a DBNull site becomes an empty string.
    ''' </summary>
    Private Sub grdExceptions_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdExceptions.AfterEdit

        Dim c As Integer
        Dim r As C1.Win.C1FlexGrid.Row
        Dim FoundFullName As Object
        Dim Staff As String

        Dim FoundRows() As DataRow

        If grdExceptions.Cols.IndexOf(clSimpleSalonStaffMappings.clExceptionInfo.clCols.BridaToEmployee) <= 0 Then Exit Sub

        c = grdExceptions.Col

        If c = grdExceptions.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.BridaToEmployee).Index Then

            r = grdExceptions.Rows(grdExceptions.Row)
            FoundFullName = r(clSimpleSalonStaffMappings.clExceptionInfo.clCols.BridaToEmployee)

            Staff = ""

            ' Single quotes are doubled so a code containing an apostrophe stays a valid
            ' DataTable.Select filter.
            FoundRows = CType(grdExceptions.Cols(clSimpleSalonStaffMappings.clExceptionInfo.clCols.BridaToEmployee).UserData,
                                DataTable).Select(CStr("[" & My.Resources.SilkHeader & "] = '" & Replace(CStr(FoundFullName & ""), "'", "''") & My.Resources.Squote))

            If FoundRows.Length > 0 Then

                Staff = ""

                If Not IsDBNull(FoundRows(0).Item(My.Resources.SilkNewSiteCode)) Then
                    Staff = CStr(FoundRows(0).Item(My.Resources.SilkNewSiteCode))
                End If

                r(clSimpleSalonStaffMappings.clExceptionInfo.clCols.NewSiteCode) = Staff

                grdExceptions.Col = c - 1
                grdExceptions.Col = c

                Exit Sub

            End If

            ' With no matching code, the new site code is cleared.
            r(clSimpleSalonStaffMappings.clExceptionInfo.clCols.NewSiteCode) = ""
            e.Cancel = True

        End If

        e.Cancel = True

    End Sub

    ''' <summary>
    ''' Cancel closes without saving and leaves StaffLinkedOrAdded False.
    ''' </summary>
    Private Sub frmStaffExceptions_Cancel(sender As Object, e As EventArgs) Handles btnCancel.Click

        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click

        grdExceptions.PrintGrid(Me.Text & "Staff Exceptions", CType(81, C1.Win.C1FlexGrid.PrintGridFlags))

    End Sub

    ''' <summary>
    ''' Caches one msStaff per site code, in sorted key order, so each site's staff list is read at
    ''' most once and written back at most once.
    ''' </summary>
    Public Class multisiteStaffUpdate

        Inherits SortedList(Of String, msStaff)

        ''' <summary>
        ''' Writes each cached site whose ListChanged is set, passing both the original and the
        ''' changed list; the text returned in OutStr is not used.
        ''' </summary>
        Public Sub WriteStaffLists()

            Dim thisStaff As msStaff

            Dim OutStr As String

            For Each k As String In Keys

                thisStaff = MyBase.Item(k)

                OutStr = ""

                If thisStaff.ListChanged Then

                    modAPIStaffv2_0.Write(thisStaff.BridaToObj, k, thisStaff.OriginalStaffList, thisStaff.changedStaffList, OutStr)

                End If

            Next

        End Sub

        ''' <summary>
        ''' Adds a cache entry for the site and fills its lists through modAPIStaffv2_0.Read. The
        ''' entry is added before the read, so after a failed read a message is shown, the unfilled
        ''' entry stays cached, and later calls for that site return early without retrying.
        ''' </summary>
        Public Sub ReadStaffForsite(SiteCode As String, SiteMap As clSimpleSalonSiteMappings.clSiteMapping)

            Dim failureInfo As String
            Dim staff As msStaff
            Dim siteStaff As msStaff
            Dim SiteSoftSettings As GarviDexSettings

            If ContainsKey(SiteCode) Then

                Exit Sub

            End If

            SiteSoftSettings = RosterSyncHelpers.LoadSoftSettings(SiteCode)

            Dim key As String = SiteMap.APIKey
            Dim pwd As String = SiteMap.APISecret

            staff = New msStaff

            staff.BridaToObj = _comodMain.BridaToAPIv2_0
            staff.SiteGarviDex = SiteSoftSettings

            Add(SiteCode, staff)

            failureInfo = ""

            siteStaff = MyBase.Item(SiteCode)

            If Not modAPIStaffv2_0.Read(siteStaff.BridaToObj, SiteCode, siteStaff.OriginalStaffList, siteStaff.changedStaffList, New Departments, failureInfo, siteStaff.SiteGarviDex, False, False, "", False, True) Then

                MessageBoxCompat.ShowMessage(Nothing, "Unable To Get Staff List For Site " & SiteCode, MsgBoxStyle.OkOnly, Nothing)

                Exit Sub

            End If

            If System.Diagnostics.Debugger.IsAttached Then

                Debugger.Break()

            End If

        End Sub

        ''' <summary>
        ''' Per-site state: the list as read, the copy that edits are made to, the object and
        ''' settings used for reading, and whether the copy needs writing.
        ''' </summary>
        Public Class msStaff

            Public OriginalStaffList As StaffList
            Public changedStaffList As StaffList
            Public BridaToObj As ObsaTo.Core
            Public SiteGarviDex As GarviDexSettings
            Public ListChanged As Boolean = False

        End Class

    End Class

End Class
End Namespace

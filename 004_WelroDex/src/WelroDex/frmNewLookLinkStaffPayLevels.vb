' Shows the staff of one or more sites in a grid grouped by site, lets the user tick staff
' members, and gives every ticked member the pay level passed in. When the form loads, LoadSites
' fills the site combo. LoadStaff then reads each chosen site's staff once into per-site caches,
' and PopulateGrid adds rows to a shared table that RedoGrouping sorts and groups into site nodes.
' nbtDone_Click groups the ticked visible rows by RealSiteCode, reads and writes each of those
' sites through the staff API with the new PayLevel, and closes with OK. gHaveLoadedSites stops
' the combo's change handler from running while LoadSites binds the list.
Imports WelroDex.clPayLevels
Imports ObsaTo.Core
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Public Class frmNewLookLinkStaffPayLevels

    Private gLevel As clLevel
    Private gStaff As clStaff
    ''' <summary>
    ''' Staff lists read per site code. If a key is present, that site has already been read, and
    ''' LoadStaff never reads it again.
    ''' </summary>
    Private gStaffDictionary As SortedList(Of String, StaffList)
    ''' <summary>
    ''' Second list filled by the same read as gStaffDictionary. PopulateGrid takes its rows from
    ''' this list only.
    ''' </summary>
    Private gStaffDictionaryTerms As SortedList(Of String, StaffList)
    ''' <summary>
    ''' Site code to full site name for the sites offered in the combo. Keys are kept sorted by
    ''' code.
    ''' </summary>
    Private gSitesDictionary As SortedList(Of String, String)
    ''' <summary>
    ''' Holds the constructor's PayGroup argument. An empty value turns off the pay group filter in
    ''' PopulateGrid.
    ''' </summary>
    Private gStartDate As String
    ''' <summary>
    ''' Holds the constructor's Batch argument. At the payroll bureau, only sites whose
    ''' PayGroupBatch equals this value are offered.
    ''' </summary>
    Private gEndDate As String
    ''' <summary>
    ''' When True, rows with no date of birth cannot be ticked, either by editing or by select-all.
    ''' </summary>
    Private gChangedFields As Boolean
    ''' <summary>
    ''' True only while LoadSites binds the combo, so that cboSite_SelectedIndexChanged ignores the
    ''' events the binding raises.
    ''' </summary>
    Private gHaveLoadedSites As Boolean
    ''' <summary>
    ''' Built once by PopulateGrid and then only added to, so rows from earlier site selections stay
    ''' in it.
    ''' </summary>
    Private gStaffTab As DataTable

    ''' <summary>
    ''' Links staff of the batch's sites and of the pay group (every pay group for "") to the pay
    ''' level given; the sites are loaded when the form loads.
    ''' </summary>
    Public Sub New(ByVal Batch As String, ByVal PayGroup As String, ByVal Level As Object)
        InitializeComponent()
        ' The arguments go into fields named the other way round: Batch becomes gEndDate and
        ' PayGroup becomes gStartDate. The rest of the form reads them under those names.
        gEndDate = Batch
        gStartDate = PayGroup
        gLevel = CType(Level, clLevel)
        gStaffDictionary = New SortedList(Of String, StaffList)
        gStaffDictionaryTerms = New SortedList(Of String, StaffList)
        gSitesDictionary = New SortedList(Of String, String)
        AddHandler Me.Load, AddressOf frmNewLookLinkStaffPayLevels_Load
    End Sub

#Region "New Stuff"

    Private Sub frmNewLookLinkStaffPayLevels_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

        LoadSites()

    End Sub

    ''' <summary>
    ''' Returns True when it builds the site list itself, which happens at the bureau or when
    ''' payroll is not centralised. In a centralised setup run away from the bureau, it returns
    ''' False and the combo stays empty.
    ''' </summary>
    Public Function LoadSites() As Boolean

        Dim I As Integer
        Dim strCode As String
        Dim strName As String
        Dim lstSiteCodes As List(Of String)

        LoadSites = False

        'Multi-site stuff

        If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then

            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then
                'This form is run from the payroll bureau and we wish to load staff from all customer sites

                LoadSites = True
                gHaveLoadedSites = True

                ' Example: of three bureau sites, two have a matching PayGroupBatch. The
                ' dictionary gets two entries, the combo stays enabled, no item is ticked, and no
                ' staff are loaded until the user ticks a site.
                For I = 0 To _comodFiles.GarviDex.Sites.Count - 1
                    strCode = _comodFiles.GarviDex.Sites(I).SiteName
                    strName = _comodFiles.GarviDex.Sites(I).FullSiteName
                    If _comodFiles.GarviDex.Sites(I).PayGroupBatch = gEndDate Then
                        gSitesDictionary.Add(strCode, strName)
                    End If
                Next

            End If

        Else

            gHaveLoadedSites = True
            LoadSites = True

            ' Outside a centralised bureau, the session username is used as the single site code.
            gSitesDictionary.Add(Cloud.Session.modSession.Username, _comodFiles.GarviDex.GetFullSiteName(Cloud.Session.modSession.Username))

        End If

        If gSitesDictionary.Count > 0 Then

            lstSiteCodes = New List(Of String)

            ' With only one site there is nothing to choose, so the combo is locked.
            If gSitesDictionary.Count = 1 Then
                cboSite.Enabled = False
            End If

            Dim dt As New DataTable

            dt.Columns.Add(gColNames.SiteCode)
            dt.Columns.Add(gColNames.SiteName)

            Dim I1 As Integer
            For I1 = 0 To gSitesDictionary.Count - 1
                Dim dr As DataRow
                dr = dt.NewRow
                dr(gColNames.SiteCode) = gSitesDictionary.Keys(I1)
                dr(gColNames.SiteName) = gSitesDictionary(CStr(dr(gColNames.SiteCode)))
                dt.Rows.Add(dr)
                lstSiteCodes.Add(gSitesDictionary.Keys(I1))
            Next

            dt.Select("", gColNames.SiteName)

            With cboSite

                .ValueMember = gColNames.SiteCode
                .DisplayMember = "SiteName"
                .DataSource = dt

                Dim I2 As Integer
                For I2 = 0 To .Items.Count - 1
                    ' Items start ticked only when there is exactly one site. Otherwise the user
                    ' must tick sites to load staff.
                    .SetItemChecked(I2, lstSiteCodes.Count = 1)
                Next

            End With

            If gSitesDictionary.Count = 1 Then
                ' The locked single-site combo can never raise a useful change, so its staff are
                ' loaded here instead.
                LoadStaff(lstSiteCodes)
            End If

        End If

        ' Cleared at the end so that later ticks by the user do reach the change handler and load
        ' staff.
        gHaveLoadedSites = False

    End Function
    ''' <summary>
    ''' Passing Nothing for ForSiteCodes means every site in gSitesDictionary. Codes that are not in
    ''' gSitesDictionary are ignored.
    ''' </summary>
    Public Sub LoadStaff(ForSiteCodes As List(Of String))

        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)

            For siteC As Integer = 0 To gSitesDictionary.Keys.Count - 1
                Dim sitecode As String = gSitesDictionary.Keys(siteC)

                If ForSiteCodes Is Nothing OrElse ForSiteCodes.Contains(sitecode) Then

                    ' Both empty lists are added before the read. A site whose read fails
                    ' therefore keeps empty lists and is not read again on a later tick.
                    If Not gStaffDictionary.ContainsKey(sitecode) Then

                        gStaffDictionary.Add(sitecode, New StaffList)
                        gStaffDictionaryTerms.Add(sitecode, New StaffList)

                        Dim lStaffDictionary As StaffList = gStaffDictionary(sitecode)
                        Dim lStaffDictionaryTerms As StaffList = gStaffDictionaryTerms(sitecode)

                        If _comodSerialise.ReadStaff(Me, False, False, sitecode, Nothing, lStaffDictionary, lStaffDictionaryTerms, True, False, False, True, True, False, True, Nothing, False) Then

                            gStaffDictionary(sitecode) = lStaffDictionary
                            gStaffDictionaryTerms(sitecode) = lStaffDictionaryTerms

                        End If

                    End If

                End If

            Next


        End Using

        ' Runs after the waiting overlay is disposed, even when no new site was read.
        PopulateGrid()


    End Sub

    ''' <summary>
    ''' Builds the table columns on the first call only. Each call then appends rows for cached
    ''' sites that have no rows yet, rebinds the grid and regroups it.
    ''' </summary>
    Public Sub PopulateGrid()

        Dim strKey As String
        Dim strSiteName As String

        Dim iSiteIndex As Integer
        Dim separatePayrollSiteCode As String

        Dim thisStaff As StaffListItem
        Dim thisRow As DataRow
        Dim gStaffDictionaryX As StaffList

        If gStaffTab Is Nothing Then
            gStaffTab = New DataTable

            With gStaffTab
                With .Columns.Add
                    .ColumnName = gColNames.SiteName
                    .DefaultValue = ""
                End With

                With .Columns.Add
                    .ColumnName = gColNames.sel
                    .DataType = GetType(Boolean)
                    .DefaultValue = False
                End With
                With .Columns.Add
                    .ColumnName = gColNames.FirstName
                    .DefaultValue = ""
                End With
                With .Columns.Add
                    .ColumnName = gColNames.Surname
                    .DefaultValue = ""
                End With
                With .Columns.Add
                    ' DOB has no default value, so a staff member without a set date of birth
                    ' keeps DBNull here. The edit and select-all checks test for that DBNull.
                    .ColumnName = gColNames.DOB
                    .DataType = GetType(DateTime)
                End With
                With .Columns.Add
                    .ColumnName = gColNames.PayGroup
                    .DefaultValue = ""
                End With
                With .Columns.Add
                    .ColumnName = gColNames.currentLevel
                    .DefaultValue = ""
                End With

            End With

            With gStaffTab.Columns.Add
                .ColumnName = gColNames.StaffCode
                .DefaultValue = ""
            End With

            With gStaffTab.Columns.Add
                .ColumnName = gColNames.SiteCode
                .DefaultValue = ""
            End With
            With gStaffTab.Columns.Add
                .ColumnName = gColNames.RealSiteCode
                .DefaultValue = ""
            End With
            With gStaffTab.Columns.Add
                .ColumnName = gColNames.changed
                .DataType = GetType(Boolean)
                .DefaultValue = False
            End With

        End If

        ' Loops over every site read so far, not only the ones ticked now. Rows of unticked sites
        ' are hidden later by cboSite_SelectedIndexChanged.
        For siteC As Integer = 0 To gStaffDictionaryTerms.Count - 1
            strKey = gStaffDictionaryTerms.Keys(siteC)

            strSiteName = gSitesDictionary(strKey)

            gStaffDictionaryX = gStaffDictionaryTerms(strKey)

            ' Looks up the site by its code. The index is used only in the bureau branch below.
            iSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(strKey)

            ' RealSiteCode defaults to the site itself. At the bureau it is replaced by
            ' SeparatePayrollForMainSite, and that code decides which site nbtDone_Click writes
            ' to.
            separatePayrollSiteCode = strKey

            If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then

                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then

                    If Not _comodFiles.GarviDex.Sites(iSiteIndex).SeparatePayrollForMainSite = "" Then
                        'This customer is separate and so sites costs are to be debited to this site not the main site
                        'The separate site code will be split into the main site grouping as if they are payslips under the main site as they have the same staffcode
                        separatePayrollSiteCode = _comodFiles.GarviDex.Sites(iSiteIndex).SeparatePayrollForMainSite

                    End If

                End If

            End If

            'Only add the staff of a site that is not in the table yet
            If gStaffTab.Select("SiteCode='" & strKey & "'").Length = 0 Then

                ' Skips terminated staff and non-payroll staff. It also skips staff whose first
                ' site is another site, so a member shared by several sites appears only once.
                ' When gStartDate is set, other pay groups are skipped too: with gStartDate "W", a
                ' member in pay group "M" gets no row.
                For staffX As Integer = 0 To gStaffDictionaryX.Items.Count - 1
                    thisStaff = gStaffDictionaryX.Items(staffX)
                    If Not thisStaff.TerminationDate.Set Then
                        If thisStaff.IsNonPayroll Then
                            GoTo nextstaffX
                        End If

                        If thisStaff.Sites(0) <> strKey Then
                            GoTo nextstaffX
                        End If

                        If gStartDate = "" OrElse gStartDate = thisStaff.PayGroup Then

                            thisRow = gStaffTab.NewRow
                            thisRow(gColNames.sel) = False
                            thisRow(gColNames.currentLevel) = thisStaff.PayLevel
                            thisRow(gColNames.FirstName) = thisStaff.FirstName
                            thisRow(gColNames.PayGroup) = thisStaff.PayGroup

                            thisRow(gColNames.SiteCode) = strKey

                            thisRow(gColNames.RealSiteCode) = separatePayrollSiteCode

                            thisRow(gColNames.SiteName) = strSiteName
                            thisRow(gColNames.StaffCode) = thisStaff.Code
                            thisRow(gColNames.Surname) = thisStaff.Surname

                            ' An unset DOB leaves the cell DBNull rather than storing a
                            ' placeholder date.
                            If thisStaff.DOB.Set Then
                                thisRow(gColNames.DOB) = thisStaff.DOB.Value
                            End If

                            gStaffTab.Rows.Add(thisRow)

                        End If

                    End If
nextstaffX:
                Next

            End If

        Next

        ' The whole table is rebound on every call. The code and flag columns stay bound but are
        ' hidden, because later handlers read them by name.
        With ngrdStaff

            .Redraw = False
            .DataSource = gStaffTab
            .Cols(gColNames.DOB).Format = "dd/MM/yyyy"
            .Cols(gColNames.sel).AllowEditing = True
            .Cols(gColNames.SiteCode).Visible = False
            .Cols(gColNames.RealSiteCode).Visible = False

            .Cols(gColNames.StaffCode).Visible = False
            .Cols(gColNames.changed).Visible = False
            .AutoSizeCols()
            ' Grouping is rebuilt because rebinding drops the site node rows.
            Call RedoGrouping(ngrdStaff, Nothing)
            .Redraw = True
        End With

    End Sub


    ''' <summary>
    ''' Only the selection column can be edited. Any exception is swallowed, and the edit then goes
    ''' ahead.
    ''' </summary>
    Private Sub ngrdStaff_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles ngrdStaff.BeforeEdit

        Try


            If e.Col <> Me.ngrdStaff.Cols(gColNames.sel).Index Then
                e.Cancel = True
                Exit Sub
            End If

            If gChangedFields Then
                'a staff member without a date of birth cannot be selected
                If IsDBNull(Me.ngrdStaff(e.Row, gColNames.DOB)) Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "This staff member has no date of birth and cannot be selected.", MsgBoxStyle.OkOnly, Nothing)
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception

            'Do nothing
            Exit Sub

        End Try

    End Sub
    ''' <summary>
    ''' Sets the hidden changed flag after a tick. Note that
    ''' CollateGridbyMainSiteCodeforSelectedrows chooses rows by sel, not by this flag.
    ''' </summary>
    Private Sub ngrdStaff_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles ngrdStaff.AfterEdit


        Try
            If e.Col <> Me.ngrdStaff.Cols(gColNames.sel).Index Then
                e.Cancel = True
                Exit Sub
            End If
            'selection changed - flag the row
            ngrdStaff.Item(e.Row, gColNames.changed) = True
            Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub chkSelall_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelall.CheckedChanged

        Dim lstNoDOB As List(Of String)
        Dim strMessage As String

        ' Leaves the handler early if looking up the selection column throws.
        Try
            Dim selCol As Integer = Me.ngrdStaff.Cols(gColNames.sel).Index
        Catch ex As Exception
            Exit Sub
        End Try

        lstNoDOB = New List(Of String)

        ' Row 0 is the header and node rows are site headers, so only data rows are touched.
        ' Hidden rows are always unticked, so staff of unticked sites cannot be updated by
        ' nbtDone_Click.
        For RowC As Integer = 1 To Me.ngrdStaff.Rows.Count - 1
            If Not Me.ngrdStaff.Rows(RowC).IsNode Then
                If Not Me.ngrdStaff.Rows(RowC).Visible Then
                    Me.ngrdStaff.Rows(RowC)(gColNames.sel) = False
                ElseIf gChangedFields AndAlso IsDBNull(Me.ngrdStaff(RowC, gColNames.DOB)) AndAlso Me.chkSelall.Checked Then
                    ' Collects "First Surname - Site" entries for the message shown after the
                    ' loop.
                    lstNoDOB.Add(CStr(Me.ngrdStaff(RowC, gColNames.FirstName) + " " + Me.ngrdStaff(RowC, gColNames.Surname) + " - " + Me.ngrdStaff(RowC, gColNames.SiteName)))
                    Me.ngrdStaff.Rows(RowC)(gColNames.sel) = False
                Else
                    Me.ngrdStaff.Rows(RowC)(gColNames.sel) = Me.chkSelall.Checked
                    Me.ngrdStaff.Rows(RowC)(gColNames.changed) = Me.chkSelall.Checked
                End If
            End If
        Next

        If lstNoDOB.Count > 0 Then
            strMessage = "The following staff members have no date of birth and were not selected: "
            For I As Integer = 0 To lstNoDOB.Count - 1
                strMessage = strMessage & lstNoDOB(I) & vbCrLf
            Next
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, strMessage, MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

    Private Sub nbtDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtDone.Click


        'take all selected grid rows and set the new pay level
        Dim J As Integer
        Dim staffCode As Object

        ' Only visible, ticked data rows are included, keyed by the site their change is written
        ' to.
        Dim grpRows As SortedList(Of String, List(Of Row)) = CollateGridbyMainSiteCodeforSelectedrows()

        For rowGroup As Integer = 0 To grpRows.Count - 1

            Dim thissite As String = grpRows.Keys(rowGroup)
            Dim lStaffDictionary As StaffList = Nothing
            Dim gStaffDictionaryX As StaffList = Nothing

            ' Each target site's staff are read fresh through the API rather than taken from the
            ' form's caches, and only those fresh lists are written back.
            If StaffUtilsv2_0.modAPIStaffv2_0.Read(Me, thissite, False, False, False, lStaffDictionary, gStaffDictionaryX, True, False, False, False) Then

                For rowc2 As Integer = 0 To grpRows(thissite).Count - 1

                    staffCode = grpRows(thissite)(rowc2).Item(gColNames.StaffCode)
                    ' A staff code that is not found in the fresh read (J < 0) is skipped without
                    ' a message.
                    J = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(gStaffDictionaryX, CStr(staffCode), True)
                    If J >= 0 Then
                        gStaffDictionaryX.Items(J).PayLevel = gLevel.Name
                    End If
                Next

                ' Writes only when the read succeeded. A failed read leaves that site unchanged.
                StaffUtilsv2_0.modAPIStaffv2_0.Write(Me, thissite, False, False, False, True, lStaffDictionary, gStaffDictionaryX, True)

            End If

        Next

        ' The message appears even when nothing was ticked or every read failed.
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The pay levels of the selected staff have been updated.", MsgBoxStyle.OkOnly, Nothing)

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    ''' <summary>
    ''' Show(0) displays only the site node rows, which collapses every group. Show(1) also displays
    ''' the staff rows under each node.
    ''' </summary>
    Private Sub nchkCollapse_CheckedChanged(sender As Object, e As EventArgs) Handles nchkCollapse.CheckedChanged

        If Me.nchkCollapse.Checked Then
            Me.ngrdStaff.Tree.Show(0)
        Else
            Me.ngrdStaff.Tree.Show(1)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Keys are RealSiteCode, so separate payroll sites are folded into their main site. Example:
    ''' ticked rows with RealSiteCode A, B, A give {A: two rows, B: one row}, with keys sorted.
    ''' Hidden rows and node rows never take part.
    ''' </summary>
    Public Function CollateGridbyMainSiteCodeforSelectedrows() As SortedList(Of String, List(Of Row))

        'aggregate selected Staff rows by their real Main site Code
        CollateGridbyMainSiteCodeforSelectedrows = New SortedList(Of String, List(Of Row))

        Dim rowC As Integer


        For rowC = 1 To Me.ngrdStaff.Rows.Count - 1
            If Me.ngrdStaff.Rows(rowC).IsNode = False Then
                Dim SeparatesupersiteCode As String = Me.ngrdStaff(rowC, gColNames.RealSiteCode)

                If Me.ngrdStaff.Rows(rowC).Visible Then

                    If Me.ngrdStaff.Rows(rowC).Item(gColNames.sel) Then

                        If Not CollateGridbyMainSiteCodeforSelectedrows.ContainsKey(SeparatesupersiteCode) Then
                            CollateGridbyMainSiteCodeforSelectedrows.Add(SeparatesupersiteCode, New List(Of Row))
                        End If

                        CollateGridbyMainSiteCodeforSelectedrows.Item(SeparatesupersiteCode).Add(Me.ngrdStaff.Rows.Item(rowC))

                    End If

                End If

            End If

        Next

    End Function

    Private Sub nbtClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub SetCancelled(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' The ticked item names are compared with each item's SiteName and turned into site codes.
    ''' Staff are then loaded for those codes and the rows of other sites are hidden.
    ''' </summary>
    Private Sub cboSite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSite.SelectedIndexChanged

        'ignore changes while the site list is being filled
        If gHaveLoadedSites Then
            Exit Sub
        End If

        Dim checkedSites As List(Of String)
        Dim selectedSiteCodes As List(Of String)
        Dim thisItem As Object
        Dim nodeRow As Object

        checkedSites = cboSite.CheckedItems
        selectedSiteCodes = New List(Of String)

        For I As Integer = 0 To cboSite.Items.Count - 1
            thisItem = cboSite.Items(I)
            If checkedSites.Contains(CStr(thisItem("SiteName"))) Then
                selectedSiteCodes.Add(CStr(thisItem(gColNames.SiteCode)))
            End If
        Next

        ' Only newly ticked sites are read. Sites already cached are just shown again.
        LoadStaff(selectedSiteCodes)

        nodeRow = Nothing
        ngrdStaff.Redraw = False

        ' A node row comes before its data rows, so nodeRow is the header of the current site. All
        ' data rows are shown first, and then those of unticked sites are hidden together with
        ' their header.
        For rowC As Integer = 1 To ngrdStaff.Rows.Count - 1

            If ngrdStaff.Rows(rowC).IsNode Then
                nodeRow = ngrdStaff.Rows(rowC)
            End If

            If Not ngrdStaff.Rows(rowC).IsNode Then
                ngrdStaff.Rows(rowC).Visible = True
                If selectedSiteCodes.Contains(CStr(ngrdStaff.Rows(rowC)(gColNames.SiteCode))) Then
                    nodeRow.Visible = True
                Else
                    ngrdStaff.Rows(rowC).Visible = False
                    nodeRow.Visible = False
                End If
            End If

        Next

        ngrdStaff.Redraw = True

    End Sub

    ''' <summary>
    ''' Shared column names used both as DataTable column names and as grid column keys throughout
    ''' the form.
    ''' </summary>
    Public Class gColNames

        Public Shared sel As String
        Public Shared FirstName As String
        Public Shared Surname As String
        Public Shared PayGroup As String
        Public Shared currentLevel As String

        Public Shared SiteCode As String
        Public Shared RealSiteCode As String
        Public Shared SiteName As String

        Public Shared StaffCode As String
        Public Shared changed As String

        Public Shared DOB As String


    End Class

    ''' <summary>
    ''' Regrouping after the user sorts keeps each site's rows under their own site node.
    ''' </summary>
    Private Sub ngrdStaff_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles ngrdStaff.AfterSort
        RedoGrouping(sender, e)
    End Sub

    ''' <summary>
    ''' Works on ngrdStaff whatever grid is passed in. It sorts by site name ascending, then by the
    ''' column the user sorted (when e is given) or by first name and surname, and then adds one
    ''' node row at each change of site name.
    ''' </summary>
    Public Sub RedoGrouping(ByVal whichGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs)

        With Me.ngrdStaff
            .Redraw = False

            Dim ds As DataTable = .DataSource

            ' keep rows in their displayed order
            Dim c As Integer
            For c = 0 To .Cols.Count - 1
                ' Resetting every column to AsDisplayed means that only the flags set below take
                ' part in the UseColSort sort.
                .Cols(c).Sort = SortFlags.AsDisplayed
            Next

            Dim siteName As Integer = .Cols(gColNames.SiteName).Index
            Dim name As Integer = .Cols(gColNames.FirstName).Index
            Dim emp1 As Integer = .Cols(gColNames.Surname).Index

            .Cols(siteName).Visible = False
            .Tree.Show(2)
            .AutoSizeCols()

            .Cols(siteName).Sort = SortFlags.Ascending
            If Not e Is Nothing Then
                ' use the sort order that has been set
                .Cols(e.Col).Sort = e.Order
                .Sort(SortFlags.UseColSort, 0, .Cols.Count - 1)
            Else
                .Cols(name).Sort = SortFlags.Ascending
                .Cols(emp1).Sort = SortFlags.Ascending
                .Sort(SortFlags.UseColSort, 0, .Cols.Count - 1)
            End If

            'group by site
            .Tree.Column = .Cols(gColNames.SiteName).Index + 1
            .Cols.Frozen = 1
            .AllowMerging = AllowMergingEnum.Nodes
            .Tree.Style = TreeStyleFlags.SimpleLeaf
            ' re-group
            .Subtotal(AggregateEnum.None, 0, siteName, siteName, "Group Totals")

            .AutoSizeCols()
            ' Site name is hidden because the node rows already show it.
            .Cols(siteName).Visible = False
            .Tree.Show(2)
            .Redraw = True
        End With

    End Sub

End Class
End Namespace

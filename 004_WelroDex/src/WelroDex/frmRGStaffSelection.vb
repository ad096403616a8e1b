' Lists staff from a set of sites in a checkable grid grouped by site, and tells its host either
' which staff were ticked or which name text to match. Assigning SiteList, assigning DeptList
' while the staff option is on and an update is pending, or toggling that option runs LoadStaff
' inside a modal progress dialog. LoadStaff rebuilds the DataTable, binds it, groups it with
' ShowAsTree, and then calls ApplyFilter. The UpdateNeeded flag, shared by those setters and the
' checkbox handler, decides whether a reload is still owed. The read-only Using* properties,
' FilterText and SelectedStaff read checkbox and grid state so the caller can choose between a
' staff list and a text match.
Imports ObsaTo

Namespace WelroDex
Public Class frmRGStaffSelection
    ' The reports make their staff selection with New() and hand it the sites later (SiteList).
    Public Sub New()
        MyBase.New
        Me.InitializeComponent
    End Sub

    ''' <summary>
    ''' Only the backing field is assigned here, so no load runs; rows appear once a setter or
    ''' checkbox handler calls LoadStaff.
    ''' </summary>
    Public Sub New(SiteList As SortedList(Of String, clGarviDexSettings))
        MyBase.New
        Me.InitializeComponent
        Me._SiteList = SiteList
    End Sub

    ' The staff table's column names (MakeDataTable); StaffCode is also the table's sort expression.
    Private Const Waitsel As String = "Select"
    Private Const SiteType As String = "Site"
    Private Const PayGroup As String = "PayGroup"
    Private Const NonPayroll As String = "NonPayroll"
    Private Const Department As String = "Department"
    Private Const StaffCode As String = "StaffCode"

    ''' <summary>
    ''' Keyed by site; LoadStaff reads only the keys, never the settings values.
    ''' </summary>
    Private _SiteList As SortedList(Of String, clGarviDexSettings)
    Public Property SiteList As SortedList(Of String, clGarviDexSettings)
        Get
            Return _SiteList
        End Get
        Set(value As SortedList(Of String, clGarviDexSettings))
            ' The value must not be Nothing, since Count is read straight away. An empty list
            ' unbinds the grid, keeps only the header row and skips loading. Otherwise
            ' UpdateNeeded is raised and LoadStaff runs inside a progress dialog, whose ShowDialog
            ' blocks this setter until the dialog closes.
            _SiteList = value
            If _SiteList.Count = 0 Then
                grdStaff.DataSource = Nothing
                grdStaff.Rows.Count = 1
                Exit Property
            End If
            UpdateNeeded = True
            Dim LoadStaff As New System.Threading.ThreadStart(AddressOf Me.LoadStaff)
            Dim frmProgress As System.Windows.Forms.Form = New ProgressDlg("Initializing Staff List", LoadStaff, True)
            Global.Helpers2.SkinModule.SkinFormAndFitScreen(frmProgress, True)
            CType(frmProgress, ProgressDlg).ShowDialog()
            frmProgress.Dispose()

        End Set
    End Property
    ''' <summary>
    ''' Caches site files per site across loads. The first load of a site stores what GetSiteFiles
    ''' returned; later loads reuse the cached entry even though GetSiteFiles is still called each
    ''' time.
    ''' </summary>
    Private SiteStaffList As New SortedList(Of String, clsSiteFiles)
    Private _DeptList As New List(Of String)
    Public Property DeptList As List(Of String)
        Get
            Return _DeptList
        End Get
        Set(value As List(Of String))
            ' While the staff option is unchecked the list is only stored and UpdateNeeded is left
            ' as it was, so RefreshstaffChange can do the reload once the option is turned on.
            _DeptList = value
            If Me.ucchkSelStaff.Checked = True Then
                If UpdateNeeded = True Then
                    Dim LoadStaff As New System.Threading.ThreadStart(AddressOf Me.LoadStaff)
                    Dim frmProgress As System.Windows.Forms.Form = New ProgressDlg("Initializing Staff List", LoadStaff, True)
                    Global.Helpers2.SkinModule.SkinFormAndFitScreen(frmProgress, True)
                    CType(frmProgress, ProgressDlg).ShowDialog()
                    frmProgress.Dispose()
                End If
                UpdateNeeded = False
            End If
        End Set
    End Property
    Private bShowStaffSel As Boolean = False
    Private _DTStaff As New DataTable
    ''' <summary>
    ''' Public so the host can request a reload; LoadStaff clears it at the end of every run that
    ''' gets past its early exits.
    ''' </summary>
    Public UpdateNeeded As Boolean = False

    ''' <summary>
    ''' Each call replaces the table with an empty one. Select must stay the first column, because
    ''' CheckToggle writes to column index 0 and ShowAsTree makes column 0 the tree column.
    ''' </summary>
    Public Sub MakeDataTable()
        _DTStaff = New DataTable
        With _DTStaff
            .Columns.Add(Waitsel, GetType(System.Boolean))
            .Columns.Add(SiteType)
            .Columns.Add("Name")
            .Columns.Add(PayGroup)
            .Columns.Add(NonPayroll, GetType(System.Boolean))
            .Columns.Add("Terminated", GetType(System.DateTime))
            .Columns.Add(Department)
            .Columns.Add(StaffCode)
        End With

    End Sub

    ''' <summary>
    ''' Inserts a node row above each run of equal Site values, so the bound rows must already be
    ''' sorted by site, as LoadStaff does. Node rows get the Subtotal0 style, which is created only
    ''' once, and spill merging so their caption can run across the hidden columns.
    ''' </summary>
    Public Sub ShowAsTree()
        Dim grd As C1.Win.C1FlexGrid.C1FlexGrid = grdStaff
        Dim cs As C1.Win.C1FlexGrid.CellStyle
        With grd
            .Tree.Column = 0
            .Cols.Fixed = 0

            ' AggregateEnum.None adds group rows without totals. For example, sorted sites A, A, B
            ' give a node for A, its two staff, a node for B and its one staff.
            .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 0, .Cols.IndexOf(SiteType), .Cols.IndexOf(SiteType), StaffCode & " Count")
            .Cols(SiteType).Visible = False
            .AutoSizeCols()
            .Cols.Item(Waitsel).Width = 50
            .Cols(Department).Visible = False
            .Cols(StaffCode).Visible = False

            .AllowEditing = True

            'set sub total styles
            If Not .Styles.Contains("Subtotal0") Then
                .Styles.Add("Subtotal0").BackColor = System.Drawing.Color.AliceBlue
            End If
            cs = .Styles("Subtotal0")

            Me.grdStaff.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Spill

            Dim i As Integer
            For i = 1 To Me.grdStaff.Rows.Count - 1
                If Me.grdStaff.Rows(i).IsNode Then
                    .Rows(i).Style = cs
                    .Rows(i).AllowMerging = True
                End If
            Next

        End With
        grd = Nothing
    End Sub
    ''' <summary>
    ''' GarviDex and Access are cloned before the site loop and written back after it. Whatever the
    ''' per-site helper calls leave in _comodFiles is therefore replaced by the values from before
    ''' the load.
    ''' </summary>
    Public Sub LoadStaff()
        Dim rs As ObsaTo.Core.StaffList

        Dim dept As String
        Dim loopdept As Integer
        Dim strdept As String
        Dim loopcnt As Integer

        Dim strUser As String = Cloud.Session.Username
        'save current access rights
        Dim oldAccess As clAccess
        Dim pSett As clGarviDexSettings
        pSett = _comodMain.Clone(_comodFiles.GarviDex)
        oldAccess = _comodMain.Clone(_comodFiles.Access)
        Dim u As New Utils

        ' These exits come before MakeDataTable, so a missing or empty site list leaves the
        ' previous table and grid untouched.
        If SiteList Is Nothing Then Exit Sub
        If SiteList.Keys.Count = 0 Then Exit Sub

        Dim blnBotype As Boolean
        Dim rwstaff As DataRow
        Dim doAdd As Boolean
        Dim rwDr() As DataRow

        MakeDataTable()

        ' With the staff option off, only an empty unbound table is built, and then redraw is
        ' turned back on.
        If Me.ucchkSelStaff.Checked = True Then
            UpdateNeeded = False
            Me.grdStaff.Redraw = False

            With Me.grdStaff
                .DataSource = Nothing
                .BeginUpdate()
                For Each site As String In Me.SiteList.Keys
                    Dim cssite As clsSiteFiles
                    cssite = Global.CompilerShims.RosterHelpers.GetSiteFiles(Me.ParentForm, site, Nothing, Nothing)

                    ' A site whose account fails to load is skipped after the form is unlocked, so
                    ' its staff never reach the grid.
                    If Global.CompilerShims.RosterHelpers.TryLoadAccount(site) = False Then
                        Global.CompilerShims.RosterHelpers.UnlockForm(Nothing, strUser, True, False)
                        Continue For
                    End If

                    If Me.SiteStaffList.ContainsKey(site) = False Then
                        Me.SiteStaffList.Add(site, cssite)
                    Else
                        cssite = Me.SiteStaffList(site)
                    End If

                    rs = cssite.Site_Stafflist
                    For Each staff As ObsaTo.Core.StaffListItem In rs.Items
                        ' Current staff are always candidates. Terminated staff are candidates
                        ' only when Show terminated is ticked; for example, a set termination date
                        ' with the box unticked gives False.
                        doAdd = Not staff.TerminationDate.Set
                        doAdd = doAdd Or (staff.TerminationDate.Set AndAlso Me.chkShowTerminated.Checked)
                        ' Starts True, so a staff member with no departments at this site makes
                        ' both loops run zero times and is kept even when DeptList is not empty.
                        blnBotype = True

                        'check department
                        If Me.DeptList.Count > 0 Then
                            ' A staff member is kept when any one of their departments here is
                            ' both visible to the user and in DeptList. The loop stops at the
                            ' first match; otherwise the last department's False remains. Example:
                            ' departments X and Y, DeptList {Y}, no restriction: X gives False, Y
                            ' gives True, so the staff member is kept.
                            For loopdept = 0 To staff.SiteInfo.Item(site).Departments.Count - 1
                                dept = staff.SiteInfo.Item(site).Departments(loopdept).ToString
                                'check user has rights to view
                                If _comodFiles.Access.RestrictDepartments = True AndAlso _comodFiles.Access.IsSystemEngineer = False AndAlso _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count <> 0 Then
                                    blnBotype = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(dept)
                                Else
                                    blnBotype = True
                                End If
                                blnBotype = blnBotype AndAlso Me.DeptList.Contains(dept)
                                If blnBotype = True Then Exit For
                            Next
                        Else
                            ' With no department filter, access rights alone decide, and any one
                            ' accessible department is enough.
                            For loopcnt = 0 To staff.SiteInfo.Item(site).Departments.Count - 1
                                strdept = staff.SiteInfo.Item(site).Departments(loopcnt).ToString
                                'check user has rights to view
                                If _comodFiles.Access.RestrictDepartments = True AndAlso _comodFiles.Access.IsSystemEngineer = False AndAlso _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count <> 0 Then
                                    blnBotype = _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(strdept)
                                Else
                                    blnBotype = True
                                End If
                                If blnBotype = True Then Exit For
                            Next
                        End If

                        If doAdd = True Then
                            If blnBotype = True Then
                                ' Every loaded row starts ticked. The Department column receives
                                ' the site key, which SelectedStaff groups by, and Terminated
                                ' stays DBNull when no date is set.
                                rwstaff = Me._DTStaff.NewRow
                                rwstaff.Item(Waitsel) = True
                                rwstaff.Item(SiteType) = cssite.SiteName
                                rwstaff.Item("Name") = cssite.FullStaffName(staff.Code, False, Nothing)
                                rwstaff.Item(PayGroup) = staff.PayGroup
                                rwstaff.Item(NonPayroll) = staff.IsNonPayroll

                                If staff.TerminationDate.Set Then rwstaff.Item("Terminated") = staff.TerminationDate.Value
                                rwstaff.Item(Department) = site
                                rwstaff.Item(StaffCode) = staff.Code
                                Me._DTStaff.Rows.Add(rwstaff)
                            End If
                        End If
                    Next
                Next
                ' This sorts by site, then StaffCode. CopyToDataTable throws on an empty row set, so
                ' an empty result keeps the unsorted empty table.
                rwDr = Me._DTStaff.Select("", "[" & SiteType & "], [" & StaffCode & "]")

                If rwDr.Length > 0 Then
                    Me._DTStaff = rwDr.CopyToDataTable
                End If
                ' ShowAsTree then inserts node rows, so grid row indexes no longer line up with
                ' table rows; the code below therefore reads cells by grid row and column name.
                .DataSource = Me._DTStaff
                .EndUpdate()
                ShowAsTree()
            End With

            ' Turns the header toggle on to match the rows, which all start ticked.
            Me.chkToggle.Checked = True
            Global.CompilerShims.RosterHelpers.UnlockForm(Nothing, strUser, True, False)

            _comodFiles.GarviDex = pSett
            _comodFiles.Access = oldAccess

            ' Reapplies the current name text and reverse setting to the rebuilt rows.
            ApplyFilter()
        End If

        Me.grdStaff.Redraw = True
        UpdateNeeded = False
    End Sub
    Public Event GridSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Writes the toggle state into the Select cell of every visible staff row. Node rows and
    ''' filtered-out rows are skipped, so hidden staff stay unticked. GridSelectionChanged is then
    ''' raised with the toggle as sender.
    ''' </summary>
    Private Sub CheckToggle(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkToggle.CheckedChanged

        With Me.grdStaff

            For i As Integer = 1 To .Rows.Count - 1
                If .Rows(i).IsNode Then Continue For
                If .Rows(i).Visible Then .Item(i, 0) = Me.chkToggle.Checked
            Next

        End With
        RaiseEvent GridSelectionChanged(Me.chkToggle, Nothing)


    End Sub

    ''' <summary>
    ''' Matching is a case-insensitive substring test on Name, and reverse mode inverts it; an empty
    ''' filter shows every row in both modes. For example, filter "an" over Dana and Bob shows Dana,
    ''' or only Bob when reversed. Visible rows take the toggle state and hidden rows are unticked,
    ''' so hidden staff never reach SelectedStaff.
    ''' </summary>
    Public Sub ApplyFilter()
        Dim strFilter As String = Me.txtfilter.Text.ToLower
        Dim strName As String
        Dim blnShow As Boolean
        Dim blnVisible As Boolean
        Dim lstHide As List(Of C1.Win.C1FlexGrid.Row)

        Me.grdStaff.BeginUpdate()
        For i As Integer = Me.grdStaff.Rows.Fixed To Me.grdStaff.Rows.Count - 1
            If Not Me.grdStaff.Rows(i).IsNode Then
                strName = Me.grdStaff.Item(i, "Name").ToString.ToLower
                blnShow = If(strFilter <> "", strName.Contains(strFilter), True)
                If Me.chkReverseFilter.Checked Then
                    blnShow = If(strFilter <> "", Not strName.Contains(strFilter), True)
                End If
                Me.grdStaff.Rows(i).Visible = blnShow
                If Me.grdStaff.Rows(i).Visible Then
                    Me.grdStaff.Item(i, Waitsel) = Me.chkToggle.Checked
                Else
                    Me.grdStaff.Item(i, Waitsel) = False
                End If
            ElseIf Me.grdStaff.Rows(i).IsNode Then
                Me.grdStaff.Rows(i).Visible = True
            End If
        Next

        'hide groups without visible staff
        lstHide = New List(Of C1.Win.C1FlexGrid.Row)
        ' A node stays visible only if some visible staff row follows it before the next node.
        ' Every hidden row is collected here and hidden again after ApplyFilters, so a grid filter
        ' definition, when one is set, cannot bring back rows this method hid.
        For k As Integer = Me.grdStaff.Rows.Fixed To Me.grdStaff.Rows.Count - 1
            blnVisible = False
            If Me.grdStaff.Rows(k).IsNode And Me.grdStaff.Rows(k).Visible Then
                For j As Integer = k + 1 To Me.grdStaff.Rows.Count - 1
                    If Not Me.grdStaff.Rows(j).IsNode AndAlso Me.grdStaff.Rows(j).Visible Then
                        blnVisible = True
                        Exit For
                    End If
                    If Me.grdStaff.Rows(j).IsNode Then Exit For
                Next
                Me.grdStaff.Rows(k).Visible = blnVisible
            End If
            If Not Me.grdStaff.Rows(k).Visible Then lstHide.Add(Me.grdStaff.Rows(k))
        Next

        If Me.grdStaff.FilterDefinition <> "" Then
            Me.grdStaff.ApplyFilters()
        End If

        For Each rw As C1.Win.C1FlexGrid.Row In lstHide
            rw.Visible = False
        Next

        Me.grdStaff.EndUpdate()
    End Sub

    Private Sub txtfilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged
        ' Any edit re-enables Match by text; btnClear_Click disables it again after its own change
        ' of text.
        Me.btnClear.Visible = (Me.txtfilter.Text <> "")
        Me.chkMatchbyText.Enabled = True
        ApplyFilter()
    End Sub

    Private Sub frmRGStaffSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Leaves only the header row until a load happens.
        Me.grdStaff.Rows.Count = 1
    End Sub

    Public Event RefreshSiteList()

    ''' <summary>
    ''' RefreshSiteList is raised first so the host can assign SiteList. That setter loads and then
    ''' LoadStaff clears UpdateNeeded, so the check below does not load a second time.
    ''' </summary>
    Private Sub RefreshstaffChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles ucchkSelStaff.CheckedChanged

        If Me.ucchkSelStaff.Checked = True Then

            RaiseEvent RefreshSiteList()

            'refreshstaff list if necessary
            If UpdateNeeded = True Then

                Dim LoadStaff As New System.Threading.ThreadStart(AddressOf Me.LoadStaff)
                Dim frmProgress As System.Windows.Forms.Form = New ProgressDlg("Initializing Staff List", LoadStaff, True)
                Global.Helpers2.SkinModule.SkinFormAndFitScreen(frmProgress, True)
                CType(frmProgress, ProgressDlg).ShowDialog()

                UpdateNeeded = False
            End If

        End If


    End Sub

    Private Sub grdStaff_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdStaff.BeforeEdit
        ' Only the Select column can be edited; every other cell edit is cancelled.
        If e.Col <> Me.grdStaff.Cols.IndexOf(Waitsel) Then e.Cancel = True
    End Sub

    Private Sub chkShowTerminated_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTerminated.CheckedChanged
        ' Reloads directly, without a progress dialog, so terminated staff are added or dropped;
        ' all rows come back ticked.
        LoadStaff()
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Clearing the text fires TextChanged, which refilters and enables Match by text; the two
        ' lines after it then disable and untick that option.
        Me.txtfilter.Text = ""
        Me.chkMatchbyText.Enabled = False
        Me.chkMatchbyText.Checked = False
    End Sub

    Private Sub chkReverseFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkReverseFilter.CheckedChanged
        ' A reload ends in ApplyFilter, which applies the new reverse setting to fresh, fully
        ' ticked rows.
        LoadStaff()
    End Sub

    ''' <summary>
    ''' While matching by text, the grid and toggle are disabled and every staff row is unticked, so
    ''' the text takes the place of a ticked selection.
    ''' </summary>
    Private Sub EnableControls(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMatchbyText.CheckedChanged

        Me.grdStaff.Enabled = Not Me.chkMatchbyText.Checked
        Me.chkToggle.Enabled = Not Me.chkMatchbyText.Checked

        If Me.chkMatchbyText.Checked Then
            For i As Integer = 1 To Me.grdStaff.Rows.Count - 1
                If Not Me.grdStaff.Rows(i).IsNode Then
                    If CBool(Me.grdStaff.Item(i, Waitsel)) Then
                        Me.grdStaff.Item(i, Waitsel) = False
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' True only when both checkboxes are on and the filter text is not blank after trimming.
    ''' </summary>
    Public ReadOnly Property UsingTextFilter As Boolean
        Get
            If Me.chkMatchbyText.Checked = True Then
                If Me.ucchkSelStaff.Checked = True Then
                    If Me.txtfilter.Text.Trim <> "" Then Return True
                End If
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' True in ticked-staff mode even if no row is currently ticked.
    ''' </summary>
    Public ReadOnly Property UsingSelectedStaff As Boolean
        Get
            If Me.ucchkSelStaff.Checked = False Then Return False
            Return Not Me.chkMatchbyText.Checked
        End Get
    End Property

    Public ReadOnly Property UsingStaffFilter As Boolean
        Get
            If Me.UsingTextFilter = True Then Return True

            Return Me.UsingSelectedStaff
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty string unless UsingTextFilter holds.
    ''' </summary>
    Public ReadOnly Property FilterText As String
        Get
            Dim txt As String = ""
            If Me.UsingTextFilter = True Then
                txt = Me.txtfilter.Text.Trim
            End If
            Return txt
        End Get
    End Property
    ''' <summary>
    ''' Maps each site key, read from the Department column, to the distinct codes of staff rows
    ''' that are both ticked and visible. For example, ticked codes 7 and 9 at site S1 give S1 → [7,
    ''' 9]. The map is empty when the staff option is off or the text filter is in use.
    ''' </summary>
    Public ReadOnly Property SelectedStaff As SortedList(Of String, List(Of String))
        Get

            'get selected staff
            Dim staff As New SortedList(Of String, List(Of String))
            Dim strCode As String

            If Me.ucchkSelStaff.Checked = False Then Return staff

            If Me.UsingTextFilter = True Then Return staff

            With Me.grdStaff

                For row As Integer = 1 To .Rows.Count - 1
                    If .Rows(row).IsNode Then Continue For
                    strCode = CStr(.Item(row, StaffCode))
                    If CBool(.Item(row, Waitsel)) AndAlso .Rows(row).Visible Then
                        Dim site As String = CStr(.Item(row, Department))
                        If staff.ContainsKey(site) = False Then staff.Add(site, New List(Of String))
                        If staff(site).Contains(strCode) = False Then staff(site).Add(strCode)
                    End If

                Next
            End With
            Return staff
        End Get
    End Property
    Public Property ShowStaffSel As Boolean
        Get
            Return bShowStaffSel
        End Get
        Set(ByVal value As Boolean)
            ' The stored flag is only returned by the getter. Every assignment, even of an
            ' unchanged value, reloads through a progress dialog, this one built with False as its
            ' third argument.
            bShowStaffSel = value

            Dim LoadStaff As New System.Threading.ThreadStart(AddressOf Me.LoadStaff)
            Dim frmProgress As System.Windows.Forms.Form = New ProgressDlg("Initializing Staff List", LoadStaff, False)

            Global.Helpers2.SkinModule.SkinFormAndFitScreen(frmProgress, True)
            CType(frmProgress, ProgressDlg).ShowDialog()
        End Set
    End Property


End Class
End Namespace

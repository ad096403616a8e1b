' Lets the user pick departments from every site in a site list through a checkbox grid. Assigning
' SiteList (or ShowDeptSel) runs LoadDept under a progress dialog. LoadDept rebuilds the grid from
' each site's departments, removing duplicates and applying the logged-in user's department
' restrictions, then re-applies the text filter. ApplyFilter hides rows that don't match and
' unchecks them, so SelectedDept, which reads the checked rows, only returns matching departments.
' Checkbox edits, the toggle box and filter changes raise GridSelectionChanged so the owner can
' react.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmRGDeptSelection
    Public Event GridSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
    Private _updating As Boolean = False


    Public Event RefreshSiteList()
    Private _SiteList As SortedList(Of String, clGarviDexSettings)
    ''' <summary>
    ''' Site file objects cached by site key, so a site seen in an earlier load reuses its object
    ''' instead of the freshly fetched one.
    ''' </summary>
    Private _SiteFiles As New SortedList(Of String, clsSiteFiles)
    Private _ShowDeptSel As Boolean = False
    Private _Td As New DataTable
    ''' <summary>
    ''' Set when SiteList is assigned and cleared at the end of LoadDept;
    ''' ucchkSelDept_CheckedChanged reloads only while it is still set.
    ''' </summary>
    Public UpdateNeeded As Boolean = False

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal SiteList As SortedList(Of String, clGarviDexSettings))
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _SiteList = SiteList
    End Sub

    Public Property SiteList() As SortedList(Of String, clGarviDexSettings)
        Get
            Return _SiteList
        End Get
        Set(ByVal value As SortedList(Of String, clGarviDexSettings))
            _SiteList = value
            ' An empty list leaves only the header row and skips loading entirely.
            If _SiteList.Count = 0 Then
                grdDept.DataSource = Nothing
                grdDept.Rows.Count = 1
                Exit Property
            End If
            UpdateNeeded = True
            Dim pdlg As New ProgressDlg("Reading Department List", AddressOf LoadDept, True)
            Helpers2.SkinModule.SkinFormAndFitScreen(pdlg, True)
            pdlg.ShowDialog()
            pdlg.Dispose()
        End Set

    End Property

    Public ReadOnly Property SelectedDept As List(Of String)
        Get
            Dim s As New List(Of String)
            ' When department selection is off, an empty list is returned, not the checked rows.
            If ucchkSelDept.Checked = False Then Return s
            ' Row 0 is the header, and group node rows carry no department, so both are skipped;
            ' the Contains check keeps each name once.
            For i As Integer = 1 To grdDept.Rows.Count - 1
                If Not grdDept.Rows(i).IsNode Then
                    Dim strDept As String = grdDept(i, "Department")
                    Dim ck As Boolean = grdDept(i, "CheckBox")
                    If ck AndAlso Not s.Contains(strDept) Then
                        s.Add(strDept)
                    End If
                End If
            Next
            Return s
        End Get
    End Property

    Public Property ShowDeptSel() As Boolean
        Get
            Return _ShowDeptSel
        End Get
        Set(ByVal value As Boolean)
            _ShowDeptSel = value
            Dim pdlg As New ProgressDlg("Reading Department List", AddressOf LoadDept, False)
            Helpers2.SkinModule.SkinFormAndFitScreen(pdlg, True)
            pdlg.ShowDialog()
        End Set

    End Property

    Public Sub LoadDept()

        Dim ou As String = modSession.Username
        ' Copies of GarviDex and Access taken before the per-site loading; they are written back
        ' once the loop ends.
        Dim GarviDex As clGarviDexSettings = Clone(_comodFiles.GarviDex)
        Dim Access As clAccess = Clone(_comodFiles.Access)
        Dim util As New Utils

        ' The early exits come after the two copies are taken, so nothing is written back to
        ' _comodFiles in that case.
        If SiteList Is Nothing Then Exit Sub
        If SiteList.Keys.Count = 0 Then Exit Sub

        Dim DeptList As New List(Of String)
        Dim blnSelAll As Boolean = False

        Dim g As C1.Win.C1FlexGrid.C1FlexGrid

        ' All grid rebuilding happens only while department selection is on; otherwise only Redraw
        ' and UpdateNeeded are reset.
        If ucchkSelDept.Checked Then
            UpdateNeeded = False
            grdDept.Redraw = False
            g = Me.grdDept

            ' Keeps only the header row, dropping rows from any previous load before the columns
            ' are redefined.
            g.Rows.Count = 1

            g.Cols.Count = 3

            g.Cols(0).DataType = GetType(Boolean)
            g.Cols(0).Name = "CheckBox"
            g.Cols(0).Caption = "CheckBox"

            g.Cols(1).DataType = GetType(String)
            g.Cols(1).Name = "Department"
            g.Cols(1).Caption = "Department"
            g.Cols(1).AllowEditing = False

            g.Cols(2).DataType = GetType(String)
            g.Cols(2).Name = "MYOBJob"
            g.Cols(2).Caption = "MYOBJob"

            g.BeginUpdate()

            For Each hDept As String In SiteList.Keys
                Dim s As clsSiteFiles = _
                    CompilerShims.RosterHelpers.GetSiteFiles(Me.ParentForm, hDept, Nothing, Nothing)

                ' Sites for which TryLoadAccount fails add no rows, but UnlockForm is still called
                ' for them below.
                If CompilerShims.RosterHelpers.TryLoadAccount(hDept) Then
                    If _SiteFiles.ContainsKey(hDept) Then
                        s = _SiteFiles(hDept)
                    Else
                        _SiteFiles.Add(hDept, s)
                    End If

                    Dim depts As ObsaTo.Core.Departments = s.Site_Departments(False)
                    For i As Integer = 0 To depts.Items.Count - 1
                        Dim Dept As String = depts.Items.Keys(i)

                        Dim d As ObsaTo.Core.Department = depts.Items(Dept)
                        ' Restriction applies only to non-engineer users with a non-empty
                        ' AccessibleDepartments list; an empty list lets every department through,
                        ' as does RestrictDepartments being off.
                        If _comodFiles.Access.RestrictDepartments Then
                            If Not _comodFiles.Access.IsSystemEngineer Then
                                If _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 Then

                                Else
                                    If Not _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(Dept) Then
                                        Continue For
                                    End If
                                End If
                            End If
                        End If

                        ' The same department name from a second site is skipped, so the grid
                        ' holds one row per name across all sites.
                        If DeptList.Contains(Dept) Then Continue For
                        DeptList.Add(Dept)

                        With grdDept.AddItem("")
                            .Item(0) = True
                            .Item(1) = Dept
                        End With

                        ' The row is added before this check, so a department without a MYOBJob
                        ' still appears; it just doesn't count toward showing the MYOBJob column.
                        If d.MYOBJob = "" Then Continue For
                        blnSelAll = True
                    Next
                End If

                CompilerShims.RosterHelpers.UnlockForm(Nothing, ou, True, False)
            Next

            ' The MYOBJob column stays visible only if at least one added department had a
            ' non-empty MYOBJob.
            If Not blnSelAll Then
                g.Cols("MYOBJob").Visible = False
            End If

            g.EndUpdate()
            ' Rows are ordered by the Department column (index 1) after all sites are merged.
            g.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 1)
            g.Visible = True
            g = Nothing
            chkToggle.Checked = True

            CompilerShims.RosterHelpers.UnlockForm(Nothing, ou, True, False)

            _comodFiles.GarviDex = GarviDex
            _comodFiles.Access = Access

            ' Re-applies the current filter text to the new rows; this also resets each visible
            ' row's checkbox to the toggle state, for example "sal" leaves "Sales" visible and
            ' checked when chkToggle is checked and visible.
            ApplyFilter()
        End If

        grdDept.Redraw = True
        UpdateNeeded = False
    End Sub


    Private Sub chkToggle_CheckedChanged(ByVal sender As System.Object, _
               ByVal e As EventArgs) Handles chkToggle.CheckedChanged
        Dim rlast As Integer
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid
        g = DirectCast(grdDept, C1.Win.C1FlexGrid.C1FlexGrid)
        Dim r As Integer = 1
        rlast = (g.Rows.Count - 1)
        ' Only visible department rows are changed, so rows hidden by the filter keep their
        ' unchecked state.
        For r = 1 To rlast
            If g.Rows(r).IsNode Then Continue For
            If Not g.Rows(r).Visible Then Continue For
            g(r, 0) = chkToggle.Checked
        Next
        g = Nothing
        RaiseEvent GridSelectionChanged(chkToggle, Nothing)
    End Sub
    Public Sub ApplyFilter()
        Dim filterlower As String = txtfilter.Text.ToLower
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = Me.grdDept
        With g
            .BeginUpdate()
            Dim visible As Boolean

            'show the department rows that match the filter, skipping fixed rows
            For i As Integer = .Rows.Fixed To .Rows.Count - 1
                If .Rows(i).IsNode Then
                    .Rows(i).Visible = True
                Else
                    Dim s As String = g(i, "Department").ToString.ToLower
                    ' An empty filter shows every row; matching is case-insensitive, since both
                    ' sides are lowercased.
                    .Rows(i).Visible = filterlower = "" OrElse s.Contains(filterlower)
                    If .Rows(i).Visible Then
                        g(i, "CheckBox") = chkToggle.Checked And chkToggle.Visible
                    Else
                        ' Hidden rows are unchecked so SelectedDept can't return a department the
                        ' user can't see.
                        g(i, "CheckBox") = False
                    End If
                End If
            Next

            'keep a group node visible only if one of its child rows is visible
            For i As Integer = .Rows.Fixed To .Rows.Count - 1
                visible = False
                If .Rows(i).IsNode And .Rows(i).Visible Then
                    ' Scans the rows after the node up to the next node; the node stays visible
                    ' only if one of those rows is visible.
                    For j As Integer = i + 1 To .Rows.Count - 1
                        If Not .Rows(j).IsNode Then
                            If .Rows(j).Visible Then
                                visible = True
                                Exit For
                            End If
                        End If
                        If .Rows(j).IsNode Then Exit For
                    Next
                    .Rows(i).Visible = visible
                End If
            Next
            .EndUpdate()
        End With

    End Sub

    Private Sub txtfilter_TextChanged(ByVal sender As Object, _
          ByVal e As System.EventArgs) Handles txtfilter.TextChanged
        btnClear.Visible = (txtfilter.Text <> "")

        ' Disabling and re-enabling restarts the timer, so typing quickly raises
        ' GridSelectionChanged only once, after the pause, while the filter itself is applied on
        ' every keystroke.
        tmrFilter.Enabled = False
        ApplyFilter()
        tmrFilter.Enabled = True
    End Sub

    Private Sub frmRGDeptSelection_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Starts with only the header row until a load fills the grid.
        grdDept.Rows.Count = 1

    End Sub
    Private Sub ucchkSelDept_CheckedChanged(ByVal sender As System.Object, _
          ByVal e As System.EventArgs) Handles ucchkSelDept.CheckedChanged
        If ucchkSelDept.Checked = True Then
            ' The handler may assign SiteList, which loads at once and clears UpdateNeeded; the
            ' load below runs only if the flag is still set afterwards.
            RaiseEvent RefreshSiteList()
            If UpdateNeeded Then
                Dim pdlg As New ProgressDlg("Reading Department List", AddressOf LoadDept, True)
                Helpers2.SkinModule.SkinFormAndFitScreen(pdlg, True)
                pdlg.ShowDialog()
                UpdateNeeded = False
            End If
        Else
            grdDept.Visible = False
        End If
    End Sub
    Private Sub ReloadDepartments(ByVal sender As System.Object, _
         ByVal e As System.EventArgs)
        LoadDept()
    End Sub


    Private Sub grdDept_CellChecked(ByVal sender As Object, _
             ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdDept.CellChecked
        RaiseEvent GridSelectionChanged(sender, Nothing)
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles btnClear.Click
        txtfilter.Text = ""
    End Sub


    Private Sub tmrFilter_Tick(ByVal sender As Object, _
           ByVal e As System.EventArgs) Handles tmrFilter.Tick
        ' One-shot: the timer stops itself so each filter change produces a single notification.
        tmrFilter.Enabled = False
        RaiseEvent GridSelectionChanged(sender, Nothing)
    End Sub

#Region " grdDept Events "
    Private Sub grdDept_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdDept.BeforeEdit
        ' Only the CheckBox column can be edited; Department and MYOBJob cells reject edits.
        If e.Col <> grdDept.Cols.IndexOf("CheckBox") Then e.Cancel = True
    End Sub


#End Region

End Class

End Namespace

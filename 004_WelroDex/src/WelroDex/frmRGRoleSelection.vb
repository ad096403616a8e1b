' Shows the allowance names of a set of sites as a checklist grid that can be filtered by text,
' and reports which entries are checked. Assigning SiteList or ShowRoleSel runs LoadRole inside a
' modal progress dialog. LoadRole rebuilds the grid with one checked row for each distinct
' allowance name across the sites, caches each site's files, and puts the shared settings back at
' the end. It then reapplies the text filter. Typing in the filter box hides rows that don't match
' and unchecks them, then restarts a timer whose tick raises GridSelectionChanged.
Namespace WelroDex
Public Class frmRGRoleSelection

    Public Event GridSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event RefreshSiteList()

    Private roleStarted As Boolean = False
    Private sltSiteList As SortedList(Of String, clGarviDexSettings)
    ''' <summary>
    ''' Cache of site files by site key. The first files stored for a key are reused on later loads,
    ''' and a newly fetched object for that key is dropped.
    ''' </summary>
    Private slSiteFiles As New SortedList(Of String, clsSiteFiles)
    Private _ShowRoleSel As Boolean = False
    Private rDtRoles As New DataTable
    ''' <summary>
    ''' Set when a non-empty site list is assigned. LoadRole clears it whenever the site list is
    ''' non-empty, whether or not the grid was rebuilt.
    ''' </summary>
    Public UpdateNeeded As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Only keeps a reference to the list. The grid stays empty until SiteList or ShowRoleSel is
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal SiteList As SortedList(Of String, clGarviDexSettings))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        sltSiteList = SiteList
    End Sub
    Public Property SiteList() As SortedList(Of String, clGarviDexSettings)

        Get
            Return sltSiteList
        End Get

        Set(ByVal value As SortedList(Of String, clGarviDexSettings))

            sltSiteList = value

            ' The value must not be Nothing, because Count is read straight away. An empty list
            ' leaves only the header row.
            If sltSiteList.Count = 0 Then
                grdRole.DataSource = Nothing
                grdRole.Rows.Count = 1

            Else
                UpdateNeeded = True
                Dim formProgress As New ProgressDlg("Retrieving All Dept and Groups associated with the Selected Sites...", AddressOf LoadRole, True)
                Helpers2.SkinModule.SkinFormAndFitScreen(formProgress, True)
                formProgress.ShowDialog()
                formProgress.Dispose()
            End If

        End Set

    End Property

    ''' <summary>
    ''' Returns an empty list while ucchkSelRole is unchecked. Rows start at 1 to skip the header,
    ''' and node rows are skipped. Rows hidden by the filter are never returned, because ApplyFilter
    ''' unchecks them. A repeated description is added only once.
    ''' </summary>
    Public ReadOnly Property SelectedRole() As List(Of String)
        Get

            Dim slSelectedRolesOrGroups As New List(Of String)

            If ucchkSelRole.Checked = True Then
                For i As Integer = 1 To grdRole.Rows.Count - 1
                    If grdRole.Rows(i).IsNode = False Then
                        Dim sValue As String = CStr(grdRole.Item(i, "Descr"))
                        If CBool(grdRole.Item(i, "Checked")) = True Then
                            If slSelectedRolesOrGroups.Contains(sValue) = False Then
                                slSelectedRolesOrGroups.Add(sValue)
                            End If
                        End If
                    End If
                Next
            End If

            Return slSelectedRolesOrGroups

        End Get

    End Property

    Public Property ShowRoleSel() As Boolean
        Get
            Return _ShowRoleSel
        End Get
        Set(ByVal value As Boolean)
            ' Reloads the grid on every assignment, whatever the value.
            _ShowRoleSel = value
            Dim formProgress As New ProgressDlg("Retrieving All Dept and Groups associated with the Selected Sites...", AddressOf LoadRole, False)
            Helpers2.SkinModule.SkinFormAndFitScreen(formProgress, True)
            formProgress.ShowDialog()
        End Set
    End Property

    Public Sub LoadRole()

        Dim sUserName As String = Cloud.Session.modSession.Username

        ' Snapshots of the shared GarviDex and Access settings, taken before the per-site loop and
        ' written back once the grid is filled.
        Dim oldLD As clGarviDexSettings = Clone(_comodFiles.GarviDex)
        Dim oldAccess As clAccess = Clone(_comodFiles.Access)

        Dim clsUtils As New Utils

        ' Nothing happens for a null or empty site list. The grid is rebuilt only while
        ' ucchkSelRole is checked.
        If SiteList Is Nothing = False Then

            If SiteList.Keys.Count <> 0 Then

                Dim slRolesAll As New List(Of String)

                Dim bHasData As Boolean = False

                If ucchkSelRole.Checked = True Then

                    UpdateNeeded = False

                    grdRole.Redraw = False

                    ' This is the same grid object, not a copy, so every change here lands on
                    ' grdRole.
                    Dim grdRoleTmp As C1.Win.C1FlexGrid.C1FlexGrid = grdRole

                    ' Keeps only the header row and sets up named columns. SelectedRole,
                    ' ApplyFilter and BeforeEdit look these columns up by name.
                    grdRoleTmp.Rows.Count = 1
                    grdRoleTmp.Cols.Count = 3

                    grdRoleTmp.Cols(0).DataType = GetType(Boolean)
                    grdRoleTmp.Cols(0).Name = "Checked"
                    grdRoleTmp.Cols(0).Caption = "Checked"

                    grdRoleTmp.Cols(1).DataType = GetType(String)
                    grdRoleTmp.Cols(1).Name = "Descr"
                    grdRoleTmp.Cols(1).Caption = "Descr"
                    grdRoleTmp.Cols(1).AllowEditing = False

                    grdRoleTmp.Cols(2).DataType = GetType(String)
                    grdRoleTmp.Cols(2).Name = "JobCode"
                    grdRoleTmp.Cols(2).Caption = "JobCode"

                    grdRoleTmp.BeginUpdate()

                    Dim nodTmp As C1.Win.C1FlexGrid.Row

                    Dim sKey As String

                    For Each sKey In SiteList.Keys

                        ' Site files are fetched for every key, even when the account fails to
                        ' load or the cache already holds that site.
                        Dim qsSiteFile As clsSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me.ParentForm, sKey, Nothing, Nothing)

                        If CompilerShims.RosterHelpers.TryLoadAccount(sKey) Then

                            If slSiteFiles.ContainsKey(sKey) = False Then
                                slSiteFiles.Add(sKey, qsSiteFile)
                            Else
                                qsSiteFile = slSiteFiles(sKey)
                            End If

                            Dim MyAllowances As List(Of clSiteSettings.clAllowance)
                            Dim sRole As String
                            Dim i As Integer
                            Dim n As Integer

                            MyAllowances = qsSiteFile.Site_Allowances_V1
                            ' For an empty allowance list n is -1, so the loop body never runs.
                            n = (MyAllowances.Count - 1)
                            i = 0

                            While i <= n      ' add all new roles to list

                                sRole = MyAllowances(i).Name

                                ' Names are de-duplicated across sites. For example, if site A has
                                ' Nurse and Clerk and site B has Clerk and Porter, three rows are
                                ' added, all checked. Only the first occurrence of a name can set
                                ' bHasData.
                                If slRolesAll.Contains(sRole) = False Then

                                    slRolesAll.Add(sRole)

                                    nodTmp = grdRole.AddItem("")
                                    nodTmp(0) = True
                                    nodTmp(1) = sRole

                                    If MyAllowances(i).JobCode <> "" Then
                                        bHasData = True
                                    End If

                                End If

                                i += 1

                            End While

                        End If

                        ' Runs after every site, whether or not its account loaded, and once more
                        ' after the loop.
                        CompilerShims.RosterHelpers.UnlockForm(Nothing, sUserName, True, False)

                    Next

                    ' The JobCode column is hidden when no first-seen allowance had a non-empty
                    ' job code.
                    If bHasData = False Then
                        grdRoleTmp.Cols("JobCode").Visible = False
                    End If

                    grdRoleTmp.EndUpdate()
                    ' Sorts rows ascending by Descr, which is column 1, after the update batch has
                    ' ended.
                    grdRoleTmp.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 1)
                    grdRoleTmp.Visible = True
                    grdRoleTmp = Nothing

                    chkToggle.Checked = True

                    CompilerShims.RosterHelpers.UnlockForm(Nothing, sUserName, True, False)

                    ' Puts back the snapshots taken at the start, so the shared settings end the
                    ' same as before the loop.
                    _comodFiles.GarviDex = oldLD
                    _comodFiles.Access = oldAccess

                    ' Applies the current filter text to the new rows, hiding and unchecking any
                    ' that don't match.
                    ApplyFilter()

                End If

                grdRole.Redraw = True
                UpdateNeeded = False

            End If
        End If

    End Sub

    Private Sub ucchkSelRole_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ucchkSelRole.CheckedChanged
        ' RefreshSiteList is raised first so a handler can assign a new SiteList before
        ' UpdateNeeded is tested. Unchecking only hides the grid.
        If ucchkSelRole.Checked = True Then
            RaiseEvent RefreshSiteList()
            If UpdateNeeded Then
                Dim formProgress As New ProgressDlg("Retrieving All Dept and Groups associated with the Selected Sites...", AddressOf LoadRole, True)
                Helpers2.SkinModule.SkinFormAndFitScreen(formProgress, True)
                formProgress.ShowDialog()
                UpdateNeeded = False
            End If
        Else
            grdRole.Visible = False
        End If

    End Sub

    Private Sub chkToggle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkToggle.CheckedChanged
        With grdRole
            ' Only visible non-node rows change, so rows hidden by the filter stay unchecked.
            For i As Integer = 1 To .Rows.Count - 1
                If .Rows(i).IsNode = False Then
                    If .Rows(i).Visible Then
                        .Item(i, 0) = chkToggle.Checked
                    End If
                End If
            Next
        End With
        RaiseEvent GridSelectionChanged(chkToggle, Nothing)
    End Sub

    Private Sub grdRole_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdRole.BeforeEdit
        ' Cancels editing in every column except Checked.
        If e.Col <> grdRole.Cols.IndexOf("Checked") Then
            e.Cancel = True
        End If
    End Sub

    Private Sub grdRole_CellChecked(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdRole.CellChecked
        RaiseEvent GridSelectionChanged(sender, Nothing)
    End Sub


    Public Sub ApplyFilter()
        ' The match is a case-insensitive substring test, and empty text shows every row. For
        ' example, "cl" keeps Clerk and hides Nurse.
        Dim sText As String = txtfilter.Text.ToLower
        Dim i, r As Integer

        ' Visible status of row
        Dim vis As Boolean

        grdRole.BeginUpdate()

        ' hide rows that don't match
        For r = grdRole.Rows.Fixed To grdRole.Rows.Count - 1

            If grdRole.Rows(r).IsNode = False Then

                Dim bText As String = grdRole(r, "Descr").ToString.ToLower
                grdRole.Rows(r).Visible = (sText = "") OrElse bText.Contains(sText)

                If grdRole.Rows(r).Visible Then
                    ' A visible row is checked only when chkToggle is both checked and visible.
                    grdRole(r, "Checked") = chkToggle.Checked And chkToggle.Visible
                Else
                    grdRole(r, "Checked") = False
                End If

            ElseIf grdRole.Rows(r).IsNode Then
                ' Node rows are first made visible here, and the second pass decides whether they
                ' stay visible.
                grdRole.Rows(r).Visible = True
            End If
        Next

        ' show a node only when one of its rows is visible
        For r = grdRole.Rows.Fixed To grdRole.Rows.Count - 1

            vis = False

            If grdRole.Rows(r).IsNode And grdRole.Rows(r).Visible Then

                ' A node looks at the rows below it up to the next node. It stays visible only if
                ' one of those rows is visible, so a node directly followed by another node, or by
                ' the end of the grid, is hidden.
                For i = (r + 1) To grdRole.Rows.Count - 1
                    If grdRole.Rows(i).IsNode = False Then
                        If grdRole.Rows(i).Visible Then
                            vis = True
                            Exit For
                        End If
                    End If
                    If grdRole.Rows(i).IsNode Then Exit For
                Next

                grdRole.Rows(r).Visible = vis
            End If
        Next

        grdRole.EndUpdate()
    End Sub

    Private Sub txtfilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged
        btnClear.Visible = (txtfilter.Text <> "")
        ' Turning the timer off and on restarts its interval. GridSelectionChanged is therefore
        ' raised once, after typing pauses, while the filter itself is applied on every keystroke.
        tmrFilter.Enabled = False
        ApplyFilter()
        tmrFilter.Enabled = True

    End Sub

    Private Sub frmRGRoleSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Starts the grid with only its header row.
        grdRole.Rows.Count = 1
    End Sub

    Private Sub tmrFilter_Tick_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadRole()
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Clearing the text fires TextChanged, which shows all rows and hides this button.
        txtfilter.Text = ""
    End Sub

    Private Sub tmrFilter_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrFilter.Tick
        ' Disables the timer so each restart produces a single tick.
        tmrFilter.Enabled = False
        RaiseEvent GridSelectionChanged(sender, Nothing)
    End Sub

End Class

End Namespace

' A department picker form fills a grid with one row per department across the sites in a site
' list, with columns for a check flag, the department ID and MYOBJob. Setting SiteList or
' ShowDeptSel runs loadDepts inside a modal progress dialog. loadDepts only does work when the
' public UpdateNeeded flag is true, so callers set that flag before assigning either property. The
' filter box, the toggle checkbox and mouse clicks change which rows are checked, and
' SelectedDepts reads the checked IDs back. Loaded site files are cached in Sites across reloads.
Namespace WelroDex
Public Class frmRGDeptListSelection
    ''' <summary>
    ''' Raised only by the toggle handler, with chkToggle as sender and Nothing as the event
    ''' arguments.
    ''' </summary>
    Public Event GridSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

#Region "Constructors"
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Only stores the list, so no departments load until a property setter runs.
    ''' </summary>
    Public Sub New(ByVal SiteList As SortedList(Of String, clGarviDexSettings))
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _siteList = SiteList

    End Sub
#End Region

    Private _siteList As SortedList(Of String, clGarviDexSettings)
    Public Property SiteList As SortedList(Of String, clGarviDexSettings)

        Set(value As SortedList(Of String, clGarviDexSettings))
            _siteList = value
            ' loadDepts is handed to ProgressDlg as a ThreadStart, and the setter returns only
            ' after the dialog closes.
            Dim loader As System.Threading.ThreadStart = AddressOf loadDepts
            Dim dlg As Form = New ProgressDlg("Loading Departments...", loader, True)
            Helpers2.SkinModule.SkinFormAndFitScreen(dlg, True)
            CType(dlg, ProgressDlg).ShowDialog()
            dlg.Dispose()
        End Set
        Get
            Return _siteList
        End Get

    End Property

    Public ReadOnly Property SelectedDepts As List(Of String)
        Get
            Dim selDeps As New List(Of String)
            ' Starts at 1 to skip the header row. Filtered-out rows are still read here, but the
            ' filter unchecks them, so they are normally left out.
            For i As Integer = 1 To grdDeptList.Rows.Count - 1
                If Not grdDeptList.Rows(i).IsNode Then
                    If CBool(grdDeptList(i, "CheckBox")) Then
                        Dim DN As String = CStr(grdDeptList(i, "DepartmentID"))
                        If Not selDeps.Contains(DN) Then
                            selDeps.Add(DN)
                        End If
                    End If
                End If
            Next

            Return selDeps
        End Get
    End Property



    Private _showDeptSel As Boolean = False
    Public Property ShowDeptSel As Boolean
        Set(value As Boolean)
            _showDeptSel = value
            Dim loader As System.Threading.ThreadStart = AddressOf loadDepts
            Dim dlg As Form = New ProgressDlg("Loading Departments...", loader, False)
            Helpers2.SkinModule.SkinFormAndFitScreen(dlg, True)
            CType(dlg, ProgressDlg).ShowDialog()
        End Set
        Get
            Return _showDeptSel
        End Get
    End Property

    Private _loadingDepts As Boolean = False
    Public UpdateNeeded As Boolean = False
    Private Sites As New SortedList(Of String, clsSiteFiles)

    Public Sub loadDepts()

        ' Clearing the flag first means a second setter call does nothing until UpdateNeeded is
        ' set again.
        If Not UpdateNeeded Then Exit Sub
        UpdateNeeded = False

        Dim UserID As String = Cloud.Session.modSession.Username

        ' Works on clones of the shared GarviDex and Access settings, which are written back only
        ' after every site has been processed.
        Dim GarviDex As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)

        Dim newAccess As clAccess

        newAccess = _comodMain.Clone(_comodFiles.Access)

        Dim util As New Utils()

        Dim drowCash As String
        Dim dr As C1.Win.C1FlexGrid.Row
        Dim aSiteFiles As clsSiteFiles
        Dim allRowCash As Boolean = False
        With grdDeptList
            ' Cutting the grid back to its header makes each run a full rebuild rather than an
            ' append.
            .Rows.Count = 1
            .Cols.Count = 3
            .Cols(0).DataType = GetType(Boolean)
            .Cols(0).Name = "CheckBox"
            .Cols(0).Caption = "CheckBox"
            .Cols(1).DataType = GetType(String)
            .Cols(1).Name = "DepartmentID"
            .Cols(1).Caption = "DepartmentID"
            .Cols(1).AllowEditing = False
            .Cols(2).DataType = GetType(String)
            .Cols(2).Name = "MYOBJob"
            .Cols(2).Caption = "MYOBJob"

            Dim added As New List(Of String)
            ' A site whose TryLoadAccount fails adds no rows, but UnlockForm still runs for it.
            For Each site As String In SiteList.Keys
                aSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me.ParentForm, site, GarviDex, newAccess)
                If CompilerShims.RosterHelpers.TryLoadAccount(site) Then
                    If Not Sites.ContainsKey(site) Then
                        Sites.Add(site, aSiteFiles)
                    Else
                        aSiteFiles = Sites(site)
                    End If
                    ' Once a site is cached, its stored files are used and the freshly fetched
                    ' ones are dropped.
                    aSiteFiles = Sites(site)
                    Dim cds = aSiteFiles.Site_Departments(False)
                    drowCash = ""
                    Dim key As String
                    For i As Integer = 0 To cds.Items.Count - 1
                        key = cds.Items.Keys(i)
                        ' A department ID shared by several sites keeps only the first site's row
                        ' in key order. For example, if sites A and B both have D1, only A's
                        ' MYOBJob is shown.
                        If added.Contains(key) Then
                            Continue For
                        End If
                        added.Add(key)
                        dr = Me.grdDeptList.AddItem("")
                        ' New rows start checked, which matches chkToggle being set to checked
                        ' below.
                        dr(0) = True
                        dr(1) = key
                        drowCash = cds.Items(key).MYOBJob
                        dr(2) = drowCash

                        If drowCash <> "" Then
                            allRowCash = True
                        End If
                    Next
                End If
                CompilerShims.RosterHelpers.UnlockForm(Nothing, UserID, True, False)
            Next

            ' The MYOBJob column is shown only if at least one row has a non-empty value.
            If Not allRowCash Then
                .Cols("MYOBJob").Visible = False
            Else
                .Cols("MYOBJob").Visible = True
            End If
            .Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 1)
        End With

        Me.chkToggle.Checked = True
        Me.chkIncludeSitesNoDepts.Checked = True
        ' Enabled only when there is more than one site and at least one department row.
        If SiteList.Count > 1 AndAlso grdDeptList.Rows.Count > 1 Then
            Me.chkIncludeSitesNoDepts.Enabled = True
        Else
            Me.chkIncludeSitesNoDepts.Enabled = False
        End If

        CompilerShims.RosterHelpers.UnlockForm(Nothing, UserID, True, False)
        _comodFiles.GarviDex = GarviDex
        _comodFiles.Access = newAccess
    End Sub

    Private Sub chkToggle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkToggle.CheckedChanged
        With grdDeptList
            For i As Integer = 1 To .Rows.Count - 1
                ' Hidden rows keep their current value.
                If .Rows(i).Visible Then
                    .Item(i, 0) = chkToggle.Checked
                End If
            Next
        End With

        RaiseEvent GridSelectionChanged(Me.chkToggle, Nothing)
    End Sub

    Private Sub txtfilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilter.TextChanged
        Dim inputFilters As String = Me.txtfilter.Text.ToLower

        Dim j As String

        ' Turning the timer off and on restarts its interval on every keystroke.
        tmrFilter.Enabled = False

        Dim maxVisRows As Integer = Me.grdDeptList.Rows.Fixed
        Dim maxL As Integer = Me.grdDeptList.Rows.Count - 1

        For i As Integer = maxVisRows To maxL
            j = Me.grdDeptList.Item(i, "DepartmentID").ToString().ToLower()

            ' The match is a case-insensitive substring test, and an empty filter shows every row.
            ' For example, "ad" keeps "Admin" and "Roads".
            Me.grdDeptList.Rows(i).Visible = (inputFilters = "" OrElse j.Contains(inputFilters))

            If Me.grdDeptList.Rows(i).Visible Then
                ' A visible row is checked only if the toggle is both checked and visible, and
                ' hidden rows are forced unchecked.
                Me.grdDeptList.Item(i, "CheckBox") = Me.chkToggle.Checked And Me.chkToggle.Visible
            Else
                Me.grdDeptList.Item(i, "CheckBox") = False
            End If
        Next
        tmrFilter.Enabled = True


    End Sub

    Private Sub grdDeptList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdDeptList.MouseDown
        If e.Button = MouseButtons.Left Then
            With grdDeptList
                Dim r As Integer = .MouseRow
                ' A left click on the ID column below the header flips the checkbox in column 0 of
                ' that row.
                If .MouseCol = 1 AndAlso r >= .Rows.Fixed Then
                    If CBool(.Item(r, 0)) Then
                        .Item(r, 0) = False
                    Else
                        .Item(r, 0) = True
                    End If
                End If
            End With
        End If
    End Sub

End Class
End Namespace

' Lets the user pick pay groups for a set of sites from a C1FlexGrid with a checkbox column.
' Assigning SelectedSitesList calls LoadPayGroups behind a progress dialog, but only while
' UpdateNeeded is True. LoadPayGroups builds one row per distinct pay group name under each group
' key, then sorts the rows and inserts subtotal node rows. The filter box, the toggle checkbox and
' cell edits all change the Show column and raise GridSelectionChanged, the filter through a
' timer. SelectedPayGroups reads the checked leaf rows back.
Imports C1.Win.C1FlexGrid
Imports System.Threading
Namespace WelroDex
Public Class frmRGPayGroupSelection
    Dim _SelectSinglePaygroupOnly As Boolean = False
    Public Property SinglePaygroupOnly As Boolean
        Get
            Return _SelectSinglePaygroupOnly
        End Get
        Set(value As Boolean)
            _SelectSinglePaygroupOnly = value
            ' Hiding the toggle also makes the filter leave visible rows unchecked, because it
            ' ANDs the toggle's Checked value with its Visible value.
            chkToggle.Visible = Not _SelectSinglePaygroupOnly
        End Set
    End Property

    Dim _SelectedSitesList As SortedList(Of String, clGarviDexSettings.clSite)
    Dim _SiteFilesList As New SortedList(Of String, clsSiteFiles)
    Public Property SelectedSitesList As SortedList(Of String, clGarviDexSettings.clSite)
        Get
            Return _SelectedSitesList
        End Get
        Set(value As SortedList(Of String, clGarviDexSettings.clSite))
            _SelectedSitesList = value

            Dim message As String = "Retrieving Pay Groups for selected sites"
            ' LoadPayGroups is passed to ProgressDlg as a ThreadStart, and the dialog is shown
            ' modally, so the setter returns only once the dialog closes.
            Dim thd As New ThreadStart(AddressOf LoadPayGroups)
            Dim fse As Form = New ProgressDlg(message, thd, True)

            Helpers2.SkinModule.SkinFormAndFitScreen(fse, True)
            CType(fse, ProgressDlg).ShowDialog()
            fse.Dispose()
        End Set
    End Property

    Public ReadOnly Property SelectedPayGroups As List(Of String)
        Get
            Dim selectedGroups As New List(Of String)
            ' Row 0 is the header and IsNode skips subtotal rows, so only leaf rows count. Column
            ' 1 is Show, and a name checked under several sites is returned once.
            For ri As Integer = 1 To grdPayGroups.Rows.Count - 1
                If grdPayGroups.Rows(ri).IsNode = False Then
                    If grdPayGroups(ri, 1) Then
                        Dim site As String = grdPayGroups(ri, "Site")
                        Dim paygroup As String = grdPayGroups(ri, "PayGroup")
                        If selectedGroups.Contains(paygroup) = False Then
                            selectedGroups.Add(paygroup)
                        End If
                    End If
                End If
            Next
            Return selectedGroups
        End Get
    End Property

    Public Event GridSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public GroupSites As Boolean = False
    Public UpdateNeeded As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ' Made with the state of UpdateNeeded it starts in.
    Public Sub New(ByVal UpdateNeeded As Boolean)
        Me.New()
        Me.UpdateNeeded = UpdateNeeded
    End Sub

    Private Sub SiteSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Public Sub LoadPayGroups()

        ' Clearing the flag makes a later assignment of the sites list reload nothing unless a
        ' caller sets UpdateNeeded again.
        If Me.UpdateNeeded = False Then Exit Sub
        If Me.SelectedSitesList Is Nothing Then Exit Sub
        Me.UpdateNeeded = False

        Dim xGarviDex As clGarviDexSettings
        Dim xAccess As clAccess

        ' These copies are written back over the shared settings at the end of the load.
        xGarviDex = _comodMain.Clone(_comodFiles.GarviDex)
        xAccess = _comodMain.Clone(_comodFiles.Access)

        Dim PayGroupDict As New SortedList(Of String, List(Of String))

        ' Resetting to a single row drops all previous pay group and subtotal rows. Column 3 holds
        ' the group key and column 4 the pay group object, both hidden.
        grdPayGroups.Cols.Count = 5
        grdPayGroups.Rows.Count = 1
        grdPayGroups.Cols(1).Name = "Show"
        grdPayGroups.Cols(0).Name = "SiteName"
        grdPayGroups.Cols(2).Name = "PayGroup"
        grdPayGroups.Cols(3).Name = "Site"
        grdPayGroups.Cols(4).Name = "Last Pay Date"
        grdPayGroups.Cols(1).DataType = GetType(System.Boolean)

        For i = 0 To 4
            grdPayGroups.Cols(i).Caption = grdPayGroups.Cols(i).Name
        Next

        grdPayGroups.Cols(3).Visible = False
        grdPayGroups.Cols(4).Visible = False

        Dim thisRow As Row
        Dim lastsite As String
        Dim lastpaygroup As String

        For siteNum As Integer = 0 To Me.SelectedSitesList.Count - 1
            Dim siteName As String = Me.SelectedSitesList.Keys(siteNum)
            Dim SiteFiles As clsSiteFiles

            SiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me.ParentForm, siteName, Nothing, Nothing)
            ' _SiteFilesList lasts across loads, so a site's first fetched files stay in use even
            ' though GetSiteFiles is called again each time.
            If _SiteFilesList.ContainsKey(siteName) = False Then
                _SiteFilesList.Add(siteName, SiteFiles)
            End If
            SiteFiles = _SiteFilesList(siteName)

            Dim site_PayGroup As ObsaTo.Core.PayGroup
            ' With GroupSites, the key is the site name and the label is SiteFiles.SiteName().
            ' Otherwise every site shares the key "Current" and the label "All Sites". For
            ' example, if sites A and B both have "Weekly", that gives two rows with GroupSites
            ' and one row without it.
            lastpaygroup = siteName
            lastsite = SiteFiles.SiteName()

            If Me.GroupSites Then
                SiteFiles.SiteName()
            Else
                lastpaygroup = "Current"
                lastsite = "All Sites"
            End If

            ' Only the pay group set that ActiveAt returns for the current time is listed.
            site_PayGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(SiteFiles.Site_PayGroups(Me), Now)

            For pgi As Integer = 0 To site_PayGroup.Groups.Count - 1
                Dim text = site_PayGroup.Groups(pgi).Name

                If PayGroupDict.ContainsKey(lastpaygroup) = False Then
                    PayGroupDict.Add(lastpaygroup, New List(Of String))
                End If
                ' Names are de-duplicated within each key, and every new row starts checked.
                If PayGroupDict(lastpaygroup).Contains(text) = False Then
                    PayGroupDict(lastpaygroup).Add(text)
                    thisRow = grdPayGroups.AddItem("")
                    thisRow(1) = True
                    thisRow(0) = lastsite
                    thisRow(2) = text
                    thisRow(3) = lastpaygroup
                    thisRow(4) = site_PayGroup.Groups(pgi)
                End If
            Next
        Next

        With grdPayGroups
            .AutoSizeCols()
            ' The Show column takes the label column's width before that column is hidden.
            .Cols(1).Width = .Cols(0).Width
            .Cols(0).Visible = False
            ' Sorting columns 0 to 4 puts rows with the same label next to each other, which
            ' Subtotal needs in order to group on column 0. Clear removes any earlier subtotal
            ' rows first.
            .Sort(SortFlags.Ascending, 0, 4)
            .ExtendLastCol = True
            .Tree.Column = 1
            .Tree.Style = TreeStyleFlags.SimpleLeaf
            .Subtotal(AggregateEnum.Clear)
            .Subtotal(AggregateEnum.None, 0, 0, 0, "Total PayGroups: ## ")
        End With

        ' This raises CheckedChanged only if the box was unchecked, and then rechecks the visible
        ' rows.
        chkToggle.Checked = True
        _comodFiles.GarviDex = xGarviDex
        _comodFiles.Access = xAccess
    End Sub

    Private Sub ToggleShowPayGroup(sender As System.Object, e As System.EventArgs) Handles chkToggle.CheckedChanged
        Dim f = grdPayGroups
        Dim ri As Integer
        Dim LastRowIndex As Integer = f.Rows.Count - 1

        ' Only visible leaf rows change, so rows hidden by the filter keep their value.
        For ri = 1 To LastRowIndex
            If grdPayGroups.Rows(ri).IsNode = False Then
                If f.Rows(ri).Visible Then
                    f(ri, 1) = chkToggle.Checked
                End If
            End If
        Next

        RaiseEvent GridSelectionChanged(chkToggle, Nothing)
    End Sub

    Private Sub txtfilter_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtfilter.TextChanged
        Dim filtertext As String
        Dim fixedRow As Integer
        filtertext = txtfilter.Text.ToLower
        ' Disabling the timer here and enabling it at the end restarts its countdown. As a result,
        ' GridSelectionChanged fires only once the typing pauses.
        tmrFilter.Enabled = False

        fixedRow = grdPayGroups.Rows.Fixed
        Dim ri As Integer
        For ri = fixedRow To grdPayGroups.Rows.Count - 1
            If grdPayGroups.Rows(ri).IsNode = False Then
                Dim x As String = grdPayGroups(ri, "PayGroup").ToString.ToLower

                ' Matching is a case-insensitive substring test on PayGroup, and an empty filter
                ' shows every row.
                If filtertext = "" Then
                    grdPayGroups.Rows(ri).Visible = True
                Else
                    If x.Contains(filtertext) Then
                        grdPayGroups.Rows(ri).Visible = True
                    Else
                        grdPayGroups.Rows(ri).Visible = False
                    End If
                End If

                ' Hidden rows are unchecked, so SelectedPayGroups never returns a group that is
                ' filtered out.
                If grdPayGroups.Rows(ri).Visible Then
                    grdPayGroups(ri, "Show") = chkToggle.Checked And chkToggle.Visible
                Else
                    grdPayGroups(ri, "Show") = False
                End If
            End If
        Next

        tmrFilter.Enabled = True
    End Sub

    Private Sub tmrFilter_Tick(sender As Object, e As EventArgs) Handles tmrFilter.Tick
        ' Stopping the timer makes each pause in typing raise the event only once.
        Me.tmrFilter.Enabled = False
        RaiseEvent GridSelectionChanged(sender, Nothing)
    End Sub

    'Respond to selection events
    Private Sub grdPayGroups_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdPayGroups.AfterEdit

        If Me.SinglePaygroupOnly Then

            'Start with one because zero is the header row
            Dim LastRow As Integer = grdPayGroups.Rows.Count - 1
            ' In single mode, every leaf row except the edited one is cleared, so at most the
            ' edited row stays checked.
            For i = 1 To LastRow
                If i <> e.Row AndAlso grdPayGroups.Rows(i).IsNode = False Then
                    grdPayGroups(i, "Show") = False
                End If
            Next

        End If

        RaiseEvent GridSelectionChanged(sender, Nothing)
    End Sub

    Private Sub BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdPayGroups.BeforeEdit
        ' Only the Show column can be edited; edits to any other cell are cancelled.
        If e.Col <> 1 Then
            e.Cancel = True
        End If
    End Sub
End Class
End Namespace

' Fills the staff grid with one row per staff member for each site path in SiteList whose folder
' exists, then filters the rows by name and pay group text. LoadStaff gathers the rows into a
' table, sorts it, binds it, calls ShowAsTree and then runs ApplyFilter. ApplyFilter hides staff
' rows that do not match and any group node left with no visible staff. Site file objects and pay
' group combo boxes are cached in dictionaries keyed by site path, so later loads reuse them. The
' select-all box and the filter both write the Chk column, and filtering unticks hidden rows.
Imports System.IO

Imports fg = C1.Win.C1FlexGrid

Imports CompilerShims
Imports WelroDex.Cloud.Session

Namespace WelroDex


Partial Public Class frmRGBOOTReport
    Inherits frmRGBaseReport

    ''' <summary>
    ''' One combo box of pay group names per site path, built the first time that site loads and
    ''' kept for later loads.
    ''' </summary>
    Private _payGroupBoxes As SortedList(Of String, ComboBox)

    ' Repeats grdStaff of frmRGBOOTReport.vb (line 11) and SiteList of frmRGBOOTReport.2.vb (line 52), the copies that are built.
#If False Then
    Private Property grdStaff As fg.C1FlexGrid

    Public Property SiteList As SortedList(Of String, clGarviDexSettings)
#End If


    Public Sub LoadStaff()

        Dim CurrentUsername As String = Username

        ' These settings are saved before the per-site loads and put back after them, so loading
        ' every site does not change the form's GarviDex and Access values.
        Dim SavedSettings As clGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        Dim Access As clAccess = _comodFiles.Access
        Dim filter As New Utils
        Dim DT As DataTable

        ' With no sites there is nothing to load, and the grid, settings and UpdateNeeded are left
        ' as they were.
        If SiteList Is Nothing OrElse SiteList.Keys.Count = 0 Then
            Exit Sub
        End If

        DT = BuildStaffColumns()

        UpdateNeeded = False
        ' The grid is disabled and unbound while rows are gathered, and it is enabled again only
        ' at the very end.
        grdStaff.Enabled = False

        Dim grd As fg.C1FlexGrid = grdStaff
        grd.DataSource = Nothing
        grd.BeginUpdate()

        For Each FilePath As String In SiteList.Keys

            Dim site_file As clsSiteFiles = RosterHelpers.GetSiteFiles(ParentForm, FilePath, Nothing, Nothing)

            If Directory.Exists(FilePath) Then

                ' A cached site object is reused, so the object just fetched is kept only the
                ' first time a path is seen.
                If _siteFiles.ContainsKey(FilePath) Then
                    site_file = _siteFiles(FilePath)
                Else
                    _siteFiles.Add(FilePath, site_file)
                End If

                ' Pay group names are read once per site; later loads find the box already cached.
                If Not _payGroupBoxes.ContainsKey(FilePath) Then

                    Dim payGroups As ObsaTo.Core.PayGroups = site_file.Site_PayGroups(ParentForm)
                    Dim groupBox As New ComboBox

                    For groupIndex As Integer = 0 To payGroups.Current.Groups.Count - 1
                        groupBox.Items.Add(payGroups.Current.Groups(groupIndex).Name)
                    Next

                    _payGroupBoxes.Add(FilePath, groupBox)

                End If

                Dim staff As ObsaTo.Core.StaffList = site_file.Site_Stafflist()

                For Each EEStaff As ObsaTo.Core.StaffListItem In staff.Items

                    ' Active staff are always listed, and terminated staff only when
                    ' chkShowTerminated is ticked.
                    If EEStaff.TerminationDate.Set = False Or _
                      (EEStaff.TerminationDate.Set = True AndAlso chkShowTerminated.Checked = True) Then

                        Dim ROW As DataRow = DT.NewRow

                        ' New rows start selected; ApplyFilter later unticks any row it hides.
                        ROW("Chk") = True
                        ROW("StaffID") = EEStaff.Code
                        ROW("Mongo_Id") = EEStaff.Mongo_Id
                        ROW("FullName") = site_file.FullStaffName(CStr(EEStaff.Code), False, Nothing)
                        ROW("Site") = FilePath
                        ROW("SiteName") = site_file.SiteName
                        ROW("PayGroups") = EEStaff.PayGroup
                        ROW("BaseHourlyRate") = EEStaff.BaseHourlyRate
                        ROW("SecondaryCount") = ""
                        ROW("SecondaryPayGroups") = ""
                        ROW("IsNonPayroll") = EEStaff.IsNonPayroll

                        ' Term. holds the date as text, or DBNull for staff with no termination
                        ' date.
                        If EEStaff.TerminationDate.Set Then
                            ROW("Term.") = EEStaff.TerminationDate.Value.ToString
                        Else
                            ROW("Term.") = DBNull.Value
                        End If

                        DT.Rows.Add(ROW)

                    End If

                Next

            End If

            ' This unlock runs once per site, even when the folder is missing and no rows were
            ' added.
            RosterHelpers.UnlockForm(Nothing, CurrentUsername, True, False)

        Next

        ' Sorting by Site then FullName keeps each site's staff together in name order: all staff
        ' of path A come before those of path B, and within A "Ann" comes before "Bob".
        Dim DV As New DataView(DT)
        DV.Sort = "Site, FullName"
        DT = DV.ToTable

        grd.DataSource = DT
        grd.EndUpdate()

        ShowAsTree()

        grd = Nothing

        ' This raises CheckedChanged only if the box was unticked. In that case ApplyCheckToRows
        ' ticks every visible staff row.
        chkToggle.Checked = True

        RosterHelpers.UnlockForm(Nothing, CurrentUsername, True, False)

        ' Puts back the settings and the access object saved before the site loop.
        _comodFiles.GarviDex = SavedSettings

        _comodFiles.Access = Access

        ' The current filter text is applied to the fresh rows before the grid is enabled again.
        ApplyFilter()

        grdStaff.Enabled = True
        UpdateNeeded = False

    End Sub


    ''' <summary>
    ''' Copies the select-all state into column 0 of each visible staff row. Group nodes and hidden
    ''' rows keep their value, so hidden staff stay unticked after ApplyFilter.
    ''' </summary>
    Private Sub ApplyCheckToRows(sender As Object, e As System.EventArgs) Handles chkToggle.CheckedChanged

        '//=================================================================================================================
        '//Business Purpose: Code to check or uncheck all visible check marks in column 0 of the grid (in response to the Select State)
        '//=================================================================================================================
        Dim grd As fg.C1FlexGrid = grdStaff
        Dim maxRow = grd.Rows.Count - 1 : Dim currRow As Integer

        For currRow = 1 To maxRow
            If grd.Rows(currRow).IsNode Then

            Else
                If grd.Rows(currRow).Visible Then
                    grd(currRow, 0) = chkToggle.Checked
                End If
            End If

        Next
        grd = Nothing

        ' Listeners are told that the selection changed, with the check box as sender.
        RaiseEvent GridSelectionChanged(chkToggle, Nothing)

    End Sub


    Public Sub ApplyFilter()

        ' Both filters and the cell text below are lower-cased, so matching ignores case: "smi"
        ' matches "John Smith".
        Dim val1 As String = txtfilter.Text.ToLower
        Dim val2 As String = txtPayGroupFilter.Text.ToLower
        Dim staffName As String
        Dim group As String
        Dim ShowRow As Boolean
        Dim HasVisibleChild As Boolean
        Dim currRow As Integer
        Dim nodeRow As Integer

        grdStaff.BeginUpdate()

        For currRow = grdStaff.Rows.Fixed To grdStaff.Rows.Count - 1

            If Not grdStaff.Rows(currRow).IsNode Then

                staffName = grdStaff(currRow, "FullName").ToString.ToLower()
                group = grdStaff(currRow, "PayGroups").ToString.ToLower()

                ShowRow = True

                ' An empty box matches every row; otherwise its text must occur anywhere in the
                ' cell. A row shows only if it passes both tests.
                ShowRow = (val1 = "") OrElse staffName.Contains(val1)

                ShowRow = ShowRow AndAlso ((val2 = "") OrElse group.Contains(val2))

                grdStaff.Rows(currRow).Visible = ShowRow

                If grdStaff.Rows(currRow).Visible Then
                    ' Visible rows follow the select-all box and hidden rows are unticked, so
                    ' staff who are filtered out are never left selected.
                    grdStaff(currRow, "Chk") = chkToggle.Checked
                Else
                    grdStaff(currRow, "Chk") = False
                End If

            ElseIf grdStaff.Rows(currRow).IsNode Then
                ' Nodes are shown here and then decided in the second pass.
                grdStaff.Rows(currRow).Visible = True
            End If

        Next

        Dim GridRowsToShow As New List(Of fg.Row)

        For nodeRow = grdStaff.Rows.Fixed To grdStaff.Rows.Count - 1

            HasVisibleChild = False

            If grdStaff.Rows(nodeRow).IsNode And grdStaff.Rows(nodeRow).Visible Then

                ' Scans the rows after a node up to the next node. The node stays visible only if
                ' one of those rows is a visible staff row, so a node followed directly by another
                ' node is hidden.
                For childRow As Integer = nodeRow + 1 To grdStaff.Rows.Count - 1

                    If Not grdStaff.Rows(childRow).IsNode Then
                        If grdStaff.Rows(childRow).Visible Then
                            HasVisibleChild = True
                            Exit For
                        End If
                    End If

                    If grdStaff.Rows(childRow).IsNode Then
                        Exit For
                    End If

                Next

                grdStaff.Rows(nodeRow).Visible = HasVisibleChild

            End If

            ' Every node that is still hidden is remembered, including nodes this pass just hid.
            If Not grdStaff.Rows(nodeRow).Visible Then
                GridRowsToShow.Add(grdStaff.Rows(nodeRow))
            End If

        Next

        ' The grid's own column filters run only when a filter definition is set.
        If grdStaff.FilterDefinition <> "" Then
            grdStaff.ApplyFilters()
        End If

        ' Nodes hidden above are hidden again after ApplyFilters, so they stay hidden after that
        ' call.
        For Each HiddenRow As fg.Row In GridRowsToShow
            HiddenRow.Visible = False
        Next

        grdStaff.EndUpdate()

    End Sub


    ''' <summary>
    ''' Reruns the whole filter pass, so both text boxes are applied together whichever one changed.
    ''' </summary>
    Private Sub OnFilterChanged(sender As Object, e As System.EventArgs)
        ApplyFilter()
    End Sub

End Class

End Namespace

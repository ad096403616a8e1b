' Lets the user pick sites from a grid whose selection column and name column are found by
' message-text names. The selection properties walk the grid rows, load each checked site's
' settings once through RosterHelpers.GetSiteFiles, cache them in the row's user data at column 0,
' and return them keyed by site name. ShowProgress drives the wait panel during those walks.
' DoLoad fills the grid only if the selection column is absent, then sets tab visibility and wires
' the filter controls to ApplyFilter. LoadStatesAndBatchesLists fills the state and batch list
' views, with every item checked.
Imports C1.Win.C1FlexGrid
Imports CompilerShims

Namespace WelroDex
Partial Public Class frmRGSiteListSelection
    Inherits System.Windows.Forms.Form

    Private stlFixedColumnStyle As CellStyle
    Private stlProcessedRow As CellStyle

    Public Sub ShowProgress(ByVal Done As Integer, ByVal todo As Integer)
        If Done < todo Then
            pnlwait.Visible = True
            pbWait.Maximum = todo
            pbWait.Value = Done
        Else
            pnlwait.Visible = False
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The number of sites selected, as SelectedSitesListCount(JustCheck): form(False).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal JustCheck As Boolean) As Integer
        Get
            Return SelectedSitesListCount(JustCheck)
        End Get
    End Property

    ''' <summary>
    ''' When the selection column exists and the grid holds exactly one data row (Rows.Count = 2),
    ''' this getter checks row 1 itself, so a lone site counts as selected. It then counts with
    ''' JustCheck True, so the count loads no site files whatever argument is passed.
    ''' </summary>
    Public ReadOnly Property SelectedSitesListCount(Optional ByVal JustCheck As Boolean = False) As Integer
        Get
            If grdSiteList.Cols.IndexOf(StringTable.StringTable.GetMessageText(320574)) >= 0 Then
                If grdSiteList.Rows.Count - 1 = 1 Then
                    If Not grdSiteList(1, StringTable.StringTable.GetMessageText(320574)) Then
                        grdSiteList(1, StringTable.StringTable.GetMessageText(320574)) = True
                    End If
                End If
            End If
            Return SelectedSitesList(True).Count
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on each call. Only rows whose selection cell converts to True are
    ''' included, and the key is the text in the name column.
    ''' </summary>
    Public ReadOnly Property SelectedSitesList(Optional ByVal JustCheck As Boolean = False) As SortedList(Of String, clGarviDexSettings.clSite)
        Get
            SelectedSitesList = New SortedList(Of String, clGarviDexSettings.clSite)
            ' Only ShowProgress hides the panel again, when it reaches the last row.
            pnlwait.Visible = True
            Using New DelayCursor(grdSiteList)
                If grdSiteList.Cols.IndexOf(StringTable.StringTable.GetMessageText(320574)) < 0 Then
                    LoadSites(False)

                End If
                ' The loop starts at Rows.Fixed, so header rows are skipped.
                For intRow As Integer = grdSiteList.Rows.Fixed To grdSiteList.Rows.Count - 1
                    ShowProgress(intRow, grdSiteList.Rows.Count - 1)
                    If CBool(grdSiteList.Item(intRow, StringTable.StringTable.GetMessageText(320574))) Then
                        Dim strSiteName As String = CStr(grdSiteList.Item(intRow, StringTable.StringTable.GetMessageText(43298)))
                        ' Settings are loaded at most once per row and cached in the row's user
                        ' data at column 0. Later calls reuse them, so a check-only call never
                        ' triggers file loading.
                        If grdSiteList.GetUserData(intRow, 0) Is Nothing And Not JustCheck Then
                            grdSiteList.SetUserData(intRow, 0, RosterHelpers.GetSiteFiles(Me.ParentForm, strSiteName, _comodFiles.GarviDex, _comodFiles.Access).Site_GarviDexV1())
                        End If
                        If Not JustCheck Then
                            'make sure that if a site was just added to Payroll Bureau then made a clone, it gets the new name, and we do not use the old central data files
                            If CType(grdSiteList.GetUserData(intRow, 0), clGarviDexSettings).Sites(0).SiteName = StringTable.StringTable.GetMessageText(25274) Then
                                CType(grdSiteList.GetUserData(intRow, 0), clGarviDexSettings).Sites(0).SiteName = strSiteName
                            End If
                            ' If two checked rows have the same name, the first row wins.
                            If Not SelectedSitesList.ContainsKey(key:=strSiteName) Then
                                Call SelectedSitesList.Add(strSiteName, CType(CType(grdSiteList.GetUserData(intRow, 0), clGarviDexSettings).Sites(0), clGarviDexSettings.clSite))
                            End If
                        Else
                            If Not SelectedSitesList.ContainsKey(key:=strSiteName) Then
                                ' In check mode a row whose settings were never loaded gets a
                                ' Nothing value, so values from a JustCheck list may be Nothing.
                                If grdSiteList.GetUserData(intRow, 0) Is Nothing Then
                                    SelectedSitesList.Add(strSiteName, Nothing)
                                Else
                                    SelectedSitesList.Add(strSiteName, CType(grdSiteList.GetUserData(intRow, 0), clGarviDexSettings).Sites(0))
                                End If

                            End If
                        End If

                    End If
                Next
            End Using

        End Get
    End Property
    ''' <summary>
    ''' Works like SelectedSitesList without JustCheck, but returns the whole settings object for
    ''' each checked site and does not rename placeholder sites. It always loads any settings that
    ''' are missing.
    ''' </summary>
    Public ReadOnly Property SelectedSitesGarviDexList() As SortedList(Of String, clGarviDexSettings)
        Get
            SelectedSitesGarviDexList = New SortedList(Of String, clGarviDexSettings)
            If grdSiteList.Cols.IndexOf(StringTable.StringTable.GetMessageText(320574)) < 0 Then
                LoadSites(False)
            End If
            Using New DelayCursor(grdSiteList)
                ' BeginUpdate and EndUpdate stop the grid from repainting while the rows are
                ' walked and user data is set. They must stay paired.
                grdSiteList.BeginUpdate()
                For intRow As Integer = grdSiteList.Rows.Fixed To grdSiteList.Rows.Count - 1
                    ShowProgress(intRow, grdSiteList.Rows.Count - 1)
                    If CBool(grdSiteList.Item(intRow, StringTable.StringTable.GetMessageText(320574))) Then
                        Dim strSiteName As String = grdSiteList.Item(intRow, StringTable.StringTable.GetMessageText(43298))
                        If grdSiteList.GetUserData(intRow, 0) Is Nothing Then
                            grdSiteList.SetUserData(intRow, 0, RosterHelpers.GetSiteFiles(Me.ParentForm, strSiteName, _comodFiles.GarviDex, _comodFiles.Access).Site_GarviDexV1())
                        End If
                        SelectedSitesGarviDexList.ContainsKey(strSiteName)
                        If Not SelectedSitesGarviDexList.ContainsKey(strSiteName) Then
                            SelectedSitesGarviDexList.Add(strSiteName, grdSiteList.GetUserData(intRow, 0))
                        End If
                    End If
                Next
                grdSiteList.EndUpdate()
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Only enables LoadTimer, so the work happens when the timer next ticks rather than inside the
    ''' sender's event.
    ''' </summary>
    Private Sub HandleRefreshRequest(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' The toggle's handler is detached while it is reset, so clearing the box does not run
    ''' ToggleAllVisibleRows on the rows. The grid is reloaded only when the selection column is
    ''' missing, so a repeat call keeps the existing checks.
    ''' </summary>
    Public Sub DoLoad()
        RemoveHandler chkToggle.CheckedChanged, AddressOf ToggleAllVisibleRows
        chkToggle.Checked = False
        AddHandler chkToggle.CheckedChanged, AddressOf ToggleAllVisibleRows
        If Not grdSiteList.Cols.Contains(StringTable.StringTable.GetMessageText(320574)) Then
            Call LoadSites(False)
        End If
        Call SetVisibleItems()
        AddHAndlers()
    End Sub

#Region "Display Items"

    ''' <summary>
    ''' Sets the date picker to the most recent day, today included, whose Monday-based index is
    ''' (StartingWeekDayIndex + 6) Mod 7. Weekday(..., Monday) - 1 gives 0 for Monday through 6 for
    ''' Sunday. For example, with StartingWeekDayIndex 0 the target is 6 (Sunday), so on a Wednesday
    ''' the loop steps back three days.
    ''' </summary>
    Public Sub SetDisplayItems()

        Dim thisDate As Date

        ToggleSitePanel(chkAdvFilter, Nothing)
        thisDate = Now
        While (Weekday(thisDate, FirstDayOfWeek.Monday) - 1) <> ((_comodFiles.GarviDex.StartingWeekDayIndex + 6) Mod 7)
            thisDate = thisDate.AddDays(-1)
        End While
        dtTsEndDate.Value = thisDate
        _chkSelectProcessed.BackColor = ButtonBackColor
        _chkSelectSubmitted.BackColor = SubmittedColor
        _chkSelectUnSubmitted.BackColor = ProcessedColor


    End Sub

    ''' <summary>
    ''' The advanced filter and the pay-group batch tab are offered only when the central date is
    ''' not hidden and both bureau flags are set. Otherwise the advanced filter is unchecked and
    ''' hidden, and the date tab stays visible in both cases.
    ''' </summary>
    Public Sub SetVisibleItems()

        If Not HideCentralDate AndAlso _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            _tpTsDate.TabVisible = True
            _tppgb.TabVisible = _comodFiles.GarviDex.UsePayGroupBatches
            chkAdvFilter.Checked = True
        Else
            _tpTsDate.TabVisible = True
            _tppgb.TabVisible = False
            chkAdvFilter.Checked = False
            'here set visible false the selection fields that should not be visible
            chkAdvFilter.Visible = False
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Each handler is removed before it is added, so repeated calls leave one subscription per
    ''' event and ApplyFilter runs once per change.
    ''' </summary>
    Public Sub AddHAndlers()
        RemoveHandler _lvwbatches.ItemChecked, AddressOf ApplyFilter
        RemoveHandler _lvwstates.ItemChecked, AddressOf ApplyFilter
        RemoveHandler _lvReportGroups.ItemChecked, AddressOf ApplyFilter
        RemoveHandler ucGBBatches.CheckedChanged, AddressOf ApplyFilter
        RemoveHandler ucStates.CheckedChanged, AddressOf ApplyFilter
        RemoveHandler ucSportalGroups.CheckedChanged, AddressOf ApplyFilter
        RemoveHandler ucByTs.CheckedChanged, AddressOf ApplyFilter
        RemoveHandler dtTsEndDate.ValueChanged, AddressOf ApplyFilter
        RemoveHandler _chkSelectProcessed.CheckedChanged, AddressOf ApplyFilter
        RemoveHandler _chkSelectSubmitted.CheckedChanged, AddressOf ApplyFilter
        RemoveHandler _chkSelectUnSubmitted.CheckedChanged, AddressOf ApplyFilter

        AddHandler _lvwbatches.ItemChecked, AddressOf ApplyFilter
        AddHandler _lvwstates.ItemChecked, AddressOf ApplyFilter
        AddHandler _lvReportGroups.ItemChecked, AddressOf ApplyFilter
        AddHandler ucSportalGroups.CheckedChanged, AddressOf ApplyFilter
        AddHandler ucGBBatches.CheckedChanged, AddressOf ApplyFilter
        AddHandler ucStates.CheckedChanged, AddressOf ApplyFilter
        AddHandler ucByTs.CheckedChanged, AddressOf ApplyFilter
        AddHandler dtTsEndDate.ValueChanged, AddressOf ApplyFilter
        AddHandler _chkSelectProcessed.CheckedChanged, AddressOf ApplyFilter
        AddHandler _chkSelectSubmitted.CheckedChanged, AddressOf ApplyFilter
        AddHandler _chkSelectUnSubmitted.CheckedChanged, AddressOf ApplyFilter

    End Sub
#Region "load cache sites list"
    ''' <summary>
    ''' Returns False on every call.
    ''' </summary>
    Public Function LoadCachedSites() As Boolean
        Return False
    End Function

#End Region

#Region "Save locations list to cache"
    Public Sub SaveSites()

    End Sub

#End Region

#Region "Grid setup"

    ''' <summary>
    ''' Clears the grid down to a single row with no fixed columns. Each named style is created only
    ''' while its field is Nothing, so repeated calls reuse the styles instead of adding new ones.
    ''' Each style starts as a copy of Normal with only BackColor changed.
    ''' </summary>
    Public Sub SetupGrid()

        MakeSiteListTable()
        grdSiteList.Cols.Fixed = 0
        grdSiteList.Rows.Count = 1
        grdSiteList.Cols(0).DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777221))
        If stlFixedColumnStyle Is Nothing Then
            stlFixedColumnStyle = grdSiteList.Styles.Add(StringTable.StringTable.GetMessageText(535654), grdSiteList.Styles.Normal)
            With stlFixedColumnStyle
                .BackColor = ButtonBackColor
            End With
        End If

        If SubmittedCellStyle Is Nothing Then
            SubmittedCellStyle = grdSiteList.Styles.Add(StringTable.StringTable.GetMessageText(535680), grdSiteList.Styles.Normal)
            SubmittedCellStyle.BackColor = SubmittedColor
        End If

        If stlProcessedRow Is Nothing Then
            stlProcessedRow = grdSiteList.Styles.Add(StringTable.StringTable.GetMessageText(535706), grdSiteList.Styles.Normal)
            With stlProcessedRow
                .BackColor = ProcessedColor
            End With
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Empty restriction lists are treated as Nothing. With neither list given, both views are
    ''' filled with every file-list state and every BatchSites key. With only one list given, only
    ''' that view is rebuilt and the other keeps its current items. With both given, both views are
    ''' rebuilt.
    ''' </summary>
    Public Sub LoadStatesAndBatchesLists(Optional RestrictStatesTo As List(Of String) = Nothing, Optional RestrictBatchesTo As List(Of String) = Nothing)
        Dim badstates As New List(Of String)
        Dim LoadStates As Boolean = True
        Dim LoadBatches As Boolean = True
        If RestrictBatchesTo IsNot Nothing AndAlso RestrictBatchesTo.Count = 0 Then RestrictBatchesTo = Nothing
        If RestrictStatesTo IsNot Nothing AndAlso RestrictStatesTo.Count = 0 Then RestrictStatesTo = Nothing
        If RestrictStatesTo Is Nothing AndAlso RestrictBatchesTo Is Nothing Then
            RestrictStatesTo = RosterHelpers.BuildFileList()
            RestrictBatchesTo = New List(Of String)
            For i = 0 To BatchSites.Count - 1
                Dim CurrentBatch As String = BatchSites.Keys(i)
                If Not RestrictBatchesTo.Contains(CurrentBatch) Then RestrictBatchesTo.Add(CurrentBatch)
            Next
        ElseIf RestrictStatesTo IsNot Nothing Then
            LoadBatches = RestrictBatchesTo IsNot Nothing
            LoadStates = True
        ElseIf RestrictBatchesTo IsNot Nothing Then
            LoadBatches = True
            LoadStates = RestrictStatesTo IsNot Nothing
        End If
        If LoadStates Then
            With _lvwstates
                .Items.Clear()
                For i = 0 To RestrictStatesTo.Count - 1
                    Dim x As String = RestrictStatesTo(i)
                    ' The item shows the resolved kind, while Tag keeps the raw list entry it came
                    ' from.
                    Dim ThisState As String = RosterHelpers.ResolveFileKind(x)
                    Dim lvwi As New ListViewItem(ThisState)
                    lvwi.Tag = x
                    lvwi.Checked = True
                    .Items.Add(lvwi)
                Next
            End With
        End If
        If LoadBatches Then
            With _lvwbatches
                .Items.Clear()
                ' Batches appear in BatchSites key order. A name in RestrictBatchesTo that is not
                ' a BatchSites key is not shown.
                For i = 0 To BatchSites.Count - 1
                    Dim x As String = BatchSites.Keys(i)
                    If RestrictBatchesTo.Contains(x) Then
                        Dim lvwi As New ListViewItem(x)
                        lvwi.Checked = True
                        .Items.Add(lvwi)
                    End If
                Next
            End With
        End If
    End Sub

End Class
End Namespace

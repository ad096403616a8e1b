' Fills the site selection grid from the entries in CompilerShims.RosterHelpers.PageIndexes, then
' loads the report-group list and the state and batch lists that depend on it. LoadSites runs
' SetupGrid first, adds one row per entry to _siteTable through AddRow, sorts that table and binds
' it to grdSiteList through Utils. It then marks child sites and sets column visibility.
' LoadReportGroups shows the portal groups tab only when _groupSites has entries.
' ToggleAllVisibleRows copies the toggle checkbox into column 0 of every visible row.
Imports WelroDex.Cloud.Session
Imports C1.Win.C1FlexGrid
Imports WelroDex.Cloud

Namespace WelroDex
Partial Public Class frmRGSiteListSelection
    Inherits Form

    Sub LoadSites(Optional ByVal Force As Boolean = False)
        Try
            SetupGrid()
        Catch ex As Exception
            Throw ex
        End Try

        ' The parent form's handle, converted to text and then to a Long, is the dictionary key.
        ' ApplyFormStyle is called when the dictionary is empty or has no entry for that key.
        If CompilerShims.RosterHelpers.SortedSiteFiles.Count = 0 OrElse Not CompilerShims.RosterHelpers.SortedSiteFiles.ContainsKey(CLng(Me.ParentForm.Handle.ToString())) Then
            ApplyFormStyle(Me.ParentForm)
        End If

        ' ApplyFormStyle is also called when the entry for this handle exists but holds nothing.
        If CompilerShims.RosterHelpers.SortedSiteFiles(CLng(Me.ParentForm.Handle.ToString())).Count = 0 Then
            ApplyFormStyle(Me.ParentForm)
        End If

        ' Snapshot of the settings before loading. It is written back once loading ends, so
        ' changes made to _comodFiles.GarviDex during the load do not persist.
        Dim newGarviDex As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)

        Dim UserName As String = modSession.Username

        Dim fp As New Utils

        Dim UseClients As List(Of String) = New List(Of String)
        Dim UseSites As List(Of String) = New List(Of String)

        Try

            With grdSiteList
                If Not .Styles.Contains(StringResources2.StringTable.GetMessageText(535736)) Then
                    .Styles.Add(StringResources2.StringTable.GetMessageText(535736)).BackColor = Color.Yellow
                End If

                For I As Integer = 0 To CompilerShims.RosterHelpers.PageIndexes.Count - 1
                    ShowProgress(I, grdSiteList.Rows.Count - 1)

                    ' The dictionary key identifies the site row and is compared with Department
                    ' and with the current username below.
                    Dim key As String = CompilerShims.RosterHelpers.PageIndexes.Keys(I)

                    Dim sitename As String = CompilerShims.RosterHelpers.PageIndexes(key).SiteName
                    Dim PrimaryClient As String = CompilerShims.RosterHelpers.PageIndexes(key).Region
                    Dim sitecode As String = CompilerShims.RosterHelpers.PageIndexes(key).PayGroupBatch
                    Dim tdept As String = ""

                    'Add dept name (except for the default)
                    If CompilerShims.RosterHelpers.PageIndexes(key).Department <> key Then
                        tdept = CompilerShims.RosterHelpers.PageIndexes(key).Department
                    End If

                    ' UseClients and UseSites keep each region and pay-group code once, in
                    ' first-seen order, for LoadStatesAndBatchesLists.
                    If Not UseClients.Contains(PrimaryClient) Then
                        UseClients.Add(PrimaryClient)
                    End If

                    If Not UseSites.Contains(sitecode) Then
                        UseSites.Add(sitecode)
                    End If

                    ' The second argument is True only when there is exactly one entry. The last
                    ' argument is 1 for the current user's own key and 99 for every other key.
                    AddRow(key, CompilerShims.RosterHelpers.PageIndexes.Count = 1, sitename, PrimaryClient, sitecode, Nothing, tdept, If(key = modSession.Username, 1, 99))
                Next

                If _siteTable.Rows.Count > 0 Then
                    ' An empty filter selects every row in the order given by the sort expression.
                    ' The Count guard matters because CopyToDataTable throws on an empty array.
                    Dim SortedRows As DataRow() = _siteTable.Select("", StringResources2.StringTable.GetMessageText(535754))
                    _siteTable = SortedRows.CopyToDataTable()
                End If

                Try
                    fp.LoadC1FromDataSource(Me, grdSiteList, _siteTable, True, True)
                Catch ex As Exception
                    Throw ex
                End Try

                .AllowSorting = AllowSortingEnum.MultiColumn

                ' Row 0 is the header. A row counts as a child when its key cell differs from a
                ' non-empty parent cell.
                For RowLP As Integer = 1 To .Rows.Count - 1
                    If grdSiteList(RowLP, StringResources2.StringTable.GetMessageText(43298)) <> grdSiteList(RowLP, StringResources2.StringTable.GetMessageText(535792)) Then
                        If grdSiteList(RowLP, StringResources2.StringTable.GetMessageText(535792)) <> "" Then
                            Dim ParentKey As String = CStr(grdSiteList(RowLP, StringResources2.StringTable.GetMessageText(535792)))
                            ' Searches the key column from row 1 for a full, case-insensitive
                            ' match without wrapping, and returns -1 when nothing matches.
                            Dim fd As Integer = .FindRow(ParentKey, 1, .Cols(StringResources2.StringTable.GetMessageText(43298)).Index, False, True, False)

                            Dim ParentName As String = ""

                            ' If the parent is not found, the name is left unchanged, but the row
                            ' still gets the yellow style below.
                            If fd >= 0 Then
                                ParentName = CStr(.Item(fd, StringResources2.StringTable.GetMessageText(320590)))
                                .Item(RowLP, StringResources2.StringTable.GetMessageText(320590)) = .Item(RowLP, StringResources2.StringTable.GetMessageText(320590)) & (StringResources2.StringTable.GetMessageText(44902) & ParentName & StringResources2.StringTable.GetMessageText(16844))
                            End If

                            grdSiteList.SetCellStyle(RowLP, .Cols(StringResources2.StringTable.GetMessageText(320574)).Index, .Styles(StringResources2.StringTable.GetMessageText(535736)))
                            .AutoSizeCol(.Cols(StringResources2.StringTable.GetMessageText(320590)).Index)
                        End If
                    End If
                Next

                If _siteTable.Rows.Count > 0 Then
                    ' Every column to the right of this one is shown only while a debugger is
                    ' attached and the user is a system engineer.
                    For ColLP As Integer = .Cols(StringResources2.StringTable.GetMessageText(371502)).Index + 1 To .Cols.Count - 1
                        .Cols(ColLP).Visible = Debugger.IsAttached AndAlso _comodFiles.Access.IsSystemEngineer
                    Next

                    If _comodFiles.GarviDex.UsePayGroupBatches Then
                        ' When the flag is off, this column keeps whatever visibility the steps
                        ' above gave it.
                        .Cols(StringResources2.StringTable.GetMessageText(533750)).Visible = _comodFiles.GarviDex.UsePayGroupBatches
                    End If
                End If

                .AutoSizeCols()

                ' The filter panel appears only when there are at least two data rows besides the
                ' header.
                pnlFilter.Visible = grdSiteList.Rows.Count > 2

                RaiseEvent GridLoaded(Me, Nothing)
            End With
        Catch ex As Exception
            Throw ex
        End Try

        LoadReportGroups(True)

        LoadStatesAndBatchesLists(UseClients, UseSites)

        ' Showsubsites receives the checkbox state from before it is reset below.
        Showsubsites(chkReportAsSubsites.Checked)

        grdSiteList.AutoSizeRow(0)

        ' The checkbox is reshown only for a location that is not a payroll bureau, with separate
        ' sub-site printing enabled and more than one site.
        chkReportAsSubsites.Visible = False
        chkReportAsSubsites.Checked = False

        If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            If _comodFiles.GarviDex.PrintSubSitesSeperatelty AndAlso _comodFiles.GarviDex.Sites.Count > 1 Then
                chkReportAsSubsites.Visible = True
            End If
        End If

        ' Any changes made to the settings during loading are discarded by restoring the earlier
        ' snapshot.
        _comodFiles.GarviDex = _comodMain.Clone(newGarviDex)

        Me.Cursor = Cursors.Default
    End Sub

    Public Sub LoadReportGroups(Optional ByVal Reload As Boolean = True)

        If Reload Then
            ReadReportGroups()
        End If

        ' When there are no groups, the existing list items stay in place and only the tab is
        ' hidden.
        If _groupSites.Count > 0 Then

            Dim lvReportGroups As ListView = Me._lvReportGroups

            lvReportGroups.Items.Clear()

            For I As Integer = 0 To _groupSites.Count - 1
                Dim lvItem As String = _groupSites.Keys(I)

                ' Each group key becomes one unchecked item.
                Dim lvI As New ListViewItem(lvItem)
                lvI.Checked = False
                lvReportGroups.Items.Add(lvI)
            Next

            'Show
            _tpPortalGroups.TabVisible = True
        Else
            _tpPortalGroups.TabVisible = False
        End If

    End Sub

    ''' <summary>
    ''' Rows hidden by filtering keep their current check state. Listeners receive chkToggle as the
    ''' sender once the stats are refreshed.
    ''' </summary>
    Private Sub ToggleAllVisibleRows(sender As System.Object, e As System.EventArgs)
        With grdSiteList
            For rowLP As Integer = 1 To .Rows.Count - 1
                If .Rows(rowLP).Visible Then
                    .Item(rowLP, 0) = chkToggle.Checked
                End If
            Next
        End With

        ShowStats()

        RaiseEvent GridSelectionChanged(chkToggle, Nothing)
    End Sub

End Class

End Namespace

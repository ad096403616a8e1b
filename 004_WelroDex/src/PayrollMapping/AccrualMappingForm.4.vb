' Code-behind event handlers for the accrual mapping form. They load and remove per-batch accrual
' mappings in the _fileMappings list and list the sites behind a batch in a pop-up grid. Each
' handler keys its mapping lookup on the pair of the batch combo text and the payroll format combo
' text. Changes end in PopulateAccrualGrid, and a removal also calls SaveAccrualMappings first, so
' the form's grid reflects the list afterwards.
Imports C1.Win.C1FlexGrid
Imports WelroDex

Namespace PayrollMapping
    Partial Friend Class AccrualMappingForm
        Inherits System.Windows.Forms.Form

        Private Sub OpenImportLayout(sender As Object, e As EventArgs)
            Dim accrualNames As New List(Of String)
            ' -1 means no batch panel; the selection is captured here so it can be restored after
            ' the grid is reloaded below.
            Dim batchIndex As Integer = -1
            If pnlBatches.Visible Then
                batchIndex = cmbBatches.SelectedIndex
            End If

            ' Starts at 1 to skip the header row; column 0 holds the accrual name passed to the
            ' import layout dialog.
            For rowIndex As Integer = 1 To fgrdAccmap.Rows.Count - 1
                accrualNames.Add(CStr(fgrdAccmap(rowIndex, 0)))
            Next

            ' The Using block disposes the dialog before the mappings are read. Any result other
            ' than OK leaves the grid untouched.
            Using dlgImportLayout As New frmAccrualImportLayout(IsDirty, CType(CInt(cmbPayrollFormat.SelectedValue), modEnums.enmPayrollFormat), _globalSettings, cmbBatches.Text, accrualNames)
                If dlgImportLayout.ShowDialog() <> DialogResult.OK Then
                    Return
                End If
            End Using

            For mappingIndex As Integer = 0 To _fileMappings.Count - 1
                Dim mapping As clsGenericAccrImport.clsFileMapping = _fileMappings(mappingIndex)
                ' A mapping applies only when both its batch and its profile name match the
                ' current combo text.
                If mapping.PayGroupBatch = cmbBatches.Text Then
                    If mapping.ProfileName = cmbPayrollFormat.Text Then
                        ' Truncates the grid to its header row before refilling. If several
                        ' mappings matched, each one clears the grid again, so the last match is
                        ' what stays.
                        fgrdAccmap.Rows.Count = 1
                        For Each pair As clsGenericAccrImport.ColCodePair In mapping.AccrualInfo
                            ' Each row string joins the accrual name and the column name with
                            ' message text 12144, giving the two cells of the row.
                            fgrdAccmap.AddItem(pair.AccrualName & StringTable.StringTable.GetMessageText(12144) & pair.ColName)
                        Next
                        RebuildAccrualMappings()
                    End If
                End If
            Next

            If pnlBatches.Visible Then
                cmbBatches.SelectedIndex = batchIndex
            End If
            PopulateAccrualGrid()
        End Sub

        Private Sub EnsureLoaded(sender As Object, e As EventArgs)
            ' Reloading only when there are no pending changes keeps unsaved grid edits from being
            ' overwritten.
            If Not HasChanges Then
                PopulateAccrualGrid()
            End If
        End Sub

        ''' <summary>
        ''' Shows a modal green form holding a transparent picture box, then disposes it once the
        ''' user closes it.
        ''' </summary>
        Private Sub ShowLogoSplash(sender As Object, e As EventArgs)
            Dim frmSplash As New Form
            Dim picLogo As New PictureBox
            frmSplash.BackColor = Color.Green
            picLogo.BackColor = Color.Transparent
            frmSplash.Controls.Add(picLogo)
            frmSplash.ShowDialog()
            frmSplash.Dispose()
        End Sub

        Private Sub RemoveAccrualMapping(sender As Object, e As EventArgs)
            Dim message As String = StringTable.StringTable.GetMessageText(316634)
            ' The confirmation names the batch when batches are in use, otherwise it uses
            ' alternate wording.
            If pnlBatches.Visible Then
                message = message & cmbBatches.Text
            Else
                message += StringTable.StringTable.GetMessageText(316672)
            End If
            message += StringTable.StringTable.GetMessageText(316716)

            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, message, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, StringTable.StringTable.GetMessageText(316778)) <> DialogResult.Yes Then
                Return
            End If

            ' Walks backwards and exits after the first hit, so only the last matching mapping is
            ' removed, even if several share the same batch and profile.
            For mappingIndex As Integer = _fileMappings.Count - 1 To 0 Step -1
                If _fileMappings(mappingIndex).PayGroupBatch = cmbBatches.Text Then
                    If _fileMappings(mappingIndex).ProfileName = cmbPayrollFormat.Text Then
                        _fileMappings.RemoveAt(mappingIndex)
                        Exit For
                    End If
                End If
            Next

            ' Saving happens before repopulating so the grid is rebuilt from the persisted list.
            SaveAccrualMappings()
            PopulateAccrualGrid()
        End Sub

        Private Sub ShowSiteSelector(sender As Object, e As EventArgs) Handles btnviewSitesCopyTo.Click
            Dim batchName As String = cmbBatches.Text
            ' When raised by the copy-to button, the sites of the copy-to batch are listed; any
            ' other sender uses the current batch.
            If sender Is btnviewSitesCopyTo Then
                batchName = cmbCopyTo.Text
            End If

            Dim siteNames As List(Of String) = GetSiteNamesForBatch(batchName)
            Dim gridRows As New List(Of String)
            Me.Cursor = Cursors.WaitCursor

            For Each siteName As String In siteNames
                ' With no store mapping, there is one row per site with an empty second column.
                ' Otherwise there is one row per store-mapping entry for that site, carrying its
                ' MeridianLocation.
                If _globalSettings.StoreMapping.Count = 0 Then
                    Dim fullSiteName As String = ""
                    Dim syncState As String = ""
                    For siteIndex As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                        ' If several sites share a name, the last one's full name wins. The sync
                        ' text is set whenever SyncSites returns True for that name.
                        If siteName = _comodFiles.GarviDex.Sites(siteIndex).SiteName Then
                            fullSiteName = _comodFiles.GarviDex.Sites(siteIndex).FullSiteName
                            If SiteSync.SyncHelpers.SyncSites(Nothing, siteName, True) Then
                                syncState = StringTable.StringTable.GetMessageText(316808)
                            End If
                        End If
                    Next
                    Dim siteRow As String = siteName & StringTable.StringTable.GetMessageText(12144) & StringTable.StringTable.GetMessageText(12144) & fullSiteName & StringTable.StringTable.GetMessageText(12144) & syncState
                    ' Contains on the whole row string drops exact duplicate rows, for example
                    ' when a batch lists the same site twice.
                    If Not gridRows.Contains(siteRow) Then
                        gridRows.Add(siteRow)
                    End If
                Else
                    For mapIndex As Integer = 0 To _globalSettings.StoreMapping.Count - 1
                        If _globalSettings.StoreMapping(mapIndex).SiteName = siteName Then
                            Dim mappedFullName As String = ""
                            Dim mappedSyncState As String = ""
                            For siteIndex As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                                If siteName = _comodFiles.GarviDex.Sites(siteIndex).SiteName Then
                                    mappedFullName = _comodFiles.GarviDex.Sites(siteIndex).FullSiteName
                                    If SiteSync.SyncHelpers.SyncSites(Nothing, siteName, True) Then
                                        mappedSyncState = StringTable.StringTable.GetMessageText(316808)
                                    End If
                                End If
                            Next
                            Dim mappedRow As String = siteName & StringTable.StringTable.GetMessageText(12144) & _globalSettings.StoreMapping(mapIndex).MeridianLocation & StringTable.StringTable.GetMessageText(12144) & mappedFullName & StringTable.StringTable.GetMessageText(12144) & mappedSyncState
                            If Not gridRows.Contains(mappedRow) Then
                                gridRows.Add(mappedRow)
                            End If
                        End If
                    Next
                End If
            Next

            Me.Cursor = Cursors.Default

            Dim frmSites As New Form
            Dim grdSites As New C1FlexGrid
            Dim btnClose As New Button
            grdSites.Rows.Count = 1
            grdSites.Cols.Count = 4
            btnClose.Text = StringTable.StringTable.GetMessageText(35258)
            AddHandler btnClose.Click, Sub(btnSender, btnArgs) frmSites.Close()

            ' The pop-up is three quarters of this form's size, offset 10 pixels. CenterScreen is
            ' set later, though, and it moves the dialog to the screen centre when it is shown.
            frmSites.Height = CInt(Me.Height * 0.75)
            frmSites.Width = CInt(Me.Width * 0.75)
            frmSites.Top = Me.Top + 10
            frmSites.Left = Me.Left + 10
            frmSites.Controls.Add(grdSites)
            frmSites.Controls.Add(btnClose)

            grdSites.Height = CInt(frmSites.Height * 0.75)
            grdSites.Dock = DockStyle.Top
            btnClose.Top = grdSites.Height + 20
            btnClose.Left = frmSites.Width - btnClose.Width * 2

            ' Dropping the fixed rows and clearing them lets the header text be added with AddItem
            ' as an ordinary row. Setting Fixed back to 1 then turns that row into the header.
            grdSites.Rows.Fixed = 0
            grdSites.Rows.Count = 0
            grdSites.AddItem(StringTable.StringTable.GetMessageText(316878))
            grdSites.Rows.Fixed = 1
            ' Column 1 holds the MeridianLocation, so it is shown only when store mapping entries
            ' exist.
            grdSites.Cols(1).Visible = (_globalSettings.StoreMapping.Count > 0)

            For Each gridRow As String In gridRows
                grdSites.AddItem(gridRow)
            Next

            grdSites.AutoSizeCols()
            ' Skinning runs after the rows are added and the columns auto-sized, so the fit uses
            ' the final grid content.
            Helpers2.SkinModule.SkinFormAndFitScreen(frmSites, True)
            frmSites.StartPosition = FormStartPosition.CenterScreen
            frmSites.ShowDialog()
            frmSites.Dispose()
        End Sub
    End Class
End Namespace

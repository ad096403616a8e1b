' The form rebuilds accrual and pay-group mappings from the accrual grid, saves the custom accrual
' import layout through the API, and fills the list of batches a mapping can be copied to.
' RebuildAccrualMappings prunes _mappings and _accrualMappings, re-adds one accrual mapping per
' grid row, then calls SaveAccrualImportLayout and LoadMybSettings in that order.
' SaveAccrualImportLayout and PopulateCopyToBatches share _fileMappings. Form load fills the copy
' list and pay groups only when HasChanges is false.
Namespace PayrollMapping
    Partial Friend Class AccrualMappingForm
        Inherits Form

        ''' <summary>
        ''' Two modes. When batches or sites key the mappings, entries are matched on the batch key
        ''' plus a pay group or accrual name. Otherwise they are matched on the pay group or accrual
        ''' name alone.
        ''' </summary>
        Private Sub RebuildAccrualMappings()
            Dim batch As String
            Dim batchNames As List(Of String)
            Dim mappingIndex As Integer
            Dim rowCount As Integer
            Dim row As Integer
            Dim accrualName As String
            Dim accrualIndex As Integer
            Dim rate As String
            Dim name As String

            ' The batch is read once so every loop compares against the same key. In site mode
            ' _batchFilter is used instead.
            batch = cmbBatches.Text

            If (WelroDex._comodFiles.GarviDex.UsePayGroupBatches AndAlso WelroDex._comodFiles.GarviDex.MYOBByBatch) OrElse WelroDex._comodFiles.GarviDex.MYOBBySite Then
                If WelroDex._comodFiles.GarviDex.MYOBBySite Then
                    batchNames = WelroDex._comodFiles.GarviDex.GetMainSiteNames()
                Else
                    batchNames = WelroDex._comodFiles.GarviDex.GetPayGroupBatchNames()
                End If

                ' The loop runs backwards so RemoveAt does not shift entries not yet visited.
                ' Entries whose batch is no longer in batchNames are dropped. Of the rest, only
                ' those for the current batch key and the selected pay group are removed. Nothing
                ' is added back to _mappings here.
                For mappingIndex = _mappings.Count - 1 To 0 Step -1
                    If Not batchNames.Contains(_mappings(mappingIndex).Batch) Then
                        _mappings.RemoveAt(mappingIndex)
                    ElseIf WelroDex._comodFiles.GarviDex.MYOBBySite Then
                        If _mappings(mappingIndex).Batch = _batchFilter AndAlso _mappings(mappingIndex).PayGroup = lstPayGroups.Text Then
                            _mappings.RemoveAt(mappingIndex)
                        End If
                    Else
                        If _mappings(mappingIndex).Batch = batch AndAlso _mappings(mappingIndex).PayGroup = lstPayGroups.Text Then
                            _mappings.RemoveAt(mappingIndex)
                        End If
                    End If
                Next

                ' Row 0 is the header. With a header and three data rows, Rows.Count is 4 and rows
                ' 1 to 3 are read. The inner loop runs for every row, but stale-batch entries are
                ' already gone after the first pass.
                rowCount = fgrdAccmap.Rows.Count - 1
                For row = 1 To rowCount
                    accrualName = CStr(fgrdAccmap(row, 0))
                    For accrualIndex = _accrualMappings.Count - 1 To 0 Step -1
                        If Not batchNames.Contains(_accrualMappings(accrualIndex).Batch) Then
                            _accrualMappings.RemoveAt(accrualIndex)
                        ElseIf WelroDex._comodFiles.GarviDex.MYOBBySite Then
                            If _accrualMappings(accrualIndex).Batch = _batchFilter AndAlso _accrualMappings(accrualIndex).AccrualName = accrualName Then
                                _accrualMappings.RemoveAt(accrualIndex)
                            End If
                        Else
                            If _accrualMappings(accrualIndex).Batch = batch AndAlso _accrualMappings(accrualIndex).AccrualName = accrualName Then
                                _accrualMappings.RemoveAt(accrualIndex)
                            End If
                        End If
                    Next
                Next

                ' Rows are added back in a separate pass after all removals. If they were added
                ' inside the removal loop, a later grid row with the same name would delete the
                ' mapping just added. Column 0 gives the name and column 1 the rate.
                rowCount = fgrdAccmap.Rows.Count - 1
                For row = 1 To rowCount
                    rate = CStr(fgrdAccmap(row, 1))
                    name = CStr(fgrdAccmap(row, 0))
                    If WelroDex._comodFiles.GarviDex.MYOBBySite Then
                        _accrualMappings.Add(New WelroDex.clGlobalSettings.MyobSettings.clAccrualMapping(_batchFilter, name, rate))
                    Else
                        _accrualMappings.Add(New WelroDex.clGlobalSettings.MyobSettings.clAccrualMapping(batch, name, rate))
                    End If
                Next
            Else
                ' Without batch keys, every mapping for the selected pay group is removed,
                ' whatever batch it carries.
                For mappingIndex = _mappings.Count - 1 To 0 Step -1
                    If _mappings(mappingIndex).PayGroup = lstPayGroups.Text Then
                        _mappings.RemoveAt(mappingIndex)
                    End If
                Next

                rowCount = fgrdAccmap.Rows.Count - 1
                For row = 1 To rowCount
                    accrualName = CStr(fgrdAccmap(row, 0))
                    ' Matching is on the accrual name alone, so a name present in the grid clears
                    ' that accrual from every batch.
                    For accrualIndex = _accrualMappings.Count - 1 To 0 Step -1
                        If _accrualMappings(accrualIndex).AccrualName = accrualName Then
                            _accrualMappings.RemoveAt(accrualIndex)
                        End If
                    Next
                Next

                rowCount = fgrdAccmap.Rows.Count - 1
                For row = 1 To rowCount
                    rate = CStr(fgrdAccmap(row, 1))
                    name = CStr(fgrdAccmap(row, 0))
                    If WelroDex._comodFiles.GarviDex.MYOBBySite Then
                        _accrualMappings.Add(New WelroDex.clGlobalSettings.MyobSettings.clAccrualMapping(_batchFilter, name, rate))
                    Else
                        _accrualMappings.Add(New WelroDex.clGlobalSettings.MyobSettings.clAccrualMapping(batch, name, rate))
                    End If
                Next
            End If

            SaveAccrualImportLayout()
            LoadMybSettings()
        End Sub

        ''' <summary>
        ''' The save reads the current server objects, replaces their accrual layout with
        ''' _fileMappings, and writes them back. It also assigns _fileMappings to the global
        ''' setting.
        ''' </summary>
        Private Sub SaveAccrualImportLayout()
            Dim mapping As ObsaTo.Core.Mappings
            Dim mapping1 As ObsaTo.Core.Mappings
            Dim parallel As ObsaTo.Core.Parallel
            Dim parallel1 As ObsaTo.Core.Parallel

            ' _fileMappings is reassigned here from the Clone result on every call. Any change
            ' made to _fileMappings before calling is therefore replaced.
            _fileMappings = WelroDex._comodMain.Clone(Of List(Of WelroDex.clsGenericAccrImport.clsFileMapping))(WelroDex._comodFiles.GlobalSettings.ListOF_CustomAccrualImportLayout)

            ' IsDirty selects which API pair is updated: parallels when set, plain mappings
            ' otherwise.
            If IsDirty Then
                parallel = Nothing
                parallel1 = Nothing
                ' Both variables start as Nothing before the read. Afterwards parallel.Mappings
                ' receives the converted layout and both objects are written back.
                WelroDex._comodSerialise.ReadParallelsAPI2_0(Me, WelroDex.Cloud.Session.modSession.Username, parallel, parallel1, False, False)
                WelroDex._comodFiles.GlobalSettings.ListOF_CustomAccrualImportLayout = _fileMappings
                WelroDex.MappingUtilsv2_0.modAPIMappingsv2_0.ConvertFromAccrualImportLayout(parallel.Mappings, _fileMappings)
                WelroDex.ParallelUtilsv2_0.modAPIParallelsv2_0.Write(Me, WelroDex.Cloud.Session.modSession.Username, parallel, parallel1, True, False)
            Else
                mapping = Nothing
                mapping1 = Nothing
                WelroDex._comodSerialise.ReadMappingsAPI2_0(Me, WelroDex.Cloud.Session.modSession.Username, mapping, mapping1, False)
                WelroDex._comodFiles.GlobalSettings.ListOF_CustomAccrualImportLayout = _fileMappings
                ' In this branch the conversion targets mapping1, the second of the pair, before
                ' both are written.
                WelroDex.MappingUtilsv2_0.modAPIMappingsv2_0.ConvertFromAccrualImportLayout(mapping1, _fileMappings)
                WelroDex._comodSerialise.WriteMappingsAPI2_0(Me, WelroDex.Cloud.Session.modSession.Username, mapping, mapping1, True)
            End If
        End Sub

        ''' <summary>
        ''' The copy-target list and pay groups are filled only while the form reports no changes.
        ''' </summary>
        Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As EventArgs)
            If Not Me.HasChanges Then
                PopulateCopyToBatches()
                LoadPayGroups()
            End If
        End Sub

        ''' <summary>
        ''' The method collects the PayGroupBatch of every file mapping, then offers each batch
        ''' except the selected one. For example, with batches A, B and C, B selected, and only A
        ''' defined: a checked box gives C, an unchecked box gives A and C.
        ''' </summary>
        Private Sub PopulateCopyToBatches()
            Dim fileMappings As List(Of WelroDex.clsGenericAccrImport.clsFileMapping)
            Dim definedBatches As List(Of String)
            Dim lastMapping As Integer
            Dim mappingIndex As Integer
            Dim lastBatch As Integer
            Dim batchIndex As Integer
            Dim addBatch As Boolean

            cmbCopyTo.Items.Clear()
            fileMappings = _fileMappings
            definedBatches = New List(Of String)()

            lastMapping = fileMappings.Count - 1
            For mappingIndex = 0 To lastMapping
                definedBatches.Add(fileMappings(mappingIndex).PayGroupBatch)
            Next

            lastBatch = cmbBatches.Items.Count - 1
            For batchIndex = 0 To lastBatch
                ' When nothing is selected, SelectedIndex is -1, so no batch is skipped.
                If batchIndex <> cmbBatches.SelectedIndex Then
                    addBatch = False
                    If chkCopyToUndefinedBatches.Checked Then
                        addBatch = Not definedBatches.Contains(CStr(cmbBatches.Items(batchIndex)))
                    Else
                        addBatch = True
                    End If
                    If addBatch Then
                        cmbCopyTo.Items.Add(cmbBatches.Items(batchIndex))
                    End If
                End If
            Next

            ' The copy button is usable only when at least one target batch was listed.
            butCopyMapping.Enabled = (cmbCopyTo.Items.Count > 0)
        End Sub

        ''' <summary>
        ''' The list is emptied and replaced, then the save runs, which reassigns _fileMappings
        ''' before writing it out.
        ''' </summary>
        Private Sub ResetAccrualImportLayout(ByVal sender As Object, ByVal e As EventArgs)
            _fileMappings.Clear()
            _fileMappings = New List(Of WelroDex.clsGenericAccrImport.clsFileMapping)()
            SaveAccrualImportLayout()
        End Sub

    End Class
End Namespace

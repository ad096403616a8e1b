' Fills the accrual mapping screen. LoadPayGroups builds the list of pay groups that go to
' payroll, then calls PopulateAccrualGrid, which lists each accrual of the current pay group next
' to its payslip code. A code comes first from the saved MYOB accrual mappings in the global
' settings, then from an import file mapping for the chosen payroll format and batch, and
' otherwise from a generated default. In the centralised bureau case, both methods load a batch's
' pay groups through _comodSerialise before reading _comodFiles.Groups, so what they see depends
' on the last batch read.
Imports C1.Win.C1FlexGrid
Imports WelroDex
Imports WelroDex.clsGenericAccrImport
Imports Helpers
Imports AppSettings
Imports MessageDialogs
Imports RosterForms

Namespace PayrollMapping
Partial Friend Class AccrualMappingForm
    Inherits System.Windows.Forms.Form

    Private Sub LoadPayGroups()

        ' HasChanges stays True while the list is cleared, refilled and its first item selected,
        ' and goes back to False only after that and before the grid is built.
        HasChanges = True

        Me.Cursor = Cursors.WaitCursor

        Dim allBatches As List(Of String) = _comodFiles.GarviDex.GetPayGroupBatchNames()
        Dim PayGroupNames As New List(Of String)
        Dim OpenedBatchName As String = Me.cmbBatches.Text
        Dim currentDate As DateTime = Now

        ' The bureau path needs a centralised bureau, this location being the bureau, and pay
        ' groups split by batch or by site; every other setup reads the groups already loaded.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso (_comodFiles.GarviDex.UsePayGroupBatches OrElse _comodFiles.GarviDex.MYOBBySite) Then

            If _comodFiles.GarviDex.MYOBByBatch OrElse _comodFiles.GarviDex.MYOBBySite Then

                ' Only the batch shown in cmbBatches is loaded, and its groups are listed whether
                ' or not they have accruals.
                _comodSerialise.CentralisedReadPayGroups(OpenedBatchName)

                Dim grp As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(currentDate)
                grp.UsesAccruals()

                For grpdx As Integer = 0 To grp.Groups.Count - 1
                    If grp.Groups(grpdx).NotToPayroll = False Then
                        PayGroupNames.Add(grp.Groups(grpdx).Name)
                    End If
                Next

            Else

                Dim AddedNames As New List(Of String)

                ' Every batch is read, even the ones the filter skips, so after the loop the
                ' loaded pay groups are those of the last batch; PopulateAccrualGrid reloads the
                ' selected batch itself.
                For batchdx As Integer = 0 To allBatches.Count - 1

                    _comodSerialise.CentralisedReadPayGroups(allBatches(batchdx))

                    ' An empty batch text means no batch is open, so the groups from every batch
                    ' are merged.
                    If OpenedBatchName = "" Or OpenedBatchName = allBatches(batchdx) Then

                        Dim FociGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(currentDate)
                        FociGroup.UsesAccruals()
                        FociGroup.GetAllAccrualNames()

                        For focidx As Integer = 0 To FociGroup.Groups.Count - 1
                            ' AddedNames removes duplicates across batches and records a name even
                            ' when it is left out for having no accruals, so the first batch
                            ' holding a name decides it: a group with no accruals in batch 1 and
                            ' two in batch 2 is not listed.
                            If Not AddedNames.Contains(FociGroup.Groups(focidx).Name) Then
                                If FociGroup.Groups(focidx).NotToPayroll = False Then
                                    AddedNames.Add(FociGroup.Groups(focidx).Name)
                                    If FociGroup.Groups(focidx).Accruals.Count > 0 Then
                                        PayGroupNames.Add(FociGroup.Groups(focidx).Name)
                                    End If
                                End If
                            End If
                        Next

                    End If

                Next

            End If

        Else

            ' Outside the bureau case, groups are listed whether or not they have accruals.
            Dim grp As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(currentDate)
            grp.UsesAccruals()

            For grpdx As Integer = 0 To grp.Groups.Count - 1
                If grp.Groups(grpdx).NotToPayroll = False Then
                    PayGroupNames.Add(grp.Groups(grpdx).Name)
                End If
            Next

        End If

        Me.lstPayGroups.Items.Clear()

        For itemdx As Integer = 0 To PayGroupNames.Count - 1
            Me.lstPayGroups.Items.Add(PayGroupNames(itemdx))
        Next

        If Me.lstPayGroups.Items.Count > 0 Then
            ' With no groups, nothing is selected.
            Me.lstPayGroups.SelectedIndex = 0
        End If

        HasChanges = False

        PopulateAccrualGrid()

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub PopulateAccrualGrid()
        Dim AccrualName As String
        Dim MatchingImport As clsFileMapping
        Dim AllAccruals As List(Of String)
        Dim MatchingMapping As Integer
        Dim AccrualPayRollCode As String
        Dim grp As clGroups.clPayGroup

        ' The grid is rebuilt on each call, which drops earlier rows. It has one fixed column for
        ' the accrual name, one payslip code column stretched to fill the width, and one fixed
        ' header row.
        With Me.fgrdAccmap
            .Rows.Count = 0
            .Cols.Count = 2
            .Cols.Fixed = 1
            .Rows.Count = 1
            .Rows.Fixed = 1
            .Cols(0).Caption = "Payroll"
            .Cols(1).Caption = "Payslip Code"
            .Cols(0).Name = "Payroll"
            .Cols(1).Name = "Payslip Code"
            .ExtendLastCol = True
        End With

        AccrualName = ""

        ' Determine correct batch
        If Me.cmbBatches.Items.Count > 0 AndAlso Me.cmbBatches.SelectedIndex >= 0 Then
            ' With no batch selected, AccrualName stays empty, and that empty value is used for
            ' both the import lookup and the batch match below.
            AccrualName = Me.cmbBatches.Text
        End If

        MatchingImport = Nothing
        Me.lblisnew.Text = ""

        ' SelectedValue goes through Integer to the payroll format enum, so the combo must hold a
        ' numeric value. A found import mapping shows the copy panel and also becomes the fallback
        ' source of codes.
        MatchingImport = ImportHelpers.LookupAccrualMapping(CType(CInt(Me.cmbPayrollFormat.SelectedValue), modEnums.enmPayrollFormat), AccrualName)

        If MatchingImport Is Nothing Then
            Me.lblisnew.Text = "No Import Mappings in System - Add New Mapping"
            Me.pnlCopy.Visible = False
        Else
            Me.lblisnew.Text = "Existing Import Mapping Found"
            Me.pnlCopy.Visible = True
        End If

        ' Loads the chosen batch's pay groups, so GetPayGroupAt sees that batch rather than
        ' whatever LoadPayGroups read last.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso (_comodFiles.GarviDex.UsePayGroupBatches OrElse _comodFiles.GarviDex.MYOBBySite) Then
            _comodSerialise.CentralisedReadPayGroups(AccrualName)
        End If

        grp = _comodFiles.Groups.GetPayGroupAt(Now)

        ' When the current pay group reports no accruals, the grid keeps only its header row.
        If grp.UsesAccruals() Then

            AllAccruals = grp.GetAllAccrualNames()

            For AccrualIndx As Integer = 0 To AllAccruals.Count - 1

                ' -1 marks that no saved mapping matched this accrual.
                MatchingMapping = -1

                For SelAccrudx As Integer = 0 To _globalSettings.MYOB.AccrualMappings.Count - 1

                    ' A saved mapping must match the site (_batchFilter) in site mode, or the batch when
                    ' both batch flags are on, as RebuildAccrualMappings keys them. Otherwise the first
                    ' mapping with that accrual name wins, whatever its batch.
                    If (_comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch) OrElse _comodFiles.GarviDex.MYOBBySite Then
                        If _globalSettings.MYOB.AccrualMappings(SelAccrudx).Batch = If(_comodFiles.GarviDex.MYOBBySite, _batchFilter, AccrualName) AndAlso _globalSettings.MYOB.AccrualMappings(SelAccrudx).AccrualName = AllAccruals(AccrualIndx) Then
                            MatchingMapping = SelAccrudx
                            Exit For
                        End If
                    Else
                        If _globalSettings.MYOB.AccrualMappings(SelAccrudx).AccrualName = AllAccruals(AccrualIndx) Then
                            MatchingMapping = SelAccrudx
                            Exit For
                        End If
                    End If

                Next

                ' A missing mapping and a mapping with an empty code both fall through to the
                ' fallbacks below.
                AccrualPayRollCode = If(MatchingMapping = -1, "", _globalSettings.MYOB.AccrualMappings(MatchingMapping).MYOBAccrual)

                If AccrualPayRollCode = "" Then
                    ' If an import mapping has accrual columns, the code is the column name of its
                    ' entry with the same accrual name, and stays empty if none matches. With no
                    ' such import, the code is Accrual followed by the name, so Annual gives
                    ' AccrualAnnual.
                    If MatchingImport IsNot Nothing AndAlso MatchingImport.AccrualInfo.Count > 0 Then
                        For Each Accrl As ColCodePair In MatchingImport.AccrualInfo
                            If Accrl.AccrualName = AllAccruals(AccrualIndx) Then
                                AccrualPayRollCode = Accrl.ColName
                                Exit For
                            End If
                        Next
                    Else
                        AccrualPayRollCode = "Accrual" & AllAccruals(AccrualIndx)
                    End If
                End If

                Me.fgrdAccmap.AddItem("")
                Me.fgrdAccmap(Me.fgrdAccmap.Rows.Count - 1, "Payroll") = AllAccruals(AccrualIndx)
                Me.fgrdAccmap(Me.fgrdAccmap.Rows.Count - 1, "Payslip Code") = AccrualPayRollCode
                Me.fgrdAccmap.AutoSizeRows()

            Next

            ' Rows are sorted by accrual name once all are added, so their order does not follow
            ' GetAllAccrualNames.
            Me.fgrdAccmap.Sort(SortFlags.Ascending, 0)

        End If

        Me.fgrdAccmap.AutoSizeCols()

        If _globalSettings.MYOB.AccrualMappings.Count = 0 OrElse IsDirty Then
            Me.btnMapFile.Enabled = True
        Else
            Me.btnMapFile.Enabled = False
        End If

        Me.btnMapFile.Enabled = True

    End Sub

    Private Sub HandleCloseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' RebuildAccrualMappings runs first. Only when it leaves file mappings and no capture is in
    ''' progress is the parent shown and refreshed, and the parent must then be a RosterForm or the
    ''' casts fail. The confirmation message appears in every case.
    ''' </summary>
    Private Sub HandleSaveClick(ByVal sender As Object, ByVal e As EventArgs)

        RebuildAccrualMappings()

        If _fileMappings.Count > 0 Then
            If Not ControlHelpers.CaptureInProgress Then
                CType(_parentForm, RosterForm)._hostControl.Visible = True
                CType(_parentForm, RosterForm).Refresh()
            End If
        End If

        MessageBoxCompat.ShowMessage(Me, "Accrual Mappings Saved", MsgBoxStyle.OkOnly, Nothing)

    End Sub

End Class
End Namespace

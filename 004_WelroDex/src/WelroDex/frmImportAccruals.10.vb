' Handles the Next button of a two-panel accrual import wizard, where the button's caption doubles
' as the wizard state. The pay group batch is resolved first, and then a mapped accrual profile
' when the data format value encodes a payroll format. From panel one, a loader is picked by the
' data format, panel two is shown, and the caption switches to an import-status text. When the
' caption matches one of the two import captions, the converted grid is checked for error rows and
' the user confirms before the import, the summary and closing.
#Region "Imports"
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Text
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports C1.Win.C1SuperTooltip
Imports clsProductivity
Imports WelroDex.clsGenericAccrImport

#End Region

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits Form


#Region "Buttons & Events"

    ''' <summary>
    ''' The combo's numeric value or displayed text, together with the payroll format in settings,
    ''' picks the branch.
    ''' </summary>
    Private Sub NextStepClick(sender As System.Object, e As System.EventArgs)

        Dim AccrualCode As String = ""
        Dim PayGroupBatch As String = ""
        Dim FileMap As clsGenericAccrImport.clsFileMapping
        Dim SiteIndex As Integer
        Dim ErrorRows As Integer
        Dim AccrCodeList As List(Of String)
        Dim ErrorList As List(Of String)
        Dim LoopEnd As Integer
        Dim sErrorKey As String
        Dim sAccrKey As String
        Dim iCount As Integer
        Dim bSuccess As Boolean
        Dim sMessage As String

        Dim rowIndex As Integer

        ' Multi-site imports take the batch from the first queued entry, and an empty collection
        ' leaves it "". Ascender leaves the batch empty. Otherwise a site with a separate
        ' main-site payroll starts with its own batch, which is replaced by the main site's batch
        ' when GetSiteIndex finds that site (anything but -1).
        If MultiSiteImport Then
            If _multiSiteImports.Count > 0 Then
                PayGroupBatch = _multiSiteImports.Values(0).PayGroupBatchID
            End If
        ElseIf _garviDexSettings.PayrollFormat <> modEnums.enmPayrollFormat.ASCENDER Then
            If _garviDexSettings.Sites(miSiteIndex).SeparatePayrollForMainSite <> "" Then
                PayGroupBatch = _garviDexSettings.Sites(miSiteIndex).PayGroupBatch
                SiteIndex = GetSiteIndex(_garviDexSettings.Sites, _garviDexSettings.Sites(miSiteIndex).SeparatePayrollForMainSite)
                If SiteIndex <> -1 Then
                    PayGroupBatch = _garviDexSettings.Sites(SiteIndex).PayGroupBatch
                End If
            End If
        End If

        FileMap = Nothing
        ' Values above 1000 carry a payroll format in their thousands, so 7003 \ 1000 gives format
        ' 7. A value of 1000 or less skips the lookup and leaves AccrualCode as "".
        If cboDataFormat.SelectedValue > 1000 Then
            FileMap = Helpers.ImportHelpers.LookupAccrualMapping(CType(CInt(cboDataFormat.SelectedValue \ 1000), modEnums.enmPayrollFormat), PayGroupBatch)
        End If
        ' The lookup may return Nothing, in which case the mapped import runs with an empty
        ' profile name.
        If FileMap IsNot Nothing Then
            AccrualCode = FileMap.ProfileName
        End If

        ' The caption decides the action. The two import captions mean the grid has been reviewed,
        ' and any other caption means the wizard is still moving forward.
        Select Case btnNextStep.Text

            Case CStr(GetResourceString(228914)), CStr(GetResourceString(335046))

                ' ErrorRows counts every flagged row, while the two lists hold distinct keys only.
                ' The message can therefore report, for example, 5 error rows spread over 2
                ' distinct keys.
                ErrorRows = 0
                ErrorList = New List(Of String)
                AccrCodeList = New List(Of String)
                LoopEnd = UctGridConvertedData.usrRows.Count - 1

                ' A row is an error row when its ErrorCount cell converts to True. Keys join the
                ' mode, stage and row tag and are lowercased, so keys that differ only in case
                ' collapse into one entry.
                For rowIndex = 0 To LoopEnd
                    If CBool(UctGridConvertedData(ErrorCount, rowIndex).Value) Then
                        ErrorRows += 1
                        sErrorKey = CStr(UctGridConvertedData(ImportMode, rowIndex).Value)
                        sErrorKey = CStr(sErrorKey & UctGridConvertedData(ImportStage, rowIndex).Value)
                        sErrorKey = CStr(sErrorKey & UctGridConvertedData(ImportStage, rowIndex).Value)
                        sErrorKey = CStr(sErrorKey & UctGridConvertedData.usrRows(rowIndex).Tag)
                        sErrorKey = sErrorKey.ToLower()
                        If Not ErrorList.Contains(sErrorKey) Then
                            ErrorList.Add(sErrorKey)
                        End If
                    Else
                        sAccrKey = CStr(UctGridConvertedData(ImportMode, rowIndex).Value)
                        sAccrKey = CStr(sAccrKey & UctGridConvertedData(ImportStage, rowIndex).Value)
                        sAccrKey = CStr(sAccrKey & UctGridConvertedData(ImportStage, rowIndex).Value)
                        sAccrKey = CStr(sAccrKey & UctGridConvertedData.usrRows(rowIndex).Tag)
                        sAccrKey = sAccrKey.ToLower()
                        If Not AccrCodeList.Contains(sAccrKey) Then
                            AccrCodeList.Add(sAccrKey)
                        End If
                    End If
                Next

                ' Confirmation is needed only when errors exist. With no error rows the import
                ' starts at once.
                If ErrorRows > 0 Then
                    iCount = ErrorList.Count
                    sMessage = iCount.ToString() & StringTable.StringTable.GetMessageText(335062) & ErrorRows.ToString() & CStr(GetResourceString(335138))
                    iCount = AccrCodeList.Count
                    sMessage = sMessage & CStr(GetResourceString(72780)) & iCount.ToString() & StringTable.StringTable.GetMessageText(335176)
                    ' DefaultButton2 makes Cancel the default choice. Cancel returns before the
                    ' import, leaves the form open and skips the final cursor reset.
                    If MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                        Exit Sub
                    End If
                End If

                ' Runs the import and shows the summary, then the form closes, so this caption is
                ' a terminal step.
                ImportAndShowSummary()
                Me.Close()

            Case Else

                ' Nothing advances unless panel one is showing. A press from panel two with a
                ' non-import caption only resets the cursor at the end.
                If pnlWizardOne.Visible Then

                    ' Mapped formats hide panel one before importing. If the import fails, the
                    ' caption is not changed, and a later Next press finds panel one hidden and
                    ' does nothing. Only Previous, which is enabled on both outcomes, leads back.
                    If cboDataFormat.SelectedValue > 1000 Then
                        pnlWizardOne.Visible = False
                        pnlWizardTwo.Visible = True
                        lblInstruct.Text = CStr(GetResourceString(335290))

                        ' Multi-site runs manage the wait cursor by hand and reset it on both
                        ' branches, then once more afterwards.
                        If MultiSiteImport Then
                            Me.Cursor = Cursors.WaitCursor
                            If RunAccrualImport2() Then
                                Me.Cursor = Cursors.Default
                                btnNextStep.Text = GetImportStatusText()
                                btnPreviousStep.Enabled = True
                            Else
                                Me.Cursor = Cursors.Default
                                btnPreviousStep.Enabled = True
                            End If
                            Me.Cursor = Cursors.Default
                        Else
                            bSuccess = False
                            ' The Using scope disposes the DelayCursor even if ImportAccruals
                            ' throws. bSuccess stays False unless the call returns.
                            Using oDelayCursor As New DelayCursor(Me)
                                bSuccess = ImportAccruals(AccrualCode)
                            End Using
                            If bSuccess Then
                                Me.Cursor = Cursors.Default
                                btnNextStep.Text = GetImportStatusText()
                                btnPreviousStep.Enabled = True
                            Else
                                btnPreviousStep.Enabled = True
                            End If
                        End If

                    ElseIf cboDataFormat.Text = CStr(GetResourceString(149172)) Then
                        pnlWizardOne.Visible = False
                        pnlWizardTwo.Visible = True
                        lblInstruct.Text = StringTable.StringTable.GetMessageText(335394)
                        ' The advanced API format has its own import. Otherwise a cloud
                        ' connection, checked against the site lock, fills the grid directly, and
                        ' anything else fetches balances.
                        If _garviDexSettings.PayrollFormat = modEnums.enmPayrollFormat.MYOB_ADVANCED_API Then
                            ImportAccrualsFromMyob()
                        ElseIf _comodMain.UsingMYOBCloud(IsSiteLocked) Then
                            PopulateAccrualGrid()
                        Else
                            ImportMYOBGetAccrualBalances()
                        End If
                        btnNextStep.Text = GetImportStatusText()
                        btnPreviousStep.Enabled = True

                    ElseIf cboDataFormat.Text = StringTable.StringTable.GetMessageText(333072) Then
                        pnlWizardOne.Visible = False
                        pnlWizardTwo.Visible = True
                        lblInstruct.Text = StringTable.StringTable.GetMessageText(335394)
                        ImportAccruals()
                        btnNextStep.Text = GetImportStatusText()
                        btnPreviousStep.Enabled = True

                    ElseIf cboDataFormat.Text = CStr(GetResourceString(333084)) Then
                        pnlWizardOne.Visible = False
                        pnlWizardTwo.Visible = True
                        lblInstruct.Text = CStr(GetResourceString(335394))
                        LoadKeyPayAccruals()
                        btnNextStep.Text = GetImportStatusText()
                        btnPreviousStep.Enabled = True

                    ElseIf cboDataFormat.Text = StringTable.StringTable.GetMessageText(333100) Then
                        pnlWizardOne.Visible = False
                        pnlWizardTwo.Visible = True
                        lblInstruct.Text = StringTable.StringTable.GetMessageText(335394)
                        ' There is no Case Else, so any other payroll format loads nothing here,
                        ' yet the caption still changes to the import-status text.
                        Select Case _garviDexSettings.PayrollFormat
                            Case modEnums.enmPayrollFormat.QUICKBOOKS
                                ImportQuickBooksAccruals()
                            Case modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                                RunAccrualImport()
                            Case modEnums.enmPayrollFormat.RECKON_ONE
                                ImportMyobAccruals()
                        End Select
                        btnNextStep.Text = GetImportStatusText()
                        btnPreviousStep.Enabled = True

                    ElseIf cboDataFormat.Text = CStr(GetResourceString(133298)) Then
                        pnlWizardOne.Visible = False
                        pnlWizardTwo.Visible = True
                        lblInstruct.Text = CStr(GetResourceString(335394))
                        RunImport()
                        btnNextStep.Text = GetImportStatusText()
                        btnPreviousStep.Enabled = True

                    ElseIf cboDataFormat.Text = StringTable.StringTable.GetMessageText(333116) Then
                        pnlWizardOne.Visible = False
                        pnlWizardTwo.Visible = True
                        lblInstruct.Text = CStr(GetResourceString(335394))
                        ' Both payroll formats run the same processing, and other formats load
                        ' nothing while still changing the caption.
                        If _garviDexSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO Then
                            ProcessAccrualImport()
                        ElseIf _garviDexSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_MERIDIAN Then
                            ProcessAccrualImport()
                        End If
                        btnNextStep.Text = GetImportStatusText()
                        btnPreviousStep.Enabled = True

                    ElseIf cboDataFormat.Text = CStr(GetResourceString(142402)) Then
                        pnlWizardOne.Visible = False
                        pnlWizardTwo.Visible = True
                        lblInstruct.Text = StringTable.StringTable.GetMessageText(335394)
                        ImportEmployeeAccruals()
                        btnNextStep.Text = GetImportStatusText()
                        btnPreviousStep.Enabled = True

                    ElseIf cboDataFormat.Text = StringTable.StringTable.GetMessageText(144984) Then
                        pnlWizardOne.Visible = False
                        pnlWizardTwo.Visible = True
                        lblInstruct.Text = CStr(GetResourceString(335394))
                        ImportLeaveBalances()
                        btnNextStep.Text = GetImportStatusText()
                        btnPreviousStep.Enabled = True

                    Else
                        Try
                            ImportFileName = My.Computer.FileSystem.ReadAllText(txtFileToImport.Text, Encoding.ASCII)
                        Catch ex As Exception
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(26248)) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                            Exit Sub
                        End Try
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(335498), MsgBoxStyle.OkOnly, Nothing)
                    End If

                    ' Runs after every panel-one branch that does not exit early, including failed
                    ' imports and the file-read fallback, and passes the original sender through.
                    CheckUncheckAllRows(sender, Nothing)

                End If

        End Select

        ' Restores the cursor for every path that reaches the end, which covers branches that
        ' never set it themselves.
        Me.Cursor = Cursors.Default

    End Sub

#End Region

End Class
End Namespace

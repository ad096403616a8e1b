' Handles the Next button of a staff-import wizard whose steps are three panels. On the final step
' it counts the ticked rows in the converted-data grid, splitting them by the back colour of each
' row's first cell. It then asks for confirmation, runs ImportStaff and closes the form. On the
' first panel it stores the chosen options and dispatches on the data format text. Several formats
' fill the grid straight from a payroll source and jump to the third panel, while any other format
' reads and parses a file. The grid's columns are then sized to their content. On the second panel
' it moves to the third panel and saves the column mappings.
Imports MessageDialogs
Imports WelroDex.clsCloudRosterSettings

Namespace WelroDex
Partial Public Class frmImportStaff_API

    Private Sub btnNextStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim iClmn As Integer, iRow As Integer
        Dim lClmnWidth As Integer, lCellWidth As Integer
        Dim lOtherCount As Integer, lRegisterCount As Integer
        Dim sRegisterMsg As String, sOtherMsg As String, sConfirmMsg As String

        ' The final step is recognised by the button caption matching either of two strings,
        ' whatever panel is visible. This test comes before the panel checks, so the caption that
        ' GetWizardStepTitle sets is what turns the next click into the import.
        If btnNextStep.Text = CStr(GetResourceItem(228914)) OrElse btnNextStep.Text = StringTable.StringTable.GetMessageText(335046) Then
            'Count the selected rows, split by the shading of their first cell
            lOtherCount = 0
            lRegisterCount = 0
            ' Only rows whose column 0 is ticked are counted. A ticked row with an empty column 5
            ' aborts the whole click with a message built from that row's columns 1 and 2, so
            ' nothing is imported.
            For iRow = 0 To GetGridRows(UctGridConvertedData).Count - 1
                If CBool(GetCellValue(UctGridConvertedData(0, iRow))) Then
                    If GetCellValue(UctGridConvertedData(5, iRow)) = "" Then
                        MessageBoxCompat.ShowMessage(Me, CStr(GetResourceItem(348920) & GetCellValue(UctGridConvertedData(1, iRow)) & GetResourceItem(16830) & GetCellValue(UctGridConvertedData(2, iRow))), MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If

                    ' A row counts as a register row when its first cell's colour equals the
                    ' register label's back colour, and as other in every other case. For example,
                    ' three ticked rows, two of them in that colour, give lRegisterCount = 2 and
                    ' lOtherCount = 1.
                    If UctGridConvertedData(0, iRow).BackColour = GetControlBackColor(GetRegisterLabel(Me)) Then
                        lRegisterCount += 1
                    Else
                        lOtherCount += 1
                    End If
                End If
            Next

            ' With no ticked rows the confirmation is skipped and ImportStaff still runs.
            If lRegisterCount > 0 OrElse lOtherCount > 0 Then
                ' Each part is empty when its count is zero. A count of one uses a single resource
                ' item, and larger counts are built as prefix, number, suffix. The separator item
                ' 4824 is added only when the register part is not empty.
                sRegisterMsg = If(lRegisterCount <> 0, StringTable.StringTable.GetMessageText(348988) & If(lRegisterCount = 1, CStr(GetResourceItem(349048)), StringTable.StringTable.GetMessageText(349000) & CStr(lRegisterCount) & CStr(GetResourceItem(349016))), "")
                sOtherMsg = If(lOtherCount = 0, "", StringTable.StringTable.GetMessageText(349086) & If(lOtherCount = 1, CStr(GetResourceItem(349048)), CStr(GetResourceItem(349000)) & CStr(lOtherCount) & StringTable.StringTable.GetMessageText(349016)))
                sConfirmMsg = CStr(GetResourceItem(349104)) & sRegisterMsg & If(sRegisterMsg = "", "", CStr(GetResourceItem(4824))) & sOtherMsg

                ' DefaultButton2 makes Cancel the default button. Choosing Cancel leaves the
                ' wizard open without importing.
                If MessageBoxCompat.ShowMessage(Me, sConfirmMsg, MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Exit Sub
            End If

            ImportStaff()
            Close()

        ElseIf pnlWizardOne.Visible Then
            ' The location options are read, the payroll-code matching and format fields are
            ' updated, and the options are written back before any loading. The choice is
            ' therefore saved even if the load that follows fails.
            _comodSerialise.ReadLocOpts(Me, "", "")
            _comodFiles.LocOpts.Control.MatchImportsByPayrollCode = IsRadioChecked(GetPayrollCodeRadio(Me))
            _comodFiles.LocOpts.Control.ImportFormat = cboDataFormat.Text
            _comodSerialise.WriteLocOpts(Me)

            ' Every recognised format follows the same pattern: hide column 6, show only the third
            ' panel, set the instruction text and run its own loader. It then validates the grid,
            ' retitles Next to the final caption and enables Previous.
            If cboDataFormat.Text = CStr(GetResourceItem(333072)) Then
                UctGridConvertedData.usrColumns(6).Visible = False
                pnlWizardOne.Visible = False
                pnlWizardTwo.Visible = False
                pnlWizardThree.Visible = True
                lblInstruct.Text = StringTable.StringTable.GetMessageText(348620)
                ImportStaffFromXero()
                ValidateConvertedData()
                btnNextStep.Text = GetWizardStepTitle()
                btnPreviousStep.Enabled = True

            ElseIf cboDataFormat.Text = StringTable.StringTable.GetMessageText(149172) Then
                UctGridConvertedData.usrColumns(6).Visible = False
                pnlWizardOne.Visible = False
                pnlWizardTwo.Visible = False
                pnlWizardThree.Visible = True
                lblInstruct.Text = StringTable.StringTable.GetMessageText(348620)
                ' For this format the payroll setting picks the loader. The MYOB advanced API
                ' setting uses LoadStaffFromMyob. Otherwise the cloud check for RunningParallel
                ' decides between ImportStaffFromPayroll2 and ImportStaff2.
                If GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.MYOB_ADVANCED_API Then
                    LoadStaffFromMyob()
                ElseIf _comodMain.UsingMYOBCloud(RunningParallel) Then
                    ImportStaffFromPayroll2()
                Else
                    ImportStaff2()
                End If
                ValidateConvertedData()
                btnNextStep.Text = GetWizardStepTitle()
                btnPreviousStep.Enabled = True

            ElseIf cboDataFormat.Text = CStr(GetResourceItem(333084)) Then
                UctGridConvertedData.usrColumns(6).Visible = False
                pnlWizardOne.Visible = False
                pnlWizardTwo.Visible = False
                pnlWizardThree.Visible = True
                lblInstruct.Text = StringTable.StringTable.GetMessageText(348620)
                ImportStaffRecords()
                ValidateConvertedData()
                btnNextStep.Text = GetWizardStepTitle()
                btnPreviousStep.Enabled = True

            ElseIf cboDataFormat.Text = CStr(GetResourceItem(348330)) Then
                UctGridConvertedData.usrColumns(6).Visible = False
                pnlWizardOne.Visible = False
                pnlWizardTwo.Visible = False
                pnlWizardThree.Visible = True
                lblInstruct.Text = StringTable.StringTable.GetMessageText(348620)
                ImportStaffRows2()
                ValidateConvertedData()
                btnNextStep.Text = GetWizardStepTitle()
                btnPreviousStep.Enabled = True

            ElseIf cboDataFormat.Text = StringTable.StringTable.GetMessageText(333100) Then
                UctGridConvertedData.usrColumns(6).Visible = False
                pnlWizardOne.Visible = False
                pnlWizardTwo.Visible = False
                pnlWizardThree.Visible = True
                lblInstruct.Text = CStr(GetResourceItem(348620))
                ' Only the QuickBooks, Reckon hosted and Reckon One settings have a loader here.
                ' Any other setting loads nothing, yet still validates and advances to the final
                ' step.
                Select Case GarvidexSettings.PayrollFormat
                    Case modEnums.enmPayrollFormat.QUICKBOOKS
                        ImportStaffFromQuickBooks()
                    Case modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                        ImportStaffRows()
                    Case modEnums.enmPayrollFormat.RECKON_ONE
                        ImportStaffIntoGrid()
                End Select
                ValidateConvertedData()
                btnNextStep.Text = GetWizardStepTitle()
                btnPreviousStep.Enabled = True

            ElseIf cboDataFormat.Text = StringTable.StringTable.GetMessageText(142402) Then
                UctGridConvertedData.usrColumns(6).Visible = False
                pnlWizardOne.Visible = False
                pnlWizardTwo.Visible = False
                pnlWizardThree.Visible = True
                lblInstruct.Text = CStr(GetResourceItem(348620))
                ImportSelectedStaff()
                ValidateConvertedData()
                btnNextStep.Text = GetWizardStepTitle()
                btnPreviousStep.Enabled = True

            ElseIf cboDataFormat.Text = CStr(GetResourceItem(144984)) Then
                UctGridConvertedData.usrColumns(6).Visible = False
                pnlWizardOne.Visible = False
                pnlWizardTwo.Visible = False
                pnlWizardThree.Visible = True
                lblInstruct.Text = CStr(GetResourceItem(348620))
                ImportStaffFromPayroll()
                ValidateConvertedData()
                btnNextStep.Text = GetWizardStepTitle()
                btnPreviousStep.Enabled = True

            ElseIf cboDataFormat.Text = CStr(GetResourceItem(348404)) Then
                UctGridConvertedData.usrColumns(6).Visible = False
                pnlWizardOne.Visible = False
                pnlWizardTwo.Visible = False
                pnlWizardThree.Visible = True
                lblInstruct.Text = CStr(GetResourceItem(348620))
                SyncGridRows()
                ValidateConvertedData()
                btnNextStep.Text = GetWizardStepTitle()
                btnPreviousStep.Enabled = True

            ElseIf cboDataFormat.Text = CStr(GetResourceItem(348450)) Then
                UctGridConvertedData.usrColumns(6).Visible = False
                pnlWizardOne.Visible = False
                pnlWizardTwo.Visible = False
                pnlWizardThree.Visible = True
                lblInstruct.Text = StringTable.StringTable.GetMessageText(348620)
                PopulateGrid()
                ValidateConvertedData()
                btnNextStep.Text = GetWizardStepTitle()
                btnPreviousStep.Enabled = True

            Else
                'Read the import file
                Try
                    ' The whole file is read as ASCII text into _currentFileName. If the read
                    ' fails, the exception message is shown and the sub exits before any panel
                    ' change or column sizing, so the first panel stays in place.
                    _currentFileName = My.Computer.FileSystem.ReadAllText(txtFileToImport.Text, System.Text.Encoding.ASCII)
                Catch ex As Exception
                    MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(26248) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End Try

                ' Column 6 is shown only on this file path; every format branch above hides it.
                UctGridConvertedData.usrColumns(6).Visible = True
                ' ShowMappingStep is called only when ParseImportFile returns True. On False the
                ' first panel stays visible, but the column sizing below still runs.
                If ParseImportFile() Then
                    ShowMappingStep()
                End If
            End If

            'Size each column to fit its header and its widest cell
            SetGridAutoResizeColumns(UctGridConvertedData, False)
            For iClmn = 0 To UctGridConvertedData.usrColumns.Count - 1
                lClmnWidth = _comodMain.measureStringWidth(CStr(GetColumnHeaderText(UctGridConvertedData.usrColumns(iClmn))), UctGridConvertedData.Font) + 15
                For iRow = 0 To GetGridRows(UctGridConvertedData).Count - 1
                    lCellWidth = _comodMain.measureStringWidth(CStr(GetCellValue(UctGridConvertedData(iClmn, iRow))), UctGridConvertedData.Font) + 15
                    If lCellWidth > lClmnWidth Then
                        lClmnWidth = lCellWidth
                    End If
                Next
                UctGridConvertedData.ResizeColumn(lClmnWidth, iClmn)
            Next

        ElseIf pnlWizardTwo.Visible Then
            ' Leaving the second panel only switches to the third panel and calls
            ' SaveColumnMappings. It does not validate the grid, retitle the button or resize
            ' columns.
            pnlWizardOne.Visible = False
            pnlWizardTwo.Visible = False
            pnlWizardThree.Visible = True
            SaveColumnMappings()
        End If
    End Sub

End Class
End Namespace

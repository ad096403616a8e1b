' Reads field values and accrual lists out of XML template column nodes, converts a staff member's
' accrual balance into hours, and keeps the import grid's check-all box, wizard panels and Next
' button in step with the user's choices. FindXmlNodeValue and ParseAccrualList both scan a node
' list for elements with a given name. UpdateNextButtonState and OpenImportLayout both read
' cboDataFormat, where a value above 1000 is integer-divided by 1000 to get the payroll format
' used for the accrual mapping. The grid handlers read and write column 0 of UctGridConvertedData.
Imports System.Xml
Imports WelroDex.clsGenericAccrImport
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True with fieldValue2 set when the first matching element has a child node. A match
    ''' with no children shows a message, closes the form and returns False. When nothing matches,
    ''' the result is True if logErrAndShowMessage is False, and otherwise False, with a message and
    ''' close unless logAndContinue is set.
    ''' </summary>
    Private Function FindXmlNodeValue(ByVal TemplateName As String, ByVal listColumns As XmlNodeList, ByRef fieldValue2 As String, ByVal fieldName As String, Optional ByVal logErrAndShowMessage As Boolean = True, Optional ByVal logAndContinue As Boolean = False) As Boolean

        'check if the txt value column exists
        fieldValue2 = ""
        Dim xmlColumns As XmlNodeList
        xmlColumns = listColumns

        For i As Integer = 0 To xmlColumns.Count - 1
            If xmlColumns(i).Name = fieldName Then
                If xmlColumns.Item(i).ChildNodes.Count >= 1 Then
                    ' For an element such as <Name>abc</Name> the first child is the text node, so
                    ' Value gives "abc".
                    fieldValue2 = xmlColumns.Item(i).ChildNodes(0).Value
                    Return True
                End If
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(290992)) & xmlColumns(i).Name & StringTable.StringTable.GetMessageText(337152) & TemplateName & StringTable.StringTable.GetMessageText(17374), MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
                Return False
            End If
        Next i

        ' With logging off, a missing field counts as success, and fieldValue2 stays empty.
        If Not logErrAndShowMessage Then Return True

        If Not logAndContinue Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Failed to find fieldname '" & fieldName & "' in template '" & TemplateName & "'.", MsgBoxStyle.OkOnly, Nothing)
            Me.Close()
        End If
        Return False
    End Function
    ''' <summary>
    ''' Appends to the caller's list and never creates it, so fieldValue2 must not be Nothing. It
    ''' returns True only if at least one entry was added.
    ''' </summary>
    Private Function ParseAccrualList(ByVal TemplateName As String, ByVal listColumns As XmlNodeList, ByRef fieldValue2 As List(Of XeroAccrualList), ByVal fieldName As String, Optional ByVal logErrAndShowMessage As Boolean = True, Optional ByVal logAndContinue As Boolean = False) As Boolean

        'check if the txt value column exists
        Dim accrualsFound As Boolean = False
        Dim xmlColumns As XmlNodeList
        xmlColumns = listColumns

        For i As Integer = 0 To xmlColumns.Count - 1
            If xmlColumns(i).Name = fieldName Then
                If xmlColumns(i).ChildNodes.Count > 0 Then
                    For xmlColumnNo As Integer = 0 To xmlColumns(i).ChildNodes.Count - 1
                        Dim namesList As New XeroAccrualList
                        ' Each child element must hold at least three children in the order name,
                        ' leave ID, hours; fewer throws, and a non-numeric hours text makes CSng
                        ' throw.
                        namesList.AccrualName = xmlColumns(i).ChildNodes(xmlColumnNo).ChildNodes(0).InnerText
                        namesList.LeaveID = xmlColumns(i).ChildNodes(xmlColumnNo).ChildNodes(1).InnerText
                        namesList.Hours = CSng(xmlColumns(i).ChildNodes(xmlColumnNo).ChildNodes(2).InnerText)
                        fieldValue2.Add(namesList)
                        accrualsFound = True
                    Next
                Else
                    ' A matching element with no children ends the scan with False, even if an
                    ' earlier match already added entries.
                    Return False
                End If
            End If
        Next i

        Return accrualsFound
    End Function
    ''' <summary>
    ''' Returns 0 when no balance item matches the staff code or when that item has no accrual with
    ''' the given name.
    ''' </summary>
    Private Function GetAccrualHours(ByVal staff As clStaff, ByVal balances As SiteAccrualBalances, ByVal accrualName As String, ByVal StaffIndex As Integer) As Double
        Dim accounting As Double = 0

        Dim SiteIndex As Integer = 0
        Dim accrualIndex As Integer = 0
        For SiteIndex = 0 To balances.Items.Count - 1
            If CStr(balances.Items(SiteIndex).StaffId) = staff(StaffIndex).Code Then
                For accrualIndex = 0 To balances.Items(SiteIndex).Accruals.Count - 1
                    If balances.Items(SiteIndex).Accruals(accrualIndex).Name = accrualName Then
                        ' Divides minutes by 60 and rounds to four decimals: a Balance of 100
                        ' gives 100*10000/60 = 16666.67, rounded to 16667, then 1.6667.
                        accounting = Math.Round(balances.Items(SiteIndex).Accruals(accrualIndex).Balance * 10000 / 60, 0) / 10000
                        Exit For
                    End If
                Next
                ' Stops at the first item for this staff member, even if it lacked the accrual, so
                ' later items with the same StaffId are never read.
                Exit For
            End If
        Next

        Return accounting
    End Function

    Private Sub SyncCheckedToRows(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCheckUncheckAll.MouseClick
        For i As Integer = 0 To UctGridConvertedData.usrRows.Count - 1
            ' Stores the check state as the text "True" or "False" in column 0 of every row.
            UctGridConvertedData.usrCells(0, i).Value = chkCheckUncheckAll.Checked.ToString
        Next
        CheckUncheckAllRows(sender, e)
    End Sub

    Private Sub RefreshImportControls(ByVal sender As Object, ByVal e As System.EventArgs)
        CType(GetOtherDelimitationTextBox(Me), TextBox).Text = ""
        ' The enabled state comes from a late-bound property of sender whose name is taken from
        ' resource 32648.
        CType(GetOtherDelimitationTextBox(Me), Control).Enabled = CBool(CallByName(sender, CStr(GetResourceString(32648)), CallType.Get))
    End Sub

    Private Sub ShowWizardStep(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only steps back from panel two; on panel one nothing changes.
        If pnlWizardTwo.Visible Then
            pnlWizardOne.Visible = True
            pnlWizardTwo.Visible = False
            CType(GetInstructLabel(Me), Label).Text = StringTable.StringTable.GetMessageText(332856)
            btnPreviousStep.Enabled = False
            btnNextStep.Text = GetImportStatusText()
        End If
    End Sub

    Private Sub HighLightSelection()
        Dim checkedRows As Integer = 0
        For i As Integer = 0 To UctGridConvertedData.usrRows.Count - 1
            ' Any value other than resource string 166862 counts as checked.
            If UctGridConvertedData.usrCells(0, i).Value = GetResourceString(166862) Then
                chkCheckUncheckAll.Checked = False
            Else
                checkedRows += 1
            End If
        Next

        ' With zero rows, 0 equals 0, so the box becomes checked.
        If checkedRows = UctGridConvertedData.usrRows.Count Then
            chkCheckUncheckAll.Checked = True
        End If
    End Sub

    Private Sub UpdateNextButtonState()
        ' These early exits leave the Next button as it was and skip RefreshImportState.
        If _garviDexSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
            Exit Sub
        End If

        If MultiSiteImport Then
            If _multiSiteImports.Count = 0 Then Exit Sub
        End If

        Dim ShowNextStep As Boolean = False
        Dim mPayGroup As String = ""
        If MultiSiteImport Then
            ' A multi-site import takes the pay group of the first queued site only.
            mPayGroup = _multiSiteImports.Values(0).PayGroupBatchID
        Else
            mPayGroup = _garviDexSettings.Sites(miSiteIndex).PayGroupBatch
        End If

        Dim AccruLayot As clsGenericAccrImport.clsFileMapping = Nothing
        Dim mDataFormat As modEnums.enmPayrollFormat = CType(CInt(cboDataFormat.SelectedValue), modEnums.enmPayrollFormat)
        If mDataFormat > 1000 Then
            ' Integer division maps a selected value such as 5003 to format 5.
            AccruLayot = Helpers.ImportHelpers.LookupAccrualMapping(CType(CInt(cboDataFormat.SelectedValue \ 1000), modEnums.enmPayrollFormat), mPayGroup)
        End If

        ShowNextStep = AccruLayot IsNot Nothing AndAlso txtFileToImport.Text <> "" AndAlso My.Computer.FileSystem.FileExists(txtFileToImport.Text)
        ' Formats below 1000 need no mapping or file. A value of exactly 1000 gets no lookup and
        ' so leaves Next disabled.
        ShowNextStep = ShowNextStep Or mDataFormat < 1000
        btnNextStep.Enabled = ShowNextStep
        RefreshImportState()
    End Sub

    Private Sub HandleStepChange(ByVal accrualNameCol As Integer, ByVal accrualNameRow As Integer, ByVal msg As String, ByVal accrualValue As String, ByRef uncheckAll As Boolean)
        ' Only changes in the check column re-evaluate the check-all box.
        If accrualNameCol = 0 Then HighLightSelection()
    End Sub

    Private Sub OnCancelClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Private Sub OpenImportLayout(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mPayGroup As String = _garviDexSettings.Sites(miSiteIndex).PayGroupBatch
        Dim convEnum As modEnums.enmPayrollFormat = CType(CInt(cboDataFormat.SelectedValue), modEnums.enmPayrollFormat)
        ' The same value-over-1000 rule as in UpdateNextButtonState gives the base format passed
        ' to the layout dialog.
        If convEnum > 1000 Then
            convEnum = CType(convEnum \ 1000, modEnums.enmPayrollFormat)
        End If
        Dim accrualNames As List(Of String) = _comodFiles.Groups.GetPayGroupAt(Now).GetAllAccrualNames()
        Dim figial As New frmAccrualImportLayout(IsSiteLocked, convEnum, _globalSettings, mPayGroup, accrualNames)
        If figial.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The format list is reloaded and the first entry reselected, so a layout saved in the
            ' dialog shows up in the list.
            LoadPayrollFormats()
            cboDataFormat.SelectedIndex = 0
        End If
    End Sub
End Class

End Namespace

' Helpers for a staff-import wizard form. They switch the wizard panels, save the chosen column
' mappings and then refresh and colour the converted grid. Other helpers walk an XML node list
' down a path of child names, read a named child's text, collect a pay group's entitlements that
' are not on by default, and show a grid column based on access rights. When the XML helpers fail
' they close the form and return False, so callers must stop on False.
Imports System.Xml
Imports WelroDex.clGroups
Imports ObsaTo.Core
Imports MessageDialogs

Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends to NotAllowed the name of each entitlement, in the group at GroupIndex, whose
    ''' DefChecked is False. Entries already in NotAllowed are not removed here.
    ''' </summary>
    Private Sub CollectNotAllowedEntitlements(ByRef aStaffMember As StaffListItem, ByVal GroupIndex As Integer)

        Dim intMin As Integer
        Dim intMax As Integer
        Dim clsEnt As List(Of clEntitle)

        clsEnt = _payGroupSource.GroupEntitlements(_payGroupSource.Groups(GroupIndex).Name, True)

        intMin = 0
        ' An empty list gives intMax = -1, so the loop does not run.
        intMax = clsEnt.Count - 1
        For index = intMin To intMax
            If Not clsEnt(index).DefChecked Then
                aStaffMember.NotAllowed.Add(clsEnt(index).Name)
            End If
        Next

    End Sub

    Private Sub ApplyAccessRights()

        ' Column 3 shows only for users with SEE_ADMIN_FINANCIALS, system engineers or admins; the
        ' other lines end the busy state.
        UctGridConvertedData.usrColumns(3).Visible = _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.IsAdmin()
        pbrXero.Visible = False
        Me.UseWaitCursor = False
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Follows the path one name per level. At each level it takes the first node with that name
    ''' and descends into its children. For the path ("A","B"), it finds A in the input list, then B
    ''' among A's children, and leaves B's children in pxml_nodeSet. An empty path returns True with
    ''' the input list unchanged.
    ''' </summary>
    Private Function TryGetNodeByPath(ByVal pxml_nDes As XmlNodeList, ByRef pxml_nodeSet As XmlNodeList, ByVal ParamArray pstr_desiredChildNode() As String) As Boolean
        Dim Count As Integer
        Dim fbln_found As Boolean
        Dim Count2 As Integer

        pxml_nodeSet = pxml_nDes

        For Count = 0 To pstr_desiredChildNode.Count - 1

            fbln_found = False

            'Rows
            For Count2 = 0 To pxml_nodeSet.Count - 1

                'Single Row
                If pxml_nodeSet(Count2).Name = pstr_desiredChildNode(Count) Then 'found a row
                    pxml_nodeSet = pxml_nodeSet(Count2).ChildNodes
                    fbln_found = True
                    ' Only the first node with a matching name is followed, so later siblings with
                    ' the same name are ignored.
                    Exit For
                End If
            Next

            ' A missing level shows a message, closes the form and returns False; pxml_nodeSet is
            ' left at the deepest level reached.
            If Not fbln_found Then
                MessageBoxCompat.ShowMessage(Me, "Error Occurred looking for node set: " & pstr_desiredChildNode(Count) & vbNewLine & "Probably a result of a bank export file change.", MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
                Return False
            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' Finds the first node named pstr_key and returns the Value of its first child; pstr_criteria
    ''' is used only in messages. Both failure paths close the form and return False, and
    ''' ExitOnReturn decides whether a message appears.
    ''' </summary>
    Private Function TryReadNodeValue(ByVal pstr_criteria As String, ByVal pxml_DESDataSet As XmlNodeList, ByRef pstr_nodeValue As String, ByVal pstr_key As String, Optional ByVal ExactCriteria As Boolean = True, Optional ByVal ExitOnReturn As Boolean = False, Optional ByVal ReturnOnEquality As Boolean = False) As Boolean
        Dim fln_Count As Integer

        ' Reset first so that every path which finds no text leaves an empty string.
        pstr_nodeValue = ""

        'Columns
        For fln_Count = 0 To pxml_DESDataSet.Count - 1

            'Single Column
            If pxml_DESDataSet(fln_Count).Name = pstr_key Then 'Found the correct data
                If pxml_DESDataSet(fln_Count).ChildNodes.Count >= 1 Then
                    ' For <Name>Smith</Name> the first child is a text node, so this gives
                    ' "Smith"; an element child would give Nothing.
                    pstr_nodeValue = pxml_DESDataSet(fln_Count).ChildNodes(0).Value
                    Return True
                ElseIf ReturnOnEquality Then
                    Return True
                Else
                    If ExitOnReturn Then
                        MessageBoxCompat.ShowMessage(Me, "Error Occured reading node: " & pxml_DESDataSet(fln_Count).Name & " has no value for " & pstr_criteria & "." & vbNewLine & "Probably a result of a bank export file change.", MsgBoxStyle.OkOnly, Nothing)
                    End If
                    Me.Close()
                    Return False
                End If
            End If

        Next

        ' If the key is missing and either ReturnOnEquality is True or ExactCriteria is False, the
        ' result is True with an empty value.
        If ReturnOnEquality Then
            Return True
        ElseIf Not ExactCriteria Then
            Return True
        End If

        If Not ExitOnReturn Then
            MessageBoxCompat.ShowMessage(Me, "Error Occured looking for node: " & pstr_key & " with the value of " & pstr_criteria & "." & vbNewLine & "Probably a result of a bank export file change.", MsgBoxStyle.OkOnly, Nothing)
        End If
        Me.Close()
        Return False
    End Function

    Private Sub BrowseForFile(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ofdialog As OpenFileDialog
        Dim StrFilter As String

        ofdialog = New OpenFileDialog
        StrFilter = "Cordinates: MSXML2.XMLHTTP file (*.xml)|*.xml"

        ' With no format selected, the fixed XML filter is used. Selecting "CSV" gives "CSV
        ' files|*.csv".
        If cboDataFormat.SelectedIndex < 0 Then
            ofdialog.Filter = StrFilter
        Else
            ofdialog.Filter = CStr(cboDataFormat.SelectedItem & " files|*." & cboDataFormat.SelectedItem.ToString().ToLower())
        End If

        ' The path changes only on OK, so cancelling keeps the previous file.
        If ofdialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtFileToImport.Text = ofdialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' First step, so Previous is disabled.
    ''' </summary>
    Private Sub ShowFirstStep()

        pnlWizardOne.Visible = True
        pnlWizardTwo.Visible = False
        pnlWizardThree.Visible = False
        lblInstruct.Text = "Upload from: Camma, Empower Pay, Guardian , Integer or Intelligent Time formatted file (xlsx)"
        btnPreviousStep.Enabled = False
        btnNextStep.Text = GetWizardStepTitle()

    End Sub

    ''' <summary>
    ''' Same panels as UpdateNextStepButton, but Previous is enabled and the Next caption is left as
    ''' it was.
    ''' </summary>
    Private Sub ShowMappingStep()

        btnPreviousStep.Enabled = True
        pnlWizardOne.Visible = False
        pnlWizardTwo.Visible = True
        pnlWizardThree.Visible = False
        lblInstruct.Text = "Import List of Staff To BridaTo"

    End Sub

    ''' <summary>
    ''' Leaves the Previous button's state unchanged.
    ''' </summary>
    Private Sub UpdateNextStepButton()

        pnlWizardOne.Visible = False
        pnlWizardTwo.Visible = True
        pnlWizardThree.Visible = False
        lblInstruct.Text = "Import List of Staff To BridaTo"
        btnNextStep.Text = GetWizardStepTitle()

    End Sub

    Private Sub SaveColumnMappings()

        ' The label is set even when _isBusy skips the rest.
        lblInstruct.Text = "Checking the converted staff list..."

        If Not _isBusy Then
            _comodSerialise.ReadLocOpts(Me, "", "")
            ' The new list holds no labels, so each field is known only by its position: surname,
            ' given names, rate, DOB, misc, card status, payroll code, pay group, gender, start
            ' date, email, mobile.
            _comodFiles.LocOpts.Control.StaffImportCols = New List(Of Integer)
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudSurnameMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudGivenNamesMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudRateMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudDobMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudMiscMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudCardStatusMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudPayrollCodeMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudPayGroupMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudGenderColumnMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudStartDateColumnMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudEmailMappings.Value))
            _comodFiles.LocOpts.Control.StaffImportCols.Add(CInt(nudMobileMappings.Value))
            _comodSerialise.WriteLocOpts(Me)
            ' Refresh must come before validation, because the colours are painted on the rows
            ' that the refresh rebuilds.
            RefreshConvertedData()
            ValidateConvertedData()
            btnNextStep.Text = GetWizardStepTitle()
        End If

    End Sub

    ''' <summary>
    ''' Colours every row whose column 0 cell is True, using the register colours for new rows and
    ''' the update colours for update rows. Rows whose column 0 cell is False keep their current
    ''' colours.
    ''' </summary>
    Private Sub ValidateConvertedData()
        Dim intRow As Integer
        Dim blnIsUpdate As Boolean
        Dim intMaxCol As Integer
        Dim intCol As Integer
        Dim intMaxUpdateCol As Integer
        Dim intUpdateCol As Integer
        Dim intMaxRow As Integer

        intMaxRow = UctGridConvertedData.usrRows.Count - 1

        For intRow = 0 To intMaxRow

            ' The indexer takes the column first, so _currentRow picks the column holding the
            ' update flag. CBool throws if the cell value cannot convert.
            blnIsUpdate = CBool(UctGridConvertedData(_currentRow, intRow).Value)

            If CBool(UctGridConvertedData(0, intRow).Value) Then
                If Not blnIsUpdate Then
                    ' Every column is painted, including a hidden column 3.
                    intMaxCol = UctGridConvertedData.usrColumns.Count - 1
                    For intCol = 0 To intMaxCol
                        UctGridConvertedData(intCol, intRow).BackColour = _lblRegister.BackColor
                        UctGridConvertedData(intCol, intRow).ForeColour = _lblRegister.ForeColor
                    Next
                Else
                    intMaxUpdateCol = UctGridConvertedData.usrColumns.Count - 1
                    For intUpdateCol = 0 To intMaxUpdateCol
                        UctGridConvertedData(intUpdateCol, intRow).BackColour = lblUpdate.BackColor
                        UctGridConvertedData(intUpdateCol, intRow).ForeColour = lblUpdate.ForeColor
                    Next
                End If
            End If

        Next

    End Sub
End Class
End Namespace

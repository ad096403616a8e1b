Imports System.IO

Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

#Region " Step1 "

    Private Sub ValidateImportInputs()

        Dim isValid As Boolean

        ' The And operator does not short-circuit, so _columnHeaders.Contains runs even when no
        ' format is selected and _columnHeaders must already be set. Formats listed in
        ' _columnHeaders need no file, while any other format needs an existing file.
        If Me.cboDataFormat.SelectedIndex >= 0 And (_columnHeaders.Contains(Me.cboDataFormat.Text.ToUpper) OrElse File.Exists(Me.txtFileToImport.Text)) Then

            If Me.rdoOtherDelimitation.Checked Then

                ' A custom delimiter must be exactly one character.
                If Len(Me.txtOtherDelimitation.Text) = 1 Then
                    isValid = True
                Else
                    isValid = CBool(Not CallByName(CallByName(Me.cboDataFormat.SelectedItem, StringTable.StringTable.GetMessageText(154544), CallType.Get), StringTable.StringTable.GetMessageText(349626), CallType.Get, GetResourceItem(348472)))
                End If

                If isValid Then
                    Me.btnNextStep.Enabled = True
                Else
                    Me.btnNextStep.Enabled = False
                End If

            ElseIf Me.txtFileToImport.Text.ToUpper().EndsWith(Me.cboDataFormat.Text.ToUpper) Then

                Me.btnNextStep.Enabled = True

            ElseIf Not _columnHeaders.Contains(Me.cboDataFormat.Text.ToUpper) Then

                ' The file name does not end with the format name, and the format is not one that
                ' works without a file.
                Me.btnNextStep.Enabled = False

            Else

                Me.btnNextStep.Enabled = True

            End If

        Else

            Me.btnNextStep.Enabled = False

        End If

    End Sub

    Private Sub ClearOtherDelimitation(sender As System.Object, _
                                       e As System.EventArgs)

        txtOtherDelimitation.Text = ""
        txtOtherDelimitation.Enabled = CBool(CallByName(sender, CStr(GetResourceItem(32648)), CallType.Get))

    End Sub

    Private Sub HandleFormLoad(sender As System.Object, e As System.EventArgs)

        Me.Close()

    End Sub

    Private Sub UpdateDelimiterControls(sender As System.Object, e As System.EventArgs)

        Dim boolDisable As Boolean

        DirectCast(GetTabDelimitationRadio(Me), Control).Enabled = Me.cboDataFormat.Text = CStr(GetResourceItem(348472))

        Me.rdoSemicolonDelimitation.Enabled = Me.cboDataFormat.Text = CStr(GetResourceItem(348472))

        Me.rdoCommaDelimitation.Enabled = Me.cboDataFormat.Text = CStr(GetResourceItem(348472))

        DirectCast(GetSpaceDelimitationRadio(Me), Control).Enabled = Me.cboDataFormat.Text = CStr(GetResourceItem(348472))

        Me.rdoOtherDelimitation.Enabled = Me.cboDataFormat.Text = StringTable.StringTable.GetMessageText(348472)

        ' File selection is turned off for formats in _columnHeaders, matching
        ' ValidateImportInputs, which does not require a file for them.
        boolDisable = _columnHeaders.Contains(Me.cboDataFormat.Text.ToUpper)

        Me.txtFileToImport.Enabled = Not boolDisable

        DirectCast(GetFileToImportLabel(Me), Control).Enabled = Not boolDisable

        DirectCast(GetFileToImportBrowseButton(Me), Control).Enabled = Not boolDisable

    End Sub

#End Region

#Region " Step2 "

    Private Function TryLoadDataFile() As Boolean

        'Create the XMLNode objects to loop through the imported xml document.
        Dim xmlDoc As System.Xml.XmlDocument
        Dim xmlDocNode As Xml.XmlNode
        Dim oNode As Xml.XmlNode
        Dim oNodeChild As Xml.XmlNode
        Dim oHeaderEndCnt As Integer
        Dim headerCnt As Integer
        Dim lastHeaderIndex As Integer
        Dim columnCnt As Integer
        Dim oNodeEndCnt As Integer
        Dim recurringNodeCntr As Integer
        Dim sRowText As String
        Dim lastFieldIndex As Integer
        Dim fieldCnt As Integer
        Dim oFieldEntries As System.Xml.XmlNodeList
        Dim sFieldText As String
        Dim xNode As System.Xml.XmlElement

        xmlDoc = New Xml.XmlDocument
        ' With no resolver, loading fetches no external DTDs or entities.
        xmlDoc.XmlResolver = Nothing

        Try

            'Load the xml from the import file.
            xmlDoc.Load(Me.txtFileToImport.Text)

        Catch ex As Exception

            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceItem(26248)) & ex.Message, MsgBoxStyle.OkOnly, Nothing)

            'Exit the procedure.
            Return False

        End Try

        Try
            'Initialize the empty string to hold the XML Data File after it is converted.
            _currentFileName = ""

            Dim sHeaderValues As New List(Of String)

            ' The record container starts as the document's root element, whether or not an XML
            ' declaration precedes it.
            xmlDocNode = xmlDoc.DocumentElement

            If xmlDocNode.ChildNodes.Count > 1 AndAlso xmlDocNode.ChildNodes(1).ChildNodes(0).Name.ToUpper = StringTable.StringTable.GetMessageText(349646) Then
                xmlDocNode = xmlDocNode.ChildNodes(1)
            End If

            'Collect the distinct element names of the second record as headers.
            oNode = xmlDocNode
            ' Headers come only from the second record, or the only record when there is just one,
            ' with duplicate names collapsed. An element missing from that record never becomes a column.
            Dim headerRecord As Xml.XmlNode = oNode.ChildNodes(Math.Min(1, oNode.ChildNodes.Count - 1))
            oHeaderEndCnt = headerRecord.ChildNodes.Count - 1

            For headerCnt = 0 To oHeaderEndCnt
                If Not sHeaderValues.Contains(headerRecord.ChildNodes(headerCnt).Name) Then
                    sHeaderValues.Add(headerRecord.ChildNodes(headerCnt).Name)
                End If
            Next

            oNode = Nothing

            'Build the header row.
            _currentFileName = sHeaderValues(0)
            lastHeaderIndex = sHeaderValues.Count - 1

            For columnCnt = 1 To lastHeaderIndex
                ' Headers are joined by one separator, so three headers A, B and C give A,
                ' separator, B, separator, C.
                _currentFileName = _currentFileName & CStr(GetResourceItem(12144)) & sHeaderValues(columnCnt)
            Next

            'Add one data row for each record node.
            oNodeChild = xmlDocNode
            oNodeEndCnt = oNodeChild.ChildNodes.Count - 1

            For recurringNodeCntr = 0 To oNodeEndCnt

                sRowText = ""
                ' Every child of the container becomes a row, including the first. A non-element
                ' child such as a comment fails this cast and aborts the whole conversion.
                xNode = DirectCast(oNodeChild.ChildNodes(recurringNodeCntr), System.Xml.XmlElement)
                lastFieldIndex = sHeaderValues.Count - 1

                For fieldCnt = 0 To lastFieldIndex

                    ' GetElementsByTagName searches all descendants and only the first match is
                    ' used. A missing element gives an empty field, so the row still has one entry
                    ' per header.
                    oFieldEntries = xNode.GetElementsByTagName(sHeaderValues(fieldCnt))
                    sFieldText = ""

                    If oFieldEntries.Count > 0 Then
                        sFieldText = oFieldEntries(0).InnerText
                    End If

                    If sRowText <> "" Then
                        sRowText &= CStr(GetResourceItem(12144))
                    End If

                    sRowText = sRowText & sFieldText

                Next

                ' _currentFileName ends up holding the whole converted text: the header row plus
                ' one delimited row per record, each row preceded by the row separator.
                _currentFileName = _currentFileName & CStr(GetResourceItem(4824)) & sRowText

            Next

            oNodeChild = Nothing

        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceItem(27088)) & ex.Message, MsgBoxStyle.OkOnly, Nothing)

            Return False

        End Try

        Return True

    End Function

    Private Function GetArrayItemOrEmpty(ByVal oData() As String,
                                         ByVal indexOfDataRow As Integer) As String

        ' An index out of range returns an empty string instead of throwing.
        If indexOfDataRow >= 0 AndAlso indexOfDataRow < oData.Length Then
            Return oData(indexOfDataRow)
        End If

        Return ""

    End Function

#End Region

    Private Sub ApplyCheckAllToRows(sender As System.Object, e As System.EventArgs)

        Dim intLastDataRow As Integer = Me.UctGridConvertedData.usrRows.Count - 1
        Dim i As Integer

        For i = 0 To intLastDataRow

            ' Column 0 holds the check state as the text of a Boolean.
            UctGridConvertedData(0, i).Value = Me.chkCheckUncheckAll.Checked.ToString()

        Next

        DirectCast(GetSelGreenCheckBox(Me), CheckBox).Checked = Me.chkCheckUncheckAll.Checked
        DirectCast(GetSelBlueCheckBox(Me), CheckBox).Checked = Me.chkCheckUncheckAll.Checked

    End Sub

    Private Sub SyncCheckAllState()

        Dim checkedCount As Integer = 0
        Dim intLastDataRow As Integer = Me.UctGridConvertedData.usrRows.Count - 1
        Dim i As Integer

        For i = 0 To intLastDataRow

            ' Any row whose value matches this resource item clears the check-all box. With zero
            ' rows, both counts are 0, so the box becomes checked.
            If UctGridConvertedData(0, i).Value = GetResourceItem(166862) Then
                Me.chkCheckUncheckAll.Checked = False
            Else
                checkedCount += 1
            End If

        Next

        If checkedCount = Me.UctGridConvertedData.usrRows.Count Then
            Me.chkCheckUncheckAll.Checked = True
        End If

    End Sub

    Private Sub NoItemFound(FieldMatch As Integer,
                            intLastDataRow As Integer,
                            strTextLabel As String,
                            strFieldValue As String,
                            ByRef blnFound As Boolean)

        ' The check-all box and the grid are refreshed only when FieldMatch is 0.
        If FieldMatch = 0 Then
            SyncCheckAllState()
            ValidateConvertedData()
        End If

    End Sub

    Private Sub RefreshGridSafely(sender As System.Object, e As System.EventArgs)

        ' Any exception from ValidateConvertedData is discarded and nothing is shown to the user.
        Try
            ValidateConvertedData()
        Catch ex As Exception
        End Try

    End Sub

    'Sets the pay group column of every row to the value selected in the list.
    Private Sub ApplyPayGroupToAllRows(sender As System.Object, e As System.EventArgs)

        ' With nothing selected, the pay groups are left unchanged.
        If Me.cboSetAllPayGroupsTo.SelectedIndex <> -1 Then

            Dim intLastDataRow As Integer = Me.UctGridConvertedData.usrRows.Count - 1

            For irow As Integer = 0 To intLastDataRow

                'Set the pay group for each row to the value selected in the list.
                Me.UctGridConvertedData(5, irow).Value = Me.cboSetAllPayGroupsTo.Text

            Next

        End If

    End Sub

    Private Sub MarkRegisterRows(sender As System.Object, e As System.EventArgs)

        'Find the last row.
        Dim intLastDataRow As Integer = Me.UctGridConvertedData.usrRows.Count - 1
        Dim i As Integer = 0

        For i = 0 To intLastDataRow

            ' Register rows are recognised only by column 0 having the same back colour as
            ' _lblRegister.
            If UctGridConvertedData(0, i).BackColour = Me._lblRegister.BackColor Then
                UctGridConvertedData(0, i).Value = DirectCast(GetSelBlueCheckBox(Me), CheckBox).Checked
            End If

        Next

    End Sub

    ''' <summary>
    ''' Step one for a file: fills the unconverted grid from the file. A delimited text file is
    ''' split with the chosen delimiter; any other file is read as XML by TryLoadDataFile, which
    ''' leaves its records in _currentFileName joined by its own separators. The first line gives
    ''' the column headings, each shown with its column number, which the mapping step refers to.
    ''' Returns False, with a message, when the file holds no data lines.
    ''' </summary>
    Private Function ParseImportFile() As Boolean
        Dim lines() As String
        Dim delimiter As String
        Dim headings() As String
        Dim fields() As String
        Dim values() As Object
        Dim lineIndex As Integer
        Dim columnIndex As Integer

        If Me.cboDataFormat.Text = CStr(GetResourceItem(348472)) Then
            ' Delimited text, as read from the file in step one.
            If Me.rdoTabDelimitation.Checked Then
                delimiter = vbTab
            ElseIf Me.rdoSemicolonDelimitation.Checked Then
                delimiter = ";"
            ElseIf Me.rdoSpaceDelimitation.Checked Then
                delimiter = " "
            ElseIf Me.rdoOtherDelimitation.Checked AndAlso Me.txtOtherDelimitation.Text <> "" Then
                delimiter = Me.txtOtherDelimitation.Text
            Else
                delimiter = ","
            End If
            lines = _currentFileName.Split(New String() {vbCrLf, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Else
            If Not TryLoadDataFile() Then Return False
            delimiter = CStr(GetResourceItem(12144))
            lines = _currentFileName.Split(New String() {CStr(GetResourceItem(4824))}, StringSplitOptions.RemoveEmptyEntries)
        End If

        If lines.Length < 2 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceItem(27088)), MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        uctGridUnconvertedData.usrRows.Clear()
        uctGridUnconvertedData.usrColumns.Clear()

        headings = SplitImportLine(lines(0), delimiter)
        For columnIndex = 0 To headings.Length - 1
            uctGridUnconvertedData.usrColumns.Add(100, CStr(columnIndex + 1) & " " & headings(columnIndex), uctGrid.enumType.TEXT, True, Nothing)
        Next

        For lineIndex = 1 To lines.Length - 1
            fields = SplitImportLine(lines(lineIndex), delimiter)
            ' Every row gets one value per heading; short lines are padded, long ones cut.
            values = New Object(headings.Length - 1) {}
            For columnIndex = 0 To headings.Length - 1
                values(columnIndex) = GetArrayItemOrEmpty(fields, columnIndex)
            Next
            uctGridUnconvertedData.usrRows.Add(Nothing, values)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Splits one line of the import file and takes the surrounding quotes off each field.
    ''' </summary>
    Private Shared Function SplitImportLine(ByVal line As String, ByVal delimiter As String) As String()
        Dim fields() As String = line.Split(New String() {delimiter}, StringSplitOptions.None)
        For index As Integer = 0 To fields.Length - 1
            fields(index) = fields(index).Trim()
            If fields(index).Length >= 2 AndAlso fields(index).StartsWith("""") AndAlso fields(index).EndsWith("""") Then
                fields(index) = fields(index).Substring(1, fields(index).Length - 2)
            End If
        Next
        Return fields
    End Function

    ''' <summary>
    ''' Step two: rebuilds the converted grid from the unconverted one with the column numbers
    ''' chosen in the mapping step (1 is the first column, 0 leaves a field empty). The card
    ''' status column goes into column 6, which is shown only for file imports. Each row is matched
    ''' to the roster by payroll code or by name, as chosen in step one; a match is listed as an
    ''' update (last column True), anything else as new staff.
    ''' </summary>
    Private Sub RefreshConvertedData()
        Dim rowIndex As Integer
        Dim surname As String
        Dim givenNames As String
        Dim payrollCode As String
        Dim rateText As String
        Dim rate As Single
        Dim staffIndex As Integer
        Dim newStaff As clStaff.Entry

        UctGridConvertedData.usrRows.Clear()

        For rowIndex = 0 To uctGridUnconvertedData.usrRows.Count - 1
            surname = MappedCellText(nudSurnameMappings, rowIndex)
            givenNames = MappedCellText(nudGivenNamesMappings, rowIndex)
            ' Lines with neither name, such as trailing totals, are left out.
            If surname = "" AndAlso givenNames = "" Then Continue For

            payrollCode = MappedCellText(nudPayrollCodeMappings, rowIndex)
            rateText = MappedCellText(nudRateMappings, rowIndex)
            If Not Single.TryParse(rateText, rate) Then rate = 0

            If rdoPayrollCode.Checked Then
                staffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(_staffList, LookupKey, payrollCode, False, False, False)
            Else
                newStaff = New clStaff.Entry
                newStaff.Surname = surname
                newStaff.FirstName = givenNames
                staffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(GetCurrentUsername(), _staffList, newStaff.FullName(False, False, False, False), False, False, False, _comodMain.IsPayroll(), LookupKey, False)
            End If

            UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, surname, givenNames, rate,
                                                                    MappedCellText(nudDOBMappings, rowIndex),
                                                                    MappedCellText(nudPayGroupMappings, rowIndex),
                                                                    MappedCellText(nudCardStatusMappings, rowIndex),
                                                                    payrollCode,
                                                                    MappedCellText(nudEmailMappings, rowIndex),
                                                                    MappedCellText(nudMobileMappings, rowIndex),
                                                                    MappedCellText(nudGenderColumnMappings, rowIndex),
                                                                    MappedCellText(nudStartDateColumnMappings, rowIndex),
                                                                    staffIndex <> -1})
        Next
    End Sub

    ''' <summary>
    ''' The text of the unconverted cell in the column a mapping box names, or "" when the box is
    ''' 0 or names a column the file does not have.
    ''' </summary>
    Private Function MappedCellText(ByVal mapping As NumericUpDown, ByVal rowIndex As Integer) As String
        Dim columnIndex As Integer = CInt(mapping.Value) - 1
        If columnIndex < 0 OrElse columnIndex >= uctGridUnconvertedData.usrColumns.Count Then Return ""
        Dim value As Object = uctGridUnconvertedData(columnIndex, rowIndex).Value
        If value Is Nothing Then Return ""
        Return value.ToString().Trim()
    End Function

End Class
End Namespace

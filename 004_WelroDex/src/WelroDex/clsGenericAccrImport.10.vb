' Converts an XML timesheet file into a delimited text file written next to it, and also holds
' small wrappers that take loosely typed objects and cast them to grid, collection and
' string-table calls. MakeCSVGuildFromTABS loads the XML, derives the output name, and then walks
' each row element and each of its column elements. Each column becomes one output record, built
' from fixed string-table pieces plus values read by tag name. The whole text is built in memory
' and saved only once, at the end.
Imports System.Xml
Imports C1.Win.C1FlexGrid
Imports WelroDex.MessageBox


Namespace WelroDex
Partial Public Class clsGenericAccrImport

    ''' <summary>
    ''' Returns False in two ways. If loading fails, it shows a message box and returns at once,
    ''' leaving ErrorMsg and NewFileName unset. If a later step throws, it sets ErrorMsg, writes
    ''' nothing, and the old output file has already been deleted.
    ''' </summary>
    Public Shared Function MakeCSVGuildFromTABS(Form As Object, FileName As String, ByRef NewFileName As String, ByRef ErrorMsg As String) As Boolean
        Dim U As Utils
        Dim doc As XmlDocument
        Dim Result As Boolean
        Dim output As String

        Dim SheetDate As DateTime
        Dim ColumnMapping() As String
        Dim Rowcount As Integer
        Dim RowID As Integer
        Dim EmpID As String
        Dim aNode As XmlNode
        Dim ColCount As Integer
        Dim CurCol As Integer

        Dim sht_recs As XmlElement
        Dim col_name As XmlNodeList
        Dim ColHeading As String
        Dim ColOut As String
        Dim MapLen As Integer
        Dim col As Integer
        Dim col_recs As XmlNodeList
        Dim dat As String
        Dim HeadingRecs As XmlNodeList
        Dim ColProps As XmlNodeList
        Dim ColPropValue As String
        Dim IsImport As Boolean
        Dim IsDoubleImport As Boolean
        Dim ImportColumns As XmlNodeList
        Dim EmpImportTag As String
        Dim IsExport As Boolean
        Dim IsDoubleExport As Boolean
        Dim ExportColumns As XmlNodeList
        Dim ExportTag As String
        Dim colFName As XmlNodeList
        Dim EmpFName As String
        Dim colLName As XmlNodeList
        Dim EmpLName As String
        Dim SaveDat As String

        output = ""
        U = New Utils
        doc = New XmlDocument
        ' With no resolver, XmlDocument does not fetch external DTDs or entities while it parses.
        doc.XmlResolver = Nothing

        Result = True

        Try
            LoadXmlFile(doc, FileName)
        Catch ex As Exception
            modMessageBox.Show(Nothing, StringTable.StringTable.GetMessageText(26248) & CStr(GetExceptionMessage(ex)), StringTable.StringTable.GetMessageText(26294))
            Return False
        End Try

        ' Keeps the file name minus its last four characters, which removes a dot and a
        ' three-letter extension, then appends a string-table suffix to form the output name.
        NewFileName = CStr(SubstringRange(FileName, 1, GetTextLength(FileName) - 4))
        NewFileName = CStr(ConcatTwoTexts(NewFileName, StringTable.StringTable.GetMessageText(26342)))

        ' Errors from the delete are ignored, so a missing earlier output file does not stop the
        ' conversion.
        Try
            DeleteFile(NewFileName)
        Catch ex As Exception
        End Try

        Try
            ' Output starts with a string-table header line, and every record is appended after
            ' it.
            output = StringTable.StringTable.GetMessageText(26354)

            ' The sheet date comes from an attribute on the second document-level child. All rows
            ' are read from this same node.
            SheetDate = ParseDate(GetXmlNodeValue(GetXmlNamedItem(GetXmlAttributes(GetXmlNodeAt(doc.ChildNodes, 1)), StringTable.StringTable.GetMessageText(26658))))

            ' These five tag names are read from every column element, in this order. Each one
            ' adds one field to the record.
            ColumnMapping = New String() {StringTable.StringTable.GetMessageText(26678), StringTable.StringTable.GetMessageText(25432), StringTable.StringTable.GetMessageText(26706), StringTable.StringTable.GetMessageText(26730), StringTable.StringTable.GetMessageText(26750)}

            ' The count is one less than the number of children, and the loop starts at 1, so
            ' child 0 is never read. For example, 4 children give rows 1 to 3.
            Rowcount = CType(GetXmlChildNodes(GetXmlNodeAt(doc.ChildNodes, 1)), XmlNodeList).Count - 1

            For RowID = 1 To Rowcount

                ' The employee id is the inner text of the first element with this tag anywhere
                ' inside the row. Every column record of the row reuses it.
                EmpID = CStr(GetXmlInnerText(CType(GetXmlNodeAt(CType(GetXmlChildNodes(doc), XmlNodeList)(1).ChildNodes, RowID), XmlElement).GetElementsByTagName(StringTable.StringTable.GetMessageText(26774))(0)))

                aNode = CType(GetXmlChildNodes(doc), XmlNodeList)(1).ChildNodes(RowID)
                ' Column indexing also starts at 1, so the row's first child, which holds the id,
                ' does not produce a record of its own.
                ColCount = CType(GetXmlChildNodes(aNode), XmlNodeList).Count - 1

                For CurCol = 1 To ColCount

                    sht_recs = CType(aNode.ChildNodes(CurCol), XmlElement)

                    col_name = CType(FindXmlElementsByTag(sht_recs, StringTable.StringTable.GetMessageText(26790)), XmlNodeList)
                    ColHeading = ""
                    If GetXmlNodeListCount(col_name) > 0 Then
                        ' Removes every occurrence of the same text that ColOut places around its
                        ' fields, so a heading cannot break that wrapping.
                        ColHeading = CType(GetXmlNodeAt(col_name, 0), XmlNode).InnerText.Replace(StringTable.StringTable.GetMessageText(7064), "")
                    End If

                    ColOut = CStr(ConcatTextArray(New String() {StringTable.StringTable.GetMessageText(7064), EmpID, StringTable.StringTable.GetMessageText(12144), ColHeading, StringTable.StringTable.GetMessageText(7064)}))

                    MapLen = ColumnMapping.Length - 1
                    ' A tag that is missing gives an empty value, not a skipped field, so every
                    ' record has the same number of fields.
                    For col = 0 To MapLen
                        col_recs = CType(FindXmlElementsByTag(sht_recs, ColumnMapping(col)), XmlNodeList)
                        dat = ""
                        If col_recs.Count > 0 Then
                            dat = CStr(ReplaceText(GetXmlInnerText(col_recs(0)), StringTable.StringTable.GetMessageText(7064), ""))
                        End If
                        ColOut = CStr(ConcatFourTexts(ColOut, StringTable.StringTable.GetMessageText(26814), dat, StringTable.StringTable.GetMessageText(7064)))
                    Next

                    HeadingRecs = sht_recs.GetElementsByTagName(StringTable.StringTable.GetMessageText(26822))
                    ' Each column starts a new record with the 4824 text. If the heading element's
                    ' text equals string 26854, the record ends with an extra field holding
                    ' yesterday's date in the 12760 format. Otherwise it ends with the 26892 text.
                    If GetXmlNodeListCount(HeadingRecs) > 0 AndAlso CStr(GetXmlInnerText(GetXmlNodeAt(HeadingRecs, 0))) = StringTable.StringTable.GetMessageText(26854) Then
                        output = CStr(ConcatTextArray(New String() {output, StringTable.StringTable.GetMessageText(4824), ColOut, StringTable.StringTable.GetMessageText(26878), CStr(FormatValue(Now.AddDays(-1), StringTable.StringTable.GetMessageText(12760))), StringTable.StringTable.GetMessageText(7064)}))
                    Else
                        output = output & StringTable.StringTable.GetMessageText(4824) & ColOut & StringTable.StringTable.GetMessageText(26892)
                    End If

                    ColPropValue = ""
                    ColProps = CType(FindXmlElementsByTag(sht_recs, StringTable.StringTable.GetMessageText(26908)), XmlNodeList)
                    If GetXmlNodeListCount(ColProps) > 0 Then
                        ColPropValue = CStr(GetXmlInnerText(GetXmlNodeAt(ColProps, 0)))
                    End If

                    IsDoubleImport = True
                    IsImport = False
                    ImportColumns = CType(FindXmlElementsByTag(sht_recs, StringTable.StringTable.GetMessageText(26930)), XmlNodeList)
                    If GetXmlNodeListCount(ImportColumns) > 0 Then
                        EmpImportTag = CStr(GetXmlInnerText(ImportColumns(0)))
                        If EmpImportTag = StringTable.StringTable.GetMessageText(12138) Then
                            IsImport = True
                        ElseIf CompareTextValues(EmpImportTag, StringTable.StringTable.GetMessageText(12132), False) = 0 Then
                            IsDoubleImport = False
                            IsImport = True
                        End If
                    End If

                    ' Works the same way as the import flags, but both tests here use
                    ' CompareTextValues.
                    IsDoubleExport = True
                    IsExport = False
                    ExportColumns = CType(FindXmlElementsByTag(sht_recs, StringTable.StringTable.GetMessageText(26958)), XmlNodeList)
                    If GetXmlNodeListCount(ExportColumns) > 0 Then
                        ExportTag = CStr(GetXmlInnerText(ExportColumns(0)))
                        If CompareTextValues(ExportTag, StringTable.StringTable.GetMessageText(12138), False) = 0 Then
                            IsExport = True
                        ElseIf CompareTextValues(ExportTag, StringTable.StringTable.GetMessageText(12132), False) = 0 Then
                            IsDoubleExport = False
                            IsExport = True
                        End If
                    End If

                    EmpFName = ""
                    colFName = sht_recs.GetElementsByTagName(StringTable.StringTable.GetMessageText(26986))
                    If colFName.Count > 0 Then
                        EmpFName = CStr(GetXmlInnerText(GetXmlNodeAt(colFName, 0)))
                    End If

                    EmpLName = ""
                    colLName = sht_recs.GetElementsByTagName(StringTable.StringTable.GetMessageText(27008))
                    If GetXmlNodeListCount(colLName) > 0 Then
                        EmpLName = CStr(GetXmlInnerText(GetXmlNodeAt(colLName, 0)))
                    End If

                    SaveDat = ""
                    ' Reuses the colLName variable for a third tag. The last name was already
                    ' copied into EmpLName, so nothing is lost.
                    colLName = CType(FindXmlElementsByTag(sht_recs, StringTable.StringTable.GetMessageText(27024)), XmlNodeList)
                    If GetXmlNodeListCount(colLName) > 0 Then
                        SaveDat = CStr(GetXmlInnerText(GetXmlNodeAt(colLName, 0)))
                    End If

                    ' Appends the import and export flags, then the quoted property value, first
                    ' name, last name and saved data, with the sheet date last, separated by
                    ' string 21468.
                    output = CStr(ConcatThree(output, StringTable.StringTable.GetMessageText(26814), If(IsImport, If(IsDoubleImport, StringTable.StringTable.GetMessageText(12138), StringTable.StringTable.GetMessageText(12132)), StringTable.StringTable.GetMessageText(4832))))
                    output = output & If(IsExport, If(IsDoubleExport, StringTable.StringTable.GetMessageText(12138), StringTable.StringTable.GetMessageText(12132)), StringTable.StringTable.GetMessageText(4832))
                    output = output & StringTable.StringTable.GetMessageText(27042) & CStr(QuoteText(U, ColPropValue)) & StringTable.StringTable.GetMessageText(21468) & CStr(QuoteText(U, EmpFName))
                    output = CStr(ConcatTextArray(New String() {output, StringTable.StringTable.GetMessageText(21468), U.Dquote(EmpLName), StringTable.StringTable.GetMessageText(21468), CStr(QuoteText(U, SaveDat))}))
                    output = CStr(ConcatThree(output, StringTable.StringTable.GetMessageText(21468), U.Dquote(SheetDate.ToString(StringTable.StringTable.GetMessageText(27050)))))

                Next

                aNode = Nothing

            Next

            ' The whole output is written in one save, after every row has been built.
            U.SaveTofile(CType(Form, System.Windows.Forms.Form), NewFileName, output, False)

        Catch ex As Exception
            ErrorMsg = CStr(ConcatTwoTexts(StringTable.StringTable.GetMessageText(27088), GetExceptionMessage(ex)))
            Result = False
        End Try

        Return Result

    End Function

    ''' <summary>
    ''' The object must be a SortedList of string to lists of clsGenericAccrualInfo. Any other type
    ''' throws InvalidCastException, as with every wrapper below.
    ''' </summary>
    Friend Shared Sub ClearAccrualList(list As Object)
        CType(list, SortedList(Of String, List(Of clsGenericAccrImport.clsGenericAccrualInfo))).Clear()
    End Sub

    ''' <summary>
    ''' Sets how many leading columns the grid keeps fixed.
    ''' </summary>
    Friend Shared Sub SetColumnFixedCount(columns As Object, count As Integer)
        CType(columns, ColumnCollection).Fixed = count
    End Sub

    Friend Shared Function GetGridRows(grid As Object) As Object
        Return CType(grid, C1FlexGridBase).Rows
    End Function

    ''' <summary>
    ''' Sets how many leading rows the grid keeps fixed.
    ''' </summary>
    Friend Shared Sub SetRowFixedCount(rows As Object, count As Integer)
        CType(rows, RowCollection).Fixed = count
    End Sub

    ''' <summary>
    ''' Returns the enum's values as an Array boxed as Object.
    ''' </summary>
    Friend Shared Function GetEnumValues(enumType As Type) As Object
        Return [Enum].GetValues(enumType)
    End Function

    Friend Shared Function LookupString(id As Integer) As Object
        Return StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Each argument goes through CStr, so Nothing adds an empty string.
    ''' </summary>
    Friend Shared Function ConcatThree(first As Object, second As Object, third As Object) As Object
        Return CStr(first) & CStr(second) & CStr(third)
    End Function

    ''' <summary>
    ''' Returns the next file number not in use by the VB file I/O functions.
    ''' </summary>
    Friend Shared Function GetFreeFileNumber() As Integer
        Return FreeFile()
    End Function

    ''' <summary>
    ''' Fills the grid from the file at path, using the given FileFormatEnum.
    ''' </summary>
    Friend Shared Sub LoadGridFromFile(grid As Object, path As Object, format As FileFormatEnum)
        CType(grid, C1FlexGridBase).LoadGrid(CStr(path), format)
    End Sub

    Friend Shared Function GetGridFromXmlFile(path As Object) As Object
        Return GetC1GridFromXmlFile(CStr(path))
    End Function

    Friend Shared Function GetRowCount(rows As Object) As Integer
        Return CType(rows, RowCollection).Count
    End Function

    Friend Shared Function GetColumnCount(columns As Object) As Integer
        Return CType(columns, ColumnCollection).Count
    End Function

    ''' <summary>
    ''' Reads the cell at the row and column index. Fixed rows and columns are part of that
    ''' indexing.
    ''' </summary>
    Friend Shared Function GetCellValue(grid As Object, row As Integer, col As Integer) As Object
        Return CType(grid, C1FlexGridBase).Item(row, col)
    End Function

    ''' <summary>
    ''' CBool throws if the value cannot be converted to a Boolean.
    ''' </summary>
    Friend Shared Function ToBool(value As Object) As Boolean
        Return CBool(value)
    End Function

    ''' <summary>
    ''' Writes value into the cell at the row and column index, with the same indexing as
    ''' GetCellValue.
    ''' </summary>
    Friend Shared Sub SetCellValue(grid As Object, row As Integer, col As Integer, value As Object)
        CType(grid, C1FlexGridBase).Item(row, col) = value
    End Sub

    Friend Shared Sub SetGridVisualStyle(grid As Object, style As VisualStyle)
        CType(grid, C1FlexGridBase).VisualStyle = style
    End Sub

End Class
End Namespace

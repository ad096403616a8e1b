' Turns data between shapes for display and export: a DataSet's tables into one combined table, an
' object into a DataSet through XML serialization, a FlexGrid cell range into tab-delimited text,
' and a drive letter into volume details from the Windows API. Each routine works alone, reads
' only its arguments, and keeps no state of its own in the class, so they can be called in any
' order. JoinTablesInDataSet relies on CopyRowsWithChildren, and MakeDTFromObject2 relies on
' MakeListOfColumns.
Imports System.Net.Mail
Imports System.StringComparer
Imports Microsoft.VisualBasic.Devices
Imports System.IO
Imports System.Data.SqlClient
Imports System.ServiceModel.Channels

Namespace WelroDex
    Partial Public Class Utils

        Public Function JoinTablesInDataSet(ByVal thisobject As DataSet) As DataTable
            Dim dtOtherTable As DataTable
            Dim dt As DataTable
            Dim nOtherTables As Integer
            Dim nCreatedTable As Integer
            Dim sColname As String
            Dim dc As DataColumn

            dt = New DataTable
            For Each thistable As DataTable In thisobject.Tables
                'First get the unique column names
                For Each dc In thistable.Columns
                    sColname = thistable.TableName + "_" + dc.ToString
                    sColname = dc.ToString
                    If dt.Columns.Contains(sColname) = False Then
                        dt.Columns.Add(sColname, dc.DataType)
                    End If
                Next
            Next

            ' The column schema built just above is replaced here, so the result starts with the
            ' first table's schema and rows.
            dt = thisobject.Tables(0).Copy

            For nOtherTables = 1 To thisobject.Tables.Count - 1
                dtOtherTable = thisobject.Tables(nOtherTables)
                ' Merging changes the caller's DataSet, because the rows and any missing columns
                ' of every later table are added into Tables(0) itself, not into dt.
                thisobject.Tables(0).Merge(dtOtherTable, True, MissingSchemaAction.Add)
            Next

            CopyRowsWithChildren(dt, thisobject.Tables(0))

            Dim dr As DataRow
            Dim newdr As DataRow

            Dim aCol As Integer
            Dim strColName As String
            ' Each row of every table, the first included, adds one new row to dt. That row's
            ' values are filled only where dt has a column named TableName_Column, so for table
            ' "Orders" with column "Id" only a column "Orders_Id" is filled, and the rest stay
            ' DBNull.
            For nCreatedTable = 0 To thisobject.Tables.Count - 1
                Dim dtSecondTable As DataTable
                dtSecondTable = thisobject.Tables(nCreatedTable)
                For Each dr In dtSecondTable.Rows
                    newdr = dt.NewRow
                    dt.Rows.Add(newdr)
                    For aCol = 0 To dtSecondTable.Columns.Count - 1
                        strColName = dtSecondTable.TableName + "_" + dtSecondTable.Columns(aCol).ToString
                        If dt.Columns.Contains(strColName) Then
                            newdr(strColName) = dr(dtSecondTable.Columns(aCol).ColumnName)
                        End If
                    Next
                Next
            Next
            Return dt
        End Function

        Public Function MakeDTFromObject(ByVal thisobject As Object) As DataSet
            'This serializes an object 
            'in a WYSIWYG fashion
            Dim xmlM As System.Xml.Serialization.XmlSerializer
            Dim aMemStream As MemoryStream
            xmlM = New System.Xml.Serialization.XmlSerializer(thisobject.GetType)
            aMemStream = New MemoryStream
            ' XmlSerializer needs the object's runtime type to have a public parameterless
            ' constructor, and it writes only public read/write members, so the DataSet shows only
            ' those.
            xmlM.Serialize(aMemStream, thisobject)


            Dim ds As DataSet
            ds = New DataSet("System.Runtime.Serialization")
            ' Serialize leaves the stream at its end, so without this rewind ReadXml would find no
            ' data.
            aMemStream.Position = 0    'Move to the top of the stream
            ' ReadXml infers the schema from the XML, so nested elements become separate related
            ' tables rather than one flat table.
            ds.ReadXml(aMemStream)
            aMemStream.Close()
            Return ds
        End Function

        Public Function MakeDTFromObject2(ThisObject As Object) As DataTable
            'The intent here is to write a routine that will 
            'a create a normalized table from an object
            'A real brain bender
            'Create a list which will give the column names
            Dim lstColsInfo As List(Of clDtColInfo)
            lstColsInfo = New List(Of clDtColInfo)

            Dim dt As DataTable
            dt = Nothing
            Dim lstCols As List(Of String)

            ' MakeListOfColumns fills lstColsInfo through the parameter. The returned string list
            ' is not used afterwards.
            lstCols = MakeListOfColumns(ThisObject, lstColsInfo, "")
            ' An object that produces no column info gives Nothing rather than an empty table.
            If lstColsInfo.Count <= 0 Then
                Return Nothing
            End If
            dt = New DataTable                  'Create a new table
            Dim n As Integer
            For n = 0 To lstColsInfo.Count - 1
                ' A name already in the table is made unique by adding "_" and the list index, so
                ' a second "Id" at index 3 becomes "Id_3".
                If dt.Columns.IndexOf(lstColsInfo(n).Name) >= 0 Then
                    dt.Columns.Add((lstColsInfo(n).Name + "_") & n.ToString, lstColsInfo(n).ColType)
                    Continue For
                End If
                dt.Columns.Add(lstColsInfo(n).Name, lstColsInfo(n).ColType)
            Next


            Return Nothing
        End Function

        Public Function CopyGridtoCB(grdlist As C1.Win.C1FlexGrid.C1FlexGrid, Row1 As Integer, Row2 As Integer,
                                     Col1 As Integer, Col2 As Integer,
                                     Optional IncludeHeaders As Boolean = True,
                                     Optional ShowHidden As Boolean = False) As String

            Dim Column As Integer
            Dim Row As Integer
            Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
            Dim line As String
            Dim hdr As String
            Dim HdrRow As Integer
            Dim HdrCol As Integer
            Dim totallines As String
            Dim aStr As String
            Dim HdrStr As String
            Dim bFirstLine As Boolean = True

            line = ""
            totallines = ""
            grid = grdlist
            line = ""
            hdr = ""

            'Add Headers
            If IncludeHeaders Then
                ' Header text comes from the grid's fixed rows, and each one is written as its own
                ' tab-separated line ending in a newline.
                For HdrRow = 0 To grid.Rows.Fixed - 1
                    If grid.Rows(HdrRow).Visible = False Then
                        If ShowHidden = False Then Continue For
                    End If
                    For HdrCol = Col1 To Col2
                        ' Hidden columns are skipped unless ShowHidden is set, so headers and data
                        ' leave out the same columns and stay aligned.
                        If grid.Cols(HdrCol).Visible = False Then
                            If ShowHidden = False Then Continue For
                        End If
                        HdrStr = ""
                        If String.IsNullOrEmpty(CStr(grid.GetData(HdrRow, HdrCol))) = False Then
                            HdrStr = CStr(grid.GetData(HdrRow, HdrCol))
                        End If
                        ' Line breaks and tabs would break the row and column layout of the text,
                        ' so each becomes a space and repeated spaces are then collapsed. For
                        ' example "a" & vbCrLf & "b" becomes "a  b" and then "a b".
                        HdrStr = HdrStr.Replace(vbCr, " ")
                        HdrStr = HdrStr.Replace(vbNewLine, " ")
                        HdrStr = HdrStr.Replace(vbLf, " ")
                        HdrStr = HdrStr.Replace(vbTab, " ")
                        While HdrStr.Contains("  ")
                            HdrStr = HdrStr.Replace("  ", " ")
                        End While
                        hdr = hdr & HdrStr
                        If HdrCol < Col2 Then hdr = hdr + vbTab
                    Next
                    hdr = hdr & vbNewLine
                Next
            End If

            'Transfer data to buffer
            For Row = Row1 To Row2
                If grid.Rows(Row).Visible = False Then
                    If ShowHidden = False Then Continue For
                End If
                line = ""
                For Column = Col1 To Col2
                    If grid.Cols(Column).Visible = False Then
                        If ShowHidden = False Then Continue For
                    End If
                    aStr = ""
                    ' Any error while reading or converting a cell is swallowed, so that cell is
                    ' written as an empty field and the copy goes on.
                    Try
                        If grid.GetData(Row, Column) IsNot Nothing Then
                            If IsDBNull(grid.GetData(Row, Column)) = False Then
                                If String.IsNullOrEmpty(CStr(grid.GetData(Row, Column))) = False Then
                                    aStr = CStr(grid.GetData(Row, Column))
                                End If
                                aStr = aStr.Replace(vbCr, " ")
                                aStr = aStr.Replace(vbNewLine, " ")
                                aStr = aStr.Replace(vbLf, " ")
                                aStr = aStr.Replace(vbTab, " ")
                                While aStr.Contains("  ")
                                    aStr = aStr.Replace("  ", " ")
                                End While
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    line = line & aStr
                    If Column < Col2 Then line = line + vbTab
                Next
                ' Rows after the first are preceded by a newline.
                totallines = totallines & If(bFirstLine, "", vbNewLine) & line
                bFirstLine = False
            Next

            'Just before we return the data, insert the headers
            If IncludeHeaders Then totallines = hdr & totallines

            ' The return value is only the text. Nothing in this function puts it on the
            ' clipboard.
            CopyGridtoCB = totallines
        End Function

        Public Function DriveInformation(ByVal sDrive As String) As Object
            Dim lSerial As Long
            Dim sVolName As String
            Dim sFileSysName As String
            Dim strInfo() As String

            ' The API writes C strings into these buffers, so they are filled with null characters
            ' in advance, and the text is later cut at the first null.
            sVolName = New String(ControlChars.NullChar, 255)
            sFileSysName = New String(ControlChars.NullChar, 255)

            ' The array has indices 0 to 4, and only 1 to 3 are filled, so 0 and 4 stay Nothing.
            ReDim strInfo(4)

            ' Only the first character is kept and made a root path, so "C", "C:" and "C:\Data"
            ' all become "C:\".
            sDrive = Left(sDrive, 1) & ":\"

            ' A return of zero means the volume could not be read, for example an empty or missing
            ' drive, and the caller then gets Nothing instead of the array.
            If GetVolumeInformationA(
                sDrive, sVolName, 255, lSerial, 0, 0,
                sFileSysName, 255) = 0 Then

                Return Nothing
            End If

            strInfo(1) = "Volume Name: " & Left(sVolName, InStr(1, sVolName, vbNullChar) - 1)

            strInfo(2) = "File System Name: " & Left(sFileSysName, InStr(1, sFileSysName, vbNullChar) - 1)

            ' Str puts a leading space before a positive number, which Trim takes off.
            strInfo(3) = "Serial Number: " & Trim(Str(lSerial))

            Return strInfo
        End Function
        Public Sub Test()
            ' The result is thrown away, so this only runs the API call on drive C.
            DriveInformation("C")
        End Sub
        Public Function FileExists(ByVal Filename As String) As Boolean
            ' File.Exists returns False rather than throwing for a null, empty or invalid path,
            ' for a directory, and when access is denied.
            Return (IO.File.Exists(Filename))
        End Function
    End Class
End Namespace

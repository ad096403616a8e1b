' Walks an XML tree and copies each "Table1" record whose parent is
' "LTD2_x005F_Update_x005F_Numbers_x005F_Select" into a new row of the shared _flexGrid. It also
' converts an .xlsb workbook to .xlsx through Excel automation. Process recurses depth-first, logs
' element names and node types to the console, and hands every Table1 element to
' ImportAccrualRows, which adds one grid row and places each field's text in a column. This code
' only ever grows the grid's rows and columns, so repeated imports pile up in _flexGrid.
' ConvertXLSBtoXLSX stands alone and reports failure through its return value and ErrorMsg.
Imports System.Xml
Imports System.IO
Imports System.Runtime.InteropServices
Imports WelroDex.clsGeneralFunctions
Imports WelroDex.clsXLFiles
Imports WelroDex.clsDatabaseTransfers

Namespace WelroDex
Partial Public Class clsGenericAccrImport



    ''' <summary>
    ''' Starts the recursive walk at depth zero.
    ''' </summary>
    Private Shared Sub Process(ByVal node As XmlNode)
        Process(node, 0)
    End Sub

    Private Shared Sub Process(ByVal node As XmlNode, ByVal level As Integer)
        Dim child As XmlNode
        If node.NodeType = XmlNodeType.Element Then
            Console.WriteLine(node.Name)
            If node.Name = "Table1" Then
                ImportAccrualRows(node)
            End If
        End If

        ' Indents by level+1 spaces so the console output shows tree depth.
        Console.WriteLine("{0}Type:{1}", "".PadLeft(level + 1), node.NodeType)
        ' Lets pending window messages run during long walks.
        Application.DoEvents()

        ' Each child is visited one level deeper, including the children of a Table1 that was just
        ' imported.
        For Each child In node.ChildNodes
            If child.Name = "LTD2_x005F_Update_x005F_Numbers_x005F_Select" Or True Then
                Process(child, level + 1)
            End If
        Next

    End Sub


    Private Shared Sub ImportAccrualRows(aNode As XmlNode)
        Dim rowUsed As Integer
        Dim child As XmlNode
        Dim intFieldNo As Integer
        Dim lastFieldNo As Integer
        Dim strCaption As String
        Dim firstChild As XmlNode

        Try

            ' Table1 nodes with no parent or another parent are skipped and leave the grid
            ' unchanged.
            If aNode.ParentNode Is Nothing Then
                'top level node
            Else
                If aNode.ParentNode.Name = "LTD2_x005F_Update_x005F_Numbers_x005F_Select" Then
                    'xml first level node
                    _flexGrid.Rows.Count = _flexGrid.Rows.Count + 1

                    ' Widens the grid to at least the child count before any column is chosen.
                    If aNode.ChildNodes.Count > _flexGrid.Cols.Count Then
                        _flexGrid.Cols.Count = aNode.ChildNodes.Count
                    End If
                    rowUsed = 0
                    lastFieldNo = 0
                    For Each child In aNode.ChildNodes
                        ' For example, the children <A FieldNo="3">, <B Other="y"> and <C> go to
                        ' columns 3, 4 (last+1) and 2 (running element count), because a child
                        ' without attributes neither uses nor updates lastFieldNo.
                        intFieldNo = rowUsed
                        If child.NodeType = XmlNodeType.Element Then
                            If child.Attributes.Count > 0 Then
                                If child.Attributes(0).Name = "FieldNo" Then
                                    ' A non-numeric FieldNo throws here, and the outer handler
                                    ' passes it on to the caller.
                                    intFieldNo = CInt(child.Attributes(0).Value)
                                    If intFieldNo > _flexGrid.Cols.Count - 1 Then
                                        _flexGrid.Cols.Count = intFieldNo + 1
                                    End If
                                    lastFieldNo = intFieldNo
                                Else
                                    intFieldNo = lastFieldNo + 1
                                    If intFieldNo > _flexGrid.Cols.Count - 1 Then
                                        _flexGrid.Cols.Count = intFieldNo + 1
                                    End If
                                    lastFieldNo = intFieldNo
                                End If
                            End If

                            ' Only the first child's text goes into the cell, and an element with
                            ' no content leaves the cell untouched.
                            If child.HasChildNodes Then
                                firstChild = child.FirstChild
                                strCaption = ""
                                Try
                                    strCaption = firstChild.InnerText
                                Catch ex As Exception
                                End Try
                                _flexGrid.SetData(_flexGrid.Rows.Count - 1, intFieldNo, strCaption)
                            End If
                            rowUsed += 1
                        End If
                    Next

                End If
            End If
        Catch ex As Exception
            ' Rethrows with the original stack trace intact.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' On success returns True with ToFileName set to the .xlsx path; otherwise returns False with
    ''' the exception message in ErrorMsg.
    ''' </summary>
    Public Shared Function ConvertXLSBtoXLSX(FromFilename As String, ByRef ToFileName As String, ByRef ErrorMsg As String) As Boolean
        Dim retVal As Boolean = False
        ErrorMsg = ""
        Dim objExcelApp As Object
        Try
            Dim fileFormatNum As Integer = 20

            ' Creates a hidden, late-bound Excel instance, so the workbook opened next is
            ' Workbooks(1) below.
            objExcelApp = CreateObject("Excel.Application", "")
            objExcelApp.Visible = False

            objExcelApp.Workbooks.Open(FromFilename)
            ' The search ignores case, so "book.xlsb" or "book.XLSB" becomes "book.xlsx". If ".xlsb" is
            ' absent, the length becomes -1, Mid throws, and the function returns False with that
            ' message.
            ToFileName = Mid(ToFileName, 1, InStrRev(ToFileName, ".xlsb", -1, CompareMethod.Text) - 1) & ".xlsx"

            ' Removes any existing target first and ignores failures, leaving SaveAs to report a
            ' real problem.
            Try
                File.Delete(ToFileName)
            Catch ex As Exception
            End Try

            objExcelApp.Workbooks(1).SaveAs(ToFileName, fileFormatNum)

            ' Closes the workbook without saving again, then quits Excel before the COM reference
            ' is released.
            objExcelApp.Workbooks(1).Close(False)
            objExcelApp.Quit()

            Try
                Try
                    ' Releasing the reference and forcing a collection lets the Excel process end;
                    ' release errors are swallowed.
                    Marshal.ReleaseComObject(objExcelApp)
                    objExcelApp = Nothing
                Catch ex As Exception
                    objExcelApp = Nothing
                End Try
            Finally
                GC.Collect()
            End Try

            retVal = True

        Catch ex As Exception
            ErrorMsg = ex.Message
            retVal = False
        End Try

        Return retVal
    End Function


End Class
End Namespace

' Shows a saved accrual import mapping on the file preview grid by styling the grid cells it
' points to. It looks up the mapping for the current payroll format and pay group batch. It then
' places heading cells according to which layout radio button is checked, and for data-down
' layouts it also places the per-column mapping cells. Last, it places the ID columns and, when
' data does not run down, the accrual info columns on row zero. Mapped column numbers gain one
' before they reach the grid.
Namespace WelroDex
Partial Public Class frmAccrualImportLayout
    Inherits Form

    Private Sub ImportAccrualLayout()
        Dim objFileDetails As clsGenericAccrImport.clsFileMapping
        Dim iFirstHeadingCol As Integer
        Dim iLastHeadingCol As Integer
        Dim iRowCounter As Integer
        Dim iInfoCount As Integer
        Dim iMapCounter As Integer
        Dim iMapCount As Integer
        Dim objMapCols As clsGenericAccrImport.ColCodePair
        Dim strColName As String
        Dim iFoundCol As Integer
        Dim iFoundRow As Integer
        Dim iMapCol As Integer
        Dim iMapRow As Integer
        Dim iIDCol As Integer
        Dim iIDRow As Integer
        Dim iInfoCol As Integer
        Dim iInfoRow As Integer

        objFileDetails = Helpers.ImportHelpers.LookupAccrualMapping(ForPayrollFormat, PayGroupBatch)
        ' Without a saved mapping nothing is styled, and the cursor and IsInitializing are left as
        ' they were, because this exit skips the last two lines.
        If objFileDetails Is Nothing Then Exit Sub

        If rdSdownAcrrualAcross.Checked Then
            For Each objCell As ColumnMapping In SecondLayoutMapping
                ' The first code is styled only when the headings take a single row; each of these
                ' cells goes in column 0, one row below the first or last heading row.
                If objCell.Code = StringTable.StringTable.GetMessageText(313586) AndAlso objFileDetails.FirstRowOfColHeadings = objFileDetails.LastRowOfColHeadings Then
                    StyleLayoutCell(objCell, objFileDetails.FirstRowOfColHeadings + 1, 0)
                ElseIf objCell.Code = StringTable.StringTable.GetMessageText(313658) Then
                    StyleLayoutCell(objCell, objFileDetails.FirstRowOfColHeadings + 1, 0)
                ElseIf objCell.Code = StringTable.StringTable.GetMessageText(313710) Then
                    StyleLayoutCell(objCell, objFileDetails.LastRowOfColHeadings + 1, 0)
                End If
            Next
        ElseIf rdDataDown.Checked Then
            iFirstHeadingCol = 0
            iLastHeadingCol = 0
            ' The two heading columns come from the AccrualInfo entries whose names match these
            ' message texts; a column stays 0 if its entry is absent.
            iInfoCount = objFileDetails.AccrualInfo.Count - 1

            For iRowCounter = 0 To iInfoCount
                If objFileDetails.AccrualInfo(iRowCounter).AccrualName = StringTable.StringTable.GetMessageText(25906) Then
                    iFirstHeadingCol = objFileDetails.AccrualInfo(iRowCounter).ColNum + 1 'Rows in C1 are zero based.
                End If
                If objFileDetails.AccrualInfo(iRowCounter).AccrualName = StringTable.StringTable.GetMessageText(25942) Then
                    iLastHeadingCol = objFileDetails.AccrualInfo(iRowCounter).ColNum + 1
                End If
                ' Stops once both are found, e.g. ColNum 3 and 7 give grid columns 4 and 8.
                If iFirstHeadingCol > 0 And iLastHeadingCol > 0 Then Exit For
            Next

            For Each objCell As ColumnMapping In SecondLayoutMapping
                Select Case objCell.Code
                    Case StringTable.StringTable.GetMessageText(25906)
                        StyleLayoutCell(objCell, objFileDetails.FirstRowOfColHeadings + 1, iFirstHeadingCol)
                    Case StringTable.StringTable.GetMessageText(25942)
                        StyleLayoutCell(objCell, objFileDetails.LastRowOfColHeadings + 1, iLastHeadingCol)
                End Select
            Next

            iMapCount = objFileDetails.AccrualInfo.Count - 1

            ' Starts at index 2, so the first two AccrualInfo entries are not placed here; with
            ' two or fewer entries the loop does not run.
            For iMapCounter = 2 To iMapCount
                objMapCols = objFileDetails.AccrualInfo(iMapCounter)
                strColName = objMapCols.ColName

                For Each objCell As ColumnMapping In ThirdLayoutMapping
                    If objCell.Code = objMapCols.DesignerButtonText Then
                        iFoundCol = objMapCols.ColNum + 1 'Need to +1 at grid assignment.
                        iFoundRow = 0
                        ' Searches the mapped grid column for the entry's column name, starting
                        ' below the first heading row; only a row above 0 is styled, so a name
                        ' that is not found leaves the cell unstyled.
                        iFoundRow = fGreFileView.FindRow(strColName, objFileDetails.FirstRowOfColHeadings + 1, iFoundCol, False, True, False)
                        If iFoundRow > 0 Then
                            StyleLayoutCell(objCell, iFoundRow, iFoundCol)
                        End If
                    End If
                Next

                ' The same search is repeated for LayoutMapping, so matching cells in both mapping
                ' sets get styled.
                For Each objCell As ColumnMapping In LayoutMapping
                    If objCell.Code = objMapCols.DesignerButtonText Then
                        iMapCol = objMapCols.ColNum + 1 'Need to +1 at grid assignment.
                        iMapRow = 0
                        iMapRow = fGreFileView.FindRow(strColName, objFileDetails.FirstRowOfColHeadings + 1, iMapCol, False, True, False)
                        If iMapRow > 0 Then
                            StyleLayoutCell(objCell, iMapRow, iMapCol)
                        End If
                    End If
                Next
            Next
        End If

        ' ID columns go on row 0 whatever layout is chosen, and every cell whose code matches the
        ' button text is styled.
        For Each objIDCol As clsGenericAccrImport.ColCodePair In objFileDetails.IDList
            For Each objCell As ColumnMapping In LayoutMapping
                If objCell.Code = objIDCol.DesignerButtonText Then
                    iIDCol = objIDCol.ColNum + 1
                    iIDRow = 0
                    StyleLayoutCell(objCell, iIDRow, iIDCol)
                End If
            Next
        Next

        ' Outside the data-down layout, every AccrualInfo entry is placed on row 0 of its column
        ' in the third mapping set.
        If Not rdDataDown.Checked Then
            For Each objInfoCol As clsGenericAccrImport.ColCodePair In objFileDetails.AccrualInfo
                For Each objCell As ColumnMapping In ThirdLayoutMapping
                    If objCell.Code = objInfoCol.DesignerButtonText Then
                        iInfoCol = objInfoCol.ColNum + 1
                        iInfoRow = 0
                        StyleLayoutCell(objCell, iInfoRow, iInfoCol)
                    End If
                Next
            Next
        End If

        Me.Cursor = Cursors.Default
        IsInitializing = False
    End Sub
End Class
End Namespace

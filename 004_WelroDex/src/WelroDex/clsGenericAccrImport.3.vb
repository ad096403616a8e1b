' PrepFile copies DataContainer into a new grid with one extra hidden column that holds each row's
' joined text. It then uses that column to find repeated blocks of column headings and hides them,
' along with the rows above each block. In orientation 0 it also hides data rows that lack ID or
' accrual values, and it stores the result in Finalgrid. GetWLStaffCodeFromPayRollCode scans
' StaffList for an entry that matches a payroll code, optional names and the import site. It
' searches entries not flagged by IsEntryTerminated first, then the flagged ones.
Namespace WelroDex
Partial Public Class clsGenericAccrImport


    Public Function PrepFile() As Boolean
        Try

            ' A new grid is built so that DataContainer itself is left unchanged by the hiding
            ' below.
            Dim xSisoTracksOnGrid As New C1.Win.C1FlexGrid.C1FlexGrid

            'Set up a default to show files on a 'growable' grid'
            xSisoTracksOnGrid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
            ' The extra rightmost column holds each row's joined cell text, which serves as a
            ' search key for FindRow.
            xSisoTracksOnGrid.Cols.Count = DataContainer.Cols.Count + 1
            xSisoTracksOnGrid.Rows.Count = DataContainer.Rows.Count
            ' With no fixed rows or columns, every row and column index lines up with
            ' DataContainer's, so mapping row numbers apply directly.
            xSisoTracksOnGrid.Cols.Fixed = 0
            xSisoTracksOnGrid.Rows.Fixed = 0
            xSisoTracksOnGrid.Cols(0).Width = DataContainer.Cols(0).Width

            ' Values, row heights and images are copied cell by cell; column widths are copied
            ' only once, while on the first row.
            For i = 0 To DataContainer.Rows.Count - 1
                xSisoTracksOnGrid.Rows(i).Height = DataContainer.Rows(i).Height
                For j = 0 To DataContainer.Cols.Count - 1
                    'copy width of original tracks columns'
                    If i = 0 Then
                        xSisoTracksOnGrid.Cols(j).Width = DataContainer.Cols(j).Width
                    End If
                    xSisoTracksOnGrid(i, j) = DataContainer(i, j)
                    If DataContainer.GetCellImage(i, j) IsNot Nothing Then
                        xSisoTracksOnGrid.SetCellImage(i, j, DataContainer.GetCellImage(i, j))
                    End If
                Next
                'Add a column on the far right that combines all the column info for each row in the Data Container's rows'
                xSisoTracksOnGrid(i, xSisoTracksOnGrid.Cols.Count - 1) = GetRowAsString(xSisoTracksOnGrid, i, 1, xSisoTracksOnGrid.Cols.Count - 2)
            Next
            ' The key column is hidden so it is never shown to the user.
            xSisoTracksOnGrid.Cols(xSisoTracksOnGrid.Cols.Count - 1).Visible = False

            Dim firstHeadingRow As Integer = fileMapping.FirstRowOfColHeadings
            Dim lastHeadingRow As Integer = fileMapping.LastRowOfColHeadings
            Dim headingRowsAbove As Integer = firstHeadingRow
            ' Both idents join the same column range as the key column, so a full-match search
            ' compares like with like.
            Dim firstHeadingIdent As String = GetRowAsString(xSisoTracksOnGrid, firstHeadingRow, 1, xSisoTracksOnGrid.Cols.Count - 2)
            Dim lastHeadingIdent As String = GetRowAsString(xSisoTracksOnGrid, lastHeadingRow, 1, xSisoTracksOnGrid.Cols.Count - 2)

            'Hide the rows above each repeated block of column headings'
            Dim searchFromRow As Integer = firstHeadingRow
            Dim foundFirstBlock As Boolean = False
            Do
                ' FindRow searches the key column from searchFromRow, case-insensitively, for a
                ' whole-cell match without wrapping, and returns -1 when nothing is found.
                Dim blockStartRow As Integer = xSisoTracksOnGrid.FindRow(firstHeadingIdent, searchFromRow, xSisoTracksOnGrid.Cols.Count - 1, False, True, False)
                Dim blockEndRow As Integer = xSisoTracksOnGrid.FindRow(lastHeadingIdent, searchFromRow, xSisoTracksOnGrid.Cols.Count - 1, False, True, False)
                ' If the last heading row's text is not found, the end is taken from the heading
                ' height. For example, headings in rows 3 to 4 with a block found at row 20 give
                ' an end of 21.
                If blockEndRow < 0 Then
                    blockEndRow = blockStartRow + (lastHeadingRow - firstHeadingRow)
                End If
                ' The loop ends once no further heading block lies at or after searchFromRow.
                If blockStartRow >= 0 And blockStartRow >= searchFromRow And blockEndRow >= searchFromRow Then
                    ' This hides headingRowsAbove rows above each block. The first search starts
                    ' at firstHeadingRow itself, so the first pass hides rows 0 to firstHeadingRow
                    ' - 1. A block at row 20 with 3 rows above hides rows 17 to 19.
                    For k = blockStartRow - headingRowsAbove To blockStartRow - 1
                        xSisoTracksOnGrid.Rows(k).Visible = False
                    Next
                    ' The first block stays visible as the real headings; each later repeat is
                    ' hidden in full.
                    If foundFirstBlock Then
                        For k = blockStartRow To blockEndRow
                            xSisoTracksOnGrid.Rows(k).Visible = False
                        Next
                    Else
                        foundFirstBlock = True
                    End If
                Else
                    Exit Do
                End If
                ' The next search starts just past this block, so the same block is never found
                ' twice.
                searchFromRow = blockEndRow + 1
            Loop While searchFromRow <= xSisoTracksOnGrid.Rows.Count - 1

            ' In orientation 0, each row below the headings is treated as a data record.
            If fileMapping.DataOrientation = 0 Then
                'Hide the rows that have no identity or no accrual data'
                For xRow = lastHeadingRow + 1 To xSisoTracksOnGrid.Rows.Count - 1
                    Dim allAccrualsEmpty As Boolean = True
                    Try
                        ' Accrual entries whose designer button name starts with the column-number
                        ' combo name are skipped and do not count as accrual data. Columns beyond
                        ' the grid are also ignored.
                        For Each xTuple In fileMapping.AccrualInfo
                            Dim icolNum = xTuple.ColNum
                            If Not xTuple.DesignerButtonName.StartsWith(clsMatchingCriteria.GetComboBoxNames(clsMatchingCriteria.CriteriaIDs.ColumNumber)) Then
                                If icolNum <= xSisoTracksOnGrid.Cols.Count - 1 Then
                                    If Not String.IsNullOrEmpty(CStr(xSisoTracksOnGrid(xRow, icolNum))) Then
                                        allAccrualsEmpty = False
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try

                    Dim allIdsEmpty As Boolean = True
                    Try
                        For Each t In fileMapping.IDList
                            Dim windex = t.ColNum
                            If windex <= xSisoTracksOnGrid.Cols.Count - 1 Then
                                If Not String.IsNullOrEmpty(CStr(xSisoTracksOnGrid(xRow, windex))) Then
                                    allIdsEmpty = False
                                    Exit For
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try

                    ' A row is hidden if every ID cell is empty or every accrual cell is empty. A
                    ' row with an ID but no accrual values is therefore hidden.
                    If allIdsEmpty Or allAccrualsEmpty Then
                        xSisoTracksOnGrid.Rows(xRow).Visible = False
                    End If
                Next
                ' Making the heading rows fixed keeps them at the top while the data scrolls.
                xSisoTracksOnGrid.Rows.Fixed = lastHeadingRow + 1
            Else
                ' In other orientations, only the rows above the headings are hidden.
                For ARowOnGrid = 0 To fileMapping.FirstRowOfColHeadings - 1
                    xSisoTracksOnGrid.Rows(ARowOnGrid).Visible = False
                Next
            End If

            ' Finalgrid is set only when every step succeeds; any exception returns False and
            ' leaves Finalgrid as it was.
            Finalgrid = xSisoTracksOnGrid

        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Returns the Code of the first matching staff entry, or an empty string when no entry matches
    ''' in either pass.
    ''' </summary>
    Public Function GetWLStaffCodeFromPayRollCode(PayRollCode As String, Optional Surname As String = "", Optional FirstName As String = "") As String

        Dim xAccountCode As String = ""

        ' This flag marks the pass. While False, only entries with IsEntryTerminated False are
        ' considered; while True, only those with True are considered.
        Dim xAccountFoundBySendFileCriteria As Boolean = False

        Dim xMainSiteIndexForSendingSite As Integer
        Dim xMainSiteCodeForPayroll As String

Search_Staff:
        ' An empty StaffList jumps straight to the end, which then starts the second pass and
        ' returns an empty string.
        Dim xLastStaffIndex As Integer = StaffList.Count - 1

        Dim xStaffIndex = 0
        If xStaffIndex > xLastStaffIndex Then
            GoTo XHa_End
        End If

Next_Staff_Member:
        ' An entry's termination status must equal the current pass flag, so each pass looks at
        ' one group only.
        If IsEntryTerminated(StaffList(xStaffIndex)) <> xAccountFoundBySendFileCriteria Then
            GoTo XBi_NotAMatch
        End If
        If StaffList(xStaffIndex).ExternalPayrollCode.ToString() <> PayRollCode.ToString() Then
            GoTo XBi_NotAMatch
        End If
        ' The surname is checked only when one is given, and must match exactly, ignoring case.
        If Surname.ToString().ToUpper() <> "" Then
            If Surname.ToString().ToUpper() <> StaffList(xStaffIndex).Surname.ToUpper() Then
                GoTo XBi_NotAMatch
            End If
        End If
        ' The first name matches if either name contains the other, ignoring case. For example,
        ' "JO" matches "JOHN".
        If FirstName.ToString().ToUpper() <> "" Then
            If Not FirstName.ToString().ToUpper().Contains(StaffList(xStaffIndex).FirstName.ToUpper()) Then
                If Not StaffList(xStaffIndex).FirstName.ToUpper().Contains(FirstName.ToUpper()) Then
                    GoTo XBi_NotAMatch
                End If
            End If
        End If

        ' An entry is accepted when its first site equals the import site or the
        ' LookupString(25274) value.
        If StaffList(xStaffIndex).Sites(0) = SiteCodeForImport Then
            xAccountCode = StaffList(xStaffIndex).Code
            GoTo XHa_End
        End If
        If StaffList(xStaffIndex).Sites(0) = CStr(LookupString(25274)) Then
            xAccountCode = StaffList(xStaffIndex).Code
            GoTo XHa_End
        End If
        ' Otherwise, when the import site is a known site, the entry is accepted if its main
        ' site's SeparatePayrollForMainSite equals the import site.
        If FindSiteIndex(GarviDexSettings.Sites, SiteCodeForImport) >= 0 Then
            xMainSiteCodeForPayroll = StaffList(xStaffIndex).Sites(0)
            If xMainSiteCodeForPayroll = CStr(LookupString(25274)) Then
                xAccountCode = StaffList(xStaffIndex).Code
                GoTo XHa_End
            End If
            xMainSiteIndexForSendingSite = FindSiteIndex(GarviDexSettings.Sites, xMainSiteCodeForPayroll)
            If xMainSiteIndexForSendingSite >= 0 Then
                If GarviDexSettings.Sites(xMainSiteIndexForSendingSite).SeparatePayrollForMainSite <> "" Then
                    If GarviDexSettings.Sites(xMainSiteIndexForSendingSite).SeparatePayrollForMainSite = SiteCodeForImport Then
                        xAccountCode = StaffList(xStaffIndex).Code
                        GoTo XHa_End
                    End If
                End If
            End If
        End If

XBi_NotAMatch:
        xStaffIndex = xStaffIndex + 1
        If xStaffIndex <= xLastStaffIndex Then
            GoTo Next_Staff_Member
        End If

' Both a match and the end of the list arrive here.
XHa_End:
        'Nothing found among current staff, so search the terminated staff as well'
        If xAccountCode = "" And Not xAccountFoundBySendFileCriteria Then
            xAccountFoundBySendFileCriteria = True
            GoTo Search_Staff
        End If

        Return xAccountCode
    End Function


End Class
End Namespace

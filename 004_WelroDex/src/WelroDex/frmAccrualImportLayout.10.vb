' Builds a copy of the preview grid fGreFileView and hides the rows and columns that are not
' import data. It returns the copy with its header rows frozen, in one of two layouts chosen by
' the rdSdownAcrrualAcross and rdDataDown options. The copy gets one extra hidden last column
' holding each row's text from GetRowAsString, which the across layout searches with FindRow to
' find repeated header blocks. Header rows are located from Label objects stored as user data in
' the source grid. Column roles come from Labels in row 0 whose property named by message 26222
' starts with the text of message 313458 or 313438. The source grid is only read here.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
    Partial Public Class frmAccrualImportLayout
        Inherits Form

#Region "Prep Grid for Layout Campus"
        ''' <summary>
        ''' The grid is returned on every path. On the early exits it holds the full copy with
        ''' nothing hidden, so callers always receive a grid and must not assume it has been
        ''' filtered.
        ''' </summary>
        Public Function PrepLayoutGrid() As C1.Win.C1FlexGrid.C1FlexGrid

            'Prepare the grid as if it will be read right into the Production Grid
            'Mapped to the correct columns
            Dim MappedFlexGrid As New C1.Win.C1FlexGrid.C1FlexGrid

            Dim Rw As Integer
            Dim Cl As Integer
            Dim HdrTopRow As Integer
            Dim HdrEndRow As Integer
            Dim RowIdx As Integer
            Dim RowData As Object
            Dim StampCol As System.Collections.Generic.SortedList(Of Integer, Label)
            Dim StampClm As Integer
            Dim StampData As Object
            Dim TitleCol As System.Collections.Generic.SortedList(Of Integer, Label)
            Dim TitleClm As Integer
            Dim TitleData As Object
            Dim PreHdrRows As Integer
            Dim TopRowText As String
            Dim EndRowText As String
            Dim SearchFrom As Integer
            Dim HdrFound As Boolean
            Dim TopFound As Integer
            Dim EndFound As Integer
            Dim BlankRow As Integer
            Dim RepeatRow As Integer
            Dim ChkRow As Integer
            Dim TitleEmpty As Boolean
            Dim StampEmpty As Boolean
            Dim ColKey As Integer
            Dim ColKey2 As Integer
            Dim XLRow As Integer
            Dim XLClm As Integer
            Dim CellData As Object
            Dim MsgText As String
            Dim StampList As System.Collections.Generic.SortedList(Of String, Label)
            Dim HdrClm As Integer
            Dim HdrData As Object
            Dim HdrKey As String
            Dim StampRow As Integer
            Dim StampClm2 As Integer
            Dim StampCell As Object
            Dim StampKey As String
            Dim TitleList As System.Collections.Generic.SortedList(Of String, Label)
            Dim TitleRow As Integer
            Dim TitleClm2 As Integer
            Dim TitleCell As Object
            Dim TitleKey As String
            Dim HideRow As Integer
            Dim DataRw As Integer
            Dim RowEmpty As Boolean
            Dim DataClmn As Integer
            Dim ColIdx As Integer
            Dim ColEmpty As Boolean
            Dim RowIdx2 As Integer

            With MappedFlexGrid
                .VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
                ' One column is added past the source columns. For example, a source with 5
                ' columns (0 to 4) gives 6 here: columns 1 to 4 hold data and column 5 holds the
                ' row key, which is why later loops stop at Cols.Count - 2.
                .Cols.Count = fGreFileView.Cols.Count + 1
                .Rows.Count = fGreFileView.Rows.Count
                .Cols(0).Width = fGreFileView.Cols(0).Width
            End With

            ' Copies values, images and row heights for every row. Column widths are copied only
            ' while on row 0, since a width belongs to the whole column.
            For Rw = 0 To fGreFileView.Rows.Count - 1
                MappedFlexGrid.Rows(Rw).Height = fGreFileView.Rows(Rw).Height
                For Cl = 0 To fGreFileView.Cols.Count - 1
                    If Rw = 0 Then
                        MappedFlexGrid.Cols(Cl).Width = fGreFileView.Cols(Cl).Width
                    End If
                    MappedFlexGrid(Rw, Cl) = fGreFileView(Rw, Cl)
                    If fGreFileView.GetCellImage(Rw, Cl) IsNot Nothing Then
                        MappedFlexGrid.SetCellImage(Rw, Cl, fGreFileView.GetCellImage(Rw, Cl))
                    End If
                Next
                ' Puts the text of data columns 1 to Cols.Count - 2 into the extra column, so a
                ' whole row can be matched by a single FindRow on that one column. Column 0 is not
                ' part of the key.
                MappedFlexGrid(Rw, MappedFlexGrid.Cols.Count - 1) = GetRowAsString(MappedFlexGrid, Rw, 1, MappedFlexGrid.Cols.Count - 2)
            Next

            ' The key column exists only for searching, so it is hidden rather than dropped.
            MappedFlexGrid.Cols(MappedFlexGrid.Cols.Count - 1).Visible = False

            ' -1 means a marker was not found; both branches test against it.
            HdrTopRow = -1
            HdrEndRow = -1

            If rdSdownAcrrualAcross.Checked Then

                ' Scans the Labels in column 0 for the texts of message 315002 (header top) and
                ' message 315018 (header end). A later match overwrites an earlier one, and the
                ' scan stops once both indexes are above 0.
                For RowIdx = 0 To fGreFileView.Rows.Count - 1
                    RowData = fGreFileView.GetUserData(RowIdx, 0)
                    If RowData IsNot Nothing AndAlso TypeOf RowData Is Label Then
                        With CType(RowData, Label)
                            If .Text.Contains(StringTable.StringTable.GetMessageText(315002)) Then
                                HdrTopRow = RowIdx
                            End If
                            If .Text.Contains(StringTable.StringTable.GetMessageText(315018)) Then
                                HdrEndRow = RowIdx
                            End If
                        End With
                    End If
                    If HdrTopRow > 0 And HdrEndRow > 0 Then
                        Exit For
                    End If
                Next

                ' If either marker is missing, the message is shown and the unfiltered copy is
                ' returned.
                If HdrTopRow < 0 Or HdrEndRow < 0 Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(315030), MsgBoxStyle.OkOnly, StringTable.StringTable.GetMessageText(5122))
                    Return MappedFlexGrid
                End If

                ' Both markers were found here; this checks their order.
                If HdrTopRow > HdrEndRow Then
                    ' Reversed markers are reported, and both rows are painted with a named style
                    ' so the user can see them. The style is created once per grid, with white
                    ' text on GetHighlightColor. Processing then continues with the rows as found.
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(315030), MsgBoxStyle.OkOnly, StringTable.StringTable.GetMessageText(5122))
                    If Not MappedFlexGrid.Styles.Contains(StringTable.StringTable.GetMessageText(5122)) Then
                        With MappedFlexGrid.Styles.Add(StringTable.StringTable.GetMessageText(5122))
                            .BackColor = GetHighlightColor()
                            .ForeColor = Color.White
                        End With
                    End If
                    MappedFlexGrid.Rows(HdrTopRow).Style = MappedFlexGrid.Styles(StringTable.StringTable.GetMessageText(5122))
                    MappedFlexGrid.Rows(HdrEndRow).Style = MappedFlexGrid.Styles(StringTable.StringTable.GetMessageText(5122))
                End If

                ' Collects the columns whose row-0 Label property, read late-bound through
                ' CallByName, starts with the message 313458 text, ignoring case. The list is
                ' keyed by column index, so a column can only be added once.
                StampCol = New System.Collections.Generic.SortedList(Of Integer, Label)
                For StampClm = 1 To MappedFlexGrid.Cols.Count - 2
                    StampData = fGreFileView.GetUserData(0, StampClm)
                    If StampData IsNot Nothing AndAlso TypeOf StampData Is Label AndAlso
                        CallByName(StampData, StringTable.StringTable.GetMessageText(26222), CallType.Get) IsNot Nothing AndAlso
                        CallByName(StampData, StringTable.StringTable.GetMessageText(26222), CallType.Get).ToString().ToUpper().StartsWith(StringTable.StringTable.GetMessageText(313458).ToUpper()) Then
                        StampCol.Add(StampClm, CType(StampData, Label))
                    End If
                Next

                ' Collects title columns with the same test, using the message 313438 prefix
                ' instead.
                TitleCol = New System.Collections.Generic.SortedList(Of Integer, Label)
                For TitleClm = 1 To MappedFlexGrid.Cols.Count - 2
                    TitleData = fGreFileView.GetUserData(0, TitleClm)
                    If TitleData IsNot Nothing AndAlso TypeOf TitleData Is Label AndAlso
                        CallByName(TitleData, StringTable.StringTable.GetMessageText(26222), CallType.Get) IsNot Nothing AndAlso
                        CallByName(TitleData, StringTable.StringTable.GetMessageText(26222), CallType.Get).ToString().ToUpper().StartsWith(StringTable.StringTable.GetMessageText(313438).ToUpper()) Then
                        TitleCol.Add(TitleClm, CType(TitleData, Label))
                    End If
                Next

                ' Counts the non-fixed rows above the header top. For example, with one fixed row
                ' and HdrTopRow = 4, PreHdrRows = 3, meaning rows 1 to 3 come before the header.
                PreHdrRows = HdrTopRow - MappedFlexGrid.Rows.Fixed
                TopRowText = GetRowAsString(MappedFlexGrid, HdrTopRow, 1, MappedFlexGrid.Cols.Count - 2)
                EndRowText = GetRowAsString(MappedFlexGrid, HdrEndRow, 1, MappedFlexGrid.Cols.Count - 2)
                ' The search starts one row above the header top, so the first FindRow lands on
                ' the original header itself.
                SearchFrom = HdrTopRow - 1
                HdrFound = False

                ' Each pass finds the next copy of the header's top-row and end-row text in the
                ' hidden key column (case-insensitive, whole-cell match, no wrap). The PreHdrRows
                ' rows before each found header are hidden. The first header block is kept, and
                ' any later block is hidden from its top row to its end row. Example: a header at
                ' rows 4 to 6 with PreHdrRows 3 and a repeat at rows 20 to 22. The first pass
                ' hides rows 1 to 3, and the second pass hides rows 17 to 22.
                Do
                    TopFound = MappedFlexGrid.FindRow(TopRowText, SearchFrom, MappedFlexGrid.Cols.Count - 1, False, True, False)
                    EndFound = MappedFlexGrid.FindRow(EndRowText, SearchFrom, MappedFlexGrid.Cols.Count - 1, False, True, False)
                    ' FindRow returns -1 on no match. The loop therefore ends when no further
                    ' header top or end text lies below SearchFrom.
                    If TopFound > 0 And TopFound > SearchFrom And EndFound > SearchFrom Then
                        For BlankRow = TopFound - PreHdrRows To TopFound - 1
                            MappedFlexGrid.Rows(BlankRow).Visible = False
                        Next
                        If HdrFound Then
                            For RepeatRow = TopFound To EndFound
                                MappedFlexGrid.Rows(RepeatRow).Visible = False
                            Next
                        ElseIf Not HdrFound Then
                            HdrFound = True
                        End If
                    Else
                        Exit Do
                    End If
                    ' Resumes the search after this block's end row, so the same block is not
                    ' matched again.
                    SearchFrom = EndFound + 1
                Loop While SearchFrom <= MappedFlexGrid.Rows.Count - 1

                ' Below the header, a row stays visible only if it has text in at least one title
                ' column and in at least one stamp column. If either column list is empty, its
                ' flag stays True and every row after the header is hidden.
                For ChkRow = HdrEndRow + 1 To MappedFlexGrid.Rows.Count - 1
                    TitleEmpty = True
                    For Each ColKey In TitleCol.Keys
                        If Not String.IsNullOrEmpty(CStr(MappedFlexGrid(ChkRow, ColKey))) Then
                            TitleEmpty = False
                            Exit For
                        End If
                    Next
                    StampEmpty = True
                    For Each ColKey2 In StampCol.Keys
                        If Not String.IsNullOrEmpty(CStr(MappedFlexGrid(ChkRow, ColKey2))) Then
                            StampEmpty = False
                            Exit For
                        End If
                    Next
                    If StampEmpty Or TitleEmpty Then
                        MappedFlexGrid.Rows(ChkRow).Visible = False
                    End If
                Next

                ' Freezes every row through the header end, so the header stays in view while
                ' scrolling.
                MappedFlexGrid.Rows.Fixed = HdrEndRow + 1

            ElseIf rdDataDown.Checked Then

                ' In this layout every cell's user data is checked, not just column 0, for the
                ' texts of message 25906 (top) and message 25942 (end). The last matching cell in
                ' a row sets the index, and the scan stops after the first row where both indexes
                ' are above 0.
                For XLRow = 0 To fGreFileView.Rows.Count - 1
                    For XLClm = 0 To fGreFileView.Cols.Count - 1
                        CellData = fGreFileView.GetUserData(XLRow, XLClm)
                        If CellData IsNot Nothing AndAlso TypeOf CellData Is Label Then
                            With CType(CellData, Label)
                                If .Text.Contains(StringTable.StringTable.GetMessageText(25906)) Then
                                    HdrTopRow = XLRow
                                End If
                                If .Text.Contains(StringTable.StringTable.GetMessageText(25942)) Then
                                    HdrEndRow = XLRow
                                End If
                            End With
                        End If
                    Next
                    If HdrTopRow > 0 And HdrEndRow > 0 Then
                        Exit For
                    End If
                Next

                ' The warning does not stop the build once the top marker was found; the steps
                ' below run with whatever rows were found.
                If Not (HdrTopRow > 0 And HdrEndRow > 0) Then
                    ' Shows a warning when either marker is absent. Only a missing top marker
                    ' returns the unfiltered copy.
                    MsgText = StringTable.StringTable.GetMessageText(315182)
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, MsgText, MsgBoxStyle.OkOnly, StringTable.StringTable.GetMessageText(5122))
                    If HdrTopRow < 0 Then
                        Return MappedFlexGrid
                    End If
                End If

                ' Stamp Labels are keyed by strings. Row-0 entries use the message 142616 text
                ' plus the column number. Cell entries use the row, the message 21468 text and the
                ' column, so each row and column pair gives its own key. SortedList.Add throws if
                ' a key repeats.
                StampList = New System.Collections.Generic.SortedList(Of String, Label)
                For HdrClm = 1 To MappedFlexGrid.Cols.Count - 2
                    HdrData = fGreFileView.GetUserData(0, HdrClm)
                    HdrKey = StringTable.StringTable.GetMessageText(142616) & HdrClm.ToString()
                    If HdrData IsNot Nothing AndAlso TypeOf HdrData Is Label AndAlso
                        CallByName(HdrData, StringTable.StringTable.GetMessageText(26222), CallType.Get) IsNot Nothing AndAlso
                        CallByName(HdrData, StringTable.StringTable.GetMessageText(26222), CallType.Get).ToString().ToUpper().StartsWith(StringTable.StringTable.GetMessageText(313458).ToUpper()) Then
                        StampList.Add(HdrKey, CType(HdrData, Label))
                    End If
                Next

                ' Cells from the header top down to the last row get the same 313458 prefix test
                ' that the column headers get.
                For StampRow = HdrTopRow To fGreFileView.Rows.Count - 1
                    For StampClm2 = 1 To MappedFlexGrid.Cols.Count - 2
                        StampCell = fGreFileView.GetUserData(StampRow, StampClm2)
                        StampKey = StampRow.ToString() & StringTable.StringTable.GetMessageText(21468) & StampClm2.ToString()
                        If StampCell IsNot Nothing AndAlso TypeOf StampCell Is Label AndAlso
                            CallByName(StampCell, StringTable.StringTable.GetMessageText(26222), CallType.Get) IsNot Nothing AndAlso
                            CallByName(StampCell, StringTable.StringTable.GetMessageText(26222), CallType.Get).ToString().ToUpper().StartsWith(StringTable.StringTable.GetMessageText(313458).ToUpper()) Then
                            StampList.Add(StampKey, CType(StampCell, Label))
                        End If
                    Next
                Next

                ' Title cells are gathered the same way, using the 313438 prefix.
                TitleList = New System.Collections.Generic.SortedList(Of String, Label)
                For TitleRow = HdrTopRow To fGreFileView.Rows.Count - 1
                    For TitleClm2 = 1 To MappedFlexGrid.Cols.Count - 2
                        TitleCell = fGreFileView.GetUserData(TitleRow, TitleClm2)
                        TitleKey = TitleRow.ToString() & StringTable.StringTable.GetMessageText(21468) & TitleClm2.ToString()
                        If TitleCell IsNot Nothing AndAlso TypeOf TitleCell Is Label AndAlso
                            CallByName(TitleCell, StringTable.StringTable.GetMessageText(26222), CallType.Get) IsNot Nothing AndAlso
                            CallByName(TitleCell, StringTable.StringTable.GetMessageText(26222), CallType.Get).ToString().ToUpper().StartsWith(StringTable.StringTable.GetMessageText(313438).ToUpper()) Then
                            TitleList.Add(TitleKey, CType(TitleCell, Label))
                        End If
                    Next
                Next

                ' Hides the rows between fixed row 0 and the header top.
                For HideRow = 1 To HdrTopRow - 1
                    MappedFlexGrid.Rows(HideRow).Visible = False
                Next

                ' Below the header top, a row stays visible only if one of data columns 1 to
                ' Cols.Count - 2 has text. Column 0 and the key column are ignored.
                For DataRw = HdrTopRow + 1 To MappedFlexGrid.Rows.Count - 1
                    RowEmpty = True
                    For DataClmn = 1 To MappedFlexGrid.Cols.Count - 2
                        If Not String.IsNullOrEmpty(CStr(MappedFlexGrid(DataRw, DataClmn))) Then
                            RowEmpty = False
                            Exit For
                        End If
                    Next
                    MappedFlexGrid.Rows(DataRw).Visible = Not RowEmpty
                Next

                ' A column is hidden when no visible row from 1 down has text in it. This must run
                ' after the row pass, because it reads row visibility; the header top row, still
                ' visible, counts too.
                For ColIdx = 1 To MappedFlexGrid.Cols.Count - 2
                    ColEmpty = True
                    For RowIdx2 = 1 To MappedFlexGrid.Rows.Count - 1
                        If Not String.IsNullOrEmpty(CStr(MappedFlexGrid(RowIdx2, ColIdx))) And MappedFlexGrid.Rows(RowIdx2).Visible Then
                            ColEmpty = False
                            Exit For
                        End If
                    Next
                    MappedFlexGrid.Cols(ColIdx).Visible = Not ColEmpty
                Next

                ' If the end marker was missing, HdrEndRow is -1 and no rows stay fixed.
                MappedFlexGrid.Rows.Fixed = HdrEndRow + 1

            End If

            ' Also reached when neither layout option is checked, which returns the plain copy.
            Return MappedFlexGrid

        End Function
#End Region

    End Class
End Namespace

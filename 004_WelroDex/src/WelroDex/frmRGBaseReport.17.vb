' Exports the report grid to a file the user picks, either through the grid's own Excel or text
' savers or through a hand-built delimited text writer. The writer can keep the group tree's
' indentation or drop it. Before writing, it turns off the group filter row and switches the total
' styles to print colours. It restores both afterwards, and also on the early exit when the old
' file cannot be deleted. It then offers to open the saved file.
Imports System.Xml, System.IO
Imports System.Globalization, System.Threading
Imports WelroDex.GlobalCode.Common
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports WelroDex.MenuProcs
Imports WelroDex.Functions
Imports WelroDex.modDeclarations
Imports WelroDex.ObsaTo


Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    Private Sub ExportReportGrid(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click

        Dim D As SaveFileDialog
        Dim CurrTitle As String
        Dim UnitGroup As List(Of String)
        Dim badChar As Char
        Dim flags As FileFlags
        Dim i As Integer
        Dim r As Integer
        Dim c As Integer
        Dim hr As Integer
        Dim NoIndent As Boolean
        Dim FinalData As String
        Dim Delim As String
        Dim maxLevel As Integer
        Dim thisheader As String
        Dim headerIndent As String
        Dim headerLine As String
        Dim ColTitle As String
        Dim rowIndent As String
        Dim rowPadding As String
        Dim PadDone As Boolean
        Dim LineData As String
        Dim CellData As String
        Dim FilterRowWas As Boolean

        ' The suggested file name is the form caption, with each character that is invalid in a
        ' file name replaced by a fixed string-table text.
        D = New SaveFileDialog()
        D.Title = StringTable.StringTable.GetMessageText(547312)
        CurrTitle = Me.Text
        For Each badChar In Path.GetInvalidFileNameChars()
            CurrTitle = CurrTitle.Replace(CStr(badChar), StringTable.StringTable.GetMessageText(4832))
        Next

        ' Names of the grid styles used for totals and group rows; only their colours are swapped,
        ' so every row or cell that uses them changes at once.
        UnitGroup = (New String() {StringTable.StringTable.GetMessageText(35890), StringTable.StringTable.GetMessageText(35868), StringTable.StringTable.GetMessageText(527410), StringTable.StringTable.GetMessageText(527432), StringTable.StringTable.GetMessageText(527454), StringTable.StringTable.GetMessageText(527476)}).ToList()

        D.FileName = CurrTitle
        D.Filter = StringTable.StringTable.GetMessageText(547374)
        D.Filter &= StringTable.StringTable.GetMessageText(547436)
        D.Filter &= StringTable.StringTable.GetMessageText(547500)
        ' Cancelling the dialog leaves the grid untouched, because no state has been changed yet.
        If D.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        ' The filter row's state is saved here and restored on both exit paths, so the export does
        ' not see the filter row and the user's choice survives.
        FilterRowWas = ReportGroup.FilterRow
        ReportGroup.FilterRow = False

        'print colours for the totals while exporting
        For i = 0 To UnitGroup.Count - 1
            ReportGrid.Styles(UnitGroup(i)).BackColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenPrintTotalBackColor)
            ReportGrid.Styles(UnitGroup(i)).ForeColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenPrintTotalTextColor)
        Next
        ' Group rows are given the first total style so that they pick up the print colours set
        ' just above.
        For r = 0 To ReportGrid.Rows.Count - 1
            If ReportGrid.Rows(r).IsNode Then
                ReportGrid.Rows(r).Style = ReportGrid.Styles(StringTable.StringTable.GetMessageText(35890))
            End If
        Next

        ' Filter index 1 always goes to SaveExcel. Higher indexes are the text formats, and for
        ' those the user may choose the custom writer below or the grid's built-in SaveGrid.
        flags = FileFlags.IncludeFixedCells Or FileFlags.AsDisplayed
        If D.FilterIndex > 1 Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(547560), MsgBoxStyle.YesNo, StringTable.StringTable.GetMessageText(547638)) = DialogResult.Yes Then
                flags = FileFlags.IncludeFixedCells
                NoIndent = False
                ' Dropping the indentation is only offered when the report is grouped; otherwise
                ' the tree adds no leading columns.
                If ReportGroup.Groups <> "" Then
                    NoIndent = MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(547674), MsgBoxStyle.YesNo, StringTable.StringTable.GetMessageText(547796)) = DialogResult.Yes
                End If

                FinalData = ""
                ' The default delimiter is used for filter index 2, and a different string-table
                ' delimiter is used for index 3, matching the comma and tab choices in the
                ' SaveGrid branch.
                Delim = StringTable.StringTable.GetMessageText(21468)
                If D.FilterIndex = 3 Then
                    Delim = StringTable.StringTable.GetMessageText(12144)
                End If
                GetAllowMerging(ReportGrid)

                'deepest visible tree level
                maxLevel = 0
                ' maxLevel counts only visible group rows. Collapsed or hidden branches therefore
                ' do not widen the indent of the output.
                For r = 0 To ReportGrid.Rows.Count - 1
                    If ReportGrid.Rows(r).Visible Then
                        If ReportGrid.Rows(r).IsNode Then
                            maxLevel = Math.Max(maxLevel, ReportGrid.Rows(r).Node.Level)
                        End If
                    End If
                Next

                thisheader = ""
                ' The header is shifted right by maxLevel delimiters so that its titles line up
                ' over data that starts after the tree indent. With NoIndent, both the shift and
                ' maxLevel become zero, so no padding is added later.
                headerIndent = StrDup(maxLevel, Delim)
                If NoIndent Then
                    headerIndent = ""
                    maxLevel = 0
                End If

                'fixed rows make the header
                For hr = 0 To ReportGrid.Rows.Fixed - 1
                    headerLine = ""
                    For c = 0 To ReportGrid.Cols.Count - 1
                        ColTitle = ""
                        If ReportGrid.Cols(c).Visible Then
                            If Not IsNothing(ReportGrid(hr, c)) Then
                                ' String cells are read through a late-bound property whose name
                                ' comes from the string table. Other values use the column's
                                ' format string when it has one, or ToString when it does not.
                                If TypeOf ReportGrid(hr, c) Is String Then
                                    ColTitle = CStr(CallByName(ReportGrid(hr, c), StringTable.StringTable.GetMessageText(25192), CallType.Get))
                                ElseIf ReportGrid.Cols(c).Format = "" Then
                                    ColTitle = ReportGrid(hr, c).ToString()
                                Else
                                    ColTitle = Format(ReportGrid(hr, c), ReportGrid.Cols(c).Format)
                                End If
                            End If
                            ' A title holding the delimiter or either of the two other listed
                            ' strings is wrapped by Dquote, so it stays one field when the file is
                            ' read back.
                            If ColTitle.Contains(Delim) OrElse ColTitle.Contains(StringTable.StringTable.GetMessageText(30332)) OrElse ColTitle.Contains(StringTable.StringTable.GetMessageText(12150)) Then
                                ColTitle = Utilities.Dquote(ColTitle)
                            End If
                            headerLine = headerLine & ColTitle & Delim
                        End If
                    Next
                    ' Each fixed row becomes one header line ending with the end-of-line text.
                    thisheader = thisheader & headerIndent & headerLine & StringTable.StringTable.GetMessageText(4824)
                Next

                rowIndent = ""
                rowPadding = ""
                FinalData = ""
                For r = ReportGrid.Rows.Fixed To ReportGrid.Rows.Count - 1
                    If ReportGrid.Rows(r).Visible Then
                        rowIndent = ""
                        PadDone = False
                        ' Group rows are split into a leading indent of Level - 1 delimiters and a
                        ' later padding of maxLevel - Level + 1 delimiters, which together always
                        ' total maxLevel. For example, with maxLevel 3, a level-2 node gets 1
                        ' delimiter up front and 2 later. Plain data rows put all maxLevel
                        ' delimiters up front and mark the padding as already done.
                        If Not NoIndent Then
                            If ReportGrid.Rows(r).IsNode Then
                                rowIndent = StrDup(ReportGrid.Rows(r).Node.Level - 1, Delim)
                                rowPadding = StrDup(maxLevel - ReportGrid.Rows(r).Node.Level + 1, Delim)
                            Else
                                rowPadding = headerIndent
                                rowIndent = rowPadding
                                PadDone = True
                            End If
                        End If
                        LineData = rowIndent
                        For c = 0 To ReportGrid.Cols.Count - 1
                            If ReportGrid.Cols(c).Visible Then
                                ' Body cells also need a positive set width and displayed width,
                                ' so zero-width columns are left out of the data lines.
                                If ReportGrid.Cols(c).Width > 0 Then
                                    If ReportGrid.Cols(c).WidthDisplay > 0 Then
                                        CellData = ""
                                        ' The deferred padding for a group row goes in once,
                                        ' before the first column whose index exceeds maxLevel +
                                        ' 1. This keeps the group label columns near the indent,
                                        ' while later columns line up with the data rows.
                                        If ((Not NoIndent) AndAlso c - 1 > maxLevel) And Not PadDone Then
                                            LineData = LineData & rowPadding
                                            PadDone = True
                                        End If
                                        If Not IsNothing(ReportGrid(r, c)) Then
                                            Try
                                                If TypeOf ReportGrid(r, c) Is String Then
                                                    CellData = CStr(CallByName(ReportGrid(r, c), StringTable.StringTable.GetMessageText(25192), CallType.Get))
                                                ElseIf ReportGrid.Cols(c).Format <> "" Then
                                                    CellData = Format(ReportGrid(r, c), ReportGrid.Cols(c).Format)
                                                Else
                                                    CellData = ReportGrid(r, c).ToString()
                                                End If
                                            Catch cellEx As Exception
                                                CellData = ""
                                            End Try
                                        End If
                                        If CellData.Contains(Delim) OrElse CellData.Contains(StringTable.StringTable.GetMessageText(30332)) OrElse CellData.Contains(StringTable.StringTable.GetMessageText(12150)) Then
                                            CellData = Utilities.Dquote(CellData)
                                        End If
                                        'blank values repeated from the left or from above
                                        If r > 0 And c > 0 Then
                                            If ReportGrid.GetCellStyle(r, c) IsNot Nothing Then
                                                If Not IsNothing(ReportGrid(r, c)) Then
                                                    If Not IsNothing(ReportGrid(r, c - 1)) Then
                                                        If ReportGrid(r, c).GetType() = ReportGrid(r, c - 1).GetType() Then
                                                            If ReportGrid(r, c) = ReportGrid(r, c - 1) Then
                                                                CellData = ""
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                ' The check against the row above only runs if the
                                                ' check against the left cell did not already blank
                                                ' the value.
                                                If CellData <> "" Then
                                                    If Not IsNothing(ReportGrid(r, c)) Then
                                                        If Not IsNothing(ReportGrid(r - 1, c)) Then
                                                            If ReportGrid(r, c).GetType() = ReportGrid(r - 1, c).GetType() Then
                                                                If ReportGrid(r, c) = ReportGrid(r - 1, c) Then
                                                                    CellData = ""
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' Every written cell is followed by a delimiter, so each
                                        ' line ends with one trailing delimiter.
                                        LineData = LineData & CellData & Delim
                                    End If
                                End If
                            End If
                        Next
                        FinalData = FinalData & LineData
                        ' The line break is added only for shown rows, so hidden rows give no line.
                        FinalData &= StringTable.StringTable.GetMessageText(4824)
                    End If
                Next
                ' The header goes in front only after all rows are built, because the body loop
                ' resets FinalData.
                FinalData = thisheader & FinalData

                Try
                    ' The old file is deleted before writing. If that fails, the message is shown,
                    ' the filter row and the view colours for the totals are put back, and the
                    ' export stops without writing.
                    If My.Computer.FileSystem.FileExists(D.FileName) Then
                        My.Computer.FileSystem.DeleteFile(D.FileName)
                    End If
                Catch ex As Exception
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message & StringTable.StringTable.GetMessageText(547830), MsgBoxStyle.OkOnly, Nothing)
                    ReportGroup.FilterRow = FilterRowWas
                    For i = 0 To UnitGroup.Count - 1
                        ReportGrid.Styles(UnitGroup(i)).BackColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenViewTotalBackColor)
                        ReportGrid.Styles(UnitGroup(i)).ForeColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenViewTotalTextColor)
                    Next
                    Exit Sub
                End Try

                ' SaveTofile receives the whole text at once, so no file is touched until the full
                ' export string has been built.
                Utilities.SaveTofile(Me, D.FileName, FinalData, False)
            Else
                ' The user declined the custom writer, so the grid's own savers handle the export,
                ' in the same way as the outer branch below.
                Select Case D.FilterIndex
                    Case 1
                        ReportGrid.SaveExcel(D.FileName, CStr(3), FileFlags.IncludeFixedCells Or FileFlags.VisibleOnly Or FileFlags.AsDisplayed Or CType(64, FileFlags))
                    Case 2
                        ReportGrid.SaveGrid(D.FileName, FileFormatEnum.TextComma, flags + 2)
                    Case 3
                        ReportGrid.SaveGrid(D.FileName, FileFormatEnum.TextTab, flags + 2)
                End Select
            End If
        Else
            Select Case D.FilterIndex
                Case 1
                    ReportGrid.SaveExcel(D.FileName, CStr(3), FileFlags.IncludeFixedCells Or FileFlags.VisibleOnly Or FileFlags.AsDisplayed Or CType(64, FileFlags))
                Case 2
                    ReportGrid.SaveGrid(D.FileName, FileFormatEnum.TextComma, flags + 2)
                Case 3
                    ReportGrid.SaveGrid(D.FileName, FileFormatEnum.TextTab, flags + 2)
            End Select
        End If

        ' The filter row is restored on every path that reaches this point, whichever saver was
        ' used.
        ReportGroup.FilterRow = FilterRowWas

        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(547876), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, StringTable.StringTable.GetMessageText(547986)) = DialogResult.Yes Then
            ' Process.Start opens the file with whatever program the shell associates with its
            ' extension.
            Process.Start(D.FileName)
        End If

        'back to the view colours
        For i = 0 To UnitGroup.Count - 1
            ReportGrid.Styles(UnitGroup(i)).BackColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenViewTotalBackColor)
            ReportGrid.Styles(UnitGroup(i)).ForeColor = Color.FromArgb(_comodFiles.Colours.Standard.ReportGenViewTotalTextColor)
        Next
        For r = 0 To ReportGrid.Rows.Count - 1
            If ReportGrid.Rows(r).IsNode Then
                ReportGrid.Rows(r).Style = ReportGrid.Styles(StringTable.StringTable.GetMessageText(35890))
            End If
        Next

    End Sub

End Class
End Namespace

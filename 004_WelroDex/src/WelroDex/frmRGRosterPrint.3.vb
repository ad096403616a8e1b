' Reformats a grouped roster report grid after it has been filled. It builds a two-row column
' header, writes dates into the group rows, alternates row shading by group and applies per-cell
' styles looked up by name. FixHeadings expands each entry of _dateLabels into five column names
' and uses those names to find columns throughout. It works only on ReportGrid and its style
' collection, so the grid's rows, columns and any value-named cell styles must already exist.
' Redraw is held off for the whole pass, and TitleValuesChanged is called as the last step.
Imports C1.C1Report
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports C1.Win.C1Command

Namespace WelroDex
Partial Public Class frmRGRosterPrint
    Inherits frmRGBaseReport

    Public Sub FixHeadings()
        Dim row As Integer
        Dim st As CellStyle
        Dim altStyle As CellStyle
        Dim colStyle As CellStyle
        Dim heads As List(Of String)
        Dim lastGroup As String
        Dim groupValue As String
        Dim dataRow As Integer
        Dim start As Date
        Dim col As Integer
        Dim mday As Integer
        Dim fmtCol As Integer
        Dim textCol As Integer
        Dim dayStyle As CellStyle
        Dim n As Integer
        Dim i As Integer
        Dim ms As String
        Dim colIndex As Integer
        Dim cellText As String
        Dim prefix As String
        Dim styleName As String
        Dim tmp As String
        Dim firstWord As String
        Dim headCol As Integer

        ' Repaints are suspended during the bulk style and layout changes and resumed only at the
        ' end, after the final sizing.
        ReportGrid.Redraw = False
        RemoveFilterRow(GetReportGroup(Me))
        ReportGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
        ReportGrid.Styles.Fixed.WordWrap = True
        ReportGrid.AutoSizeRows()
        ReportGrid.Styles.Normal.Border.Direction = BorderDirEnum.Vertical
        ReportGrid.Styles.Normal.Border.Color = Color.Black

        ' Both band styles fall back to Normal, so if the named styles already exist and are not
        ' re-added, the toggling below alternates between identical styles.
        altStyle = ReportGrid.Styles.Normal
        st = ReportGrid.Styles.Normal

        With ReportGrid
            Try
                ' Each removal is wrapped so that a style that is not present is skipped. Clearing
                ' these first lets repeated calls rebuild the band styles from the current Normal
                ' and Alternate colors.
                .Styles.Remove(GetLocalizedText(578602))
            Catch ex As Exception
            End Try
            Try
                .Styles.Remove(StringResources2.StringTable.GetMessageText(578628))
            Catch ex As Exception
            End Try
            Try
                .Styles.Remove(StringResources2.StringTable.GetMessageText(578660))
            Catch ex As Exception
            End Try
            Try
                .Styles.Remove(StringResources2.StringTable.GetMessageText(578670))
            Catch ex As Exception
            End Try

            .Styles.Fixed.Border.Width = 2

            If Not .Styles.Contains(GetLocalizedText(578602)) Then
                altStyle = .Styles.Add(StringResources2.StringTable.GetMessageText(578602), .Styles.Normal)
                altStyle.BackColor = ReportGrid.Styles.Alternate.BackColor
                altStyle.Border.Direction = BorderDirEnum.Vertical
                altStyle.Border.Color = Color.Black
            End If

            If Not .Styles.Contains(GetLocalizedText(578628)) Then
                st = .Styles.Add(StringResources2.StringTable.GetMessageText(578628), .Styles.Normal)
                st.BackColor = ReportGrid.Styles.Normal.BackColor
                st.Border.Direction = BorderDirEnum.Vertical
                st.Border.Color = Color.Black
            End If
        End With

        colStyle = st

        ReportGrid.AllowFiltering = False
        ReportGrid.AllowMerging = AllowMergingEnum.Free
        ReportGrid.Rows(0).AllowMerging = True

        ' A second fixed row is added only once, because later calls already find two fixed rows.
        ' Row 1 copies the style of row 0 so the header looks like one block.
        If ReportGrid.Rows.Fixed = 1 Then
            ReportGrid.Rows.Insert(1)
            ReportGrid.Rows.Fixed = 2
        End If
        ReportGrid.Rows(1).Style = ReportGrid.Rows(0).Style
        ReportGrid.Rows(0).AllowMerging = True

        For col = 0 To ReportGrid.Cols.Count - 1
            If ReportGrid.Cols(col).Visible Then
                ReportGrid.Cols(col).AllowMerging = True
            End If
        Next

        ' Every date label gives five column names: the bare label and the label with each of four
        ' suffixes. With three labels, heads holds 15 names, in label order.
        heads = New List(Of String)
        For n = 0 To _dateLabels.Count - 1
            heads.Add(_dateLabels(n))
            heads.Add(_dateLabels(n) & GetLocalizedText(578686))
            heads.Add(_dateLabels(n) & GetLocalizedText(578560))
            heads.Add(_dateLabels(n) & GetLocalizedText(578712))
            heads.Add(_dateLabels(n) & GetLocalizedText(571314))
        Next

        ' This sentinel keeps the first data row from toggling the band.
        lastGroup = GetLocalizedText(16318)
        For row = ReportGrid.Rows.Fixed To ReportGrid.Rows.Count - 1
            ' The members of a level-1 group row are the rows below it, up to the next node of a
            ' lower level.
            If ReportGrid.Rows(row).IsNode AndAlso ReportGrid.Rows(row).Node.Level = 1 Then
                For dataRow = row + 1 To ReportGrid.Rows.Count - 1
                    If ReportGrid.Rows(dataRow).IsNode AndAlso ReportGrid.Rows(dataRow).Node.Level < ReportGrid.Rows(row).Node.Level Then
                        Exit For
                    End If

                    If Not ReportGrid.Rows(dataRow).IsNode Then
                        ' The member's start date seeds the day headings. Each heading with the
                        ' day suffix moves it forward one day, so with start D the first label's
                        ' day column gets D, the second D+1, and so on. A value that CDate cannot
                        ' convert raises an exception that is not caught here.
                        start = CDate(ReportGrid(dataRow, GetLocalizedText(578574)))
                        For i = 0 To heads.Count - 1
                            If heads(i).EndsWith(StringResources2.StringTable.GetMessageText(578560)) Then
                                mday = ReportGrid.Cols.IndexOf(heads(i))
                                ' Only an empty group cell is filled. The first member row
                                ' therefore sets the dates, and later members only repeat the
                                ' stepping.
                                If ReportGrid(row, mday) Is Nothing Then
                                    ReportGrid(row, mday) = Format(start, GetLocalizedText(578726))
                                    dayStyle = ReportGrid.GetCellStyle(row, mday)
                                    ' A cell with no style of its own gets a new top-aligned
                                    ' style, named after the formatted date and based on the style
                                    ' named by resource 578670.
                                    If dayStyle Is Nothing Then
                                        dayStyle = ReportGrid.Styles.Add(Format(start, GetLocalizedText(16782)), GetLocalizedText(578670))
                                        dayStyle.TextAlign = TextAlignEnum.CenterTop
                                    End If
                                    ReportGrid.SetCellStyle(row, mday, dayStyle)
                                End If
                                start = start.AddDays(1)
                            End If

                            ' These column settings are reapplied for every member row, writing
                            ' the same values each time.
                            If heads(i).EndsWith(GetLocalizedText(571314)) Then
                                fmtCol = ReportGrid.Cols.IndexOf(heads(i))
                                If fmtCol >= 0 Then
                                    ReportGrid.Cols(fmtCol).Format = GetLocalizedText(17134)
                                    ReportGrid.Cols(fmtCol).StyleNew.TextAlign = TextAlignEnum.RightCenter
                                    ReportGrid.Cols(fmtCol).AllowMerging = False
                                End If
                            End If

                            If heads(i).EndsWith(GetLocalizedText(578560)) Then
                                textCol = ReportGrid.Cols.IndexOf(heads(i))
                                If textCol >= 0 Then
                                    ReportGrid.Cols(textCol).Format = ""
                                    ReportGrid.Cols(textCol).StyleNew.TextAlign = TextAlignEnum.LeftTop
                                    ReportGrid.Cols(textCol).AllowMerging = False
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            If Not ReportGrid.Rows(row).IsNode Then
                ReportGrid.Rows(row).AllowMerging = False
                groupValue = CStr(ReportGrid(row, GetLocalizedText(67442)))
                ' The band flips whenever the group value differs from the previous data row's
                ' value, so values A, A, B, C get st, st, altStyle, st.
                If groupValue <> lastGroup AndAlso lastGroup <> GetLocalizedText(16318) Then
                    If colStyle.Equals(altStyle) Then
                        colStyle = st
                    Else
                        colStyle = altStyle
                    End If
                End If
                ReportGrid.Rows(row).Style = colStyle

                For n = 0 To heads.Count - 1
                    ms = heads(n)
                    colIndex = ReportGrid.Cols.IndexOf(ms)
                    If colIndex >= 0 Then
                        cellText = ""
                        Try
                            ' If the cell or the prefix column holds Nothing, ToString throws. The
                            ' empty Catch then skips the cell, which keeps the row's band style.
                            cellText = ReportGrid.Rows(row)(colIndex).ToString
                            prefix = ReportGrid(row, GetLocalizedText(43298)).ToString
                            If cellText IsNot Nothing Then
                                ' The name joins the row's prefix value, a separator and the cell
                                ' text. A style is applied only if one of that name already
                                ' exists, so cells can be colored by their value.
                                styleName = prefix & StringResources2.StringTable.GetMessageText(33444) & cellText
                                If ReportGrid.Styles.Contains(styleName) Then
                                    ReportGrid.SetCellStyle(row, colIndex, ReportGrid.Styles(styleName))
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next

                lastGroup = groupValue
            End If
        Next

        ReportGrid.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter
        ReportGrid.Styles.Normal.TextAlign = TextAlignEnum.LeftCenter
        ReportGrid.Styles.Add(StringResources2.StringTable.GetMessageText(578754))

        For n = 0 To heads.Count - 1
            tmp = heads(n)
            ' Row 0 gets the text before the first separator and row 1 gets the rest. Because
            ' merging is allowed on row 0, equal first parts in adjacent columns merge into one
            ' spanning heading. A name with no separator puts the whole name in both rows.
            firstWord = Split(tmp, GetLocalizedText(4832))(0)
            headCol = ReportGrid.Cols.IndexOf(tmp)
            If headCol >= 0 Then
                ReportGrid.Rows(0)(headCol) = firstWord
                ReportGrid.Rows(1)(headCol) = tmp.Replace(firstWord & StringResources2.StringTable.GetMessageText(4832), "")
            End If
        Next

        For col = ReportGrid.Cols.Count - 1 To 0 Step -1
            ' Columns whose names end in this suffix get the same format as the fifth-suffix
            ' columns.
            If ReportGrid.Cols(col).Name.EndsWith(StringResources2.StringTable.GetMessageText(578774)) Then
                ReportGrid.Cols(col).Format = GetLocalizedText(17134)
            End If
        Next

        ' Sizing runs after all text and styles are set, so column widths and wrapped row heights
        ' fit the final two-row header.
        ReportGrid.AutoSizeCols()
        ReportGrid.AutoSizeRows()
        ReportGrid.Redraw = True

        ' Invoked directly with no sender or event arguments as the final step.
        TitleValuesChanged(Nothing, Nothing)
    End Sub
End Class
End Namespace

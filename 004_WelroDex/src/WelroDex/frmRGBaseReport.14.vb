' Applies a saved set of grid customisations to the report grid and its grouping control.
' Selecting a custom report resets the report, restores the chosen ID and hands it to
' ApplyCustomisation. ApplyReportGridActions reads column order, private, grouped, hidden,
' formatted, wrapped, sorted and locked columns from GridActions. It then pushes them onto
' ReportGrid and ReportGroup, with redraw switched off until the end.
Imports System.Linq
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    ' Repeats IsCustom and ReportGrid of frmRGBaseReport.3.vb (line 122) and .4.vb (line 27), the copies that are built.
#If False Then
    Public Property IsCustom As Boolean

    Public Property ReportGrid As C1.Win.C1FlexGrid.C1FlexGrid
#End If

#Region "Custom Reports"

    Private Sub OnCustomReportSelected(sender As Object, e As EventArgs)
        btnRemoveCustom.Enabled = False
        ' Ignores selection changes raised while the form is loading.
        If Loading Then Exit Sub

        btnRemoveCustom.Enabled = False
        If cmbCustomReports.Items.Count = 0 Then Exit Sub

        ' Detaches this handler so that setting SelectedValue below does not re-enter it; it is
        ' attached again before exiting.
        RemoveHandler cmbCustomReports.SelectedIndexChanged, AddressOf OnCustomReportSelected

        ' Captured before ResetReport so the same report can be reselected afterwards.
        Dim nCustomReportID As String = CStr(cmbCustomReports.SelectedValue)

        ResetReport(False)
        ' Leaves the first entry (index 0) unremovable; only later entries enable the remove
        ' button.
        btnRemoveCustom.Enabled = cmbCustomReports.SelectedIndex > 0
        cmbCustomReports.SelectedValue = nCustomReportID
        LoadCustomReportID = nCustomReportID
        ApplyCustomisation(nCustomReportID)

        AddHandler cmbCustomReports.SelectedIndexChanged, AddressOf OnCustomReportSelected

    End Sub

    Public Sub ApplyReportGridActions()
        Dim z As clGRidActions = GridActions
        Dim reportGroups As String = ""
        Dim groups As String
        Dim Col As Integer
        Dim pos As Integer
        Dim csEdit As CellStyle
        Dim wrapApplied As Boolean

        ReportGrid.Redraw = False

        ' Walks the sequence from last to first, moving each column that exists to its saved
        ' position; columns no longer in the grid give IndexOf -1 and are skipped.
        For i As Long = GridActions.ColumnSequence.Count - 1 To 0 Step -1
            Col = ReportGrid.Cols.IndexOf(z.ColumnSequence.Values(CInt(i)).ColName)
            pos = z.ColumnSequence.Values(CInt(i)).Sequence
            If Col >= 0 AndAlso pos >= 0 Then
                Try
                    ReportGrid.Cols(Col).Move(pos)
                Catch ex As Exception
                End Try
            End If
        Next

        groups = ReportGroup.Groups

        ReportGroup.NumericActionColumns = z.NumericActionColumns

        ReportGroup.PrivateColumnNames = z.PrivateColumns

        ' Drops each private column from the group list, e.g. "Name, Site, Owner" with private
        ' "Site" becomes "Name,Owner".
        For j As Long = 0 To z.PrivateColumns.Count - 1
            Dim privateName As String = z.PrivateColumns.Values(CInt(j)).ColName
            groups = String.Join(",", groups.Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> "" AndAlso s <> privateName))
        Next

        ' Tidies the list once private names are removed, e.g. "Name, Site" becomes
        ' "Name,Site".
        groups = groups.Replace(", ", ",").Trim()

        ' Trims a trailing comma, e.g. "Name,Site," becomes "Name,Site".
        If groups.EndsWith(",") Then
            groups = Strings.Left(groups, Len(groups) - 1)
        End If

        ' Drops a leading comma only when something follows it, e.g. ",Name" becomes "Name"; a
        ' lone "," is kept.
        If groups.StartsWith(",") And Len(groups) >= 2 Then
            groups = Mid(groups, 2, Len(groups))
        End If

        reportGroups = ""

        If z.GroupedColumns.Count > 0 Then
            ' With 2 grouped columns this is column 3, which is autosized and then widened by 10%,
            ' e.g. width 100 becomes 110.
            Dim firstCol As Integer = CInt(z.GroupedColumns.Count + 1)
            If firstCol <= ReportGrid.Cols.Count - 1 Then
                ReportGrid.AutoSizeCol(firstCol)
                ReportGrid.Cols(firstCol).Width = CInt(ReportGrid.Cols(firstCol).Width * 1.1)
                ReportGrid.Cols(firstCol).Visible = True
            End If

            Dim lstProcessedGroupCols As New List(Of String)
            Dim noGroupCols As Integer = z.GroupColumnOrder.Count - 1

            ' Builds the group list in saved order, skipping repeats, e.g. Site, Name, Site gives
            ' "Site,Name"; each group column found in the grid is autosized and hidden.
            For k As Integer = 0 To noGroupCols
                If Not lstProcessedGroupCols.Contains(z.GroupColumnOrder(k)) Then
                    lstProcessedGroupCols.Add(z.GroupColumnOrder(k))
                    reportGroups = reportGroups & z.GroupColumnOrder(k) & ","
                    Dim groupCol As Integer = ReportGrid.Cols.IndexOf(z.GroupColumnOrder(k))
                    If groupCol >= 0 Then
                        ReportGrid.AutoSizeCol(groupCol)
                        ReportGrid.Cols(groupCol).Visible = False
                    End If
                End If
            Next

            If reportGroups.EndsWith(",") Then
                reportGroups = Strings.Left(reportGroups, Len(reportGroups) - 1)
            End If
        End If

        ' Repeats the column moves after the group columns have been resized and hidden.
        For lcol As Long = GridActions.ColumnSequence.Count - 1 To 0 Step -1
            Col = ReportGrid.Cols.IndexOf(z.ColumnSequence.Values(CInt(lcol)).ColName)
            pos = z.ColumnSequence.Values(CInt(lcol)).Sequence
            If Col >= 0 AndAlso pos >= 0 Then
                Try
                    ReportGrid.Cols(Col).Move(pos)
                Catch ex As Exception
                End Try
            End If
        Next

        ' Custom reports keep the group list read from ReportGroup, minus private columns, instead
        ' of the one built from GroupColumnOrder.
        If IsCustom Then
            reportGroups = groups
        End If

        ReportGroup._dirty = True
        ReportGroup.Groups = reportGroups

        ' An empty group string still splits into one empty entry, so the loop always runs at
        ' least once.
        Dim colArray() As String = reportGroups.Split(","c)
        If colArray.Length > 0 Then
            For n As Integer = 0 To colArray.Length - 1
                ' Removes grouped columns from GridActions' own hidden list, so the hiding pass
                ' below skips them.
                If z.HiddenColumns.ContainsKey(colArray(n).Trim()) Then
                    z.HiddenColumns.Remove(colArray(n).Trim())
                End If
            Next
        End If

        For h As Integer = 0 To CInt(z.HiddenColumns.Count - 1)
            Dim hiddenCol As Integer = ReportGrid.Cols.IndexOf(z.HiddenColumns.Values(h).ColName)
            If hiddenCol >= 0 Then ReportGrid.Cols(hiddenCol).Visible = False
        Next

        For f As Integer = 0 To CInt(z.ColumnFormats.Count - 1)
            RemoveHandler ReportGroup.ShowGridCounts, AddressOf ShowGridCounts3
            RemoveHandler ReportGrid.GridChanged, AddressOf ShowGridCounts

            Dim iColNumber As Integer = ReportGrid.Cols.IndexOf(z.ColumnFormats.Keys(f))

            ' Formats for columns missing from the grid are skipped rather than failing.
            If iColNumber < 0 Then
                'if we have changed a datatable schema, and the column is not returned
                Continue For
            End If

            ' An empty format leaves the column's current format in place.
            If z.ColumnFormats.Values(f).ColumnFormat <> "" Then
                ReportGrid.Cols(iColNumber).Format = z.ColumnFormats.Values(f).ColumnFormat
            End If
        Next

        wrapApplied = False

        'Apply Column Word Wrap Settings...
        For w As Integer = 0 To CInt(z.WrapColumns.Count - 1)
            Dim iColNumber As Integer = ReportGrid.Cols.IndexOf(z.WrapColumns.Keys(w))
            If iColNumber >= 0 Then
                If z.WrapColumns.Values(w).WordWrap Then
                    ' Each wrapped column gets its own named style; any style with that name is
                    ' removed first so Add does not clash with an earlier run.
                    Dim styleName As String = z.WrapColumns.Keys(w) & StringResources2.StringTable.GetMessageText(547156)
                    styleName = styleName.Replace(StringResources2.StringTable.GetMessageText(4832), StringResources2.StringTable.GetMessageText(25222))

                    If ReportGrid.Styles.Contains(styleName) Then
                        ReportGrid.Styles.Remove(styleName)
                    End If

                    csEdit = ReportGrid.Styles.Add(styleName)

                    Try
                        csEdit.WordWrap = True
                        csEdit.TextAlign = TextAlignEnum.GeneralTop
                        ReportGrid.Cols(iColNumber).Style = csEdit
                        ReportGrid.Cols(iColNumber).Width = z.WrapColumns.Values(w).WordWrapColWidth
                        wrapApplied = True
                        ' Reapplies any saved format after the wrap style is assigned to the
                        ' column.
                        If z.ColumnFormats.ContainsKey(z.WrapColumns.Keys(w)) Then
                            ReportGrid.Cols(iColNumber).Format = z.ColumnFormats(z.WrapColumns.Keys(w)).ColumnFormat
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next

        For sortCol As Integer = 0 To CInt(z.SortedColumns.Count - 1)
            Dim iSortedColumnNo As Integer = ReportGrid.Cols.IndexOf(z.SortedColumns.Keys(sortCol))
            If iSortedColumnNo >= 0 Then
                ' A saved sort of None is skipped, so it never clears an existing sort on that
                ' column.
                If z.SortedColumns.Values(sortCol).ColSort = SortFlags.None Then Continue For
                ReportGrid.Cols(iSortedColumnNo).Sort = z.SortedColumns.Values(sortCol).ColSort
            End If
        Next

        ' Rows are resized only when some column wraps, since wrapped text needs taller rows.
        If wrapApplied Then
            ReportGrid.AllowResizing = AllowResizingEnum.Both
            ReportGrid.AutoSizeRows()
        End If

        ReportGroup.LockedColumnsNames = z.LockedColumns

        ReportGrid.Invalidate()

        ReportGroup.UpdateGroups()

        ' Redraw is turned back on only after every setting and the group update are applied.
        ReportGrid.Redraw = True

        z = Nothing

    End Sub

#End Region

End Class
End Namespace

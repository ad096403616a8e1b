' Applies the report grid's column customisations and clipboard copies when a menu item is
' clicked, and is compiled only when SILVERLIGHT is not defined. The handler reads a nested
' property of the sender through late-bound CallByName calls. It then picks a branch from that
' value: some branches relabel the sender and call Customised, and others copy grid cells to the
' clipboard and return at once. After that, the sender's text chooses a GridActions collection.
' The ms value chooses whether the current column, all columns or a named column is hidden, shown
' or given a page break. Column formats, page-break check boxes and column widths are then
' refreshed, using the shared ReportGrid, GridActions and ReportGroup state.
#If Not SILVERLIGHT Then
Imports C1.Win.C1FlexGrid
Imports StringTableText = StringTable.StringTable

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    ' Repeats ReportGrid (.4.vb line 27), HideToolStripMenuItem (.2.Designer.vb), UnhideToolStripMenuItem (.3.designer.vb) and ReportGroup (the designer's _ReportGroup, .Designer.vb), the copies that are built.
#If False Then
    Friend WithEvents ReportGrid As C1FlexGrid
    Friend WithEvents HideToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UnhideToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ReportGroup As FlexGroupControl
#End If

#Region " Menu Action "

    ''' <summary>
    ''' sender is typed Object, so sender.Text and the CallByName chains are resolved at run time.
    ''' Any object that exposes these members can drive this handler.
    ''' </summary>
    Public Sub menuaction(sender As Object, e As System.EventArgs) Handles CopySelectionWithHeadingsToolStripMenuItem.Click

        ' ms and msvalue read the same two-step property chain. ms is the String form used by the
        ' plain Select Case statements, and msvalue stays an Object for the comparisons inside
        ' Select Case True.
        Dim ms As String = CStr(CallByName(CallByName(sender, StringTableText.GetMessageText(27414), CallType.Get),
                                           StringTableText.GetMessageText(25192), CallType.Get))
        Dim colname As String = ""
        Dim msvalue As Object = CallByName(CallByName(sender, StringTableText.GetMessageText(27414), CallType.Get),
                                           StringTableText.GetMessageText(25192), CallType.Get)

        ' Select Case True runs only the first Case whose expression is True, so the order of the
        ' cases matters. The last case tests sender.Text instead of msvalue, so it is reached only
        ' when no msvalue case matched.
        Select Case True

            ' Each of the first four branches rewrites sender.Text before calling Customised. The
            ' second half of this method dispatches on that text, so the relabel decides which
            ' collection and menu are handled below.
            Case msvalue = StringTableText.GetMessageText(181262)
                sender.Text = StringTableText.GetMessageText(248014)
                Customised(sender, FlexGroupControl.eCustomisationAction.ColumnTotaled)

            Case msvalue = StringTableText.GetMessageText(539954)
                sender.Text = StringTableText.GetMessageText(547172)
                Customised(sender, FlexGroupControl.eCustomisationAction.ColumnAveraged)

            Case msvalue = StringTableText.GetMessageText(540018)
                sender.Text = StringTableText.GetMessageText(547182)
                Customised(sender, FlexGroupControl.eCustomisationAction.ColumnHidden)

            Case msvalue = StringTableText.GetMessageText(540152)
                sender.Text = StringTableText.GetMessageText(547194)
                Customised(sender, FlexGroupControl.eCustomisationAction.ColumnPageBreak)

            Case msvalue = StringTableText.GetMessageText(540240) OrElse
                msvalue = StringTableText.GetMessageText(540360) OrElse
                msvalue = StringTableText.GetMessageText(540484)

                ' The selection corners are normalised so that r1 <= r2 and c1 <= c2 whatever the
                ' drag direction. For example, a drag from column 5 back to column 2 gives c1 = 2
                ' and c2 = 5.
                Dim cellrange As CellRange = ReportGrid.Selection
                Dim c1 As Integer = Math.Min(cellrange.c1, cellrange.c2)
                Dim c2 As Integer = Math.Max(cellrange.c1, cellrange.c2)
                Dim r1 As Integer = Math.Min(cellrange.r1, cellrange.r2)
                Dim r2 As Integer = Math.Max(cellrange.r1, cellrange.r2)

                Select Case ms
                    Case StringTableText.GetMessageText(540240)
                        ' A -1 in any corner means there is no selection, and the method returns
                        ' without touching the clipboard. The two selection copies differ only in
                        ' the sixth argument passed to CopyGridtoCB.
                        If c1 = -1 Then Return
                        If c2 = -1 Then Return
                        If r1 = -1 Then Return
                        If r2 = -1 Then Return
                        ' Using disposes the DelayCursor when the block ends, even if building the
                        ' text or setting the clipboard throws.
                        Using dc As New DelayCursor(ReportGrid)
                            Clipboard.SetText(Utilities.CopyGridtoCB(ReportGrid,
                                                                     r1,
                                                                     r2,
                                                                     c1,
                                                                     c2,
                                                                     False,
                                                                     False))
                        End Using

                    Case StringTableText.GetMessageText(540360)
                        If c1 = -1 Then Return
                        If c2 = -1 Then Return
                        If r1 = -1 Then Return
                        If r2 = -1 Then Return
                        Using dc As New DelayCursor(ReportGrid)
                            Clipboard.SetText(Utilities.CopyGridtoCB(ReportGrid,
                                                                     r1,
                                                                     r2,
                                                                     c1,
                                                                     c2,
                                                                     True,
                                                                     False))
                        End Using

                    ' The whole-grid copy has no selection check. It spans from the first
                    ' non-fixed row and column to the last ones. For example, with 1 fixed row and
                    ' a Rows.Count of 10, rows 1 to 9 are copied.
                    Case StringTableText.GetMessageText(540484)
                        Using dc As New DelayCursor(ReportGrid)
                            Clipboard.SetText(Utilities.CopyGridtoCB(ReportGrid,
                                                                     ReportGrid.Rows.Fixed,
                                                                     ReportGrid.Rows.Count - 1,
                                                                     ReportGrid.Cols.Fixed,
                                                                     ReportGrid.Cols.Count - 1,
                                                                     True,
                                                                     False))
                        End Using
                End Select
                ' Copy actions end here, so column formats, check boxes and autosizing below are
                ' not re-run after a copy.
                Return

            Case sender.Text = StringTableText.GetMessageText(547202)
                Customised(sender, FlexGroupControl.eCustomisationAction.ColumnHidden)

        End Select

        ' cols is late-bound because different branches store different GridActions collections in
        ' it. It stays Nothing when unit matches no case.
        Dim cols As Object = Nothing
        Dim unit As String = sender.Text.ToString.ToUpper

        Select Case unit
            Case StringTableText.GetMessageText(547194)
                cols = GridActions.PageBreaks
            Case StringTableText.GetMessageText(547182), StringTableText.GetMessageText(547202)
                cols = GridActions.HiddenColumns
            Case StringTableText.GetMessageText(248014)
                ' For totals and averages, NumActionColumn is also called with the current grid
                ' column and ms.
                cols = GridActions.NumericActionColumns(clGRidActions.ClColumnProperties.ecolNumericActions.Total)
                NumActionColumn(clGRidActions.ClColumnProperties.ecolNumericActions.Total,
                                ReportGrid.Col, ms)
            Case StringTableText.GetMessageText(547172)
                cols = GridActions.NumericActionColumns(clGRidActions.ClColumnProperties.ecolNumericActions.Average)
                NumActionColumn(clGRidActions.ClColumnProperties.ecolNumericActions.Average,
                                ReportGrid.Col, ms)
        End Select

        ' The three texts tested here are all assigned a collection in the Select above, so the
        ' CallByName calls on cols below get a value from one of those branches.
        If sender.Text = StringTableText.GetMessageText(547194) Or
            sender.Text = StringTableText.GetMessageText(547182) Or
            sender.Text = StringTableText.GetMessageText(547202) Then

            Dim mi As ToolStripMenuItem

            Select Case ms

                ' ms picks the scope of the action: one case acts on the current column, one acts
                ' on all columns, and Case Else treats ms itself as a column name.
                Case StringTableText.GetMessageText(547218)
                    ' A Col of -1 means there is no current column, and this branch then does
                    ' nothing.
                    If ReportGrid.Col <> -1 Then
                        colname = ReportGrid.Cols(ReportGrid.Col).Name
                        mi = PageBreakToolStripMenuItem
                        If sender.Text = StringTableText.GetMessageText(547182) Then
                            mi = HideToolStripMenuItem
                            ReportGrid.Cols(colname).Visible = False
                        End If

                        ' A settings entry is created or updated only when this late-bound call on
                        ' cols with colname returns False. An existing ColAction entry is reused
                        ' before addColumn is called, so a name is never added twice.
                        If Not CallByName(CallByName(cols, StringTableText.GetMessageText(517382), CallType.Get),
                                          StringTableText.GetMessageText(25228), CallType.Method, colname) Then
                            Dim ccol As clGRidActions.ClColumnProperties
                            If GridActions.ColAction.ContainsKey(colname) Then
                                ccol = GridActions.ColAction(colname)
                            Else
                                ccol = GridActions.addColumn(colname, True, -1, False, False,
                                                             clGRidActions.ClColumnProperties.ecolNumericActions.None,
                                                             False, Nothing)
                            End If
                            If sender.Text = StringTableText.GetMessageText(547182) Then
                                ccol.Visible = False
                            End If
                            If sender.Text = StringTableText.GetMessageText(547194) Then
                                ccol.PageBreak = True
                            End If
                        End If

                        ' The menu is rebuilt from cols whether or not the settings changed.
                        AddColToMenu(mi, cols,
                                     clGRidActions.ClColumnProperties.ecolNumericActions.None)
                    End If

                Case StringTableText.GetMessageText(381320)
                    mi = PageBreakToolStripMenuItem
                    If sender.Text = StringTableText.GetMessageText(547182) Then
                        mi = UnhideToolStripMenuItem
                        ' The loop reuses the outer colname variable. Columns listed in
                        ' GroupColumnOrder stay hidden in the grid.
                        For Each colname In CallByName(cols, StringTableText.GetMessageText(517382), CallType.Get)
                            If Not GridActions.GroupColumnOrder.Contains(colname) Then
                                ReportGrid.Cols(colname).Visible = True
                            End If
                        Next
                    End If

                    ' Every ColAction entry is visited. Hidden entries become visible unless they
                    ' are GroupBy columns, and page breaks are cleared only for the page-break
                    ' text.
                    For Each coli As clGRidActions.ClColumnProperties In GridActions.ColAction.Values
                        If sender.Text = StringTableText.GetMessageText(547182) Then
                            If Not coli.Visible AndAlso Not coli.GroupBy Then
                                coli.Visible = True
                            End If
                        End If
                        If sender.Text = StringTableText.GetMessageText(547194) AndAlso coli.PageBreak Then
                            coli.PageBreak = False
                        End If
                    Next

                    AddColToMenu(mi, cols,
                                 clGRidActions.ClColumnProperties.ecolNumericActions.None)

                ' The grid column is made visible before ColInfo is checked. Its stored Visible
                ' flag is set only when the entry exists and is not GroupBy.
                Case Else
                    mi = PageBreakToolStripMenuItem
                    colname = ms
                    If sender.Text = StringTableText.GetMessageText(547182) Or
                        sender.Text = StringTableText.GetMessageText(547202) Then
                        mi = UnhideToolStripMenuItem
                        ReportGrid.Cols(colname).Visible = True
                    End If

                    If GridActions.ColInfo(colname) IsNot Nothing Then
                        With GridActions.ColInfo(colname)
                            If (sender.Text = StringTableText.GetMessageText(547182) Or
                                sender.Text = StringTableText.GetMessageText(547202)) AndAlso Not .GroupBy Then
                                .Visible = True
                            ElseIf sender.Text = StringTableText.GetMessageText(547194) Then
                                .PageBreak = False
                            End If
                        End With
                    End If

                    AddColToMenu(mi, cols,
                                 clGRidActions.ClColumnProperties.ecolNumericActions.None)
                    ' Only this named-column branch marks ReportGroup as dirty and calls
                    ' UpdateGroups after the change.
                    ReportGroup._dirty = True
                    ReportGroup.UpdateGroups()

            End Select
        End If

        With GridActions
            ' Stored formats are re-applied after each non-copy action. A key with no matching
            ' grid column gets index -1 and is skipped, and an empty format string leaves the
            ' column's current format in place.
            For j As Integer = 0 To .ColumnFormats.Count - 1
                Dim colindex As Integer = ReportGrid.Cols.IndexOf(.ColumnFormats.Keys(j))
                If colindex >= 0 Then
                    If .ColumnFormats.Values(j).ColumnFormat <> "" Then
                        ReportGrid.Cols(colindex).Format = .ColumnFormats.Values(j).ColumnFormat
                    End If
                End If
            Next
        End With

        ' The check boxes are refreshed and the columns autosized last, so widths match the new
        ' visibility and formats.
        DoPageBreakCheckBoxes()
        ReportGrid.AutoSizeCols()
    End Sub

#End Region


End Class
End Namespace
#End If

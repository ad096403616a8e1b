' Handles the clicks on this form's request grids and on its two "more" link labels. A
' double-click is routed by the clicked column. One column saves the row's base64 attachments to a
' folder the user picks, and another flips the cell's value. A third selects the matching
' availability rows and highlights the request's days on the calendar, and a fourth opens the
' leave or availability editor. Each link label click flips the label's own text between two
' values and shows or docks the calendar and request panels to match. ShowColsForGrid reads
' llReqMore's current text to decide which columns to show.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Global.Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

    Private oMain As ebutils

    Private _AttachmentLists As SortedList(Of String, ListOfLeaveRequestAttachments)

    ''' <summary>
    ''' Columns strictly between the two marker columns are shown only while llReqMore's text starts
    ''' with a given message text. From one column before the second marker to the last column, all
    ''' are hidden. With markers at 3 and 8, columns 4 to 6 follow the label and 7 onward end
    ''' hidden.
    ''' </summary>
    Public Sub ShowColsForGrid(ByVal WhichGrid As C1FlexGrid)
        ' Drawing is restored only if it was on before, so a caller that had already suspended
        ' drawing keeps it suspended.
        Dim bRedraw As Boolean = WhichGrid.Redraw
        WhichGrid.Redraw = False
        For nCol As Integer = WhichGrid.Cols.IndexOf(StringTable.StringTable.GetMessageText(682142)) + 1 To WhichGrid.Cols.IndexOf(StringTable.StringTable.GetMessageText(528106)) - 1
            WhichGrid.Cols(nCol).Visible = llReqMore.Text.StartsWith(StringTable.StringTable.GetMessageText(684982))
        Next
        For nCol As Integer = WhichGrid.Cols.IndexOf(StringTable.StringTable.GetMessageText(528106)) - 1 To WhichGrid.Cols.Count - 1
            WhichGrid.Cols(nCol).Visible = False
        Next
        Call ReqGridAutoSizeRowsAndCols(WhichGrid)
        If bRedraw Then WhichGrid.Redraw = True
    End Sub

    ''' <summary>
    ''' Picks the grid on the selected tab: index 1 means the confirmed and declined grid, and any
    ''' other index means the requests grid.
    ''' </summary>
    Private Sub ToggleRequestsPanel(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim WhichGrid As C1FlexGrid = grdRequests
        If Me.tcRequests.SelectedIndex = 1 Then WhichGrid = Me.grdConfirmedDeclinedRequests
        ControlTools.ControlLayout.SetWaitCursor(Me)
        ' The sender's Text is read and written late-bound through CallByName. The test calls a
        ' method on the text with one message text. Both branches call another method with the two
        ' message texts swapped, so each click flips the label and the next click takes the other
        ' branch.
        If CBool(CallByName(CallByName(sender, StringTable.StringTable.GetMessageText(32438), CallType.Get), StringTable.StringTable.GetMessageText(34202), CallType.Method, StringTable.StringTable.GetMessageText(684994))) Then
            CallByName(sender, StringTable.StringTable.GetMessageText(32438), CallType.Let, CallByName(CallByName(sender, StringTable.StringTable.GetMessageText(32438), CallType.Get), StringTable.StringTable.GetMessageText(325658), CallType.Method, StringTable.StringTable.GetMessageText(684994), StringTable.StringTable.GetMessageText(684982)))
            ' ShowColsForGrid runs after the text has flipped, because it reads llReqMore's new
            ' text.
            If sender Is llReqMore Then
                Me.pnlCal.Visible = False
                Me.pnlRequests.Dock = DockStyle.Fill
                ShowColsForGrid(WhichGrid)
            End If
            ' In this branch the calendar alone stays visible; the other branch shows both panels
            ' side by side.
            If sender Is llCalMore Then
                Me.pnlCal.Visible = True
                Me.pnlRequests.Visible = False
                Me.pnlRequests.Dock = DockStyle.Left
            End If
        Else
            CallByName(sender, StringTable.StringTable.GetMessageText(32438), CallType.Let, CallByName(CallByName(sender, StringTable.StringTable.GetMessageText(32438), CallType.Get), StringTable.StringTable.GetMessageText(325658), CallType.Method, StringTable.StringTable.GetMessageText(684982), StringTable.StringTable.GetMessageText(684994)))
            If sender Is llReqMore Then
                Me.pnlCal.Visible = True
                Me.pnlRequests.Dock = DockStyle.Left
                ShowColsForGrid(WhichGrid)
            End If
            If sender Is llCalMore Then
                Me.pnlCal.Visible = True
                Me.pnlRequests.Visible = True
                Me.pnlRequests.Dock = DockStyle.Left
            End If
        End If
        ' Runs for either label and either branch, so the request panel is re-fitted after every
        ' toggle.
        FitRequestPanelToGrid(WhichGrid)
        ControlTools.ControlLayout.ResetCursor(Me)
    End Sub

    Private Sub grdRequests_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim AnyGrid As C1FlexGrid
        Dim ocg As C1FlexGrid
        Dim nRow As Integer
        Dim nCol As Integer
        Dim sUniqueKey As String
        Dim LARA As ListOfLeaveRequestAttachments
        Dim oFB As FolderBrowserDialog
        Dim sPath As String
        Dim sAttachFileText As String
        Dim sAttachLink As String
        Dim sDateColumn As String
        Dim sAttachFileName As String
        Dim sFileName As String
        Dim nMaxFileIndex As Integer
        Dim nFileIndex As Integer
        Dim oLARAI As LeaveRequestAttInfo
        Dim bFileContent() As Byte
        Dim sAttachmentFileName As String
        Dim dRequestDate As Date
        Dim dTrackDate As Date
        Dim sFind As String
        Dim ogAvailability As C1FlexGrid
        Dim nRow1 As Integer
        Dim crTemp As CellRange

        ' The grid is taken from sender, so the same handler can serve both request grids.
        AnyGrid = CType(sender, C1FlexGrid)
        Me.Cursor = Cursors.WaitCursor
        Try
        ocg = AnyGrid
        nRow = ocg.Row
        nCol = ocg.Col
        ' Row 0 and anything below it are ignored; the Finally block still restores the cursor.
        If nRow <= 0 Then Exit Sub
        ocg.Row = ocg.Row
        ocg.Col = ocg.Col

        ' A DBNull key stays empty and is then looked up in _attachments like any other key.
        sUniqueKey = ""
        If Not IsDBNull(AnyGrid.Rows(AnyGrid.Row)(StringTable.StringTable.GetMessageText(682166))) Then
            sUniqueKey = CStr(AnyGrid.Rows(AnyGrid.Row)(StringTable.StringTable.GetMessageText(682166)))
        End If

        If nCol = AnyGrid.Cols(StringTable.StringTable.GetMessageText(682142)).Index Then
            LARA = Nothing
            If AnyGrid(nRow, nCol) Is Nothing Then Exit Sub
            ' Acts only when the cell holds one particular message text and the row's key has an
            ' attachment list.
            If _utils.DBValue(AnyGrid(nRow, nCol)).ToString() <> StringTable.StringTable.GetMessageText(682200) Then Exit Sub
            If _attachments.ContainsKey(sUniqueKey) Then
                LARA = _attachments(sUniqueKey)
            Else
                Exit Sub
            End If

            oFB = New FolderBrowserDialog
            Try
                If oFB.ShowDialog() <> DialogResult.OK Then Exit Sub
                sPath = oFB.SelectedPath
            Finally
                ' The dialog is disposed even when a cancel leaves the handler early.
                oFB.Dispose()
            End Try

            sAttachFileText = AnyGrid.Rows(AnyGrid.Row)(StringTable.StringTable.GetMessageText(272256)).ToString()
            sAttachLink = CStr(AnyGrid(AnyGrid.Row, StringTable.StringTable.GetMessageText(178570)))
            sDateColumn = StringTable.StringTable.GetMessageText(67464)
            ' The date in the file name comes from a different column when chkShowByDay is ticked.
            If Me.chkShowByDay.Checked Then sDateColumn = StringTable.StringTable.GetMessageText(682116)
            sAttachFileName = Format(AnyGrid(AnyGrid.Row, sDateColumn), StringTable.StringTable.GetMessageText(17108))

            sFileName = ""
            nMaxFileIndex = LARA.Items.Count - 1
            nFileIndex = 0
            ' Each item is decoded from base64 and written to disk, replacing any file of the same
            ' name. Two items with the same stored name in one row map to one path, and the later
            ' one wins. Only the name part is cleaned, so the folder's separators survive. The
            ' first path written is kept for opening.
            While nFileIndex <= nMaxFileIndex
                oLARAI = LARA.Items(nFileIndex)
                bFileContent = Convert.FromBase64String(oLARAI.rawb64)
                sAttachmentFileName = StringTable.StringTable.GetMessageText(685006) & sAttachFileText & StringTable.StringTable.GetMessageText(25248) & sAttachLink & StringTable.StringTable.GetMessageText(25248) & sAttachFileName & StringTable.StringTable.GetMessageText(25248) & oLARAI.filename
                sAttachmentFileName = sPath & StringTable.StringTable.GetMessageText(17466) & ToFileNameOnly(sAttachmentFileName)
                My.Computer.FileSystem.WriteAllBytes(sAttachmentFileName, bFileContent, False)
                If sFileName = "" Then sFileName = sAttachmentFileName
                nFileIndex += 1
            End While

            ' Nothing is opened unless the user answers Yes. If the list had no items, a message
            ' is shown instead.
            If MessageBox.Show(Me, StringTable.StringTable.GetMessageText(685044), StringTable.StringTable.GetMessageText(685118), MessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub
            If sFileName <> "" Then
                Process.Start(sFileName)
            Else
                MessageBox.Show(Me, StringTable.StringTable.GetMessageText(685152))
            End If
            Exit Sub

        ElseIf nCol = AnyGrid.Cols(StringTable.StringTable.GetMessageText(320574)).Index Then
            ' Exit Sub skips the editor check below.
            AnyGrid(nRow, nCol) = Not AnyGrid(nRow, nCol)
            Me.Cursor = Cursors.Default
            Exit Sub

        ElseIf nCol = AnyGrid.Cols(StringTable.StringTable.GetMessageText(495742)).Index Then
            dRequestDate = CDate(AnyGrid(nRow, StringTable.StringTable.GetMessageText(67464)))
            dTrackDate = CDate(AnyGrid(nRow, StringTable.StringTable.GetMessageText(67484)))
            sFind = AnyGrid(nRow, StringTable.StringTable.GetMessageText(67442)).ToString()

            ogAvailability = Me.grdAvailability
            ogAvailability.Redraw = False
            ' List-box mode lets whole rows be selected. The range runs from the first match to
            ' the last one found, so with matches at rows 5 and 9, rows 5 to 9 are all selected,
            ' including non-matching rows in between.
            ogAvailability.SelectionMode = SelectionModeEnum.ListBox
            nRow1 = ogAvailability.FindRow(sFind, 0, ogAvailability.Cols(StringTable.StringTable.GetMessageText(67442)).Index, False)
            If nRow1 > 0 Then
                ogAvailability.TopRow = nRow1
                ogAvailability.Row = nRow1
                crTemp = New CellRange
                crTemp.r1 = nRow1
                crTemp.r2 = nRow1
                crTemp.c1 = 0
                crTemp.c2 = ogAvailability.Cols.Count - 1
                ' Keeps searching after each hit until FindRow finds no further row.
                While nRow1 > 0
                    nRow1 = ogAvailability.FindRow(sFind, nRow1 + 1, ogAvailability.Cols(StringTable.StringTable.GetMessageText(67442)).Index, False)
                    If nRow1 > 0 Then crTemp.r2 = nRow1
                End While
                ' Old selections are cleared first, so only this request's range stays selected.
                ClearSelectedRows(ogAvailability, 0)
                ogAvailability.Select(crTemp, True)
                ogAvailability.ShowCell(crTemp.r1, 0)
            End If
            ogAvailability.Redraw = True
            ogAvailability = Nothing

            _calMain.HighlightDates.Clear()
            ' Adds every day from start to end inclusive; the 3rd to the 5th adds three dates. If
            ' the end is before the start, nothing is highlighted, but the calendar still scrolls
            ' to the start.
            While dRequestDate <= dTrackDate
                _calMain.HighlightDates.Add(dRequestDate)
                dRequestDate = dRequestDate.AddDays(1)
            End While
            ShowCalendarDate(_calMain, CDate(AnyGrid(nRow, StringTable.StringTable.GetMessageText(67464))))
        End If

        If nCol = AnyGrid.Cols(StringTable.StringTable.GetMessageText(272256)).Index Then
            ' A row whose status equals _excludedStatus opens the availability editor; any other
            ' status opens the leave editor.
            If ocg(nRow, StringTable.StringTable.GetMessageText(178570)).ToString() <> _excludedStatus Then
                EditLeaveFromRequestGrid(AnyGrid)
            Else
                EditAvailabilityFromRequestGrid(AnyGrid)
            End If
        End If

        ocg = Nothing
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Replaces each character that is invalid in a file name with an underscore, so "a/b" becomes
    ''' "a_b".
    ''' </summary>
    Private Shared Function ToFileNameOnly(ByVal sName As String) As String
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
            sName = sName.Replace(c, "_"c)
        Next
        Return sName
    End Function

    ''' <summary>
    ''' Unselects every row from fromRow on, so that selecting a request's availability rows in
    ''' list-box mode leaves only those rows selected.
    ''' </summary>
    Private Shared Sub ClearSelectedRows(ByVal grid As C1FlexGrid, ByVal fromRow As Integer)
        ' Math.Max keeps a negative start from indexing before the first row.
        For rowIndex As Integer = Math.Max(fromRow, 0) To grid.Rows.Count - 1
            grid.Rows(rowIndex).Selected = False
        Next
    End Sub

    ''' <summary>
    ''' Scrolls the calendar by whole rows until the date is on its first row, keeping the
    ''' weekday columns where they are. A date already on show leaves the calendar alone.
    ''' </summary>
    Private Shared Sub ShowCalendarDate(ByVal calendar As uctCalendar, ByVal showDate As Date)
        ' Math.Max guards against division by zero when a dimension is 0.
        Dim daysAcross As Integer = Math.Max(calendar._DaysAcross, 1)
        Dim daysShown As Integer = daysAcross * Math.Max(calendar._DaysDown, 1)
        Dim offset As Integer = CInt(showDate.Date.Subtract(calendar._StartDate.Date).TotalDays)
        If offset >= 0 AndAlso offset < daysShown Then Exit Sub
        ' Floor division, so a date before the start moves back far enough to be on show.
        Dim rows As Integer = CInt(Math.Floor(offset / daysAcross))
        calendar._StartDate = calendar._StartDate.AddDays(rows * daysAcross)
    End Sub

    ''' <summary>
    ''' The order of the availability rows of one date bucket: latest start first, and for equal
    ''' starts earliest end first, so that a row lying inside another sorts before it.
    ''' </summary>
    Private Shared Function CompareRowsByKey(ByVal first As Row, ByVal second As Row) As Integer
        Dim startColumn As String = StringResources2.StringTable.GetMessageText(67464)
        Dim endColumn As String = StringResources2.StringTable.GetMessageText(85926)
        ' The arguments are swapped so that starts sort in descending order; a start of the 5th
        ' comes before one of the 3rd.
        Dim result As Integer = Date.Compare(CDate(second(startColumn)), CDate(first(startColumn)))
        If result <> 0 Then Return result
        Return Date.Compare(CDate(first(endColumn)), CDate(second(endColumn)))
    End Function

    ''' <summary>
    ''' The ticked request rows are handled in the order they stand in the grid.
    ''' </summary>
    Private Shared Function CompareRowsByField(ByVal first As Row, ByVal second As Row) As Integer
        ' Compares by grid row index in ascending order.
        Return first.Index.CompareTo(second.Index)
    End Function

End Class
End Namespace

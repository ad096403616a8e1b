' Loads availability requests from Sportal into the grdRequests C1FlexGrid and colours them by
' day. The status filter comes from the three check boxes, or from OverRideCode when one is
' passed, and modSportal.Get_AvailabilityRequestsFromSportal returns the DataTable. A first pass
' appends a date to each of the seven day columns named in a comma-separated list. A second pass
' rewrites the week number through GetRosterWeekForDate, and then the table is sorted. The grid is
' then bound and grouped into a two-level tree, and each day cell gets a style chosen from the
' text before its first separator.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
    Partial Public Class frmAvailability
        Inherits Form

        ''' <summary>
        ''' Rebuilds grdRequests from scratch on each call, and a non-empty OverRideCode replaces
        ''' whatever statuses the check boxes select. An error inside the main Try ends in a message
        ''' box with the exception text and an early exit, so the grid may be left emptied or
        ''' part-filled.
        ''' </summary>
        Public Sub LoadRequestsGrid(Optional OverRideCode As String = "")

            Dim dt As DataTable
            Dim ColList As List(Of String)

            Dim dayIndex As Integer
            Dim rowIndex As Integer
            Dim requestDate As Date
            Dim requestEndDate As Date
            Dim requestWeek As Integer
            Dim dateKey As String
            Dim requestKey As String
            Dim weekDate As Date

            Dim dayOffset As Integer
            Dim dayCol As Integer
            Dim prevDayCol As Integer
            Dim sameWeekRows() As DataRow

            Dim nextWeekOffset As Integer
            Dim nextWeekCol As Integer
            Dim nextWeekPrevCol As Integer
            Dim nextWeekRows() As DataRow

            Dim pendingOffset As Integer
            Dim pendingCol As Integer
            Dim pendingPrevCol As Integer

            Dim requestRow As Integer
            Dim rowDate As Date
            Dim rowEndDate As Date
            Dim rowWeek As Integer
            Dim rowDateKey As String
            Dim weekStart As Date

            Dim greenStyle As CellStyle
            Dim redStyle As CellStyle
            Dim mergeCol As Integer
            Dim gridRow As Integer
            Dim gridCol As Integer
            Dim cellText As String
            Dim cellCodes() As String

            ' Unbinding and cutting the grid to its header row first means a failed or empty load
            ' shows no rows from the previous call.
            grdRequests.DataSource = Nothing
            grdRequests.Rows.Count = 1
            dt = Nothing

            Try
                ' Each ticked box adds its status texts, and the pending-approval box adds two.
                Dim StatusList As New List(Of String)

                If chkApproved.Checked Then
                    StatusList.Add(StringTable.StringTable.GetMessageText(23478))
                End If

                If chkShowPendingApproval.Checked Then
                    StatusList.Add(StringTable.StringTable.GetMessageText(52322))
                    StatusList.Add(StringTable.StringTable.GetMessageText(52364))
                End If

                If chkDeclined.Checked Then
                    StatusList.Add(StringTable.StringTable.GetMessageText(23586))
                End If

                ' With no box ticked, both boxes are ticked again so the form matches the list,
                ' and the approved status and the two statuses under the pending-approval box are used.
                If StatusList.Count = 0 Then
                    chkApproved.Checked = True
                    StatusList.Add(StringTable.StringTable.GetMessageText(23478))
                    chkShowPendingApproval.Checked = True
                    StatusList.Add(StringTable.StringTable.GetMessageText(52322))
                    StatusList.Add(StringTable.StringTable.GetMessageText(52364))
                End If

                ' The override wins over every check box, so only that single status is requested,
                ' though the boxes keep the state set above.
                If OverRideCode <> "" Then
                    StatusList.Clear()
                    StatusList.Add(OverRideCode)
                End If

                ' If this gives Nothing, the grid is bound to Nothing below and the method leaves
                ' without the closing message.
                dt = modSportal.Get_AvailabilityRequestsFromSportal(StatusList, chkShowAll.Checked, False)

                ' The position of a request's formatted date in this list is its day column index.
                ' The loops below assume the list holds seven names, so indexes 0 to 6 are valid.
                ColList = StringTable.StringTable.GetMessageText(750636).Split(","c).ToList()

                If dt IsNot Nothing Then

                    dayIndex = 0

                    ' First pass: writes a separator and a date into each day column, so each
                    ' request shows seven consecutive dates starting at its base date and wrapping
                    ' round the columns.
                    For rowIndex = 0 To dt.Rows.Count - 1

                        requestDate = CDate(dt.Rows(rowIndex)(StringTable.StringTable.GetMessageText(67464)))
                        requestEndDate = CDate(dt.Rows(rowIndex)(StringTable.StringTable.GetMessageText(67484)))
                        requestWeek = CInt(dt.Rows(rowIndex)(StringTable.StringTable.GetMessageText(587614)))
                        dateKey = requestDate.ToString(StringTable.StringTable.GetMessageText(219136))
                        dayIndex = ColList.IndexOf(dateKey)

                        requestKey = CStr(dt.Rows(rowIndex)(StringTable.StringTable.GetMessageText(683714)))
                        weekDate = requestDate

                        ' Rows matching this type value are split by their week number, and all
                        ' other rows fill their own seven columns.
                        If dt.Rows(rowIndex)(StringTable.StringTable.GetMessageText(750752)) = StringTable.StringTable.GetMessageText(12138) Then

                            If requestWeek = 1 Then

                                ' Example: if the date key sits at index 3, columns 3 to 6 get the
                                ' request date plus 0 to 3 days, then columns 0 to 2 get plus 4 to
                                ' 6 days, because the offset carries on across both loops.
                                dayOffset = 0

                                For dayCol = dayIndex To 6
                                    dt.Rows(rowIndex)(ColList(dayCol)) &= StringTable.StringTable.GetMessageText(12150) & weekDate.AddDays(dayOffset).ToString(StringTable.StringTable.GetMessageText(16782))
                                    dayOffset += 1
                                Next

                                ' The earlier columns are filled on the first row matching this
                                ' filter on requestKey, which need not be the current row, so the
                                ' wrapped days land on whichever row the filter picks first.
                                sameWeekRows = dt.Select(StringTable.StringTable.GetMessageText(750778) & requestKey & StringTable.StringTable.GetMessageText(750804))

                                For prevDayCol = 0 To dayIndex - 1
                                    sameWeekRows(0)(ColList(prevDayCol)) &= StringTable.StringTable.GetMessageText(12150) & weekDate.AddDays(dayOffset).ToString(StringTable.StringTable.GetMessageText(16782))
                                    dayOffset += 1
                                Next

                            Else

                                ' For any week number other than 1 the dates start seven days
                                ' after the request date. For example, a request on day D fills
                                ' its columns from D+7 onward.
                                weekDate = weekDate.AddDays(7)
                                nextWeekOffset = 0

                                For nextWeekCol = dayIndex To 6
                                    dt.Rows(rowIndex)(ColList(nextWeekCol)) &= StringTable.StringTable.GetMessageText(12150) & weekDate.AddDays(nextWeekOffset).ToString(StringTable.StringTable.GetMessageText(16782))
                                    nextWeekOffset += 1
                                Next

                                ' This branch wraps the same way as week 1, but the filter ends
                                ' with a different text, so the earlier columns go to the row that
                                ' this filter selects.
                                nextWeekRows = dt.Select(StringTable.StringTable.GetMessageText(750778) & requestKey & StringTable.StringTable.GetMessageText(750842))

                                For nextWeekPrevCol = 0 To dayIndex - 1
                                    nextWeekRows(0)(ColList(nextWeekPrevCol)) &= StringTable.StringTable.GetMessageText(12150) & weekDate.AddDays(nextWeekOffset).ToString(StringTable.StringTable.GetMessageText(16782))
                                    nextWeekOffset += 1
                                Next

                            End If

                        Else

                            ' Here both loops write to the current row, so it alone holds all
                            ' seven dates, starting at the request date with no seven-day shift.
                            pendingOffset = 0

                            For pendingCol = dayIndex To 6
                                dt.Rows(rowIndex)(ColList(pendingCol)) &= StringTable.StringTable.GetMessageText(12150) & weekDate.AddDays(pendingOffset).ToString(StringTable.StringTable.GetMessageText(16782))
                                pendingOffset += 1
                            Next

                            For pendingPrevCol = 0 To dayIndex - 1
                                dt.Rows(rowIndex)(ColList(pendingPrevCol)) &= StringTable.StringTable.GetMessageText(12150) & weekDate.AddDays(pendingOffset).ToString(StringTable.StringTable.GetMessageText(16782))
                                pendingOffset += 1
                            Next

                        End If

                    Next

                    ' Second pass, run after every date is appended. For rows of the checked type,
                    ' the stored week number is replaced by what GetRosterWeekForDate returns, and
                    ' other rows keep their value. It has to follow the first pass, which branches
                    ' on the original week value.
                    For requestRow = 0 To dt.Rows.Count - 1

                        rowDate = CDate(dt.Rows(requestRow)(StringTable.StringTable.GetMessageText(67464)))
                        rowEndDate = CDate(dt.Rows(requestRow)(StringTable.StringTable.GetMessageText(67484)))
                        rowWeek = CInt(dt.Rows(requestRow)(StringTable.StringTable.GetMessageText(587614)))
                        rowDateKey = rowDate.ToString(StringTable.StringTable.GetMessageText(219136))
                        dayIndex = ColList.IndexOf(rowDateKey)

                        weekStart = rowDate

                        If dt.Rows(requestRow)(StringTable.StringTable.GetMessageText(750752)) = StringTable.StringTable.GetMessageText(12138) Then
                            If rowWeek = 1 Then
                                rowWeek = GetRosterWeekForDate(rowDate, weekStart)
                                dt.Rows(requestRow)(StringTable.StringTable.GetMessageText(587614)) = rowWeek
                            Else
                                ' Week numbers other than 1 pass a start seven days later,
                                ' matching the shift used in the first pass.
                                weekStart = weekStart.AddDays(7)
                                rowWeek = GetRosterWeekForDate(rowDate, weekStart)
                                dt.Rows(requestRow)(StringTable.StringTable.GetMessageText(587614)) = rowWeek
                            End If
                        End If

                    Next

                    Try
                        ' Sorts by the order text through Select and copies the result into a new
                        ' table. CopyToDataTable throws when there are no rows, and in that case
                        ' the Catch keeps the unsorted table.
                        dt = dt.Select("", StringTable.StringTable.GetMessageText(750880)).CopyToDataTable()
                    Catch ex As Exception
                    End Try

                End If

                ' Resets the column layout to a single unfixed column so the bound table defines
                ' the columns afresh.
                grdRequests.Cols.Fixed = 0
                grdRequests.Cols.Count = 1

                grdRequests.BeginUpdate()
                grdRequests.DataSource = dt

                ' With no table, the grid stays empty and the closing message is skipped.
                If dt Is Nothing Then
                    grdRequests.EndUpdate()
                    Exit Sub
                End If

                If TypeOf dt Is DataTable Then

                    grdRequests.AutoSizeCols()

                    With grdRequests
                        ' Existing subtotal rows are removed before the two grouping levels are
                        ' added. The first level groups on column 0 and the second on column 1,
                        ' and their node rows form the tree drawn in column 0.
                        .Subtotal(AggregateEnum.Clear)
                        .Styles.Fixed.TextAlign = TextAlignEnum.CenterTop
                        .Cols(StringTable.StringTable.GetMessageText(750984)).DataType = Type.GetTypeFromHandle(Generated.ModuleTokenResolver.GetTypeHandleByToken(16777221))
                        .Tree.Column = 0
                        .AllowMerging = AllowMergingEnum.Free
                        .Tree.Style = TreeStyleFlags.SimpleLeaf
                        .Subtotal(AggregateEnum.None, 0, 0, 1, StringTable.StringTable.GetMessageText(751002))
                        .Subtotal(AggregateEnum.None, 1, 1, 1, StringTable.StringTable.GetMessageText(751042))

                        ' Only columns before the first day column may merge, so repeated group
                        ' values join up while the day cells stay separate.
                        For mergeCol = 0 To .Cols(StringTable.StringTable.GetMessageText(683382)).Index - 1
                            .Cols(mergeCol).AllowMerging = True
                        Next

                        .Cols(StringTable.StringTable.GetMessageText(683714)).Visible = False
                        .Cols(StringTable.StringTable.GetMessageText(43298)).Visible = False
                        .Cols(StringTable.StringTable.GetMessageText(552988)).Visible = False
                        .Cols(StringTable.StringTable.GetMessageText(685184)).Visible = False
                        .Cols(StringTable.StringTable.GetMessageText(751060)).Visible = False

                        .AutoSizeCols()

                        ' The three named styles are built on the same base style, and that base
                        ' style also serves as the style for empty day cells below.
                        greenStyle = .Styles.Add(StringTable.StringTable.GetMessageText(681636), StringTable.StringTable.GetMessageText(32746))
                        redStyle = .Styles.Add(StringTable.StringTable.GetMessageText(595532), StringTable.StringTable.GetMessageText(32746))
                        Dim orangeStyle As CellStyle = .Styles.Add(StringTable.StringTable.GetMessageText(681646), StringTable.StringTable.GetMessageText(32746))

                        greenStyle.BackColor = Color.Green
                        greenStyle.ForeColor = Color.White
                        redStyle.BackColor = Color.Red
                        redStyle.ForeColor = Color.White
                        orangeStyle.BackColor = Color.Orange
                        orangeStyle.ForeColor = Color.White

                        greenStyle.TextAlign = TextAlignEnum.CenterCenter
                        redStyle.TextAlign = TextAlignEnum.CenterCenter
                        orangeStyle.TextAlign = TextAlignEnum.CenterCenter

                        ' White alternate rows leave the coloured day cells as the only shading in
                        ' the data area.
                        .Styles.Alternate.BackColor = Color.White

                        ' Node rows made by Subtotal are skipped, so only data rows from dt are
                        ' coloured. The inner loop covers the columns by index, from the first day
                        ' column to the last.
                        For gridRow = 1 To .Rows.Count - 1

                            If Not .Rows(gridRow).IsNode Then

                                For gridCol = .Cols(StringTable.StringTable.GetMessageText(683382)).Index To .Cols(StringTable.StringTable.GetMessageText(683494)).Index

                                    cellText = CStr(.Item(gridRow, gridCol))

                                    If Not String.IsNullOrEmpty(cellText) Then
                                        ' Only the text before the first separator decides the
                                        ' style. That is the value the cell held before the first
                                        ' pass appended its date.
                                        cellText = Split(cellText, StringTable.StringTable.GetMessageText(12150))(0)
                                    End If

                                    If String.IsNullOrEmpty(cellText) Then
                                        .SetCellStyle(gridRow, gridCol, .Styles(StringTable.StringTable.GetMessageText(32746)))
                                    ElseIf cellText.ToString.ToUpper = StringTable.StringTable.GetMessageText(345198) Then
                                        .SetCellStyle(gridRow, gridCol, .Styles(StringTable.StringTable.GetMessageText(681636)))
                                    ElseIf UCase(cellText.ToString) = StringTable.StringTable.GetMessageText(685214) Then
                                        .SetCellStyle(gridRow, gridCol, .Styles(StringTable.StringTable.GetMessageText(595532)))
                                    Else
                                        ' Any other non-empty text gets a further style. The text,
                                        ' with two substrings removed and then split on spaces, is
                                        ' stored as an array in the cell's user data.
                                        .SetCellStyle(gridRow, gridCol, .Styles(StringTable.StringTable.GetMessageText(595628)))
                                        cellCodes = cellText.Replace(StringTable.StringTable.GetMessageText(16838), "").Replace(StringTable.StringTable.GetMessageText(16844), "").Split(" "c)
                                        .SetUserData(gridRow, gridCol, cellCodes)
                                    End If

                                Next

                            End If

                        Next

                        ' Rows and columns are sized after styles are set, and EndUpdate closes
                        ' the BeginUpdate called before binding.
                        .AutoSizeRows()
                        .AutoSizeCols()
                        .EndUpdate()
                    End With

                Else

                    grdRequests.EndUpdate()
                    Exit Sub

                End If

            Catch ex As Exception
                ' The grid is taken out of update mode and the exception text is shown, and Exit
                ' Sub skips the closing message.
                grdRequests.EndUpdate()
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End Try

            ' Runs outside the Try, only after a load that did not fail.
            If dt IsNot Nothing Then
                ' The closing message appears only when the load gave at least one row.
                If dt.Rows.Count > 0 Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(751090), MsgBoxStyle.OkOnly, Nothing)
                End If
            End If

        End Sub

    End Class
End Namespace

' Fills the form's availability grid with one row per availability entry and one cell per day of a
' one- or two-week cycle. AddAvailabilityRow first filters an entry by its end date. It then
' appends a grid row holding the staff name and dates, files that row under the staff code in
' _rowsByDate, and writes each day cell. Each day's text comes from BuildAvailabilityLabel, which
' also hands back a colour through its ByRef argument. The cell style is then chosen by matching
' the start of that text.
Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form

    '===========================================================================
    ' Purpose:  formats and places a single availability entry in the worksheet
    '
    ' Members:
    '   Name                Notes
    '   entry               clAvailability.Entry, the availability entry to be processed
    '   rowData             User data stored with the row
    '   trainingIndicator   The availability indicator, if to be displayed in the row
    '===========================================================================
    Private Sub AddAvailabilityRow(ByVal entry As clAvailability.Entry, _
                                   ByVal rowData As Object, _
                                   Optional ByVal trainingIndicator As Long = -1)
        ' variables
        Dim cutOffDate As Date
        ' Receives a colour from each BuildAvailabilityLabel call through its ByRef argument, so
        ' each call overwrites the value left by the one before.
        Dim dayColor As Color
        Dim currentEntry As clAvailability.Entry
        Dim lastCol As Integer
        Dim colIndex As Integer
        Dim row As C1.Win.C1FlexGrid.Row
        Dim rowIndex As Integer
        Dim staffName As String
        Dim staffNameExtra As String
        Dim blankCol As Integer
        Dim startDate As Date
        Dim slot As Integer
        Dim dayIndex As Integer
        Dim slotText As String
        Dim dayOffset As Integer
        Dim dayDate As Date
        Dim weekDayIndex As Integer
        Dim dayCol As Integer
        Dim dayText As String

        ' entries ending before the cut-off date are skipped, unless all are shown
        cutOffDate = If(chkShowAll.Checked, New Date(2000, 1, 1), GetCurrentDateTime().Date)

        ' Day data and the cycle length are read from currentEntry, while the date and staff-code
        ' columns and the _rowsByDate key are read from entry; both refer to the same entry here.
        currentEntry = entry

        ' make the day columns visible for fortnightly availability
        If currentEntry.FortnightlyCycle Then
            ' Day columns are found by a shared name prefix followed by the slot number. Unhiding
            ' them here happens before the date filter, so the columns are shown even when this
            ' entry is then skipped.
            lastCol = grdAvailability.Cols.Count - 1
            For colIndex = 0 To lastCol
                If grdAvailability.Cols(colIndex).Name.StartsWith(StringResources2.StringTable.GetMessageText(595032)) Then
                    grdAvailability.Cols(colIndex).Visible = True
                End If
            Next
        End If

        ' With "show all" unchecked, an entry that ended before today gets no row at all. With it
        ' checked, the whole test is bypassed.
        If Not chkShowAll.Checked AndAlso currentEntry.EndDate < cutOffDate Then
            currentEntry = Nothing
            Exit Sub
        End If

PrepStaffRow:
        ' Growing Rows.Count by one appends an empty row at the bottom, so both the new Row object
        ' and its index are taken from Count - 1.
        grdAvailability.Rows.Count = grdAvailability.Rows.Count + 1
        row = grdAvailability.Rows(grdAvailability.Rows.Count - 1)
        rowIndex = grdAvailability.Rows.Count - 1

        ' add staff name
        staffNameExtra = ""
        staffName = _comodMain.StaffName(mStaff, False, _comodFiles.LocOpts.ShowSurnameLast, currentEntry.StaffCode, False, False, staffNameExtra, False)
        row(StringResources2.StringTable.GetMessageText(272256)) = staffName
        row(StringResources2.StringTable.GetMessageText(67464)) = entry.StartDate
        row(StringResources2.StringTable.GetMessageText(67484)) = entry.EndDate
        ' The indicator is stored as given, so a caller that leaves out the optional argument gets
        ' -1 in this column.
        row(StringResources2.StringTable.GetMessageText(43318)) = trainingIndicator
        row(StringResources2.StringTable.GetMessageText(67442)) = entry.StaffCode
        row(StringResources2.StringTable.GetMessageText(43298)) = _captionText

        ' check if row added to list for staff member
        If Not _rowsByDate.ContainsKey(entry.StaffCode) Then
            ' A staff member with several entries gets one list holding all of their rows, in the
            ' order the entries were added.
            _rowsByDate.Add(entry.StaffCode, New List(Of C1.Win.C1FlexGrid.Row))
        End If

        ' add row to list of rows for staff member
        _rowsByDate(entry.StaffCode).Add(row)

        ' clear the day columns
        For blankCol = 0 To 13
            ' Slots 0 to 13 are all cleared, which covers a fortnight. A weekly entry therefore
            ' leaves slots 7 to 13 blank rather than carrying stale text.
            row(StringResources2.StringTable.GetMessageText(595032) & blankCol.ToString()) = ""
        Next

SetAvailability:
        startDate = currentEntry.StartDate

        ' DateDiff counts day boundaries, so Monday to the following Sunday gives 6. That entry
        ' covers a whole week and is laid out by slot. A three-day weekly entry gives 2 and takes
        ' the date-based branch instead.
        If CInt(DateDiff(DateInterval.Day, currentEntry.StartDate, currentEntry.EndDate)) >= If(currentEntry.FortnightlyCycle, 13, 6) Then
            ' the entry covers the whole cycle: place each day by its position
            For slot = 0 To If(currentEntry.FortnightlyCycle, 13, 6)
                dayIndex = slot
                ' The visible text follows the detail checkbox, and the colour result of the call
                ' is not used here.
                slotText = BuildAvailabilityLabel(CType(currentEntry.Days(dayIndex), clAvailability.clDay), dayColor, chkShowDetail.Checked)
                row(StringResources2.StringTable.GetMessageText(595032) & dayIndex.ToString()) = slotText.Trim()
                ' The cell's user data always holds the fully detailed label, whatever the
                ' checkbox shows.
                grdAvailability.SetUserData(row.Index, grdAvailability.Cols(StringResources2.StringTable.GetMessageText(595032) & dayIndex.ToString()).Index, BuildAvailabilityLabel(CType(currentEntry.Days(dayIndex), clAvailability.clDay), dayColor, True))

SetFormat:
                ' The style is picked by the prefix of the cell text. The first two prefixes are
                ' the texts BuildAvailabilityLabel returns for ANY_TIME and NOT_AT_ALL, and the
                ' third group's first text is its plain partial label.
                If slotText.StartsWith(StringResources2.StringTable.GetMessageText(23304)) Then
                    grdAvailability.SetCellStyle(rowIndex, grdAvailability.Cols(StringResources2.StringTable.GetMessageText(595032) & dayIndex.ToString()).Index, grdAvailability.Styles(StringResources2.StringTable.GetMessageText(681636)))
                ElseIf slotText.StartsWith(StringResources2.StringTable.GetMessageText(23166)) Then
                    grdAvailability.SetCellStyle(rowIndex, grdAvailability.Cols(StringResources2.StringTable.GetMessageText(595032) & dayIndex.ToString()).Index, grdAvailability.Styles(StringResources2.StringTable.GetMessageText(23166)))
                ElseIf slotText.StartsWith(StringResources2.StringTable.GetMessageText(595628)) OrElse _
                       slotText.StartsWith(StringResources2.StringTable.GetMessageText(681824)) OrElse _
                       slotText.StartsWith(StringResources2.StringTable.GetMessageText(681838)) Then
                    grdAvailability.SetCellStyle(rowIndex, grdAvailability.Cols(StringResources2.StringTable.GetMessageText(595032) & dayIndex.ToString()).Index, grdAvailability.Styles(StringResources2.StringTable.GetMessageText(595628)))
                End If

                ' Every row gets the caller's rowData, and assigning it again on each pass leaves
                ' the same value.
                row.UserData = rowData
            Next
        Else
            ' the entry covers part of the cycle: place each day by its date
            For dayOffset = 0 To If(currentEntry.FortnightlyCycle, 13, 6)
                ' Dates are walked from the entry's start for at most 7 or 14 days. If the start
                ' is already past the end date, the loop stops at once, so no day cell and no row
                ' user data are set.
                dayDate = startDate.AddDays(dayOffset).Date

                ' exit when day is past end of availability
                If dayDate > currentEntry.EndDate Then Exit For

LocateEntry:
                ' Weekday with Monday as the first day returns 1 for Monday, so weekDayIndex runs
                ' from 0 for Monday to 6 for Sunday.
                weekDayIndex = Weekday(dayDate, FirstDayOfWeek.Monday) - 1
                dayCol = 0
                ' This rotates the weekday so the configured starting weekday becomes column 0.
                ' With a starting index of 2 (Wednesday), Monday (0) maps to 7 - 2 + 0 = 5, and
                ' Friday (4) maps to 4 - 2 = 2.
                If weekDayIndex < _comodFiles.GarviDex.StartingWeekDayIndex Then
                    dayCol = 7 - _comodFiles.GarviDex.StartingWeekDayIndex + weekDayIndex
                Else
                    dayCol = weekDayIndex - _comodFiles.GarviDex.StartingWeekDayIndex
                End If

                ' second week of a fortnight
                If currentEntry.FortnightlyCycle Then
                    ' A day in roster week 2, counted from the entry's start date, moves to the
                    ' second half of the slots. For example, column 2 becomes 9.
                    If GetRosterWeekForDate(currentEntry.StartDate, dayDate) = 2 Then
                        dayCol = dayCol + 7
                    End If
                End If

SetText:
                ' Here the label is followed by a separator and the formatted date, so a partial
                ' entry shows which date each cell belongs to.
                dayText = BuildAvailabilityLabel(CType(currentEntry.Days(dayCol), clAvailability.clDay), dayColor, chkShowDetail.Checked) & StringResources2.StringTable.GetMessageText(4832) & dayDate.ToString(StringResources2.StringTable.GetMessageText(16782))
                row(StringResources2.StringTable.GetMessageText(595032) & dayCol.ToString()) = dayText.Trim()
                ' As in the whole-cycle branch, the user data keeps the detailed label, here with
                ' the date appended.
                grdAvailability.SetUserData(row.Index, grdAvailability.Cols(StringResources2.StringTable.GetMessageText(595032) & dayCol.ToString()).Index, BuildAvailabilityLabel(CType(currentEntry.Days(dayCol), clAvailability.clDay), dayColor, True) & StringResources2.StringTable.GetMessageText(4832) & dayDate.ToString(StringResources2.StringTable.GetMessageText(16782)))

                ' Style selection is the same prefix test as in the whole-cycle branch, applied to
                ' the dated text.
                If dayText.StartsWith(StringResources2.StringTable.GetMessageText(23304)) Then
                    grdAvailability.SetCellStyle(rowIndex, grdAvailability.Cols(StringResources2.StringTable.GetMessageText(595032) & dayCol.ToString()).Index, grdAvailability.Styles(StringResources2.StringTable.GetMessageText(681636)))
                ElseIf dayText.StartsWith(StringResources2.StringTable.GetMessageText(23166)) Then
                    grdAvailability.SetCellStyle(rowIndex, grdAvailability.Cols(StringResources2.StringTable.GetMessageText(595032) & dayCol.ToString()).Index, grdAvailability.Styles(StringResources2.StringTable.GetMessageText(23166)))
                ElseIf dayText.StartsWith(StringResources2.StringTable.GetMessageText(595628)) OrElse _
                       dayText.StartsWith(StringResources2.StringTable.GetMessageText(681824)) OrElse _
                       dayText.StartsWith(StringResources2.StringTable.GetMessageText(681838)) Then
                    grdAvailability.SetCellStyle(rowIndex, grdAvailability.Cols(StringResources2.StringTable.GetMessageText(595032) & dayCol.ToString()).Index, grdAvailability.Styles(StringResources2.StringTable.GetMessageText(595628)))
                End If

                row.UserData = rowData
            Next
        End If

        currentEntry = Nothing
    End Sub

    '===========================================================================
    ' Purpose:  builds the text for a day's availability and sets its colour
    '===========================================================================
    Private Function BuildAvailabilityLabel(ByVal day As clAvailability.clDay, ByRef dayColor As Color, ByVal showDetail As Boolean) As String
        Dim label As String
        Dim detail As String
        Dim availType As modEnums.enmAvailTypes

        ' ANY_TIME and NOT_AT_ALL are checked before the detail flag, so they always get their
        ' fixed text and green or red, whether or not detail is requested.
        availType = day.AvailabilityType
        If availType = modEnums.enmAvailTypes.ANY_TIME Then
            dayColor = Color.Green
            label = StringResources2.StringTable.GetMessageText(23304)
        ElseIf availType = modEnums.enmAvailTypes.NOT_AT_ALL Then
            dayColor = Color.Red
            label = StringResources2.StringTable.GetMessageText(23166)
        ElseIf Not showDetail Then
            ' Every other type gets the highlight colour and one shared label when detail is off.
            dayColor = GetHighlightColor()
            label = StringResources2.StringTable.GetMessageText(595628)
        Else
            dayColor = GetHighlightColor()
            ' This default remains the label for any other availability type not listed in the
            ' Select Case below.
            detail = StringResources2.StringTable.GetMessageText(595628)
            Select Case day.AvailabilityType
                Case modEnums.enmAvailTypes.BEFORE
                    ' BEFORE and AFTER show only the span's start time. BETWEEN and OUTSIDE show
                    ' the start time and the end time joined by a connecting text.
                    detail = StringResources2.StringTable.GetMessageText(595570) & day.Span.StartTime.ToString()
                Case modEnums.enmAvailTypes.AFTER
                    detail = StringResources2.StringTable.GetMessageText(595554) & day.Span.StartTime.ToString()
                Case modEnums.enmAvailTypes.BETWEEN
                    detail = StringResources2.StringTable.GetMessageText(595588) & day.Span.StartTime.ToString() & StringResources2.StringTable.GetMessageText(5448) & day.Span.EndTime.ToString()
                Case modEnums.enmAvailTypes.OUTSIDE
                    detail = StringResources2.StringTable.GetMessageText(595570) & day.Span.StartTime.ToString() & StringResources2.StringTable.GetMessageText(681854) & day.Span.EndTime.ToString()
            End Select
            label = detail
        End If

        Return label
    End Function

End Class
End Namespace

' Fills a list view with staff availability entries and lets the user edit the selected one.
' AddEntryRow builds one row per entry: a name, then start, end and last dates, then one coloured
' cell per day of a one- or two-week cycle. DescribeDay supplies each day cell's text and colour.
' The tag stored on each row must be a clsTag, because btnEdit_Click casts it back to one to find
' the staff item and availability item to edit. Selection changes switch the edit and delete
' buttons on and off.
Imports WelroDex.Cloud.Session
Imports ObsaTo.Core
Imports Availability.Dialogs


Namespace WelroDex
Partial Public Class frmAvailability
    Inherits System.Windows.Forms.Form
    Implements AvailabilityForm.AvailabilityUpdater

    ''' <summary>
    ''' How the list shows an entry's start, end and entry dates.
    ''' </summary>
    Private Const DATE_FORMAT As String = "dd/MM/yyyy"

    ''' <summary>
    ''' A time of an availability span as the list shows it, the same text as its ToString.
    ''' </summary>
    Private Function FormatTimeText(ByVal time As clTime) As String
        Return time.ToString()
    End Function

    ''' <summary>
    ''' Opens a form to edit an existing availability entry
    ''' </summary>
    ''' <remarks>The ListView tag contains a clsTag object; wihich has an index to the staff item
    ''' and an index to the availability item.
    ''' This tag is then used to find the respective availability item group and individual availability item.</remarks>
    Private Sub btnEdit_Click()
        ' Nothing is selected, so there is nothing to edit.
        If _lvwAvailability.SelectedIndices.Count <= 0 Then Exit Sub

        Dim entry As clsTag = CType(_lvwAvailability.SelectedItems(0).Tag, clsTag)
        Dim ag As clAvailability.Entry = Nothing
        ' The tag's two indices pick the staff's availability group and the entry within it; ag
        ' starts as Nothing and is passed in unchanged.
        Dim f = New AvailabilityForm(Me, True, _lvwAvailability.SelectedItems(0).Tag, "", CStr(_availabilityData.Items(entry.ItemIndex).StaffId), _availabilityData.Items(entry.ItemIndex).Items(entry.AvailabilityIndex), ag)
        ' The dialog is shown only if construction left the form undisposed.
        If Not f.IsDisposed Then
            f.ShowDialog(Me)
        End If
    End Sub


    Private Sub HandleSelectionChanged(sender As System.Object, e As System.EventArgs)
        ' Both buttons act on the selection, so they are enabled only while at least one item is
        ' selected.
        If _lvwAvailability.SelectedItems.Count = 0 Then
            btnAvailDelete.Enabled = False
            btnAvailEdit.Enabled = False
            Exit Sub
        Else
            btnAvailDelete.Enabled = True
            btnAvailEdit.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Shows an availability entry in the list view
    ''' </summary>
    ''' <remarks>Each entry is tagged with a clsTag object, that contains an index to the availability list as well as to a specific availability entry</remarks>
    Private Sub AddEntryRow(ByVal ag As clAvailability.Entry, ByVal entryTag As Object)
        Dim c As System.DateTime = GetCurrentDateTime()

        ' Removing the sorter stops the list from re-sorting on each insert while rows are added.
        _lvwAvailability.ListViewItemSorter = Nothing

        ' Fortnightly entries need seven more day headers; testing the column count against 12
        ' keeps them from being added a second time.
        If ag.FortnightlyCycle AndAlso _lvwAvailability.Columns.Count < 12 Then
            For i As Integer = 0 To 6
                _lvwAvailability.Columns.Add(_comodMain.GetWeekdayNameFromGarviDexDayIndex(i, True) & CStr(LookupResource(17374)), 48, HorizontalAlignment.Center)
            Next
        End If

        ' Entries that ended on or before now are hidden unless Show All is checked; any extra
        ' fortnight headers are added before this test.
        If ag.EndDate <= c And chkShowAll.Checked = False Then Exit Sub

        Dim itm As System.Windows.Forms.ListViewItem
        Dim tempColor As Color

        itm = _lvwAvailability.Items.Add(StaffName(_currentStaff, False, LocOpts.ShowSurnameLast, ag.StaffCode, False, False, "", False))
        itm.UseItemStyleForSubItems = False

        With itm.SubItems
            .Add(Format(ag.StartDate, DATE_FORMAT))
            .Add(Format(ag.EndDate, DATE_FORMAT))
            .Add(Format(RosterComparisons.RosterComparison.GetLastSportalDate(ag, modSession.Username), DATE_FORMAT))
        End With

        ' This path handles a span shorter than the cycle. For example, a weekly entry from Monday
        ' to Wednesday has a DateDiff of 2, which is below 6, so only three cells are filled.
        If CInt(DateDiff(DateInterval.Day, ag.StartDate, ag.EndDate)) < If(ag.FortnightlyCycle, 13, 6) Then
            Dim currentDay As Date = ag.StartDate
            Dim lastColumn As Integer = If(ag.FortnightlyCycle, 13, 6)

            ' Every cell, 7 or 14 of them, is first written blank in white so later cells can be
            ' reached by index.
            For i As Integer = 0 To lastColumn
                itm.SubItems.Add(CStr(LookupResource(4832)))
                itm.SubItems(i + 4).ForeColor = Color.White
                itm.SubItems(i + 4).BackColor = Color.White
            Next

            Dim rosterWeek As Integer = 1
            Dim lastDay As Integer = If(ag.FortnightlyCycle, 13, 6)

            For dayOffset As Integer = 0 To lastDay
                Dim dayDate As Date = currentDay.AddDays(dayOffset).Date
                If dayDate > ag.EndDate Then Exit For

                ' Weekday with Monday first returns 1 to 7; subtracting 1 gives 0 for Monday
                ' through 6 for Sunday.
                Dim dayIndex As Integer = Weekday(dayDate, FirstDayOfWeek.Monday) - 1
                Dim colIndex As Integer
                ' The day is rotated so StartingWeekDayIndex becomes column 0. For example, with a
                ' start index of 2, Monday (0) maps to 7 - 2 + 0 = 5.
                If dayIndex >= GarviDex.StartingWeekDayIndex Then
                    colIndex = dayIndex - GarviDex.StartingWeekDayIndex
                Else
                    colIndex = 7 - GarviDex.StartingWeekDayIndex + dayIndex
                End If

                ' A day in the second roster week moves to the second block of seven cells.
                If ag.FortnightlyCycle Then
                    rosterWeek = GetRosterWeekForDate(ag.StartDate, dayDate)
                    If rosterWeek = 2 Then
                        colIndex += 7
                    End If
                End If

                ' Only the cells for days inside the span get a description followed by the date.
                itm.SubItems(colIndex + 4).Text = DescribeDay(ag.Days(colIndex), tempColor) & CStr(LookupResource(4832)) & dayDate.ToString(CStr(LookupResource(16782)))
                itm.SubItems(colIndex + 4).ForeColor = Color.White
                itm.SubItems(colIndex + 4).BackColor = tempColor
                itm.Tag = entryTag
            Next
        Else
            ' When the span covers the whole cycle, each cell takes ag.Days in order and shows no
            ' dates.
            Dim lastDay As Integer = If(ag.FortnightlyCycle, 13, 6)

            For i As Integer = 0 To lastDay
                itm.SubItems.Add(DescribeDay(ag.Days(i), tempColor))
                itm.SubItems(i + 4).ForeColor = Color.White
                itm.SubItems(i + 4).BackColor = tempColor
                itm.Tag = entryTag
            Next
        End If
    End Sub


    ''' <summary>
    ''' The return value is the cell text, and the matching colour comes back through tempColor.
    ''' </summary>
    Private Function DescribeDay(ByVal day As clAvailability.clDay, ByRef tempColor As Color) As String
        Dim str As String
        Dim availType As modEnums.enmAvailTypes = day.AvailabilityType

        If availType = modEnums.enmAvailTypes.ANY_TIME Then
            tempColor = Color.Green
            Return "Available"
        End If

        If availType = modEnums.enmAvailTypes.NOT_AT_ALL Then
            tempColor = Color.Red
            Return "Not Avail"
        End If

        ' With detail off, every type other than any-time and not-at-all shows "Error" in orange.
        If Not chkShowDetail.Checked Then
            tempColor = Color.Orange
            Return "Error"
        End If

        tempColor = Color.Orange
        ' This default stays for any type the Select Case does not match.
        str = "Error"

        Select Case availType

            Case modEnums.enmAvailTypes.BEFORE
                ' BEFORE and AFTER both show only the span's start time.
                str = "Bef: " & Me.FormatTimeText(day.Span.StartTime)

            Case modEnums.enmAvailTypes.AFTER
                str = "Aft: " & Me.FormatTimeText(day.Span.StartTime)

            Case modEnums.enmAvailTypes.BETWEEN
                str = "Between: " & Me.FormatTimeText(day.Span.StartTime) & " and " & Me.FormatTimeText(day.Span.EndTime)

            Case modEnums.enmAvailTypes.OUTSIDE
                str = "Outside: " & Me.FormatTimeText(day.Span.StartTime) & " to " & Me.FormatTimeText(day.Span.EndTime)
        End Select

        Return str
    End Function

End Class


End Namespace

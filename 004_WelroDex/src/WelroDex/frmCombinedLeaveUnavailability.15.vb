' Converts the selected row of a request grid into an availability entry and opens editors for
' availability or leave requests, refreshing the grids and filters when an editor closes.
' MakeAvEntryFromRequestGrid rebuilds the row's "Spans" text into a table and maps each weekday
' cell onto one of fourteen day slots. EditAvailabilityFromRequestGrid passes that entry to the
' availability dialog, while EditLeaveFromRequestGrid passes the row's dates and category to a
' leave form. Department filter events share the _deptFilterRefreshing flag, so a rebuild cannot
' re-enter itself.
Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

#Region "  GRIDS  "
    ''' <summary>
    ''' Reads the grid's current row. The cell's first line names the columns and each later line is
    ''' one week of tilde-separated values, so row 0 of the table is week one and row 1 is week two.
    ''' </summary>
    Public Function MakeAvEntryFromRequestGrid(ByVal WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid) As clAvailability.Entry

        Dim r As Integer = WhichGrid.Row
        Dim c As Integer = WhichGrid.Col
        Dim Days As String = CStr(WhichGrid(r, "Days"))
        Dim StartDate As Date = CDate(WhichGrid(r, "Start Date"))
        Dim ExtraDate As Date = CDate(WhichGrid(r, CStr(LookupString(186452))))
        Dim Fortnightly As Boolean = False
        Dim BlankEntry As New clAvailability.Entry

        'Make the request into an AvailabilityEntry
        Dim aColVals As String() = CStr(WhichGrid(r, "Spans")).Split(ControlChars.Lf)

        'Make another datatable that matches the structure of the request data table
        Dim dt As New DataTable

        ' Empty header names are skipped, so a trailing tilde adds no column. The value cells are
        ' still stored by position, so they must line up with the named columns.
        For colIdx As Integer = 0 To aColVals(0).Split("~"c).Length - 1
            Dim colName As String = aColVals(0).Split("~"c)(colIdx)
            If colName <> "" Then
                dt.Columns.Add(colName)
            End If
        Next

        'Populate the new data table with the blocks of information from the request data table to get them in the 
        'same order as the weeks that need to be processed
        For spanIndex As Integer = 1 To aColVals.Length - 1
            Dim myrow As DataRow = dt.NewRow
            For x As Integer = 0 To aColVals(spanIndex).Split("~"c).Length - 1
                myrow(x) = aColVals(spanIndex).Split("~"c)(x)
            Next
            dt.Rows.Add(myrow)
        Next

        ' The cycle is fortnightly only when the first span row's value equals LookupString(12138)
        ' exactly. Any other value gives a weekly entry.
        Fortnightly = (dt.Rows(0)(CStr(LookupString(299088))) = LookupString(12138))

        Dim TheAvEntry As New clAvailability.Entry
        TheAvEntry.FortnightlyCycle = Fortnightly
        TheAvEntry.StartDate = CDate(dt.Rows(0)("Start Date"))
        TheAvEntry.EndDate = CDate(dt.Rows(0)("End Date"))
        TheAvEntry.StaffCode = dt.Rows(0)(CStr(LookupString(685184))).ToString
        ' The time of day is dropped so that later date arithmetic starts from midnight.
        TheAvEntry.StartDate = TheAvEntry.StartDate.Date
        TheAvEntry.EndDate = TheAvEntry.EndDate.Date

        With dt
            ' Steps back from the start date at most eight times, until the formatted day matches
            ' the message text. The day columns are then offset from that WeekStart.
            Dim WeekStart As Date = TheAvEntry.StartDate
            For DayCount As Integer = 0 To 7
                If WeekStart.ToString(CStr(LookupString(52292))) = StringTable.StringTable.GetMessageText(562546) Then Exit For
                WeekStart = WeekStart.AddDays(-1)
            Next

            Dim NumWeeks As Integer = If(Fortnightly, 2, 1)

            For WeekNo As Integer = 1 To NumWeeks

                ' Walks the day columns from the first to the last named day column. Their
                ' position relative to the first gives the day offset.
                For ColNo As Integer = .Columns.IndexOf(CStr(LookupString(683382))) To .Columns.IndexOf(CStr(LookupString(683494)))
                    ' Week one reads table row 0 and week two reads row 1, so a fortnightly entry
                    ' needs at least two span rows.
                    Dim RowNo As Integer = WeekNo - 1
                    Dim DayDate As Date = WeekStart.AddDays((WeekNo - 1) * 7 + (ColNo - .Columns.IndexOf(CStr(LookupString(683382)))))
                    GetRosterWeekForDate(DayDate, DayDate)

                    Dim service As String = dt.Rows(RowNo)(ColNo).ToString.ToUpper
                    Dim FromTime As String = ""
                    Dim ToTime As String = ""

                    ' The column offset is shifted by StartingWeekDayIndex and wrapped into 0 to
                    ' 6, then moved up seven per week. For example, offset 0 with a starting index
                    ' of 1 gives -1, which wraps to 6, and becomes 13 in week two.
                    Dim DayIndex As Integer = ColNo - .Columns.IndexOf(CStr(LookupString(683382)))
                    DayIndex -= _comodFiles.GarviDex.StartingWeekDayIndex
                    If DayIndex < 0 Then
                        DayIndex += 7
                    End If
                    DayIndex += (WeekNo - 1) * 7

                    Dim FullText As String = service
                    ' Only the first line of the cell decides the type. The full uppercased text
                    ' is kept for reading the times.
                    service = service.Split(ControlChars.Lf)(0)

                    Select Case service
                        ' An empty cell counts as available at any time, the same as the looked-up
                        ' keyword.
                        Case CStr(LookupString(345198)), ""
                            TheAvEntry(DayIndex).AvailabilityType = enmAvailTypes.ANY_TIME
                            TheAvEntry(DayIndex).Span = Nothing

                        Case "NOTATALL"
                            TheAvEntry(DayIndex).AvailabilityType = enmAvailTypes.NOT_AT_ALL
                            TheAvEntry(DayIndex).Span = Nothing

                        Case Else
                            If service <> "" Then
                                ' After the two message texts are removed, the text is split on
                                ' spaces. Parts(1) is the from time. With more than three parts,
                                ' Parts(3) is the to time; otherwise both ends are the same, as in
                                ' a two-word "BEFORE x" text. OUTSIDE reads the times one word
                                ' later, from Parts(2) and Parts(4).
                                Dim Parts As String() = FullText.Replace(StringTable.StringTable.GetMessageText(16838), "").Replace(StringTable.StringTable.GetMessageText(16844), "").Split(" "c)
                                FromTime = Parts(1)
                                If Parts.Length > 3 Then
                                    ToTime = Parts(3)
                                Else
                                    ToTime = FromTime
                                End If

                                If service.StartsWith("BEFORE".ToUpper) Then
                                    TheAvEntry(DayIndex).AvailabilityType = enmAvailTypes.BEFORE
                                ElseIf service.StartsWith("AFTER".ToUpper) Then
                                    TheAvEntry(DayIndex).AvailabilityType = enmAvailTypes.AFTER
                                ElseIf service.StartsWith("OUTSIDE".ToUpper) Then
                                    TheAvEntry(DayIndex).AvailabilityType = enmAvailTypes.OUTSIDE
                                    FromTime = Parts(2)
                                    ToTime = Parts(4)
                                ElseIf service.StartsWith("BETWEEN".ToUpper) Then
                                    TheAvEntry(DayIndex).AvailabilityType = enmAvailTypes.BETWEEN
                                End If
                            End If

                            ' Only the hour and minute of each parsed time are kept. A time text
                            ' that CDate cannot parse raises an error here.
                            TheAvEntry(DayIndex).Span = New clPeriod(CDate(FromTime).Hour, CDate(FromTime).Minute, CDate(ToTime).Hour, CDate(ToTime).Minute)
                    End Select
                Next

                ' A weekly entry still fills slots 7 to 13, using clones so that the two weeks do
                ' not share day objects.
                If Not Fortnightly Then
                    For DayNo As Integer = 0 To 6
                        TheAvEntry(DayNo + 7) = _comodMain.Clone(Of clAvailability.clDay)(TheAvEntry(DayNo))
                    Next
                End If
            Next
        End With

        Return TheAvEntry

    End Function

    Public Sub EditAvailabilityFromRequestGrid(ByVal WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim TheAvEntry As clAvailability.Entry = MakeAvEntryFromRequestGrid(WhichGrid)

        'Open the availability window
        Dim AllAvs As New Availability.Dialogs.AvailabilityForm(Me, False, Nothing, TheAvEntry.StaffCode, "", Nothing, TheAvEntry)

        ' The dialog may dispose itself while it is being built, and then nothing is shown or
        ' refreshed.
        If AllAvs.IsDisposed Then Exit Sub

        AllAvs.ShowDialog(Me)

        ' The requests grid is reloaded after the dialog closes, but not when the dialog was in
        ' copy mode.
        If Not AllAvs.IsCopyMode Then
            LoadRequestsGrid(True, True)
        End If

        AllAvs.Dispose()

        _gridsReady = True

        ApplyFilters()
    End Sub

    Public Sub EditLeaveFromRequestGrid(ByVal WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid)

        Dim c As Integer = WhichGrid.Col
        Dim r As Integer = WhichGrid.Row
        Dim StartDate As Date
        Dim EndDate As Date
        Dim LeaveCat As String
        Dim Days As String
        Dim Fortnightly As String
        Dim fe As Object

        ' Row 0 and below hold no request, so nothing is opened.
        If r < 1 Then Exit Sub

        With WhichGrid
            StartDate = .Item(r, "Start Date")
            EndDate = .Item(r, "End Date")
            LeaveCat = .Item(r, "Leave Category")
            Days = .Item(r, "Days")
            ' The grid's Boolean flag is turned into one of two looked-up strings, which is the
            ' form the leave forms take.
            Fortnightly = If(CBool(.Item(r, "Fortnightly")), LookupString(12138), LookupString(12132))

        End With

        ' Which leave form is used depends on CaptureInProgress. Both are called late-bound
        ' through fe, so each must provide EditLeaveOrUnavailability.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            fe = New frmNewLookLeaveSpecific(StartDate, EndDate, Me, LeaveCat, Days, Fortnightly, False)
        Else
            fe = New frmLeaveSpecific(StartDate, EndDate, Me, LeaveCat, Days, Fortnightly, False)
        End If

        If fe.EditLeaveOrUnavailability(Me) = DialogResult.OK Then
            Dim tftodate As Date = Now
            Dim yrcook As Integer = tftodate.Year
            ' Leave dates are saved under the current calendar year. Leave and availability are
            ' then re-read before the grid is rebuilt, so the grid shows the saved data.
            Call _comodMain.SaveLeaveDates(yrcook.ToString, Nothing, Nothing)

            Call ReadLeaveAndAvailability(True)

            LoadRequestsGrid(True, True)

            _filtersApplied = True

            ApplyFilters()
        End If

        fe = Nothing

    End Sub
#End Region

    Public Sub cmbDeptFilter_Collapsed(ByVal sender As Object, ByVal e As ucChkcombo.SelChangedEventArgs)
        ' Rebuilding the staff list and applying filters can raise these events again, and the
        ' flag makes those nested calls return at once.
        If _deptFilterRefreshing Then Exit Sub

        _deptFilterRefreshing = True
        MakeFilteredStaffList()
        ApplyFilters()
        _deptFilterRefreshing = False
    End Sub

#Region "  eventsHandled  "
    Private Sub cmbDeptFilter_Expanded(ByVal sender As Object, ByVal e As System.EventArgs)
        If _deptFilterRefreshing Then Exit Sub

        _deptFilterRefreshing = True
        MakeFilteredStaffList()
        ApplyFilters()
        _deptFilterRefreshing = False
    End Sub

    Private Sub OnTodayButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        JumpToToday()
    End Sub
#End Region

    Public Sub JumpToToday()
        ' The calendar start is set to the current date and time, and LoadCalendar then redraws
        ' from it.
        _calMain._StartDate = Now
        LoadCalendar()
    End Sub

End Class
End Namespace

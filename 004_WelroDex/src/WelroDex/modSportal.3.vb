' Builds and runs Sportal queries for one site: daily notes, marking a staff member's day as read,
' and a per-staff travel log book total. GetSportalDailyNotes calls QueryDailyNotes for the raw
' rows and folds them into a map keyed by date, then by staff code, holding the accumulated plain
' text. Note and log book SQL is built as text, with each value escaped and quoted or substituted
' into the statement before it is run.
Imports System.Globalization
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Module modSportal

    ''' <summary>
    ''' Get Sportal notes for a  or all staff
    ''' </summary>
    ''' <param name="StaffCode">Empty string = ALL</param>
    ''' <param name="WhichDate">Empty = ALL</param>
    ''' <param name="WhichDate2">Empty = WhichDate only</param>
    Friend Function QueryDailyNotes(SiteCode As String, Optional StaffCode As String = "", Optional WhichDate As Date = #1/1/1900#, Optional WhichDate2 As Date = #1/1/1900#) As DataTable

        Dim Sql As String
        ' 1/1/1900 is the "not given" marker for both dates; the range is half-open, so the upper
        ' bound is the day after the last wanted day and a time on that last day is still
        ' included.
        Dim FirstDay As Date = WhichDate
        Dim DayAfterLast As Date = WhichDate.AddDays(1)
        ' With no second date, only WhichDate's own day is covered.
        If WhichDate2 <> #1/1/1900# Then DayAfterLast = WhichDate2.AddDays(1)

        Sql = "Select * from Notes "
        Sql &= "where notes.SiteCode = " & QuoteString(_dataUtils, EscapeSqlText(_dataUtils, SiteCode))

        If StaffCode <> "" Then Sql &= "and StaffCode = " & QuoteString(_dataUtils, EscapeSqlText(_dataUtils, StaffCode))
        ' The date filter is added only when WhichDate is given; WhichDate2 alone has no effect.
        If WhichDate <> #1/1/1900# Then
            Dim FromText As String = FormatValue(FirstDay, LookupString(17108))
            Dim ToText As String = FormatValue(DayAfterLast, LookupString(17108))
            Sql &= LookupString(55600) & QuoteString(_dataUtils, FromText)
            Sql &= LookupString(55638) & _dataUtils.Squote(ToText)
        End If

        Return GetSportalTable2(Sql)
    End Function

    ''' <summary>
    ''' Builds a display label from the enum member's name by replacing one string-table fragment
    ''' with another message text.
    ''' </summary>
    Private Function GetNoteStatusLabel(Key As eNotestatus) As String
        Return ReplaceText(GetEnumName(GetType(eNotestatus), Key), LookupString(25222), StringTable.StringTable.GetMessageText(4832))
    End Function

    Public Sub MarkDayasRead(SiteCode As String, StaffCode As String, WholeNoteDate As String)
        ' Nothing is written while server changes are disabled.
        If DisableChangesToDataOnServer Then Return
        ' The statement records the current time and the current user's name against the site,
        ' staff code and note date given; each value is escaped and quoted before being joined
        ' into the text.
        Execute(StringTable.StringTable.GetMessageText(55674) & LookupString(55728) & LookupString(55770) & _dataUtils.Squote(FormatValue(Now, StringTable.StringTable.GetMessageText(34360))) &
                StringTable.StringTable.GetMessageText(55808) & QuoteString(_dataUtils, GetUserName3(_comodFiles.Access)) &
                LookupString(55844) & QuoteString(_dataUtils, _dataUtils.EscapeSql(SiteCode)) &
                LookupString(55892) & QuoteString(_dataUtils, _dataUtils.EscapeSql(StaffCode)) &
                StringTable.StringTable.GetMessageText(55952) & QuoteString(_dataUtils, EscapeSqlText(_dataUtils, WholeNoteDate)))

    End Sub

    ''' <summary>
    ''' Format a note so it's ready to display to the user
    ''' Why, because a note which covers multiple days has to be digested before the user can see it.
    ''' This sub take a note, asume it to be multi day if need be and return only the portion of the note which is for the days within WhichDate and WhichDate2 (inclusive)  (provided if WD is not nothing)
    ''' </summary>
    ''' <param name="StaffCode">Empty means all</param>
    Public Function GetSportalDailyNotes(SiteCode As String, Optional StaffCode As String = "", Optional WhichDate As Date = #1/1/1900#, Optional WhichDate2 As Date = #1/1/1900#,
                                         Optional MergeNotesToSingleDate As Boolean = True, Optional IncludeNextDaysNotesBeforeBusinessClose As Boolean = False) As SortedList(Of Date, SortedList(Of String, String))
        ' The time part is dropped so day arithmetic and the query start at midnight.
        WhichDate = WhichDate.Date

        Dim NotesInDateRange As DataTable
        ' Widening by a day on each side picks up notes written before business start on the
        ' following day, which are moved back a day further down; both dates must be given for
        ' this.
        If IncludeNextDaysNotesBeforeBusinessClose AndAlso WhichDate <> #1/1/1900# AndAlso WhichDate2 <> #1/1/1900# Then
            WhichDate = WhichDate.AddDays(-1)
            WhichDate2 = WhichDate2.AddDays(1)
        End If
        NotesInDateRange = QueryDailyNotes(SiteCode, StaffCode, WhichDate, WhichDate2)

        Dim c As New SortedList(Of Date, SortedList(Of String, String))


        ' An empty map, not Nothing, is returned when there are no rows.
        If NotesInDateRange Is Nothing OrElse NotesInDateRange.Rows.Count = 0 Then Return c

        Dim ExistingText As String = ""
        For i = 0 To NotesInDateRange.Rows.Count - 1
            Dim r As DataRow = NotesInDateRange.Rows(i)
            ExistingText = ""
            Dim ThisStaffCode As String = r("StaffCode").ToString
            Dim NoteFirstday = CDate(r("DateOn"))
            Dim NotesLastDay = CDate(r("DateOn2"))

            ' When merging, a "{merged." marker with the note's first-day short date is appended,
            ' so text moved to another day still shows its original date.
            Dim NoteText As String = _dataUtils.DBValue(r("Note_Text")) & If(MergeNotesToSingleDate, "{merged." & Format(NoteFirstday, "d"), "")
            Dim NoteTextAdditional As String = _dataUtils.DBValue(r("Note_Text_Additional"))

            Dim IsNowDay = CInt(r("NoteType")) <> eNotestatus.Prinote

            ' A note counts as multi-day when DateOn is later than DateOn2, so DateOn2 is its
            ' earliest day.
            Dim IsMultiDayNote As Boolean = DateDiff(DateInterval.Day, NotesLastDay, NoteFirstday) > 0

            ' A multi-day note is filed under the date of DateOn2, and may also be filed under
            ' DateOn below, so the same note can appear on two days.
            If IsMultiDayNote Then
                NoteTextAdditional &= vbCrLf
                NoteTextAdditional &= "This note covers the days " & NotesLastDay.ToString("dd MMMM") & " to " & NoteFirstday.ToString("dd MMMM")
                NotesLastDay = NotesLastDay.Date
                If Not c.ContainsKey(NotesLastDay) Then c.Add(NotesLastDay, New SortedList(Of String, String))
                If Not c(NotesLastDay).ContainsKey(ThisStaffCode) Then c(NotesLastDay).Add(ThisStaffCode, "")
                ExistingText = c(NotesLastDay)(ThisStaffCode)

                NoteText = _dataUtils.HTMLToText(NoteText) & vbCrLf
                NoteTextAdditional = _dataUtils.HTMLToText(NoteTextAdditional) & vbCrLf

                ' Each note adds its text, its additional text and a blank line, so several notes
                ' for one staff member on one day stack in query order.
                ExistingText &= NoteText & NoteTextAdditional & vbCrLf
                c(NotesLastDay)(ThisStaffCode) = ExistingText
            End If

            ' Only notes whose type is not Prinote are filed under their DateOn day.
            If IsNowDay Then


                ' Without merging, the key keeps the note's time of day, so notes at different
                ' times get separate entries.
                If MergeNotesToSingleDate Then
                    If IncludeNextDaysNotesBeforeBusinessClose Then

                        Dim BusinessStartTime As Date = _comodFiles.GarviDex.BusinessHours.Span.StartTime
                        Dim BCD = New Date(NoteFirstday.Year, NoteFirstday.Month, NoteFirstday.Day, BusinessStartTime.Hour, BusinessStartTime.Minute, 0)
                        ' A note at or before business start counts for the previous day. For
                        ' example, with a 06:00 start, a note at 05:30 on day D goes under D-1,
                        ' and one at 07:00 goes under D.
                        If NoteFirstday <= BCD Then NoteFirstday = NoteFirstday.AddDays(-1).Date Else NoteFirstday = NoteFirstday.Date
                    Else
                        NoteFirstday = NoteFirstday.Date
                    End If
                End If


                If Not c.ContainsKey(NoteFirstday) Then c.Add(NoteFirstday, New SortedList(Of String, String))
                If Not c(NoteFirstday).ContainsKey(ThisStaffCode) Then c(NoteFirstday).Add(ThisStaffCode, "")
                ExistingText = c(NoteFirstday)(ThisStaffCode)

                NoteText = _dataUtils.HTMLToText(NoteText) & vbCrLf
                NoteTextAdditional = _dataUtils.HTMLToText(NoteTextAdditional) & vbCrLf

                ExistingText &= NoteText & NoteTextAdditional & vbCrLf
                c(NoteFirstday)(ThisStaffCode) = ExistingText
            End If
        Next

        ' SortedList keeps the days in ascending order and the staff codes sorted within each day.
        Return c

    End Function


    Public Function GetSportalTravelLogBook(SiteCode As String, mTimesheetAPIv2_0 As ObsaTo.Core.Timesheet, StaffList As ObsaTo.Core.StaffList, ByRef UseTSCol As String, ForceReloadTravel As Boolean) As SortedList(Of String, Single)

        Dim c As New SortedList(Of String, Single)
        ' UseTSCol stays empty unless every check below passes, so callers can test it to see
        ' whether values were loaded.
        UseTSCol = ""
        Dim ColKey As String = ""
        If mTimesheetAPIv2_0.PayGroups.LogBookCol.Set AndAlso mTimesheetAPIv2_0.PayGroups.LogBookCol.Value <> "" Then
            ColKey = mTimesheetAPIv2_0.PayGroups.LogBookCol.Value
            Dim ColIsManual As Boolean = False
            For j = 0 To mTimesheetAPIv2_0.PayGroups.Columns.Count - 1
                ' The log book column must exist among the pay group columns and be manual;
                ' otherwise nothing is returned.
                If mTimesheetAPIv2_0.PayGroups.Columns(j).Name = ColKey AndAlso mTimesheetAPIv2_0.PayGroups.Columns(j).IsManual Then
                    ColIsManual = True
                    Exit For
                End If
            Next
            If Not ColIsManual Then
                c.Clear()
                Return c
            End If

        Else
            Return c
        End If

        ' Once allowances have been saved, stored values are kept unless a reload is forced.
        If mTimesheetAPIv2_0.AllowancesSavedAtLeastOnce AndAlso Not ForceReloadTravel Then Return c

        UseTSCol = ColKey

        Dim Sql As String = StringTable.StringTable.GetMessageText(58366)

        Dim codelist As New List(Of String)
        For i = 0 To StaffList.Items.Count - 1
            If StaffList.Items(i).UseLogBook Then
                codelist.Add(StaffList.Items(i).Code)
            End If
        Next
        ' Only staff flagged to use the log book are queried; if none are flagged, the result is
        ' empty.
        If codelist.Count = 0 Then Return c

        Dim staffcodes As String = _dataUtils.MakeSel(codelist)

        Sql = Sql.Replace("@SITECODE", EscapeSqlText(_dataUtils, SiteCode))
        Sql = Sql.Replace("@STAFFCODES", staffcodes)

        ' Dates are substituted as text, using the invariant culture's month abbreviation.
        Sql = Sql.Replace("@PERIODSTART", mTimesheetAPIv2_0.StartDate.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture))
        Sql = Sql.Replace("@PERIODEND", mTimesheetAPIv2_0.EndDate.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture))
        Dim dt As DataTable = Get_SportalTable(Sql)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Return c
        Else
            For i = 0 To dt.Rows.Count - 1
                Dim r As DataRow = dt.Rows(i)
                Dim StaffCode As String = CStr(r("StaffCode"))
                ' Stored values are scaled by 10000. For example, a Percentage of 25000 becomes
                ' 2.5, but a non-null WageRate of 15000 replaces it with 1.5.
                Dim PercVal As Single = CSng(r("Percentage") / 10000)
                If Not IsDBNull(r("WageRate")) Then PercVal = CSng(r("WageRate") / 10000)
                ' A staff code's values from several rows are summed into one total.
                If Not c.ContainsKey(StaffCode) Then c.Add(StaffCode, PercVal) Else c(StaffCode) += PercVal

            Next
        End If
        Return c

    End Function

End Module
End Namespace

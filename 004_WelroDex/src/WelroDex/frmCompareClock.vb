' Builds a printable report comparing each staff member's paid timesheet hours with their recorded
' clock punches for one chosen week. When the form is shown it fills a week list, newest first,
' from either a centralised payroll start date or the user's submitted timesheets. Printing first
' saves the "show no clock" and tolerance options. It then raises events so handlers outside the
' form supply staff, timesheet and clock data, and builds one section per site from that data with
' AddSiteSection. A payroll bureau loops over every site, otherwise only the first site is used.
' The finished print data is handed back to the handler through DoPrint.
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.Cloud.Core
Imports WelroDex.Cloud.Common
Imports WelroDex.Cloud.Session

Namespace WelroDex
Public Class frmCompareClock
    ''' <summary>
    ''' Raised last by PrintWeeks, and only when at least one section was built; the handler does
    ''' the actual printing or export.
    ''' </summary>
    Public Event DoPrint(ByVal ExportName As String, ByVal PrintData As clPrintData, ByVal ParentForm As System.Windows.Forms.Form)
    ''' <summary>
    ''' Handlers fill the ByRef timesheet and two weekly clock sets for a site starting at
    ''' StartDate; AddSiteSection indexes days 0 to 13 of the timesheet and days 0 to 6 of each
    ''' clock set.
    ''' </summary>
    Public Event ReadTimesheetAndClockTimesAndStripNonPayrollRows(ByVal SiteName As String, ByVal StartDate As Date, ByRef Timesheet As clSubmitted, ByRef Week1Clock As clClockTimes, ByRef Week2Clock As clClockTimes)
    ''' <summary>
    ''' Raised per site in bureau mode only; the handler fills Staff so row names can be resolved
    ''' from staff codes.
    ''' </summary>
    Public Event ReadCentralisedStaff(ByVal SiteName As String, ByRef Staff As clStaff)

    ''' <summary>
    ''' Staff list used for names when this location is not a payroll bureau.
    ''' </summary>
    Private mstaff As clStaff

    ''' <summary>
    ''' When True, the week list is generated weekly from the centralised payroll start date instead
    ''' of from submitted timesheets.
    ''' </summary>
    Private mbGotCPDates As Boolean

    Private Sub frmCompareClock_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)
    End Sub

    Private Sub frmCompareClock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Me_ As Form = Me
        Call Helpers2.SkinModule.SkinFormAndFitScreen(Me_, True)
    End Sub

    Private Sub frmCompareClock_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim SD As Date
        Dim lstSD As List(Of Date)
        Dim TS As TimesheetList
        Dim StartDate As Date

        lvwWeeks.Items.Clear()

        If mbGotCPDates Then
            StartDate = CDate(Format(_comodFiles.GarviDex.CentralisedPayrollStartDate, ""))

            ' Compares date-only values, so a week is listed only once its last day (start plus
            ' six) is today or earlier; a week of 1 to 7 March is not offered on 6 March.
            Do While CDate(StartDate.AddDays(6).ToShortDateString) <= CDate(Format(Now.ToShortDateString))
                ' Inserting at index 0 puts the newest week at the top, and the Tag holds the
                ' week's start date for PrintWeeks.
                lvwWeeks.Items.Insert(0, Format(StartDate, "dddd, d MMM yyyy") & " - " & Format(StartDate.AddDays(6), "dddd, d MMM yyyy")).Tag = StartDate
                StartDate = StartDate.AddDays(7)
            Loop

        Else
            lstSD = New List(Of Date)
            TS = Nothing

            ' Fills TS with this user's original timesheets; only submitted ones contribute week
            ' start dates.
            Call modAPITimesheetv2_0.List(Me, modSession.Username, TimesheetType.ORIGINAL, TS, True)
            For iCtr As Integer = 0 To TS.Count - 1
                If TS(iCtr).IsSubmitted Then
                    SD = TS(iCtr).StartDate
                    If Not lstSD.Contains(SD) Then
                        lstSD.Add(SD)
                        ' A fortnightly timesheet covers two weeks, so its second week (start plus
                        ' seven days) is offered as well; the Contains checks stop overlapping
                        ' timesheets from listing a week twice.
                        If _comodFiles.GarviDex.FortnightlyTimesheet Then
                            If Not lstSD.Contains(SD.AddDays(7)) Then
                                lstSD.Add(SD.AddDays(7))
                            End If
                        End If
                    End If
                End If
            Next

            ' Sorting ascending and then inserting each date at index 0 leaves the list newest
            ' first; for 1 and 8 March, 8 March ends up on top.
            lstSD.Sort()

            For iCtr As Integer = 0 To lstSD.Count - 1
                lvwWeeks.Items.Insert(0, Format(lstSD(iCtr), "dddd, d MMM yyyy") & " - " & Format(lstSD(iCtr).AddDays(6), "dddd, d MMM yyyy")).Tag = lstSD(iCtr)
            Next
        End If

        If lvwWeeks.Items.Count > 0 Then
            ' Preselects the newest week so Print works without a manual choice.
            lvwWeeks.Items(0).Selected = True
        End If

        ' The checkbox means "show staff with no clock", so it is stored inverted as the hide
        ' option.
        chkNoClock.Checked = Not _comodFiles.LocOpts.ClockComparisonHideNoClock

        Try
            ' Setting Value throws if the stored minutes fall outside the control's range; the
            ' catch falls back to zero tolerance.
            updTolerance.Value = _comodFiles.LocOpts.ClockComparisonToleranceMins
        Catch
            updTolerance.Value = 0
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Call PrintWeeks()
    End Sub

    Private Sub lvwWeeks_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwWeeks.DoubleClick
        Call PrintWeeks()
    End Sub

    ''' <summary>
    ''' Shared by the Print button and a double-click on a week.
    ''' </summary>
    Private Sub PrintWeeks()
        Dim PrintData As clPrintData
        Dim Timesheet As clSubmitted
        Dim Week1Clock, Week2Clock As clClockTimes
        Dim SD As Date
        Dim bSecondWeek As Boolean
        Dim StartDate As Date
        Dim x, y As Integer
        Dim bSiteSecondWeek As Boolean
        Dim SiteStartDate As Date
        Dim Staff As clStaff
        Dim ExportName As String

        ' Options are re-read, updated from the controls and written back before the selection
        ' check, so they are saved even when no week is selected.
        Call _comodSerialise.ReadLocOpts(Me, "", "")
        _comodFiles.LocOpts.ClockComparisonHideNoClock = Not chkNoClock.Checked
        _comodFiles.LocOpts.ClockComparisonToleranceMins = CInt(updTolerance.Value)
        Call _comodSerialise.WriteLocOpts(Me)

        If lvwWeeks.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        PrintData = New clPrintData
        Week1Clock = New clClockTimes
        Week2Clock = New clClockTimes
        Timesheet = New clSubmitted

        ' SD stays the start of the week the user picked; the start dates passed to the read event
        ' may be moved back to the fortnight's first week.
        SD = CDate(lvwWeeks.SelectedItems(0).Tag)

        ' A bureau reports on every configured site, each in its own section; other locations
        ' report only on the first site.
        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            pbrMain.Value = 0
            pbrMain.Visible = True

            y = _comodFiles.GarviDex.Sites.Count - 1
            For x = 0 To y
                bSiteSecondWeek = False
                SiteStartDate = CDate(lvwWeeks.SelectedItems(0).Tag)

                ' Weekly sites always read from SD. Fortnightly sites move back seven days when SD
                ' is their second week, and alternate-fortnight sites use the opposite test
                ' because their fortnights are offset by one week.
                If Not _comodFiles.GarviDex.Sites(x).ProcessWeekly Then
                    If _comodFiles.GarviDex.Sites(x).ProcessOnAlternateFortnights Then
                        If Not _comodMain.IsSecondWeekOfFortnight(_comodFiles.GarviDex.FortnightlyTimesheet, SD, _comodFiles.SiteSettings.StartDateOfFirstTimesheet) Then
                            bSiteSecondWeek = True
                            SiteStartDate = SiteStartDate.AddDays(-7)
                        End If
                    Else
                        If _comodMain.IsSecondWeekOfFortnight(_comodFiles.GarviDex.FortnightlyTimesheet, SD, _comodFiles.SiteSettings.StartDateOfFirstTimesheet) Then
                            bSiteSecondWeek = True
                            SiteStartDate = SiteStartDate.AddDays(-7)
                        End If
                    End If
                End If

                ' A new Staff object per site keeps one site's staff from being used for another
                ' site's names.
                Staff = New clStaff

                RaiseEvent ReadCentralisedStaff(_comodFiles.GarviDex.Sites(x).SiteName, Staff)

                ' The Timesheet and clock objects are created once before the loop and passed
                ' ByRef, so each site relies on the handler refilling them.
                RaiseEvent ReadTimesheetAndClockTimesAndStripNonPayrollRows(_comodFiles.GarviDex.Sites(x).SiteName, SiteStartDate, Timesheet, Week1Clock, Week2Clock)

                AddSiteSection(Staff, PrintData, Timesheet, Week1Clock, Week2Clock, _comodFiles.GarviDex.Sites(x).FullSiteName, bSiteSecondWeek, SD)

                ' Progress is updated after each site; with four sites it shows 0, 25, 50 and 75
                ' before the bar is hidden.
                pbrMain.Value = CInt(x / _comodFiles.GarviDex.Sites.Count * 100)
            Next

            pbrMain.Visible = False
        Else
            bSecondWeek = False
            StartDate = CDate(lvwWeeks.SelectedItems(0).Tag)

            ' In a fortnightly timesheet a second-week selection reads from the fortnight start,
            ' seven days earlier, and bSecondWeek makes AddSiteSection report days 7 to 13.
            If _comodFiles.GarviDex.FortnightlyTimesheet Then
                If _comodMain.IsSecondWeekOfFortnight(_comodFiles.GarviDex.FortnightlyTimesheet, SD, _comodFiles.SiteSettings.StartDateOfFirstTimesheet) Then
                    bSecondWeek = True
                    StartDate = StartDate.AddDays(-7)
                End If
            End If

            ' A site named "Remote" is looked up by the logged-in username instead of the site
            ' name.
            RaiseEvent ReadTimesheetAndClockTimesAndStripNonPayrollRows(If(_comodFiles.GarviDex.Sites(0).SiteName = "Remote", modSession.Username, _comodFiles.GarviDex.Sites(0).SiteName), StartDate, Timesheet, Week1Clock, Week2Clock)

            AddSiteSection(mstaff, PrintData, Timesheet, Week1Clock, Week2Clock, _comodFiles.GarviDex.Sites(0).FullSiteName, bSecondWeek, SD)
        End If

        ' AddSiteSection adds a section only when it found rows, so zero sections means no site
        ' had a difference at or above the tolerance.
        If PrintData.Sections.Count <= 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No data needs to be printed.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ExportName = "Clock" & Format(SD, "")

        RaiseEvent DoPrint(ExportName, PrintData, Me)
    End Sub

    ''' <summary>
    ''' Adds one section for a site listing each staff day whose paid and clocked time differ by at
    ''' least the tolerance in minutes, plus optional rows for paid days with no clock and for
    ''' clocked days with no paid time. StartDate is the selected week's start, and it is used for
    ''' the title and the printed dates.
    ''' </summary>
    Private Sub AddSiteSection(ByVal Staff As clStaff, ByRef PrintData As clPrintData, ByVal Timesheet As clSubmitted, ByVal Week1Clock As clClockTimes, ByVal Week2Clock As clClockTimes, ByVal SiteName As String, ByVal bSecondWeek As Boolean, ByVal StartDate As Date)
        Dim Section As clPrintData.SectionDetail
        Dim Heading As clPrintData.HeadingRowDetail
        Dim Row As clPrintData.RowDetail
        Dim Rows As List(Of StaffWeekRow)
        Dim RowItem As StaffWeekRow
        Dim iDay, iRow, iSplit, iClock, iItem As Integer
        Dim StartText, ClockStartText, EndText, ClockEndText As String
        Dim DiffMins As Integer
        Dim Days As List(Of clSubmitted.clPaidSplit)
        Dim ClockTimes As clClockTimes
        Dim EntryIdx As Integer
        Dim PaidSpan, ClockSpan As System.TimeSpan
        Dim NoClockSpan As System.TimeSpan
        Dim ClockOnlySpan As System.TimeSpan

        Section = New clPrintData.SectionDetail("Site: " & SiteName & "" & Format(StartDate, ""), 20, 28, 100, False)
        Heading = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        Heading.Cells.AddText("Date", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM)
        Heading.Cells.AddText("Staff", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM)
        Heading.Cells.AddText("Worked Time", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM)
        Heading.Cells.AddText("Paid", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM)
        Heading.Cells.AddText("Break", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM)
        Heading.Cells.AddText("Clock Start", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM)
        Heading.Cells.AddText("Clock Finish", modPrint.enumTextAlignment.MiddleLeft, clPrintData.enumBorders.BOTTOM)
        Heading.Cells.AddText("Total Break", modPrint.enumTextAlignment.MiddleRight, clPrintData.enumBorders.BOTTOM)
        Section.HeadingRows.Add(Heading)

        Rows = New List(Of StaffWeekRow)

        ' A second-week selection starts at day 7, so only the chosen week of the fortnight is
        ' reported. A second-week selection runs to day 13.
        For iDay = If(bSecondWeek, 7, 0) To If(bSecondWeek, 13, 6)
            For iRow = 0 To Timesheet.Rows.Count - 1
                StartText = ""
                ClockStartText = ""
                EndText = ""
                ClockEndText = ""
                DiffMins = 0

                ' Paid splits for this staff row and day; an empty list means nothing is paid that
                ' day.
                Days = Timesheet.Rows(iRow).Days(iDay).GetMergedSplits(Timesheet.Columns)

                ' Days 7 to 13 belong to the second week's clock data, and iDay Mod 7 turns them
                ' back into 0 to 6; day 9 reads Week2Clock.Days(2).
                ClockTimes = If(iDay > 6, Week2Clock, Week1Clock)

                ' -1 means this staff code has no clock entry for the day.
                EntryIdx = ClockTimes.Days(iDay Mod 7).Entries.IndexOf(Timesheet.Rows(iRow).StaffCode)

                ' A day counts as paid when it has splits and the first start differs from the
                ' last end; any other day falls through to the clock-only branch.
                If Days.Count > 0 AndAlso Days(0).Span.StartTime <> Days(Days.Count - 1).Span.EndTime Then
                    If EntryIdx <> -1 AndAlso ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes.Count > 0 Then
                        PaidSpan = New System.TimeSpan
                        ClockSpan = New System.TimeSpan

                        For iSplit = 0 To Days.Count - 1
                            PaidSpan = PaidSpan + Date.Parse(Days(iSplit).Span.StartTime.ToString(False, False)).Subtract(Date.Parse(Days(iSplit).Span.EndTime.ToString(False, False)))
                        Next

                        ' Punches are paired in order (in, out). Punches at 09:00, 12:00, 12:30
                        ' and 17:00 form two pairs, and an unpaired last punch is subtracted from
                        ' itself, adding nothing.
                        For iClock = 0 To ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes.Count - 1 Step 2
                            If iClock + 1 <= ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes.Count - 1 Then
                                ClockSpan = ClockSpan + Date.Parse(ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(iClock).Time.ToString(False, False)).Subtract(Date.Parse(ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(iClock + 1).Time.ToString(False, False)))
                            Else
                                ClockSpan = ClockSpan + Date.Parse(ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(iClock).Time.ToString(False, False)).Subtract(Date.Parse(ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(iClock).Time.ToString(False, False)))
                            End If
                        Next

                        ClockStartText = ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(0).Time.ToString(False, False)
                        ClockEndText = ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes.Count - 1).Time.ToString(False, False)
                        StartText = Days(0).Span.StartTime.ToString(False, False)
                        EndText = Days(Days.Count - 1).Span.EndTime.ToString(False, False)

                        ' Both totals are built as start minus end, so they share a sign. Paid
                        ' 09:00 to 17:00 gives -480 and the punches above give -180 plus -270, so
                        ' -450; DiffMins is -450 minus -480, which is 30.
                        DiffMins = CInt(ClockSpan.TotalMinutes - PaidSpan.TotalMinutes)

                        ' Checks the gap in both directions against the tolerance; with a
                        ' tolerance of 15 the example passes on the second test and is reported as
                        ' 30.
                        If PaidSpan.TotalMinutes - ClockSpan.TotalMinutes >= CDbl(updTolerance.Text) OrElse ClockSpan.TotalMinutes - PaidSpan.TotalMinutes >= CDbl(updTolerance.Text) Then
                            Rows.Add(New StaffWeekRow(_comodMain.StaffName(Staff, False, False, Timesheet.Rows(iRow).StaffCode, False, False, "", False), StartDate.AddDays(iDay - If(bSecondWeek, 7, 0)), StartText, ClockStartText, EndText, ClockEndText, DiffMins.ToString))
                        End If
                    Else
                        ' Paid days with no punches appear only when the user chose to show staff
                        ' with no clock.
                        If chkNoClock.Checked Then
                            StartText = Days(0).Span.StartTime.ToString(False, False)
                            EndText = Days(Days.Count - 1).Span.EndTime.ToString(False, False)

                            NoClockSpan = New System.TimeSpan
                            For iSplit = 0 To Days.Count - 1
                                NoClockSpan = NoClockSpan + Date.Parse(Days(iSplit).Span.StartTime.ToString(False, False)).Subtract(Date.Parse(Days(iSplit).Span.EndTime.ToString(False, False)))
                            Next

                            ' Here the reported minutes are the whole paid time as a positive
                            ' value, 480 for 09:00 to 17:00.
                            DiffMins = CInt(Math.Abs(NoClockSpan.TotalMinutes))

                            If Not (Math.Abs(NoClockSpan.TotalMinutes) < CDbl(updTolerance.Text)) Then
                                Rows.Add(New StaffWeekRow(_comodMain.StaffName(Staff, False, False, Timesheet.Rows(iRow).StaffCode, False, False, "", False), StartDate.AddDays(iDay - If(bSecondWeek, 7, 0)), StartText, ClockStartText, EndText, ClockEndText, DiffMins.ToString))
                            End If
                        End If
                    End If
                Else
                    ' Clocked but unpaid days are always checked; the timesheet start and end text
                    ' stays empty for these rows.
                    If EntryIdx <> -1 AndAlso ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes.Count > 0 Then
                        ClockOnlySpan = New System.TimeSpan

                        For iClock = 0 To ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes.Count - 1 Step 2
                            If iClock + 1 <= ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes.Count - 1 Then
                                ClockOnlySpan = ClockOnlySpan + Date.Parse(ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(iClock).Time.ToString(False, False)).Subtract(Date.Parse(ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(iClock + 1).Time.ToString(False, False)))
                            Else
                                ClockOnlySpan = ClockOnlySpan + Date.Parse(ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(iClock).Time.ToString(False, False)).Subtract(Date.Parse(ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(iClock).Time.ToString(False, False)))
                            End If
                        Next

                        ClockStartText = ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(0).Time.ToString(False, False)
                        ClockEndText = ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes(ClockTimes.Days(iDay Mod 7).Entries(EntryIdx).ClockTimes.Count - 1).Time.ToString(False, False)

                        ' Uses the same start-minus-end pairing, so the punches above report -450,
                        ' while the tolerance test below uses the absolute value.
                        DiffMins = CInt(ClockOnlySpan.TotalMinutes)

                        If Math.Abs(ClockOnlySpan.TotalMinutes) >= CDbl(updTolerance.Text) Then
                            Rows.Add(New StaffWeekRow(_comodMain.StaffName(Staff, False, False, Timesheet.Rows(iRow).StaffCode, False, False, "", False), StartDate.AddDays(iDay - If(bSecondWeek, 7, 0)), StartText, ClockStartText, EndText, ClockEndText, DiffMins.ToString))
                        End If
                    End If
                End If
            Next
        Next

        ' Sites without reportable rows add no section at all.
        If Rows.Count > 0 Then
            ' Groups each staff member's days together in date order.
            Rows.Sort(New RowComparer)

            For iItem = 0 To Rows.Count - 1
                RowItem = Rows(iItem)

                ' Each row adds eight cells, one per heading column.
                Row = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                Row.Cells.AddText(RowItem.StaffName)
                Row.Cells.AddText(Format(RowItem.WorkDate, ""))
                Row.Cells.AddText(Format(RowItem.WorkDate, ""))
                Row.Cells.AddText(RowItem.SpanStart)
                Row.Cells.AddText(RowItem.FirstClock)
                Row.Cells.AddText(RowItem.SpanEnd)
                Row.Cells.AddText(RowItem.LastClock)
                Row.Cells.AddText(RowItem.TotalMinutes)

                Section.Rows.Add(Row)

                RowItem = Nothing
            Next

            ' Column 0 is left aligned and column 7, the minutes, is right aligned to match its
            ' heading.
            Section.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
            Section.ApplyColumnStyle(7, modPrint.enumTextAlignment.MiddleRight, 12, FontStyle.Regular)

            PrintData.Sections.Add(Section)
        End If
    End Sub

    ''' <summary>
    ''' Orders report rows by staff name and then by work date.
    ''' </summary>
    Private Class RowComparer
        Implements IComparer(Of StaffWeekRow)

        Public Function Compare(ByVal x As StaffWeekRow, ByVal y As StaffWeekRow) As Integer Implements IComparer(Of StaffWeekRow).Compare
            Dim Result As Integer

            If x.StaffName <> y.StaffName Then
                Result = x.StaffName.CompareTo(y.StaffName)
            Else
                ' Dates decide the order only when the names match exactly.
                Result = x.WorkDate.CompareTo(y.WorkDate)
            End If

            Return Result
        End Function
    End Class

    ''' <summary>
    ''' One report line. All fields except the date are preformatted text, and TotalMinutes holds
    ''' the signed or absolute minute figure chosen by the branch that made the row.
    ''' </summary>
    Private Class StaffWeekRow
        Public StaffName As String
        Public WorkDate As Date
        Public SpanStart As String
        Public FirstClock As String
        Public SpanEnd As String
        Public LastClock As String
        Public TotalMinutes As String

        Public Sub New(ByVal StaffName As String, ByVal WorkDate As Date, ByVal SpanStart As String, ByVal FirstClock As String, ByVal SpanEnd As String, ByVal LastClock As String, ByVal TotalMinutes As String)
            Me.StaffName = StaffName
            Me.WorkDate = WorkDate
            Me.SpanStart = SpanStart
            Me.FirstClock = FirstClock
            Me.SpanEnd = SpanEnd
            Me.LastClock = LastClock
            Me.TotalMinutes = TotalMinutes
        End Sub
    End Class

End Class
End Namespace

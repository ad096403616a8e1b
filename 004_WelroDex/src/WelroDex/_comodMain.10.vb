' Builds printable roster and hourly staffing documents from submitted timesheet data, and works
' out a staff member's pay level from site qualification auto-adjust rules. PrintRosterData turns
' each staff member's paid splits into roster rows, merging back-to-back splits into single
' shifts, and hands the roster to BuildRosterDocument, which wraps PrintRoster. HoursBreakDown
' lays out one section per day with a row per department, filling each hour cell from
' StaffWorkedForHour. The day loops run over 14 days when GarviDex.FortnightlyTimesheet is set,
' otherwise over 7.
Imports SolriNia.BridaToWCF_1_0
Imports SolriNia.Invoicing
Imports SolriNia.Core
Imports ObsaTo.Client
Imports System.ServiceModel

Namespace WelroDex
Partial Public Module _comodMain

    Public Function GetPayLevel(Qualification As String, QualificationDate As ObsaTo.Core.OptionalDate, SitePayLevelAutoAdjust As clQualifications, PayLevel As String) As String
        Dim QualificationIndex As Integer

        ' A missing rule set becomes an empty collection, so IndexOf finds nothing and the staff
        ' member's stored PayLevel comes back.
        If SitePayLevelAutoAdjust Is Nothing Then
            SitePayLevelAutoAdjust = New clQualifications
        End If

        QualificationIndex = SitePayLevelAutoAdjust.IndexOf(Qualification)

        'No autoadjustment settings, return qualification stored on staff member
        If QualificationIndex = -1 Then
            Return PayLevel
        End If

        ' Without a qualification date no month thresholds can be measured, so the rule's base
        ' PayLevel is used.
        If QualificationDate.Set = False Then
            Return SitePayLevelAutoAdjust(QualificationIndex).PayLevel
        End If

        Dim AutoAdjustToday As Date = Now.Date
        Dim QualificationFirstApplied As Date = QualificationDate.Value.Date

        ' Before the qualification date the stored level is kept, but only when it is not blank; a
        ' blank level falls through to the threshold loop.
        If AutoAdjustToday < QualificationFirstApplied AndAlso PayLevel <> "" Then
            Return PayLevel
        End If

        ' Entries are checked from last to first, and the first one whose threshold has passed
        ' wins. For example, qualified 1 Jan with entry 0 at 6 months and entry 1 at 12 months: on
        ' 1 Aug, entry 1 (next 1 Jan) is not reached, but entry 0 (1 Jul) is, so entry 0's SetTo
        ' is returned.
        For i As Integer = SitePayLevelAutoAdjust(QualificationIndex).Entries.Count - 1 To 0 Step -1
            If (AutoAdjustToday) >= QualificationFirstApplied.AddMonths(SitePayLevelAutoAdjust(QualificationIndex).Entries(i).MonthToChange) Then
                Return SitePayLevelAutoAdjust(QualificationIndex).Entries(i).SetTo
            End If
        Next i

        ' No threshold has been reached yet, so the rule's base PayLevel applies.
        Return SitePayLevelAutoAdjust(QualificationIndex).PayLevel
    End Function

    Public Function PrintRosterData(Form As Form, SiteCode As String, Submit As clSubmitted, StartDate As Date, sStaff As clStaff, payUse As clGroups.clPayGroup, SelectedDepartments As List(Of String), PrintAllShifts As Boolean, siteCustomisedAward As ObsaTo.Core.CustomisedAward) As clPrintData
        ' Rows are read from the result of Clone, and that result, not Submit, is passed on to
        ' BuildRosterDocument.
        Dim _SubmitToPrint As clSubmitted = Clone(Submit)
        Dim Data As clPrintData = New clPrintData
        Dim Roster As New clRoster

        For i = 0 To _SubmitToPrint.Rows.Count - 1
            For l = 0 To If(GarviDex.FortnightlyTimesheet, 13, 6)
                If _SubmitToPrint.Rows(i).Days(l).PaidSplits.Count > 0 Then
                    ' Only the first paid split is tested. A staff-day whose first split has zero
                    ' length gets no roster row, even when later splits hold time.
                    If _SubmitToPrint.Rows(i).Days(l).PaidSplits(0).Span.StartTime <> _SubmitToPrint.Rows(i).Days(l).PaidSplits(0).Span.EndTime Then
                        Dim Day As clSubmitted.clDay = _SubmitToPrint.Rows(i).Days(l)

                        ' The new row is always the last one, so it is reached through Rows.Count
                        ' - 1 below.
                        Roster.rawDays(l).Rows.Add(New clRoster.clRow, False)
                        Dim CombinedSplits As List(Of clSubmitted.clPaidSplit) = Day.GetMergedSplits(_SubmitToPrint.Columns)
                        Roster.rawDays(l).Rows(Roster.rawDays(l).Rows.Count - 1).StaffCode = _SubmitToPrint.Rows(i).StaffCode

                        ' RunStart is the index of the first split in the run being merged, and it
                        ' moves past each split once that split is emitted.
                        Dim RunStart As Integer = 0

                        For z = 0 To CombinedSplits.Count - 1
                            ' A shift is closed at the last split, at a gap before the next split,
                            ' or at every split when PrintAllShifts is set. For example, 9-12,
                            ' 12-15, 16-18 prints as 9-15 and 16-18.
                            If CombinedSplits.Count = 1 OrElse z = CombinedSplits.Count - 1 OrElse Not (CombinedSplits(z).Span.EndTime = CombinedSplits(z + 1).Span.StartTime) OrElse PrintAllShifts = True Then
                                Dim Split As New clRoster.clSplit

                                Split.Span.StartTime = CombinedSplits(RunStart).Span.StartTime
                                Split.Span.EndTime = CombinedSplits(z).Span.EndTime
                                ' Role and department come from the last split of the merged run.
                                ' An empty role falls back to the allowance name.
                                Split.RoleType = If(CombinedSplits(z).RoleType <> "", CombinedSplits(z).RoleType, CombinedSplits(z).AllowanceName)
                                Split.Department = CombinedSplits(z).Department

                                Roster.rawDays(l).Rows(Roster.rawDays(l).Rows.Count - 1).Splits.Add(Split)
                                RunStart = z + 1
                            End If
                        Next z
                    End If
                End If
            Next l
        Next i

        Dim DLSort As enmRosterSortOptions

        ' With surnames shown first, the sort is by surname; otherwise it is by first name.
        If LocOpts.ShowSurnameLast = False Then
            DLSort = enmRosterSortOptions.SORT_BY_SURNAME
        Else
            DLSort = enmRosterSortOptions.SORT_BY_FIRST_NAME
        End If

        ' Both calls share the same roster and differ only in the SecondWeek flag. The second-week
        ' part is appended only when GarviDex.FortnightlyRoster is set.
        Data = BuildRosterDocument(Form, SiteCode, _SubmitToPrint, payUse, StartDate, Roster, False, enmBreakPrinting.DO_NOT_PRINT_BREAKS, LocOpts.ShowSurnameLast, False, DLSort, False, False, True, sStaff, SelectedDepartments, siteCustomisedAward)

        If GarviDex.FortnightlyRoster = True Then
            Data.Append(BuildRosterDocument(Form, SiteCode, _SubmitToPrint, payUse, StartDate, Roster, False, enmBreakPrinting.DO_NOT_PRINT_BREAKS, LocOpts.ShowSurnameLast, False, DLSort, False, True, True, sStaff, SelectedDepartments, siteCustomisedAward))
        End If

        Return Data
    End Function

    Public Function HoursBreakDown(SubUse As clSubmitted, StartDate As Date) As clPrintData
        Dim NewPrint As New clPrintData
        Dim intDay As Integer

        Dim Times(CInt(GarviDex.BusinessHours.Span.Minutes / 60)) As String

        For intDay = 0 To If(GarviDex.FortnightlyTimesheet, 13, 6)

            ' Each day gets its own section, titled with that day's date.
            Dim Section As clPrintData.SectionDetail = NewPrint.Sections.Add("For the week starting " & StartDate.AddDays(intDay).Date.ToString("dd/MM/yyyy"), 10, 15)

            Dim HeaderRow0 As New clPrintData.HeadingRowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 10, System.Drawing.FontStyle.Bold, False)
            HeaderRow0.Cells.AddText("Staff Name", modPrint.enumTextAlignment.MiddleLeft, , clPrintData.enumBorders.Left Or clPrintData.enumBorders.Bottom, False)

            ' The bound is inclusive, so a 480-minute business span gives 480/60 = 8 and nine
            ' columns, one per hour from the start hour through the closing hour.
            For X = 0 To CInt(GarviDex.BusinessHours.Span.Minutes / 60)
                HeaderRow0.Cells.AddText(GarviDex.BusinessHours.Span.StartTime.ToDate(Now, False).AddHours(X).ToString("hh:mm tt"))
            Next X

            Section.HeadingRows.Add(HeaderRow0)

            ' Declared inside the day loop, so the column totals start again at zero for each day.
            Dim Times2(CInt(GarviDex.BusinessHours.Span.Minutes / 60)) As Single

            For H = 0 To Depts.Items.Count - 1
                Dim DepartmentHours As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)
                Dim Cell As New clPrintData.CellDetail
                Cell.Body.Text = Depts.Items(H).Name
                DepartmentHours.Cells.Add(Cell)

                For Y As Integer = 0 To CInt(GarviDex.BusinessHours.Span.Minutes / 60)
                    Dim HourCell As New clPrintData.CellDetail
                    Dim CCCC As clTime = New clTime

                    ' Only the hour of the column's time is kept, with minutes set to zero.
                    CCCC = New clTime(GarviDex.BusinessHours.Span.StartTime.ToDate(Now, False).AddHours(Y).Hour, 0)
                    Dim Hourly As Single = StaffWorkedForHour(SubUse, intDay, CCCC, Depts.Items(H).Name)
                    HourCell.Body.Text = Hourly.ToString()
                    DepartmentHours.Cells.Add(HourCell)
                    Times2(Y) += Hourly
                Next Y

                Section.Rows.Add(DepartmentHours)
            Next H

            Dim Row As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)
            Dim Cell2 As New clPrintData.CellDetail
            Cell2.Body.Font = New System.Drawing.Font("", 11, FontStyle.Bold)
            Cell2.Body.Text = "Total"
            Row.Cells.Add(Cell2)

            For YY = 0 To CInt(GarviDex.BusinessHours.Span.Minutes / 60)
                Dim Cell As New clPrintData.CellDetail
                Cell.Body.Text = Times2(YY).ToString()
                Row.Cells.Add(Cell)
            Next YY

            Section.Rows.Add(Row)
        Next intDay
        Return NewPrint
    End Function

    Public Function StaffWorkedForHour(SubUse As clSubmitted, Day As Integer, StartTime As clTime, DepartmentFilter As String) As Single
        ' The window is StartTime plus 60, matching the later division by 60.
        Dim Period As New clPeriod(StartTime, StartTime + 60)
        Dim St As Integer

        For Staff = 0 To SubUse.Rows.Count - 1
            For Split = 0 To SubUse.Rows(Staff).Days(Day).PaidSplits.Count - 1
                With SubUse.Rows(Staff).Days(Day).PaidSplits(Split)
                    ' Zero-length splits are ignored, and an empty filter counts splits from every
                    ' department.
                    If (.Span.StartTime <> .Span.EndTime) AndAlso (DepartmentFilter = "" OrElse .Department = DepartmentFilter) Then
                        St = St + .Span.OverlapMinutes(Period)
                    End If
                End With

            Next Split

        Next Staff

        ' Overlaps are summed across all staff. For example, overlaps of 60 and 30 give 90 / 60 =
        ' 1.5.
        Return CSng(Math.Round(St / 60, 2))
    End Function

    Private Function BuildRosterDocument(Form As Form, SiteCode As String, Submit As clSubmitted, PayGroup As clGroups.clPayGroup, StartDate As Date, Roster As clRoster, PrintCosts As Boolean, BreakPrinting As enmBreakPrinting, ShowSurnameLast As Boolean, PrintNotes As Boolean, SortOption As enmRosterSortOptions, PrintTotals As Boolean, SecondWeek As Boolean, FromSubmitted As Boolean, Staff As clStaff, SelectedDepartments As List(Of String), SiteCustomisedAward As ObsaTo.Core.CustomisedAward) As clPrintData
        Dim Data As clPrintData = New clPrintData

        ' A non-empty selection is passed through. An empty one is swapped for a new empty list,
        ' so PrintRoster gets an empty list in either case.
        If SelectedDepartments.Count > 0 Then
            ' Data is passed into PrintRoster and is the value returned afterwards.
            Call PrintRoster(Form, SiteCode, Submit, PayGroup, StartDate, Roster, PrintCosts, BreakPrinting, ShowSurnameLast, PrintNotes, SortOption, PrintTotals, SecondWeek, FromSubmitted, Staff, SelectedDepartments, Data, SiteCustomisedAward)

        Else
            Call PrintRoster(Form, SiteCode, Submit, PayGroup, StartDate, Roster, PrintCosts, BreakPrinting, ShowSurnameLast, PrintNotes, SortOption, PrintTotals, SecondWeek, FromSubmitted, Staff, New List(Of String), Data, SiteCustomisedAward)
        End If

        Return Data

    End Function

End Module
End Namespace

' Builds one printable row of a timesheet summary for a single staff row of a submitted timesheet.
' It fills the row with identity cells, one cell per timesheet column showing hours, and
' optionally wage or rate details, then worked-hours, hours-paid and gross-wage cells. The ByRef
' totals are only ever added to, so the caller must reset them and pass the same variables for
' every row to get report totals. Which cells exist, and where the worked-hours and hours-paid
' values land, depend on the same set of option flags throughout the method, so the header layout
' must follow the same rules.
Imports ObsaTo
Imports WelroDex.Cloud.Session
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Module modConvertToPrintableData


    ''' <summary>
    ''' Returns the finished row and adds this row's figures to ColumnTotals,
    ''' RunningTotalWorkedHours, TotalWorkedHoursForRow, HoursPaidTotals and IncludingLeaveTotals.
    ''' ColumnTotals is indexed by the timesheet's own column position, so it needs at least as many
    ''' entries as CorresspondingTimesheet.Columns. Index selects the row inside
    ''' CorresspondingTimesheet.Rows.
    ''' </summary>
    Private Function convert_Timesheet_element_to_printable(
         ByVal Department As WelroDex.clGroups.clPayGroup,
         ByVal Staff As WelroDex.clStaff,
         ByVal Thedate As Date,
         ByVal CorresspondingTimesheet As WelroDex.clSubmitted,
         ByVal Index As Integer,
         ByRef RunningTotalWorkedHours As Single,
         ByVal ShowStaffCode As Boolean,
         ByVal Award As WelroDex.clGroups.clGroup,
         ByVal UseCasualLoadOnTS As Boolean,
         ByVal DepartmentForDeptTS As String,
         ByVal ShowGrossWages As Boolean,
         ByVal DisplayExclusiveFromHoursPaid As Boolean,
         ByVal ShowDoubleHoursInRosterGroup As Boolean,
         ByVal DimSundaysTimesheets As Boolean,
         ByVal DimPublicHolTimesheets As Boolean,
         ByVal DimAnnualLeaveTimesheets As Boolean,
         ByRef TotalWorkedHoursForRow As Single,
         ByRef ColumnTotals() As Single,
         ByRef HoursPaidTotals As Single,
         ByRef IncludingLeaveTotals As Single,
         ByVal ShowTimesheet As Boolean
        ) _
                  As WelroDex.clPrintData.RowDetail
        Dim Printrow As WelroDex.clPrintData.RowDetail
        Dim SortPayrollCode As String
        Dim Surname As String
        Dim FirstName As String
        Dim PayGroup As String
        Dim MinimumHoursStr As String
        Dim StaffHourlyRate As Single
        Dim MinStaffIndex As Integer
        Dim WorkedHours As Single
        Dim HoursPaid As Single
        Dim rank As List(Of String)
        Dim CustomAward As CustomisedAward
        Dim TotalWage As Single
        Dim Headcode As WelroDex.clStaff.Entry
        Dim MinHours As Single
        Dim IsRestricted As Boolean
        Dim StaffDepartments As List(Of String)
        Dim ActualIndex As Integer
        Dim ColumnIndex As Integer
        Dim ColumnWageStr As String
        Dim ColumnHours As Single
        Dim ColumnWage As Single
        Dim UseAltRate As Boolean
        Dim FixedHourlyRate As Single
        Dim MergedHourlyRate As Single
        Dim RateMultiplier As Single
        Dim DayIndex As Integer

        ' The defaults below are what prints when the row's staff code is not found in Staff: the
        ' surname cell shows a looked-up prefix followed by the raw staff code, and the other
        ' identity cells stay blank.
        Printrow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        SortPayrollCode = ""
        Surname = CStr(LookupString(16318)) & CorresspondingTimesheet.Rows(Index).StaffCode
        FirstName = ""
        PayGroup = ""
        MinimumHoursStr = ""
        StaffHourlyRate = 0

        ' MinStaffIndex stays -1 when the code is unknown; every later use of Staff(MinStaffIndex)
        ' checks for that first.
        MinStaffIndex = Staff.IndexOf(CorresspondingTimesheet.Rows(Index).StaffCode, True)
        If MinStaffIndex <> -1 Then
            Headcode = Staff(MinStaffIndex)
            SortPayrollCode = Headcode.ExternalPayrollCode
            If _comodFiles.GarviDex.ShowDepartmentsSeparatelyOnTimesheet Then
                If DepartmentCount(_comodFiles.GarviDex.Departments) > 0 Then
                    StaffDepartments = RosterRules2.StaffRosterHelpers.GetStaffDepartments(modSession.Username, Headcode.Code)
                End If
            End If
            Surname = Headcode.Surname
            FirstName = Headcode.FirstName
            PayGroup = Headcode.PayGroup
            IsRestricted = IsEntryRestricted(Staff(MinStaffIndex))
            MinHours = RosterRules2.StaffRosterHelpers.GetMinHours(Staff(MinStaffIndex))
            ' The minimum-hours text is shown only for restricted entries that have a positive
            ' minimum; otherwise the cell is still added below but left blank, so columns stay
            ' aligned.
            If IsRestricted AndAlso MinHours > 0 Then
                MinimumHoursStr = MinHours.ToString()
            Else
                MinimumHoursStr = ""
            End If
            ' The base hourly rate for the timesheet date is the reference against which column
            ' rates are compared later.
            StaffHourlyRate = Headcode.GetBaseHourlyRate(Thedate, False, "", "")
            Headcode = Nothing
        End If

        ' The optional payroll-code cell is the first cell, which shifts every later fixed cell
        ' index by one.
        If _comodFiles.GarviDex.PayrollCodeOnTSCSV OrElse DimAnnualLeaveTimesheets Then
            Printrow.Cells.AddText(SortPayrollCode)
        End If

        ' When first-name sorting is on, the first-name cell comes first, unless the first name is
        ' empty, in which case the surname stays first.
        If _comodFiles.LocOpts.SortTimesheetsbyFirst Then
            If CompareStrings(FirstName, "", False) <> 0 Then
                Printrow.Cells.AddText(FirstName)
                Printrow.Cells.AddText(Surname)
            Else
                Printrow.Cells.AddText(Surname)
                Printrow.Cells.AddText(FirstName)
            End If
        Else
            Printrow.Cells.AddText(Surname)
            Printrow.Cells.AddText(FirstName)
        End If

        If ShowTimesheet Then
            Printrow.Cells.AddText(PayGroup)
        End If
        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
            Printrow.Cells.AddText(MinimumHoursStr)
        End If
        ' These two blank cells reserve fixed places for the worked-hours and hours-paid values,
        ' which are filled by index after the column cells are added. Their position is 2 name
        ' cells plus one each for payroll code, pay group and minimum hours when shown, so with
        ' all three shown worked hours go to cell 5 and hours paid to cell 6.
        If DimPublicHolTimesheets Then
            Printrow.Cells.AddText("")
            Printrow.Cells.AddText("")
        End If

        WorkedHours = 0
        HoursPaid = 0
        ' rank lists the roles whose minutes count as worked hours for this department; it filters
        ' the per-day totals further down.
        rank = _comodMain.GetRolesCountedInWorkedHours(Department, False, True)
        ' The award used for column wages and rates comes from the timesheet or the server, with
        ' the default batch's award passed as the alternative.
        CustomAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(CorresspondingTimesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' Each timesheet column adds exactly one cell, so the number of cells does not change with
        ' which columns have hours.
        For ActualIndex = 0 To ColumnCount(CorresspondingTimesheet.Columns) - 1
            ' ColumnIndex maps the timesheet column to the department's column by name; -1 means
            ' the department has no such column, so no fixed rate, dollar format or hours-paid
            ' counting applies to it.
            ColumnIndex = FindColumnIndex(Department, CorresspondingTimesheet.Columns(ActualIndex).Name)
            ColumnWageStr = CStr(LookupString(25248))
            ' Minutes are turned into hours rounded to 2 places, then any adjustments are added
            ' when that flag is set; for example, 450 minutes gives 7.5 hours.
            ColumnHours = CSng(RoundTo(CorresspondingTimesheet.Rows(Index).GetSplitColumnMinutes(ActualIndex, DepartmentForDeptTS) / 60, 2) + If(ShowDoubleHoursInRosterGroup, GetAdjustments(CorresspondingTimesheet.Rows(Index), ActualIndex), 0.0F))
            ' The column total is added before the zero check, so zero-hour columns still add to
            ' it, but without changing it.
            ColumnTotals(ActualIndex) += ColumnHours
            ' Zero-hour columns skip all wage and rate work and print the default text set at the
            ' top of the loop.
            If ColumnHours <> 0 Then
                ColumnWage = CorresspondingTimesheet.Rows(Index).GetColumnWage(ActualIndex, False, CorresspondingTimesheet.Columns, CustomAward, -1, DepartmentForDeptTS)
                UseAltRate = False
                FixedHourlyRate = -1
                If ColumnIndex <> -1 Then
                    FixedHourlyRate = ResolveFixedRate(Department.Columns(ColumnIndex), CustomAward)
                    ' The alternate-rate path applies when the department column has a fixed rate
                    ' or is marked for the alternate rate, and below also whenever the award uses
                    ' casual loading.
                    UseAltRate = FixedHourlyRate <> -1 OrElse Department.Columns(ColumnIndex).UseAltRate
                End If
                If Award IsNot Nothing AndAlso Award.CasLoad.Use Then
                    UseAltRate = True
                End If

                ' Dollar columns show a fixed text instead of hours, except when
                ' DimSundaysTimesheets is set, where the hours are formatted as usual.
                If ColumnIndex <> -1 AndAlso Department.Columns(ColumnIndex).IsDollars AndAlso Not DimSundaysTimesheets Then
                    ColumnWageStr = CStr(LookupString(245898))
                Else
                    ColumnWageStr = Format(ColumnHours, CStr(LookupString(134282)))
                End If

                ' With gross wages shown, this replaces the hours text with the column wage and
                ' the hours, joined with looked-up separator texts.
                If (Not ShowStaffCode OrElse UseCasualLoadOnTS) AndAlso ShowGrossWages AndAlso DimSundaysTimesheets Then
                    ColumnWageStr = CStr(ConcatFour(Format(ColumnWage, StringTable.StringTable.GetMessageText(245938)), LookupString(44902), FormatValue(ColumnHours, StringTable.StringTable.GetMessageText(134282)), LookupString(245952)))
                End If

                If UseAltRate Then
                    If (Not ShowStaffCode OrElse UseCasualLoadOnTS) AndAlso ShowGrossWages Then
                        If DimSundaysTimesheets Then
                            ' The displayed rate starts from the base rate. A fixed rate wins over
                            ' the alternate rate; when an Award is passed, the loaded rate
                            ' computed from the base rate and the column multiplier replaces
                            ' whichever of those was chosen.
                            MergedHourlyRate = StaffHourlyRate
                            If ColumnIndex <> -1 Then
                                If FixedHourlyRate <> -1 Then
                                    MergedHourlyRate = FixedHourlyRate
                                ElseIf Department.Columns(ColumnIndex).UseAltRate AndAlso MinStaffIndex <> -1 Then
                                    MergedHourlyRate = Staff(MinStaffIndex).GetAltHourlyRate(CStr(GetNameOrAltBaseRate(Department.Columns(ColumnIndex))), Thedate, False, "", "")
                                End If
                                RateMultiplier = ResolveMultiplier(Department.Columns(ColumnIndex), CustomAward)
                                If Award IsNot Nothing Then
                                    MergedHourlyRate = ComputeLoadedRate(StaffHourlyRate, RateMultiplier, Award.CasLoad, Department.Columns(ColumnIndex).NoCasLoad)
                                End If
                            End If
                            ' Both rates are formatted and parsed back before comparing, so the
                            ' rate is appended only when it differs at the printed precision, not
                            ' because of tiny Single differences.
                            If StringToSingle(FormatValue(MergedHourlyRate, StringTable.StringTable.GetMessageText(160888))) <> StringToSingle(FormatValue(StaffHourlyRate, LookupString(160888))) Then
                                ColumnWageStr = ColumnWageStr & StringTable.StringTable.GetMessageText(245966) & CStr(FormatValue(RoundTo(MergedHourlyRate, 4), StringTable.StringTable.GetMessageText(160888))) & CStr(LookupString(245976))
                            End If
                        Else
                            ' Without DimSundaysTimesheets, alternate-rate columns only get a
                            ' looked-up marker appended.
                            ColumnWageStr = CStr(ConcatTwo(ColumnWageStr, LookupString(245988)))
                        End If
                    End If
                End If
            End If

            Printrow.Cells.AddText(ColumnWageStr)
            ' Hours paid adds the formatted column value rather than the raw Single, so the row
            ' total matches the printed cells; unmatched and excluded columns do not count.
            If ColumnIndex <> -1 AndAlso Not Department.Columns(ColumnIndex).ExclFromHrsPaid Then
                HoursPaid = CSng(HoursPaid + CDbl(CStr(FormatValue(ColumnHours, LookupString(134282)))))
            End If
        Next

        ' Worked hours are summed day by day, each day rounded to 2 places first, using only the
        ' rank roles and the department filter. They can therefore differ from the sum of the
        ' column cells.
        For DayIndex = 0 To CorresspondingTimesheet.Rows(Index).Days.Count - 1
            WorkedHours = CSng(WorkedHours + RoundTo(CorresspondingTimesheet.Rows(Index).Days(DayIndex).TotalMinutes(rank, DepartmentForDeptTS) / 60, 2))
        Next

        TotalWage = 0
        ' An empty department name means the wage of the whole row; otherwise only that
        ' department's share is taken.
        If DepartmentForDeptTS = "" Then
            TotalWage = CorresspondingTimesheet.Rows(Index).GetWage(False, CorresspondingTimesheet.Columns)
        Else
            TotalWage = CorresspondingTimesheet.Rows(Index).GetDepartmentWage(DepartmentForDeptTS, False, CorresspondingTimesheet.Columns)
        End If

        ' Rows with no worked hours show the default text in the worked-hours place and add
        ' nothing to RunningTotalWorkedHours.
        If WorkedHours <> 0 Then
            ' This running total adds the row's wage, not its hours.
            RunningTotalWorkedHours = RunningTotalWorkedHours + TotalWage
            ' The nested branches pick the first reserved cell from the same flags that added the
            ' earlier cells; for example, with no payroll code, ShowTimesheet set and minimum
            ' hours shown, the index is 2 + 1 + 1 = 4.
            If DimPublicHolTimesheets Then
                If _comodFiles.GarviDex.PayrollCodeOnTSCSV OrElse DimAnnualLeaveTimesheets Then
                    If ShowTimesheet Then
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            Printrow.Cells(5).Body.Text = Format(WorkedHours, StringTable.StringTable.GetMessageText(134282))
                        Else
                            SetText(Printrow.Cells(4).Body, Format(WorkedHours, CStr(LookupString(134282))))
                        End If
                    Else
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            Printrow.Cells(4).Body.Text = CStr(FormatValue(WorkedHours, StringTable.StringTable.GetMessageText(134282)))
                        Else
                            SetText(Printrow.Cells(3).Body, Format(WorkedHours, CStr(LookupString(134282))))
                        End If
                    End If
                Else
                    If ShowTimesheet Then
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            Printrow.Cells(4).Body.Text = Format(WorkedHours, CStr(LookupString(134282)))
                        Else
                            SetText(Printrow.Cells(3).Body, Format(WorkedHours, CStr(LookupString(134282))))
                        End If
                    Else
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            SetText(Printrow.Cells(3).Body, Format(WorkedHours, CStr(LookupString(134282))))
                        Else
                            SetText(Printrow.Cells(2).Body, Format(WorkedHours, StringTable.StringTable.GetMessageText(134282)))
                        End If
                    End If
                End If
            Else
                ' Without reserved cells, the worked-hours value is simply appended after the
                ' column cells.
                Printrow.Cells.AddText(Format(WorkedHours, CStr(LookupString(134282))))
            End If
        Else
            ' Same cell selection as above, but the default text is written because no hours were
            ' worked.
            If DimPublicHolTimesheets Then
                If _comodFiles.GarviDex.PayrollCodeOnTSCSV OrElse DimAnnualLeaveTimesheets Then
                    If ShowTimesheet Then
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            SetText(Printrow.Cells(5).Body, StringTable.StringTable.GetMessageText(25248))
                        Else
                            SetText(Printrow.Cells(4).Body, LookupString(25248))
                        End If
                    Else
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            Printrow.Cells(4).Body.Text = StringTable.StringTable.GetMessageText(25248)
                        Else
                            SetText(Printrow.Cells(3).Body, LookupString(25248))
                        End If
                    End If
                Else
                    If ShowTimesheet Then
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            SetText(Printrow.Cells(4).Body, LookupString(25248))
                        Else
                            SetText(Printrow.Cells(3).Body, LookupString(25248))
                        End If
                    Else
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            Printrow.Cells(3).Body.Text = CStr(LookupString(25248))
                        Else
                            SetText(Printrow.Cells(2).Body, LookupString(25248))
                        End If
                    End If
                End If
            Else
                Printrow.Cells.AddText(CStr(LookupString(25248)))
            End If
        End If

        ' IncludingLeaveTotals gathers hours paid and HoursPaidTotals gathers worked hours, each
        ' through format and parse so they match the printed values.
        IncludingLeaveTotals = CSng(IncludingLeaveTotals + StringToDouble(FormatValue(HoursPaid, LookupString(134282))))
        HoursPaidTotals = CSng(HoursPaidTotals + StringToDouble(FormatValue(WorkedHours, LookupString(134282))))

        If DimPublicHolTimesheets Then
            ' Hours paid goes into the second reserved cell, one place after worked hours, so each
            ' index here is one higher than in the matching worked-hours branch.
            If HoursPaid <> 0 Then
                If _comodFiles.GarviDex.PayrollCodeOnTSCSV OrElse DimAnnualLeaveTimesheets Then
                    If ShowTimesheet Then
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            SetText(Printrow.Cells(6).Body, FormatValue(HoursPaid, LookupString(134282)))
                        Else
                            Printrow.Cells(5).Body.Text = CStr(FormatValue(HoursPaid, LookupString(134282)))
                        End If
                    Else
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            SetText(Printrow.Cells(5).Body, FormatValue(HoursPaid, LookupString(134282)))
                        Else
                            SetText(Printrow.Cells(4).Body, FormatValue(HoursPaid, StringTable.StringTable.GetMessageText(134282)))
                        End If
                    End If
                Else
                    If ShowTimesheet Then
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            Printrow.Cells(5).Body.Text = Format(HoursPaid, CStr(LookupString(134282)))
                        Else
                            SetText(Printrow.Cells(4).Body, FormatValue(HoursPaid, LookupString(134282)))
                        End If
                    Else
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            SetText(Printrow.Cells(4).Body, FormatValue(HoursPaid, StringTable.StringTable.GetMessageText(134282)))
                        Else
                            SetText(Printrow.Cells(3).Body, Format(HoursPaid, StringTable.StringTable.GetMessageText(134282)))
                        End If
                    End If
                End If
            Else
                ' With nothing paid, the second reserved cell gets the default text, using the
                ' same index choice.
                If _comodFiles.GarviDex.PayrollCodeOnTSCSV OrElse DimAnnualLeaveTimesheets Then
                    If ShowTimesheet Then
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            SetText(Printrow.Cells(6).Body, LookupString(25248))
                        Else
                            SetText(Printrow.Cells(5).Body, LookupString(25248))
                        End If
                    Else
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            SetText(Printrow.Cells(5).Body, LookupString(25248))
                        Else
                            SetText(Printrow.Cells(4).Body, LookupString(25248))
                        End If
                    End If
                Else
                    If ShowTimesheet Then
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            SetText(Printrow.Cells(5).Body, LookupString(25248))
                        Else
                            SetText(Printrow.Cells(4).Body, StringTable.StringTable.GetMessageText(25248))
                        End If
                    Else
                        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
                            Printrow.Cells(4).Body.Text = CStr(LookupString(25248))
                        Else
                            SetText(Printrow.Cells(3).Body, LookupString(25248))
                        End If
                    End If
                End If
            End If
        Else
            ' Without reserved cells, the hours-paid value is appended after the worked-hours
            ' cell.
            If HoursPaid <> 0 Then
                Printrow.Cells.AddText(CStr(FormatValue(HoursPaid, StringTable.StringTable.GetMessageText(134282))))
            Else
                Printrow.Cells.AddText(StringTable.StringTable.GetMessageText(25248))
            End If
        End If

        ' The wage cell is added only when gross wages are shown together with
        ' DimSundaysTimesheets; otherwise the row ends after hours paid and TotalWorkedHoursForRow
        ' is left unchanged.
        If ShowGrossWages AndAlso DimSundaysTimesheets Then
            ' This uses And, so both calls run whenever the staff entry was found. Included entries
            ' seen by users without SEE_ADMIN_FINANCIALS get a fixed text, and their wage adds
            ' nothing to TotalWorkedHoursForRow.
            If MinStaffIndex <> -1 AndAlso (IsEntryIncluded(Staff(MinStaffIndex)) And Not IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
                Printrow.Cells.AddText(CStr(LookupString(245566)))
                TotalWorkedHoursForRow = TotalWorkedHoursForRow + 0
            ElseIf MinStaffIndex <> -1 AndAlso (RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(Staff(MinStaffIndex)) And IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
                Printrow.Cells.AddText(CStr(ConcatTwo(StringTable.StringTable.GetMessageText(32352), FormatValue(TotalWage, StringTable.StringTable.GetMessageText(17134)))))
                TotalWorkedHoursForRow = TotalWorkedHoursForRow + TotalWage
            Else
                ' All other rows, including ones whose staff code was not found, print the
                ' looked-up prefix followed by the formatted wage, and add the wage to
                ' TotalWorkedHoursForRow.
                Printrow.Cells.AddText(CStr(ConcatTwo(LookupString(32352), FormatValue(TotalWage, LookupString(17134)))))
                TotalWorkedHoursForRow = TotalWorkedHoursForRow + TotalWage
            End If
        End If

        ' Cell count depends on the options and on the number of timesheet columns, so every row
        ' built with the same options and timesheet has the same shape.
        Return Printrow
    End Function


End Module
End Namespace

' Builds one printable timesheet row for a single staff line of a submitted sheet. The row holds
' an optional payroll code, two name cells, one cell per sheet column with hours (optionally with
' wage and rate detail), then total hours, paid hours and an optional wage cell. Flags from the
' caller choose layout and detail. The two ByRef totals accumulate across calls, so the caller
' owns them and must reset them between reports. When BaseAndTimes is set, two cells are reserved
' before the column loop and filled only after all columns have been summed.
Imports ObsaTo

Namespace WelroDex
Partial Public Module modConvertToPrintableData

    Private Function BuildTimesheetRow(ByVal payPeriod As String, ByVal PayrollGroup As clGroups.clPayGroup, ByVal Staff As clStaff, ByVal SheetDate As Date, ByVal SubmittedSheet As clSubmitted, ByVal Row As Integer, ByRef GrandTotalWageRow As Single, ByVal DoSubtotals As Boolean, _
                                        ByVal CurrentSubGroup As clGroups.clGroup, ByVal DoSundsHours As Boolean, ByVal Department As String, ByVal MultipleDepartments As Boolean, ByVal BaseRate As Boolean, ByVal AltRate As Boolean, ByVal BaseRateAndAllowances As Boolean, ByVal BaseAndTimes As Boolean, ByRef GrandTotalWage As Single) As clPrintData.RowDetail

        Dim x As clPrintData.RowDetail
        Dim PayrollCode As String
        Dim FirstNameOrInitials, Surname As String
        Dim BaseHourlyRate As Single
        Dim StaffIdNum As Integer
        Dim TotalHoursPaid As Single
        Dim Roles As List(Of String)
        Dim CustomisedAward As Core.CustomisedAward
        Dim TotalWage As Single
        Dim StaffEP As clStaff.Entry
        Dim StaffDepartments As List(Of String)
        Dim BaseRoleCol As Integer
        Dim ws As String
        Dim ColumnHours As Single
        Dim ColumnWage As Single
        Dim ShowRate As Boolean
        Dim FixedRate As Integer
        Dim rateused As Single
        Dim OverrideMult As Single
        Dim ws2 As String
        Dim TotalHours As Single
        Dim RateSource As String
        Dim PaidHoursCell As Integer

        ' Defaults here stand when the staff code is not found. The surname becomes a message text
        ' joined with the raw staff code, the first name and payroll code stay blank, and the base
        ' rate stays 0.
        x = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        PayrollCode = ""
        Surname = CStr(ConcatTwo(StringTable.StringTable.GetMessageText(16318), SubmittedSheet.Rows(Row).StaffCode))
        FirstNameOrInitials = ""
        BaseHourlyRate = 0

        StaffIdNum = Staff.IndexOf(SubmittedSheet.Rows(Row).StaffCode, True)
        If StaffIdNum <> -1 Then
            StaffEP = Staff(StaffIdNum)
            PayrollCode = StaffEP.ExternalPayrollCode
            If _comodFiles.GarviDex.ShowDepartmentsSeparatelyOnTimesheet Then
                If DepartmentCount(_comodFiles.GarviDex.Departments) > 0 Then
                    StaffDepartments = RosterRules2.StaffRosterHelpers.GetStaffDepartments(payPeriod, StaffEP.Code)
                    If StringListCount(StaffDepartments) > 1 Then
                        CompareStrings(StaffDepartments(0), Department, False)
                    End If
                End If
            End If
            Surname = StaffEP.Surname
            FirstNameOrInitials = StaffEP.FirstName
            RateSource = ""
            ' RateSource is passed in and reset on each lookup; it is reset again before the
            ' alternate-rate lookup further down.
            BaseHourlyRate = StaffEP.GetBaseHourlyRate(SheetDate, False, "", RateSource)
            StaffEP = Nothing
        End If

        If _comodFiles.GarviDex.PayrollCodeOnTSCSV Then
            x.Cells.AddText(PayrollCode)
        End If

        ' With sort-by-first-name on and a first name present, the first name goes first;
        ' otherwise the surname leads, so an unknown staff code still shows its code text first.
        If _comodFiles.LocOpts.SortTimesheetsbyFirst Then
            If CompareStrings(FirstNameOrInitials, "", False) <> 0 Then
                x.Cells.AddText(FirstNameOrInitials)
                x.Cells.AddText(Surname)
            Else
                x.Cells.AddText(Surname)
                x.Cells.AddText(FirstNameOrInitials)
            End If
        Else
            x.Cells.AddText(Surname)
            x.Cells.AddText(FirstNameOrInitials)
        End If

        ' PaidHoursCell is Cells.Count before the placeholders. Later code writes paid hours to
        ' Cells(PaidHoursCell) and total hours to Cells(PaidHoursCell + 1), so no cell may be
        ' added between this line and the placeholders.
        PaidHoursCell = x.Cells.Count
        If BaseAndTimes Then
            x.Cells.AddText("")
            x.Cells.AddText("")
        End If

        TotalHours = 0
        TotalHoursPaid = 0
        Roles = _comodMain.GetRolesCountedInWorkedHours(PayrollGroup, False, True)
        ' The sheet may carry its own award. UseCustomisedAward chooses between it and the batch
        ' item's award, and the result feeds every wage and multiplier call in the loop.
        CustomisedAward = CType(UseCustomisedAward(SubmittedSheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), Core.CustomisedAward)

        For col As Integer = 0 To ColumnCount(SubmittedSheet.Columns) - 1
            BaseRoleCol = FindColumnIndex(PayrollGroup, SubmittedSheet.Columns(col).Name)
            ' Each column starts with the looked-up default text, which is what prints when the
            ' column has zero hours.
            ws = CStr(LookupString(25248))
            ' Minutes are split by department and converted to hours rounded to two places; for
            ' example, 450 minutes gives 7.5. The column adjustment is added only when AltRate is
            ' set.
            ColumnHours = ToSingleValue(AddValues(RoundTo(SplitColumnMinutesByIndex(SubmittedSheet.Rows(Row), col, Department) / 60.0F, 2), IifValue(AltRate, SubmittedSheet.Rows(Row).Adjustments(col), 0)))

            If ColumnHours <> 0 Then
                ' The wage is computed only for columns with nonzero hours, so ColumnWage keeps
                ' its previous value on zero-hour columns but is not read there.
                ColumnWage = SubmittedSheet.Rows(Row).GetColumnWage(col, False, SubmittedSheet.Columns, CustomisedAward, -1, Department)
                ShowRate = False
                FixedRate = -1
                If BaseRoleCol <> -1 Then
                    ' FixedRate of -1 means the column has no fixed rate. The rate is shown if a
                    ' fixed rate exists, the column uses an alternate rate, or the subgroup
                    ' applies casual loading.
                    FixedRate = CInt(RoundValue(ResolveFixedRate(PayrollGroup.Columns(BaseRoleCol), CustomisedAward)))
                    ShowRate = FixedRate <> -1 OrElse PayrollGroup.Columns(BaseRoleCol).UseAltRate
                End If

                If CurrentSubGroup IsNot Nothing Then
                    If CurrentSubGroup.CasLoad.Use Then
                        ShowRate = True
                    End If
                End If

                ' Dollar-valued columns print a looked-up text instead of hours unless
                ' BaseRateAndAllowances is set.
                If BaseRoleCol <> -1 AndAlso PayrollGroup.Columns(BaseRoleCol).IsDollars AndAlso Not BaseRateAndAllowances Then
                    ws = CStr(LookupString(245898))
                Else
                    ws = Format(ColumnHours, CStr(LookupString(134282)))
                End If

                ' This detailed mode (no subtotals or Sunday hours, several departments, rates and
                ' allowances) replaces the cell with the column wage followed by the hours.
                If (Not DoSubtotals OrElse DoSundsHours) AndAlso MultipleDepartments AndAlso BaseRateAndAllowances Then
                    ws = Format(ColumnWage, StringTable.StringTable.GetMessageText(245938)) & StringTable.StringTable.GetMessageText(44902) & Format(ColumnHours, CStr(LookupString(134282))) & CStr(LookupString(245952))
                End If

                If ShowRate AndAlso (Not DoSubtotals OrElse DoSundsHours) AndAlso MultipleDepartments Then
                    If BaseRateAndAllowances Then
                        rateused = BaseHourlyRate
                        ' Rate priority is fixed rate, then the staff's alternate rate for the
                        ' column. When a subgroup is present, the loaded rate computed from the
                        ' base rate and the column multiplier replaces either one.
                        If BaseRoleCol <> -1 Then
                            If FixedRate <> -1 Then
                                rateused = FixedRate
                            ElseIf PayrollGroup.Columns(BaseRoleCol).UseAltRate Then
                                If StaffIdNum <> -1 Then
                                    RateSource = ""
                                    rateused = Staff(StaffIdNum).GetAltHourlyRate(PayrollGroup.Columns(BaseRoleCol).NameOrAltBaseRate(), SheetDate, False, "", RateSource)
                                End If
                            End If
                            OverrideMult = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(PayrollGroup.Columns(BaseRoleCol), CustomisedAward)
                            If CurrentSubGroup IsNot Nothing Then
                                rateused = ComputeLoadedRate(BaseHourlyRate, OverrideMult, CurrentSubGroup.CasLoad, PayrollGroup.Columns(BaseRoleCol).NoCasLoad)
                            End If
                        End If

                        ' Both rates are formatted with the same pattern before comparing, so
                        ' differences below display precision add no rate annotation.
                        If CSng(Format(rateused, CStr(LookupString(160888)))) <> CSng(Format(BaseHourlyRate, CStr(LookupString(160888)))) Then
                            ws = ws & StringTable.StringTable.GetMessageText(245966) & Format(RoundTo(rateused, 4), StringTable.StringTable.GetMessageText(160888)) & CStr(LookupString(245976))
                        End If
                    Else
                        ws = CStr(ConcatTwo(ws, StringTable.StringTable.GetMessageText(245988)))
                    End If
                End If
            End If

            x.Cells.AddText(ws)

            ' Paid hours add the formatted-then-parsed column hours, so the total matches the
            ' printed per-column figures. Columns not found in the payroll group never count
            ' toward it.
            If BaseRoleCol <> -1 AndAlso Not PayrollGroup.Columns(BaseRoleCol).ExclFromHrsPaid Then
                TotalHoursPaid = CSng(TotalHoursPaid + StringToDouble(FormatValue(ColumnHours, LookupString(134282))))
            End If
        Next

        ' Total hours come from the row's minutes over the roles counted in worked hours, not from
        ' the column loop, and no department is passed in.
        TotalHours = CSng(TotalHours + RoundTo(SubmittedSheet.Rows(Row).TotalMinutes(Roles) / 60, 2))

        TotalWage = 0
        ' When a department is given, only that department's wage is used; otherwise the whole
        ' row's wage is used.
        If CompareStrings(Department, "", False) <> 0 Then
            TotalWage = SubmittedSheet.Rows(Row).GetDepartmentWage(Department, False, SubmittedSheet.Columns)
        Else
            TotalWage = SubmittedSheet.Rows(Row).GetWage(False, SubmittedSheet.Columns)
        End If

        ' GrandTotalWageRow grows only for rows with nonzero total hours. In the BaseAndTimes
        ' layout, the total goes into the reserved second placeholder.
        If TotalHours <> 0 Then
            GrandTotalWageRow = GrandTotalWageRow + TotalWage
            ws2 = Format(TotalHours, CStr(LookupString(134282)))
            If (Not DoSubtotals OrElse DoSundsHours) AndAlso MultipleDepartments AndAlso BaseRateAndAllowances Then
                ws2 = CStr(ConcatArray(New String() {CStr(LookupString(32352)), CStr(FormatValue(TotalWage, LookupString(17134))), StringTable.StringTable.GetMessageText(44902), ws2, CStr(LookupString(245952))}))
            End If
            If BaseAndTimes Then
                SetText(x.Cells(PaidHoursCell + 1).Body, ws2)
            Else
                x.Cells.AddText(ws2)
            End If
        Else
            If BaseAndTimes Then
                x.Cells(PaidHoursCell + 1).Body.Text = CStr(LookupString(25248))
            Else
                x.Cells.AddText(StringTable.StringTable.GetMessageText(25248))
            End If
        End If

        ' Paid hours fill the first reserved cell, or are appended after total hours, so the
        ' column order differs between the two layouts.
        If BaseAndTimes Then
            If TotalHoursPaid <> 0 Then
                SetText(x.Cells(PaidHoursCell).Body, Format(TotalHoursPaid, CStr(LookupString(134282))))
            Else
                SetText(x.Cells(PaidHoursCell).Body, StringTable.StringTable.GetMessageText(25248))
            End If
        Else
            If TotalHoursPaid <> 0 Then
                x.Cells.AddText(CStr(FormatValue(TotalHoursPaid, LookupString(134282))))
            Else
                x.Cells.AddText(CStr(LookupString(25248)))
            End If
        End If

        ' The wage cell and GrandTotalWage exist only in the multi-department,
        ' rates-and-allowances layout.
        If MultipleDepartments AndAlso BaseRateAndAllowances Then
            ' For an included staff entry, users without the admin-financials permission see a
            ' looked-up text instead of the wage, and nothing is added to the grand total.
            If StaffIdNum <> -1 AndAlso (IsEntryIncluded(Staff(StaffIdNum)) And Not IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
                x.Cells.AddText(CStr(LookupString(245566)))
                GrandTotalWage = GrandTotalWage + 0
            ElseIf StaffIdNum <> -1 AndAlso (IsEntryIncluded(Staff(StaffIdNum)) And IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
                x.Cells.AddText(CStr(ConcatTwo(StringTable.StringTable.GetMessageText(32352), FormatValue(TotalWage, LookupString(17134)))))
                GrandTotalWage = GrandTotalWage + TotalWage
            Else
                ' Unknown staff codes and entries that are not included always show the wage and
                ' add it to the grand total.
                x.Cells.AddText(CStr(ConcatTwo(LookupString(32352), FormatValue(TotalWage, LookupString(17134)))))
                GrandTotalWage = GrandTotalWage + TotalWage
            End If
        End If

        Return x

    End Function

End Module
End Namespace

' Fills one department block, or the grand-total block, of the sales grid with one row per figure.
' It reads projected and overridden sales from the roster days, actual sales, wages and hours from
' mSubmittedInfo, and projected wage totals from the arrays the caller passes in. Each figure is a
' list of daily values for 7 or 14 days, with the period total appended as its last entry. That
' list goes to _AddRow at row DeptIndex * LINES_PER_DEPARTMENT plus a fixed offset, so blocks for
' successive departments sit one after another. The shared sDepts list is rebuilt on every call,
' and mbNoUpdate stays raised for the whole run.
Namespace WelroDex
    Partial Public Class uctSales
        Inherits UserControl

        ''' <summary>
        ''' DayTotal is indexed by (day, department column) and DeptTotal by department column; when
        ''' DeptIndex equals the department count, column 0 of both is used. IsFirstDept only
        ''' affects the lotto row, and IsGrandTotal picks the colours of most sales rows.
        ''' </summary>
        Private Sub _AddToGrid(payUse As clGroups.clPayGroup, DayTotal(,) As Single, DeptTotal() As Single, DeptIndex As Integer, Optional IsGrandTotal As Boolean = False, Optional IsFirstDept As Boolean = True)
            Dim Dept As String
            Dim dForegroundColor As Color, dBackgroundColor As Color
            Dim rolesCountedInWorkedHours As List(Of String)
            Dim dTotal As Single

            'Init
            mbNoUpdate = True
            ' When the user may see sales percentages but not financials, hideDollars is set and
            ' InfoLoaded is raised on this call. hideDollars is only ever set to True here and is
            ' never cleared in this method.
            If _comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) And Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                hideDollars = True
                RaiseEvent InfoLoaded(StringTable.StringTable.GetMessageText(245772), StringTable.StringTable.GetMessageText(245772))
            End If

            'Report Dept Name
            Dept = ""
            dForegroundColor = Me.ForeColor
            dBackgroundColor = Me.BackColor
            ' The same role list feeds both the rostered-hours and the actual-hours rows, so the
            ' two cover the same roles and their variance compares like with like.
            rolesCountedInWorkedHours = _comodMain.GetRolesCountedInWorkedHours(payUse, False, True)
            ' Cost centres are used only when both cost-centre settings are on; otherwise all
            ' department names are used. The count of this list also marks the grand-total index
            ' below.
            If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
                sDepts = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.CostCentres)
            Else
                sDepts = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.GetAllDepartmentNames())
            End If
            If mbSplitSales Then
                ' DeptIndex equal to sDepts.Count is the index one past the last department, the
                ' grand-total block; it gets a string-table label and keeps the control's own
                ' colours. Without split sales Dept stays the empty string, and that key is used
                ' for every department lookup below.
                If DeptIndex = sDepts.Count Then
                    Dept = StringTable.StringTable.GetMessageText(248014)
                Else
                    Dept = sDepts(DeptIndex)
                    Call _comodFiles.Colours.GetDeptColours(Dept, dForegroundColor, dBackgroundColor)
                End If
            End If

            'Projected Sales
            Dim dprojSalesDaily As New List(Of Single)
            Dim dProjectedSalesTotal As Single = 0
            ' Days run from 0 to 6, or 0 to 13 on a fortnightly roster, offset from RosterDate;
            ' each value is read from that day's DepartmentInfo for Dept.
            For iDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                dprojSalesDaily.Add(mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(iDay)).DepartmentInfo(Dept).ProjectedSales)
                dProjectedSalesTotal += dprojSalesDaily(iDay)
            Next
            ' Appending the total makes the list 8 or 15 entries long, and the per-hour loops
            ' below read that last entry as the period total.
            dprojSalesDaily.Add(dProjectedSalesTotal)
            If mbSplitSales Then
                ' Sales rows are drawn black on white unless this is the grand-total block, which
                ' takes the department colours instead.
                _AddRow(IsGrandTotal, DeptIndex * LINES_PER_DEPARTMENT, Dept & StringTable.StringTable.GetMessageText(12150) & SPACER & StringTable.StringTable.GetMessageText(522492) & SALES_TXT, Dept, dForegroundColor, dBackgroundColor, dprojSalesDaily, CType(IIf(IsGrandTotal, dForegroundColor, Color.Black), Color), CType(IIf(IsGrandTotal, dBackgroundColor, Color.White), Color), False, False)
            Else
                _AddRow(IsGrandTotal, DeptIndex * LINES_PER_DEPARTMENT, StringTable.StringTable.GetMessageText(522492) & SALES_TXT, "", dForegroundColor, dBackgroundColor, dprojSalesDaily, CType(IIf(IsGrandTotal, dForegroundColor, Color.Black), Color), CType(IIf(IsGrandTotal, dBackgroundColor, Color.White), Color), False, False)
            End If

            'Lotto Sales
            If _comodFiles.GarviDex.ShowXLottoFigures Then
                Dim dSubTotalsDaily As New List(Of Single)
                Dim dlottoSalesDaily As New List(Of Single)
                Dim dSubTotalsTotal As Single = 0
                Dim dLottoTotal As Single = 0
                ' Lotto figures are read from the department keyed by string-table entry 189624,
                ' not from Dept. Each day's subtotal comes from GetSubTotal on that day's
                ' projected and lotto sales.
                For iDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                    dlottoSalesDaily.Add(mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(iDay)).DepartmentInfo(StringTable.StringTable.GetMessageText(189624)).ProjectedSales)
                    dLottoTotal += dlottoSalesDaily(iDay)
                    Dim dSubTotal As Single = GetSubTotal(dprojSalesDaily(iDay), dlottoSalesDaily(iDay))
                    dSubTotalsDaily.Add(dSubTotal)
                    dSubTotalsTotal += dSubTotal
                Next
                dlottoSalesDaily.Add(dLottoTotal)
                dSubTotalsDaily.Add(dSubTotalsTotal)
                ' In split mode only the first department block carries lotto values; later blocks
                ' get the lotto label with an empty value list. Unsplit, the row always carries
                ' the values.
                If IsFirstDept Then
                    If mbSplitSales Then
                        _AddRow(IsGrandTotal, DeptIndex * LINES_PER_DEPARTMENT + 1, Dept & StringTable.StringTable.GetMessageText(522558), StringTable.StringTable.GetMessageText(189624), dForegroundColor, dBackgroundColor, dlottoSalesDaily, CType(IIf(IsGrandTotal, dForegroundColor, Color.Black), Color), CType(IIf(IsGrandTotal, dBackgroundColor, Color.White), Color), False, False)
                    Else
                        _AddRow(IsGrandTotal, DeptIndex * LINES_PER_DEPARTMENT + 1, StringTable.StringTable.GetMessageText(522578), "", dForegroundColor, dBackgroundColor, dlottoSalesDaily, CType(IIf(IsGrandTotal, dForegroundColor, Color.Black), Color), CType(IIf(IsGrandTotal, dBackgroundColor, Color.White), Color), False, False)
                    End If
                Else
                    If mbSplitSales Then
                        _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + 1, Dept & StringTable.StringTable.GetMessageText(522558), StringTable.StringTable.GetMessageText(189624), dForegroundColor, dBackgroundColor, New List(Of Single), CType(IIf(IsGrandTotal, dForegroundColor, Color.Black), Color), CType(IIf(IsGrandTotal, dBackgroundColor, Color.White), Color), False, False)
                    Else
                        _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + 1, StringTable.StringTable.GetMessageText(522578), "", dForegroundColor, dBackgroundColor, dlottoSalesDaily, CType(IIf(IsGrandTotal, dForegroundColor, Color.Black), Color), CType(IIf(IsGrandTotal, dBackgroundColor, Color.White), Color), False, False)
                    End If
                End If
                ' When lotto figures are shown, the subtotal row is always added at offset 2,
                ' whichever department this is.
                _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + 2, StringTable.StringTable.GetMessageText(522608), "", dForegroundColor, dBackgroundColor, dSubTotalsDaily, dForegroundColor, dBackgroundColor, True, False)
            End If

            'Actual Sales
            Dim dactualSalesDaily As New List(Of Single)
            dTotal = 0
            For iDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                Dim dActualSales As Single = 0
                ' A non-zero override on the roster day replaces the submitted actual sales
                ' outright, and no lotto amount is added in that case. An override of zero counts
                ' as no override.
                If mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(iDay)).DepartmentInfo(Dept).OverrideActualSales <> 0 Then
                    dActualSales = mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(iDay)).DepartmentInfo(Dept).OverrideActualSales
                Else
                    dActualSales = mSubmittedInfo.ActualSales(iDay, Dept)
                    If _comodFiles.GarviDex.ShowXLottoFigures Then
                        If mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(iDay)).DepartmentInfo(StringTable.StringTable.GetMessageText(189624)).OverrideActualSales <> 0 Then
                            ' Lotto actual sales are divided by 0.3 before being added; for
                            ' example, 30 of lotto adds 100 to the day.
                            dActualSales = CSng(dActualSales + mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(iDay)).DepartmentInfo(StringTable.StringTable.GetMessageText(189624)).OverrideActualSales / 0.3)
                        Else
                            dActualSales = CSng(dActualSales + mSubmittedInfo.ActualSales(iDay, StringTable.StringTable.GetMessageText(189624)) / 0.3)
                        End If
                    End If
                End If
                dTotal += dActualSales
                dactualSalesDaily.Add(dActualSales)
            Next
            ' CInt rounds to the nearest whole number, so 1234.567 becomes 123456.7, then 123457,
            ' then 1234.57. Only the total is rounded; the daily entries stay as they are.
            dTotal = CSng(CInt(dTotal * 100) / 100)
            ' The total is formatted with a string-table format and converted back to Single, so
            ' the last entry may differ slightly from the sum of the daily entries.
            dactualSalesDaily.Add(CSng(Format(dTotal, StringTable.StringTable.GetMessageText(17134))))
            _AddRow(IsGrandTotal, DeptIndex * LINES_PER_DEPARTMENT + ACT_SALES_LINE_OFFSET, StringTable.StringTable.GetMessageText(522642) & SALES_TXT, "", dForegroundColor, dBackgroundColor, dactualSalesDaily, CType(IIf(IsGrandTotal, dForegroundColor, Color.Black), Color), CType(IIf(IsGrandTotal, dBackgroundColor, Color.White), Color), False, False)
            _AddRow(IsGrandTotal, DeptIndex * LINES_PER_DEPARTMENT + SALES_VARIANCE_LINE_OFFSET, SALES_TXT & StringTable.StringTable.GetMessageText(1009788), "", dForegroundColor, dBackgroundColor, New List(Of Single), CType(IIf(IsGrandTotal, dForegroundColor, Color.Black), Color), CType(IIf(IsGrandTotal, dBackgroundColor, Color.White), Color), False, False)

            'Projected Wages
            Dim dprojWagesDaily As New List(Of Single)
            ' The spread amount is split evenly over the 7 or 14 days, and the last day takes what
            ' is left, so the days add back to the full amount despite Single rounding. For
            ' example, 100 over 7 days gives 14.285714 per day and 100 - 6 × 14.285714 on day 6.
            ' When the amount is zero, every share is zero.
            Dim dSpreadPerDay As Single = 0
            Dim dSpreadLastDay As Single
            Dim dSpreadTotal As Single = CSng(_comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets)
            If _comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0 Then
                dSpreadPerDay = CSng(_comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets / IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
            End If
            dSpreadLastDay = CSng(_comodFiles.GlobalSettings.Roster.SpreadAmountAcrossBudgets - dSpreadPerDay * IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            ' The per-day share, the last-day value and the week total added below are all
            ' divided between departments.
            If mbSplitSales AndAlso sDepts.Count > 0 Then
                dSpreadPerDay /= sDepts.Count
                dSpreadLastDay /= sDepts.Count
                dSpreadTotal /= sDepts.Count
            End If
            For iDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                Dim dSpread As Single = dSpreadPerDay
                If iDay = IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                    dSpread = dSpreadLastDay
                End If
                ' The grand-total block reads column 0 of DayTotal, while each department block
                ' reads its own column.
                If DeptIndex = sDepts.Count Then
                    dprojWagesDaily.Add(DayTotal(iDay, 0) + dSpread)
                Else
                    dprojWagesDaily.Add(DayTotal(iDay, DeptIndex) + dSpread)
                End If
            Next
            If DeptIndex = sDepts.Count Then
                ' The projected wage total is DeptTotal plus the whole spread share, not a sum of
                ' the daily entries above.
                dprojWagesDaily.Add(DeptTotal(0) + dSpreadTotal)
            Else
                dprojWagesDaily.Add(DeptTotal(DeptIndex) + dSpreadTotal)
            End If
            ' Both wage rows pass hideDollars as their last argument; every other row passes
            ' False.
            _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + PROJ_WAGES_LINE_OFFSET, StringTable.StringTable.GetMessageText(522660), "", dForegroundColor, dBackgroundColor, dprojWagesDaily, dForegroundColor, dBackgroundColor, False, hideDollars)

            'Actual Wages
            Dim dactualWagesDaily As New List(Of Single)
            dTotal = 0
            For iDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                Dim dSpread As Single = dSpreadPerDay
                If iDay = IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                    dSpread = dSpreadLastDay
                End If
                Dim dWages As Single = 0
                For iRow As Integer = 0 To mSubmittedInfo.Rows.Count - 1
                    ' A roster row whose staff code is not found is never left out: bHide is set,
                    ' but the test further down lets iStaff = -1 through.
                    Dim iStaff As Integer = mSubmittedInfo.Staff.IndexOf(mSubmittedInfo.Rows(iRow).StaffCode, True)
                    Dim bHide As Boolean = False
                    If iStaff = -1 Then
                        bHide = True
                    Else
                        Dim Staff As clStaff.Entry = mSubmittedInfo.Staff(iStaff)
                        ' Every StaffAPI item is scanned, not just the first match, and once bHide
                        ' is True no later item clears it. Hiding applies only to users without
                        ' the admin financials permission.
                        For iApi As Integer = 0 To _comodFiles.StaffAPI.Items.Count - 1
                            'Find Staff API Item
                            Dim staffApi As ObsaTo.Core.StaffListItem = _comodFiles.StaffAPI.Items(iApi)
                            If staffApi.Code = Staff.Code AndAlso Not _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                                'Hide
                                If Staff.CentralOverrideHideFromNonAdminUsersSet Then
                                    If Staff.CentralOverrideHideFromNonAdminUsersValue Then
                                        bHide = True
                                    End If
                                ElseIf staffApi.HideFromNonAdminUsers Then
                                    bHide = True
                                End If
                            End If
                            staffApi = Nothing
                        Next
                    End If
                    If iStaff = -1 OrElse Not bHide Then
                        ' Each remaining row adds its wage for Dept on this day, using the
                        ' submitted column layout.
                        dWages += mSubmittedInfo.Rows(iRow).Days(iDay).GetDepartmentWage(Dept, False, mSubmittedInfo.Columns)
                    End If
                Next
                ' Budget loading is a percentage of the day's wages, and the spread share is added
                ' after loading. So 1000 with 10% loading and a spread share of 50 gives 1150.
                dWages += dWages * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100) + dSpread
                dTotal += dWages
                dactualWagesDaily.Add(dWages)
            Next
            ' Unlike projected wages, the actual wage total is the sum of the loaded daily
            ' figures, spread shares included.
            dactualWagesDaily.Add(dTotal)
            _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + ACT_WAGES_LINE_OFFSET, StringTable.StringTable.GetMessageText(522694), "", dForegroundColor, dBackgroundColor, dactualWagesDaily, dForegroundColor, dBackgroundColor, False, hideDollars)
            ' The variance and percentage rows are added with empty value lists; no figures for
            ' them are computed in this method.
            _AddRow(IsGrandTotal, DeptIndex * LINES_PER_DEPARTMENT + WAGES_VARIANCE_LINE_OFFSET, StringTable.StringTable.GetMessageText(1009812), "", dForegroundColor, dBackgroundColor, New List(Of Single), CType(IIf(IsGrandTotal, dForegroundColor, Color.Black), Color), CType(IIf(IsGrandTotal, dBackgroundColor, Color.White), Color), False, False)
            _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + PROJ_WAGE_PCNT_LINE_OFFSET, StringTable.StringTable.GetMessageText(522722), "", dForegroundColor, dBackgroundColor, New List(Of Single), dForegroundColor, dBackgroundColor, True, False)
            _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + ACT_WAGE_PCNT_LINE_OFFSET, StringTable.StringTable.GetMessageText(522750), "", dForegroundColor, dBackgroundColor, New List(Of Single), dForegroundColor, dBackgroundColor, True, False)
            _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + WAGE_PCNT_VARIANCE_LINE_OFFSET, StringTable.StringTable.GetMessageText(1009846), "", dForegroundColor, dBackgroundColor, New List(Of Single), dForegroundColor, dBackgroundColor, True, False)

            'Rostered Hours
            Dim drosterHoursDaily As New List(Of Single)
            dTotal = 0
            For iDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                ' Rostered minutes per day come from the roster calculation using the site's break
                ' settings, then are divided by 60 to give hours.
                drosterHoursDaily.Add(CSng(Rostering.Calculations.RosterCalculations2.TotalMinutesForRoleAndDepartment(mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(iDay)), Dept, rolesCountedInWorkedHours, _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes) / 60))
                dTotal += drosterHoursDaily(iDay)
            Next
            drosterHoursDaily.Add(dTotal)
            _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + ROSTER_HRS_LINE_OFFSET, StringTable.StringTable.GetMessageText(522780), "", dForegroundColor, dBackgroundColor, drosterHoursDaily, dForegroundColor, dBackgroundColor, False, False)

            'Actual Hours
            Dim dactualHoursDaily As New List(Of Single)
            dTotal = 0
            For iDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                ' ActualHours is called twice per day, once for the running total and once for the
                ' daily entry.
                dTotal += mSubmittedInfo.ActualHours(iDay, Dept, rolesCountedInWorkedHours)
                dactualHoursDaily.Add(mSubmittedInfo.ActualHours(iDay, Dept, rolesCountedInWorkedHours))
            Next
            dactualHoursDaily.Add(dTotal)
            _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + ACT_HRS_LINE_OFFSET, StringTable.StringTable.GetMessageText(522812), "", dForegroundColor, dBackgroundColor, dactualHoursDaily, dForegroundColor, dBackgroundColor, False, False)

            'Hours Variance
            Dim dHoursVariance As New List(Of Single)
            dTotal = 0
            For iDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                Dim dVariance As Single = 0
                ' Division binds before subtraction, so this is actual hours minus rostered hours;
                ' a positive value means more hours were worked than rostered.
                dVariance = CSng(mSubmittedInfo.ActualHours(iDay, Dept, rolesCountedInWorkedHours) - Rostering.Calculations.RosterCalculations2.TotalMinutesForRoleAndDepartment(mRosterAPIv2_0.Days(App.RosterHelpers.RosterDate.AddDays(iDay)), Dept, rolesCountedInWorkedHours, _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes) / 60)
                dTotal += dVariance
                dHoursVariance.Add(dVariance)
            Next
            dHoursVariance.Add(dTotal)
            _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + HOURS_VARIANCE_LINE_OFFSET, StringTable.StringTable.GetMessageText(522840), "", dForegroundColor, dBackgroundColor, dHoursVariance, dForegroundColor, dBackgroundColor, False, False)

            'Projected Sales Per Labour Hour
            Dim dprojSalesPerHour As New List(Of Single)
            ' The last pass, at index 7 (14 for a fortnight), gives the total: week sales divided by
            ' week hours, not a sum of the daily rates.
            For iDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
                ' Single division by zero gives infinity or NaN rather than an error, and the
                ' check below replaces it with 0. For example, 800 sales over 0 hours shows 0.
                Dim dPerHour As Single = dprojSalesDaily(iDay) / drosterHoursDaily(iDay)
                If drosterHoursDaily(iDay) = 0 Then
                    dPerHour = 0
                End If
                dprojSalesPerHour.Add(dPerHour)
            Next
            _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + PROJ_SALES_PER_LABOUR_HOUR_LINE_OFFSET, StringTable.StringTable.GetMessageText(522492) & SALES_TXT & StringTable.StringTable.GetMessageText(522872), "", dForegroundColor, dBackgroundColor, dprojSalesPerHour, dForegroundColor, dBackgroundColor, False, False)

            'Actual Sales Per Labour Hour
            Dim dactualSalesPerHour As New List(Of Single)
            ' As above, the last pass gives the week total.
            For iDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
                ' The final pass divides the rounded actual sales total by the total actual hours,
                ' with the same zero-hours rule as above.
                Dim dPerHour As Single = dactualSalesDaily(iDay) / dactualHoursDaily(iDay)
                If dactualHoursDaily(iDay) = 0 Then
                    dPerHour = 0
                End If
                dactualSalesPerHour.Add(dPerHour)
            Next
            _AddRow(True, DeptIndex * LINES_PER_DEPARTMENT + ACT_SALES_PER_LABOUR_HOUR_LINE_OFFSET, StringTable.StringTable.GetMessageText(522642) & SALES_TXT & StringTable.StringTable.GetMessageText(522872), "", dForegroundColor, dBackgroundColor, dactualSalesPerHour, dForegroundColor, dBackgroundColor, False, False)

            ' mbNoUpdate stays True while the whole block is built, and is cleared only here, at
            ' the end of a completed run.
            mbNoUpdate = False
        End Sub

    End Class
End Namespace

' Fills computed cells in roster sales grids and loads a list of staff accrual balances for a
' roster period, then supplies thin typed wrappers for late-bound callers. FillSalesGrid writes
' one day's ratio cell, re-totals that row across the day columns, and, when sales are kept by
' department, sums the department rows into a total row. LoadAccrualRoster builds a submitted
' timesheet from the roster, allocates paid shifts, adds accrual balances, and writes one list
' line per staff member and accrual. The remaining functions cast Object arguments to concrete
' types and call straight through.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.CompilerServices
Imports WelroDex
Imports ObsaTo.Core

Namespace RosterPrinting2
Partial Module RosterPrintHelper
    ''' <summary>
    ''' Rows are addressed by absolute index, and col is a day column. The day loops read columns 0
    ''' to 6 for weekly rosters or 0 to 13 for fortnightly ones, and totals go in the grid's last
    ''' column.
    ''' </summary>
    Public Sub FillSalesGrid(col As Integer, valueRow As Integer, resultRow As Integer, divisorRow As Integer, firstDeptRow As Integer, ByRef mygrid As DataGridView)
        Dim rowsPerDept As Integer = 11
        Dim total As Double = 0
        Dim av As Double
        Dim av_2 As Single
        Dim iDay As Integer
        Dim iDept As Integer

        ' A zero or unparsable divisor leaves total at 0, so there is no division by zero. For
        ' example, a value of 1200 over a divisor of 40 writes 30.
        av = ParseSingleText(CStr(mygrid.Rows(divisorRow).Cells(col).Value))
        If av = 0 Then
            total = 0
        Else
            total = ParseFloatOrZero(CStr(mygrid.Rows(valueRow).Cells(col).Value)) / av
        End If
        ' Zero results show as an empty cell rather than a formatted zero, using the format text
        ' held at message-table entry 17134.
        mygrid.Rows(resultRow).Cells(col).Value = IIf(total = 0, "", Format(total, StringTable.StringTable.GetMessageText(17134)))

        av_2 = 0
        ' Re-summing the whole row keeps the last column consistent after any single day changes.
        For iDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            av_2 += ParseSingleText(CStr(mygrid.Rows(resultRow).Cells(iDay).Value))
        Next
        mygrid.Rows(resultRow).Cells(mygrid.ColumnCount - 1).Value = IIf(av_2 = 0, "", Format(av_2, StringTable.StringTable.GetMessageText(17134)))

        If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
            Dim deptTotalRow As Integer = 0
            Dim deptTotal As Single = 0
            Dim deptRow As Integer = 0
            If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                ' Each department occupies a block of 11 rows, and the total row follows the last
                ' block. With 3 departments, the department rows are firstDeptRow+0, +11 and +22,
                ' and the total row is firstDeptRow+33.
                deptTotalRow = rowsPerDept * _comodFiles.GarviDex.Departments.Count
                For iDept = 0 To _comodFiles.GarviDex.Departments.Count - 1
                    deptRow = iDept * rowsPerDept
                    deptTotal += ParseFloatOrZero(CStr(mygrid.Rows(deptRow + firstDeptRow).Cells(col).Value))
                Next
            Else
                deptTotal = ParseFloatOrZero(CStr(mygrid.Rows(deptRow + firstDeptRow).Cells(col).Value))
            End If
            mygrid.Rows(deptTotalRow + firstDeptRow).Cells(col).Value = IIf(deptTotal = 0, "", Format(deptTotal, GetResourceString(17134)))

            Dim weekTotal As Single = 0
            ' The department total row is re-summed across the day columns, the same way as the
            ' result row above.
            For iDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
                weekTotal += ParseSingleText(CStr(mygrid.Rows(deptTotalRow + firstDeptRow).Cells(iDay).Value))
            Next
            mygrid.Rows(deptTotalRow + firstDeptRow).Cells(mygrid.ColumnCount - 1).Value = IIf(weekTotal = 0, "", Format(weekTotal, GetResourceString(17134)))
        End If
    End Sub

    ''' <summary>
    ''' Lines are appended to lstAccrualsPreRoster and are not cleared first. Balances are taken as
    ''' at the last day of the period.
    ''' </summary>
    Public Sub LoadAccrualRoster(s As Form, SalesBatchNode As String, roster As clRoster, ByRef lstAccrualsPreRoster As ListView, ByVal PeriodStartDate As Date, Staff As clStaff, StaffList As StaffList)
        Dim sRoster As clSubmitted
        Dim accruals As clAccruals
        Dim iDay As Integer
        ' The end date is inclusive: start plus 6 days for a weekly roster, or plus 13 days for a
        ' fortnightly one.
        Dim EndDate As Date = PeriodStartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
        Dim customAward As CustomisedAward = Nothing

        Dim PayGroup As New clGroups.clPayGroup
        PayGroup = _comodFiles.Groups.GetPayGroupAt(GetCurrentTime())
        sRoster = New clSubmitted
        ' Columns are set up from the pay group before any day is filled. Each day is then marked
        ' confirmed, given its public-holiday parts, and loaded from the roster.
        sRoster.InitialiseColumns(PayGroup)
        For iDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            sRoster.DayIsConfirmed(iDay) = True
            sRoster.DayPHParts(iDay) = _comodMain.GetDaysParts(PeriodStartDate.AddDays(iDay), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
            sRoster.UpdateDay(Staff, New List(Of String), PeriodStartDate, iDay, roster, Nothing, Nothing, True, _comodFiles.LocOpts.ShowSurnameLast, True, Nothing)
        Next
        customAward = CType(UseCustomAwardForTimesheet(sRoster, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), CustomisedAward)
        ' Paid shifts are allocated to pay minutes before accruals are added, because
        ' AddAccrualsToTimesheet works on this same sRoster.
        sRoster.AllocateAllPaidShiftsToPayMinutes(s, SalesBatchNode, Staff, PeriodStartDate, True, CType(ShowDateDialog(s, EndDate, True), clSubmitted), roster, _comodMain.GetEightWeekOrFourWeekOr2WeekBaseTS(s, False, "", Not _comodFiles.GarviDex.FortnightlyTimesheet, PeriodStartDate, PayGroup, False, True), True, Not _comodFiles.GarviDex.FortnightlyTimesheet, customAward, False)
        accruals = modAccruals.GetAccrualBalancesAtStartDateOfRoster(s, SalesBatchNode, PeriodStartDate, Staff, StaffList, True)
        modAccruals.AddAccrualsToTimesheet(PayGroup, Staff, PeriodStartDate, EndDate, sRoster, accruals)

        For bydept As Integer = 0 To Staff.Count - 1
            ' Non-payroll entries, staff terminated before the period start, and staff whose pay
            ' group is not found (-1) get no list lines.
            If Not Staff(bydept).IsNonPayrollEntry Then
                If Staff(bydept).WasTerminatedBefore(PeriodStartDate) = False Then
                    Dim findGroup As Integer = FindGroupIndex(PayGroup, Staff(bydept).PayGroup)
                    If findGroup <> -1 Then
                        PayGroup.AccrualsForGroup(Staff(bydept).PayGroup)
                        For findStaff As Integer = 0 To accruals.Entries.Count - 1
                            If accruals.Entries(findStaff).StaffCode = Staff(bydept).Code Then
                                ' Accruals are sorted by name, so each person's lines appear in
                                ' alphabetical order.
                                accruals.Entries(findStaff).Accruals.Sort(Function(first As clAccruals.clAccrual, second As clAccruals.clAccrual) String.Compare(first.Name, second.Name))
                                For accrualsbydept As Integer = 0 To accruals.Entries(findStaff).Accruals.Count - 1
                                    Dim NewItem As ListViewItem = lstAccrualsPreRoster.Items.Add(Staff(bydept).FullName(False, False, False, False))
                                    NewItem.SubItems.Add(accruals.Entries(findStaff).Accruals(accrualsbydept).Name)
                                    NewItem.SubItems.Add("")
                                    ' A result of -1 means the pay group has no accrual definition
                                    ' with this name. In that case the balance column shows the
                                    ' text from entry 310190 instead of hours.
                                    Dim findAccrualGroup As Integer = FindAccrualIndex(PayGroup.Groups(findGroup), accruals.Entries(findStaff).Accruals(accrualsbydept).Name)
                                    If findAccrualGroup <> -1 Then
                                        ' The format is entry 5330 followed by one zero per
                                        ' decimal place. For example, RoundAccrualsToDP = 2
                                        ' appends "00".
                                        NewItem.SubItems(2).Text = Format(WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.GetHoursAtEndOfDay(Staff(bydept).StartDateSet, Staff(bydept).StartDate, PayGroup.Groups(findGroup).Accruals(findAccrualGroup), PayGroup, EndDate, accruals.Entries(findStaff).Accruals(accrualsbydept).Adjustments), GetResourceString(5330) & New String("0"c, PayGroup.RoundAccrualsToDP))
                                    Else
                                        NewItem.SubItems(2).Text = CStr(GetResourceString(310190))
                                    End If
                                    ' The name is kept in Tag as well as Text. The duplicate check
                                    ' below compares Tags because it blanks the Text of earlier
                                    ' items.
                                    NewItem.Tag = Staff(bydept).FullName(False, False, False, False)
                                Next
                            End If
                        Next
                    End If
                End If
            End If
        Next
        lstAccrualsPreRoster.Sort()
        If lstAccrualsPreRoster.Items.Count > 1 Then
            For iItem As Integer = 1 To lstAccrualsPreRoster.Items.Count - 1
                ' Consecutive lines for the same person keep the name only on the first line. With
                ' three lines A, A, A, items 1 and 2 are blanked. Item 2 still matches item 1
                ' because Tag, not Text, is compared.
                If lstAccrualsPreRoster.Items(iItem).Tag = lstAccrualsPreRoster.Items(iItem - 1).Tag Then
                    lstAccrualsPreRoster.Items(iItem).Text = ""
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns Object so that late-bound callers can use the message text directly.
    ''' </summary>
    Friend Function GetResourceString(id As Integer) As Object
        Return StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Each argument must be a String or Nothing, or DirectCast throws InvalidCastException.
    ''' Nothing parts add no characters to the result.
    ''' </summary>
    Friend Function ConcatFour(first As Object, second As Object, third As Object, fourth As Object) As Object
        Return String.Concat(DirectCast(first, String), DirectCast(second, String), DirectCast(third, String), DirectCast(fourth, String))
    End Function

    ''' <summary>
    ''' Returns whatever index clStaff.IndexOf gives for the code, with IncludeTerminated passed
    ''' through.
    ''' </summary>
    Friend Function FindStaffIndex(staffEntries As Object, code As Object, IncludeTerminated As Boolean) As Integer
        Return DirectCast(staffEntries, clStaff).IndexOf(DirectCast(code, String), IncludeTerminated)
    End Function

    Friend Function IsEntryTerminated(entry As Object) As Boolean
        Return DirectCast(entry, clStaff.Entry).IsTerminated
    End Function

    Friend Function GetListCount(list As Object) As Integer
        Return DirectCast(list, List(Of String)).Count
    End Function

    Friend Function GetGroupAt(groups As Object, PeriodStartDate As Date) As Object
        Return DirectCast(groups, clGroups).GetPayGroupAt(PeriodStartDate)
    End Function

    Friend Sub InitialiseSubmittedColumns(submitted As Object, group As Object)
        DirectCast(submitted, clSubmitted).InitialiseColumns(DirectCast(group, clGroups.clPayGroup))
    End Sub

    ''' <summary>
    ''' Both parts are evaluated by the caller before the choice is made, so neither may rely on
    ''' condition to be valid.
    ''' </summary>
    Friend Function ChooseValue(condition As Boolean, truePart As Object, falsePart As Object) As Object
        Return IIf(condition, truePart, falsePart)
    End Function

    ''' <summary>
    ''' CInt rounds halves to the nearest even number, so 2.5 gives 2 and 3.5 gives 4. A non-numeric
    ''' value throws.
    ''' </summary>
    Friend Function ToInt(value As Object) As Integer
        Return CInt(value)
    End Function

    ''' <summary>
    ''' Casts each argument and forwards it unchanged to the base timesheet lookup, in the same
    ''' order as the direct call in LoadAccrualRoster.
    ''' </summary>
    Friend Function GetBaseTimesheet(form As Object, UseRosterIfTimesheetDoesntExist As Boolean, node As Object, IsWeekly As Boolean, WeekStartDate As Date, group As Object, ReEnableControlsOnSuccess As Boolean, SwitchBack As Boolean) As Object
        Return _comodMain.GetEightWeekOrFourWeekOr2WeekBaseTS(DirectCast(form, Form), UseRosterIfTimesheetDoesntExist, DirectCast(node, String), IsWeekly, WeekStartDate, DirectCast(group, clGroups.clPayGroup), ReEnableControlsOnSuccess, SwitchBack)
    End Function

    Friend Function CountSites(sites As Object) As Integer
        Return DirectCast(sites, List(Of clGarviDexSettings.clSite)).Count
    End Function

    ''' <summary>
    ''' Returns a negative number, zero or a positive number. When textCompare is True, the
    ''' comparison ignores case under the current culture; otherwise it is binary.
    ''' </summary>
    Friend Function CompareStrings(first As Object, second As Object, textCompare As Boolean) As Integer
        Return Operators.CompareString(DirectCast(first, String), DirectCast(second, String), textCompare)
    End Function

    Friend Function ToDouble(value As Object) As Double
        Return CDbl(value)
    End Function

    ''' <summary>
    ''' The style must be a String holding a format pattern, which Format applies to value.
    ''' </summary>
    Friend Function FormatValue(value As Object, style As Object) As Object
        Return Format(value, DirectCast(style, String))
    End Function

    Friend Function ConcatArray(parts As Object) As Object
        Return String.Concat(DirectCast(parts, String()))
    End Function

    Friend Function GetListViewItems(list As Object) As Object
        Return DirectCast(list, ListView).Items
    End Function

    Friend Function GetItemCount(items As Object) As Integer
        Return DirectCast(items, ListView.ListViewItemCollection).Count
    End Function

    ''' <summary>
    ''' Throws if index is outside 0 to Count-1.
    ''' </summary>
    Friend Function GetItemAt(items As Object, index As Integer) As Object
        Return DirectCast(items, ListView.ListViewItemCollection)(index)
    End Function

    Friend Function GetTextInfoText(info As Object) As Object
        Return DirectCast(info, clPrintData.clTextInfo).Text
    End Function

    Friend Function ConcatPair(first As Object, second As Object) As Object
        Return String.Concat(DirectCast(first, String), DirectCast(second, String))
    End Function

    ''' <summary>
    ''' Returns the item's first-column text, which LoadAccrualRoster may have blanked for repeated
    ''' names.
    ''' </summary>
    Friend Function GetItemText(item As Object) As Object
        Return DirectCast(item, ListViewItem).Text
    End Function
End Module
End Namespace

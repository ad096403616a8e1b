' Builds printable data for timesheets and budgets, working on the print row and section types of
' clPrintData. FormatTimesheetPrintSection produces one staff row: two name cells, an hours cell
' for each non-leave column, then three empty cells. FormatSubmittedTimesheetPrintSection only
' styles a section that already holds its rows, so it must run after the rows are added, because
' it styles the last row as the totals line. ConvertBudgetData resolves the pay group for the
' start date and hands the shared result object to BuildFortnightlyRosterSection, either once per
' department or once overall.
Namespace WelroDex
Partial Public Module modConvertToPrintableData

    ''' <summary>
    ''' Builds a timesheet row with the staff member's name and the hours for each column
    ''' </summary>
    ''' 
    Private Function FormatTimesheetPrintSection(ByVal payGroup As WelroDex.clGroups.clPayGroup, _
                                                 ByVal staff As WelroDex.clStaff, _
                                                 ByVal rateDate As Date, _
                                                 ByVal submitted As WelroDex.clSubmitted, _
                                                 ByVal rowIndex As Integer, _
                                                 ByRef totalHours As Single, _
                                                 ByVal isNormalRoster As Boolean, _
                                                 ByVal staffGroup As WelroDex.clGroups.clGroup, _
                                                 ByVal includeFinancials As Boolean, _
                                                 ByVal surnameFirst As Boolean, _
                                                 ByVal allowedToViewFinancials As Boolean, _
                                                 ByVal showPayrollCode As Boolean, _
                                                 ByVal forcePayGroup As Boolean) As WelroDex.clPrintData.RowDetail

        Dim GivenName As String
        Dim Surname As String
        Dim StaffIndex As Integer
        Dim ColCount As Integer
        Dim ColIndex As Integer
        Dim CellText As String
        Dim HoursAsMinutes As Single
        Dim Prefix As String
        Dim ReturnRow As clPrintData.RowDetail

        ReturnRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        Surname = ""
        GivenName = ""

        ' A result of -1 means the staff code was not found. In that case both names stay empty,
        ' and the row still gets two blank name cells, so the column positions do not shift.
        StaffIndex = FindStaffIndex(staff, submitted.Rows(rowIndex).StaffCode, False)
        If StaffIndex <> -1 Then
            With staff(StaffIndex)
                GivenName = .FirstName
                Surname = .Surname
                ' UPDATED 12/11/09 to use the base hourly rate
                Prefix = ""
                .GetBaseHourlyRate(rateDate, False, "", Prefix)
            End With
        End If

        ReturnRow.Cells.AddText(GivenName)
        ReturnRow.Cells.AddText(Surname)

        ' ColumnCount less one is the last column index. With no columns the loop does not run,
        ' and the row holds only the name cells and the trailing blanks.
        ColCount = ColumnCount(submitted.Columns) - 1

        For ColIndex = 0 To ColCount
            ' Leave columns get no cell, so this row can have fewer hour cells than the submission
            ' has columns.
            If submitted.Columns(ColIndex).isLeave = False Then
                payGroup.IndexOfColumn(submitted.Columns(ColIndex).Name)

                ' This text is the default for a column, and it is kept whenever the computed
                ' hours come to zero.
                CellText = CStr(LookupString(25248))

                HoursAsMinutes = 0
                ' The column's minutes are turned into hours rounded to two places, and the
                ' adjustments are added to that. For example, 450 minutes gives 7.5, and an
                ' adjustment of 0.25 makes 7.75.
                HoursAsMinutes = CSng(AddValues(RoundTo(SplitColumnMinutesByIndex(submitted.Rows(rowIndex), ColIndex, "") / 60, 2), IIf(True, GetAdjustments(submitted.Rows(rowIndex), ColIndex), 0)))

                If HoursAsMinutes <> 0 Then
                    CellText = Format(HoursAsMinutes, CStr(LookupString(134282)))
                End If

                ReturnRow.Cells.AddText(CellText)
            End If
        Next 'Which column

        ' Three empty cells always close the row, whatever the financial and payroll flags are.
        ReturnRow.Cells.AddText("")
        ReturnRow.Cells.AddText("")
        ReturnRow.Cells.AddText("")

        Return ReturnRow

    End Function



    Public Sub FormatSubmittedTimesheetPrintSection(ByVal useSubmit As WelroDex.clSubmitted, _
                            ByRef outSection As WelroDex.clPrintData.SectionDetail, _
                            ByVal FormatForPayroll As Boolean, _
                            ByVal IncludeFinancials As Boolean, _
                            ByVal AllowedToViewFinancials As Boolean, _
                            ByVal ShowPayrollCode As Boolean, _
                            ByVal ForcePayGroup As Boolean)

        Dim ColIndex As Integer 'iterates through the columns
        Dim ColTarg As Integer 'where to place the current column
        Dim ColCount As Integer 'the last column

        'Apply some formatting to the header columns
        outSection.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 10, FontStyle.Bold)

        outSection.ApplyColumnStyle(1, enumTextAlignment.MiddleLeft, 10, FontStyle.Bold)

        ' ColTarg tracks the next column to style. It starts after the two name columns and moves
        ' past each optional header column that is switched on, so the later styles land on the
        ' right positions.
        ColTarg = 2

        If _comodFiles.GarviDex.PayrollCodeOnTSCSV = True OrElse ShowPayrollCode = True Then
            outSection.ApplyColumnStyle(2, enumTextAlignment.MiddleLeft, 10, FontStyle.Bold)
            ColTarg += 1
        End If

        If ForcePayGroup = True Then
            outSection.ApplyColumnStyle(ColTarg, enumTextAlignment.MiddleLeft, 10, FontStyle.Bold)
            ColTarg += 1
        End If

        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary = True Then
            outSection.ApplyColumnStyle(ColTarg, enumTextAlignment.MiddleRight, 10, FontStyle.Bold)
            ColTarg += 1
        End If

        'Apply some formatting to the cells in the columns
        ColCount = ColumnCount(useSubmit.Columns) - 1

        ' Only columns shown on the timesheet take a position. For example, with the payroll code
        ' and pay group shown but minimum hours off, ColTarg reaches 4. Three shown columns then
        ' sit at 4, 5 and 6, and ColTarg ends at 7.
        For ColIndex = 0 To ColCount
            If useSubmit.Columns(ColIndex).ShowOnTimesheet = True Then
                outSection.ApplyColumnStyle(ColTarg, enumTextAlignment.MiddleCentre, 10, FontStyle.Regular, clPrintData.enumBorders.LEFT)
                ColTarg += 1
            End If
        Next

        If IncludeFinancials = True Then
            If AllowedToViewFinancials = True Then
                ' The financial column is styled two positions past the last hour column, at 9 in
                ' the example above. It is styled only when financials are both included and
                ' allowed.
                outSection.ApplyColumnStyle(ColTarg + 2, enumTextAlignment.MiddleCentre, 10, FontStyle.Bold, clPrintData.enumBorders.LEFT)
            End If
        End If

        'This is the totals line
        outSection.ApplyRowStyle(outSection.Rows.Count - 1, enumTextAlignment.MiddleCentre, 10, FontStyle.Bold, clPrintData.enumBorders.LEFT)

    End Sub



    Public Function ConvertBudgetData(ByVal Form As Form, _
                                      ByVal SiteCode As String, _
                                      ByVal IsNormalRoster As Boolean, _
                                      ByVal stfUse As WelroDex.clStaff, _
                                      ByVal ShowSurnameLast As Boolean, _
                                      ByVal PercentageBudgetLoading As Single, _
                                      ByVal StartDate As Date, _
                                      ByVal useRoster As WelroDex.clRoster, _
                                      ByVal Department As String, _
                                      ByVal SendByDepartment As Boolean, _
                                      ByVal FourWeekBaseTS As WelroDex.clSubmitted) As WelroDex.clPrintData

        Dim PayGroup As clGroups.clPayGroup
        Dim DeptIndex As Integer
        Dim DeptCount As Integer
        Dim ReturnData As clPrintData

        ReturnData = New clPrintData
        ' The pay group is chosen once by StartDate and shared by every department section built
        ' below.
        PayGroup = CType(GetPayGroupAt(_comodFiles.Groups, StartDate), clGroups.clPayGroup)

        If SendByDepartment = True Then
            ' When sending by department, the Department argument is not used. One section is
            ' built for each configured department, in list order, and all of them go into the
            ' same ReturnData.
            DeptCount = DepartmentCount(_comodFiles.GarviDex.Departments) - 1

            For DeptIndex = 0 To DeptCount
                BuildFortnightlyRosterSection(Form, SiteCode, PayGroup, IsNormalRoster, stfUse, ShowSurnameLast, PercentageBudgetLoading, StartDate, FourWeekBaseTS, useRoster, ReturnData, _comodFiles.GarviDex.Departments(DeptIndex).Name)
            Next
        Else
            ' A blank Department is passed on as an empty string. Any other value is passed
            ' through as given.
            If Department = "" Then
                BuildFortnightlyRosterSection(Form, SiteCode, PayGroup, IsNormalRoster, stfUse, ShowSurnameLast, PercentageBudgetLoading, StartDate, FourWeekBaseTS, useRoster, ReturnData, "")
            Else
                BuildFortnightlyRosterSection(Form, SiteCode, PayGroup, IsNormalRoster, stfUse, ShowSurnameLast, PercentageBudgetLoading, StartDate, FourWeekBaseTS, useRoster, ReturnData, Department)
            End If
        End If

        Return ReturnData

    End Function
End Module
End Namespace

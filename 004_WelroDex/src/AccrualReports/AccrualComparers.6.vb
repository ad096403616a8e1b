' Builds printable accrual reports from pay-group and staff data. BuildAccrualReport loops over
' the employee codes and, for each one, reads staff and accrual balances. It copies the previous
' day's timesheet adjustments into a scratch grid and turns that grid into a print section. All
' sections collect in one clPrintData that is handed back through PrintObj. BuildEmployeeSection2
' builds one sorted section of an employee's accrual exceptions with their end-of-day hours. Both
' look up the pay group in force at the report date and format hours to its RoundAccrualsToDP
' places.
Imports WelroDex

Namespace AccrualReports
Partial Module AccrualComparers
#Region "Variables"
#End Region

#Region "Functions"
  ''' <summary>
  ''' Returns False as soon as any employee's staff read fails, and PrintObj is then left unchanged.
  ''' Otherwise it returns True, even when no employee produced a section.
  ''' </summary>
  Public Function BuildAccrualReport(ByVal Print As Form, ByRef PrintObj As clPrintData, ByVal dtForDate As Date, ByRef sReportFile As String, ByVal sEmployees As List(Of String)) As Boolean
'------------------------------------------------------------------------------------
' Create the report, ready to print.
'------------------------------------------------------------------------------------

    Dim lRow As Integer

    ' Sections from every employee collect here, and PrintObj is only replaced after the whole
    ' loop has finished.
    Dim PrintObjTemp As New clPrintData

    'Read each employee in turn
    For lRow = 0 To sEmployees.Count - 1

      Dim PayGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(dtForDate)

      Dim tmpStaff As ObsaTo.Core.StaffList = Nothing

      ' A failed read ends the whole report, so no further employees are processed.
      If _comodSerialise.ReadStaff(Print, _comodMain.gbUsingSiteLevelDepartments, False, sEmployees.Item(lRow), StaffList, tmpStaff, _staffList, False, False, False, True, True, False, True, Nothing, False) = False Then
        Return False
      End If

      ' The staff read above is converted into the printable StaffList that the inner loop walks.
      StaffList = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(_staffList)

      Dim GridAccruals As New C1.Win.C1FlexGrid.C1FlexGrid

      ' The grid is only a scratch table. Row 0 holds the captions, which later become the
      ' section's heading cells, so data rows start at index 1.
      With GridAccruals
        .Cols.Count = 5
        .Cols.Fixed = 1
        .Cols(0).Caption = "Employee"
        .Cols(1).Caption = "Account"
        .Cols(2).Caption = "Date"
        .Cols(3).Caption = "Adjustment"
        .Cols(4).Caption = "Total"
        .Rows.Count = 1
      End With

      Dim SiteAccruals As New ObsaTo.Core.SiteAccrualBalances

      AccrualUtilsv2_0.modAPIAccrualv2_0.GetAccrualBalances(Print, sEmployees.Item(lRow), dtForDate, SiteAccruals, False, False)

      ' Balances are converted as at the day before dtForDate, which matches the timesheet filter
      ' below.
      Dim Accruals As clAccruals = AccrualUtilsv2_0.modAPIAccrualv2_0.ConvertToclAccrualsForPrinting(SiteAccruals, PayGroup, _staffList, dtForDate.AddDays(-1))

      For lEmplID As Integer = 0 To StaffList.Count - 1

        Dim lAccrualHist As New List(Of clAccruals.clAccrual)

        Dim stStartDate As Date = DateAndTime.Now.AddDays(-14)

        If StaffList.Item(lEmplID).StartDateSet = True Then
          stStartDate = StaffList.Item(lEmplID).StartDate
        End If

        Dim iGroup As Integer = PayGroup.IndexOfGroup(StaffList.Item(lEmplID).PayGroup)

        ' A staff member with no accrual entry keeps an empty history, so they add no rows.
        Dim lAcc As Integer = Accruals.IndexOfEntry(StaffList.Item(lEmplID).Code)
        If lAcc <> -1 Then
          lAccrualHist = Accruals.Entries(lAcc).Accruals
        End If

        GridAccruals.Cols.Fixed = 0

        GridAccruals.Sort(C1.Win.C1FlexGrid.SortFlags.UseColSort, 0)
        GridAccruals.Sort(C1.Win.C1FlexGrid.SortFlags.UseColSort, 1)
        GridAccruals.Sort(C1.Win.C1FlexGrid.SortFlags.UseColSort, 2)

        For iHist As Integer = 0 To lAccrualHist.Count - 1

          For i As Integer = 0 To lAccrualHist(iHist).Adjustments.Count - 1
            Select Case lAccrualHist(iHist).Adjustments(i).Type
              Case modEnums.enmAdjustType.TOTAL_VALUE_IN_MIN_EDITED
                ' "hh" is a 12-hour format, so both midnight and noon give "12:00:00" and keep
                ' their time. Any other edited total is moved to 23:59:59 of its day, so after the
                ' sort it comes after that day's other adjustments.
                If CStr(lAccrualHist(iHist).Adjustments(i).Effective.ToString("hh:mm:ss")) <> "12:00:00" Then
                  lAccrualHist(iHist).Adjustments(i).Effective = New Date(lAccrualHist(iHist).Adjustments(i).Effective.Year, lAccrualHist(iHist).Adjustments(i).Effective.Month, lAccrualHist(iHist).Adjustments(i).Effective.Day, 23, 59, 59)
                End If
            End Select
          Next

          lAccrualHist(iHist).Adjustments.Sort(Function(Adj1, Adj2) Adj1.Effective.CompareTo(Adj2.Effective))

          ' The running total restarts at zero for each accrual. It only counts the adjustments
          ' that pass the timesheet filter, so it is not the account balance.
          Dim sngTotal As Single = 0

          For i As Integer = 0 To lAccrualHist(iHist).Adjustments.Count - 1

            With lAccrualHist(iHist).Adjustments(i)

              If .FromTimesheet = True Then

                ' Only timesheet adjustments for the day before dtForDate are listed.
                ' TimesheetEndDate is compared with its time included, while Effective is compared
                ' by date alone.
                If .TimesheetEndDate = dtForDate.AddDays(-1) OrElse .Effective.Date = dtForDate.AddDays(-1).Date Then

                  Dim sName As String

                  ' With ShowSurnameLast set the name reads "First, Surname"; otherwise it reads
                  ' "Surname, First".
                  sName = If(_comodFiles.LocOpts.ShowSurnameLast = True, StaffList.Item(lEmplID).FirstName, StaffList.Item(lEmplID).Surname) & ", " & If(_comodFiles.LocOpts.ShowSurnameLast = True, StaffList.Item(lEmplID).Surname, StaffList.Item(lEmplID).FirstName)

                  Dim lRow2 As Integer = GridAccruals.AddItem("").Index()

                  GridAccruals(lRow2, 0) = sName
                  GridAccruals(lRow2, 1) = lAccrualHist(iHist).Name
                  GridAccruals(lRow2, 2) = .Effective

                  ' For example, with 90 minutes and RoundAccrualsToDP = 2, the format is
                  ' "#,##0.00" and the cell shows "1.50". An add raises the total by 1.50, a
                  ' subtract lowers it by 1.50 and shows "-1.50", and a set replaces the total and
                  ' shows "=1.50".
                  Select Case .Type
                    Case modEnums.enmAdjustType.ADD_VALUE
                      sngTotal = sngTotal + _comodMain.RoundAccrual(PayGroup.RoundAccrualsToDP, Math.Abs(.Minutes) / 60)
                      GridAccruals(lRow2, 3) = Format(.Minutes / 60, "#,##0." & New String("0"c, PayGroup.RoundAccrualsToDP))
                    Case modEnums.enmAdjustType.SET_TO_VALUE
                      sngTotal = _comodMain.RoundAccrual(PayGroup.RoundAccrualsToDP, (.Minutes / 60))
                      GridAccruals(lRow2, 3) = "=" & Format(.Minutes / 60, "#,##0." & New String("0"c, PayGroup.RoundAccrualsToDP))
                    Case modEnums.enmAdjustType.SUBTRACT_VALUE
                      sngTotal = sngTotal - _comodMain.RoundAccrual(PayGroup.RoundAccrualsToDP, Math.Abs(.Minutes) / 60)
                      GridAccruals(lRow2, 3) = "-" & Format(.Minutes / 60, "#,##0." & New String("0"c, PayGroup.RoundAccrualsToDP))
                  End Select

                  Dim iAccrual As Integer = If(iGroup <> -1, PayGroup.Groups(iGroup).IndexOfAccrual(lAccrualHist(iHist).Name), -1)

                  ' The total column shows the running total after this row, so reading down a
                  ' block follows the balance change adjustment by adjustment.
                  GridAccruals(lRow2, 4) = Format(sngTotal, "#,##0." & New String("0"c, PayGroup.RoundAccrualsToDP))

                End If
              End If
            End With
          Next
        Next
      Next

      GridAccruals.AutoSizeCols()

      Dim sName2 As String = ""
      Dim sAccrual2 As String = ""
      ' Repeated names and accounts are blanked so each group prints once. For rows (A, Vac), (A,
      ' Vac), (A, Sick): row 2 loses both cells, and row 3 keeps "Sick" but loses "A". The account
      ' test runs before the name is blanked, so it still sees the real name.
      For i As Integer = 1 To GridAccruals.Rows.Count - 1
        If GridAccruals(i, 1) = sAccrual2 AndAlso GridAccruals(i, 0) = sName2 Then
          GridAccruals(i, 1) = ""
        Else
          sAccrual2 = GridAccruals(i, 1)
        End If
        If GridAccruals(i, 0) = sName2 Then
          GridAccruals(i, 0) = ""
        Else
          sName2 = GridAccruals(i, 0)
        End If
      Next

      ' The heading is built from grid row 0, and every later grid row becomes one print row with
      ' the same cell order.
      Dim SectionDetl As New clPrintData.SectionDetail("Accruals for " & sEmployees.Item(lRow) & ", " & Format(dtForDate, "MMM, dd yyyy"), 20, 28, 100, False)
      Dim HeadingRowDetl As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, System.Drawing.FontStyle.Bold, False)

      For cols As Integer = 0 To GridAccruals.Cols.Count - 1
        HeadingRowDetl.Cells.AddText(GridAccruals(0, cols), -1, -1, -1, False, Nothing)
      Next

      SectionDetl.HeadingRows.Add(HeadingRowDetl)

      For i As Integer = 1 To GridAccruals.Rows.Count - 1

        Dim RowDetl As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)

        For iCol As Integer = 0 To GridAccruals.Cols.Count - 1
          RowDetl.Cells.AddText(GridAccruals(i, iCol), -1, -1, -1, False, Nothing)
        Next

        SectionDetl.Rows.Add(RowDetl)

      Next

      ' An employee with no matching adjustments gets no section in the report.
      If SectionDetl.Rows.Count > 0 Then
        PrintObjTemp.Sections.Add(SectionDetl)
      End If

    Next

    PrintObj = PrintObjTemp

    Return True

  End Function

'------------------------------------------------------------------------------------
  Public Function BuildEmployeeSection2(ByVal Print As Form, ByVal Staff As clStaff, ByVal dtFrom As Date, ByVal dtTo As Date, ByRef sReportFile As String, ByVal sStaffLastName As String, ByVal sStaffPayGroup As String, ByVal sEmployeeName As String, ByVal sEmployeeFirstName As String, ByVal sTitle As String) As clPrintData.SectionDetail
'------------------------------------------------------------------------------------
' Create the accrual section for the employee, sorted.
'------------------------------------------------------------------------------------

    Dim lEmplID As Integer
    Dim i As Integer
    Dim iAccrual As Integer
    Dim Exceptions As List(Of clAccruals.clAccrual)
    Dim iGroup As Integer
    Dim GroupForStaff As clGroups.clPayGroup

    ' The pay group in force at the end date decides which accrual accounts are valid and how many
    ' decimal places are shown.
    GroupForStaff = _comodFiles.Groups.GetPayGroupAt(dtTo)

    Exceptions = New List(Of clAccruals.clAccrual)()

    iGroup = GroupForStaff.IndexOfGroup(sStaffPayGroup)

    ' When the staff pay group is not found, Exceptions stays empty, so the loop below never
    ' indexes Groups(-1) and only the placeholder row is printed.
    If iGroup <> -1 Then
      ' An empty sStaffLastName makes the read use the first site's name instead.
      If sStaffLastName = "" Then
        _comodSerialise.ReadAccrualsForEmployee(Print, False, sEmployeeName, _comodFiles.GarviDex.Sites(0).SiteName, True, Staff, GroupForStaff, Exceptions, True, False)
      Else
        _comodSerialise.ReadAccrualsForEmployee(Print, False, sEmployeeName, sStaffLastName, True, Staff, GroupForStaff, Exceptions, True, False)
      End If
    End If

    Dim SectionDetl As New clPrintData.SectionDetail("Accrual Exceptions for " & sEmployeeFirstName & " - " & Format(dtTo, "MMM, dd yyyy"), 50, 28, 100, False)
    Dim HeadingRowDetl As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, System.Drawing.FontStyle.Bold, False)
    HeadingRowDetl.Cells.AddText("Account", -1, -1, -1, False, Nothing)
    HeadingRowDetl.Cells.AddText("Employee", -1, -1, -1, False, Nothing)
    SectionDetl.HeadingRows.Add(HeadingRowDetl)

    ' Every exception yields exactly one two-cell row, with "n/a" where the account is not in the
    ' group or the employee is not in Staff.
    For i = 0 To Exceptions.Count - 1

      Dim RowDetl As New clPrintData.RowDetail(20, enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)

      iAccrual = GroupForStaff.Groups(iGroup).IndexOfAccrual(Exceptions(i).Name)

      If iAccrual <> -1 Then

        RowDetl.Cells.AddText(Exceptions(i).Name, -1, -1, -1, False, Nothing)

        lEmplID = Staff.IndexOf(sEmployeeName, True)

        If lEmplID <> -1 Then
          ' Hours are computed at the end of dtTo from the employee's start date, the group's
          ' accrual settings and the exception's adjustments.
          RowDetl.Cells.AddText(Format(AccrualUtilsv2_0.modAPIAccrualv2_0.GetHoursAtEndOfDay(Staff.Item(lEmplID).StartDateSet, Staff.Item(lEmplID).StartDate, _
                                                                                          GroupForStaff.Groups(iGroup).Accruals(iAccrual), _
                                                                                          GroupForStaff, _
                                                                                          dtTo, Exceptions(i).Adjustments), "#,##0." & New String("0"c, GroupForStaff.RoundAccrualsToDP)), -1, -1, -1, False, Nothing)
        Else
          RowDetl.Cells.AddText("n/a", -1, -1, -1, False, Nothing)
        End If

      Else

        RowDetl.Cells.AddText(Exceptions(i).Name, -1, -1, -1, False, Nothing)
        RowDetl.Cells.AddText("n/a", -1, -1, -1, False, Nothing)

      End If

      SectionDetl.Rows.Add(RowDetl)

    Next

    ' The placeholder row has an empty second cell so it fills both heading columns. Sorting and
    ' column styles only apply when real rows exist.
    If SectionDetl.Rows.Count <= 0 Then
      Dim EmptyRowDetl As New clPrintData.RowDetail(20, enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular)
      EmptyRowDetl.Cells.AddText("No details of accrual exceptions exist for the period", -1, -1, -1, False, Nothing)
      EmptyRowDetl.Cells.AddText("", -1, -1, -1, False, Nothing)
      SectionDetl.Rows.Add(EmptyRowDetl)
    Else
      SectionDetl.Rows.Sort(New RowDetailComparer())
      SectionDetl.ApplyColumnStyle(0, enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular, -1)
      SectionDetl.ApplyColumnStyle(1, enumTextAlignment.MiddleCentre, 12, System.Drawing.FontStyle.Regular, -1)
    End If

    Return SectionDetl

  End Function
#End Region

End Module
End Namespace

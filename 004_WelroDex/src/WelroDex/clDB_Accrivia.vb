' Exports submitted roster timesheets for one store as an Accrivia spreadsheet, implementing the
' payroll exporter interface with most members returning fixed answers or doing nothing.
' Initialise keeps the owner form and output folder, Start_Next_Store records whether the period
' is weekly, and Finish_Current_Store does the real work. It walks each staff row's paid splits,
' builds a tab- and carriage-return-delimited text block, loads that into a grid with typed cells
' and saves it as an .xlsx plus a tab-delimited copy. Write_Timesheet stores nothing, so the
' output depends only on the submitted data handed to Finish_Current_Store.
Namespace WelroDex
Public Class clDB_Accrivia
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Owner window for the overwrite prompt and the error message shown by Finish_Current_Store.
    ''' </summary>
    Private Main As Form

    ''' <summary>
    ''' Set by Start_Next_Store and read by Finish_Current_Store to place the period end 6 days
    ''' (weekly) or 13 days after the period start, both in the header and in the file name; until
    ''' it is set it stays False, which gives the 13-day end.
    ''' </summary>
    Private IsWeekly As Boolean
    ''' <summary>
    ''' Output folder for the spreadsheet, captured in Initialise; Finish_Current_Store adds a
    ''' trailing backslash when needed.
    ''' </summary>
    Private InOut_PreviousPath As String

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Accrivia"
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        ' No live connection is made; each store's result is written to a file instead.
        DirectConnect = False
    End Function

    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        ' Only the form and folder are kept; the mappings and period end date passed here are not
        ' used, and the call always reports success.
        Main = Form
        InOut_PreviousPath = inoutPreviousPath
        Return True
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        ' Individual timesheet lines are accepted without being recorded, because
        ' Finish_Current_Store rebuilds every row from the submitted data itself.
        Return True
    End Function

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return True
    End Function

    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Dim PeriodStart As Date

        PeriodStart = useSubmit.TimeSheetStartDate

        ' The pay group in force at the period start supplies the role list and mappings used for
        ' every row below.
        Dim CurrentPayGroup As clGroups.clPayGroup = Groups.GetPayGroupAt(PeriodStart)
        Dim Directory As String = InOut_PreviousPath
        Dim DBSpecificBatchNumber As String = vbNullString

        Dim SiteIndex As Integer = GarviDex.Sites.IndexOf(SiteName)

        ' A site name that is not found falls back to the first site's settings, so its
        ' separate-payroll code and batch are used.
        If SiteIndex = -1 Then SiteIndex = 0

        Dim UseMainSiteCode As String = GarviDex.Sites(SiteIndex).SeparatePayrollForMainSite

        ' A batch number is passed to the mapping lookup only when pay-group batches and batching
        ' by MYOB are both turned on; otherwise it stays empty.
        If GarviDex.UsePayGroupBatches Then
            If GarviDex.MYOBByBatch Then
                DBSpecificBatchNumber = GarviDex.Sites(SiteIndex).PayGroupBatch
            End If
        End If

        ' This runs after the site lookup, so an empty name still matches against the original
        ' value but the header and file name get the roster header title.
        If (SiteName = "") Then SiteName = App.RosterHelpers.HeaderTitle

        Dim fileTXT As String = "Company Name" & vbTab & SiteName & vbCr & vbCr & "Period End Date" & vbTab & PeriodStart.AddDays(If(IsWeekly, 6, 13)).ToString("dd/MM/yyyy") & vbTab & vbCr
        fileTXT &= "Staff No." & vbTab & "Employee Name" & vbTab & "Date" & vbTab & "Day" & vbTab & "Start" & vbTab & "Finish" & vbTab & "Hours Worked" & vbTab & "Department" & vbTab & "Sick Leave" & vbTab & "Allowance" & vbTab & "Overtime" & vbTab & vbCr
        Dim rows As String = ""
        For s As Integer = 0 To useSubmit.Rows.Count - 1
            Dim EmpIndex As Integer = useSubmit.Staff.IndexOf(useSubmit.Rows(s).StaffCode, True)

            ' Rows whose staff code is not in the staff list, or whose staff member is hidden from
            ' timesheets, are left out of the export.
            If EmpIndex = -1 OrElse useSubmit.Staff(EmpIndex).DoNotShowOnTimesheet Then Continue For

            Dim useGroup As clGroups.clGroup = GetPayGroup(useSubmit.Staff, useSubmit.Rows(s).StaffCode, CurrentPayGroup)

            ' Staff with no resolvable group, or whose group is excluded from payroll, are also
            ' skipped.
            If useGroup Is Nothing OrElse useGroup.NotToPayroll Then Continue For

            Dim DailyShifts As New clSubmitted.clDay

            Dim DS As New modSubmitted.DailyShiftList(useSubmit, s, CurrentPayGroup, DailyShifts, Not Depts.Use, Not GarviDex.FortnightlyTimesheet, GetRolesToExcludeFromExceptions(useGroup, CurrentPayGroup))

            'A row for every day
            For j As Integer = 0 To If(GarviDex.FortnightlyTimesheet, 13, 6)
                ' The day loop runs over 7 or 14 days depending on the fortnightly setting, which
                ' is separate from IsWeekly.
                Dim ThisDay As Date = PeriodStart.AddDays(j)

                With useSubmit.Rows(s).Days(j)
                    For Each sp In .PaidSplits
                        ' Zero-length splits produce no row.
                        If sp.Span.StartTime = sp.Span.EndTime Then Continue For

                        Dim thisDate As Date = PeriodStart.AddDays(j)

                        Dim iDepartment As Integer = -1

                        ' Without department use, the index stays -1 and the Department column is
                        ' left blank.
                        If Depts.Use Then
                            iDepartment = Departments.IndexOf(sp.Department)
                        End If

                        Dim spanTime As TimeSpan = sp.Span.EndTime.ToDate(Now, False) - sp.Span.StartTime.ToDate(Now, False)
                        ' A negative difference means the split crosses midnight; for example
                        ' 22:00 to 06:00 gives -16 hours, plus one day makes 8 hours, written
                        ' later as 8.00.
                        If spanTime.Ticks < 0 Then spanTime = spanTime.Add(TimeSpan.FromDays(1))

                        ' Rows are joined by a carriage return placed before every row except the
                        ' first, so the text never ends with a separator once rows exist.
                        If rows <> "" Then rows &= vbCr

                        Dim r As Integer = CurrentPayGroup.IndexOfRole(sp.RoleType, useSubmit.Staff(EmpIndex).PayGroup)

                        Dim IsLunchBreak As Boolean = False
                        Dim DBMapping As String = ""

                        ' If the split's role is not in the pay group, the mapping stays empty and
                        ' none of the three marker columns is set.
                        If r <> -1 Then
                            DBMapping = GetDBMapping(CurrentPayGroup, RunningParallel, DBSpecificBatchNumber, SiteName, UseMainSiteCode, useSubmit.Staff(EmpIndex), Mappings, useGroup.Name, CurrentPayGroup.Roles(r).Name, IsLunchBreak).Trim
                        End If

                        Dim Overtime As Boolean = False
                        Dim Allowance As Boolean = False
                        Dim SickLeave As Boolean = False

                        ' The trimmed mapping result marks at most one of the Allowance, Overtime
                        ' and Sick Leave columns; any other value leaves all three blank.
                        If DBMapping = PayrollExporter.ToCustom Then
                            Allowance = True
                        ElseIf DBMapping = PayrollExporter.ToSick Then
                            Overtime = True
                        ElseIf DBMapping = PayrollExporter.ToAnnual Then
                            SickLeave = True
                        End If

                        ' The start and end are rebuilt as full timestamps on the current day by
                        ' joining the date text with the clock time and parsing it back under the
                        ' invariant culture.
                        Dim dtStart As Date = Date.ParseExact(ThisDay.Date.ToString("dd/MM/yyyy") & " " & Convert.ToDateTime(sp.Span.StartTime.ToString(False, False)).ToString("HH:mm:ss"), "dd/MM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
                        Dim dtEnd As Date = Date.ParseExact(ThisDay.Date.ToString("dd/MM/yyyy") & " " & Convert.ToDateTime(sp.Span.EndTime.ToString(False, False)).ToString("HH:mm:ss"), "dd/MM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
                        ' An end at or before the start is moved to the next day, matching the
                        ' midnight handling in the hours figure above.
                        If dtEnd <= dtStart Then dtEnd = dtEnd.AddDays(1)

                        ' Each paid split becomes one row of 12 fields, so a day with two splits
                        ' gives two rows; hours are minutes divided by 60, for example 450 minutes
                        ' gives 7.50, and the last field is today's date under the unnamed twelfth
                        ' header column.
                        rows &= useSubmit.Staff(EmpIndex).ExternalPayrollCode & vbTab & useSubmit.Staff(EmpIndex).FullName(False, False, False, False) & vbTab & PeriodStart.AddDays(j).Date.ToString("dd/MM/yyyy") & vbTab & PeriodStart.AddDays(j).ToString("ddd") & vbTab & dtStart.ToString("d/M/yyyy h:mm:ss tt") & vbTab & dtEnd.ToString("d/M/yyyy h:mm:ss tt") & vbTab & Format(spanTime.TotalMinutes / 60, "0.00") & vbTab & If(iDepartment = -1, "", If(Not RunningParallel, Departments.Items(iDepartment).MYOBJob, Departments.Items(iDepartment).ParallelMYOBJob)) & vbTab & If(SickLeave, "Sick Leave", "") & vbTab & If(Allowance, "Allowance", "") & vbTab & If(Overtime, "Overtime", "") & vbTab & Now.Date.ToString("dd/MM/yyyy")
                    Next
                End With
            Next
        Next

        fileTXT &= rows

        If Directory.Substring(Directory.Length - 1) <> "\" Then Directory &= "\"

        ' The file is named after the site and the period end in yyyy-MM-dd form, so re-running
        ' the same store and period targets the same file.
        Dim ExcelFilePath As String = Directory & SiteName & " " & Format(PeriodStart.AddDays(IIf(IsWeekly, 6, 13)), "yyyy-MM-dd") & ".xlsx"

        ' Cancel is the default button; choosing it returns False and leaves the existing file as
        ' it is.
        If My.Computer.FileSystem.FileExists(ExcelFilePath) AndAlso MessageDialogs.MessageBoxCompat.ShowMessage(Main, "Accrivia file named " & vbCrLf & ExcelFilePath & vbCrLf & " already exists. Click OK to replace it with the new data, or CANCEL to take no further action for this store.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
            Return False
        End If

        Try
            Dim fg As New C1.Win.C1FlexGrid.C1FlexGrid
            fg.Rows.Fixed = 0
            fg.Cols.Fixed = 0

            ' Removing CR-LF pairs leaves lone carriage returns as the only line separators for
            ' the split below.
            fileTXT = fileTXT.Replace(vbCrLf, "")

            Dim lines As String() = fileTXT.Split(vbCr)
            ' Index 3 is the column header line traced above; the data rows start at index 4.
            Dim header As Integer = 3

            fg.Rows.Count = lines.Length
            ' The column count comes from the header, so every later line is expected to split
            ' into no more than that many fields.
            fg.Cols.Count = lines(header).Split(vbTab).Length

            Dim cols As String() = lines(header).Split(vbTab)

            For i As Integer = 0 To cols.Length - 1
                fg.Cols(i).Name = cols(i)
            Next

            fg.Cols(1).Format = "dd/MM/yyyy"
            fg.Cols("Date").Format = "dd/MM/yyyy"
            fg.Cols("Start").Format = "dd/MM/yyyy HH:mm:ss"
            fg.Cols("Finish").Format = "dd/MM/yyyy HH:mm:ss"
            fg.Cols("Hours Worked").Format = "0.00"

            ' Lines after the header get typed cells for Date, Start, Finish and Hours Worked;
            ' lines up to the header stay text except the period end date.
            For s As Integer = 0 To lines.Length - 1
                Dim lineData As String() = lines(s).Split(vbTab)
                For i As Integer = 0 To lineData.Length - 1
                    Dim cellData
                    'Date cast
                    If s > 3 Then
                        Select Case i
                            Case fg.Cols("Date").Index
                                cellData = CDate(lineData(i))
                                fg(s, i) = cellData
                            ' Start and Finish already hold the full date and time, so they are
                            ' read back with the same pattern and culture they were written with.
                            Case fg.Cols("Start").Index, fg.Cols("Finish").Index
                                cellData = Date.ParseExact(lineData(i), "d/M/yyyy h:mm:ss tt", System.Globalization.CultureInfo.CurrentCulture)
                                fg(s, i) = cellData
                            Case fg.Cols("Hours Worked").Index
                                cellData = CSng(lineData(i))
                                fg(s, i) = cellData
                            Case Else
                                cellData = lineData(i)
                        End Select
                    Else
                        Select Case True
                            ' This casts the value after "Period End Date" on that line to a date,
                            ' matching the date format on column 1.
                            Case s = 2 And i = 1
                                cellData = CDate(lineData(i))
                            Case Else
                                cellData = lineData(i)
                        End Select
                    End If

                    ' This final assignment writes every cell, including the text-only ones that
                    ' the Case Else branches do not set directly.
                    fg(s, i) = cellData
                Next
            Next

            ' Column widths and row heights are sized to the content before saving, so the saved
            ' sheet carries those sizes.
            fg.AutoSizeCols()
            fg.AutoSizeRows()
            fg.SaveExcel(ExcelFilePath)

            Dim pdf As String = ExcelFilePath.Replace(".xlsx", ".pdf")

            ' A second file is written beside the spreadsheet as tab-delimited text of the
            ' displayed values, with the extension changed to .pdf.
            fg.SaveGrid(pdf, C1.Win.C1FlexGrid.FileFormatEnum.TextTab, C1.Win.C1FlexGrid.FileFlags.AsDisplayed)

        Catch ex As Exception
            ' Any failure while building or saving is reported to the user and returns False for
            ' this store.
            MessageDialogs.MessageBoxCompat.ShowMessage(Main, "There was an error exporting to Accrivia, please ensure no destination files are already open." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

        Return True
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' This must run before Finish_Current_Store for the period end date and file name to
        ' reflect the weekly flag.
        Me.IsWeekly = IsWeekly
        Return True
    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As System.Collections.Generic.List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Nothing is held open between calls, so there is nothing to undo.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    End Sub

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub

    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        ' Departments are shown as Job and may be mapped to codes, which matches the Department
        ' column being filled from the department's MYOB job fields.
        outAllowMappingDepartmentsToCodes = True
        Return "Job"
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        ' The column code list cannot be refreshed from outside, so RefreshTimesheetColumnCodeList
        ' below always returns False.
        Return False
    End Function

    Public Function RefreshTimesheetColumnCodeList(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Not part of the exporter interface, and it reports no company file.
    ''' </summary>
    Public Function GetCompanyFileForMapping(Form As System.Windows.Forms.Form, SiteName As String, ByRef outCoFile As String) As Boolean
        Return False
    End Function

    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        ' Timesheet columns are free-text headers that can be mapped per staff member.
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "Columns"
        Return "Column Header"
    End Function

    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        ' The part-period text differs from the full-period text; only ForPartPeriod chooses
        ' between them.
        Return If(ForPartPeriod, "Save Centralised Timesheets for Deputy", "Save Submitted Timesheets")
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Accrivia"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return False
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        ' An empty title is returned and FreeText is left untouched, and accrual lists are not
        ' supported by the members below.
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Public Function RefreshAccrualsList(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

End Class
End Namespace

' Writes one store's submitted roster timesheet to a WageEasy XML file on disk, through a payroll
' exporter interface whose other members mostly do nothing and report success. Initialise records
' the output folder and owner form, and Start_Next_Store records whether the period is weekly.
' Finish_Current_Store then does all the work. For each visible staff row it splits shifts per day
' with DailyShiftList, writes worked splits as Event records, merges leave splits into per-role
' totals with DaySpanList, and appends pay lines from centralised column mappings. The assembled
' text is written as ASCII to a file named from the period end date and the site, after the user
' confirms any overwrite.
Namespace WelroDex
''' <summary>
''' The instance holds state between calls: Form and LocalPath come from Initialise and I_Weekly
''' from Start_Next_Store, so both must run before Finish_Current_Store.
''' </summary>
Public Class clDB_WageEasy
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Owner window for the overwrite prompt, the error box and the success box shown by
    ''' Finish_Current_Store.
    ''' </summary>
    Private Form As Form
    ''' <summary>
    ''' True for a 7-day period (day indexes 0 to 6), False for a 14-day period (0 to 13); set for
    ''' each store by Start_Next_Store.
    ''' </summary>
    Private I_Weekly As Boolean
    ''' <summary>
    ''' Output folder taken from the path passed to Initialise; a trailing backslash is added at
    ''' write time if it is missing.
    ''' </summary>
    Private LocalPath As String

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "WageEasy Payroll"
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        ' False because this exporter produces a file rather than writing to a payroll database.
        Return False
    End Function

    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        ' Only the folder and the form are kept; Mappings and PeriodEndDate are unused here and
        ' the path is not changed.
        Me.LocalPath = inoutPreviousPath
        Me.Form = Form
        Return True
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        ' Per-timesheet writes do nothing; the whole export is built in one pass in
        ' Finish_Current_Store from the submitted timesheet.
        Return True
    End Function


    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return True
    End Function

    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        ' The pay group and the printable timesheet are both looked up by the period start date,
        ' and every day offset below counts from this same date.
        Dim StartDate As Date = useSubmit.TimeSheetStartDate
        Dim PayGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(StartDate)
        ' tempTS may be Nothing; then no staff row gets an extra leave or adjusted shift for the
        ' last day.
        Dim tempTS As clSubmitted = Global.App.RosterHelpers.GetSubmittedForPrinting(Form, StartDate, False)
        Dim Path As String = Me.LocalPath
        Dim Batch As String = Nothing
        Dim iSite As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
        ' An unknown site name falls back to the first site, so site-level settings are still
        ' read.
        If iSite = -1 Then iSite = 0
        Dim LPC As Boolean = _comodFiles.GarviDex.Sites(iSite).SeparatePayrollForMainSite
        ' Batch stays Nothing unless both pay group batches and batch mapping are on;
        ' GetMappingIndex only compares batches under the same two flags.
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then Batch = _comodFiles.GarviDex.Sites(iSite).PayGroupBatch

        ' The header lines come before the XML body; the whole file is built as one string and
        ' written only after every row is processed.
        Dim FileString As String = "-1" & vbCrLf & "*WageEasy*1.0" & vbCrLf & "<TimeSheetData>"
        For iRow As Integer = 0 To useSubmit.Rows.Count - 1
            Dim nthRowString As String = ""
            Dim nthRowMinutes As Integer = 0
            ' Rows whose staff code is not in the staff list, or whose staff member is hidden from
            ' timesheets, produce no output because nthRowString stays empty.
            Dim iStaff As Integer = useSubmit.Staff.IndexOf(useSubmit.Rows(iRow).StaffCode, True)
            If iStaff <> -1 Then
                If useSubmit.Staff(iStaff).DoNotShowOnTimesheet = False Then
                    Dim PayGroupShift As clGroups.clGroup = _comodMain.GetPayGroup(useSubmit.Staff, useSubmit.Rows(iRow).StaffCode, PayGroup)
                    ' Jumping to NextStaffRow at this point writes nothing, since nthRowString is
                    ' still empty for this row.
                    If PayGroupShift Is Nothing Then GoTo NextStaffRow 'If the staff belong to a pay group that shouldn't be paid with this TS then ignore
                    If PayGroupShift.NotToPayroll Then GoTo NextStaffRow
                    Dim StaffShift As clSubmitted.clDay = Nothing
                    Dim iTSShift As Integer = -1
                    If tempTS IsNot Nothing Then iTSShift = tempTS.Rows.IndexOf(useSubmit.Rows(iRow).StaffCode)
                    ' The shift taken from the printable timesheet is the last day of the period
                    ' (index 6 weekly, 13 fortnightly) and is passed into the shift list.
                    If iTSShift <> -1 Then StaffShift = tempTS.Rows(iTSShift).Days(IIf(I_Weekly = True, 6, 13)) 'Add Leave or adjusted shift if applicable
                    ' The two derived boolean arguments are True when departments are not in use
                    ' and True when the period is fortnightly.
                    Dim shiftList As New modSubmitted.DailyShiftList(useSubmit, iRow, PayGroup, StaffShift, _comodFiles.Depts.Use = False, I_Weekly = False, _comodMain.GetRolesToExcludeFromExceptions(PayGroupShift, PayGroup)) 'Split shifts into components - use daily shift list object

                    Dim Days As Integer = If(I_Weekly = True, 6, 13) 'Extract top level object from shift list as count from 0
                    For iDay As Integer = 0 To Days
                        Dim dDate As Date = StartDate.AddDays(iDay) 'Use for calcs relating to day
                        ' With AllocTSToDay, on the last day the final shift is dropped when its
                        ' last split ends no more than SplitBreakDifferential before business
                        ' closing time. The day's remaining splits are then rejoined.
                        If Mappings.AllocTSToDay AndAlso iDay = Days Then
                            If shiftList.Days(Days).Count > 0 Then
                                Dim lastshift As modSubmitted.clShiftStruct = shiftList.Days(Days)(shiftList.Days(Days).Count - 1)
                                If _comodFiles.GarviDex.BusinessHours.Span.EndTime - lastshift.ContainedSplits(lastshift.ContainedSplits.Count - 1).Span.EndTime <= _comodFiles.GarviDex.SplitBreakDifferential Then shiftList.Days(Days).RemoveAt(shiftList.Days(Days).Count - 1)
                                lastshift = Nothing
                                shiftList.Days(Days).JoinContainedSplits(_comodFiles.Depts.Use = False)
                            End If
                        End If
                        ' Collects this day's leave splits merged by role name, so leave is
                        ' reported as one Event per role per day instead of one per split.
                        Dim EventList As New DaySpanList
                        For iShift As Integer = 0 To shiftList.Days(iDay).Count - 1 'For each shift
                            Dim nthShiftString As String = ""
                            For iContained As Integer = 0 To shiftList.Days(iDay)(iShift).ContainedSplits.Count - 1 'Cycle through splits in shift
                                Dim SplitUse As clRoster.clSplit = shiftList.Days(iDay)(iShift).ContainedSplits(iContained) 'Extract split from shift list
                                ' Split times are minutes from this day's midnight and may fall
                                ' outside 0 to 1439. A negative time means the previous date and
                                ' 1440 or more means the next date; for example, a start of 1500
                                ' on day 2 gives StartDate+3. On the last day under AllocTSToDay,
                                ' times of 1440 or more keep that day's date.
                                Dim StartSplitDate As Date = If(SplitUse.Span.StartTime.MinutesSinceMidnight < 0, StartDate.AddDays(iDay - 1), StartDate.AddDays(iDay))
                                If SplitUse.Span.StartTime.MinutesSinceMidnight >= 1440 Then
                                    If (Mappings.AllocTSToDay = False OrElse iDay < Days) Then StartSplitDate = StartSplitDate.AddDays(1)
                                End If
                                Dim EndSplitDate As Date = If(SplitUse.Span.EndTime.MinutesSinceMidnight < 0, StartDate.AddDays(iDay - 1), StartDate.AddDays(iDay))
                                If SplitUse.Span.EndTime.MinutesSinceMidnight >= 1440 Then
                                    If (Mappings.AllocTSToDay = False OrElse iDay < Days) Then EndSplitDate = EndSplitDate.AddDays(1)
                                End If
                                Dim bExcludeFromTimesheets As Boolean = False
                                Dim PayRateCode As String = ""
                                Dim bLeavePayCategory As Boolean = False
                                ' Role settings come from the pay group role matching this split's
                                ' role type and the staff member's pay group name. A split with no
                                ' role type or no matching role keeps the defaults and is written
                                ' as worked time without a RoleDescription.
                                If SplitUse.RoleType <> "" Then
                                    Dim idx As Integer = -1
                                    idx = PayGroup.IndexOfRole(SplitUse.RoleType, PayGroupShift.Name)
                                    If idx <> -1 Then
                                        bExcludeFromTimesheets = PayGroup.Roles(idx).ExcludeFromTimesheets
                                        PayRateCode = PayGroup.Roles(idx).WageEasyPayRateCode
                                        bLeavePayCategory = PayGroup.Roles(idx).IsLeave
                                    End If
                                End If
                                ' Excluded splits add neither output nor minutes, because the jump
                                ' lands past the nthRowMinutes addition.
                                If bExcludeFromTimesheets = True Then GoTo NextSplit
                                ' Leave splits still count toward HoursTotal, because the minutes
                                ' are added after this branch.
                                If bLeavePayCategory Then
                                    EventList.Add(StartSplitDate, EndSplitDate, SplitUse.RoleType, SplitUse.Span.Minutes)
                                Else
                                    nthShiftString &= vbCrLf & vbTab
                                    ' Each timestamp pairs the adjusted calendar date
                                    ' (StartSplitDate or EndSplitDate) with the split's clock time
                                    ' formatted HH:mm:ss.
                                    nthShiftString &= "<Event><StartTime>" & Format(StartSplitDate, "yyyy-MM-dd")
                                    nthShiftString &= " " & Format(SplitUse.Span.StartTime.ToDate(dDate, False), "HH:mm:ss")
                                    nthShiftString &= "</StartTime><EndTime>"
                                    nthShiftString &= Format(EndSplitDate, "yyyy-MM-dd")
                                    nthShiftString &= " " & Format(SplitUse.Span.EndTime.ToDate(dDate, False), "HH:mm:ss")
                                    nthShiftString &= "</EndTime>"

                                    ' Grouping is the department's job code for the current mode,
                                    ' parallel or normal. It is Default when departments are off
                                    ' or the split's department is not found.
                                    If _comodFiles.Depts.Use Then
                                        Dim idx As Integer = _comodFiles.Depts.IndexOf(SplitUse.Department)
                                        If idx = -1 Then
                                            nthShiftString &= "<Grouping>Default</Grouping>"
                                        Else
                                            nthShiftString &= "<Grouping>" & If(RunningParallel = False, _comodFiles.Depts.Items(idx).MYOBJob, _comodFiles.Depts.Items(idx).ParallelMYOBJob) & "</Grouping>"
                                        End If
                                    Else
                                        nthShiftString &= "<Grouping>Default</Grouping>"
                                    End If
                                    If PayRateCode <> "" Then
                                        nthShiftString &= "<RoleDescription>" & PayRateCode & "</RoleDescription>"
                                    End If
                                    nthShiftString &= "</Event>"
                                End If
                                nthRowMinutes += SplitUse.Span.Minutes
NextSplit:
                                SplitUse = Nothing
                            Next
                            ' A shift whose splits were all excluded or all leave produces no
                            ' record element.
                            If nthShiftString = "" Then GoTo NextShift
                            nthRowString &= vbCrLf & "<record>"
                            nthRowString &= nthShiftString
                            nthRowString &= vbCrLf & "</record>"
NextShift:
                        Next
                        Dim strRecord As String = ""
                        ' Leave events carry total hours and a date range, with no clock times.
                        ' Hours are minutes divided by 60 in csDecimalTimeFormat; for example, 450
                        ' minutes gives 7.5 hours.
                        For iItem As Integer = 0 To EventList.Spans.Count - 1
                            strRecord &= vbCrLf & vbTab
                            strRecord &= "<Event>" & EventList.Spans(iItem).Name
                            strRecord &= "<EventHours>" & Format(EventList.Spans(iItem).Minutes / 60, ObsaTo.Core.csDecimalTimeFormat)
                            strRecord &= "</EventHours>"

                            strRecord &= "<StartDate>" & Format(EventList.Spans(iItem).StartDate, "yyyy-MM-dd")
                            strRecord &= "</StartDate>"
                            strRecord &= "<EndDate>" & Format(EventList.Spans(iItem).EndDate, "yyyy-MM-dd")
                            strRecord &= "</EndDate>"
                            strRecord &= "</Event>"
                        Next
                        If strRecord <> "" Then nthRowString &= strRecord
                    Next
                    Dim tempRowString As String = ""
                    ' For each timesheet column, a PayLine is added only when a mapping for this
                    ' batch, pay group and column has a pay category starting with
                    ' sCentralisedPayrollItem.
                    For iColumn As Integer = 0 To useSubmit.Columns.Count - 1
                        Dim tempHours As Single = 0
                        Dim iLoc As Integer = GetMappingIndex(Batch, Mappings.Mappings, PayGroupShift.Name, useSubmit.Columns(iColumn).Name, _comodFiles.GarviDex) 'Find in table
                        If iLoc <> -1 Then 'Only do for found columns
                            Dim Mapping As clGlobalSettings.MyobSettings.clMapping = Mappings.Mappings(iLoc)
                            If Mapping.MYOBPayCategory <> "" AndAlso Mapping.MYOBPayCategory.StartsWith(clGlobalSettings.MyobSettings.sCentralisedPayrollItem) Then
                                ' The category is split on tildes: part 1 is the payroll code and
                                ' part 2 the grouping, so a value of the form P~CODE~GROUP gives
                                ' PayrollCode CODE and Grouping GROUP.
                                Dim Wages() As String = Mapping.MYOBPayCategory.Split("~"c)
                                tempHours = useSubmit.Rows(iRow).TotalColumnMinutes(iColumn, "", -1)
                                ' Comparing a Single with Nothing tests for zero, so a column with
                                ' no minutes adds no PayLine.
                                If tempHours = Nothing Then GoTo NextColumn
                                tempRowString &= vbCrLf & vbTab & "<PayLine><PayrollCode>" & Wages(1)
                                tempRowString &= "</PayrollCode><Grouping>"
                                tempRowString &= Wages(2)
                                tempRowString &= "</Grouping><Units>"
                                ' Units are hours converted with the default Single-to-string
                                ' conversion rather than csDecimalTimeFormat; for example, 90
                                ' minutes gives 1.5.
                                tempRowString &= tempHours / 60
                                tempRowString &= "</Units>"
                                tempRowString &= "</PayLine>"
                            End If
                            Mapping = Nothing
                        End If
NextColumn:
                    Next
                    ' Pay lines come after all of the row's daily records and leave events.
                    If tempRowString <> "" Then nthRowString &= tempRowString
                End If
            End If
NextStaffRow:
            ' Only rows that produced at least one record, leave event or pay line get a
            ' staff_member element. HoursTotal covers worked and leave splits but not the pay line
            ' units.
            If nthRowString <> "" Then
                FileString &= vbCrLf & "<staff_member><DetailId>"
                FileString &= useSubmit.Staff(iStaff).ExternalPayrollCode
                FileString &= "</DetailId><Name>"
                FileString &= useSubmit.Staff(iStaff).FullName(True, False, False, False)
                FileString &= "</Name>"
                FileString &= nthRowString
                FileString &= vbCrLf & "<HoursTotal>" & Format(nthRowMinutes / 60, ObsaTo.Core.csDecimalTimeFormat) & "</HoursTotal>"
                FileString &= vbCrLf & "</staff_member>"
            End If
        Next
        FileString &= vbCrLf & "</TimeSheetData>"

        ' Ensures a folder separator before the file name is appended.
        If Path.Substring(Path.Length - 1) <> "\" Then Path &= "\"
        ' An empty site name is replaced by the roster header title for use in the file name.
        If SiteName = "" Then SiteName = Global.App.RosterHelpers.HeaderTitle

        ' The file name is the period end date (start plus 6 or 13 days) as yyyyMMdd, then " - ",
        ' the site name and ".xml".
        Dim strFileName As String = Path & Format(StartDate.AddDays(IIf(I_Weekly = True, 6, 13)), "yyyyMMdd") & " - " & SiteName & ".xml"
        ' Cancel is the default button; choosing it returns False and leaves the existing file
        ' untouched.
        If My.Computer.FileSystem.FileExists(strFileName) = True Then
            If Global.MessageDialogs.MessageBoxCompat.ShowMessage(Form, "File named:" & vbCrLf & strFileName & vbCrLf & "already exists, do you REALLY want to overwrite it?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Return False
        End If
        Try
            ' ASCII encoding replaces any non-ASCII characters, such as accented letters in staff
            ' names, with question marks.
            My.Computer.FileSystem.WriteAllText(strFileName, FileString, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' Write failures are shown to the user and returned as False; outError is not set.
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Form, "Error writing file, " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

        Global.MessageDialogs.MessageBoxCompat.ShowMessage(Form, "Timesheet file written to folder." & vbCrLf & vbCrLf & "Location:" & vbCrLf & strFileName & ".", MsgBoxStyle.OkOnly, Nothing)
        Return True
    End Function

    ''' <summary>
    ''' Returns the index of the first mapping matching batch, pay group name and column name, or
    ''' -1. With batch mode off, CheckingBatch stays empty, so only mappings with an empty Batch
    ''' match.
    ''' </summary>
    Private Function GetMappingIndex(Batch As String, Mappings As List(Of clGlobalSettings.MyobSettings.clMapping), PayGroupShiftName As String, ColumnName As String, GarviDex As clGarviDexSettings) As Integer
        Dim CheckingBatch As String = ""

        For iCheck As Integer = 0 To Mappings.Count - 1
            ' The same value is assigned on every pass, since the flags and Batch do not change
            ' inside the loop.
            If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then CheckingBatch = Batch
            If Mappings(iCheck).Batch = CheckingBatch AndAlso Mappings(iCheck).PayGroup = PayGroupShiftName AndAlso Mappings(iCheck).ColumnName = ColumnName Then
                Return iCheck
            End If
        Next
        Return -1
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' Only the weekly flag is kept; it sets the day count, the last-day shift index and the
        ' date in the file name used by Finish_Current_Store.
        Me.I_Weekly = IsWeekly
        Return True
    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As System.Collections.Generic.List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As System.Collections.Generic.List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Nothing to undo, because no file is written before the final step of Finish_Current_Store.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    End Sub

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub

    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        ' Lets the user map departments to codes under this label.
        outAllowMappingDepartmentsToCodes = True
        Return "Allocate to pay category type"
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function
    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return False
    End Function

    Public Function GetCompanyFileForMapping(Form As Form, SiteName As String, ByRef outCoFile As String) As Boolean
        Return False
    End Function

    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        ' UI settings for column mapping: mapping per staff member is allowed, codes are free
        ' text, and the plural label is given.
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "time sheet"
        Return "Allocate to roles"
    End Function

    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim CentralisePayrollButtonText As String
        ' Builds the caption from COMMON_NOUN_SINGULAR_SENTENCE_CASE, placed after the verb for a
        ' part period and before the noun "template" otherwise.
        If ForPartPeriod Then
            CentralisePayrollButtonText = "RECONCILE current period to " & COMMON_NOUN_SINGULAR_SENTENCE_CASE
        Else
            CentralisePayrollButtonText = COMMON_NOUN_SINGULAR_SENTENCE_CASE & " template from current period"
        End If
        Return CentralisePayrollButtonText
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        ' Tells the caller that output goes to the file system rather than a database.
        Return PayrollExporter.eOutputType.FileSystem
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return False
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Accumulates leave per role name. Adding a name already present sums the minutes and widens
    ''' the date range to cover both entries; new names are appended in first-seen order. Example:
    ''' Add(d1, d1, Annual, 240) then Add(d2, d2, Annual, 180) leaves one entry of 420 minutes from
    ''' d1 to d2.
    ''' </summary>
    Private Class DaySpanList
        Public Spans As List(Of SpanEntry)

        Public Class SpanEntry
            Public StartDate As Date
            Public EndDate As Date
            Public Name As String
            Public Minutes As Integer
        End Class

        Public Sub New()
            Me.Spans = New List(Of SpanEntry)
        End Sub
        Public Sub Add(StartDate As Date, EndDate As Date, Name As String, Minutes As Integer)
            Dim newItem As SpanEntry
            For iEvent As Integer = 0 To Me.Spans.Count - 1
                ' A match merges into the existing entry and returns, so each name appears at most
                ' once in Spans.
                If Spans(iEvent).Name = Name Then
                    Spans(iEvent).Minutes += Minutes
                    If StartDate < Spans(iEvent).StartDate Then
                        Spans(iEvent).StartDate = StartDate
                    End If
                    If EndDate > Spans(iEvent).EndDate Then
                        Spans(iEvent).EndDate = EndDate
                    End If
                    Exit Sub
                End If
            Next
            newItem = New SpanEntry
            With newItem
                .StartDate = StartDate
                .EndDate = EndDate
                .Name = Name
                .Minutes = Minutes
            End With
            Me.Spans.Add(newItem)
        End Sub
    End Class
    ''' <summary>What this payroll calls a timesheet (see TimesheetColumnTitle), in sentence case.</summary>
    Private Const COMMON_NOUN_SINGULAR_SENTENCE_CASE As String = "Time sheet"

End Class
End Namespace

' Exports timesheets as text files for the payroll package named by App_Title, implementing
' PayrollExporter.IAppInfo. Initialise keeps the owner form and the output folder, and
' Start_Next_Store records whether the period is weekly. Finish_Current_Store then does all of the
' writing: it picks the next pay run number, builds lines through GetParts and GetRoleLines, and
' writes three files through WriteOutputFile. The per-timesheet, staff and transaction members
' only return success, so nothing reaches disk until a store is finished. The remaining members
' return fixed labels and flags that describe this exporter's options to the caller.
Namespace WelroDex
Public Class clDB_Landmark
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Owner for every message box shown here; it is set only by Initialise, so Initialise must run
    ''' before Finish_Current_Store.
    ''' </summary>
    Private mForm As Form
    ''' <summary>
    ''' Set by Start_Next_Store and read by GetParts, where it picks a 6-day or a 13-day span for
    ''' the end date on each summary line.
    ''' </summary>
    Private mWeeklyTimesheet As Boolean

    ''' <summary>
    ''' Output folder taken from Initialise's inoutPreviousPath; Finish_Current_Store appends a
    ''' trailing backslash to its own copy before building file names.
    ''' </summary>
    Private mFileToWrite As String

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Home Software"
        End Get
    End Property

    ''' <summary>
    ''' Returns False: this exporter reaches the payroll package only through the files that
    ''' Finish_Current_Store writes.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect


        Return False
    End Function

    ''' <summary>
    ''' Stores the form and the folder and always succeeds; the path is not checked here, so a bad
    ''' folder only shows up as a write error later.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        mForm = Form
        mFileToWrite = inoutPreviousPath


        Return True

    End Function
    ''' <summary>
    ''' No transaction is opened, because the export is a set of whole files written at the end of
    ''' each store.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction

        Return True


    End Function
    ''' <summary>
    ''' Ignores every argument and reports success; the hours are instead read from the clSubmitted
    ''' passed to Finish_Current_Store.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        Return True

    End Function
    ''' <summary>
    ''' Nothing to report here, because all of the work happens in one pass inside
    ''' Finish_Current_Store.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally

        Return True

    End Function


    ''' <summary>
    ''' Writes a header file, a per-staff summary file and a detail file for one site. All three
    ''' share the prefix HS_ plus the six-digit pay run number and end with the client ID formatted
    ''' the same way. It returns False when the client ID is invalid or a write fails; files written
    ''' before the failure stay on disk.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        Dim StartDate As Date
        Dim payUse As clGroups.clPayGroup
        Dim PreviousPath As String
        Dim PriorPayRunNumber As Integer
        Dim PayRunNumber As Integer
        Dim Success1 As Boolean = True

        Dim BatchName As String = Nothing
        Dim SiteIndex As Integer
        Dim Content As String
        Dim TimesheetContent As String
        Dim OutputFile As String

        StartDate = useSubmit.TimeSheetStartDate
        ' The pay group in force at the timesheet start date decides which columns count and which
        ' multipliers apply in GetParts.
        payUse = Groups.GetPayGroupAt(StartDate)
        PreviousPath = mFileToWrite
        ReadLocOpts(mForm, "", "")
        ' Reads LocOpts from the stored settings so that the next number follows the last recorded
        ' run, e.g. a last run of 41 gives 42, written as 000042.
        PriorPayRunNumber = LocOpts.LastPayrunNumber
        PayRunNumber = PriorPayRunNumber + 1

        ' An unknown site name falls back to the first site, so the later lookups of
        ' GarviDex.Sites by SiteIndex still have an entry to read.
        SiteIndex = GarviDex.Sites.IndexOf(SiteName) : If SiteIndex = -1 Then SiteIndex = 0

        ' BatchName stays Nothing unless both pay group batches and batch-based export are turned
        ' on, and GetParts uses it to choose a customised award batch.
        If GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then
            BatchName = GarviDex.Sites(SiteIndex).PayGroupBatch
        End If

        If PreviousPath.Substring(PreviousPath.Length - 1) <> "\" Then PreviousPath &= "\"

        ' Rejects a client ID that is not a whole number, such as "12a", and also rejects zero.
        ' Passing this check lets the later CInt calls on the same setting convert it.
        If Not Integer.TryParse(GarviDex.TABSClientID, Nothing) OrElse CDbl(GarviDex.TABSClientID) = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(mForm, "Invalid Client ID setting.  Close the timesheets you opened in Excel and re-export", MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        OutputFile = PreviousPath & "HS_" & Format(PayRunNumber, "000000") & StringTable.StringTable.GetMessageText(147246) & Format(CInt(GarviDex.TABSClientID), StringTable.StringTable.GetMessageText(147254))
        ' Header file holding the pay run number and the period end date, which is the start date
        ' plus 13 days when fortnightly or plus 6 otherwise. For example, a start of 1 July gives
        ' 14 July for a fortnight.
        If Not WriteOutputFile(Success1, OutputFile, Format(PayRunNumber, "000000") & StringTable.StringTable.GetMessageText(21468) & Format(StartDate.AddDays(CDbl(IIf(GarviDex.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(147264), outError) Then Return False

        ' Content must start empty because GetParts appends one summary line per staff member to
        ' it through its ByRef parameter, while its return value carries the detail lines.
        Content = ""
        TimesheetContent = GetParts(payUse, useSubmit.Staff, StartDate, GarviDex.Sites(SiteIndex), useSubmit, PayRunNumber, Content, BatchName)
        OutputFile = PreviousPath & "HS_" & Format(PayRunNumber, "000000") & StringTable.StringTable.GetMessageText(147276) & Format(CInt(GarviDex.TABSClientID), StringTable.StringTable.GetMessageText(147254))
        ' Summary file, so its contents exist only after GetParts has run.
        If Not WriteOutputFile(Success1, OutputFile, Content, outError) Then Return False

        OutputFile = PreviousPath & "HS_" & Format(PayRunNumber, "000000") & StringTable.StringTable.GetMessageText(147284) & Format(CInt(GarviDex.TABSClientID), StringTable.StringTable.GetMessageText(147254))
        ' Detail file with one line per pay code, fixed-rate amount or role span for each staff
        ' member.
        If Not WriteOutputFile(Success1, OutputFile, TimesheetContent, outError) Then Return False

        ' Success1 starts True and is passed by value to each write, so only a change made between
        ' these steps would bring up this message.
        If Not Success1 Then MessageDialogs.MessageBoxCompat.ShowMessage(mForm, "Errors occurred during the export." & vbNewLine & "Please close the spreadsheet " & PreviousPath & ", re-open it and try re-importing it into your payroll system again.", MsgBoxStyle.OkOnly, Nothing)

        ' Returns True once all three writes are done, even when the error message above was
        ' shown.
        Return True

    End Function
    ''' <summary>
    ''' Writes one file as ASCII, replacing any existing contents. A Cancel on the overwrite prompt
    ''' returns False with outError left unchanged, so the caller stops without an error text.
    ''' </summary>
    Private Function WriteOutputFile(ByVal GlobalBit As Boolean, ByVal sFile As String, ByVal Contents As String, ByRef outError As String) As Boolean

        If Not GlobalBit AndAlso My.Computer.FileSystem.FileExists(sFile) Then
            ' DefaultButton2 makes Cancel the default choice, so pressing Enter does not overwrite
            ' the file.
            If MessageDialogs.MessageBoxCompat.ShowMessage(mForm, StringTable.StringTable.GetMessageText(147376) & sFile & StringTable.StringTable.GetMessageText(130576), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                Return False
            End If
        End If

        Try
            My.Computer.FileSystem.WriteAllText(sFile, Contents, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' Exceptions from the write are turned into outError text with the file path and
            ' returned as False, rather than being thrown to the caller.
            outError = "An error occurred exporting to """ & sFile & """." & vbCrLf & ex.Message

            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Builds the detail lines for every submitted staff row and returns them. It also appends each
    ''' staff member's summary line to SaveToFile. For each row, each column that counts in pay
    ''' group p and has minutes gives either a fixed-rate amount line, one or more role lines, or a
    ''' minutes line.
    ''' </summary>
    Private Function GetParts(ByVal p As clGroups.clPayGroup, ByVal sName As clStaff, StartDate As Date, Site As clGarviDexSettings.clSite, useSubmit As clSubmitted, ByVal intPayRunNumber As Integer, ByRef SaveToFile As String, BatchName As String) As String

        'The payRunNumber is the LastPayRunNumber +1
        Dim CustAward As ObsaTo.Core.CustomisedAward
        Dim StaffIndex As Integer
        Dim StaffListIndex As Integer
        Dim HasMinutes As Boolean
        Dim LineNumber As Integer
        Dim ColIdx As Integer
        Dim UseColumn As clSubmitted.clColumn
        Dim ColIdx1 As Integer
        Dim Multiplier As Single
        Dim intMinutes As Integer
        Dim FixedRate As Single
        Dim Results As String
        Dim ColumnWage As Object
        Dim RoleLines As String

        Results = ""
        ' One customised award is chosen for the whole batch and reused for every multiplier and
        ' fixed-rate lookup below.
        CustAward = UseCustomisedAwardFromTimesheetOrServer(useSubmit, CustomisedAwardBatches.Items(BatchName).CustomisedAward)

        For StaffIndex = 0 To useSubmit.Rows.Count - 1

            ' Rows are skipped if the staff code is not in the staff list (matched with the True
            ' flag), if the staff member is hidden from timesheets, or if GetPayGroup returns
            ' Nothing for them.
            StaffListIndex = sName.IndexOf(useSubmit.Rows(StaffIndex).StaffCode, True)
            If StaffListIndex = -1 Then Continue For
            If sName(StaffListIndex).DoNotShowOnTimesheet Then Continue For
            If GetPayGroup(sName, useSubmit.Rows(StaffIndex).StaffCode, p) Is Nothing Then Continue For

            HasMinutes = False
            ' Line numbers restart at 1 for each staff member, and GetRoleLines keeps advancing
            ' the same counter through its ByRef parameter.
            LineNumber = 1

            For ColIdx = 0 To useSubmit.Columns.Count - 1

                UseColumn = useSubmit.Columns(ColIdx)
                ' Columns not found in the pay group leave ColIdx1 at -1 and the multiplier at 0,
                ' so they are skipped before p.Columns(ColIdx1) could be indexed with -1.
                ColIdx1 = p.IndexOfColumn(UseColumn.Name)

                'Get multiplier
                Multiplier = 0
                If ColIdx1 <> -1 Then Multiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(p.Columns(ColIdx1), CustAward)
                If Multiplier = 0 Then Continue For

                ' Columns hidden from the timesheet are left out even when they carry a
                ' multiplier.
                If Not UseColumn.ShowOnTimesheet Then Continue For

                ' Adjustments are held in hours and turned into minutes before being added. For
                ' example, 450 split minutes plus a 1.5 hour adjustment gives 450 + 90 = 540
                ' minutes.
                intMinutes = CInt(useSubmit.Rows(StaffIndex).GetSplitColumnMinutes(ColIdx) + useSubmit.Rows(StaffIndex).Adjustments(ColIdx) * 60)
                If intMinutes = 0 Then Continue For

                ' Marks that this staff member produced at least one line, which is what earns
                ' them a summary line below.
                HasMinutes = True

                If UseColumn.LMFixRate Then
                    If Results <> "" Then Results &= StringTable.StringTable.GetMessageText(4824)

                    ' Fixed-rate columns give an amount rather than minutes. For example, 540
                    ' minutes at a fixed rate of 20 gives 540 / 60 * 20 = 180.
                    FixedRate = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(p.Columns(ColIdx1), CustAward)

                    Results = Results &
                                intPayRunNumber & StringTable.StringTable.GetMessageText(21468) &
                                sName(StaffListIndex).ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) &
                                LineNumber & StringTable.StringTable.GetMessageText(26814) &
                                p.Columns(ColIdx1).PayrollCode & StringTable.StringTable.GetMessageText(147484) &
                                (intMinutes / 60 * FixedRate) & StringTable.StringTable.GetMessageText(147512) &
                                Format(StartDate, "dd/MM/yyyy")
                    LineNumber = LineNumber + 1
                Else
                    ColumnWage = useSubmit.Rows(StaffIndex).GetColumnWage(ColIdx, False, useSubmit.Columns, CustAward, -1, "")

                    ' Role columns hand off to GetRoleLines. The separator is added only when it
                    ' returns text, so an empty result leaves no stray separator behind.
                    If useSubmit.Columns(ColIdx).AssignAsRole Then
                        RoleLines = GetRoleLines(StartDate, useSubmit.Rows(StaffIndex), useSubmit.Columns(ColIdx).Name, sName(StaffListIndex).ExternalPayrollCode, p.Columns(ColIdx1).PayrollCode, intPayRunNumber, LineNumber)
                        If Results <> "" AndAlso RoleLines <> "" Then Results &= StringTable.StringTable.GetMessageText(4824)

                        Results &= RoleLines
                    Else
                        ' The minutes line carries the raw minute count together with the pay
                        ' group's payroll code for the column.
                        If Results <> "" Then Results &= StringTable.StringTable.GetMessageText(4824)

                        Results = Results &
                                    intPayRunNumber & StringTable.StringTable.GetMessageText(21468) &
                                    sName(StaffListIndex).ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) &
                                    LineNumber & StringTable.StringTable.GetMessageText(26814) &
                                    p.Columns(ColIdx1).PayrollCode & StringTable.StringTable.GetMessageText(147568) &
                                    intMinutes & StringTable.StringTable.GetMessageText(147586) &
                                    Format(StartDate, "dd/MM/yyyy")
                        LineNumber = LineNumber + 1
                    End If
                End If

            Next

            ' One summary line per staff member who had minutes, giving the period start and an
            ' end of start plus 6 days when weekly or plus 13 otherwise.
            If HasMinutes Then
                If SaveToFile <> "" Then SaveToFile &= StringTable.StringTable.GetMessageText(4824)

                SaveToFile = SaveToFile &
                                intPayRunNumber & StringTable.StringTable.GetMessageText(21468) &
                                sName(StaffListIndex).ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) &
                                Format(StartDate, "dd/MM/yyyy") & StringTable.StringTable.GetMessageText(21468) &
                                Format(StartDate.AddDays(CDbl(IIf(mWeeklyTimesheet, 6, 13))), "dd/MM/yyyy")
            End If

        Next

        Return Results

    End Function

    ''' <summary>
    ''' Turns one staff row's minutes in a role into detail lines over 14 days. If the worked days
    ''' form one unbroken run, it writes a single line spanning that run; otherwise it writes one
    ''' line per worked day. Each line written advances the caller's LineNumber.
    ''' </summary>
    Private Function GetRoleLines(StartDate As Date, Row As clSubmitted.clRow, RoleName As String, ExternalPayrollCode As String, PayrollCode As String, ByVal intPayRunNumber As Integer, ByRef LineNumber As Integer) As String

        Dim Results As String
        Dim FirstDay As Integer
        Dim PreviousDay As Integer
        Dim ExtraDays As Integer
        Dim RoleMinutes As Integer
        Dim DayIndex As Integer
        Dim DayMinutes As Integer
        Dim DayText As String
        Dim FromText As String
        Dim ToText As String

        Results = ""
        FirstDay = -1
        PreviousDay = -1
        ExtraDays = -1
        ' Total role minutes for the whole row; this is used only on the single-run line, and the
        ' per-day lines use each day's own minutes.
        RoleMinutes = Row.RoleMinutes(RoleName, False)

        'Find a single run of consecutive days worked in the role
        For DayIndex = 0 To 13
            If Row.Days(DayIndex).RoleMinutes(RoleName, False) > 0 Then
                ' A worked day that does not follow the previous worked day breaks the run.
                ' FirstDay is then reset and the loop ends, which sends control to the per-day
                ' output below.
                If FirstDay <> -1 AndAlso PreviousDay <> DayIndex - 1 Then
                    FirstDay = -1
                    Exit For
                End If
                If FirstDay = -1 Then FirstDay = DayIndex
                ' ExtraDays starts at -1, so it ends up as the number of days in the run minus
                ' one. That makes FirstDay + ExtraDays the last day worked.
                ExtraDays = ExtraDays + 1
                PreviousDay = DayIndex
            End If
        Next

        If FirstDay <> -1 Then
            ' For example, work on days 2, 3 and 4 gives FirstDay 2 and ExtraDays 2, so the line
            ' runs from StartDate + 2 to StartDate + 4. Work on days 1 and 3 breaks the run and
            ' gives two per-day lines instead.
            FromText = Format(StartDate.AddDays(FirstDay), StringTable.StringTable.GetMessageText(131112))
            ToText = Format(StartDate.AddDays(FirstDay + ExtraDays), StringTable.StringTable.GetMessageText(131112))

            Results = intPayRunNumber & StringTable.StringTable.GetMessageText(21468) &
                        ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) &
                        LineNumber & StringTable.StringTable.GetMessageText(26814) &
                        PayrollCode & StringTable.StringTable.GetMessageText(147652) &
                        RoleMinutes & StringTable.StringTable.GetMessageText(147630) &
                        FromText & StringTable.StringTable.GetMessageText(21468) &
                        ToText & StringTable.StringTable.GetMessageText(134328) &
                        Format(StartDate, "dd/MM/yyyy")
            LineNumber = LineNumber + 1

            Return Results
        End If

        'Otherwise one line per day worked in the role
        For DayIndex = 0 To 13
            DayMinutes = Row.Days(DayIndex).RoleMinutes(RoleName, False)
            If DayMinutes > 0 Then
                ' The same date is used for both the from and to fields, so each per-day line
                ' covers a single day.
                DayText = Format(StartDate.AddDays(DayIndex), StringTable.StringTable.GetMessageText(131112))

                If Results <> "" Then Results &= StringTable.StringTable.GetMessageText(4824)

                Results = Results &
                            intPayRunNumber & StringTable.StringTable.GetMessageText(21468) &
                            ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) &
                            LineNumber & StringTable.StringTable.GetMessageText(26814) &
                            PayrollCode & StringTable.StringTable.GetMessageText(147568) &
                            DayMinutes & StringTable.StringTable.GetMessageText(147630) &
                            DayText & StringTable.StringTable.GetMessageText(21468) &
                            DayText & StringTable.StringTable.GetMessageText(134328) &
                            Format(StartDate, "dd/MM/yyyy")
                LineNumber = LineNumber + 1
            End If
        Next

        ' Returns an empty string when no day has minutes in the role, which leaves the caller
        ' adding neither a separator nor a line.
        Return Results

    End Function

    ''' <summary>
    ''' Nothing to commit, because the files are already complete once Finish_Current_Store returns.
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction


        Return True

    End Function
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store


        ' Only the weekly flag is kept; GetParts reads it when it writes the summary end dates.
        mWeeklyTimesheet = IsWeekly


        Return True
    End Function

    ''' <summary>
    ''' Reports success without setting outResult, so the caller gets back whatever value it passed
    ''' in.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name


        Return True
    End Function
    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets


        Return True
    End Function
    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs


        Return True
    End Function
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items

        Return True
    End Function
    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details


        Return True
    End Function
    ''' <summary>
    ''' Does nothing, so any files already written for the store are left in place.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store


    End Sub
    ''' <summary>
    ''' Staff records are not exported; only timesheet files are produced.
    ''' </summary>
    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record

        Return True
    End Function
    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise


    End Sub

    ''' <summary>
    ''' Lets departments be mapped to codes under this heading.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle

        outAllowMappingDepartmentsToCodes = True


        Return "Department Code"
    End Function

    ''' <summary>
    ''' The code list cannot be refreshed from the payroll package, so codes are typed in, which
    ''' matches FreeText in TimesheetColumnTitle.
    ''' </summary>
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList

        Return False
    End Function

    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

        Return False
    End Function

    ''' <summary>
    ''' Not part of the interface; always returns False and leaves outCoFile unset.
    ''' </summary>
    Public Function GetCompanyFileForMapping(Form As Form, SiteName As String, ByRef outCoFile As String) As Boolean


        Return False
    End Function
    ''' <summary>
    ''' Column codes are free text and may be mapped per staff member; Pluralised gives the plural
    ''' form of the title for use in messages.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle


        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "payroll codes"

        Return "Payroll Code"
    End Function
    ''' <summary>
    ''' Returns a different label depending on whether the button is for a part period.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim strResult As String
        If ForPartPeriod Then
            strResult = "HS Part Period Timesheets"
        Else
            strResult = "Part Period Names"
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Tells the caller that the output target is a file name, not a connection.
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Filename"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return False
    End Function

    ''' <summary>
    ''' An empty title together with the False returns below leaves this exporter with no accrual
    ''' options.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

End Class
End Namespace

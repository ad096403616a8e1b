' Builds a comma-separated, quoted text import file named Roster Hours.txt from submitted
' timesheets and writes it to a folder the user picks, as one implementation of the payroll
' exporter interface. Initialise keeps the owner form and Start_Next_Store records whether the
' period is weekly. Finish_Current_Store then builds and writes the file, so both must be called
' before it. It calls Process once per department, or once for everything, and Process turns each
' staff row and timesheet column into lines, passing role-assigned columns to RoleTimesheets. Any
' issue collected while building stops the file from being written, and most other interface
' members just return fixed values.
Namespace WelroDex
Public Class clDB_PAYPAC : Implements PayrollExporter.IAppInfo
    ''' <summary>
    ''' Set by Initialise.
    ''' </summary>
    Private _PeriodEndDate As Date
    ''' <summary>
    ''' Set by Start_Next_Store and read in Finish_Current_Store to choose how many days
    ''' ConvertTSToSplit goes over.
    ''' </summary>
    Private _IsWeekly As Boolean
    ''' <summary>
    ''' Owner window for the folder dialog and every message box, so Initialise must run before
    ''' Finish_Current_Store.
    ''' </summary>
    Private _Form As Form

    Public Sub New()
        MyBase.New()
    End Sub

    ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            App_Title = "Paypac"
        End Get
    End Property

    ''' <summary>
    ''' Returns False because the output is a file written at the end of the store, not a live
    ''' connection.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Keeps the form and period end date and always returns True; the mappings and
    ''' inoutPreviousPath are left unchanged.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        Me._PeriodEndDate = PeriodEndDate
        Me._Form = Form
        Return True
    End Function

    Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Records nothing and reports success, because every output line is generated later in
    ''' Finish_Current_Store from the submitted timesheet.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal TimesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Return True
    End Function

    Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return True
    End Function

    ''' <summary>
    ''' Asks for a target folder, builds the whole file text through Process, and writes it only
    ''' when no issues were collected. It returns False on cancel, on any collected issue, or on a
    ''' write failure, and True after a successful write.
    ''' </summary>
    Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, ByVal Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Dim FolderBrowserDialog1 As New FolderBrowserDialog
        With FolderBrowserDialog1
            .Description = "Select the folder to export Paypac file to."
            ' Only Cancel aborts; any other dialog result goes on using SelectedPath.
            If .ShowDialog(Me._Form) = DialogResult.Cancel Then Return False
        End With

        Dim sValidDepts As New List(Of String)
        ' Collects department names in item order; they are both the split test and the order of
        ' the per-department passes below.
        For I = 0 To Departments.Items.Count - 1
            sValidDepts.Add(Departments.Items(I).Name)
        Next

        ' Any department at all switches to one Process pass per department.
        Dim SplitByDept As Boolean = (sValidDepts.Count > 0)

        Dim ExportPath As String = FolderBrowserDialog1.SelectedPath
        ' Adds a trailing backslash when missing, so C:\Out becomes C:\Out\ and the file lands
        ' inside the folder.
        If ExportPath.Substring(ExportPath.Length - 1) <> "\" Then ExportPath += "\"
        Dim ExportFileName As String = ExportPath & "Roster Hours.txt"

        Dim strIm As String = ""
        ' The timesheet start date is day 0 when RoleTimesheets turns day indexes into dates.
        Dim peDateUse As Date = useSubmit.TimeSheetStartDate
        Dim batchUse As String = Nothing
        Dim iSite As Integer = GarviDex.Sites.IndexOf(SiteName)
        ' A site name that is not found falls back to the first site.
        If iSite = -1 Then iSite = 0
        Dim SeparateForMainSite As Boolean = GarviDex.Sites(iSite).SeparatePayrollForMainSite
        ' Batch stays Nothing unless both the pay group batch option and the by-batch option are
        ' on; Process uses it to choose the customised award.
        If GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then batchUse = GarviDex.Sites(iSite).PayGroupBatch
        Dim payItemsListFromGroup = Groups.GetPayGroupAt(peDateUse)
        Dim sTemp As String = ""
        If SplitByDept Then
            For T = 0 To Departments.Items.Count - 1
                ' Each pass keeps only splits for department T, and strIm keeps collecting issues
                ' across all passes.
                Dim sResultAsSplit As String = Process(SiteName, RunningParallel, Mappings, useSubmit, sValidDepts, Departments, SplitByDept, sValidDepts(T), peDateUse, batchUse, strIm)
                ' An empty or Nothing pass result adds nothing, since VB compares Nothing equal to
                ' an empty string.
                If sResultAsSplit <> "" Then sTemp &= sResultAsSplit
            Next
        Else
            If Departments.Items.Count > 0 Then
                ' Reassigns splits with unknown departments to the first department before the
                ' single unsplit pass; the Count check keeps Items(0) valid inside
                ' ConvertTSToSplit.
                Call ConvertTSToSplit(useSubmit, Departments, Not _IsWeekly)
            End If
            sTemp &= Process(SiteName, RunningParallel, Mappings, useSubmit, sValidDepts, Departments, SplitByDept, "", peDateUse, batchUse, strIm)
        End If

        ' Issues from any pass are joined onto outError with a line break when it already has
        ' text, shown to the user, and no file is written.
        If strIm <> "" Then
            outError &= IIf(outError <> "", vbCrLf, "") & strIm
            MessageDialogs.MessageBoxCompat.ShowMessage(Me._Form, "Errors:" & strIm, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        Try
            ' Overwrites any existing file, because append is False. ASCII encoding turns any
            ' non-ASCII character, such as an accented name, into a question mark.
            My.Computer.FileSystem.WriteAllText(ExportFileName, sTemp, False, System.Text.ASCIIEncoding.ASCII)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me._Form, "Error attempting to create Paypac import file:" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            outError = "Error attempting to create Paypac import file: " & ex.Message
            Return False
        End Try

        MessageDialogs.MessageBoxCompat.ShowMessage(Me._Form, "Import file exported successfully to '" & ExportFileName & "'", MsgBoxStyle.OkOnly, Nothing)

        Return True
    End Function

    ''' <summary>
    ''' Returns the lines for every staff row, department and timesheet column, each line starting
    ''' with a line break. Issues go to outIssues rather than stopping the loop.
    ''' RestrictToDepartment of "" takes every department.
    ''' </summary>
    Private Function Process(SiteCode As String, ByVal RunningParallel As Boolean, Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal sDepts As List(Of String), ByVal Departments As clDepartments, SplitByDepartment As Boolean, RestrictToDepartment As String,
                             StartDate As Date,
                             Batch As String,
                             ByRef outIssues As String) As String
        ' Stays Nothing when no line is produced, and VB concatenation treats Nothing as empty.
        Dim sImportFile As String = Nothing

        ' The customised award is chosen once per call from the batch and used for every
        ' multiplier, fixed rate and wage below.
        Dim customisedAward = UseCustomisedAwardFromTimesheetOrServer(useSubmit, CustomisedAwardBatches.Items(Batch).CustomisedAward)

        For t = 0 To useSubmit.Rows.Count - 1
            ' Rows whose staff code is not in the staff list produce no output.
            Dim iStaff As Integer = useSubmit.Staff.IndexOf(useSubmit.Rows(t).StaffCode, True)
            If iStaff = -1 Then Continue For

            If useSubmit.Staff(iStaff).DoNotShowOnTimesheet Then Continue For 'no timesheets to be output.

            ' The department list passed in is replaced with this staff member's own departments
            ' for the site.
            sDepts = RosterRules2.StaffRosterHelpers.GetStaffDepartments(SiteCode, useSubmit.Staff(iStaff).Code)
            ' Without splitting this runs once with dpt 0 and an empty department name. With
            ' splitting it runs once per staff department, and not at all when the staff member
            ' has none.
            For dpt = 0 To If(SplitByDepartment, sDepts.Count - 1, 0)
                Dim MYOBJobUse As String = ""
                Dim sDeptName As String = ""
                If SplitByDepartment Then sDeptName = sDepts(dpt)
                ' In a restricted pass only the matching department gets through; for example, a
                ' pass for Kitchen skips a staff member's Bar department.
                If RestrictToDepartment = "" OrElse sDeptName = RestrictToDepartment Then

                    If SplitByDepartment Then
                        ' Roster-by-department mode looks the job up in the global department
                        ' list; otherwise it searches the Departments argument by name. In both
                        ' cases RunningParallel chooses ParallelMYOBJob, and an unknown name
                        ' leaves the job empty.
                        If GarviDex.DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT Then
                            Dim iDeptIdx As Integer = GarviDex.Departments.IndexOf(sDeptName)
                            If iDeptIdx <> -1 Then MYOBJobUse = If(Not RunningParallel, GarviDex.Departments(iDeptIdx).MYOBJob, GarviDex.Departments(iDeptIdx).ParallelMYOBJob)
                        Else
                            Dim iDept As Integer = -1
                            For T2 = 0 To Departments.Items.Count - 1
                                If Departments.Items(T2).Name = sDeptName Then
                                    iDept = T2
                                    Exit For
                                End If
                            Next
                            If iDept <> -1 Then MYOBJobUse = If(Not RunningParallel, Departments.Items(iDept).MYOBJob, Departments.Items(iDept).ParallelMYOBJob)
                        End If
                    End If

                    ' A staff member with no pay group gets no lines for this department; Continue
                    ' For moves on to the next department.
                    Dim payGroupColumns = GetPayGroup(useSubmit.Staff, useSubmit.Rows(t).StaffCode, useSubmit.PayGroups)
                    If payGroupColumns Is Nothing Then Continue For

                    For I = 0 To useSubmit.Columns.Count - 1
                        Dim colSub = useSubmit.Columns(I)
                        ' J links the timesheet column to a pay group column by name and is -1
                        ' when there is no match.
                        Dim J = useSubmit.PayGroups.IndexOfColumn(colSub.Name)
                        If J <> -1 Then
                            Dim multiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(useSubmit.PayGroups.Columns(J), customisedAward)
                        End If

                        ' Only columns shown on the timesheet and not excluded from payroll
                        ' produce lines.
                        If colSub.ShowOnTimesheet AndAlso Not colSub.DoNotFeedToPayroll Then
                            ' Adjustments are in hours and are added only on the first department,
                            ' so they are counted once per row. For example, 90 split minutes plus
                            ' a 1.5 hour adjustment gives 180 minutes, written as 3 hours.
                            Dim Minutes As Integer = useSubmit.Rows(t).GetSplitColumnMinutes(I, sDeptName) + IIf(dpt = 0, useSubmit.Rows(t).Adjustments(I) * 60, 0)

                            ' Minutes without a matching pay group column become an issue, and
                            ' that later blocks the whole file. Zero minutes are skipped quietly.
                            If Minutes <> 0 AndAlso J = -1 Then
                                outIssues &= IIf(outIssues <> "", vbCrLf, "") & useSubmit.Staff(iStaff).FullName(True, False, True, False) & " - timesheet column '" & colSub.Name & "' has no matching pay group column"
                            ElseIf Minutes <> 0 Then
                                ' Rate order: a fixed rate from the award when it is not -1;
                                ' otherwise the alternate rate or the normal wage rate, falling
                                ' back to the base hourly rate when that is 0.
                                Dim rate As Single = 0
                                'Fixed Rate
                                Dim PayrollCodeUse As String = useSubmit.PayGroups.Columns(J).PayrollCode
                                Dim fRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(useSubmit.PayGroups.Columns(J), customisedAward)
                                If fRate <> -1 Then
                                    rate = fRate
                                Else
                                    If useSubmit.PayGroups.Columns(J).UseAltRate Then
                                        rate = useSubmit.GetAltWageRate(useSubmit.Rows(t).StaffCode, useSubmit.PayGroups.Columns(J).NameOrAltBaseRate)
                                        ' A zero alternate rate is kept only when zero alternate
                                        ' rates are allowed.
                                        If rate = 0 AndAlso Not GarviDex.AllowZeroAltRates Then

                                            rate = useSubmit.Staff(iStaff).GetBaseHourlyRate(Now, False, "", "")
                                        End If

                                        ' Mapped columns swap the pay group's payroll code for the
                                        ' staff member's own code for that alternate rate. An
                                        ' empty code is recorded as an issue, so the file is not
                                        ' written.
                                        If useSubmit.PayGroups.Columns(J).MapToMYOB Then
                                            PayrollCodeUse = useSubmit.Staff(iStaff).GetMYOBCodeForAltHourlyRate(useSubmit.PayGroups.Columns(J).NameOrAltBaseRate, RunningParallel)
                                            If PayrollCodeUse = "" Then
                                                outIssues &= IIf(outIssues <> "", vbCrLf, "") & useSubmit.Staff(iStaff).FullName(True, False, True, False) & " - has no Payroll Code for hourly rate item '" & useSubmit.PayGroups.Columns(J).NameOrAlias
                                            End If
                                        End If
                                    Else
                                        ' A zero wage rate always falls back to the base hourly
                                        ' rate, whatever the zero alternate rate setting.
                                        rate = useSubmit.GetWageRate(useSubmit.Rows(t).StaffCode)
                                        If rate = 0 Then

                                            rate = useSubmit.Staff(iStaff).GetBaseHourlyRate(Now, False, "", "")
                                        End If
                                    End If
                                End If


                                Dim s As String = ""
                                ' Manual dollar columns write four fields (employee code, job,
                                ' payroll code, value from Minutes/60) with no rate, and end with
                                ' their own line break, which leaves a blank line before the next
                                ' entry.
                                If useSubmit.PayGroups.Columns(J).IsManual AndAlso useSubmit.PayGroups.Columns(J).IsDollars Then
                                    sImportFile &= vbCrLf & ""
                                    sImportFile &= """" & useSubmit.Staff(iStaff).ExternalPayrollCode.Trim.Replace("""", "") & """" '1-Employee Code
                                    sImportFile &= "," & """"
                                    sImportFile &= MYOBJobUse & """"
                                    sImportFile &= "," & """" & PayrollCodeUse & """"
                                    sImportFile &= "," & """" & Format(Minutes / 60, "#.##") & """"
                                    sImportFile &= vbCrLf

                                ElseIf CSng(IIf(colSub.NegateForPayroll, -1, 1) * useSubmit.Rows(t).GetColumnWage(I, False, useSubmit.Columns, customisedAward, -1, sDeptName)) <> 0 OrElse Not GarviDex.AllowZeroAltRates Then
                                    If useSubmit.Columns(I).AssignAsRole = True Then
                                        ' Role columns hand off to RoleTimesheets, which writes
                                        ' dated lines; the external payroll code fills its
                                        ' SageCode argument and PayrollCodeUse fills its
                                        ' EmployeeCode argument by position.
                                        sImportFile &= RoleTimesheets(StartDate, useSubmit.Rows(t), useSubmit.Columns(I).Name, useSubmit.Staff(iStaff).ExternalPayrollCode.Trim.Replace("""", ""), PayrollCodeUse, rate, MYOBJobUse)
                                    Else
                                        sImportFile &= vbCrLf & """" & useSubmit.Staff(iStaff).ExternalPayrollCode.Trim.Replace("""", "") & """" '1-Employee Code
                                        sImportFile &= "," & """" & MYOBJobUse & """"
                                        ' Field order is employee code, job, rate with two
                                        ' decimals, payroll code, then hours. "#.##" drops
                                        ' trailing zeros, so 150 minutes gives 2.5.
                                        sImportFile &= "," & """" & Format(rate, "0.00") & """"
                                        sImportFile &= "," & """" & PayrollCodeUse & """"
                                        sImportFile &= "," & """" & Format(Minutes / 60, "#.##") & """"
                                        ' Undated lines carry an empty quoted field where
                                        ' RoleTimesheets puts its date pair, followed by the same
                                        ' fixed tail.
                                        sImportFile &= "," & """,0"",0,0,0,0,0,0 2"
                                    End If
                                End If
                            End If
                        End If
                        colSub = Nothing
                    Next

                End If
            Next

        Next

        ' Returns Nothing, not "", when no line was added.
        Return sImportFile
    End Function

    ''' <summary>
    ''' Gives every paid split whose department is not in Departments the first department's name.
    ''' Items(0) must exist, which the only caller checks. When FirstWeekOnly is True only days 0 to
    ''' 6 are touched, otherwise days 0 to 13.
    ''' </summary>
    Private Sub ConvertTSToSplit(ByRef useSubmit As clSubmitted, Departments As clDepartments, FirstWeekOnly As Boolean)
        For R = 0 To useSubmit.Rows.Count - 1
            For D = 0 To If(FirstWeekOnly, 6, 13)
                For S = 0 To useSubmit.Rows(R).Days(D).PaidSplits.Count - 1
                    ' Changes made through split reach the row only if clPaidSplit is a reference
                    ' type.
                    Dim split As clSubmitted.clPaidSplit = useSubmit.Rows(R).Days(D).PaidSplits(S)
                    Dim Found As Boolean = False
                    For T = 0 To Departments.Items.Count - 1
                        If split.Department = Departments.Items(T).Name Then
                            Found = True
                            Exit For
                        End If
                    Next
                    'splits without a known department go to the first department
                    If Not Found Then split.Department = Departments.Items(0).Name
                    split = Nothing
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes one dated line per role column covering all its days when those days are consecutive,
    ''' otherwise one line per day that has minutes. It returns "" when no day has role minutes.
    ''' </summary>
    Private Function RoleTimesheets(dStartDate As Date, row As clSubmitted.clRow, Columnname As String, SageCode As String, EmployeeCode As String, CostRate As Single, Department As String) As String
        Dim Result As String = ""
        Dim FirstDay As Integer = -1
        Dim LastDay As Integer = -1
        Dim ExtraDays As Integer = -1
        ' The hours on a single spanning line come from the row's role total, not from adding up
        ' the days here.
        Dim TotalMinutes As Integer = row.RoleMinutes(Columnname, False)
        Dim d As Integer
        ' Scans the fourteen day slots and records the first and last days with role minutes.
        For d = 0 To 13
            If row.Days(d).RoleMinutes(Columnname, False) > 0 Then
                ' A gap shows as LastDay not being the day before d; for example, minutes on days
                ' 2 and 5 fail at d = 5 because LastDay is 2.
                If FirstDay <> -1 AndAlso LastDay <> d - 1 Then
                    'days are not consecutive, write one line per day instead
                    FirstDay = -1
                    Exit For
                End If
                If FirstDay = -1 Then FirstDay = d
                ' ExtraDays starts at -1, so it counts days after the first: days 2, 3 and 4 give
                ' FirstDay 2 and ExtraDays 2.
                ExtraDays += 1
                LastDay = d
            End If
        Next

        ' A consecutive run writes one line dated from start plus FirstDay to start plus FirstDay
        ' plus ExtraDays, both as yyyyMMdd.
        If FirstDay <> -1 Then
            Dim DateStr As String = Format(dStartDate.AddDays(FirstDay), "yyyyMMdd")
            Dim DateStr2 As String = Format(dStartDate.AddDays(FirstDay + ExtraDays), "yyyyMMdd")
            Result &= vbCrLf & """" & SageCode & """" '1-Employee Code
            Result &= "," & """" & Department & """"
            Result &= "," & """" & Format(CostRate, "0.00") & """"
            Result &= "," & """" & EmployeeCode & """"
            Result &= "," & """" & Format(TotalMinutes / 60, "#.##") & """"
            Result &= "," & """" & DateStr & """,""" & DateStr2 & """,0,0,0,0,0,0 2"
        Else
            ' Fallback for gaps, or for no role minutes at all: each day with minutes gets its own
            ' line with the same start and end date.
            For d = 0 To 13
                Dim Minutes As Integer = row.Days(d).RoleMinutes(Columnname, False)
                If Minutes > 0 Then
                    Dim DateStr As String = Format(dStartDate.AddDays(d), "yyyyMMdd")
                    Result &= vbCrLf & """" & SageCode & """" '1-Employee Code
                    Result &= "," & """" & Department & """"
                    Result &= "," & """" & Format(CostRate, "0.00") & """"
                    Result &= "," & """" & EmployeeCode & """"
                    Result &= "," & """" & Format(Minutes / 60, "#.##") & """"
                    Result &= "," & """" & DateStr & """,""" & DateStr & """,0,0,0,0,0,0 2"
                End If
            Next
        End If

        Return Result
    End Function

    ''' <summary>
    ''' No transaction exists for a file export, so commit simply succeeds.
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' Kept for Finish_Current_Store, where it decides whether ConvertTSToSplit goes over one
        ' week or two.
        _IsWeekly = IsWeekly
        Return True
    End Function

    ''' <summary>
    ''' Reading from the payroll system is not done for this format; this and the read members below
    ''' report success without changing their out arguments.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Nothing is written before Finish_Current_Store, so there is nothing to undo here.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    End Sub

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub

    ''' <summary>
    ''' Lets departments be mapped to codes; these codes become the job field of each line.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Department Code"
    End Function

    ''' <summary>
    ''' Returns False so the column code list is entered by hand; the refresh below does nothing.
    ''' </summary>
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function
    Public Function RefreshTimesheetColumnCodeList(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return False
    End Function
    Public Function GetCompanyFileForMapping(Form As Form, SiteName As String, ByRef outCoFile As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Timesheet columns can be mapped per staff member and take free text, under the titles given
    ''' here.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "Deductions"
        Return "Deduction Category"
    End Function

    Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        ' Part-period runs get a label saying that casual rows are left out.
        If ForPartPeriod Then Return "CENTRALISED PAYROLL - PART PERIOD (EXCLUDES CASUALS FACT ROWS)" Else Return "CENTRALISED PAYROLL"
    End Function

    ''' <summary>
    ''' Text reported to callers as the output type.
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Paypac[.txt]"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return False
    End Function

    ''' <summary>
    ''' No accrual title is supplied, FreeText is left unchanged, and accrual list refresh is off.
    ''' </summary>
    Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function
    Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function
    Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

End Class
End Namespace

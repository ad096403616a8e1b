' Exports roster hours as one comma-separated text file per store, rather than writing to a
' payroll database, through the PayrollExporter.IAppInfo members. Initialise fixes the output
' folder. Start_Next_Store then replaces the in-memory batch and records the period flag. Each
' Write_Timesheet call merges one hour entry into that batch, keyed by employee and by date,
' category and job. Finish_Current_Store names the file from the site and the period start date,
' asks before overwriting, and writes the whole batch as ASCII. The database-oriented members do
' nothing, or return a fixed answer that tells the host what this exporter supports.
Imports MessageDialogs
Imports ObsaTo.Core

Namespace WelroDex
Public Class clDB_Accentis
    Implements PayrollExporter.IAppInfo
    ''' <summary>
    ''' Passed as the owner window to the message boxes in Finish_Current_Store.
    ''' </summary>
    Private p_frm As Form
    ''' <summary>
    ''' Set by Initialise, and used by Finish_Current_Store as the directory for every store's file.
    ''' </summary>
    Private p_OutputFolder As String
    ''' <summary>
    ''' Copied from IsWeekly in Start_Next_Store. True adds 6 days to the start date in the file
    ''' name, and False adds 13.
    ''' </summary>
    Private MonthlyRun As Boolean
    ''' <summary>
    ''' Replaced with an empty batch by each Start_Next_Store, so one store's lines never reach
    ''' another store's file.
    ''' </summary>
    Private p_Batch As New PayrollBatch

    ''' <summary>
    ''' Lines collected in memory for the current store, one StaffRecord2 per employee, built up
    ''' by Write_Timesheet.
    ''' </summary>
    Private Class PayrollBatch
        ''' <summary>
        ''' Kept in order of first appearance, which is the order the rows are written in.
        ''' </summary>
        Public Employees As New List(Of StaffRecord2)

        Public Class StaffRecord2
            ''' <summary>
            ''' Code and ExternalCode together identify an employee in IndexOfStaff; both must
            ''' match.
            ''' </summary>
            Public Code As String
            Public ExternalCode As String
            Public Lines As New List(Of TimesheetLine)

            Public Class TimesheetLine
                Public [Date] As Date
                Public Category As String
                ''' <summary>
                ''' Rounded to three decimals only when the line is created. Hours merged in later
                ''' by AddLine are added unrounded.
                ''' </summary>
                Public Hours As Single
                Public Rate As Single
                Public Job As String
            End Class

            ''' <summary>
            ''' Merges into an existing line with the same date, category and job by adding the
            ''' hours, and keeps that line's original rate. For example, 2.5 h then 1.25 h with a
            ''' matching key give one line of 3.75 h at the first call's rate.
            ''' </summary>
            Public Sub AddLine(ByVal dDate As Date, ByVal sCategory As String, ByVal fHours As Single, ByVal fRate As Single, ByVal sJob As String)
                For i As Integer = 0 To Lines.Count - 1
                    If Lines(i).Category = sCategory AndAlso Lines(i).Date = dDate AndAlso Lines(i).Job = sJob Then
                        Lines(i).Hours += fHours
                        Return
                    End If
                Next

                Dim new_Line As New TimesheetLine
                With new_Line
                    .Date = dDate
                    .Category = sCategory
                    ' Round, format and convert back. For example, 1.23456 becomes "1.235" and
                    ' then 1.235. Format and CSng both use the current culture, so the round trip
                    ' agrees on the decimal separator.
                    .Hours = CSng(Format(Math.Round(fHours, 3), "0.000"))
                    .Rate = fRate
                    .Job = sJob
                End With
                Lines.Add(new_Line)
            End Sub
        End Class

        ''' <summary>
        ''' Find-or-add by linear search, so the result is always a valid index into Employees. An
        ''' unseen pair is appended with no lines.
        ''' </summary>
        Public Function IndexOfStaff(ByVal sCode As String, ByVal sExternalCode As String) As Integer
            For i As Integer = 0 To Employees.Count - 1
                If Employees(i).Code = sCode AndAlso Employees(i).ExternalCode = sExternalCode Then
                    Return i
                End If
            Next
            Dim new_Employee As New StaffRecord2
            With new_Employee
                .Code = sCode
                .ExternalCode = sExternalCode
            End With
            Employees.Add(new_Employee)
            Return Employees.Count - 1
        End Function

        ''' <summary>
        ''' Produces one row per timesheet line, with employees in batch order.
        ''' </summary>
        Public Function BuildExportText(Mappings As clGlobalSettings.MyobSettings) As String
            Dim sFile As String = ""
            For i As Integer = 0 To Employees.Count - 1
                Dim sLine As String = ""
                For n As Integer = 0 To Employees(i).Lines.Count - 1
                    If sLine <> "" Then sLine &= vbCrLf
                    ' Split on commas, each row has 12 fields: 1 external code, 3 date as
                    ' ddMMyyyy, 8 hours, 10 category and 12 rate; the others are empty. Hours and
                    ' rate use the invariant culture, so the decimal mark is always '.'. The rate
                    ' field is left empty when DoNotUpdateHourlyRates is set.
                    sLine = sLine & Employees(i).ExternalCode & "," & "," &
                                Employees(i).Lines(n).Date.ToString("ddMMyyyy") & "," & "," & "," & "," & "," &
                                Employees(i).Lines(n).Hours.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & "," &
                                Employees(i).Lines(n).Category & "," & "," &
                                If(Mappings.DoNotUpdateHourlyRates, "", Employees(i).Lines(n).Rate.ToString(System.Globalization.CultureInfo.InvariantCulture))
                Next
                sFile &= sLine & vbCrLf
            Next
            Return sFile
        End Function
    End Class

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Accentis"
        End Get
    End Property


    ''' <summary>
    ''' False: the output is a file, not a live connection.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function
    ''' <summary>
    ''' A non-empty previous path that still exists is reused without prompting. Otherwise the user
    ''' picks a folder, and the choice is written back through inoutPreviousPath for next time.
    ''' Cancelling returns False. Form, Mappings and PeriodEndDate are not read.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        If inoutPreviousPath <> "" AndAlso My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
            p_OutputFolder = inoutPreviousPath
        Else
            Dim FBD As New FolderBrowserDialog
            With FBD
                .Description = "Select Accentis Roster Input Folder"
                ' Any exception from presetting the path is ignored, so the dialog still opens at
                ' its default location.
                Try
                    .SelectedPath = inoutPreviousPath
                Catch ex As Exception

                End Try
                If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If
                inoutPreviousPath = .SelectedPath
                p_OutputFolder = .SelectedPath
            End With
        End If
        Return True
    End Function

    ''' <summary>
    ''' Nothing is written until Finish_Current_Store, so there is no transaction to open.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Only TimesheetDate, PayrollCategory, Hours, Rate and Job1 reach the batch. The multipliers,
    ''' fixed rate, department, allowance and Job2 are not stored.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As StaffListItem, payDetUse As PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        'Skip Non-Payroll Staff
        If StaffEnt.IsNonPayroll Then Return True

        ' The employee record is looked up, or added, before the blank-code check below.
        Dim iEmp As Integer = p_Batch.IndexOfStaff(StaffEnt.Code, StaffEnt.ExternalPayrollCode)
        ' A blank or whitespace-only external code fails the call with a message naming the
        ' employee, and no line is added.
        If StaffEnt.ExternalPayrollCode.Trim() = "" Then
            outError = "Cannot import " & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & vbCrLf &
                        "You must register the Payroll ID # for each employee as their Code in the Information tab of the employee properties screen in BridaTo."
            Return False
        End If
        p_Batch.Employees(iEmp).AddLine(TimesheetDate, PayrollCategory, Hours, Rate, Job1)
        Return True
    End Function

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        'No progress updates as nothing is being written to the DB!
        Return True
    End Function

    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        ' The period start date drives the date in the file name.
        Dim dStartDate As Date = useSubmit.TimeSheetStartDate

        'Write the table
        Dim iSite As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
        ' An unknown site name falls back to the first site for naming the file.
        If iSite = -1 Then iSite = 0

        ' Builds folder\site full name + " " + date + ".csv". A start on the 1st names the file
        ' for the 7th when MonthlyRun is True, or for the 14th otherwise. "dd MMM" uses the
        ' current culture's month abbreviation.
        Dim sPath As String = p_OutputFolder & "\" &
                        _comodFiles.GarviDex.Sites(iSite).FullSiteName & " " &
                        Format(dStartDate.AddDays(IIf(MonthlyRun, 6, 13)), "dd MMM yyyy") & ".csv"

        ' Any exception from Utils.EnsureDir is ignored. A folder problem then appears as the
        ' write error reported below.
        Try
            Utils.EnsureDir(sPath, True)
        Catch ex As Exception

        End Try
        ' The default button is Cancel (vbDefaultButton2). Choosing it returns False without
        ' setting outError.
        If My.Computer.FileSystem.FileExists(sPath) Then
            If MessageBoxCompat.ShowMessage(p_frm,
                            "A file called '" & sPath & "', already exists." & vbCrLf &
                            "Do you want to continue and overwrite this file?",
                            MsgBoxStyle.Exclamation + vbOKCancel + vbDefaultButton2, Nothing) = DialogResult.Cancel Then
                Return False
            End If
        End If

        Try
            ' Overwrites rather than appends. ASCII encoding replaces any non-ASCII character with
            ' '?'.
            My.Computer.FileSystem.WriteAllText(sPath, p_Batch.BuildExportText(Mappings), False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' The failure is shown to the user, and outError is left unchanged.
            MessageBoxCompat.ShowMessage(p_frm, "Failed to export file. " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Nothing to commit; the file is already written by Finish_Current_Store.
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Stores the period flag for the file name, then starts a fresh batch. SiteName, payUse,
    ''' FileName and the credentials are not read.
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        MonthlyRun = IsWeekly
        ' Each store starts with an empty batch, so its file holds only its own lines.
        p_Batch = New PayrollBatch
        Return True
    End Function

    ''' <summary>
    ''' No payroll database is read; it returns True and leaves outResult unchanged.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    ''' <summary>
    ''' Returns True without filling outResult.
    ''' </summary>
    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    ''' <summary>
    ''' Returns True without filling the job list.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    ''' <summary>
    ''' Returns True without filling the salary items.
    ''' </summary>
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    ''' <summary>
    ''' Returns True without filling outResult.
    ''' </summary>
    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True

    End Function

    ''' <summary>
    ''' The batch is not cleared here; the next Start_Next_Store replaces it.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
        'No database writes made for report
    End Sub


    ''' <summary>
    ''' Staff records are not exported, so this always succeeds without effect.
    ''' </summary>
    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' Nothing is held open, so there is nothing to release.
    ''' </summary>
    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub

    ''' <summary>
    ''' Allows departments to be mapped to codes, shown under the title "Jobs".
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Jobs"
    End Function

    ''' <summary>
    ''' Pay category codes cannot be refreshed from the target system.
    ''' </summary>
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function
    ''' <summary>
    ''' Returns False and leaves both output lists unchanged.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Not part of IAppInfo; it always reports that no company file was chosen.
    ''' </summary>
    Public Function GetCompanyFileForMapping(Form As Form, SiteName As String, ByRef outCoFile As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Pay categories are typed in freely and mapped per column, not per staff member.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = False
        FreeText = True
        Pluralised = "Pay Categories"
        Return "Pay Category"
    End Function

    ''' <summary>
    ''' Both branches give the same caption.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim ReturnCpt As String
        If ForPartPeriod Then
            ReturnCpt = "Create Roster"
        Else
            ReturnCpt = "Create Roster"
        End If
        Return ReturnCpt
    End Function

    ''' <summary>
    ''' Tells the host that output goes to a file.
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "FILE"
    End Function

    ''' <summary>
    ''' Always True.
    ''' </summary>
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' No accrual title; FreeText is left unchanged.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    ''' <summary>
    ''' Accruals are not supported, so no refresh is offered.
    ''' </summary>
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Returns False and leaves outAccruals unchanged.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function
End Class
End Namespace

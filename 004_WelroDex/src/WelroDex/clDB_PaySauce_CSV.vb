' Writes timesheet hours to CSV files, one file per store, by implementing the payroll exporter
' interface, and most of that interface's calls here do nothing and report success. Initialise
' fixes the output folder. Start_Next_Store clears the staff list. Each Write_Timesheet call adds
' hours to a record keyed by staff code and payroll code. Finish_Current_Store then writes every
' record to one ASCII file named after the site and the end of the period. The nested
' PayrollContext holds this state between calls, so each store must be started, written and
' finished in that order.
Namespace WelroDex
Public Class clDB_PaySauce_CSV
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Lives as long as this exporter object; OutputPath stays the same across stores, while
    ''' Entries is replaced for each store.
    ''' </summary>
    Private Storage As New PayrollContext

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "PaySauce CSV format"
        End Get
    End Property

    ''' <summary>
    ''' False tells the caller there is no live payroll connection, since output only goes to files.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        ' An existing folder is reused without asking; otherwise the user must pick one, and
        ' cancelling returns False with inoutPreviousPath left as it was.
        If Not My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
            Dim fbd As New FolderBrowserDialog
            fbd.Description = "Directory in which to save the csv files"
            ' Setting SelectedPath to a missing or malformed path may throw; the error is
            ' swallowed so the dialog still opens at its default location.
            Try
                fbd.SelectedPath = inoutPreviousPath
            Catch ex As Exception
            End Try
            If Not fbd.ShowDialog = DialogResult.OK Then
                Return False
            End If
            ' The chosen folder is handed back by reference, so the caller can pass it in next
            ' time and skip the dialog.
            inoutPreviousPath = fbd.SelectedPath
        End If
        Storage.OutputPath = inoutPreviousPath
        Return True
    End Function
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, timesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        ' Staff marked as non-payroll are skipped but still reported as success.
        If StaffEnt.IsNonPayroll Then Return True
        ' The record is found or created before the blank-code check, so a staff member with a
        ' blank code still gets a record, although no lines are added to it.
        Dim staffLine As Integer = Storage.FindOrAddEntryIndex(StaffEnt.Code, StaffEnt.ExternalPayrollCode)
        ' A blank or whitespace-only code returns False with a message naming the staff member,
        ' and no hours are stored for that call.
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "A null payroll code has been imported for " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & "; this will be treated as the 1st code"
            Return False
        End If
        Dim category As String = PayrollCategory
        Dim code As String = ""
        ' A category containing a slash goes into the code column with its slashes removed and the
        ' category left blank. For example, "/OT15" becomes code "OT15" and category "". Any other
        ' value goes into the category column with an empty code.
        If category.Contains("/") Then
            code = PayrollCategory.Replace("/", "")
            category = ""
        End If
        ' Only the date, the category or code, the hours and Job1 reach the file; the rate,
        ' multiplier, department and allowance arguments are not used.
        Storage.Entries(staffLine).AddLine(timesheetDate, category, code, Hours, Job1)
        Return True
    End Function

    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Try
            ' The period end is the timesheet start plus 13 days when fortnightly, or plus 6 when
            ' weekly, so a weekly period starting on a Monday is named for the following Sunday.
            ' Append is False, so a file of the same name is overwritten. ASCII encoding replaces
            ' non-ASCII characters.
            My.Computer.FileSystem.WriteAllText(Storage.OutputPath & "\" & CleanFileName(FullSiteName) & " ending " & Format(useSubmit.TimeSheetStartDate.AddDays(IIf(GarviDex.FortnightlyTimesheet, 13, 6)), "dd MMMM yyyy") & ".csv", Storage.BuildSummary, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' File-system errors such as a missing folder or a locked file come back as the
            ' exception message instead of propagating.
            outError = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Removes each character the operating system forbids in file names, so on Windows
    ''' "North/East: Main" becomes "NorthEast Main".
    ''' </summary>
    Private Function CleanFileName(a As String) As String
        Dim c As Char
        For Each c In System.IO.Path.GetInvalidFileNameChars
            a = a.Replace(c, "")
        Next
        Return a
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' A fresh list gives each store's file only that store's staff; OutputPath is kept from
        ' Initialise.
        Storage.Entries = New List(Of PayrollContext.StaffRecord2)
        Return True
    End Function

    ''' <summary>
    ''' The read methods below return True without setting their output arguments, because this
    ''' format reads nothing back from a payroll system.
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
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function
    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function
    ''' <summary>
    ''' Free-text mapping per staff member lets users type any category, including the
    ''' slash-prefixed codes that Write_Timesheet moves into the code column; Pluralised is left
    ''' untouched.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "Payroll Category"
    End Function
    ''' <summary>
    ''' In Windows Forms button text, "&amp;" marks the following letter as the keyboard
    ''' accelerator.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "Write &or update csv file"
        End If
        Return "Write csv file"
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "csv"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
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

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

    Private Class PayrollContext
        Public OutputPath As String
        Public Entries As New List(Of StaffRecord2)

        ''' <summary>
        ''' A linear search matches on both staff code and payroll code, so one staff member with
        ''' two payroll codes gets two records. Records keep the order in which they were first
        ''' seen, and that is the order they are written.
        ''' </summary>
        Public Function FindOrAddEntryIndex(StaffCode As String, PayrollCode As String) As Integer
            For n As Integer = 0 To Entries.Count - 1
                If Entries(n).StaffCode = StaffCode Then
                    If Entries(n).PayrollCode = PayrollCode Then Return n
                End If
            Next
            Dim ent As New StaffRecord2
            ent.StaffCode = StaffCode
            ent.PayrollCode = PayrollCode
            Entries.Add(ent)
            Return Entries.Count - 1
        End Function

        ''' <summary>
        ''' Records are joined with CRLF, each already CRLF-joined internally. There is no header
        ''' row and no trailing newline. A record with no lines still adds a line break when earlier
        ''' text exists.
        ''' </summary>
        Public Function BuildSummary() As String
            Dim a As String = ""
            For n As Integer = 0 To Entries.Count - 1
                If a <> "" Then a &= vbCrLf
                a &= Entries(n).FormatLines
            Next
            Return a
        End Function

        Public Class StaffRecord2
            Public StaffCode As String
            Public PayrollCode As String
            Public Lines As New List(Of TimesheetLine)
            ''' <summary>
            ''' Lines are merged when the date, category, job and code all match. A match adds the
            ''' raw hours, while a new line stores them rounded to two decimals. For example, adding
            ''' 1.234 makes a line of 1.23, and a second 1.234 makes 2.464, which FormatLines prints
            ''' as 2.46.
            ''' </summary>
            Public Sub AddLine(workDate As Date, category As String, code As String, hours As Single, job As String)
                Dim det As TimesheetLine
                For n As Integer = 0 To Lines.Count - 1
                    If Lines(n).WorkDate = workDate Then
                        If Lines(n).Category = category Then
                            If Lines(n).Job = job Then
                                If Lines(n).Code = code Then
                                    Lines(n).Hours += hours
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                Next
                det = New TimesheetLine
                det.WorkDate = workDate
                det.Category = category
                det.Code = code
                ' Rounding, formatting and converting back to Single all use the current culture,
                ' so the "0.00" text must parse under that same culture.
                det.Hours = CSng(Format(Math.Round(hours, 2), "0.00"))
                det.Job = job
                Lines.Add(det)
            End Sub

            Public Function FormatLines() As String
                Dim a As String = ""
                For n As Integer = 0 To Lines.Count - 1
                    If a <> "" Then a &= vbCrLf
                    ' Each row is date as "dd MMM yyyy", payroll code, category, code, hours to
                    ' two decimals, job, then an empty trailing field. Values are inserted
                    ' unquoted, so a comma inside one adds a column.
                    a &= Lines(n).WorkDate.ToString("dd MMM yyyy") & ", " & PayrollCode & ", " & Lines(n).Category & ", " & Lines(n).Code & ", " & Format(Math.Round(Lines(n).Hours, 2), "0.00") & ", " & Lines(n).Job & ", "
                Next
                Return a
            End Function

            ''' <summary>
            ''' One CSV row, holding the merged hours for a single date, category, code and job.
            ''' </summary>
            Public Class TimesheetLine
                Public WorkDate As Date
                Public Category As String
                Public Code As String
                Public Hours As Single
                Public Job As String
            End Class
        End Class
    End Class
End Class
End Namespace

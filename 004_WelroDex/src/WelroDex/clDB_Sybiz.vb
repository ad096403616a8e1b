' Collects timesheet hours in memory for each staff member and writes them to a CSV text file, as
' one implementation of PayrollExporter.IAppInfo. Initialise picks the output folder and records
' the period end date. Start_Next_Store clears the collected entries, and each Write_Timesheet
' call adds hours to the shared CurrentStoreInfo. Finish_Current_Store then turns that state into
' file text and writes it. Hours are grouped first by staff code and payroll code, then by
' category and job, so repeated calls for the same combination are summed. Most other interface
' members return fixed answers or report success without doing any work.
Namespace WelroDex
Public Class clDB_Sybiz
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Per-instance state shared by the members below. It holds the folder and period end date from
    ''' Initialise and the entries built by Write_Timesheet. It lives as long as the object, so only
    ''' Start_Next_Store empties the entries between stores.
    ''' </summary>
    Private CurrentStoreInfo As New StoreState

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function
    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Sybiz"
        End Get
    End Property
    ''' <summary>
    ''' Transactions are not used here. Beginning and committing report success without doing
    ''' anything, and outError is left untouched.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod = False Then
            Return "Download Sybiz Timesheets..."
        Else
            Return "Write Sybiz Timesheets..."
        End If
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function
    ''' <summary>
    ''' Sets the by-reference flag to True so that department-to-code mapping is allowed, and
    ''' returns the heading for that column.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Classifications/Locations"
    End Function
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub

    ''' <summary>
    ''' Writes everything collected since Start_Next_Store to one file in the folder chosen by
    ''' Initialise. The file name is built from a fixed prefix, the site's full name with invalid
    ''' file name characters removed, and the period end date as yyyy-MM-dd. The file is overwritten
    ''' rather than appended and is encoded as ASCII, so characters outside ASCII are replaced.
    ''' Success and ComparisonOnly are not consulted, so the file is written whatever they hold.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        ' The file name is built before the Try, so only failures of the write itself are caught
        ' and reported through outError.
        Dim strSybizFilePath As String = System.IO.Path.Combine(CurrentStoreInfo._basePath, "Temp_SybizTimesheetExport-" & RemoveInvalidFileNameChars(FullSiteName) & " - " & Format(CurrentStoreInfo._erpPeriodEndTime, "yyyy-MM-dd") & ".CSV")
        Dim strHead As String = ""
        Dim strLine As String = ""
        Try
            ' A write failure, such as a missing folder, denied access or a locked file, returns
            ' False with the exception text instead of propagating.
            My.Computer.FileSystem.WriteAllText(strSybizFilePath, CurrentStoreInfo.BuildFileContent(strHead, strLine), False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            outError = "Could not write to file: " & ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Stores the period end date first, so it is set even when the dialog is cancelled. A
    ''' remembered folder that still exists is reused without asking. An empty or vanished folder
    ''' makes the user browse, and the chosen folder is passed back through inoutPreviousPath.
    ''' Cancelling returns False and leaves _basePath as it was.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        CurrentStoreInfo._erpPeriodEndTime = PeriodEndDate
        If inoutPreviousPath = "" OrElse My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) = False Then
            Dim FBD As New FolderBrowserDialog
            FBD.Description = "Browse for Temp Sybiz Timesheet Export Location..."
            ' If assigning the previous path throws, the exception is swallowed so that the dialog
            ' still opens.
            Try
                FBD.SelectedPath = inoutPreviousPath
            Catch
            End Try
            If FBD.ShowDialog = Windows.Forms.DialogResult.OK Then
                inoutPreviousPath = FBD.SelectedPath
                CurrentStoreInfo._basePath = FBD.SelectedPath
            Else
                Return False
            End If
        Else
            CurrentStoreInfo._basePath = inoutPreviousPath
        End If
        Return True
    End Function
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return StringTable.StringTable.GetMessageText(171302)
    End Function
    ''' <summary>
    ''' This and the read methods below report success without filling their by-reference results,
    ''' so callers get back whatever they passed in.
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
    ''' <summary>
    ''' Starts a fresh list for each store so that the previous store's hours are not written again.
    ''' None of the connection arguments are used.
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        CurrentStoreInfo._entries = New List(Of StoreState.StoreEntry)
        Return True
    End Function
    ''' <summary>
    ''' Both by-reference flags are set True, which enables per-staff column mapping and free-text
    ''' codes.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "Assignments"
        Return "Payroll Code"
    End Function
    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' Only StaffEnt, PayrollCategory, Hours and Job1 affect the output; the rate, date, department
    ''' and other arguments are ignored. A missing staff member fails with outError. Otherwise the
    ''' entry for the staff code and trimmed external payroll code is found or created, and the
    ''' hours are added to it by category and job.
    ''' </summary>
    Public Function Write_Timesheet(RegLine1 As String, RegLine2 As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim StaffName As String = ""
        If StaffEnt IsNot Nothing Then
            StaffName = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, False, False, True, False, False, False, False)
        Else
            outError = "No staff member was supplied for this timesheet, so it cannot be exported to Sybiz."
            Return False
        End If
        ' The entry is looked up before the empty payroll code check, so a staff member without a
        ' code still gets an entry. That entry never receives hours, yields an empty export line,
        ' and is skipped by BuildFileContent.
        Dim Index As Integer = CurrentStoreInfo.FindOrAddEntry(StaffName, CType(StaffEnt.Code, String), StaffEnt.ExternalPayrollCode.Trim)
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "Employee " & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " has no Payroll Code mapped to them in BridaTo.  This is needed for them to be exported to Sybiz."
            Return False
        End If
        ' Hours for the same category and job accumulate on a single line instead of adding a new
        ' one.
        CurrentStoreInfo._entries(Index).AddHours(PayrollCategory, Hours, Job1)
        Return True
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function
    Public Function RefreshTimesheetColumnCodeList(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Public Function RefreshAccrualsList(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' Returns False and never uses ChangeProgress.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

    ''' <summary>
    ''' Holds one store's export data: where to write, which period it covers, and the staff entries
    ''' with their summed hours.
    ''' </summary>
    Private Class StoreState
        Public _basePath As String
        Public _erpPeriodEndTime As Date
        Public _entries As New List(Of StoreEntry)

        ''' <summary>
        ''' Does a linear search for an entry matching both staff code and payroll code. The same
        ''' staff code with a different payroll code gets its own entry, and therefore its own lines
        ''' in the file. Returns the index of the match, or of the newly appended entry, which the
        ''' caller uses to reach it in _entries.
        ''' </summary>
        Public Function FindOrAddEntry(StaffName As String, StaffCode As String, PayrollCode As String) As Integer
            For X = 0 To _entries.Count - 1
                If _entries(X).StaffCode = StaffCode Then
                    If _entries(X).PayrollCode = PayrollCode Then
                        Return X
                    End If
                End If
            Next
            Dim NewEntry As New StoreEntry
            NewEntry.StaffCode = StaffCode
            NewEntry.StaffName = StaffName
            NewEntry.PayrollCode = PayrollCode
            _entries.Add(NewEntry)
            Return _entries.Count - 1
        End Function

        ''' <summary>
        ''' Joins the export line of each entry with string table text 4824. Entries whose export
        ''' line is empty are skipped, so separators are never doubled. The same text is then
        ''' appended once at the end.
        ''' </summary>
        Public Function BuildFileContent(strHead As String, strLine As String) As String
            Dim outString As String = ""
            Dim ThisLine As String
            For X = 0 To _entries.Count - 1
                ThisLine = _entries(X).ToExportLine()
                If ThisLine = "" Then
                    Continue For
                End If
                ' The If keeps the separator off the front: for lines A and B the result is A,
                ' then the separator, then B.
                outString = outString & If(outString = "", "", StringTable.StringTable.GetMessageText(4824)) & ThisLine
            Next
            ' The trailing separator is added unconditionally, so a store with no lines yields
            ' just that text.
            outString = outString & StringTable.StringTable.GetMessageText(4824)
            Return outString
        End Function

        Public Class StoreEntry
            Public StaffCode As String
            Public StaffName As String
            Public PayrollCode As String
            Public _timesheetLines As New List(Of TimesheetLine)

            ''' <summary>
            ''' Sums hours into an existing line when both category and job match, and otherwise
            ''' appends a new line. Example: AddHours("ORD", 3.5, "J1") followed by AddHours("ORD",
            ''' 4, "J1") leaves one line of 7.5 hours. A third call with job "J2" adds a second
            ''' line.
            ''' </summary>
            Public Sub AddHours(Category As String, Hours As Single, Job As String)
                For X = 0 To _timesheetLines.Count - 1
                    If _timesheetLines(X).Category = Category Then
                        If _timesheetLines(X).Job = Job Then
                            _timesheetLines(X).Hours += Hours
                            Return
                        End If
                    End If
                Next
                Dim NewLine As New TimesheetLine
                NewLine.Category = Category
                NewLine.Hours = Hours
                NewLine.Job = Job
                _timesheetLines.Add(NewLine)
            End Sub

            ''' <summary>
            ''' Builds one text segment per timesheet line and joins the segments with text 4824.
            ''' Each segment is string table text 7064, the entry's payroll code, text 27042, the
            ''' category, text 21468, the hours, text 21468 and then the job. An entry without lines
            ''' returns an empty string. StaffName and StaffCode are not written.
            ''' </summary>
            Public Function ToExportLine() As String
                Dim outString As String = ""
                For X = 0 To _timesheetLines.Count - 1
                    ' CStr formats the Single hours using the current culture, so the decimal
                    ' separator follows the machine's regional settings.
                    outString = outString & If(outString = "", "", StringTable.StringTable.GetMessageText(4824)) & StringTable.StringTable.GetMessageText(7064) & PayrollCode & StringTable.StringTable.GetMessageText(27042) & _timesheetLines(X).Category & StringTable.StringTable.GetMessageText(21468) & CStr(_timesheetLines(X).Hours) & StringTable.StringTable.GetMessageText(21468) & _timesheetLines(X).Job
                Next
                Return outString
            End Function

            Public Class TimesheetLine
                Public Category As String
                Public Hours As Single
                Public Job As String
            End Class
        End Class
    End Class
End Class
End Namespace

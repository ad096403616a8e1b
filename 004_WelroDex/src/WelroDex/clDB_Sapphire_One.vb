' Implements the payroll exporter interface for the Sapphire One target by collecting timesheet
' hours in memory and writing them out as one file per store. Initialise creates the buffer and
' records the period end date. Each Write_Timesheet call routes an hours line into a group keyed
' by staff code and external payroll code, and merges it with any line of the same payroll
' category. Finish_Current_Store resolves the company file setting, uses it as the output
' directory, writes the buffer as ASCII text and clears the groups for the next store. Most other
' interface members return fixed answers, or report success without doing any work.
Namespace WelroDex
    Public Class clDB_Sapphire_One
        Implements PayrollExporter.IAppInfo
        ''' <summary>
        ''' Form passed to Initialise. It is used only as the owner of the message box shown when
        ''' writing the file fails.
        ''' </summary>
        Private tForm As System.Windows.Forms.Form
        ''' <summary>
        ''' Buffer holding the current store's hours. It stays Nothing until Initialise runs, so
        ''' Write_Timesheet and Finish_Current_Store rely on Initialise having been called first.
        ''' </summary>
        Private CurrentTimesheets As SiteBuffer
        Private HourlyName As String
        Public Path As String
        ''' <summary>
        ''' Per-store accumulator. Groups are added by Find_Timesheet, filled by AddEntry,
        ''' serialised by BuildOutputText and emptied after every write attempt in
        ''' Finish_Current_Store.
        ''' </summary>
        Private Class SiteBuffer
            Public CompanyFileName As String
            Public Groups As List(Of StaffGroup)
            Public PeriodEndDate As Date
            Public PeriodStartDate As Date
            Public OutputFile As String
            ''' <summary>
            ''' One group per distinct pair of staff code and external payroll code. Its Entries
            ''' list holds at most one line per payroll category.
            ''' </summary>
            Class StaffGroup
                Public EmployeeID As String
                Public Description As String
                Public Entries As List(Of HoursEntry)
                Class HoursEntry
                    Public Reference As String
                    Public Title As String
                    Public Code As String
                    Public Hours As Single
                    ''' <summary>
                    ''' The first argument becomes Title and the second becomes Code. AddEntry
                    ''' relies on this order when it builds entries.
                    ''' </summary>
                    Public Sub New(ByVal DeptJob As String, ByVal PayType As String, ByVal Hours As Single, ByVal ExternalPayrollCode As String)
                        Me.Title = DeptJob
                        Me.Code = PayType
                        Me.Hours = Hours
                        Me.Reference = ExternalPayrollCode
                    End Sub
                End Class
                Public Sub New()
                    Me.Entries = New List(Of HoursEntry)()
                End Sub
                ''' <summary>
                ''' Linear search over the existing entries, matching Code against the DeptJob
                ''' argument. A match only adds the hours, leaving the match's Title and Reference
                ''' unchanged. Otherwise a new entry is appended, so two calls with the same
                ''' category but different jobs produce a single line.
                ''' </summary>
                Public Sub AddEntry(ByVal DeptJob As String, ByVal PayType As String, ByVal Hours As Single, ByVal ExternalPayrollCode As String)
                    For EntNum As Integer = 0 To Me.Entries.Count - 1
                        If Me.Entries(EntNum).Code = DeptJob Then
                            Me.Entries(EntNum).Hours += Hours
                            Exit Sub
                        End If
                    Next
                    ' The arguments are passed in swapped order, so Title receives PayType and
                    ' Code receives DeptJob. For example, AddEntry("ORD", "J1", 4, x) followed by
                    ' AddEntry("ORD", "J2", 3.5, x) yields one entry with Code "ORD", Title "J1"
                    ' and 7.5 hours.
                    Me.Entries.Add(New HoursEntry(PayType, DeptJob, Hours, ExternalPayrollCode))
                End Sub
                ''' <summary>
                ''' Concatenates Title, Code and hours for each entry, inserting the separator only
                ''' between entries and never after the last one. An entry-less group returns an
                ''' empty result.
                ''' </summary>
                Public Function BuildSummary(ByVal TimesheetDate As Date) As String
                    Dim Ret As String = ""
                    For EntNum As Integer = 0 To Me.Entries.Count - 1
                        ' Hours are rounded to two places using banker's rounding. For example,
                        ' 7.125 becomes 7.12 rather than 7.13. CStr formats the number with the
                        ' current culture.
                        Ret = Ret + Me.Entries(EntNum).Title + "" + Me.Entries(EntNum).Code + "" + CStr(Math.Round(Me.Entries(EntNum).Hours, 2, MidpointRounding.ToEven))
                        If EntNum <> Me.Entries.Count - 1 Then
                            Ret = Ret + ""
                        End If
                    Next
                    Return Ret
                End Function
            End Class
            ''' <summary>
            ''' Joins the summaries of every group in list order, with a separator between groups
            ''' but not after the last one. Each group receives the buffer's PeriodEndDate.
            ''' </summary>
            Public Function BuildOutputText() As String
                Dim Ret As String = ""
                Ret = Ret + ""
                For EmpNum As Integer = 0 To Me.Groups.Count - 1
                    Ret += Me.Groups(EmpNum).BuildSummary(Me.PeriodEndDate)
                    If EmpNum <> Me.Groups.Count - 1 Then
                        Ret = Ret + ""
                    End If
                Next
                Return Ret
            End Function
            ''' <summary>
            ''' Returns the index of the group whose EmployeeID and Description both match, creating
            ''' and appending a new group when none does. The result is therefore always a valid
            ''' index into Groups and is never -1.
            ''' </summary>
            Public Function Find_Timesheet(ByVal InternalEmpID As String, ByVal P1 As String) As Integer
                For EmpNum As Integer = 0 To Me.Groups.Count - 1
                    If ((Me.Groups(EmpNum).EmployeeID = InternalEmpID) AndAlso (Me.Groups(EmpNum).Description = P1)) Then
                        Return EmpNum
                    End If
                Next
                ' The new group's index is Count - 1 after the add, because groups are only ever
                ' appended.
                Dim NewGroup As New StaffGroup()
                NewGroup.EmployeeID = InternalEmpID
                NewGroup.Description = P1
                Me.Groups.Add(NewGroup)
                Return Me.Groups.Count - 1
            End Function
            Public Sub New()
                Me.Groups = New List(Of StaffGroup)()
            End Sub
        End Class
        ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
            Get
                Return "Sapphire One"
            End Get
        End Property
        ''' <summary>
        ''' Transactions are not used for this target, so both begin and commit report success
        ''' without doing anything.
        ''' </summary>
        Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
            Return True
        End Function
        Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
            Return True
        End Function
        ''' <summary>
        ''' False indicates the exporter does not connect directly and writes a file instead.
        ''' </summary>
        Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
            Return False
        End Function
        Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
        End Sub
        ''' <summary>
        ''' Picks a company file entry, writes the buffered text to a file named after the site and
        ''' the timesheet start date, then empties the buffer. It returns False with outError set
        ''' when no company file can be found or the write fails.
        ''' </summary>
        Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
            ' Without a centralised bureau, the passed site name is replaced by the first
            ' configured site's full name. CFIndex then stays 0, so the first company file entry
            ' is used.
            If Not _comodFiles.GarviDex.CentralisedPayrollBureau Then
                FullSiteName = _comodFiles.GarviDex.Sites(0).FullSiteName
            End If
            Dim CFName As String = ""
            Dim CFIndex As Integer = 0
            ' With a centralised bureau, the company file is looked up by SiteName. A result of -1
            ' is caught by the check below, before any indexing happens.
            If (_comodFiles.GarviDex.CentralisedPayrollBureau) Then
                CFIndex = Mappings.IndexOfCompanyFile(SiteName)
            End If
            If ((CFIndex = -1) OrElse (Mappings.CompanyFiles(CFIndex).CompanyFile.Trim = "")) Then
                outError = "Couldn't find company file name for " + FullSiteName + "."
                Return False
            Else
                CFName = Mappings.CompanyFiles(CFIndex).CompanyFile.Trim
            End If
            CurrentTimesheets.CompanyFileName = CFName
            ' The trimmed company file value is reused as the output directory.
            Dim ExportDir As String = Mappings.CompanyFiles(CFIndex).CompanyFile.Trim
            If (ExportDir = "") Then
                outError = "Export Directory not set - cannot write"
                Return False
            End If
            CurrentTimesheets.OutputFile = ExportDir
            Try
                ' Path is ExportDir\FullSiteName_For_<start date as yyyyMMdd>.xml. Passing append
                ' False overwrites any existing file with the same name.
                My.Computer.FileSystem.WriteAllText(ExportDir + "\" + FullSiteName + "_For_" + useSubmit.TimeSheetStartDate.ToString("yyyyMMdd") + ".xml", CurrentTimesheets.BuildOutputText(), False, System.Text.Encoding.ASCII)
            Catch exc As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(Me.tForm, "Couldn't write data - " + exc.Message, MsgBoxStyle.OkOnly, Nothing)
                outError = "Couldn't write data - " + exc.Message
                Return False
            Finally
                ' Runs on success and on failure alone, so the next store starts with no groups.
                ' The earlier returns for a missing company file leave the groups in place.
                CurrentTimesheets.Groups.Clear()
            End Try
            Return True
        End Function
        Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
            ' The form reference is kept for the message box in Finish_Current_Store. Calling
            ' Initialise again discards any buffered hours.
            tForm = Form
            ' A new buffer is created and only the period end date is set here. BuildOutputText
            ' passes it to each group's summary.
            CurrentTimesheets = New SiteBuffer()
            CurrentTimesheets.PeriodEndDate = PeriodEndDate
            Return True
        End Function
        ''' <summary>
        ''' These read methods report success without assigning their ByRef outputs, so callers keep
        ''' whatever values they passed in.
        ''' </summary>
        Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
            Return True
        End Function
        Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
            Return True
        End Function
        Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
            Return True
        End Function
        Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
            Return True
        End Function
        Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
            Return True
        End Function
        Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
        End Sub
        ''' <summary>
        ''' No per-store setup is done here. The buffer is emptied by Finish_Current_Store after
        ''' each write instead.
        ''' </summary>
        Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
            Return True
        End Function
        Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
            Return True
        End Function
        Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
            ' The group is found or created before the payroll code check. A rejected call can
            ' therefore still leave an entry-less group in the buffer.
            Dim EmpIndex As Integer = CurrentTimesheets.Find_Timesheet(StaffEnt.Code, StaffEnt.ExternalPayrollCode)
            ' Staff without an external payroll code are rejected, with the message naming the
            ' staff member.
            If (StaffEnt.ExternalPayrollCode.Trim = "") Then
                outError = "Timesheets are not supported for payroll format " + StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) + "."
                Write_Timesheet = False
                Exit Function
            End If
            ' PayrollCategory becomes the entry's Code and merge key, and Job1 becomes its Title.
            ' Any other columns passed in are not stored.
            CurrentTimesheets.Groups(EmpIndex).AddEntry(PayrollCategory, Job1, Hours, StaffEnt.ExternalPayrollCode)
            Return True
        End Function
        ''' <summary>
        ''' Returns an empty title and disallows mapping departments to codes.
        ''' </summary>
        Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
            outAllowMappingDepartmentsToCodes = False
            Return ""
        End Function
        Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
            Return False
        End Function
        ''' <summary>
        ''' Timesheet columns may be mapped per staff member and entered as free text. Pluralised is
        ''' left unchanged.
        ''' </summary>
        Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
            AllowTimesheetColumnMapByStaffMember = True
            FreeText = True
            Return ""
        End Function
        ''' <summary>
        ''' Both branches produce the same label, so the part-period flag does not change the button
        ''' text.
        ''' </summary>
        Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
            Dim Ret As String
            If (ForPartPeriod) Then
                Ret = "Write Payroll Files"
            Else
                Ret = "Write Payroll Files"
            End If
            Return Ret
        End Function
        Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
            Return "Text"
        End Function
        Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
            Return True
        End Function
        ''' <summary>
        ''' The column code list is not refreshed here. The call reports success without filling
        ''' outPayCats or outTrackCats.
        ''' </summary>
        Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of WelroDex.Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
            Return True
        End Function
        Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
            Return ""
        End Function
        Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
            Return False
        End Function
        ''' <summary>
        ''' Reports failure without filling outAccruals, consistent with AllowRefreshAccrualsList
        ''' returning False.
        ''' </summary>
        Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
            Return False
        End Function
        ''' <summary>
        ''' False means progress is not updated internally, and ChangeProgress is left unchanged.
        ''' </summary>
        Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
            Return False
        End Function
    End Class
End Namespace

' Exports rostered hours to a cloud payroll API through the payroll exporter interface, posting
' them as timesheets per employee, payroll category and job. The calls run in this order:
' UpdateProgressInternally and Initialise, then Start_Next_Store to log in and cache payroll
' categories and jobs, then repeated Write_Timesheet calls, then Finish_Current_Store. Each
' Write_Timesheet call adds hours into EmpLines through FindOrCreate and clEmpLines.AddMap.
' Finish_Current_Store merges those hours into the period's existing timesheets and clears
' standard-pay hours and amounts. Read_Staff_Details caches employee payroll details that
' Write_Staff_Record later updates with new hourly rates. Every server call uses frmOwner as the
' owner window, and PeriodEndDate with IsWeekly fixes a 7 or 14 day window.
Imports WelroDex.MYOB.modMYOBAPI

Imports System.Web.Script.Serialization
Imports System.Windows.Forms
Imports System.ServiceModel
Imports WelroDex.Xero.modXero
Imports WelroDex.MessageBox.modMessageBox
Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem
Imports WelroDex.Cloud.Session.modSession
Imports ObsaTo.Core
Namespace WelroDex
    Public Class clDB_MYOB_Cloud
        Implements PayrollExporter.IAppInfo

#Region "String Class"
        Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
            Get
                ' Returns the class name as its title.
                Return "clDB_MYOB_Cloud"
            End Get
        End Property
#End Region


#Region " Events "

#Region " Serialisable Classes "

        ''' <summary>
        ''' Holds one employee's hours for the period, grouped by payroll category and job, until
        ''' Finish_Current_Store turns them into timesheet lines.
        ''' </summary>
        <Serializable()> Public Class clEmpLines
            Public UID As Guid
            Public FullName As String
            ''' <summary>
            ''' Each entry is one distinct pair of payroll category and job; AddMap keeps the pairs
            ''' unique by adding hours to an existing entry.
            ''' </summary>
            Public Map As New List(Of clMap)
            <Serializable()> Public Class clMap
                Public PayrollCategoryUID As Guid
                Public PayrollCategoryName As String
                ''' <summary>
                ''' Holds the job UID, or Nothing when Write_Timesheet found no job with the
                ''' requested number; a Nothing value produces a line with no job.
                ''' </summary>
                Public JobUID As Object
                Public JobName As String
                ''' <summary>
                ''' Indexes 0 to 13 give 14 day slots, where slot 0 is the first day of the period;
                ''' weekly periods use only slots 0 to 6.
                ''' </summary>
                Public Hours(13) As Single
                Public Overrides Function ToString() As String
                    ' Builds the text as category name|category UID|, then adds job name|job UID|
                    ' only when a job name is set.
                    Return PayrollCategoryName & "|" & PayrollCategoryUID.ToString & "|" & If(JobName = "", "", JobName & "|" & Convert.ToString(JobUID) & "|")
                End Function
            End Class
            Public Overrides Function ToString() As String
                Return FullName & "|" & UID.ToString & "|"
            End Function
            ''' <summary>
            ''' DayIndex is the offset from the period start worked out in Write_Timesheet. Hours
            ''' posted twice to the same category, job and day are added together, so 3 and then 2
            ''' give 5 in that slot.
            ''' </summary>
            Public Sub AddMap(DayIndex As Integer, PayrollCategoryUID As Guid, PayrollCategoryName As String, JobUID As Object, JobName As String, Hours As Single)
                For c As Integer = 0 To Me.Map.Count - 1
                    If Me.Map(c).PayrollCategoryUID = PayrollCategoryUID Then
                        ' A category can appear more than once when the job differs, so both keys
                        ' must match before hours are merged.
                        If Me.Map(c).JobUID = JobUID Then
                            Me.Map(c).Hours(DayIndex) += Hours
                            Return
                        End If
                    End If
                Next
                ' No entry matches this category and job, so a new entry starts with hours only in
                ' this day slot.
                Dim ent As New clMap
                ent.PayrollCategoryUID = PayrollCategoryUID
                ent.PayrollCategoryName = PayrollCategoryName
                ent.JobUID = JobUID
                ent.JobName = JobName
                ent.Hours(DayIndex) = Hours
                Me.Map.Add(ent)
            End Sub


            ''' <summary>
            ''' Builds one timesheet line per map entry. Each line gets one entry for every day in
            ''' the period with non-zero hours, dated StartDate plus the slot index.
            ''' </summary>
            Public Function GetTimesheetLines(ByVal StartDate As Date, ByVal IsWeekly As Boolean) As List(Of MYOB._TimesheetLine)
                Dim ret As New List(Of MYOB._TimesheetLine)
                For m As Integer = 0 To Me.Map.Count - 1
                    Dim line As New MYOB._TimesheetLine
                    ' The payroll category is sent by UID alone, with its type set to
                    ' "PayrollCategory".
                    line.PayrollCategory = New MYOB._Key_Name_Type(Me.Map(m).PayrollCategoryUID)
                    line.PayrollCategory.Type = "PayrollCategory"
                    If Me.Map(m).JobUID IsNot Nothing Then line.Job = New WelroDex.MYOB._Key_Number_Name(Me.Map(m).JobUID)
                    ' Each line notes the local time at which it was built.
                    line.Notes = "Generated: " & Format(Now, "yyyy-MM-dd HH:mm")
                    line.Entries = New List(Of WelroDex.MYOB._TimesheetLineEntry)

                    ' Slots 0 to 6 cover a weekly period and slots 0 to 13 a fortnight; slots
                    ' beyond a weekly period are never read.
                    Dim LastCount As Integer = If(IsWeekly, 6, 13)
                    For d As Integer = 0 To LastCount
                        ' Days with zero hours produce no entry, but a line whose days are all
                        ' zero is still added with an empty entry list.
                        If Me.Map(m).Hours(d) <> 0 Then
                            Dim ent As New WelroDex.MYOB._TimesheetLineEntry
                            ent.Date = StartDate.AddDays(d)
                            ent.Hours = Me.Map(m).Hours(d)
                            line.Entries.Add(ent)
                        End If
                    Next
                    ret.Add(line)
                Next
                Return ret
            End Function
        End Class


#End Region

        ''' <summary>
        ''' The owner window passed to every API call and message box; Initialise sets it.
        ''' </summary>
        Private frmOwner As Form

        ''' <summary>
        ''' Returns the index in EmpLines of the entry with this UID, appending a new entry when
        ''' there is none. FullName is stored only when the entry is created, so later calls for the
        ''' same UID keep the first name.
        ''' </summary>
        Public Function FindOrCreate(ByVal UID As System.Guid, ByVal FullName As String) As Integer
            For m As Integer = 0 To Me.EmpLines.Count - 1
                If Me.EmpLines(m).UID = UID Then Return m
            Next
            Dim ent As New clEmpLines
            ent.UID = UID
            ent.FullName = FullName
            Me.EmpLines.Add(ent)
            Return Me.EmpLines.Count - 1
        End Function

        ''' <summary>
        ''' Accumulated hours per employee; Start_Next_Store clears it for each store, and
        ''' Finish_Current_Store removes entries as it writes them.
        ''' </summary>
        Private EmpLines As List(Of clEmpLines)
        ''' <summary>
        ''' Wage payroll categories loaded in Start_Next_Store; Write_Timesheet looks them up by
        ''' name to find the category UID.
        ''' </summary>
        Private PayCats As List(Of MYOB._PayrollCategoryList.Item)
        ''' <summary>
        ''' Jobs loaded in Start_Next_Store; Read_Jobs lists their numbers and Write_Timesheet finds
        ''' a job UID by number.
        ''' </summary>
        Private _Jobs As List(Of MYOB._JobList.Item)

        ''' <summary>
        ''' The last day of the period with no time of day; the period start is this date minus 6
        ''' days when weekly or 13 days when fortnightly.
        ''' </summary>
        Private PeriodEndDate As Date

        Private IsWeekly As Boolean
        ''' <summary>
        ''' Employees paired with their payroll details, filled by Read_Staff_Details and edited by
        ''' Write_Staff_Record.
        ''' </summary>
        Private _EmployeesWithPayrollDetails As Dictionary(Of MYOB._EmployeeList.Item, MYOB._EmployeePayrollDetailsList.Item)

        ''' <summary>
        ''' Set by UpdateProgressInternally; the loops in Finish_Current_Store and
        ''' Read_Staff_Details call it, so that call must come first.
        ''' </summary>
        Private ChangeProgress As PayrollExporter.delChangeProgress
        Private FullSiteName As String
        Private CurrentSiteName As String

#End Region

        ''' <summary>
        ''' Creates the employee, payroll-detail and category collections empty; the job list gets
        ''' its value in Start_Next_Store.
        ''' </summary>
        Sub New()
            MyBase.New()
            EmpLines = New List(Of clEmpLines)
            _EmployeesWithPayrollDetails = New Dictionary(Of MYOB._EmployeeList.Item, WelroDex.MYOB._EmployeePayrollDetailsList.Item)
            PayCats = New List(Of MYOB._PayrollCategoryList.Item)
        End Sub

        ''' <summary>
        ''' Returns True, meaning this exporter talks to the payroll service directly.
        ''' </summary>
        Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
            Return True
        End Function

        Public Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
            ' Stores the form for later API calls; Mappings and inoutPreviousPath are not used
            ' here.
            frmOwner = Form

            ' Turning the date into a short date string and back drops any time of day, so day
            ' offsets in Write_Timesheet come out as whole days.
            Me.PeriodEndDate = CDate(PeriodEndDate.ToShortDateString)

            Return True
        End Function

        ''' <summary>
        ''' Does nothing and returns True unless the export succeeded and is not a comparison run.
        ''' Otherwise it fetches the period's timesheets, writes the collected hours into them, then
        ''' clears standard-pay values for the exported employees.
        ''' </summary>
        Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
            If Success AndAlso ComparisonOnly = False Then

                ' The period start is 6 days before the end date for a weekly period, giving 7
                ' days, or 13 days before it for a fortnight, giving 14 days.
                Dim StartDate As Date = PeriodEndDate.AddDays(If(IsWeekly, -6, -13))
                Dim sheets As New List(Of MYOB._TimesheetList.Item)
                If MYOB.modMYOBAPI.GetTimesheets(frmOwner, PayrollFormat, StartDate, Me.PeriodEndDate, sheets, outError, True) = False Then
                    outError = "A problem occured while retrieving the existing sets of timesheets for filtering: " & outError
                    Return False
                End If

                ' True replaces a sheet's lines with the exported ones; False appends them. It
                ' stays True when the prompt below is not shown.
                Dim ModifyTimesheets As Boolean = True


                Dim TotalExistingLinesCount As Integer = 0
                For s As Integer = 0 To sheets.Count - 1
                    TotalExistingLinesCount += sheets(s).Lines.Count
                Next
                ' The prompt appears only when the fetched sheets already hold lines and server
                ' changes are not disabled. Yes replaces the lines, No appends to them, and Cancel
                ' stops without writing.
                If TotalExistingLinesCount > 0 Then
                    If (WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer = False) Then
                        Select Case MessageBox.modMessageBox.Show(frmOwner, "You are about to begin updating timesheets where information has already been exported after this pay period ending date. " & vbNewLine & vbNewLine & "If you continue, everything after this date will be forgotten and replaced. Make sure this is what you really want to do. Continue?", My.Application.Info.AssemblyName, System.Windows.Forms.MessageBoxButtons.YesNoCancel)
                            Case Windows.Forms.DialogResult.Yes
                                ModifyTimesheets = True
                            Case Windows.Forms.DialogResult.No
                                ModifyTimesheets = False
                            Case Windows.Forms.DialogResult.Cancel
                                Return False
                        End Select
                    End If
                End If


                ' Takes a copy of the list before the loop below removes entries from EmpLines, so
                ' the standard-pay step can still see every exported employee.
                Dim emplinesTemp As List(Of clEmpLines) = _comodMain.Clone(Me.EmpLines)
                For d As Integer = 0 To sheets.Count - 1
                    ' Reports progress as a percentage of sheets handled; with 4 sheets the values
                    ' are 25, 50, 75 and 100.
                    ChangeProgress(FullSiteName, CInt((d + 1) / sheets.Count * 100))

                    Dim UseExisting_s As Boolean = False
                    ' Runs backwards because the matched entry is removed from EmpLines inside the
                    ' loop.
                    For s As Integer = Me.EmpLines.Count - 1 To 0 Step -1
                        If Me.EmpLines(s).UID = sheets(d).Employee.UID Then
                            If ModifyTimesheets Then
                                sheets(d).Lines = Me.EmpLines(s).GetTimesheetLines(StartDate, IsWeekly)
                            Else
                                sheets(d).Lines.AddRange(Me.EmpLines(s).GetTimesheetLines(StartDate, IsWeekly))
                            End If

                            ' Sends the sheet back to its own URI with the new or appended lines.
                            If CreateTimesheet(frmOwner, PayrollFormat, sheets(d).URI, sheets(d), outError, False) = False Then
                                ' Only this payday error lets the user continue: answering Yes
                                ' goes on to the next employee, and answering No returns the error
                                ' with the employee's name in front.
                                If outError.Contains("Payday is not valid for the start date") Then
                                    If MessageDialogs.MessageBoxCompat.ShowMessage(frmOwner, "Employee " & Me.EmpLines(s).FullName & ": " & outError & vbNewLine & vbNewLine & "There is a problem with MYOB 'validating payday against start date'." & vbNewLine & vbNewLine & "Would you like to populate this error message into T-Sheets? If you select 'No' this error will remain and you will need to correct it outside of BridaTo Cloud Roster before proceeding." & vbNewLine & vbNewLine & "Is this OK?", MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.No Then
                                        outError = "Employee " & Me.EmpLines(s).FullName & ": " & outError
                                        Return False
                                    End If
                                Else
                                    outError = "Employee " & Me.EmpLines(s).FullName & ": " & outError
                                    Return False
                                End If
                            End If
                            ' Removing the matched entry means each employee is written once, and
                            ' EmpLines ends up holding only employees who had no existing sheet.
                            Me.EmpLines.RemoveAt(s)
                            UseExisting_s = True
                            Exit For
                        End If
                    Next

                    ' A sheet with no exported hours, when lines are being replaced, keeps only
                    ' its processed entries. Lines left with no entries are removed, working
                    ' backwards so the removals do not shift indexes still to be visited.
                    If ModifyTimesheets AndAlso UseExisting_s = False Then
                        For _l As Integer = sheets(d).Lines.Count - 1 To 0 Step -1
                            For e As Integer = sheets(d).Lines(_l).Entries.Count - 1 To 0 Step -1
                                If sheets(d).Lines(_l).Entries(e).Processed = False Then
                                    sheets(d).Lines(_l).Entries.RemoveAt(e)
                                End If
                            Next
                            If sheets(d).Lines(_l).Entries.Count = 0 Then sheets(d).Lines.RemoveAt(_l)
                        Next
                    End If

                    ' Resubmits a sheet that was trimmed above and still has lines. If no
                    ' processed entry is found, its lines are set to Nothing before the sheet is
                    ' sent.
                    If ModifyTimesheets AndAlso UseExisting_s = False AndAlso sheets(d).Lines.Count > 0 Then
                        Dim ExistingProcessedCount As Boolean = False
                        For _l As Integer = 0 To sheets(d).Lines.Count - 1
                            For _e As Integer = 0 To sheets(d).Lines(_l).Entries.Count - 1
                                If sheets(d).Lines(_l).Entries(_e).Processed Then
                                    ExistingProcessedCount = True
                                    Exit For
                                End If
                            Next
                            If ExistingProcessedCount Then
                                Exit For
                            End If
                        Next
                        If ExistingProcessedCount = False Then sheets(d).Lines = Nothing
                        If CreateTimesheet(frmOwner, PayrollFormat, sheets(d).URI, sheets(d), outError, False) = False Then
                            outError = "Employee " & sheets(d).Employee.Name & ": " & outError
                            Return False
                        End If
                    End If

                Next


                ' Standard pay is changed only when the settings allow hourly rates to be updated.
                If Mappings.OnlyCheckHourlyRates = False AndAlso Mappings.DoNotUpdateHourlyRates = False Then

                    Dim emps As New List(Of MYOB._EmployeeStandardPayList.Item)
                    If GetEmployeeStandardPay(frmOwner, PayrollFormat, emps, outError, True) = False Then
                        outError = "An error occured while getting employee pay details: " & outError
                        Return False
                    End If

                    ' For each employee in the copy taken before writing, this zeroes the hours
                    ' and amount of every non-calculated payroll category that has a non-zero
                    ' value. The employee's standard pay is sent back only when at least one value
                    ' was changed.
                    For s As Integer = 0 To emps.Count - 1
                        ChangeProgress(FullSiteName, CInt((s + 1) / emps.Count * 100))
                        For m As Integer = 0 To emplinesTemp.Count - 1
                            If emplinesTemp(m).UID = emps(s).Employee.UID Then
                                Dim StaffName As String = emplinesTemp(m).FullName
                                Dim FoundNonHourlyPayCat As Boolean = False
                                For p As Integer = 0 To emps(s).PayrollCategories.Count - 1
                                    If emps(s).PayrollCategories(p).PayrollCategory.Type = "PayrollCategory" AndAlso emps(s).PayrollCategories(p).IsCalculated = False Then
                                        If emps(s).PayrollCategories(p).Hours <> 0 OrElse emps(s).PayrollCategories(p).Amount <> 0 Then
                                            If emps(s).PayrollCategories(p).Hours IsNot Nothing AndAlso emps(s).PayrollCategories(p).Hours <> 0 Then emps(s).PayrollCategories(p).Hours = 0
                                            If emps(s).PayrollCategories(p).Amount IsNot Nothing AndAlso emps(s).PayrollCategories(p).Amount <> 0 Then emps(s).PayrollCategories(p).Amount = 0
                                            FoundNonHourlyPayCat = True
                                        End If
                                    End If
                                Next
                                If FoundNonHourlyPayCat AndAlso UpdateEmployeeStandardPay(frmOwner, PayrollFormat, emps(s), outError, True) = False Then
                                    outError = "An error occured while updating employee pay details for " & StaffName & ": " & outError
                                    Return False
                                End If
                                ' Employee UIDs in the copy are unique because FindOrCreate never
                                ' adds a duplicate, so the search stops at the first match.
                                Exit For
                            End If
                        Next
                    Next


                End If

            End If

            Return True
        End Function

#Region " Read Staff and Department Information from Database "

        ''' <summary>
        ''' Prepares one store: records the period type, clears the hours collected for the previous
        ''' store, logs in, selects the company file, and loads the wage payroll categories and jobs
        ''' that Write_Timesheet and Read_Jobs depend on.
        ''' </summary>
        Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
            ' Finish_Current_Store and Read_Current_Timesheets read this flag to size the period
            ' window.
            Me.IsWeekly = IsWeekly
            Me.EmpLines.Clear()
            CurrentSiteName = SiteName
            MYOB.modMYOBAPI.SetLoginDetails(frmOwner, PayrollFormat, GetMyMYOBEmailForPayrollSystem(Mappings), GetMyMYOBPasswordForPayrollSystem(Mappings), Mappings.UseMYOBCloud, Mappings.UseManualXeroAuth, Mappings.EnableTimeout, Mappings.RequestTimeoutSeconds, Mappings.RemoteIPAddress)
            ' Any failure in login or loading returns False, and outError comes from the API call
            ' that failed.
            If SelectCompanyFile(frmOwner, PayrollFormat, FileName, UserID, Password, outError, False) = False Then Return False

            If GetWagePayrollCategories(frmOwner, PayrollFormat, PayCats, outError, False) = False Then
                Return False
            End If
            If GetDetailJobs(frmOwner, PayrollFormat, _Jobs, outError, True) = False Then
                Return False
            End If
            Return True
        End Function

        Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
            ' Returns True without setting outResult.
            Return True ' N/A
        End Function

        Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
            ' Adds the hours of each day in the period, per employee and payroll category, where they are not zero.
            outResult = New clDBTSInfo

            ' Each fetched timesheet is paired with its employee record, which supplies the names
            ' passed to outResult.
            Dim alltimesheets As New Dictionary(Of MYOB._TimesheetList.Item, MYOB._EmployeeList.Item)
            If IsWeekly Then
                If GetTimesheetsWithEmployeeDetails(frmOwner, PayrollFormat, StartDate, StartDate.AddDays(6), alltimesheets, outError, True) = False Then
                    Return False
                End If
            Else
                If GetTimesheetsWithEmployeeDetails(frmOwner, PayrollFormat, StartDate, StartDate.AddDays(13), alltimesheets, outError, True) = False Then
                    Return False
                End If
            End If

            Dim Success As Boolean = True
            For d As Integer = 0 To alltimesheets.Count - 1
                For l As Integer = 0 To alltimesheets.Keys(d).Lines.Count - 1
                    ' For each day of the period, adds up the line's entries dated that day.
                    ' Comparing short date strings ignores time of day, so two entries on day 3
                    ' with 4 and 3.5 hours add up to 7.5.
                    For g As Integer = 0 To If(IsWeekly, 6, 13)

                        Dim _Hours As Single = 0

                        Dim FoundEntries As Integer = alltimesheets.Keys(d).Lines(l).Entries.Count - 1
                        For e As Integer = 0 To FoundEntries
                            Dim mDay As Date = CDate(alltimesheets.Keys(d).Lines(l).Entries(e).Date)
                            If mDay.ToShortDateString = StartDate.AddDays(g).ToShortDateString Then
                                _Hours += alltimesheets.Keys(d).Lines(l).Entries(e).Hours
                            End If
                        Next
                        ' A day with no matching entries is skipped, so outResult gets only
                        ' non-zero totals per employee, category and day.
                        If _Hours <> 0 Then
                            outResult.Add(alltimesheets.Values(d).LastName, alltimesheets.Values(d).FirstName, alltimesheets.Keys(d).Lines(l).PayrollCategory.Name, _Hours)
                        End If

                    Next
                Next
            Next

            Return Success

        End Function

        Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
            outResult = New List(Of String)
            ' Returns the job numbers loaded by Start_Next_Store, in the order the service
            ' returned them.
            For m As Integer = 0 To _Jobs.Count - 1
                outResult.Add(_Jobs(m).Number)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Loads employees with payroll details as at the period end and keeps them in the field
        ''' for Write_Staff_Record. It adds one row per wage category, so an employee with three
        ''' categories appears three times.
        ''' </summary>
        Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
            outResult = New clDBEmpInfo
            _EmployeesWithPayrollDetails = New Dictionary(Of MYOB._EmployeeList.Item, MYOB._EmployeePayrollDetailsList.Item)

            If GetEmployeesWithPayrollDetails(frmOwner, PayrollFormat, Me.PeriodEndDate, _EmployeesWithPayrollDetails, outError, True) = False Then
                Return False
            End If

            For m As Integer = 0 To _EmployeesWithPayrollDetails.Keys.Count - 1
                ' Rounds the percentage, so with 3 employees progress goes 33, 67, 100.
                ChangeProgress(FullSiteName, CInt(Math.Round((m + 1) / _EmployeesWithPayrollDetails.Keys.Count * 100)))
                Dim empinf As WelroDex.MYOB._EmployeeList.Item = _EmployeesWithPayrollDetails.Keys(m)
                Dim wage As WelroDex.MYOB._Wages = _EmployeesWithPayrollDetails.Values(m).Wage
                For w As Integer = 0 To wage.WageCategories.Count - 1
                    ' The record ID is the employee UID as text, which Write_Staff_Record matches
                    ' later. Inactive employees are flagged, salaried means a pay basis of
                    ' "Salaried", and the fortnightly flag means a pay frequency of "Fortnightly".
                    outResult.Add(empinf.UID.ToString, empinf.LastName, empinf.FirstName, Not empinf.IsActive, wage.HourlyRate, wage.WageCategories(w).Name, wage.PayBasis = "Salaried", wage.HoursInWeeklyPayPeriod, wage.PayFrequency = "Fortnightly", "", "", False)
                Next
            Next
            Return True
        End Function

#End Region

        ''' <summary>
        ''' Adds one block of hours to the in-memory map for its employee; nothing is sent until
        ''' Finish_Current_Store. EmpRecID must be a GUID string, or the Guid constructor throws.
        ''' </summary>
        Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal TimesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
            Dim idx As Integer = FindOrCreate(New Guid(EmpRecID), WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False))

            ' Stays as the empty GUID when no loaded category has this exact name.
            Dim PayCatUID As Guid = Nothing
            For m As Integer = 0 To PayCats.Count - 1
                If PayCats(m).Name = PayrollCategory Then
                    PayCatUID = PayCats(m).UID
                    Exit For
                End If
            Next

            ' For reallocated hours whose job equals the job code mapped to the current site, the
            ' job is replaced by the code mapped to the site the hours came from, provided that
            ' lookup returns a code.
            If ReallocatedFrom <> "" AndAlso Job1 <> "" Then
                Dim MapJobCode As String = ""
                If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(frmOwner, Mappings, CurrentSiteName, "", MapJobCode, True, False, Nothing) Then
                    If MapJobCode <> "" AndAlso MapJobCode = Job1 Then
                        Dim strDepartment As String = ""
                        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(frmOwner, Mappings, ReallocatedFrom, "", strDepartment, True, False, Nothing) Then
                            If strDepartment <> "" Then Job1 = strDepartment
                        End If
                    End If
                End If
            End If

            ' Hours with no job use the default job code from the settings.
            If Job1 = "" Then Job1 = Mappings.DefaultJobCode

            ' Stays Nothing when no loaded job has this number, and the timesheet line is then
            ' written without a job.
            Dim JobIdObject As Object = Nothing
            For m As Integer = 0 To _Jobs.Count - 1
                If _Jobs(m).Number = Job1 Then
                    JobIdObject = _Jobs(m).UID
                    Exit For
                End If
            Next

            ' The day index is the number of whole days from the period start. Weekly with end day
            ' D gives start D-6, and hours on D-4 land in slot 2. A date outside the window gives
            ' an index outside 0 to 13, and the array access in AddMap throws.
            Dim CurrentDate As Date = CDate(PeriodEndDate.AddDays(If(IsWeekly, -6, -13)).ToShortDateString)
            Dim DaysFrom As TimeSpan = CDate(TimesheetDate.ToShortDateString) - CurrentDate

            Dim intDaysFrom As Integer = DaysFrom.Days

            Me.EmpLines(idx).AddMap(intDaysFrom, PayCatUID, PayrollCategory, JobIdObject, Job1, Hours)
            Return True
        End Function

        Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
            ' Returns True without doing anything.
            Return True ' N/A
        End Function

        Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
            ' Passes Success as False, so Finish_Current_Store skips all its work and returns
            ' True; the Nothing arguments are never read.
            Finish_Current_Store(SiteName, FullSiteName, False, Nothing, Nothing, Nothing, False, True, New clDepartments, New APIDictionaryList(Of String, ObsaTo.Core.Allowance), "")
        End Sub

        Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
            ' Returns True without doing anything.
            Return True ' N/A
        End Function

        ''' <summary>
        ''' Sets the new hourly rate, rounded to 2 decimals, on every cached employee whose UID text
        ''' equals the record ID, so a rate of 25.456 is saved as 25.46. It relies on
        ''' Read_Staff_Details having filled the cache.
        ''' </summary>
        Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
            For m As Integer = 0 To _EmployeesWithPayrollDetails.Count - 1
                If _EmployeesWithPayrollDetails.Keys(m).UID.ToString = EmpInf.RecordID Then
                    _EmployeesWithPayrollDetails.Values(m).Wage.HourlyRate = Math.Round(Rate, 2)
                    If UpdateEmployeePayrollDetails(frmOwner, PayrollFormat, _EmployeesWithPayrollDetails.Values(m), outError, True) = False Then
                        Return False
                    End If
                End If
            Next
            Return True
        End Function

        Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
            ' Always returns an empty list.
            outSalaryItems = New List(Of String)
            Return True
        End Function

        Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

        End Sub

        Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
            ' Allows departments to be mapped to job codes, with the label shown for that column.
            outAllowMappingDepartmentsToCodes = True
            Return "Job/Department Code"
        End Function

        Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
            ' Payroll categories can be mapped per staff member and are chosen from a list, not
            ' typed as free text.
            AllowTimesheetColumnMapByStaffMember = True
            FreeText = False
            Pluralised = "Payroll Categories"
            Return "Payroll Category"
        End Function

        Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
            Return True
        End Function

        ''' <summary>
        ''' Logs in to the company file resolved for the site and returns the wage payroll category
        ''' names sorted by name. Any failure is shown in a message box and returns False.
        ''' </summary>
        Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of clsPayCat), ByRef outTrackCats As List(Of clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

            Dim FileName As String = ""
            ' Only the file name is resolved here; a False result means the site has no usable
            ' company mapping.
            If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, FileName, "", False, False, Nothing) = False Then
                Return False
            End If

            Dim errStr As String = ""
            MYOB.modMYOBAPI.SetLoginDetails(Form, PayrollFormat, GetMyMYOBEmailForPayrollSystem(Mappings), GetMyMYOBPasswordForPayrollSystem(Mappings), Mappings.UseMYOBCloud, Mappings.UseManualXeroAuth, Mappings.EnableTimeout, Mappings.RequestTimeoutSeconds, Mappings.RemoteIPAddress)
            If SelectCompanyFile(Form, PayrollFormat, FileName, UserID, Password, errStr, False) = False Then
                MessageBox.modMessageBox.Show(Form, errStr)
                Return False
            End If

            outPayCats = New List(Of clsPayCat)

            Dim wagePayCats As New List(Of MYOB._PayrollCategoryList.Item)
            If GetWagePayrollCategories(Form, PayrollFormat, wagePayCats, errStr, True) = False Then
                MessageBox.modMessageBox.Show(Form, errStr)
                Return False
            End If

            For m As Integer = 0 To wagePayCats.Count - 1
                outPayCats.Add(New clsPayCat(wagePayCats(m).Name, "", ""))
            Next

            outPayCats.Sort(Function(p1 As clsPayCat, p2 As clsPayCat) p1.Name.CompareTo(p2.Name))

            Return True

        End Function

        Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
            ' The button text depends on whether the export covers a part period.
            If ForPartPeriod = False Then
                Return "Write &Selected Staff to MYOB"
            Else
                Return "&Update Selected Staff"
            End If
        End Function

        Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
            Return "MYOB LiveTime"
        End Function
        ' Header text for report output type.

        Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
            Return True
        End Function
        ' False if Database Settings Button is not relevant, or True if it is to be displayed.

#Region " Leave Management "

        Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
            FreeText = False
            Return "Leave Pay Category"
        End Function
        ' Return the Title to use for Accrual mapping on screen.

        Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
            Return True
        End Function

        ''' <summary>
        ''' Returns the leave entitlement names for the site's company file, sorted by name. The
        ''' company file credentials come from the settings, or from a prompt when PromptCred is
        ''' set, and cancelling the prompt returns False.
        ''' </summary>
        Public Function RefreshAccrualsList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
            Dim UserID As String = GetUserIdForPayrollSystem(Mappings)
            Dim Password As String = GetPasswordForPayrollSystem(Mappings)
            Dim MYOBEmail As String = GetMyMYOBEmailForPayrollSystem(Mappings)
            Dim MYOBPassword As String = GetMyMYOBPasswordForPayrollSystem(Mappings)
            If Mappings.PromptCred Then
                Using frm As New frmPromptCred(PayrollFormat)
                    frm.ShowDialog(Form)
                    If frm.retCancelled Then Return False
                    UserID = frm.retUserID
                    Password = frm.retPassword
                End Using
            End If

            Dim FileName As String = ""
            If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, FileName, "", False, False, Nothing) = False Then
                Return False
            End If

            Dim errStr As String = ""
            ' The service login uses the stored email and password; only the company file login
            ' can be replaced by the prompt.
            MYOB.modMYOBAPI.SetLoginDetails(Form, PayrollFormat, MYOBEmail, MYOBPassword, Mappings.UseMYOBCloud, Mappings.UseManualXeroAuth, Mappings.EnableTimeout, Mappings.RequestTimeoutSeconds, Mappings.RemoteIPAddress)
            If SelectCompanyFile(Form, PayrollFormat, FileName, UserID, Password, errStr, False) = False Then
                MessageBox.modMessageBox.Show(Form, errStr)
                Return False
            End If

            outAccruals = New List(Of clsPayCat)

            Dim Entitlements As New List(Of MYOB._EntitlementList.Item)
            If GetEntitlements(Form, PayrollFormat, Entitlements, errStr, True) = False Then
                MessageBox.modMessageBox.Show(Form, errStr)
                Return False
            End If

            For m As Integer = 0 To Entitlements.Count - 1
                outAccruals.Add(New clsPayCat(Entitlements(m).Name, "", ""))
            Next

            outAccruals.Sort(Function(p1 As clsPayCat, p2 As clsPayCat) p1.Name.CompareTo(p2.Name))

            Return True
        End Function
#End Region

#Region " Progress Indicator "

        Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
            ' Returns True if Progress Is Handled Internally.
            Me.FullSiteName = FullSiteName
            ' Keeps the delegate and site name used for progress reports, then returns True.
            Me.ChangeProgress = ChangeProgress
            Return True
        End Function

#End Region

    End Class
End Namespace

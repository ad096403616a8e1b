' Gathers one site's timesheet lines for each staff member during a payroll export and turns them
' into pay-run records. It then either posts them as JSON through _comodHR3.CreatePayRun or
' appends plain text to a file in a chosen folder. The expected call order is Initialise, then
' UpdateProgressInternally, then Start_Next_Store, then Write_Timesheet for each line, then
' Finish_Current_Store. Start_Next_Store resets the collected lines and loads the site's employees
' and pay items. Write_Timesheet matches the staff member by first name and surname, FindOrCreate
' keeps one clEmpLines per staff member, and AddMap merges repeated lines. Mappings.AllocTSToDay
' chooses between the posting path and the file path, and many of the other interface members only
' return fixed values.
Imports WelroDex.HR3

Namespace WelroDex
Public Class clDB_HR3
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' One staff member's collected output: identity fields, the standard pay codes read from the
    ''' loaded employee, and Map, the list of merged pay lines.
    ''' </summary>
    Class clEmpLines
        Public StaffCode As String
        Public StaffName As String
        Public EmployeeNumber As String
        Public EmployeeID As Integer
        ''' <summary>
        ''' In the AllocTSToDay path, each code here that no Map entry shares is written as an extra
        ''' zero-hour detail record.
        ''' </summary>
        Public StandardPays As List(Of clStandardPays)
        Public Map As List(Of clEntries)

        ''' <summary>
        ''' One merged pay line. Units is the sum of every merged call, LeaveStartDate comes from
        ''' the first call and LeaveEndDate from the most recent one.
        ''' </summary>
        Class clEntries
            Public PayCategoryID As String
            Public PayCategoryName As String
            Public Department As String
            Public Units As Single
            ''' <summary>
            ''' Set only when the entry is created, so later merged calls keep the first call's
            ''' rate.
            ''' </summary>
            Public PayRate As Double
            ''' <summary>
            ''' True when the matched pay category's Type is LEAVEPAY or LEAVELOADING; it decides
            ''' whether the start and end dates are written.
            ''' </summary>
            Public IsLeave As Boolean
            Public LeaveStartDate As Date
            Public LeaveEndDate As Date
            Public Job As String
        End Class

        Public Class clStandardPays
            Public PayCategoryID As String
            Public StandardHours As Double
        End Class

        ''' <summary>
        ''' Both lists start empty so AddMap can loop over Map at once; FindOrCreate later replaces
        ''' StandardPays with the caller's list.
        ''' </summary>
        Public Sub New()
            Me.StandardPays = New List(Of clStandardPays)
            Me.Map = New List(Of clEntries)
        End Sub
        ''' <summary>
        ''' Resolves CategoryName to a pay category ID and leave flag, then adds to an existing
        ''' entry or appends a new one. Example: "Ordinary" for department "A", with 4 units on one
        ''' day and 3 units the next, gives a single entry with Units 7, the first day as start and
        ''' the second day as end. It returns True on both paths.
        ''' </summary>
        Public Function AddMap(CategoryName As String, PayCats As List(Of Xero.modXero.clsPayCat), Units As Single, PayRate As Double, PayItemDate As Date, Department As String, Job As String) As Boolean

            Dim cl As New clEntries

            ' If the name is empty or matches no pay category, the ID stays empty and IsLeave
            ' stays False, but the line is still recorded under the name.
            Dim _PayCategoryID As String = ""
            Dim _IsLeave As Boolean = False

            If CategoryName <> "" Then
                For i As Integer = 0 To PayCats.Count - 1
                    ' Exact string match; the first pay category with that name wins.
                    If CategoryName = PayCats(i).Name Then
                        _PayCategoryID = PayCats(i).ID
                        _IsLeave = PayCats(i).Type = "LEAVEPAY" OrElse PayCats(i).Type = "LEAVELOADING"
                        Exit For
                    End If
                Next
            End If

            ' The merge key is the name, the resolved ID, the department and the job; the rate is
            ' not part of it.
            For i As Integer = 0 To Me.Map.Count - 1
                If Me.Map(i).PayCategoryName = CategoryName AndAlso
                       Me.Map(i).PayCategoryID = _PayCategoryID AndAlso
                       Me.Map(i).Department = Department AndAlso
                       Me.Map(i).Job = Job Then
                    Me.Map(i).Units += Units
                    ' The end date is whatever date was passed last, so start and end form a range
                    ' only when lines arrive in date order.
                    Me.Map(i).LeaveEndDate = PayItemDate
                    Return True
                End If
            Next

            cl.PayCategoryID = _PayCategoryID
            cl.PayCategoryName = CategoryName
            cl.Department = Department
            cl.Units = Units
            cl.PayRate = PayRate
            cl.LeaveStartDate = PayItemDate
            cl.LeaveEndDate = PayItemDate
            cl.Job = Job
            cl.IsLeave = _IsLeave
            Me.Map.Add(cl)

            Return True

        End Function

    End Class

    ''' <summary>
    ''' Filled by GetCompanyFileForMapping in Start_Next_Store and passed to SetAccessToken.
    ''' </summary>
    Private _APIKey As String
    Private _PeriodEndDate As Date

    ''' <summary>
    ''' Set per store; Finish_Current_Store uses it to count back 6 days (weekly) or 13 days to the
    ''' period start.
    ''' </summary>
    Private IsWeekly As Boolean

    ''' <summary>
    ''' Replaced with a new list in every Start_Next_Store call. The indexes returned by
    ''' FindOrCreate point into this list.
    ''' </summary>
    Private EmpLines As List(Of clEmpLines)

    Private _Form As Form
    ''' <summary>
    ''' Called without a Nothing check in Finish_Current_Store and Read_Staff_Details, so
    ''' UpdateProgressInternally must run before either of them.
    ''' </summary>
    Private _ChangeProgress As PayrollExporter.delChangeProgress

    'Variables created/instantiated as part of reading back the data from the databases and are used to write back the data
    Dim HR3Employees As List(Of _comodHR3.Employees)
    ''' <summary>
    ''' Filled by GetPayItems in Start_Next_Store and searched by name in AddMap.
    ''' </summary>
    Dim PayCats As List(Of Xero.modXero.clsPayCat)

    Private strFullSiteName As String
    ''' <summary>
    ''' Read only by the file-writing branch of Finish_Current_Store.
    ''' </summary>
    Private ExportFolder As String

    ''' <summary>
    ''' HR3Employees is not created here. It exists only after Start_Next_Store, which
    ''' Write_Timesheet and Read_Staff_Details both need.
    ''' </summary>
    Sub New()

        Me.EmpLines = New List(Of clEmpLines)
        Me.PayCats = New List(Of Xero.modXero.clsPayCat)

    End Sub
    ''' <summary>
    ''' Linear search on staff code, employee number and ID together; returns the index of the match
    ''' or of the newly added entry. Example: with 3 entries and no match, the new one is added and
    ''' 3 is returned. A match keeps its first StaffName and StandardPays and ignores the new
    ''' values.
    ''' </summary>
    Public Function FindOrCreate(StaffCode As String, StaffName As String, EmployeeNumber As String, EmployeeID As Integer, StandardPays As List(Of clEmpLines.clStandardPays)) As Integer

        For i As Integer = 0 To Me.EmpLines.Count - 1
            If Me.EmpLines(i).StaffCode = StaffCode AndAlso
                    Me.EmpLines(i).EmployeeNumber = EmployeeNumber AndAlso
                    Me.EmpLines(i).EmployeeID = EmployeeID Then
                Return i
            End If
        Next

        Dim cl As New clEmpLines
        cl.StaffCode = StaffCode
        cl.StaffName = StaffName
        cl.EmployeeNumber = EmployeeNumber
        cl.EmployeeID = EmployeeID
        cl.StandardPays = StandardPays
        Me.EmpLines.Add(cl)

        Return Me.EmpLines.Count - 1

    End Function

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title

        Get
            Return "HR3"
        End Get

    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect

        Return True

    End Function
    ''' <summary>
    ''' The folder picker appears only when output will go to a file (AllocTSToDay off) and no
    ''' earlier folder was passed in. The chosen folder goes back to the caller through
    ''' inoutPreviousPath.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        'Set private variables
        Me._Form = Form
        Me._PeriodEndDate = PeriodEndDate
        Me.ExportFolder = inoutPreviousPath

        If Not Mappings.AllocTSToDay AndAlso inoutPreviousPath = "" Then
            Dim dlg As New FolderBrowserDialog
            dlg.Description = "Please select the root folder to export the timesheet data to."
            Try
                dlg.SelectedPath = inoutPreviousPath
            Catch ex As Exception
            End Try
            ' Cancelling the picker fails initialisation and leaves ExportFolder empty.
            If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Return False
            End If
            inoutPreviousPath = dlg.SelectedPath

            'Set the path
            Me.ExportFolder = dlg.SelectedPath
        End If

        Return True

    End Function
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction

        Return True

    End Function
    ''' <summary>
    ''' Finds the employee, copies their standard pay codes, finds or creates their clEmpLines, and
    ''' adds Hours at Rate under PayrollCategory. Job1 is passed as AddMap's Department argument and
    ''' the job is always empty, so lines group by category and Job1.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String,
                              RegisteredStore As String,
                              PayrollFormat As modEnums.enmPayrollFormat,
                              Mappings As clGlobalSettings.MyobSettings,
                              StaffEnt As ObsaTo.Core.StaffListItem,
                              payDetUse As ObsaTo.Core.PayDetails,
                              Rate As Single,
                              Multiplier As Single,
                              FixedRate As Single,
                              EmpRecID As String,
                              PayrollCategory As String,
                              TimesheetDate As Date,
                              Hours As Single,
                              ColumnNameOrAlias As String,
                              ColumnName As String,
                              PayrollCodeFromBackEnd As String,
                              Department As String,
                              Allowance As String,
                              Job1 As String,
                              Job2 As String,
                              ReallocatedFrom As String,
                              ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        'This is where the timesheet lines are collected for the employee being passed in.

        Dim EmpNo As String = ""
        Dim id As Integer = -1
        Dim standardPays As New List(Of clEmpLines.clStandardPays)

        For i As Integer = 0 To Me.HR3Employees.Count - 1
            ' First name and surname must both be equal; with duplicate names the first loaded
            ' employee is used.
            If Me.HR3Employees(i).Employee.Firstname = StaffEnt.FirstName AndAlso Me.HR3Employees(i).Employee.Surname = StaffEnt.Surname Then

                EmpNo = Me.HR3Employees(i).Employee.Empno
                id = CInt(Me.HR3Employees(i).Employee.Employee_Details_Id)

                ' Leaving here still keeps EmpNo and id, so an employee without standard pays is
                ' still exported.
                If Me.HR3Employees(i).EmployeeStandardPays Is Nothing Then
                    Exit For
                End If

                If Me.HR3Employees(i).EmployeeStandardPays.Count = 0 Then
                    Exit For
                End If

                For j As Integer = 0 To Me.HR3Employees(i).EmployeeStandardPays.Count - 1
                    Dim cl As New clEmpLines.clStandardPays
                    cl.PayCategoryID = Me.HR3Employees(i).EmployeeStandardPays(j).Pay_item_code
                    cl.StandardHours = Me.HR3Employees(i).EmployeeStandardPays(j).HrsUnits.Value
                    standardPays.Add(cl)
                Next

                Exit For

            End If
        Next

        ' This also catches a matched employee whose Empno is empty.
        If EmpNo = "" Then
            outError = "Could not locate staff member " & StaffEnt.FirstName & " " & StaffEnt.Surname
            Return False
        End If

        ' The staff name stored comes from modAPIStaffListItem.FullName with the flag pattern
        ' shown.
        If id <> -1 Then
            Dim idx As Integer = Me.FindOrCreate(StaffEnt.Code, StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, False, False, True, False, False, False, False), EmpNo, id, standardPays)
            Return Me.EmpLines(idx).AddMap(PayrollCategory, Me.PayCats, Hours, Rate, TimesheetDate, Job1, "")
        End If

        outError = "Could not locate staff member " & StaffEnt.FirstName & " " & StaffEnt.Surname
        Return False

    End Function
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally

        'Keeps the progress delegate so that the progress can be changed while the timesheets are being exported.
        'If the full site name is blank then the form will use the site name instead.

        Me.strFullSiteName = FullSiteName
        Me._ChangeProgress = ChangeProgress
        Return True

    End Function
    ''' <summary>
    ''' The period end is formatted as dd/MM/yyyy. In a .NET custom format, "/" is replaced by the
    ''' current culture's date separator.
    ''' </summary>
    Public Function MainHeaderRecord() As String

        Return "HEADER()DATE=" & Me._PeriodEndDate.Date.ToString("dd/MM/yyyy")

    End Function
    ''' <summary>
    ''' Example: ID "123" and no adjustment give "EMPLOYEE()ID=000123()NO()". PadLeft only pads, so
    ''' IDs longer than six characters stay whole.
    ''' </summary>
    Public Function EmployeeHeaderRecord(EmployeeID As String, IsAdjustment As Boolean) As String

        Return "EMPLOYEE()ID=" & EmployeeID.ToString.PadLeft(6, "0"c) & "()" & If(IsAdjustment, "YES", "NO") & "()"

    End Function
    ''' <summary>
    ''' Example: ID "42", item "ORD", department "D1", 7.5 hours, rate 0, not leave, empty job gives
    ''' "DETAIL()ID=000042()ORD()D1()7.50()()ISNOTLEAVE()JOBCODE=". A rate of zero or less leaves
    ''' its field empty, and a leave line puts both dates there, each followed by "()".
    ''' </summary>
    Public Function EmployeeDetailRecord(EmployeeID As String, PayItem As String, DepartmentCode As String, Hours As Double, RateofPay As Double, IsLeave As Boolean, LeaveStart As Date, LeaveEnd As Date, JobCode As String) As String

        Return "DETAIL()ID=" & EmployeeID.ToString.PadLeft(6, "0"c) & "()" & PayItem & "()" & DepartmentCode & "()" & Format(Hours, "0.00") & "()" & If(RateofPay > 0, Format(RateofPay, "0.00"), "") & "()" & If(IsLeave, LeaveStart.ToString("dd/MM/yyyy") & "()" & LeaveEnd.ToString("dd/MM/yyyy") & "()", "ISNOTLEAVE()") & "JOBCODE=" & JobCode

    End Function
    ''' <summary>
    ''' When Success is True, the collected lines are output. With AllocTSToDay on, every record is
    ''' built into one pay run and posted, either once at the end or once per employee. With it off,
    ''' text is appended to a file. When Success is False, only outError is checked.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String,
                                   FullSiteName As String,
                                   RunningParallel As Boolean,
                                   PayrollFormat As modEnums.enmPayrollFormat,
                                   Mappings As clGlobalSettings.MyobSettings,
                                   useSubmit As clSubmitted,
                                   Success As Boolean,
                                   ComparisonOnly As Boolean,
                                   Departments As clDepartments,
                                   Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance),
                                   ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        If Success Then

            ' Example: a fortnightly period ending on day 14 starts on day 1; weekly would start
            ' on day 8.
            Dim StartDate As Date = Me._PeriodEndDate.AddDays(If(Me.IsWeekly, -6, -13))

            Dim RosterPayrun As New _comodHR3.PayRuns With {.Description = "Roster_" & FullSiteName & "_" & StartDate.ToString("yyyyMMdd")}

            ' The end is the period end StartDate was counted back from. The yyyy-MM-dd round
            ' trip keeps only the date.
            RosterPayrun.PeriodEnd = CDate(Me._PeriodEndDate.ToString("yyyy-MM-dd"))
            ' Posting per employee sends one staff member per pay run, so the count is 1 there.
            RosterPayrun.NoofEmps = If(Mappings.CreateXeroEntriesIndividually, 1, Me.EmpLines.Count)
            ' In the AllocTSToDay path, every record is joined with newlines into this single
            ' first string rather than added as separate list items.
            RosterPayrun.DataLines.Add(MainHeaderRecord)

            Dim DestimedTimesheet As New _comodHR3.Timesheet
            DestimedTimesheet.weekending = RosterPayrun.PeriodEnd
            DestimedTimesheet.Notes = "Export"

            Dim fileSb As String = "Period Ending: " & Me._PeriodEndDate.Date.ToString("dd/MM/yyyy") & " Weather Conditions: Fine"
            Dim DataSb As String = ""

            For i As Integer = 0 To EmpLines.Count - 1
                ' Progress is rounded by CInt. With 3 employees it reports 33, 67 and 100.
                _ChangeProgress(FullSiteName, CInt((i + 1) / EmpLines.Count * 100))
                If Not Mappings.AllocTSToDay Then

                    ' The text path writes its own header shape,
                    ' "EMPLOYEE()ID=000123()ADJUSTMENT=NO()", rather than calling
                    ' EmployeeHeaderRecord.
                    DataSb &= "EMPLOYEE()ID=" & Me.EmpLines(i).EmployeeNumber.ToString.PadLeft(6, "0"c) & "()ADJUSTMENT=NO()"

                    DataSb &= vbNewLine

                    For j As Integer = 0 To Me.EmpLines(i).Map.Count - 1

                        Dim rate As Double = Me.EmpLines(i).Map(j).PayRate
                        ' A zero rate is printed as an empty field, because only rates above zero
                        ' are written.
                        If Mappings.DoNotUpdateHourlyRates Then
                            rate = 0D
                        End If

                        ' Units go through default string conversion, so 7.5 is written as "7.5"
                        ' and not "7.50". Non-leave lines end in "()" with no JOBCODE field.
                        DataSb &= "DETAIL()ID=" & Me.EmpLines(i).EmployeeNumber.ToString.PadLeft(6, "0"c) & "()" & Me.EmpLines(i).Map(j).PayCategoryID & "()" & Me.EmpLines(i).Map(j).Department & "()" & Me.EmpLines(i).Map(j).Units & "()" & If(rate > 0, Format(rate, "0.00"), "") & "()" & If(Me.EmpLines(i).Map(j).IsLeave, Me.EmpLines(i).Map(j).LeaveStartDate.ToString("dd/MM/yyyy") & "()" & Me.EmpLines(i).Map(j).LeaveEndDate.ToString("dd/MM/yyyy") & "()", "()")

                        DataSb &= vbNewLine

                    Next

                Else

                    ' The first string already holds the main header, so each employee header
                    ' begins on a new line.
                    If RosterPayrun.DataLines(0) <> "" Then
                        RosterPayrun.DataLines(0) &= vbNewLine
                    End If
                    RosterPayrun.DataLines(0) &= EmployeeHeaderRecord(Me.EmpLines(i).EmployeeNumber, False)

                    'Output this timesheet line
                    DestimedTimesheet.employee_details_id = CStr(Me.EmpLines(i).EmployeeID)

                    For j As Integer = 0 To Me.EmpLines(i).Map.Count - 1

                        Dim rate As Double = Me.EmpLines(i).Map(j).PayRate
                        If Mappings.DoNotUpdateHourlyRates Then
                            rate = 0D
                        End If
                        RosterPayrun.DataLines(0) &= vbNewLine & EmployeeDetailRecord(Me.EmpLines(i).EmployeeNumber, Me.EmpLines(i).Map(j).PayCategoryID, Me.EmpLines(i).Map(j).Department, Me.EmpLines(i).Map(j).Units, rate, Me.EmpLines(i).Map(j).IsLeave,
                                                                     Me.EmpLines(i).Map(j).LeaveStartDate, Me.EmpLines(i).Map(j).LeaveEndDate, "")

                    Next
                    'we're doing standard pays
                    For k As Integer = 0 To Me.EmpLines(i).StandardPays.Count - 1
                        ' Each standard pay code that no Map entry shares becomes a zero-hour,
                        ' rate-less, non-leave detail with an empty department. Now is passed only
                        ' to fill the date parameters, which a non-leave record does not print.
                        ' Example: standard codes ORD and SUP with only ORD mapped adds a line for
                        ' SUP alone.
                        Dim blnFound As Boolean = False
                        For j As Integer = 0 To Me.EmpLines(i).Map.Count - 1
                            If Me.EmpLines(i).Map(j).PayCategoryID = Me.EmpLines(i).StandardPays(k).PayCategoryID Then
                                blnFound = True
                                Exit For
                            End If
                        Next
                        'we haven't mapped this standard pay category
                        If Not blnFound Then
                            RosterPayrun.DataLines(0) &= vbNewLine & EmployeeDetailRecord(Me.EmpLines(i).EmployeeNumber, Me.EmpLines(i).StandardPays(k).PayCategoryID, "", 0, 0, False, Now, Now, "")
                        End If
                    Next
                    ' After a successful post, DataLines is cut back to just the main header so
                    ' the next employee starts fresh. On failure, the staff name is added to the
                    ' error; employees posted earlier stay posted.
                    If Mappings.CreateXeroEntriesIndividually Then 'output and clear
                        Dim jsonStr As String = JSONUtils.JSON_Serialise(RosterPayrun)
                        If jsonStr <> "" Then
                            If Not _comodHR3.CreatePayRun(Mappings, Mappings.UseMYOBCloud, Mappings.RemoteIPAddress, jsonStr, outError) Then
                                outError = "Failed to create pay run for staff member " & Me.EmpLines(i).StaffName & vbNewLine & vbNewLine & outError
                                Return False
                            Else
                                RosterPayrun.DataLines.Clear()
                                RosterPayrun.DataLines.Add(MainHeaderRecord)
                            End If
                        End If
                    End If

                End If

            Next

            ' In combined mode the whole pay run is posted once here, and True is returned
            ' directly without reaching the outError check below.
            If Mappings.AllocTSToDay Then
                If Not Mappings.CreateXeroEntriesIndividually Then

                    Dim jsonString As String = JSONUtils.JSON_Serialise(RosterPayrun)
                    If jsonString <> "" Then
                        ' A failed post returns the error text from CreatePayRun without the
                        ' prefix added below.
                        If Not _comodHR3.CreatePayRun(Mappings, Mappings.UseMYOBCloud, Mappings.RemoteIPAddress, jsonString, outError) Then
                            Return False
                        End If
                    End If
                    Return True

                End If
            Else
                ' If the site's company file mapping has a JobNumber, it replaces the full site
                ' name in the file name, giving for example "<folder>\J12
                ' <yyyy-MM-dd>_ALLOCATE.txt".
                Dim strSiteName As String = FullSiteName 'The site name is now the full site name
                Dim id As Integer = Mappings.IndexOfCompanyFile(SiteName)
                If id <> -1 Then
                    If Mappings.CompanyFiles(id).JobNumber <> "" Then
                        strSiteName = Mappings.CompanyFiles(id).JobNumber
                    End If
                End If
                Dim strFile As String = Me.ExportFolder & "\" & RemoveInvalidFileNameChars(strSiteName) & " " & Format(Me._PeriodEndDate, "yyyy-MM-dd") & "_ALLOCATE.txt"
                ' Runs for the same site and period end append to the same file; the "Period
                ' Ending" text goes in only when the file is first created.
                If Not My.Computer.FileSystem.FileExists(strFile) Then
                    DataSb = fileSb & DataSb
                End If
                ' ASCII encoding writes any character outside ASCII as "?".
                My.Computer.FileSystem.WriteAllText(strFile, DataSb, True, System.Text.Encoding.ASCII)
                MessageDialogs.MessageBoxCompat.ShowMessage(Me._Form, "Timesheet written to " & strFile, MsgBoxStyle.OkOnly, Nothing)
            End If

        End If

        ' This is reached after the file path, after per-employee posting, or when Success is
        ' False. Because outError is ByRef, any text already in it, including text from the
        ' caller, turns into a prefixed failure.
        If outError <> "" Then
            outError = "Export failed with error " & outError
            Return False
        End If
        Return True

    End Function
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction

        Return True

    End Function
    ''' <summary>
    ''' Starts a new site: resets the per-store lists, gets the API key, sets the access token, then
    ''' loads employees and pay items. AndAlso skips the pay-item load when the employee load fails.
    ''' When no key is found, a message is shown but outError is not set.
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat,
                                Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup,
                                FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        'This is where the next store is initialised for output.

        Me.IsWeekly = IsWeekly
        Me.EmpLines = New List(Of clEmpLines)
        Me.PayCats = New List(Of Xero.modXero.clsPayCat)
        Me.HR3Employees = New List(Of _comodHR3.Employees)

        'Get the company file and set the access token for the site
        If Not GetCompanyFileForMapping(Nothing, Mappings, SiteName, Me._APIKey) Then
            Return False
        End If

        ' SetAccessToken returns error text; an empty string means it succeeded.
        outError = _comodHR3.SetAccessToken(SiteName, Me._APIKey)
        If outError <> "" Then
            Return False
        End If

        If _comodHR3.GetEmployees(Mappings, Mappings.UseMYOBCloud, Mappings.RemoteIPAddress, Me.HR3Employees, True, outError) AndAlso
        _comodHR3.GetPayItems(Mappings, Mappings.UseMYOBCloud, Mappings.RemoteIPAddress, Me.PayCats, outError) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns True without assigning outResult.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name

        'There is no concept of a base hourly name within this system.
        'A base hourly name represents the normal rostered hours.

        Return True

    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

        Return True

    End Function
    ''' <summary>
    ''' Builds one code per department from GarviDex.Departments, using ParallelMYOBJob when
    ''' RunningParallel is set and MYOBJob otherwise, then adds one empty entry at the end.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

        'Added to the available codes list
        'This is expected if the existing format employs job or section or other allocations

        outResult = New List(Of String)

        For i As Integer = 0 To GarviDex.Departments.Count - 1
            outResult.Add(If(Not RunningParallel, GarviDex.Departments(i).MYOBJob, GarviDex.Departments(i).ParallelMYOBJob))
        Next

        outResult.Add("")

        Return True

    End Function
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items

        Return True

    End Function
    ''' <summary>
    ''' Adds one entry for each employee loaded in Start_Next_Store, using Stdrate as the rate; the
    ''' flag after the empty string is True only when that rate is above zero. Progress is reported
    ''' once per employee.
    ''' </summary>
    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details

        outResult = New clDBEmpInfo

        For i As Integer = 0 To Me.HR3Employees.Count - 1
            Me._ChangeProgress(Me.strFullSiteName, CInt((i + 1) / Me.HR3Employees.Count * 100))
            outResult.Add(Me.HR3Employees(i).Employee.Employee_Details_Id, Me.HR3Employees(i).Employee.Surname, Me.HR3Employees(i).Employee.Firstname, False, Me.HR3Employees(i).EmployeeDetails.Stdrate.Value, "", Me.HR3Employees(i).EmployeeDetails.Stdrate.Value > 0, 0, GarviDex.FortnightlyTimesheet, "", "", False)
        Next

        Return True

    End Function
    ''' <summary>
    ''' Does nothing. Collected lines stay in memory until the next Start_Next_Store replaces them.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub
    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record

        'There is no equivalent to writing staff records to the HR3 Format, so there is nothing to do here

        Return True

    End Function
    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub
    ''' <summary>
    ''' Sets the three ByRef flags and returns the column title.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle

        AllowTimesheetColumnMapByStaffMember = True
        FreeText = False
        Pluralised = "Pay Items"
        Return "Pay Item"

    End Function
    ''' <summary>
    ''' Returns button text only for a part period; otherwise it returns an empty string.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim strReturn As String

        If ForPartPeriod Then
            strReturn = "Process Part Payrun"
        Else
            strReturn = ""
        End If

        Return strReturn

    End Function
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType

        Return "OutputToCloudAPI"

    End Function
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton

        Return True

    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle

        FreeText = False
        Return ""

    End Function
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList

        Return True

    End Function
    ''' <summary>
    ''' Returns True and leaves outAccruals as it was.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList

        Return True

    End Function
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle

        outAllowMappingDepartmentsToCodes = True
        Return "Department"

    End Function
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList

        Return True

    End Function

    ''' <summary>
    ''' Disables the form while it gets the key, sets the token and reloads the pay items sorted by
    ''' name. It returns whether the reload succeeded, and outTrackCats is never touched. A message
    ''' appears only when GetPayItems fails; a token error just returns False. The form is enabled
    ''' again before every return.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(Form As Form,
                                         PayrollFormat As modEnums.enmPayrollFormat,
                                         Mappings As clGlobalSettings.MyobSettings,
                                         UserID As String,
                                         Password As String,
                                         SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

        Dim strError As String
        Dim strAPIKey As String

        Form.Enabled = False
        Form.UseWaitCursor = True

        strError = ""
        strAPIKey = ""

        Dim Refreshed As Boolean = False

        If GetCompanyFileForMapping(Form, Mappings, SiteName, strAPIKey) Then
            strError = _comodHR3.SetAccessToken(SiteName, strAPIKey)
            If strError = "" Then
                ' Cleared first so the list holds only items from this load. If the load fails,
                ' the list is left empty or partly filled.
                outPayCats.Clear()
                If _comodHR3.GetPayItems(Mappings, Mappings.UseMYOBCloud, Mappings.RemoteIPAddress, outPayCats, strError) Then

                    ' String.CompareTo uses a culture-sensitive comparison of the names.
                    outPayCats.Sort(Function(x, y) x.Name.CompareTo(y.Name))

                    Refreshed = True

                Else
                    MessageBox.Show(Form, strError, "WageLoch API")
                End If
            End If
        End If

        Form.UseWaitCursor = False
        Form.Enabled = True
        Return Refreshed

    End Function
    ''' <summary>
    ''' The company file value is used as the API key. It is taken per site when GarviDex.MYOBBySite
    ''' is set. With batches, it comes from the first mapped site in the same pay group batch.
    ''' Otherwise the first company file serves every site. Every failure shows a message and
    ''' returns False.
    ''' </summary>
    Public Function GetCompanyFileForMapping(Form As Form, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAPIKey As String) As Boolean

        'Get the company file that we are to import the pay items and track categories from.
        Dim useMYOB As clGlobalSettings.MyobSettings = Mappings
        Dim id As Integer

        If GarviDex.MYOBBySite Then

            ' In per-site mode the key is the CompanyFile value of the company file mapped to this
            ' exact site.
            Dim CoFileIndex As Integer = useMYOB.IndexOfCompanyFile(SiteName)
            If CoFileIndex <> -1 Then
                outAPIKey = useMYOB.CompanyFiles(CoFileIndex).CompanyFile
                If outAPIKey = "" Then
                    MessageBox.Show(Form, "Please set the company file against " & GarviDex.GetFullSiteName(useMYOB.CompanyFiles(CoFileIndex).SiteName) & " in the mapping settings.")
                    Return False
                End If
            Else
                MessageBox.Show(Form, "There is no company file configured within the mapping settings for this site.  Please double check your mapping settings and try again.")
                Return False
            End If

        ElseIf GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then

            ' The current site must be in GarviDex.Sites to learn its PayGroupBatch.
            id = GarviDex.Sites.IndexOf(SiteName)
            If id = -1 Then
                MessageBox.Show(Form, "The site information could not be found for " & SiteName & ".  Please double check your mapping settings.")
                Return False
            End If

            Dim companyFileFound As Boolean = False
            Dim PayGroupBatch As String = GarviDex.Sites.Item(id).PayGroupBatch

            'Find one of the sites in the same batch with a company file
            For i As Integer = 0 To useMYOB.CompanyFiles.Count - 1
                Dim IDX As Integer = GarviDex.Sites.IndexOf(useMYOB.CompanyFiles(i).SiteName)
                ' Every company file's site up to the first batch match must exist in
                ' GarviDex.Sites. An unknown one stops the search with a message, even when a
                ' later file would match.
                If IDX = -1 Then
                    MessageBox.Show(Form, "The site mapped to a company file could not be found: " & useMYOB.CompanyFiles(i).SiteName & ".  Please double check your mapping settings.")
                    Return False
                End If
                ' Company files are checked in list order, and the first one whose site is in the
                ' same batch supplies the key.
                If GarviDex.Sites.Item(IDX).PayGroupBatch = PayGroupBatch Then
                    outAPIKey = useMYOB.CompanyFiles(i).CompanyFile
                    If outAPIKey = "" Then
                        MessageBox.Show(Form, "Please set the company file against " & GarviDex.GetFullSiteName(useMYOB.CompanyFiles(i).SiteName) & " in the mapping settings.")
                        Return False
                    End If
                    companyFileFound = True
                    Exit For
                End If
            Next

            If Not companyFileFound Then
                MessageBox.Show(Form, "There is no company file mapped for batch " & PayGroupBatch & ".  Please double check your mapping settings.")
                Return False
            End If

        Else

            ' In the fallback case the first company file in the list gives the key for every
            ' site, so that file must exist and have a value.
            If useMYOB.CompanyFiles.Count = 0 Then
                MessageBox.Show(Form, "There appears to not be any company files configured within the mapping settings.  Please configure some company files and try again.")
                Return False
            End If

            If useMYOB.CompanyFiles(0).CompanyFile = "" Then
                MessageBox.Show(Form, "Please set a company file against " & GarviDex.GetFullSiteName(useMYOB.CompanyFiles(0).SiteName) & " in the mapping settings.")
                Return False
            End If

            outAPIKey = useMYOB.CompanyFiles(0).CompanyFile

        End If

        useMYOB = Nothing
        Return True

    End Function
End Class
End Namespace

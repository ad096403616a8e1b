' Collects timesheet hours per employee while a store is exported, then posts them to IPayroll as
' one batch of employee timesheets through the PayrollExporter.IAppInfo interface. Initialise and
' UpdateProgressInternally store the form, the period end date and the progress callback.
' Start_Next_Store resets every per-store list and loads employees, pay categories and cost
' centres from the service. Each Write_Timesheet call resolves a cost centre and a pay category,
' then merges the hours into that employee's clEmpLines entry. Finish_Current_Store checks that
' the period is open, matches each collected employee to a loaded one by full name, and sends the
' transactions; the other members supply settings, pay rates and mapping lists.
Imports WelroDex.IPayroll
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
Public Class clDB_IPayroll
    Implements PayrollExporter.IAppInfo
    ''' <summary>
    ''' Credentials are set by Start_Next_Store or RefreshTimesheetColumnCodeList and passed to
    ''' SetCompanyInfo, so RefreshAccrualsList relies on one of those having run first.
    ''' </summary>
    Private UserID As String
    Dim APIPwd As String
    ''' <summary>
    ''' Set in Initialise. The period start is derived from it by going back 6 days (weekly) or 13
    ''' days (fortnightly), which gives 7 or 14 days counting both ends.
    ''' </summary>
    Dim PeriodEndDate As Date
    ''' <summary>
    ''' Set only in Start_Next_Store. Until then it is False, so period calculations treat the run
    ''' as fortnightly.
    ''' </summary>
    Dim IsWeekly As Boolean
    ''' <summary>
    ''' Holds one employee's collected hours for the current store. Map keeps one entry per pay
    ''' category and cost centre, and leave is further split into runs of consecutive days.
    ''' </summary>
    Class clEmpLines
        Public StaffCode As String
        Public FullName As String
        Public ExternalPayrollCode As String
        Public BaseHourlyRate As Single
        Public Map As List(Of clEntries) = New List(Of clEntries)

        ''' <summary>
        ''' Resolves PayCategory by name or by ID against PayCats, then folds the hours into an
        ''' existing entry or appends a new one. It returns False with OutError set when no category
        ''' matches, and an empty PayCategory always fails.
        ''' </summary>
        Public Function AddMap(ByVal TimesheetDate As Date, ByVal PayCategory As String, ByVal isLeave As Boolean, ByVal Hours As Single, ByVal CostCentre As String, ByVal Rate As Single, ByVal PayCats As List(Of Xero.modXero.clsPayCat), ByRef OutError As String) As Boolean
            Dim ent As New clEntries
            Dim payCatID As String = ""
            If PayCategory <> "" Then
                For i = 0 To PayCats.Count - 1
                    If PayCats(i).Name = PayCategory OrElse PayCats(i).ID = PayCategory Then
                        payCatID = PayCats(i).ID
                        Exit For
                    End If
                Next
            End If
            If payCatID = "" Then
                OutError = "The pay category " & PayCategory & " does not exist in IPayroll: You need to re-run the mappings."
                AddMap = False : Exit Function
            End If
            ' Only the first entry with the same category ID and cost centre is considered.
            ' Non-leave hours always merge into it. Leave merges only when the date is that
            ' entry's LeaveToDate or the day after it. Example: leave on the 3rd, then the 4th,
            ' gives one entry covering the 3rd to the 4th with the hours summed; leave on the 6th
            ' after that starts a new entry.
            For i = 0 To Map.Count - 1
                If payCatID <> "" AndAlso Map(i).PayCategory = payCatID AndAlso Map(i).CostCentre = CostCentre Then
                    If isLeave = False OrElse Map(i).LeaveToDate = TimesheetDate OrElse Map(i).LeaveToDate.AddDays(1) = TimesheetDate Then
                        ' For merged non-leave entries this records the date of the latest call,
                        ' which need not be the latest date. The Rate of the first entry is kept.
                        Map(i).LeaveToDate = TimesheetDate
                        Map(i).Hours += Hours
                        AddMap = True : Exit Function
                    End If
                End If
            Next
            ' A new entry starts as a one-day range. Later leave calls can extend LeaveToDate.
            ent.LeaveFromDate = TimesheetDate : ent.LeaveToDate = TimesheetDate
            ent.PayCategory = payCatID
            ent.Hours = Hours
            ent.CostCentre = CostCentre
            ent.IsLeave = isLeave
            ent.Rate = Rate
            Map.Add(ent)
            AddMap = True
        End Function

        ''' <summary>
        ''' One accumulated line. LeaveFromDate and LeaveToDate bound the dates merged into it, and
        ''' Finish_Current_Store sends them only when IsLeave is True.
        ''' </summary>
        Class clEntries
            Public LeaveFromDate As Date
            Public LeaveToDate As Date
            Public Hours As Single
            Public CostCentre As String
            Public PayCategory As String
            Public IsLeave As Boolean
            Public Rate As Single
        End Class
    End Class
    ''' <summary>
    ''' Replaced with a new list in Start_Next_Store, so entries and the indexes returned by
    ''' FindOrCreate are valid only within one store.
    ''' </summary>
    Dim EmpLines As List(Of clEmpLines) = New List(Of clEmpLines)

    ''' <summary>
    ''' Returns the index of the employee whose StaffCode and ExternalPayrollCode both match, or
    ''' appends a new record. FullName is stored only when the record is created; later calls with a
    ''' different name do not change it.
    ''' </summary>
    Public Function FindOrCreate(ByVal StaffCode As String, ByVal ExternalPayrollCode As String, ByVal FullName As String) As Integer
        Dim top As Integer = EmpLines.Count - 1
        For i = 0 To top
            If EmpLines(i).StaffCode = StaffCode AndAlso EmpLines(i).ExternalPayrollCode = ExternalPayrollCode Then
                FindOrCreate = i : Exit Function
            End If
        Next
        Dim newRec As New clEmpLines
        newRec.StaffCode = StaffCode
        newRec.FullName = FullName
        newRec.ExternalPayrollCode = ExternalPayrollCode
        EmpLines.Add(newRec)
        FindOrCreate = EmpLines.Count - 1
    End Function

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "IPayroll"
        End Get
    End Property
    ''' <summary>
    ''' Returning True here tells the exporter that this target posts directly to the service.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return True
    End Function
    ''' <summary>
    ''' Owner window for every service call and message box. Initialise must set it before the store
    ''' methods run.
    ''' </summary>
    Dim Form As Form

    ''' <summary>
    ''' Progress callback used by Finish_Current_Store. It must be set through
    ''' UpdateProgressInternally before that method runs.
    ''' </summary>
    Dim ChangeProgress As PayrollExporter.delChangeProgress
    Dim PayGroup As clGroups.clPayGroup
    Dim EmpInfos As List(Of _comodIPayroll.EmployeeInfoExtraDetail) = New List(Of _comodIPayroll.EmployeeInfoExtraDetail)
    Dim clsPayCats As List(Of Xero.modXero.clsPayCat) = New List(Of Xero.modXero.clsPayCat)
    Dim clsCostCentres As List(Of _comodIPayroll.CostCentreInfo) = New List(Of _comodIPayroll.CostCentreInfo)
    Dim SiteName As String
    ''' <summary>
    ''' Only stores the form and the period end date. No connection is made until Start_Next_Store.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        Me.Form = Form
        Me.PeriodEndDate = PeriodEndDate
        Return True
    End Function
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As StaffListItem, ByVal payDetUse As PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal TimesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim RowID As Integer
        ' Looks up or creates the employee's record before any validation, so a call that fails
        ' below can still leave an employee with no Map entries. Finish_Current_Store skips such
        ' employees.
        RowID = FindOrCreate(StaffEnt.Code, StaffEnt.ExternalPayrollCode, StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, False, False, True, False, False, False, False))
        Dim PeriodStart As Date = PeriodEndDate.AddDays(If(IsWeekly, -6, -13))
        ' The round trip through ToShortDateString removes the time of day. DayOffset is then
        ' added back to this midnight start, which gives the timesheet's calendar date. Example:
        ' period end 14 Jan, fortnightly, gives a start of 1 Jan; a timesheet at 3 Jan 10:30 gives
        ' an offset of 2 and the date 3 Jan.
        Dim PeriodStartDay As Date = CDate(PeriodStart.ToShortDateString)
        Dim PlusOneDay As TimeSpan = CDate(TimesheetDate.ToShortDateString) - PeriodStartDay
        Dim DayOffset As Integer = PlusOneDay.Days
        Dim costCentreID As String = ""
        Dim IsLeave As Boolean : Dim PayCategory As String

        ' A non-empty Job1 must match an active cost centre by description, display value or code,
        ' and the first match wins. Its numeric ID is stored as text. With no Job1, the hours go
        ' in with an empty cost centre.
        If Job1 <> "" Then
            For i = 0 To clsCostCentres.Count - 1
                If clsCostCentres(i).active Then
                    If clsCostCentres(i).description = Job1 OrElse clsCostCentres(i).displayValue = Job1 OrElse clsCostCentres(i).code = Job1 Then
                        costCentreID = CStr(clsCostCentres(i).costCentreId.Value)
                        Exit For
                    End If
                End If
            Next
            If costCentreID = "" Then
                outError = "Was unable to find Job1 cost centre for jobs in IPayroll: " & Job1 & ". We will try compensate for variable jobs via PowerPlanner" & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, True, False, True, False, False, False, False)
                Write_Timesheet = False : Exit Function
            End If
        End If

        PayCategory = PayrollCategory
        If PayCategory = "" Then
            outError = "There is no pay category for " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, True, False, True, False, False, False, False) & " for " & ColumnNameOrAlias & " in the pay group " & StaffEnt.PayGroup
            Write_Timesheet = False : Exit Function
        End If
        IsLeave = False
        Dim ExportablePayCats As List(Of String) = New List(Of String)
        ' Pay category types that make the hours a leave transaction: the three pgeAwards values
        ' plus seven literal type names.
        ExportablePayCats.AddRange(New String() {pgeAwards.PayCatType, pgeAwards.PayCatTypeLeaveLoading, pgeAwards.PayCatTypeLeavePayout, "Allowances", "Annual Leave", "Sick Leave", "Public Holiday", "Long Service Leave", "Bereavement Leave", "Alternative Leave"})
        ' Matches on Name only, while AddMap also accepts an ID. A category given by ID therefore
        ' resolves in AddMap but is never flagged as leave.
        For pc = 0 To clsPayCats.Count - 1
            If clsPayCats(pc).Name = PayCategory Then
                If ExportablePayCats.Contains(clsPayCats(pc).Type) Then
                    IsLeave = True
                End If
            End If
        Next
        ' The date is the timesheet's calendar day, as derived above. AddMap's result and error
        ' message become this call's result.
        Write_Timesheet = EmpLines(RowID).AddMap(PeriodStartDay.AddDays(DayOffset), PayCategory, IsLeave, Hours, costCentreID, Rate, clsPayCats, outError)
    End Function
    ''' <summary>
    ''' Records the progress callback and the display name. The exporter must call this before
    ''' Finish_Current_Store, which calls ChangeProgress with no null check.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        SiteName = FullSiteName
        Me.ChangeProgress = ChangeProgress
        Return True
    End Function
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As Core.APIDictionaryList(Of String, Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        ' When Success is False, nothing is sent and the method still returns True.
        If Success = True Then
            Dim openPeriods As New List(Of _comodIPayroll.PayrollInfo)
            Dim PeriodStart As Date = If(IsWeekly = True, PeriodEndDate.AddDays(-6), PeriodEndDate.AddDays(-13))

            ' Stops the whole store, with outError set, when the service reports that the period
            ' from PeriodStart to PeriodEndDate cannot be written.
            If _comodIPayroll.CheckCurrentPayrollOpenStatus(Form, openPeriods, PeriodStart, PeriodEndDate, outError) = False Then Return False
            Dim timeshts As New List(Of _comodIPayroll.EmployeeTimesheet)
            For e = 0 To EmpLines.Count - 1
                'Write out a timesheet.
                ChangeProgress(FullSiteName, ((e + 1) / EmpLines.Count) * 100)
                Dim empID As String = ""
                For i = 0 To EmpInfos.Count - 1
                    ' Employees are matched only by exact full name, built as first names, a
                    ' space, then surname. If no loaded employee matches, that employee's hours
                    ' are left out without an error.
                    If EmpLines(e).FullName = EmpInfos(i).employeeInfo.firstNames & " " & EmpInfos(i).employeeInfo.surname Then
                        empID = EmpInfos(i).employeeInfo.employeeId
                        Exit For
                    End If
                Next
                If empID <> "" Then
                    Dim empTS As New _comodIPayroll.EmployeeTimesheet
                    ' Kept in line with the 7-day or 14-day span used for PeriodStart.
                    empTS.daysInPeriod = If(IsWeekly = True, 7, 14)
                    empTS.employeeId = empID
                    empTS.paidToDate = PeriodEndDate.ToString("yyyy-MM-dd")
                    empTS.message = ""
                    empTS.transactions = New List(Of _comodIPayroll.TimesheetTransaction)
                    For m = 0 To EmpLines(e).Map.Count - 1
                        Dim tran As New _comodIPayroll.TimesheetTransaction
                        tran.costCentre = EmpLines(e).Map(m).CostCentre
                        ' Only leave lines carry a date range. Other lines send only the cost
                        ' centre, pay element and quantity.
                        If EmpLines(e).Map(m).IsLeave = True Then
                            tran.leaveFrom = EmpLines(e).Map(m).LeaveFromDate.ToString("yyyy-MM-dd")
                            tran.leaveTo = EmpLines(e).Map(m).LeaveToDate.ToString("yyyy-MM-dd")
                            tran.reason = ""
                        End If
                        tran.payElement = EmpLines(e).Map(m).PayCategory
                        tran.quantity = EmpLines(e).Map(m).Hours
                        empTS.transactions.Add(tran)
                    Next
                    ' Employees with no collected lines are not sent.
                    If empTS.transactions.Count > 0 Then
                        timeshts.Add(empTS)
                    End If
                End If
            Next
            ' All employees of the store go in one CreateEmployeeTimesheets call. Its failure
            ' returns False with outError set, and no call is made when nothing was collected.
            If timeshts.Count > 0 Then
                If _comodIPayroll.CreateEmployeeTimesheets(Form, timeshts, outError) = False Then Return False
            End If
        End If
        Return True
    End Function
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function
    ''' <summary>
    ''' Runs at the start of each store. It clears every per-store list so that data from the
    ''' previous store cannot leak in, finds the company file, configures the service connection and
    ''' loads employees, pay categories and cost centres. It stops at the first failure.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

        Me.IsWeekly = IsWeekly : Me.UserID = UserID : APIPwd = Password
        EmpLines = New List(Of clEmpLines)
        EmpInfos = New List(Of _comodIPayroll.EmployeeInfoExtraDetail)
        clsPayCats = New List(Of Xero.modXero.clsPayCat)
        clsCostCentres = New List(Of _comodIPayroll.CostCentreInfo)

        Dim comFile As String = ""
        If GetCompanyFileForMapping(Form, Mappings, SiteName, comFile) = False Then
            Return False
        Else
            ' SetCompanyInfo reports failure by returning a non-empty message. The last argument
            ' is True when AllocTSToDay is off.
            outError = _comodIPayroll.SetCompanyInfo(SiteName, comFile, Me.UserID, APIPwd, _comodFiles.GlobalSettings.MYOB.AllocTSToDay = False)
            If outError <> "" Then Return False
            If _comodIPayroll.GetEmployees(Form, EmpInfos, outError) = False Then Return False
            If _comodIPayroll.GetPayCats(Form, clsPayCats, outError) = False Then
                Return False
            End If
            If _comodIPayroll.GetCostCentres(Form, clsCostCentres, outError) = False Then
                Return False
            End If
            Return True
        End If
    End Function
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function
    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function
    ''' <summary>
    ''' One entry per department, taken from the parallel job column when RunningParallel is True.
    ''' An empty string is appended as the last item.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As System.Collections.Generic.List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        outResult = New List(Of String)
        For i = 0 To _comodFiles.GarviDex.Departments.Count - 1
            outResult.Add(If(RunningParallel = False, _comodFiles.GarviDex.Departments(i).MYOBJob, _comodFiles.GarviDex.Departments(i).ParallelMYOBJob))
        Next
        outResult.Add("")
        Return True
    End Function
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function
    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details

        outResult = New clDBEmpInfo
        For i = 0 To EmpInfos.Count - 1
            ' Only employees whose first pay rate has the divisor text "1/3809" are listed. The
            ' other pay rates are not examined.
            If EmpInfos(i).employeeInfo IsNot Nothing AndAlso EmpInfos(i).PayRates IsNot Nothing AndAlso EmpInfos(i).PayRates.Count > 0 AndAlso EmpInfos(i).PayRates(0).divisor = "1/3809" Then
                Dim BasePay As Single = 0
                ' If reading the rate throws, BasePay stays 0, and the flag argument BasePay > 0
                ' is then False.
                Try
                    BasePay = EmpInfos(i).PayRates(0).hourlyRate
                Catch ex As Exception
                End Try
                outResult.Add(EmpInfos(i).employeeInfo.id, EmpInfos(i).employeeInfo.surname, EmpInfos(i).employeeInfo.firstNames,
                              False, BasePay, "", BasePay > 0, 0, _comodFiles.GarviDex.FortnightlyTimesheet, "", "", False)
            End If
        Next

        Return True


    End Function
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub
    ''' <summary>
    ''' Updates the first employee whose id equals RecordID. Nothing is sent when the first pay
    ''' rate's divisor differs or Wages(0) already equals Rate. Otherwise the rounded rate is
    ''' written into the cached EmpInfos and sent to the service, and a failed update returns False.
    ''' An unknown RecordID returns True.
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record

        For i = 0 To EmpInfos.Count - 1
            If EmpInfos(i).employeeInfo.id = EmpInf.RecordID Then
                If EmpInfos(i).PayRates IsNot Nothing AndAlso EmpInfos(i).PayRates(0).divisor = "1/3809" Then
                    If EmpInf.Wages(0).CurrentRate = Rate Then Exit For
                    ' Rounded to 4 decimal places, so 25.123456 becomes 25.1235. The cached copy
                    ' is updated before the service call, so it still holds the new value if the
                    ' call fails.
                    EmpInfos(i).PayRates(0).hourlyRate = Math.Round(Rate, 4)
                    Dim update As New _comodIPayroll.PayRateUpdate
                    update.employeeId = EmpInfos(i).PayRates(0).employeeId
                    update.code = EmpInfos(i).PayRates(0).code
                    update.divisor = EmpInfos(i).PayRates(0).divisor
                    update.rate = CStr(EmpInfos(i).PayRates(0).hourlyRate.Value)
                    update.payScale = ""
                    If _comodIPayroll.UpdateEmployeePayRate(Form, update, outError) = False Then
                        Return False
                    End If
                End If
                Exit For
            End If
        Next
        Return True
    End Function
    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub
    ''' <summary>
    ''' The department mapping column is titled "Allowance", and departments may be mapped to codes.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Allowance"
    End Function
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return True
    End Function
    ''' <summary>
    ''' Disables the form and shows a wait cursor while it reloads the pay categories, restoring
    ''' both on every path. outPayCats is replaced only when the company file and connection
    ''' resolve. A failed load is shown in a message box and returns False.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Form.Enabled = False
        Form.UseWaitCursor = True
        ' Stored in the fields, so a later RefreshAccrualsList call reuses these credentials.
        Me.UserID = UserID : APIPwd = Password
        Dim outError As String = "" : Dim FullSiteName As String = ""
        Dim Refreshed As Boolean = False
        If GetCompanyFileForMapping(Form, Mappings, SiteName, FullSiteName) Then
            outError = _comodIPayroll.SetCompanyInfo(SiteName, FullSiteName, Me.UserID, APIPwd, _comodFiles.GlobalSettings.MYOB.AllocTSToDay = False)
            If outError = "" Then
                outPayCats = New List(Of Xero.modXero.clsPayCat)
                If _comodIPayroll.GetPayCats(Form, outPayCats, outError) Then
                    Refreshed = True
                Else
                    MessageBox.Show(Form, outError, "Pay Codes Error")
                End If
            End If
        End If
        Form.UseWaitCursor = False
        Form.Enabled = True
        Return Refreshed
    End Function
    ''' <summary>
    ''' Resolves a company file in one of three ways. When MYOBBySite is set, it uses the file
    ''' mapped to SiteName. When batches are off, it uses the first mapped file. Otherwise it uses
    ''' the first mapped file whose site shares SiteName's PayGroupBatch. Each failure shows a
    ''' message box and returns False, leaving outCoFile unchanged or empty.
    ''' </summary>
    Public Function GetCompanyFileForMapping(ByVal Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outCoFile As String) As Boolean
        Dim myMyob As clGlobalSettings.MyobSettings : Dim iCoFile As Integer
        Dim FoundSiteName As Boolean = False : Dim BatchToFind As String : Dim siteNumber As Integer : Dim coFileSiteNumber As Integer : Dim coFileMnojumber As Integer
        myMyob = Mappings
        If _comodFiles.GarviDex.MYOBBySite = False Then GoTo STORE_SWITCH_BY_BATCH_NAME_TESTS
        iCoFile = myMyob.IndexOfCompanyFile(SiteName)
        If iCoFile = -1 Then
            MessageBox.Show(Form, "Internal Error: This store has been unmapped to the company file. Please run the mappings again.")
            GetCompanyFileForMapping = False : Exit Function
        Else
            outCoFile = myMyob.CompanyFiles(iCoFile).CompanyFile
        End If
        If outCoFile = "" Then
            MessageBox.Show(Form, "The store " & _comodFiles.GarviDex.GetFullSiteName(myMyob.CompanyFiles(iCoFile).SiteName) & " is set to an empty company file.")
            GetCompanyFileForMapping = False : Exit Function
        End If
        myMyob = Nothing
        GetCompanyFileForMapping = True : Exit Function
STORE_SWITCH_BY_BATCH_NAME_TESTS:
        ' Batch matching needs both UsePayGroupBatches and MYOBByBatch. If either is off, the
        ' first company file is used for every site.
        If _comodFiles.GarviDex.UsePayGroupBatches = False OrElse _comodFiles.GarviDex.MYOBByBatch = False Then
            If myMyob.CompanyFiles.Count = 0 Then
                MessageBox.Show(Form, "There is no Pay Group specified")
                GetCompanyFileForMapping = False : Exit Function
            End If
            If myMyob.CompanyFiles(0).CompanyFile = "" Then
                MessageBox.Show(Form, "Store " & _comodFiles.GarviDex.GetFullSiteName(myMyob.CompanyFiles(0).SiteName) & " is set to an empty company file.")
                GetCompanyFileForMapping = False : Exit Function
            End If
            outCoFile = myMyob.CompanyFiles(0).CompanyFile
        Else
            siteNumber = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
            If siteNumber = -1 Then
                MessageBox.Show(Form, "The " & SiteName & " store is missing from the mappings specified by the user. Please run the mappings again.")
                GetCompanyFileForMapping = False : Exit Function
            End If
            FoundSiteName = False
            BatchToFind = _comodFiles.GarviDex.Sites(siteNumber).PayGroupBatch
            ' Example: if SiteName's batch is "North" and the mapped files belong to sites in
            ' batches "South" then "North", the second file is returned. An unmapped site in the
            ' list stops the search with an error, even when a later file would match.
            For coFileMnojumber = 0 To myMyob.CompanyFiles.Count - 1
                coFileSiteNumber = _comodFiles.GarviDex.Sites.IndexOf(myMyob.CompanyFiles(coFileMnojumber).SiteName)
                If coFileSiteNumber = -1 Then
                    MessageBox.Show(Form, "This " & myMyob.CompanyFiles(coFileMnojumber).SiteName & " store is missing from the mappings specified by the user. Please run the mappings again.")
                    GetCompanyFileForMapping = False : Exit Function
                End If
                If _comodFiles.GarviDex.Sites(coFileSiteNumber).PayGroupBatch = BatchToFind Then
                    outCoFile = myMyob.CompanyFiles(coFileMnojumber).CompanyFile
                    If outCoFile = "" Then
                        MessageBox.Show(Form, "Store " & _comodFiles.GarviDex.GetFullSiteName(myMyob.CompanyFiles(coFileMnojumber).SiteName) & " is set to an empty company file.")
                        GetCompanyFileForMapping = False : Exit Function
                    End If
                    FoundSiteName = True
                    Exit For
                End If
            Next
            If FoundSiteName = False Then
                MessageBox.Show(Form, "The company file for pay group batch " & BatchToFind & " store is missing from the mappings specified by the user. Please run the mappings again.")
                GetCompanyFileForMapping = False : Exit Function
            End If
        End If
        myMyob = Nothing
        GetCompanyFileForMapping = True
    End Function
    ''' <summary>
    ''' Pay categories are chosen from a fixed list, not typed as free text, and may be mapped per
    ''' staff member.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = False
        Pluralised = "Pay Categories"
        Return "Pay Category"
    End Function
    ''' <summary>
    ''' Gives the button label; the text depends on whether a part period is being exported.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "Pre-Populate IPayroll From Variance Df"
        Else
            Return "Pre-Populate IPayroll From PowerPlanner"
        End If
    End Function
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "CSV"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' Uses the UserID and APIPwd stored by an earlier Start_Next_Store or
    ''' RefreshTimesheetColumnCodeList call, then fills outAccruals with the leave categories. Every
    ''' failure jumps to RETURN_FALSE, so the form is re-enabled on all paths.
    ''' </summary>
    Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Form.Enabled = False : Form.UseWaitCursor = True : Dim outError As String = "" : Dim FullCoFile As String = ""
        If GetCompanyFileForMapping(Form, Mappings, SiteName, FullCoFile) = False Then GoTo RETURN_FALSE
        outError = _comodIPayroll.SetCompanyInfo(SiteName, FullCoFile, UserID, APIPwd, _comodFiles.GlobalSettings.MYOB.AllocTSToDay = False)
        If outError <> "" Then GoTo RETURN_FALSE
        ' Only this failure shows a message box. Company-file failures have already shown their
        ' own message, and a SetCompanyInfo error returns without one.
        If _comodIPayroll.GetLeaveCategories(Form, outAccruals, outError) = False Then
            MessageBox.Show(Form, outError, "Pay Codes Error")
            GoTo RETURN_FALSE
        End If
        Form.UseWaitCursor = False : Form.Enabled = True

        RefreshAccrualsList = True : Exit Function

RETURN_FALSE:
        Form.UseWaitCursor = False : Form.Enabled = True
        Return False

    End Function

    ''' <summary>
    ''' The awards page's pay-category type names that count as leave in Write_Timesheet. They are
    ''' hidden texts and are not rebuilt: they stay empty.
    ''' </summary>
    Private NotInheritable Class pgeAwards
        Public Shared ReadOnly PayCatType As String = String.Empty
        Public Shared ReadOnly PayCatTypeLeaveLoading As String = String.Empty
        Public Shared ReadOnly PayCatTypeLeavePayout As String = String.Empty
    End Class

End Class
End Namespace

' Connects the payroll exporter to a QuickBooks company file through a QBFC session manager and
' turns the exporter's calls into qbXML request sets. Start_Next_Store opens a connection and
' session on the store's file and records the site name in GUID. The read methods then query wage
' items, employees or time entries on that session and copy the first response's list into the
' exporter's own collections. The write methods send each employee change or time entry as soon as
' it is built. Finish_Current_Store, which the rollback routine also calls, ends and drops the
' session. RefreshTimesheetColumnCodeList opens and closes its own session outside that sequence.
Imports ObsaTo

Namespace WelroDex
''' <summary>
''' Holds at most one QBFC session at a time. Every request-sending method except
''' RefreshTimesheetColumnCodeList needs Start_Next_Store to have run first; otherwise Session is
''' Nothing, the call throws inside its Try, and the method returns False with a message.
''' </summary>
Public Class clDB_Quickbooks
   Implements PayrollExporter.IAppInfo

   ''' <summary>
   ''' Stored by Initialise. It is the owner of the error box in RefreshTimesheetColumnCodeList, so
   ''' that box uses whatever form Initialise last stored, not that method's own Form argument.
   ''' </summary>
   Private frm As Form
   ''' <summary>
   ''' Site name of the current store, set by Start_Next_Store and RefreshTimesheetColumnCodeList.
   ''' Write_Timesheet uses it to find this store's company-file entry in Mappings.
   ''' </summary>
   Private GUID As String
   Private Session As Interop.QBFC10.QBSessionManager
   ''' <summary>
   ''' Shared by the three query methods, and each of them replaces it with a new set before
   ''' appending its query. A set therefore never carries a request from an earlier read.
   ''' </summary>
   Private RosterSet As Interop.QBFC10.IMsgSetRequest
   ''' <summary>
   ''' Rebuilt for every entry in Write_Timesheet, so a failed add does not carry over into the next
   ''' call.
   ''' </summary>
   Private CreateClockingsTranxSet As Interop.QBFC10.IMsgSetRequest
   ''' <summary>
   ''' Set to Nothing after every send in Write_Staff_Record, so between calls it is normally empty.
   ''' </summary>
   Private CreateEmployeesSet As Interop.QBFC10.IMsgSetRequest
   ''' <summary>
   ''' Reset to an empty list when Read_Staff_Details starts and given that method's result only
   ''' when the read succeeds.
   ''' </summary>
   Private mstfrBaseHourlyName As clDBEmpInfo

   ''' <summary>
   ''' Nothing connects here. The session and request sets stay Nothing until Start_Next_Store runs.
   ''' </summary>
   Public Sub New()
      MyBase.New()

      GUID = ""
      Session = Nothing
      RosterSet = Nothing
      CreateClockingsTranxSet = Nothing
      CreateEmployeesSet = Nothing

      mstfrBaseHourlyName = New clDBEmpInfo
   End Sub

   ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
      Get
         Return "QuickBooks"
      End Get
   End Property

   Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
      Return True
   End Function

   ''' <summary>
   ''' Only the form is kept. The mappings, path and period end date are ignored, and the result is
   ''' always True.
   ''' </summary>
   Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        frm = Form

        Return True
   End Function

   ''' <summary>
   ''' Each request set is sent to QuickBooks as soon as it is built, so this method,
   ''' Commit_Transaction and the rollback routine have nothing to group or undo.
   ''' </summary>
   Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
      Return True
   End Function

    ''' <summary>
    ''' Closes the session opened by Start_Next_Store so that the next store gets a new one. Every
    ''' parameter is ignored.
    ''' </summary>
    Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As Core.APIDictionaryList(Of String, Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
      ' Errors are discarded and the result is always True.
      If Session IsNot Nothing Then
         EndSessionQuietly()
         Try
            ' Clearing the field makes any later call skip the close, including the call made by
            ' the rollback routine.
            Session = Nothing
         Catch
         End Try
      End If

      Return True
   End Function

   ''' <summary>
   ''' Each step has its own Try, so a failed EndSession still closes the connection. Errors are
   ''' discarded. Session must not be Nothing.
   ''' </summary>
   Private Sub EndSessionQuietly()
      Try
         Session.EndSession()
      Catch
      End Try
      Try
         Session.CloseConnection()
      Catch
      End Try
   End Sub

   Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
      Return True
   End Function

    ''' <summary>
    ''' Clears the pending request sets, then opens a connection and a session on FileName. A
    ''' session left from an earlier store is replaced here without EndSession, so
    ''' Finish_Current_Store must run between stores. GUID is set before the connection attempt, so
    ''' it holds the new site name even if opening fails.
    ''' </summary>
    Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
      Try
         GUID = SiteName
         RosterSet = Nothing
         CreateClockingsTranxSet = Nothing
         CreateEmployeesSet = Nothing

         Session = New Interop.QBFC10.QBSessionManager
         Session.OpenConnection("", "")
         Session.BeginSession(FileName, Interop.QBFC10.ENOpenMode.omDontCare)
      Catch ex As Exception
         ' The message comes from eGetClassMethodDesc, so it carries that method's prefix and no
         ' stack trace.
         outError = eGetClassMethodDesc(ex)
         Return False
      End Try

      Return True
   End Function

   ''' <summary>
   ''' No base hourly item is read from QuickBooks. The result is empty and the call always
   ''' succeeds.
   ''' </summary>
   Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
      outResult = ""
      Return True
   End Function

   ''' <summary>
   ''' Queries time-tracking entries for one pay period and keeps only those whose employee ListID
   ''' is in CurrentStaff. Each kept entry becomes an hours line under that person's last and first
   ''' name and the entry's wage item.
   ''' </summary>
   Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
      Dim ReadLastSet As Interop.QBFC10.IMsgSetResponse
      Dim ReadLastResponseList As Interop.QBFC10.IResponseList
      Dim ReadLastResponse As Interop.QBFC10.IResponse
      Dim Response As Interop.QBFC10.ITimeTrackingRetList
      Dim ListCount As Integer
      Dim i As Integer, iStaff As Integer
      Dim item As Interop.QBFC10.ITimeTrackingRet
      Dim hours As Short, minutes As Short, seconds As Short, sHours As Single

      Try
         ' Every request set in this class is created with the same arguments: the US edition and
         ' qbXML version 2.0.
         RosterSet = Session.CreateMsgSetRequest("US", 2, 0)
         Dim TimeQuery As Interop.QBFC10.ITimeTrackingQuery = RosterSet.AppendTimeTrackingQueryRq()
         TimeQuery.ORTimeTrackingTxnQuery.TimeTrackingTxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(StartDate)
         ' Both ends of the date range are inclusive. A fortnightly timesheet covers StartDate
         ' plus 13 days, which is 14 days. Otherwise the range is StartDate plus 6 days, which is
         ' 7 days.
         TimeQuery.ORTimeTrackingTxnQuery.TimeTrackingTxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(StartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)))

         ' The Do…Loop While False body runs once. Each Exit Do skips the rest of the processing
         ' when part of the response is missing, and the method still returns True with an empty
         ' result.
         Do
            ReadLastSet = Session.DoRequests(RosterSet)
            ' The result is created after the request is sent, so every early exit still hands
            ' back an empty list rather than Nothing.
            outResult = New clDBTSInfo
            If ReadLastSet Is Nothing Then
               Exit Do
            End If
            ReadLastResponseList = ReadLastSet.ResponseList
            If ReadLastResponseList Is Nothing Then
               Exit Do
            End If
            ' Only the first response is read, because the set holds a single query.
            ReadLastResponse = ReadLastResponseList.GetAt(0)
            'Exit if there was nothing found
            If ReadLastResponse.StatusCode < 0 Then
               Exit Do
            End If
            If ReadLastResponse.Detail Is Nothing Then
               Exit Do
            End If
            If ReadLastResponse.Type.GetValue() <> Interop.QBFC10.ENResponseType.rtTimeTrackingQueryRs Then
               Exit Do
            End If

            Response = ReadLastResponse.Detail
            If Response Is Nothing Then
               Exit Do
            End If

            ListCount = Response.Count - 1
            For i = 0 To ListCount
               item = Response.GetAt(i)

               ' Entries for people who are not in CurrentStaff are dropped without error.
               iStaff = CurrentStaff.IndexOf(item.EntityRef.ListID.GetValue)
               If iStaff = -1 Then
                  Continue For
               End If

               Dim bIsNegative As Boolean = False
               item.Duration.GetValue(hours, minutes, seconds, bIsNegative)

               ' The "/" operator divides as floating point, so 7 h 45 min 18 s gives 7 + 0.75 +
               ' 0.005 = 7.755 hours.
               sHours = hours + (minutes / 60) + (seconds / 3600)

               ' Each time entry makes its own Add call. Whether several entries for the same
               ' person and wage item are combined is left to clDBTSInfo.Add.
               outResult.Add(CurrentStaff(iStaff).LastName,
                  CurrentStaff(iStaff).FirstName,
                  item.PayrollItemWageRef.FullName.GetValue(),
                  sHours)
            Next
         Loop While False

      Catch ex As Exception
         outError = eGetClassMethodDesc(ex)
         Return False
      End Try

      Return True
   End Function

   ''' <summary>
   ''' Returns True without touching outResult, so the caller's list stays as it was passed in.
   ''' </summary>
   Function Read_Jobs(ByRef outResult As System.Collections.Generic.List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
      Return True
   End Function

   ''' <summary>
   ''' Reads the employee list and adds one entry for each earnings line of each employee. An
   ''' employee with no earnings data gets a single entry with a zero rate. An employee without
   ''' payroll information stops the whole read with an error.
   ''' </summary>
   Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
      Dim ReadLastSet As Interop.QBFC10.IMsgSetResponse
      Dim ReadLastResponseList As Interop.QBFC10.IResponseList
      Dim ReadLastResponse As Interop.QBFC10.IResponse
      Dim Response As Interop.QBFC10.IEmployeeRetList
      Dim ListCount As Integer
      Dim i As Integer
      Dim item As Interop.QBFC10.IEmployeeRet
      Dim count As Integer
      Dim hourlyRate As Single
      Dim payItm As String
      Dim tmpRate As Object

      Try
         ' Cleared first so that a failed read leaves this field empty rather than holding an
         ' older list.
         mstfrBaseHourlyName = New clDBEmpInfo

         RosterSet = Session.CreateMsgSetRequest("US", 2, 0)
         ' No filter is set on the employee query.
         RosterSet.AppendEmployeeQueryRq()

         Do
            ReadLastSet = Session.DoRequests(RosterSet)
            outResult = New clDBEmpInfo
            If ReadLastSet Is Nothing Then
               Exit Do
            End If
            ReadLastResponseList = ReadLastSet.ResponseList
            If ReadLastResponseList Is Nothing Then
               Exit Do
            End If
            ReadLastResponse = ReadLastResponseList.GetAt(0)
            'Exit if there was nothing found
            If ReadLastResponse.StatusCode < 0 Then
               Exit Do
            End If
            If ReadLastResponse.Detail Is Nothing Then
               Exit Do
            End If
            If ReadLastResponse.Type.GetValue() <> Interop.QBFC10.ENResponseType.rtEmployeeQueryRs Then
               Exit Do
            End If

            Response = ReadLastResponse.Detail
            If Response Is Nothing Then
               Exit Do
            End If

            ListCount = Response.Count - 1
            For i = 0 To ListCount
               item = Response.GetAt(i)

               If item.EmployeePayrollInfo Is Nothing Then
                  outError = "Payroll information does not exist for employee " & item.Name.GetValue & "."
                  ' Returning here keeps the entries added so far in outResult, but
                  ' mstfrBaseHourlyName is not updated.
                  Return False
               End If

               If item.EmployeePayrollInfo.OREarnings Is Nothing Then
                  ' The fourth argument is the inverse of IsActive, and a missing IsActive gives
                  ' False. The pay-period argument is True only for ppWeekly; a missing PayPeriod
                  ' gives False.
                  outResult.Add(If(item.ListID Is Nothing, "", item.ListID.GetValue),
                     If(item.LastName Is Nothing, "", item.LastName.GetValue),
                     If(item.FirstName Is Nothing, "", item.FirstName.GetValue),
                     If(item.IsActive Is Nothing, False, Not item.IsActive.GetValue),
                     0, "", True, 0,
                     If(item.EmployeePayrollInfo.PayPeriod Is Nothing, False, item.EmployeePayrollInfo.PayPeriod.GetValue() = Interop.QBFC10.ENPayPeriod.ppWeekly),
                     "",
                     If(item.EditSequence Is Nothing, "", item.EditSequence.GetValue()),
                     False)
                  Continue For
               End If

               ' Here the earnings object exists but its list is missing, so the employee gets no
               ' entry at all, unlike the case just above.
               If item.EmployeePayrollInfo.OREarnings.EarningsList Is Nothing Then
                  Continue For
               End If

               ' One entry per earnings line, so an employee with two wage items appears twice
               ' with the same ID, each time with its own item and rate.
               For count = 0 To item.EmployeePayrollInfo.OREarnings.EarningsList.Count - 1
                  payItm = ""
                  If Not item.EmployeePayrollInfo.OREarnings.EarningsList.GetAt(count).PayrollItemWageRef Is Nothing Then
                     If Not item.EmployeePayrollInfo.OREarnings.EarningsList.GetAt(count).PayrollItemWageRef.FullName Is Nothing Then
                        payItm = item.EmployeePayrollInfo.OREarnings.EarningsList.GetAt(count).PayrollItemWageRef.FullName.GetValue()
                     End If
                  End If

                  tmpRate = item.EmployeePayrollInfo.OREarnings.EarningsList.GetAt(count).ORRate
                  ' tmpRate is typed Object, so Rate is looked up at run time. A missing ORRate or
                  ' a missing Rate both give 0.
                  hourlyRate = CSng(If(tmpRate Is Nothing, 0, If(tmpRate.Rate Is Nothing, 0, tmpRate.Rate.GetValue())))

                  Dim nextID As String = If(item.ListID Is Nothing, "", item.ListID.GetValue)
                  Dim nextLast As String = If(item.LastName Is Nothing, "", item.LastName.GetValue)
                  Dim nextFirst As String = If(item.FirstName Is Nothing, "", item.FirstName.GetValue)
                  Dim nextIsActive As Boolean = If(item.IsActive Is Nothing, True, item.IsActive.GetValue)
                  Dim nextIsWeekly As Boolean = If(item.EmployeePayrollInfo.PayPeriod Is Nothing, False, item.EmployeePayrollInfo.PayPeriod.GetValue() = Interop.QBFC10.ENPayPeriod.ppWeekly)
                  Dim nextEditSeq As String = If(item.EditSequence Is Nothing, "", item.EditSequence.GetValue())

                  outResult.Add(nextID, nextLast, nextFirst, Not nextIsActive, hourlyRate, payItm, True, 0, nextIsWeekly, "", nextEditSeq, False)
               Next
            Next
         Loop While False

      Catch ex As Exception
         outError = eGetClassMethodDesc(ex)
         Return False
      End Try

      ' Reached only when the read succeeds.
      mstfrBaseHourlyName = outResult

      Return True
   End Function

   ''' <summary>
   ''' Nothing needs undoing, because every request was sent as soon as it was built. This only ends
   ''' the session, passing placeholder arguments that Finish_Current_Store ignores.
   ''' </summary>
   Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
        Finish_Current_Store(SiteName, FullSiteName, False, Nothing, Nothing, Nothing, False, False, New clDepartments, New Core.APIDictionaryList(Of String, Core.Allowance), "")
   End Sub

   ''' <summary>
   ''' Sends one employee-modify request for the record ID. It turns on using time data to create
   ''' paychecks and lists one earnings line for each wage. The edit sequence must be the one last
   ''' read from QuickBooks, because qbXML uses it to reject changes made against an outdated
   ''' record.
   ''' </summary>
   Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As System.Collections.Generic.List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
      Dim UpdateStaff As Interop.QBFC10.IEmployeeMod

      Try
         ' In individual mode each call gets its own request set. Otherwise the set is also
         ' cleared after each send, so each call sends only its own mod.
         If Mappings.CreateXeroEntriesIndividually Then
            CreateEmployeesSet = Nothing
         End If

         If CreateEmployeesSet Is Nothing Then
            CreateEmployeesSet = Session.CreateMsgSetRequest("US", 2, 0)
         End If
         ' Sets OnError to stop at the first failing request. The set holds only this one request.
         CreateEmployeesSet.Attributes.OnError = Interop.QBFC10.ENRqOnError.roeStop

         UpdateStaff = CreateEmployeesSet.AppendEmployeeModRq

         UpdateStaff.ListID.SetValue(EmpInf.RecordID)
         UpdateStaff.EmployeePayrollInfoMod.IsUsingTimeDataToCreatePaychecks.SetValue(True)
         UpdateStaff.EditSequence.SetValue(EmpInf.EditSequence)
         'Must have pay item because is auto calculating their wage
         For i As Integer = 0 To EmpInf.Wages.Count - 1
            Dim nextWage As Interop.QBFC10.IEarnings
            nextWage = UpdateStaff.EmployeePayrollInfoMod.OREarnings.EarningsList.Append
            nextWage.PayrollItemWageRef.FullName.SetValue(EmpInf.Wages(i).WageName)
            ' A new rate is sent only when it has been set and the wage is not in SalaryItems,
            ' which Read_Salary_Wage_Items fills. Salary items keep their current rate. The
            ' "#0.00" format rounds to two places, so 23.456 becomes "23.46".
            If EmpInf.Wages(i).NewRateSet AndAlso Not SalaryItems.Contains(EmpInf.Wages(i).WageName) Then
               nextWage.ORRate.Rate.SetValue(Format(EmpInf.Wages(i).NewRate, "#0.00"))
            Else
               nextWage.ORRate.Rate.SetValue(Format(EmpInf.Wages(i).CurrentRate, "#0.00"))
            End If
         Next

         Session.DoRequests(CreateEmployeesSet)
         CreateEmployeesSet = Nothing

      Catch ex As Exception
         outError = eGetClassMethodDesc(ex)
         Return False
      End Try

      Return True
   End Function

   ''' <summary>
   ''' Adds one time-tracking entry for EmpRecID on timesheetDate when Hours is positive. When Hours
   ''' is zero or negative, nothing is sent and the call returns True. The request is shaped only by
   ''' Mappings, EmpRecID, PayrollCategory, timesheetDate, Hours, Job1 and the two registration
   ''' strings.
   ''' </summary>
   Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, StaffEnt As Core.StaffListItem, payDetUse As Core.PayDetails, ByVal Rate As Single, Multiplier As Single, FixedRate As Single,
      ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, _
      ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, _
      ByVal PayrollCodeFromBackEnd As String, _
      ByVal Department As String, ByVal Allowance As String, _
      Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
      Dim bAllow As Boolean
      Dim tranx As Interop.QBFC10.ITimeTrackingAdd
      Dim QuerySet As Interop.QBFC10.IMsgSetRequest
      Dim tmpResp As Interop.QBFC10.IMsgSetResponse
      Try
         Dim iIndex As Integer = Mappings.IndexOfCompanyFile(GUID)
         ' Select Case True takes the first case that is true. A department or role mapping allows
         ' a job. Otherwise a job is allowed only when this site's company-file entry has a
         ' non-blank JobNumber. A site with no entry never allows one.
         Select Case True
            Case Mappings.ByDepartment
               bAllow = True
            Case Mappings.ByRole
               bAllow = True
            Case iIndex <> -1
               bAllow = Mappings.CompanyFiles(iIndex).JobNumber <> ""
            Case Else
               bAllow = False
         End Select
         If Hours > 0 Then
            If bAllow AndAlso Job1 <> "" Then
               QuerySet = Session.CreateMsgSetRequest("US", 2, 0)
               If Mappings.CreateXeroEntriesIndividually Then
                  If Mappings.PromptCred Then
                     QuerySet.AppendCustomerQueryRq()
                  Else
                     QuerySet.AppendClassQueryRq()
                  End If

                  ' The whole customer or class list is fetched again for every timesheet entry
                  ' that is checked.
                  tmpResp = Session.DoRequests(QuerySet)

                  ' AddNewCustomer only searches the returned list; nothing is created in
                  ' QuickBooks.
                  If Not AddNewCustomer(tmpResp, Mappings, Job1) Then
                     outError = "QuickBooks error: Customer """ & Job1 & """ not found in list provided by QuickBooks."
                     Return False
                  End If
               End If
            End If

            CreateClockingsTranxSet = Session.CreateMsgSetRequest("US", 2, 0)
            CreateClockingsTranxSet.Attributes.OnError = Interop.QBFC10.ENRqOnError.roeStop
            tranx = CreateClockingsTranxSet.AppendTimeTrackingAddRq
            tranx.TxnDate.SetValue(timesheetDate)
            tranx.EntityRef.ListID.SetValue(EmpRecID)
            ' The note records the export time in 24-hour HH:mm format, the assembly name, the
            ' licensee and the store.
            tranx.Notes.SetValue("Timesheet: " & Format(Now, "HH:mm") & " " & My.Application.Info.AssemblyName & " by " & RegisteredLicensee & " at " & RegisteredStore & ".")
            Dim sMinutes, sSeconds As Single
            ' Hours is converted to rounded total seconds, then split into hours, minutes and
            ' seconds for the Duration field. For example, 7.755 hours gives 27918 seconds, so
            ' the entry is 7:45:18.
            Dim lTotalSeconds As Long = CLng(Math.Round(CDbl(Hours) * 3600, 0, MidpointRounding.AwayFromZero))
            sMinutes = (lTotalSeconds Mod 3600) \ 60
            sSeconds = lTotalSeconds Mod 60
            ' Hours is already known to be positive, so the sign flag is always False. A total
            ' above 32767 hours overflows CShort, and the exception is caught below.
            tranx.Duration.SetValue(CShort(lTotalSeconds \ 3600), CShort(sMinutes), CShort(sSeconds), False)
            tranx.IsBillable.SetValue(False)
            ' With no allowed job, the entry is added without a customer or class reference.
            If bAllow AndAlso Job1 <> "" Then
               If Mappings.PromptCred Then
                  tranx.CustomerRef.FullName.SetValue(Job1.ToString)
               Else
                  tranx.ClassRef.FullName.SetValue(Job1.ToString)
               End If
            End If
            tranx.PayrollItemWageRef.FullName.SetValue(PayrollCategory)

            tmpResp = Session.DoRequests(CreateClockingsTranxSet)
            If tmpResp IsNot Nothing AndAlso tmpResp.ResponseList IsNot Nothing AndAlso tmpResp.ResponseList.Count > 0 Then
               ' Only the first response is checked, because the set holds one add request. A
               ' severity other than "Error" counts as success.
               If tmpResp.ResponseList.GetAt(0).StatusSeverity = "Error" Then
                  outError = "QuickBooks error: " & tmpResp.ResponseList.GetAt(0).StatusMessage
                  Return False
               End If
            End If
         End If

      Catch ex As Exception
         outError = eGetClassMethodDesc(ex)
         Return False
      End Try

      Return True
   End Function

   ''' <summary>
   ''' Returns True only when Job matches the full name of an entry in the class list, or in the
   ''' customer list when PromptCred is set. A missing response, a failed status or a response of
   ''' the wrong type gives False.
   ''' </summary>
   Private Function AddNewCustomer(RespSet As Interop.QBFC10.IMsgSetResponse, Mappings As clGlobalSettings.MyobSettings, Job As String) As Boolean

      Dim ReadLastResponseList As Interop.QBFC10.IResponseList
      Dim ReadLastResponse As Interop.QBFC10.IResponse

      Dim Response As Interop.QBFC10.IClassRetList
      Dim ListCount As Integer

      Dim CustomerResponse As Interop.QBFC10.ICustomerRetList
      Dim Customer As Interop.QBFC10.ICustomerRet
      Dim iCustomerList As Integer
      Dim sCustomer As String

      If RespSet Is Nothing Then
         Return False
      End If
      ReadLastResponseList = RespSet.ResponseList
      If ReadLastResponseList Is Nothing Then
         Return False
      End If

      ReadLastResponse = ReadLastResponseList.GetAt(0)

      'Exit if there was nothing found
      If ReadLastResponse.StatusCode < 0 Then
         Return False
      End If
      If ReadLastResponse.Detail Is Nothing Then
         Return False
      End If

      ' The expected response type follows PromptCred, which mirrors the query Write_Timesheet
      ' chose with the same flag.
      If Not Mappings.PromptCred Then
         If ReadLastResponse.Type.GetValue() <> Interop.QBFC10.ENResponseType.rtClassQueryRs Then
            Return False
         End If

         Response = ReadLastResponse.Detail
         If Response Is Nothing Then
            Return False
         End If

         ListCount = Response.Count - 1
         For iCustomerList = 0 To ListCount
            ' In the class branch, a class without a FullName throws here. The exception reaches
            ' Write_Timesheet's Catch, and that entry fails.
            If Response.GetAt(iCustomerList).FullName.GetValue().ToString <> Job Then
               Continue For
            End If
            Return True
         Next

      Else
         If ReadLastResponse.Type.GetValue() <> Interop.QBFC10.ENResponseType.rtCustomerQueryRs Then
            Return False
         End If

         CustomerResponse = ReadLastResponse.Detail
         If CustomerResponse Is Nothing Then
            Return False
         End If

         ListCount = CustomerResponse.Count - 1
         For iCustomerList = 0 To ListCount
            Customer = CustomerResponse.GetAt(iCustomerList)
            sCustomer = ""
            ' A customer whose name cannot be read keeps sCustomer empty and does not match a real
            ' job name.
            Try
               sCustomer = Customer.FullName.GetValue.ToString
            Catch
            End Try
            If sCustomer = Job Then
               Return True
            End If
         Next
      End If

      Return False
   End Function

   ''' <summary>
   ''' blnDevMode is ignored. The text is always the fixed prefix plus the exception message.
   ''' </summary>
   Private Function eGetClassMethodDesc(ex As Exception, Optional blnDevMode As Boolean = False) As String
      Return "Quickbooks Error: " & ex.Message
   End Function

   ''' <summary>
   ''' Collects the names of active wage items whose type is salary, commission, tips or direct
   ''' deposit. Write_Staff_Record leaves the rates of these items unchanged.
   ''' </summary>
   Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Dim ReadLastSet As Interop.QBFC10.IMsgSetResponse
        Dim ReadLastResponseList As Interop.QBFC10.IResponseList
        Dim ReadLastResponse As Interop.QBFC10.IResponse
        Dim Response As Interop.QBFC10.IPayrollItemWageRetList
        Dim ListCount As Integer, iWage As Integer
        Dim wage As Interop.QBFC10.IPayrollItemWageRet
        Dim wageType As Interop.QBFC10.ENWageType

        ' Created before the Try, so the caller gets an empty list rather than Nothing even when
        ' the query fails.
        outSalaryItems = New List(Of String)

        Try
            RosterSet = Session.CreateMsgSetRequest("US", 2, 0)

            RosterSet.AppendPayrollItemWageQueryRq()

            Do
                ReadLastSet = Session.DoRequests(RosterSet)
                If ReadLastSet Is Nothing Then
                    Exit Do
                End If
                ReadLastResponseList = ReadLastSet.ResponseList
                If ReadLastResponseList Is Nothing Then
                    Exit Do
                End If
                ReadLastResponse = ReadLastResponseList.GetAt(0)
                'Exit if there was nothing found
                If ReadLastResponse.StatusCode < 0 Then
                    Exit Do
                End If
                If ReadLastResponse.Detail Is Nothing Then
                    Exit Do
                End If
                If ReadLastResponse.Type.GetValue() <> Interop.QBFC10.ENResponseType.rtPayrollItemWageQueryRs Then
                    Exit Do
                End If

                Response = ReadLastResponse.Detail
                If Response Is Nothing Then
                    Exit Do
                End If

                ListCount = Response.Count - 1
                For iWage = 0 To ListCount
                    wage = Response.GetAt(iWage)

                    'Skip wages which are inactive
                    If wage.IsActive.GetValue = False Then
                        Continue For
                    End If

                    wageType = wage.WageType.GetValue
                    ' The empty Case bodies keep the item, and any other wage type is skipped by
                    ' Case Else.
                    Select Case wageType
                        Case Interop.QBFC10.ENWageType.wtSalary
                        Case Interop.QBFC10.ENWageType.wtCommission, Interop.QBFC10.ENWageType.wtTips, Interop.QBFC10.ENWageType.wtDirectDeposit
                        Case Else
                            Continue For
                    End Select

                    ' A name is added only once, even when several items share it.
                    If outSalaryItems.Contains(wage.Name.GetValue) Then
                        Continue For
                    End If

                    outSalaryItems.Add(wage.Name.GetValue)
                Next
            Loop While False

        Catch ex As Exception
            outError = eGetClassMethodDesc(ex)
            Return False
        End Try

        Return True
    End Function

   Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
   End Sub

   ''' <summary>
   ''' Department-to-code mapping is not offered, and the title is blank.
   ''' </summary>
   Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
      outAllowMappingDepartmentsToCodes = False
      Return ""
   End Function

   Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
      Return True 'QuickBooks will allow refreshing of payroll categories
   End Function

   ''' <summary>
   ''' Resolves the site's company file, opens a separate session, reads the wage items and closes
   ''' the session, then returns the active item names sorted. It overwrites Session and GUID, so it
   ''' must not run between Start_Next_Store and Finish_Current_Store. outTrackCats is not touched.
   ''' </summary>
   Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
      Dim FileName As String = ""
      Dim ReadLastSet As Interop.QBFC10.IMsgSetResponse
      Dim ReadLastResponseList As Interop.QBFC10.IResponseList
      Dim ReadLastResponse As Interop.QBFC10.IResponse
      Dim Response As Interop.QBFC10.IPayrollItemWageRetList
      Dim ListCount As Integer, iWage As Integer
      Dim wage As Interop.QBFC10.IPayrollItemWageRet

      ' The "Default" site is looked up under the application credentials' user name.
      If SiteName = "Default" Then
         SiteName = _comodFiles.AppCredentials.Username
      End If

      ' When the company file cannot be resolved, the method returns before any session opens and
      ' leaves outPayCats as it was passed.
      If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, FileName, "", False, False, Nothing) Then
         Return False
      End If

      outPayCats = New List(Of Xero.modXero.clsPayCat)

      GUID = SiteName

      ReadLastSet = Nothing
      Try
         Session = New Interop.QBFC10.QBSessionManager

         Dim RequestSet As Interop.QBFC10.IMsgSetRequest
         RequestSet = Session.CreateMsgSetRequest("US", 2, 0)
         RequestSet.Attributes.OnError = Interop.QBFC10.ENRqOnError.roeContinue

         RequestSet.AppendPayrollItemWageQueryRq()

         Session.OpenConnection("", "")
         Session.BeginSession(FileName, Interop.QBFC10.ENOpenMode.omDontCare)

         ' The Finally ends the session right after this call, whether or not it succeeds. The
         ' response is parsed afterwards from the object already returned.
         ReadLastSet = Session.DoRequests(RequestSet)
      Catch
         ' Err.Description holds the caught exception's message, and the box's owner is the frm
         ' field.
         MessageBox.modMessageBox.Show(frm, Err.Description, "QuickBooks")
         Return False
      Finally
         If Not Session Is Nothing Then
            EndSessionQuietly()
         End If
      End Try

      Do
         If ReadLastSet Is Nothing Then
            Exit Do
         End If
         ReadLastResponseList = ReadLastSet.ResponseList
         If ReadLastResponseList Is Nothing Then
            Exit Do
         End If
         ReadLastResponse = ReadLastResponseList.GetAt(0)
         'Exit if there was nothing found
         If ReadLastResponse.StatusCode < 0 Then
            Exit Do
         End If
         If ReadLastResponse.Detail Is Nothing Then
            Exit Do
         End If
         If ReadLastResponse.Type.GetValue() <> Interop.QBFC10.ENResponseType.rtPayrollItemWageQueryRs Then
            Exit Do
         End If

         Response = ReadLastResponse.Detail
         If Response Is Nothing Then
            Exit Do
         End If

         ListCount = Response.Count - 1
         For iWage = 0 To ListCount
            wage = Response.GetAt(iWage)

            'Skip wages which are inactive
            If wage.IsActive.GetValue = False Then
               Continue For
            End If

            ' Only the name is used; the other two arguments are empty. Unlike
            ' Read_Salary_Wage_Items, this filters on active status only, so duplicate names are
            ' all kept.
            outPayCats.Add(New Xero.modXero.clsPayCat(wage.Name.GetValue, "", ""))
         Next
      Loop While False

        ' Sorts by name with String.CompareTo. An empty or failed response still returns True with
        ' an empty list.
        outPayCats.Sort(Function(p1, p2) p1.Name.CompareTo(p2.Name))

        Return True
   End Function

   Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
      AllowTimesheetColumnMapByStaffMember = True
      FreeText = False
      Pluralised = "Payroll Categories"
      Return "Timesheet Column"
   End Function


   Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
      If ForPartPeriod Then
         Return "Export Categories for a Part Period"
      Else
         Return "Export Categories for an Entire Period"
      End If
   End Function

   Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
      Return "XML File"
   End Function

   Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
      Return True
   End Function

   Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
      Return ""
   End Function

   Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
      Return False
   End Function

   ''' <summary>
   ''' Accrual refresh is turned off by AllowRefreshAccrualsList, and this returns True without
   ''' filling outAccruals.
   ''' </summary>
   Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
      Return True
   End Function

    ''' <summary>
    ''' Returns False without touching ChangeProgress.
    ''' </summary>
    Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function
End Class
End Namespace

' Posts one site's mapped employee hours and leave to Xero Payroll for a 7- or 14-day period
' ending on EndDate, using one of two request flows chosen by Version. The NZ flow finds or
' creates a matching pay calendar and looks up timesheets and prefixed leave already posted for
' the period, offering to remove them. It then updates hourly rates, moves each employee onto the
' calendar and posts timesheet lines and leave one request at a time. The other flow builds
' whole-period timesheets, leave lines and pay templates for each employee and posts them either
' per employee or in batches. Lookups write timesheet, line, leave and rate IDs onto the mEmps
' entries, and the later steps read them back from there.
Namespace WelroDex.XeroJSON
    Partial Public Module modXero

        ''' <summary>
        ''' Posts timesheets to Xero for ONE site only
        ''' </summary>
        ''' <param name="Form">The form that owns any question shown while posting</param>
        ''' <param name="PayrollFormat">The payroll format is the root value enum defined in modEnums</param>
        ''' <param name="EndDate">The end date of the period for the timesheets that will be processed</param>
        ''' <param name="IsWeekly">Determines if the timesheet covers a period of weekly (7 day) or a fortnight (14 days)</param>
        ''' <param name="Change_Progress">Reports how much Employee processing has occurred</param>
        Public Function ProcessTimesheets(ByVal Form As Form, _
                                          ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                          ByVal Mappings As clGlobalSettings.MyobSettings, _
                                          ByRef mEmps As List(Of clDB_Xero_Api.clEmpLines), _
                                          ByVal Leave_Prefix As String, _
                                          ByVal FullSiteName As String, _
                                          ByVal EndDate As Date, _
                                          ByVal IsWeekly As Boolean, _
                                          ByRef Change_Progress As PayrollExporter.delChangeProgress, _
                                          ByRef outError As String) As Boolean
            Dim StartDate As Date
            Dim SiteEmployees As List(Of clDB_Xero_Api.EmployeeDetail)
            Dim CalendarJSON As String, PayrollCalendarID As String
            Dim HasExisting As Boolean
            Dim PayCalendars As TimesheetsNZ
            Dim NewCalendarJSON As String, CalendarReturnJSON As String
            Dim TimesheetsJSON As String, ReturnedTS As ReturnedTimesheetsNZ
            Dim LeaveJSON As String, LeaveRequests As LeaveRequestsNZ, ExistingLeave As LeaveNZ
            Dim EmployeeJSON As String, XeroEmployee As EmployeesNZ, WageIndex As Integer
            Dim WageJSON As String, WageError As String
            Dim EmploymentJSON As String, XeroEmployees As EmployeesNZ, Employment As EmploymentNZ, EmploymentBody As String
            Dim ReturnJSON As String, NewTimesheets As ReturnedTimesheetsNZ, NewTimesheetJSON As String
            Dim DayHours As Double, TSLine As TimesheetLinesNZ, TSLineJSON As String
            Dim Leave As LeaveNZ, LeaveStart As Integer, LeaveEnd As Integer, LeavePeriod As PeriodNZ, LeaveBody As String
            Dim TimesheetsListJSON As String, ExistingTimesheets As Timesheets
            Dim LeaveAppsJSON As String, LeaveApps As Timesheets
            Dim LeaveList() As String, PayTemplateText As String
            Dim AUEmployees As List(Of clDB_Xero_Api.EmployeeDetail)
            Dim AUTimesheets As List(Of TimesheetsAU), AllPayTemplates As EmployeePayTemplates
            Dim EmployeesJSON As String, XeroEmployeesAU As Employees
            Dim EmpTimesheet As TimesheetsAU, EmpPayTemplates As EmployeePayTemplates, EmpPayTemplate As EmployeePayTemplateAU, EmpTemplate As PayTemplates
            Dim PostText As String, LeaveLines() As String, PayTemplateLine As String
            Dim TSLineAU As TimesheetLineAU
            Dim TimesheetBody As String, LeaveBodyAU As String, LeaveError As String
            Dim LeaveOffset As Integer
            Dim AllTimesheetsBody As String, LeaveBatchBody As String, LeaveBatchError As String
            Dim PayTemplateBody As String, EmpPayTemplatesBody As String

            'Work back from the end date taking in 6 or 13 days.
            StartDate = EndDate.AddDays(If(IsWeekly, -6, -13))

            ' Only the NZ value selects the first flow; every other Version value takes the second
            ' branch. In both flows StartDate is EndDate minus 6 or 13 days. For example, a weekly
            ' period ending on the 14th starts on the 8th, and its day indexes 0 to 6 run from the
            ' 8th to the 14th.
            If Version = enumXeroVersion.NZ Then
                ' SiteEmployees is only a scratch list for the duplicate check. Each mapped
                ' employee is compared with every earlier one, and the run stops at the first
                ' payroll code seen twice, with outError naming both employees.
                SiteEmployees = New List(Of clDB_Xero_Api.EmployeeDetail)
                'Check that no employee is mapped twice
                For q As Integer = 0 To mEmps.Count - 1
                    For s As Integer = 0 To SiteEmployees.Count - 1
                        If SiteEmployees(s).ExternalPayrollCode = mEmps(q).ExternalPayrollCode Then
                            outError = StringResources2.StringTable.GetMessageText(176770) & mEmps(q).FullName & StringResources2.StringTable.GetMessageText(125730) & SiteEmployees(s).Name
                            Return False
                        End If
                    Next
                    SiteEmployees.Add(New clDB_Xero_Api.EmployeeDetail(mEmps(q).FullName, mEmps(q).ExternalPayrollCode))
                Next

                'Get the Pay calendar ID for the posting
                CalendarJSON = ""
                ' PayrollCalendarID stays empty until a calendar is found or created, and the
                ' existing-timesheet lookup below is skipped while it is empty.
                PayrollCalendarID = ""
                ' If this request fails, the posting stops with outError set.
                If GetAPIResponse(Form, PayrollFormat, GetString(298926), CalendarJSON, GetString(298960), "", False, outError, False, False) Then
                    'Deserialise the returned JSON string
                    PayCalendars = JSONUtils.JSON_Deserialise(Of TimesheetsNZ)(CalendarJSON)
                    ' The first calendar whose upper-cased name contains the resource text and
                    ' whose type equals the weekly or fortnightly type text is used. Any later
                    ' match is ignored.
                    For cal As Integer = 0 To PayCalendars.payRunCalendars.Count - 1
                        If UCase(PayCalendars.payRunCalendars(cal).name).Contains(StringResources2.StringTable.GetMessageText(299068)) Then
                            If PayCalendars.payRunCalendars(cal).calendarType = If(IsWeekly, StringResources2.StringTable.GetMessageText(158660), StringResources2.StringTable.GetMessageText(299088)) Then
                                PayrollCalendarID = PayCalendars.payRunCalendars(cal).payrollCalendarID
                                Exit For
                            End If
                        End If
                    Next
                    ' When no calendar matches, a new one is created for exactly this period, with
                    ' its payment date on the day after EndDate. For example, a period ending on
                    ' the 14th pays on the 15th.
                    If PayrollCalendarID = "" Then
                        'Create a new pay calendar
                        Dim NewCalendar As New PayRunCalendarNZ With {.name = GetString(70954), _
                                                                      .calendarType = If(IsWeekly, StringResources2.StringTable.GetMessageText(158660), StringResources2.StringTable.GetMessageText(299088)), _
                                                                      .periodStartDate = JSONUtils.JS_DateStr(StartDate.Date), _
                                                                      .periodEndDate = FormatDate(EndDate.Date), _
                                                                      .paymentDate = JSONUtils.JS_DateStr(EndDate.AddDays(1).Date)}
                        'Serialise the class for posting
                        NewCalendarJSON = ObsaTo.Core.JSONSerialiseNonMongo(NewCalendar)
                        ' Every occurrence of a resource string is removed from the serialised
                        ' JSON before posting. Each request body built from a serialised class in
                        ' this method goes through the same replacement.
                        NewCalendarJSON = NewCalendarJSON.Replace(CStr(GetString(25222)), "")
                        CalendarReturnJSON = ""
                        'Create a new Pay Calendar in Xero
                        If Not PostAPIMessage(Form, PayrollFormat, StringResources2.StringTable.GetMessageText(299114), NewCalendarJSON, False, CalendarReturnJSON, outError, False, False, False) Then
                            Return False
                        End If
                        ' The create response is deserialised into the same TimesheetsNZ shape as
                        ' the calendar list, but the new ID is read from its single PayRunCalendar
                        ' object rather than from the payRunCalendars list.
                        PayrollCalendarID = JSONUtils.JSON_Deserialise(Of TimesheetsNZ)(CalendarReturnJSON).PayRunCalendar.payrollCalendarID
                    End If
                Else
                    ' A failed calendar lookup returns at once, leaving in outError whatever
                    ' GetAPIResponse put there.
                    Return False
                End If

                ' HasExisting records whether any earlier timesheet or prefixed leave turns up for
                ' the period. Only when it is True is the user asked whether to remove those
                ' records.
                HasExisting = False
                If PayrollCalendarID <> "" Then
                    'Get the existing timesheets for the calendar
                    TimesheetsJSON = ""
                    If Not GetAPIResponse(Form, PayrollFormat, GetString(238526), TimesheetsJSON, GetString(299180), GetString(299278) & PayrollCalendarID, False, outError, False, False) Then
                        Return False
                    End If
                    ' A returned timesheet counts for this period only when its startDate equals
                    ' StartDate exactly and its employeeID equals the mapped payroll code. Only
                    ' the first such timesheet per employee is recorded, because the inner loop
                    ' exits on a match.
                    ReturnedTS = JSONUtils.JSON_Deserialise(Of ReturnedTimesheetsNZ)(TimesheetsJSON)
                    For emp As Integer = 0 To mEmps.Count - 1
                        For t As Integer = 0 To ReturnedTS.timesheets.Count - 1
                            If ReturnedTS.timesheets(t).startDate = StartDate AndAlso ReturnedTS.timesheets(t).employeeID = mEmps(emp).ExternalPayrollCode Then
                                mEmps(emp).ExistingTS = ReturnedTS.timesheets(t).timesheetID
                                If Not HasExisting Then
                                    HasExisting = True
                                End If
                                ' Each mapping line is paired with an existing timesheet line
                                ' whose earningsRateID equals the mapping line's TrackingID. The
                                ' first match's line ID is stored on the mapping line, and a
                                ' timesheet without lines leaves these IDs untouched.
                                If ReturnedTS.timesheets(t).timesheetLines IsNot Nothing Then
                                    For ml As Integer = 0 To mEmps(emp).Map.Count - 1
                                        For tl As Integer = 0 To ReturnedTS.timesheets(t).timesheetLines.Count - 1
                                            If mEmps(emp).Map(ml).TrackingID = ReturnedTS.timesheets(t).timesheetLines(tl).earningsRateID Then
                                                mEmps(emp).Map(ml).ExistingTimesheetLineID = ReturnedTS.timesheets(t).timesheetLines(tl).timesheetLineID
                                                Exit For
                                            End If
                                        Next
                                    Next
                                End If
                                Exit For
                            End If
                        Next
                    Next
                End If

                'Get the existing leave for the period
                For lv As Integer = 0 To mEmps.Count - 1
                    ' ExistingLeaveIDs is cleared before each employee's lookup so that IDs from
                    ' an earlier call on the same list do not carry over into the removal step.
                    mEmps(lv).ExistingLeaveIDs.Clear()
                    LeaveJSON = ""
                    If Not GetAPIResponse(Form, PayrollFormat, StringResources2.StringTable.GetMessageText(299334), LeaveJSON, GetString(299348) & mEmps(lv).ExternalPayrollCode & GetString(299446), "", False, outError, False, False) Then
                        Return False
                    End If
                    LeaveRequests = JSONUtils.JSON_Deserialise(Of LeaveRequestsNZ)(LeaveJSON)
                    For lr As Integer = 0 To LeaveRequests.leave.Count - 1
                        ExistingLeave = LeaveRequests.leave(lr)
                        ' Leave counts only when its description starts with Leave_Prefix and its
                        ' dates lie wholly inside StartDate to EndDate. Leave posted by this
                        ' method gets that prefix, so a rerun for the same period finds it. A null
                        ' description is rejected before StartsWith is called.
                        If ExistingLeave.description IsNot Nothing AndAlso ExistingLeave.description.StartsWith(Leave_Prefix) AndAlso CDate(ExistingLeave.startDate) >= StartDate AndAlso CDate(ExistingLeave.endDate) <= EndDate Then
                            ' The Contains check keeps each leave ID at most once per employee, so
                            ' no ID is sent twice in the removal requests.
                            If Not mEmps(lv).ExistingLeaveIDs.Contains(ExistingLeave.leaveID) Then
                                mEmps(lv).ExistingLeaveIDs.Add(ExistingLeave.leaveID)
                            End If
                            If Not HasExisting Then
                                HasExisting = True
                            End If
                        End If
                        ExistingLeave = Nothing
                    Next
                Next

                If HasExisting Then
                    ' Answering No keeps every existing record. ExistingTS stays set, so new lines
                    ' go onto that timesheet instead of a new one, and the prefixed leave stays
                    ' alongside the leave posted below.
                    If MessageBox.Show(Form, CStr(GetString(299462)), CStr(GetString(299708)), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        'Remove the existing timesheets and leave
                        For tv As Integer = 0 To mEmps.Count - 1
                            ' Clearing ExistingTS after the removal request succeeds makes the
                            ' creation loop below post a fresh timesheet for that employee.
                            If mEmps(tv).ExistingTS <> "" Then
                                If Not PostAPIMessage(Form, PayrollFormat, StringResources2.StringTable.GetMessageText(299746) & mEmps(tv).ExistingTS, "", False, "", outError, False, False, True) Then
                                    Return False
                                End If
                                mEmps(tv).ExistingTS = ""
                            End If
                            ' Each leave ID gets its own request, built from the employee code and
                            ' the ID. Any failure stops the run, and removals already sent before
                            ' it are not undone.
                            If mEmps(tv).ExistingLeaveIDs.Count > 0 Then
                                For li As Integer = 0 To mEmps(tv).ExistingLeaveIDs.Count - 1
                                    If Not PostAPIMessage(Form, PayrollFormat, StringResources2.StringTable.GetMessageText(299804) & mEmps(tv).ExternalPayrollCode & GetString(299860) & mEmps(tv).ExistingLeaveIDs(li), "", False, "", outError, False, False, True) Then
                                        Return False
                                    End If
                                Next
                                mEmps(tv).ExistingLeaveIDs.Clear()
                            End If
                        Next
                    End If
                End If

                ' Rates are only compared and changed when the mapping settings ask for it.
                ' Otherwise Xero keeps whatever rates it already holds.
                If Mappings.UpdateRatesInXero Then
                    'Update the employees' rates in Xero
                    For er As Integer = 0 To mEmps.Count - 1
                        ' Progress is the share of employees reached, rounded by CInt. With 3
                        ' employees, the first reports CInt(33.3) = 33, the second 67 and the last
                        ' 100.
                        Change_Progress.Invoke(FullSiteName, CInt((er + 1) / mEmps.Count * 100))
                        EmployeeJSON = ""
                        ' WageIndex starts at -1 and XeroEmployee as an empty instance. A failed
                        ' employee lookup therefore does not stop the run here; it simply skips
                        ' the update below.
                        WageIndex = -1
                        XeroEmployee = New EmployeesNZ
                        If GetAPIResponse(Form, PayrollFormat, GetString(297862), EmployeeJSON, GetString(297894) & mEmps(er).ExternalPayrollCode & StringResources2.StringTable.GetMessageText(297992), "", False, outError, False, False) Then
                            XeroEmployee = JSONUtils.JSON_Deserialise(Of EmployeesNZ)(EmployeeJSON)
                            ' Wage entries are searched from the last to the first. The first one
                            ' found whose status equals the resource text, or which takes effect
                            ' on StartDate, supplies both the earnings rate ID and the index used
                            ' below.
                            For w As Integer = XeroEmployee.salaryAndWages.Count - 1 To 0 Step -1
                                If XeroEmployee.salaryAndWages(w).status = StringResources2.StringTable.GetMessageText(243138) OrElse XeroEmployee.salaryAndWages(w).effectiveFrom = StartDate Then
                                    mEmps(er).BaseHourlyEarningsRateID = XeroEmployee.salaryAndWages(w).salaryAndWagesID
                                    WageIndex = w
                                    Exit For
                                End If
                            Next
                        End If
                        If mEmps(er).BaseHourlyEarningsRateID <> "" AndAlso WageIndex <> -1 Then
                            ' A new wage entry is posted only when the Xero rate differs from
                            ' BaseHourlyRate. It takes effect from StartDate and copies payment
                            ' type, salary, earnings rate and unit counts from the matched entry,
                            ' so only the rate and status differ.
                            If XeroEmployee.salaryAndWages(WageIndex).ratePerUnit <> mEmps(er).BaseHourlyRate Then
                                WageJSON = ObsaTo.Core.JSONSerialiseNonMongo(New UpdateSalaryAndWageNZ With {.ratePerUnit = mEmps(er).BaseHourlyRate, _
                                                                                                                   .effectiveFrom = JSONUtils.JS_DateStr(StartDate.Date), _
                                                                                                                   .paymentType = XeroEmployee.salaryAndWages(WageIndex).paymentType, _
                                                                                                                   .annualSalary = XeroEmployee.salaryAndWages(WageIndex).annualSalary, _
                                                                                                                   .earningsRateID = XeroEmployee.salaryAndWages(WageIndex).earningsRateID, _
                                                                                                                   .numberOfUnitsPerDay = XeroEmployee.salaryAndWages(WageIndex).numberOfUnitsPerDay, _
                                                                                                                   .numberOfUnitsPerWeek = XeroEmployee.salaryAndWages(WageIndex).numberOfUnitsPerWeek, _
                                                                                                                   .daysPerWeek = XeroEmployee.salaryAndWages(WageIndex).daysPerWeek, _
                                                                                                                   .status = GetString(282216)})
                                WageJSON = WageJSON.Replace(CStr(GetString(25222)), "")
                                WageError = ""
                                If Not PostAPIMessage(Form, PayrollFormat, StringResources2.StringTable.GetMessageText(299804) & mEmps(er).ExternalPayrollCode & GetString(297992), WageJSON, False, "", WageError, False, False, False) Then
                                    ' A failed rate update reports through WageError, which is
                                    ' turned into a message naming the employee and StartDate
                                    ' before the run stops.
                                    outError = BuildTimestampedName(WageError, ErrorKind.ApiError, mEmps(er).FullName, StartDate.Date)
                                    Return False
                                End If
                            End If
                        End If
                    Next
                End If

                'Make sure each employee is on the pay calendar
                For eb As Integer = 0 To mEmps.Count - 1
                    ' An employee code that does not appear in the returned list is passed over
                    ' without error, and that employee keeps whatever calendar Xero already has.
                    EmploymentJSON = ""
                    ' The full employee list is requested again for each mapped employee. A failed
                    ' request stops the run.
                    If GetAPIResponse(Form, PayrollFormat, GetString(176860), EmploymentJSON, GetString(176882), "", False, outError, False, False) Then
                        XeroEmployees = JSONUtils.JSON_Deserialise(Of EmployeesNZ)(EmploymentJSON)
                        For xe As Integer = 0 To XeroEmployees.employees.Count - 1
                            If XeroEmployees.employees(xe).employeeID = mEmps(eb).ExternalPayrollCode Then
                                ' An employee whose Xero start date falls after EndDate cannot be
                                ' paid for this period. The run stops with a message naming them
                                ' and EndDate.
                                If CDate(XeroEmployees.employees(xe).startDate) > EndDate Then
                                    outError = BuildTimestampedName("", ErrorKind.StartDateAfterPeriod, mEmps(eb).FullName, EndDate)
                                    Return False
                                End If
                                ' Only employees on a different calendar are moved. The body
                                ' carries the chosen calendar ID and, when the current start date
                                ' parses as a date, that same start date.
                                If XeroEmployees.employees(xe).payrollCalendarID <> PayrollCalendarID Then
                                    Employment = New EmploymentNZ
                                    Employment.payrollCalendarID = PayrollCalendarID
                                    If IsDate(XeroEmployees.employees(xe).startDate) Then
                                        Employment.startDate = JSONUtils.JS_DateStr(CDate(XeroEmployees.employees(xe).startDate))
                                    End If
                                    EmploymentBody = ObsaTo.Core.JSONSerialiseNonMongo(Employment)
                                    EmploymentBody = EmploymentBody.Replace(CStr(GetString(25222)), "")
                                    If Not PostAPIMessage(Form, PayrollFormat, GetString(299804) & mEmps(eb).ExternalPayrollCode & GetString(299878), EmploymentBody, False, "", outError, False, False, False) Then
                                        Return False
                                    End If
                                End If
                                ' Once the mapped employee is found, the rest of the list is
                                ' skipped.
                                Exit For
                            End If
                        Next
                    Else
                        Return False
                    End If
                Next

                'Create Timesheets for each employee
                For ej As Integer = 0 To mEmps.Count - 1
                    Change_Progress.Invoke(FullSiteName, CInt((ej + 1) / mEmps.Count * 100))
                    ' Employees without a timesheet ID, either because none was found or because
                    ' it was removed above, get a new empty timesheet for the calendar and period.
                    ' The ID from the response is kept in ExistingTS for the line and status
                    ' requests.
                    If mEmps(ej).ExistingTS = "" Then
                        'Create a new Timesheet entry
                        Dim NewTimesheet As New TimesheetNZ With {.payrollCalendarID = PayrollCalendarID, _
                                                                  .employeeID = mEmps(ej).ExternalPayrollCode, _
                                                                  .startDate = JSONUtils.JS_DateStr(StartDate.Date), _
                                                                  .endDate = JSONUtils.JS_DateStr(EndDate.Date)}
                        ReturnJSON = ""
                        NewTimesheets = New ReturnedTimesheetsNZ
                        NewTimesheetJSON = ObsaTo.Core.JSONSerialiseNonMongo(NewTimesheet)
                        NewTimesheetJSON = NewTimesheetJSON.Replace(CStr(GetString(25222)), "")
                        'Post the timesheet to Xero and get the timesheet ID back
                        If Not PostAPIMessage(Form, PayrollFormat, GetString(299904), NewTimesheetJSON, False, ReturnJSON, outError, False, False, False) Then
                            Return False
                        End If
                        NewTimesheets = JSONUtils.JSON_Deserialise(Of ReturnedTimesheetsNZ)(ReturnJSON)
                        mEmps(ej).ExistingTS = NewTimesheets.timesheet.timesheetID
                    End If
                    For mp As Integer = 0 To mEmps(ej).Map.Count - 1
                        ' EarnRate holds a kind and an ID separated by a tab. The kind decides
                        ' whether the mapping line becomes daily timesheet lines or one leave
                        ' request, and the ID becomes the earnings rate or leave type ID. A line
                        ' whose kind matches neither is skipped.
                        If mEmps(ej).Map(mp).EarnRate.Split(ControlChars.Tab)(0) = StringResources2.StringTable.GetMessageText(30740) Then
                            'Post a timesheet line for each day with hours
                            For d As Integer = 0 To If(IsWeekly, 6, 13)
                                ' Hours are rounded to 4 decimal places, and only days with
                                ' positive hours are posted, one request per day. Days with zero
                                ' or negative hours send nothing.
                                DayHours = Math.Round(mEmps(ej).Map(mp).Hours(d), 4)
                                If DayHours > 0 Then
                                    TSLine = New TimesheetLinesNZ
                                    TSLine.date = FormatDate(StartDate.AddDays(d).Date)
                                    TSLine.earningsRateID = mEmps(ej).Map(mp).EarnRate.Split(ControlChars.Tab)(1)
                                    TSLine.trackingItemID = mEmps(ej).Map(mp).TrackingID
                                    TSLine.numberOfUnits = DayHours
                                    TSLineJSON = ObsaTo.Core.JSONSerialiseNonMongo(TSLine)
                                    TSLineJSON = TSLineJSON.Replace(CStr(GetString(25222)), "")
                                    If Not PostAPIMessage(Form, PayrollFormat, StringResources2.StringTable.GetMessageText(299746) & mEmps(ej).ExistingTS & GetString(299960), TSLineJSON, False, "", outError, False, False, False) Then
                                        Return False
                                    End If
                                End If
                            Next
                        End If
                        If mEmps(ej).Map(mp).EarnRate.Split(ControlChars.Tab)(0) = StringResources2.StringTable.GetMessageText(32030) Then
                            'Post the leave covering the days with hours
                            Leave = New LeaveNZ
                            Leave.leaveTypeID = mEmps(ej).Map(mp).EarnRate.Split(ControlChars.Tab)(1)
                            Leave.description = Leave_Prefix & StringResources2.StringTable.GetMessageText(56154) & Format(Now, StringResources2.StringTable.GetMessageText(166566))
                            ' LeaveStart starts at the last day index and LeaveEnd at 0, and each
                            ' day with non-zero hours widens them to the first and last leave day.
                            ' For example, hours on days 2 and 4 give leave from StartDate+2 to
                            ' StartDate+4. With no such day they stay at the last index and 0.
                            LeaveStart = If(IsWeekly, 6, 13)
                            LeaveEnd = 0
                            For ld As Integer = 0 To If(IsWeekly, 6, 13)
                                If mEmps(ej).Map(mp).Hours(ld) <> 0 Then
                                    If ld > LeaveEnd Then
                                        LeaveEnd = ld
                                    End If
                                    If ld < LeaveStart Then
                                        LeaveStart = ld
                                    End If
                                End If
                            Next
                            Leave.startDate = JSONUtils.JS_DateStr(StartDate.AddDays(LeaveStart).Date)
                            Leave.endDate = JSONUtils.JS_DateStr(StartDate.AddDays(LeaveEnd).Date)
                            LeavePeriod = New PeriodNZ
                            ' All of this line's hours go into one period that spans the whole pay
                            ' period, using TotalHours rounded to 4 places, even when the leave
                            ' dates cover fewer days.
                            LeavePeriod.numberOfUnits = Math.Round(mEmps(ej).Map(mp).TotalHours(), 4)
                            LeavePeriod.periodStartDate = JSONUtils.JS_DateStr(StartDate.Date)
                            LeavePeriod.periodEndDate = JSONUtils.JS_DateStr(EndDate.Date)
                            LeavePeriod.periodStatus = GetString(147072)
                            Leave.periods.Add(LeavePeriod)
                            LeaveBody = ObsaTo.Core.JSONSerialiseNonMongo(Leave)
                            LeaveBody = LeaveBody.Replace(StringResources2.StringTable.GetMessageText(25222), "")
                            ' Each leave mapping line is posted in its own request under the
                            ' employee's payroll code. A failure stops the run after any earlier
                            ' lines for this employee were already sent.
                            If Not PostAPIMessage(Form, PayrollFormat, GetString(299804) & mEmps(ej).ExternalPayrollCode & GetString(299446), LeaveBody, False, "", outError, False, False, False) Then
                                Return False
                            End If
                        End If
                    Next
                    ' An empty TimesheetStatus is treated the same as the resource status value.
                    ' In either case, one more request with no body is sent for the employee's
                    ' timesheet after its lines and leave.
                    If Mappings.TimesheetStatus = "" OrElse Mappings.TimesheetStatus = CStr(GetString(147072)) Then
                        If mEmps(ej).ExistingTS <> "" Then
                            If Not PostAPIMessage(Form, PayrollFormat, GetString(299746) & mEmps(ej).ExistingTS & StringResources2.StringTable.GetMessageText(299976), "", False, "", outError, False, False, False) Then
                                Return False
                            End If
                        End If
                    End If
                Next
            Else
                'Get the existing timesheets for the period
                TimesheetsListJSON = ""
                ' The filter is built from EndDate, formatted with a resource format, then
                ' URL-encoded into the query. For each mapped employee, the first returned
                ' timesheet with a matching EmployeeID becomes their ExistingTS.
                If Not GetAPIResponse(Form, PayrollFormat, GetString(176192), TimesheetsListJSON, StringResources2.StringTable.GetMessageText(176216), GetString(176314) & UrlEncode(StringResources2.StringTable.GetMessageText(176330) & Format(EndDate, StringResources2.StringTable.GetMessageText(176372)) & GetString(176400)), False, outError, False, False) Then
                    Return False
                End If
                ExistingTimesheets = JSONUtils.JSON_Deserialise(Of Timesheets)(TimesheetsListJSON)
                If ExistingTimesheets.TimesheetRecords.Count > 0 Then
                    For ae As Integer = 0 To mEmps.Count - 1
                        For at As Integer = 0 To ExistingTimesheets.TimesheetRecords.Count - 1
                            If mEmps(ae).ExternalPayrollCode = ExistingTimesheets.TimesheetRecords(at).EmployeeID Then
                                mEmps(ae).ExistingTS = ExistingTimesheets.TimesheetRecords(at).TimesheetID
                                Exit For
                            End If
                        Next
                    Next
                End If

                'Get the existing leave applications for the period
                LeaveAppsJSON = ""
                ' Leave applications are filtered on both StartDate and EndDate, built the same
                ' way as the timesheet filter.
                If Not GetAPIResponse(Form, PayrollFormat, GetString(176458), LeaveAppsJSON, StringResources2.StringTable.GetMessageText(176496), GetString(176314) & UrlEncode(StringResources2.StringTable.GetMessageText(176608) & Format(StartDate, GetString(176372)) & StringResources2.StringTable.GetMessageText(176654) & Format(EndDate, GetString(176372)) & GetString(176400)), False, outError, False, False) Then
                    Return False
                End If
                LeaveApps = JSONUtils.JSON_Deserialise(Of Timesheets)(LeaveAppsJSON)
                For al As Integer = 0 To mEmps.Count - 1
                    For la As Integer = 0 To LeaveApps.LeaveApplications.Count - 1
                        ' Only applications whose Title starts with Leave_Prefix are recorded,
                        ' keyed by leave type, so an employee holds at most one ID per type. The
                        ' inner loop ends once one is added, so at most one is added per employee
                        ' per call.
                        If LeaveApps.LeaveApplications(la).Title.StartsWith(Leave_Prefix) Then
                            If mEmps(al).ExternalPayrollCode = LeaveApps.LeaveApplications(la).EmployeeID Then
                                If Not mEmps(al).ExistingLeave.ContainsKey(LeaveApps.LeaveApplications(la).LeaveTypeID) Then
                                    mEmps(al).ExistingLeave.Add(LeaveApps.LeaveApplications(la).LeaveTypeID, LeaveApps.LeaveApplications(la).LeaveApplicationID)
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Next

                ' LeaveList and PayTemplateText collect leave lines and pay template text across
                ' all employees for the batch posting at the end.
                LeaveList = Nothing
                PayTemplateText = ""
                AUEmployees = New List(Of clDB_Xero_Api.EmployeeDetail)
                'Check that no employee is mapped twice
                For du As Integer = 0 To mEmps.Count - 1
                    For dv As Integer = 0 To AUEmployees.Count - 1
                        If AUEmployees(dv).ExternalPayrollCode = mEmps(du).ExternalPayrollCode Then
                            outError = GetString(176770) & mEmps(du).FullName & GetString(125730) & AUEmployees(dv).Name
                            Return False
                        End If
                    Next
                    AUEmployees.Add(New clDB_Xero_Api.EmployeeDetail(mEmps(du).FullName, mEmps(du).ExternalPayrollCode))
                Next

                If Mappings.UpdateRatesInXero Then
                    'Get the ordinary earnings rate of each employee
                    EmployeesJSON = ""
                    ' A single employee list request serves every mapped employee here, unlike the
                    ' per-employee requests in the NZ flow.
                    If Not GetAPIResponse(Form, PayrollFormat, GetString(176860), EmployeesJSON, GetString(176882), "", False, outError, False, False) Then
                        Return False
                    End If
                    XeroEmployeesAU = JSONUtils.JSON_Deserialise(Of Employees)(EmployeesJSON)
                    For ue As Integer = 0 To mEmps.Count - 1
                        For ux As Integer = 0 To XeroEmployeesAU.EmployeeRecords.Count - 1
                            If mEmps(ue).ExternalPayrollCode = XeroEmployeesAU.EmployeeRecords(ux).EmployeeID Then
                                ' An ordinary earnings rate ID is copied to
                                ' BaseHourlyEarningsRateID. For each employee without one,
                                ' outError gains a heading text on the first such employee, then a
                                ' separator text and the name. All of these employees are listed
                                ' before the check below stops the run.
                                If XeroEmployeesAU.EmployeeRecords(ux).OrdinaryEarningsRateID <> "" Then
                                    mEmps(ue).BaseHourlyEarningsRateID = XeroEmployeesAU.EmployeeRecords(ux).OrdinaryEarningsRateID
                                Else
                                    If outError = "" Then
                                        outError = outError & GetString(299996)
                                    End If
                                    If outError <> "" Then
                                        outError = outError & StringResources2.StringTable.GetMessageText(4824)
                                    End If
                                    outError = outError & mEmps(ue).FullName
                                End If
                                Exit For
                            End If
                        Next
                    Next
                End If
                ' Any text in outError at this point, such as the list of missing rates, stops the
                ' run before anything is posted.
                If outError <> "" Then
                    Return False
                End If

                AUTimesheets = New List(Of TimesheetsAU)
                AllPayTemplates = New EmployeePayTemplates
                For ep As Integer = 0 To mEmps.Count - 1
                    Change_Progress.Invoke(FullSiteName, CInt((ep + 1) / mEmps.Count * 100))
                    ' Each employee gets one TimesheetsAU covering the whole period. It carries
                    ' the ID of the timesheet found by the lookup when there is one.
                    EmpTimesheet = New TimesheetsAU
                    If mEmps(ep).ExistingTS <> "" Then
                        EmpTimesheet.TimesheetID = mEmps(ep).ExistingTS
                    End If
                    EmpTimesheet.EmployeeID = mEmps(ep).ExternalPayrollCode
                    EmpTimesheet.StartDate = FormatDate(StartDate)
                    EmpTimesheet.EndDate = JSONUtils.JS_DateStr(EndDate)
                    ' An empty TimesheetStatus falls back to the resource status value.
                    EmpTimesheet.Status = If(Mappings.TimesheetStatus = "", GetString(147072), Mappings.TimesheetStatus)
                    For mp As Integer = 0 To mEmps(ep).Map.Count - 1
                        TSLineAU = New TimesheetLineAU
                        ' Only mapping lines of the timesheet kind produce a line here, and each
                        ' line holds all 7 or 14 daily values, zeros included. Leave reaches Xero
                        ' in this flow only through the LeaveLines that GetPost fills.
                        If mEmps(ep).Map(mp).EarnRate.Split(ControlChars.Tab)(0) = StringResources2.StringTable.GetMessageText(30740) Then
                            TSLineAU.EarningsRateID = mEmps(ep).Map(mp).EarnRate.Split(ControlChars.Tab)(1)
                            TSLineAU.TrackingItemID = mEmps(ep).Map(mp).TrackingID
                            For d As Integer = 0 To If(IsWeekly, 6, 13)
                                ' NumberOfUnits and TimesheetLines are created on first use, so an
                                ' employee with no timesheet-kind mapping keeps TimesheetLines as
                                ' Nothing.
                                If TSLineAU.NumberOfUnits Is Nothing Then
                                    TSLineAU.NumberOfUnits = New List(Of Double)
                                End If
                                TSLineAU.NumberOfUnits.Add(mEmps(ep).Map(mp).Hours(d))
                            Next
                            If EmpTimesheet.TimesheetLines Is Nothing Then
                                EmpTimesheet.TimesheetLines = New List(Of TimesheetLineAU)
                            End If
                            EmpTimesheet.TimesheetLines.Add(TSLineAU)
                        End If
                    Next

                    'Build the employee's pay template
                    EmpPayTemplates = New EmployeePayTemplates
                    ' The pay template has one earnings line holding the employee's base earnings
                    ' rate ID, a resource calculation type and BaseHourlyRate converted to text.
                    ' It is only posted when rates are updated.
                    EmpPayTemplate = New EmployeePayTemplateAU
                    EmpTemplate = New PayTemplates
                    EmpTemplate.EmployeeID = mEmps(ep).ExternalPayrollCode
                    EmpTemplate.PayTemplate.EarningsLines.EarningsLine.EarningsRateID = mEmps(ep).BaseHourlyEarningsRateID
                    EmpTemplate.PayTemplate.EarningsLines.EarningsLine.CalculationType = GetString(300254)
                    EmpTemplate.PayTemplate.EarningsLines.EarningsLine.RatePerUnit = CStr(mEmps(ep).BaseHourlyRate)
                    EmpPayTemplate.Employee.Add(EmpTemplate)
                    EmpPayTemplates.Employees.Add(EmpPayTemplate)
                    PostText = ""
                    LeaveLines = Nothing
                    PayTemplateLine = ""
                    ' GetPost fills LeaveLines and PayTemplateLine for the period. A False result
                    ' stops the run with the message it left in outError.
                    If Not mEmps(ep).GetPost(StartDate, EndDate, Mappings, IsWeekly, PostText, LeaveLines, PayTemplateLine, outError) Then
                        Return False
                    End If

                    ' In individual mode, each employee's timesheet, leave and pay template are
                    ' posted before the next employee is built. A failure part way through leaves
                    ' the earlier employees already posted.
                    If Mappings.CreateXeroEntriesIndividually Then
                        ' A timesheet is posted only when it has at least one line. Its JSON is
                        ' wrapped between two resource texts, and a failure message is prefixed
                        ' with the employee's code and name.
                        If EmpTimesheet.TimesheetLines IsNot Nothing AndAlso EmpTimesheet.TimesheetLines.Count > 0 Then
                            TimesheetBody = ObsaTo.Core.JSONSerialiseNonMongo(EmpTimesheet)
                            TimesheetBody = TimesheetBody.Replace(CStr(GetString(25222)), "")
                            TimesheetBody = GetString(33694) & TimesheetBody & GetString(27660)
                            If Not PostAPIMessage(Form, PayrollFormat, StringResources2.StringTable.GetMessageText(300292), TimesheetBody, False, "", outError, False, False, False) Then
                                outError = GetString(177084) & mEmps(ep).ExternalPayrollCode & mEmps(ep).FullName & StringResources2.StringTable.GetMessageText(129348) & outError
                                Return False
                            End If
                        End If
                        If LeaveLines IsNot Nothing Then
                            For ll As Integer = 0 To LeaveLines.Count() - 1
                                LeaveBodyAU = StringResources2.StringTable.GetMessageText(177156) & LeaveLines(ll) & GetString(177198)
                                LeaveError = ""
                                If Not PostAPIMessage(Form, PayrollFormat, StringResources2.StringTable.GetMessageText(300348), LeaveBodyAU, False, "", LeaveError, False, False, False) Then
                                    ' A leave failure whose message contains a certain resource
                                    ' text is tolerated, and the next leave line is tried. Any
                                    ' other failure stops the run with a message naming the
                                    ' employee.
                                    If Not LeaveError.Contains(CStr(GetString(177242))) Then
                                        outError = GetString(177084) & mEmps(ep).ExternalPayrollCode & mEmps(ep).FullName & GetString(129348) & LeaveError
                                        Return False
                                    End If
                                End If
                            Next
                        End If
                        If Mappings.UpdateRatesInXero Then
                            EmpPayTemplatesBody = ObsaTo.Core.JSONSerialiseNonMongo(EmpPayTemplates)
                            EmpPayTemplatesBody = EmpPayTemplatesBody.Replace(StringResources2.StringTable.GetMessageText(25222), "")
                            If Not PostAPIMessage(Form, PayrollFormat, GetString(300418), EmpPayTemplatesBody, False, "", outError, False, False, False) Then
                                Return False
                            End If
                        End If
                    Else
                        ' In batch mode nothing is posted inside the loop. The timesheet, leave
                        ' lines and pay template text are collected for the requests after it.
                        AUTimesheets.Add(EmpTimesheet)
                        AllPayTemplates.Employees.Add(EmpPayTemplate)
                        If LeaveLines IsNot Nothing Then
                            ' LeaveList grows by each employee's leave lines. If the first
                            ' employee has 2 lines it is sized to 2. If the next has 3,
                            ' LeaveOffset is 2, ReDim Preserve makes 5 elements, and indexes 2 to
                            ' 4 are filled.
                            LeaveOffset = 0
                            If LeaveList Is Nothing Then
                                LeaveList = New String(LeaveLines.Count() - 1) {}
                            Else
                                LeaveOffset = LeaveList.Count()
                                ReDim Preserve LeaveList(LeaveOffset + LeaveLines.Count() - 1)
                            End If
                            For lc As Integer = 0 To LeaveLines.Count() - 1
                                LeaveList(LeaveOffset + lc) = LeaveLines(lc)
                            Next
                        End If
                        ' Pay template lines are concatenated as plain text and wrapped only once,
                        ' in the final request.
                        PayTemplateText &= PayTemplateLine
                    End If
                Next

                ' Batch mode sends all timesheets in one request, then each collected leave line
                ' in its own request with the same tolerated error text. Last, all pay template
                ' text goes in one wrapped request when rates are updated.
                If Not Mappings.CreateXeroEntriesIndividually Then
                    'Post all of the timesheets at once
                    If AUTimesheets.Count > 0 Then
                        AllTimesheetsBody = ObsaTo.Core.JSONSerialiseNonMongo(AUTimesheets)
                        AllTimesheetsBody = AllTimesheetsBody.Replace(CStr(GetString(25222)), "")
                        If Not PostAPIMessage(Form, PayrollFormat, GetString(300292), AllTimesheetsBody, False, "", outError, False, False, False) Then
                            Return False
                        End If
                    End If
                    If LeaveList IsNot Nothing Then
                        For lb As Integer = 0 To LeaveList.Count() - 1
                            LeaveBatchBody = GetString(177156) & LeaveList(lb) & StringResources2.StringTable.GetMessageText(177198)
                            LeaveBatchError = ""
                            If Not PostAPIMessage(Form, PayrollFormat, GetString(300348), LeaveBatchBody, False, "", LeaveBatchError, False, False, False) Then
                                ' Unlike individual mode, an untolerated leave failure here passes
                                ' LeaveBatchError through without naming the employee.
                                If Not LeaveBatchError.Contains(StringResources2.StringTable.GetMessageText(177242)) Then
                                    outError = LeaveBatchError
                                    Return False
                                End If
                            End If
                        Next
                    End If
                    If PayTemplateText <> "" Then
                        If Mappings.UpdateRatesInXero Then
                            PayTemplateBody = GetString(177314) & PayTemplateText & StringResources2.StringTable.GetMessageText(177340)
                            If Not PostAPIMessage(Form, PayrollFormat, GetString(176882), PayTemplateBody, False, "", outError, False, False, False) Then
                                Return False
                            End If
                        End If
                    End If
                End If
            End If

            ' True is reached only after every step above has succeeded. With no mapped employees
            ' it is still reached after the lookups in either flow, possibly after creating an NZ
            ' calendar, without any per-employee posts.
            Return True
        End Function

    End Module
End Namespace

' Exports submitted roster work to a remote payroll service as timesheets, implementing the
' exporter interface so a driver can call it once per store. Initialise records the parent form
' and period end. Start_Next_Store selects the company file and loads employees, locations and
' work types into the mg lists. Finish_Current_Store then turns each submitted row's paid splits
' into timesheet entries matched against those lists, so it depends on the state and cached lists
' that the two earlier calls set. Most other interface members return fixed values. The refresh
' methods choose a company file on their own through GetCompanyFileForMapping and fill caller
' lists.
Imports WelroDex.KeyPay
Imports WelroDex.Xero
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
Public Class clDB_KeyPayTimes
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Set by Start_Next_Store or RefreshTimesheetColumnCodeList, and reused by RefreshAccrualsList
    ''' when it selects the company, because that method takes no user ID.
    ''' </summary>
    Private gUserID As String
    ''' <summary>
    ''' Company file passed to SetCompanyInfo in Start_Next_Store.
    ''' </summary>
    Private gFileName As String
    ''' <summary>
    ''' Last day of the pay period, stored by Initialise; Finish_Current_Store derives the period
    ''' start from it.
    ''' </summary>
    Private gWeekEndDate As Date
    ''' <summary>
    ''' True for a 7-day period and False for a 14-day one; it picks the offsets 6 or 13 wherever
    ''' days are counted.
    ''' </summary>
    Private gWeekly As Boolean
    ''' <summary>
    ''' Owner window for dialogs and service calls; ResetWaitCursor restores its cursor and enabled
    ''' state.
    ''' </summary>
    Private gParentForm As Form
    Private gChangeProgress As PayrollExporter.delChangeProgress

    Private mgPayGroup As clGroups.clPayGroup
    ''' <summary>
    ''' Employees loaded from the service in Start_Next_Store; GetEmployee searches this list by
    ''' name.
    ''' </summary>
    Private mgEmployees As List(Of KeyPay.clsKeyPayEmployees)

    ''' <summary>
    ''' Filled by GetBusinessLocations, so it holds locations; department job names are matched
    ''' against it to give each timesheet's locationId.
    ''' </summary>
    Private mgPayCats As List(Of modXero.clsPayCat)
    ''' <summary>
    ''' Filled by GetBusinessWorkTypes; resolved pay column names are matched against it to give
    ''' each timesheet's workTypeId.
    ''' </summary>
    Private mgTrackCats As List(Of modXero.clsPayCat)

    ''' <summary>
    ''' The lists start empty, so code that reaches them before Start_Next_Store finds no entries
    ''' rather than Nothing.
    ''' </summary>
    Public Sub New()

        mgEmployees = New List(Of KeyPay.clsKeyPayEmployees)
        mgPayCats = New List(Of modXero.clsPayCat)
        mgTrackCats = New List(Of modXero.clsPayCat)

    End Sub

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return ""
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Stores only the form and period end and always returns True; Mappings and inoutPreviousPath
    ''' are not read.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        gParentForm = Form

        gWeekEndDate = PeriodEndDate

        Return True

    End Function

    ''' <summary>
    ''' Begin and commit report success without doing anything.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True

    End Function

    ''' <summary>
    ''' Ignores single-entry writes and reports success; entries are built from useSubmit in
    ''' Finish_Current_Store instead.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As StaffListItem, payDetUse As PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Return True

    End Function

    ''' <summary>
    ''' Keeps the delegate in gChangeProgress and reports success.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally

        gChangeProgress = ChangeProgress

        Return True

    End Function

    ''' <summary>
    ''' Does nothing and returns True when Success is False. Otherwise it fetches this period's
    ''' existing timesheets and may delete them, may push base rates, and scans the last day for
    ''' shifts that start after midnight to pick the request's toDate. It then builds one timesheet
    ''' per non-empty paid split and sends them either per staff row or all at once. Any failing
    ''' service call returns False with outError set.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        Dim wdtWeekStart As Date
        Dim wdtNewDateLong As Date
        Dim wblnFoundLong As Boolean
        Dim wintSite As Integer
        Dim wstrSeparatiePayrollForMainSite As String
        Dim wdtNewDate As Date
        Dim wdtDateFrom As Date

        If Success Then
            ' Period start is 6 days before the end when weekly and 13 days before it otherwise,
            ' giving a 7- or 14-day inclusive range. For example, a weekly period ending on day 14
            ' starts on day 8.
            wdtWeekStart = gWeekEndDate.AddDays(If(gWeekly, -6, -13))

            Dim wlngTimesheets As New List(Of KeyPay.EmployeeTimesheet)

            ' Timesheets already in the service for the same period are read first so the user can
            ' choose to remove them.
            If Not KeyPay.modKeyPay.GetTimesheets(gParentForm, gWeekEndDate, gWeekly, wlngTimesheets, outError) Then
                Return False
            End If

            If wlngTimesheets.Count > 0 Then
                Dim wResult As DialogResult
                wResult = MessageBox.modMessageBox.Show(gParentForm, "Keypay already contains timesheets for this period. Do you want to delete them before writing those displayed?", My.Application.Info.AssemblyName, MessageBoxButtons.YesNo)
                ' If the user answers No, the existing entries stay; the request built below still
                ' sets replaceExisting.
                If wResult = System.Windows.Forms.DialogResult.Yes Then
                    If Not KeyPay.modKeyPay.DeleteTimesheets(gParentForm, wlngTimesheets, gWeekEndDate, gWeekly, useSubmit.Staff, outError) Then
                        Return False
                    End If
                End If

            End If

            ' A staff member gets a rate push only if not terminated before the period start, not
            ' a non-payroll entry, with a positive base rate, shown on the timesheet and with an
            ' external payroll code.
            If Mappings.UpdateRatesInXero Then
                For wIndex = 0 To useSubmit.Staff.Count - 1
                    If Not useSubmit.Staff(wIndex).WasTerminatedBefore(wdtWeekStart) AndAlso Not useSubmit.Staff(wIndex).IsNonPayrollEntry AndAlso useSubmit.Staff(wIndex).BaseHourlyRate > 0 AndAlso Not useSubmit.Staff(wIndex).DoNotShowOnTimesheet AndAlso useSubmit.Staff(wIndex).ExternalPayrollCode <> "" Then
                        KeyPay.modKeyPay.UpdatePayRates(gParentForm, useSubmit.Staff(wIndex).ExternalPayrollCode, useSubmit.Staff(wIndex).BaseHourlyRate, outError)
                        ' A failed rate update does not stop the export; its error text is cleared
                        ' here and is not reported later.
                        outError = ""
                    End If
                Next
            End If

            ' toDate defaults to the period end; the scan below moves it later only when a
            ' last-day split starts on a later date.
            wdtNewDateLong = gWeekEndDate
            wblnFoundLong = False

            ' First pass. It looks only at the final day of the period (index 6 or 13), for staff
            ' who are shown, found among the loaded employees and in a pay group that goes to
            ' payroll.
            For wSubIndex = 0 To useSubmit.Rows.Count - 1

                ' Rows whose staff code is not found in Staff are skipped; the second pass applies
                ' the same filter.
                Dim wintStaffIndex As Integer = useSubmit.Staff.IndexOf(useSubmit.Rows(wSubIndex).StaffCode, True)

                If wintStaffIndex <> -1 Then

                    If Not useSubmit.Staff(wintStaffIndex).DoNotShowOnTimesheet Then

                        ' Employees are matched by first name and surname; the matched record's
                        ' externalID is the value the timesheet later sends.
                        Dim wKPEmployee As clsKeyPayEmployees = GetEmployee(mgEmployees, useSubmit.Staff(wintStaffIndex).FirstName, useSubmit.Staff(wintStaffIndex).Surname)

                        If wKPEmployee IsNot Nothing Then
                            Dim wPayGroup As clGroups.clGroup = GetPayGroup(useSubmit.Staff, useSubmit.Rows(wSubIndex).StaffCode, useSubmit.PayGroups)

                            If Not wPayGroup Is Nothing AndAlso Not wPayGroup.NotToPayroll Then
                                Dim wintStartDay As Integer = If(gWeekly, 6, 13)
                                ' Only rows with paid splits on the last day can move toDate;
                                ' wdtNewDate is set to that day's date.
                                If useSubmit.Rows(wSubIndex).Days(wintStartDay).PaidSplits.Count > 0 Then
                                    wdtNewDate = useSubmit.TimeSheetStartDate.AddDays(wintStartDay)
                                    ' The splits are walked backwards, so RemoveAt on the current
                                    ' index leaves the earlier indices, still to be visited, in
                                    ' place.
                                    For wSplitIndex = useSubmit.Rows(wSubIndex).Days(wintStartDay).PaidSplits.Count - 1 To 0 Step -1
                                        With useSubmit.Rows(wSubIndex).Days(wintStartDay).PaidSplits(wSplitIndex)

                                            ' Zero-length splits are ignored here, as in the
                                            ' export loop below.
                                            If .Span.StartTime = .Span.EndTime Then
                                                Continue For
                                            End If

                                            wdtDateFrom = .Span.StartTime.ToDate(wdtNewDate.Date, False)
                                            ' True when the split's start, converted against the
                                            ' last day's date, falls on a later date, meaning the
                                            ' split begins after that day has ended.
                                            If wdtDateFrom.Date > wdtNewDate Then
                                                If wSplitIndex > 0 Then
                                                    Dim wPrevSplit As clSubmitted.clPaidSplit = useSubmit.Rows(wSubIndex).Days(wintStartDay).PaidSplits(wSplitIndex - 1)
                                                    ' When this split's start matches the previous split's
                                                    ' end and department, role and allowance all
                                                    ' agree, the previous split absorbs this one. Its
                                                    ' EndTime is extended and this split is removed, so
                                                    ' only one timesheet is sent for the pair.
                                                    If wPrevSplit.Span.EndTime = .Span.StartTime Then
                                                        If .Department = wPrevSplit.Department AndAlso .RoleType = wPrevSplit.RoleType AndAlso .AllowanceName = wPrevSplit.AllowanceName Then
                                                            wPrevSplit.Span.EndTime = .Span.EndTime
                                                            useSubmit.Rows(wSubIndex).Days(wintStartDay).PaidSplits.RemoveAt(wSplitIndex)
                                                        Else
                                                            ' A contiguous split whose department, role or
                                                            ' allowance differs stays separate and counts as a
                                                            ' long shift.
                                                            wblnFoundLong = True
                                                            ' Keeps the latest post-midnight start found
                                                            ' across all staff. It becomes the request's toDate
                                                            ' in place of the period end.
                                                            If wdtNewDateLong < wdtDateFrom Then
                                                                wdtNewDateLong = wdtDateFrom
                                                            End If
                                                        End If
                                                    Else
                                                        ' The previous split does not end where this one
                                                        ' starts, so this split stands alone and counts as a
                                                        ' long shift.
                                                        wblnFoundLong = True
                                                        If wdtNewDateLong < wdtDateFrom Then
                                                            wdtNewDateLong = wdtDateFrom
                                                        End If
                                                    End If
                                                ElseIf useSubmit.Rows(wSubIndex).Days(wintStartDay).PaidSplits.Count = 1 Then
                                                    wblnFoundLong = True
                                                    If wdtNewDateLong < wdtDateFrom Then
                                                        wdtNewDateLong = wdtDateFrom
                                                    End If
                                                End If
                                            End If
                                        End With
                                    Next
                                End If
                            End If
                        End If

                    End If

                End If

            Next

            ' Request header: entries are approved and replace existing ones, and employees,
            ' locations and work types are all identified by external ID.
            Dim wTimesheets As New KeyPay.clsKeyPayTimesheets
            wTimesheets.approved = True
            wTimesheets.employeeIdType = "externalID"
            ' fromDate is midnight of the period start with a zero offset, written as the compact
            ' yyyyMMdd date followed by T00:00:00+0000.
            wTimesheets.fromDate = wdtWeekStart.ToString("yyyyMMdd") & "T00:00:00+0000"
            wTimesheets.locationIdType = "externalID"
            wTimesheets.replaceExisting = True
            ' With wblnFoundLong True, the date of the latest post-midnight start is sent, such as
            ' the day after the period end. Otherwise the period end itself is sent at midnight.
            wTimesheets.toDate = If(wblnFoundLong, (wdtNewDateLong).ToString("yyyy-MM-dd"), gWeekEndDate.ToString("yyyyMMdd") & "T00:00:00+0000")
            wTimesheets.workTypeIdType = "externalID"
            wTimesheets.timesheets = New List(Of KeyPay.clsKeyPayTimesheets.clTimesheets)

            Dim wstrMain As String = ""

            ' A site name that is not in the site list falls back to the first site (index 0).
            wintSite = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
            If wintSite = -1 Then
                wintSite = 0
            End If

            wstrSeparatiePayrollForMainSite = _comodFiles.GarviDex.Sites(wintSite).SeparatePayrollForMainSite
            ' The batch name is used only when pay-group batches are on and company files are
            ' chosen by batch; otherwise wstrMain stays empty when passed to GetDBMapping.
            If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then
                wstrMain = _comodFiles.GarviDex.Sites(wintSite).PayGroupBatch
            End If

            ' Second pass builds the entries over every day of the period for each eligible row.
            ' Merges made in the first pass already show in the last day's splits, so a merged
            ' pair is sent as one timesheet.
            For wSubIndex = 0 To useSubmit.Rows.Count - 1

                Dim wintStaffIndex As Integer = useSubmit.Staff.IndexOf(useSubmit.Rows(wSubIndex).StaffCode, True)

                If wintStaffIndex <> -1 Then

                    If Not useSubmit.Staff(wintStaffIndex).DoNotShowOnTimesheet Then

                        Dim wPayGroup As clGroups.clGroup = GetPayGroup(useSubmit.Staff, useSubmit.Rows(wSubIndex).StaffCode, useSubmit.PayGroups)

                        If Not wPayGroup Is Nothing AndAlso Not wPayGroup.NotToPayroll Then

                            For wDayIndex = 0 To If(gWeekly, 6, 13)
                                wdtNewDate = useSubmit.TimeSheetStartDate.AddDays(wDayIndex)

                                For wSplitIndex = 0 To useSubmit.Rows(wSubIndex).Days(wDayIndex).PaidSplits.Count - 1

                                    With useSubmit.Rows(wSubIndex).Days(wDayIndex).PaidSplits(wSplitIndex)
                                        If .Span.StartTime = .Span.EndTime Then
                                            'Ignore zero time splits as they probably just contain bookings.
                                            Continue For
                                        End If

                                        ' Staff who do not match a loaded employee by first name
                                        ' and surname produce no entries.
                                        Dim KPEmp As clsKeyPayEmployees = GetEmployee(mgEmployees, useSubmit.Staff(wintStaffIndex).FirstName, useSubmit.Staff(wintStaffIndex).Surname)

                                        If KPEmp IsNot Nothing Then

                                            Dim wstrColumn As String = ""

                                            ' Resolves the work-type name. It takes the first role
                                            ' with this name that applies to the pay group, then
                                            ' that role's first rule not marked unavailable for
                                            ' this weekday, then the pay column the rule names. A
                                            ' column marked NotToPayroll leaves the name blank.
                                            If .RoleType <> "" Then
                                                For wColIndex = 0 To useSubmit.PayGroups.Roles.Count - 1
                                                    If useSubmit.PayGroups.Roles(wColIndex).Name = .RoleType AndAlso useSubmit.PayGroups.Roles(wColIndex).ApplicGroups.Contains(wPayGroup.Name) Then
                                                        For wRuleIndex = 0 To useSubmit.PayGroups.Roles(wColIndex).Rules.Count - 1
                                                            ' NADays is indexed by the weekday value
                                                            ' GetDayIndexFromMonday returns for the split's
                                                            ' date.
                                                            Dim wintDayIndex As Integer = GetDayIndexFromMonday(wdtNewDate)
                                                            If Not useSubmit.PayGroups.Roles(wColIndex).Rules(wRuleIndex).NADays(wintDayIndex) Then
                                                                For wIndex = 0 To useSubmit.PayGroups.Columns.Count - 1
                                                                    If useSubmit.PayGroups.Columns(wIndex).Name = useSubmit.PayGroups.Roles(wColIndex).Rules(wRuleIndex).Col Then
                                                                        If useSubmit.PayGroups.Columns(wIndex).NotToPayroll Then
                                                                            Exit For
                                                                        End If
                                                                        wstrColumn = GetDBMapping(useSubmit.PayGroups, RunningParallel, wstrMain, SiteName, wstrSeparatiePayrollForMainSite, useSubmit.Staff(wintStaffIndex), Mappings, wPayGroup.Name, useSubmit.PayGroups.Columns(wIndex).NameOrAlias, False)
                                                                        Exit For
                                                                    End If
                                                                Next
                                                                ' Only the first rule usable on this day counts,
                                                                ' even when no column with its name is found.
                                                                Exit For
                                                            End If
                                                        Next
                                                        Exit For
                                                    End If
                                                Next
                                            End If

                                            Dim wWorkTypeID As String = ""
                                            ' Looks up the resolved name among the loaded work
                                            ' types; the first match supplies the ID.
                                            If wstrColumn <> "" Then
                                                For wintWorkTypeIndex As Integer = 0 To mgTrackCats.Count - 1
                                                    If mgTrackCats(wintWorkTypeIndex).Name = wstrColumn Then
                                                        wWorkTypeID = mgTrackCats(wintWorkTypeIndex).ID
                                                        Exit For
                                                    End If
                                                Next
                                            End If

                                            Dim wTimesheet As New KeyPay.clsKeyPayTimesheets.clTimesheets
                                            wTimesheet.employeeId = KPEmp.externalID

                                            Dim wStartTime As New Date
                                            Dim wEndTime As New Date

                                            ' Both ends are converted against the same calendar
                                            ' day, the day that holds the split.
                                            wdtDateFrom = .Span.StartTime.ToDate(wdtNewDate.Date, False)
                                            Dim wdtDateTo As Date = .Span.EndTime.ToDate(wdtNewDate.Date, False)

                                            ' Rebuilding each date from a string with minutes
                                            ' precision drops the seconds, so 09:30:45 becomes
                                            ' 09:30:00.
                                            wStartTime = CDate(wdtDateFrom.ToString("yyyy/MM/dd HH:mm"))
                                            wEndTime = CDate(wdtDateTo.ToString("yyyy/MM/dd HH:mm"))

                                            ' The start and end are put on the timesheet with
                                            ' their date and time of day.
                                            wTimesheet.startTime = wStartTime.ToString("yyyy-MM-dd'T'HH':'mm':'ss")
                                            wTimesheet.endTime = wEndTime.ToString("yyyy-MM-dd'T'HH':'mm':'ss")

                                            ' units and rate are sent as zero, and leave, pay
                                            ' category and classification as placeholder text, so
                                            ' only the times, work type and location carry data.
                                            wTimesheet.units = 0

                                            ' A work type that cannot be resolved is sent as the
                                            ' literal text not exported instead of an empty ID.
                                            wTimesheet.workTypeId = If(wWorkTypeID = "", "not exported", wWorkTypeID)

                                            Dim wintDeptIndex As Integer = -1
                                            Dim wstrDeptJobID As String = ""

                                            ' Departments are looked up only when department use
                                            ' is switched on; otherwise the index stays -1 and
                                            ' locationId gets the placeholder.
                                            If _comodFiles.Depts.Use Then
                                                wintDeptIndex = Departments.IndexOf(.Department)
                                            End If

                                            If wintDeptIndex <> -1 Then
                                                Dim wstrDeptName As String = ""
                                                ' Parallel runs use the department's parallel job
                                                ' name and other runs its normal job name; that name
                                                ' is then matched against the locations in
                                                ' mgPayCats.
                                                wstrDeptName = If(RunningParallel, Departments.Items(wintDeptIndex).ParallelMYOBJob, Departments.Items(wintDeptIndex).MYOBJob)
                                                If wstrDeptName <> "" Then
                                                    For wintDeptJobIndex As Integer = 0 To mgPayCats.Count - 1
                                                        If mgPayCats(wintDeptJobIndex).Name = wstrDeptName Then
                                                            wstrDeptJobID = mgPayCats(wintDeptJobIndex).ID
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            End If

                                            wTimesheet.locationId = If(wstrDeptJobID = "", "not exported", wstrDeptJobID)

                                            ' The comment carries today's date in day/month/year
                                            ' form, not the period dates.
                                            wTimesheet.comments = "Uploaded By Bridato on " & Now.Date.ToString("dd/MM/yyyy")

                                            wTimesheet.breaks = New List(Of KeyPay.Breaks)

                                            wTimesheet.status = "Submitted"
                                            wTimesheet.rate = 0
                                            wTimesheet.leaveCategoryId = "not exported"
                                            wTimesheet.payCategoryId = "not exported"
                                            wTimesheet.classificationId = "not exported"
                                            wTimesheets.timesheets.Add(wTimesheet)
                                        End If

                                    End With

                                Next

                            Next

                        End If

                    End If

                End If

                ' In individual mode the batch is sent and cleared after each staff row, so one
                ' request goes out per row that produced entries. A failure returns False after
                ' earlier rows have already been sent.
                If wTimesheets.timesheets.Count > 0 AndAlso Mappings.CreateXeroEntriesIndividually Then
                    If Not KeyPay.modKeyPay.CreateTimesheets(gParentForm, wTimesheets, modEnums.enmPayrollFormat.KEYPAY_TIMES, outError) Then
                        Return False
                    End If
                    wTimesheets.timesheets.Clear()
                End If

            Next

            ' Otherwise every row's entries go in one request after the loop.
            If Not Mappings.CreateXeroEntriesIndividually Then
                If Not KeyPay.modKeyPay.CreateTimesheets(gParentForm, wTimesheets, modEnums.enmPayrollFormat.KEYPAY_TIMES, outError) Then
                    Return False
                End If
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Linear search that needs both names to be equal; when two employees share a name the first
    ''' is returned, and Nothing is returned when none match.
    ''' </summary>
    Private Function GetEmployee(LocalEmployees As List(Of KeyPay.clsKeyPayEmployees), FirstName As String, Surname As String) As KeyPay.clsKeyPayEmployees

        For i As Integer = 0 To LocalEmployees.Count - 1

            If LocalEmployees.Item(i).FirstName = FirstName AndAlso LocalEmployees.Item(i).Surname = Surname Then
                Return LocalEmployees.Item(i)
            End If

        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Re-enables the parent form and clears the wait cursor; it does nothing if Initialise has not
    ''' supplied a form.
    ''' </summary>
    Private Sub ResetWaitCursor()

        If gParentForm IsNot Nothing Then
            gParentForm.UseWaitCursor = False
            gParentForm.Enabled = True
        End If

    End Sub

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True

    End Function

    ''' <summary>
    ''' Must run before Finish_Current_Store for each store. It records the period type and replaces
    ''' the cached lists, so nothing loaded for an earlier store carries over.
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

        Dim wblnOK As Boolean = True
        gWeekly = IsWeekly
        gFileName = FileName
        gUserID = UserID

        mgEmployees = New List(Of KeyPay.clsKeyPayEmployees)
        mgPayCats = New List(Of modXero.clsPayCat)
        mgTrackCats = New List(Of modXero.clsPayCat)

        mgPayGroup = payUse

        ' The Do ... Loop While False runs once; Exit Do acts as an early break that skips the
        ' remaining loads.
        Do
            ' Selects the company file before any read; a non-empty return value is taken as the
            ' error text.
            outError = KeyPay.modKeyPay.SetCompanyInfo(gParentForm, gUserID, gFileName, Mappings.UseManualXeroAuth)

            If outError = "" Then
                'Company file name entry ok
            Else
                Return False
            End If

            ' Each failed load restores the cursor and ends the pass with False, keeping the
            ' service's message in outError.
            If Not KeyPay.modKeyPay.GetEmployees(gParentForm, mgEmployees, outError) Then
                Me.ResetWaitCursor()
                wblnOK = False
                Exit Do
            End If

            If Not KeyPay.modKeyPay.GetBusinessLocations(gParentForm, mgPayCats, outError) Then
                Me.ResetWaitCursor()
                wblnOK = False
                Exit Do
            End If

            If Not KeyPay.modKeyPay.GetBusinessWorkTypes(gParentForm, mgTrackCats, outError) Then
                Me.ResetWaitCursor()
                wblnOK = False
                Exit Do
            End If

        Loop While False

        Return wblnOK

    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True

    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True

    End Function

    ''' <summary>
    ''' Adds one job name per configured department, using the parallel job when RunningParallel is
    ''' set, then appends one empty string. Two departments give three entries.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

        Dim wintMax As Integer
        Dim wintThis As Integer

        outResult = New List(Of String)

        wintMax = _comodFiles.GarviDex.Departments.Count - 1
        For wintThis = 0 To wintMax
            outResult.Add(If(Not RunningParallel, _comodFiles.GarviDex.Departments(wintThis).MYOBJob, _comodFiles.GarviDex.Departments(wintThis).ParallelMYOBJob))
        Next

        outResult.Add("")

        Read_Jobs = True

    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True

    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True

    End Function

    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As System.Collections.Generic.List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True

    End Function

    ''' <summary>
    ''' Only restores the parent form's cursor and enabled state.
    ''' </summary>
    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
        Me.ResetWaitCursor()

    End Sub

    ''' <summary>
    ''' Allows departments to be mapped to codes and returns no title text.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return ""

    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return True

    End Function

    ''' <summary>
    ''' Disables the form and shows a wait cursor while the service is queried. The cursor and form
    ''' are restored on every path.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of modXero.clsPayCat), ByRef outTrackCats As List(Of modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

        Dim wTrackCats As List(Of modXero.clsPayCat)

        Dim wstrError As String
        Dim wstrSelectedDataBase As String

        Form.Enabled = False
        Form.UseWaitCursor = True

        ' Stored so that a later RefreshAccrualsList call selects the company with the same user.
        gUserID = UserID

        wstrError = ""
        wstrSelectedDataBase = ""

        ' The company file comes from the site mappings, not from gFileName.
        If Not GetCompanyFileForMapping(Form, Mappings, SiteName, wstrSelectedDataBase) Then
            Form.UseWaitCursor = False
            Form.Enabled = True
            Return False
        End If

        wstrError = KeyPay.modKeyPay.SetCompanyInfo(Form, UserID, wstrSelectedDataBase, Mappings.UseManualXeroAuth)

        If wstrError = "" Then
            'Company file name entry ok
        Else
            Form.UseWaitCursor = False
            Form.Enabled = True
            Return False
        End If

        wTrackCats = New List(Of modXero.clsPayCat)
        ' Work types are fetched into a new list and appended to outPayCats, which the caller must
        ' supply; entries already in it are kept.
        If Not KeyPay.modKeyPay.GetBusinessWorkTypes(Form, wTrackCats, wstrError) Then
            ' Only this failure reaches ErrorExit and shows the service's message; the earlier
            ' failures return without one.
            GoTo ErrorExit
        End If

        outPayCats.AddRange(wTrackCats)

        Form.UseWaitCursor = False
        Form.Enabled = True
        Return True

ErrorExit:

        Form.UseWaitCursor = False
        Form.Enabled = True
        MessageBox.modMessageBox.Show(Form, wstrError, "ARC")
        Return False

    End Function

    ''' <summary>
    ''' Picks the company file in one of three ways. With mapping by site, the file recorded for
    ''' SiteName is used. With batch mapping under pay-group batches, it takes the first mapped file
    ''' whose site shares SiteName's batch. Otherwise the first mapped file is used. Any failure
    ''' shows a message and returns False.
    ''' </summary>
    Public Function GetCompanyFileForMapping(Form As Form, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outCoFile As String) As Boolean

        Dim wintCoFileIndex As Integer
        Dim wblnFound As Boolean
        Dim wintGarviDexSiteIndex As Integer
        Dim wstrPayGroupBatch As String
        Dim wintMax As Integer
        Dim wintThis As Integer
        Dim wintGarviDexSystemSiteIndex As Integer
        Dim wMappings As clGlobalSettings.MyobSettings

        ' Single-pass Do loop: GoTo GetDefaultCoFile jumps to the label inside it, and Exit Do
        ' ends each successful branch.
        Do
            wMappings = Mappings

            If _comodFiles.GarviDex.MYOBBySite Then
                wintCoFileIndex = wMappings.IndexOfCompanyFile(SiteName)
                If wintCoFileIndex <> -1 Then
                    outCoFile = wMappings.CompanyFiles(wintCoFileIndex).CompanyFile
                    If outCoFile = "" Then
                        MessageBox.modMessageBox.Show(Form, "" & _comodFiles.GarviDex.GetFullSiteName(wMappings.CompanyFiles(wintCoFileIndex).SiteName) & "")
                        Return False
                    End If
                Else
                    MessageBox.modMessageBox.Show(Form, "")
                    Return False
                End If
            Else
                If _comodFiles.GarviDex.UsePayGroupBatches Then
                    If Not _comodFiles.GarviDex.MYOBByBatch Then
                        GoTo GetDefaultCoFile
                    End If
                    wintGarviDexSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
                    If wintGarviDexSiteIndex = -1 Then
                        MessageBox.modMessageBox.Show(Form, "" & SiteName & ") doesn't exist in the Scheduler site mappings")
                        Return False
                    End If
                    wblnFound = False
                    wstrPayGroupBatch = _comodFiles.GarviDex.Sites(wintGarviDexSiteIndex).PayGroupBatch
                    wintMax = wMappings.CompanyFiles.Count - 1
                    ' Example: SiteName is in batch B, and company files exist for sites X in
                    ' batch A and Y in batch B, so Y's file is chosen. Every mapped site passed
                    ' must exist in the site list; an unknown one stops the search even if a later
                    ' entry would match.
                    For wintThis = 0 To wintMax
                        wintGarviDexSystemSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(wMappings.CompanyFiles(wintThis).SiteName)
                        If wintGarviDexSystemSiteIndex = -1 Then
                            MessageBox.modMessageBox.Show(Form, "" & wMappings.CompanyFiles(wintThis).SiteName & ") doesn't exist in the Scheduler site mappings")
                            Return False
                        End If
                        If _comodFiles.GarviDex.Sites(wintGarviDexSystemSiteIndex).PayGroupBatch = wstrPayGroupBatch Then
                            outCoFile = wMappings.CompanyFiles(wintThis).CompanyFile
                            If outCoFile = "" Then
                                MessageBox.modMessageBox.Show(Form, "" & _comodFiles.GarviDex.GetFullSiteName(wMappings.CompanyFiles(wintThis).SiteName) & "")
                                Return False
                            End If
                            wblnFound = True
                            Exit For
                        End If
                    Next
                    If Not wblnFound Then
                        MessageBox.modMessageBox.Show(Form, "Page Group Batch (" & wstrPayGroupBatch & ") doesn't exist in the Scheduler site mappings")
                        Return False
                    End If
                Else
                    GoTo GetDefaultCoFile
                End If
            End If
            Exit Do

GetDefaultCoFile:
            ' The default case needs at least one mapping, and the first one must have a non-empty
            ' file.
            If wMappings.CompanyFiles.Count = 0 Then
                MessageBox.modMessageBox.Show(Form, "")
                Return False
            End If
            If wMappings.CompanyFiles(0).CompanyFile <> "" Then
                outCoFile = wMappings.CompanyFiles(0).CompanyFile
            Else
                MessageBox.modMessageBox.Show(Form, "" & _comodFiles.GarviDex.GetFullSiteName(wMappings.CompanyFiles(0).SiteName) & "")
                Return False
            End If
            Exit Do
        Loop While False

        wMappings = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Tells the caller that columns can be mapped per staff member, that the value is not free
    ''' text, and that the singular and plural labels are the same.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = False
        Pluralised = "Pay Category"
        Return "Pay Category"

    End Function

    ''' <summary>
    ''' True selects the part-period label; False selects the submit label.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText

        Dim wstrText As String

        Select Case ForPartPeriod
            Case True
                wstrText = "Push By Store (S&W)"
            Case Else
                wstrText = "Push At Submit"
        End Select

        Return wstrText

    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType

        Return "Timesheets"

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
    ''' Follows the same steps as RefreshTimesheetColumnCodeList but fetches leave categories into
    ''' outAccruals. It selects the company with the gUserID stored by an earlier call, and every
    ''' failure after the company file is found goes to ErrorExit and shows the message.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList

        Dim wstrError As String
        Dim wstrSelectedDataBase As String

        Form.Enabled = False
        Form.UseWaitCursor = True

        wstrError = ""
        wstrSelectedDataBase = ""

        If Not GetCompanyFileForMapping(Form, Mappings, SiteName, wstrSelectedDataBase) Then
            Form.UseWaitCursor = False
            Form.Enabled = True
            Return False
        End If

        wstrError = KeyPay.modKeyPay.SetCompanyInfo(Form, gUserID, wstrSelectedDataBase, Mappings.UseManualXeroAuth)
        If wstrError <> "" Then
            GoTo ErrorExit
        End If

        If Not KeyPay.modKeyPay.GetLeaveCats(Form, outAccruals, wstrError) Then
            GoTo ErrorExit
        End If

        Form.UseWaitCursor = False
        Form.Enabled = True
        Return True

ErrorExit:

        Form.UseWaitCursor = False
        Form.Enabled = True
        MessageBox.modMessageBox.Show(Form, wstrError, "ARC")
        Return False

    End Function

End Class
End Namespace

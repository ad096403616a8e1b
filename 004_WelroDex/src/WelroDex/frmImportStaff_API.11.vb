' Reads employee records from the MYOB Advanced API for the current site and fills the
' converted-data grid with rows for staff who are new or whose details differ from the existing
' staff list. LoadStaffFromMyob disables the form, clears the grid, resolves the site's API
' settings and fetches employees with their pay details. For each qualifying employee it picks an
' active position and today's pay rate, builds display values, and looks the person up in
' _staffList by payroll code or by name. A row is added only when nothing matches or some compared
' field differs, and controls are re-enabled at each of the method's three exit points.
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0

Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits Form

#Region "Staff Import"
    ''' <summary>
    ''' The grid is rebuilt from scratch on each call, and the rows are cleared before any API work,
    ''' so a failed settings lookup or API call leaves the grid empty.
    ''' </summary>
    Private Sub LoadStaffFromMyob()

        Dim employeeRecord As MYOB_Advanced._comodMYOB_Advanced_API.EmployeeData = Nothing
        Dim gotRecord As Boolean
        Dim empIdx As Integer
        Dim payrollCode As String
        Dim fName As String
        Dim sName As String
        Dim dobString As String
        Dim hourlyRate As Single
        Dim genderValue As String
        Dim staffEmail As String
        Dim contactPhone As String
        Dim startDate As String
        Dim payGroup As String
        Dim idx As Integer
        Dim addRow As Boolean
        ' Used only to compose a full name for name-based matching.
        Dim muc As clStaff.Entry
        Dim staffLine As StaffListItem
        Dim dobSame As Boolean
        Dim rateSame As Boolean
        Dim emailSame As Boolean
        Dim existingEmail As String

        SetAllControlsEnabled(False)

        CType(GetGridRows(GetConvertedDataGrid(Me)), uctGrid.rowAddInfo).Clear()

        'load the group column with the pay rate groups for this site only
        UctGridConvertedData.usrColumns(10).ComboList.Items.Clear()
        ' The combo list is cleared before being populated from PayGroupNames, so repeated loads
        ' do not accumulate duplicate entries.
        UctGridConvertedData.usrColumns(10).ComboList.Populate(PayGroupNames)

        'get the API details for this site
        Dim err As String = ""
        Dim myobAdvancedSettings As New clGlobalSettings.MyobSettings.clMYOBAdvanced
        Dim cMappings = Mappings
        Dim siteName = GarvidexSettings.Sites(SiteIndex).SiteName

        ' If the site's MYOB company cannot be resolved, the method re-enables the controls and
        ' stops; err is not shown to the user here.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, cMappings, siteName, err, "", False, False, myobAdvancedSettings) Then
            SetAllControlsEnabled(True)
            Exit Sub
        End If

        Dim apiError As String = ""
        Dim apiData As New MYOB_Advanced._comodMYOB_Advanced_API.EmployeeDataWithPayDetails

        ' On success, apiData holds both the employee list and a separate pay-details list, which
        ' are joined on EmployeeID further down.
        If MYOB_Advanced._comodMYOB_Advanced_API.GetEmployees(Me, myobAdvancedSettings.URL, myobAdvancedSettings.ClientId, myobAdvancedSettings.ClientSecret, True, apiData, apiError) = False Then
            ShowMessageWithCaption(Me, apiError, "MYOB Advanced")
            SetAllControlsEnabled(True)
            Exit Sub
        End If

        For n As Integer = 0 To apiData.EmployeeData.Count - 1

            employeeRecord = apiData.EmployeeData(n)

            ' Only employees whose status equals resource item 243138 and who have a main contact
            ' are considered; Status itself is not checked for Nothing.
            If employeeRecord.Status.value = CStr(GetResourceItem(243138)) Then
                If Not employeeRecord.MainContact Is Nothing Then

                    'look for the most recent active position on the employment history
                    gotRecord = True
                    ' gotRecord starts True so employees with no employment history are still
                    ' imported, with empIdx -1 and a blank start date; when history exists, at
                    ' least one active entry is required.
                    empIdx = -1

                    If Not employeeRecord.EmploymentHistory Is Nothing Then
                        If employeeRecord.EmploymentHistory.Count > 0 Then

                            gotRecord = False

                            ' The scan runs from the end, so the last active entry in the list
                            ' wins; for entries 0 active, 1 inactive, 2 active, empIdx becomes 2.
                            For histIdx As Integer = employeeRecord.EmploymentHistory.Count - 1 To 0 Step -1
                                If Not employeeRecord.EmploymentHistory(histIdx).Active Is Nothing Then
                                    If employeeRecord.EmploymentHistory(histIdx).Active.value Then
                                        gotRecord = True
                                        empIdx = histIdx
                                        Exit For
                                    End If
                                End If
                            Next

                        End If
                    End If

                    If gotRecord Then

                        payrollCode = employeeRecord.EmployeeID.value
                        fName = employeeRecord.MainContact.FirstName.value
                        sName = employeeRecord.MainContact.LastName.value
                        dobString = ""
                        hourlyRate = 0

                        'look for the pay details that match the staff member
                        For ids As Integer = 0 To apiData.EmployeePayDetails.Count - 1

                            ' Pay details are joined to the employee by EmployeeID, and only the
                            ' first entry with a matching ID is used.
                            If Not apiData.EmployeePayDetails(ids).EmployeeID Is Nothing Then
                                If Not employeeRecord.EmployeeID Is Nothing Then
                                    If apiData.EmployeePayDetails(ids).EmployeeID.value = employeeRecord.EmployeeID.value Then

                                        If Not apiData.EmployeePayDetails(ids).Status Is Nothing Then
                                            If apiData.EmployeePayDetails(ids).Status.value = CStr(GetResourceItem(243138)) Then

                                                'use the pay rate of the pay group that is in effect today
                                                For pg As Integer = 0 To apiData.EmployeePayDetails(ids).PayGroups.Count - 1

                                                    ' A pay group applies when its effective date is
                                                    ' empty or not after today and its expiry date is
                                                    ' empty or after today; a group expiring today is
                                                    ' excluded. If several groups apply, the loop does
                                                    ' not stop, so the last one with a rate wins.
                                                    If (apiData.EmployeePayDetails(ids).PayGroups(pg).EffectiveDate.value Is Nothing OrElse apiData.EmployeePayDetails(ids).PayGroups(pg).EffectiveDate.value <= Now.Date) AndAlso (apiData.EmployeePayDetails(ids).PayGroups(pg).ExpiryDate.value Is Nothing OrElse apiData.EmployeePayDetails(ids).PayGroups(pg).ExpiryDate.value > Now.Date) Then
                                                        If Not apiData.EmployeePayDetails(ids).PayGroups(pg).HourlyRate Is Nothing Then
                                                            If Not apiData.EmployeePayDetails(ids).PayGroups(pg).HourlyRate.value Is Nothing Then
                                                                hourlyRate = CSng(apiData.EmployeePayDetails(ids).PayGroups(pg).HourlyRate.value)
                                                            End If
                                                        End If
                                                    End If

                                                Next

                                            End If
                                        End If

                                        ' The search stops at the first ID match even when its
                                        ' status did not qualify, in which case hourlyRate stays
                                        ' 0.
                                        Exit For

                                    End If
                                End If
                            End If

                        Next

                        ' Gender defaults to resource item 31058 and is replaced below only by a
                        ' non-empty API value that differs from resource item 349500.
                        genderValue = CStr(GetResourceItem(31058))

                        'date of birth
                        If Not employeeRecord.MainContact.DateOfBirth Is Nothing Then
                            If Not employeeRecord.MainContact.DateOfBirth.value Is Nothing Then
                                If IsDate(employeeRecord.MainContact.DateOfBirth.value) Then
                                    If employeeRecord.MainContact.DateOfBirth.value <> Date.MinValue Then
                                        ' Date.MinValue is treated as no date. The "dd MMM yyyy"
                                        ' text is later parsed back with CDate for the comparison
                                        ' against the existing record.
                                        dobString = employeeRecord.MainContact.DateOfBirth.value.Value.ToString("dd MMM yyyy")
                                    End If
                                End If
                            End If
                        End If

                        'gender
                        If Not employeeRecord.MainContact.Gender Is Nothing Then
                            If Not employeeRecord.MainContact.Gender.value Is Nothing Then
                                If employeeRecord.MainContact.Gender.value <> "" Then
                                    If employeeRecord.MainContact.Gender.value <> CStr(GetResourceItem(349500)) Then
                                        genderValue = employeeRecord.MainContact.Gender.value
                                    End If
                                End If
                            End If
                        End If

                        ' Email is read without a Nothing check on the Email field.
                        staffEmail = employeeRecord.MainContact.Email.value

                        contactPhone = ""
                        contactPhone = BuildContactPhone(employeeRecord.MainContact)

                        'start date of the active position
                        startDate = ""

                        If Not employeeRecord.EmploymentHistory Is Nothing Then
                            If empIdx <> -1 Then
                                If Not employeeRecord.EmploymentHistory(empIdx).StartDate Is Nothing Then
                                    If Not employeeRecord.EmploymentHistory(empIdx).StartDate.value Is Nothing Then
                                        If IsDate(employeeRecord.EmploymentHistory(empIdx).StartDate.value) Then
                                            If employeeRecord.EmploymentHistory(empIdx).StartDate.value <> Date.MinValue Then
                                                ' The start date comes only from the active position
                                                ' chosen above, so it stays blank when empIdx is -1.
                                                startDate = employeeRecord.EmploymentHistory(empIdx).StartDate.value.Value.ToString("dd MMM yyyy")
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        payGroup = ""

                        'is the staff member already present in the system
                        idx = -1

                        ' The radio button chooses the match key: the external payroll code, or
                        ' the full name composed from surname and first name.
                        If CType(GetPayrollCodeRadio(Me), RadioButton).Checked Then
                            idx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(_staffList, LookupKey, payrollCode, False, False, False)
                        Else
                            muc = New clStaff.Entry
                            muc.Surname = sName
                            muc.FirstName = fName
                            idx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(LookupKey, _staffList, muc.FullName(False, False, False, False), False, False, False, False, LookupKey, False)
                        End If

                        addRow = True

                        If idx <> -1 Then

                            ' The pay group is taken from the existing staff record, so rows for
                            ' staff not already present carry a blank pay group.
                            payGroup = _staffList.Items(idx).PayGroup
                            staffLine = _staffList.Items(idx)

                            'check for the same data
                            dobSame = Not ((Not staffLine.DOB.Set And dobString <> "") Or (staffLine.DOB.Set AndAlso dobString <> "" AndAlso CDate(dobString).ToShortDateString() <> staffLine.DOB.Value.ToShortDateString()))
                            rateSame = True
                            emailSame = False

                            existingEmail = ""

                            ' The stored email takes part in the comparison only when payroll is
                            ' not centralised, or when this location is the bureau. Otherwise
                            ' existingEmail stays "" and any non-empty API email counts as a
                            ' change.
                            If GarvidexSettings.CentralisedPayrollBureau AndAlso GarvidexSettings.ThisLocationIsPayrollBureau Then
                                existingEmail = staffLine.Email
                            ElseIf Not GarvidexSettings.CentralisedPayrollBureau Then
                                existingEmail = staffLine.Email
                            End If

                            emailSame = (existingEmail = staffEmail)

                            ' A zero API rate, meaning no current pay group was found, never marks
                            ' the rate as changed.
                            If hourlyRate <> staffLine.BaseHourlyRate AndAlso hourlyRate > 0 Then
                                rateSame = False
                            End If

                            ' When running in parallel, the API code is compared with the parallel
                            ' payroll code rather than the external one.
                            If sName = staffLine.Surname AndAlso fName = staffLine.FirstName AndAlso emailSame AndAlso rateSame AndAlso dobSame AndAlso payGroup = staffLine.PayGroup AndAlso payrollCode = If(RunningParallel, staffLine.ParallelPayrollCode, staffLine.ExternalPayrollCode) Then
                                'nothing has changed for this staff member
                                addRow = False
                            End If

                        End If

                        If addRow Then
                            ' Row values in order: selected flag, surname, first name, rate, DOB,
                            ' pay group, a blank column, payroll code, email, phone, gender, start
                            ' date, and whether the person already exists.
                            CType(GetGridRows(GetConvertedDataGrid(Me)), uctGrid.rowAddInfo).Add(Nothing, New Object() {True, sName, fName, hourlyRate, dobString, payGroup, "", payrollCode, staffEmail, contactPhone, genderValue, startDate, Not (idx = -1)})
                        End If

                    End If

                End If
            End If

            ' The record is cleared before the next iteration.
            employeeRecord = Nothing

        Next

        SetAllControlsEnabled(True)

    End Sub

#End Region

End Class
End Namespace

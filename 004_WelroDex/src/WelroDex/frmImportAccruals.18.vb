' Fills the accruals import grid with leave balances read from one of two payroll sources: a
' QuickBooks company file through QBFC, or a Reckon One company through modReckon_One. Both
' routines clear the grid, resolve the company for the selected site and fetch the employee list.
' Each employee is then matched to _staffList by full name, and employees with no match are
' skipped. For a matched employee, the site settings decide how each source leave item maps to a
' local accrual through GetDBAccrualMapping, and only items with a non-empty mapping become grid
' rows. Each row pairs the balance GetAccrualHours gives for that staff index with the figure from
' the payroll source.
Imports Interop.QBFC10
Imports WelroDex.MessageBox
Imports WelroDex.Reckon_One

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits Form

#Region " GLOBAL VARIABLES "

#End Region

#Region " PROGRAMMER DEFINED PROCEDURES FUNCTIONS "

#Region " Intuit Quickbooks "

    ''' <summary>
    ''' Reads active QuickBooks employees, then adds up to two rows per matched employee: one for
    ''' sick hours and one for vacation hours, each converted from an hours, minutes and seconds
    ''' value to decimal hours.
    ''' </summary>
    Private Sub ImportQuickBooksAccruals()

        ' Purpose : Update frmImportAccruals with the Accruals from Intuit Quickbooks
        ' Output  : N/A

        Dim sCompanyFile As String = ""
        Dim sessionManager As QBSessionManager
        Dim requestMsgSet As IMsgSetRequest
        Dim responseMsgSet As IMsgSetResponse
        Dim responseList As IResponseList
        Dim response As IResponse
        Dim employeeRetList As IEmployeeRetList
        Dim employeeRet As IEmployeeRet
        Dim entData As clStaff.Entry
        Dim iStaffIndex As Integer
        Dim iSiteIndex As Integer
        Dim iLast As Integer
        Dim i As Integer
        Dim iSickHours As Short
        Dim iSickMinutes As Short
        Dim iSickSeconds As Short
        Dim iLeaveHours As Short
        Dim iLeaveMinutes As Short
        Dim iLeaveSeconds As Short
        Dim bNegative As Boolean
        Dim hrsSick As Single
        Dim hrsLeave As Single
        Dim sSickAccrual As String
        Dim sLeaveAccrual As String

        sessionManager = New QBSessionManager()
        ' The request set holds a single employee query, so the response list read later has its
        ' answer at position 0.
        requestMsgSet = sessionManager.CreateMsgSetRequest(CStr(GetResourceString(163680)), 2, 0)
        ' Stays Nothing if any step of the connection fails, so the check after the Try block can
        ' stop the import.
        responseMsgSet = Nothing
        requestMsgSet.AppendEmployeeQueryRq()

        ' Cleared before the company is resolved, so a cancelled selection leaves an empty grid
        ' rather than stale rows.
        UctGridConvertedData.usrRows.Clear()

        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _globalSettings.MYOB, _garviDexSettings.Sites(miSiteIndex).SiteName, sCompanyFile, "", False, False, Nothing) Then Exit Sub

        Try
            ' Connecting, opening the session and sending the request share one Try, so a failure
            ' at any step shows its message and sends no further calls.
            sessionManager.OpenConnection(CStr(GetResourceString(163660)), CStr(GetResourceString(163660)))
            sessionManager.BeginSession(sCompanyFile, ENOpenMode.omDontCare)
            responseMsgSet = sessionManager.DoRequests(requestMsgSet)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        Finally
            ' EndSession and CloseConnection each have their own Try, so a failure in one still
            ' lets the other run, and their errors are discarded because the request has already
            ' finished or failed.
            If sessionManager IsNot Nothing Then
                Try
                    sessionManager.EndSession()
                Catch
                End Try
                Try
                    sessionManager.CloseConnection()
                Catch
                End Try
            End If
        End Try

        If responseMsgSet Is Nothing Then Exit Sub

        responseList = responseMsgSet.ResponseList
        If responseList Is Nothing Then Exit Sub

        response = responseList.GetAt(0)
        ' Only a negative status code stops the import here; zero or positive codes go on to the
        ' detail and type checks.
        If response.StatusCode < 0 Then Exit Sub
        If response.Detail Is Nothing Then Exit Sub
        ' The response type is checked before Detail is cast to an employee list.
        If CInt(response.Type.GetValue()) <> 1002 Then Exit Sub

        employeeRetList = CType(response.Detail, IEmployeeRetList)
        If employeeRetList Is Nothing Then Exit Sub

        SetProgressRange(employeeRetList.Count)
        ' With no employees iLast is -1, so the loop below does not run.
        iLast = employeeRetList.Count - 1

        For i = 0 To iLast
            employeeRet = employeeRetList.GetAt(i)

            'Remove inactive employees
            If employeeRet.IsActive.GetValue() Then

                ' An active employee with no payroll information aborts the whole import and
                ' clears the progress and the grid, so the result is all or nothing.
                If employeeRet.EmployeePayrollInfo Is Nothing Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(336798)) & employeeRet.Name.GetValue() & StringTable.StringTable.GetMessageText(163776), MsgBoxStyle.OkOnly, Nothing)
                    ResetProgress()
                    ResetGrid()
                    Exit Sub
                End If

                ' Employees without a first name are skipped silently, while a missing last name
                ' becomes an empty surname.
                If employeeRet.FirstName IsNot Nothing Then
                    entData = New clStaff.Entry
                    entData.FirstName = employeeRet.FirstName.GetValue()
                    entData.Surname = If(employeeRet.LastName IsNot Nothing, employeeRet.LastName.GetValue(), "")

                    iStaffIndex = _staffList.IndexOfName(entData.FullName(False, False, False, False), False, False, msSiteName)

                    If iStaffIndex <> -1 Then
                        ' If the site name is empty, site 0 is used; if the name is not among the
                        ' sites, the form's current site index is used.
                        iSiteIndex = _garviDexSettings.Sites.IndexOf(msSiteName)
                        If msSiteName = "" Then iSiteIndex = 0
                        If iSiteIndex = -1 Then iSiteIndex = miSiteIndex

                        If iSiteIndex <> -1 Then
                            ' get the accruals for this employee
                            iSickHours = 0
                            iSickMinutes = 0
                            iSickSeconds = 0
                            bNegative = False
                            If employeeRet.EmployeePayrollInfo.SickHours.HoursAvailable IsNot Nothing Then
                                employeeRet.EmployeePayrollInfo.SickHours.HoursAvailable.GetValue(iSickHours, iSickMinutes, iSickSeconds, bNegative)
                            End If
                            ' Minutes and seconds become a fraction of an hour, so 7 h 30 m 36 s
                            ' gives 7 + (30 + 36/60)/60 = 7.51.
                            hrsSick = CSng(iSickHours + (iSickMinutes + iSickSeconds / 60) / 60)
                            ' The time value comes back unsigned plus a sign flag, so the sign is
                            ' applied here; taking the absolute value first keeps the result
                            ' negative whatever the magnitude.
                            If bNegative Then hrsSick = Math.Abs(hrsSick) * -1

                            sSickAccrual = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, StringTable.StringTable.GetMessageText(336738), _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                            ' An empty mapping means this site has no local accrual for sick
                            ' hours, so no row is added.
                            If sSickAccrual <> "" Then
                                UctGridConvertedData.usrRows.Add(Nothing, True, entData.Surname, entData.FirstName, sSickAccrual, GetAccrualHours(_staffList, _siteAccrualBalances, sSickAccrual, iStaffIndex), hrsSick)
                            End If

                            ' The parts and the sign flag are reset, so values from the sick
                            ' reading cannot carry over when vacation hours are absent.
                            iLeaveHours = 0
                            iLeaveMinutes = 0
                            iLeaveSeconds = 0
                            bNegative = False
                            If employeeRet.EmployeePayrollInfo.VacationHours.HoursAvailable IsNot Nothing Then
                                employeeRet.EmployeePayrollInfo.VacationHours.HoursAvailable.GetValue(iLeaveHours, iLeaveMinutes, iLeaveSeconds, bNegative)
                            End If
                            hrsLeave = CSng(iLeaveHours + (iLeaveMinutes + iLeaveSeconds / 60) / 60)
                            If bNegative Then hrsLeave = Math.Abs(hrsLeave) * -1

                            sLeaveAccrual = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, StringTable.StringTable.GetMessageText(336770), _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                            If sLeaveAccrual <> "" Then
                                UctGridConvertedData.usrRows.Add(Nothing, True, entData.Surname, entData.FirstName, sLeaveAccrual, GetAccrualHours(_staffList, _siteAccrualBalances, sLeaveAccrual, iStaffIndex), hrsLeave)
                            End If
                        End If
                    End If
                End If
            End If

            ' Progress advances for every source employee, skipped ones included, so it ends at
            ' the range set before the loop.
            SetProgressValue(i + 1)
        Next

        ResetProgress()
    End Sub

#End Region

#Region " MYOB reckon one "

    ''' <summary>
    ''' Logs in to the Reckon One company for the selected site and loads its employees. For each
    ''' matched employee, it adds a row for every year-to-date leave item whose pay item name maps
    ''' to a local accrual, using the item's Amount as given.
    ''' </summary>
    Private Sub ImportMyobAccruals()

        ' Purpose  : Import the accruals for the selected site
        ' Output   : N/A

        Dim entData As clStaff.Entry
        Dim meReckonOneEmployees As List(Of modReckon_One.Employees)
        Dim sCompanyFile As String
        Dim err As String
        Dim msEmployeename As String
        Dim sFirstName As String
        Dim iStaffIndex As Integer
        Dim iSiteIndex As Integer
        Dim iYEnd As Integer
        Dim iYtdEnd As Integer
        Dim ytds As Integer
        Dim iRowIndex As Integer
        Dim iYtdIndex As Integer
        Dim iYGroupPosition As Integer
        Dim sAccruals As String

        UctGridConvertedData.usrRows.Clear()

        ' The stored email and password are passed to SetCompanyInfo below to open the company.
        Dim sEmail As String = _comodMain.GetMyMYOBEmailForPayrollSystem(_globalSettings.MYOB)
        Dim sPassword As String = _comodMain.GetMyMYOBPasswordForPayrollSystem(_globalSettings.MYOB)
        sCompanyFile = ""

        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _globalSettings.MYOB, _garviDexSettings.Sites(miSiteIndex).SiteName, sCompanyFile, "", False, False, Nothing) Then
            ResetProgress()
            Exit Sub
        End If

        err = ""
        ' SetCompanyInfo reports failure as a non-empty string, which is shown before the import
        ' stops.
        err = CStr(Reckon_One.modReckon_One.SetCompanyInfo(Me, sEmail, sPassword, sCompanyFile, False))
        If err <> "" Then
            modMessageBox.Show(Me, err, CStr(GetResourceString(336886)))
            Exit Sub
        End If

        meReckonOneEmployees = New List(Of modReckon_One.Employees)
        ' GetEmployees fills the list in place and sets err when it returns False.
        If Not modReckon_One.GetEmployees(Me, meReckonOneEmployees, err) Then
            modMessageBox.Show(Me, err, CStr(GetResourceString(336886)))
            Exit Sub
        End If

        SetProgressRange(meReckonOneEmployees.Count)
        iYEnd = meReckonOneEmployees.Count - 1

        For iRowIndex = 0 To iYEnd

            'process the employee data
            msEmployeename = meReckonOneEmployees(iRowIndex).EmployeeInfo.SurnameBusinessName
            sFirstName = meReckonOneEmployees(iRowIndex).EmployeeInfo.FirstNameBranchName

            entData = New clStaff.Entry
            entData.Surname = msEmployeename
            entData.FirstName = sFirstName

            ' Matching uses the surname and first name from the source record, built into a staff
            ' entry so FullName formats them the same way as the staff list.
            iStaffIndex = _staffList.IndexOfName(entData.FullName(False, False, False, False), False, False, msSiteName)

            If iStaffIndex <> -1 Then
                iSiteIndex = _garviDexSettings.Sites.IndexOf(msSiteName)
                If msSiteName = "" Then iSiteIndex = 0
                If iSiteIndex = -1 Then iSiteIndex = miSiteIndex

                ' get the accruals for this employee
                If iSiteIndex <> -1 AndAlso meReckonOneEmployees(iRowIndex).EmployeeInfo.EmployeeData.Ytds IsNot Nothing Then
                    iYtdEnd = meReckonOneEmployees(iRowIndex).EmployeeInfo.EmployeeData.Ytds.Count - 1

                    For iYtdIndex = 0 To iYtdEnd
                        If meReckonOneEmployees(iRowIndex).EmployeeInfo.EmployeeData.Ytds(iYtdIndex).YtdLeaves IsNot Nothing Then

                            ytds = meReckonOneEmployees(iRowIndex).EmployeeInfo.EmployeeData.Ytds(iYtdIndex).YtdLeaves.Count - 1
                            ' An empty leave list gives ytds = -1, so this loop does not run.
                            For iYGroupPosition = 0 To ytds

                                ' The leave item's pay item name is the mapping key, unlike the
                                ' QuickBooks path, which uses fixed sick and leave keys.
                                sAccruals = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings,
                                                                                 meReckonOneEmployees(iRowIndex).EmployeeInfo.EmployeeData.Ytds(iYtdIndex).YtdLeaves(iYGroupPosition).PayItemName,
                                                                                 _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)

                                If sAccruals <> "" Then

                                    UctGridConvertedData.usrRows.Add(Nothing, True, entData.Surname,
                                                          entData.FirstName,
                                                          sAccruals,
                                                          GetAccrualHours(_staffList, _siteAccrualBalances, sAccruals, iStaffIndex),
                                                          meReckonOneEmployees(iRowIndex).EmployeeInfo.EmployeeData.Ytds(iYtdIndex).YtdLeaves(iYGroupPosition).Amount)

                                End If

                            Next

                        End If
                    Next
                End If
            End If

            ' Progress advances once per source employee, matched or not.
            SetProgressValue(iRowIndex + 1)
        Next

        ResetProgress()
    End Sub

#End Region

#End Region

End Class
End Namespace

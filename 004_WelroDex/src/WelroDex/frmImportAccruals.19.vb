' Two import routines fill the converted-data grid with accrual balances read from a payroll
' service. Each balance is matched to a staff-list row so the grid can show that row's current
' hours beside the imported figure. ImportEmployeeAccruals uses the HR3 module: it sets an access
' token, reads employees and adds up to three accrual rows per current employee.
' ImportLeaveBalances uses the IPayroll module: it sets company info, reads leave balances and
' employees, joins them on employee id and adds one rounded row per balance. Both drive the shared
' progress bar and read form state such as miSiteIndex, msSiteName, _staffList and
' _siteAccrualBalances.
Imports WelroDex.MessageBox

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits Form


    ''' <summary>
    ''' Builds grid rows from HR3 employee details. Each current employee gets a personal row, an
    ''' annual-leave row and a long-service row, but only where the source values exist, the
    ''' employee is in the staff list and the accrual mapping for that type is non-empty.
    ''' </summary>
    Private Sub ImportEmployeeAccruals()

        Dim strToken As String
        Dim strErrorMessage As String
        Dim lstEmployees As List(Of HR3._comodHR3.Employees)

        Dim i As Integer
        Dim strSurname As String, strFirstname As String
        Dim cEntry As clStaff.Entry
        Dim iMYOBHoursRow As Integer
        Dim iSiteIndex As Integer

        Dim strMYOBPersonalDescription As String
        Dim dAnnualLeaveAccrual As Double
        Dim strMYOBLeaveLoadingDescription As String
        Dim dLongServiceCurrentBalance As Double
        Dim strMYOBLongServiceDescription As String

        ' The grid is cleared before the company is resolved, so a failed resolve still ends with
        ' an empty grid once ResetGrid runs below.
        UctGridConvertedData.usrRows.Clear()

        strToken = ""
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _globalSettings.MYOB, _garviDexSettings.Sites(miSiteIndex).SiteName, strToken, "", False, False, Nothing) Then

            strErrorMessage = ""
            ' An empty return string means the token was accepted; any other text is shown to the
            ' user and the import stops.
            strErrorMessage = HR3._comodHR3.SetAccessToken(_garviDexSettings.Sites(miSiteIndex).SiteName, strToken)
            If strErrorMessage <> "" Then
                modMessageBox.Show(Me, strErrorMessage, StringTable.StringTable.GetMessageText(336886))
                Exit Sub
            End If

            lstEmployees = New List(Of HR3._comodHR3.Employees)
            If HR3._comodHR3.GetEmployees(_globalSettings.MYOB, _globalSettings.MYOB.UseMYOBCloud, _globalSettings.MYOB.RemoteIPAddress, lstEmployees, False, strErrorMessage) Then
                modMessageBox.Show(Me, strErrorMessage, StringTable.StringTable.GetMessageText(336886))
                Exit Sub
            End If

            ' The value is set to i at the end of every pass, including skipped employees, so the
            ' bar finishes at Count - 1 before being reset.
            SetProgressRange(lstEmployees.Count)

            For i = 0 To lstEmployees.Count - 1

                ' Employees with a termination date are skipped entirely.
                If Not lstEmployees.Item(i).Employee.Termdate.HasValue Then

                    strSurname = lstEmployees.Item(i).Employee.Surname
                    strFirstname = lstEmployees.Item(i).Employee.Firstname

                    ' The entry exists only to produce a full name in the staff list's own format
                    ' for the lookup below.
                    cEntry = New clStaff.Entry() With {.Surname = strSurname, .FirstName = strFirstname}

                    ' -1 means no staff-list row with this name was found for msSiteName, and the
                    ' employee adds no rows.
                    iMYOBHoursRow = _staffList.IndexOfName(cEntry.FullName(False, False, False, False), False, False, msSiteName)

                    If iMYOBHoursRow <> -1 Then

                        ' Site fallback: an empty msSiteName gives site 0, and a name not in Sites
                        ' gives miSiteIndex. After this, -1 is possible only if miSiteIndex is
                        ' itself -1.
                        iSiteIndex = _garviDexSettings.Sites.IndexOf(msSiteName)
                        If msSiteName = "" Then iSiteIndex = 0
                        If iSiteIndex = -1 Then iSiteIndex = miSiteIndex

                        If iSiteIndex <> -1 Then

                            ' Both the date and the hours must have values before a row is added.
                            If lstEmployees.Item(i).EmployeeDetails.Personaldate.HasValue Then
                                If lstEmployees.Item(i).EmployeeDetails.Personalenthrs.HasValue Then
                                    strMYOBPersonalDescription = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, StringTable.StringTable.GetMessageText(336738), _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                                    If strMYOBPersonalDescription <> "" Then
                                        ' Each row holds the surname, first name, mapped
                                        ' description, current hours from GetAccrualHours for that
                                        ' description and staff row, and the imported value.
                                        UctGridConvertedData.usrRows.Add(Nothing, True, cEntry.Surname, cEntry.FirstName, strMYOBPersonalDescription, GetAccrualHours(_staffList, _siteAccrualBalances, strMYOBPersonalDescription, iMYOBHoursRow), lstEmployees.Item(i).EmployeeDetails.Personalenthrs)
                                    End If
                                End If
                            End If

                            If lstEmployees.Item(i).EmployeeDetails.Annentdate.HasValue Then
                                If lstEmployees.Item(i).EmployeeDetails.Annenthrs.HasValue Then
                                    ' Annual leave combines entitled and pro-rata hours. For
                                    ' example, 76 entitled plus 12.5 pro-rata gives 88.5. With no
                                    ' pro-rata value, the total stays 76.
                                    dAnnualLeaveAccrual = lstEmployees.Item(i).EmployeeDetails.Annenthrs.Value

                                    If lstEmployees.Item(i).EmployeeDetails.Annprohrs.HasValue Then
                                        dAnnualLeaveAccrual = (dAnnualLeaveAccrual + lstEmployees.Item(i).EmployeeDetails.Annprohrs).Value
                                    End If

                                    ' The annual total is filed under the mapping found for
                                    ' string-table key 336770.
                                    strMYOBLeaveLoadingDescription = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, StringTable.StringTable.GetMessageText(336770), _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                                    If strMYOBLeaveLoadingDescription <> "" Then
                                        UctGridConvertedData.usrRows.Add(Nothing, True, cEntry.Surname, cEntry.FirstName, strMYOBLeaveLoadingDescription, GetAccrualHours(_staffList, _siteAccrualBalances, strMYOBLeaveLoadingDescription, iMYOBHoursRow), dAnnualLeaveAccrual)
                                    End If
                                End If
                            End If

                            'LongService
                            If lstEmployees.Item(i).EmployeeDetails.Longdate.HasValue Then
                                If lstEmployees.Item(i).EmployeeDetails.Longentcurr.HasValue Then
                                    ' Long service adds current entitlement and current pro-rata
                                    ' in the same way, so 40 plus 5 gives 45.
                                    dLongServiceCurrentBalance = lstEmployees.Item(i).EmployeeDetails.Longentcurr.Value

                                    If lstEmployees.Item(i).EmployeeDetails.Longprocurr.HasValue Then
                                        dLongServiceCurrentBalance = (dLongServiceCurrentBalance + lstEmployees.Item(i).EmployeeDetails.Longprocurr).Value
                                    End If

                                    strMYOBLongServiceDescription = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, StringTable.StringTable.GetMessageText(336930), _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                                    If strMYOBLongServiceDescription <> "" Then
                                        UctGridConvertedData.usrRows.Add(Nothing, True, cEntry.Surname, cEntry.FirstName, strMYOBLongServiceDescription, GetAccrualHours(_staffList, _siteAccrualBalances, strMYOBLongServiceDescription, iMYOBHoursRow), dLongServiceCurrentBalance)
                                    End If
                                End If
                            End If

                        End If

                    End If

                End If

                SetProgressValue(i)

            Next

        End If

        ' Runs after both success and a failed company resolve, leaving the progress bar and grid
        ' reset.
        ResetProgress()
        ResetGrid()

    End Sub

    ''' <summary>
    ''' Reads IPayroll leave balances and employees and links each balance to its employee by id. It
    ''' then finds that employee in the staff list and adds one row per balance whose type maps to a
    ''' non-empty description.
    ''' </summary>
    Private Sub ImportLeaveBalances()

        Dim strToken As String
        Dim strErrorMessage As String
        Dim lstLeaveBalances As List(Of IPayroll._comodIPayroll.LeaveBalanceInfo)
        Dim lstEmployees As List(Of IPayroll._comodIPayroll.EmployeeInfoExtraDetail)
        Dim NoOfDecimals As Integer
        Dim strUserID As String, strPassword As String
        Dim frmCred As frmPromptCred

        Dim i As Integer, j As Integer
        Dim iSiteIndex As Integer
        Dim strSiteName As String
        Dim strStaffRow As String
        Dim strMYOBDescription As String

        strToken = ""
        ' Unlike the later exits, this one resets progress before returning.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _globalSettings.MYOB, _garviDexSettings.Sites(miSiteIndex).SiteName, strToken, "", False, False, Nothing) Then
            ResetProgress()
            Exit Sub
        End If

        strErrorMessage = ""

        ' Stored credentials are used unless PromptCred is set. In that case the dialog supplies
        ' them, and cancelling it ends the import.
        strUserID = _globalSettings.MYOB.UserID
        strPassword = _globalSettings.MYOB.Password
        If _globalSettings.MYOB.PromptCred Then
            frmCred = New frmPromptCred(_garviDexSettings.PayrollFormat)
            frmCred.ShowDialog(Me)
            If frmCred.retCancelled Then Exit Sub
            strUserID = frmCred.retUserID
            strPassword = frmCred.retPassword
        End If

        ' The final argument is the inverse of the AllocTSToDay setting.
        strErrorMessage = IPayroll._comodIPayroll.SetCompanyInfo(_garviDexSettings.Sites(miSiteIndex).SiteName, strToken, strUserID, strPassword, Not _comodFiles.GlobalSettings.MYOB.AllocTSToDay)
        If strErrorMessage <> "" Then
            modMessageBox.Show(Me, strErrorMessage, StringTable.StringTable.GetMessageText(336692))
            Exit Sub
        End If

        lstLeaveBalances = New List(Of IPayroll._comodIPayroll.LeaveBalanceInfo)
        If Not IPayroll._comodIPayroll.GetLeaveBalances(Me, lstLeaveBalances, strErrorMessage) Then
            modMessageBox.Show(Me, strErrorMessage, StringTable.StringTable.GetMessageText(336692))
            Exit Sub
        End If

        lstEmployees = New List(Of IPayroll._comodIPayroll.EmployeeInfoExtraDetail)
        If Not IPayroll._comodIPayroll.GetEmployees(Me, lstEmployees, strErrorMessage) Then
            modMessageBox.Show(Me, strErrorMessage, StringTable.StringTable.GetMessageText(336692))
            Exit Sub
        End If

        ' Rounding precision comes from the pay group in effect now. With 2 decimals, a balance of
        ' 7.4567 becomes 7.46.
        NoOfDecimals = _comodFiles.Groups.GetPayGroupAt(Now).RoundAccrualsToDP

        ' Clearing happens only after every fetch has succeeded, so an earlier failure leaves the
        ' previous grid rows in place.
        UctGridConvertedData.usrRows.Clear()

        SetProgressRange(lstLeaveBalances.Count)

        For i = 0 To lstLeaveBalances.Count - 1

            ' The site index does not depend on i, so it comes out the same on every pass. An
            ' empty name, or the string-table name 25274, gives site 0.
            iSiteIndex = _garviDexSettings.Sites.IndexOf(msSiteName)
            If msSiteName = "" OrElse msSiteName = StringTable.StringTable.GetMessageText(25274) Then iSiteIndex = 0

            ' If the name is not found, this is not a payroll bureau, and the single configured
            ' site carries that string-table name, site 0 is used as well.
            If iSiteIndex = -1 AndAlso Not _garviDexSettings.CentralisedPayrollBureau AndAlso _garviDexSettings.Sites.Count = 1 AndAlso _garviDexSettings.Sites(0).SiteName = StringTable.StringTable.GetMessageText(25274) Then
                iSiteIndex = 0
            End If

            strSiteName = ""
            ' When the program is started with at least four arguments, the fourth is used as the
            ' site name.
            If My.Application.CommandLineArgs.Count <= 3 Then
                ' With three or fewer arguments, a bureau location uses the resolved site's name,
                ' which stays empty when the index is -1. Any other location uses the session
                ' username.
                If _garviDexSettings.CentralisedPayrollBureau AndAlso _garviDexSettings.ThisLocationIsPayrollBureau Then
                    If iSiteIndex <> -1 Then strSiteName = _garviDexSettings.Sites(iSiteIndex).SiteName
                Else
                    strSiteName = Cloud.Session.modSession.Username
                End If
            Else
                strSiteName = My.Application.CommandLineArgs(3)
            End If

            If lstEmployees.Count > 0 Then
                ' This is a linear scan per balance, so the work grows with balances times
                ' employees. The first employee with a matching id is used.
                For j = 0 To lstEmployees.Count - 1
                    If lstEmployees.Item(j).employeeInfo.id = lstLeaveBalances.Item(i).employeeId Then

                        ' The staff-list index is kept as a string and converted back to a number
                        ' for each use below.
                        strStaffRow = CStr(_staffList.IndexOfName(lstEmployees.Item(j).employeeInfo.firstNames & StringTable.StringTable.GetMessageText(4832) & lstEmployees.Item(j).employeeInfo.surname, False, False, strSiteName))

                        If CDbl(strStaffRow) <> -1 Then
                            If iSiteIndex <> -1 Then
                                strMYOBDescription = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, lstLeaveBalances.Item(i).leaveBalanceType.name, _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                                If strMYOBDescription <> "" Then
                                    ' Names come from the staff-list row rather than from the
                                    ' payroll record, and the balance is rounded to NoOfDecimals.
                                    UctGridConvertedData.usrRows.Add(Nothing, True, _staffList(CInt(strStaffRow)).Surname, _staffList(CInt(strStaffRow)).FirstName, strMYOBDescription, GetAccrualHours(_staffList, _siteAccrualBalances, strMYOBDescription, CInt(strStaffRow)), Math.Round(lstLeaveBalances.Item(i).balance.Value, NoOfDecimals))
                                End If
                            End If
                        End If

                        ' The scan stops at the first id match even when that employee is not in
                        ' the staff list, so later duplicates of the id are never tried.
                        Exit For
                    End If
                Next
            End If

            ' Using i + 1 makes the bar reach lstLeaveBalances.Count on the last pass.
            SetProgressValue(i + 1)

        Next

        ResetProgress()

    End Sub

End Class
End Namespace

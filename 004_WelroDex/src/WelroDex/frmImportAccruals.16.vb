' Loads payroll accrual balances into the converted-data grid so they can be compared with the
' locally held hours. One routine reads employee records and pay details from an online payroll
' API and joins them. The other reads a flat list of accruals from a second payroll service. Both
' routines resolve the company first and stop early on failure. Each matches payroll employees to
' the shared staff list, maps payroll accrual names to local accrual names, and adds one grid row
' per match while advancing the shared progress bar.
Imports System.Collections.ObjectModel
Imports WelroDex.KeyPay
Imports WelroDex.MessageBox

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits Form

    'Variables for site

    'Variable for payroll system details

    'all staff details

    'Global Settings

    Private Sub ImportAccrualsFromMyob()
        Dim sCompanyFile As String = ""
        Dim oAdvanced As New clGlobalSettings.MyobSettings.clMYOBAdvanced
        Dim oEmployees As MYOB_Advanced._comodMYOB_Advanced_API.EmployeeDataWithPayDetails
        Dim sError As String
        Dim oEntry As clStaff.Entry
        Dim iStaffIndex As Integer
        Dim iSiteIndex As Integer
        Dim sAccrual As String

        ' When no company is resolved, the import returns before the grid is cleared, so the rows
        ' already shown stay in place.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _globalSettings.MYOB, _garviDexSettings.Sites(miSiteIndex).SiteName, sCompanyFile, "", False, False, oAdvanced) Then
            Exit Sub
        End If

        oEmployees = New MYOB_Advanced._comodMYOB_Advanced_API.EmployeeDataWithPayDetails
        sError = ""
        ' GetEmployees fills two separate lists, EmployeeData and EmployeePayDetails, which are
        ' joined below. On failure its error text is shown and the grid is left unchanged.
        If Not MYOB_Advanced._comodMYOB_Advanced_API.GetEmployees(Me, oAdvanced.URL, oAdvanced.ClientId, oAdvanced.ClientSecret, True, oEmployees, sError) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, sError, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' The grid is cleared only after a successful fetch. The progress range counts employees,
        ' not pay detail records.
        UctGridConvertedData.usrRows.Clear()
        SetProgressRange(oEmployees.EmployeeData.Count)

        ' For each employee, the loop scans every pay detail record, so the work grows as
        ' employees × pay details. For example, 50 employees and 60 records give up to 3000
        ' comparisons.
        For iEmployee As Integer = 0 To oEmployees.EmployeeData.Count - 1
            For iPayDetail As Integer = 0 To oEmployees.EmployeePayDetails.Count - 1
                ' Both IDs must be present before their values are read. A record missing either
                ' ID is passed over.
                If oEmployees.EmployeePayDetails(iPayDetail).EmployeeID IsNot Nothing AndAlso oEmployees.EmployeeData(iEmployee).EmployeeID IsNot Nothing Then
                    ' A pay detail record belongs to an employee only when both the ID and the
                    ' name agree.
                    If oEmployees.EmployeePayDetails(iPayDetail).EmployeeID.value = oEmployees.EmployeeData(iEmployee).EmployeeID.value AndAlso oEmployees.EmployeePayDetails(iPayDetail).Employeename.value = oEmployees.EmployeeData(iEmployee).EmployeeName.value Then
                        oEntry = New clStaff.Entry
                        oEntry.Surname = oEmployees.EmployeeData(iEmployee).MainContact.LastName.value
                        oEntry.FirstName = oEmployees.EmployeeData(iEmployee).MainContact.FirstName.value
                        ' The staff member is found by a full name built only from surname and
                        ' first name, within the current site. A name spelled differently locally
                        ' gives -1, and the employee adds no rows.
                        iStaffIndex = _staffList.IndexOfName(oEntry.FullName(False, False, False, False), False, False, msSiteName)

                        If iStaffIndex <> -1 Then
                            ' The form's site index is used first, with a lookup by site name as
                            ' the fallback. A blank site name always forces index 0; for example,
                            ' miSiteIndex = -1 and msSiteName = "" give 0.
                            iSiteIndex = miSiteIndex
                            If iSiteIndex = -1 Then
                                iSiteIndex = GetSiteIndex(_garviDexSettings.Sites, msSiteName)
                            End If
                            If msSiteName = "" Then
                                iSiteIndex = 0
                            End If

                            If iSiteIndex <> -1 AndAlso oEmployees.EmployeePayDetails(iPayDetail).EntitlementBalance IsNot Nothing Then
                                For iBalance As Integer = 0 To oEmployees.EmployeePayDetails(iPayDetail).EntitlementBalance.Count - 1
                                    ' The payroll entitlement name is translated through the
                                    ' accrual mappings for this site's pay group batch. An empty
                                    ' result means the entitlement is unmapped and is skipped.
                                    sAccrual = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, oEmployees.EmployeePayDetails(iPayDetail).EntitlementBalance(iBalance).Name.value, _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                                    If sAccrual <> "" Then
                                        ' Only accruals that this staff member's pay group uses
                                        ' are added.
                                        If mpayUse.AccrualsForGroup(_staffList(iStaffIndex).PayGroup).Contains(sAccrual) Then
                                            ' Row columns are: selected flag, surname, first name,
                                            ' mapped accrual, current hours from GetAccrualHours,
                                            ' and the imported closing balance.
                                            UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, oEntry.Surname, oEntry.FirstName, sAccrual, GetAccrualHours(_staffList, _siteAccrualBalances, sAccrual, iStaffIndex), oEmployees.EmployeePayDetails(iPayDetail).EntitlementBalance(iBalance).ClosingBalance.value})
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        ' Once a pay detail record matches, scanning stops, even if the staff
                        ' member was not found. Each employee therefore yields rows from at most
                        ' one pay detail record.
                        Exit For
                    End If
                End If
            Next
            ' Progress moves once per employee, whether or not a match was found.
            SetProgressValue(iEmployee + 1)
        Next

        ResetProgress()
    End Sub

    ''' <summary>
    ''' Unlike the routine above, staff are matched here by payroll code rather than by name. Each
    ''' accrual item supplies EmployeeID, Name and Units.
    ''' </summary>
    Private Sub LoadKeyPayAccruals()
        Dim lstAccruals As New List(Of clsAccruals)
        Dim sCompany As String
        Dim sError As String
        Dim oPayroll As clGlobalSettings.MyobSettings
        Dim sUserId As String
        Dim sPassword As String
        Dim frmCred As frmPromptCred
        Dim iSiteIndex As Integer
        Dim sSiteName As String
        Dim sStaffCode As String
        Dim iStaffIndex As Integer
        Dim sAccrual As String

        UctGridConvertedData.usrRows.Clear()

        sCompany = ""
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _globalSettings.MYOB, _garviDexSettings.Sites(miSiteIndex).SiteName, sCompany, "", False, False, Nothing) Then
            Exit Sub
        End If

        sError = ""
        oPayroll = _globalSettings.MYOB
        ' The stored user ID is replaced by the prompted one when PromptCred is set. Cancelling
        ' the prompt stops before any company information is set.
        sUserId = _comodMain.GetUserIdForPayrollSystem(_globalSettings.MYOB)
        GetPayrollPassword(_globalSettings.MYOB)

        If oPayroll.PromptCred Then
            frmCred = New frmPromptCred(_garviDexSettings.PayrollFormat)
            frmCred.ShowDialog(Me)
            If frmCred.retCancelled Then
                Exit Sub
            End If
            sUserId = frmCred.retUserID
            sPassword = frmCred.retPassword
        End If

        ' SetCompanyInfo returns error text, and any non-empty text aborts the import with a
        ' message.
        sError = CStr(KeyPay.modKeyPay.SetCompanyInfo(Me, sUserId, sCompany, oPayroll.UseManualXeroAuth))
        oPayroll = Nothing

        If sError <> "" Then
            modMessageBox.Show(Me, sError, CStr(GetResourceString(336692)))
            Exit Sub
        End If

        If Not modKeyPay.GetEmployeeAccruals(Me, lstAccruals, sError) Then
            modMessageBox.Show(Me, sError, CStr(GetResourceString(336692)))
            Exit Sub
        End If

        UctGridConvertedData.usrRows.Clear()
        SetProgressRange(lstAccruals.Count)

        For iAccrual As Integer = 0 To lstAccruals.Count - 1
            ' A blank site name, or the resource-defined default site name, gives index 0. A
            ' lookup that fails still gives 0 for a single-site, non-bureau setup whose only site
            ' has the default name. Otherwise the index stays -1 and no rows are added.
            iSiteIndex = GetSiteIndex(_garviDexSettings.Sites, msSiteName)
            If msSiteName = "" OrElse msSiteName = CStr(GetResourceString(25274)) Then
                iSiteIndex = 0
            End If
            If iSiteIndex = -1 Then
                If Not _garviDexSettings.CentralisedPayrollBureau Then
                    If _garviDexSettings.Sites.Count = 1 Then
                        If _garviDexSettings.Sites(0).SiteName = CStr(GetResourceString(25274)) Then
                            iSiteIndex = 0
                        End If
                    End If
                End If
            End If

            ' The site name used to look up staff codes comes from the fourth command-line
            ' argument when there is one, from the resolved site at a payroll bureau, and
            ' otherwise from the session user name.
            sSiteName = ""
            If My.Application.CommandLineArgs.Count > 3 Then
                sSiteName = My.Application.CommandLineArgs(3)
            ElseIf _garviDexSettings.CentralisedPayrollBureau AndAlso _garviDexSettings.ThisLocationIsPayrollBureau Then
                If iSiteIndex <> -1 Then sSiteName = _garviDexSettings.Sites(iSiteIndex).SiteName
            Else
                sSiteName = Cloud.Session.modSession.Username
            End If

            ' The payroll employee ID is turned into a staff code under sSiteName, and the staff
            ' entry is then found by that code.
            sStaffCode = _staffList.GetStaffCodeForPayrollCode(CStr(lstAccruals(iAccrual).EmployeeID), sSiteName)
            iStaffIndex = _staffList.IndexOf(sStaffCode, False)

            If iStaffIndex <> -1 Then
                ' Staff with no sites are skipped. Otherwise their first listed site must be the
                ' current site or the default site name.
                If _staffList(iStaffIndex).Sites.Count > 0 Then
                    If _staffList(iStaffIndex).Sites(0) = msSiteName OrElse _staffList(iStaffIndex).Sites(0) = CStr(GetResourceString(25274)) Then
                        If iSiteIndex <> -1 Then
                            sAccrual = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, lstAccruals(iAccrual).Name, _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                            If sAccrual <> "" Then
                                ' Names come from the local staff list, and the imported balance
                                ' comes from the accrual's Units.
                                UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, _staffList(iStaffIndex).Surname, _staffList(iStaffIndex).FirstName, sAccrual, GetAccrualHours(_staffList, _siteAccrualBalances, sAccrual, iStaffIndex), lstAccruals(iAccrual).Units})
                            End If
                        End If
                    End If
                End If
            End If

            ' Progress moves once per accrual item, not once per employee.
            SetProgressValue(iAccrual + 1)
        Next

        ResetProgress()
    End Sub

End Class
End Namespace

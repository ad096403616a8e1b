' Resolves which MYOB company file to use for a site, and fills the accrual import grid with
' entitlement balances read from the payroll system and matched to local staff by first and last
' name. PopulateAccrualGrid sets login details, optionally prompts for credentials, resolves a
' company file, connects, then reads employees with payroll details; each step runs only if the
' one before it succeeded. Both methods read the shared settings objects, and the grid fill also
' depends on miSiteIndex, msSiteName, _staffList, _siteAccrualBalances and mpayUse.
Imports WelroDex.clNamesFromIndex
Imports WelroDex.MYOB

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits Form


    ''' <summary>
    ''' Picks one of three modes: by site, by pay-group batch (needs both batch settings), or a
    ''' default that uses a named or the first company file. On success it returns True with
    ''' strCompanyFile set. On any failure it shows a message and returns False, leaving
    ''' strCompanyFile as it was for paths that fail before assigning it.
    ''' </summary>
    Private Function ResolveCompanyFile(ByVal frmOwner As Form, ByVal strSiteName As String, ByRef strCompanyFile As String) As Boolean

        Dim myobThisSite As clGlobalSettings.MyobSettings
        Dim iFirstCompanyFileIndex As Integer
        Dim iCurrentCompanyFileIndex As Integer
        Dim iCompanyFileIndex As Integer
        Dim iSiteBatchIndex As Integer
        Dim sSiteBatch As String
        Dim bBatchOK As Boolean
        'Returns true if OK To Process... false if not.

        myobThisSite = _globalSettings.MYOB

        'Are we doing a by site run?
        If _garviDexSettings.MYOBBySite Then

            ' A result of -1 means no company file entry is configured for this site.
            iFirstCompanyFileIndex = _globalSettings.MYOB.IndexOfCompanyFile(strSiteName)

            If iFirstCompanyFileIndex = -1 Then
                ShowMessageBox(frmOwner, StringTable.StringTable.GetMessageText(248370))
                Return False
            End If

            strCompanyFile = myobThisSite.CompanyFiles(iFirstCompanyFileIndex).CompanyFile

            ' An entry can exist but have a blank path, which is treated as not set up.
            If strCompanyFile = "" Then
                WelroDex.MessageBox.modMessageBox.Show(frmOwner, StringTable.StringTable.GetMessageText(127826) & _garviDexSettings.GetFullSiteName(myobThisSite.CompanyFiles(iFirstCompanyFileIndex).SiteName) & StringTable.StringTable.GetMessageText(17374))
                Return False
            End If

        ElseIf _garviDexSettings.UsePayGroupBatches AndAlso _garviDexSettings.MYOBByBatch Then

            ' The site must exist in the local site list before its batch can be read.
            iSiteBatchIndex = _garviDexSettings.Sites.IndexOf(strSiteName)

            If iSiteBatchIndex = -1 Then
                ShowMessageBox(frmOwner, StringTable.StringTable.GetMessageText(143508) & strSiteName & StringTable.StringTable.GetMessageText(32296))
                Return False
            End If

            bBatchOK = False
            sSiteBatch = _garviDexSettings.Sites(iSiteBatchIndex).PayGroupBatch

            If _garviDexSettings.Sites(iSiteBatchIndex).PayGroupBatch <> sSiteBatch Then
                WelroDex.MessageBox.modMessageBox.Show(frmOwner, StringTable.StringTable.GetMessageText(336634))
                Return False
            End If

            iCurrentCompanyFileIndex = myobThisSite.IndexOfCompanyFile(strSiteName)

            If iCurrentCompanyFileIndex = -1 Then
                ShowMessageBox(frmOwner, StringTable.StringTable.GetMessageText(248370))
                Return False
            End If

            strCompanyFile = myobThisSite.CompanyFiles(iCurrentCompanyFileIndex).CompanyFile

            If strCompanyFile = "" Then
                WelroDex.MessageBox.modMessageBox.Show(frmOwner, StringTable.StringTable.GetMessageText(127826) & _garviDexSettings.GetFullSiteName(myobThisSite.CompanyFiles(iCurrentCompanyFileIndex).SiteName) & StringTable.StringTable.GetMessageText(17374))
                Return False
            End If

            bBatchOK = True

            If Not bBatchOK Then
                ShowMessageBox(frmOwner, StringTable.StringTable.GetMessageText(143574) & sSiteBatch & StringTable.StringTable.GetMessageText(32296))
                Return False
            End If

        Else

            'check that company file has enough space in structure.
            If myobThisSite.CompanyFiles.Count = 0 Then
                ShowMessageBox(frmOwner, StringTable.StringTable.GetMessageText(143660))
                Return False
            End If

            ' The first entry must have a path even when a site name is given, so a blank first
            ' entry stops every site in this mode.
            If myobThisSite.CompanyFiles(0).CompanyFile = "" Then
                WelroDex.MessageBox.modMessageBox.Show(frmOwner, StringTable.StringTable.GetMessageText(127826) & _garviDexSettings.GetFullSiteName(myobThisSite.CompanyFiles(0).SiteName) & StringTable.StringTable.GetMessageText(17374))
                Return False
            End If

            ' An empty site name means the first configured company file is used.
            If strSiteName <> "" Then
                iCompanyFileIndex = myobThisSite.IndexOfCompanyFile(strSiteName)
                If iCompanyFileIndex = -1 Then
                    ShowMessageBox(frmOwner, StringTable.StringTable.GetMessageText(5122), StringTable.StringTable.GetMessageText(248468) & strSiteName)
                    Return False
                Else
                    strCompanyFile = myobThisSite.CompanyFiles(iCompanyFileIndex).CompanyFile
                End If
            Else
                strCompanyFile = myobThisSite.CompanyFiles(0).CompanyFile
            End If

        End If

        myobThisSite = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Loads MYOB employees and their entitlements and adds one grid row per entitlement that maps
    ''' to a local accrual code used by the matched staff member's pay group. Any failed step exits
    ''' early without changing the grid.
    ''' </summary>
    Private Sub PopulateAccrualGrid()

        Dim strUserID As String
        Dim strPassword As String
        Dim strLoginID As String
        Dim strLoginPassword As String
        Dim strCompanyFile As String
        Dim connectFailMsg As String

        Dim frmCred As frmPromptCred
        Dim dEmps As Dictionary(Of WelroDex.MYOB._EmployeeList.Item, WelroDex.MYOB._EmployeePayrollDetailsList.Item)

        Dim intEmployeeCount As Integer
        Dim intEntitlementCount As Integer
        Dim emp As clStaff.Entry

        Dim iStaffIndex As Integer
        Dim iSiteIndex As Integer
        Dim sDBCode As String

        ' Stored credentials are read first; the prompt below can replace only the user ID and
        ' password, not the login email or its password.
        strUserID = GetUserIdForPayrollSystem(_globalSettings.MYOB)
        strPassword = GetPayrollPassword(_globalSettings.MYOB)
        strLoginID = _comodMain.GetMyMYOBEmailForPayrollSystem(_globalSettings.MYOB)
        strLoginPassword = GetMyMYOBPasswordForPayrollSystem(_globalSettings.MYOB)

        With _globalSettings.MYOB
            ' The remote IP address is passed only for non-cloud connections; cloud connections
            ' get an empty string.
            SetLoginDetails(Me, _garviDexSettings.PayrollFormat, strLoginID, strLoginPassword, .UseMYOBCloud, .UseManualXeroAuth, .EnableTimeout, .RequestTimeoutSeconds, If(.UseMYOBCloud, "", .RemoteIPAddress))
        End With

        If _globalSettings.MYOB.PromptCred Then

            frmCred = New frmPromptCred(_garviDexSettings.PayrollFormat)
            frmCred.ShowDialog(Me)
            ' Cancelling exits before any connection is attempted.
            If frmCred.retCancelled Then
                Exit Sub
            End If

            strUserID = frmCred.retUserID
            strPassword = frmCred.retPassword

        End If

        strCompanyFile = ""

        ' Resolution uses the currently selected site's name; on failure the progress display is
        ' reset.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _globalSettings.MYOB, _garviDexSettings.Sites(miSiteIndex).SiteName, strCompanyFile, "", False, False, Nothing) Then
            ResetProgress()
            Exit Sub
        End If

        connectFailMsg = ""

        ' On failure the callee fills connectFailMsg, which is shown as is.
        If Not SelectCompanyFile(Me, _garviDexSettings.PayrollFormat, strCompanyFile, strUserID, strPassword, connectFailMsg, False) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, connectFailMsg, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        dEmps = New Dictionary(Of WelroDex.MYOB._EmployeeList.Item, WelroDex.MYOB._EmployeePayrollDetailsList.Item)

        ' Payroll details are requested as at the current date and time.
        If Not GetEmployeesWithPayrollDetails(Me, _garviDexSettings.PayrollFormat, GetCurrentDateTime(), dEmps, connectFailMsg, True) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, connectFailMsg, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ClearRowAddInfo(UctGridConvertedData.usrRows)

        ' Progress advances one step per employee, not per entitlement.
        SetProgressRange(dEmps.Count)

        'find matching staff member
        For intEmployeeCount = 0 To (dEmps.Count - 1)

            ' Keys and Values are indexed by the same position, which pairs each employee with its
            ' payroll details because an unmodified dictionary enumerates both in the same order.
            For intEntitlementCount = 0 To dEmps.Values(intEmployeeCount).Entitlements.Count - 1

                With dEmps.Values(intEmployeeCount).Entitlements(intEntitlementCount)

                    emp = New clStaff.Entry

                    ' Only first and last names are set, so two local staff with the same pair
                    ' cannot be told apart.
                    emp.Surname = dEmps.Keys(intEmployeeCount).LastName
                    emp.FirstName = dEmps.Keys(intEmployeeCount).FirstName

                    'MATCH EMPLOYEE TO BRIDATO USING LAST NAME AND FIRST NAME.
                    'MYOB DOESN'T HAVE MIDDLE NAMES

                    iStaffIndex = _staffList.IndexOfName(emp.FullName(False, False, False, False), False, False, msSiteName)

                    ' Employees with no local match are skipped without a message.
                    If iStaffIndex <> -1 Then

                        ' Site index fallback: with miSiteIndex -1 and msSiteName "North", the
                        ' index comes from the site list; an empty msSiteName forces index 0
                        ' whatever came before.
                        iSiteIndex = miSiteIndex
                        If iSiteIndex = -1 Then
                            iSiteIndex = _garviDexSettings.Sites.IndexOf(msSiteName)
                        End If
                        If msSiteName = "" Then
                            iSiteIndex = 0
                        End If

                        If iSiteIndex <> -1 Then

                            ' The entitlement category name is mapped to a local accrual code
                            ' using the site's pay-group batch; an empty result means no mapping.
                            sDBCode = GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, .EntitlementCategory.Name, _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)

                            'MATCH ACCRUAL TO BRIDATO ACCRUAL
                            If sDBCode <> "" Then
                                ' The row is added only if the staff member's pay group uses that
                                ' accrual code.
                                If mpayUse.AccrualsForGroup(_staffList(iStaffIndex).PayGroup).Contains(sDBCode) Then

                                    ' Columns are: selected flag (True), last name, first name,
                                    ' accrual code, current local hours, and the new balance; for
                                    ' example a year-to-date value of 30 with a carry-over of 8
                                    ' gives 38.
                                    UctGridConvertedData.usrRows.Add(Nothing, {True, dEmps.Keys(intEmployeeCount).LastName, dEmps.Keys(intEmployeeCount).FirstName, sDBCode, GetAccrualHours(_staffList, _siteAccrualBalances, sDBCode, iStaffIndex), .YearToDate + .CarryOver})

                                End If
                            End If

                        End If

                    End If

                End With

            Next

            SetProgressValue(intEmployeeCount + 1)

        Next

        ' Clears the progress display once all employees are processed.
        ResetProgress()

    End Sub

End Class
End Namespace

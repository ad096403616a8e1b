' Imports accrued sick and vacation leave balances from the hosted payroll service into the
' conversion grid. RunAccrualImport loads the payroll login details into the shared MYOB settings,
' resolves the company file for the current site, sends one employee query and deserializes the
' QBXML reply. Each active employee is matched to the local staff list by full name. Their sick
' and vacation balances are parsed into decimal hours and added as grid rows under whichever
' accrual category the site's mappings give. Early failures show a message and reset the grid, and
' the progress bar moves one step per returned employee.
Imports WelroDex.clGlobalSettings
Imports WelroDex.clGarviDexSettings
Imports WelroDex.clStaff

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A failed request, an active employee with no payroll info, or an exception while parsing
    ''' ends the run early after a message; otherwise rows are added and ResetGrid runs at the end.
    ''' </summary>
    Private Sub RunAccrualImport()
        Dim sCompanyFile As String
        Dim sTempMYOBName As String
        Dim sResponseXml As String
        Dim sError As String
        Dim oQbxml As clDB_Reckon_Hosted.QBXML
        Dim oEmployee As clDB_Reckon_Hosted.EmployeeRet
        Dim uStaff As clStaff.Entry
        Dim i As Integer, iLastEmployee As Integer
        Dim iStaffIndex As Integer, iSiteIndex As Integer
        ' Balance parts are held as Short, so a part outside the Short range makes CShort throw,
        ' which lands in the outer Catch.
        Dim iSickHours As Short, iSickMinutes As Short, iSickSeconds As Short
        Dim iVacHours As Short, iVacMinutes As Short, iVacSeconds As Short
        Dim bNegative As Boolean
        Dim sngSickHours As Single, sngVacationHours As Single
        Dim sSickTime As String, sVacationTime As String
        Dim sSickCategory As String, sVacationCategory As String

        ' The login details are read into _globalSettings.MYOB before the company lookup and the
        ' request below, which both take that settings object.
        _comodMain.GetMyMYOBEmailForPayrollSystem(_globalSettings.MYOB)
        _comodMain.GetMyMYOBPasswordForPayrollSystem(_globalSettings.MYOB)
        GetMyobUserId(_globalSettings.MYOB)
        _comodMain.GetPasswordForPayrollSystem(_globalSettings.MYOB)

        sCompanyFile = ""
        ' Row extra info is cleared before any rows are added for this run.
        ClearRowAddInfo(UctGridConvertedData.usrRows)

        sTempMYOBName = "" ' Dummy var to pass to function

        ' sCompanyFile starts blank and is passed to the resolver and then to
        ' LoadPayrollCredentials; if no company resolves, nothing is requested and only the final
        ' ResetGrid runs.
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _globalSettings.MYOB, _garviDexSettings.Sites(miSiteIndex).SiteName, sCompanyFile, sTempMYOBName, False, False, Nothing) Then
            Payroll.Integration.ReckonApiBridge.LoadPayrollCredentials(sCompanyFile, _globalSettings.MYOB)

            Try
                sResponseXml = ""

                '********* Get Staff
                Try
                    sError = ""
                    ' A single employee query is sent; a False result shows the returned error and
                    ' stops before any parsing.
                    If Not Payroll.Integration.ReckonApiBridge.SendPayrollRequest(Me, _garviDexSettings.PayrollFormat, Payroll.Integration.ReckonApiBridge.BuildHeaderValue(Payroll.Integration.ReckonApiBridge.MessagePart.Request, GetResourceString(166844)), sResponseXml, sError, Payroll.Integration.ReckonApiBridge.SyncMode.Import, Nothing) Then
                        ShowMessageBox(Me, sError, GetResourceString(165838))
                        ResetGrid()
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' An exception from the request is reported the same way as a False result.
                    ShowMessageBox(Me, Err.Description, GetResourceString(165838))
                    ResetGrid()
                    Exit Sub
                End Try

                ' An empty reply adds nothing and falls through to the final ResetGrid.
                If sResponseXml <> "" Then
                    oQbxml = GenericXmlSerializer.DeserializeObject(Of clDB_Reckon_Hosted.QBXML)(sResponseXml)

                    ' Only a non-negative status code is processed; a negative one skips the
                    ' employee list without a message.
                    If oQbxml.QBXMLMsgsRs.EmployeeQueryRs.StatusCode >= 0 Then
                        If oQbxml.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet IsNot Nothing Then
                            ' The progress range equals the number of returned employees, and
                            ' SetProgressValue(i + 1) reaches that count on the last one.
                            SetProgressRange(oQbxml.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet.Count)
                            iLastEmployee = oQbxml.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet.Count - 1

                            '*********** Load Staff File
                            For i = 0 To iLastEmployee
                                oEmployee = oQbxml.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet(i)

                                ' Employees whose active value does not match the resource text
                                ' are skipped, but progress still advances for them.
                                If CStr(GetEmployeeIsActive(oEmployee)) = CStr(GetResourceString(178202)) Then
                                    ' An active employee with no payroll info stops the whole
                                    ' import with a message naming that employee, rather than
                                    ' being skipped.
                                    If oEmployee.EmployeePayrollInfo Is Nothing Then
                                        ShowMessageBox(Me, GetResourceString(163688) & GetEmployeeName(oEmployee) & StringTable.StringTable.GetMessageText(163776), StringTable.StringTable.GetMessageText(143256))
                                        ResetGrid()
                                        ResetProgress()
                                        Exit Sub
                                    End If

                                    ' Employees with no first name are skipped without a message.
                                    If GetEmployeeFirstName(oEmployee) IsNot Nothing Then
                                        uStaff = New clStaff.Entry
                                        uStaff.FirstName = CStr(GetEmployeeFirstName(oEmployee))
                                        uStaff.Surname = oEmployee.LastName

                                        ' The match is by full name within msSiteName; -1 means no
                                        ' staff entry, so no rows are added for this employee.
                                        iStaffIndex = _staffList.IndexOfName(uStaff.FullName(False, False, False, False), False, False, msSiteName)
                                        If iStaffIndex <> -1 Then
                                            ' A blank site name uses index 0 and an unknown name
                                            ' falls back to miSiteIndex, so the check below fails
                                            ' only when miSiteIndex itself is -1.
                                            iSiteIndex = _garviDexSettings.Sites.IndexOf(msSiteName)
                                            If msSiteName = "" Then iSiteIndex = 0
                                            If iSiteIndex = -1 Then iSiteIndex = miSiteIndex

                                            If iSiteIndex <> -1 Then
                                                '******************** Sick Leave
                                                iSickHours = 0
                                                ' The parts are reset for every employee so a
                                                ' missing balance counts as zero hours instead of
                                                ' carrying over the previous employee's values.
                                                iSickMinutes = 0
                                                iSickSeconds = 0
                                                bNegative = False
                                                If GetSickHoursAvailable(oEmployee.EmployeePayrollInfo.SickHours) IsNot Nothing Then
                                                    sSickTime = CStr(GetSickHoursAvailable(oEmployee.EmployeePayrollInfo.SickHours))
                                                    ' A minus sign anywhere marks the balance negative;
                                                    ' it is stripped here and reapplied after
                                                    ' conversion.
                                                    bNegative = sSickTime.Contains("-")
                                                    sSickTime = sSickTime.Replace("-", "")
                                                    ' The replacements that follow must leave at least
                                                    ' three comma-separated numbers, read as hours,
                                                    ' minutes and seconds; fewer parts or non-numeric
                                                    ' text throw and go to the outer Catch.
                                                    sSickTime = sSickTime.Replace(GetResourceString(166854), "")
                                                    sSickTime = sSickTime.Replace(GetResourceString(159142), StringTable.StringTable.GetMessageText(21468))
                                                    sSickTime = sSickTime.Replace(StringTable.StringTable.GetMessageText(23732), StringTable.StringTable.GetMessageText(21468))
                                                    sSickTime = sSickTime.Replace(GetResourceString(23376), "")
                                                    iSickHours = CShort(sSickTime.Split(New Char() {","c})(0))
                                                    iSickMinutes = CShort(sSickTime.Split(New Char() {","c})(1))
                                                    iSickSeconds = CShort(sSickTime.Split(New Char() {","c})(2))
                                                End If
                                                ' With 7 hours, 30 minutes and 36 seconds: 36 / 60 =
                                                ' 0.6, (30 + 0.6) / 60 = 0.51, giving 7.51. The /
                                                ' operator divides as floating point, so seconds are
                                                ' not truncated.
                                                sngSickHours = CSng(iSickHours + (iSickMinutes + iSickSeconds / 60) / 60)
                                                ' The value is not negative at this point, so Abs
                                                ' then times -1 only reapplies the stripped sign,
                                                ' turning 7.51 into -7.51.
                                                If bNegative Then sngSickHours = Math.Abs(sngSickHours) * -1

                                                ' The category comes from the accrual mappings for
                                                ' the payroll format, keyed by the resolved site's
                                                ' pay group batch and separate-payroll flag; a blank
                                                ' result means no mapping, so no sick row is added.
                                                sSickCategory = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, StringTable.StringTable.GetMessageText(336738), _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                                                ' Each row holds surname, first name, category, the
                                                ' current local balance that GetAccrualHours gives
                                                ' for this staff entry, and the imported hours.
                                                If sSickCategory <> "" Then
                                                    ' Insert into Grid
                                                    UctGridConvertedData.usrRows.Add(Nothing, True, uStaff.Surname, uStaff.FirstName, sSickCategory, GetAccrualHours(_staffList, _siteAccrualBalances, sSickCategory, iStaffIndex), sngSickHours)
                                                End If

                                                '******************** Annual Leave
                                                iVacHours = 0
                                                ' Vacation leave repeats the sick-leave steps on the
                                                ' balance read through GetVacationHours, with the
                                                ' same resets, sign handling and three-part format.
                                                iVacMinutes = 0
                                                iVacSeconds = 0
                                                bNegative = False
                                                If GetVacationHoursAvailable(GetVacationHours(oEmployee.EmployeePayrollInfo)) IsNot Nothing Then
                                                    sVacationTime = CStr(GetVacationHoursAvailable(GetVacationHours(oEmployee.EmployeePayrollInfo)))
                                                    bNegative = sVacationTime.Contains("-")
                                                    sVacationTime = sVacationTime.Replace("-", "")
                                                    sVacationTime = sVacationTime.Replace(StringTable.StringTable.GetMessageText(166854), "")
                                                    sVacationTime = sVacationTime.Replace(StringTable.StringTable.GetMessageText(159142), GetResourceString(21468))
                                                    sVacationTime = sVacationTime.Replace(GetResourceString(23732), GetResourceString(21468))
                                                    sVacationTime = sVacationTime.Replace(StringTable.StringTable.GetMessageText(23376), "")
                                                    iVacHours = CShort(sVacationTime.Split(New Char() {","c})(0))
                                                    iVacMinutes = CShort(sVacationTime.Split(New Char() {","c})(1))
                                                    iVacSeconds = CShort(sVacationTime.Split(New Char() {","c})(2))
                                                End If
                                                sngVacationHours = CSng(iVacHours + (iVacMinutes + iVacSeconds / 60) / 60)
                                                If bNegative Then sngVacationHours = Math.Abs(sngVacationHours) * -1

                                                ' Looked up like the sick category but with a
                                                ' different mapping key, and skipped when blank.
                                                sVacationCategory = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, GetResourceString(336770), _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                                                If sVacationCategory <> "" Then
                                                    ' Insert into Grid
                                                    UctGridConvertedData.usrRows.Add(Nothing, True, uStaff.Surname, uStaff.FirstName, sVacationCategory, GetAccrualHours(_staffList, _siteAccrualBalances, sVacationCategory, iStaffIndex), sngVacationHours)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                oEmployee = Nothing
                                ' Progress advances once per returned employee whether or not any
                                ' row was added.
                                SetProgressValue(i + 1)
                            Next

                            ' Progress is cleared only after the whole list has been walked.
                            ResetProgress()
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Any exception while parsing or adding rows, including the conversions above, is
                ' reported with its message and ends the run.
                ShowMessageBox(Me, ex.Message, GetResourceString(143256))
                ' The grid and progress are reset before leaving, like the request failures above.
                ResetGrid()
                ResetProgress()
                Exit Sub
            End Try
        End If

        ' Reached after a completed import, an empty or non-success reply, or when no company
        ' resolved.
        ResetGrid()
    End Sub
End Class
End Namespace

' Loads accrual balances from a payroll service and fills the converted-data grid with one row for
' each mapped accrual of each matched staff member, comparing the hours held locally with the
' imported, rounded hours. ImportAccruals first resolves a company id, then sets the login details
' and checks the service version once. The NZ version reads all accrual records in one call. Any
' other version fetches an employee list and then makes one request for each employee whose status
' matches. Both paths match records to staff by external payroll code and site, skip unmapped
' accruals, and finish through ResetGrid.
Imports System.Xml, ObsaTo.Core

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits Form

    ''' <summary>
    ''' Each grid row holds a changed flag, last name, first name, local accrual mapping, current
    ''' hours and new hours.
    ''' </summary>
    Private Sub ImportAccruals()
        Dim sCompanyId As String
        Dim sMessage As String
        Dim oAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced
        Dim sError As String
        Dim lstAccrualData As List(Of XeroJSON.modXero.BasicAccrualData)
        Dim iRow As Integer
        Dim oPayGroup As clGroups.clPayGroup
        Dim iStaffIndex As Integer
        Dim sFullName As String
        Dim iAccrual As Integer
        Dim iSiteIndex As Integer
        Dim sMapping As String
        Dim dCurrentHours As Double
        Dim dNewHours As Double
        Dim xmlEmployees As XmlNodeList
        Dim iNode As Integer
        Dim sStatus As String
        Dim sEmployeeId As String
        Dim sLastName As String
        Dim sFirstName As String
        Dim xmlEmployee As XmlNodeList
        Dim oGroup As clGroups.clPayGroup
        Dim iStaff As Integer
        Dim sStaffName As String
        Dim lstAccruals As List(Of XeroAccrualList)
        Dim iItem As Integer
        Dim iSite As Integer
        Dim sAccrualMapping As String
        Dim dCurrent As Double
        Dim dNew As Double

        sCompanyId = ""
        sMessage = ""
        oAdvanced = Nothing
        ' When the company id cannot be resolved, the method returns before the grid is cleared or
        ' any service call is made.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _globalSettings.MYOB, _garviDexSettings.Sites(miSiteIndex).SiteName, sCompanyId, sMessage, False, False, oAdvanced) Then
            Return
        End If

        ' Clears rows from any earlier run, so the grid shows only what this import adds.
        ClearRowAddInfo(GetUsrRows(UctGridConvertedData))
        sError = ""
        XeroJSON.modXero.SetLoginDetails(Me, _garviDexSettings.PayrollFormat, _garviDexSettings.Sites(miSiteIndex).SiteName, GetMyobUserId(_globalSettings.MYOB), _comodMain.GetPasswordForPayrollSystem(_globalSettings.MYOB), _globalSettings.MYOB.UseManualXeroAuth, _globalSettings.MYOB.UseFullManualXeroAuth, sCompanyId)
        ' The CheckedVersion flag keeps the version check to a single call; the Version it sets
        ' decides which branch runs below.
        If Not XeroJSON.modXero.CheckedVersion Then
            sMessage = ""
            XeroJSON.modXero.CheckXeroVersion(Me, _garviDexSettings.PayrollFormat, sMessage)
        End If

        If XeroJSON.modXero.Version = XeroJSON.modXero.enumXeroVersion.NZ Then
            lstAccrualData = New List(Of XeroJSON.modXero.BasicAccrualData)
            ' When the fetch fails, the error text is shown and the method returns, leaving
            ' earlier rows already cleared.
            If Not XeroJSON.modXero.GetAccrualDetails(Me, _garviDexSettings.PayrollFormat, lstAccrualData, sError) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, sError, MsgBoxStyle.OkOnly, Nothing)
                Return
            End If
            ' Progress advances once per record, whether or not the record produces any rows.
            SetProgressRange(lstAccrualData.Count)
            For iRow = 0 To GetBasicAccrualDataCount(lstAccrualData) - 1
                ' The pay group in effect now supplies RoundAccrualsToDP for rounding the imported
                ' hours.
                oPayGroup = CType(GetGroupAtDate(_comodFiles.Groups, GetCurrentDateTime()), clGroups.clPayGroup)
                ' Returns -1 when no staff member has this payroll code for the site; such records
                ' add nothing.
                iStaffIndex = _staffList.IndexOfExternalPayrollCode(msSiteName, lstAccrualData(iRow).PayrollCode, False)
                sFullName = ""
                If iStaffIndex <> -1 AndAlso _staffList(iStaffIndex).Sites.Count > 0 Then
                    ' Only staff whose first listed site is the current site, or equals that
                    ' resource string, are imported.
                    If CompareStrings(_staffList(iStaffIndex).Sites(0), msSiteName, False) = 0 OrElse CompareStrings(_staffList(iStaffIndex).Sites(0), GetResourceString(25274), False) = 0 Then
                        sFullName = _staffList(iStaffIndex).FullName(True, False, False, False)
                        ' The staff list's full name replaces the imported names and is split on
                        ' the comma: "Smith,Jan" gives LastName "Smith" and FirstName "Jan". With
                        ' no comma, FirstName keeps the value from the service.
                        lstAccrualData(iRow).LastName = CStr(CType(SplitString(sFullName, New Char() {","c}), Object())(0))
                        If CType(SplitString(sFullName, New Char() {","c}), Array).Length > 1 Then
                            lstAccrualData(iRow).FirstName = CStr(CType(SplitString(sFullName, New Char() {","c}), Object())(1))
                        End If
                        For iAccrual = 0 To GetBasicAccrualCount(lstAccrualData(iRow).Accruals) - 1
                            ' Under a centralised bureau run at the bureau, the site's own index
                            ' is used and may be -1, which skips every accrual. Otherwise the
                            ' first site's settings apply.
                            iSiteIndex = If(_garviDexSettings.CentralisedPayrollBureau AndAlso _garviDexSettings.ThisLocationIsPayrollBureau, _garviDexSettings.Sites.IndexOf(msSiteName), 0)
                            If CompareStrings(msSiteName, "", False) = 0 Then
                                iSiteIndex = 0
                            End If
                            If iSiteIndex <> -1 Then
                                ' Resolves the imported accrual name to a local mapping for the
                                ' site's pay group batch; an empty result means the accrual is not
                                ' mapped and is skipped.
                                sMapping = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, lstAccrualData(iRow).Accruals(iAccrual).AccrualName, _garviDexSettings.Sites(iSiteIndex).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSiteIndex).SeparatePayrollForMainSite)
                                If CompareStrings(sMapping, "", False) <> 0 Then
                                    dCurrentHours = GetAccrualHours(_staffList, _siteAccrualBalances, sMapping, iStaffIndex)
                                    ' Rounds to the pay group's decimal places, so 7.456 hours at
                                    ' 2 places becomes 7.46.
                                    dNewHours = Math.Round(lstAccrualData(iRow).Accruals(iAccrual).AccrualHours, oPayGroup.RoundAccrualsToDP)
                                    ' Keyed by payroll code. The first column is True when the
                                    ' hours differ: current 8.0 against new 7.46 gives True.
                                    CType(GetUsrRows(GetUctGridConvertedData(Me)), uctGrid.rowAddInfo).Add(lstAccrualData(iRow).PayrollCode, New Object() {dCurrentHours <> dNewHours, lstAccrualData(iRow).LastName, lstAccrualData(iRow).FirstName, sMapping, GetAccrualHours(_staffList, _siteAccrualBalances, sMapping, iStaffIndex), Math.Round(lstAccrualData(iRow).Accruals(iAccrual).AccrualHours, oPayGroup.RoundAccrualsToDP)})
                                End If
                            End If
                        Next
                    End If
                End If
                SetProgressValue(iRow + 1)
            Next
        Else
            ' The XML-based client needs its own login details before any request is made.
            Xero.modXero.SetLoginDetails(Me, _garviDexSettings.PayrollFormat, _garviDexSettings.Sites(miSiteIndex).SiteName, _comodMain.GetUserIdForPayrollSystem(_globalSettings.MYOB), CStr(GetPayrollPassword(_globalSettings.MYOB)), _globalSettings.MYOB.UseManualXeroAuth, _globalSettings.MYOB.UseFullManualXeroAuth, sCompanyId)
            xmlEmployees = Nothing
            ' Fetches the employee list. On failure the error is shown, progress is cleared and
            ' the import stops.
            If Not Xero.modXero.GetAPIResponse(Me, _garviDexSettings.PayrollFormat, CStr(GetResourceString(176860)), xmlEmployees, StringTable.StringTable.GetMessageText(176882), "", False, sError, False) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, sError, MsgBoxStyle.OkOnly, Nothing)
                ResetProgress()
                Return
            End If
            SetProgressRange(GetXmlNodeCount(xmlEmployees))
            For iNode = 0 To GetXmlNodeCount(xmlEmployees) - 1
                sStatus = ""
                ' Reads each employee's status. A failed lookup ends the whole import, not just
                ' this employee.
                If Not FindXmlNodeValue(CStr(GetResourceString(336970)) & CStr(iNode + 1), CType(GetXmlNodeAt(xmlEmployees, iNode), XmlNode).ChildNodes, sStatus, CStr(GetResourceString(178582)), True, False) Then
                    ResetProgress()
                    Return
                End If
                ' Only employees whose status equals this message text are processed; the others
                ' just advance the progress.
                If sStatus = StringTable.StringTable.GetMessageText(173762) Then
                    sEmployeeId = ""
                    sLastName = ""
                    sFirstName = ""
                    If Not FindXmlNodeValue(CStr(ConcatenateTwoStrings(GetResourceString(336970), IntToText(iNode + 1))), CType(GetXmlNodeAt(xmlEmployees, iNode), XmlNode).ChildNodes, sEmployeeId, CStr(GetResourceString(176408)), True, False) Then
                        ResetProgress()
                        Return
                    End If
                    xmlEmployee = Nothing
                    ' A second request for each employee, with the employee id appended to the
                    ' request text.
                    If Not Xero.modXero.GetAPIResponse(Me, _garviDexSettings.PayrollFormat, CStr(GetResourceString(176860)), xmlEmployee, StringTable.StringTable.GetMessageText(298066) & sEmployeeId, "", False, sError, False) Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, sError, MsgBoxStyle.OkOnly, Nothing)
                        ResetProgress()
                        Return
                    End If
                    ' An empty response shows a message naming the id, and the loop moves on to
                    ' the next employee.
                    If xmlEmployee.Count = 0 Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(336988)) & sEmployeeId, MsgBoxStyle.OkOnly, Nothing)
                    Else
                        ' First and last names come from the response here, but are replaced below
                        ' when a staff member matches.
                        If Not FindXmlNodeValue(CStr(ConcatenateTwoStrings(GetResourceString(336970), IntToText(iNode + 1))), xmlEmployee(0).ChildNodes, sFirstName, StringTable.StringTable.GetMessageText(337080), True, False) Then
                            ResetProgress()
                            Return
                        End If
                        If Not FindXmlNodeValue(CStr(GetResourceString(336970)) & CStr(IntToText(iNode + 1)), CType(GetChildNodes(GetXmlNodeAt(xmlEmployee, 0)), XmlNodeList), sLastName, StringTable.StringTable.GetMessageText(337102), True, False) Then
                            ResetProgress()
                            Return
                        End If
                        oGroup = _comodFiles.Groups.GetPayGroupAt(GetCurrentDateTime())
                        iStaff = _staffList.IndexOfExternalPayrollCode(msSiteName, sEmployeeId, False)
                        sStaffName = ""
                        If iStaff >= 0 Then
                            sStaffName = _staffList(iStaff).FullName(True, False, False, False)
                            ' Same comma split as the NZ branch: the part before the comma is the
                            ' last name.
                            sLastName = sStaffName.Split(New Char() {","c})(0)
                            If CType(SplitString(sStaffName, New Char() {","c}), Array).Length > 1 Then
                                sFirstName = sStaffName.Split(New Char() {","c})(1)
                            End If
                        End If
                        lstAccruals = New List(Of XeroAccrualList)
                        ' Fills lstAccruals with name and hours pairs from the employee node's
                        ' children.
                        ParseAccrualList(CStr(GetResourceString(336970)) & CStr(iNode + 1), CType(GetXmlNodeAt(xmlEmployee, 0), XmlNode).ChildNodes, lstAccruals, StringTable.StringTable.GetMessageText(337122), True, False)
                        ' Same site filter as the NZ branch: the staff member's first site must be
                        ' the current site or the resource entry.
                        If iStaff <> -1 AndAlso _staffList(iStaff).Sites.Count > 0 Then
                            If _staffList(iStaff).Sites(0) = msSiteName OrElse CompareStrings(_staffList(iStaff).Sites(0), GetResourceString(25274), False) = 0 Then
                                For iItem = 0 To lstAccruals.Count - 1
                                    ' Works out the site index by the same rule as the NZ branch;
                                    ' -1 skips the accrual.
                                    iSite = If(_garviDexSettings.CentralisedPayrollBureau AndAlso _garviDexSettings.ThisLocationIsPayrollBureau, GetSiteIndex(_garviDexSettings.Sites, msSiteName), 0)
                                    If CompareStrings(msSiteName, "", False) = 0 Then
                                        iSite = 0
                                    End If
                                    If iSite <> -1 Then
                                        sAccrualMapping = _comodDBMappings.GetDBAccrualMapping(_garviDexSettings.PayrollFormat, _globalSettings.MYOB.AccrualMappings, lstAccruals(iItem).AccrualName, _garviDexSettings.Sites(iSite).PayGroupBatch, msSiteName, _garviDexSettings.Sites(iSite).SeparatePayrollForMainSite)
                                        If CompareStrings(sAccrualMapping, "", False) <> 0 Then
                                            dCurrent = GetAccrualHours(_staffList, _siteAccrualBalances, sAccrualMapping, iStaff)
                                            ' CDbl throws InvalidCastException if Hours holds text
                                            ' that is not numeric.
                                            dNew = Math.Round(CDbl(lstAccruals(iItem).Hours), oGroup.RoundAccrualsToDP)
                                            ' Rows in this branch are keyed by employee id rather
                                            ' than by payroll code.
                                            CType(GetUsrRows(UctGridConvertedData), uctGrid.rowAddInfo).Add(sEmployeeId, New Object() {dCurrent <> dNew, sLastName, sFirstName, sAccrualMapping, GetAccrualHours(_staffList, _siteAccrualBalances, sAccrualMapping, iStaff), Math.Round(CDbl(lstAccruals(iItem).Hours), oGroup.RoundAccrualsToDP)})
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
                SetProgressValue(iNode + 1)
            Next
        End If

        ' Re-enables the grid and form once both branches have finished normally.
        ResetGrid()
        ResetProgress()
    End Sub

    ''' <summary>
    ''' Walks down an XML tree one name at a time. At each level it takes the first node whose name
    ''' matches and moves into that node's children, so names "A","B" end at the children of the
    ''' first B under the first A. With no names it returns the source list and True. When a name is
    ''' missing it shows a message, closes the form and returns False.
    ''' </summary>
    Private Function TryNavigateNodes(xmlSource As XmlNodeList, ByRef xmlResult As XmlNodeList, ParamArray NodeNames As String()) As Boolean
        Dim bFound As Boolean

        xmlResult = xmlSource
        For iName As Integer = 0 To NodeNames.Count() - 1
            bFound = False
            For iNode As Integer = 0 To xmlResult.Count - 1
                If CompareStrings(GetXmlNodeName(GetXmlNodeAt(xmlResult, iNode)), NodeNames(iName), False) = 0 Then
                    xmlResult = CType(GetChildNodes(GetXmlNodeAt(xmlResult, iNode)), XmlNodeList)
                    bFound = True
                    Exit For
                End If
            Next
            If Not bFound Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatenateThreeStrings(StringTable.StringTable.GetMessageText(290906), NodeNames(iName), StringTable.StringTable.GetMessageText(290940))), MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Restores the form after an import: re-enables the grid and the form, clears progress and
    ''' drops the wait cursor.
    ''' </summary>
    Private Sub ResetGrid()
        SetControlEnabled(GetUctGridConvertedData(Me), True)
        ResetProgress()
        SetControlWaitCursor(Me, False)
        Me.Enabled = True
    End Sub

End Class
End Namespace

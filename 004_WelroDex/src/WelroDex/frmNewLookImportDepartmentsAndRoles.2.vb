' Lists Reckon Hosted class and customer names that have no matching department or allowance yet,
' as checked rows in the import grid. It loads the payroll MYOB settings, resolves the site's
' company, then sends up to two queries through ReckonApiBridge and deserialises each QBXML reply.
' Each full name gets an id, cut to 13 characters or to the configured extended length. The id and
' then the full name are looked up among departments when IncludeRoles is set, otherwise among
' allowances. Only names with no match are added, and the grid is sorted at the end unless a
' request fails first.
Imports Payroll.Integration

Namespace WelroDex
Partial Public Class frmNewLookImportDepartmentsAndRoles
    Inherits Form

#Region " Import "

    Private Sub ImportFromReckonHosted()
        Dim sRID As String
        Dim lRoles As List(Of String)
        Dim QBPostString As String
        Dim QBClassXml As String
        Dim QBCustomerXml As String
        Dim qbclass As clDB_Reckon_Hosted.QBXML
        Dim qbcustomer As clDB_Reckon_Hosted.QBXML
        Dim extLength As Integer
        Dim Float As Boolean
        Dim iCount As Integer
        Dim iCustCount As Integer
        Dim sErrMsg As String
        Dim qrole As String
        Dim sJobId As String
        Dim posDept, pos As Integer
        Dim sRole As String
        Dim sRoleId As String
        Dim Accounts_in_Roles_list As String()
        Dim iDeptInd, iRoleInd, iDeptPos, RoleIndex As Integer

        ' The email, password and user id are read into _myobSettings before the payroll-system
        ' password, so the company lookup below sees a fully loaded settings object.
        GetMyobEmailForPayroll(_myobSettings)
        GetMyobPasswordForPayroll(_myobSettings)
        GetUserIdForPayroll(_myobSettings)

        _comodMain.GetPasswordForPayrollSystem(_myobSettings)

        sRID = ""
        ' This runs before the company lookup, so the grid is cleared even when the lookup fails
        ' and control jumps straight to SortGrid.
        ClearRowAddInfo(GetGridRows(GetImportGrid(Me)))
        lRoles = New List(Of String)

        If IncludeRoles Then
            For e = 0 To (GetDepartmentCount(_comodFiles.Depts.Items) - 1)
                lRoles.Add(_comodFiles.Depts.Items(e).Name)
            Next
        Else
            For e = 0 To (GetAllowanceCount(_comodFiles.SiteSettings.Allowances) - 1)
                lRoles.Add(_comodFiles.SiteSettings.Allowances(e).Name)
            Next
        End If

        Dim SiteName As String = AppSettings.Sites(SiteIndex).SiteName
        QBPostString = ""
        Dim MyobAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced = Nothing

        ' On failure nothing is queried; the jump skips every request and only the final sort
        ' runs.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _myobSettings, SiteName, sRID, QBPostString, False, False, MyobAdvanced) Then GoTo SortGrid

        ' sRID and QBPostString are filled by TryResolveMyobCompany, so the sync has to come after
        ' it.
        SyncMyobSettings(sRID, _myobSettings)

        QBClassXml = ""
        QBCustomerXml = ""
        ' Both replies start as empty objects, so they are never Nothing before a query fills
        ' them.
        qbclass = New clDB_Reckon_Hosted.QBXML
        qbcustomer = New clDB_Reckon_Hosted.QBXML

        ' Float picks the id length used in every truncation below: extLength when the matching
        ' extended-length setting is on, otherwise 13. The department setting applies when
        ' IncludeRoles is set and the role setting applies otherwise.
        extLength = 0
        Float = False
        If IncludeRoles Then
            If AppSettings.Custom.UsingExtendedDeptLength Then
                extLength = AppSettings.Custom.ExtendedDeptLength
                Float = True
            End If
        Else
            If AppSettings.Custom.UsingExtendedRoleLength Then
                extLength = AppSettings.Custom.ExtendedRoleLength
                Float = True
            End If
        End If

        Try
            sErrMsg = ""
            If ShouldPromptForCredentials() Then
                ' The class query is sent only when ShouldPromptForCredentials returns True. A
                ' failed request shows sErrMsg and leaves the sub without sorting the grid.
                If ReckonApiBridge.SendPayrollRequest(Me, AppSettings.PayrollFormat, ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.ClassQuery, StringTable.StringTable.GetMessageText(166844)), QBClassXml, sErrMsg, ReckonApiBridge.SyncMode.Query, Nothing) Then
                    qbclass = GenericXmlSerializer.DeserializeObject(Of clDB_Reckon_Hosted.QBXML)(QBClassXml)
                Else
                    ShowMessageBox(Me, sErrMsg, GetLocalisedString(165838))
                    Exit Sub
                End If
            End If

            ' The customer query is gated on its own. If it fails, the class reply already fetched
            ' is dropped, because the sub exits before any rows are added.
            If ResolveCredentialPromptSetting() Then
                If ReckonApiBridge.SendPayrollRequest(Me, AppSettings.PayrollFormat, ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.CustomerQuery, CStr(GetLocalisedString(166844))), QBCustomerXml, sErrMsg, ReckonApiBridge.SyncMode.Query, Nothing) Then
                    qbcustomer = GenericXmlSerializer.DeserializeObject(Of clDB_Reckon_Hosted.QBXML)(QBCustomerXml)
                Else
                    ShowMessageBox(Me, sErrMsg, GetLocalisedString(165838))
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' An exception from either request or from deserialising either reply also ends the
            ' import without sorting.
            ShowMessageBox(Me, Err.Description, StringTable.StringTable.GetMessageText(165838))
            Exit Sub
        End Try

        If ShouldPromptForCredentials() Then
            ' A reply with no ClassQueryRs adds nothing.
            If CType(GetQbxmlMsgsRs(qbclass), clDB_Reckon_Hosted.QBXMLMsgsRs).ClassQueryRs IsNot Nothing Then
                ' iCount is the last index, so an empty ClassRet gives -1 and the loop body never
                ' runs.
                iCount = CType(GetClassQueryRs(GetQbxmlMsgsRs(qbclass)), clDB_Reckon_Hosted.ClassQueryRs).ClassRet.Count - 1

                For i = 0 To iCount
                    qrole = ""
                    sJobId = ""
                    Try
                        qrole = CType(GetClassQueryRs(GetQbxmlMsgsRs(qbclass)), clDB_Reckon_Hosted.ClassQueryRs).ClassRet(i).FullName

                        ' Example: an 18-character name with Float off is longer than 13, so only
                        ' its first 13 characters become sJobId. A 10-character name is used
                        ' whole.
                        If qrole.Length > If(Float, extLength, 13) Then
                            sJobId = CStr(GetSubstring(qrole, 0, If(Float, extLength, 13)))
                        Else
                            sJobId = qrole
                        End If

                        If IncludeRoles Then
                            ' Lookup order is the truncated id first, then the full name. With
                            ' OverwriteExisting the full name is checked against the parallel MYOB
                            ' job, otherwise against the MYOB job. A row is added only when every
                            ' lookup returns -1.
                            posDept = FindDepartmentIndex(_comodFiles.Depts.Items, sJobId)
                            If OverwriteExisting Then
                                If posDept = -1 Then posDept = FindDepartmentIndexByParallelMyobJob(_comodFiles.Depts.Items, qrole)
                            Else
                                If posDept = -1 Then posDept = _comodFiles.Depts.Items.IndexOfMYOBJob(qrole)
                            End If
                            If posDept = -1 Then
                                ' Each row is keyed by the full name and holds a checked flag, the
                                ' id and the full name, in that order.
                                CType(GetGridRows(GetImportGrid(Me)), uctGrid.rowAddInfo).Add(qrole, New Object() {True, sJobId, qrole})
                            End If
                        Else
                            ' Allowances follow the same id-then-full-name order as departments.
                            pos = FindAllowanceIndex(_comodFiles.SiteSettings.Allowances, sJobId)
                            If OverwriteExisting Then
                                If pos = -1 Then pos = FindAllowanceIndexByParallelJob(_comodFiles.SiteSettings.Allowances, qrole)
                            Else
                                If pos = -1 Then pos = _comodFiles.SiteSettings.Allowances.IndexOfJob(qrole)
                            End If
                            If pos = -1 Then
                                CType(GetGridRows(GetImportGrid(Me)), uctGrid.rowAddInfo).Add(qrole, New Object() {True, sJobId, qrole})
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next i
            End If
        End If

        If ResolveCredentialPromptSetting() Then
            ' A reply with no CustomerQueryRs adds nothing, and an empty CustomerRet gives a count
            ' of -1, so that loop is skipped too.
            If GetCustomerQueryRs(qbcustomer.QBXMLMsgsRs) IsNot Nothing Then
                iCustCount = GetCustomerRetCount(qbcustomer.QBXMLMsgsRs.CustomerQueryRs.CustomerRet) - 1

                For j = 0 To iCustCount
                    sRole = ""
                    sRoleId = ""
                    ' A customer that throws anywhere in this block is skipped and the loop goes
                    ' on to the next one; the class loop behaves the same way.
                    Try
                        sRole = CType(GetCustomerQueryRs(GetQbxmlMsgsRs(qbcustomer)), clDB_Reckon_Hosted.CustomerQueryRs).CustomerRet(j).FullName

                        ' This first id comes from the whole name. The branch below replaces it
                        ' for names containing the localised marker text.
                        If GetStringLength(sRole) > If(Float, extLength, 13) Then
                            sRoleId = CStr(GetSubstring(sRole, 0, If(Float, extLength, 13)))
                        Else
                            sRoleId = sRole
                        End If

                        ' Example: "Sales:Retail:Front" splits on ':' into three parts. Its last
                        ' part "Front" is under 13 characters, so it becomes sRoleId, while sRole
                        ' keeps the full path for the lookups and the grid row.
                        If sRole.Contains(CStr(GetLocalisedString(24932))) Then
                            'Only the last part of the name is the role
                            Accounts_in_Roles_list = sRole.Split(":"c)
                            If Accounts_in_Roles_list(Accounts_in_Roles_list.Count - 1).Length > If(Float, extLength, 13) Then
                                sRoleId = CStr(GetSubstring(Accounts_in_Roles_list(Accounts_in_Roles_list.Count - 1), 0, If(Float, extLength, 13)))
                            Else
                                sRoleId = Accounts_in_Roles_list(Accounts_in_Roles_list.Count - 1)
                            End If

                            If IncludeRoles Then
                                iDeptInd = FindDepartmentIndex(_comodFiles.Depts.Items, sRoleId)
                                If OverwriteExisting Then
                                    ' In this marker branch, OverwriteExisting selects
                                    ' IndexOfParallelMYOBJob and otherwise
                                    ' FindDepartmentIndexByMyobJob. That is the reverse of the
                                    ' helper pairing used for classes and for unmarked customers.
                                    If iDeptInd = -1 Then iDeptInd = _comodFiles.Depts.Items.IndexOfParallelMYOBJob(sRole)
                                Else
                                    If iDeptInd = -1 Then iDeptInd = FindDepartmentIndexByMyobJob(_comodFiles.Depts.Items, sRole)
                                End If
                                If iDeptInd = -1 Then
                                    CType(GetGridRows(GetImportGrid(Me)), uctGrid.rowAddInfo).Add(sRole, New Object() {True, sRoleId, sRole})
                                End If
                            Else
                                ' The allowance lookup here starts with the collection's IndexOf
                                ' on the segment id rather than FindAllowanceIndex.
                                iRoleInd = _comodFiles.SiteSettings.Allowances.IndexOf(sRoleId)
                                If OverwriteExisting Then
                                    If iRoleInd = -1 Then iRoleInd = FindAllowanceIndexByParallelJob(_comodFiles.SiteSettings.Allowances, sRole)
                                Else
                                    If iRoleInd = -1 Then iRoleInd = FindAllowanceIndexByJob(_comodFiles.SiteSettings.Allowances, sRole)
                                End If
                                If iRoleInd = -1 Then
                                    ' Rows are added straight through usrRows on the grid, with
                                    ' the same key and column layout as the class rows.
                                    CType(GetImportGrid(Me), uctGrid).usrRows.Add(sRole, New Object() {True, sRoleId, sRole})
                                End If
                            End If
                        Else
                            ' Customer names without the marker are matched just like classes,
                            ' using the id cut from the whole name.
                            If IncludeRoles Then
                                iDeptPos = FindDepartmentIndex(_comodFiles.Depts.Items, sRoleId)
                                If OverwriteExisting Then
                                    If iDeptPos = -1 Then iDeptPos = FindDepartmentIndexByParallelMyobJob(_comodFiles.Depts.Items, sRole)
                                Else
                                    If iDeptPos = -1 Then iDeptPos = _comodFiles.Depts.Items.IndexOfMYOBJob(sRole)
                                End If
                                If iDeptPos = -1 Then
                                    CType(GetImportGrid(Me), uctGrid).usrRows.Add(sRole, New Object() {True, sRoleId, sRole})
                                End If
                            Else
                                ' Unmarked allowance customers follow the department pattern, but
                                ' the non-overwrite fallback is FindAllowanceIndexByJob.
                                RoleIndex = FindAllowanceIndex(_comodFiles.SiteSettings.Allowances, sRoleId)
                                If OverwriteExisting Then
                                    If RoleIndex = -1 Then RoleIndex = FindAllowanceIndexByParallelJob(_comodFiles.SiteSettings.Allowances, sRole)
                                Else
                                    If RoleIndex = -1 Then RoleIndex = FindAllowanceIndexByJob(_comodFiles.SiteSettings.Allowances, sRole)
                                End If
                                If RoleIndex = -1 Then
                                    CType(GetImportGrid(Me), uctGrid).usrRows.Add(sRole, New Object() {True, sRoleId, sRole})
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next j
            End If
        End If

' Reached both by the normal end of the import and by the jump from a failed company lookup.
SortGrid:
        ' Index 2 of each added row's array holds the full name. The grid is sorted ascending on
        ' column 2, with -1 as the third argument.
        uctGridImport.usrSort(2, SortOrder.Ascending, -1)

    End Sub

#End Region

End Class

End Namespace

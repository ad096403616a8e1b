' Fills the import grid with departments or sites read from a QuickBooks company file, skipping
' any that already exist. It builds a single QBFC query, either customers or classes depending on
' _myobSettings.PromptCred. The query is sent only after the company file has been resolved
' through DialogLauncher. The session is always ended and the connection closed, even when the
' request fails. Each returned name is cut to the department-name length limit. It is then checked
' against _comodFiles by short name and by linked full name, and only unmatched names become grid
' rows.
Namespace WelroDex
Partial Public Class frmNewLookImportDepartmentsAndRoles
    Inherits Form

    Private Sub ImportFromQuickBooks()
        Dim companyToOpen As String = ""
        Dim qbSessionManager As Interop.QBFC10.QBSessionManager = New Interop.QBFC10.QBSessionManager
        Dim responseMsgSet As Interop.QBFC10.IMsgSetResponse = Nothing
        ' The request set targets the CA edition at qbXML version 2.0. Exactly one query is
        ' appended below, which is why the response is later read only at index 0.
        Dim msgSetRequest As Interop.QBFC10.IMsgSetRequest = qbSessionManager.CreateMsgSetRequest("CA", 2, 0)

        ' When PromptCred is set, customers are queried (the existing comment labels them sites).
        ' Otherwise classes are queried. The same flag later picks which response type and parsing
        ' branch are expected, so both places must stay in step.
        If _myobSettings.PromptCred Then
            msgSetRequest.AppendCustomerQueryRq() ' sites
        Else
            msgSetRequest.AppendClassQueryRq() ' departments
        End If

        ' Clearing first means each import rebuilds the grid from scratch. If company resolution
        ' fails, the grid ends up empty.
        uctGridImport.usrRows.Clear()
        Dim existingNames As New List(Of String)

        If IncludeRoles Then
            For i As Integer = 0 To _comodFiles.Depts.Items.Count - 1
                existingNames.Add(_comodFiles.Depts.Items(i).Name)
            Next
        Else
            For i As Integer = 0 To _comodFiles.SiteSettings.Allowances.Count - 1
                existingNames.Add(_comodFiles.SiteSettings.Allowances(i).Name)
            Next
        End If

        ' companyToOpen is handed to the resolver and then used as the company file for
        ' BeginSession. When the resolver returns False, QuickBooks is never contacted.
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _myobSettings, AppSettings.Sites(SiteIndex).SiteName, companyToOpen, "", False, False, Nothing) Then
            Try
                'make Connection to quickbooks
                qbSessionManager.OpenConnection("", "")
                'begin session using company file
                qbSessionManager.BeginSession(companyToOpen, Interop.QBFC10.ENOpenMode.omDontCare)
                'send the request, the result will be available in a response object
                responseMsgSet = qbSessionManager.DoRequests(msgSetRequest)
            Catch ex As Exception
                ' A failure at any stage leaves responseMsgSet as Nothing unless DoRequests
                ' finished. In that case the parsing block below is skipped and the user only sees
                ' this message.
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Finally
                ' EndSession and CloseConnection each have their own empty Catch. This way a
                ' failure to end a session that was never begun still lets the connection close,
                ' and neither error replaces the message already shown.
                If Not (qbSessionManager Is Nothing) Then
                    Try
                        qbSessionManager.EndSession()
                    Catch
                    End Try
                    Try
                        qbSessionManager.CloseConnection()
                    Catch
                    End Try
                End If
            End Try

            If responseMsgSet IsNot Nothing Then
                Dim responseList As Interop.QBFC10.IResponseList = responseMsgSet.ResponseList
                If responseList IsNot Nothing Then
                    ' Only one query was sent, so the first response is the only one.
                    Dim response As Interop.QBFC10.IResponse = responseList.GetAt(0)
                    ' QBFC uses negative status codes for errors. Zero and positive codes, such as
                    ' a query that matched nothing, still pass here, but Detail may then be
                    ' Nothing, which the next check handles.
                    If response.StatusCode >= 0 Then
                        If (response.Detail IsNot Nothing) Then
                            If _myobSettings.PromptCred Then
                                ' The response type is checked before the cast so that a reply of
                                ' an unexpected kind is ignored rather than cast wrongly.
                                If response.Type.GetValue() = Interop.QBFC10.ENResponseType.rtCustomerQueryRs Then
                                    Dim thisCustomerList As Interop.QBFC10.ICustomerRetList = CType(response.Detail, Interop.QBFC10.ICustomerRetList)
                                    If thisCustomerList IsNot Nothing Then
                                        For i As Integer = 0 To thisCustomerList.Count - 1
                                            Dim thisCustomer As Interop.QBFC10.ICustomerRet = thisCustomerList.GetAt(i)
                                            Dim fullName As String = ""
                                            Dim shortName As String = ""
                                            ' Each record is processed inside its own Try with an
                                            ' empty Catch. A record that throws, for example one
                                            ' with no FullName value, is skipped, and the loop
                                            ' moves on to the next one.
                                            Try
                                                fullName = thisCustomer.FullName.GetValue()
                                                ' The limit is ExtendedDeptLength when
                                                ' UsingExtendedDeptLength is on, otherwise 13. For
                                                ' example, with the default limit, "Construction
                                                ' Site" (17 characters) becomes "Construction " (13
                                                ' characters, including the trailing space). Names
                                                ' of 13 characters or fewer are kept whole.
                                                shortName = If(fullName.Length <= If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13), fullName, fullName.Substring(0, If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13)))

                                                ' When the full name contains the string-table text,
                                                ' the short name is rebuilt from the last
                                                ' colon-separated part only. For example, A:B:C
                                                ' gives C, truncated by the same limit. The full
                                                ' name stored in the row keeps every part.
                                                If fullName.Contains(StringTable.StringTable.GetMessageText(24932)) Then
                                                    Dim nameParts As String() = fullName.Split(":"c)
                                                    shortName = If(nameParts(nameParts.Count - 1).Length <= If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13), nameParts(nameParts.Count - 1), nameParts(nameParts.Count - 1).Substring(0, If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13)))

                                                    If IncludeRoles Then
                                                        ' A name counts as existing if a department already
                                                        ' has this short name. Failing that, it counts if a
                                                        ' department is linked to the full name. With
                                                        ' OverwriteExisting the parallel link lookup is
                                                        ' used, otherwise the normal one.
                                                        Dim deptRowNum As Integer = _comodFiles.Depts.Items.IndexOf(shortName)
                                                        If OverwriteExisting Then
                                                            If deptRowNum = -1 Then deptRowNum = _comodFiles.Depts.Items.IndexOfParallelMYOBJob(fullName)
                                                        Else
                                                            If deptRowNum = -1 Then deptRowNum = _comodFiles.Depts.Items.IndexOfMYOBJob(fullName)
                                                        End If
                                                        If deptRowNum = -1 Then
                                                            ' A row is added only when both lookups returned -1.
                                                            ' It holds the full name, a True flag, the truncated
                                                            ' name and the full name again.
                                                            uctGridImport.usrRows.Add(fullName, True, shortName, fullName)
                                                        End If
                                                    Else
                                                        ' The same two-step match runs against the site
                                                        ' allowances when roles are not included, using the
                                                        ' job lookups instead of the MYOB-job ones.
                                                        Dim siteRowNum As Integer = _comodFiles.SiteSettings.Allowances.IndexOf(shortName)
                                                        If OverwriteExisting Then
                                                            If siteRowNum = -1 Then siteRowNum = _comodFiles.SiteSettings.Allowances.IndexOfParallelJob(fullName)
                                                        Else
                                                            If siteRowNum = -1 Then siteRowNum = _comodFiles.SiteSettings.Allowances.IndexOfJob(fullName)
                                                        End If
                                                        If siteRowNum = -1 Then
                                                            uctGridImport.usrRows.Add(fullName, True, shortName, fullName)
                                                        End If
                                                    End If
                                                Else
                                                    If IncludeRoles Then
                                                        ' This is the path for names without the
                                                        ' string-table text. The short name here is the
                                                        ' plain truncation of the whole full name, so the
                                                        ' same record could match differently than it would
                                                        ' with last-part naming.
                                                        Dim deptRowNum As Integer = _comodFiles.Depts.Items.IndexOf(shortName)
                                                        If OverwriteExisting Then
                                                            If deptRowNum = -1 Then deptRowNum = _comodFiles.Depts.Items.IndexOfParallelMYOBJob(fullName)
                                                        Else
                                                            If deptRowNum = -1 Then deptRowNum = _comodFiles.Depts.Items.IndexOfMYOBJob(fullName)
                                                        End If
                                                        If deptRowNum = -1 Then
                                                            uctGridImport.usrRows.Add(fullName, True, shortName, fullName)
                                                        End If
                                                    Else
                                                        Dim siteRowNum As Integer = _comodFiles.SiteSettings.Allowances.IndexOf(shortName)
                                                        If siteRowNum = -1 Then siteRowNum = _comodFiles.SiteSettings.Allowances.IndexOfJob(fullName)
                                                        If OverwriteExisting Then
                                                            If siteRowNum = -1 Then siteRowNum = _comodFiles.SiteSettings.Allowances.IndexOfParallelJob(fullName)
                                                        Else
                                                            If siteRowNum = -1 Then siteRowNum = _comodFiles.SiteSettings.Allowances.IndexOfJob(fullName)
                                                        End If
                                                        If siteRowNum = -1 Then
                                                            uctGridImport.usrRows.Add(fullName, True, shortName, fullName)
                                                        End If
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Next
                                    End If
                                End If
                            Else
                                ' Classes take no colon handling. The whole class full name is
                                ' truncated directly, so for a nested class the truncated name
                                ' starts from its top-level parent.
                                If response.Type.GetValue() = Interop.QBFC10.ENResponseType.rtClassQueryRs Then
                                    Dim thisClassList As Interop.QBFC10.IClassRetList = CType(response.Detail, Interop.QBFC10.IClassRetList)
                                    If thisClassList IsNot Nothing Then
                                        For i As Integer = 0 To thisClassList.Count - 1
                                            Dim thisQBClassRet As Interop.QBFC10.IClassRet = thisClassList.GetAt(i)
                                            Dim strClassName As String = ""
                                            Dim strDepartmentName As String = ""
                                            Try
                                                strClassName = thisQBClassRet.FullName.GetValue()
                                                strDepartmentName = If(strClassName.Length <= If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13), strClassName, strClassName.Substring(0, If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13)))

                                                If IncludeRoles Then
                                                    ' Department matching mirrors the customer branch:
                                                    ' short name first, then the full class name through
                                                    ' the parallel or normal link lookup.
                                                    Dim deptRowNum As Integer = _comodFiles.Depts.Items.IndexOf(strDepartmentName)
                                                    If OverwriteExisting Then
                                                        If deptRowNum = -1 Then deptRowNum = _comodFiles.Depts.Items.IndexOfParallelMYOBJob(strClassName)
                                                    Else
                                                        If deptRowNum = -1 Then deptRowNum = _comodFiles.Depts.Items.IndexOfMYOBJob(strClassName)
                                                    End If
                                                    If deptRowNum = -1 Then
                                                        ' The row layout matches the customer branch. The
                                                        ' first and last values are the full class name, and
                                                        ' the third is the truncated name that would be used
                                                        ' as the department name.
                                                        uctGridImport.usrRows.Add(strClassName, True, strDepartmentName, strClassName)
                                                    End If
                                                Else
                                                    ' Without roles, the class is matched against site
                                                    ' allowances by truncated name and then by full
                                                    ' name.
                                                    Dim siteRowNum As Integer = _comodFiles.SiteSettings.Allowances.IndexOf(strDepartmentName)
                                                    If OverwriteExisting Then
                                                        If siteRowNum = -1 Then siteRowNum = _comodFiles.SiteSettings.Allowances.IndexOfParallelJob(strClassName)
                                                    Else
                                                        If siteRowNum = -1 Then siteRowNum = _comodFiles.SiteSettings.Allowances.IndexOfJob(strClassName)
                                                    End If
                                                    If siteRowNum = -1 Then
                                                        uctGridImport.usrRows.Add(strClassName, True, strDepartmentName, strClassName)
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' The sort runs whether or not anything was imported. It orders the rows ascending on
        ' column index 2, which sits in the same third position as the truncated name passed to
        ' Add.
        uctGridImport.usrSort(2, SortOrder.Ascending, -1)
    End Sub

End Class
End Namespace

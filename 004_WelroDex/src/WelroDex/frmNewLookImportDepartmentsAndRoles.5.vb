' Fills the import grid of the department and role import form with names read from a payroll
' source, leaving out names that already exist locally. ImportFromViewpoint reads the credentials
' from _myobSettings and resolves the company for the current site. It then loads contact and
' address records through RosterData.RosterLoader, filters them by an optional name list, and
' turns each record into a candidate row keyed by its full name, with a shortened name beside it.
' IncludeRoles decides whether candidates are checked against departments or allowances, and
' OverwriteExisting picks which job lookup is tried second. The grid is cleared first and sorted
' last, so each call rebuilds the list from scratch.
Imports System.Web
Imports System.Xml.XPath
Imports WelroDex._comodFiles
Imports System.Security.Cryptography

Namespace WelroDex
   Partial Public Class frmNewLookImportDepartmentsAndRoles
      Inherits System.Windows.Forms.Form

      Private Sub ImportFromViewpoint()
         Dim userId As String
         Dim password As String
         Dim email As String
         Dim myobPassword As String
         Dim companyName As String
         Dim companyMessage As String
         Dim myobAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced
         Dim existingNames As List(Of String)
         Dim count As Integer
         Dim allowedNames As List(Of String)
         Dim maxLength As Integer
         Dim useExtendedLength As Boolean
         Dim contacts As List(Of RosterData.RosterLoader.ContactRecord)
         Dim addresses As List(Of RosterData.RosterLoader.AddressRecord)
         Dim errorMessage As String
         Dim contactIndex As Integer
         Dim addressIndex As Integer
         Dim addedRoles As List(Of String)
         Dim addedDepts As List(Of String)
         Dim roleIndex As Integer
         Dim deptIndex As Integer
         Dim roleName As String
         Dim shortRole As String
         Dim deptMatch As Integer
         Dim allowanceMatch As Integer
         Dim deptName As String
         Dim shortDept As String

         ' All four credentials are fetched before anything else and are passed unchanged to both
         ' loader calls below.
         userId = CStr(GetUserIdForPayroll(_myobSettings))
         password = CStr(GetPayrollPassword(_myobSettings))
         email = CStr(GetMyobEmailForPayroll(_myobSettings))
         myobPassword = CStr(GetMyobPasswordForPayroll(_myobSettings))
         companyName = ""
         ' Clearing first keeps rows from an earlier run out of this one. If the company cannot be
         ' resolved, the grid stays empty but is still sorted at the end.
         CType(GetGridRows(GetImportGrid(Me)), uctGrid.rowAddInfo).Clear()

         existingNames = New List(Of String)
         If IncludeRoles Then
            For count = 0 To _comodFiles.Depts.Items.Count - 1
               existingNames.Add(_comodFiles.Depts.Items(count).Name)
            Next
         Else
            For count = 0 To _comodFiles.SiteSettings.Allowances.Count - 1
               existingNames.Add(_comodFiles.SiteSettings.Allowances(count).Name)
            Next
         End If

         myobAdvanced = New clGlobalSettings.MyobSettings.clMYOBAdvanced
         companyMessage = ""
         ' The resolver fills companyName, companyMessage and myobAdvanced by reference. When it
         ' returns False, the whole import is skipped and only the final sort runs.
         If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _myobSettings, AppSettings.Sites(SiteIndex).SiteName, companyName, companyMessage, False, True, myobAdvanced) Then
            allowedNames = New List(Of String)
            ' The URL setting serves as a name filter. Empty means no filter. A value containing
            ' the localised text is split on commas into several names, and any other value is a
            ' single name. An empty allowedNames list lets every record through below.
            If myobAdvanced.URL <> "" Then
               If myobAdvanced.URL.Contains(CStr(GetLocalisedString(21468))) Then
                  allowedNames = myobAdvanced.URL.Split(New Char() {","c}).ToList
               Else
                  allowedNames.Add(myobAdvanced.URL)
               End If
            End If

            ' maxLength only matters when useExtendedLength is True; otherwise names are cut to 13
            ' characters. Which extended setting applies depends on IncludeRoles.
            maxLength = 0
            useExtendedLength = False
            If IncludeRoles Then
               If AppSettings.Custom.UsingExtendedDeptLength Then
                  maxLength = AppSettings.Custom.ExtendedDeptLength
                  useExtendedLength = True
               End If
            Else
               If AppSettings.Custom.UsingExtendedRoleLength Then
                  maxLength = AppSettings.Custom.ExtendedRoleLength
                  useExtendedLength = True
               End If
            End If

            contacts = New List(Of RosterData.RosterLoader.ContactRecord)
            addresses = New List(Of RosterData.RosterLoader.AddressRecord)
            Try
               errorMessage = ""
               ' A load failure returns at once, before the final sort, leaving the grid cleared.
               If IsRoleJobMapping() Then
                  If Not RosterData.RosterLoader.LoadContactRecords(Me, email, myobPassword, userId, password, contacts, errorMessage) Then
                     MessageBox.modMessageBox.Show(Me, errorMessage, StringTable.StringTable.GetMessageText(871598))
                     Exit Sub
                  End If
                  ' Walking backwards keeps RemoveAt from shifting entries that have not yet been
                  ' checked. Names are compared exactly, case included, because List.Contains uses
                  ' the string's default equality.
                  For contactIndex = contacts.Count - 1 To 0 Step -1
                     If allowedNames.Count > 0 Then
                        If Not allowedNames.Contains(contacts(contactIndex).Name) Then
                           contacts.RemoveAt(contactIndex)
                        End If
                     End If
                  Next
               End If

               If IsDepartmentFilterActive() Then
                  If Not RosterData.RosterLoader.LoadAddressRecords(Me, email, myobPassword, userId, password, addresses, errorMessage) Then
                     ShowMessageBox(Me, errorMessage, GetLocalisedString(871598))
                     Exit Sub
                  End If
                  ' Same backward filter, this time matching Street against the allowed names.
                  For addressIndex = addresses.Count - 1 To 0 Step -1
                     If allowedNames.Count > 0 Then
                        If Not allowedNames.Contains(addresses(addressIndex).Street) Then
                           addresses.RemoveAt(addressIndex)
                        End If
                     End If
                  Next
               End If
            Catch ex As Exception
               ' Errors thrown by the loaders or the filters end the import here, with the message
               ' taken from the Err object.
               ShowMessageBox(Me, Err.Description, StringTable.StringTable.GetMessageText(871598))
               Exit Sub
            End Try

            addedRoles = New List(Of String)
            If IsRoleJobMapping() Then
               If contacts IsNot Nothing Then
                  For roleIndex = 0 To contacts.Count - 1
                     ' Contacts whose upper-cased Team contains the localised text are left out
                     ' entirely.
                     If Not contacts(roleIndex).Team.ToUpper.Contains(CStr(GetLocalisedString(253396))) Then
                        roleName = ""
                        shortRole = ""
                        Try
                           roleName = contacts(roleIndex).Role
                           ' The short name is the role unchanged if it fits the limit, otherwise
                           ' its leading characters. With the default 13, "Senior Technician" (17
                           ' characters) becomes "Senior Techni", while a 10-character role stays
                           ' whole.
                           shortRole = If(roleName.Length <= If(useExtendedLength, maxLength, 13), roleName, roleName.Substring(0, If(useExtendedLength, maxLength, 13)))
                           ' Duplicates are judged by the full role, so two roles that shorten to
                           ' the same short name both reach the lookups.
                           If Not addedRoles.Contains(roleName) Then
                              If IncludeRoles Then
                                 ' A role counts as existing if a department matches the short
                                 ' name or, failing that, matches the full name as a MYOB job.
                                 ' OverwriteExisting chooses the parallel-job lookup over the
                                 ' plain one.
                                 deptMatch = _comodFiles.Depts.Items.IndexOf(shortRole)
                                 If OverwriteExisting Then
                                    If deptMatch = -1 Then
                                       deptMatch = _comodFiles.Depts.Items.IndexOfParallelMYOBJob(roleName)
                                    End If
                                 Else
                                    If deptMatch = -1 Then
                                       deptMatch = _comodFiles.Depts.Items.IndexOfMYOBJob(roleName)
                                    End If
                                 End If
                                 If deptMatch = -1 Then
                                    ' Rows are keyed by the full name and hold a True flag, the
                                    ' short name and the full name.
                                    uctGridImport.usrRows.Add(roleName, New Object() {True, shortRole, roleName})
                                 End If
                              Else
                                 ' Same two-step lookup, against the site's allowances, when
                                 ' IncludeRoles is False.
                                 allowanceMatch = FindAllowanceIndex(_comodFiles.SiteSettings.Allowances, shortRole)
                                 If OverwriteExisting Then
                                    If allowanceMatch = -1 Then
                                       allowanceMatch = FindAllowanceIndexByParallelJob(_comodFiles.SiteSettings.Allowances, roleName)
                                    End If
                                 Else
                                    If allowanceMatch = -1 Then
                                       allowanceMatch = FindAllowanceIndexByJob(_comodFiles.SiteSettings.Allowances, roleName)
                                    End If
                                 End If
                                 If allowanceMatch = -1 Then
                                    CType(GetGridRows(GetImportGrid(Me)), uctGrid.rowAddInfo).Add(roleName, New Object() {True, shortRole, roleName})
                                 End If
                              End If
                              ' The role is recorded whether or not a row was added, so a repeat
                              ' of a role already found locally is skipped too. If anything above
                              ' throws, the role is not recorded and the empty catch moves on to
                              ' the next contact.
                              addedRoles.Add(roleName)
                           End If
                        Catch ex As Exception
                        End Try
                     End If
                  Next
               End If
            End If

            addedDepts = New List(Of String)
            If IsDepartmentFilterActive() Then
               If addresses IsNot Nothing Then
                  For deptIndex = 0 To addresses.Count - 1
                     ' Only addresses whose PostalCode equals the localised text become department
                     ' candidates, and their name comes from Region.
                     If addresses(deptIndex).PostalCode = CStr(GetLocalisedString(12138)) Then
                        deptName = ""
                        shortDept = ""
                        Try
                           deptName = addresses(deptIndex).Region
                           ' Shortened with the same limit and 13-character default as roles.
                           shortDept = If(deptName.Length <= If(useExtendedLength, maxLength, 13), deptName, deptName.Substring(0, If(useExtendedLength, maxLength, 13)))
                           If Not addedDepts.Contains(deptName) Then
                              If IncludeRoles Then
                                 ' Mirrors the role lookup, using the helper functions for the
                                 ' name and parallel-job searches.
                                 deptMatch = FindDepartmentIndex(_comodFiles.Depts.Items, shortDept)
                                 If OverwriteExisting Then
                                    If deptMatch = -1 Then
                                       deptMatch = FindDepartmentIndexByParallelMyobJob(_comodFiles.Depts.Items, deptName)
                                    End If
                                 Else
                                    If deptMatch = -1 Then
                                       deptMatch = _comodFiles.Depts.Items.IndexOfMYOBJob(deptName)
                                    End If
                                 End If
                                 If deptMatch = -1 Then
                                    CType(GetGridRows(GetImportGrid(Me)), uctGrid.rowAddInfo).Add(deptName, New Object() {True, shortDept, deptName})
                                 End If
                              Else
                                 allowanceMatch = FindAllowanceIndex(_comodFiles.SiteSettings.Allowances, shortDept)
                                 If OverwriteExisting Then
                                    If allowanceMatch = -1 Then
                                       allowanceMatch = _comodFiles.SiteSettings.Allowances.IndexOfParallelJob(deptName)
                                    End If
                                 Else
                                    If allowanceMatch = -1 Then
                                       allowanceMatch = _comodFiles.SiteSettings.Allowances.IndexOfJob(deptName)
                                    End If
                                 End If
                                 If allowanceMatch = -1 Then
                                    CType(GetImportGrid(Me), uctGrid).usrRows.Add(deptName, New Object() {True, shortDept, deptName})
                                 End If
                              End If
                              ' As with roles, a department is remembered even when it matched an
                              ' existing entry, and a throwing entry is not remembered.
                              addedDepts.Add(deptName)
                           End If
                        Catch ex As Exception
                        End Try
                     End If
                  Next
               End If
            End If
         End If

         ' Runs on every path that does not exit early, including when company resolution fails.
         CType(GetImportGrid(Me), uctGrid).usrSort(2, SortOrder.Ascending, -1)
      End Sub

      Private Sub OnFormLoad2(sender As Object, e As EventArgs)
         ' The returned value is not used.
         IsInDesignMode(Me)
      End Sub

      Private Sub OnImportClick(sender As Object, e As EventArgs)
         ' Only passes the form to CloseForm; this handler imports nothing itself.
         CloseForm(Me)
      End Sub
   End Class
End Namespace

Imports WelroDex.Xero.modXero
Imports WelroDex.MYOB_Advanced._comodMYOB_Advanced_API
Namespace WelroDex
Partial Public Class frmNewLookImportDepartmentsAndRoles
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the tracking categories from Xero that match no existing department or allowance, by
    ''' display name or job ID, so they can be picked for import.
    ''' </summary>
    Private Sub ImportXeroDepartments()
        Dim Count As Integer, i As Integer, DisplayName As String, ImportJobID As String
        Dim PayCats As List(Of clsPayCat)

        PayCats = New List(Of clsPayCat)

        ' When the categories can't be fetched, the whole form closes, not just this import.
        If Not GetTrackingCategoriesIfRequired(Me, OverwriteExisting, AppSettings.PayrollFormat, _myobSettings, "", PayCats) Then
            Me.Close()
            Exit Sub
        End If

        ' The grid is cleared only after the fetch succeeds.
        uctGridImport.usrRows.Clear()

        For i = 0 To PayCats.Count - 1
            ImportJobID = PayCats(i).Name

            ' The name is cut to 13 characters, or to ExtendedDeptLength when
            ' UsingExtendedDeptLength is set. A 20-character name becomes its first 13 characters,
            ' and a name at or under the limit is kept whole.
            If ImportJobID.Length <= If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13) Then
                DisplayName = ImportJobID
            Else
                DisplayName = ImportJobID.Substring(0, If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13))
            End If

            ' IncludeRoles decides whether entries are checked against the department list or
            ' against the site's allowances.
            If IncludeRoles Then
                ' Count holds an index, and -1 means not found. The roster is searched by display
                ' name first, and by job ID only when the name is absent. The row is offered only
                ' if both searches miss.
                Count = _comodFiles.Depts.Items.IndexOf(DisplayName)
                If Count = -1 Then
                    ' OverwriteExisting only chooses which job-ID lookup runs; the display-name
                    ' match before it is the same either way.
                    If OverwriteExisting Then
                        Count = _comodFiles.Depts.Items.IndexOfParallelMYOBJob(ImportJobID)
                    Else
                        Count = _comodFiles.Depts.Items.IndexOfMYOBJob(ImportJobID)
                    End If
                End If
                'Make sure its not in the new to import grid already
                If Count = -1 Then uctGridImport.usrRows.Add(PayCats(i).Name, True, DisplayName, ImportJobID)
            Else
                Count = _comodFiles.SiteSettings.Allowances.IndexOf(DisplayName)
                If Count = -1 Then
                    If OverwriteExisting Then
                        Count = _comodFiles.SiteSettings.Allowances.IndexOfParallelJob(ImportJobID)
                    Else
                        Count = _comodFiles.SiteSettings.Allowances.IndexOfJob(ImportJobID)
                    End If
                End If
                If Count = -1 Then uctGridImport.usrRows.Add(PayCats(i).Name, True, DisplayName, ImportJobID)
            End If
        Next

        ' The grid is sorted once, after every row has been added.
        Call uctGridImport.usrSort(2, SortOrder.Ascending, -1)
    End Sub

    ''' <summary>
    ''' Lists the MYOB projects, project tasks or sub-accounts that match no existing department or
    ''' allowance. Closed or inactive entries and entries with missing fields are skipped.
    ''' </summary>
    Private Sub ImportMyobJobs()
        Dim DisplayName As String, Count As Integer, i As Integer, TimesheetStatus As String
        Dim ProjectList As List(Of Projects), ImportJobID As String
        Dim TaskList As List(Of ProjectTasks)
        Dim SubAccountList As List(Of SubAccounts)

        Dim ErrorText As String = ""
        Dim MYOBAd As New clGlobalSettings.MyobSettings.clMYOBAdvanced

        ' If no company resolves, the form stays open and the grid keeps its earlier rows, because
        ' the grid is cleared only after this check.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _myobSettings, AppSettings.Sites(SiteIndex).SiteName, ErrorText, "", False, False, MYOBAd) Then
            Exit Sub
        End If

        uctGridImport.usrRows.Clear()
        TimesheetStatus = _myobSettings.TimesheetStatus

        Select Case TimesheetStatus
            Case "", "", ""
                ' Projects are read when the status is cleared, and tasks when it can be used. If
                ' neither holds, no rows are added and the grid is left empty.
                If IsTimesheetStatusCleared() Then
                    ProjectList = GetProjects(Me, MYOBAd.URL, MYOBAd.ClientId, MYOBAd.ClientSecret, "")

                    ' A list of Nothing leaves the grid empty without showing an error here.
                    If Not ProjectList Is Nothing Then
                        For i = 0 To ProjectList.Count - 1 Step 1
                            ' Each of these parts is dereferenced through .value below, so an
                            ' entry missing any of them is skipped rather than raising a
                            ' NullReferenceException.
                            If ProjectList(i).Description Is Nothing OrElse ProjectList(i).ProjectID Is Nothing OrElse ProjectList(i).Status Is Nothing Then Continue For
                            ' The match is exact and case-sensitive, so only a status of exactly
                            ' "Closed" is excluded.
                            If ProjectList(i).Status.value = "Closed" Then Continue For

                            ImportJobID = ProjectList(i).ProjectID.value
                            If ProjectList(i).Description.value.Length <= If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13) Then
                                DisplayName = ProjectList(i).Description.value
                            Else
                                DisplayName = ProjectList(i).Description.value.Substring(0, If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13))
                            End If

                            If IncludeRoles Then
                                Count = _comodFiles.Depts.Items.IndexOf(DisplayName)
                                If Count = -1 Then
                                    If OverwriteExisting Then
                                        Count = _comodFiles.Depts.Items.IndexOfParallelMYOBJob(ImportJobID)
                                    Else
                                        Count = _comodFiles.Depts.Items.IndexOfMYOBJob(ImportJobID)
                                    End If
                                End If
                                If Count = -1 Then uctGridImport.usrRows.Add(ProjectList(i).ProjectID.value, True, DisplayName, ImportJobID)
                            Else
                                Count = _comodFiles.SiteSettings.Allowances.IndexOf(DisplayName)
                                If Count = -1 Then
                                    If OverwriteExisting Then
                                        Count = _comodFiles.SiteSettings.Allowances.IndexOfParallelJob(ImportJobID)
                                    Else
                                        Count = _comodFiles.SiteSettings.Allowances.IndexOfJob(ImportJobID)
                                    End If
                                End If
                                If Count = -1 Then uctGridImport.usrRows.Add(ProjectList(i).ProjectID.value, True, DisplayName, ImportJobID)
                            End If
                        Next
                    End If
                ElseIf CanUseTimesheetStatus() Then
                    TaskList = GetProjectTasks(Me, MYOBAd.URL, MYOBAd.ClientId, MYOBAd.ClientSecret, "")

                    If Not TaskList Is Nothing Then
                        For i = 0 To TaskList.Count - 1 Step 1
                            ' OrElse short-circuits, so Status.value is read only when Status
                            ' exists.
                            If TaskList(i).Status Is Nothing OrElse TaskList(i).Status.value = "Closed" Then Continue For
                            If TaskList(i).Description Is Nothing OrElse TaskList(i).ProjectTaskID Is Nothing Then Continue For

                            ImportJobID = TaskList(i).ProjectTaskID.value
                            If TaskList(i).Description.value.Length <= If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13) Then
                                DisplayName = TaskList(i).Description.value
                            Else
                                DisplayName = TaskList(i).Description.value.Substring(0, If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13))
                            End If

                            If IncludeRoles Then
                                Count = _comodFiles.Depts.Items.IndexOf(DisplayName)
                                If Count = -1 Then
                                    If OverwriteExisting Then
                                        Count = _comodFiles.Depts.Items.IndexOfParallelMYOBJob(ImportJobID)
                                    Else
                                        Count = _comodFiles.Depts.Items.IndexOfMYOBJob(ImportJobID)
                                    End If
                                End If
                                If Count = -1 Then uctGridImport.usrRows.Add(TaskList(i).id, True, DisplayName, ImportJobID)
                            Else
                                Count = _comodFiles.SiteSettings.Allowances.IndexOf(DisplayName)
                                If Count = -1 Then
                                    If OverwriteExisting Then
                                        Count = _comodFiles.SiteSettings.Allowances.IndexOfParallelJob(ImportJobID)
                                    Else
                                        Count = _comodFiles.SiteSettings.Allowances.IndexOfJob(ImportJobID)
                                    End If
                                End If
                                If Count = -1 Then uctGridImport.usrRows.Add(TaskList(i).id, True, DisplayName, ImportJobID)
                            End If
                        Next
                    End If
                End If
            ' Any timesheet status not listed above reads sub-accounts instead of projects or
            ' tasks.
            Case Else
                SubAccountList = GetSubAccounts(Me, MYOBAd.URL, MYOBAd.ClientId, MYOBAd.ClientSecret, "")

                If Not SubAccountList Is Nothing Then
                    For i = 0 To SubAccountList.Count - 1 Step 1
                        If SubAccountList(i).Active Is Nothing Then Continue For
                        ' GetValueOrDefault turns an unset Active value into False, so only
                        ' sub-accounts marked active are listed.
                        If Not SubAccountList(i).Active.value.GetValueOrDefault() Then Continue For
                        If SubAccountList(i).Description Is Nothing OrElse SubAccountList(i).SubaccountCD Is Nothing Then Continue For

                        ImportJobID = SubAccountList(i).SubaccountCD.value
                        If SubAccountList(i).Description.value.Length <= If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13) Then
                            DisplayName = SubAccountList(i).Description.value
                        Else
                            DisplayName = SubAccountList(i).Description.value.Substring(0, If(AppSettings.Custom.UsingExtendedDeptLength, AppSettings.Custom.ExtendedDeptLength, 13))
                        End If

                        If IncludeRoles Then
                            Count = _comodFiles.Depts.Items.IndexOf(DisplayName)
                            If Count = -1 Then
                                If OverwriteExisting Then
                                    Count = _comodFiles.Depts.Items.IndexOfParallelMYOBJob(ImportJobID)
                                Else
                                    Count = _comodFiles.Depts.Items.IndexOfMYOBJob(ImportJobID)
                                End If
                            End If
                            If Count = -1 Then uctGridImport.usrRows.Add(SubAccountList(i).SubaccountID.value, True, DisplayName, ImportJobID)
                        Else
                            Count = _comodFiles.SiteSettings.Allowances.IndexOf(DisplayName)
                            If Count = -1 Then
                                If OverwriteExisting Then
                                    Count = _comodFiles.SiteSettings.Allowances.IndexOfParallelJob(ImportJobID)
                                Else
                                    Count = _comodFiles.SiteSettings.Allowances.IndexOfJob(ImportJobID)
                                End If
                            End If
                            If Count = -1 Then uctGridImport.usrRows.Add(SubAccountList(i).SubaccountID.value, True, DisplayName, ImportJobID)
                        End If
                    Next
                End If
        End Select

        Call uctGridImport.usrSort(2, SortOrder.Ascending, -1)
    End Sub
End Class
End Namespace

' Collects timesheet hours per employee during a payroll export and posts them as timesheet
' records to a remote payroll API, implementing the exporter interface. Initialise must run first,
' because it supplies the parent form and the period end date that all the date arithmetic uses.
' Start_Next_Store must then run for each store. It clears the per-store state and loads the
' company connection settings, pay items and employees, plus the project, task or subaccount lists
' when allocations are mapped. Each Write_Timesheet call resolves the staff member, pay item and
' allocation, and merges the hours into EmpLines through FindOrCreate and AddMap.
' Finish_Current_Store then offers to delete overlapping existing timesheets, optionally pushes
' changed base hourly rates, and sends the collected lines either per employee or in batches.
Imports WelroDex.MYOB_Advanced

Namespace WelroDex
Public Class clDB_MYOB_Advanced_API
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Parent form passed to every API call and message box. It is set in Initialise and re-enabled
    ''' by OperationFinished.
    ''' </summary>
    Dim Parent_Form As System.Windows.Forms.Form
    Dim Change_Progress As PayrollExporter.delChangeProgress

    ''' <summary>
    ''' Pay items loaded by Start_Next_Store. AddMap searches this list to turn a pay category name
    ''' or ID into the ID and name written to each line.
    ''' </summary>
    Dim PayCategories As New List(Of Xero.modXero.clsPayCat)

    ''' <summary>
    ''' Timesheet lines collected for one employee, keyed by payroll code and names. Each Map entry
    ''' becomes one detail line in Finish_Current_Store.
    ''' </summary>
    Public Class clEmpLines
        ''' <summary>
        ''' One distinct combination of pay item, date and allocation, with the units summed into
        ''' it. Each allocation is held as a display name plus the ID sent to the API, and
        ''' Finish_Current_Store writes an allocation only when both are non-empty.
        ''' </summary>
        Public Class clEntries

            Public tsDate As Date
            Public Units As Single

            Public PayCategoryID As String
            Public PayCategoryName As String

            Public SubAccountID As String
            Public SubAccount As String

            Public ProjectID As String
            Public Project As String

            Public ProjectTaskID As String
            Public ProjectTask As String

        End Class

        Public FirstName As String
        Public LastName As String
        Public PayrollCode As String
        Public BaseHourlyRate As Single

        ''' <summary>
        ''' Created in the constructor so AddMap can search and append without a null check.
        ''' </summary>
        Public Map As List(Of clEntries)

        Public Sub New()
            Me.Map = New List(Of clEntries)
        End Sub

        ''' <summary>
        ''' Adds hours to this employee's lines, merging into an existing entry when the pay item
        ''' and all six allocation strings match. AllocateTSToDay is true when dates should be
        ''' ignored, because Write_Timesheet passes the negation of the per-day setting. For
        ''' example, with the per-day setting off, 4 hours on Monday and 3 on Tuesday under the same
        ''' pay item and project become one entry of 7 units. With it on, they stay as two entries.
        ''' Returns False with outError set when the pay category cannot be resolved.
        ''' </summary>
        Public Function AddMap(ByVal Form As Form, ByVal AllocateTSToDay As Boolean, ByVal tsDate As Date, ByVal PayCategoryID As String, ByVal Units As Single, ByVal SubAccount As String, ByVal SubAccountID As String, ByVal Project As String, ByVal ProjectID As String, ByVal ProjectTask As String, ByVal ProjectTaskID As String, ByVal InventoryItem As String, ByVal PayCats As List(Of Xero.modXero.clsPayCat), ByRef outError As String) As Boolean
            Dim lm As New clEntries
            Dim usePayCategoryID = ""
            Dim usePayCategoryName = ""
            ' The incoming value may be either a pay item name or its ID, and the first item
            ' matching either wins. Both its ID and name are stored so later merges compare
            ' consistently. An empty value skips the search and falls to the error below.
            If PayCategoryID <> "" Then
                'Need to change the pay category to the ID.
                For cnt = 0 To PayCats.Count - 1
                    If PayCats(cnt).Name = PayCategoryID OrElse PayCats(cnt).ID = PayCategoryID Then
                        usePayCategoryID = PayCats(cnt).ID
                        usePayCategoryName = PayCats(cnt).Name
                        Exit For
                    End If
                Next
            End If
            If usePayCategoryID = "" Then
                outError = "Unable to find Pay Category ID for '" & PayCategoryID & "'."
                Return False
            End If

            ' A merged entry keeps the date of the first entry added. That only matters when dates
            ' are ignored, and Finish_Current_Store then writes the period start date instead.
            For cnt = 0 To Me.Map.Count - 1
                If Me.Map(cnt).PayCategoryID = usePayCategoryID AndAlso
                    Me.Map(cnt).PayCategoryName = usePayCategoryName AndAlso
                    Me.Map(cnt).SubAccount = SubAccount AndAlso
                    Me.Map(cnt).SubAccountID = SubAccountID AndAlso
                    Me.Map(cnt).Project = Project AndAlso
                    Me.Map(cnt).ProjectID = ProjectID AndAlso
                    Me.Map(cnt).ProjectTask = ProjectTask AndAlso
                    Me.Map(cnt).ProjectTaskID = ProjectTaskID Then

                    If AllocateTSToDay OrElse Me.Map(cnt).tsDate = tsDate Then
                        Me.Map(cnt).Units += Units
                        Return True
                    End If
                End If
            Next
            ' No matching entry, so a new one is started holding the resolved pay item and the
            ' caller's allocation values.
            lm.tsDate = tsDate
            lm.PayCategoryID = usePayCategoryID
            lm.PayCategoryName = usePayCategoryName

            lm.Units = Units

            lm.SubAccount = SubAccount
            lm.SubAccountID = SubAccountID

            lm.Project = Project
            lm.ProjectID = ProjectID

            lm.ProjectTask = ProjectTask
            lm.ProjectTaskID = ProjectTaskID

            Me.Map.Add(lm)
            Return True
        End Function
    End Class
    ''' <summary>
    ''' Per-store employee lines built by Write_Timesheet and sent by Finish_Current_Store.
    ''' Start_Next_Store replaces the list with an empty one.
    ''' </summary>
    Private EmpLines As New List(Of clEmpLines)

    ''' <summary>
    ''' Returns the index in EmpLines for this employee, appending a new empty entry when none
    ''' exists. A match needs the payroll code and both names to be equal, so the same code with a
    ''' different name gets its own entry. The returned index stays valid because entries are only
    ''' appended until the next store resets the list.
    ''' </summary>
    Public Function FindOrCreate(ByVal PayrollCode As String, ByVal FirstName As String, ByVal LastName As String) As Integer
        For cnt = 0 To Me.EmpLines.Count - 1
            If Me.EmpLines(cnt).PayrollCode = PayrollCode Then
                If Me.EmpLines(cnt).FirstName = FirstName AndAlso Me.EmpLines(cnt).LastName = LastName Then
                    Return cnt
                End If
            End If
        Next
        Dim newEmp As New clEmpLines
        newEmp.PayrollCode = PayrollCode
        newEmp.FirstName = FirstName
        newEmp.LastName = LastName
        Me.EmpLines.Add(newEmp)
        Return Me.EmpLines.Count - 1
    End Function

    ''' <summary>
    ''' Lookup lists for allocation mapping. Start_Next_Store fills only the ones needed by the
    ''' configured timesheet mode, and the rest stay empty.
    ''' </summary>
    Private SubAccounts As New List(Of _comodMYOB_Advanced_API.SubAccounts)
    ''' <summary>
    ''' Employee records and their pay details loaded by Start_Next_Store. Write_Timesheet reads the
    ''' contact names and IDs, and the rate update edits pay groups in place before sending them
    ''' back.
    ''' </summary>
    Private EmpDetails As New _comodMYOB_Advanced_API.EmployeeDataWithPayDetails
    Private Projects As New List(Of _comodMYOB_Advanced_API.Projects)
    Private ProjectTasks As New List(Of _comodMYOB_Advanced_API.ProjectTasks)
    ''' <summary>
    ''' Connection URL and client credentials resolved for the current company in Start_Next_Store
    ''' and passed to every API call in the store-level methods.
    ''' </summary>
    Private AdvancedOptions As New clGlobalSettings.MyobSettings.clMYOBAdvanced

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "MYOB Advanced"
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Records the parent form and period end date. Both must be set before Write_Timesheet or
    ''' Finish_Current_Store derive the period start.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        Me.Parent_Form = Form
        Me.PayrollPeriodEndDate = PeriodEndDate

        Return True
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Records one timesheet amount for a staff member into EmpLines; nothing is sent to the API
    ''' until Finish_Current_Store. Returns False with outError set when the staff member, pay
    ''' category or allocation cannot be resolved.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal TimesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim useEmpRecId As String = ""
        ' The staff member is matched to a loaded employee by exact first and last name, not by
        ' EmpRecID or any code passed in. The first match wins, and its employee ID becomes the
        ' payroll code of the lines.
        For cnt = 0 To Me.EmpDetails.EmployeeData.Count - 1
            If Me.EmpDetails.EmployeeData(cnt).MainContact.FirstName.value = StaffEnt.FirstName AndAlso Me.EmpDetails.EmployeeData(cnt).MainContact.LastName.value = StaffEnt.Surname Then
                useEmpRecId = Me.EmpDetails.EmployeeData(cnt).EmployeeID.value
                Exit For
            End If
        Next

        ' No loaded employee has that name, so the error names the staff member and nothing is
        ' recorded.
        If useEmpRecId = "" Then
            outError = Global.StringTable.StringTable.GetMessageText(146170) & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, True, False, True, False, False, False, False) & Global.StringTable.StringTable.GetMessageText(156062)
            Return False
        End If

        ' Employee lines are keyed by the matched employee ID plus the staff member's names.
        Dim Location As Integer = Me.FindOrCreate(useEmpRecId, StaffEnt.FirstName, StaffEnt.Surname)

        ' Period start is six days before the end for a weekly run and thirteen otherwise, so the
        ' end date is inclusive. For example, an end date of the 14th gives a start of the 8th
        ' when weekly and the 1st when not.
        Dim CheckDate As Date = Me.PayrollPeriodEndDate.AddDays(If(Me.IsLastDayOfThePayWeek, -6, -13))
        ' Round-tripping through the short date string drops any time part, so the offset below
        ' counts whole calendar days.
        Dim useTS_Date As Date = CDate(CheckDate.ToShortDateString)
        ' Days from the period start to the timesheet date; adding the offset back to the start
        ' yields the timesheet date without its time. With a start of the 8th and a timesheet on
        ' the 10th, the offset is 2 and the line date is the 10th.
        Dim useDayOffset As Integer = (CDate(TimesheetDate.ToShortDateString) - useTS_Date).Days

        ' An empty pay category is reported with the column name and the staff member's pay group,
        ' so the user can see which mapping is missing.
        If PayrollCategory = "" Then
            outError = Global.StringTable.StringTable.GetMessageText(146170) & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, True, False, True, False, False, False, False) & vbLf & ColumnNameOrAlias & Global.StringTable.StringTable.GetMessageText(145188) & StaffEnt.PayGroup
            Return False
        End If

        Dim use_Job1ID As String = ""
        Dim use_Job2ID As String = ""
        ' Working copies of the job codes. GetMappings may replace a code with its description and
        ' fills in the matching IDs.
        Dim use_Job1 As String = Job1
        Dim use_Job2 As String = Job2

        ' Codes are resolved to IDs only when mapping by department or role. Otherwise the IDs
        ' stay empty, and Finish_Current_Store attaches no allocation to these lines.
        If Mappings.ByDepartment OrElse Mappings.ByRole Then
            If Not Me.GetMappings(Mappings, StaffEnt, use_Job1, use_Job2, use_Job1ID, use_Job2ID, outError) Then
                Return False
            End If
        End If

        Dim use_SubAccount As String = ""
        Dim use_SubAccountID As String = ""
        Dim use_Project As String = ""
        Dim use_ProjectID As String = ""
        Dim use_ProjectTask As String = ""
        Dim use_ProjectTaskID As String = ""

        ' The configured timesheet mode, compared against message-table texts, decides where the
        ' resolved codes go. The first mode uses Job1 as a project, the second as a project task,
        ' and the third uses Job1 as a project and Job2 as a task. Any other value treats Job1 as
        ' a subaccount. GetMappings and Start_Next_Store branch on the same comparisons and must
        ' stay in step with this one.
        Dim use_TimeSheetStatus As String = Mappings.TimesheetStatus
        If use_TimeSheetStatus = Global.StringTable.StringTable.GetMessageText(156184) Then
            use_Project = use_Job1
            use_ProjectID = use_Job1ID
        ElseIf use_TimeSheetStatus = Global.StringTable.StringTable.GetMessageText(156204) Then
            use_ProjectTask = use_Job1
            use_ProjectTaskID = use_Job1ID
        ElseIf use_TimeSheetStatus = Global.StringTable.StringTable.GetMessageText(156234) Then
            use_Project = use_Job1
            use_ProjectID = use_Job1ID
            use_ProjectTask = use_Job2
            use_ProjectTaskID = use_Job2ID
        Else
            use_SubAccount = use_Job1
            use_SubAccountID = use_Job1ID
        End If

        Dim ret As Boolean
        With Me.EmpLines(Location)
            ' Passes the negated per-day setting, so AddMap ignores dates when lines are not
            ' allocated to days. The empty string fills the inventory item argument.
            ret = .AddMap(Parent_Form, Not Mappings.AllocTSToDay, useTS_Date.AddDays(useDayOffset), PayrollCategory, Hours, use_SubAccount, use_SubAccountID, use_Project, use_ProjectID, use_ProjectTask, use_ProjectTaskID, "", Me.PayCategories, outError)
        End With
        Return ret
    End Function

    ''' <summary>
    ''' Resolves Job1Code and, in the project-and-task mode, Job2Code to API IDs using the lists
    ''' Start_Next_Store loaded. Both codes are ByRef, and a match on ID replaces the code with the
    ''' record's description, so the stored line carries a readable name alongside the ID. Returns
    ''' False with outError set when a non-empty code finds no match; an empty code leaves its ID
    ''' empty.
    ''' </summary>
    Private Function GetMappings(ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByRef Job1Code As String, ByRef Job2Code As String, ByRef outJob1ID As String, ByRef outJob2ID As String, ByRef outError As String) As Boolean
        ' CodeType only labels the error message. Each project mode sets its own label, and the
        ' subaccount branch keeps this default.
        Dim CodeType As String = Global.StringTable.StringTable.GetMessageText(156290)
        Dim TimesheetStatus As String = Mappings.TimesheetStatus
        If TimesheetStatus = Global.StringTable.StringTable.GetMessageText(156184) Then
            CodeType = Global.StringTable.StringTable.GetMessageText(156316)
            Me.GetProjectAndTask(Job1Code, outJob1ID)
        ElseIf TimesheetStatus = Global.StringTable.StringTable.GetMessageText(156204) Then
            CodeType = Global.StringTable.StringTable.GetMessageText(156334)
            Me.GetTask(Job1Code, outJob1ID)
        ElseIf TimesheetStatus = Global.StringTable.StringTable.GetMessageText(156234) Then
            CodeType = Global.StringTable.StringTable.GetMessageText(156316)
            Me.GetProjectAndTask(Job1Code, outJob1ID)
            Me.GetTask(Job2Code, outJob2ID)
        Else
            ' Subaccount lookup skips records without an active flag or with it false. Each record
            ' is tested first by description, which yields its code as the ID, then by code, which
            ' also swaps Job1Code for the description. The first record to match either way ends
            ' the search.
            For cnt = 0 To Me.SubAccounts.Count - 1
                If Me.SubAccounts(cnt).Active Is Nothing Then Continue For
                If Not Me.SubAccounts(cnt).Active.value Then Continue For
                If Me.SubAccounts(cnt).Description IsNot Nothing AndAlso Me.SubAccounts(cnt).Description.value = Job1Code AndAlso Me.SubAccounts(cnt).SubaccountCD IsNot Nothing Then
                    outJob1ID = Me.SubAccounts(cnt).SubaccountCD.value.ToString
                    Exit For
                End If
                If Me.SubAccounts(cnt).SubaccountCD IsNot Nothing AndAlso Me.SubAccounts(cnt).SubaccountCD.value = Job1Code Then
                    If Me.SubAccounts(cnt).Description IsNot Nothing Then
                        Job1Code = Me.SubAccounts(cnt).Description.value
                    End If
                    outJob1ID = Me.SubAccounts(cnt).SubaccountCD.value.ToString
                    Exit For
                End If
            Next
        End If

        ' A non-empty Job1 code with no ID found is reported using the label chosen above.
        If Job1Code <> "" AndAlso outJob1ID = "" Then
            outError = CodeType & Global.StringTable.StringTable.GetMessageText(25846) & Job1Code & Global.StringTable.StringTable.GetMessageText(156362) & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, True, False, True, False, False, False, False) & Global.StringTable.StringTable.GetMessageText(156396)
            Return False
        End If

        If Job2Code <> "" AndAlso outJob2ID = "" Then
            outError = Global.StringTable.StringTable.GetMessageText(156570) & Job2Code & Global.StringTable.StringTable.GetMessageText(156362) & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, True, False, True, False, False, False, False) & Global.StringTable.StringTable.GetMessageText(156396)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Finds an active project whose description or project ID equals SubAcc, and writes its
    ''' project ID to outTaskCode despite the parameter name. Records with no status, or any status
    ''' other than the literal "Active", are skipped. A match on ID also replaces SubAcc with the
    ''' description. With no match both ByRef values are left unchanged, which GetMappings reports
    ''' as an error for a non-empty code.
    ''' </summary>
    Private Sub GetProjectAndTask(ByRef SubAcc As String, ByRef outTaskCode As String)
        For cnt = 0 To Me.Projects.Count - 1
            If Me.Projects(cnt).Status Is Nothing Then Continue For
            If Not Me.Projects(cnt).Status.value = "Active" Then Continue For
            If Me.Projects(cnt).Description IsNot Nothing AndAlso Me.Projects(cnt).Description.value = SubAcc AndAlso Me.Projects(cnt).ProjectID IsNot Nothing Then
                outTaskCode = Me.Projects(cnt).ProjectID.value.ToString
                Exit Sub
            End If
            If Me.Projects(cnt).ProjectID IsNot Nothing AndAlso Me.Projects(cnt).ProjectID.value = SubAcc Then
                If Me.Projects(cnt).Description IsNot Nothing Then
                    SubAcc = Me.Projects(cnt).Description.value
                End If
                outTaskCode = Me.Projects(cnt).ProjectID.value.ToString
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same search as GetProjectAndTask but over project tasks, returning the task ID. The first
    ''' active task in the loaded list whose description or task ID matches wins.
    ''' </summary>
    Private Sub GetTask(ByRef SubAcc As String, ByRef outTaskCode As String)
        For cnt = 0 To Me.ProjectTasks.Count - 1
            If Me.ProjectTasks(cnt).Status Is Nothing Then Continue For
            If Not Me.ProjectTasks(cnt).Status.value = "Active" Then Continue For
            If Me.ProjectTasks(cnt).Description IsNot Nothing AndAlso Me.ProjectTasks(cnt).Description.value = SubAcc AndAlso Me.ProjectTasks(cnt).ProjectTaskID IsNot Nothing Then
                outTaskCode = Me.ProjectTasks(cnt).ProjectTaskID.value.ToString
                Exit Sub
            End If
            If Me.ProjectTasks(cnt).ProjectTaskID IsNot Nothing AndAlso Me.ProjectTasks(cnt).ProjectTaskID.value = SubAcc Then
                If Me.ProjectTasks(cnt).Description IsNot Nothing Then
                    SubAcc = Me.ProjectTasks(cnt).Description.value
                End If
                outTaskCode = Me.ProjectTasks(cnt).ProjectTaskID.value.ToString
                Exit Sub
            End If
        Next

    End Sub


    ''' <summary>
    ''' Period end date from Initialise. The period start is derived from it together with
    ''' IsLastDayOfThePayWeek.
    ''' </summary>
    Private PayrollPeriodEndDate As Date

    ''' <summary>
    ''' Only stores the progress callback.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Me.Change_Progress = ChangeProgress
        Return True
    End Function

    ''' <summary>
    ''' Sends everything collected for the store, and does nothing unless Success is True. The steps
    ''' run in order: handle overlapping timesheets, update rates, then create the new entries. It
    ''' returns False with outError set as soon as any API call fails, and deletions, rate changes
    ''' or batches already sent by then stay in place.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        If Success Then
            Dim CheckDate As Date = Me.PayrollPeriodEndDate.AddDays(If(Me.IsLastDayOfThePayWeek, -6, -13))

            ' Existing timesheets are fetched from the period start date onward.
            Dim GetTimesheets As New List(Of _comodMYOB_Advanced_API.TimesheetData)
            If _comodMYOB_Advanced_API.GetTimesheets(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, CheckDate, GetTimesheets, outError) = False Then
                Return False
            End If

            If GetTimesheets.Count > 0 Then
                ' Keeps only fetched timesheets that contain at least one detail for an employee
                ' collected in this store. Iterating backwards lets RemoveAt drop items without
                ' skipping the next one.
                For cnt = GetTimesheets.Count - 1 To 0 Step -1
                    Dim IsRequired As Boolean = False
                    For cnt2 = 0 To GetTimesheets(cnt).TimesheetDetail.Count - 1
                        For cnt3 = 0 To Me.EmpLines.Count - 1
                            ' Details with no employee ID are ignored, and one matching detail is
                            ' enough to keep the whole timesheet.
                            If Not GetTimesheets(cnt).TimesheetDetail(cnt2).EmployeeID.value Is Nothing AndAlso Me.EmpLines(cnt3).PayrollCode = GetTimesheets(cnt).TimesheetDetail(cnt2).EmployeeID.value Then
                                IsRequired = True
                                Exit For
                            End If
                        Next
                        If IsRequired Then
                            Exit For
                        End If
                    Next
                    If Not IsRequired Then
                        GetTimesheets.RemoveAt(cnt)
                    End If
                Next
            End If

            ' When any overlap remains, the user chooses. Yes deletes those timesheets before
            ' writing; No keeps them, and the new entries are still created alongside.
            If GetTimesheets.Count > 0 Then
                Dim dlgRes = Global.WelroDex.MessageBox.modMessageBox.Show(Me.Parent_Form, "You already have Timesheet entries written for those staff's ID's." & vbCrLf & "Do you want to delete them and rewrite the current entries?", My.Application.Info.AssemblyName, MessageBoxButtons.YesNo)
                If dlgRes = DialogResult.Yes Then
                    If _comodMYOB_Advanced_API.DeleteTimesheets(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, GetTimesheets, outError) = False Then
                        Return False
                    End If
                End If
            End If

            ' Optionally pushes each staff member's current base hourly rate to their pay details.
            ' Staff are matched by the joined first and last name. Staff not found, terminated
            ' before the period start, marked as non-payroll, without a positive rate or hidden
            ' from timesheets are skipped.
            If Mappings.UpdateRatesInXero Then
                For cnt = 0 To Me.EmpLines.Count - 1
                    Dim useIndex As Integer = useSubmit.Staff.IndexOfName(Me.EmpLines(cnt).FirstName & " " & Me.EmpLines(cnt).LastName, False, True, "")
                    If useIndex <> -1 AndAlso Not useSubmit.Staff(useIndex).WasTerminatedBefore(CheckDate) AndAlso Not useSubmit.Staff(useIndex).IsNonPayrollEntry AndAlso useSubmit.Staff(useIndex).BaseHourlyRate > 0 AndAlso
                        Not useSubmit.Staff(useIndex).DoNotShowOnTimesheet Then
                        For cnt2 = 0 To Me.EmpDetails.EmployeePayDetails.Count - 1
                            ' Pay details are matched by employee ID against the payroll code. At
                            ' most one pay group per employee is changed, because the loop exits
                            ' after the first qualifying default group whose rate differs is
                            ' updated. The whole pay-details record is serialised and sent, so its
                            ' other fields go back as they were loaded.
                            If Me.EmpDetails.EmployeePayDetails(cnt2).EmployeeID.value = Me.EmpLines(cnt).PayrollCode Then
                                If Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups.Count > 0 Then
                                    For cnt3 = 0 To Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups.Count - 1
                                        ' Only default pay groups are considered. The group must
                                        ' take effect no later than the period end and, where an
                                        ' expiry is set, expire no earlier than the period start.
                                        If Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups(cnt3).DefaultPayGroup.value Then
                                            If Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups(cnt3).EffectiveDate.value IsNot Nothing AndAlso IsDate(Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups(cnt3).EffectiveDate.value) AndAlso Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups(cnt3).EffectiveDate.value.Value.Date > Me.PayrollPeriodEndDate.Date Then Continue For
                                            If Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups(cnt3).ExpiryDate.value IsNot Nothing AndAlso IsDate(Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups(cnt3).ExpiryDate.value) AndAlso Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups(cnt3).ExpiryDate.value.Value.Date < CheckDate.Date Then Continue For
                                            If Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups(cnt3).HourlyRate.value <> useSubmit.Staff(useIndex).BaseHourlyRate Then
                                                Me.EmpDetails.EmployeePayDetails(cnt2).PayGroups(cnt3).HourlyRate.value = useSubmit.Staff(useIndex).BaseHourlyRate
                                                If _comodMYOB_Advanced_API.UpdateEmployeePayDetails(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, JSONUtils.JSON_Serialise(Me.EmpDetails.EmployeePayDetails(cnt2)), outError) = False Then
                                                    Return False
                                                End If
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If

            ' A single timesheet object collects detail lines, one per Map entry of each employee.
            Dim tme As New _comodMYOB_Advanced_API.Timesheet

            For cnt = 0 To Me.EmpLines.Count - 1
                For cnt2 = 0 To Me.EmpLines(cnt).Map.Count - 1
                    Dim TD As New _comodMYOB_Advanced_API.TimesheetDetails
                    TD.EmployeeID.value = Me.EmpLines(cnt).PayrollCode
                    TD.ExtemployeeID.value = Me.EmpLines(cnt).PayrollCode
                    ' The line date is the entry's own date when allocating to days, otherwise the
                    ' period start, and the pay effective date is always the period start.
                    ' Quantity is rounded to four decimal places and Amount is left at zero.
                    TD.Timesheetdate.value = If(Mappings.AllocTSToDay, Me.EmpLines(cnt).Map(cnt2).tsDate.ToString("yyyy-MM-dd"), CheckDate.ToString("yyyy-MM-dd"))
                    TD.Payeffectivedate.value = CheckDate.ToString("yyyy-MM-dd")
                    TD.Quantity.value = Math.Round(Me.EmpLines(cnt).Map(cnt2).Units, 4)
                    TD.Amount.value = 0
                    TD.Extpayitemdescription.value = Me.EmpLines(cnt).Map(cnt2).PayCategoryName
                    TD.PayItemDescription.value = Me.EmpLines(cnt).Map(cnt2).PayCategoryName
                    TD.ExtpayitemID.value = Me.EmpLines(cnt).Map(cnt2).PayCategoryID
                    TD.PayItemID.value = Me.EmpLines(cnt).Map(cnt2).PayCategoryID
                    TD.PayrunID.value = ""
                    ' Each allocation pair is attached only when both its name and ID are set, so
                    ' lines without a mapping carry no subaccount, project or task fields.
                    If Me.EmpLines(cnt).Map(cnt2).SubAccount <> "" AndAlso Me.EmpLines(cnt).Map(cnt2).SubAccountID <> "" Then
                        TD.Extsubaccount = New _comodMYOB_Advanced_API.StringValue
                        TD.Extsubaccount.value = Me.EmpLines(cnt).Map(cnt2).SubAccount
                        TD.SubaccountID = New _comodMYOB_Advanced_API.StringValue
                        TD.SubaccountID.value = Me.EmpLines(cnt).Map(cnt2).SubAccountID
                    End If
                    If Me.EmpLines(cnt).Map(cnt2).Project <> "" AndAlso Me.EmpLines(cnt).Map(cnt2).ProjectID <> "" Then
                        TD.Extproject = New _comodMYOB_Advanced_API.StringValue
                        TD.Extproject.value = Me.EmpLines(cnt).Map(cnt2).Project
                        TD.Project = New _comodMYOB_Advanced_API.StringValue
                        TD.Project.value = Me.EmpLines(cnt).Map(cnt2).ProjectID
                    End If
                    If Me.EmpLines(cnt).Map(cnt2).ProjectTask <> "" AndAlso Me.EmpLines(cnt).Map(cnt2).ProjectTaskID <> "" Then
                        TD.Extprojecttask = New _comodMYOB_Advanced_API.StringValue
                        TD.Extprojecttask.value = Me.EmpLines(cnt).Map(cnt2).ProjectTask
                        TD.ProjectTask = New _comodMYOB_Advanced_API.StringValue
                        TD.ProjectTask.value = Me.EmpLines(cnt).Map(cnt2).ProjectTaskID
                    End If
                    tme.TimesheetDetail.Add(TD)
                Next
                ' In individual mode the lines are sent after each employee and then cleared, so
                ' each request holds one employee's lines and a failure names that employee.
                If Mappings.CreateXeroEntriesIndividually Then
                    Dim use As String = JSONUtils.JSON_Serialise(tme)
                    If use <> "" Then
                        If _comodMYOB_Advanced_API.CreateTimesheet(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, use, outError) = False Then
                            outError = "Error adding timesheet entries (Type = Timesheet) for ID of " & Me.EmpLines(cnt).FirstName & " " & Me.EmpLines(cnt).LastName & vbLf & outError
                            Return False
                        Else
                            tme.TimesheetDetail.Clear()
                        End If
                    End If
                End If
            Next

            ' Batch size is 50 unless the override setting supplies another value.
            Dim SplitBatches As Integer = If(Mappings.EnableTimesheetBatchOverride, Mappings.SplitTimesheetBatches, 50)

            If Not Mappings.CreateXeroEntriesIndividually Then
                'First split them up into batches of 50 (hard coded default, or manually set).
                Dim AllTimesheetEntries As New List(Of _comodMYOB_Advanced_API.Timesheet)

                ' A batch closes when it reaches SplitBatches lines or at the last line. For
                ' example, 120 lines with a size of 50 give batches of 50, 50 and 20. A size below
                ' one never equals the count after an Add, so all lines end up in one batch. With
                ' no lines at all, no batch is built and nothing is sent.
                Dim useBatch As New List(Of _comodMYOB_Advanced_API.TimesheetDetails)
                For cnt = 0 To tme.TimesheetDetail.Count - 1
                    useBatch.Add(tme.TimesheetDetail.Item(cnt))
                    If useBatch.Count = SplitBatches OrElse cnt = tme.TimesheetDetail.Count - 1 Then
                        Dim newTime As New _comodMYOB_Advanced_API.Timesheet
                        newTime.TimesheetDetail.AddRange(useBatch)
                        AllTimesheetEntries.Add(newTime)
                        useBatch.Clear()
                    End If
                Next

                'Now actually create entries for each batch.
                For cnt = 0 To AllTimesheetEntries.Count - 1
                    ' On failure the message gives the 1-based range of the batch. For the third
                    ' of those batches it is 2 * 50 + 1 = 101 to the smaller of 150 and 120, that
                    ' is 101 to 120.
                    Dim use As String = JSONUtils.JSON_Serialise(AllTimesheetEntries(cnt))
                    If use <> "" Then
                        If _comodMYOB_Advanced_API.CreateTimesheet(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, use, outError) = False Then
                            outError = "Error adding timesheet entries (Type = Timesheet) on combined batch entires " & (cnt * SplitBatches) + 1 & " to " & Math.Min((cnt + 1) * SplitBatches, tme.TimesheetDetail.Count) & ".  (Out of " & tme.TimesheetDetail.Count & " total entires and " & AllTimesheetEntries.Count & " separate batches)." & vbLf & outError
                            Return False
                        End If
                    End If
                Next
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Restores the parent form's cursor and enabled state; called from Finalise.
    ''' </summary>
    Private Sub OperationFinished()
        If Me.Parent_Form IsNot Nothing Then
            Me.Parent_Form.UseWaitCursor = False
            Me.Parent_Form.Enabled = True
        End If
    End Sub

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' All per-store lists and settings are replaced with fresh empty ones, so nothing carries
        ' over from the previous store.
        Me.IsLastDayOfThePayWeek = IsWeekly

        Me.EmpLines = New List(Of clEmpLines)
        Me.PayCategories = New List(Of Xero.modXero.clsPayCat)
        Me.AdvancedOptions = New clGlobalSettings.MyobSettings.clMYOBAdvanced
        Me.EmpDetails = New _comodMYOB_Advanced_API.EmployeeDataWithPayDetails
        Me.SubAccounts = New List(Of _comodMYOB_Advanced_API.SubAccounts)
        Me.Projects = New List(Of _comodMYOB_Advanced_API.Projects)
        Me.ProjectTasks = New List(Of _comodMYOB_Advanced_API.ProjectTasks)

        Dim FullSiteName As String = ""
        Dim userLastUpdated As String = ""

        Dim retval As Boolean

        ' Each step runs only if the previous one succeeded: resolve the company settings into
        ' AdvancedOptions, then load pay items into PayCategories, then load employees into
        ' EmpDetails.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me.Parent_Form, Mappings, SiteName, FullSiteName, userLastUpdated, False, False, Me.AdvancedOptions) Then
            retval = False
        ElseIf _comodMYOB_Advanced_API.GetPayItems(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, Me.PayCategories, outError) = False Then
            retval = False
        ElseIf _comodMYOB_Advanced_API.GetEmployees(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, False, Me.EmpDetails, outError) = False Then
            retval = False
        Else
            ' The allocation lists are loaded only for department or role mapping, using the same
            ' mode comparisons as Write_Timesheet and GetMappings. These getters return the list
            ' itself, so success is judged afterwards by whether outError is still empty.
            If Mappings.ByDepartment OrElse Mappings.ByRole Then
                Dim use_TimeSheetStatus As String = Mappings.TimesheetStatus
                If use_TimeSheetStatus = Global.StringTable.StringTable.GetMessageText(156184) Then
                    Me.Projects = _comodMYOB_Advanced_API.GetProjects(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, outError)
                ElseIf use_TimeSheetStatus = Global.StringTable.StringTable.GetMessageText(156204) Then
                    Me.ProjectTasks = _comodMYOB_Advanced_API.GetProjectTasks(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, outError)
                ElseIf use_TimeSheetStatus = Global.StringTable.StringTable.GetMessageText(156234) Then
                    Me.Projects = _comodMYOB_Advanced_API.GetProjects(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, outError)
                    Me.ProjectTasks = _comodMYOB_Advanced_API.GetProjectTasks(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, outError)
                Else
                    Me.SubAccounts = _comodMYOB_Advanced_API.GetSubAccounts(Me.Parent_Form, Me.AdvancedOptions.URL, Me.AdvancedOptions.ClientId, Me.AdvancedOptions.ClientSecret, outError)
                End If
            End If

            If outError <> "" Then
                retval = False
            Else
                retval = True
            End If
        End If

        Return retval
    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    ''' <summary>
    ''' Returns each department's job code, using the parallel code when RunningParallel is set,
    ''' followed by one empty entry.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As System.Collections.Generic.List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        outResult = New List(Of String)
        For cnt = 0 To _comodFiles.GarviDex.Departments.Count - 1
            outResult.Add(If(RunningParallel, _comodFiles.GarviDex.Departments.Item(cnt).ParallelMYOBJob, _comodFiles.GarviDex.Departments.Item(cnt).MYOBJob))
        Next
        outResult.Add("")
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True

    End Function

    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As System.Collections.Generic.List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' Restores the parent form at the end of the run.
    ''' </summary>
    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
        Me.OperationFinished()

    End Sub

    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Department Codes"
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return True
    End Function

    ''' <summary>
    ''' Loads pay items for the settings screen using company settings resolved into a local
    ''' AdvancedOptions, so the store state is not touched. The form is disabled with a wait cursor
    ''' during the calls and restored on every return path. A pay item error is shown to the user
    ''' rather than passed back.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Form.Enabled = False
        Form.UseWaitCursor = True

        Dim AdvancedOptions As New clGlobalSettings.MyobSettings.clMYOBAdvanced
        Dim FullSiteName As String = ""
        Dim userLastUpdated As String = ""
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, FullSiteName, userLastUpdated, False, False, AdvancedOptions) Then
            Form.UseWaitCursor = False
            Form.Enabled = True
            Return False
        End If

        Dim outError As String = ""

        If _comodMYOB_Advanced_API.GetPayItems(Form, AdvancedOptions.URL, AdvancedOptions.ClientId, AdvancedOptions.ClientSecret, outPayCats, outError) = False Then
            Form.UseWaitCursor = False
            Form.Enabled = True
            MessageBox.modMessageBox.Show(Form, outError, My.Application.Info.AssemblyName)
            Return False
        End If

        Form.UseWaitCursor = False
        Form.Enabled = True

        Return True
    End Function

    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = False
        Pluralised = "Pay Codes"

        Return "Pay Codes"
    End Function

    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "Submission"
        Else
            Return "Centralised Payroll"
        End If
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Tm"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' Follows the same pattern as RefreshTimesheetColumnCodeList, but loads entitlements into
    ''' outAccruals.
    ''' </summary>
    Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Form.Enabled = False
        Form.UseWaitCursor = True

        Dim FullSiteName As String = ""
        Dim AdvancedOptions As New clGlobalSettings.MyobSettings.clMYOBAdvanced
        Dim userLastUpdated As String = ""
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, FullSiteName, userLastUpdated, False, False, AdvancedOptions) Then
            Form.UseWaitCursor = False
            Form.Enabled = True
            Return False
        End If

        Dim outError As String = ""

        If _comodMYOB_Advanced_API.GetEntitlements(Form, AdvancedOptions.URL, AdvancedOptions.ClientId, AdvancedOptions.ClientSecret, outAccruals, outError) = False Then
            Form.UseWaitCursor = False
            Form.Enabled = True
            MessageBox.modMessageBox.Show(Form, outError, My.Application.Info.AssemblyName)
            Return False
        End If

        Form.UseWaitCursor = False
        Form.Enabled = True
        Return True
    End Function

    ''' <summary>
    ''' Set from IsWeekly in Start_Next_Store. It selects a seven-day or fourteen-day period when
    ''' the start date is derived from the end date.
    ''' </summary>
    Private IsLastDayOfThePayWeek As Boolean
End Class
End Namespace

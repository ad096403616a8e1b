' Sends a submitted roster timesheet to a remote payroll company file through RosterWebSync, as
' one implementation of PayrollExporter.IAppInfo in which most members only return True or fixed
' values. Initialise keeps the form and the period end date. Start_Next_Store then finds the
' company file for the site with GetCompanyFileForMapping and loads that file's roster entries
' into Employees. Finish_Current_Store uses those fields to offer to delete entries already in the
' period and to upload one change-log row per paid split. The calls share these fields, so
' Initialise must run first, then Start_Next_Store before Finish_Current_Store for each store.
Imports WelroDex.MessageBox
Imports EmployeeSyncModels

Namespace WelroDex
Public Class clDB_Saasu
    Implements PayrollExporter.IAppInfo

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Saasu"
        End Get
    End Property

    ''' <summary>
    ''' Returning True tells the caller that this exporter writes straight to the service and needs
    ''' no output file.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return True
    End Function

    ''' <summary>
    ''' Owner window for every dialog here, also passed to each RosterWebSync call; it stays Nothing
    ''' until Initialise runs.
    ''' </summary>
    Private wlForm As Form
    ''' <summary>
    ''' End of the range that CheckPeriod checks for existing timesheet entries.
    ''' </summary>
    Private PeriodEndDate As Date
    ''' <summary>
    ''' Set per store by Start_Next_Store; it chooses whether Finish_Current_Store reads 7 or 14
    ''' days of each row.
    ''' </summary>
    Private IsWeekly As Boolean

    ''' <summary>
    ''' Keeps only the form and the period end date; Mappings and inoutPreviousPath are left
    ''' untouched.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        wlForm = Form
        Me.PeriodEndDate = PeriodEndDate
        Return True
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal TimesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Return True
    End Function

    Private Progress As PayrollExporter.delChangeProgress
    ''' <summary>
    ''' Roster entries of the current company file, replaced by each Start_Next_Store and searched
    ''' by name in FindEmployee.
    ''' </summary>
    Private Employees As New List(Of RosterWebSync.RosterEntry)
    Private FullSiteName As String

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Me.FullSiteName = FullSiteName
        Progress = ChangeProgress
        Return True
    End Function

    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        ' A failed run or a comparison-only run reports success without touching the remote file,
        ' so nothing is deleted or uploaded.
        If Success = False OrElse ComparisonOnly Then Return True
        'Now need to delete existing records

        Dim Em As New List(Of RosterWebSync.TimeSheetEntry)
        ' CheckPeriod gets the submission's start date and the stored PeriodEndDate and fills Em
        ' with entries already there; if it fails, the store stops with outError set.
        If RosterWebSync.CheckPeriod(wlForm, UserID, CoFile, useSubmit.TimeSheetStartDate, PeriodEndDate, Em, outError) = False Then Return False

        ' Stamped into _changedBy on every uploaded row.
        Const WL_TimesheetNote = "BridaTo timesheet"
        If Em.Count > 0 Then
            ' If the answer is No, the existing entries stay and the new rows are still uploaded
            ' below, so the period can hold both.
            Dim result As DialogResult = modMessageBox.Show(wlForm, "There are timesheet entries in your pay period already. Do you want to delete them all and replace with those in the BridaTo timesheet?", My.Application.Info.AssemblyName, MessageBoxButtons.YesNo)
            If result = Windows.Forms.DialogResult.Yes Then
                For CntTS = 0 To Em.Count - 1
                    ' Deletion stops at the first failure; entries deleted before that point stay
                    ' deleted and nothing is uploaded.
                    If RosterWebSync.SendRecordUpdate(wlForm, UserID, CoFile, CStr(Em(CntTS)._entryId), outError) = False Then Return False
                Next
            End If
        End If

        Dim TS As New List(Of RosterWebSync.ChangeLogEntry)
        For cnt% = 0 To useSubmit.Rows.Count - 1
            ' A staff code that is not found gives -1, and that row is skipped, as are staff
            ' flagged DoNotShowOnTimesheet.
            Dim empIndex% = useSubmit.Staff.IndexOf(useSubmit.Rows(cnt).StaffCode, True)
            'could use safer versions if there's an issue, but in practice this should work fine
            If empIndex <> -1 AndAlso useSubmit.Staff(empIndex).DoNotShowOnTimesheet = False Then
                ' The match is by first name and surname against the fetched roster, not by staff
                ' code; with no match the whole row is skipped without an error.
                Dim Emp As RosterWebSync.RosterEntry = FindEmployee(Employees, useSubmit.Staff(empIndex).FirstName, useSubmit.Staff(empIndex).Surname)
                If Emp IsNot Nothing Then
                    Dim payGrp = GetPayGroup(useSubmit.Staff, useSubmit.Rows(cnt).StaffCode, useSubmit.PayGroups)
                    ' Staff without a pay group, or whose pay group is marked NotToPayroll, add no
                    ' rows.
                    If payGrp IsNot Nothing AndAlso payGrp.NotToPayroll = False Then
                        ' The upper bound is inclusive: a weekly period reads days 0 to 6 (7
                        ' days), any other period reads days 0 to 13 (14 days).
                        For DayCount% = 0 To If(IsWeekly, 6, 13)
                            If useSubmit.Rows(cnt).Days(DayCount%).PaidSplits.Count > 0 Then
                                ' Day index 3, for example, is the timesheet start date plus three
                                ' days, and that day's splits are anchored to it.
                                Dim dte As Date = useSubmit.TimeSheetStartDate.AddDays(DayCount%)
                                For spl% = 0 To useSubmit.Rows(cnt).Days(DayCount%).PaidSplits.Count - 1
                                    Dim curr = useSubmit.Rows(cnt).Days(DayCount%).PaidSplits(spl%)
                                    ' Splits whose start equals their end are zero-length and are
                                    ' not sent.
                                    If Not curr.Span.StartTime = curr.Span.EndTime Then
                                        Dim StartTime As Date = curr.Span.StartTime.ToDate(dte.Date, False)
                                        Dim EndTime As Date = curr.Span.EndTime.ToDate(dte.Date, False)
                                        Dim Row As New RosterWebSync.ChangeLogEntry
                                        ' Each row carries the employee's record id in
                                        ' _changeType, the split start in _changedAt and the split
                                        ' end in _syncedAt.
                                        Row._changeType = Emp._recordId.Value
                                        Row._changedAt = StartTime
                                        Row._syncedAt = EndTime
                                        Row._changedBy = WL_TimesheetNote
                                        TS.Add(Row)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            End If
        Next

        ' The upload runs only when at least one row was built; if it fails, any deletions made
        ' above are not undone.
        If TS.Count > 0 AndAlso RosterWebSync.UploadChangeLog(wlForm, UserID, CoFile, TS, outError) = False Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns the first entry whose _category equals FirstName and whose _description equals
    ''' LastName, so with duplicate names the earlier entry wins; with no match it returns Nothing.
    ''' </summary>
    Private Function FindEmployee(ByVal em As List(Of RosterWebSync.RosterEntry), ByVal FirstName As String, ByVal LastName As String) As RosterWebSync.RosterEntry
        For cnt% = 0 To em.Count - 1
            If em(cnt)._category = FirstName AndAlso em(cnt)._description = LastName Then
                Return em(cnt)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Both are set by Start_Next_Store and passed to every RosterWebSync call for the current
    ''' store.
    ''' </summary>
    Private UserID As String
    Private CoFile As String

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Resets per-store state before loading, so a failure part way through does not leave the
    ''' previous store's employees or company file in place; Password is not used here.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        Employees = New List(Of RosterWebSync.RosterEntry)
        CoFile = ""
        Me.UserID = UserID
        Me.IsWeekly = IsWeekly
        ' CoFile must be resolved before FetchAllRecords, which loads the roster from that file
        ' into Employees.
        If GetCompanyFileForMapping(wlForm, Mappings, SiteName, CoFile) = False Then Return False
        If RosterWebSync.FetchAllRecords(wlForm, Me.UserID, CoFile, Employees, outError) = False Then Return False

        Return True

    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As System.Collections.Generic.List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As System.Collections.Generic.List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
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

    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    ''' <summary>
    ''' Picks the company file for a site in one of three modes: one file per site, files shared by
    ''' pay group batch code, or the first file for all sites. Each failure shows a message on Form
    ''' and returns False, so callers only need to check the result.
    ''' </summary>
    Public Function GetCompanyFileForMapping(ByVal Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outCoFile As String) As Boolean
        With Mappings
            ' Per-site mode: the site must have its own mapping entry, and that entry's file name
            ' must not be empty.
            If GarviDex.MYOBBySite Then
                'A different company file for each site
                Dim CoFileIndex As Integer = .IndexOfCompanyFile(SiteName)
                If CoFileIndex <> -1 Then
                    outCoFile = .CompanyFiles(CoFileIndex).CompanyFile
                    If outCoFile = "" Then
                        modMessageBox.Show(Form, "The MYOB company file for the site """ & GarviDex.GetFullSiteName(.CompanyFiles(CoFileIndex).SiteName) & """ is an empty string. Rectify in Settings - Mapping - Accounting package - Saasu (MYOB) Settings.")
                        Return False
                    End If
                Else
                    modMessageBox.Show(Form, "Could not find a MYOB company file mapped to this site. Rectify in Settings - Mapping - Accounting package - Saasu (MYOB) Settings.")
                    Return False
                End If
            ElseIf GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then
                'Use pay group batch codes instead
                'Company file is determined by batch code used
                Dim SiteIndex As Integer = GarviDex.Sites.IndexOf(SiteName)
                ' Batch mode: the site's PayGroupBatch is compared with the batch of the site
                ' behind each mapped company file, and the first one that matches is used.
                If SiteIndex <> -1 Then
                    Dim Found As Boolean = False
                    Dim BatchCode As String = GarviDex.Sites(SiteIndex).PayGroupBatch
                    For cnt = 0 To .CompanyFiles.Count - 1
                        Dim CoSiteIndex As Integer = GarviDex.Sites.IndexOf(.CompanyFiles(cnt).SiteName)
                        ' Any mapped site missing from Sites stops the search at once, even if a
                        ' later entry would have matched.
                        If CoSiteIndex <> -1 Then
                            ' For example, if the site's batch is B1 and the files are mapped to
                            ' sites with batches B2 then B1, the second file is chosen.
                            If GarviDex.Sites(CoSiteIndex).PayGroupBatch = BatchCode Then
                                'Match
                                outCoFile = .CompanyFiles(cnt).CompanyFile
                                If outCoFile = "" Then
                                    modMessageBox.Show(Form, "The company file mapped to the site """ & GarviDex.GetFullSiteName(.CompanyFiles(cnt).SiteName) & """ is an empty string. Rectify in Settings - Mapping - Accounting package - Saasu (MYOB) Settings.")
                                    Return False
                                End If
                                Found = True
                                Exit For
                            End If
                        Else
                            modMessageBox.Show(Form, "Could not identify the site """ & .CompanyFiles(cnt).SiteName & """ in Setup -> Sites.")
                            Return False
                        End If
                    Next
                    ' The loop ends with Found still False only when no mapped site shares the
                    ' batch code.
                    If Found = False Then
                        modMessageBox.Show(Form, "Could not match the batch code """ & BatchCode & """ in Setup -> Sites.")
                        Return False
                    End If
                Else
                    modMessageBox.Show(Form, "Could not identify an expectedly existing site """ & SiteName & """ in Setup -> Sites.")
                    Return False
                End If
            Else
                'We assume in this case that ALL sites write to the FIRST company file.
                If .CompanyFiles.Count = 0 Then
                    modMessageBox.Show(Form, "Could not determine the MYOB company file to use for writing. Rectify in Settings - Mapping - Accounting package - Saasu (MYOB) Settings.")
                    Return False
                End If
                ' Default mode: the first mapping entry serves every site, so the list must have
                ' at least one entry and its file name must not be empty.
                If .CompanyFiles(0).CompanyFile = "" Then
                    modMessageBox.Show(Form, "The company file mapped to the site """ & GarviDex.GetFullSiteName(.CompanyFiles(0).SiteName) & """ is an empty string. Rectify in Settings - Mapping - Accounting package - Saasu (MYOB) Settings.")
                    Return False
                End If
                outCoFile = .CompanyFiles(0).CompanyFile
            End If
        End With
        Return True
    End Function

    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = False
        FreeText = False
        Pluralised = ""
        Return ""
    End Function

    ''' <summary>
    ''' Both branches return an empty string, so the result is the same whatever ForPartPeriod is.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return ""
        Else
            Return ""
        End If
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return ""
    End Function

    ''' <summary>
    ''' Unlike the other fixed settings here, this returns True, so the caller shows the settings
    ''' button for this exporter.
    ''' </summary>
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Returns True with outAccruals untouched; AllowRefreshAccrualsList returns False, so this
    ''' refresh is offered as unavailable.
    ''' </summary>
    Public Function RefreshAccrualsList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function
End Class
End Namespace

' Turns a store's submitted roster into a CSV timesheet file for the payroll exporter interface,
' without connecting to any payroll database. Initialise keeps the owner form and the output
' folder. Finish_Current_Store then calls Process, which walks each roster row, day and column and
' looks up a pay category through GarviDex_Mappings. The resulting lines are written to a file
' named after the site and the timesheet start date. Every other interface member only returns a
' fixed value or does nothing, so reads, writes and transactions report success with their out
' parameters left as passed in.
Option Strict Off

Imports System.Windows.Forms
Imports ObsaTo.Core

Namespace WelroDex
Public Class clDB_Infinet_Cloud
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Set by Initialise and used only as the owner of the error message box in
    ''' Finish_Current_Store.
    ''' </summary>
    Private RosterForm As Form

    ''' <summary>
    ''' Output folder for the CSV file, copied from the previous path in Initialise; the file path
    ''' is built by joining it to the file name with a backslash.
    ''' </summary>
    Public Path As String

    Private StoreFileName As String
    Private PeriodEnd As DateTime

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            App_Title = "Cloud"
        End Get
    End Property

    ''' <summary>
    ''' No transactional store exists behind the file output, so starting and committing always
    ''' succeed and never set outError.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Commit_Transaction = True
    End Function

    ''' <summary>
    ''' Reports False unconditionally.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Nothing to finalise because each store's file is complete once Finish_Current_Store returns.
    ''' </summary>
    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' Of its parameters only SiteName, FullSiteName, Mappings and useSubmit are read. On a write
    ''' failure it shows a message box and returns False, but outError stays as the caller passed
    ''' it.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        ' Used only in the file name, formatted with an unpadded day, the full month name for the
        ' current culture and a four-digit year.
        Dim TSDate As DateTime = useSubmit.TimeSheetStartDate

        Dim SendProgress As String = ""
        If SendProgress <> "" Then SendProgress &= vbCrLf & vbCrLf & "-------" & vbCrLf & vbCrLf
        Dim sData As String
        ' The short SiteName drives the site and company-file lookups, while FullSiteName is used
        ' only in the file name.
        sData = Process(SiteName, Mappings, useSubmit)
        SendProgress &= sData

        ' Save timesheet to the chosen folder as csv file
        Try
            ' The Boolean False means any existing file with the same name is overwritten, not
            ' appended to. ASCII encoding turns non-ASCII characters into '?'. A file is still
            ' written when Process returns an empty string.
            My.Computer.FileSystem.WriteAllText(Path & "\" & FullSiteName & "_Timesheet_" & TSDate.ToString("d-MMMM-yyyy") & ".csv", SendProgress, False, System.Text.Encoding.ASCII)
            Finish_Current_Store = True
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(RosterForm, "Error: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Finish_Current_Store = False
        End Try
    End Function

    ''' <summary>
    ''' Builds header-less CSV text with one line per staff member, day and column that has non-zero
    ''' minutes and a mapping. Each line holds the date, the external payroll ID, the pay category,
    ''' the hours to two decimals and the company file. Lines are joined with CRLF and there is no
    ''' trailing newline.
    ''' </summary>
    Private Function Process(ByVal SiteCode As String, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted) As String
        Dim FormattedData As String = ""
        Dim iPayGroupBatch As Integer
        Dim sBatch As String = Nothing
        Dim iCompanyFile As Integer
        Dim sCompanyFile As String
        Dim iPCHPayrollCode As Integer
        Dim iRow As Integer
        Dim iStaff As Integer
        Dim clG As clGroups.clGroup
        Dim iDay As Integer
        Dim MaxDay As Integer
        Dim iColumn As Integer
        Dim MaxColumn As Integer
        Dim Column As clSubmitted.clColumn
        Dim TotalHours As Single
        Dim HoursForColumn As Integer
        Dim MaxRow As Integer
        Dim PayrollID As String
        Dim PayrollCat As String

        Dim DataForFirstFileInGroup As Boolean

        iPayGroupBatch = GarviDex.Sites.IndexOf(SiteCode)
        ' An unknown site code falls back to the settings of the site at index 0.
        If iPayGroupBatch = -1 Then iPayGroupBatch = 0

        DataForFirstFileInGroup = GarviDex.Sites(iPayGroupBatch).SeparatePayrollForMainSite

        ' sBatch stays Nothing unless both batch flags are on, and GarviDex_Mappings then matches
        ' against an empty batch.
        If GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then sBatch = GarviDex.Sites(iPayGroupBatch).PayGroupBatch

        iCompanyFile = Mappings.IndexOfCompanyFile(SiteCode)
        sCompanyFile = ""

        ' A site with no company-file entry leaves the last CSV field blank.
        If iCompanyFile <> -1 Then sCompanyFile = Mappings.CompanyFiles(iCompanyFile).CompanyFile

        MaxRow = useSubmit.Rows.Count - 1
        For iRow = 0 To MaxRow
            ' Rows whose staff code isn't in the staff list are skipped, as are staff flagged
            ' DoNotShowOnTimesheet.
            iStaff = useSubmit.Staff.IndexOf(useSubmit.Rows(iRow).StaffCode, True)
            If iStaff <> -1 Then
                If useSubmit.Staff(iStaff).DoNotShowOnTimesheet = False Then
                    clG = GetPayGroup(useSubmit.Staff, useSubmit.Rows(iRow).StaffCode, useSubmit.PayGroups)
                    ' Staff for whom GetPayGroup finds no group produce no lines.
                    If clG IsNot Nothing Then
                        MaxDay = useSubmit.Rows(iRow).Days.Count - 1
                        For iDay = 0 To MaxDay
                            MaxColumn = useSubmit.Columns.Count - 1
                            For iColumn = 0 To MaxColumn
                                Column = useSubmit.Columns(iColumn)
                                If Column.ShowOnTimesheet = True Then
                                    If Column.DoNotFeedToPayroll = False Then
                                        ' The per-column adjustment is multiplied by 60 to put it
                                        ' in minutes, so it can be added to the split-column
                                        ' minutes.
                                        TotalHours = useSubmit.Rows(iRow).Adjustments(iColumn) * 60
                                        ' The adjustment is added on day 0 only, so it is counted
                                        ' once per row and column rather than once per day.
                                        If iDay <> 0 Then TotalHours = 0
                                        ' CInt rounds to the nearest whole minute. For example,
                                        ' 450 split minutes plus a 1.5 adjustment gives 450 + 90 =
                                        ' 540, which prints as 9.00.
                                        HoursForColumn = CInt(useSubmit.Rows(iRow).GetSplitColumnMinutes(iColumn, iDay) + TotalHours)
                                        ' Zero totals are dropped, but negative totals still
                                        ' produce a line.
                                        If HoursForColumn <> 0 Then
                                            iPCHPayrollCode = GarviDex_Mappings(sBatch, Mappings.Mappings, clG.Name, Column.Name, _comodFiles.GarviDex)
                                            ' Minutes with no matching mapping are left out of the
                                            ' file without any warning.
                                            If iPCHPayrollCode <> -1 Then
                                                PayrollCat = Mappings.Mappings(iPCHPayrollCode).MYOBPayCategory
                                                PayrollID = useSubmit.Staff(iStaff).ExternalPayrollCode

                                                ' Staff without an external payroll code are left
                                                ' out of the file.
                                                If PayrollID <> "" Then
                                                    If FormattedData <> "" Then FormattedData = FormattedData & vbCrLf
                                                    ' The date is day 0 plus iDay in dd-MMM-yy form, and
                                                    ' the hours are minutes divided by 60. Fields are
                                                    ' written unquoted.
                                                    FormattedData = FormattedData & useSubmit.TimeSheetStartDate.AddDays(iDay).ToString("dd-MMM-yy") & "," & PayrollID & "," & PayrollCat & "," & Format(HoursForColumn / 60, "0.00") & "," & sCompanyFile
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                Column = Nothing
                            Next
                        Next
                    End If
                End If
            End If
        Next

        Return FormattedData
    End Function

    ''' <summary>
    ''' Does a linear search and returns the index of the first mapping whose batch, pay group and
    ''' column name all match, or -1 if none do. The Settings argument is not read.
    ''' </summary>
    Private Function GarviDex_Mappings(sBatch As String, MappingList As List(Of clGlobalSettings.MyobSettings.clMapping), PayGroupName As String, ColumnName As String, Settings As clGarviDexSettings) As Integer
        Dim sPayGroupBatch As String
        GarviDex_Mappings = -1

        ' The batch compared stays empty unless both batch flags are set. Because VB's string =
        ' treats Nothing and "" as equal, a Nothing sBatch or Batch behaves like an empty one.
        sPayGroupBatch = ""
        For i = 0 To MappingList.Count - 1
            If _comodFiles.GarviDex.UsePayGroupBatches Then
                If _comodFiles.GarviDex.MYOBByBatch Then
                    sPayGroupBatch = sBatch
                End If
            End If
            If MappingList(i).Batch = sPayGroupBatch Then
                If MappingList(i).PayGroup = PayGroupName Then
                    If MappingList(i).ColumnName = ColumnName Then
                        GarviDex_Mappings = i
                        Exit Function
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Mappings and PeriodEndDate are ignored, inoutPreviousPath is read but never changed, and the
    ''' result is always True.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        RosterForm = Form
        Path = inoutPreviousPath
        Return True
    End Function

    ''' <summary>
    ''' Returns True and leaves outResult and outError untouched.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    ''' <summary>
    ''' Returns success without reading anything, so outResult stays as the caller passed it.
    ''' </summary>
    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    ''' <summary>
    ''' Returns True with the job list left untouched.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    ''' <summary>
    ''' Returns True with the salary item list left untouched.
    ''' </summary>
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    ''' <summary>
    ''' Returns True without filling outResult.
    ''' </summary>
    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Does nothing, because no file is written until Finish_Current_Store runs and there is
    ''' nothing to roll back.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    ''' <summary>
    ''' Returns True; no per-store setup is needed because Process reads everything from the
    ''' submission when the store finishes.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        Return True
    End Function

    ''' <summary>
    ''' Staff records are not written.
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' Each timesheet line is reported as written, but the CSV content comes only from Process.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Return True
    End Function

    ''' <summary>
    ''' Turns off department-to-code mapping and returns an empty title.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Sets all three ByRef options and returns a title that begins with a space.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = " code"
        Return " GL code"
    End Function

    ''' <summary>
    ''' Only the part-period flag changes the wording.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            CentralisedPayrollButtonText = "Publish part-period timesheet to new payroll pack"
        Else
            CentralisedPayrollButtonText = "Publish timesheets to new payroll pack"
        End If
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        ' Matches the extension that Finish_Current_Store gives the file it writes.
        Return ".csv"
    End Function

    ''' <summary>
    ''' Returns True unconditionally.
    ''' </summary>
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        ' Returns True and leaves both category lists as the caller passed them.
        Return True
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        ' Returns an empty title and leaves FreeText as the caller passed it.
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        ' Returns True without filling outAccruals.
        Return True
    End Function

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        ' Returns False and leaves ChangeProgress unchanged.
        UpdateProgressInternally = False
    End Function


End Class

End Namespace

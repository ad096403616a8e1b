#Region "Imports"


Imports ObsaTo.Core

#End Region 'Imports

Namespace WelroDex
Public Class clDB_PayTek
    Implements PayrollExporter.IAppInfo

#Region "Member variables"

    ' The form objects shared between this database class and the calling application share the same handles
    Dim _CallingForm As Form
    Dim _GLData As ExportState

    Dim _PayTekHasSeparateEmployeeIDField As String
    Public Path As String

#End Region 'Member variables

    Public Sub New()

        ' _GLData is created only here, and nothing in this class clears its Entries, so each CSV
        ' written by this instance holds every hour added since construction, not just the current
        ' store's.
        _GLData = New ExportState

    End Sub

#Region "Interface specification"

#Region "Subs/functions specific to generic"

#Region "Functional"

    ' Gets the application's paycode title, for instance "MYOB Employee Card ID" or "Saved Wages code"
    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            ' Shown as the title of the paycode field that holds each staff member's external
            ' payroll code.
            Return "Serial #"
        End Get
    End Property

    ' Starts the transaction to write the roster to the DB
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction

        Return True

    End Function

    ' Commits the transaction to write the roster to the DB
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction

        Return True

    End Function

    ' Makes the database connection, as a direct connection
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect

        ' This exporter writes files rather than connecting to a payroll database, so it reports
        ' no direct connection.
        Return False

    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ' Finishes writing the roster for the current store
    Public Function Finish_Current_Store(SiteName As String,
                                         FullSiteName As String,
                                         RunningParallel As Boolean,
                                         PayrollFormat As modEnums.enmPayrollFormat,
                                         Mappings As clGlobalSettings.MyobSettings,
                                         useSubmit As clSubmitted,
                                         Success As Boolean,
                                         ComparisonOnly As Boolean,
                                         Departments As clDepartments,
                                         Allowances As APIDictionaryList(Of String, Allowance),
                                         ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        'NOTE: We don't use the ComparisonOnly parameter for PayTek

        Dim ExportDirectory As String
        Dim Ind As Integer

        Dim xLicensee As String = ""  ' A string variable which holds the Licensee of the current roster

        ' Need to find out what the central store is called. This should be the description of the central store
        ' in the company file mappings. If it has not been entered, report the error and get out!
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            ' With a centralised payroll bureau, each site looks up its own company file mapping
            ' by site name. A result of -1 means the site has no mapping.
            Ind = Mappings.IndexOfCompanyFile(SiteName)
        Else
            ' Without a bureau, the first mapping and the first site's full name are always used,
            ' whatever site was passed in. The file name then carries that first site's name.
            Ind = 0
            FullSiteName = _comodFiles.GarviDex.Sites.Item(0).FullSiteName
        End If

        ' OrElse stops evaluation at -1, so CompanyFiles is never indexed with it.
        If Ind = -1 OrElse Mappings.CompanyFiles(Ind).CompanyFile.Trim = "" Then
            outError = StringTable.StringTable.GetMessageText(132702) & FullSiteName & StringTable.StringTable.GetMessageText(161960)
            Return False
        Else

            ' Get the company / store name from the mappings
            xLicensee = Mappings.CompanyFiles(Ind).CompanyFile.Trim

            ' Kept with the export data alongside the folder used for the file.
            _GLData.CompanyFile = xLicensee

            ' The company file mapping doubles as the export folder path, so it must hold a folder
            ' path rather than a plain store name.
            ExportDirectory = Mappings.CompanyFiles(Ind).CompanyFile.Trim

            If ExportDirectory = "" Then

                outError = StringTable.StringTable.GetMessageText(162004)
                Return False

            Else

                _GLData.ExportDirectory = ExportDirectory

                ' Actually write the roster file out to the export directory
                Try

                    ' ExportDirectory is joined to the file name with a directory separator, so the
                    ' file lands inside that folder. An existing file with the same site and start date is
                    ' overwritten, and ASCII encoding turns any non-ASCII character into "?".
                    My.Computer.FileSystem.WriteAllText(System.IO.Path.Combine(ExportDirectory, "TimeImportPro_CSV_" & FullSiteName & "_" & useSubmit.TimeSheetStartDate.ToString(StringTable.StringTable.GetMessageText(131546)) & ".csv"),
                       _GLData.BuildCsv(), False, System.Text.Encoding.ASCII)

                Catch ex As Exception
                    MessageDialogs.MessageBoxCompat.ShowMessage(_CallingForm, StringTable.StringTable.GetMessageText(162132) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                    outError = StringTable.StringTable.GetMessageText(162132) & ex.Message
                    Return False
                End Try

                Return True

            End If

        End If

    End Function


    ' Stores the calling form and the period end date for the export
    Public Function Initialise(ByRef Form As Form,
                               Mappings As clGlobalSettings.MyobSettings,
                               ByRef inoutPreviousPath As String,
                               PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        _CallingForm = Form
        ' This date is printed on every line of the CSV as the period date.
        _GLData.PeriodDate = PeriodEndDate

        Return True

    End Function

    ' Read_Base_Hourly_Name
    Public Function Read_Base_Hourly_Name(ByRef outResult As String,
                                          ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name

        Return True

    End Function

    ' Reads the current timesheets from the database.
    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo,
                                            PayrollFormat As modEnums.enmPayrollFormat,
                                            StartDate As Date,
                                            ByRef outResult As clDBTSInfo,
                                            ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        'Note: PayTek doesn't allow write entries

        Return True

    End Function

    ' Read_Jobs.  MYOB use this to find out how many jobs there are
    Public Function Read_Jobs(ByRef outResult As List(Of String),
                              RunningParallel As Boolean,
                              ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

        Return True

    End Function

    ' Read_Salary_Wage_Items.  MYOB uses this to show which of the pay items are Salary & Wage
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String),
                                           PayrollFormat As modEnums.enmPayrollFormat,
                                           ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items

        Return True

    End Function

    ' Reads information about staff
    Public Function Read_Staff_Details(BaseHourlyName As String,
                                       PayrollFormat As modEnums.enmPayrollFormat,
                                       Mappings As clGlobalSettings.MyobSettings,
                                       ByRef outResult As clDBEmpInfo,
                                       ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details

        Return True

    End Function

    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String,
                                                             FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    ' Starts the next store
    Public Function Start_Next_Store(SiteName As String,
                                     PayrollFormat As modEnums.enmPayrollFormat,
                                     Mappings As clGlobalSettings.MyobSettings,
                                     payUse As clGroups.clPayGroup,
                                     FileName As String,
                                     UserID As String,
                                     Password As String,
                                     IsWeekly As Boolean,
                                     ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

        Return True

    End Function

    ' Write_Staff_Record. Writes the staff member details to the cn.
    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry,
                                       PayrollFormat As modEnums.enmPayrollFormat,
                                       Mappings As clGlobalSettings.MyobSettings,
                                       HoursInPayPeriod As Single,
                                       Rate As Single,
                                       SalaryItems As List(Of String),
                                       ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        'Note: The Mappings parameter is not an argument for PayTek

        Return True

    End Function

    ' Adds the timesheet hours to the export data
    Public Function Write_Timesheet(RegisteredLicensee As String,
                                    RegisteredStore As String,
                                    PayrollFormat As modEnums.enmPayrollFormat,
                                    Mappings As clGlobalSettings.MyobSettings,
                                    StaffEnt As StaffListItem,
                                    payDetUse As PayDetails,
                                    Rate As Single,
                                    Multiplier As Single,
                                    FixedRate As Single,
                                    EmpRecID As String,
                                    PayrollCategory As String,
                                    timesheetDate As Date,
                                    Hours As Single,
                                    ColumnNameOrAlias As String,
                                    ColumnName As String,
                                    PayrollCodeFromBackEnd As String,
                                    Department As String,
                                    Allowance As String,
                                    Job1 As String,
                                    Job2 As String,
                                    ReallocatedFrom As String,
                                    ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        Dim Ind As Integer

        ' If EmployeeID is blank, get out!
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = StringTable.StringTable.GetMessageText(162238) & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & StringTable.StringTable.GetMessageText(130512)
            Return False
        End If

        ' Entries are keyed on both the staff code and the external payroll code, so one staff
        ' member with two different external codes gets two separate entries.
        Ind = _GLData.FindCategoryIndex(StaffEnt.Code, StaffEnt.ExternalPayrollCode)

        ' Hours are merged per payroll category within the entry. For example, 7.5 and then 2.25
        ' hours under the same category become one line of 9.75.
        _GLData.Entries(Ind).AddHours(PayrollCategory, ColumnName, Hours, StaffEnt.ExternalPayrollCode)

        Return True

    End Function

    ' Returns the Department's code. The value returned controls what the user is allowed to do on the "Map" tab of the Settings screen.
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle

        ' Departments cannot be mapped to codes for this exporter.
        outAllowMappingDepartmentsToCodes = False
        Return StringTable.StringTable.GetMessageText(162290)

    End Function

    ' Returns whether timesheet column codes can be refreshed by the user
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList

        Return False

    End Function

    ' Returns the Timesheet Column's code, and the description in English of the code depending on the output type
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean,
                                         ByRef FreeText As Boolean,
                                         ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle

        AllowTimesheetColumnMapByStaffMember = False
        ' Timesheet column codes are entered as free text and cannot be mapped per staff member.
        ' The hours themselves are grouped by payroll category, not by column code.
        FreeText = True

        Return ""

    End Function

#End Region 'Functional

#Region "Further interface members"

#Region "F"

    ''' <summary>
    ''' Text for button to mark as final. Partperiod is true if marking as final is for a part period (i.e. paying part of the full period, as part of a central store in Xero)
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText

        ' Chooses between the part-period and the full-period wording of the button.
        If (ForPartPeriod) Then
            Return StringTable.StringTable.GetMessageText(162340)
        Else
            Return StringTable.StringTable.GetMessageText(162404)
        End If

    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType

        Return StringTable.StringTable.GetMessageText(162444)

    End Function

#End Region 'F

#Region "S"

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton

        Return True

    End Function

#Region "S - Refresh"

    ' Refreshes the TimesheetColumnCodes
    ' Administrates the synchronisation of Pay components codes and names / IDs in the database against its own local storage
    Public Function RefreshTimesheetColumnCodeList(Form As Form,
                                                   PayrollFormat As modEnums.enmPayrollFormat,
                                                   Mappings As clGlobalSettings.MyobSettings,
                                                   UserID As String,
                                                   Password As String,
                                                   SiteName As String,
                                                   ByRef outPayCats As List(Of Xero.modXero.clsPayCat),
                                                   ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

        Return True

    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle

        Return ""

    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList

        Return False

    End Function

    Public Function RefreshAccrualsList(Form As Form,
                                        PayrollFormat As modEnums.enmPayrollFormat,
                                        Mappings As clGlobalSettings.MyobSettings,
                                        SiteName As String,
                                        ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList

        Return False

    End Function

#End Region 'S - Refresh

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress,
                                             FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally

        Return False

    End Function

#End Region 'S

#End Region 'Further interface members

#End Region 'Subs/functions specific to generic

#Region "Utility"

#Region "Inner Classes"

    ' Temporary data, internal to this class
    Private Class ExportState

        Public CompanyFile As String  ' Company file 
        Public Entries As List(Of CategoryEntry)
        Public PeriodDate As Date
        Public EndDate As Date
        Public ExportDirectory As String   ' Export directory for the CSV file

#Region "Subs & Functions"

        Public Sub New()

            Entries = New List(Of CategoryEntry)

        End Sub

        ' Returns the index of the staff member's entry, adding it to the collection if needed
        Public Function FindCategoryIndex(code As String,
                                          externalCode As String) As Integer

            ' Runs a linear search, which is enough for the one entry per staff member that a
            ' roster holds.
            Dim i As Integer
            Dim newEntry As CategoryEntry

            ' Only adds the staff record if it does not already exist
            For i = 0 To Entries.Count - 1

                ' A match needs both the staff code and the external payroll code to be equal. A
                ' match on the staff code alone still falls through to create a new entry.
                Select Case Entries.Item(i).StaffCode
                    Case code
                        If Entries.Item(i).ExternalPayrollCode = externalCode Then
                            Return i
                        End If

                End Select

            Next

            ' If we get here then there is no matching staff record so create a new one
            newEntry = New CategoryEntry

            newEntry.StaffCode = code
            newEntry.ExternalPayrollCode = externalCode

            Entries.Add(newEntry)

            ' The new entry is always last, so its index is Count - 1.
            Return Entries.Count - 1

        End Function

        ' Produces the contents of the CSV file
        Public Function BuildCsv() As String

            ' The header and its separator are always written, so a store with no hours still
            ' produces a file holding just the header.
            BuildCsv = StringTable.StringTable.GetMessageText(1026990)
            BuildCsv += StringTable.StringTable.GetMessageText(4824)

            For Ind As Integer = 0 To Entries.Count - 1

                ' The separator is added only between entries. An entry that returns no lines
                ' still gets separators around it, which leaves an empty line in the file.
                BuildCsv += Entries.Item(Ind).GetLines(PeriodDate)

                If Ind <> Entries.Count - 1 Then
                    BuildCsv += StringTable.StringTable.GetMessageText(4824)
                End If

            Next

        End Function

#End Region 'Subs & Functions

        ''' <summary>
        ''' Holds one staff member's hours, with one PayLine per payroll category.
        ''' </summary>
        Public Class CategoryEntry

            Public StaffCode As String  ' Staff Member's UUID
            Public ExternalPayrollCode As String  ' Staff member's external payroll code
            Public Lines As List(Of PayLine)

#Region "Subs & Functions"

            Public Sub New()

                Lines = New List(Of PayLine)

            End Sub

            ' Adds an entry to the staff member's data collection
            Public Sub AddHours(payrollCategory As String,
                                columnName As String,
                                hours As Single,
                                employeeCode As String)

                Dim i As Integer

                ' The first line with a matching category gets the hours. The column name and
                ' employee code on that line are kept from the call that created it.
                For i = 0 To Lines.Count - 1
                    If Lines.Item(i).PayrollCategory = payrollCategory Then
                        Lines.Item(i).Hours += hours
                        Return
                    End If
                Next

                ' The column name and employee code are stored only when a category is first seen
                ' for this staff member.
                Lines.Add(New PayLine(columnName, payrollCategory, hours, employeeCode))

            End Sub

            ' Returns the respective lines for the file
            Public Function GetLines(periodDate As Date) As String

                GetLines = ""

                For i As Integer = 0 To Lines.Count - 1

                    ' Each line carries the period date and the date the export runs, both in the
                    ' same string-table format. Hours are rounded to two places using banker's
                    ' rounding, so 2.125 is written as 2.12.
                    GetLines = GetLines & periodDate.Date.ToString(StringTable.StringTable.GetMessageText(131112)) & "," & Lines.Item(i).EmployeeCode & "," & Lines.Item(i).PayrollCategory & "," & Math.Round(Lines.Item(i).Hours, 2, MidpointRounding.ToEven) & StringTable.StringTable.GetMessageText(1054874) & Now().Date.ToString(StringTable.StringTable.GetMessageText(131112))

                    ' The separator goes only between lines, never after the last one. An entry
                    ' with no lines returns an empty string.
                    If i <> Lines.Count - 1 Then
                        GetLines = GetLines & StringTable.StringTable.GetMessageText(4824)
                    End If

                Next

            End Function

#End Region 'Subs & Functions

            ''' <summary>
            ''' One CSV row: the hours total for one payroll category of one staff member.
            ''' </summary>
            Public Class PayLine

                Public ColumnName As String  ' Timesheet column name
                Public EmployeeCode As String  ' Staff member's external payroll code
                Public PayrollCategory As String  ' Payroll category
                Public Hours As Single  ' Total hours

#Region "Subs & Functions"

                Public Sub New(column As String,
                               category As String,
                               amount As Single,
                               code As String)

                    ColumnName = column
                    EmployeeCode = code
                    PayrollCategory = category
                    Hours = amount

                End Sub

#End Region 'Subs & Functions

            End Class

        End Class

    End Class

#End Region 'Inner Classes

#End Region 'Utility

#End Region 'Interface specification

End Class
End Namespace

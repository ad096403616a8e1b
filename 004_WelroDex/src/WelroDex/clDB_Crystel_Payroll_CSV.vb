' Collects timesheet lines during a payroll export run and writes them to a CSV file. Most other
' interface members give fixed answers or do nothing. Initialise records the period end date and
' chooses the output folder. Write_Timesheet files each line under its staff member in the one
' StoreBatch this object holds, and Finish_Current_Store rewrites the whole file from that batch.
' Initialise must succeed before the first Finish_Current_Store, because the file path is built
' from the folder and date it sets.
Imports WelroDex.Xero.modXero

Namespace WelroDex
Public Class clDB_Crystel_Payroll_CSV
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Buffer holding every store's staff with their timesheet lines, plus the period end date
    ''' and output folder used to build the file path.
    ''' </summary>
    Private Class StoreBatch
        ''' <summary>
        ''' Staff in order of first appearance. Indexes returned by FindOrAddStaff stay valid
        ''' because records are only ever appended.
        ''' </summary>
        Public Staff As List(Of StaffRecord2)
        ''' <summary>
        ''' Set by Initialise and used only for the month and year in the file name.
        ''' </summary>
        Public _periodEndDate As DateTime
        ''' <summary>
        ''' Set by Initialise, either from the folder dialog or from the previous path.
        ''' </summary>
        Public _outputPath As String
        ''' <summary>
        ''' One employee and their lines, in the order Write_Timesheet added them. Code and
        ''' ExternalCode together identify the record, and FullName keeps the value given when the
        ''' record was first created.
        ''' </summary>
        Public Class StaffRecord2
            Public Code As String
            Public ExternalCode As String
            Public FullName As String
            Public Lines As List(Of TimesheetLine)

            Partial Public Class TimesheetLine
                Public Department As String
                Public Job As String
                ''' <summary>
                ''' Write_Timesheet puts the one-character prefix of the payroll category here, or
                ''' "" when there is none.
                ''' </summary>
                Public PayrollCategory As String
                ''' <summary>
                ''' Write_Timesheet puts the payroll category here, minus any "X-" prefix.
                ''' </summary>
                Public Allowance As String
                Public [Date] As DateTime
                Public Hours As Single
                Public Multiplier As Single
                Public Rate As Single

                Public Sub New(ByVal Department As String, ByVal Job As String, ByVal PayrollCategory As String, ByVal Allowance As String, ByVal LineDate As Date, ByVal Hours As Single, ByVal Multiplier As Single, ByVal Rate As Single)
                    Me.Department = Department
                    Me.Job = Job
                    Me.PayrollCategory = PayrollCategory
                    Me.Allowance = Allowance
                    Me.Date = LineDate
                    Me.Hours = Hours
                    Me.Multiplier = Multiplier
                    Me.Rate = Rate
                End Sub

            End Class

            Public Sub New()
                ' Creating the list here means AddLine and both text builders never find Lines as
                ' Nothing.
                Lines = New List(Of TimesheetLine)

            End Sub

            Public Sub AddLine(ByVal department As String, ByVal job As String, ByVal payrollCategory As String, ByVal allowance As String, ByVal lineDate As Date, ByVal hours As Single, ByVal multiplier As Single, ByVal rate As Single)
                Lines.Add(New TimesheetLine(department, job, payrollCategory, allowance, lineDate, hours, CStr(multiplier), rate))

            End Sub
            ''' <summary>
            ''' Builds one CSV row per line, joined by newlines, with no newline after the last row.
            ''' Both layouts have nine fields, but the category and hours sit in different columns.
            ''' </summary>
            Public Function BuildLinesText() As String
                Dim result = ""

                For x As Integer = 0 To Lines.Count - 1
                    ' A separator is added before every row except the first. A record with no
                    ' lines therefore gives "".
                    If result <> "" Then
                        result &= vbNewLine
                    End If
                    ' Unprefixed example: category "Ordinary", 8 hours, multiplier 1 gives
                    ' "name,date,Ordinary,8,1,,,,". Prefixed example: "O-Overtime" with 7.125
                    ' hours gives "name,date,,,,,Overtime,7.12,". Banker's rounding takes 7.125
                    ' down to 7.12.
                    If Lines(x).PayrollCategory = "" Then
                        result &= FullName & "," & Lines(x).Date.ToString("dd/MM/yyyy") & "," & Lines(x).Allowance & "," & Math.Round(Lines(x).Hours, 2, MidpointRounding.ToEven) & "," & Lines(x).Multiplier & "," & "," & "," & ","
                    Else
                        result &= FullName & "," & Lines(x).Date.ToString("dd/MM/yyyy") & "," & "," & "," & "," & "," & Lines(x).Allowance & "," & Math.Round(Lines(x).Hours, 2, MidpointRounding.ToEven) & ","
                    End If
                Next

                Return result
            End Function
            ''' <summary>
            ''' Builds one six-field row per line: date, name, category, department, job and hours
            ''' rounded to two places. The prefix, multiplier and rate are not written. In
            ''' "dd/MM/yyyy", .NET replaces "/" with the current culture's date separator.
            ''' </summary>
            Public Function BuildSummaryText() As String
                Dim result = ""

                For x As Integer = 0 To Lines.Count - 1
                    If result <> "" Then
                        result &= vbNewLine
                    End If
                    result &= Lines(x).Date.ToString("dd/MM/yyyy") & "," & FullName & "," & Lines(x).Allowance & "," & Lines(x).Department & "," & Lines(x).Job & "," & Math.Round(Lines(x).Hours, 2, MidpointRounding.ToEven)
                Next

                Return result
            End Function
        End Class
        Public Sub New()
            Staff = New List(Of StaffRecord2)

        End Sub
        ''' <summary>
        ''' Scans the list linearly and matches only when both Code and ExternalCode are equal. The
        ''' same Code with a different ExternalCode gets its own record. On a match, the FullName
        ''' passed in is ignored.
        ''' </summary>
        Public Function FindOrAddStaff(ByVal code As String, ByVal externalCode As String, ByVal fullName As String) As Integer
            Dim result As Integer
            Dim staffRec As StaffRecord2

            For index As Integer = 0 To Staff.Count - 1
                If Staff(index).Code = code Then
                    If Staff(index).ExternalCode = externalCode Then
                        ' We have found the employee
                        result = index
                        Return result
                    End If
                End If
            Next index

            ' We have not found the staff member so add it
            staffRec = New StaffRecord2
            staffRec.Code = code
            staffRec.ExternalCode = externalCode
            staffRec.FullName = fullName

            Staff.Add(staffRec)
            ' The new record is last, so its index is Count - 1.
            result = Staff.Count - 1

            Return result

        End Function

        ''' <summary>
        ''' Joins every staff member's BuildLinesText blocks, with one newline between blocks and
        ''' none after the last. A member with no lines adds an empty block.
        ''' </summary>
        Public Function BuildStaffLines() As String
            Dim result = ""

            With Me

                result &= ""
                result &= ""

                Dim lastIndex As Integer = .Staff.Count - 1

                Dim index As Integer = 0
                While index <= lastIndex
                    result &= .Staff(index).BuildLinesText()
                    If index <> .Staff.Count - 1 Then
                        result &= vbNewLine
                    End If

                    index += 1

                End While

            End With

            Return result

        End Function
        ''' <summary>
        ''' Produces the text that Finish_Current_Store writes: a header line, then each staff
        ''' member's summary rows, each block followed by a newline. With no staff, only the header
        ''' is written.
        ''' </summary>
        Public Function BuildExportText() As String
            Dim result As String

            With Me

                result = "Employee,Date,Department,Hrs,Diff_Hrs," & vbNewLine
                result &= ""
                result &= ""

                Dim lastIndex As Integer = .Staff.Count - 1

                Dim index As Integer = 0
                While index <= lastIndex
                    result &= .Staff(index).BuildSummaryText()
                    result &= vbNewLine

                    index += 1

                End While

                result &= ""

            End With

            Return result

        End Function
    End Class

    Public Sub New()
        ' The batch is created once and never replaced. Staff and lines therefore build up for as
        ' long as this object lives.
        _batch = New StoreBatch
    End Sub
    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Crystel Payroll CSV"
        End Get
    End Property
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        ' Nothing is written until Finish_Current_Store, so starting and committing need no work.
        Return True
    End Function
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Nothing is left to do here, because each Finish_Current_Store already writes the full file.
    ''' </summary>
    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Try

            ' The name is "Payroll " plus the period end's month name and year. Append is False,
            ' so an existing file of that name is replaced, and each store finishing in the same
            ' period rewrites the file with every store so far. ASCII encoding writes characters
            ' outside ASCII as "?".
            My.Computer.FileSystem.WriteAllText(System.IO.Path.Combine(_batch._outputPath, "Payroll " & Format(_batch._periodEndDate, "MMMM yyyy") & ".csv"), _batch.BuildExportText(), False, Text.Encoding.ASCII)
        Catch ex As Exception
            ' The exception text goes back to the caller, and False reports that the write failed.
            outError = ex.Message
            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Returns False only when the folder dialog is cancelled. A previous path that still exists is
    ''' reused without asking.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        Dim folderDialog As FolderBrowserDialog

        _ownerForm = Form

        ' Stored before any folder check, so the date is kept even when the dialog is cancelled.
        _batch._periodEndDate = PeriodEndDate

        ' The dialog appears only when there is no previous path or its folder no longer exists.
        If inoutPreviousPath = "" OrElse My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) = False Then
            folderDialog = New FolderBrowserDialog
            folderDialog.Description = "Select the folder to save CSV file to"

            ' Any exception from preselecting the old path is ignored, so the dialog still opens.
            Try
                folderDialog.SelectedPath = inoutPreviousPath
            Catch ex As Exception
            End Try

            If folderDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                inoutPreviousPath = folderDialog.SelectedPath
                _batch._outputPath = folderDialog.SelectedPath

                ' Read Options
                _comodSerialise.ReadLocOpts(Form, "", "")
                ' The chosen folder is stored as TSOutputPath between reading and writing the
                ' local options, so it is saved with them.
                _comodFiles.LocOpts.Control.TSOutputPath = folderDialog.SelectedPath
                _comodSerialise.WriteLocOpts(Form)

                Return True
            Else
                ' On cancel, neither the previous path nor the batch's output folder is changed.
                Return False
            End If

        Else
            ' Reusing an existing folder saves nothing to the local options.
            _batch._outputPath = inoutPreviousPath

            Return True

        End If

    End Function
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function
    ''' <summary>
    ''' Like the other Read_ members, this reports success and leaves its out parameters untouched.
    ''' This exporter reads nothing back.
    ''' </summary>
    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function
    Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function
    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function
    ''' <summary>
    ''' Nothing is removed from the batch. Lines already added for this store stay in it and appear
    ''' in later writes of the file.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' Staff from earlier stores are kept, so the period's file holds every store's lines.
        If _batch.Staff Is Nothing Then _batch.Staff = New List(Of StoreBatch.StaffRecord2)

        Return True

    End Function
    ''' <summary>
    ''' Staff records are created only by Write_Timesheet, so this writes nothing.
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim prefix As String
        Dim category As String
        Dim firstChar As String
        Dim staffIndex As Integer

        ' The name is first name, a space, then surname. It is stored only if this staff member
        ' has no record yet.
        staffIndex = _batch.FindOrAddStaff(StaffEnt.Code, StaffEnt.ExternalPayrollCode, StaffEnt.FirstName & " " & StaffEnt.Surname)

        category = PayrollCategory
        prefix = ""

        ' A hyphen anywhere makes the first character the prefix. "O-Overtime" gives prefix "O"
        ' and category "Overtime".
        If category.Contains("-") Then
            firstChar = category.Substring(0, 1)
            prefix = firstChar
            ' Replace removes every "X-" occurrence, not just a leading one. "Day-Shift" gives
            ' prefix "D" but stays "Day-Shift", because it contains no "D-".
            category = category.Replace(firstChar & "-", "")

        End If

        ' The prefix is passed in the PayrollCategory position and the remaining category in the
        ' Allowance position. BuildLinesText chooses its layout from the prefix.
        _batch.Staff(staffIndex).AddLine(Department, Job1, prefix, category, timesheetDate, Hours, Multiplier, Rate)

        Return True

    End Function

    ''' <summary>
    ''' Departments are shown under the title "Area", and mapping them to codes is allowed.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True

        Return "Area"

    End Function
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function
    ''' <summary>
    ''' Timesheet columns are free text and cannot be mapped per staff member. Pluralised is left
    ''' unchanged.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = False
        FreeText = True

        Return ""

    End Function

    ''' <summary>
    ''' The button text is the same whether or not the run covers a part period.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim result As String
        If ForPartPeriod = True Then
            result = "Insert Billing Detail(CSV)"
        Else
            result = "Insert Billing Detail(CSV)"
        End If
        Return result
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "CSV File"
    End Function
    ''' <summary>
    ''' The database settings button is shown even though DirectConnect reports False.
    ''' </summary>
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of clsPayCat), ByRef outTrackCats As List(Of clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

        ' No need for a pay category list

        Return False
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle

        ' No accruals with Crystel
        Return ""
    End Function
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        ' No accruals with Crystel
        Return False

    End Function
    Public Function RefreshAccrualsList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        ' No accruals with Crystel
        Return True

    End Function
    ''' <summary>
    ''' Returns False and leaves ChangeProgress unchanged.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

    Private _ownerForm As Form
    ''' <summary>
    ''' The one buffer shared by Initialise, Write_Timesheet and Finish_Current_Store.
    ''' </summary>
    Private _batch As StoreBatch
End Class
End Namespace

' Gathers one store's timesheet hours into an in-memory batch and writes it as an ASCII CSV file
' in a folder the user chooses. The exporter must call these in order. Initialise records the
' period end date and the output folder, prompting when the saved path is missing.
' Start_Next_Store clears the staff list. Write_Timesheet runs once per timesheet entry: it finds
' or adds the staff record and merges the hours into lines keyed by pay category and job.
' Finish_Current_Store renders the batch through BuildExportText and BuildLineText and writes the
' file. Most other interface members return fixed values and do no work.
Namespace WelroDex
Public Class clDB_HR3_Text_File
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' The batch is the state shared across interface calls. The constructor creates it, Initialise
    ''' sets its output path and period end, Start_Next_Store replaces its staff list, and
    ''' Finish_Current_Store reads all three.
    ''' </summary>
    Private DB As TimesheetBatch
    ''' <summary>
    ''' Set in Initialise and used only as the owner of the success message in Finish_Current_Store.
    ''' </summary>
    Private _Form As Form


    ''' <summary>
    ''' Holds the staff blocks for the current store plus the folder and period end date that every
    ''' store's file shares.
    ''' </summary>
    Private Class TimesheetBatch
        Public _outputPath As String
        Public _staffTimesheets As List(Of StaffTimesheet)
        ''' <summary>
        ''' Printed in the file header as the week ending date; the file name is worked out
        ''' separately from the submission's start date.
        ''' </summary>
        Public _periodEndDate As Date

        Public Sub New()
            _staffTimesheets = New List(Of StaffTimesheet)
        End Sub

        ''' <summary>
        ''' One staff member's block in the output, identified by staff code plus external payroll
        ''' code.
        ''' </summary>
        Public Class StaffTimesheet
            Public _code As String
            Public _externalPayrollCode As String
            Public _firstName As String
            Public _surname As String

            Public _lines As List(Of TimesheetLine)
            Public Class TimesheetLine
                Public _payCategory As String
                ''' <summary>
                ''' Decides whether the line carries its start and end dates or two empty fields.
                ''' </summary>
                Public _hasDateRange As Boolean
                Public _jobName As String
                Public _rate As Single
                Public _hours As Single
                Public _startDate As Date
                Public _endDate As Date

                Public Sub New(ByVal inPayCategory As String, ByVal inHasDateRange As Boolean, ByVal inJobName As String, ByVal inRate As Single, ByVal inHours As Single, ByVal inStartDate As Date, ByVal inEndDate As Date)
                    _payCategory = inPayCategory
                    _hasDateRange = inHasDateRange
                    _jobName = inJobName
                    _rate = inRate
                    _hours = inHours
                    _startDate = inStartDate
                    _endDate = inEndDate
                End Sub
            End Class

            Public Sub New()
                _lines = New List(Of TimesheetLine)
            End Sub

            ''' <summary>
            ''' Merges on exact, case-sensitive equality of pay category and job name. A match adds
            ''' the hours and moves the end date to inDate, and it keeps the first call's rate, flag
            ''' and start date. For example, 4 hours on Monday and 3.5 on Tuesday for the same
            ''' category and job give one 7.5-hour line from Monday to Tuesday. The range runs first
            ''' to last only when calls arrive in date order.
            ''' </summary>
            Public Sub AddOrAccumulateLine(ByVal inPayCategory As String, ByVal inHasDateRange As Boolean, ByVal inJobName As String, ByVal inRate As Single, ByVal inHours As Single, ByVal inDate As Date)
                For I As Integer = 0 To _lines.Count - 1
                    If _lines(I)._payCategory = inPayCategory AndAlso _lines(I)._jobName = inJobName Then
                        _lines(I)._hours += inHours
                        _lines(I)._endDate = inDate
                        Return
                    End If
                Next

                ' A new line starts as a single-day range, with both dates set to inDate.
                _lines.Add(New TimesheetLine(inPayCategory, inHasDateRange, inJobName, inRate, inHours, inDate, inDate))
            End Sub

            ''' <summary>
            ''' Returns an empty string for a staff member with no lines, so that member adds no
            ''' text. This case can arise because Write_Timesheet creates the staff record before it
            ''' checks the pay category.
            ''' </summary>
            Public Function BuildLineText(ByVal Mappings As clGlobalSettings.MyobSettings) As String
                Dim Result As String
                Dim LineRate As Double

                Result = ""
                If _lines.Count > 0 Then
                    ' PadLeft only pads and never truncates: a payroll code of "42" becomes
                    ' "000042", while a seven-character code stays as it is.
                    Result = Result & StringTable.StringTable.GetMessageText(142616) & _externalPayrollCode.ToString.PadLeft(6, "0"c) & StringTable.StringTable.GetMessageText(142932)
                    Result = Result & vbCrLf

                    For I As Integer = 0 To _lines.Count - 1
                        LineRate = _lines(I)._rate
                        ' This setting forces the rate to 0, and the rate column below then comes
                        ' out empty.
                        If Mappings.DoNotUpdateHourlyRates Then
                            LineRate = 0
                        End If

                        ' Each line holds the padded code, category, job, hours (CStr, so the
                        ' decimal separator follows the current culture), the rate or blank, and
                        ' then either both dates in yyyy-MM-dd format or two empty fields. With
                        ' 7.5 hours, no rate and no range, the line ends "JOB,7.5,,,,".
                        Result = Result & StringTable.StringTable.GetMessageText(142712) & _externalPayrollCode.ToString.PadLeft(6, "0"c) & "," & _
                            _lines(I)._payCategory & "," & _
                            _lines(I)._jobName & "," & _
                            CStr(_lines(I)._hours) & "," & _
                            If(LineRate <= 0, "", Format(LineRate, StringTable.StringTable.GetMessageText(142950))) & "," & _
                            If(_lines(I)._hasDateRange, _lines(I)._startDate.ToString("yyyy-MM-dd") & "," & _lines(I)._endDate.ToString("yyyy-MM-dd") & ",", ",,")
                        Result = Result & vbCrLf
                    Next
                End If

                Return Result
            End Function
        End Class

        ''' <summary>
        ''' Returns the index of the entry whose staff code and payroll number both match, appending
        ''' a new entry at the end otherwise. The names are used only when creating an entry. An
        ''' index stays valid until Start_Next_Store replaces the list.
        ''' </summary>
        Public Function LocateStaff(ByVal StaffCode As String, ByVal PayrollNumber As String, ByVal FirstName As String, ByVal Surname As String) As Integer
            Dim I As Integer

            For I = 0 To _staffTimesheets.Count - 1
                If _staffTimesheets(I)._code = StaffCode AndAlso _staffTimesheets(I)._externalPayrollCode = PayrollNumber Then
                    Return I
                End If
            Next

            Dim Ent As New StaffTimesheet

            Ent._code = StaffCode
            Ent._externalPayrollCode = PayrollNumber
            Ent._firstName = FirstName
            Ent._surname = Surname

            _staffTimesheets.Add(Ent)

            Return _staffTimesheets.Count - 1
        End Function

        ''' <summary>
        ''' Writes a header line with the date, its time part dropped, and then each staff block.
        ''' Every block already ends in CrLf, so the extra CrLf between blocks leaves one blank line
        ''' between staff but none after the last. With no staff the result is just the header and
        ''' CrLf.
        ''' </summary>
        Public Function BuildExportText(ByVal WeekEndingDate As Date, ByVal Mappings As clGlobalSettings.MyobSettings) As String
            Dim Result As String

            Result = StringTable.StringTable.GetMessageText(142862) & WeekEndingDate.Date.ToString("yyyy-MM-dd") & StringTable.StringTable.GetMessageText(142914)
            Result &= vbCrLf
            For I As Integer = 0 To _staffTimesheets.Count - 1
                Result &= _staffTimesheets(I).BuildLineText(Mappings)

                If I <> _staffTimesheets.Count - 1 Then
                    Result &= vbCrLf
                End If
            Next

            Return Result
        End Function
    End Class

    ''' <summary>
    ''' The batch must exist before Initialise assigns its fields.
    ''' </summary>
    Public Sub New()
        DB = New TimesheetBatch
    End Sub

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "HR3 Import"
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' The prompt appears only when the saved path is empty or no longer exists. The ByRef path
    ''' passes the chosen folder back so the caller can remember it. Cancelling returns False and
    ''' leaves the batch's output path untouched.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        DB._periodEndDate = PeriodEndDate
        _Form = Form

        If inoutPreviousPath = "" OrElse Not My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
            Dim Dlg As New FolderBrowserDialog

            Dlg.Description = "Please browse to the HR3 Import folder."

            ' Any exception from assigning the saved path is ignored, so the dialog still opens
            ' with its own default.
            Try
                Dlg.SelectedPath = inoutPreviousPath
            Catch
            End Try

            If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                inoutPreviousPath = Dlg.SelectedPath
            Else
                Return False
            End If
        End If

        ' Reached with either the still-valid saved path or the folder just chosen.
        DB._outputPath = inoutPreviousPath

        Return True
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        ' Non-payroll staff are skipped but reported as a success, so the export carries on.
        If StaffEnt.IsNonPayroll Then
            Return True
        End If

        ' Trim makes a whitespace-only code count as missing. This check runs before LocateStaff,
        ' so no staff record is created for the failure.
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = StringTable.StringTable.GetMessageText(130456) & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & StringTable.StringTable.GetMessageText(130512)
            Return False
        End If

        Dim Idx As Integer

        Idx = DB.LocateStaff(StaffEnt.Code, StaffEnt.ExternalPayrollCode, StaffEnt.FirstName, StaffEnt.Surname)

        ' When the category contains this marker text, the line is flagged to carry its date
        ' range, and every occurrence of the marker is stripped to leave the real category.
        Dim AbsentWages As Boolean = PayrollCategory.Contains(StringTable.StringTable.GetMessageText(144008))
        Dim PayrollCat As String = PayrollCategory.Replace(StringTable.StringTable.GetMessageText(144008), "")

        ' A category that is empty, or nothing but the marker, fails here after LocateStaff has
        ' already added the staff record, which then stays with no lines.
        If PayrollCat = "" Then
            outError = "The payroll code [" & ColumnNameOrAlias & "] could not be matched to timesheet higher in the hierarchy for [" & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & ", code: [" & StaffEnt.PayGroup & "]" & vbCrLf & "Unable to export timesheet."
            Return False
        End If

        ' Job1 serves as the job name for merging and output, and Rate is stored as passed.
        DB._staffTimesheets(Idx).AddOrAccumulateLine(PayrollCat, AbsentWages, Job1, Rate, Hours, timesheetDate)

        Return True
    End Function

    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings, ByVal useSubmit As WelroDex.clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As WelroDex.clDepartments, ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Try
            ' The file name is the site name, then the start date plus 13 days when fortnightly or
            ' 6 otherwise, then the fixed suffix. Two runs for the same site and period produce
            ' the same name.
            Dim FileName As String = FullSiteName & "-" & Format(useSubmit.TimeSheetStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "yyyyMMdd") & "-TimeImportPay.csv"
            ' WriteAllText with append False replaces any existing file of the same name. ASCII
            ' encoding turns characters outside ASCII, such as accented names or jobs, into '?'.
            ' The path is the output folder joined with a backslash.
            My.Computer.FileSystem.WriteAllText(DB._outputPath & "\" & FileName, DB.BuildExportText(DB._periodEndDate, Mappings), False, System.Text.Encoding.ASCII)
            MessageDialogs.MessageBoxCompat.ShowMessage(_Form, "Hours successfully written to '" & DB._outputPath & "\" & FileName, MsgBoxStyle.OkOnly, Nothing)
        Catch ex As Exception
            ' Any failure in naming, writing or showing the message is passed back as the
            ' exception text rather than thrown.
            outError = ex.Message
            Return False
        End Try

        Return True
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings, ByVal payUse As WelroDex.clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' Only the staff list is reset per store. The output path and period end date set in
        ' Initialise carry over to every store.
        DB._staffTimesheets = New List(Of TimesheetBatch.StaffTimesheet)

        Return True
    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As WelroDex.clDBEmpInfo, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As WelroDex.clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings, ByRef outResult As WelroDex.clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Nothing is written before Finish_Current_Store, so there is no file state to undo here; the
    ''' next Start_Next_Store discards the in-memory staff list.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    Public Function Write_Staff_Record(ByVal EmpInf As WelroDex.clDBEmpInfo.Entry, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    Public Sub Finalise(ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' Returns False through the ByRef flag, so departments cannot be mapped to codes for this
    ''' export.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        ' Columns can be mapped per staff member and typed as free text rather than picked from a
        ' list, matching the free-form category written to the file.
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "[Columns] are normally payroll codes."
    End Function

    ''' <summary>
    ''' The wording depends on whether the export covers part of the period or all of it.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "Export Hours"
        Else
            Return "Export All Hours"
        End If
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Hours"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' Returns success without filling either list, since column codes here are free text.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of WelroDex.Xero.modXero.clsPayCat), ByRef outTrackCats As System.Collections.Generic.List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Returns False with the list left as passed; accruals have no title and no refresh for this
    ''' export.
    ''' </summary>
    Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Returns False and does not touch the progress delegate.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As WelroDex.PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

End Class
End Namespace

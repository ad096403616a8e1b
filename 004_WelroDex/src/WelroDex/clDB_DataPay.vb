' Collects timesheet hours for each staff member and pay category during a payroll export, then
' writes them out as one CSV file per store. The outer class implements the exporter interface,
' and the nested batch holds the shared state between calls. Initialise sets the folder and period
' end. Start_Next_Store sets the file name and clears the records. Write_Timesheet adds hours into
' the batch, and Finish_Current_Store renders the batch and writes the file. Start_Next_Store must
' run before a store's timesheets, because it discards earlier records, and most other interface
' members only return fixed answers.
Imports ObsaTo.Core

Namespace WelroDex
Public Class clDB_DataPay
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' The one batch shared by every call: Initialise fills its folder and period end,
    ''' Start_Next_Store its file name and a fresh record list, Write_Timesheet its hours, and
    ''' Finish_Current_Store reads all of it.
    ''' </summary>
    Private SystemDBData As New ExportBatch

    ''' <summary>
    ''' Holds one store's output: staff records told apart by staff code plus payroll code, each
    ''' with its own list of category totals.
    ''' </summary>
    Private Class ExportBatch
        Public FolderPath As String
        Public FileName As String
        Public PeriodEnd As Date
        ''' <summary>
        ''' One output staff entry. Lines keeps categories in first-seen order with no repeats,
        ''' because AddHoursForCategory merges any category it already holds.
        ''' </summary>
        Public Class StaffRecord2
            Public StaffCode As String
            Public PayrollCode As String
            Public Lines As List(Of PayLine)

            Public Class PayLine
                Public Category As String
                Public Hours As Single
            End Class

            Public Sub New()
                Lines = New List(Of PayLine)
            End Sub
            ''' <summary>
            ''' Searches by exact, case-sensitive category match. A repeat adds the raw hours to the
            ''' stored total without rounding, and only a new category's first amount is rounded
            ''' when stored. Example: 7.456 then 1.2 stores 7.46, then about 8.66.
            ''' </summary>
            Public Sub AddHoursForCategory(Category As String, Hours As Single)
                Dim pays As PayLine
                For n = 0 To Lines.Count - 1
                    If Lines(n).Category = Category Then
                        Lines(n).Hours += Hours
                        Exit Sub
                    End If
                Next
                pays = New PayLine
                pays.Category = Category

                ' Rounds to two places, formats as text and parses back to Single, so for example
                ' 3.456 is stored as 3.46.
                pays.Hours = CType(Format(Math.Round(Hours, 2), "0.00"), Single)
                Lines.Add(pays)

            End Sub

            ''' <summary>
            ''' Packs the lines five to a row and pads the last row. Each line adds its category,
            ''' message 134476 text, the hours to two decimals, then message 21468 text. Each row
            ''' then gets PayrollCode in front and, at the end, message 1054144 text and PeriodEnd
            ''' formatted by message 217818. Rows are joined by CRLF. Example: 12 lines give three
            ''' rows holding 5, 5 and 2 lines.
            ''' </summary>
            Public Function BuildLines(FileName As String, PeriodEnd As Date) As String
                Dim outB As String
                Dim rows As List(Of String)
                Dim fields As String()
                Dim joined As String
                outB = ""
                rows = New List(Of String)
                For n = 0 To Lines.Count - 1
                    ' Index 0, 5, 10 and so on start a new row, and the other lines append to the
                    ' current last row. That row exists because index 0 always starts one.
                    If n Mod 5 = 0 Then
                        rows.Add(Lines(n).Category & StringTable.StringTable.GetMessageText(134476) & Format(Math.Round(Lines(n).Hours, 2), "0.00") & StringTable.StringTable.GetMessageText(21468))
                    Else
                        rows(rows.Count - 1) &= Lines(n).Category & StringTable.StringTable.GetMessageText(134476) & Format(Math.Round(Lines(n).Hours, 2), "0.00") & StringTable.StringTable.GetMessageText(21468)
                    End If
                Next

                ' The padding counts comma-separated parts, so it depends on what the message
                ' texts put into the row. The loop runs from the current count to 17 inclusive, so
                ' a last row with 11 parts gets 7 more separator entries. Only the last row is
                ' padded, and it is indexed unconditionally, so Lines must hold at least one
                ' entry.
                If rows(rows.Count - 1).Split(","c).Length < 17 Then
                    For pad = rows(rows.Count - 1).Split(","c).Length To 17
                        rows(rows.Count - 1) &= StringTable.StringTable.GetMessageText(21468)
                    Next
                End If

                ' Each row is split on commas and rejoined with message 21468 text between fields.
                ' Because no separator is added while the joined text is still empty, empty fields
                ' at the start of a row are dropped.
                For r = 0 To rows.Count - 1
                    fields = rows(r).Split(","c)
                    If outB <> "" Then
                        outB = outB & vbCrLf
                    End If
                    joined = ""
                    For f = 0 To fields.Length - 1
                        If joined <> "" Then
                            joined = joined & StringTable.StringTable.GetMessageText(21468)
                        End If
                        joined = joined & fields(f)
                    Next
                    outB = outB & PayrollCode & StringTable.StringTable.GetMessageText(21468) & joined & StringTable.StringTable.GetMessageText(1054144) & Format(PeriodEnd, StringTable.StringTable.GetMessageText(217818))
                Next
                Return outB
            End Function

        End Class

        Public StaffRecords As List(Of StaffRecord2)

        Public Sub New()
            StaffRecords = New List(Of StaffRecord2)
        End Sub


        ''' <summary>
        ''' Returns the index of the record matching both codes, case-sensitively, or appends a new
        ''' empty record and returns its index. The same staff code under two payroll codes gives
        ''' two records. An index stays valid only until Start_Next_Store replaces the list.
        ''' </summary>
        Public Function FindOrAddRecord(Staff As String, Code As String) As Integer
            Dim SelectedEmp As StaffRecord2
            For n = 0 To StaffRecords.Count - 1
                If StaffRecords(n).StaffCode = Staff AndAlso StaffRecords(n).PayrollCode = Code Then
                    FindOrAddRecord = n
                    Exit Function
                End If
            Next


            SelectedEmp = New StaffRecord2
            SelectedEmp.StaffCode = Staff
            SelectedEmp.PayrollCode = Code
            StaffRecords.Add(SelectedEmp)

            Return StaffRecords.Count - 1

        End Function

        ''' <summary>
        ''' Concatenates each record's rows in insertion order, each followed by CRLF, so non-empty
        ''' content ends with a line break and an empty list gives "".
        ''' </summary>
        Public Function BuildFileContent() As String
            Dim outB As String
            outB = ""
            For n = 0 To StaffRecords.Count() - 1

                outB = outB & StaffRecords(n).BuildLines(FileName, PeriodEnd) & vbCrLf
            Next
            Return outB
        End Function
    End Class

    Sub New()
        MyBase.New()


    End Sub


    ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Datapay"
        End Get
    End Property


    Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function


    Function Initialise(ByRef Form As System.Windows.Forms.Form _
                                  , ByVal Mappings As clGlobalSettings.MyobSettings _
                                  , ByRef inoutPreviousPath As String _
                                  , PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        ' Stored before any early return, so the period end is set however the folder is chosen.
        SystemDBData.PeriodEnd = PeriodEndDate

        ' A previous path that still exists is reused without asking, and the ByRef value is left
        ' as it is. A blank or missing path falls through to the dialog.
        If inoutPreviousPath <> "" Then
            If My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
                SystemDBData.FolderPath = inoutPreviousPath
                Return True
            End If
        End If

        With New FolderBrowserDialog
            .Description = "Select the directory where export files should be created"

            ' If the starting path can't be applied, the error is ignored and the dialog opens
            ' without it.
            Try
                .SelectedPath = inoutPreviousPath
            Catch

            End Try

            ' Only on OK is the chosen folder written back through the ByRef argument for the
            ' caller to keep. Cancelling returns False and leaves FolderPath unchanged.
            If .ShowDialog = DialogResult.OK Then
                inoutPreviousPath = .SelectedPath
                SystemDBData.FolderPath = .SelectedPath
                Initialise = True
            Else
                Initialise = False
            End If
        End With
    End Function


    ''' <summary>
    ''' Output happens only in Finish_Current_Store, so begin, commit and rollback do nothing here.
    ''' </summary>
    Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function


    Function Write_Timesheet(ByVal RegisteredLicensee As String _
                             , ByVal RegisteredStore As String _
                             , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                             , ByVal Mappings As clGlobalSettings.MyobSettings _
                             , ByVal StaffEnt As StaffListItem _
                             , ByVal payDetUse As PayDetails _
                             , ByVal Rate As Single _
                             , ByVal Multiplier As Single _
                             , ByVal FixedRate As Single _
                             , ByVal EmpRecID As String _
                             , ByVal PayrollCategory As String _
                             , ByVal timesheetDate As Date _
                             , ByVal Hours As Single _
                             , ByVal ColumnNameOrAlias As String _
                             , ByVal ColumnName As String _
                             , ByVal PayrollCodeFromBackEnd As String _
                             , ByVal Department As String _
                             , ByVal Allowance As String _
                             , ByVal Job1 As String _
                             , ByVal Job2 As String _
                             , ByVal ReallocatedFrom As String _
                             , ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        ' Non-payroll staff are accepted but skipped, so they never appear in the file.
        If StaffEnt.IsNonPayroll Then
            Return True
        End If


        Dim idx = SystemDBData.FindOrAddRecord(StaffEnt.Code, StaffEnt.ExternalPayrollCode)
        ' A code made only of spaces counts as blank. The caller gets False and an error naming
        ' the staff member, and no hours are added.
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "The staff member " & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " has a blank Datapay code"
            Return False
        Else
            ' Hours with the same category from every timesheet date add into one line. The date,
            ' rates, department, jobs and the other arguments don't affect the output.
            SystemDBData.StaffRecords(idx).AddHoursForCategory(PayrollCategory, Hours)
        End If

        Return True

    End Function


    Function Finish_Current_Store(ByVal SiteName As String _
                             , ByVal FullSiteName As String _
                             , ByVal RunningParallel As Boolean _
                             , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                             , ByVal Mappings As clGlobalSettings.MyobSettings _
                             , ByVal useSubmit As clSubmitted _
                             , ByVal Success As Boolean _
                             , ByVal ComparisonOnly As Boolean _
                             , ByVal Departments As clDepartments _
                             , ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance) _
                             , ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        ' The append flag is False, so an existing file with the same name is replaced rather than
        ' added to.
        Try
            ' The file name is the cleaned pay group name, a space, and the timesheet start date
            ' plus 13 days when fortnightly or 6 days otherwise. Example: a start on day 1 gives
            ' day 14 fortnightly, or day 7 weekly. ASCII encoding turns any non-ASCII character
            ' into "?".
            My.Computer.FileSystem.WriteAllText(SystemDBData.FolderPath & "\" & CleanName(SystemDBData.FileName) & " " & Format(useSubmit.TimeSheetStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "yyyy-MM-dd") & ".csv",
                                        SystemDBData.BuildFileContent, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' A failure while building or writing the content comes back through outError and
            ' False instead of being thrown.
            outError = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Removes every character the platform rejects in file names; for example, on Windows "Group
    ''' A/B" becomes "Group AB". Spaces are kept, and an empty result leaves the file name starting
    ''' with the space before the date.
    ''' </summary>
    Private Function CleanName(a As String) As String
        Dim invalid As Char() = System.IO.Path.GetInvalidFileNameChars()

        Dim i As Integer = 0
        Dim c As Char
        Do While i < invalid.Length
            c = invalid(i)
            a = a.Replace(c, "")
            i = i + 1
        Loop
        CleanName = a
    End Function


    Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True

    End Function


    ''' <summary>
    ''' Replacing the list drops whatever was gathered for the previous store, so each store's file
    ''' holds only its own staff. FileName set here becomes the base of the written file name once
    ''' cleaned.
    ''' </summary>
    Function Start_Next_Store(ByVal SiteName As String _
                             , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                             , ByVal Mappings As clGlobalSettings.MyobSettings _
                             , ByVal payUse As clGroups.clPayGroup _
                             , ByVal FileName As String _
                             , ByVal UserID As String _
                             , ByVal Password As String _
                             , ByVal IsWeekly As Boolean _
                             , ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' Must run before Finish_Current_Store for the store, since the file name is read from the
        ' batch there.
        SystemDBData.FileName = FileName
        SystemDBData.StaffRecords = New List(Of ExportBatch.StaffRecord2)
        Return True

    End Function


    ''' <summary>
    ''' Like the other Read_ members below, reports success without reading anything and leaves the
    ''' ByRef results untouched.
    ''' </summary>
    Function Read_Base_Hourly_Name(ByRef outResult As String _
                             , ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True

    End Function


    Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo _
                             , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                             , ByVal StartDate As System.DateTime _
                             , ByRef outResult As clDBTSInfo _
                             , ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True


    End Function


    Function Read_Jobs(ByRef outResult As List(Of String) _
                             , ByVal RunningParallel As Boolean _
                             , ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True

    End Function


    Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String) _
                             , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                             , ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True

    End Function


    Function Read_Staff_Details(ByVal BaseHourlyName As String _
                             , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                             , ByVal Mappings As clGlobalSettings.MyobSettings _
                             , ByRef outResult As clDBEmpInfo _
                             , ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True

    End Function


    ''' <summary>
    ''' Nothing to undo, since nothing is written before Finish_Current_Store.
    ''' </summary>
    Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String _
                            , ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub


    ''' <summary>
    ''' Staff details aren't exported, so only hours passed to Write_Timesheet reach the file.
    ''' </summary>
    Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry _
                             , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                             , ByVal Mappings As clGlobalSettings.MyobSettings _
                             , ByVal HoursInPayPeriod As Single _
                             , ByVal Rate As Single _
                             , ByVal SalaryItems As List(Of String) _
                             , ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True

    End Function


    ''' <summary>
    ''' Nothing remains to flush, because each store's file is written complete in
    ''' Finish_Current_Store.
    ''' </summary>
    Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub


    ''' <summary>
    ''' No department title, and mapping departments to codes is turned off.
    ''' </summary>
    Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""

    End Function


    Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False

    End Function


    ''' <summary>
    ''' Timesheet columns are mapped by a free-text earning alias that can differ per staff member.
    ''' Pluralised is left unchanged.
    ''' </summary>
    Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "Earning Alias"

    End Function


    ''' <summary>
    ''' Part-period runs get the "Administration" label, and full periods get "Datapay".
    ''' </summary>
    Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            CentralisedPayrollButtonText = "Administration"
        Else
            CentralisedPayrollButtonText = "Datapay"
        End If
    End Function


    Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Export: CSV File"
    End Function


    Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function


    Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form _
                             , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                             , ByVal Mappings As clGlobalSettings.MyobSettings _
                             , ByVal UserID As String _
                             , ByVal Password As String _
                             , ByVal SiteName As String _
                             , ByRef outPayCats As List(Of Xero.modXero.clsPayCat) _
                             , ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        ' Reports success but fills neither category list, which is consistent with
        ' AllowRefreshTimesheetColumnCodeList returning False.
        Return True

    End Function


    ''' <summary>
    ''' Returns an empty accrual title and leaves FreeText as the caller passed it.
    ''' </summary>
    Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""

    End Function


    Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False


    End Function


    ''' <summary>
    ''' Returns False and fills nothing, matching AllowRefreshAccrualsList, which turns accrual
    ''' refresh off.
    ''' </summary>
    Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form _
                             , ByVal PayrollFormat As modEnums.enmPayrollFormat _
                             , ByVal Mappings As clGlobalSettings.MyobSettings _
                             , ByVal SiteName As String _
                             , ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False

    End Function


    ''' <summary>
    ''' Returns False and leaves ChangeProgress untouched, so the caller keeps its own progress
    ''' handling.
    ''' </summary>
    Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress _
                                      , ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

End Class
End Namespace

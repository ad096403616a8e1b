' Exports timesheet hours to a delimited text file, one file per store, through the
' payroll-exporter interface. Initialise fixes the output folder, either reusing a remembered path
' or asking with a folder dialog. Start_Next_Store then clears the staff list, and each
' Write_Timesheet call checks the staff member and merges hours into the nested PayFocusExport
' model. Finish_Current_Store renders that model as text and writes the file. The PFDB instance is
' the state these calls share, so for each store they must run in that order; the other interface
' members only return fixed values.
Namespace WelroDex
Public Class clDB_PayFocus
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Export state for the current store. The constructor creates it, Start_Next_Store replaces
    ''' its staff list, and the OutputFolder set in Initialise carries over from store to store.
    ''' </summary>
    Private PFDB As PayFocusExport

    ''' <summary>
    ''' In-memory model of one store's export: a list of staff, each with merged timesheet lines,
    ''' turned into file text by STR.
    ''' </summary>
    Private Class PayFocusExport
        Public OutputFolder As String
        Public Staff As List(Of StaffTimesheet)
        Public PeriodEnd As Date
        Public Class StaffTimesheet
            Public Code As String
            Public ExternalPayrollCode As String
            Public FirstName As String
            Public Surname As String
            Public Lines As List(Of TimesheetLine)
            Public Class TimesheetLine
                Public PayCategory As String
                Public Job As String
                Public Hours As Single
                Public [Date] As Date
            End Class
            Public Sub New()
                Me.Lines = New List(Of TimesheetLine)
            End Sub
            ''' <summary>
            ''' Adds hours to the line whose category, job and date all match, or appends a new line
            ''' if none does. For example, 3.5 and then 4.25 hours for the same key leave one line
            ''' of 7.75. The date test compares the full Date value, so entries whose time parts
            ''' differ end up on separate lines.
            ''' </summary>
            Public Sub AddHours(ByVal PayrollCategory As String, ByVal Job As String, ByVal Hours As Single, ByVal PayDate As Date)
                For Counter As Integer = 0 To Me.Lines.Count - 1
                    If Me.Lines(Counter).PayCategory = PayrollCategory AndAlso Me.Lines(Counter).Job = Job AndAlso Me.Lines(Counter).Date = PayDate Then
                        Me.Lines(Counter).Hours += Hours
                        Exit Sub
                    End If
                Next
                Me.Lines.Add(New TimesheetLine With {.PayCategory = PayrollCategory, .Job = Job, .Hours = Hours, .[Date] = PayDate})
            End Sub
            ''' <summary>
            ''' Makes one text line per timesheet line. Each line repeats the surname, first name
            ''' and external code, then gives job, category, date and hours, with string-table text
            ''' between the fields. The date uses a string-table format. A record with no lines
            ''' gives an empty string. Hours are rounded to two places with Math.Round's default
            ''' round-half-to-even rule, so 7.333 becomes 7.33.
            ''' </summary>
            Public Function ToExportText() As String
                Dim RetVal As String = ""
                If Me.Lines.Count > 0 Then
                    For Counter As Integer = 0 To Me.Lines.Count - 1
                        RetVal = RetVal & Me.Surname & StringTable.StringTable.GetMessageText(12144) & Me.FirstName & StringTable.StringTable.GetMessageText(12144) & Me.ExternalPayrollCode & StringTable.StringTable.GetMessageText(12144) & Me.Lines(Counter).Job & StringTable.StringTable.GetMessageText(12144) & Me.Lines(Counter).PayCategory & StringTable.StringTable.GetMessageText(12144) & Me.Lines(Counter).Date.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(12144) & CStr(Math.Round(Me.Lines(Counter).Hours, 2))
                        ' The separator goes only between lines and never after the last one, so
                        ' STR can put its own separator between staff without leaving a blank
                        ' line.
                        If Counter <> Me.Lines.Count - 1 Then
                            RetVal &= StringTable.StringTable.GetMessageText(4824)
                        End If
                    Next
                End If
                Return RetVal
            End Function
        End Class
        ''' <summary>
        ''' Returns the index in Staff of the record that matches both Code and ExternalPayrollCode,
        ''' adding a new record at the end if none does. Names play no part in the match, so the
        ''' names first seen for a pair are the ones kept.
        ''' </summary>
        Public Function FindOrAddStaff(ByVal Code As String, ByVal ExternalPayrollCode As String, ByVal FirstName As String, ByVal Surname As String) As Integer
            For Counter As Integer = 0 To Me.Staff.Count - 1
                'Find in existing
                If Me.Staff(Counter).Code = Code AndAlso Me.Staff(Counter).ExternalPayrollCode = ExternalPayrollCode Then
                    Return Counter
                End If
            Next
            Dim PayRecord As New StaffTimesheet
            PayRecord.Code = Code
            PayRecord.ExternalPayrollCode = ExternalPayrollCode
            PayRecord.FirstName = FirstName
            PayRecord.Surname = Surname
            Me.Staff.Add(PayRecord)

            Return Me.Staff.Count - 1
        End Function
        ''' <summary>
        ''' Builds the whole file text: a leading string-table entry and a separator, then each
        ''' staff member's lines joined by that same separator, with none after the last. With no
        ''' staff, the result is just the leading entry and the separator.
        ''' </summary>
        Public Function STR() As String
            Dim RetVal As String = StringTable.StringTable.GetMessageText(1026286)
            RetVal &= StringTable.StringTable.GetMessageText(4824)
            For Counter As Integer = 0 To Me.Staff.Count - 1
                RetVal &= Me.Staff(Counter).ToExportText
                If Counter <> Me.Staff.Count - 1 Then
                    RetVal = RetVal & StringTable.StringTable.GetMessageText(4824)
                End If
            Next
            Return RetVal
        End Function
        Public Sub New()
            Me.Staff = New List(Of StaffTimesheet)
        End Sub
    End Class
    Public Sub New()
        PFDB = New PayFocusExport
    End Sub
    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "PayFocus"
        End Get
    End Property
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function
    Private ParentForm As Form
    ''' <summary>
    ''' Stores the period end and the owning form, then picks the output folder. A remembered path
    ''' that is not empty and still exists is used without asking. Otherwise a folder dialog opens,
    ''' and only an OK result writes the chosen path back into inoutPreviousPath and returns True.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        PFDB.PeriodEnd = PeriodEndDate
        ParentForm = Form

        If inoutPreviousPath <> "" AndAlso My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
            PFDB.OutputFolder = inoutPreviousPath
            Return True
        End If

        Using Chooser As New FolderBrowserDialog
            Chooser.Description = StringTable.StringTable.GetMessageText(159810)
            ' Setting the starting path is best effort. Any exception it raises is ignored so that
            ' the dialog still opens.
            Try
                Chooser.SelectedPath = inoutPreviousPath

            Catch ex As Exception
            End Try

            If Chooser.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Return False
            Else
                inoutPreviousPath = Chooser.SelectedPath
                PFDB.OutputFolder = Chooser.SelectedPath
                Return True
            End If
        End Using

    End Function
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function
    ''' <summary>
    ''' Takes one timesheet entry. Non-payroll staff are accepted with nothing recorded. Staff whose
    ''' external code is blank, or cannot be converted by CInt (including values outside Integer
    ''' range), fail with a message that names them. Of the many inputs, only the staff identity,
    ''' PayrollCategory, Job1, Hours and timesheetDate reach the export.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        If StaffEnt.IsNonPayroll = True Then
            Return True
        End If

        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "Staff Member """ & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & """ has no external code"
            Return False
        Else
            Dim Works As Boolean = True
            ' The conversion is only a test. Its result is thrown away, and the export uses the
            ' original code text.
            Try
                Dim CodeText As String = CStr(CInt(StaffEnt.ExternalPayrollCode))
            Catch
                Works = False
            End Try
            If Works = False Then
                outError = "Staff Member """ & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & """ has an external code, but it is not an integer"
                Return False
            End If
        End If
        ' Looking the staff member up first means repeated entries for the same person build up
        ' under one record rather than creating duplicates.
        Dim Iddx As Integer = PFDB.FindOrAddStaff(StaffEnt.Code, StaffEnt.ExternalPayrollCode, StaffEnt.FirstName, StaffEnt.Surname)
        PFDB.Staff(Iddx).AddHours(PayrollCategory, Job1, Hours, timesheetDate)
        Return True
    End Function
    ''' <summary>
    ''' Writes this store's model to a PayrollExport subfolder of OutputFolder. It creates that
    ''' subfolder if needed, replaces any file with the same name, and then tells the user the path.
    ''' Any exception while naming, writing or showing the message comes back in outError, and the
    ''' method returns False.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Try
            ' The name is the site plus the start date moved forward 13 days for fortnightly
            ' timesheets, otherwise 6 days.
            Dim FileName As String = RemoveInvalidFNChars(FullSiteName) & "_" & Format(useSubmit.TimeSheetStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "yyyy-MM-dd") & ".txt"
            My.Computer.FileSystem.CreateDirectory(PFDB.OutputFolder & "\PayrollExport")
            ' ASCII encoding turns characters outside that range, such as accented letters in
            ' names, into question marks in the file.
            My.Computer.FileSystem.WriteAllText(PFDB.OutputFolder & "\PayrollExport\" & FileName, PFDB.STR, False, System.Text.Encoding.ASCII)
            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, "Time sheets written to " & PFDB.OutputFolder & "\PayrollExport\" & FileName, MsgBoxStyle.OkOnly, Nothing)
        Catch ex As Exception
            outError = ex.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Removes every character the platform does not allow in file names, so "North/South" becomes
    ''' "NorthSouth". A name made only of such characters comes back empty.
    ''' </summary>
    Private Function RemoveInvalidFNChars(ByVal Value As String) As String
        For Each cha As Char In System.IO.Path.GetInvalidFileNameChars
            Value = Value.Replace(cha, "")
        Next
        Return Value
    End Function
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function
    ''' <summary>
    ''' Clears the staff list so each store's file holds only that store's hours; the output folder
    ''' is kept.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        PFDB.Staff = New List(Of PayFocusExport.StaffTimesheet)
        Return True
    End Function
    ''' <summary>
    ''' This member and the Read_ members below report success and leave their output arguments as
    ''' they were.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function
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
    ''' Nothing is rolled back here. Hours already collected stay in PFDB until the next
    ''' Start_Next_Store replaces the list.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function
    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub
    ''' <summary>
    ''' Lets the caller map departments to codes and gives that mapping the title "Class".
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Class"
    End Function
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function
    ''' <summary>
    ''' Allows free-text column mapping per staff member under the title "Account". Pluralised is
    ''' left unchanged.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "Account"
    End Function
    ''' <summary>
    ''' Both branches return the same text, so ForPartPeriod does not change the result.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim RetVal As String
        Select Case True
            Case ForPartPeriod
                RetVal = "Read Payroll File"
            Case Else
                RetVal = "Read Payroll File"
        End Select
        Return RetVal
    End Function
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "File"
    End Function
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of WelroDex.Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function
    ''' <summary>
    ''' Accrual refresh is switched off, and RefreshAccrualsList below reports failure if it is
    ''' called anyway.
    ''' </summary>
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function
    Public Function RefreshAccrualsList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function
    ''' <summary>
    ''' Returns False and does not set ChangeProgress.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function
End Class
End Namespace

' Builds one comma-separated timesheet file per store from hours passed in line by line during a
' payroll export. Initialise fixes the output folder, Start_Next_Store empties the group list,
' each Write_Timesheet call merges hours into a group keyed by staff code and payroll code, and
' Finish_Current_Store turns the groups into text and writes the file. The single ExportSession
' field o carries the folder, the period end date and the groups across all these calls. Many of
' the other interface members only return a fixed value.
Option Explicit On

Imports ObsaTo.Core

Namespace WelroDex
''' <summary>
''' Writes to a file rather than to a live payroll database, so the transaction members do nothing
''' and the file is written only in Finish_Current_Store.
''' </summary>
Public Class clDB_SmoothPay
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Holds the state of one export run: the folder from Initialise, and the groups, which are
    ''' rebuilt for each store.
    ''' </summary>
    Private Class ExportSession
        Public OutputPath As String
        Public TimesheetGroups As List(Of TimesheetGroup)
        Public PeriodEndDate As Date

        Public Sub New()
            TimesheetGroups = New List(Of TimesheetGroup)
        End Sub

        ''' <summary>
        ''' Scans the groups in order for one whose PayCategory equals Staff and whose PayCode
        ''' equals PayrollCode, and returns its index. A repeated pair gets the existing index, so
        ''' hours for the same staff member and code end up in one group.
        ''' </summary>
        Public Function FindOrAddGroup(ByVal Staff As String, ByVal PayrollCode As String) As Integer
            Dim i As Integer
            Dim tg As TimesheetGroup

            For i = 0 To TimesheetGroups.Count - 1
                If TimesheetGroups(i).PayCategory = Staff Then
                    If TimesheetGroups(i).PayCode = PayrollCode Then Return i
                End If
            Next

            ' No match was found, so the new group goes at the end and its index is Count - 1.
            tg = New TimesheetGroup
            tg.PayCategory = Staff
            tg.PayCode = PayrollCode
            TimesheetGroups.Add(tg)

            Return TimesheetGroups.Count - 1
        End Function

        ''' <summary>
        ''' Each group's text is preceded by the header row. A line break goes between groups but
        ''' not after the last one. With no groups the result is just the header and one line break.
        ''' </summary>
        Public Function BuildOutput() As String
            Dim s As String
            Dim i As Integer

            ' The header ends with a comma, as does every data row from ToCsv, so both have seven
            ' fields with an empty last field.
            s = "Code,Job,Hours,Rate,Department,Allowance,"
            s &= vbCrLf

            For i = 0 To TimesheetGroups.Count - 1
                s = s & TimesheetGroups(i).ToCsv()
                If i <> TimesheetGroups.Count - 1 Then s &= vbCrLf
            Next

            Return s
        End Function

        ''' <summary>
        ''' A group holds the lines for one staff member and payroll code. Its PayCode is written at
        ''' the start of every row it produces.
        ''' </summary>
        Public Class TimesheetGroup
            Public PayCategory As String
            Public PayCode As String
            Public Entries As List(Of TimesheetEntry)

            Public Sub New()
                Entries = New List(Of TimesheetEntry)
            End Sub

            ''' <summary>
            ''' Entries are merged by Job alone. A second call with the same Job only adds its
            ''' Hours, and the first call's Allowance, Department and Rate are kept. For example,
            ''' calls of 4 and 3.5 hours for Job "Ordinary" leave one entry of 7.5 hours.
            ''' </summary>
            Public Sub AddAmount(ByVal Job As String, ByVal Allowance As String,
                                 ByVal Department As String, ByVal Hours As Single,
                                 ByVal Rate As Single)
                Dim i As Integer

                For i = 0 To Entries.Count - 1
                    If Entries(i).Job = Job Then
                        Entries(i).Hours += Hours
                        Return
                    End If
                Next

                ' The constructor takes the rate as text, so the Single is converted with CStr
                ' here and back with CSng there.
                Entries.Add(New TimesheetEntry(Job, Allowance, Department, Hours, CStr(Rate)))
            End Sub

            ''' <summary>
            ''' Returns an empty string when the group has no entries. Otherwise it returns one row
            ''' per entry, joined by line breaks.
            ''' </summary>
            Public Function ToCsv() As String
                Dim s As String
                Dim i As Integer

                s = ""

                If Entries.Count > 0 Then
                    For i = 0 To Entries.Count - 1
                        ' Fields are PayCode, Job, Hours, Rate rounded to three places, Department
                        ' and Allowance. Write_Timesheet passes PayrollCategory as Job, Job1 as
                        ' Allowance and an empty Department. So code 12, category "Ordinary", 7.5
                        ' hours, rate 25.1234 and an empty Job1 give "12,Ordinary,7.5,25.123,,,".
                        ' CStr follows the current culture's number format.
                        s = s & PayCode & "," & Entries(i).Job & "," & CStr(Entries(i).Hours) & "," & CStr(Math.Round(Entries(i).Rate, 3)) & "," & Entries(i).Department & "," & Entries(i).Allowance & ","
                        If i <> Entries.Count - 1 Then s &= vbCrLf
                    Next
                End If

                Return s
            End Function

            Public Class TimesheetEntry
                Public Job As String
                Public Allowance As String
                Public Department As String
                Public Hours As Single
                Public Rate As Single

                Public Sub New(ByVal Job As String, ByVal Allowance As String,
                               ByVal Department As String, ByVal Hours As Single,
                               ByVal Rate As String)
                    Me.Job = Job
                    Me.Allowance = Allowance
                    Me.Department = Department
                    Me.Hours = Hours
                    Me.Rate = CSng(Rate)
                End Sub

            End Class

        End Class

    End Class

    ''' <summary>
    ''' Created once with this instance and shared by every interface call. Only the group list is
    ''' replaced per store.
    ''' </summary>
    Private o As New ExportSession

    ''' <summary>
    ''' Kept so the confirmation message in Finish_Current_Store has an owner form.
    ''' </summary>
    Private frmDB As Form

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "SmoothPay"
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' A previous path that still exists is used without asking, and the method returns True.
    ''' Otherwise the user picks a folder. Cancelling returns False. On OK the new folder is written
    ''' back through inoutPreviousPath so the caller can pass it next time.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings,
                               ByRef inoutPreviousPath As String,
                               ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        o.PeriodEndDate = PeriodEndDate

        frmDB = Form

        If inoutPreviousPath <> "" Then
            If My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
                o.OutputPath = inoutPreviousPath
                Return True
            End If
        End If

        With New FolderBrowserDialog
            .Description = "Select the folder to save the timesheet file in."

            ' Assigning SelectedPath sits in an empty Try so that an unusable previous path is
            ' ignored and the dialog still opens.
            Try
                .SelectedPath = inoutPreviousPath
            Catch
            End Try

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                inoutPreviousPath = .SelectedPath
                o.OutputPath = .SelectedPath
            Else
                Return False
            End If
        End With

        Initialise = True
    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Records one timesheet line into the session. Non-payroll staff are skipped but still count
    ''' as success. A blank or non-numeric external payroll code stops the export with a message
    ''' naming the staff member.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                    ByVal Mappings As clGlobalSettings.MyobSettings,
                                    ByVal StaffEnt As StaffListItem, payDetUse As PayDetails,
                                    ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single,
                                    ByVal EmpRecID As String,
                                    ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single,
                                    ByVal ColumnNameOrAlias As String, ByVal ColumnName As String,
                                    ByVal PayrollCodeFromBackEnd As String, ByVal Department As String,
                                    ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String,
                                    ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim i As Integer
        Dim bOK As Boolean

        Write_Timesheet = False

        If StaffEnt.IsNonPayroll Then Return True

        ' Trim makes a code of only spaces count as blank.
        If Trim(StaffEnt.ExternalPayrollCode) = "" Then
            outError = "Payroll Code for " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " needs to be specified."
            Return False
        End If

        ' The conversion only checks that the code converts with CInt. The value put in i is
        ' overwritten below, and the group stores the code text as given.
        Try
            i = CInt(StaffEnt.ExternalPayrollCode)
            bOK = True
        Catch
            bOK = False
        End Try
        If bOK = False Then
            outError = "Payroll Code for " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " needs to be a whole number."
            Return False
        End If

        ' Groups are keyed by the staff member's Code plus the external payroll code.
        i = o.FindOrAddGroup(StaffEnt.Code, StaffEnt.ExternalPayrollCode)

        ' Only PayrollCategory, Job1, Hours and Rate reach the file. Department is always passed
        ' empty here.
        o.TimesheetGroups(i).AddAmount(PayrollCategory, Job1, "", Hours, Rate)

        Return True
    End Function

    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String,
                                         ByVal RunningParallel As Boolean,
                                         ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                         ByVal Mappings As clGlobalSettings.MyobSettings,
                                         ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean,
                                         ByVal Departments As clDepartments,
                                         ByVal Allowances As APIDictionaryList(Of String, Allowance),
                                         ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Dim sWrite As String

        ' The file name is the cleaned site name, two spaces, the end date and ".csv". Weekly adds
        ' 6 days to the start and fortnightly adds 13, so a start on the 1st gives the 7th or the
        ' 14th.
        sWrite = o.OutputPath & "\" & RemoveInvalidFileNameChars(FullSiteName) & "  " & Format(useSubmit.TimeSheetStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "yyyy-MM-dd") & ".csv"

        ' ASCII encoding, with append set to False, so an existing file with the same name is
        ' replaced. A write failure puts the exception message in outError and returns False
        ' before any confirmation is shown.
        Try
            My.Computer.FileSystem.WriteAllText(sWrite,
                                                o.BuildOutput(), False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            outError = ex.Message
            Return False
        End Try

        ' Reached only after a successful write. The groups stay in memory until Start_Next_Store
        ' replaces them.
        MessageDialogs.MessageBoxCompat.ShowMessage(frmDB, "Timesheet written to " & sWrite, MsgBoxStyle.OkOnly, Nothing)

        Finish_Current_Store = True
    End Function

    ''' <summary>
    ''' Strips every character that Path.GetInvalidFileNameChars reports, so "North/South" becomes
    ''' "NorthSouth". Nothing gives an empty string, and then the file name begins with the two
    ''' spaces.
    ''' </summary>
    Private Function RemoveInvalidFileNameChars(ByVal s As String) As String
        If s Is Nothing Then Return ""

        For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
            s = s.Replace(CStr(c), "")
        Next

        Return s
    End Function

    ''' <summary>
    ''' There is nothing to commit because the file was already written in Finish_Current_Store.
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                     ByVal Mappings As clGlobalSettings.MyobSettings,
                                     ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String,
                                     Password As String, ByVal IsWeekly As Boolean,
                                     ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' A fresh list makes each store's file hold only that store's hours. OutputPath and
        ' PeriodEndDate carry over from Initialise.
        o.TimesheetGroups = New List(Of ExportSession.TimesheetGroup)
        Return True
    End Function

    ''' <summary>
    ''' Succeeds without setting outResult, so the caller gets back whatever it passed in. The same
    ''' holds for the other Read members below.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo,
                                            ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                            ByVal StartDate As Date,
                                            ByRef outResult As clDBTSInfo,
                                            ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String),
                                           ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                           ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String,
                                       ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                       ByVal Mappings As clGlobalSettings.MyobSettings,
                                       ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Nothing has been written before Finish_Current_Store, so there is nothing to undo. Any
    ''' recorded groups remain until the next Start_Next_Store.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
        Return
    End Sub

    ''' <summary>
    ''' Staff records are not exported by this target. The call only reports success.
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry,
                                       ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                       ByVal Mappings As clGlobalSettings.MyobSettings,
                                       ByVal HoursInPayPeriod As Single, ByVal Rate As Single,
                                       ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
        Return
    End Sub

    ''' <summary>
    ''' Turns off mapping departments to codes and gives no title.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Lets the payroll code column be typed freely and mapped per staff member. Pluralised is left
    ''' as the caller passed it.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "Payroll Code"
    End Function

    ''' <summary>
    ''' Both branches return the same text, so ForPartPeriod makes no difference to the result.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod Then
            Return "Centralised Payroll"
        Else
            Return "Centralised Payroll"
        End If
    End Function

    ''' <summary>
    ''' Returns the extension that Finish_Current_Store also appends to the file name.
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "csv"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' Succeeds without filling outPayCats or outTrackCats.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form,
                                                   ByVal PayrollFormat As modEnums.enmPayrollFormat,
                                                   ByVal Mappings As clGlobalSettings.MyobSettings,
                                                   ByVal UserID As String, ByVal Password As String,
                                                   ByVal SiteName As String,
                                                   ByRef outPayCats As List(Of Xero.modXero.clsPayCat),
                                                   ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean _
            Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    ''' <summary>
    ''' Returns an empty title and leaves FreeText unchanged.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Returns False and leaves outAccruals untouched, consistent with AllowRefreshAccrualsList
    ''' returning False.
    ''' </summary>
    Public Function RefreshAccrualsList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Returns False and does not touch ChangeProgress.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

End Class
End Namespace

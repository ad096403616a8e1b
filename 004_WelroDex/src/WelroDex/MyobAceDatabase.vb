' Exports timesheet hours to a tab-separated text file named Export.txt in a folder the user
' picks, implementing the payroll exporter interface with most other members returning fixed
' answers or doing nothing. Initialise picks the folder and resets the file flag, and
' Start_Next_Store clears the per-store staff groups. Each Write_Timesheet call finds or adds a
' group for the staff member and adds or merges a line into it. Finish_Current_Store turns the
' groups into text and writes or appends it to the file. The private ExportState, created once in
' the constructor, holds the folder, the groups and whether the file has been started.
Option Strict On
Option Explicit On
Option Infer Off

Namespace WelroDex
Public Class MyobAceDatabase
    Implements PayrollExporter.IAppInfo
    Public Sub New()
        d = New ExportState
    End Sub

    ''' <summary>
    ''' Shared by every call. Groups is replaced for each store, while OutputFolder and FileStarted
    ''' persist across stores until Initialise runs again.
    ''' </summary>
    Private d As ExportState
    ''' <summary>
    ''' Owner window for the success message shown in Finish_Current_Store; only Initialise sets it.
    ''' </summary>
    Private parentform As Form

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "BridaTo Import File"
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    Public Function Initialise(ByRef Form As Form, _
                               ByVal Mappings As clGlobalSettings.MyobSettings, _
                               ByRef inoutPreviousPath As String, _
                               PeriodEndDate As Date _
                               ) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        Me.parentform = Form

        ' The folder dialog appears only when no previous folder is given or that folder no longer
        ' exists, so a valid saved folder is reused without asking. The chosen path is written
        ' back through the ByRef argument.
        If inoutPreviousPath = "" OrElse Not My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
            Dim ofd As New FolderBrowserDialog
            With ofd
                .Description = "Select the location of the BridaTo Import File location"
                ' Any exception from setting SelectedPath is ignored, so the dialog still opens
                ' with its default location.
                Try
                    .SelectedPath = inoutPreviousPath
                Catch
                End Try

                ' Cancelling returns False and leaves the output folder and the file flag
                ' unchanged.
                If .ShowDialog <> Windows.Forms.DialogResult.OK Then Return False
                inoutPreviousPath = .SelectedPath
            End With
        End If
        d.OutputFolder = inoutPreviousPath
        ' Resetting the flag makes the first store written after initialising overwrite any old
        ' Export.txt.
        d.FileStarted = False

        Return True
    End Function


    Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, _
                            ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                             ByVal Mappings As clGlobalSettings.MyobSettings, _
                             ByVal StaffEnt As ObsaTo.Core.StaffListItem, _
                             ByVal payDetUse As ObsaTo.Core.PayDetails, _
                             ByVal Rate As Single, _
                             ByVal Multiplier As Single, _
                             ByVal FixedRate As Single, _
                             ByVal EmpRecID As String, _
                             ByVal PayrollCategory As String, _
                             ByVal timesheetDate As Date, _
                             ByVal Hours As Single, _
                             ColumnNameOrAlias As String, _
                             ColumnName As String, _
                             PayrollCodeFromBackEnd As String, _
                             Department As String, _
                             Allowance As String, Job1 As String, Job2 As String, _
                             ReallocatedFrom As String, _
                             ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        ' Non-payroll staff are reported as success with nothing recorded.
        If StaffEnt.IsNonPayroll Then Return True

        ' A blank or whitespace-only external payroll code fails the call with a message naming
        ' the staff member, because every output line begins with that code.
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "No payroll code has been set for " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & ", so their hours could not be exported"
            Return False
        End If

        ' Hours are grouped per staff code and payroll code pair, so a second timesheet for the
        ' same staff member lands in the same group. Of the many parameters, only the category,
        ' first job, rate, hours and date reach the output.
        Dim ix As Integer = d.FindOrAddGroup(StaffEnt.Code, StaffEnt.ExternalPayrollCode, StaffEnt.FirstName, StaffEnt.Surname)
        d.Groups(ix).AddOrMergeEntry(PayrollCategory, Job1, Rate, Hours, timesheetDate)
        Return True
    End Function

    Public Function Finish_Current_Store(ByVal SiteName As String, _
                                         ByVal FullSiteName As String, _
                                         ByVal RunningParallel As Boolean, _
                                         ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                        ByVal Mappings As clGlobalSettings.MyobSettings, _
                                         ByVal useSubmit As clSubmitted, _
                                         ByVal Success As Boolean, _
                                         ByVal ComparisonOnly As Boolean, _
                                         Departments As clDepartments, _
                                         Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), _
                                         ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        Dim Result As Boolean
        Try


            Dim FileName As String = "Export.txt"

            ' The first store with lines replaces any existing Export.txt; later stores in the
            ' same export are appended to it, so every store's lines remain. ASCII
            ' encoding turns characters outside ASCII into "?".
            Dim ExportText As String = d.BuildExportText(Mappings)
            ' The separating line break goes in front only when appending to a file already
            ' started, so the file never begins with a blank line.
            If d.FileStarted AndAlso ExportText <> "" Then ExportText = vbNewLine & ExportText
            My.Computer.FileSystem.WriteAllText(d.OutputFolder & "\" & FileName, ExportText, d.FileStarted, System.Text.Encoding.ASCII)
            ' A store with no lines leaves the flag unchanged. If nothing has been written yet,
            ' the next store with lines still overwrites the file.
            If ExportText <> "" Then d.FileStarted = True
            ' The message is shown for every store, including stores that wrote no lines.
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(parentform, "File successfully created as " & d.OutputFolder & "\" & FileName, MsgBoxStyle.OkOnly, Nothing)

            Result = True

        Catch ex As Exception
            outError = ex.Message
            Return False
        End Try

        Return Result
    End Function

    Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Function Start_Next_Store(ByVal SiteName As String, _
                              ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                             ByVal Mappings As clGlobalSettings.MyobSettings, _
                               ByVal payUse As clGroups.clPayGroup, _
                               ByVal FileName As String, ByVal UserID As String, ByVal Password As String, _
                               ByVal IsWeekly As Boolean, _
                               ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store


        ' Groups are cleared so each store's text holds only its own staff. OutputFolder and
        ' FileStarted are left alone, which lets Finish_Current_Store append later stores to the
        ' same file.
        d.Groups = New List(Of ExportState.SiteGroup)
        Return True

    End Function

    ''' <summary>
    ''' Returns True without assigning outResult, so the caller's ByRef variable keeps whatever
    ''' value it passed in; the read methods below behave the same way.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, _
                                            ByVal PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, _
                                             ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function


    Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, _
                                        ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                        ByVal Mappings As clGlobalSettings.MyobSettings, _
                                        ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Does nothing, so lines already written by Finish_Current_Store stay in the file.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    End Sub

    Public Function Write_Staff_Record( _
        ByVal EmpInf As clDBEmpInfo.Entry, _
        ByVal PayrollFormat As modEnums.enmPayrollFormat, _
        ByVal Mappings As clGlobalSettings.MyobSettings, _
        ByVal HoursInPayPeriod As Single, _
        ByVal Rate As Single, ByVal SalaryItems As List(Of String), _
        ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub


    ''' <summary>
    ''' Reports that departments cannot be mapped to codes and gives an empty title.
    ''' </summary>
    Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function


    Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Sets the ByRef flags to allow per-staff mapping and free-text entry; Pluralised is left
    ''' unchanged.
    ''' </summary>
    Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "Description for uploaded payroll Category field"
    End Function

    Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim Result As String
        If ForPartPeriod Then
            Result = "Export Part Pay To MYOB Payroll"
        Else
            Result = "Export Full Pay To MYOB Payroll"
        End If
        Return Result
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "MYOB Payroll"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        'We don't for this so we don't need to respond
        Return False
    End Function

    Private Class ExportState
        Public OutputFolder As String
        Public Groups As List(Of SiteGroup)
        Public FileStarted As Boolean

        Public Sub New()
            Groups = New List(Of SiteGroup)
        End Sub

        ''' <summary>
        ''' A linear search matches both the staff code and the payroll code, so a staff member
        ''' whose payroll code differs between calls gets a second group. New groups go at the end,
        ''' so output follows the order in which staff were first seen.
        ''' </summary>
        Public Function FindOrAddGroup(ByVal StaffCode As String, ByVal PayrollCode As String, ByVal FirstName As String, ByVal Surname As String) As Integer
            Dim NewStaffIndex As Integer
            For i As Integer = 0 To Groups.Count - 1
                If Groups(i).Name = StaffCode AndAlso Groups(i).PayrollCode = PayrollCode Then Return i
            Next

            Dim AR As New SiteGroup
            With AR
                .Name = StaffCode
                .PayrollCode = PayrollCode
                ' Category and Title receive the first name and surname; nothing in this file
                ' reads them.
                .Category = FirstName
                .Title = Surname
            End With
            Groups.Add(AR)
            NewStaffIndex = Groups.Count - 1
            Return NewStaffIndex

        End Function


        ''' <summary>
        ''' Joins the group texts with a line break between groups and none after the last. For
        ''' example, groups giving "A" and "B" produce "A", a line break, then "B".
        ''' </summary>
        Public Function BuildExportText(ByVal Mappings As clGlobalSettings.MyobSettings) As String
            Dim Result As String = ""

            For i As Integer = 0 To Groups.Count - 1
                Result &= Groups(i).BuildGroupText(Mappings)
                If i <> Groups.Count - 1 Then Result &= vbNewLine
            Next
            Return Result

        End Function

        ''' <summary>
        ''' Holds one staff member's lines for the current store. Name holds the staff code and is
        ''' used only for matching, while PayrollCode follows the record letter on every output
        ''' line.
        ''' </summary>
        Public Class SiteGroup
            Public Name As String
            Public PayrollCode As String
            Public Category As String
            Public Title As String


            Public Entries As List(Of TimesheetLine)

            ''' <summary>
            ''' Lines merge when both the job and the payroll category match. The hours add up and
            ''' EndDate takes this call's date, while the rate from the first call is kept even if
            ''' later rates differ. For example, 4 hours then 3.5 hours on the same category and job
            ''' give one line of 7.5 hours.
            ''' </summary>
            Public Sub AddOrMergeEntry(ByVal PayrollCategory As String, ByVal Job1 As String, ByVal Rate As Single, ByVal Hours As Single, ByVal TimesheetDate As Date)
                For i As Integer = 0 To Entries.Count - 1
                    If Entries(i).Label = Job1 AndAlso Entries(i).Code = PayrollCategory Then
                        Entries(i).Hours += Hours
                        Entries(i).EndDate = TimesheetDate
                        Exit Sub
                    End If
                Next

                ' A new line starts and ends on its own date.
                Entries.Add(New TimesheetLine(PayrollCategory, Job1, Rate, Hours, TimesheetDate, TimesheetDate))

            End Sub

            Public Sub New()
                Entries = New List(Of TimesheetLine)
            End Sub


            Public Function BuildGroupText(ByVal Mappings As clGlobalSettings.MyobSettings) As String
                Dim Result As String = ""

                Dim PayrollCodeToUse As String
                Dim LineType As String

                'Just in case
                If Entries.Count <= 0 Then Return Result

                For r As Integer = 0 To Entries.Count - 1

                    ' Line breaks go only between lines, so the group text has no trailing break.
                    ' A line whose type matches no case adds nothing after its break.
                    If Result <> "" Then Result &= vbNewLine

                    PayrollCodeToUse = Entries(r).Code
                    LineType = ""

                    ' A category such as "AL~ANNUAL" splits into line type "AL" and code "ANNUAL".
                    ' With more than one tilde, only the first two parts are used. A category
                    ' without a tilde keeps the whole text as its code with an empty type.
                    If Entries(r).Code.Contains("~") Then
                        LineType = Entries(r).Code.Split("~"c)(0)
                        PayrollCodeToUse = Entries(r).Code.Split("~"c)(1)
                    End If

                    ' The line type picks the record letter placed before the payroll code. For
                    ' example, payroll code E01 with type AL gives a line starting "LE01".
                    Select Case LineType
                        Case ""
                            ' Plain categories write the hours and rate as an H record. When
                            ' hourly rates are not to be updated, they write the hours and the job
                            ' as a J record instead. For example, PayrollCode E01 with category
                            ' Base, 7.5 hours at 25 gives "HE01", tab, "Base", tab, "7.5", tab,
                            ' "25". The & operator formats the numbers using the current culture.
                            If Not Mappings.DoNotUpdateHourlyRates Then
                                Result &= "H" & PayrollCode & vbTab & PayrollCodeToUse & vbTab & Entries(r).Hours & vbTab & Entries(r).Rate
                            Else
                                Result &= "J" & PayrollCode & vbTab & PayrollCodeToUse & vbTab & Entries(r).Hours & vbTab & Entries(r).Label
                            End If
                        Case "AL", "ALW"
                            Result &= "L" & PayrollCode & vbTab & PayrollCodeToUse & vbTab & Entries(r).Hours
                        Case "SAL"
                            ' Salary, overtime, leave and deduction records write only the hours
                            ' in a fixed column, and the code after the tilde is dropped.
                            Result &= "S" & PayrollCode & vbTab & vbTab & Entries(r).Hours & vbTab & vbTab & vbTab & "Y"
                        Case "OT"
                            Result &= "O" & PayrollCode & vbTab & vbTab & Entries(r).Hours & vbTab & vbTab & vbTab & vbTab
                        Case "LV"
                            Result &= "V" & PayrollCode & vbTab & vbTab & Entries(r).Hours & vbTab & vbTab & vbTab & vbTab
                        Case "DED"
                            Result &= "D" & PayrollCode & vbTab & vbTab & Entries(r).Hours & vbTab & vbTab & vbTab & vbTab
                        Case "RT"
                            ' The RT record puts the hours in the seventh field and the rate in
                            ' the eighth. The rate field is left empty when hourly rates are not
                            ' updated.
                            Result &= "R" & PayrollCode & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & Entries(r).Hours & vbTab & If(Mappings.DoNotUpdateHourlyRates, "", CStr(Entries(r).Rate))
                    End Select

                Next

                Return Result

            End Function

            ''' <summary>
            ''' One merged output line. Code is the raw category including any prefix, and Label is
            ''' the first job. StartDate and EndDate are stored but never written to the file.
            ''' </summary>
            Public Class TimesheetLine
                Public Code As String
                Public Label As String
                Public Rate As Single
                Public Hours As Single
                Public StartDate As Date
                Public EndDate As Date

                Public Sub New(ByVal PayrollCategory As String, ByVal Job As String, ByVal LineRate As Single, ByVal LineHours As Single, ByVal FromDate As Date, ByVal ToDate As Date)
                    Code = PayrollCategory
                    Label = Job
                    Rate = LineRate
                    Hours = LineHours
                    StartDate = FromDate
                    EndDate = ToDate
                End Sub
            End Class


        End Class

    End Class

End Class
End Namespace

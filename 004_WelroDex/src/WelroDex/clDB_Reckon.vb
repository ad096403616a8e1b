' Exports timesheet hours as a text file written into a folder, not through a direct connection.
' Initialise fixes the output folder and the period end, Start_Next_Store resets the buffer for a
' site, Write_Timesheet files each timesheet line under a batch for its staff code and external
' payroll code, and Finish_Current_Store renders every batch and appends it to a file named from
' the site and period end. All state lives in the one ExportSession held by moComData, so for each
' site Start_Next_Store must run before the writes and Finish_Current_Store after them. Most other
' interface members only report success or fixed values.
Namespace WelroDex
Public Class clDB_Reckon
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Shared session state. FilePath and PeriodEndDate are set once in Initialise and kept across
    ''' sites, while Stores and SiteName are replaced for each site.
    ''' </summary>
    Private moComData As New ExportSession

    ''' <summary>
    ''' Buffers one export run: the output folder, the period end, the current site name and the
    ''' batches collected until that site's file is written.
    ''' </summary>
    Private Class ExportSession

        ''' <summary>
        ''' Groups the entries for one Key and Label pair so their lines come out together in the
        ''' file.
        ''' </summary>
        Public Class StoreBatch

            Public Class TimesheetEntry
                Public ItemName As String
                Public EntryDate As Date
                Public Category As String
                Public Hours As Single

                Public Sub New(ItemName As String, EntryDate As String, Category As String, Hours As Single)
                    Me.ItemName = ItemName
                    ' CDate parses using the current culture. Write_Timesheet passes CStr of a
                    ' Date, so the round trip depends on both conversions using the same culture,
                    ' and text that cannot be parsed throws InvalidCastException.
                    Me.EntryDate = CDate(EntryDate)
                    Me.Category = Category
                    Me.Hours = Hours
                End Sub
            End Class

            Public Key As String
            Public Label As String
            Public Entries As New List(Of TimesheetEntry)

            ''' <summary>
            ''' Builds one line per entry from the site name, Label, item name, the entry date
            ''' twice, category and hours, with separators taken from the message table. A batch
            ''' whose entries all have zero hours returns an empty string.
            ''' </summary>
            Public Function BuildEntryText(SiteName As String) As String

                Dim Result As String = ""

                For Ctr As Integer = 0 To Entries.Count - 1
                    With Entries(Ctr)
                        ' Only exactly zero is skipped, so negative hours are still written.
                        If .Hours <> 0 Then
                            ' The same date is written into two adjacent fields with the same
                            ' format. A different table entry separates the second date from the
                            ' category. CStr on Hours follows the machine's locale, so 7.5 may
                            ' come out as "7,5".
                            Result = Result & SiteName & StringTable.StringTable.GetMessageText(21468) & Label & StringTable.StringTable.GetMessageText(21468) &
                                .ItemName & StringTable.StringTable.GetMessageText(21468) &
                                Format(.EntryDate, StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(21468) &
                                Format(.EntryDate, StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(134440) &
                                .Category & StringTable.StringTable.GetMessageText(21468) & CStr(.Hours) & StringTable.StringTable.GetMessageText(1055348)
                        End If
                    End With
                Next Ctr

                Return Result

            End Function

        End Class

        Public FilePath As String
        Public Stores As New List(Of StoreBatch)
        Public PeriodEndDate As Date
        Public SiteName As String

        ''' <summary>
        ''' Searches linearly for a batch that matches both Key and Label, and otherwise appends a
        ''' new batch and returns its index. For example, with Stores holding (A,P1), the call
        ''' (A,P2) adds index 1 and the call (A,P1) returns 0. VB's = treats Nothing and "" as
        ''' equal, so a missing payroll code shares a batch with an empty one.
        ''' </summary>
        Public Function FindOrAddStore(StaffCode As String, PayrollCode As String) As Integer

            For Ctr As Integer = 0 To Stores.Count - 1
                If Stores(Ctr).Key = StaffCode Then
                    If Stores(Ctr).Label = PayrollCode Then
                        Return Ctr
                    End If
                End If
            Next Ctr

            Dim NewStore As New StoreBatch
            NewStore.Key = StaffCode
            NewStore.Label = PayrollCode
            Stores.Add(NewStore)

            ' The new batch is always last, so Count - 1 is its index.
            Return Stores.Count - 1

        End Function

        ''' <summary>
        ''' Joins the text of each batch in insertion order, each followed by a table string. A
        ''' batch with no nonzero entries still adds that trailing string, and an empty Stores
        ''' yields "".
        ''' </summary>
        Public Function BuildFileContent() As String

            Dim Result As String = ""

            For Ctr As Integer = 0 To Stores.Count - 1
                Result = Result & Stores(Ctr).BuildEntryText(SiteName) & StringTable.StringTable.GetMessageText(4824)
            Next Ctr

            Return Result

        End Function

    End Class

    ''' <summary>
    ''' Also shown in the folder prompt built by Initialise.
    ''' </summary>
    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Stream 4"
        End Get
    End Property

    ''' <summary>
    ''' False means the output goes through the file written in Finish_Current_Store.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        ' Set before any early exit, so the period end used in the file name is always this call's
        ' value.
        moComData.PeriodEndDate = PeriodEndDate

        ' A previous folder that still exists is reused without prompting, and local options are
        ' then left unchanged.
        If inoutPreviousPath <> "" Then

            If My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) = True Then

                moComData.FilePath = inoutPreviousPath

                Initialise = True
                Exit Function

            End If

        End If

        Dim odlg As New FolderBrowserDialog
        With odlg
            .Description = "Locate the data file for the current " & App_Title & " Pay Period" & vbCrLf & vbCrLf &
                "BridaTo will export a file in this folder." & vbCrLf &
                "Stream 4 will strip out in this folder each time it imports." & vbCrLf &
                "If Stream 4 is not re-importing from this folder each time, then check the BridaTo Control Panel is pointing to the correct folder."

            ' Any exception from assigning the previous path is swallowed, so the dialog opens at
            ' its default folder instead.
            Try
                .SelectedPath = inoutPreviousPath
            Catch
            End Try

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Passed back to the caller so the next call can skip the prompt.
                inoutPreviousPath = .SelectedPath
            Else
                ' On cancel, FilePath keeps whatever value it had before.
                Initialise = False
                Exit Function
            End If

        End With

        moComData.FilePath = odlg.SelectedPath

        ' The local options are read, one field is changed and they are written back, which saves
        ' the chosen folder as the timesheet output path.
        ReadLocOpts(Form, "", "")

        LocOpts.Control.TSOutputPath = odlg.SelectedPath

        WriteLocOpts(Form)

        Initialise = True

    End Function

    ''' <summary>
    ''' Nothing to open, because output is only written when each site finishes.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction

        Begin_Transaction = True

    End Function

    ''' <summary>
    ''' Uses only the staff code, external payroll code, category, date and hours; the other
    ''' arguments are ignored. A category starting with "1-" or "W-" loses the prefix and gets its
    ''' own item-name text, so "W-OT" is stored as category "OT" with the second item name. Any
    ''' other category is kept whole with the third item name. The prefix check is case-sensitive.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single,
                                    FixedRate As Single, EmpRecID As String, PayrollCategory As String, timesheetDate As Date,
                                    Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String,
                                    Job1 As String, Job2 As String, ReallocatedFrom As String,
                                    ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        Dim EmpName As String

        Dim intEmp As Integer = moComData.FindOrAddStore(StaffEnt.Code, StaffEnt.ExternalPayrollCode)

        If PayrollCategory.StartsWith("1-") = True Then
            PayrollCategory = PayrollCategory.Substring(2)
            EmpName = StringTable.StringTable.GetMessageText(164410)
        ElseIf PayrollCategory.StartsWith("W-") = True Then
            PayrollCategory = PayrollCategory.Substring(2)
            EmpName = StringTable.StringTable.GetMessageText(164432)
        Else
            EmpName = StringTable.StringTable.GetMessageText(164454)
        End If

        ' The date is turned into a string here and parsed back in the entry constructor.
        moComData.Stores(intEmp).Entries.Add(New ExportSession.StoreBatch.TimesheetEntry(EmpName, CStr(timesheetDate), PayrollCategory, Hours))

        Return True

    End Function

    ''' <summary>
    ''' Ignores its SiteName and Success arguments. The file is named from FilePath, the cleaned
    ''' site name recorded by Start_Next_Store and the formatted period end, so it is written
    ''' whenever this is called. Stores is not cleared here.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings,
                                         useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean,
                                         Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance),
                                         ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        ' Append mode adds to an existing file with the same name instead of replacing it, so
        ' repeated runs for one site and period add to that file. ASCII encoding turns non-ASCII
        ' characters into '?'. Any exception, including one from a Nothing site name, becomes
        ' outError and a False result.
        Try

            'Write out the new records
            My.Computer.FileSystem.WriteAllText(moComData.FilePath & StringTable.StringTable.GetMessageText(17466) & StripOutInvalidCharacters(moComData.SiteName) &
                    StringTable.StringTable.GetMessageText(4832) & Format(moComData.PeriodEndDate, StringTable.StringTable.GetMessageText(12760)) &
                    StringTable.StringTable.GetMessageText(26154), moComData.BuildFileContent(), True, System.Text.Encoding.ASCII)

        Catch ex As Exception

            outError = ex.Message

            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Deletes every character the platform forbids in file names, so "North/Side" becomes
    ''' "NorthSide". The result may be empty.
    ''' </summary>
    Private Function StripOutInvalidCharacters(Value As String) As String

        Dim lpInvalid As Char() = IO.Path.GetInvalidFileNameChars()

        For Ctr As Integer = 0 To lpInvalid.Length - 1

            Value = Value.Replace(CStr(lpInvalid(Ctr)), "")

        Next Ctr

        Return Value

    End Function


    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction

        'Don't think we need to do anything here
        Return True

    End Function

    ''' <summary>
    ''' The FileName argument, not SiteName, becomes the site name used in every line and in the
    ''' file name.
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings,
                                     payUse As clGroups.clPayGroup,
                                     FileName As String, UserID As String, Password As String, IsWeekly As Boolean,
                                     ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

        'Record name of site and create a list for it to populate timesheet into
        moComData.SiteName = FileName
        ' A new list drops the previous site's batches. Without it, those entries would be written
        ' again into the next site's file.
        moComData.Stores = New List(Of ExportSession.StoreBatch)

        Return True

    End Function

    ''' <summary>
    ''' This and the read methods below return True without setting their output arguments.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name

        Return True

    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

        Return True

    End Function

    Public Function Read_Jobs(ByRef outResult As System.Collections.Generic.List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

        Return True

    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items

        Return True

    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details

        Return True

    End Function

    ''' <summary>
    ''' Does nothing, so batches buffered for the site stay until the next Start_Next_Store replaces
    ''' them.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record

        Return True

    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' Turns off mapping departments to codes.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Allows column codes to be mapped per staff member and entered as free text.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "BridaTo Rate"
    End Function

    ''' <summary>
    ''' Returns "New Timesheet" for a part period and "Full Timesheet" otherwise.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText

        CentralisedPayrollButtonText = "Full Timesheet"
        If ForPartPeriod = True Then
            CentralisedPayrollButtonText = "New Timesheet"
        End If

    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "localhost"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings,
                                                   ByVal UserID As String, ByVal Password As String, ByVal SiteName As String,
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

    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' False means this exporter does not drive the progress display itself.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally

        Return False

    End Function

End Class
End Namespace

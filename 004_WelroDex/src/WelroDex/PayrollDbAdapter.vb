' Gathers timesheet hours in memory during an export run and writes them as one ASCII text file
' for a payroll import. Initialise must run first: it records the period end and picks the output
' path, either from a remembered folder or through a save dialog. Each Write_Timesheet call checks
' the staff member's external payroll code and adds hours to an EmployeeRecord in the shared
' ExportSession, grouped by job and earnings code. Finalise then renders the session as one header
' line plus one row per job group and writes the file. Most other IAppInfo members do no work and
' return fixed values.
Imports WelroDex.PayrollExporter
Imports ObsaTo
Imports System.IO

Namespace WelroDex
    Public Class PayrollDbAdapter
        Implements IAppInfo

        ''' <summary>
        ''' Owner window for the error dialog in Finalise; set by Initialise.
        ''' </summary>
        Dim ParentForm As Form
        ''' <summary>
        ''' One session for the adapter's lifetime. Start_Next_Store and Finish_Current_Store never
        ''' touch it, so hours from every store accumulate into the same file.
        ''' </summary>
        Dim DetailProvider As New ExportSession

#Region " ExportSession "
        ''' <summary>
        ''' Holds the output path, period end and per-staff hour totals until Finalise turns them
        ''' into file text.
        ''' </summary>
        Private Class ExportSession
            Public FilePath As String
            Public Staff As New List(Of EmployeeRecord)
            Public PeriodEnd As Date

            ''' <summary>
            ''' Returns the index of the record whose StaffCode and StaffName both match, adding a
            ''' new record at the end if none does. A repeated pair therefore keeps adding to one
            ''' record. StaffName receives the external payroll code from Write_Timesheet, not a
            ''' person's name.
            ''' </summary>
            Public Function FindOrAddStaff(ByVal EmpID As String, ByVal PayrollCategory As String) As Integer
                For I As Integer = 0 To Staff.Count - 1
                    If Staff(I).StaffCode = EmpID Then
                        If Staff(I).StaffName = PayrollCategory Then Return I
                    End If
                Next

                Dim NewRecord As EmployeeRecord = New EmployeeRecord
                NewRecord.StaffCode = EmpID
                NewRecord.StaffName = PayrollCategory
                Staff.Add(NewRecord)

                Return Staff.Count - 1
            End Function

            ''' <summary>
            ''' Despite the name, this returns the whole file content rather than a file name. It is
            ''' one header line, then the rows from each staff record in list order, then a closing
            ''' line break.
            ''' </summary>
            Public Function BuildFileName() As String
                ' Appending seven spaces before taking seven characters fixes the width at seven.
                ' For example, "AB12" becomes "AB12" plus three spaces, and a longer ID is cut to
                ' its first seven characters.
                Dim ClientID As String = (_comodFiles.GarviDex.TABSClientID & "       ").Substring(0, 7)
                ' The letter after the client ID marks the pay frequency: "F" when fortnightly
                ' timesheets are set, otherwise "W".
                Dim Txt As String = vbTab & ClientID & If(_comodFiles.GarviDex.FortnightlyTimesheet, "F", "W")

                ' Eight digits: two-digit day, two-digit month, four-digit year.
                Txt &= Format(PeriodEnd, "ddMMyyyy")

                For I As Integer = 0 To Staff.Count - 1
                    Txt &= Staff(I).BuildPayrollText()
                Next

                ' Each staff row starts with its own line break, so this break only ends the last
                ' row or, with no rows, the header.
                Txt &= vbCrLf

                Return Txt
            End Function

            ''' <summary>
            ''' One per staff payroll code. Hours are split into PayItems, whose rows are prefixed
            ''' "*" in the output, and TrackedItems, whose rows are not.
            ''' </summary>
            Public Class EmployeeRecord
                Public StaffCode As String
                Public StaffName As String
                Public PayItems As List(Of PayCategory)
                Public TrackedItems As List(Of PayCategory)

                Public Sub New()
                    PayItems = New List(Of PayCategory)
                    TrackedItems = New List(Of PayCategory)
                End Sub

                ''' <summary>
                ''' Adds hours under the category whose PayCode equals Job, then under the entry
                ''' whose JobName equals EarningsCode. Note the swap: categories are keyed by job
                ''' and entries inside them by earnings code. A repeat of the same job and earnings
                ''' pair sums the hours instead of adding a line.
                ''' </summary>
                Public Sub AddPayHours(ByVal EarningsCode As String, ByVal Job As String, ByVal Hours As Single)
                    For I As Integer = 0 To Me.PayItems.Count - 1

                        If Me.PayItems.Item(I).PayCode = Job Then
                            For J As Integer = 0 To Me.PayItems.Item(I).Jobs.Count - 1
                                If Me.PayItems.Item(I).Jobs.Item(J).JobName = EarningsCode Then
                                    Me.PayItems.Item(I).Jobs.Item(J).Hours += Hours
                                    Exit Sub
                                End If
                            Next
                            ' The job is known but this earnings code is new to it, so a new entry
                            ' is appended and the row's entry count grows by one.
                            Me.PayItems.Item(I).Jobs.Add(New JobHours(EarningsCode, Hours))
                            Exit Sub
                        End If
                    Next

                    ' First hours for this job: a new category starts with the single entry.
                    PayItems.Add(New PayCategory(Job, EarningsCode, Hours))
                End Sub

                ''' <summary>
                ''' Same merge rules as AddPayHours, but on TrackedItems.
                ''' </summary>
                Public Sub AddTrackedHours(ByVal EarningsCode As String, ByVal TSInf As String, ByVal Hours As Single)
                    For I As Integer = 0 To TrackedItems.Count - 1
                        If TrackedItems.Item(I).PayCode = TSInf Then
                            For J As Integer = 0 To TrackedItems.Item(I).Jobs.Count - 1
                                If TrackedItems.Item(I).Jobs.Item(J).JobName = EarningsCode Then
                                    TrackedItems.Item(I).Jobs.Item(J).Hours += Hours
                                    Exit Sub
                                End If
                            Next
                            TrackedItems.Item(I).Jobs.Add(New JobHours(EarningsCode, Hours))
                            Exit Sub
                        End If
                    Next

                    TrackedItems.Add(New PayCategory(TSInf, EarningsCode, Hours))
                End Sub

                ''' <summary>
                ''' Builds one row per category, each preceded by a line break: PayItems rows first,
                ''' then TrackedItems rows, in insertion order. An employee with no hours yields an
                ''' empty string.
                ''' </summary>
                Public Function BuildPayrollText() As String
                    Dim _Txt As String = ""

                    If PayItems.Count > 0 Then
                        ' The payroll code is shown as at least three digits (for example "42"
                        ' becomes "042"). Any text that CInt rejects falls back to "000" rather
                        ' than failing the export.
                        Dim _StaffText As String = "000"
                        Try
                            _StaffText = Format(CInt(StaffName), "000")
                        Catch
                        End Try

                        For J As Integer = 0 To PayItems.Count - 1
                            Dim _JobText As String = ""

                            For K As Integer = 0 To PayItems.Item(J).Jobs.Count - 1
                                _JobText &= PayItems.Item(J).Jobs.Item(K).JobName
                                ' Hours are written in hundredths, padded to five digits: 7.5
                                ' hours gives "00750", and 2 hours gives "00200".
                                _JobText &= Format(PayItems.Item(J).Jobs.Item(K).Hours * 100, "00000")
                            Next

                            Dim _TSRow As String = "*"
                            Dim _Code As String = PayItems.Item(J).PayCode

                            ' Pads the code to at least 15 characters; a longer code is kept
                            ' whole, not cut.
                            Do While _Code.Length < 15
                                _Code &= " "
                            Loop

                            ' For payroll code "42" and job "KITCHEN" with earnings "ORD" 7.5h and
                            ' "OT" 2h, the row is "*042,KITCHEN" plus eight spaces, a tab, "02",
                            ' then "ORD00750OT00200".
                            _TSRow = _TSRow & _StaffText & "," & _Code & vbTab & Format(PayItems.Item(J).Jobs.Count, "00") & _JobText

                            _Txt = _Txt & vbCrLf & _TSRow
                        Next
                    End If

                    If TrackedItems.Count > 0 Then
                        Dim _StaffText As String = "000"
                        Try
                            _StaffText = Format(CInt(StaffName), "000")
                        Catch
                        End Try

                        For J As Integer = 0 To TrackedItems.Count - 1
                            Dim _JobText As String = ""

                            For K As Integer = 0 To TrackedItems.Item(J).Jobs.Count - 1
                                _JobText &= TrackedItems.Item(J).Jobs.Item(K).JobName
                                _JobText &= Format(TrackedItems.Item(J).Jobs.Item(K).Hours * 100, "00000")
                            Next

                            ' Tracked rows use the same layout as pay rows without the leading
                            ' "*".
                            Dim _TSRow As String = ""
                            Dim _Code As String = TrackedItems.Item(J).PayCode

                            Do While _Code.Length < 15
                                _Code &= " "
                            Loop

                            _TSRow = _TSRow & _StaffText & "," & _Code & vbTab & Format(TrackedItems.Item(J).Jobs.Count, "00") & _JobText

                            _Txt = _Txt & vbCrLf & _TSRow
                        Next
                    End If

                    Return _Txt

                End Function

                ''' <summary>
                ''' One job group within an employee's hours. It always starts with the entry passed
                ''' to its constructor, so its Jobs list is never empty.
                ''' </summary>
                Public Class PayCategory
                    Public PayCode As String
                    Public Jobs As List(Of JobHours)

                    Public Sub New(ByVal TSInf As String, ByVal EarningsCode As String, ByVal Hours As Single)
                        Me.Jobs = New List(Of JobHours)
                        Me.PayCode = TSInf

                        Me.Jobs.Add(New JobHours(EarningsCode, Hours))
                    End Sub

                End Class

                ''' <summary>
                ''' Running hours total for one earnings code inside a job group.
                ''' </summary>
                Public Class JobHours
                    Public JobName As String
                    Public Hours As Single
                    Public Sub New(ByVal StartCode As String, ByVal SHours As Single)
                        Me.JobName = StartCode
                        Me.Hours = SHours

                    End Sub

                End Class

            End Class

        End Class
#End Region


        Public ReadOnly Property App_Title As String Implements IAppInfo.App_Title
            Get
                Return "ADP Comodo"
            End Get
        End Property

        ''' <summary>
        ''' Nothing is opened here; the method reports success without doing any work.
        ''' </summary>
        Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements IAppInfo.Begin_Transaction
            Return True
        End Function

        Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements IAppInfo.Commit_Transaction
            Return True
        End Function

        ''' <summary>
        ''' False tells the caller this adapter produces a file rather than connecting to a payroll
        ''' system.
        ''' </summary>
        Public Function DirectConnect() As Boolean Implements IAppInfo.DirectConnect
            Return False
        End Function

        ''' <summary>
        ''' Writes everything gathered so far in one call, replacing any existing file at FilePath.
        ''' Relies on Initialise having set FilePath and PeriodEnd.
        ''' </summary>
        Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements IAppInfo.Finalise
            Try
                My.Computer.FileSystem.WriteAllText(DetailProvider.FilePath, (DetailProvider.BuildFileName()), False, System.Text.Encoding.ASCII)
            Catch ex As Exception
                ' Failures are reported to the user and not passed back, so the caller cannot tell
                ' whether the file was written.
                MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, "ADP Export Error: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Stores share one session, so nothing is flushed per store.
        ''' </summary>
        Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As Core.APIDictionaryList(Of [String], Core.Allowance), ByRef outError As String) As Boolean Implements IAppInfo.Finish_Current_Store
            Return True
        End Function

        ''' <summary>
        ''' Returns False if the user cancels the file dialog, otherwise True.
        ''' </summary>
        Public Function Initialise(ByRef Form As Windows.Forms.Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements IAppInfo.Initialise
            ' Kept so Finalise can show its error dialog over this form.
            ParentForm = Form

            DetailProvider.PeriodEnd = PeriodEndDate

            ' A remembered folder that still exists skips the dialog entirely, and the file name
            ' is built from the period end, for example "Timesheets-" followed by the date as
            ' yyyy-MM-dd and ".txt".
            If inoutPreviousPath <> "" Then
                If My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
                    DetailProvider.FilePath = inoutPreviousPath & "\Timesheets-" & Format(PeriodEndDate, "yyyy-MM-dd") & ".txt"
                    Return True
                End If
            End If

            Dim saveFileDialog1 As New SaveFileDialog()

            saveFileDialog1.Title = "Save Timesheet File"
            ' Prefills the dialog with the usual name. If assigning that path throws, only the
            ' date-based name is offered.
            Try
                saveFileDialog1.FileName = inoutPreviousPath & "\Timesheets-" & Format(PeriodEndDate, "yyyy-MM-dd") & ".txt"
            Catch ex As Exception
                saveFileDialog1.FileName = Format(PeriodEndDate, "yyyy-MM-dd") & ".txt"
            End Try

            If saveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The chosen folder is returned through the ByRef argument so the next run can
                ' reuse it without a dialog.
                inoutPreviousPath = My.Computer.FileSystem.GetParentPath(saveFileDialog1.FileName)

                DetailProvider.FilePath = saveFileDialog1.FileName
            Else
                Return False
            End If

            Return True
        End Function

        Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements IAppInfo.Read_Base_Hourly_Name
            Return True
        End Function

        Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements IAppInfo.Read_Current_Timesheets
            Return True
        End Function

        Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements IAppInfo.Read_Jobs
            Return True
        End Function

        Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean Implements IAppInfo.Read_Salary_Wage_Items
            Return True
        End Function

        Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements IAppInfo.Read_Staff_Details
            Return True
        End Function

        Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements IAppInfo.Rollback_Transaction_And_Finish_Current_Store
        End Sub

        ''' <summary>
        ''' Nothing to prepare per store; hours collect in the single session.
        ''' </summary>
        Public Function Start_Next_Store(SiteName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements IAppInfo.Start_Next_Store
            Return True
        End Function

        Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements IAppInfo.Write_Staff_Record
            Return True
        End Function

        ''' <summary>
        ''' Records one timesheet entry. It finds or creates the staff record, rejects staff whose
        ''' external payroll code is blank or not convertible to an integer, then routes the hours
        ''' by earnings code. It returns False with outError set on rejection and True otherwise.
        ''' </summary>
        Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As Core.StaffListItem, payDetUse As Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, timesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements IAppInfo.Write_Timesheet

            Dim success As Boolean

            Dim CodeIsNumeric As Boolean

            Dim TS As Integer
            Dim EarningsCode As String

            ' Matching uses both the staff code and the external payroll code, so a staff member
            ' whose mapping changes gets a separate record.
            TS = DetailProvider.FindOrAddStaff(StaffEnt.Code, StaffEnt.ExternalPayrollCode)

            If StaffEnt.ExternalPayrollCode.Trim = "" Then
                outError = "Staff member " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " not mapped to a EmployeeCode"
                Return False
            End If

            ' Uses the same CInt conversion as BuildPayrollText, so any code accepted here prints
            ' as its three-digit number instead of "000".
            CodeIsNumeric = True
            Try
                Format(CInt(StaffEnt.ExternalPayrollCode), "000")
            Catch
                CodeIsNumeric = False
            End Try

            If Not CodeIsNumeric Then
                outError = "Staff member " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " has a non-numeric EmployeeCode"
                Return False
            End If

            ' Write Line
            EarningsCode = PayrollCodeFromBackEnd

            ' A leading "*" marks pay hours: the star is stripped here and restored as the row
            ' prefix in BuildPayrollText. Any other code goes to tracked hours as is. Job1 becomes
            ' the grouping key in both cases.
            If EarningsCode.StartsWith("*") Then
                DetailProvider.Staff(TS).AddPayHours(EarningsCode.Substring(1), Job1, Hours)
            Else
                DetailProvider.Staff(TS).AddTrackedHours(EarningsCode, Job1, Hours)
            End If

            success = True

            Return success

        End Function

        ''' <summary>
        ''' Tells the mapping screen to label department codes "Cost Centre Code" and to allow
        ''' departments to be mapped to them.
        ''' </summary>
        Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements IAppInfo.DepartmentCodeTitle
            outAllowMappingDepartmentsToCodes = True
            Return "Cost Centre Code"
        End Function

        Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements IAppInfo.AllowRefreshTimesheetColumnCodeList
            Return False
        End Function

        ''' <summary>
        ''' Column codes are typed in freely and cannot be mapped per staff member. Pluralised is
        ''' left unchanged.
        ''' </summary>
        Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements IAppInfo.TimesheetColumnTitle
            AllowTimesheetColumnMapByStaffMember = False
            FreeText = True

            Return ""
        End Function

        ''' <summary>
        ''' "Part Period Timesheets" for a part period, otherwise "Timesheets".
        ''' </summary>
        Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements IAppInfo.CentralisedPayrollButtonText
            Dim outText As String

            If ForPartPeriod Then outText = "Part Period Timesheets" Else outText = "Timesheets"

            Return outText
        End Function

        ''' <summary>
        ''' Matches DirectConnect returning False: output goes to a file.
        ''' </summary>
        Public Function OutputType() As String Implements IAppInfo.OutputType
            Return "File"
        End Function

        Public Function ShowDBSettingsButton() As Boolean Implements IAppInfo.ShowDBSettingsButton
            Return False
        End Function

        Public Function RefreshTimesheetColumnCodeList(Form As Windows.Forms.Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements IAppInfo.RefreshTimesheetColumnCodeList
            Return True
        End Function

        Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements IAppInfo.AccrualTitle
            Return ""
        End Function

        Public Function AllowRefreshAccrualsList() As Boolean Implements IAppInfo.AllowRefreshAccrualsList
            Return False
        End Function

        Public Function RefreshAccrualsList(Form As Windows.Forms.Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements IAppInfo.RefreshAccrualsList
            Return True
        End Function

        ''' <summary>
        ''' False leaves progress updates to the caller.
        ''' </summary>
        Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements IAppInfo.UpdateProgressInternally
            Return False
        End Function

    End Class

End Namespace

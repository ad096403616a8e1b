' Collects timesheet hours for one store at a time, merges them per staff member and per pay item
' and job, and writes the result as a .csv file into a folder the user chooses. Initialise settles
' the output folder and keeps the owner form and period end date. Start_Next_Store empties the
' staff buffer, each Write_Timesheet call finds or adds the staff member and folds the hours into
' a matching line, and Finish_Current_Store renders the buffer through BuildSummary and
' ToExportText and writes the file. The folder, form and date persist across stores, while the
' staff list is replaced for each store. Many interface members have no work to do here and just
' report success or fixed settings.
Namespace WelroDex
''' <summary>
''' Plugs into the exporter through IAppInfo. All export state sits in the private buffer, so one
''' instance should serve one export run.
''' </summary>
Public Class clDB_SMARTLY
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Holds the per-store staff rows plus the folder the file is written to. OutputPath is set by
    ''' Initialise and is not cleared between stores.
    ''' </summary>
    Private Class TimesheetBuffer
        Public OutputPath As String
        Public Staff As List(Of StaffTimesheet)

        Public Sub New()
            Staff = New List(Of StaffTimesheet)
        End Sub

        ''' <summary>
        ''' Staff are identified by the pair of staff code and payroll code, and the index of the
        ''' match is returned. A new entry takes the names from its first call, and later calls with
        ''' different names leave the stored names unchanged. The search is linear, so every call
        ''' costs one pass over the store's staff.
        ''' </summary>
        Public Function FindOrAddStaff(ByVal StaffCode As String, ByVal PayrollCode As String, ByVal FirstName As String, ByVal Surname As String) As Integer
            Dim ct As Integer
            Dim tCt As Integer
            Dim ts As StaffTimesheet

            tCt = Staff.Count - 1

            For ct = 0 To tCt
                If Staff(ct).StaffCode = StaffCode AndAlso Staff(ct).PayrollCode = PayrollCode Then
                    Return ct
                End If
            Next

            ts = New StaffTimesheet()
            ts.StaffCode = StaffCode
            ts.PayrollCode = PayrollCode
            ts.FirstName = FirstName
            ts.Surname = Surname

            Staff.Add(ts)

            ' After Add, the new entry is the last element, so Count - 1 is its index.
            Return Staff.Count - 1

        End Function

        ''' <summary>
        ''' Joins each staff member's block with CrLf between blocks and none after the last, so
        ''' three staff give two separators. A staff member whose ToExportText yields "" still gets
        ''' a separator, which leaves an empty line in the file.
        ''' </summary>
        Public Function BuildSummary() As String
            Dim ct As Integer
            Dim tCt As Integer
            Dim Output As String

            Output = ""
            tCt = Staff.Count - 1

            For ct = 0 To tCt
                Output = Output & Staff(ct).ToExportText()

                If ct <> Staff.Count - 1 Then
                    'ADD CR + LF
                    Output = Output & vbCrLf
                End If
            Next

            Return Output

        End Function

        ''' <summary>
        ''' One staff member's merged pay lines. PayrollCode is the value written into every
        ''' exported row.
        ''' </summary>
        Public Class StaffTimesheet
            Public StaffCode As String
            Public PayrollCode As String
            Public FirstName As String
            Public Surname As String
            Public Lines As List(Of PayrollLine)

            Public Sub New()
                Lines = New List(Of PayrollLine)
            End Sub

            ''' <summary>
            ''' Merges by PayItem plus JobCode. Hours always accumulate, but LineCount rises only
            ''' when the date is later than the last one seen. For example, calls dated Mon 4h, Mon
            ''' 2h and Tue 3h give Hours 9 and LineCount 2. A new line keeps the Rate of its first
            ''' call.
            ''' </summary>
            Public Sub AddLine(ByVal PayItem As String, ByVal JobCode As String, ByVal Rate As Single, ByVal Hours As Single, ByVal timesheetDate As Date)
                Dim ct As Integer
                Dim tCt As Integer

                tCt = Lines.Count - 1

                For ct = 0 To tCt
                    If Lines(ct).PayItem = PayItem AndAlso Lines(ct).JobCode = JobCode Then
                        Lines(ct).Hours += Hours

                        If Lines(ct).LastDate < timesheetDate Then
                            Lines(ct).LineCount += 1
                        End If

                        ' LastDate takes the incoming date even when it is earlier, so dates fed
                        ' out of order can move it backwards and later same-day calls may count
                        ' again.
                        Lines(ct).LastDate = timesheetDate
                        Return
                    End If
                Next

                ' The first date fills both FirstDate and LastDate, and the constructor starts
                ' LineCount at 1.
                Lines.Add(New PayrollLine(PayItem, JobCode, Rate, Hours, timesheetDate, timesheetDate))

            End Sub

            ''' <summary>
            ''' Builds one output row per merged line, joined by CrLf. Which layout a row uses
            ''' depends on the type prefix split off PayItem. Lines whose type matches no layout are
            ''' dropped.
            ''' </summary>
            Public Function ToExportText() As String
                Dim ct As Integer
                Dim tCt As Integer
                Dim Output As String
                Dim ItemCode As String
                Dim ItemType As String
                Dim LineType As String
                Dim RowStart As Integer

                Output = ""

                If Lines.Count > 0 Then
                    tCt = Lines.Count - 1

                    For ct = 0 To tCt
                        ' Records where this row begins, so a row that turns out to be unmappable
                        ' can be cut off together with the CrLf added just below. For example,
                        ' with 40 chars so far, RowStart is 40, the CrLf makes it 42, and
                        ' Substring(0, 40) restores it.
                        RowStart = Output.Length
                        ' A separator goes in only when earlier text exists, so a first row, or a
                        ' row after dropped ones that left nothing, gets no leading CrLf.
                        If Output <> "" Then
                            Output = Output & vbCrLf
                        End If

                        ' Without the marker, the whole PayItem is the item code and ItemType
                        ' stays "", which selects the plain layout further down.
                        ItemCode = Lines(ct).PayItem
                        ItemType = ""

                        ' PayItem is read as "type~code". Only the text before the first "~" and
                        ' the text between the first and second "~" are used.
                        If Lines(ct).PayItem.Contains(StringTable.StringTable.GetMessageText(33444)) Then
                            ItemType = Lines(ct).PayItem.Split(New Char() {"~"c})(0)
                            ItemCode = Lines(ct).PayItem.Split(New Char() {"~"c})(1)
                        End If

                        LineType = ""

                        ' Translates eleven item types into a line type label taken from the
                        ' string table. Any other type leaves LineType as "".
                        Select Case ItemType
                            Case StringTable.StringTable.GetMessageText(589476)
                                LineType = StringTable.StringTable.GetMessageText(1055594)
                            Case StringTable.StringTable.GetMessageText(1055504)
                                LineType = StringTable.StringTable.GetMessageText(1055604)
                            Case StringTable.StringTable.GetMessageText(1055518)
                                LineType = StringTable.StringTable.GetMessageText(1055614)
                            Case StringTable.StringTable.GetMessageText(1054322)
                                LineType = StringTable.StringTable.GetMessageText(1055624)
                            Case StringTable.StringTable.GetMessageText(1055540)
                                LineType = StringTable.StringTable.GetMessageText(1055634)
                            Case StringTable.StringTable.GetMessageText(23568)
                                LineType = StringTable.StringTable.GetMessageText(1055644)
                            Case StringTable.StringTable.GetMessageText(257560)
                                LineType = StringTable.StringTable.GetMessageText(1055654)
                            Case StringTable.StringTable.GetMessageText(1055554)
                                LineType = StringTable.StringTable.GetMessageText(1055664)
                            Case StringTable.StringTable.GetMessageText(589468)
                                LineType = StringTable.StringTable.GetMessageText(1055674)
                            Case StringTable.StringTable.GetMessageText(1055564)
                                LineType = StringTable.StringTable.GetMessageText(1055684)
                            Case StringTable.StringTable.GetMessageText(1055580)
                                LineType = StringTable.StringTable.GetMessageText(1055694)
                        End Select

                        ' The first matching Case wins. A type caught by the first three Cases
                        ' ignores any LineType found above.
                        Select Case ItemType
                            ' These two types, like untyped items, write the payroll code, item
                            ' code, hours, job code and LineCount, each separated by the string
                            ' table separator.
                            Case StringTable.StringTable.GetMessageText(67422), StringTable.StringTable.GetMessageText(23586)
                                Output = Output & StringTable.StringTable.GetMessageText(1054342) & PayrollCode & StringTable.StringTable.GetMessageText(21468) & ItemCode & StringTable.StringTable.GetMessageText(21468) & CStr(Lines(ct).Hours) & StringTable.StringTable.GetMessageText(21468) & Lines(ct).JobCode & StringTable.StringTable.GetMessageText(21468) & CStr(Lines(ct).LineCount)
                            Case ""
                                Output = Output & StringTable.StringTable.GetMessageText(1054416) & PayrollCode & StringTable.StringTable.GetMessageText(21468) & ItemCode & StringTable.StringTable.GetMessageText(21468) & CStr(Lines(ct).Hours) & StringTable.StringTable.GetMessageText(21468) & Lines(ct).JobCode & StringTable.StringTable.GetMessageText(21468) & CStr(Lines(ct).LineCount)
                            ' This type writes hours, four empty fields, the first and last dates
                            ' in the string table date format, and the item code last. Job code
                            ' and LineCount are left out.
                            Case StringTable.StringTable.GetMessageText(1055704)
                                Output = Output & StringTable.StringTable.GetMessageText(1055724) & PayrollCode & StringTable.StringTable.GetMessageText(21468) & StringTable.StringTable.GetMessageText(21468) & CStr(Lines(ct).Hours) & StringTable.StringTable.GetMessageText(21468) & StringTable.StringTable.GetMessageText(21468) & StringTable.StringTable.GetMessageText(21468) & StringTable.StringTable.GetMessageText(21468) & Lines(ct).FirstDate.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(21468) & Lines(ct).LastDate.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(21468) & ItemCode
                            Case Else
                                ' Mapped types write their line type first, then the same
                                ' date-range layout but without the item code.
                                If LineType <> "" Then
                                    Output = Output & LineType & StringTable.StringTable.GetMessageText(21468) & PayrollCode & StringTable.StringTable.GetMessageText(21468) & StringTable.StringTable.GetMessageText(21468) & CStr(Lines(ct).Hours) & StringTable.StringTable.GetMessageText(21468) & StringTable.StringTable.GetMessageText(21468) & StringTable.StringTable.GetMessageText(21468) & StringTable.StringTable.GetMessageText(21468) & Lines(ct).FirstDate.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(21468) & Lines(ct).LastDate.ToString(StringTable.StringTable.GetMessageText(131112))
                                Else
                                    ' Unmapped types are removed along with their separator, so
                                    ' they leave no trace in the output.
                                    Output = Output.Substring(0, RowStart)
                                End If
                        End Select
                    Next
                End If

                Return Output

            End Function

            ''' <summary>
            ''' One merged pay line. FirstDate is fixed at creation, while LastDate and LineCount
            ''' track later dates.
            ''' </summary>
            Public Class PayrollLine
                Public PayItem As String
                Public JobCode As String
                Public Rate As Single
                Public Hours As Single
                Public FirstDate As Date
                Public LastDate As Date
                Public LineCount As Integer

                Public Sub New(ByVal PayItem As String, ByVal JobCode As String, ByVal Rate As Single, ByVal Hours As Single, ByVal FirstDate As Date, ByVal LastDate As Date)
                    Me.PayItem = PayItem
                    Me.JobCode = JobCode
                    Me.Rate = Rate
                    Me.Hours = Hours
                    Me.FirstDate = FirstDate
                    Me.LastDate = LastDate
                    LineCount = 1
                End Sub
            End Class

        End Class

    End Class


    ''' <summary>
    ''' Shared by Initialise, Write_Timesheet, Start_Next_Store and Finish_Current_Store, so the
    ''' buffer is the only path from written timesheets to the file.
    ''' </summary>
    Dim myData As New TimesheetBuffer()
    ''' <summary>
    ''' Owner window for the completion message in Finish_Current_Store.
    ''' </summary>
    Dim Form As Form
    ''' <summary>
    ''' Used only to stamp the file name.
    ''' </summary>
    Dim PeriodEndDate As Date

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return My.Resources.SMARTLY
        End Get
    End Property

    ''' <summary>
    ''' Reports that no direct connection is made, since output goes to a file.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Prompts for a folder only when the remembered path is blank or no longer exists. Otherwise
    ''' that path is reused silently. Returns False only when the user cancels the dialog.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        Dim fd As FolderBrowserDialog

        Me.Form = Form
        Me.PeriodEndDate = PeriodEndDate

        If inoutPreviousPath = "" OrElse Not My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) Then
            fd = New FolderBrowserDialog()
            fd.Description = My.Resources.Choose_location_of_SMARTLY_csv
            ' A SelectedPath that the dialog rejects is ignored, so the dialog still opens with
            ' its default location.
            Try
                fd.SelectedPath = inoutPreviousPath
            Catch ex As Exception

            End Try

            If fd.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Return False
            End If

            ' The chosen folder is written back through the ByRef argument so the caller can
            ' remember it for next time.
            inoutPreviousPath = fd.SelectedPath
            myData.OutputPath = fd.SelectedPath

        Else
            myData.OutputPath = inoutPreviousPath
        End If

        Return True
    End Function

    ''' <summary>
    ''' Has nothing to open, since output is buffered in memory until Finish_Current_Store.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Only PayrollCategory, Job1, Rate, Hours and timesheetDate reach the buffer. The other
    ''' arguments are not read here.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim kvI As Integer

        ' Non-payroll staff are skipped but still count as success, so they never stop the export.
        If StaffEnt.IsNonPayroll Then
            Return True
        End If

        ' A blank external payroll code fails the call with a message that names the staff member.
        ' Whitespace-only codes count as blank because of Trim.
        If StaffEnt.ExternalPayrollCode.Trim() <> "" Then
            kvI = myData.FindOrAddStaff(CStr(StaffEnt.Code), StaffEnt.ExternalPayrollCode, StaffEnt.FirstName, StaffEnt.Surname)

            ' PayrollCategory becomes PayItem, so any "type~code" form it carries decides the row
            ' layout in ToExportText.
            myData.Staff(kvI).AddLine(PayrollCategory, Job1, Rate, Hours, timesheetDate)
        Else
            outError = StringTable.StringTable.GetMessageText(130456) & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & StringTable.StringTable.GetMessageText(130512)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Writes the buffered store to a file named from a resource prefix, FullSiteName and the
    ''' period end date, then tells the user where it went.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        Dim outPath As String

        Try
            ' For example, a site "North" with a period ending on the 7th of a month gives prefix
            ' + "North_" + the formatted date + ".csv", so two runs for the same site and period
            ' share a name.
            outPath = My.Resources.Smartly_ & FullSiteName & "_" & Format(PeriodEndDate, My.Resources.yyyyMMdd) & ".csv"

            ' Overwrites any existing file because append is False. ASCII encoding means
            ' characters outside ASCII are not kept as written.
            My.Computer.FileSystem.WriteAllText(myData.OutputPath & "\" & outPath, myData.BuildSummary(), False, System.Text.Encoding.ASCII)

            'INFORM USER DATA EXPORTED
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, My.Resources.Timesheet_A_copy_of_the_Smartly_timesheet_file_has_been_copied_to & myData.OutputPath & "\" & outPath, MsgBoxStyle.OkOnly, Nothing)

        Catch ex As Exception
            ' Any failure, including one raised while showing the message after the file was
            ' written, returns False with the exception text.
            outError = ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Nothing to commit, since the file was already written in Finish_Current_Store.
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' Replaces the staff list so each store's file holds only that store's rows. OutputPath is
        ' kept.
        myData.Staff = New List(Of TimesheetBuffer.StaffTimesheet)()
        Return True
    End Function

    ''' <summary>
    ''' These read members return success without filling their ByRef results, so callers get
    ''' whatever they passed in.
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
    ''' Has nothing to undo, because no file exists until Finish_Current_Store writes it.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    End Sub

    ''' <summary>
    ''' Staff records are not exported, only timesheet rows.
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True

    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub

    ''' <summary>
    ''' Turns off department-to-code mapping and gives no title.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Lets the timesheet column code be typed freely and mapped per staff member. Pluralised is
    ''' left as passed in.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True

        Return My.Resources.Payroll_Code
    End Function

    ''' <summary>
    ''' Picks the button caption for a part-period or whole-period export.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim Output As String

        If ForPartPeriod = True Then

            Output = My.Resources.Export_Part_Period_in_SMARTLY

        Else

            Output = My.Resources.Export_Whole_Period_in_SMARTLY

        End If

        Return Output

    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return My.Resources.CSV_file
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' Reports success without filling either list. AllowRefreshTimesheetColumnCodeList returns
    ''' False, which keeps this path off.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    ''' <summary>
    ''' An empty title with FreeText untouched, together with the False refresh flags below, leaves
    ''' accruals without a list to refresh.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Public Function RefreshAccrualsList(ByVal Form As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Returns False and leaves the progress delegate alone, so progress is not reported from here.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function
End Class

End Namespace

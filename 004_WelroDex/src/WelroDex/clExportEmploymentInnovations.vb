' Builds a comma-separated payroll export from timesheet data and writes it as ASCII text to a
' file named after the period's end date. Each output line covers one staff member, one day and
' one pay column that has nonzero minutes. WriteFile reads the submitted, staff and department
' objects, and it shows a dialog before it overwrites a file or when writing fails. WriteFileAPI2
' reads ObsaTo.Core objects that are collated per staff member, reports failures through outError
' and records each written file in Files. Both use the same filters and the same line layout; when
' appending, a newline replaces the header so new lines follow the existing content.
Imports System.Text
Imports System.Globalization
Imports MessageDialogs
Imports WelroDex.AwardUtilsv2_0

Namespace WelroDex
Public Class clExportEmploymentInnovations

    ''' <summary>
    ''' Write the Employment Innovations csv file
    ''' </summary>
    Public Function WriteFile(ByVal Form As Form, ByVal RunningParallel As Boolean, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal stfUse As clStaff, ByVal ToDirectory As String, ByVal StartDate As Date, ByVal useSubmit As clSubmitted, ByVal Departments As clDepartments, ByVal MYOBBatch As String, ByVal SiteName As String, ByVal SepPayrollForMainSite As String, ByVal AppendFile As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Boolean
        Dim ret As Boolean
        Dim useGroup As clGroups.clPayGroup
        Dim data As String
        Dim Lines As String
        Dim OutDirectory As String
        Dim FileName As String
        Dim Index As Integer
        Dim UseStaff As Integer
        Dim Day As Integer
        Dim DBIndex As Integer
        Dim CompanyFileIndex As Integer
        Dim DepartmentIndex As Integer
        Dim JobCode As String
        Dim LeaveIndicator As String
        Dim Hours As Single
        Dim Wage As Single
        Dim ShowOnPayRollReports As Boolean
        Dim LeaveDBCode As String
        Dim useGrp As clGroups.clGroup
        Dim StartTime As Date
        Dim DayStart As Date
        Dim EndTime As Date
        Dim SkipThisStaffMember As Boolean
        Dim department As String

        ' The pay groups in effect at StartDate are used both to find each staff member's group
        ' and for the mapping lookup.
        useGroup = _comodFiles.Groups.At(StartDate)

        data = ""
        ' Lines is joined with separators only between entries, so an existing file ends without a
        ' newline; the leading newline starts the appended block on a fresh line.
        If AppendFile Then
            data = vbNewLine
        Else
            data = "Timesheet Id,Entry Type,Employee Id,Location Id,Job Id,Subjob Id,Payment Group Id,Item Count,Total Amount" & vbNewLine
        End If
        Lines = ""

        For Index = 0 To useSubmit.Rows.Count - 1
            ' A staff code that is not in stfUse gives -1, and that row is skipped with no output.
            UseStaff = stfUse.IndexOf(useSubmit.Rows(Index).StaffCode, True)
            If UseStaff = -1 Then
            ElseIf stfUse(UseStaff).DoNotShowOnTimesheet Then
            Else
                ' A staff member with no pay group produces no lines; this check also protects the
                ' later use of useGrp.Name.
                useGrp = _comodMain.GetPayGroup(stfUse, stfUse(UseStaff).Code, useGroup)
                ShowOnPayRollReports = True
                If useGrp Is Nothing Then

                Else
                    ' Groups marked NotToPayroll are exported only if they also set
                    ' ShowOnPayrollReports; all other groups are exported.
                    If useGrp.NotToPayroll Then
                        ShowOnPayRollReports = useGrp.ShowOnPayrollReports
                    End If

                    ' Rows whose split minutes plus adjustments total zero are skipped before any
                    ' day is examined.
                    If Not ShowOnPayRollReports Then
                    ElseIf useSubmit.Rows(Index).GetSplitColumnMinutesAndAdjustments(useSubmit.Columns) = 0 Then
                    Else
                        ' As the staff member may have multiple rows
                        For Day = 0 To useSubmit.Rows(Index).Days.Count - 1
                            ' Days with no paid splits produce no lines.
                            If useSubmit.Rows(Index).Days(Day).PaidSplits.Count > 0 Then
                                ' Day is an offset from StartDate, so Day 2 is the third day of
                                ' the period.
                                DayStart = StartDate.AddDays(Day)
                                ' The first paid split's department is used for all of that day's
                                ' lines.
                                department = useSubmit.Rows(Index).Days(Day).PaidSplits(0).Department

                                ' Joins DayStart's date with the first split's clock time by
                                ' formatting both as invariant strings and parsing the result
                                ' back; only the H:mm part reaches the output.
                                StartTime = System.DateTime.ParseExact(DayStart.Date.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & " " & Convert.ToDateTime(useSubmit.Rows(Index).Days(Day).PaidSplits(0).Span.StartTime.ToString(False, False)).ToString("H:mm", CultureInfo.InvariantCulture), "dd/MM/yyyy H:mm", CultureInfo.InvariantCulture)
                                ' Uses the end of the day's last paid split, on the same date as
                                ' the start.
                                EndTime = System.DateTime.ParseExact(DayStart.Date.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & " " & Convert.ToDateTime(useSubmit.Rows(Index).Days(Day).PaidSplits(useSubmit.Rows(Index).Days(Day).PaidSplits.Count - 1).Span.EndTime.ToString(False, False)).ToString("H:mm", CultureInfo.InvariantCulture), "dd/MM/yyyy H:mm", CultureInfo.InvariantCulture)

                                ' Each pay column with nonzero minutes on this day becomes one
                                ' output line.
                                For DBIndex = 0 To useSubmit.Columns.Count - 1
                                    ' Converts minutes to hours as a Single; for example, 450
                                    ' minutes gives 7.5.
                                    Hours = useSubmit.Rows(Index).Days(Day).GetSplitColumnMinutes(DBIndex, "") / 60
                                    ' Zero-hour columns are skipped, which also keeps the rate
                                    ' division below from dividing by zero.
                                    If Hours = 0 Then

                                    Else
                                        ' Wage is an hourly rate: the column's wage for the day
                                        ' divided by its hours. For example, 210 over 7.5 hours
                                        ' gives 28.
                                        Wage = useSubmit.Rows(Index).Days(Day).GetDepartmentColumnWage("", DBIndex, False, useSubmit.Columns, siteCustomisedAward) / Hours
                                        ' Adds a newline before every line except the first, so
                                        ' Lines never ends with a newline.
                                        If Lines <> "" Then
                                            Lines = Lines & vbNewLine
                                        End If

                                        SkipThisStaffMember = False
                                        LeaveDBCode = ""
                                        LeaveDBCode = _comodDBMappings.GetDBMapping(useGroup, RunningParallel, MYOBBatch, SiteName, SepPayrollForMainSite, stfUse(UseStaff), Mappings, useGrp.Name, useSubmit.Columns(DBIndex).NameOrAlias, SkipThisStaffMember).Trim

                                        LeaveIndicator = ""
                                        ' Leave columns write "Leave" in the fifth field; other
                                        ' columns leave it empty.
                                        If useSubmit.Columns(DBIndex).isLeave Then
                                            LeaveIndicator = "Leave"
                                        End If

                                        ' A "NONE" mapping blanks the times. StartTime and EndTime
                                        ' are set only once per day, so they also stay blank for
                                        ' that day's later columns.
                                        If LeaveDBCode = "NONE" Then
                                            StartTime = System.DateTime.MinValue
                                            EndTime = System.DateTime.MinValue
                                        End If

                                        ' An unknown site falls back to the first company file. An
                                        ' empty or missing company file name is written as
                                        ' "BridaTo".
                                        CompanyFileIndex = Mappings.IndexOfCompanyFile(SiteName)
                                        If CompanyFileIndex = -1 Then
                                            CompanyFileIndex = 0
                                        End If

                                        ' A job code is written only when departments are in use
                                        ' and the day's department is found; parallel runs take
                                        ' the parallel job code.
                                        DepartmentIndex = -1
                                        JobCode = ""
                                        If _comodFiles.Depts.Use Then
                                            DepartmentIndex = Departments.IndexOf(department)
                                            If DepartmentIndex = -1 Then
                                            ElseIf RunningParallel Then
                                                JobCode = Departments.Items(DepartmentIndex).ParallelMYOBJob
                                            Else
                                                JobCode = Departments.Items(DepartmentIndex).MYOBJob
                                            End If
                                        End If

                                        ' Field order: mapping code, external payroll code,
                                        ' company file (or "BridaTo"), "Job:" plus code or empty,
                                        ' leave indicator, hours, rate, start, end, today's date.
                                        ' Date.MinValue marks a blank time. Hours and Wage use the
                                        ' default string conversion of the current culture.
                                        Lines = Lines & LeaveDBCode & "," & stfUse(UseStaff).ExternalPayrollCode & "," & If(Mappings.CompanyFiles(CompanyFileIndex).CompanyFile Is Nothing OrElse Mappings.CompanyFiles(CompanyFileIndex).CompanyFile = "", "BridaTo", Mappings.CompanyFiles(CompanyFileIndex).CompanyFile) & "," & If(JobCode = "", "", "Job:" & JobCode) & "," & LeaveIndicator & "," & Hours & "," & Wage & "," & If(StartTime = System.DateTime.MinValue, "", StartTime.ToString("H:mm")) & "," & If(EndTime = System.DateTime.MinValue, "", EndTime.ToString("H:mm")) & "," & Now.Date.ToString("dd/MM/yyyy")
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            End If
        Next

        ' The file body is the header, or the single newline when appending, followed by all
        ' lines.
        data = data & Lines

        OutDirectory = ToDirectory
        ' ToDirectory must not be empty, because Substring at Length - 1 needs at least one
        ' character.
        If OutDirectory.Substring(OutDirectory.Length - 1) <> "\" Then
            OutDirectory = OutDirectory & "\"
        End If
        ' The name uses the period's last day: StartDate plus 13 days for fortnightly timesheets,
        ' otherwise plus 6. A period starting on the 1st gives the 14th or the 7th.
        FileName = OutDirectory & "EmploymentInnovations_" & Format(StartDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))), "dd-MM-yyyy") & ".csv"

        ' Appending never prompts. For a new file that already exists, an OK/Cancel prompt appears
        ' with Cancel as the default, and Cancel returns False without writing.
        If AppendFile Then

        ElseIf My.Computer.FileSystem.FileExists(FileName) Then
            If MessageBoxCompat.ShowMessage(Form, FileName & vbNewLine & vbNewLine & vbNewLine & vbNewLine, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                ret = False
                Return ret
            End If
        End If

        Try
            ' AppendFile chooses between appending and overwriting; ASCII encoding replaces any
            ' non-ASCII character with "?".
            My.Computer.FileSystem.WriteAllText(FileName, data, AppendFile, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' Any write exception is shown to the user and the method returns False.
            MessageBoxCompat.ShowMessage(Form, "Exception: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            ret = False
            Return ret
        End Try

        ret = True
        Return ret
    End Function

    ''' <summary>
    ''' Write the Employment Innovations csv file
    ''' </summary>
    Public Function WriteFileAPI2(ByRef Files As SortedList(Of String, String), ByRef outError As String, ByVal RunningParallel As Boolean, ByVal payUse As ObsaTo.Core.PayGroup, ByVal stfUse As ObsaTo.Core.StaffList, ByVal ToDirectory As String, ByVal StartDate As Date, ByVal SiteTimesheet As ObsaTo.Core.Timesheet, ByVal Departments As ObsaTo.Core.Departments, ByVal SiteMappings As ObsaTo.Core.Mappings, ByVal MYOBBatch As String, ByVal GarvidexSettings As ObsaTo.Core.GarviDexSettings, ByVal SiteName As String, ByVal SepPayrollForMainSite As String, ByVal AppendFile As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Boolean
        Dim ret As Boolean
        Dim data As String
        Dim Lines As String
        Dim OutDirectory As String
        Dim FileName As String
        Dim GarvidexDBName As String
        Dim Index As Integer
        Dim UseStaff As Integer
        Dim Day As Integer
        Dim DBIndex As Integer
        Dim JobCode As String
        Dim LeaveIndicator As String
        Dim Hours As Single
        Dim Wage As Single
        Dim ShowOnPayRollReports As Boolean
        Dim LeaveDBCode As String
        Dim useGrp As ObsaTo.Core.Group
        Dim StartTime As Date
        Dim EndTime As Date
        Dim SkipThisStaffMember As Boolean
        Dim department As String
        Dim CollatedRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        Dim CollatedRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow

        data = ""
        If AppendFile Then
            data = vbNewLine
        Else
            data = "Timesheet Id,Entry Type,Employee Id,Location Id,Job Id,Subjob Id,Payment Group Id,Item Count,Total Amount" & vbNewLine
        End If
        Lines = ""

        ' The timesheet is collated into a dictionary of rows by string key, so each staff
        ' member's data is handled once per key.
        CollatedRows = GetCollatedTimesheetRows(SiteTimesheet)

        For Index = 0 To CollatedRows.Keys.Count - 1
            ' Rows are visited by their key's position in Keys.
            CollatedRow = CollatedRows(CollatedRows.Keys.ElementAtOrDefault(Index))
            UseStaff = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stfUse, CollatedRow.StaffCode, True)
            If UseStaff = -1 Then
            ElseIf stfUse.Items(UseStaff).HideOnTimesheet Then
            Else
                ' The group comes from the staff item together with payUse; Nothing skips the
                ' staff member, as in WriteFile.
                useGrp = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayGroup(stfUse.Items(UseStaff), payUse)
                ShowOnPayRollReports = True
                If useGrp Is Nothing Then

                Else
                    If useGrp.NotToPayroll Then
                        ShowOnPayRollReports = useGrp.ShowOnPayrollReports
                    End If

                    If Not ShowOnPayRollReports Then
                    ElseIf CollatedRow.GetSplitColumnMinutesAndAdjustments(SiteTimesheet) = 0 Then
                    Else
                        ' As the staff member may have multiple rows
                        For Day = 0 To CollatedRow.Days.Count - 1
                            ' Days with no shift, or a shift with no splits, produce no lines.
                            If CollatedRow.Days(Day).Shift Is Nothing Then Continue For
                            If CollatedRow.Days(Day).Shift.Splits.Count <= 0 Then Continue For

                            department = CollatedRow.Days(Day).Shift.Splits(0).Department

                            ' The format holds only a time, so ParseExact fills in the current
                            ' date; only H:mm is written out.
                            StartTime = System.DateTime.ParseExact(Format(CollatedRow.Days(Day).Shift.Splits(0).StartTime, "H:mm"), "H:mm", CultureInfo.InvariantCulture)
                            EndTime = System.DateTime.ParseExact(Format(CollatedRow.Days(Day).Shift.Splits(CollatedRow.Days(Day).Shift.Splits.Count - 1).EndTime, "H:mm"), "H:mm", CultureInfo.InvariantCulture)

                            For DBIndex = 0 To SiteTimesheet.PayGroups.Columns.Count - 1
                                ' Minutes are read per column and per day from the collated row.
                                Hours = CollatedRow.GetSplitColumnMinutes(DBIndex, Day) / 60
                                If Hours = 0 Then
                                    Continue For
                                End If

                                ' As in WriteFile, the column's wage for the day is divided by
                                ' hours to give an hourly rate.
                                Wage = CollatedRow.Days(Day).GetColumnWage(DBIndex, False, SiteTimesheet.PayGroups.Columns, siteCustomisedAward, "") / Hours
                                If Lines <> "" Then
                                    Lines = Lines & vbNewLine
                                End If

                                SkipThisStaffMember = False
                                LeaveDBCode = _comodDBMappings.GetDBMapping(GarvidexSettings, payUse, MYOBBatch, SiteName, RunningParallel, SepPayrollForMainSite, stfUse.Items(UseStaff), SiteMappings, useGrp.Name, PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAlias(SiteTimesheet.PayGroups.Columns(DBIndex)), SkipThisStaffMember).Trim

                                LeaveIndicator = ""
                                If SiteTimesheet.PayGroups.Columns(DBIndex).IsLeave Then
                                    LeaveIndicator = "Leave"
                                End If

                                ' As in WriteFile, the blanked times carry over to the day's
                                ' remaining columns.
                                If LeaveDBCode = "NONE" Then
                                    StartTime = System.DateTime.MinValue
                                    EndTime = System.DateTime.MinValue
                                End If

                                GarvidexDBName = ""
                                ' The site name must match a SiteInfo key exactly to use its own
                                ' database name.
                                If SiteMappings.SiteInfo.ContainsKey(SiteName) Then
                                    GarvidexDBName = SiteMappings.SiteInfo(SiteName).DBName
                                Else
                                    ' An unknown site falls back to the first site's database
                                    ' name, so SiteInfo must hold at least one entry. An empty
                                    ' name is written as "BridaTo".
                                    GarvidexDBName = SiteMappings.SiteInfo.Values(0).DBName
                                End If

                                JobCode = ""
                                ' Departments are looked up by name as a dictionary key; an
                                ' unknown department leaves the job field empty.
                                If Departments.Use Then
                                    If Departments.Items.ContainsKey(department) Then
                                        If RunningParallel Then
                                            JobCode = Departments.Items(department).ParallelJobCode
                                        Else
                                            JobCode = Departments.Items(department).MYOBJob
                                        End If
                                    End If
                                End If

                                ' Same field layout as WriteFile, with the site's database name in
                                ' the third field.
                                Lines = Lines & LeaveDBCode & "," & stfUse.Items(UseStaff).ExternalPayrollCode & "," & If(GarvidexDBName Is Nothing OrElse GarvidexDBName = "", "BridaTo", GarvidexDBName) & "," & If(JobCode = "", "", "Job:" & JobCode) & "," & LeaveIndicator & "," & Hours & "," & Wage & "," & If(StartTime = System.DateTime.MinValue, "", StartTime.ToString("H:mm")) & "," & If(EndTime = System.DateTime.MinValue, "", EndTime.ToString("H:mm")) & "," & Now.Date.ToString("dd/MM/yyyy")
                            Next
                        Next
                    End If
                End If
            End If
        Next

        data = data & Lines

        OutDirectory = ToDirectory
        If OutDirectory.Substring(OutDirectory.Length - 1) <> "\" Then
            OutDirectory = OutDirectory & "\"
        End If
        ' The name has no directory part because it also serves as the key in Files.
        FileName = "EmploymentInnovations_" & Format(StartDate.AddDays(If(GarvidexSettings.FortnightlyTimesheet, 13, 6)), "dd-MM-yyyy") & ".csv"

        Try
            My.Computer.FileSystem.WriteAllText(OutDirectory & FileName, data, AppendFile, System.Text.Encoding.ASCII)
            Select Case True
                ' An existing key is left as it is, so the first directory recorded for a file
                ' name is kept.
                Case Files.ContainsKey(FileName) ' This should not happen

                Case Else
                    ' Maps the file name to ToDirectory as passed in, without the trailing
                    ' backslash added above.
                    Files.Add(FileName, ToDirectory)
            End Select

        Catch ex As Exception
            ' The exception message is returned through outError instead of being shown to the
            ' user.
            outError = "Exception: " & ex.Message
            ret = False
            Return ret
        End Try

        ret = True
        Return ret
    End Function

End Class
End Namespace

' Builds a tab-separated timesheet export for one site's pay period and writes it twice through an
' in-memory C1FlexGrid: once as an Excel workbook and once as tab-delimited text. WriteFile works
' on the clSubmitted/clStaff model and talks to the user through message boxes owned by Form.
' WriteFileAPI2 works on the Core API types, reports through outError and records each written
' file name in Files. Both take the same path: header text, then one line per non-empty split for
' every kept staff member and every day of a 7- or 14-day period. That text is then split on CR
' and tab into grid cells, and the date, time and hours columns are typed by looking up the header
' names found on line index 3.
Imports System.Globalization
Imports ObsaTo
Imports C1.Win.C1FlexGrid

Namespace WelroDex
''' <summary>
''' Holds no state of its own. Each call reads only its arguments and the shared
''' _comodFiles/_comodMain/_comodDBMappings modules, so the two methods can be called independently.
''' </summary>
Public Class clExportAccrivia
    ''' <summary>
    ''' Returns False if the user declines to overwrite an existing file or if building or saving
    ''' the grid throws. It returns True after both files are saved and the success message is
    ''' shown.
    ''' </summary>
    Public Function WriteFile(ByVal Form As System.Windows.Forms.Form, ByVal RunningParallel As Boolean, Mappings As clGlobalSettings.MyobSettings, ByVal stfUse As clStaff, ByVal ToDirectory As String, ByVal StartDate As Date, ByVal useSubmit As clSubmitted, ByVal Departments As clDepartments, MYOBBatch As String, SiteName As String, SepPayrollForMainSite As String) As Boolean
        Dim PayGroup As clGroups.clPayGroup
        Dim outString As String 'Holds the whole file.
        Dim tmpString As String 'Holds the timesheet lines.
        Dim tmpDirectory As String
        Dim fullpath As String
        Dim tabFile As String
        Dim rowAt, StaffAt, DayAt, SplitAt As Integer
        Dim useGroup As clGroups.clGroup
        Dim useDay As clSubmitted.clDay
        Dim DayDate As Date
        Dim PaidSplit As clSubmitted.clPaidSplit
        Dim d As Integer
        Dim length As System.TimeSpan
        Dim Role As Integer
        Dim dbMapping As String
        Dim FlagColumn1, FlagColumn2, FlagColumn3 As Boolean
        Dim StartTime, FinishTime As Date
        Dim Active As Boolean
        Dim fileLines() As String
        Dim headerRow As Integer
        Dim colNames() As String
        Dim rowItems() As String
        Dim colAt, lineAt, itemAt As Integer
        Dim cellValue As Object

        'Get the PayGroup Structure
        PayGroup = _comodFiles.Groups.At(StartDate)

        'Start by adding our headers.
        outString = StringTable.StringTable.GetMessageText(131040) & SiteName & StringTable.StringTable.GetMessageText(131078) & StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)).ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(4824)
        outString &= StringTable.StringTable.GetMessageText(131136)
        ' An empty tmpString marks that no timesheet line has been written yet; the separator
        ' check further down depends on this.
        tmpString = ""

        ' Each submitted row is one employee. Rows whose staff code is not found, whose staff
        ' member is hidden, or whose pay group is missing or flagged NotToPayroll produce no lines
        ' at all.
        For rowAt = 0 To useSubmit.Rows.Count - 1
            'Before starting each employee, check that they are still required to be on the timesheet.
            StaffAt = stfUse.IndexOf(useSubmit.Rows(rowAt).StaffCode, True)
            If StaffAt = -1 Then Continue For
            If stfUse(StaffAt).DoNotShowOnTimesheet Then Continue For

            useGroup = _comodMain.GetPayGroup(stfUse, useSubmit.Rows(rowAt).StaffCode, PayGroup)
            If useGroup Is Nothing OrElse useGroup.NotToPayroll Then Continue For

            useDay = New clSubmitted.clDay
            Dim shifts As New modSubmitted.DailyShiftList(useSubmit, rowAt, PayGroup, useDay, Not _comodFiles.Depts.Use, Not _comodFiles.GarviDex.FortnightlyTimesheet, _comodMain.GetRolesToExcludeFromExceptions(useGroup, PayGroup))

            'Now run through each day for this employee and add a line for each split.
            For DayAt = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                DayDate = StartDate.AddDays(DayAt)

                For SplitAt = 0 To useSubmit.Rows(rowAt).Days(DayAt).PaidSplits.Count - 1
                    PaidSplit = useSubmit.Rows(rowAt).Days(DayAt).PaidSplits(SplitAt)
                    ' A split with equal start and end times has zero length and is skipped by
                    ' jumping to NextSplit, so it never adds a line or a separator.
                    If PaidSplit.Span.StartTime = PaidSplit.Span.EndTime Then GoTo NextSplit

                    StartDate.AddDays(DayAt)

                    ' Determine the job code to use
                    d = -1
                    ' d stays -1 when departments are not in use. A -1 leaves the job column blank
                    ' instead of indexing Departments.Items.
                    If _comodFiles.Depts.Use Then
                        d = Departments.IndexOf(PaidSplit.Department)
                    End If

                    ' Both ends are converted with the same reference (Now), so only their
                    ' difference matters. A split from 9:00 to 17:30 gives 510 minutes.
                    length = PaidSplit.Span.EndTime.ToDate(Now, False) - PaidSplit.Span.StartTime.ToDate(Now, False)

                    ' The line separator goes before every line except the first, so the text
                    ' never ends with a trailing separator.
                    If tmpString <> "" Then
                        tmpString = tmpString & StringTable.StringTable.GetMessageText(4824)
                    End If

                    ' Role is -1 when the split's role is not found for the staff member's pay
                    ' group. In that case dbMapping stays empty and all three flag columns are
                    ' left blank.
                    Role = PayGroup.IndexOfRole(PaidSplit.RoleType, stfUse(StaffAt).PayGroup)
                    Active = False
                    dbMapping = ""
                    If Role <> -1 Then
                        ' The mapping is trimmed so that the exact string comparisons below are
                        ' not thrown off by surrounding spaces.
                        dbMapping = _comodDBMappings.GetDBMapping(PayGroup, RunningParallel, MYOBBatch, SiteName, SepPayrollForMainSite, stfUse(StaffAt), Mappings, useGroup.Name, PayGroup.Roles(Role).Name, Active).Trim
                    End If

                    FlagColumn3 = False
                    FlagColumn2 = False
                    FlagColumn1 = False
                    ' At most one flag is set, chosen by which of three message texts the mapping
                    ' equals. Any other mapping, including empty, sets none.
                    If dbMapping = StringTable.StringTable.GetMessageText(52322) Then
                        FlagColumn2 = True
                    ElseIf dbMapping = StringTable.StringTable.GetMessageText(67422) Then
                        FlagColumn3 = True
                    ElseIf dbMapping = StringTable.StringTable.GetMessageText(23578) Then
                        FlagColumn1 = True
                    End If

                    'Store the start and finish time in a variable for easy access.
                    StartTime = Date.ParseExact(DayDate.Date.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(4832) & Convert.ToDateTime(PaidSplit.Span.StartTime.ToString(False, False)).ToString(StringTable.StringTable.GetMessageText(67500)), StringTable.StringTable.GetMessageText(78116), CultureInfo.InvariantCulture)
                    FinishTime = Date.ParseExact(DayDate.Date.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(4832) & Convert.ToDateTime(PaidSplit.Span.EndTime.ToString(False, False)).ToString(StringTable.StringTable.GetMessageText(67500)), StringTable.StringTable.GetMessageText(78116), CultureInfo.InvariantCulture)

                    ' Column order is payroll code, full name, date, day text, start, finish,
                    ' hours, job code, then the three flag columns, followed by today's date after
                    ' message 131488. Hours are TotalMinutes / 60, so 510 minutes becomes 8.5
                    ' before formatting. The grid code later relies on this order, notably on the
                    ' date column coming before start and finish.
                    tmpString = tmpString & stfUse(StaffAt).ExternalPayrollCode & StringTable.StringTable.GetMessageText(12144) &
                        stfUse(StaffAt).FullName(False, False, False, False) & StringTable.StringTable.GetMessageText(12144) &
                        StartDate.AddDays(DayAt).Date.ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(12144) &
                        StartDate.AddDays(DayAt).ToString(StringTable.StringTable.GetMessageText(52292)) & StringTable.StringTable.GetMessageText(12144) &
                        StartTime.ToString(StringTable.StringTable.GetMessageText(131462)) & StringTable.StringTable.GetMessageText(12144) &
                        FinishTime.ToString(StringTable.StringTable.GetMessageText(131462)) & StringTable.StringTable.GetMessageText(12144) &
                        Format(length.TotalMinutes / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(12144) &
                        If(d = -1, "", If(If(RunningParallel, Departments.Items(d).ParallelMYOBJob, Departments.Items(d).MYOBJob), "")) & StringTable.StringTable.GetMessageText(12144) &
                        If(FlagColumn1, StringTable.StringTable.GetMessageText(12138), "") & StringTable.StringTable.GetMessageText(12144) &
                        If(FlagColumn2, StringTable.StringTable.GetMessageText(12138), "") & StringTable.StringTable.GetMessageText(12144) &
                        If(FlagColumn3, StringTable.StringTable.GetMessageText(12138), "") & StringTable.StringTable.GetMessageText(131488) &
                        Now.Date.ToString(StringTable.StringTable.GetMessageText(131112))
' Both the zero-length skip and normal completion land here, so PaidSplit is cleared before the
' next split is read.
NextSplit:
                    PaidSplit = Nothing
                Next SplitAt
            Next DayAt
        Next rowAt

        ' The header and all lines are joined only after every row is processed. No rows at all
        ' still leaves the header text.
        outString = outString & tmpString

        'Now create a path for the file.
        tmpDirectory = ToDirectory
        ' Ensures the directory ends with the separator before the file name is appended.
        ' ToDirectory must not be empty, since Substring(Length - 1) throws on an empty string and
        ' this runs outside the Try.
        If tmpDirectory.Substring(tmpDirectory.Length - 1) <> StringTable.StringTable.GetMessageText(17466) Then
            tmpDirectory = tmpDirectory & StringTable.StringTable.GetMessageText(17466)
        End If
        ' The file name is the site name, the formatted period end date and the extension from
        ' message 131570. The tab file path later replaces that extension.
        fullpath = tmpDirectory & SiteName & StringTable.StringTable.GetMessageText(4832) & Format(StartDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(131546)) & StringTable.StringTable.GetMessageText(131570)

        ' If the workbook already exists, the user must confirm. DefaultButton2 makes Cancel the
        ' default, and choosing it returns False before anything is written.
        If My.Computer.FileSystem.FileExists(fullpath) Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(131582) & fullpath & StringTable.StringTable.GetMessageText(130576), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                Return False
            End If
        End If

        ' Every exception from grid building, value conversion or saving is caught below, shown to
        ' the user, and turned into a False result.
        Try
            Dim nGrid As New C1.Win.C1FlexGrid.C1FlexGrid

            ' With no fixed rows or columns, grid row and column indexes equal the line and field
            ' indexes of the text, so nGrid(lineAt, itemAt) lines up directly.
            nGrid.Rows.Fixed = 0
            nGrid.Cols.Fixed = 0
            ' Every occurrence of message 12150's text is removed from the whole output before it
            ' is split on carriage return alone, so that text never reaches a cell.
            outString = outString.Replace(StringTable.StringTable.GetMessageText(12150), "")
            fileLines = outString.Split(New Char() {ControlChars.Cr})

            headerRow = 3
            nGrid.Rows.Count = fileLines.Length
            ' The column count comes from the header line. A later line with more tab fields would
            ' write past the last column, throw, and be reported through the Catch.
            nGrid.Cols.Count = fileLines(headerRow).Split(New Char() {ControlChars.Tab}).Length
            colNames = fileLines(headerRow).Split(New Char() {ControlChars.Tab})
            For colAt = 0 To colNames.Length - 1
                nGrid.Cols(colAt).Name = colNames(colAt)
            Next colAt

            nGrid.Cols(1).Format = StringTable.StringTable.GetMessageText(131112)
            nGrid.Cols(StringTable.StringTable.GetMessageText(131624)).Format = StringTable.StringTable.GetMessageText(131112)
            nGrid.Cols(StringTable.StringTable.GetMessageText(131636)).Format = StringTable.StringTable.GetMessageText(131660)
            nGrid.Cols(StringTable.StringTable.GetMessageText(131680)).Format = StringTable.StringTable.GetMessageText(131660)
            nGrid.Cols(StringTable.StringTable.GetMessageText(131700)).Format = StringTable.StringTable.GetMessageText(17134)

            For lineAt = 0 To fileLines.Length - 1
                rowItems = fileLines(lineAt).Split(New Char() {ControlChars.Tab})
                For itemAt = 0 To rowItems.Length - 1
                    If lineAt <= 3 Then
                        If lineAt = 2 And itemAt = 1 Then
                            cellValue = CDate(rowItems(itemAt))
                        Else
                            cellValue = rowItems(itemAt)
                        End If
                    Else
                        ' Select Case compares itemAt against each named column's index, so the
                        ' typed conversions follow the header names rather than fixed positions.
                        Select Case itemAt
                            Case nGrid.Cols(StringTable.StringTable.GetMessageText(131624)).Index
                                cellValue = CDate(rowItems(itemAt))
                                nGrid(lineAt, itemAt) = cellValue
                            ' Start and finish cells are rebuilt as full dates by reading the
                            ' row's date cell back from the grid. That cell is only filled first
                            ' if the date column lies to the left of these columns.
                            Case nGrid.Cols(StringTable.StringTable.GetMessageText(131636)).Index, nGrid.Cols(StringTable.StringTable.GetMessageText(131680)).Index
                                cellValue = CDate(Format(CDate(nGrid(lineAt, StringTable.StringTable.GetMessageText(131624))), StringTable.StringTable.GetMessageText(17108)) & StringTable.StringTable.GetMessageText(4832) & rowItems(itemAt))
                                nGrid(lineAt, itemAt) = cellValue
                            Case nGrid.Cols(StringTable.StringTable.GetMessageText(131700)).Index
                                ' Hours are stored as a Single so the sheet holds numbers rather
                                ' than text, for example "8.50" becomes 8.5. CSng uses the current
                                ' culture's decimal separator.
                                cellValue = CSng(rowItems(itemAt))
                                nGrid(lineAt, itemAt) = cellValue
                            Case Else
                                cellValue = rowItems(itemAt)
                        End Select
                    End If
                    ' Every field ends up in the grid here, including the typed values already
                    ' written inside the Select.
                    nGrid(lineAt, itemAt) = cellValue
                Next itemAt
            Next lineAt

            ' Sizing happens after all cells are filled so widths and heights fit the final
            ' content. The Excel file is then saved first, followed by the text copy.
            nGrid.AutoSizeCols()
            nGrid.AutoSizeRows()
            nGrid.SaveExcel(fullpath)
            ' The tab file shares the workbook's path with the extension text from message 131570
            ' replaced by message 26154's. FileFlags.AsDisplayed writes the column formats set
            ' above rather than raw values.
            tabFile = fullpath.Replace(StringTable.StringTable.GetMessageText(131570), StringTable.StringTable.GetMessageText(26154))
            nGrid.SaveGrid(tabFile, FileFormatEnum.TextTab, FileFlags.AsDisplayed)
        Catch ex As Exception
            ' The error text is prefixed with message 131724. Returning False tells the caller
            ' nothing was completed, although the Excel file may already have been saved if the
            ' failure came later.
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(131724) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

        ' Success is only reported after both saves have returned.
        MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(180696) & fullpath & StringTable.StringTable.GetMessageText(34868), MsgBoxStyle.OkOnly, Nothing)
        Return True
    End Function

    ''' <summary>
    ''' Produces the same export from Core API objects without any UI. The ByRef Files list gains an
    ''' entry mapping each written file name (with extension) to ToDirectory. outError receives the
    ''' failure text on False and the success text on True.
    ''' </summary>
    Public Function WriteFileAPI2(ByRef Files As SortedList(Of String, String), ByRef outError As String, ByVal RunningParallel As Boolean, ByVal payUse As Core.PayGroup, ByVal stfUse As Core.StaffList, ByVal ToDirectory As String, ByVal StartDate As Date, ByVal SiteTimesheet As Core.Timesheet, Departments As Core.Departments, SiteMappings As Core.Mappings, MYOBBatch As String, SiteGarviDex As Core.GarviDexSettings, SiteName As String, SepPayrollForMainSite As String) As Boolean
        Dim outString As String 'Holds the whole file.
        Dim collatedRows As Dictionary(Of String, AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        Dim tmpString As String 'Holds the timesheet lines.
        Dim tmpDirectory As String
        Dim fullpath As String
        Dim tabFile As String
        Dim rowAt, StaffAt, DayAt, SplitAt As Integer
        Dim useRow As AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.CollatedTimesheetRow
        Dim useSplits As Core.APIIDList(Of Core.Timesheet.Split)
        Dim BusinessStart, BusinessEnd As clTime
        Dim BusinessPeriod As clPeriod
        Dim useSplit As Core.Timesheet.Split
        Dim JobCode As String
        Dim length As System.TimeSpan
        Dim Role As Integer
        Dim Active As Boolean
        Dim dbMapping As String
        Dim FlagColumn1, FlagColumn2, FlagColumn3 As Boolean
        Dim StartTime, FinishTime As Date
        Dim useGroup As Core.Group
        Dim fileLines() As String
        Dim headerRow As Integer
        Dim colNames() As String
        Dim rowItems() As String
        Dim colAt, lineAt, itemAt As Integer
        Dim cellValue As Object

        'Start by adding our headers.
        outString = StringTable.StringTable.GetMessageText(131040) & SiteName & StringTable.StringTable.GetMessageText(131078) & StartDate.AddDays(If(SiteGarviDex.FortnightlyTimesheet, 13, 6)).ToString(StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(4824)
        outString &= StringTable.StringTable.GetMessageText(131136)

        ' Rows are collated per employee from SiteTimesheet. They are visited by position over the
        ' dictionary's keys, so line order follows the dictionary's key enumeration.
        collatedRows = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(SiteTimesheet)
        tmpString = ""

        For rowAt = 0 To collatedRows.Keys.Count - 1
            useRow = collatedRows(collatedRows.Keys.ElementAtOrDefault(rowAt))

            'Before starting each employee, check that they are still required to be on the timesheet.
            StaffAt = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stfUse, useRow.StaffCode, True)
            If StaffAt = -1 Then Continue For
            ' Staff not found in stfUse, hidden on timesheets, without a pay group, or flagged
            ' NotToPayroll produce no lines.
            If stfUse.Items(StaffAt).HideOnTimesheet Then Continue For

            useGroup = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayGroup(stfUse.Items(StaffAt), payUse)
            If useGroup Is Nothing OrElse useGroup.NotToPayroll Then Continue For

            useSplits = New Core.APIIDList(Of Core.Timesheet.Split)
            ' Business hours are rebuilt from hour and minute only, so any seconds in the settings
            ' are dropped.
            BusinessStart = New clTime(SiteGarviDex.BusinessHours.Span.StartTime.Hour, SiteGarviDex.BusinessHours.Span.StartTime.Minute)
            BusinessEnd = New clTime(SiteGarviDex.BusinessHours.Span.EndTime.Hour, SiteGarviDex.BusinessHours.Span.EndTime.Minute)
            BusinessPeriod = New clPeriod(BusinessStart, BusinessEnd)
            Dim shifts As New AwardUtilsv2_0.modAPIAwardDailyShiftv2_0.DailyShiftList(BusinessPeriod, SiteGarviDex.SplitBrkDifferential, StartDate, payUse, useRow, useSplits, Not Departments.Use, Not SiteGarviDex.FortnightlyTimesheet, _comodMain.GetRolesToExcludeFromExceptions(useGroup, payUse))

            'Now run through each day for this employee and add a line for each split.
            For DayAt = 0 To If(SiteGarviDex.FortnightlyTimesheet, 13, 6)
                StartDate.AddDays(DayAt)
                ' Days with no shift are skipped entirely. Only days that have a shift contribute
                ' their splits.
                If useRow.Days(DayAt).Shift Is Nothing Then Continue For

                For SplitAt = 0 To useRow.Days(DayAt).Shift.Splits.Count - 1
                    useSplit = useRow.Days(DayAt).Shift.Splits(SplitAt)
                    ' Zero-length splits jump to NextSplit, so they add neither a line nor a
                    ' separator.
                    If useSplit.StartTime = useSplit.EndTime Then GoTo NextSplit

                    StartDate.AddDays(DayAt)

                    ' Determine the job code to use
                    JobCode = ""
                    ' JobCode stays empty when departments are off or the split's department key
                    ' is missing. RunningParallel picks ParallelJobCode over MYOBJob.
                    If Departments.Use Then
                        If Departments.Items.ContainsKey(useSplit.Department) Then
                            JobCode = If(RunningParallel, Departments.Items(useSplit.Department).ParallelJobCode, Departments.Items(useSplit.Department).MYOBJob)
                        End If
                    End If

                    ' The split times are subtracted directly, for example 9:00 to 17:30 gives 510
                    ' minutes, which the hours column writes as 8.5.
                    length = useSplit.EndTime - useSplit.StartTime

                    If tmpString <> "" Then
                        tmpString = tmpString & StringTable.StringTable.GetMessageText(4824)
                    End If

                    ' The role is looked up by the group's name. -1 leaves dbMapping empty and all
                    ' flag columns blank.
                    Role = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(payUse, useSplit.Role, useGroup.Name)
                    Active = False
                    dbMapping = ""
                    If Role <> -1 Then
                        dbMapping = _comodDBMappings.GetDBMapping(SiteGarviDex, payUse, MYOBBatch, SiteName, RunningParallel, SepPayrollForMainSite, stfUse.Items(StaffAt), SiteMappings, useGroup.Name, payUse.Roles(Role).Name, Active).Trim
                    End If

                    FlagColumn3 = False
                    FlagColumn2 = False
                    FlagColumn1 = False
                    ' This is the same three-way choice as in WriteFile: at most one flag column
                    ' is marked, depending on which message text the trimmed mapping matches.
                    If dbMapping = StringTable.StringTable.GetMessageText(52322) Then
                        FlagColumn2 = True
                    ElseIf dbMapping = StringTable.StringTable.GetMessageText(67422) Then
                        FlagColumn3 = True
                    ElseIf dbMapping = StringTable.StringTable.GetMessageText(23578) Then
                        FlagColumn1 = True
                    End If

                    'Store the start and finish time in a variable for easy access.
                    StartTime = Date.ParseExact(Format(useSplit.StartTime, StringTable.StringTable.GetMessageText(16910)), StringTable.StringTable.GetMessageText(16910), CultureInfo.InvariantCulture)
                    FinishTime = Date.ParseExact(Format(useSplit.EndTime, StringTable.StringTable.GetMessageText(16910)), StringTable.StringTable.GetMessageText(16910), CultureInfo.InvariantCulture)

                    ' This follows the column order of WriteFile, but both date fields use format
                    ' 12760 instead of 131112. The grid code below still converts the date column
                    ' with CDate, so that format must be parseable by it.
                    tmpString = tmpString & stfUse.Items(StaffAt).ExternalPayrollCode & StringTable.StringTable.GetMessageText(12144) &
                        StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteName, stfUse.Items(StaffAt), True, False, False, False, False, False, False, False) & StringTable.StringTable.GetMessageText(12144) &
                        StartDate.AddDays(DayAt).Date.ToString(StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(12144) &
                        StartDate.AddDays(DayAt).ToString(StringTable.StringTable.GetMessageText(52292)) & StringTable.StringTable.GetMessageText(12144) &
                        StartTime.ToString(StringTable.StringTable.GetMessageText(131462)) & StringTable.StringTable.GetMessageText(12144) &
                        FinishTime.ToString(StringTable.StringTable.GetMessageText(131462)) & StringTable.StringTable.GetMessageText(12144) &
                        Format(length.TotalMinutes / 60, StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(12144) &
                        If(JobCode = "", "", If(JobCode, "")) & StringTable.StringTable.GetMessageText(12144) &
                        If(FlagColumn1, StringTable.StringTable.GetMessageText(12138), "") & StringTable.StringTable.GetMessageText(12144) &
                        If(FlagColumn2, StringTable.StringTable.GetMessageText(12138), "") & StringTable.StringTable.GetMessageText(12144) &
                        If(FlagColumn3, StringTable.StringTable.GetMessageText(12138), "") & StringTable.StringTable.GetMessageText(131488) &
                        Now.Date.ToString(StringTable.StringTable.GetMessageText(12760))
' Reached by the zero-length skip and by normal flow alike, clearing useSplit before the next
' split.
NextSplit:
                    useSplit = Nothing
                Next SplitAt
            Next DayAt
        Next rowAt

        outString = outString & tmpString

        'Now create a path for the file.
        tmpDirectory = ToDirectory
        ' Adds the trailing separator so file names can be appended. As in WriteFile, an empty
        ' ToDirectory throws here, outside the Try.
        If tmpDirectory.Substring(tmpDirectory.Length - 1) <> StringTable.StringTable.GetMessageText(17466) Then
            tmpDirectory &= StringTable.StringTable.GetMessageText(17466)
        End If
        ' Here fullpath is only the base file name, with no directory or extension. The directory
        ' and each extension are added when saving, and the success message shows this base name.
        fullpath = SiteName & StringTable.StringTable.GetMessageText(4832) & Format(StartDate.AddDays(If(SiteGarviDex.FortnightlyTimesheet, 13, 6)), StringTable.StringTable.GetMessageText(131546))

        ' There is no existence check or overwrite prompt in this method. Failures are returned
        ' through outError instead of a dialog.
        Try
            Dim nGrid As New C1.Win.C1FlexGrid.C1FlexGrid

            nGrid.Rows.Fixed = 0
            nGrid.Cols.Fixed = 0
            ' The same text removal and CR split as WriteFile, so the header text must again put
            ' column names on line index 3.
            outString = outString.Replace(StringTable.StringTable.GetMessageText(12150), "")
            fileLines = outString.Split(New Char() {ControlChars.Cr})

            headerRow = 3
            nGrid.Rows.Count = fileLines.Length
            nGrid.Cols.Count = fileLines(headerRow).Split(New Char() {ControlChars.Tab}).Length
            colNames = fileLines(headerRow).Split(New Char() {ControlChars.Tab})
            For colAt = 0 To colNames.Length - 1
                nGrid.Cols(colAt).Name = colNames(colAt)
            Next colAt

            nGrid.Cols(1).Format = StringTable.StringTable.GetMessageText(131112)
            nGrid.Cols(StringTable.StringTable.GetMessageText(131624)).Format = StringTable.StringTable.GetMessageText(131112)
            nGrid.Cols(StringTable.StringTable.GetMessageText(131636)).Format = StringTable.StringTable.GetMessageText(131660)
            nGrid.Cols(StringTable.StringTable.GetMessageText(131680)).Format = StringTable.StringTable.GetMessageText(131660)
            nGrid.Cols(StringTable.StringTable.GetMessageText(131700)).Format = StringTable.StringTable.GetMessageText(17134)

            ' The conversions match WriteFile: header lines stay text, and later lines have their
            ' date, start, finish and hours columns typed by name.
            For lineAt = 0 To fileLines.Length - 1
                rowItems = fileLines(lineAt).Split(New Char() {ControlChars.Tab})
                For itemAt = 0 To rowItems.Length - 1
                    If lineAt <= 3 Then
                        If lineAt = 2 And itemAt = 1 Then
                            cellValue = CDate(rowItems(itemAt))
                        Else
                            cellValue = rowItems(itemAt)
                        End If
                    Else
                        Select Case itemAt
                            Case nGrid.Cols(StringTable.StringTable.GetMessageText(131624)).Index
                                cellValue = CDate(rowItems(itemAt))
                                nGrid(lineAt, itemAt) = cellValue
                            Case nGrid.Cols(StringTable.StringTable.GetMessageText(131636)).Index, nGrid.Cols(StringTable.StringTable.GetMessageText(131680)).Index
                                cellValue = CDate(Format(CDate(nGrid(lineAt, StringTable.StringTable.GetMessageText(131624))), StringTable.StringTable.GetMessageText(17108)) & StringTable.StringTable.GetMessageText(4832) & rowItems(itemAt))
                                nGrid(lineAt, itemAt) = cellValue
                            Case nGrid.Cols(StringTable.StringTable.GetMessageText(131700)).Index
                                cellValue = CSng(rowItems(itemAt))
                                nGrid(lineAt, itemAt) = cellValue
                            Case Else
                                cellValue = rowItems(itemAt)
                        End Select
                    End If
                    nGrid(lineAt, itemAt) = cellValue
                Next itemAt
            Next lineAt

            nGrid.AutoSizeCols()
            nGrid.AutoSizeRows()
            ' The workbook goes to tmpDirectory, which has the trailing separator. Files stores
            ' the bare name as the key and ToDirectory as the value, so a caller can rebuild the
            ' location.
            nGrid.SaveExcel(tmpDirectory & fullpath & StringTable.StringTable.GetMessageText(131570))
            ' The ContainsKey check avoids a duplicate-key exception from SortedList.Add when the
            ' same file name is produced again within one Files list.
            If Not Files.ContainsKey(fullpath & StringTable.StringTable.GetMessageText(131570)) Then
                Files.Add(fullpath & StringTable.StringTable.GetMessageText(131570), ToDirectory)
            End If

            ' The tab file is saved next to the workbook under the same base name with message
            ' 26154's extension, and it is recorded in Files the same way.
            tabFile = tmpDirectory & fullpath & StringTable.StringTable.GetMessageText(26154)
            nGrid.SaveGrid(tabFile, FileFormatEnum.TextTab, FileFlags.AsDisplayed)
            If Not Files.ContainsKey(fullpath & StringTable.StringTable.GetMessageText(26154)) Then
                Files.Add(fullpath & StringTable.StringTable.GetMessageText(26154), ToDirectory)
            End If
        Catch ex As Exception
            ' Only the failure text is returned. Any file already saved and added to Files before
            ' the exception stays listed.
            outError = StringTable.StringTable.GetMessageText(131724) & ex.Message
            Return False
        End Try

        ' Success is reported only after both saves and both Files entries have been made.
        outError = StringTable.StringTable.GetMessageText(180696) & fullpath & StringTable.StringTable.GetMessageText(34868)
        Return True
    End Function

End Class
End Namespace

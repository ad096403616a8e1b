' Builds payroll export text from submitted timesheet data and writes it as three ASCII files: a
' header, an employee-codes file and a time file. The files go into one output directory and are
' named from the payrun number and the client ID. WriteFiles works from the global GarviDex
' settings and a clStaff list, and reports through dialogs. WriteFilesAPI2 takes site settings, a
' pay group and a staff list as parameters, returns errors in outErrorMsg and records each written
' file name in Files. Each entry point checks the client ID and writes the header. It then calls
' its time builder, which returns the time text and fills the employee-codes text through a ByRef
' argument, and writes the other two files. Columns marked AssignAsRole go to
' buildTimeColumnDayTypeOutputLine, which shares the line counter by reference, and every write
' goes through WriteFileTextWithConfirm.
Namespace WelroDex
Public Class clExportLandmark

#Region "Export - Landmark"

    ''' <summary>
    ''' Writes the header, employee-codes and time files in that order and returns True only when
    ''' all three were written. A failure stops at that file and leaves files already written in
    ''' place. A cancelled overwrite returns False without setting outErrorMsg, so a False result
    ''' does not guarantee a message.
    ''' </summary>
    Public Function WriteFiles(ByVal Form As Form, ByVal stfUse As clStaff, ByVal PayrunNumber As Integer, ByVal OutputDirectory As String, ByVal StartDate As Date, ByVal IncludeEmployeeCodes As Boolean, useSubmit As clSubmitted, ByVal OverwriteWithoutPrompt As Boolean, siteCustomisedAward As ObsaTo.Core.CustomisedAward, ByRef outErrorMsg As String) As Boolean
        Dim Filename As String
        Dim dir As String

        Dim thisGroup As clGroups.clPayGroup
        Dim EmployeeCodesFilename As String
        Dim TimeFilename As String
        Dim tmpClientID As Integer

        dir = OutputDirectory
        ' Appends the string-table separator when the directory's last character differs, so file
        ' names can be concatenated directly; the Substring call needs OutputDirectory to hold at
        ' least one character.
        If dir.Substring(dir.Length - 1) <> StringTable.StringTable.GetMessageText(17466) Then
            dir = dir & StringTable.StringTable.GetMessageText(17466)
        End If

        'client ID must be a non zero number
        tmpClientID = 0
        ' OrElse skips CDbl when TryParse fails, so non-numeric text shows the dialog instead of
        ' throwing; a parsed zero is rejected too, while a negative integer passes. outErrorMsg is
        ' not set on this path.
        If Not Integer.TryParse(GarviDex.TABSClientID, tmpClientID) OrElse CDbl(GarviDex.TABSClientID) = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(147112), MsgBoxStyle.OkOnly, Nothing)
            WriteFiles = False
            Exit Function
        End If

        ' The group is looked up by the period start date; it supplies the column multipliers and
        ' payroll codes used by the time builder.
        thisGroup = Groups.At(StartDate)

        'header file
        Filename = dir & StringTable.StringTable.GetMessageText(52328) & Format(PayrunNumber, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(147246) & Format(CInt(GarviDex.TABSClientID), StringTable.StringTable.GetMessageText(147254))
        ' The header text is the formatted payrun number, a separator and the period's last day.
        ' That day is StartDate plus 13 for a fortnightly timesheet or plus 6 otherwise, so a
        ' period starting on day 0 ends on day 13 or day 6.
        If WriteFileTextWithConfirm(Form, OverwriteWithoutPrompt, Filename, Format(PayrunNumber, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(21468) & Format(StartDate.AddDays(CDbl(IIf(GarviDex.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(147264), outErrorMsg) = False Then
            WriteFiles = False
            Exit Function
        End If

        ' Must start empty, because the builder adds a line separator only when this text already
        ' holds something.
        EmployeeCodesFilename = ""
        ' Must run before the employee-codes write, because that text is only filled in here
        ' through the ByRef EmployeeCodesFilename; despite their names, both variables hold file
        ' content, not paths.
        TimeFilename = writeTimeFilesLandmark(thisGroup, stfUse, StartDate, useSubmit, PayrunNumber, EmployeeCodesFilename, siteCustomisedAward)

        'employee codes
        Filename = dir & StringTable.StringTable.GetMessageText(52328) & Format(PayrunNumber, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(147276) & Format(CInt(GarviDex.TABSClientID), StringTable.StringTable.GetMessageText(147254))
        If WriteFileTextWithConfirm(Form, OverwriteWithoutPrompt, Filename, EmployeeCodesFilename, outErrorMsg) = False Then
            WriteFiles = False
            Exit Function
        End If

        'time file
        Filename = dir & StringTable.StringTable.GetMessageText(52328) & Format(PayrunNumber, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(147284) & Format(CInt(GarviDex.TABSClientID), StringTable.StringTable.GetMessageText(147254))
        If WriteFileTextWithConfirm(Form, OverwriteWithoutPrompt, Filename, TimeFilename, outErrorMsg) = False Then
            WriteFiles = False
            Exit Function
        End If

        ' The completion dialog naming the directory is shown only in prompting mode, so runs with
        ' OverwriteWithoutPrompt set show no dialog when they succeed.
        If Not OverwriteWithoutPrompt Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(147292) & dir & StringTable.StringTable.GetMessageText(34868), MsgBoxStyle.OkOnly, Nothing)
        End If

        WriteFiles = True

    End Function

#End Region

    ''' <summary>
    ''' Site-object counterpart of WriteFiles. On success, each written file name without the
    ''' directory is mapped in Files to OutputDirectory as given, before the separator is added. A
    ''' key already present is kept, so repeated calls can share one list. Every write here passes
    ''' False for OverwriteWithoutPrompt, so an existing file still raises the confirmation dialog
    ''' on Form.
    ''' </summary>
    Public Function WriteFilesAPI2(ByRef Files As SortedList(Of String, String), ByVal Form As Form, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SitePayGroup As ObsaTo.Core.PayGroup, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, ByVal SiteStaffList As ObsaTo.Core.StaffList, ByVal PayrunNumber As Integer, ByVal OutputDirectory As String, ByVal StartDate As Date, ByVal IncludeEmployeeCodes As Boolean, ByVal useSubmit As clSubmitted, ByVal OverwriteWithoutPrompt As Boolean, ByRef outErrorMsg As String) As Boolean
        Dim Filename As String
        Dim dir As String

        Dim EmployeeCodesFilename As String
        Dim TimeFilename As String
        Dim tmpClientID As Integer

        dir = OutputDirectory
        If dir.Substring(dir.Length - 1) <> StringTable.StringTable.GetMessageText(17466) Then
            dir = dir & StringTable.StringTable.GetMessageText(17466)
        End If

        'client ID must be a non zero number
        tmpClientID = 0
        ' Same client ID rule as WriteFiles, but reported through outErrorMsg with no dialog.
        If Not Integer.TryParse(SiteGarviDex.TABSClientID, tmpClientID) OrElse CDbl(SiteGarviDex.TABSClientID) = 0 Then
            outErrorMsg = StringTable.StringTable.GetMessageText(147112)
            WriteFilesAPI2 = False
            Exit Function
        End If

        'header file
        Filename = StringTable.StringTable.GetMessageText(52328) & Format(PayrunNumber, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(147246) & Format(CInt(SiteGarviDex.TABSClientID), StringTable.StringTable.GetMessageText(147254))
        If WriteFileTextWithConfirm(Form, False, dir & Filename, Format(PayrunNumber, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(21468) & Format(StartDate.AddDays(If(SiteGarviDex.FortnightlyTimesheet, 13, 6)), StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(147264), outErrorMsg) = False Then
            WriteFilesAPI2 = False
            Exit Function
        Else
            ' Files is updated only after a successful write, and ContainsKey avoids the exception
            ' SortedList.Add raises for a duplicate key.
            If Not Files.ContainsKey(Filename) Then
                Files.Add(Filename, OutputDirectory)
            End If
        End If

        EmployeeCodesFilename = ""
        ' Fills EmployeeCodesFilename by reference, so it has to precede the employee-codes write
        ' below.
        TimeFilename = writeTimeFilesLandmarkAPI2(SiteGarviDex, SitePayGroup, siteCustomisedAward, SiteStaffList, StartDate, useSubmit, PayrunNumber, EmployeeCodesFilename)

        'employee codes
        Filename = StringTable.StringTable.GetMessageText(52328) & Format(PayrunNumber, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(147276) & Format(CInt(SiteGarviDex.TABSClientID), StringTable.StringTable.GetMessageText(147254))
        If WriteFileTextWithConfirm(Form, False, dir & Filename, EmployeeCodesFilename, outErrorMsg) = False Then
            WriteFilesAPI2 = False
            Exit Function
        Else
            If Not Files.ContainsKey(Filename) Then
                Files.Add(Filename, OutputDirectory)
            End If
        End If

        'time file
        Filename = StringTable.StringTable.GetMessageText(52328) & Format(PayrunNumber, StringTable.StringTable.GetMessageText(133038)) & StringTable.StringTable.GetMessageText(147284) & Format(CInt(SiteGarviDex.TABSClientID), StringTable.StringTable.GetMessageText(147254))
        If WriteFileTextWithConfirm(Form, False, dir & Filename, TimeFilename, outErrorMsg) = False Then
            WriteFilesAPI2 = False
            Exit Function
        Else
            If Not Files.ContainsKey(Filename) Then
                Files.Add(Filename, OutputDirectory)
            End If
        End If

        ' Unlike WriteFiles, no completion dialog is shown; the caller learns the result from the
        ' return value and Files.
        WriteFilesAPI2 = True

    End Function

#Region "Landmark times"

    ''' <summary>
    ''' Returns the time file text, with lines joined by the string-table line separator, and
    ''' appends employee-code lines to EmployeeCodesFile. A submit row produces no lines at all if
    ''' its staff code is not found in stfUse, the staff member is flagged DoNotShowOnTimesheet, or
    ''' no pay group is found.
    ''' </summary>
    Private Function writeTimeFilesLandmark(ByVal PayGroup As clGroups.clPayGroup, ByVal stfUse As clStaff, ByVal PeriodStartDate As Date _
    , ByVal useSubmit As clSubmitted, ByVal SiteRunNumber As Integer, ByRef EmployeeCodesFile As String, siteCustomisedAward As ObsaTo.Core.CustomisedAward) As String
        'exports submitted data for given time period
        'Each submit will be an entry

        Dim RowStop As Integer

        Dim rowNo As Integer
        Dim rowLoop As Integer

        Dim ColNo As Integer

        Dim staffIndex As Integer

        Dim hasHours As Boolean

        Dim HourRatio As Single
        Dim FixedRate As Single
        Dim ColumnIndex As Integer
        Dim ColumnMinutes As Integer

        Dim renamedUsingSubmitColumn As clSubmitted.clColumn

        writeTimeFilesLandmark = ""

        ' With no submit rows the bound is -1, the loop never runs and empty text is returned.
        RowStop = useSubmit.Rows.Count - 1

        For rowLoop = 0 To RowStop

            staffIndex = stfUse.IndexOf(useSubmit.Rows(rowLoop).StaffCode, True)

            If staffIndex = -1 Then
                Continue For
            End If

            If stfUse(staffIndex).DoNotShowOnTimesheet Then
                Continue For
            End If

            If GetPayGroup(stfUse, useSubmit.Rows(rowLoop).StaffCode, PayGroup) Is Nothing Then
                Continue For
            End If

            hasHours = False
            ' Line numbers restart at 1 for each submit row; the counter is passed by reference to
            ' buildTimeColumnDayTypeOutputLine, so role lines continue the same sequence.
            rowNo = 1

            For ColNo = 0 To useSubmit.Columns.Count - 1

                renamedUsingSubmitColumn = useSubmit.Columns(ColNo)

                ' A submit column contributes only if its name exists in the pay group and the
                ' award multiplier for it is non-zero; an unmatched name leaves HourRatio at 0 and
                ' the column is skipped. The ratio serves only as this filter.
                ColumnIndex = PayGroup.IndexOfColumn(renamedUsingSubmitColumn.Name)
                HourRatio = 0
                If ColumnIndex <> -1 Then
                    HourRatio = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(PayGroup.Columns(ColumnIndex), siteCustomisedAward)
                End If

                If HourRatio = 0 Then
                    Continue For
                End If

                If Not renamedUsingSubmitColumn.ShowOnTimesheet Then
                    Continue For
                End If

                ' Minutes are the split minutes plus adjustment hours converted to minutes, e.g.
                ' 450 split minutes with a 0.5 adjustment give 450 + 30 = 480. CInt rounds the sum
                ' to a whole number, and a net zero skips the column.
                ColumnMinutes = CInt(useSubmit.Rows(rowLoop).GetSplitColumnMinutes(ColNo) + useSubmit.Rows(rowLoop).Adjustments(ColNo) * 60.0F)
                If ColumnMinutes = 0 Then
                    Continue For
                End If

                ' Set before the branches below, so a role column with time marks the row even if
                ' its role lines come back empty.
                hasHours = True

                ' Fixed-rate columns emit an amount instead of minutes: hours times the award
                ' fixed rate, e.g. 90 minutes at a rate of 20 gives 1.5 × 20 = 30. CStr formats
                ' the result with the current culture's decimal separator.
                If renamedUsingSubmitColumn.LMFixRate Then
                    ' The separator is added before every line except the first, so the text never
                    ' starts or ends with one.
                    If writeTimeFilesLandmark <> "" Then
                        writeTimeFilesLandmark = writeTimeFilesLandmark & StringTable.StringTable.GetMessageText(4824)
                    End If

                    FixedRate = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(PayGroup.Columns(ColumnIndex), siteCustomisedAward)

                    writeTimeFilesLandmark = writeTimeFilesLandmark & SiteRunNumber & StringTable.StringTable.GetMessageText(21468) & stfUse(staffIndex).ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) & rowNo & StringTable.StringTable.GetMessageText(26814) & PayGroup.Columns(ColumnIndex).PayrollCode & StringTable.StringTable.GetMessageText(147484) & CStr(ColumnMinutes / 60 * FixedRate) & StringTable.StringTable.GetMessageText(147512) & Format(PeriodStartDate, StringTable.StringTable.GetMessageText(147548))
                    rowNo = rowNo + 1
                    Continue For
                End If

                Dim RoleCostString = useSubmit.Rows(rowLoop).GetColumnWage(ColNo, False, useSubmit.Columns, siteCustomisedAward, -1, New List(Of String))

                ' Role columns are expanded by day and may yield several lines or none, so the
                ' separator is added only when both the existing text and RoleLines are non-empty.
                If useSubmit.Columns(ColNo).AssignAsRole Then
                    Dim RoleLines As String = buildTimeColumnDayTypeOutputLine(PeriodStartDate, useSubmit.Rows(rowLoop), useSubmit.Columns(ColNo).Name, stfUse(staffIndex).ExternalPayrollCode, PayGroup.Columns(ColumnIndex).PayrollCode, SiteRunNumber, rowNo)
                    If writeTimeFilesLandmark <> "" AndAlso RoleLines <> "" Then
                        writeTimeFilesLandmark = writeTimeFilesLandmark & StringTable.StringTable.GetMessageText(4824)
                    End If

                    writeTimeFilesLandmark = writeTimeFilesLandmark & RoleLines
                    Continue For
                End If

                If writeTimeFilesLandmark <> "" Then
                    writeTimeFilesLandmark = writeTimeFilesLandmark & StringTable.StringTable.GetMessageText(4824)
                End If

                ' Standard line: the pay-group payroll code and the column's total minutes for the
                ' period, stamped with the period start date.
                writeTimeFilesLandmark = writeTimeFilesLandmark & SiteRunNumber & StringTable.StringTable.GetMessageText(21468) & stfUse(staffIndex).ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) & rowNo & StringTable.StringTable.GetMessageText(26814) & PayGroup.Columns(ColumnIndex).PayrollCode & StringTable.StringTable.GetMessageText(147568) & ColumnMinutes & StringTable.StringTable.GetMessageText(147586) & Format(PeriodStartDate, StringTable.StringTable.GetMessageText(147548))
                rowNo = rowNo + 1

            Next ColNo

            'employee codes, one line per staff member with hours
            If hasHours Then
                ' Appended once for each submit row that produced hours. It gives the period start
                ' and the period's last day, 13 or 6 days on, from the global fortnightly setting.
                If EmployeeCodesFile <> "" Then
                    EmployeeCodesFile = EmployeeCodesFile & StringTable.StringTable.GetMessageText(4824)
                End If

                EmployeeCodesFile = EmployeeCodesFile & SiteRunNumber & StringTable.StringTable.GetMessageText(21468) & stfUse(staffIndex).ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) & Format(PeriodStartDate, StringTable.StringTable.GetMessageText(147548)) & StringTable.StringTable.GetMessageText(21468) & Format(PeriodStartDate.AddDays(CDbl(IIf(GarviDex.FortnightlyTimesheet, 13, 6))), StringTable.StringTable.GetMessageText(147548))
            End If

        Next rowLoop

    End Function

#End Region

#Region "Landmark times API2"

    ''' <summary>
    ''' Produces the same text as writeTimeFilesLandmark, but staff, visibility (HideOnTimesheet),
    ''' pay group and column lookups go through the API helpers and site objects. The fortnight
    ''' length comes from SiteGarviDex. Both builders must change together if the line layout
    ''' changes.
    ''' </summary>
    Private Function writeTimeFilesLandmarkAPI2(ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SitePayGroup As ObsaTo.Core.PayGroup, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, ByVal SiteStaffList As ObsaTo.Core.StaffList, ByVal PeriodStartDate As Date, ByVal useSubmit As clSubmitted, ByVal SiteRunNumber As Integer, ByRef EmployeeCodesFile As String) As String
        'exports submitted data for given time period
        'Each submit will be an entry

        Dim thisStaffMember As ObsaTo.Core.StaffListItem

        Dim RowStop As Integer

        Dim rowNo As Integer
        Dim rowLoop As Integer

        Dim ColNo As Integer

        Dim staffIndex As Integer

        Dim hasHours As Boolean

        Dim HourRatio As Single
        Dim ColumnIndex As Integer
        Dim ColumnMinutes As Integer

        Dim renamedUsingSubmitColumn As clSubmitted.clColumn

        writeTimeFilesLandmarkAPI2 = ""

        RowStop = useSubmit.Rows.Count - 1

        For rowLoop = 0 To RowStop

            ' A staff code not found in SiteStaffList gives -1 and the row is skipped.
            staffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(SiteStaffList, useSubmit.Rows(rowLoop).StaffCode, True)

            If staffIndex = -1 Then
                Continue For
            End If

            ' Items is indexed with the position IndexOf returned, so both must refer to the same
            ' list order.
            thisStaffMember = SiteStaffList.Items(staffIndex)

            If thisStaffMember.HideOnTimesheet Then
                Continue For
            End If

            If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayGroup(thisStaffMember, SitePayGroup) Is Nothing Then
                Continue For
            End If

            hasHours = False
            rowNo = 1

            For ColNo = 0 To useSubmit.Columns.Count - 1

                renamedUsingSubmitColumn = useSubmit.Columns(ColNo)

                ' Same column match and non-zero multiplier filter as the other builder.
                ColumnIndex = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(SitePayGroup, renamedUsingSubmitColumn.Name)
                HourRatio = 0
                If ColumnIndex <> -1 Then
                    HourRatio = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(SitePayGroup.Columns(ColumnIndex), siteCustomisedAward)
                End If

                If HourRatio = 0 Then
                    Continue For
                End If

                If Not renamedUsingSubmitColumn.ShowOnTimesheet Then
                    Continue For
                End If

                ColumnMinutes = CInt(useSubmit.Rows(rowLoop).GetSplitColumnMinutes(ColNo) + useSubmit.Rows(rowLoop).Adjustments(ColNo) * 60.0F)
                If ColumnMinutes = 0 Then
                    Continue For
                End If

                hasHours = True

                ' The fixed rate is fetched inline here, and the amount is computed as hours ×
                ' rate, as in writeTimeFilesLandmark.
                If renamedUsingSubmitColumn.LMFixRate Then
                    If writeTimeFilesLandmarkAPI2 <> "" Then
                        writeTimeFilesLandmarkAPI2 = writeTimeFilesLandmarkAPI2 & StringTable.StringTable.GetMessageText(4824)
                    End If

                    writeTimeFilesLandmarkAPI2 = writeTimeFilesLandmarkAPI2 & SiteRunNumber & StringTable.StringTable.GetMessageText(21468) & thisStaffMember.ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) & rowNo & StringTable.StringTable.GetMessageText(26814) & SitePayGroup.Columns(ColumnIndex).PayrollCode & StringTable.StringTable.GetMessageText(147484) & CStr(ColumnMinutes / 60 * AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(SitePayGroup.Columns(ColumnIndex), siteCustomisedAward)) & StringTable.StringTable.GetMessageText(147512) & Format(PeriodStartDate, StringTable.StringTable.GetMessageText(147548))
                    rowNo = rowNo + 1
                    Continue For
                End If

                Dim RoleCostString = useSubmit.Rows(rowLoop).GetColumnWage(ColNo, False, useSubmit.Columns, siteCustomisedAward, -1, New List(Of String))

                If useSubmit.Columns(ColNo).AssignAsRole Then
                    ' rowNo goes by reference, so each role line advances this row's counter.
                    Dim RoleLines As String = buildTimeColumnDayTypeOutputLine(PeriodStartDate, useSubmit.Rows(rowLoop), useSubmit.Columns(ColNo).Name, thisStaffMember.ExternalPayrollCode, SitePayGroup.Columns(ColumnIndex).PayrollCode, SiteRunNumber, rowNo)
                    If writeTimeFilesLandmarkAPI2 <> "" AndAlso RoleLines <> "" Then
                        writeTimeFilesLandmarkAPI2 = writeTimeFilesLandmarkAPI2 & StringTable.StringTable.GetMessageText(4824)
                    End If

                    writeTimeFilesLandmarkAPI2 = writeTimeFilesLandmarkAPI2 & RoleLines
                    Continue For
                End If

                If writeTimeFilesLandmarkAPI2 <> "" Then
                    writeTimeFilesLandmarkAPI2 = writeTimeFilesLandmarkAPI2 & StringTable.StringTable.GetMessageText(4824)
                End If

                writeTimeFilesLandmarkAPI2 = writeTimeFilesLandmarkAPI2 & SiteRunNumber & StringTable.StringTable.GetMessageText(21468) & thisStaffMember.ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) & rowNo & StringTable.StringTable.GetMessageText(26814) & SitePayGroup.Columns(ColumnIndex).PayrollCode & StringTable.StringTable.GetMessageText(147568) & ColumnMinutes & StringTable.StringTable.GetMessageText(147586) & Format(PeriodStartDate, StringTable.StringTable.GetMessageText(147548))
                rowNo = rowNo + 1

            Next ColNo

            'employee codes, one line per staff member with hours
            If hasHours Then
                If EmployeeCodesFile <> "" Then
                    EmployeeCodesFile = EmployeeCodesFile & StringTable.StringTable.GetMessageText(4824)
                End If

                ' FortnightlyTimesheet is read from SiteGarviDex here, not from the global
                ' GarviDex.
                EmployeeCodesFile = EmployeeCodesFile & SiteRunNumber & StringTable.StringTable.GetMessageText(21468) & thisStaffMember.ExternalPayrollCode.Trim & StringTable.StringTable.GetMessageText(21468) & Format(PeriodStartDate, StringTable.StringTable.GetMessageText(147548)) & StringTable.StringTable.GetMessageText(21468) & Format(PeriodStartDate.AddDays(If(SiteGarviDex.FortnightlyTimesheet, 13, 6)), StringTable.StringTable.GetMessageText(147548))
            End If

        Next rowLoop

    End Function

#End Region

#Region "Common"

    ''' <summary>
    ''' Returns False without touching outErrorMsg when the user cancels the overwrite, and returns
    ''' False with a prefixed exception message when the write throws. Otherwise returns True.
    ''' </summary>
    Private Function WriteFileTextWithConfirm(ByVal Form As Form, ByVal OverwriteWithoutPrompt As Boolean, ByVal Filename As String, ByVal FileText As String, ByRef outErrorMsg As String) As Boolean
        'ask before replacing an existing file, then write the text

        If Not OverwriteWithoutPrompt Then
            If My.Computer.FileSystem.FileExists(Filename) Then
                ' DefaultButton2 makes Cancel the default button, so pressing Enter keeps the
                ' existing file; only a Cancel result aborts.
                If MessageDialogs.MessageBoxCompat.ShowMessage(Form, StringTable.StringTable.GetMessageText(147376) & Filename & StringTable.StringTable.GetMessageText(130576), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
                    Return False
                End If
            End If
        End If

        Try
            ' Replaces any existing file because append is False; ASCII encoding replaces
            ' characters outside that range when writing codes.
            My.Computer.FileSystem.WriteAllText(Filename, FileText, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            outErrorMsg = StringTable.StringTable.GetMessageText(147418) & ex.Message
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Builds the role lines for one submit column over a 14-day window and advances
    ''' consecutiveCount once per line, so the caller's numbering continues. Returns empty text when
    ''' no day has role minutes.
    ''' </summary>
    Private Function buildTimeColumnDayTypeOutputLine(ByVal PeriodStartDate As Date, ByVal rowItem As clSubmitted.clRow, ByVal TimeColName As String, ByVal EmployeeCode As String, ByVal PayrollCode As String, ByVal payrunNo As Integer, ByRef consecutiveCount As Integer) As String
        'one line for a single run of consecutive days with time for the role,
        'otherwise one line for each day with time

        Dim FirstDay As Integer
        Dim PreviousDay As Integer
        Dim DayCount As Integer
        Dim RoleMinutes As Integer
        Dim dayIndex As Integer
        Dim DayNo As Integer
        Dim DayMinutes As Integer
        Dim DayDate As String

        Dim ResultStartDateString As String
        Dim ResultEndDateString As String

        buildTimeColumnDayTypeOutputLine = ""

        ' All three start at -1. DayCount is incremented for the first day too, so after the scan
        ' it equals the number of days with time minus one, which is the offset from FirstDay to
        ' the last day.
        FirstDay = -1
        PreviousDay = -1
        DayCount = -1

        ' Row total for the role, used only in the single-run line; the per-day branch reads each
        ' day's own minutes instead.
        RoleMinutes = rowItem.RoleMinutes(TimeColName, False)

        ' Scans days 0 to 13 even for weekly periods, so rowItem.Days must hold at least 14
        ' entries.
        For dayIndex = 0 To 13
            If rowItem.Days(dayIndex).RoleMinutes(TimeColName, False) > 0 Then
                If FirstDay = -1 Then
                    ' Example: time on days 2, 3 and 4 gives FirstDay 2 and DayCount 2, a run from
                    ' start+2 to start+4. Time on days 1, 2 and 5 stops at day 5 because
                    ' PreviousDay is 2, not 4, so FirstDay is reset and the per-day branch runs.
                    FirstDay = dayIndex
                ElseIf PreviousDay <> dayIndex - 1 Then
                    'days are not consecutive
                    FirstDay = -1
                    Exit For
                End If

                DayCount = DayCount + 1
                PreviousDay = dayIndex
            End If
        Next dayIndex

        ' A single run becomes one line carrying the row's total role minutes, with the run's
        ' first and last dates.
        If FirstDay <> -1 Then
            ResultStartDateString = Format(PeriodStartDate.AddDays(FirstDay), StringTable.StringTable.GetMessageText(131112))
            ResultEndDateString = Format(PeriodStartDate.AddDays(FirstDay + DayCount), StringTable.StringTable.GetMessageText(131112))

            buildTimeColumnDayTypeOutputLine = payrunNo & StringTable.StringTable.GetMessageText(21468) & EmployeeCode.Trim & StringTable.StringTable.GetMessageText(21468) & consecutiveCount & StringTable.StringTable.GetMessageText(26814) & PayrollCode & StringTable.StringTable.GetMessageText(147652) & RoleMinutes & StringTable.StringTable.GetMessageText(147630) & ResultStartDateString & StringTable.StringTable.GetMessageText(21468) & ResultEndDateString & StringTable.StringTable.GetMessageText(134328) & Format(PeriodStartDate, StringTable.StringTable.GetMessageText(147548))
            consecutiveCount = consecutiveCount + 1
        Else
            ' Also reached when no day has time, in which case nothing is added. Otherwise there
            ' is one line per day with minutes, using that day's minutes and its date as both
            ' start and end.
            For DayNo = 0 To 13
                DayMinutes = rowItem.Days(DayNo).RoleMinutes(TimeColName, False)
                If DayMinutes > 0 Then
                    DayDate = Format(PeriodStartDate.AddDays(DayNo), StringTable.StringTable.GetMessageText(131112))

                    If buildTimeColumnDayTypeOutputLine <> "" Then
                        buildTimeColumnDayTypeOutputLine = buildTimeColumnDayTypeOutputLine & StringTable.StringTable.GetMessageText(4824)
                    End If

                    buildTimeColumnDayTypeOutputLine = buildTimeColumnDayTypeOutputLine & payrunNo & StringTable.StringTable.GetMessageText(21468) & EmployeeCode.Trim & StringTable.StringTable.GetMessageText(21468) & consecutiveCount & StringTable.StringTable.GetMessageText(26814) & PayrollCode & StringTable.StringTable.GetMessageText(147568) & DayMinutes & StringTable.StringTable.GetMessageText(147630) & DayDate & StringTable.StringTable.GetMessageText(21468) & DayDate & StringTable.StringTable.GetMessageText(134328) & Format(PeriodStartDate, StringTable.StringTable.GetMessageText(147548))
                    consecutiveCount = consecutiveCount + 1
                End If
            Next DayNo
        End If

    End Function

#End Region

End Class
End Namespace

' Builds a tab-separated payroll text file named paypac.txt from submitted timesheet rows, with
' one line per staff member, pay column and (optionally) department. There are two parallel entry
' paths. WriteFile works from the in-app settings in _comodFiles and a clStaff list, and reports
' through message boxes. WriteFileAPI2 works from ObsaTo.Core objects, returns errors in outError
' and records the written file in a Files list. Each path either calls its Process overload once
' per department with a restriction, or first reassigns unknown paid-split departments and then
' calls Process once. Problems are gathered in a shared ByRef issues string, and any issue stops
' the file being written.
Imports MessageDialogs
Imports RosterRules2

Namespace WelroDex
Public Class clExportPAYPAC

    ''' <summary>
    ''' Returns False when Process reported issues or the write failed, and True otherwise. Every
    ''' failure is shown to the user as a message box on Form. The whole file text is built in
    ''' memory before anything touches the disk.
    ''' </summary>
    Public Function WriteFile(ByVal Form As System.Windows.Forms.Form, ByVal SiteCode As String, ByVal AllDepartments As List(Of clGarviDexSettings.clDepartment), _
           ByVal stfUse As clStaff, ByVal ToDirectory As String, ByVal StartDate As Date, ByVal useSubmit As clSubmitted, ByVal IsWeekly As Boolean, _
           ByVal OverwriteWithoutPrompt As Boolean, ByVal SplitByDepartment As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Boolean

        Dim StrFullFile As String

        StrFullFile = ToDirectory
        ' Ensures a trailing backslash so the file name joins cleanly, e.g. "C:\Out" becomes
        ' "C:\Out\paypac.txt".
        If Not StrFullFile.Substring(StrFullFile.Length - 1) = "\" Then StrFullFile &= "\"
        StrFullFile &= "paypac.txt"

        Dim Issues As String = ""
        ' Selects the pay group in force at StartDate. Process uses it as payUse for column
        ' payroll codes, fixed rates and the alt-rate flags.
        Dim AllFile = _comodFiles.Groups.GetPayGroupAt(StartDate)
        ' A header line and a blank line come first, and every exported line is appended after
        ' them.
        Dim UseFile As String = "Date Order Code Code 2 Hours Rate Type" & vbCrLf & vbCrLf

        If SplitByDepartment Then

            ' In this split mode, each Process call emits only lines for one department. The
            ' output is therefore grouped by department in the order of GarviDex.Departments.
            If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT Then
                For iLoop = 0 To _comodFiles.GarviDex.Departments.Count - 1
                    ' An empty department list is passed here, so Process looks up job numbers
                    ' from GarviDex.Departments instead.
                    Dim tmpFile As String = Process(SiteCode, New List(Of clGarviDexSettings.clDepartment), AllFile, stfUse, StartDate, useSubmit, _comodFiles.GarviDex.Departments(iLoop).Name, True, Issues, False, siteCustomisedAward)
                    If tmpFile <> "" Then UseFile &= tmpFile
                Next
            Else
                ' Otherwise, the caller's department list drives the grouping. Job numbers are
                ' then looked up in that same list inside Process.
                For iLoop = 0 To AllDepartments.Count - 1
                    Dim tmpFile As String = Process(SiteCode, AllDepartments, AllFile, stfUse, StartDate, useSubmit, AllDepartments(iLoop).Name, True, Issues, False, siteCustomisedAward)
                    If tmpFile <> "" Then UseFile &= tmpFile
                Next
            End If

        Else

            ' The guard is needed because ForceSplitsToBeInCorrectMYOBJob falls back to
            ' AllDepartments(0).
            If AllDepartments.Count > 0 Then ForceSplitsToBeInCorrectMYOBJob(useSubmit, AllDepartments, IsWeekly)

            Dim tmpFile As String = Process(SiteCode, AllDepartments, AllFile, stfUse, StartDate, useSubmit, "", False, Issues, False, siteCustomisedAward)
            If tmpFile <> "" Then UseFile &= tmpFile

        End If

        ' Any accumulated issue discards all the built lines, so a partly valid file is never
        ' written.
        If Issues <> "" Then
            MessageBoxCompat.ShowMessage(Form, "Export Error: " & Issues, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        Try
            ' Append is False, so an existing paypac.txt is replaced. With ASCII encoding, any
            ' non-ASCII character in names or codes is written as '?'.
            My.Computer.FileSystem.WriteAllText(StrFullFile, UseFile, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            MessageBoxCompat.ShowMessage(Form, "Export Error: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

        ' When OverwriteWithoutPrompt is True, a successful export shows no message at all.
        If OverwriteWithoutPrompt = False Then
            MessageBoxCompat.ShowMessage(Form, "Export File saved successfully in " & StrFullFile, MsgBoxStyle.OkOnly, Nothing)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Walks every paid split of every row, over 7 days when IsWeekly and 14 otherwise. Any split
    ''' whose Department matches no name in AllDepartments is given the first department's name,
    ''' e.g. "Bar" with departments {"Kitchen","Floor"} becomes "Kitchen". This happens before the
    ''' unsplit export so that split minutes sit under a known department.
    ''' </summary>
    Private Sub ForceSplitsToBeInCorrectMYOBJob(ByRef useSubmit As clSubmitted, ByVal AllDepartments As List(Of clGarviDexSettings.clDepartment), ByVal IsWeekly As Boolean)
        Dim iSplitsTo As Integer

        For iLoop = 0 To useSubmit.Rows.Count - 1
            For iDay = 0 To If(IsWeekly = True, 6, 13)
                For iSplit = 0 To useSubmit.Rows(iLoop).Days(iDay).PaidSplits.Count - 1
                    Dim PaidSplit As clSubmitted.clPaidSplit = useSubmit.Rows(iLoop).Days(iDay).PaidSplits(iSplit)

                    iSplitsTo = -1
                    For iDept = 0 To AllDepartments.Count - 1
                        If PaidSplit.Department = AllDepartments(iDept).Name Then
                            iSplitsTo = iDept
                            Exit For
                        End If
                    Next
                    ' Requires a non-empty AllDepartments; WriteFile only calls this when Count >
                    ' 0.
                    If iSplitsTo = -1 Then PaidSplit.Department = AllDepartments(0).Name

                Next
            Next
        Next

    End Sub


    ''' <summary>
    ''' Returns the concatenated export lines for every matching row, department and column.
    ''' Problems are appended to outIssues, separated by line breaks. RunningParallel selects
    ''' ParallelMYOBJob instead of MYOBJob; WriteFile always passes False.
    ''' </summary>
    Private Function Process(ByVal SiteCode As String, ByVal AllDepartments As List(Of clGarviDexSettings.clDepartment), ByVal payUse As clGroups.clPayGroup, _
           ByVal stfUse As clStaff, ByVal StartDate As Date, ByVal useSubmit As clSubmitted, ByVal RestrictToDepartment As String, _
           ByVal SplitByDepartment As Boolean, ByRef outIssues As String, ByVal RunningParallel As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As String

        Dim retString As String = ""
        Dim iRowStaff As Integer
        Dim UseDepartments As New List(Of String)  ' Deals with staff being in more than 1 department
        Dim Code As String

        For j = 0 To AllDepartments.Count - 1
            UseDepartments.Add(AllDepartments(j).Name)
        Next

        For iLoop = 0 To useSubmit.Rows.Count - 1

            ' Staff are matched by the row's StaffCode. Rows with no matching staff, or with staff
            ' hidden from the timesheet, produce nothing.
            iRowStaff = stfUse.IndexOf(useSubmit.Rows(iLoop).StaffCode, True)
            If iRowStaff = -1 OrElse stfUse(iRowStaff).DoNotShowOnTimesheet Then Continue For

            UseDepartments = StaffRosterHelpers.GetStaffDepartments(SiteCode, stfUse(iRowStaff).Code)
            ' When split, the loop makes one pass per department of the staff member, and none if
            ' they have no departments. When not split, it makes a single pass with an empty
            ' department name.
            For iDept = 0 To If(SplitByDepartment, UseDepartments.Count - 1, 0)

                Dim MYOBJobNumber As String = ""
                Dim UseDeptName As String = ""

                If SplitByDepartment = True Then
                    UseDeptName = UseDepartments(iDept)
                End If

                ' An empty restriction accepts every pass. For example, with restriction "Kitchen"
                ' and staff departments {"Bar","Kitchen"}, only the second pass emits lines.
                If RestrictToDepartment = "" OrElse UseDeptName = RestrictToDepartment Then

                    If SplitByDepartment = True Then
                        ' The job number is left empty when the department is not found, which
                        ' leaves that field blank in the line. It is also left empty whenever the
                        ' export is not split.
                        If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT Then
                            Dim CheckDept As Integer = _comodFiles.GarviDex.Departments.IndexOf(UseDeptName)
                            If CheckDept <> -1 Then
                                If RunningParallel = False Then
                                    MYOBJobNumber = _comodFiles.GarviDex.Departments(CheckDept).MYOBJob
                                Else
                                    MYOBJobNumber = _comodFiles.GarviDex.Departments(CheckDept).ParallelMYOBJob
                                End If
                            End If
                        Else
                            Dim CheckDept As Integer = -1
                            For jLoop = 0 To AllDepartments.Count - 1
                                If AllDepartments(jLoop).Name = UseDeptName Then
                                    CheckDept = jLoop
                                    Exit For
                                End If
                            Next
                            If CheckDept <> -1 Then
                                If RunningParallel = False Then
                                    MYOBJobNumber = AllDepartments(CheckDept).MYOBJob
                                Else
                                    MYOBJobNumber = AllDepartments(CheckDept).ParallelMYOBJob
                                End If
                            End If
                        End If
                    End If

                    ' Continue For here moves to the next department pass, so staff with no pay
                    ' group emit nothing for that department.
                    Dim payGroupForStaff As clGroups.clGroup = GetPayGroup(stfUse, useSubmit.Rows(iLoop).StaffCode, payUse)
                    If payGroupForStaff Is Nothing Then
                        Continue For
                    End If

                    For jCol = 0 To useSubmit.Columns.Count - 1

                        Dim useSubmitColumn As clSubmitted.clColumn = useSubmit.Columns(jCol)
                        Dim MultiplierColumnIndex As Integer = payUse.IndexOfColumn(useSubmitColumn.Name)
                        If MultiplierColumnIndex <> -1 Then AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(payUse.Columns(MultiplierColumnIndex), siteCustomisedAward)

                        ' Only columns shown on the timesheet and not flagged DoNotFeedToPayroll
                        ' are exported.
                        If useSubmitColumn.ShowOnTimesheet = True AndAlso useSubmitColumn.DoNotFeedToPayroll = False Then

                            ' The value is in minutes, because every output divides it by 60.
                            ' Adjustments are in hours and are added only on the first department
                            ' pass, so they are not repeated per department. For example, 450
                            ' split minutes plus a 1.5 adjustment gives 540, printed as "9.00".
                            Dim Hours As Integer = useSubmit.Rows(iLoop).GetSplitColumnMinutes(jCol, UseDeptName) + IIf(iDept = 0, useSubmit.Rows(iLoop).Adjustments(jCol) * 60, 0)

                            ' Zero totals and columns missing from the pay group are skipped, but
                            ' negative totals are still exported.
                            If Hours <> 0 AndAlso MultiplierColumnIndex <> -1 Then

                                Dim Rate As Single = 0
                                Code = payUse.Columns(MultiplierColumnIndex).PayrollCode

                                ' Rate precedence runs: fixed rate (any value other than -1), then
                                ' the alt wage rate or the ordinary wage rate, then the staff base
                                ' hourly rate as fallback.
                                Dim FixedRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(payUse.Columns(MultiplierColumnIndex), siteCustomisedAward)
                                If FixedRate <> -1 Then
                                    Rate = FixedRate
                                Else
                                    If payUse.Columns(MultiplierColumnIndex).UseAltRate Then

                                        ' The alt rate is looked up by the column's
                                        ' NameOrAltBaseRate. A zero result falls back to the base
                                        ' rate as at Now (not StartDate), unless AllowZeroAltRates
                                        ' is set.
                                        Rate = useSubmit.GetAltWageRate(useSubmit.Rows(iLoop).StaffCode, payUse.Columns(MultiplierColumnIndex).NameOrAltBaseRate)

                                        If Rate = 0 AndAlso _comodFiles.GarviDex.AllowZeroAltRates = False Then
                                            Rate = stfUse(iRowStaff).GetBaseHourlyRate(Now, False, "", "")
                                        End If

                                        ' For mapped alt-rate columns, the staff member's own code
                                        ' replaces the pay group's code. An empty code records an
                                        ' issue, and that issue later blocks the whole file.
                                        If payUse.Columns(MultiplierColumnIndex).MapToMYOB = True Then
                                            Code = stfUse(iRowStaff).GetMYOBCodeForAltHourlyRate(payUse.Columns(MultiplierColumnIndex).NameOrAltBaseRate, RunningParallel)
                                            If Code = "" Then
                                                outIssues &= If(outIssues <> "", vbCrLf, "") & stfUse(iRowStaff).FullName(True, False, True, False) & " has an Alt Rate set of " & payUse.Columns(MultiplierColumnIndex).NameOrAlias
                                            End If
                                        End If

                                    Else
                                        Rate = useSubmit.GetWageRate(useSubmit.Rows(iLoop).StaffCode)
                                        ' An ordinary zero wage rate always falls back to the base
                                        ' rate, whatever AllowZeroAltRates says.
                                        If Rate = 0 Then Rate = stfUse(iRowStaff).GetBaseHourlyRate(Now, False, "", "")
                                    End If
                                End If

                                With stfUse(iRowStaff)

                                    ' Manual dollar columns write a "D" line with the amount in
                                    ' the hours position and no rate field. For example, 3000
                                    ' gives "30.00". Each line starts with a tab, so its first
                                    ' field is empty.
                                    If payUse.Columns(MultiplierColumnIndex).IsManual AndAlso payUse.Columns(MultiplierColumnIndex).IsDollars Then
                                        retString &= vbTab & .ExternalPayrollCode.Trim.Replace(vbTab, "") & vbTab & MYOBJobNumber & vbTab & Code & vbTab & Format(Hours / 60, "0.00") & vbTab & "D" & vbCrLf
                                    Else
                                        ' The line is written when the column's wage for this
                                        ' department is non-zero. When AllowZeroAltRates is False,
                                        ' it is written unconditionally.
                                        If (If(useSubmitColumn.NegateForPayroll, -1, 1) * useSubmit.Rows(iLoop).GetColumnWage(jCol, False, useSubmit.Columns, siteCustomisedAward, -1, UseDeptName)) <> 0 OrElse _comodFiles.GarviDex.AllowZeroAltRates = False Then
                                            ' Role columns are split by day from the row's role
                                            ' minutes instead of using the Hours total.
                                            If useSubmit.Columns(jCol).AssignAsRole Then
                                                retString &= GetRolesPAYPACExportString(StartDate, useSubmit.Rows(iLoop), useSubmit.Columns(jCol).Name, .ExternalPayrollCode.Trim.Replace(vbTab, ""), Code, Rate, MYOBJobNumber)

                                            Else
                                                ' Unit line layout: employee, job, rate, code,
                                                ' hours, "U". For example, rate 25.5, code ORD and
                                                ' 540 minutes give "25.50<tab>ORD<tab>9.00<tab>U".
                                                retString &= vbTab & .ExternalPayrollCode.Trim.Replace(vbTab, "") & vbTab & MYOBJobNumber & vbTab & Format(Rate, "0.00") & vbTab & Code & vbTab & Format(Hours / 60, "0.00") & vbTab & "U" & vbCrLf

                                            End If
                                        End If
                                    End If

                                End With

                            End If

                        End If

                    Next

                End If

            Next

        Next

        Return retString

    End Function


    ''' <summary>
    ''' Always scans all 14 days. If the role's minutes fall on one unbroken run of days, one line
    ''' is written with the row's total role minutes and the first and last day names. Otherwise one
    ''' line per worked day is written. If no day has role minutes, the result is an empty string.
    ''' Dept is written in the job-number field.
    ''' </summary>
    Private Function GetRolesPAYPACExportString(ByVal StartDate As Date, ByVal useRow As clSubmitted.clRow, ByVal ColumnUse As String, ByVal EmployeeCode As String, ByVal MYOBCode As String, ByVal Rate As Single, ByVal Dept As String) As String

        Dim retString As String = ""
        Dim iFoundRoleIndex As Integer = -1
        Dim iLastRoleIndex As Integer = -1
        Dim iExtraDays As Integer = -1
        Dim TotalMinutes As Integer = useRow.RoleMinutes(ColumnUse, False)

        ' Check whether the role was worked on consecutive days only
        For iDay = 0 To 13

            If useRow.Days(iDay).RoleMinutes(ColumnUse, False) > 0 Then

                If iFoundRoleIndex = -1 Then
                    iFoundRoleIndex = iDay
                    ' iExtraDays starts at -1, so after the scan it holds the run length minus
                    ' one. For example, minutes on days 2, 3 and 4 give iFoundRoleIndex 2 and
                    ' iExtraDays 2.
                    iExtraDays += 1
                    iLastRoleIndex = iDay
                ElseIf iLastRoleIndex = iDay - 1 Then
                    iExtraDays += 1
                    iLastRoleIndex = iDay
                Else
                    ' A gap resets the start index, e.g. minutes on days 1 and 3. That forces the
                    ' per-day branch below.
                    iFoundRoleIndex = -1
                    Exit For
                End If

            End If

        Next

        If iFoundRoleIndex <> -1 Then

            ' The "ddd" format gives abbreviated day names in the current culture. With a run over
            ' days 2 to 4, these are the names of StartDate+2 and StartDate+4.
            Dim FromDate As String = Format(StartDate.AddDays(iFoundRoleIndex), "ddd")
            Dim ToDate As String = Format(StartDate.AddDays(iFoundRoleIndex + iExtraDays), "ddd")
            retString &= vbTab & EmployeeCode & vbTab & Dept & vbTab & Format(Rate, "0.00") & vbTab & MYOBCode & vbTab & Format(TotalMinutes / 60, "0.00") & vbTab & "U" & vbTab & FromDate & vbTab & ToDate & vbCrLf

        Else

            ' Per-day lines repeat the same day name as both From and To, and use that day's
            ' minutes instead of the row total.
            For iDay = 0 To 13
                Dim DayMinutes As Integer = useRow.Days(iDay).RoleMinutes(ColumnUse, False)
                If DayMinutes > 0 Then
                    Dim DayDate As String = Format(StartDate.AddDays(iDay), "ddd")
                    retString &= vbTab & EmployeeCode & vbTab & Dept & vbTab & Format(Rate, "0.00") & vbTab & MYOBCode & vbTab & Format(DayMinutes / 60, "0.00") & vbTab & "U" & vbTab & DayDate & vbTab & DayDate & vbCrLf
                End If
            Next

        End If

        Return retString

    End Function

    ''' <summary>
    ''' Follows the same flow as WriteFile, driven by ObsaTo.Core settings, departments and staff.
    ''' It shows no messages: errors go to outError, and on success the file name maps to
    ''' ToDirectory in Files. RunningParallel is passed through so parallel job and payroll codes
    ''' can be used.
    ''' </summary>
    Public Function WriteFileAPI2(ByRef Files As SortedList(Of String, String), ByRef outError As String, ByVal SiteCode As String, ByVal RunningParallel As Boolean, ByVal PayrollGarviDex As ObsaTo.Core.GarviDexSettings, ByVal PayrollPayDetails As ObsaTo.Core.PayDetails, ByVal PayrollPayGroup As ObsaTo.Core.PayGroup, ByVal payrollCustomisedAward As ObsaTo.Core.CustomisedAward, ByVal SiteDepts As ObsaTo.Core.Departments, ByVal SiteStaffList As ObsaTo.Core.StaffList, ByVal ToDirectory As String, ByVal StartDate As Date, ByVal useSubmit As clSubmitted, ByVal IsWeekly As Boolean, ByVal SplitByDepartment As Boolean) As Boolean

        Dim StrFullFile As String
        Dim StrFileName As String

        StrFullFile = ToDirectory
        ' Adds the backslash for the write path only. The bare file name is kept separately
        ' because it is the key used in Files.
        If Not StrFullFile.Substring(StrFullFile.Length - 1) = "\" Then StrFullFile &= "\"
        StrFileName = "paypac.txt"

        Dim Issues As String = ""
        Dim UseFile As String = "Date Order Code Code 2 Hours Rate Type" & vbCrLf & vbCrLf
        Dim Extra As String

        If SplitByDepartment Then

            ' Department keys of SiteDepts drive the per-department passes and set the output
            ' order.
            For iLoop = 0 To SiteDepts.Items.Count - 1

                Extra = Process(SiteCode, RunningParallel, PayrollGarviDex, PayrollPayDetails, PayrollPayGroup, payrollCustomisedAward, SiteDepts, SiteStaffList, StartDate, useSubmit, SiteDepts.Items.Keys(iLoop), True, Issues)
                If Extra <> "" Then UseFile &= Extra

            Next

        Else

            ' The guard is needed because the overload below falls back to the key at index 0.
            If SiteDepts.Items.Count > 0 Then ForceSplitsToBeInCorrectMYOBJob(useSubmit, SiteDepts, IsWeekly)

            Extra = Process(SiteCode, RunningParallel, PayrollGarviDex, PayrollPayDetails, PayrollPayGroup, payrollCustomisedAward, SiteDepts, SiteStaffList, StartDate, useSubmit, "", False, Issues)
            If Extra <> "" Then UseFile &= Extra

        End If

        If Issues <> "" Then
            outError = "Export Error: " & Issues
            Return False
        End If

        Try
            ' Overwrites any existing file, with the same ASCII behaviour as WriteFile.
            My.Computer.FileSystem.WriteAllText(StrFullFile & StrFileName, UseFile, False, System.Text.Encoding.ASCII)

            ' An existing paypac.txt entry is left as it is. The stored directory is ToDirectory
            ' as passed in, without the added backslash.
            If Not Files.ContainsKey(StrFileName) Then
                Files.Add(StrFileName, ToDirectory)
            End If

        Catch ex As Exception
            outError = "Export Error: " & ex.Message
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Same reassignment as the list overload, but membership is tested by key in SiteDepts.Items.
    ''' Unknown departments take the key at index 0.
    ''' </summary>
    Private Sub ForceSplitsToBeInCorrectMYOBJob(ByRef useSubmit As clSubmitted, ByVal SiteDepts As ObsaTo.Core.Departments, ByVal IsWeekly As Boolean)

        For iLoop = 0 To useSubmit.Rows.Count - 1
            For iDay = 0 To If(IsWeekly = True, 6, 13)
                For iSplit = 0 To useSubmit.Rows(iLoop).Days(iDay).PaidSplits.Count - 1
                    Dim PaidSplit As clSubmitted.clPaidSplit = useSubmit.Rows(iLoop).Days(iDay).PaidSplits(iSplit)

                    If Not SiteDepts.Items.ContainsKey(PaidSplit.Department) Then
                        PaidSplit.Department = SiteDepts.Items.Keys(0)
                    End If

                Next
            Next
        Next

    End Sub


    ''' <summary>
    ''' Mirrors the other Process overload, but reads staff, pay group and departments from
    ''' ObsaTo.Core objects. RunningParallel here selects parallel job codes and parallel alt-rate
    ''' payroll codes.
    ''' </summary>
    Private Function Process(ByVal SiteCode As String, ByVal RunningParallel As Boolean, ByVal PayrollGarviDex As ObsaTo.Core.GarviDexSettings, ByVal PayrollPayDetails As ObsaTo.Core.PayDetails, _
                             ByVal PayrollPayGroup As ObsaTo.Core.PayGroup, payrollCustomisedAward As ObsaTo.Core.CustomisedAward, ByVal SiteDepts As ObsaTo.Core.Departments, ByVal SiteStaffList As ObsaTo.Core.StaffList, _
                             ByVal StartDate As Date, ByVal useSubmit As clSubmitted, ByVal RestrictToDepartment As String, ByVal SplitByDepartment As Boolean, ByRef outIssues As String) As String

        Dim retString As String = ""
        Dim iRowStaff As Integer
        Dim UseDepartments As New List(Of String)
        Dim Code As String

        For j = 0 To SiteDepts.Items.Count - 1
            UseDepartments.Add(SiteDepts.Items.Keys(j))
        Next

        For iLoop = 0 To useSubmit.Rows.Count - 1

            iRowStaff = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(SiteStaffList, useSubmit.Rows(iLoop).StaffCode, True)
            ' Staff not found, or marked HideOnTimesheet, produce no lines.
            If iRowStaff = -1 OrElse SiteStaffList.Items(iRowStaff).HideOnTimesheet Then Continue For

            Dim StaffItem As ObsaTo.Core.StaffListItem = SiteStaffList.Items(iRowStaff)

            UseDepartments = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDepartments(StaffItem, SiteCode, SiteDepts)
            For iDept = 0 To If(SplitByDepartment, UseDepartments.Count - 1, 0)

                Dim Print_MYOBJob As String = ""
                Dim UseDeptName As String = ""

                If SplitByDepartment = True Then
                    UseDeptName = UseDepartments(iDept)
                End If

                If RestrictToDepartment = "" OrElse UseDeptName = RestrictToDepartment Then

                    If SplitByDepartment = True Then
                        ' The job code comes from SiteDepts by key. An unknown department leaves
                        ' it empty.
                        If SiteDepts.Items.ContainsKey(UseDeptName) Then
                            Print_MYOBJob = If(RunningParallel, SiteDepts.Items(UseDeptName).ParallelJobCode, SiteDepts.Items(UseDeptName).MYOBJob)
                        End If
                    End If

                    ' Continue For skips only this department pass when the staff member has no
                    ' pay group.
                    Dim payGroupForStaff As ObsaTo.Core.Group = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayGroup(StaffItem, PayrollPayGroup)
                    If payGroupForStaff Is Nothing Then
                        Continue For
                    End If

                    For jCol = 0 To useSubmit.Columns.Count - 1

                        Dim useSubmitColumn As clSubmitted.clColumn = useSubmit.Columns(jCol)
                        Dim MultiplierColumnIndex As Integer = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(PayrollPayGroup, useSubmitColumn.Name)
                        If MultiplierColumnIndex <> -1 Then WelroDex.AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(PayrollPayGroup.Columns(MultiplierColumnIndex), payrollCustomisedAward)

                        If useSubmitColumn.ShowOnTimesheet = True AndAlso useSubmitColumn.DoNotFeedToPayroll = False Then

                            ' Minutes, with hour adjustments added on the first pass only, exactly
                            ' as in the other overload.
                            Dim Hours As Integer = useSubmit.Rows(iLoop).GetSplitColumnMinutes(jCol, UseDeptName) + IIf(iDept = 0, useSubmit.Rows(iLoop).Adjustments(jCol) * 60, 0)

                            If Hours <> 0 AndAlso MultiplierColumnIndex <> -1 Then

                                Dim Rate As Single = 0
                                Code = PayrollPayGroup.Columns(MultiplierColumnIndex).PayrollCode

                                Dim FixedRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(PayrollPayGroup.Columns(MultiplierColumnIndex), payrollCustomisedAward)
                                ' -1 from GetFixedRate is treated as "no fixed rate".
                                If FixedRate <> -1 Then
                                    Rate = FixedRate
                                Else
                                    If PayrollPayGroup.Columns(MultiplierColumnIndex).UseAltRate Then

                                        Rate = useSubmit.GetAltWageRate(useSubmit.Rows(iLoop).StaffCode, PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAltBaseRate(PayrollPayGroup.Columns(MultiplierColumnIndex)))

                                        If Rate = 0 AndAlso PayrollGarviDex.AllowZeroAltRates = False Then
                                            'extra check for blank alt rate for WageRate. Revert to BaseRate
                                            Rate = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(StaffItem, Now, PayrollPayDetails, PayrollGarviDex, False, "")
                                        End If

                                        If PayrollPayGroup.Columns(MultiplierColumnIndex).MapToMYOB = True Then
                                            ' Looks up the staff alt rate by the column Name,
                                            ' whereas the rate above used NameOrAltBaseRate. If
                                            ' the key is absent, Code keeps the pay group's
                                            ' PayrollCode, so an issue is raised only when that is
                                            ' empty too.
                                            If StaffItem.AltRates.ContainsKey(PayrollPayGroup.Columns(MultiplierColumnIndex).Name) Then
                                                If RunningParallel = False Then
                                                    Code = StaffItem.AltRates(PayrollPayGroup.Columns(MultiplierColumnIndex).Name).PayrollCode
                                                Else
                                                    Code = StaffItem.AltRates(PayrollPayGroup.Columns(MultiplierColumnIndex).Name).ParallelPayrollCode
                                                End If
                                            End If
                                            If Code = "" Then
                                                outIssues &= IIf(outIssues <> "", vbCrLf, "") & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteCode, StaffItem, True, False, False, False, True, False, False, False) & " has an Alt Rate set of " & PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAlias(PayrollPayGroup.Columns(MultiplierColumnIndex))
                                            End If
                                        End If

                                    Else

                                        Rate = useSubmit.GetWageRate(useSubmit.Rows(iLoop).StaffCode)
                                        ' A zero ordinary wage rate always falls back to the base
                                        ' hourly rate as at Now.
                                        If Rate = 0 Then Rate = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(StaffItem, Now, PayrollPayDetails, PayrollGarviDex, False, "")
                                    End If
                                End If

                                With StaffItem
                                    ' Dollar lines use the "D" layout without a rate field, as in
                                    ' the other overload.
                                    If PayrollPayGroup.Columns(MultiplierColumnIndex).IsManual AndAlso PayrollPayGroup.Columns(MultiplierColumnIndex).IsDollars Then
                                        retString &= vbTab & .ExternalPayrollCode.Trim.Replace(vbTab, "") & vbTab & Print_MYOBJob & vbTab & Code & vbTab & Format(Hours / 60, "0.00") & vbTab & "D" & vbCrLf
                                    Else
                                        ' Same emit rule: a non-zero department wage, or
                                        ' AllowZeroAltRates False.
                                        If (If(useSubmitColumn.NegateForPayroll, -1, 1) * useSubmit.Rows(iLoop).GetColumnWage(jCol, False, useSubmit.Columns, payrollCustomisedAward, -1, UseDeptName)) <> 0 OrElse PayrollGarviDex.AllowZeroAltRates = False Then
                                            If useSubmit.Columns(jCol).AssignAsRole Then
                                                retString &= GetRolesPAYPACExportString(StartDate, useSubmit.Rows(iLoop), useSubmit.Columns(jCol).Name, .ExternalPayrollCode.Trim.Replace(vbTab, ""), Code, Rate, Print_MYOBJob)

                                            Else
                                                retString &= vbTab & .ExternalPayrollCode.Trim.Replace(vbTab, "") & vbTab & Print_MYOBJob & vbTab & Format(Rate, "0.00") & vbTab & Code & vbTab & Format(Hours / 60, "0.00") & vbTab & "U" & vbCrLf

                                            End If
                                        End If
                                    End If
                                End With


                            End If

                        End If

                    Next

                End If

            Next

        Next

        ' Empty when nothing matched. Callers then append nothing beyond the header.
        Return retString

    End Function

End Class
End Namespace

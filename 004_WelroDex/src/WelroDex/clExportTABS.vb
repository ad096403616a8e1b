' Builds a payroll text export from submitted timesheets and writes it to a .csv file named after
' the entity and the period end date. WriteXML and WriteXMLAPI2 are the two entry points. Each one
' writes a fixed header, walks the list of clTABSBatch items and appends the blocks produced by
' WriteXMLData or WriteXMLDataAPI2, one per staff member, department, pay column and location,
' numbered through a Count passed ByRef. Before the per-department passes, SortSubmissionByDeptCol
' or its API2 twin moves splits in unlisted departments into a listed one, while
' SortSubmissionIntoDays supplies leave date ranges, the GetEmployeeCode variants pad codes and
' GetLocMinutesAPI2 groups minutes by the site they were reallocated from.
Imports WelroDex.clGroups
Imports WelroDex.modEnums
Imports MessageDialogs
Imports RosterRules2
Imports Txt = StringTable.StringTable

Namespace WelroDex
''' <summary>
''' WriteXML reads the global settings, while WriteXMLAPI2 takes settings, pay details, mappings and
''' staff lists as arguments; the private routines below serve one path or the other.
''' </summary>
Public Class clExportTABS

    ''' <summary>
    ''' Carries one submission to export, its fallback location ID and whether staff may use their
    ''' own mapped location. Only useSubmit, TABSLocationID and MultipleMaps are set by the
    ''' constructor. SiteCode, SiteDepts and SiteStaffList are read by WriteXMLAPI2, so callers of
    ''' that path must assign them separately.
    ''' </summary>
    Public Class clTABSBatch
        Public SiteCode As String
        Public useSubmit As clSubmitted
        ''' <summary>
        ''' Location written for an entry when no department, staff or split location applies; in
        ''' the centrally controlled department path the department's job code is passed instead of
        ''' this value.
        ''' </summary>
        Public TABSLocationID As String
        ''' <summary>
        ''' When True, and sites do not share one entity, a staff member's own mapped location
        ''' (TABSLoc or ExternalPayrollLoc) takes precedence over split-level and batch locations.
        ''' </summary>
        Public MultipleMaps As Boolean
        ''' <summary>
        ''' Department dictionary for this batch's site; when departments are centrally controlled
        ''' and it is non-empty, WriteXMLAPI2 runs one pass per key.
        ''' </summary>
        Public SiteDepts As ObsaTo.Core.Departments
        ''' <summary>
        ''' Staff list searched by staff code in WriteXMLDataAPI2 for names, filters, pay group,
        ''' employee code and base rates.
        ''' </summary>
        Public SiteStaffList As ObsaTo.Core.StaffList

        Public Sub New(ByVal useSubmit As clSubmitted, ByVal TABSLocationID As String, ByVal MultipleMaps As Boolean)
            Me.useSubmit = useSubmit
            Me.TABSLocationID = TABSLocationID
            Me.MultipleMaps = MultipleMaps
        End Sub

    End Class

    ''' <summary>
    ''' Builds the export text for all batches and writes it to OutputDirectory. Returns False when
    ''' the user cancels an overwrite or the write fails, in which case the exception message goes
    ''' to outErrorMsg. Count starts at 1 and is passed ByRef into every WriteXMLData call, so entry
    ''' numbers run on across batches and departments, for example 1 to 5 for the first batch and 6
    ''' onward for the second.
    ''' </summary>
    Function WriteXML(ByVal Form As Form, ByVal SiteCode As String, ByVal payUse As clPayGroup, ByVal IsWeekly As Boolean, ByVal MainSiteName As String, ByVal stfUse As clStaff,
        ByVal OutputDirectory As String, ByVal StartDate As Date,
        ByVal IncludeEmployeeCodes As Boolean,
        ByVal OverrideTABSPayRates As Boolean,
        ByVal Entity As String, ByVal TABSBatch As List(Of clTABSBatch), ByVal PayrollFormat As enmPayrollFormat, ByVal OverwriteWithoutPrompt As Boolean, ByRef outErrorMsg As String,
        ByVal DoingParallel As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward,
        Optional ByVal OnlyForDeptName As String = "", Optional ByVal AssignHrsToMainDept As Boolean = False, Optional ByVal DepartmentsControlledCentrally As Boolean = False,
        Optional ByVal Departments As clGarviDexSettings.clDepartments = Nothing, Optional ByVal MultiSitesToSameTABSEntity As Boolean = False,
        Optional ByVal AllowRatesRegardlessOfAccess As Boolean = False) As Boolean

        Dim s As String

        ' The header opens with a day.month.year hour:minute:second stamp followed by message
        ' text; Now is read once here, so the stamp marks when building began.
        s = "COMMENT: BridaTo Cloud Generated at " & Format(Now, "dd.MM.yyyy HH:mm:ss") & Txt.GetMessageText(181586)
        s = s & vbCrLf & "COMMENT: Outputs TEXT"
        s = s & vbCrLf & "[SHEETS]"
        ' The employee code legend line appears only when codes are included, matching the
        ' per-entry code field that WriteXMLData adds under the same flag.
        If IncludeEmployeeCodes Then
            s = s & vbCrLf & "; " & Entity & " Employee Code"
        End If
        s = s & vbCrLf & "Name" & vbTab & "Date" & vbTab

        ' The header's end date follows IsWeekly: StartDate plus 6 days for a week, plus 13 for a
        ' fortnight, so a 14-day period counts both its first and last day.
        s = s & Txt.GetMessageText(181780) & Format(StartDate.AddDays(IIf(IsWeekly, 6, 13)), "dd/MM/yyyy") & vbCrLf
        'if we have entered the rates into TABs, then instruct TABS to use them
        s &= vbCrLf & IIf(OverrideTABSPayRates, "<O0,1>", Txt.GetMessageText(181880)) & vbCrLf & "[D1,2]" & Txt.GetMessageText(4824)

        ' s2 collects every entry block; Count is the running entry number shared ByRef with
        ' WriteXMLData.
        Dim s2 As String = "", Count As Integer = 1

        ' Without an explicit list, the globally loaded departments are used.
        If Departments Is Nothing Then Departments = GarviDex.Departments

        ' When this location is the payroll bureau under centralised payroll, the site's own
        ' settings are read from the API and their departments replace the list chosen above. A
        ' failed read shows a message, but the export carries on with the earlier list.
        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            Dim cGarviDex As clGarviDexSettings = Nothing
            If Not _comodSerialise.ReadGarviDexSettingsFromAPI(Form, SiteCode, cGarviDex, True, False, False) Then MessageBoxCompat.ShowMessage(Form, "Failed to read from API", MsgBoxStyle.OkOnly, Nothing)
            If cGarviDex IsNot Nothing Then
                Departments = cGarviDex.Departments
            End If
        End If

        ' Ensures a non-null list, so the Count checks below and the Depts argument of
        ' WriteXMLData never see Nothing; an empty list simply means no per-department passes.
        If Departments Is Nothing Then Departments = New clGarviDexSettings.clDepartments

        ' Batches are processed in list order, and their blocks are appended in that order.
        For i As Integer = 0 To TABSBatch.Count - 1
            ' Per-department output applies only when departments are controlled centrally and at
            ' least one exists; the Count > 0 check matters because SortSubmissionByDeptCol falls
            ' back to the first department.
            If DepartmentsControlledCentrally AndAlso Departments IsNot Nothing AndAlso Departments.Count > 0 Then
                ' Runs before the department loop so every paid split names a listed department
                ' and no minutes fall between the passes. It changes the batch's own submission
                ' object.
                SortSubmissionByDeptCol(TABSBatch(i).useSubmit, Departments, IsWeekly)

                ' One WriteXMLData pass per department. Its name goes in as OnlyForDeptName, and
                ' its job code (the parallel one when DoingParallel) takes the place of the
                ' location ID. IsMultipleDepts is True, so each staff member's department list is
                ' just that one name.
                For j As Integer = 0 To Departments.Count - 1
                    s2 = s2 & WriteXMLData(SiteCode, StartDate, payUse, Entity, stfUse, If(DoingParallel, Departments.Item(j).ParallelMYOBJob, Departments.Item(j).MYOBJob),
                        TABSBatch(i).useSubmit, Count, IncludeEmployeeCodes, Departments.Item(j).Name, MainSiteName, AssignHrsToMainDept, TABSBatch(i).MultipleMaps,
                        True, MultiSitesToSameTABSEntity, Departments, PayrollFormat, DoingParallel,
                        siteCustomisedAward, AllowRatesRegardlessOfAccess)
                Next
            Else
                ' Single pass with the batch's location ID. A non-empty OnlyForDeptName still
                ' limits output to that department, and IsMultipleDepts False lets WriteXMLData
                ' build each staff member's own department list.
                s2 = s2 & WriteXMLData(SiteCode, StartDate, payUse, Entity, stfUse, TABSBatch(i).TABSLocationID, TABSBatch(i).useSubmit, Count,
                    IncludeEmployeeCodes, OnlyForDeptName, MainSiteName, AssignHrsToMainDept, TABSBatch(i).MultipleMaps,
                    False, MultiSitesToSameTABSEntity, Departments, PayrollFormat, DoingParallel, siteCustomisedAward, AllowRatesRegardlessOfAccess)
            End If
        Next

        ' The blocks follow the header directly, and an [END] line closes the text.
        s = s & s2
        s = s & vbCrLf & "[END]"

        Dim RootDirectory As String = OutputDirectory

        ' Ensures a trailing backslash before the name is appended; OutputDirectory must be
        ' non-empty, because Substring with a start of -1 on an empty string throws.
        If RootDirectory.Substring(RootDirectory.Length - 1) <> "\" Then RootDirectory &= "\"

        Dim dtxt As String = ""
        ' A department suffix is added only for a single-department run in one of the two
        ' department-file formats, so each department gets its own file; for example, department
        ' Kitchen gives a name ending in _Kitchen.csv.
        If OnlyForDeptName <> "" Then
            If PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then dtxt = "_" & OnlyForDeptName
        End If

        ' The end date in the name follows the fortnightly timesheet setting, not IsWeekly. For
        ' entity "North", the name is bridaTo_north__ followed by the eight-digit end date.
        Dim Filename As String = RootDirectory & "bridaTo_" & Entity.ToLower & Format(StartDate.AddDays(IIf(GarviDex.FortnightlyTimesheet, 13, 6)), "__yyyyMMdd") & dtxt & ".csv"

        ' Without OverwriteWithoutPrompt, an existing file triggers an OK/Cancel warning whose
        ' default button is Cancel, and choosing Cancel returns False without writing.
        ' OverwriteWithoutPrompt skips both this check and the success message at the end.
        If Not OverwriteWithoutPrompt AndAlso My.Computer.FileSystem.FileExists(Filename) Then
            If MessageBoxCompat.ShowMessage(Form, "WARNING: " & Filename & " already exists" & vbCrLf & "Would you like to overwrite it?",
                           MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then Return False
        End If

        Try
            ' The parent folder is created when missing, so a new output directory does not make
            ' the write fail.
            If Not My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.GetParentPath(Filename)) Then My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.GetParentPath(Filename))
            ' Replaces any existing content (append is False) and encodes as ASCII, so characters
            ' outside ASCII, such as accented names, are written as question marks.
            My.Computer.FileSystem.WriteAllText(Filename, s, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' Errors from folder creation or writing are returned through outErrorMsg rather than
            ' a dialog, leaving their display to the caller.
            outErrorMsg = "Failed to write the file." & vbCrLf & ex.Message
            Return False
        End Try
        If Not OverwriteWithoutPrompt Then MessageBoxCompat.ShowMessage(Form, "File written to " & Filename & ".", MsgBoxStyle.OkOnly, Nothing)
        Return True
    End Function

    ''' <summary>
    ''' Reassigns every paid split whose department is not in Depts to the first department, so one
    ''' of WriteXML's per-department passes picks it up. It scans days 0 to 6 for weekly runs and 0
    ''' to 13 otherwise, so splits on days 7 to 13 of a weekly run keep their department. Depts must
    ''' hold at least one entry because Depts(0) is the fallback. The split objects are changed in
    ''' place.
    ''' </summary>
    Private Sub SortSubmissionByDeptCol(ByRef useSubmit As clSubmitted, ByVal Depts As clGarviDexSettings.clDepartments, ByVal IsWeekly As Boolean)
        'Any paid split whose department is not in the list is moved to the first department
        Dim i As Integer, j As Integer, k As Integer, d As Integer, MaximumCol As Integer
        Dim Found As Boolean

        Dim useSP As clSubmitted.clPaidSplit
        For i = 0 To useSubmit.Rows.Count - 1
            MaximumCol = If(IsWeekly, 6, 13)
            For j = 0 To MaximumCol
                For k = 0 To useSubmit.Rows(i).Days(j).PaidSplits.Count - 1
                    useSP = useSubmit.Rows(i).Days(j).PaidSplits(k)

                    ' For example, a split in Bar with departments Kitchen and Floor finds no
                    ' match and is moved to Kitchen.
                    Found = False
                    For d = 0 To Depts.Count - 1
                        If useSP.Department = Depts(d).Name Then Found = True : Exit For
                    Next

                    If Not Found Then useSP.Department = Depts(0).Name

                    useSP = Nothing
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns the entry blocks for one submission, optionally limited to one department, and adds
    ''' 1 to Count for each block written. Each staff row is skipped when the staff member is not
    ''' found, hidden, terminated before StartDate, starting after the period or outside the
    ''' entity's sites. Otherwise, for each department in the staff member's list and each submitted
    ''' column, it writes one block per location entry from GetLocMinutes. A block holds the number,
    ''' name, optional employee code, a location, the payroll code, hours with rate and wage or a
    ''' manual dollar figure, and leave dates for leave columns.
    ''' </summary>
    Private Function WriteXMLData(ByVal SiteCode As String, ByVal StartDate As Date, ByVal payUse As clPayGroup, ByVal Entity As String, ByVal stfUse As clStaff, ByVal TABSLocationID As String, ByVal useSubmit As clSubmitted, ByRef Count As Integer, ByVal IncludeEmployeeCodes As Boolean, ByVal OnlyForDeptName As String, ByVal MainSiteName As String, ByVal AssignHrsToMainDept As Boolean, ByVal MultipleMaps As Boolean, ByVal IsMultipleDepts As Boolean, ByVal MultiSitesToSameTABSEntity As Boolean, ByVal Depts As clGarviDexSettings.clDepartments, ByVal PayrollFormat As enmPayrollFormat, ByVal DoingParallel As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, Optional ByVal AllowRatesRegardlessOfAccess As Boolean = False) As String

        ' Every later department rewrite and read goes through copySubmit, the result of
        ' _comodMain.Clone, rather than through useSubmit.
        Dim copySubmit As clSubmitted = _comodMain.Clone(Of clSubmitted)(useSubmit)

        ' A null department list is treated as empty, so department names are blanked and each
        ' staff member gets only one department pass.
        If Depts Is Nothing Then Depts = New clGarviDexSettings.clDepartments

        Dim s2 As String
        Dim i As Integer, j As Integer, k As Integer
        Dim MainDeptName As String
        Dim StaffIdx As Integer
        Dim APIStaffIdx As Integer
        Dim DepartmentList As List(Of String)
        Dim IsEmptyRow As Boolean
        Dim ColumnAdjusted() As Boolean
        Dim DeptListIdx As Integer
        Dim usePayGroup As clGroup
        Dim ColIdx As Integer
        Dim useCol As clSubmitted.clColumn
        Dim PayColIdx As Integer
        Dim useMultiplier As Single
        Dim IsLeave As Boolean
        Dim PayrollCode As String
        Dim FixedRate As Single
        Dim UseAltRate As Boolean
        Dim AltRateName As String
        Dim IsManualDollars As Boolean
        Dim PaidSplitLocMinutes As List(Of clSubmitted.clLocMinutes)
        Dim LocMinutesIdx As Integer
        Dim AdjustMinutes As Single
        Dim SplitMinutes As Single
        Dim Wage As Single
        Dim PayRate As Single
        Dim DeptIdx As Integer
        Dim ExternalPayrollCode As String
        Dim FirstDayDate As Date, SecondDayDate As Date

        'Assign all hours to the staff member's main department
        If Not (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
            ' Skipped for the payroll bureau under centralised payroll. Otherwise every paid split
            ' on all 14 days moves to the staff member's first department for the site, so the
            ' department filters below see a single department per row.
            If AssignHrsToMainDept Then
                For i = 0 To copySubmit.Rows.Count - 1
                    MainDeptName = StaffRosterHelpers.GetFirstDepartmentName(SiteCode, copySubmit.Rows(i).StaffCode)
                    ' Covers 14 day slots regardless of the period length, so each row's Days must
                    ' hold at least 14 entries.
                    For j = 0 To 13
                        For k = 0 To copySubmit.Rows(i).Days(j).PaidSplits.Count - 1
                            copySubmit.Rows(i).Days(j).PaidSplits(k).Department = MainDeptName
                        Next
                    Next
                Next
            End If
        End If

        ' Sites mapped to this entity, used below to keep only staff whose first site belongs to
        ' it when MainSiteName is set.
        Dim SitesWithTABSEntity As List(Of String) = _comodFiles.GlobalSettings.GetAllSitesWithTABSEntity(Entity, False)

        s2 = ""

        For i = 0 To copySubmit.Rows.Count - 1

            ' The lookup is tried with False and then with True as the second argument; a row
            ' whose staff code matches neither is dropped.
            StaffIdx = stfUse.IndexOf(copySubmit.Rows(i).StaffCode, False)
            If StaffIdx = -1 Then StaffIdx = stfUse.IndexOf(copySubmit.Rows(i).StaffCode, True)
            If StaffIdx = -1 Then Continue For

            ' These filters drop hidden staff, staff terminated before the period starts and staff
            ' starting after its last day, which is StartDate plus 13 for fortnightly timesheets
            ' or plus 6 otherwise.
            If stfUse(StaffIdx).DoNotShowOnTimesheet Then Continue For
            If stfUse(StaffIdx).WasTerminatedBefore(StartDate) Then Continue For
            If stfUse(StaffIdx).WillStartAfter(StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6))) Then Continue For
            ' Applies only when MainSiteName is non-empty. The staff member's first listed site
            ' must be mapped to the entity, so staff with several sites are judged by Sites(0)
            ' alone.
            If MainSiteName <> "" AndAlso Not SitesWithTABSEntity.Contains(stfUse(StaffIdx).Sites(0)) Then Continue For

            ' Builds the departments to loop over for this staff member; in a per-department pass
            ' the list is exactly OnlyForDeptName.
            DepartmentList = New List(Of String)
            If IsMultipleDepts Then
                DepartmentList.Add(OnlyForDeptName)
            Else
                ' For the bureau, the list comes from the API staff record, and only when
                ' departments are shown separately or a department-file format is used; otherwise
                ' it stays empty here.
                If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
                    If _comodFiles.StaffAPI IsNot Nothing Then
                        If GarviDex.ShowDepartmentsSeparatelyOnTimesheet OrElse PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then
                            APIStaffIdx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, stfUse(StaffIdx).Code, True)
                            If APIStaffIdx <> -1 Then DepartmentList = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDepartments(_comodFiles.StaffAPI.Items(APIStaffIdx), SiteCode)
                        End If
                    End If
                Else
                    ' Outside the bureau, the site's department assignments for this staff member
                    ' are used.
                    DepartmentList = StaffRosterHelpers.GetStaffDepartments(SiteCode, stfUse(StaffIdx).Code)
                End If
                ' An empty list becomes a single blank entry, so every staff member still gets one
                ' pass, under a blank name rather than a specific department.
                If DepartmentList.Count = 0 Then DepartmentList.Add("")
            End If

            ' A row is empty when no day holds any paid split; such a row can still produce
            ' entries from adjustments, and its wage is worked out further down.
            IsEmptyRow = True
            For j = 0 To copySubmit.Rows(i).Days.Count - 1
                If copySubmit.Rows(i).Days(j).PaidSplits.Count > 0 Then IsEmptyRow = False : Exit For
            Next

            ' Tracks per column whether this staff member's adjustment has been used yet, so it is
            ' counted once across all departments and locations. It is sized by the pay group's
            ' column count and indexed by submitted column position.
            ColumnAdjusted = New Boolean(payUse.Columns.Count - 1) {}

            For DeptListIdx = 0 To DepartmentList.Count - 1
                ' With no OnlyForDeptName, every department in the list is exported; otherwise
                ' only the matching one is.
                If OnlyForDeptName = "" OrElse DepartmentList(DeptListIdx) = OnlyForDeptName Then

                    ' With no departments configured, the name is blanked before minutes and wages
                    ' are gathered, and the Exit For at the end of this block stops after this
                    ' first pass.
                    If Depts.Count = 0 AndAlso Not IsMultipleDepts Then DepartmentList(DeptListIdx) = ""

                    ' A staff member without a pay group produces no entries for this department.
                    usePayGroup = _comodMain.GetPayGroup(stfUse, copySubmit.Rows(i).StaffCode, payUse)

                    If usePayGroup IsNot Nothing Then
                        ' Column settings come from the pay group column of the same name. A
                        ' submitted column missing from the pay group keeps the defaults set next:
                        ' no multiplier, not leave, blank payroll code, no fixed rate and no
                        ' alternate rate.
                        For ColIdx = 0 To copySubmit.Columns.Count - 1
                            useCol = copySubmit.Columns(ColIdx)
                            PayColIdx = payUse.IndexOfColumn(useCol.Name)

                            useMultiplier = 0
                            IsLeave = False
                            PayrollCode = ""
                            ' -1 marks that no fixed rate applies; any other value from
                            ' GetFixedRate replaces the staff rate further down.
                            FixedRate = -1
                            UseAltRate = False
                            AltRateName = ""
                            IsManualDollars = False

                            If PayColIdx <> -1 Then
                                IsManualDollars = payUse.Columns(PayColIdx).IsDollars AndAlso payUse.Columns(PayColIdx).IsManual
                                useMultiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(payUse.Columns(PayColIdx), siteCustomisedAward)
                                IsLeave = payUse.Columns(PayColIdx).IsLeave
                                PayrollCode = payUse.Columns(PayColIdx).PayrollCode
                                FixedRate = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(payUse.Columns(PayColIdx), siteCustomisedAward)
                                UseAltRate = payUse.Columns(PayColIdx).UseAltRate
                                AltRateName = payUse.Columns(PayColIdx).NameOrAltBaseRate()
                            End If

                            ' Columns hidden from the timesheet or flagged not to feed payroll
                            ' produce nothing, and their adjustments are not written either.
                            If useCol.ShowOnTimesheet AndAlso Not useCol.DoNotFeedToPayroll Then
                                PaidSplitLocMinutes = copySubmit.Rows(i).GetLocMinutes(ColIdx, DepartmentList(DeptListIdx))

                                ' One block per location entry; minutes are divided by location,
                                ' but the adjustment attaches to the first entry only.
                                For LocMinutesIdx = 0 To PaidSplitLocMinutes.Count - 1
                                    'the adjustments are only added once per column
                                    AdjustMinutes = 0
                                    ' The adjustment is stored in hours and becomes minutes here,
                                    ' added only to the first location of the first listed
                                    ' department. For example, 480 split minutes plus an
                                    ' adjustment of 1.5 give 480 + 90 = 570 minutes, written as
                                    ' 9.5 hours. If OnlyForDeptName excludes the first listed
                                    ' department, no adjustment is added.
                                    If DeptListIdx = 0 AndAlso LocMinutesIdx = 0 AndAlso Not ColumnAdjusted(ColIdx) Then
                                        AdjustMinutes = copySubmit.Rows(i).Adjustments(ColIdx) * 60
                                    End If

                                    SplitMinutes = PaidSplitLocMinutes(LocMinutesIdx).Minutes + AdjustMinutes
                                    ' Set on the column's first visit whether or not an adjustment
                                    ' was added, which closes the column for later departments and
                                    ' locations.
                                    ColumnAdjusted(ColIdx) = True

                                    ' The wage for this location and department comes from the
                                    ' row; columns flagged NegateForPayroll have the sign flipped,
                                    ' so 120.00 becomes -120.00.
                                    Wage = IIf(useCol.NegateForPayroll, -1, 1) * copySubmit.Rows(i).GetLocWage(PaidSplitLocMinutes(LocMinutesIdx).SiteName, DepartmentList(DeptListIdx), ColIdx, False, copySubmit.Columns, siteCustomisedAward)

                                    ' A block is written when either minutes or wage are non-zero,
                                    ' so a column with a wage but no minutes still appears.
                                    If SplitMinutes <> 0 OrElse Wage <> 0 Then
                                        ' Each block opens with the current Count, which is
                                        ' incremented only after the block is complete.
                                        s2 = s2 & Txt.GetMessageText(182298) & Count.ToString() & Txt.GetMessageText(181586)

                                        If StaffIdx <> -1 Then
                                            s2 = s2 & Txt.GetMessageText(182452) & stfUse(StaffIdx).FirstName & Txt.GetMessageText(182484)
                                            s2 = s2 & Txt.GetMessageText(182398) & stfUse(StaffIdx).Surname & Txt.GetMessageText(182424)
                                        Else
                                            s2 &= Txt.GetMessageText(182336)
                                            s2 = s2 & Txt.GetMessageText(182398) & copySubmit.Rows(i).StaffCode & Txt.GetMessageText(182424)
                                        End If

                                        ' Employee codes come from GetEmployeeCode, padded to at
                                        ' least four characters.
                                        If IncludeEmployeeCodes Then
                                            s2 = s2 & Txt.GetMessageText(182518) & GetEmployeeCode(stfUse(StaffIdx)) & Txt.GetMessageText(182554)
                                        End If

                                        ' Location priority runs as follows. In the
                                        ' department-file formats, the department's job code (the
                                        ' parallel code when DoingParallel) is used, or the batch
                                        ' location. For a single-department run, the batch
                                        ' location is used, or fixed text when it is blank. With
                                        ' departments shown separately, the department's job code
                                        ' is used, or the batch location. After that come the
                                        ' staff member's TABSLoc when MultipleMaps is on and
                                        ' entities are not shared, then the entry's LocationID,
                                        ' and last the batch location.
                                        If PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then
                                            DeptIdx = Depts.IndexOf(DepartmentList(DeptListIdx))
                                            If DeptIdx <> -1 Then
                                                ExternalPayrollCode = Depts(DeptIdx).MYOBJob
                                                If DoingParallel Then ExternalPayrollCode = Depts(DeptIdx).ParallelMYOBJob
                                                ' A job code containing message-text entry 12144 is
                                                ' split on tabs and the second field is written, so
                                                ' such a code must contain at least one tab or
                                                ' Split(...)(1) throws.
                                                If ExternalPayrollCode.Contains(Txt.GetMessageText(12144)) Then
                                                    s2 = s2 & Txt.GetMessageText(182592) & ExternalPayrollCode.Split(ControlChars.Tab)(1) & Txt.GetMessageText(182624)
                                                Else
                                                    s2 = s2 & Txt.GetMessageText(182592) & ExternalPayrollCode & Txt.GetMessageText(182624)
                                                End If
                                            Else
                                                s2 = s2 & Txt.GetMessageText(182592) & TABSLocationID & Txt.GetMessageText(182624)
                                            End If
                                        ElseIf OnlyForDeptName <> "" Then
                                            ' A blank batch location writes fixed message text
                                            ' instead of an empty location field.
                                            If TABSLocationID = "" Then
                                                s2 &= Txt.GetMessageText(182658)
                                            Else
                                                s2 = s2 & Txt.GetMessageText(182592) & TABSLocationID & Txt.GetMessageText(182624)
                                            End If
                                        ElseIf GarviDex.ShowDepartmentsSeparatelyOnTimesheet AndAlso Depts.Count > 0 Then
                                            DeptIdx = Depts.IndexOf(DepartmentList(DeptListIdx))
                                            If DeptIdx <> -1 Then
                                                s2 = s2 & Txt.GetMessageText(182592) & If(DoingParallel, Depts(DeptIdx).ParallelMYOBJob, Depts(DeptIdx).MYOBJob) & Txt.GetMessageText(182624)
                                            Else
                                                s2 = s2 & Txt.GetMessageText(182592) & TABSLocationID & Txt.GetMessageText(182624)
                                            End If
                                        ElseIf stfUse(StaffIdx).TABSLoc <> "" AndAlso MultipleMaps AndAlso Not MultiSitesToSameTABSEntity Then
                                            s2 = s2 & Txt.GetMessageText(182592) & stfUse(StaffIdx).TABSLoc & Txt.GetMessageText(182624)
                                        ElseIf PaidSplitLocMinutes(LocMinutesIdx).LocationID <> "" Then
                                            s2 = s2 & Txt.GetMessageText(182592) & PaidSplitLocMinutes(LocMinutesIdx).LocationID & Txt.GetMessageText(182624)
                                        Else
                                            s2 = s2 & Txt.GetMessageText(182592) & TABSLocationID & Txt.GetMessageText(182624)
                                        End If

                                        ' The payroll code is blank when the submitted column has
                                        ' no match in the pay group.
                                        s2 = s2 & Txt.GetMessageText(182726) & PayrollCode & Txt.GetMessageText(182760)

                                        ' Rate order: the column's fixed rate if set; otherwise
                                        ' the submission's alternate rate or plain wage rate for
                                        ' this staff member, falling back to the staff base hourly
                                        ' rate as of Now when that is zero. For example, a
                                        ' submitted rate of 0 and a base rate of 28.50 give 28.50
                                        ' before loading.
                                        PayRate = 0
                                        If FixedRate = -1 Then
                                            If UseAltRate Then
                                                PayRate = copySubmit.GetAltWageRate(copySubmit.Rows(i).StaffCode, AltRateName)
                                                If PayRate = 0 Then PayRate = stfUse(StaffIdx).GetBaseHourlyRate(Now, AllowRatesRegardlessOfAccess, "", "")
                                            Else
                                                PayRate = copySubmit.GetWageRate(copySubmit.Rows(i).StaffCode)
                                                If PayRate = 0 Then PayRate = stfUse(StaffIdx).GetBaseHourlyRate(Now, AllowRatesRegardlessOfAccess, "", "")
                                            End If
                                        Else
                                            PayRate = FixedRate
                                        End If

                                        ' The chosen rate then passes through
                                        ' GetHourlyRateLoadedAndMultiplied with the column
                                        ' multiplier, the pay group's casual loading and the
                                        ' column's NoCasLoad flag.
                                        PayRate = _comodMain.GetHourlyRateLoadedAndMultiplied(PayRate, useMultiplier, usePayGroup.CasLoad, useCol.NoCasLoad)

                                        ' A row without any paid splits takes its wage from the
                                        ' adjustment alone: a rate of 30 with a 90-minute
                                        ' adjustment gives Round(30 × Round(1.5, 2), 2) = 45.00.
                                        If IsEmptyRow AndAlso AdjustMinutes > 0 Then
                                            Wage = Math.Round(PayRate * Math.Round(AdjustMinutes / 60, 2), 2)
                                        End If

                                        ' For manual-dollar columns, the minutes divided by 60 go
                                        ' into the same field the wage uses otherwise, with no
                                        ' hours or rate lines, so a stored 3000 gives 50. For the
                                        ' sign flip, the formatted string is converted back to a
                                        ' number and then multiplied.
                                        If IsManualDollars Then
                                            s2 &= Txt.GetMessageText(182796)
                                            s2 &= Txt.GetMessageText(182846)
                                            s2 &= Txt.GetMessageText(182936) & IIf(useCol.NegateForPayroll, -1, 1) * Format(SplitMinutes / 60, Txt.GetMessageText(17134)) & Txt.GetMessageText(182970) & Txt.GetMessageText(4824)
                                        Else
                                            ' Other columns write the hours (minutes / 60, sign
                                            ' flipped for NegateForPayroll), the loaded rate and
                                            ' the wage, each formatted with a format string from
                                            ' the message table.
                                            s2 &= Txt.GetMessageText(183002) & IIf(useCol.NegateForPayroll, -1, 1) * Format(SplitMinutes / 60, Txt.GetMessageText(17134)) & Txt.GetMessageText(183024) & Txt.GetMessageText(4824)
                                            s2 = s2 & Txt.GetMessageText(183044) & Format(PayRate, Txt.GetMessageText(4932)) & Txt.GetMessageText(183084)
                                            s2 = s2 & Txt.GetMessageText(182936) & Format(Wage, Txt.GetMessageText(17134)) & Txt.GetMessageText(183126)
                                        End If

                                        ' Leave columns also carry the first and last day of the
                                        ' period that have minutes in this column, as found by
                                        ' SortSubmissionIntoDays.
                                        If IsLeave Then
                                            SortSubmissionIntoDays(StartDate, copySubmit.Rows(i), ColIdx, FirstDayDate, SecondDayDate)
                                            s2 = s2 & Txt.GetMessageText(183162) & Format(FirstDayDate, "dd/MM/yyyy") & Txt.GetMessageText(183190)
                                            s2 = s2 & Txt.GetMessageText(183220) & Format(SecondDayDate, "dd/MM/yyyy") & Txt.GetMessageText(183244)
                                        End If

                                        ' Closes the block; Count advances, so the next block in
                                        ' this call or a later one gets the next number.
                                        s2 &= Txt.GetMessageText(183270)
                                        Count += 1
                                    End If

                                    ' In plain TABS format with unshared entities, only the first
                                    ' location entry per column is written, and later location
                                    ' entries for that column produce no block.
                                    If PayrollFormat = enmPayrollFormat.TABS AndAlso Not MultiSitesToSameTABSEntity Then Exit For
                                Next
                            End If

                            useCol = Nothing
                        Next
                    End If

                    ' With no departments configured, only the first entry of the department list
                    ' is processed.
                    If Depts.Count = 0 Then Exit For
                End If
            Next

        Next

        Return s2

    End Function

    ''' <summary>
    ''' Returns the dates of the first and last of the 14 days whose minutes in column ColIndex are
    ''' above zero, as offsets from StartDate. For example, minutes on days 2 and 9 give StartDate +
    ''' 2 and StartDate + 9. When no day has minutes, the starting values stay and the result is
    ''' StartDate + 13 and StartDate. Days is read up to index 13 whatever the period length.
    ''' </summary>
    Private Sub SortSubmissionIntoDays(ByVal StartDate As Date, ByVal subRow As clSubmitted.clRow, ByVal ColIndex As Integer, ByRef FirstDayDate As Date, ByRef SecondDayDate As Date)
        'Find the first and last day of the period with minutes in the column
        Dim FirstDay As Integer = 13, LastDay As Integer = 0

        For DayIdx As Integer = 0 To 13
            If subRow.Days(DayIdx).SplitColumnMinutes(ColIndex) > 0 Then
                If DayIdx < FirstDay Then FirstDay = DayIdx
                If DayIdx > LastDay Then LastDay = DayIdx
            End If
        Next

        FirstDayDate = StartDate.AddDays(FirstDay)
        SecondDayDate = StartDate.AddDays(LastDay)
    End Sub

    ''' <summary>
    ''' Starts from the staff member's external payroll code. When the session user name equals
    ''' either of two message-text entries and the first custom field is non-empty, that field is
    ''' used instead. The result is then extended with message-text entry 4832 until it is at least
    ''' four characters long, and a code of four or more characters is returned unchanged.
    ''' </summary>
    Private Function GetEmployeeCode(ByVal Staff As clStaff.Entry) As String
        Dim EmployeeCode As String = Staff.ExternalPayrollCode

        If Cloud.Session.modSession.Username = Txt.GetMessageText(183306) OrElse Cloud.Session.modSession.Username = Txt.GetMessageText(183326) Then
            If Staff.Custom.Count > 0 AndAlso Staff.Custom(0) <> "" Then EmployeeCode = Staff.Custom(0)
        End If

        Do While EmployeeCode.Length < 4
            EmployeeCode &= Txt.GetMessageText(4832)
        Loop

        Return EmployeeCode
    End Function

    ''' <summary>
    ''' Produces entry blocks grouped by site rather than by department. For each site in
    ''' GarviDex.Sites, or only the one named OnlyForSiteName, every staff row whose staff member is
    ''' in the department named after that site gets one block per feeding column, using that site's
    ''' split minutes and location ID. Count advances as in WriteXMLData. It works on useSubmit
    ''' directly, applies no termination, start-date or entity filters, and passes False for the
    ''' rates-regardless-of-access argument.
    ''' </summary>
    Private Function WriteXMLDataBySite(ByVal SiteCode As String, ByVal StartDate As Date, ByVal payUse As clPayGroup, ByVal stfUse As clStaff, ByVal useSubmit As clSubmitted, ByRef Count As Integer, ByVal IncludeEmployeeCodes As Boolean, ByVal OnlyForSiteName As String, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As String

        Dim s2 As String = ""
        Dim SiteIdx As Integer, i As Integer
        Dim StaffIdx As Integer
        Dim usePayGroup As clGroup
        Dim ColumnAdjusted() As Boolean
        Dim ColIdx As Integer
        Dim useCol As clSubmitted.clColumn
        Dim PayColIdx As Integer
        Dim useMultiplier As Single
        Dim IsLeave As Boolean
        Dim PayrollCode As String
        Dim FixedRate As Single
        Dim UseAltRate As Boolean
        Dim AltRateName As String
        Dim IsManualDollars As Boolean
        Dim SplitMinutes As Single
        Dim Wage As Single
        Dim PayRate As Single
        Dim FirstDayDate As Date, SecondDayDate As Date

        For SiteIdx = 0 To GarviDex.Sites.Count - 1
            If OnlyForSiteName = "" OrElse GarviDex.Sites(SiteIdx).SiteName = OnlyForSiteName Then

                For i = 0 To useSubmit.Rows.Count - 1
                    ' Only the True form of the lookup is tried here.
                    StaffIdx = stfUse.IndexOf(useSubmit.Rows(i).StaffCode, True)
                    If StaffIdx = -1 Then Continue For
                    If stfUse(StaffIdx).DoNotShowOnTimesheet Then Continue For
                    ' Membership is tested by passing the site's name as the department name.
                    If Not StaffRosterHelpers.IsStaffInDepartment(SiteCode, stfUse(StaffIdx).Code, GarviDex.Sites(SiteIdx).SiteName) Then Continue For

                    usePayGroup = _comodMain.GetPayGroup(stfUse, useSubmit.Rows(i).StaffCode, payUse)
                    If usePayGroup Is Nothing Then Continue For

                    ' Recreated for every staff row in every site pass.
                    ColumnAdjusted = New Boolean(payUse.Columns.Count - 1) {}

                    For ColIdx = 0 To useSubmit.Columns.Count - 1
                        useCol = useSubmit.Columns(ColIdx)
                        PayColIdx = payUse.IndexOfColumn(useCol.Name)

                        useMultiplier = 0
                        IsLeave = False
                        PayrollCode = ""
                        FixedRate = -1
                        UseAltRate = False
                        AltRateName = ""
                        IsManualDollars = False

                        If PayColIdx <> -1 Then
                            IsManualDollars = payUse.Columns(PayColIdx).IsDollars AndAlso payUse.Columns(PayColIdx).IsManual
                            useMultiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(payUse.Columns(PayColIdx), siteCustomisedAward)
                            IsLeave = payUse.Columns(PayColIdx).IsLeave
                            PayrollCode = payUse.Columns(PayColIdx).PayrollCode
                            FixedRate = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(payUse.Columns(PayColIdx), siteCustomisedAward)
                            UseAltRate = payUse.Columns(PayColIdx).UseAltRate
                            AltRateName = payUse.Columns(PayColIdx).NameOrAltBaseRate()
                        End If

                        If useCol.ShowOnTimesheet AndAlso Not useCol.DoNotFeedToPayroll Then
                            ' Minutes for this column restricted to the site, plus the row's
                            ' adjustment in minutes on the column's first visit; for example, 300
                            ' minutes and an adjustment of 0.5 give 330.
                            SplitMinutes = useSubmit.Rows(i).GetSplitColumnMinutes(ColIdx, GarviDex.Sites(SiteIdx).SiteName)
                            SplitMinutes = SplitMinutes + If(ColumnAdjusted(ColIdx), 0, useSubmit.Rows(i).Adjustments(ColIdx) * 60)
                            ColumnAdjusted(ColIdx) = True

                            ' Blocks are written only for non-zero minutes, so a column with a
                            ' wage but zero minutes is skipped here.
                            If SplitMinutes <> 0 Then
                                Wage = IIf(useCol.NegateForPayroll, -1, 1) * useSubmit.Rows(i).GetColumnWage(ColIdx, False, useSubmit.Columns, siteCustomisedAward, -1, GarviDex.Sites(SiteIdx).SiteName)

                                s2 = s2 & Txt.GetMessageText(182298) & Count.ToString() & Txt.GetMessageText(181586)

                                If StaffIdx <> -1 Then
                                    s2 = s2 & Txt.GetMessageText(182452) & stfUse(StaffIdx).FirstName & Txt.GetMessageText(182484)
                                    s2 = s2 & Txt.GetMessageText(182398) & stfUse(StaffIdx).Surname & Txt.GetMessageText(182424)
                                Else
                                    s2 &= Txt.GetMessageText(182336)
                                    s2 = s2 & Txt.GetMessageText(182398) & useSubmit.Rows(i).StaffCode & Txt.GetMessageText(182424)
                                End If

                                If IncludeEmployeeCodes Then
                                    s2 = s2 & Txt.GetMessageText(182518) & GetEmployeeCode(stfUse(StaffIdx)) & Txt.GetMessageText(182554)
                                End If

                                ' The location is always the site's own TABSLocationID; no
                                ' department, staff or split location is considered.
                                s2 = s2 & Txt.GetMessageText(182592) & GarviDex.Sites(SiteIdx).TABSLocationID & Txt.GetMessageText(182624)
                                s2 = s2 & Txt.GetMessageText(182726) & PayrollCode & Txt.GetMessageText(182760)

                                ' Rate selection mirrors WriteXMLData, except that the base-rate
                                ' fallback passes False instead of AllowRatesRegardlessOfAccess.
                                PayRate = 0
                                If FixedRate = -1 Then
                                    If UseAltRate Then
                                        PayRate = useSubmit.GetAltWageRate(useSubmit.Rows(i).StaffCode, AltRateName)
                                        If PayRate = 0 Then PayRate = stfUse(StaffIdx).GetBaseHourlyRate(Now, False, "", "")
                                    Else
                                        PayRate = useSubmit.GetWageRate(useSubmit.Rows(i).StaffCode)
                                        If PayRate = 0 Then PayRate = stfUse(StaffIdx).GetBaseHourlyRate(Now, False, "", "")
                                    End If
                                Else
                                    PayRate = FixedRate
                                End If

                                PayRate = _comodMain.GetHourlyRateLoadedAndMultiplied(PayRate, useMultiplier, usePayGroup.CasLoad, useCol.NoCasLoad)

                                ' The output layout matches WriteXMLData, without the empty-row
                                ' wage calculation.
                                If IsManualDollars Then
                                    s2 &= Txt.GetMessageText(182796)
                                    s2 &= Txt.GetMessageText(182846)
                                    s2 &= Txt.GetMessageText(182936) & IIf(useCol.NegateForPayroll, -1, 1) * Format(SplitMinutes / 60, Txt.GetMessageText(17134)) & Txt.GetMessageText(182970) & Txt.GetMessageText(4824)
                                Else
                                    s2 &= Txt.GetMessageText(183002) & IIf(useCol.NegateForPayroll, -1, 1) * Format(SplitMinutes / 60, Txt.GetMessageText(17134)) & Txt.GetMessageText(183024) & Txt.GetMessageText(4824)
                                    s2 = s2 & Txt.GetMessageText(183044) & Format(PayRate, Txt.GetMessageText(4932)) & Txt.GetMessageText(183084)
                                    s2 = s2 & Txt.GetMessageText(182936) & Format(Wage, Txt.GetMessageText(17134)) & Txt.GetMessageText(183126)
                                End If

                                ' Leave columns add the first and last dates with minutes, as in
                                ' WriteXMLData.
                                If IsLeave Then
                                    SortSubmissionIntoDays(StartDate, useSubmit.Rows(i), ColIdx, FirstDayDate, SecondDayDate)
                                    s2 = s2 & Txt.GetMessageText(183162) & Format(FirstDayDate, "dd/MM/yyyy") & Txt.GetMessageText(183190)
                                    s2 = s2 & Txt.GetMessageText(183220) & Format(SecondDayDate, "dd/MM/yyyy") & Txt.GetMessageText(183244)
                                End If

                                s2 &= Txt.GetMessageText(183270)
                                Count += 1
                            End If
                        End If

                        useCol = Nothing
                    Next
                Next

            End If
        Next

        Return s2
    End Function

    ''' <summary>
    ''' Counterpart of WriteXML that works from ObsaTo.Core settings, pay details, mappings and
    ''' per-batch department and staff lists instead of global settings. The payroll format comes
    ''' from SiteGarviDex, using its parallel setting when DoingParallelPayruns. On success, the
    ''' short file name is recorded in Files against OutputDirectory. It writes without an overwrite
    ''' prompt or success message and does not create the folder.
    ''' </summary>
    Public Function WriteXMLAPI2(ByRef Files As SortedList(Of String, String), ByVal PayrollSiteCode As String, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SitePayDetails As ObsaTo.Core.PayDetails, ByVal SiteMappings As ObsaTo.Core.Mappings, ByVal payUse As ObsaTo.Core.PayGroup, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward,
        ByVal IsWeekly As Boolean, ByVal MainSiteName As String, ByVal OutputDirectory As String, ByVal StartDate As Date,
        ByVal IncludeEmployeeCodes As Boolean, ByVal OverrideTABSPayRates As Boolean,
        ByVal Entity As String, ByVal TABSBatch As List(Of clTABSBatch), ByVal DoingParallelPayruns As Boolean, ByVal OverwriteWithoutPrompt As Boolean, ByRef outErrorMsg As String,
        Optional ByVal OnlyForDeptName As String = "", Optional ByVal AssignHrsToMainDept As Boolean = False, Optional ByVal DepartmentsControlledCentrally As Boolean = False,
        Optional ByVal MultiSitesToSameTABSEntity As Boolean = False, Optional ByVal AllowRatesRegardlessOfAccess As Boolean = False) As Boolean

        Dim s As String

        s = "COMMENT: BridaTo Cloud Generated at " & Format(Now, "dd.MM.yyyy HH:mm:ss") & Txt.GetMessageText(181586)
        s = s & vbCrLf & "COMMENT: Outputs TEXT"
        s = s & vbCrLf & "[SHEETS]"
        If IncludeEmployeeCodes Then
            s = s & vbCrLf & "; " & Entity & " Employee Code"
        End If
        s = s & vbCrLf & "Name" & vbTab & "Date" & vbTab
        ' The header's end date follows IsWeekly as in WriteXML, and the next line closes the
        ' header with message entry 183346.
        s = s & Txt.GetMessageText(181780) & Format(StartDate.AddDays(If(IsWeekly, 6, 13)), "dd/MM/yyyy") & vbCrLf
        s = s & vbCrLf & If(OverrideTABSPayRates, "<O0,1>", Txt.GetMessageText(181880)) & Txt.GetMessageText(183346)

        Dim s2 As String = "", Count As Integer = 1
        ' Resolved from the same settings as inside WriteXMLDataAPI2, so the file name suffix and
        ' the block layout agree on the format.
        Dim PayrollFormat As enmPayrollFormat = CType(If(DoingParallelPayruns, SiteGarviDex.ParallelPayrollFormat, SiteGarviDex.PayrollFormat), enmPayrollFormat)

        For i As Integer = 0 To TABSBatch.Count - 1
            ' Departments come from each batch rather than from one shared list, so batches for
            ' different sites can carry different departments.
            Dim BatchDepts As ObsaTo.Core.Departments = TABSBatch(i).SiteDepts
            If DepartmentsControlledCentrally AndAlso BatchDepts IsNot Nothing AndAlso BatchDepts.Items.Count > 0 Then
                ' Moves splits in unlisted departments to the first key before the per-department
                ' passes, changing the batch's submission in place.
                SortSubmissionByDeptColAPI2(TABSBatch(i).useSubmit, BatchDepts, IsWeekly)

                ' One pass per department key in the order of Items.Keys. The key is the
                ' department name, and its job code (ParallelJobCode for parallel runs) takes the
                ' place of the location ID.
                For j As Integer = 0 To BatchDepts.Items.Count - 1
                    Dim DeptName As String = BatchDepts.Items.Keys(j)
                    s2 = s2 & WriteXMLDataAPI2(PayrollSiteCode, TABSBatch(i).SiteCode, StartDate, SiteGarviDex, BatchDepts, SitePayDetails, SiteMappings, payUse, siteCustomisedAward, Entity,
                        TABSBatch(i).SiteStaffList, If(DoingParallelPayruns, BatchDepts.Items(DeptName).ParallelJobCode, BatchDepts.Items(DeptName).MYOBJob), DoingParallelPayruns, TABSBatch(i).useSubmit, Count, IncludeEmployeeCodes, DeptName, MainSiteName,
                        AssignHrsToMainDept, TABSBatch(i).MultipleMaps, True, MultiSitesToSameTABSEntity, AllowRatesRegardlessOfAccess)
                Next
            Else
                ' Single pass with the batch's own departments, location ID, site code and staff
                ' list.
                s2 = s2 & WriteXMLDataAPI2(PayrollSiteCode, TABSBatch(i).SiteCode, StartDate, SiteGarviDex, TABSBatch(i).SiteDepts, SitePayDetails, SiteMappings, payUse, siteCustomisedAward, Entity,
                    TABSBatch(i).SiteStaffList, TABSBatch(i).TABSLocationID, DoingParallelPayruns, TABSBatch(i).useSubmit, Count, IncludeEmployeeCodes, OnlyForDeptName, MainSiteName,
                    AssignHrsToMainDept, TABSBatch(i).MultipleMaps, False, MultiSitesToSameTABSEntity, AllowRatesRegardlessOfAccess)
            End If
        Next

        s = s & s2
        s = s & vbCrLf & "[END]"

        Dim RootDirectory As String = OutputDirectory

        ' Adds a trailing backslash; as in WriteXML, OutputDirectory must be non-empty or
        ' Substring throws.
        If RootDirectory.Substring(RootDirectory.Length - 1) <> "\" Then RootDirectory &= "\"

        Dim dtxt As String = ""
        If OnlyForDeptName <> "" Then
            If PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then dtxt = "_" & OnlyForDeptName
        End If

        ' The period end in the name uses the site's FortnightlyTimesheet setting rather than
        ' IsWeekly, as in WriteXML.
        Dim ShortFilename As String = "bridaTo_" & Entity.ToLower & Format(StartDate.AddDays(If(SiteGarviDex.FortnightlyTimesheet, 13, 6)), "__yyyyMMdd") & dtxt & ".csv"
        Dim Filename As String = RootDirectory & ShortFilename

        Try
            ' Overwrites any existing file, encodes it as ASCII and needs the output directory to
            ' exist already.
            My.Computer.FileSystem.WriteAllText(Filename, s, False, System.Text.Encoding.ASCII)
            ' Files is keyed by short name, so when two runs produce the same name the first
            ' directory recorded is kept.
            If Not Files.ContainsKey(ShortFilename) Then Files.Add(ShortFilename, OutputDirectory)
        Catch ex As Exception
            ' The error text is message entry 183398 followed by the exception message.
            outErrorMsg = Txt.GetMessageText(183398) & ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Same reassignment as SortSubmissionByDeptCol, but it tests membership with Items.ContainsKey
    ''' and falls back to Items.Keys(0), so Items must hold at least one key, which WriteXMLAPI2
    ''' checks before calling.
    ''' </summary>
    Private Sub SortSubmissionByDeptColAPI2(ByRef useSubmit As clSubmitted, ByVal Depts As ObsaTo.Core.Departments, ByVal IsWeekly As Boolean)
        'Any paid split whose department is not in the list is moved to the first department
        Dim i As Integer, j As Integer, k As Integer, MaximumCol As Integer

        Dim useSP As clSubmitted.clPaidSplit
        For i = 0 To useSubmit.Rows.Count - 1
            MaximumCol = If(IsWeekly, 6, 13)
            For j = 0 To MaximumCol
                For k = 0 To useSubmit.Rows(i).Days(j).PaidSplits.Count - 1
                    useSP = useSubmit.Rows(i).Days(j).PaidSplits(k)

                    If Not Depts.Items.ContainsKey(useSP.Department) Then useSP.Department = Depts.Items.Keys(0)

                    useSP = Nothing
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' API2 version of WriteXMLData, with the same filters, department loop, location chain and
    ''' block layout. Main-department reassignment happens per row after the staff filters, using
    ''' GetDefaultDepartment. Departments count as absent when SiteDepts is Nothing, not in use or
    ''' empty. Location entries come from GetLocMinutesAPI2, staff data and base rates as of today's
    ''' date come from SiteStaffList, and employee codes depend on PayrollSiteCode.
    ''' </summary>
    Private Function WriteXMLDataAPI2(ByVal PayrollSiteCode As String, ByVal SiteCode As String, ByVal StartDate As Date, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SiteDepts As ObsaTo.Core.Departments, ByVal SitePayDetails As ObsaTo.Core.PayDetails, ByVal SiteMappings As ObsaTo.Core.Mappings, ByVal payUse As ObsaTo.Core.PayGroup, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, ByVal Entity As String, ByVal SiteStaffList As ObsaTo.Core.StaffList, ByVal TABSLocationID As String, ByVal DoingParallelPayruns As Boolean, ByVal useSubmit As clSubmitted, ByRef Count As Integer, ByVal IncludeEmployeeCodes As Boolean, ByVal OnlyForDeptName As String, ByVal MainSiteName As String, ByVal AssignHrsToMainDept As Boolean, ByVal MultipleMaps As Boolean, ByVal IsMultipleDepts As Boolean, ByVal MultiSitesToSameTABSEntity As Boolean, Optional ByVal AllowRatesRegardlessOfAccess As Boolean = False) As String

        Dim copySubmit As clSubmitted = _comodMain.Clone(Of clSubmitted)(useSubmit)
        ' Sites mapped to Entity in SiteMappings, used for the MainSiteName filter as in
        ' WriteXMLData.
        Dim SitesWithTABSEntity As List(Of String) = MappingUtilsv2_0.modAPIMappingsv2_0.GetAllSitesWithTABSEntity(SiteMappings, Entity, False)
        Dim s2 As String = ""
        ' Same resolution as in WriteXMLAPI2; it selects the location chain branch and the plain
        ' TABS early exit.
        Dim PayrollFormat As enmPayrollFormat = CType(If(DoingParallelPayruns, SiteGarviDex.ParallelPayrollFormat, SiteGarviDex.PayrollFormat), enmPayrollFormat)

        Dim i As Integer, j As Integer, k As Integer
        Dim MainDeptName As String
        Dim StaffIdx As Integer
        Dim DepartmentList As List(Of String)
        Dim IsEmptyRow As Boolean
        Dim ColumnAdjusted() As Boolean
        Dim DeptListIdx As Integer
        Dim useGroup As ObsaTo.Core.Group
        Dim ColIdx As Integer
        Dim useCol As clSubmitted.clColumn
        Dim PayColIdx As Integer
        Dim useMultiplier As Single
        Dim IsLeave As Boolean
        Dim PayrollCode As String
        Dim FixedRate As Single
        Dim UseAltRate As Boolean
        Dim AltRateName As String
        Dim IsManualDollars As Boolean
        Dim PaidSplitLocMinutes As List(Of clSubmitted.clLocMinutes)
        Dim LocMinutesIdx As Integer
        Dim AdjustMinutes As Single
        Dim SplitMinutes As Single
        Dim Wage As Single
        Dim PayRate As Single
        Dim FirstDayDate As Date, SecondDayDate As Date

        For i = 0 To copySubmit.Rows.Count - 1

            ' Staff are looked up with False and then True as the last argument, and rows matching
            ' neither are dropped.
            StaffIdx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(SiteStaffList, copySubmit.Rows(i).StaffCode, False)
            If StaffIdx = -1 Then StaffIdx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(SiteStaffList, copySubmit.Rows(i).StaffCode, True)
            If StaffIdx = -1 Then Continue For

            ' Drops hidden staff, staff terminated before StartDate and staff starting after the
            ' period's last day.
            If SiteStaffList.Items(StaffIdx).HideOnTimesheet Then Continue For
            If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WasTerminatedBefore(SiteStaffList.Items(StaffIdx), StartDate) Then Continue For
            If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WillStartAfter(SiteStaffList.Items(StaffIdx), StartDate.AddDays(If(SiteGarviDex.FortnightlyTimesheet, 13, 6))) Then Continue For
            ' The staff member's first listed site must be mapped to the entity when MainSiteName
            ' is set.
            If MainSiteName <> "" AndAlso Not SitesWithTABSEntity.Contains(SiteStaffList.Items(StaffIdx).Sites(0)) Then Continue For

            'Assign all hours to the staff member's default department
            If Not (SiteGarviDex.CentralisedPayrollBureau AndAlso SiteGarviDex.ThisLocationIsPayrollBureau) AndAlso AssignHrsToMainDept Then
                ' Done only outside the bureau and when AssignHrsToMainDept is set; it applies
                ' only to rows that passed the filters above.
                MainDeptName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(SiteStaffList.Items(StaffIdx), SiteCode, SiteDepts)
                ' All 14 day slots are rewritten, so Days must hold at least 14 entries.
                For j = 0 To 13
                    For k = 0 To copySubmit.Rows(i).Days(j).PaidSplits.Count - 1
                        copySubmit.Rows(i).Days(j).PaidSplits(k).Department = MainDeptName
                    Next
                Next
            End If

            DepartmentList = New List(Of String)
            If IsMultipleDepts Then
                DepartmentList.Add(OnlyForDeptName)
            Else
                ' For the bureau, the staff item's departments are used only when departments are
                ' shown separately or a department-file format applies; otherwise the list stays
                ' empty.
                If SiteGarviDex.CentralisedPayrollBureau AndAlso SiteGarviDex.ThisLocationIsPayrollBureau Then
                    If SiteGarviDex.ShowDepartmentsSeparatelyOnTimesheet OrElse PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then
                        DepartmentList = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDepartments(SiteStaffList.Items(StaffIdx), SiteCode, SiteDepts)
                    End If
                Else
                    DepartmentList = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDepartments(SiteStaffList.Items(StaffIdx), SiteCode, SiteDepts)
                End If
                ' An empty list becomes one blank entry, so the staff member still gets one pass.
                If DepartmentList.Count = 0 Then DepartmentList.Add("")
            End If

            ' A row with no paid split on any day is empty and may still yield entries from
            ' adjustments.
            IsEmptyRow = True
            For j = 0 To copySubmit.Rows(i).Days.Count - 1
                If copySubmit.Rows(i).Days(j).PaidSplits.Count > 0 Then IsEmptyRow = False : Exit For
            Next

            ' One flag per column so the adjustment is counted once for this staff member.
            ColumnAdjusted = New Boolean(payUse.Columns.Count - 1) {}

            For DeptListIdx = 0 To DepartmentList.Count - 1
                If OnlyForDeptName = "" OrElse DepartmentList(DeptListIdx) = OnlyForDeptName Then

                    ' When departments are absent, the name is blanked outside a per-department
                    ' pass, and GetLocMinutesAPI2 treats a blank department as matching every
                    ' split.
                    If SiteDepts Is Nothing OrElse Not SiteDepts.Use OrElse SiteDepts.Items.Count = 0 Then
                        If Not IsMultipleDepts Then DepartmentList(DeptListIdx) = ""
                    End If

                    ' The pay group comes from the staff list item, and a staff member without one
                    ' gets no blocks for this department.
                    useGroup = CType(StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayGroup(SiteStaffList.Items(StaffIdx), payUse), ObsaTo.Core.Group)

                    If useGroup IsNot Nothing Then
                        For ColIdx = 0 To copySubmit.Columns.Count - 1
                            useCol = copySubmit.Columns(ColIdx)
                            ' Columns are matched to the pay group by name; an unmatched column
                            ' keeps the defaults set next.
                            PayColIdx = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(payUse, useCol.Name)

                            useMultiplier = 0
                            IsLeave = False
                            PayrollCode = ""
                            FixedRate = -1
                            UseAltRate = False
                            AltRateName = ""
                            IsManualDollars = False

                            If PayColIdx <> -1 Then
                                IsManualDollars = payUse.Columns(PayColIdx).IsDollars AndAlso payUse.Columns(PayColIdx).IsManual
                                useMultiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(payUse.Columns(PayColIdx), siteCustomisedAward)
                                IsLeave = payUse.Columns(PayColIdx).IsLeave
                                PayrollCode = payUse.Columns(PayColIdx).PayrollCode
                                FixedRate = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(payUse.Columns(PayColIdx), siteCustomisedAward)
                                UseAltRate = payUse.Columns(PayColIdx).UseAltRate
                                AltRateName = PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAltBaseRate(payUse.Columns(PayColIdx))
                            End If

                            If useCol.ShowOnTimesheet AndAlso Not useCol.DoNotFeedToPayroll Then
                                ' Index 0 of the result carries the minutes with no
                                ' ReallocatedFrom site, and each later entry carries minutes
                                ' reallocated from one other site.
                                PaidSplitLocMinutes = GetLocMinutesAPI2(SiteMappings, copySubmit.Rows(i), ColIdx, DepartmentList(DeptListIdx))

                                For LocMinutesIdx = 0 To PaidSplitLocMinutes.Count - 1
                                    AdjustMinutes = 0
                                    ' The adjustment goes only to the first location of the first
                                    ' listed department, converted from hours to minutes.
                                    If DeptListIdx = 0 AndAlso LocMinutesIdx = 0 AndAlso Not ColumnAdjusted(ColIdx) Then
                                        AdjustMinutes = copySubmit.Rows(i).Adjustments(ColIdx) * 60
                                    End If

                                    ' Adds the adjustment at that same position; for example, 240
                                    ' minutes plus an adjustment of 0.25 give 240 + 15 = 255
                                    ' minutes.
                                    SplitMinutes = PaidSplitLocMinutes(LocMinutesIdx).Minutes + If(DeptListIdx = 0 AndAlso LocMinutesIdx = 0, copySubmit.Rows(i).Adjustments(ColIdx) * 60, 0)
                                    ColumnAdjusted(ColIdx) = True

                                    Wage = If(useCol.NegateForPayroll, -1, 1) * copySubmit.Rows(i).GetLocWage(PaidSplitLocMinutes(LocMinutesIdx).SiteName, DepartmentList(DeptListIdx), ColIdx, False, copySubmit.Columns, siteCustomisedAward)

                                    ' A block is written when either minutes or wage are non-zero.
                                    If SplitMinutes <> 0 OrElse Wage <> 0 Then
                                        s2 = s2 & Txt.GetMessageText(182298) & Count.ToString() & Txt.GetMessageText(181586)

                                        If StaffIdx <> -1 Then
                                            s2 = s2 & Txt.GetMessageText(182452) & SiteStaffList.Items(StaffIdx).FirstName & Txt.GetMessageText(182484)
                                            s2 = s2 & Txt.GetMessageText(182398) & SiteStaffList.Items(StaffIdx).Surname & Txt.GetMessageText(182424)
                                        Else
                                            s2 &= Txt.GetMessageText(182336)
                                            s2 = s2 & Txt.GetMessageText(182398) & copySubmit.Rows(i).StaffCode & Txt.GetMessageText(182424)
                                        End If

                                        If IncludeEmployeeCodes Then
                                            ' The employee code rules here depend on the payroll
                                            ' site code rather than on the session user.
                                            s2 = s2 & Txt.GetMessageText(182518) & GetEmployeeCodeAPI2(PayrollSiteCode, SiteStaffList.Items(StaffIdx)) & Txt.GetMessageText(182554)
                                        End If

                                        ' The location chain matches WriteXMLData, with department
                                        ' lookups done by key in SiteDepts.Items and ContainsKey
                                        ' guarding each read.
                                        If PayrollFormat = enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS OrElse PayrollFormat = enmPayrollFormat.XML_DEPARTMENTS Then
                                            If SiteDepts IsNot Nothing AndAlso SiteDepts.Items.ContainsKey(DepartmentList(DeptListIdx)) Then
                                                Dim DeptJob As String = If(DoingParallelPayruns, SiteDepts.Items(DepartmentList(DeptListIdx)).ParallelJobCode, SiteDepts.Items(DepartmentList(DeptListIdx)).MYOBJob)
                                                ' A job code containing message-text entry 12144 is
                                                ' split on tabs and its second field written, so it
                                                ' must contain a tab.
                                                If DeptJob.Contains(Txt.GetMessageText(12144)) Then
                                                    s2 = s2 & Txt.GetMessageText(182592) & DeptJob.Split(ControlChars.Tab)(1) & Txt.GetMessageText(182624)
                                                Else
                                                    s2 = s2 & Txt.GetMessageText(182592) & DeptJob & Txt.GetMessageText(182624)
                                                End If
                                            Else
                                                s2 = s2 & Txt.GetMessageText(182592) & TABSLocationID & Txt.GetMessageText(182624)
                                            End If
                                        ElseIf OnlyForDeptName <> "" Then
                                            If TABSLocationID = "" Then
                                                s2 &= Txt.GetMessageText(182658)
                                            Else
                                                s2 = s2 & Txt.GetMessageText(182592) & TABSLocationID & Txt.GetMessageText(182624)
                                            End If
                                        ElseIf SiteGarviDex.ShowDepartmentsSeparatelyOnTimesheet AndAlso SiteDepts IsNot Nothing AndAlso SiteDepts.Use Then
                                            If SiteDepts.Items.ContainsKey(DepartmentList(DeptListIdx)) Then
                                                s2 = s2 & Txt.GetMessageText(182592) & If(DoingParallelPayruns, SiteDepts.Items(DepartmentList(DeptListIdx)).ParallelJobCode, SiteDepts.Items(DepartmentList(DeptListIdx)).MYOBJob) & Txt.GetMessageText(182624)
                                            Else
                                                s2 = s2 & Txt.GetMessageText(182592) & TABSLocationID & Txt.GetMessageText(182624)
                                            End If
                                        ElseIf SiteStaffList.Items(StaffIdx).ExternalPayrollLoc <> "" AndAlso MultipleMaps AndAlso Not MultiSitesToSameTABSEntity Then
                                            ' The staff item's ExternalPayrollLoc takes precedence
                                            ' only with MultipleMaps on and unshared entities.
                                            s2 = s2 & Txt.GetMessageText(182592) & SiteStaffList.Items(StaffIdx).ExternalPayrollLoc & Txt.GetMessageText(182624)
                                        ElseIf PaidSplitLocMinutes(LocMinutesIdx).LocationID <> "" Then
                                            s2 = s2 & Txt.GetMessageText(182592) & PaidSplitLocMinutes(LocMinutesIdx).LocationID & Txt.GetMessageText(182624)
                                        Else
                                            s2 = s2 & Txt.GetMessageText(182592) & TABSLocationID & Txt.GetMessageText(182624)
                                        End If

                                        s2 = s2 & Txt.GetMessageText(182726) & PayrollCode & Txt.GetMessageText(182760)

                                        PayRate = 0
                                        ' Rate order matches WriteXMLData, with the base-rate
                                        ' fallback taken as of today's date from SitePayDetails
                                        ' and SiteGarviDex.
                                        If FixedRate = -1 Then
                                            If UseAltRate Then
                                                PayRate = copySubmit.GetAltWageRate(copySubmit.Rows(i).StaffCode, AltRateName)
                                                If PayRate = 0 Then PayRate = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(SiteStaffList.Items(StaffIdx), Now.Date, SitePayDetails, SiteGarviDex, AllowRatesRegardlessOfAccess, "")
                                            Else
                                                PayRate = copySubmit.GetWageRate(copySubmit.Rows(i).StaffCode)
                                                If PayRate = 0 Then PayRate = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(SiteStaffList.Items(StaffIdx), Now.Date, SitePayDetails, SiteGarviDex, AllowRatesRegardlessOfAccess, "")
                                            End If
                                        Else
                                            PayRate = FixedRate
                                        End If

                                        ' Loading and the multiplier are applied through the same
                                        ' helper as in WriteXMLData, using the group's casual
                                        ' loading.
                                        PayRate = _comodMain.GetHourlyRateLoadedAndMultiplied(PayRate, useMultiplier, useGroup.CasLoad, useCol.NoCasLoad)

                                        ' An empty row's wage comes from the adjustment alone, for
                                        ' example rate 30 × 1.5 hours = 45.00.
                                        If IsEmptyRow AndAlso AdjustMinutes > 0 Then
                                            Wage = Math.Round(PayRate * Math.Round(AdjustMinutes / 60, 2), 2)
                                        End If

                                        ' CDbl turns the formatted hours back into a number before
                                        ' the sign is applied, so the written value uses default
                                        ' number formatting; if the format gave 7.50, the text
                                        ' written is 7.5.
                                        If IsManualDollars Then
                                            s2 &= Txt.GetMessageText(182796)
                                            s2 &= Txt.GetMessageText(182846)
                                            s2 = s2 & Txt.GetMessageText(182936) & If(useCol.NegateForPayroll, -1, 1) * CDbl(Format(SplitMinutes / 60, Txt.GetMessageText(17134))) & Txt.GetMessageText(183126)
                                        Else
                                            s2 = s2 & Txt.GetMessageText(183002) & If(useCol.NegateForPayroll, -1, 1) * CDbl(Format(SplitMinutes / 60, Txt.GetMessageText(17134))) & Txt.GetMessageText(183468)
                                            s2 = s2 & Txt.GetMessageText(183044) & Format(PayRate, Txt.GetMessageText(4932)) & Txt.GetMessageText(183084)
                                            s2 = s2 & Txt.GetMessageText(182936) & Format(Wage, Txt.GetMessageText(17134)) & Txt.GetMessageText(183126)
                                        End If

                                        ' Leave columns add the first and last dates with minutes
                                        ' in this column.
                                        If IsLeave Then
                                            SortSubmissionIntoDays(StartDate, copySubmit.Rows(i), ColIdx, FirstDayDate, SecondDayDate)
                                            s2 = s2 & Txt.GetMessageText(183162) & Format(FirstDayDate, "dd/MM/yyyy") & Txt.GetMessageText(183190)
                                            s2 = s2 & Txt.GetMessageText(183220) & Format(SecondDayDate, "dd/MM/yyyy") & Txt.GetMessageText(183244)
                                        End If

                                        s2 &= Txt.GetMessageText(183270)
                                        Count += 1
                                    End If

                                    ' In plain TABS format with unshared entities, only index 0 of
                                    ' the location list is written, which holds the minutes not
                                    ' reallocated from another site; reallocated minutes for that
                                    ' column then produce no block.
                                    If PayrollFormat = enmPayrollFormat.TABS AndAlso Not MultiSitesToSameTABSEntity Then Exit For
                                Next
                            End If

                            useCol = Nothing
                        Next
                    End If

                    ' When departments are absent or not in use, only the first department entry
                    ' is processed.
                    If SiteDepts Is Nothing OrElse Not SiteDepts.Use Then Exit For
                End If
            Next

        Next

        Return s2

    End Function

    ''' <summary>
    ''' Same padding as GetEmployeeCode, but the custom-field override is chosen by comparing
    ''' PayrollSiteCode, not the session user name, with the two message-text entries.
    ''' </summary>
    Private Function GetEmployeeCodeAPI2(ByVal PayrollSiteCode As String, ByVal Staff As ObsaTo.Core.StaffListItem) As String
        Dim EmployeeCode As String = Staff.ExternalPayrollCode

        If PayrollSiteCode = Txt.GetMessageText(183306) OrElse PayrollSiteCode = Txt.GetMessageText(183326) Then
            If Staff.Custom.Count > 0 AndAlso Staff.Custom(0) <> "" Then EmployeeCode = Staff.Custom(0)
        End If

        Do While EmployeeCode.Length < 4
            EmployeeCode &= Txt.GetMessageText(4832)
        Loop

        Return EmployeeCode
    End Function

    ''' <summary>
    ''' API2 version of WriteXMLDataBySite. It iterates SiteGarviDex.Sites, tests membership with
    ''' IsInDepartment against SiteDepts, and takes staff data from SiteStaffList and base rates as
    ''' of today's date. Count advances per block as in the other writers.
    ''' </summary>
    Private Function WriteXMLDataBySiteAPI2(ByVal PayrollSiteCode As String, ByVal SiteCode As String, ByVal StartDate As Date, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SiteDepts As ObsaTo.Core.Departments, ByVal SitePayDetails As ObsaTo.Core.PayDetails, ByVal payUse As ObsaTo.Core.PayGroup, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, ByVal SiteStaffList As ObsaTo.Core.StaffList, ByVal useSubmit As clSubmitted, ByRef Count As Integer, ByVal IncludeEmployeeCodes As Boolean, ByVal OnlyForSiteName As String) As String

        Dim s2 As String = ""
        Dim SiteIdx As Integer, i As Integer
        Dim StaffIdx As Integer
        Dim useGroup As ObsaTo.Core.Group
        Dim ColumnAdjusted() As Boolean
        Dim ColIdx As Integer
        Dim useCol As clSubmitted.clColumn
        Dim PayColIdx As Integer
        Dim useMultiplier As Single
        Dim IsLeave As Boolean
        Dim PayrollCode As String
        Dim FixedRate As Single
        Dim UseAltRate As Boolean
        Dim AltRateName As String
        Dim IsManualDollars As Boolean
        Dim SplitMinutes As Single
        Dim Wage As Single
        Dim PayRate As Single
        Dim FirstDayDate As Date, SecondDayDate As Date

        For SiteIdx = 0 To SiteGarviDex.Sites.Count - 1
            If OnlyForSiteName = "" OrElse SiteGarviDex.Sites(SiteIdx).SiteName = OnlyForSiteName Then

                For i = 0 To useSubmit.Rows.Count - 1
                    ' Only the True form of the staff lookup is tried.
                    StaffIdx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(SiteStaffList, useSubmit.Rows(i).StaffCode, True)
                    If StaffIdx = -1 Then Continue For
                    If SiteStaffList.Items(StaffIdx).HideOnTimesheet Then Continue For
                    ' The site's name is passed as the department name for the membership test.
                    If Not StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsInDepartment(SiteStaffList.Items(StaffIdx), SiteCode, SiteGarviDex.Sites(SiteIdx).SiteName, SiteDepts) Then Continue For

                    useGroup = CType(StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayGroup(SiteStaffList.Items(StaffIdx), payUse), ObsaTo.Core.Group)
                    If useGroup Is Nothing Then Continue For

                    ' Recreated for every staff row in every site pass.
                    ColumnAdjusted = New Boolean(payUse.Columns.Count - 1) {}

                    For ColIdx = 0 To useSubmit.Columns.Count - 1
                        useCol = useSubmit.Columns(ColIdx)
                        PayColIdx = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(payUse, useCol.Name)

                        useMultiplier = 0
                        IsLeave = False
                        PayrollCode = ""
                        FixedRate = -1
                        UseAltRate = False
                        AltRateName = ""
                        IsManualDollars = False

                        If PayColIdx <> -1 Then
                            IsManualDollars = payUse.Columns(PayColIdx).IsDollars AndAlso payUse.Columns(PayColIdx).IsManual
                            useMultiplier = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(payUse.Columns(PayColIdx), siteCustomisedAward)
                            IsLeave = payUse.Columns(PayColIdx).IsLeave
                            PayrollCode = payUse.Columns(PayColIdx).PayrollCode
                            FixedRate = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(payUse.Columns(PayColIdx), siteCustomisedAward)
                            UseAltRate = payUse.Columns(PayColIdx).UseAltRate
                            AltRateName = PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAltBaseRate(payUse.Columns(PayColIdx))
                        End If

                        If useCol.ShowOnTimesheet AndAlso Not useCol.DoNotFeedToPayroll Then
                            ' Site-restricted minutes for the column, plus the adjustment in
                            ' minutes on the column's first visit.
                            SplitMinutes = useSubmit.Rows(i).GetSplitColumnMinutes(ColIdx, SiteGarviDex.Sites(SiteIdx).SiteName)
                            SplitMinutes = SplitMinutes + If(ColumnAdjusted(ColIdx), 0, useSubmit.Rows(i).Adjustments(ColIdx) * 60)
                            ColumnAdjusted(ColIdx) = True

                            ' Blocks are written only for non-zero minutes.
                            If SplitMinutes <> 0 Then
                                Wage = If(useCol.NegateForPayroll, -1, 1) * useSubmit.Rows(i).GetColumnWage(ColIdx, False, useSubmit.Columns, siteCustomisedAward, -1, SiteGarviDex.Sites(SiteIdx).SiteName)

                                s2 = s2 & Txt.GetMessageText(182298) & Count.ToString() & Txt.GetMessageText(181586)

                                If StaffIdx <> -1 Then
                                    s2 = s2 & Txt.GetMessageText(182452) & SiteStaffList.Items(StaffIdx).FirstName & Txt.GetMessageText(182484)
                                    s2 = s2 & Txt.GetMessageText(182398) & SiteStaffList.Items(StaffIdx).Surname & Txt.GetMessageText(182424)
                                Else
                                    s2 &= Txt.GetMessageText(182336)
                                    s2 = s2 & Txt.GetMessageText(182398) & useSubmit.Rows(i).StaffCode & Txt.GetMessageText(182424)
                                End If

                                If IncludeEmployeeCodes Then
                                    s2 = s2 & Txt.GetMessageText(182518) & GetEmployeeCodeAPI2(PayrollSiteCode, SiteStaffList.Items(StaffIdx)) & Txt.GetMessageText(182554)
                                End If

                                ' The location is always the site's own TABSLocationID.
                                s2 = s2 & Txt.GetMessageText(182592) & SiteGarviDex.Sites(SiteIdx).TABSLocationID & Txt.GetMessageText(182624)
                                s2 = s2 & Txt.GetMessageText(182726) & PayrollCode & Txt.GetMessageText(182760)

                                PayRate = 0
                                ' Rate selection mirrors WriteXMLDataAPI2, with False passed for
                                ' the rates-regardless-of-access argument.
                                If FixedRate = -1 Then
                                    If UseAltRate Then
                                        PayRate = useSubmit.GetAltWageRate(useSubmit.Rows(i).StaffCode, AltRateName)
                                        If PayRate = 0 Then PayRate = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(SiteStaffList.Items(StaffIdx), Now.Date, SitePayDetails, SiteGarviDex, False, "")
                                    Else
                                        PayRate = useSubmit.GetWageRate(useSubmit.Rows(i).StaffCode)
                                        If PayRate = 0 Then PayRate = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(SiteStaffList.Items(StaffIdx), Now.Date, SitePayDetails, SiteGarviDex, False, "")
                                    End If
                                Else
                                    PayRate = FixedRate
                                End If

                                PayRate = _comodMain.GetHourlyRateLoadedAndMultiplied(PayRate, useMultiplier, useGroup.CasLoad, useCol.NoCasLoad)

                                ' The layout matches WriteXMLDataAPI2, without the empty-row wage
                                ' calculation.
                                If IsManualDollars Then
                                    s2 &= Txt.GetMessageText(182796)
                                    s2 &= Txt.GetMessageText(182846)
                                    s2 = s2 & Txt.GetMessageText(182936) & If(useCol.NegateForPayroll, -1, 1) * CDbl(Format(SplitMinutes / 60, Txt.GetMessageText(17134))) & Txt.GetMessageText(183126)
                                Else
                                    s2 = s2 & Txt.GetMessageText(183002) & If(useCol.NegateForPayroll, -1, 1) * CDbl(Format(SplitMinutes / 60, Txt.GetMessageText(17134))) & Txt.GetMessageText(183468)
                                    s2 = s2 & Txt.GetMessageText(183044) & Format(PayRate, Txt.GetMessageText(4932)) & Txt.GetMessageText(183084)
                                    s2 = s2 & Txt.GetMessageText(182936) & Format(Wage, Txt.GetMessageText(17134)) & Txt.GetMessageText(183126)
                                End If

                                If IsLeave Then
                                    SortSubmissionIntoDays(StartDate, useSubmit.Rows(i), ColIdx, FirstDayDate, SecondDayDate)
                                    s2 = s2 & Txt.GetMessageText(183162) & Format(FirstDayDate, "dd/MM/yyyy") & Txt.GetMessageText(183190)
                                    s2 = s2 & Txt.GetMessageText(183220) & Format(SecondDayDate, "dd/MM/yyyy") & Txt.GetMessageText(183244)
                                End If

                                s2 &= Txt.GetMessageText(183270)
                                Count += 1
                            End If
                        End If

                        useCol = Nothing
                    Next
                Next

            End If
        Next

        Return s2
    End Function

    ''' <summary>
    ''' Sums, for one row and column, the minutes of every paid split on days 0 to 13 that belongs
    ''' to Department, where a blank Department matches all splits. Splits with no ReallocatedFrom
    ''' add to entry 0, and each distinct ReallocatedFrom site gets its own entry, created on first
    ''' sight with the entity found for that site. For example, splits of 120 local minutes and 60
    ''' and 30 minutes from site A give blank 120 and A 90. Entries follow the order of first
    ''' appearance.
    ''' </summary>
    Public Function GetLocMinutesAPI2(ByVal SiteMappings As ObsaTo.Core.Mappings, ByVal subRow As clSubmitted.clRow, ByVal ColIndex As Integer, ByVal Department As String) As List(Of clSubmitted.clLocMinutes)
        Dim LocMinutes As New List(Of clSubmitted.clLocMinutes)
        ' Entry 0 is created even when no split matches, so callers always get at least one entry,
        ' possibly holding zero minutes.
        LocMinutes.Add(New clSubmitted.clLocMinutes("", ""))

        For DayIdx As Integer = 0 To 13
            For SplitIdx As Integer = 0 To subRow.Days(DayIdx).PaidSplits.Count - 1
                Dim useSP As clSubmitted.clPaidSplit = subRow.Days(DayIdx).PaidSplits(SplitIdx)

                If Department = "" OrElse useSP.Department = Department Then
                    If useSP.ReallocatedFrom = "" Then
                        LocMinutes(0).Minutes += useSP.SplitColumnMinutes(ColIndex).rawGetMinutes(0)
                    Else
                        Dim Found As Boolean = False
                        Dim TABSEntity As String
                        ' The search starts at 1, so reallocated minutes never merge into the
                        ' local entry at index 0.
                        For LocIdx As Integer = 1 To LocMinutes.Count - 1
                            If LocMinutes(LocIdx).SiteName = useSP.ReallocatedFrom Then
                                LocMinutes(LocIdx).Minutes += useSP.SplitColumnMinutes(ColIndex).rawGetMinutes(0)
                                Found = True
                                Exit For
                            End If
                        Next

                        If Not Found Then
                            ' Reset before the lookup because a local declared inside a loop body
                            ' keeps its value between iterations in Visual Basic, and the previous
                            ' site's entity must not carry over.
                            TABSEntity = ""
                            MappingUtilsv2_0.modAPIMappingsv2_0.GetTABSEntity(SiteMappings, useSP.ReallocatedFrom, TABSEntity)
                            LocMinutes.Add(New clSubmitted.clLocMinutes(useSP.ReallocatedFrom, TABSEntity))
                            ' The new entry's minutes are assigned rather than added, starting its
                            ' total with this split.
                            LocMinutes(LocMinutes.Count - 1).Minutes = useSP.SplitColumnMinutes(ColIndex).rawGetMinutes(0)
                        End If
                    End If
                End If

                useSP = Nothing
            Next
        Next

        Return LocMinutes
    End Function

End Class

End Namespace

' Builds a printable roster grid with one row per staff code and per-day cells holding splits and
' notes. It can be filled from an older clRoster, from a v2 API Roster, or from submitted hours.
' Each fill method resets Rows and walks the 7 or 14 days of the period. For each shift it applies
' the department filters, finds or adds the staff row, and copies the splits, optionally cut in
' two around an automatic break, plus any daily notes; it then sorts Rows. Settings come from the
' fields the constructor captured, or from the shared _comodFiles objects when the parameterless
' constructor left those fields Nothing, so the constructor chosen decides which settings every
' fill reads.
Imports ObsaTo.Core.Submitted
Imports ObsaTo.Core

Imports System.Xml.Serialization
Imports System.ServiceModel
Imports C1.C1Zip
Imports ObsaTo
Imports ObsaTo.Core.Log
Imports System.IO.Compression
Namespace WelroDex
<Serializable()>
Partial Public Class clHoursRoster

    ''' <summary>
    ''' Replaced with a fresh collection at the start of each fill, so rows never carry over between
    ''' fills of the same instance; the one exception is FillFromSubmitted called with Nothing.
    ''' </summary>
    Public Rows As clRows
    ''' <summary>
    ''' Fourteen flags, indexes 0 to 13, matching the largest day range (fortnightly) that the fill
    ''' loops walk.
    ''' </summary>
    Public DayIsConfirmed(13) As Boolean

    ''' <summary>
    ''' Both settings fields stay Nothing unless the API constructor sets them; the two properties
    ''' below then fall back to the matching _comodFiles objects.
    ''' </summary>
    Private _garviDexSettings As clGarviDexSettings = Nothing
    Private _siteSettings As clSiteSettings = Nothing

    ''' <summary>
    ''' Holds the roster's CustomDeptOrder setting and is passed as the last argument of every Rows
    ''' sort call.
    ''' </summary>
    Private SortAscending As Boolean
    ''' <summary>
    ''' Chooses per-department notes over one shared note and only matters when _useDailyNotes is
    ''' on; both flags are fixed at construction.
    ''' </summary>
    Private _sepNotesByDept As Boolean
    Private _useDailyNotes As Boolean

    ''' <summary>
    ''' Read on every loop pass rather than cached, so with the parameterless constructor each
    ''' access sees the current _comodFiles.GarviDex.
    ''' </summary>
    Private ReadOnly Property GetGarviDexSettings As clGarviDexSettings
        Get
            Return If(_garviDexSettings, _comodFiles.GarviDex)
        End Get
    End Property

    Private ReadOnly Property GetSiteSettings As clSiteSettings
        Get
            Return If(_siteSettings, _comodFiles.SiteSettings)
        End Get
    End Property

    ''' <summary>
    ''' Reads the three roster options from the global settings but leaves both settings fields
    ''' Nothing, so every settings read in the fills goes to _comodFiles.
    ''' </summary>
    Public Sub New()

        Rows = New clRows

        SortAscending = _comodFiles.GlobalSettings.Roster.CustomDeptOrder
        _sepNotesByDept = _comodFiles.GlobalSettings.Roster.SepNotesByDept
        _useDailyNotes = _comodFiles.GlobalSettings.Roster.UseDailyNotes

    End Sub

    ''' <summary>
    ''' Pins all settings to the supplied site, so the fill methods do not read the _comodFiles
    ''' settings objects.
    ''' </summary>
    Public Sub New(SiteGarviDex As GarviDexSettings, SiteUserSettings As UserSettings)

        Rows = New clRows

        ' The v2 settings are converted to the older format so both fill paths can read them
        ' through GetGarviDexSettings.
        _garviDexSettings = GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ConvertToOldGarviDexFormat(SiteGarviDex, SiteUserSettings.Departments)
        ' The site settings are converted too; they supply the break rules read through
        ' GetSiteSettings.
        _siteSettings = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(SiteUserSettings)
        SortAscending = SiteUserSettings.Roster.CustomDeptOrder
        _sepNotesByDept = SiteUserSettings.Roster.SepNotesByDept
        _useDailyNotes = SiteUserSettings.Roster.UseDailyNotes

    End Sub

    ''' <summary>
    ''' Fills Rows from an older clRoster. For each day and roster row it decides whether the shift
    ''' prints, finds or adds the staff row, and copies the splits that pass the department filter
    ''' along with the daily notes. Extra staff rows are added afterwards, and Rows is sorted last
    ''' so that those added rows take their sorted place.
    ''' </summary>
    Public Sub FillFromRoster(StartDate As Date, payUse As clGroups.clPayGroup, stfUse As clStaff, rstFill As clRoster, DepartmentFilter As List(Of String), SortOption As enmRosterSortOptions, DoNotPrintUnassignedShiftsOnRoster As Boolean, AlwaysPrintAllStaff As Boolean, PrintOtherDepartments As Boolean, Optional IncludeAutomaticBreaks As Boolean = True)

        Rows = New clRows

        ' A Nothing filter becomes an empty list, which the split checks below treat as all
        ' departments.
        If DepartmentFilter Is Nothing Then DepartmentFilter = New List(Of String)

        Dim iStaff As Integer, iStaffRow As Integer, iSplit As Integer
        Dim StaffPayGroup As String
        Dim TheRow As clHoursRoster.clRow, intRowMax As Integer

        Dim shift As clRoster.clRow
        Dim SkipBecauseOfUnassigned As Boolean
        Dim IgnoreDeptFilter As Boolean
        Dim StaffDepts As List(Of String)

        ' Walks days 0 to 6, or 0 to 13 for a fortnightly roster; rstFill must hold at least that
        ' many days.
        For iDayz As Integer = 0 To If(GetGarviDexSettings.FortnightlyRoster, 13, 6)
            intRowMax = rstFill.Days(iDayz).Rows.Count - 1
            For iStaffRow = 0 To intRowMax
                shift = rstFill.Days(iDayz).Rows(iStaffRow)

                ' Shifts with no Splits list are skipped entirely and produce no row.
                If Not shift.Splits Is Nothing Then

                    SkipBecauseOfUnassigned = False

                    ' An unassigned shift is one with an empty StaffCode.
                    If DoNotPrintUnassignedShiftsOnRoster AndAlso shift.StaffCode = "" Then
                        SkipBecauseOfUnassigned = True
                    End If

                    ' IgnoreDeptFilter lets a named staff member's splits outside the filter print
                    ' when rstFill reports the code as rostered in a filtered department. With
                    ' filter {Front}, such a person's Back shift prints with its Back split. It
                    ' overrides the skip flag, but the _comodMain.InDepartment check below still
                    ' applies.
                    IgnoreDeptFilter = False
                    If Not shift.StaffCode = "" Then
                        If PrintOtherDepartments AndAlso rstFill.StaffCodeRosteredInDepartment(shift.StaffCode, DepartmentFilter) Then
                            IgnoreDeptFilter = True
                        End If
                    End If

                    ' A shift none of whose splits is in the filter is skipped unless
                    ' IgnoreDeptFilter is set; the same flag also carries the unassigned-shift
                    ' skip.
                    If Not GotSplitInDepartmentFilter(shift.Splits, DepartmentFilter) Then SkipBecauseOfUnassigned = True

                    ' Unassigned shifts bypass the staff department check and rely only on the
                    ' split filter above.
                    If _comodMain.InDepartment(shift.StaffCode, DepartmentFilter) OrElse shift.StaffCode = "" Then
                        If IgnoreDeptFilter OrElse Not SkipBecauseOfUnassigned Then

                            ' The pay group selects the role in payUse whose SendOnSMS flag
                            ' applies; an unknown staff code leaves it empty.
                            iStaff = stfUse.IndexOf(shift.StaffCode, False)
                            StaffPayGroup = ""
                            If iStaff <> -1 Then
                                StaffPayGroup = stfUse.Item(iStaff).PayGroup
                            End If

                            ' Lists the departments on the staff member's site entry in
                            ' _comodFiles.StaffAPI, keyed by the session username. It stays empty
                            ' for unassigned or unknown codes, so those receive no per-department
                            ' notes.
                            StaffDepts = New List(Of String)
                            Dim staffIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, shift.StaffCode, True)
                            If staffIndex <> -1 Then
                                For i As Integer = 0 To _comodFiles.StaffAPI.Items(staffIndex).SiteInfo(Cloud.Session.modSession.Username).Departments.Count - 1
                                    StaffDepts.Add(_comodFiles.StaffAPI.Items(staffIndex).SiteInfo(Cloud.Session.modSession.Username).Departments(i))
                                Next
                            End If

                            ' Unassigned shifts always get a new row and each prints on its own
                            ' line, while a named staff member shares one row across all days.
                            Dim indexStarting = If(shift.StaffCode = "", -1, IndexOf(shift.StaffCode))
                            If indexStarting = -1 Then
                                TheRow = Rows.Add(shift.StaffCode)
                            Else
                                TheRow = Rows(indexStarting)
                            End If
                            TheRow.Days(iDayz).ShiftQualifications = shift.ShiftQualifications
                            TheRow.Days(iDayz).EndTimeType = shift.EndOfShiftType
                            ' Because the cell is cleared, a second shift for the same staff code
                            ' on the same day replaces the first one's splits rather than adding
                            ' to them.
                            TheRow.Days(iDayz).RosterSplits.Clear()

                            For iSplit = 0 To shift.Splits.Count - 1
                                ' A split is copied when IgnoreDeptFilter is set, when the filter
                                ' is empty, or when its own department is listed.
                                If IgnoreDeptFilter OrElse DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(shift.Splits(iSplit).Department) Then
                                    Dim StartTime = shift.Splits(iSplit).Span.StartTime, EndTime = shift.Splits(iSplit).Span.EndTime
                                    Dim SendOnSMS = True

                                    ' A result of -1 (no matching role) leaves SendOnSMS at its
                                    ' True default.
                                    Dim RoleIndex As Integer = payUse.IndexOfRole(shift.Splits(iSplit).RoleType, StaffPayGroup)

                                    ' The shift-level end type is written onto the rstFill split
                                    ' itself, so the source roster keeps the change. The last
                                    ' split takes the until part of the type, and the first split
                                    ' (below) takes the from-open or first-patient part. A
                                    ' single-split shift passes through both blocks, and types not
                                    ' listed leave the existing EndShiftType in place.
                                    If iSplit = shift.Splits.Count - 1 Then
                                        Select Case shift.EndOfShiftType
                                            Case enmSplitEnds.UNTIL_CLOSE
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.UNTIL_CLOSE
                                            Case enmSplitEnds.UNTIL_REQUIRED
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.UNTIL_REQUIRED
                                            Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                            Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                            Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                            Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                        End Select
                                    End If

                                    If iSplit = 0 Then
                                        Select Case shift.EndOfShiftType
                                            Case enmSplitEnds.FROM_OPEN
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.FROM_OPEN
                                            Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                            Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                            Case enmSplitEnds.FIRST_PATIENT
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.FIRST_PATIENT
                                            Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                            Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                                shift.Splits(iSplit).EndShiftType = enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                        End Select
                                    End If

                                    If RoleIndex <> -1 Then
                                        SendOnSMS = payUse.Roles(RoleIndex).SendOnSMS
                                    End If
                                    ' A split longer than InsertWhenLongerThan minutes is cut in
                                    ' two around a break of InsertMinutes. For 09:00 to 17:00 with
                                    ' a 30-minute break, halfTime = (480 - 30) / 2 = 225, so
                                    ' before any rounding by GetBreakEndTime the pieces are 09:00
                                    ' to 12:45 and 13:15 to 17:00.
                                    If IncludeAutomaticBreaks AndAlso GetSiteSettings.Breaks.Use AndAlso EndTime - StartTime > GetSiteSettings.Breaks.InsertWhenLongerThan Then
                                        ' The / yields a Double that the Integer assignment
                                        ' rounds, halves to even; for example (481 - 30) / 2 =
                                        ' 225.5 becomes 226.
                                        Dim halfTime As Integer = (((EndTime - StartTime) - GetSiteSettings.Breaks.InsertMinutes) / 2)
                                        Dim BreakStart As clTime = GetBreakEndTime(GetSiteSettings, StartTime + halfTime)
                                        ' Only the second piece can carry the last-split flag, so
                                        ' a shift still ends with exactly one final piece; both
                                        ' pieces keep the split's end type.
                                        TheRow.Days(iDayz).RosterSplits.Add(shift.Splits(iSplit).Department, New clPeriod(StartTime, BreakStart), shift.Splits(iSplit).RoleType, False, SendOnSMS, shift.Splits(iSplit).EndShiftType)
                                        TheRow.Days(iDayz).RosterSplits.Add(shift.Splits(iSplit).Department, New clPeriod(BreakStart + GetSiteSettings.Breaks.InsertMinutes, EndTime), shift.Splits(iSplit).RoleType, iSplit = shift.Splits.Count - 1, SendOnSMS, shift.Splits(iSplit).EndShiftType)
                                    Else
                                        TheRow.Days(iDayz).RosterSplits.Add(shift.Splits(iSplit).Department, shift.Splits(iSplit).Span, shift.Splits(iSplit).RoleType, iSplit = shift.Splits.Count - 1, SendOnSMS, shift.Splits(iSplit).EndShiftType)
                                    End If
                                End If
                            Next iSplit

                            ' Notes are appended without clearing the cell, once for each shift
                            ' that reaches this point.
                            If _useDailyNotes Then
                                If _sepNotesByDept Then
                                    ' Per-department notes are copied for each listed department
                                    ' that passes the filter and is one of the staff member's
                                    ' departments; entries with an empty Dept are skipped.
                                    If rstFill.Days(iDayz).rawDeptNotes IsNot Nothing Then
                                        For i As Integer = 0 To rstFill.Days(iDayz).rawDeptNotes.Count - 1
                                            Dim dept = rstFill.Days(iDayz).rawDeptNotes(i).Dept
                                            If dept <> "" Then
                                                If DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(dept) Then
                                                    If StaffDepts.Contains(dept) Then
                                                        Dim DeptNotes As New clHoursRoster.clDeptNotes
                                                        DeptNotes.Dept = dept
                                                        DeptNotes.Notes = rstFill.Days(iDayz).DeptNotes(dept)

                                                        TheRow.Days(iDayz).DeptNotes.Add(DeptNotes)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                Else
                                    ' Otherwise the day's note under the empty department key is
                                    ' added without consulting rawDeptNotes.
                                    Dim DeptNotes As New clHoursRoster.clDeptNotes
                                    DeptNotes.Dept = ""
                                    DeptNotes.Notes = rstFill.Days(iDayz).DeptNotes("")

                                    TheRow.Days(iDayz).DeptNotes.Add(DeptNotes)
                                End If
                            End If

                        End If
                    End If

                End If
                shift = Nothing

            Next
        Next


        ' Staff with no printed shift get an empty row when they were not terminated before
        ' StartDate, have no row yet and pass the department check, so every current staff member
        ' appears.
        If AlwaysPrintAllStaff Then

            'Add all staff I missed...

            For i = 0 To stfUse.Count - 1
                If stfUse.Item(i).WasTerminatedBefore(StartDate) = False AndAlso IndexOf(stfUse.Item(i).Code) = -1 Then
                    If _comodMain.InDepartment(stfUse(i).Code, DepartmentFilter) Then
                        Rows.Add(stfUse.Item(i).Code)
                    End If
                End If
            Next

        End If

        ' Sorting comes last so that shift rows and added rows are ordered together;
        ' rstFill.StaffCodeOrder is passed for the custom order option.
        Rows.Sort(stfUse, SortOption, rstFill.StaffCodeOrder, GetGarviDexSettings, SortAscending)
    End Sub


    ''' <summary>
    ''' Same flow as FillFromRoster, for the v2 API Roster. Days are looked up by date from
    ''' rstFill.StartDate, and staff come from stfUse via their SiteCode entry. Splits are sorted
    ''' first and their times are combined with the day's date. Staff flagged HideOnPrintedRoster
    ''' can be skipped.
    ''' </summary>
    Public Sub FillFromRosterAPIv2_0(SiteCode As String, StartDate As Date, payUse As PayGroup, stfUse As StaffList, rstFill As Roster, DepartmentFilter As List(Of String), SortOption As enmRosterSortOptions, DoNotPrintUnassignedShiftsOnRoster As Boolean, AlwaysPrintAllStaff As Boolean, PrintOtherDepartments As Boolean, Optional IncludeAutomaticBreaks As Boolean = True, Optional CheckHideOnPrintedRoster As Boolean = False)

        Rows = New clRows

        ' Caches staff found in stfUse by code, so each code is searched once per fill; codes that
        ' are not found are not cached and are searched again for every shift.
        Dim staffLookupTable As New SortedList(Of String, StaffListItem)

        For iDayz As Integer = 0 To If(GetGarviDexSettings.FortnightlyRoster, 13, 6)
            ' Days are keyed by date, so day n is rstFill.StartDate plus n days.
            Dim day = rstFill.StartDate.AddDays(iDayz)
            For iStaffRow = 0 To rstFill.Days(day).Shifts.Count - 1
                Dim shift = rstFill.Days(day).Shifts(iStaffRow)

                If shift.Splits IsNot Nothing Then
                    ' Sorts the source roster's splits in place into CompareSplit order before the
                    ' first and last positions are used for the last-split flag.
                    shift.Splits.Sort(AddressOf clRoster.clRow.CompareSplit)

                    Dim IgnoreDeptFilter As Boolean = False
                    If Not shift.StaffCode = "" Then
                        If PrintOtherDepartments Then
                            ' The day range passed matches the loop's own 6 or 13.
                            If RosterUtilsv2_0.modAPIRosterv2_0.StaffCodeRosteredInDepartment(rstFill, If(GetGarviDexSettings.FortnightlyRoster, 13, 6), shift.StaffCode, DepartmentFilter) Then
                                IgnoreDeptFilter = True
                            End If
                        End If
                    End If

                    ' An unknown or empty staff code keeps this blank StaffListItem with
                    ' staffIsValid False, so its pay group stays empty.
                    Dim thisStaff As New StaffListItem
                    Dim staffIsValid = True
                    Dim StaffDepts As List(Of String)
                    Dim SkipShiftBecauseOfDeptFilter As Boolean

                    If staffLookupTable.ContainsKey(shift.StaffCode) Then
                        thisStaff = staffLookupTable(shift.StaffCode)
                    Else
                        Dim staffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stfUse, shift.StaffCode, True)
                        If staffIndex <> -1 Then
                            thisStaff = stfUse.Items(staffIndex)
                            staffLookupTable.Add(shift.StaffCode, thisStaff)
                        Else
                            staffIsValid = False
                        End If
                    End If

                    StaffDepts = New List(Of String)
                    For i As Integer = 0 To thisStaff.SiteInfo(SiteCode).Departments.Count - 1
                        StaffDepts.Add(thisStaff.SiteInfo(SiteCode).Departments(i))
                    Next

                    ' A staff member with no departments is treated as belonging to the site's
                    ' first department when departments are in use, so they still receive that
                    ' department's notes.
                    If StaffDepts.Count = 0 AndAlso GetGarviDexSettings.DepartmentOption <> enmDeptOptions.NO_DEPARTMENTS AndAlso GetGarviDexSettings.Departments.Count > 0 Then
                        StaffDepts.Add(GetGarviDexSettings.Departments(0).Name)
                    End If

                    Dim IsStaffInDepartment As Boolean = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsInDepartment(thisStaff, SiteCode, DepartmentFilter, GetGarviDexSettings)

                    SkipShiftBecauseOfDeptFilter = False
                    If DoNotPrintUnassignedShiftsOnRoster AndAlso shift.StaffCode = "" Then
                        SkipShiftBecauseOfDeptFilter = True
                    End If
                    If GotSplitInDepartmentFilterAPI2(shift.Splits, DepartmentFilter) = False Then
                        SkipShiftBecauseOfDeptFilter = True
                    End If
                    ' All three skip reasons share one flag; as in FillFromRoster,
                    ' IgnoreDeptFilter overrides every one of them, HideOnPrintedRoster included.
                    If CheckHideOnPrintedRoster AndAlso thisStaff.SiteInfo(SiteCode).HideOnPrintedRoster Then
                        SkipShiftBecauseOfDeptFilter = True
                    End If

                    If IsStaffInDepartment OrElse shift.StaffCode = "" Then
                        If IgnoreDeptFilter OrElse Not SkipShiftBecauseOfDeptFilter Then

                            Dim StaffPayGroup As String = ""
                            If staffIsValid Then
                                StaffPayGroup = thisStaff.PayGroup
                            End If

                            Dim rostIndex As Integer = If(shift.StaffCode = "", -1, IndexOf(shift.StaffCode))
                            Dim rostRow As clHoursRoster.clRow
                            If rostIndex = -1 Then
                                rostRow = Rows.Add(shift.StaffCode)
                            Else
                                rostRow = Rows(rostIndex)
                            End If
                            ' Qualifications are copied into a fresh list so the row does not
                            ' share the shift's list; a missing Qualifications list leaves it
                            ' empty.
                            rostRow.Days(iDayz).ShiftQualifications = New List(Of String)
                            If shift.Qualifications IsNot Nothing Then
                                For j As Integer = 0 To shift.Qualifications.Count - 1
                                    rostRow.Days(iDayz).ShiftQualifications.Add(shift.Qualifications(j))
                                Next
                            End If

                            rostRow.Days(iDayz).RosterSplits.Clear()

                            For iSplit = 0 To shift.Splits.Count - 1
                                If IgnoreDeptFilter OrElse DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(shift.Splits(iSplit).Department) Then
                                    ' Split times are combined with the day's date, so StartTime
                                    ' and EndTime are date-bound clTime values for the break
                                    ' arithmetic.
                                    Dim StartTime = New clTime(day, shift.Splits(iSplit).StartTime), EndTime = New clTime(day, shift.Splits(iSplit).EndTime)
                                    Dim SendOnSMS As Boolean = True

                                    Dim RoleIndex As Integer = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(payUse, shift.Splits(iSplit).Role, StaffPayGroup)
                                    If RoleIndex <> -1 Then
                                        SendOnSMS = payUse.Roles(RoleIndex).SendOnSMS
                                    End If

                                    ' Same break split as FillFromRoster: 09:00 to 17:00 with 30
                                    ' minutes gives 09:00 to 12:45 and 13:15 to 17:00 before
                                    ' rounding.
                                    If IncludeAutomaticBreaks AndAlso GetSiteSettings.Breaks.Use AndAlso EndTime - StartTime > GetSiteSettings.Breaks.InsertWhenLongerThan Then
                                        Dim halfTime As Integer = (((EndTime - StartTime) - GetSiteSettings.Breaks.InsertMinutes) / 2)
                                        Dim BreakStart As clTime = GetBreakEndTime(GetSiteSettings, StartTime + halfTime)
                                        rostRow.Days(iDayz).RosterSplits.Add(shift.Splits(iSplit).Department, New clPeriod(StartTime, BreakStart), shift.Splits(iSplit).Role, False, SendOnSMS, shift.Splits(iSplit).EndShiftType)
                                        rostRow.Days(iDayz).RosterSplits.Add(shift.Splits(iSplit).Department, New clPeriod(BreakStart + GetSiteSettings.Breaks.InsertMinutes, EndTime), shift.Splits(iSplit).Role, iSplit = shift.Splits.Count - 1, SendOnSMS, shift.Splits(iSplit).EndShiftType)
                                    Else
                                        rostRow.Days(iDayz).RosterSplits.Add(shift.Splits(iSplit).Department, New clPeriod(day, shift.Splits(iSplit).StartTime, shift.Splits(iSplit).EndTime), shift.Splits(iSplit).Role, iSplit = shift.Splits.Count - 1, SendOnSMS, shift.Splits(iSplit).EndShiftType)
                                    End If
                                End If
                            Next iSplit

                            If _useDailyNotes Then
                                If _sepNotesByDept Then
                                    ' Per-department notes come from the day's DepartmentInfo
                                    ' keys, with the same filter and staff-department checks as
                                    ' FillFromRoster.
                                    For i As Integer = 0 To rstFill.Days(day).DepartmentInfo.Count - 1
                                        Dim dept As String = rstFill.Days(day).DepartmentInfo.Keys(i)
                                        If dept <> "" Then
                                            If DepartmentFilter.Count = 0 OrElse DepartmentFilter.Contains(dept) Then
                                                If StaffDepts.Contains(dept) Then
                                                    Dim DeptNotes As New clHoursRoster.clDeptNotes
                                                    DeptNotes.Dept = dept
                                                    DeptNotes.Notes = rstFill.Days(day).DepartmentInfo(dept).Notes

                                                    rostRow.Days(iDayz).DeptNotes.Add(DeptNotes)
                                                End If
                                            End If
                                        End If
                                    Next
                                Else
                                    ' Unlike FillFromRoster, the shared note is added only when
                                    ' the day has an entry under the empty key.
                                    If rstFill.Days(day).DepartmentInfo.ContainsKey("") Then
                                        'add the note to the roster anyway as it is needed for reporting
                                        Dim DeptNotes As New clHoursRoster.clDeptNotes
                                        DeptNotes.Dept = ""
                                        DeptNotes.Notes = rstFill.Days(day).DepartmentInfo.Item("").Notes

                                        rostRow.Days(iDayz).DeptNotes.Add(DeptNotes)
                                    End If
                                End If
                            End If

                        End If
                    End If

                End If
                shift = Nothing
            Next
        Next


        ' Staff with no printed shift are added as empty rows, using the v2 termination and
        ' department helpers for SiteCode.
        If AlwaysPrintAllStaff Then
            'Add all staff I missed...
            For i = 0 To stfUse.Items.Count - 1
                If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WasTerminatedBefore(stfUse.Items(i), StartDate) = False AndAlso IndexOf(stfUse.Items(i).Code) = -1 Then
                    If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsInDepartment(stfUse.Items(i), SiteCode, DepartmentFilter, GetGarviDexSettings) Then
                        Rows.Add(stfUse.Items(i).Code)
                    End If
                End If
            Next
        End If

        Rows.SortAPI2(SiteCode, stfUse, SortOption, rstFill.StaffCodeOrder, GetGarviDexSettings, SortAscending)
    End Sub

    ''' <summary>
    ''' Fills Rows from submitted hours, using a single department name as the filter, where empty
    ''' means all. For each submitted row and day it merges the day's paid splits with
    ''' subFill.Columns and keeps days that have a split in that department. Matching splits are
    ''' copied as PaidSplits with a NORMAL end type and SendOnSMS False.
    ''' </summary>
    Public Sub FillFromSubmitted(stfUse As clStaff, subFill As clSubmitted, DepartmentFilter As String, SortOption As enmRosterSortOptions)

        Dim iRow As Integer, iDay As Integer, intRowMax As Integer

        Dim iStaffRow As Integer, iSplit As Integer
        Dim TheRow As clHoursRoster.clRow
        Dim thisSplits As List(Of clSubmitted.clPaidSplit)
        Dim split As clSubmitted.clPaidSplit
        Dim intSplitMax As Integer

        ' With no submitted data the method returns before Rows is reset, so the earlier rows
        ' remain.
        If subFill Is Nothing Then Exit Sub

        Rows = New clRows

        intRowMax = subFill.Rows.Count - 1
        For iRow = 0 To intRowMax
            For iDay = 0 To If(GetGarviDexSettings.FortnightlyRoster, 13, 6)

                thisSplits = subFill.Rows(iRow).Days(iDay).GetMergedSplits(subFill.Columns)

                If GotPaidSplitInDepartmentFilter(thisSplits, DepartmentFilter) Then

                    ' Every code, empty ones included, is looked up rather than always added, so
                    ' entries for the same code across submitted rows merge into one row.
                    iStaffRow = IndexOf(subFill.Rows(iRow).StaffCode)

                    If iStaffRow = -1 Then
                        TheRow = Rows.Add(subFill.Rows(iRow).StaffCode)
                    Else
                        TheRow = Rows(iStaffRow)
                    End If

                    TheRow.Days(iDay).EndTimeType = modEnums.enmSplitEnds.NORMAL

                    ' Because the cell is cleared, a later submitted row for the same code and day
                    ' replaces this cell's splits.
                    TheRow.Days(iDay).PaidSplits.Clear()

                    intSplitMax = thisSplits.Count - 1

                    For iSplit = 0 To intSplitMax
                        split = thisSplits(iSplit)

                        If DepartmentFilter = "" OrElse split.Department = DepartmentFilter Then
                            TheRow.Days(iDay).PaidSplits.Add(split.Department, split.Span, split.RoleType, iSplit = thisSplits.Count - 1, False, modEnums.enmSplitEnds.NORMAL)
                        End If

                        split = Nothing
                    Next iSplit

                End If

            Next

        Next

        ' Submitted data carries no staff code order, so an empty list is passed.
        Rows.Sort(stfUse, SortOption, New List(Of String), GetGarviDexSettings, SortAscending)

    End Sub

    ''' <summary>Orders timesheet and pay splits by their start time.</summary>
    Private Class SortComparers

        ''' <summary>
        ''' The class holds no other state, so this one shared instance serves every caller.
        ''' </summary>
        Public Shared ReadOnly Instance As New SortComparers

        Public Function CompareTimesheetSplitsByStart(ByVal x As ObsaTo.Core.Timesheet.Split, ByVal y As ObsaTo.Core.Timesheet.Split) As Integer
            ' Compares full date-times, so splits on different dates order by date first.
            Return Date.Compare(x.StartTime, y.StartTime)
        End Function

        Public Function ComparePaySplitsByStart(ByVal x As clPays.clSplit, ByVal y As clPays.clSplit) As Integer
            ' Only minutes since midnight are compared, so the date is ignored: a 23:00 split
            ' sorts after a 01:00 split even when the 01:00 one falls on the next day.
            Return x.Span.StartTime.MinutesSinceMidnight.CompareTo(y.Span.StartTime.MinutesSinceMidnight)
        End Function

        ''' <summary>As ComparePaySplitsByStart, with equal starts ordered by end time.</summary>
        Public Function ComparePaySplitsByStartTime(ByVal x As clPays.clSplit, ByVal y As clPays.clSplit) As Integer
            Dim result As Integer = ComparePaySplitsByStart(x, y)
            If result <> 0 Then Return result
            Return x.Span.EndTime.MinutesSinceMidnight.CompareTo(y.Span.EndTime.MinutesSinceMidnight)
        End Function
    End Class

    ''' <summary>
    ''' True when no department filter is set (Nothing or empty) or a split is in one of its
    ''' departments.
    ''' </summary>
    Private Shared Function GotSplitInDepartmentFilter(ByVal splits As clRoster.clSplits, ByVal DepartmentFilter As List(Of String)) As Boolean
        If DepartmentFilter Is Nothing OrElse DepartmentFilter.Count = 0 Then Return True
        ' Callers reach this only after checking the shift's Splits against Nothing.
        For Each split As clRoster.clSplit In splits
            If DepartmentFilter.Contains(split.Department) Then Return True
        Next
        Return False
    End Function

    Private Function GotSplitInDepartmentFilterAPI2(ByVal splits As ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split), ByVal DepartmentFilter As List(Of String)) As Boolean
        ' The v2 check passes the same arguments to FilterTimesheets, and its result decides
        ' whether the shift is skipped.
        Return FilterTimesheets(splits, DepartmentFilter)
    End Function

    ''' <summary>True when the filter is empty or a paid split is in its department.</summary>
    Private Shared Function GotPaidSplitInDepartmentFilter(ByVal splits As List(Of clSubmitted.clPaidSplit), ByVal DepartmentFilter As String) As Boolean
        If DepartmentFilter = "" Then Return True
        ' Unlike the roster check, the filter here is one department name rather than a list.
        For Each split As clSubmitted.clPaidSplit In splits
            If split.Department = DepartmentFilter Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Where an automatic break begins: the middle of the shift, rounded to the site's
    ''' auto-adjust period (unrounded when the site sets none).
    ''' </summary>
    Private Function GetBreakEndTime(ByVal sts As clSiteSettings, ByVal time As clTime) As clTime
        ' Zero and negative AutoAdjustMinutes both mean no rounding.
        If sts.AutoAdjustMinutes <= 0 Then Return time
        ' The rounded time becomes the break start used by both roster fill methods.
        Return GetFullPeriod(sts, time)
    End Function

    ''' <summary>
    ''' Thin wrappers over clTime's minus and plus operators that take an Integer minute count.
    ''' </summary>
    Private Shared Function SubtractMinutes(ByVal time As clTime, ByVal minutes As Integer) As clTime
        Return time - minutes
    End Function

    Private Shared Function AddMinutes(ByVal time As clTime, ByVal minutes As Integer) As clTime
        Return time + minutes
    End Function
End Class
End Namespace

Namespace WelroDex
Partial Public Module _comodMain

    Public Const HOURS_CLOCKED_OUT_BEFORE_STOP_SHOWING_CLOCK_OUT_time As Int32 = 6
    Public Const MAX_SPLITS_PER_SHIFT As Integer = 6

    Public BridaToAPIv1_0 As SolriNia.Core ' the old last known version of API

    Public BridaToAPIv2_0 As ObsaTo.Core ' the new most up to-date version of API (when creating a site, for instance)


    Public gbUsingSiteLevelDepartments As Boolean = False
    Public gbSiteMaintainsAccruals As Boolean = False
    Public gsSiteNameToUseForAuthThroughAPI As String = ""
    Public gsSystemEngineerEmailFromCommandLine As String = ""
    Public gsSystemEngineerPasswordFromCommandLine As String = ""
    Public gfrmDebugAPI As frmDebugAPI = Nothing

    Public gLocations As New List(Of LocationDetail)

    Public gLeaveDates As New clsLeaveDates()

    Public gOrigLocationOptions As ObsaTo.Core.LocationOptions
    Public gOrigLoginSettings As ObsaTo.Core.LoginSettings
    Public gCurrentLoginSettings As ObsaTo.Core.LoginSettings
    Public gsPureAPILoggedInUserDescription As String = ""
    Public apisep As String = CStr(LookupString(255216))

    ''' <summary>
    ''' Only read when Access is loaded; otherwise the username alone decides.
    ''' </summary>
    Public gmLeaveBookingEnabled As Boolean = True ' Just most efficient not to look u[ the location name EVERY time!

    Public UseFlareSandbox As Boolean = False

    Public sDebugMainSiteName As String = ""

    Public rstUndoRedo As clsUndoRedo

    Public gsLastMFATokenWasFor As String = ""

    Public gbKioskMode As Boolean = False

    Public SportalSettingsCache As clsSportalSettingsCache

    ' when using a pin code, in utilisty api MFA mode, do we allow a token to be employed for a "ever loging" event? (which *could* be as long as 24 hours)
    Public gbAllowMax24HoursMFAToken As Boolean = False

    Public gbTestingMode As Boolean = False
    ' The API server (host:port) every Core is routed to, from WELRODEX_API_SERVER at start; empty keeps the built-in one.
    Public gsApiServer As String = ""

    Private _lastSubmitted As clSubmitted
    Private _lastRefreshTime As DateTime
    Private _cachedStaff As clStaff
    Private _cachedPayGroup As clGroups.clPayGroup
    Private _currentPrintData As clPrintData
    Private _previousPrintData As clPrintData

    Private _startupComplete As Boolean = False

    ''' <summary>
    ''' Unset username always means no leave booking. With Access loaded, the TIMECHECK match
    ''' ignores case but the Eagles prefix is case-sensitive, and any other name falls back to the
    ''' cached flag. Without Access, Like has no wildcards here, so only an exact TASKSTER name (any
    ''' case) passes.
    ''' </summary>
    Public Function gLeaveBookingEnabled() As Boolean

        If AppCredentials.Username Is Nothing Then Return False

        If Access IsNot Nothing Then

            If AppCredentials.Username.ToUpper = "TIMECHECK" Then
                Return True
            End If

            If AppCredentials.Username.StartsWith("Eagles") Then
                Return False
            End If

            Return gmLeaveBookingEnabled = True
        Else
            Return AppCredentials.Username.ToUpper Like "TASKSTER"
        End If

    End Function


    Public Function UseRebrandDarkMode() As Boolean

        ' No location options loaded means the mode is off.
        If LocOpts IsNot Nothing Then

            ' Only the assembly named spoon reads the Time options; every other build reads the
            ' Roster options.
            If My.Application.Info.AssemblyName <> "spoon" Then
                Return LocOpts.Roster.DarkMode
            Else
                Return LocOpts.Time.DarkMode
            End If

        End If

        Return False

    End Function

    Public Function UseRebrandAAAMode() As Boolean

        ' Same assembly rule as dark mode, and off when no location options are loaded.
        If LocOpts IsNot Nothing Then

            If My.Application.Info.AssemblyName <> "spoon" Then
                Return LocOpts.Roster.AAAMode
            Else
                Return LocOpts.Time.AAAMode
            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' When the payroll is not centralised, control falls through and the function returns the
    ''' Boolean default, False.
    ''' </summary>
    Public Function IsPayroll() As Boolean

        If GarviDex.CentralisedPayrollBureau Then
            If GarviDex.ThisLocationIsPayrollBureau Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    Public Function UsingXero(Optional ByVal RunningParallel As Boolean = False) As Boolean

        If RunningParallel Then
            Return GarviDex.ParallelPayrollFormat = enmPayrollFormat.XERO_API OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.XERO_WEB_AUTH_ONCE
        Else
            Return GarviDex.PayrollFormat = enmPayrollFormat.XERO_API OrElse GarviDex.PayrollFormat = enmPayrollFormat.XERO_WEB_AUTH_ONCE
        End If

    End Function

    Public Function UsingMYOBCloud(Optional ByVal RunningParallel As Boolean = False) As Boolean

        If RunningParallel Then
            Return GarviDex.ParallelPayrollFormat = enmPayrollFormat.MYOB_CLOUD OrElse GarviDex.ParallelPayrollFormat = enmPayrollFormat.MYOB_WEB_AUTH_ONCE
        Else
            Return GarviDex.PayrollFormat = enmPayrollFormat.MYOB_CLOUD OrElse GarviDex.PayrollFormat = enmPayrollFormat.MYOB_WEB_AUTH_ONCE
        End If

    End Function

    ' same clocklogin in ALL locations. Probably could just look for "clockpoint" in site name?
    Public Function GetClockPointLocId() As Long

        ' Exactly five command-line arguments selects the fixed id; any other count uses the API
        ' location id.
        If My.Application.CommandLineArgs.Count = 5 Then
            Return -10
        Else
            Return AppCredentials.APILocId
        End If

    End Function

    ''' <summary>
    ''' The three fixed formats return before MYOBSettings is read, so it is only dereferenced for
    ''' other formats. E_PAYROLL_CSV follows GlobalSettings.JobCostByRole, not the MYOB settings.
    ''' </summary>
    Public Function GetMYOBJobSplitType(ByVal PayrollFormat As enmPayrollFormat, ByVal MYOBSettings As clGlobalSettings.MyobSettings) As enumJobSplitType

        Select Case PayrollFormat

            Case enmPayrollFormat.E_PAYROLL_CSV
                If GlobalSettings.JobCostByRole Then
                    Return enumJobSplitType.ROLE
                Else
                    Return enumJobSplitType.DEPARTMENT
                End If
            Case enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                Return enumJobSplitType.DEPARTMENT
            Case enmPayrollFormat.ADP_PAYFORCE
                Return enumJobSplitType.DEPARTMENT
            Case Else
                ' Both flags must be tested together first; checking ByDepartment alone first
                ' would never yield DEPARTMENTANDROLE.
                If MYOBSettings.ByDepartment AndAlso MYOBSettings.ByRole Then
                    Return enumJobSplitType.DEPARTMENTANDROLE
                Else
                    If MYOBSettings.ByDepartment Then
                        Return enumJobSplitType.DEPARTMENT
                    Else
                        If MYOBSettings.ByRole Then
                            Return enumJobSplitType.ROLE
                        Else
                            Return enumJobSplitType.NONE
                        End If
                    End If
                End If
        End Select

    End Function

    Public Function InDepartment(StaffCode As String, ByVal CheckDepartment As String) As Boolean

        If CheckDepartment = "" Then Return True   ' no department specified. Always "true"
        ' Unknown departments are rejected here so the helper is only asked about listed ones.
        If GarviDex.Departments.IndexOf(CheckDepartment) = -1 Then
            Return False   ' tets for an invalid department 
        End If

        Return Global.RosterRules2.StaffRosterHelpers.IsStaffInDepartment(Cloud.Session.modSession.Username, StaffCode, CheckDepartment)

    End Function

    Public Function InDepartment(StaffCode As String, ByVal CheckDepartments As List(Of String)) As Boolean

        If CheckDepartments Is Nothing Then Return True  ' no department specified. Always "true"

        If CheckDepartments.Count = 0 Then Return True   ' no department specified. Always "true"

        Dim bFoundOne As Boolean = False

        For i = 0 To CheckDepartments.Count - 1

            ' maybe we could skip there when the department is "current" (ie in the etMain cache) ???

            If GarviDex.Departments.IndexOf(CheckDepartments(i)) <> -1 Then   ' tets for an invalid department 
                bFoundOne = True
                Exit For
            End If
        Next

        ' An all-unknown list gives False without consulting the helper, unlike an empty list,
        ' which gives True.
        If bFoundOne = False Then
            Return False   ' none of the choices were valid departments. I decided this was best. If you pass an array of 1 item, it tells you IF IT'S VALID at least 
        End If

        Return Global.RosterRules2.StaffRosterHelpers.StaffMatchesDepartments(Cloud.Session.modSession.Username, StaffCode, CheckDepartments)

    End Function

    Public Function ThisIsMainSiteForStaffMember(ByVal StaffMember As clStaff.Entry) As Boolean

        ' Staff with zero or one site are treated as being at their main site. Otherwise the first
        ' listed site is the main one.
        If StaffMember.Sites.Count < 2 Then Return True

        If StaffMember.Sites(0) = Cloud.Session.modSession.Username Then Return True

        For i = 0 To GarviDex.Sites.Count - 1
            ' A match on any site's SeparatePayrollForMainSite also counts as main site.
            If StaffMember.Sites(0) = GarviDex.Sites(i).SeparatePayrollForMainSite Then Return True
        Next

        Return False

    End Function

    Public Function ThisIsMainSiteForStaffMember(ByVal StaffMember As ObsaTo.Core.StaffListItem) As Boolean

        ' Same rules as the clStaff.Entry overload; keep the two in step.
        If StaffMember.Sites.Count < 2 Then Return True

        If StaffMember.Sites(0) = Cloud.Session.modSession.Username Then Return True

        For i = 0 To GarviDex.Sites.Count - 1
            If StaffMember.Sites(0) = GarviDex.Sites(i).SeparatePayrollForMainSite Then Return True
        Next

        Return False

    End Function

    Public Function InCostCentre(stfUse As clStaff, StaffCode As String, CheckCostCentre As String) As Boolean

        Dim idx As Integer

        If CheckCostCentre = "" Then Return True   ' no Cost Centre specified. Always "true"

        If GarviDex.CostCentres.IndexOf(CheckCostCentre) = -1 Then
            Return False   ' tets for an invalid Cost Centre 
        End If

        ' Both lookup modes are tried before giving up.
        idx = stfUse.IndexOf(StaffCode, False)

        If idx = -1 Then idx = stfUse.IndexOf(StaffCode, True)

        ' A staff code found in neither lookup passes the filter rather than excluding the shift.
        If idx = -1 Then Return True

        Return stfUse.Item(idx).CostCentre = CheckCostCentre

    End Function

    Public Function ShortTime(DateTime As DateTime, Optional TrimIfNoMinutes As Boolean = False) As String

        ' Minutes are dropped only when they are exactly zero; the result is always lower case.
        If TrimIfNoMinutes Then
            If DateTime.Minute = 0 Then
                Return Format(DateTime, "htt").ToLower()
            End If
        End If

        Return Format(DateTime, "h:mmtt").ToLower()

    End Function

    Public Function BusinessHoursIncludeMidnight(ByVal SiteGarviDex As clGarviDexSettings) As Boolean

        Return SiteGarviDex.BusinessHours.Span.EndTime >= New clTime(24, 0) ' 11:59:58 converted to midnight is 24 hours, 0 minutes so business hours finish at midnight!

    End Function


    Friend Function LookupString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Function GetOriginalUsername() As Object
        Return Global.App.RosterHelpers.GetOriginalUsername()
    End Function

    Friend Function IsEntryTerminated(ByVal entry As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsEntryTerminated(entry)
    End Function

    Friend Function GetSplitCount(ByVal target As Object) As Integer
        Return DirectCast(target, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)).Count
    End Function

    Friend Function GetStaffIndex(ByVal staff As Object, ByVal staffCode As Object, ByVal includeTerminated As Boolean) As Integer
        If TypeOf staff Is ObsaTo.Core.StaffList Then Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(DirectCast(staff, ObsaTo.Core.StaffList), CStr(staffCode), includeTerminated)
        Return DirectCast(staff, Global.WelroDex.clStaff).IndexOf(CStr(staffCode), includeTerminated)
    End Function

    Friend Function IndexOfStaff(ByVal staff As Object, ByVal staffCode As Object, ByVal includeTerminated As Boolean) As Integer
        Return DirectCast(staff, Global.WelroDex.clStaff).IndexOf(CStr(staffCode), includeTerminated)
    End Function

    Friend Function GetLeaveStaffCode(ByVal leaveDate As Object) As Object
        Return DirectCast(leaveDate, Global.WelroDex.clsLeaveDates.clsLeaveDate).getStaffCode
    End Function

    Friend Function IsLoggedInAsSystemEngineer(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    ''' <summary>The roster pages of one week (PrintRosterByDay).</summary>
    Private Sub PrintRoster(ByVal a As Form, ByVal strCaption As String, ByVal _Submitted As clSubmitted, ByVal PayUse As clGroups.clPayGroup, ByVal dtStartDay As Date, ByVal ThisRoster As clRoster, ByVal ShowRequirement As Boolean,
                            ByVal BreakPrinting As modEnums.enmBreakPrinting, ByVal ShowShiftHours As Boolean, ByVal ExcludeFinalise As Boolean, ByVal SortOrder As modEnums.enmRosterSortOptions, ByVal booVerticalGroups As Boolean,
                            ByVal FromNextDayInAdvance As Boolean, ByVal ShowDailyTotalLine As Boolean, ByVal gStaff As clStaff, ByVal SelectedDepartments As List(Of String), ByRef Controls As clPrintData, ByVal co As ObsaTo.Core.CustomisedAward)
        PrintRosterByDay(a, strCaption, _Submitted, PayUse, dtStartDay, ThisRoster, ShowRequirement, BreakPrinting, ShowShiftHours, ExcludeFinalise, SortOrder, booVerticalGroups, FromNextDayInAdvance, ShowDailyTotalLine, gStaff, SelectedDepartments, Controls, co)
    End Sub

    ''' <summary>The staff member's first department on the site.</summary>
    Private Function ProcessStringPair(ByVal siteName As String, ByVal staffCode As String) As Object
        Return RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(siteName, staffCode)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Private Function GetStaffHomeDepartment(ByVal siteName As String, ByVal staffCode As String) As String
        Return RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(siteName, staffCode)
    End Function

    Private Function SubtractMinutes(ByVal time As clTime, ByVal minutes As Integer) As Object
        Return time - minutes
    End Function

    ''' <summary>Whether the staff member is on file and not terminated.</summary>
    Private Function ActiveStatus(ByVal staff As clStaff, ByVal staffCode As String, ByVal includeTerminated As Boolean) As Boolean
        Dim staffIndex As Integer = staff.IndexOf(staffCode, includeTerminated)
        Return staffIndex <> -1 AndAlso Not staff(staffIndex).IsTerminated
    End Function

    Private Function IndexOfDepartment(ByVal departments As clGarviDexSettings.clDepartments, ByVal name As String) As Integer
        Return departments.IndexOf(name)
    End Function

    Private Function SortPHPart(ByVal first As ObsaTo.Core.Timesheet.PHPart, ByVal second As ObsaTo.Core.Timesheet.PHPart) As Integer
        Return Date.Compare(first.StartDate, second.StartDate)
    End Function

    ''' <summary>The date form of the payroll output files' names (sortable, and safe in a path).</summary>
    Private Const strDateFormatv2_0 As String = "yyyy-MM-dd"

    ''' <summary>
    ''' Reads the location options of a single site from its own cloud record instead of the
    ''' shared list. Off: the shared options are read.
    ''' </summary>
    Private ForcePrivateCloudForSingleSites As Boolean = False

    ''' <summary>
    ''' True keeps every timesheet change as an undo/redo snapshot; False keeps one autosave copy.
    ''' </summary>
    Public PromptforRestoreTimesheet As Boolean = False

    ' The timesheet snapshot and autosave files under the user's roster folder.
    Private Const FileSnapshot As String = "timesheet.roster"
    Private Const FileAutoSave As String = "autosave.roster"

    ''' <summary>
    ''' Writes an object as JSON to a file (the older form of the call): Compress packs the text;
    ''' ZipEncrypted is not supported by the storage layer and is ignored. Errors are shown on
    ''' Form unless it is Nothing.
    ''' </summary>
    Public Function WriteAPIObject(ByVal WriteToDisk As Boolean, ByVal Form As Form, ByVal directoryPath As String, ByVal filename As String, ByVal component As Object, ByVal Compress As Boolean, ByVal ZipEncrypted As Boolean) As Boolean
        Return WriteAPIObject(False, Form, directoryPath, filename, component, False, Form Is Nothing, "", Not Compress)
    End Function

    ''' <summary>
    ''' Reads an object written by WriteAPIObject back into component (the older form of the call).
    ''' When nothing can be read, component keeps its value; a message shows only with
    ''' DisplayMsgIfNoLoad.
    ''' </summary>
    Public Sub ReadAPIObject(Of objType)(ByVal ReadFromDisk As Boolean, ByVal Form As Form, ByVal directoryPath As String, ByVal filename As String, ByRef component As objType, ByVal NotThreadSafe As Boolean, ByVal DisplayMsgIfNoLoad As Boolean)
        Dim success As Boolean = False
        Dim result As objType = ReadAPIObject(Of objType)(False, Form, directoryPath, filename, component, True, Not DisplayMsgIfNoLoad, success)
        If success Then component = result
    End Sub

    Private Function GetError(ByVal e As Exception) As String
        Return e.ToString()
    End Function

    Private Function GetGlobalPath(ByVal paths As clPaths, ByVal host As String, ByVal username As String) As String
        Return paths.[Global](host, username)
    End Function

    Private Function GetOriginalPassword() As String
        Return Cloud.Session.modSession.OrigPassword
    End Function

    Private Function ConvertClockTimesForPrinting(ByVal clockTimes As Object, ByVal weekStartDate As Date) As Object
        Return ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(DirectCast(clockTimes, ObsaTo.Core.ClockTimes), weekStartDate)
    End Function

    Private Function IndexOf(ByVal staff As clStaff, ByVal staffCode As String, ByVal includeTerminated As Boolean) As Integer
        Return staff.IndexOf(staffCode, includeTerminated)
    End Function

    Private Function SortTime(ByVal first As clClockTimes.clClock, ByVal second As clClockTimes.clClock) As Integer
        Return first.Time.MinutesSinceMidnight.CompareTo(second.Time.MinutesSinceMidnight)
    End Function

    Private Function SortTime(ByVal first As ObsaTo.Core.ClockTimes.ClockTime, ByVal second As ObsaTo.Core.ClockTimes.ClockTime) As Integer
        Return Date.Compare(first.Time, second.Time)
    End Function

    Private Function SortStartTime(ByVal first As SolriNia.Core.Split, ByVal second As SolriNia.Core.Split) As Integer
        Return Date.Compare(first.StartTime, second.StartTime)
    End Function

    Private Sub ClearSplits(ByVal splits As Object)
        DirectCast(splits, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)).Clear()
    End Sub

    Private Function GetRosterSplitCount(ByVal splits As Object) As Integer
        Return DirectCast(splits, System.Collections.ICollection).Count
    End Function

    Private Sub AddSplit(ByVal splits As clRoster.clSplits, ByVal split As clRoster.clSplit)
        splits.Add(split)
    End Sub

    Private Sub SortSplits3(ByVal splits As clRoster.clSplits)
        splits.SortSplits()
    End Sub

    ''' <summary>
    ''' The start-time partner of WithinMidnightEnd: True when a split start falls in the part of
    ''' the business hours that runs past midnight, so it belongs to the following day. With
    ''' NextDay set, a time on or before today is read as the following day's.
    ''' </summary>
    Public Function WithinMidnightStart(ByVal Time As Date, ByVal NextDay As Boolean) As Boolean
        Dim CheckTime As Date = Time
        Dim NextMidnight As Date = Now.Date.AddDays(1)

        If NextDay Then
            If CheckTime.Date <= Now.Date Then CheckTime = CheckTime.AddDays(1)
        End If

        If CheckTime.Date <= Now.Date Then Return False
        ' A start at or after the business-hours end is not an overnight start.
        If DateDiff(DateInterval.Minute,
                    CheckTime,
                    _comodFiles.GarviDex.BusinessHours.Span.EndTime.ToDate(Now, False)) <= 0 Then Return False

        Return CheckTime >= NextMidnight
    End Function
End Module
End Namespace

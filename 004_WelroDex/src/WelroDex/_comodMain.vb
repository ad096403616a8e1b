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
                Return CStr(Format(DateTime, "ha")).ToLower()
            End If
        End If

        Return CStr(Format(DateTime, "h:mma")).ToLower()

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
End Module
End Namespace

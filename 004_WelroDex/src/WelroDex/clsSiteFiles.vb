' Caches one site's settings, staff, department and availability data so that each kind is loaded
' at most once and then served from memory. Most Site_* accessors test a backing field, call a
' loader when it is Nothing, and hand back a Clone of the cached value. Some accessors return the
' cached instance itself instead. The dated availability overload also remembers its last range in
' a clCachedFunctionValues object so that a repeated range skips the reload. SetupDeptRestrictions
' fills DeptRestrictionActive and AccessibleDeptCodes, which EmployeeInAllowedDepts and
' AllDepartmentsAccessible then read, so it has to run before them.
Option Strict On

Namespace WelroDex

<Serializable>
Partial Public Class clsSiteFiles

    Private ParentForm As Form ' Parent Form

#Region " API"

    Public SiteCode As String ' Site Code associated with these files

#Region "PUBLIC Properties"

    ''' <summary>
    ''' Backing field for BridaToAPIObj. ResolveSiteApi also assigns it directly, either to the
    ''' caller's default API or to a newly built one.
    ''' </summary>
    Private CoreApiInstance As ObsaTo.Core

    Public Property BridaToAPIObj As ObsaTo.Core ' Shows which object this instance represents
        Get
            Return CoreApiInstance
        End Get
        Set(value As ObsaTo.Core)
            CoreApiInstance = value
        End Set
    End Property
#End Region

#End Region

#Region "V1"

    ''' <summary>
    ''' Site_UserSettings passes this value as the file name to ReadWithMappings.
    ''' </summary>
    Private ProgressCaption As String ' Filename with XML Storage file for Settings / Staff for this site

    ' ----------------------------------------------------------------------------------------------------------

    Private GarviDexConfig As clGarviDexSettings
    Private GlobalSettingsConfig As clGlobalSettings
    Private SiteConfig As clSiteSettings

    Private AccessConfig As clAccess
    Private GroupsConfig As clGroups
    Private PublicHolidaysConfig As clPubHols

    Private BatchesConfig As clBatches


    Private StaffConfig As clStaff

    Private StaffExtConfig As clStaffExt
    Private DepartmentsConfig As clDepartments

    Private AvailabilityConfig As clAvailability
    Private PayLevelsConfig As clPayLevels
    Private QualificationsConfig As clQualifications
    Private AccrualsConfig As clAccruals
    Private LeaveConfig As clLeave

    ' ----------------------------------------------------------------------------------------------------------

#Region "PUBLIC - CACHED SETTINGS AND FUNCTIONS - ALL"
#Region " AVAIL "

    ''' <summary>
    ''' Loads over the single-day range BaseDate to BaseDate only while AvailabilityV1 is Nothing.
    ''' Because the dated overload also replaces AvailabilityV1, after any dated call this returns a
    ''' clone of that last range rather than the BaseDate load.
    ''' </summary>
    Public Function Site_Avail_V1() As clAvailability
        If AvailabilityV1 Is Nothing Then
            _GetAvailability_V1_ForSite(BaseDate, BaseDate)
        End If
        Return _comodMain.Clone(Of clAvailability)(AvailabilityV1)
    End Function

    Public Function Site_Avail_V1(FromDate As Date, EndDate As Date) As clAvailability
        Dim result As clAvailability
        ' CacheDirty is given the requested pair; when it reports clean, the stored FunctionResult
        ' is returned as is, without a Clone.
        If Not AvailabilityCache.CacheDirty(New Object() {FromDate, EndDate}) Then
            result = CType(GetFunctionResult(AvailabilityCache), clAvailability)
            Return result
        End If
        ' A dirty cache (another range, or an aged result) always reloads for this FromDate/EndDate
        ' pair; the load replaces AvailabilityV1.
        _GetAvailability_V1_ForSite(FromDate, EndDate)
        ' Records the range just loaded under the two table-looked-up keys, so the next CacheDirty
        ' call compares against this pair.
        AvailabilityCache(CStr(LookupFunctionValue(67464))) = FromDate
        AvailabilityCache(StringResources2.StringTable.GetMessageText(523716)) = EndDate
        ' The cache keeps a reference to AvailabilityV1 itself, so a later clean hit returns that
        ' same object while this dirty path returns a clone.
        SetFunctionResult(AvailabilityCache, AvailabilityV1)
        result = _comodMain.Clone(Of clAvailability)(AvailabilityV1)
        Return result
    End Function

#End Region

#End Region

#End Region

#Region "V2 - Inside API"

    Private CoreGarviDexSettings As ObsaTo.Core.GarviDexSettings

    Private GarviDexSettings As clGarviDexSettings
    Private GlobalSettingsData As clGlobalSettings
    Private SiteSettings2 As clSiteSettings
    Private AccessV1 As clAccess


    Private GroupsV1 As clGroups
    Private _publicHolidays As clPubHols
    Private PayBatchesV1 As clBatches

    Private DefaultStaff As clStaff
    Private AllStaff As ObsaTo.Core.StaffList


    Private StaffExtV1 As clStaffExt
    Private DepartmentsV1 As clDepartments

    ''' <summary>
    ''' Shared by both Site_Avail_V1 overloads; whichever loaded last decides its contents.
    ''' </summary>
    Private AvailabilityV1 As clAvailability
    Private _accruals As clAccruals
    Private _payLevels As clPayLevels
    Private _qualifications As clQualifications
    Private LeaveCache As clLeave

    Private CorePublicHolidays As ObsaTo.Core.PubHols
    Private CorePublicHolidaysAlt As ObsaTo.Core.PubHols
    Private PendingText As String

    ''' <summary>
    ''' Filled through EnsureSiteSettings and returned uncloned by Site_GarviDex, so a caller's
    ''' edits change the cached settings.
    ''' </summary>
    Private CoreGarviDexCache As ObsaTo.Core.GarviDexSettings
    Private CoreStaffCache As ObsaTo.Core.StaffList
    Private RosterCache As List(Of ObsaTo.Core.Roster)
    Private _departments As ObsaTo.Core.Departments
    Private RoleList As List(Of ObsaTo.Core.Role)
    Private UserSettingsData As ObsaTo.Core.UserSettings
    Private UserMappings As ObsaTo.Core.Mappings
    Private PayDetailsData As ObsaTo.Core.PayDetails
    Private CurrentPayGroups As ObsaTo.Core.PayGroups
    Private CustomisedAwardData As ObsaTo.Core.CustomisedAwards
    Private RoleCache As List(Of ObsaTo.Core.Role)
    Private LeaveRoleNames As List(Of String)
    Private TimesheetCache As List(Of ObsaTo.Core.Timesheet)
    Private ClockTimeEntries As List(Of ObsaTo.Core.ClockTimes)
    Private MappingIndex As SortedList(Of String, String)
    Private SalesByDeptCache As SortedList(Of String, SortedList(Of Date, clSalesInfo))

    ' -------------------------------------------------------------------------------
    ' MORE V1 
    ' -------------------------------------------------------------------------------


    Private ColourCache As clColours

    Private PrimaryGarviDexSettings As ObsaTo.Core.GarviDexSettings
    Private GlobalSettings2 As clGarviDexSettings
    Private Access2 As clAccess
    Private MainSiteCode As String
#End Region

#Region "Site Details - used in Authenticate"

    Private SiteDisplayName As String ' Site description for this site
#End Region

    Private IsInitialised As Boolean
    ''' <summary>
    ''' An empty list is read as "no department limit" by EmployeeInAllowedDepts and
    ''' AllDepartmentsAccessible; a Nothing list makes AllDepartmentsAccessible throw.
    ''' </summary>
    Private AccessibleDeptCodes As List(Of String)
    Private DeptRestrictionActive As Boolean

    ''' <summary>
    ''' Used as both FromDate and EndDate for the parameterless availability load.
    ''' </summary>
    Private Const BaseDate As Date = #1/1/1900#

    Public _StaffCodeMappings As SortedList(Of String, String)

    ''' <summary>
    ''' Memo for Site_Avail_V1(FromDate, EndDate), holding the last range and its result.
    ''' </summary>
    Private AvailabilityCache As clCachedFunctionValues
    Private FunctionCacheOne As clCachedFunctionValues
    Private FunctionCacheTwo As clCachedFunctionValues
    Private FunctionCacheThree As clCachedFunctionValues
    Private FunctionCacheFour As clCachedFunctionValues
    Private FunctionCacheFive As clCachedFunctionValues
    Private FunctionCacheSix As clCachedFunctionValues
    Private AwardCache As clCachedFunctionValues
    Private FunctionCacheSeven As clCachedFunctionValues

    ''' <summary>
    ''' Loads departments first if needed. When the site does not use departments, restriction is
    ''' switched off with an empty list. Otherwise the flag comes from
    ''' GetRestrictDepartments(Access2), and the list is reloaded only when the flag is set; when
    ''' the flag is clear, the list keeps its earlier value.
    ''' </summary>
    Public Sub SetupDeptRestrictions()
        If Not CompilerShims.RosterHelpers.RestrictedDepartmentsUser Then
            DeptRestrictionActive = False
            AccessibleDeptCodes = New List(Of String)
        End If
        If _departments Is Nothing Then
            LoadDepartmentsForSite(False)
        End If
        If Not _departments.Use Then
            DeptRestrictionActive = False
            AccessibleDeptCodes = New List(Of String)
            Return
        End If
        DeptRestrictionActive = GetRestrictDepartments(Access2)
        If DeptRestrictionActive Then
            AccessibleDeptCodes = LoadAccessibleDepartments(Access2)
        End If
    End Sub

    ''' <summary>
    ''' Gives an empty list, meaning unrestricted, for a system engineer, for a LoggedInUserIndex of
    ''' -1 or past the end of Users, and for an admin user. Only a valid non-admin user gets their
    ''' own AccessibleDepartments.
    ''' </summary>
    Private Function LoadAccessibleDepartments(access As clAccess) As List(Of String)
        Dim result As List(Of String)
        If access.IsSystemEngineer Then
            result = New List(Of String)
        ElseIf access.LoggedInUserIndex = -1 OrElse access.LoggedInUserIndex >= access.Users.Count Then
            result = New List(Of String)
        ElseIf access.Users(access.LoggedInUserIndex).IsAdmin Then
            result = New List(Of String)
        Else
            result = access.Users(access.LoggedInUserIndex).AccessibleDepartments
        End If
        Return result
    End Function

    ''' <summary>
    ''' Every exit returns True except the last one. That False is reached only when restriction is
    ''' on, the site uses departments, the accessible list is non-empty, and the staff member has
    ''' departments at SiteCode, none of which are accessible. With accessible {"A","B"}, staff
    ''' departments {"C","B"} match at i=1 and give True, while {"C"} alone gives False.
    ''' </summary>
    Public Function EmployeeInAllowedDepts(StaffRec As ObsaTo.Core.StaffListItem) As Boolean
        If Not RestrictDepartments() Then
            Return True
        End If
        If Not Site_Departments(False).Use Then
            Return True
        End If
        GetStaffItemCode(StaffRec)
        If GetListCount(AccessibleDepartments()) = 0 Then
            Return True
        End If
        ' A staff record with no entry for this site is let through rather than excluded.
        If Not StaffRec.SiteInfo.ContainsKey(SiteCode) Then
            Return True
        End If
        If GetUniqueListCount(StaffRec.SiteInfo(SiteCode).Departments) <= 0 Then
            Return True
        End If
        For i As Integer = 0 To GetUniqueListCount(StaffRec.SiteInfo(SiteCode).Departments) - 1
            ' Each department item is converted with ToStringValue before the Contains test
            ' against the code list.
            If AccessibleDepartments().Contains(CStr(ToStringValue(StaffRec.SiteInfo(SiteCode).Departments(i)))) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function AccessibleDepartments() As List(Of String)
        Return AccessibleDeptCodes
    End Function

    ''' <summary>
    ''' Returns True for an empty list, otherwise only if every key in _departments.Items is
    ''' present. With keys {"A","B"} and list {"A"}, the loop returns False at "B".
    ''' </summary>
    Public Function AllDepartmentsAccessible() As Boolean
        If _departments Is Nothing Then
            LoadDepartmentsForSite(False)
        End If
        If AccessibleDeptCodes.Count = 0 Then
            Return True
        End If
        For i As Integer = 0 To _departments.Items.Count - 1
            If Not AccessibleDeptCodes.Contains(_departments.Items.Keys(i)) Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Function RestrictDepartments() As Boolean
        Return DeptRestrictionActive
    End Function

    ''' <summary>
    ''' The testing-server redirect is applied before SetRoutingServer is called with the configured
    ''' gsApiServer.
    ''' </summary>
    Private Function CreateCoreApi(apiKey As String, apiSecret As String) As ObsaTo.Core
        Dim api As New ObsaTo.Core(False, apiKey, apiSecret, 0, True, "")
        If _comodMain.gbTestingMode Then
            RouteToTestingServer4(api)
        End If
        api.SetRoutingServer(False, _comodMain.gsApiServer)
        Return api
    End Function

    ''' <summary>
    ''' Starts from defaultApi. At a centralised payroll bureau location the site search makes no
    ''' difference to the outcome, and defaultApi is kept. Elsewhere, the first access site whose
    ''' Username matches siteName under CompareStrings(…, False) gets a new API built from its key
    ''' and secret. With no match, defaultApi stays.
    ''' </summary>
    Private Sub ResolveSiteApi(siteName As String, defaultApi As ObsaTo.Core, settings As ObsaTo.Core.GarviDexSettings, access As clAccess)
        Dim apiKey As String = ""
        Dim apiSecret As String = ""
        CoreApiInstance = defaultApi
        If settings.CentralisedPayrollBureau AndAlso settings.ThisLocationIsPayrollBureau Then
            Dim siteIndex As Integer = -1
            For r As Integer = 0 To GetSiteCount(settings.Sites) - 1
                If settings.Sites(r).SiteName = siteName Then
                    siteIndex = r
                    Exit For
                End If
            Next
            If siteIndex >= 0 Then
                Dim sitePassword As String = settings.Sites(siteIndex).Password
            End If
            CoreApiInstance = defaultApi
            Return
        End If
        For x As Integer = 0 To GetAccessSiteCount(access.Sites) - 1
            If CompareStrings(access.Sites(x).Username, siteName, False) = 0 Then
                apiKey = access.Sites(x).APIKey
                apiSecret = access.Sites(x).APISecret
                CoreApiInstance = CreateCoreApi(apiKey, apiSecret)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lazy-load-then-Clone pattern: callers get a clone, so their changes do not alter
    ''' SiteSettings2.
    ''' </summary>
    Public Function SiteSettings_V1() As clSiteSettings
        If SiteSettings2 Is Nothing Then
            _GetSiteSettings_V1_ForSite()
        End If
        Return _comodMain.Clone(Of clSiteSettings)(SiteSettings2)
    End Function

    Public Function Site_LeaveRoles(Form As Form) As List(Of String)
        If LeaveRoleNames Is Nothing Then
            _GetLeaveRoles_ForSite(Form)
        End If
        Return _comodMain.Clone(Of List(Of String))(LeaveRoleNames)
    End Function

    ''' <summary>
    ''' Site_PayGroups_V1 and Site_PayGroups call the same loader, but each tests only its own field
    ''' before calling it.
    ''' </summary>
    Public Function Site_PayGroups_V1(Form As Form) As clGroups
        If GroupsV1 Is Nothing Then
            _GetPayGroups_ForSite(Form)
        End If
        Return _comodMain.Clone(Of clGroups)(GroupsV1)
    End Function

    Public Function Site_PayGroups(Form As Form) As ObsaTo.Core.PayGroups
        If CurrentPayGroups Is Nothing Then
            _GetPayGroups_ForSite(Form)
        End If
        Return _comodMain.Clone(Of ObsaTo.Core.PayGroups)(CurrentPayGroups)
    End Function

    Public Function Site_CustomisedAward(Form As Form) As ObsaTo.Core.CustomisedAward
        If CustomisedAwardData Is Nothing Then
            _GetCustomisedAward_ForSite(Form)
        End If
        ' Clones the inner CustomisedAward, not the CustomisedAwardData wrapper held in the cache.
        Return _comodMain.Clone(Of ObsaTo.Core.CustomisedAward)(CustomisedAwardData.CustomisedAward)
    End Function

    Public Function Site_GarviDex() As ObsaTo.Core.GarviDexSettings
        If CoreGarviDexCache Is Nothing Then
            EnsureSiteSettings()
        End If
        Return CoreGarviDexCache
    End Function

    Public Function Site_GlobalSettings_V1() As clGlobalSettings
        If GlobalSettingsData Is Nothing Then
            _GetGlobalSettings_ForSite()
        End If
        Return _comodMain.Clone(Of clGlobalSettings)(GlobalSettingsData)
    End Function

    Public Function Site_GarviDexV1() As clGarviDexSettings
        If GarviDexSettings Is Nothing Then
            EnsureSiteSettings()
        End If
        ' Returned without Clone, like Site_GarviDex.
        Return GarviDexSettings
    End Function

    Public Function Site_UserSettings() As ObsaTo.Core.UserSettings
        ' If either UserSettingsData or UserMappings is missing, both are replaced with new
        ' objects before ReadWithMappings is called with them. The settings object is then
        ' returned without a Clone.
        If UserSettingsData Is Nothing OrElse UserMappings Is Nothing Then
            UserSettingsData = New ObsaTo.Core.UserSettings()
            UserMappings = New ObsaTo.Core.Mappings()
            Dim fileName As String = ProgressCaption
            Dim loadedSettings As ObsaTo.Core.UserSettings = Nothing
            UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ReadWithMappings(Nothing, fileName, loadedSettings, UserSettingsData, UserMappings, True, False)
        End If
        Return UserSettingsData
    End Function

    Friend Shared Sub RouteToTestingServer4(ByVal api As Object)
        DirectCast(api, ObsaTo.Core).RouteToTestingServer()
    End Sub

    ''' <summary>
    ''' Fetches message text by numeric id; the availability cache uses this to get one of its key
    ''' names.
    ''' </summary>
    Friend Shared Function LookupFunctionValue(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function ResolveTypeHandle(ByVal token As Integer) As RuntimeTypeHandle
        Return Global.Generated.ModuleTokenResolver.GetTypeHandleByToken(token)
    End Function

    Friend Shared Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    Friend Shared Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Function GetCurrentTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetListCount(ByVal list As Object) As Integer
        Return Global.App.RosterHelpers.GetListCount(list)
    End Function

    Friend Shared Function ToStringValue(ByVal text As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ToStringValue(text)
    End Function

    Friend Shared Function TrimString(ByVal text As Object) As Object
        Return Global.WelroDex.frmSMSSend.TrimString(text)
    End Function

    ''' <summary>
    ''' The cast throws InvalidCastException unless target is a clCachedFunctionValues;
    ''' SetFunctionResult below behaves the same way.
    ''' </summary>
    Friend Shared Function GetFunctionResult(ByVal target As Object) As Object
        Return DirectCast(target, clCachedFunctionValues).FunctionResult
    End Function

    Friend Shared Function GetStaffItemCode(ByVal target As Object) As Object
        Return DirectCast(target, ObsaTo.Core.StaffListItem).Code
    End Function

    ''' <summary>
    ''' Expects an APIUnorderedUniqueList(Of String), such as a staff member's per-site Departments.
    ''' </summary>
    Friend Shared Function GetUniqueListCount(ByVal target As Object) As Integer
        Return DirectCast(target, ObsaTo.Core.APIUnorderedUniqueList(Of String)).Count
    End Function

    Friend Shared Sub SetFunctionResult(ByVal target As Object, ByVal value As Object)
        DirectCast(target, clCachedFunctionValues).FunctionResult = value
    End Sub

    Friend Shared Function GetSiteCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of ObsaTo.Core.Site)).Count
    End Function

    ''' <summary>
    ''' Returns its argument unchanged.
    ''' </summary>
    Friend Shared Function ToObjectValue(ByVal value As Object) As Object
        Return value
    End Function

    ''' <summary>The whole hours in a number of minutes since midnight (1500 gives 25).</summary>
    Friend Shared Function MinsToTime(ByVal minutes As Integer) As Integer
        Return minutes \ 60
    End Function

    Friend Shared Function GetFirstDayOfClockTimes(ByVal clockTimes As ObsaTo.Core.ClockTimes) As Date
        Return clockTimes.StartDate
    End Function

    Friend Shared Function GetFirstDayOfTimesheet(ByVal timesheet As ObsaTo.Core.Timesheet) As Date
        Return timesheet.StartDate
    End Function

    Friend Shared Function GetFirstDayOfRoster(ByVal roster As ObsaTo.Core.Roster) As Date
        Return roster.StartDate
    End Function

    ''' <summary>
    ''' Delegates the lookup to IndexOf, passing includeTerminated along.
    ''' </summary>
    Friend Shared Function GetIndex_ByStaffCode(ByVal staffList As ObsaTo.Core.StaffList, ByVal staffCode As String, ByVal includeTerminated As Boolean) As Integer
        Return StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(staffList, staffCode, includeTerminated)
    End Function

    ''' <summary>
    ''' Usable as a Comparison for sorting splits, where an earlier StartTime sorts first and equal
    ''' times give 0.
    ''' </summary>
    Friend Shared Function CompareTimesheetSplitStarts(ByVal first As ObsaTo.Core.Timesheet.Split, ByVal second As ObsaTo.Core.Timesheet.Split) As Integer
        Return Date.Compare(first.StartTime, second.StartTime)
    End Function

    ''' <summary>
    ''' Casts to the non-generic ICollection, so any collection type implementing it can be counted.
    ''' </summary>
    Friend Shared Function GetAccessSiteCount(ByVal sites As Object) As Integer
        Return DirectCast(sites, System.Collections.ICollection).Count
    End Function
End Class

End Namespace

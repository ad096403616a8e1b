' Loads site-level data on first request and keeps it in fields of the partial class: pay details,
' public and local holidays, staff, departments, settings allowances, colours, pay groups, leave,
' accruals, pay levels and qualifications. Later calls reuse the stored field instead of reading
' again. Most V1 getters pass the stored object through Clone before returning it. Leave for a
' date range is reloaded only when FunctionCacheOne reports different parameters, and accruals are
' reloaded on every call.
Imports ObsaTo

Namespace WelroDex
Partial Public Class clsSiteFiles

    ''' <summary>The message of a call this version does not support.</summary>
    Private Const FEATURENOTYETAVAILABLEINTHISVERSION As String = "This feature is not available in this version."

    ''' <summary>
    ''' The field is assigned before Site_GarviDex and the read run, so any later call sees a
    ''' non-null object and skips the load.
    ''' </summary>
    Public Function Site_PayDetails() As Core.PayDetails
        If PayDetailsData Is Nothing Then
            PayDetailsData = New ObsaTo.Core.PayDetails
            ' Site_GarviDex is called before the pay details are read, so keep this order.
            Call Site_GarviDex()
            Call PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Read(Nothing, ProgressCaption, Nothing, PayDetailsData, True, False)
        End If

        Return PayDetailsData
    End Function

    ''' <summary>
    ''' Alias over PendingText, which supplies the region for the public holiday read in
    ''' Site_PubHols.
    ''' </summary>
    Private Property Region As String
        Get
            Return PendingText
        End Get
        Set(value As String)
            PendingText = value
        End Set
    End Property

    Public Function Site_PubHols() As ObsaTo.Core.PubHols
        If CorePublicHolidays Is Nothing Then
            CorePublicHolidays = New ObsaTo.Core.PubHols
            ' The read is given Region along with a fresh PubHols and the cached
            ' CorePublicHolidays object.
            Call PubHolsUtilsv2_0.modAPIPubHolsv2_0.Read(Nothing, ProgressCaption, Region, New ObsaTo.Core.PubHols, CorePublicHolidays, True, False)
        End If

        Return CorePublicHolidays
    End Function

    Public Function Site_LocHols() As Core.PubHols
        If CorePublicHolidaysAlt Is Nothing Then
            CorePublicHolidaysAlt = New ObsaTo.Core.PubHols
            ' Local holidays are read by SiteCode rather than Region and are kept in their own
            ' field, separate from CorePublicHolidays.
            Call LocHolsUtilsv2_0.modAPILocHolsv2_0.Read(Nothing, SiteCode, New ObsaTo.Core.PubHols, CorePublicHolidaysAlt, True, False)
        End If

        Return CorePublicHolidaysAlt
    End Function

    ''' <summary>
    ''' Returns False for the bureau location itself under a centralised payroll bureau; in every
    ''' other case the result depends on who controls the departments.
    ''' </summary>
    Public Function UsingSiteLevelDepartments() As Boolean
        Dim LS As ObsaTo.Core.GarviDexSettings

        LS = PrimaryGarviDexSettings

        If LS.CentralisedPayrollBureau = True Then
            If LS.ThisLocationIsPayrollBureau = True Then
                Return False
            End If
        End If

        ' Neither PrimaryGarviDexSettings nor _departments is loaded here, so both must be set
        ' before this call or it throws a NullReferenceException.
        Return _departments.ControlledBy <> ObsaTo.Core.DeptsControlledBy.BRIDATO
    End Function

    Public Function Site_Stafflist() As Core.StaffList
        Dim rv As Core.StaffList
        Dim Item As Object

        ' The staff cache is loaded once. Each call then builds a new StaffList, casting every
        ' cached item with CType, so an item that is not a StaffListItem throws
        ' InvalidCastException.
        If CoreStaffCache Is Nothing Then Call LoadStaffForSite()

        rv = New Core.StaffList
        For Each Item In CoreStaffCache.Items
            rv.Items.Add(CType(Item, Core.StaffListItem))
        Next

        Return rv
    End Function

    Public Function Site_State() As String
        ' An empty string marks the value as not yet loaded, so if _GetState returns "" it is
        ' called again on the next request.
        If SiteDisplayName = "" Then
            SiteDisplayName = _GetState()
        End If

        Return SiteDisplayName
    End Function

    Public Function Site_Allowance_V1(Role As String) As clSiteSettings.clAllowance
        Dim R As Integer
        Dim rv As clSiteSettings.clAllowance

        If SiteSettings2 Is Nothing Then Call _GetSiteSettings_V1_ForSite()

        rv = Nothing
        ' The match ignores case, so Role "nurse" finds an allowance named "Nurse". The first
        ' match wins, and when nothing matches, Nothing is passed to Clone.
        For R = 0 To SiteSettings2.Allowances.Count - 1
            If UCase(SiteSettings2.Allowances(R).Name) = UCase(Role) Then
                rv = SiteSettings2.Allowances(R)
                Exit For
            End If
        Next

        Return Clone(rv)
    End Function

    Public Function Site_Allowances_V1() As List(Of clSiteSettings.clAllowance)
        Dim A As Integer
        Dim rv As New List(Of clSiteSettings.clAllowance)

        If SiteSettings2 Is Nothing Then Call _GetSiteSettings_V1_ForSite()

        For A = 0 To SiteSettings2.Allowances.Count - 1
            rv.Add(SiteSettings2.Allowances(A))
        Next

        Return Clone(rv)
    End Function

    Public Function Site_DailyNotesByDate(FromDate As DateTime, ToDate As DateTime, Optional DoNotMergeNotesForDay As Boolean = False) As SortedList(Of DateTime, SortedList(Of String, String))
        Dim N As Integer
        Dim S As Integer
        Dim rv As New SortedList(Of DateTime, SortedList(Of String, String))
        Dim SportalNotes As SortedList(Of DateTime, SortedList(Of String, String))
        Dim D As DateTime
        Dim StaffCode As String
        Dim StaffLongStr As String
        Dim Note As String

        ' Passing Not DoNotMergeNotesForDay means merging is on unless the caller opts out.
        SportalNotes = GetSportalDailyNotes(SiteCode, "", FromDate, ToDate, Not DoNotMergeNotesForDay, False)

        For N = 0 To SportalNotes.Count - 1
            D = SportalNotes.Keys(N)
            If rv.ContainsKey(D) = False Then rv.Add(D, New SortedList(Of String, String))
            For S = 0 To SportalNotes(D).Count - 1
                StaffCode = SportalNotes(D).Keys(S)
                Note = SportalNotes(D).Values(S)
                ' Notes are re-keyed from staff codes to their long-string form. If two codes map
                ' to the same long string on one date, the later note in key order overwrites the
                ' earlier one.
                StaffLongStr = StaffCodeToLongStr(StaffCode)
                If rv(D).ContainsKey(StaffLongStr) = False Then rv(D).Add(StaffLongStr, "")
                rv(D).Item(StaffLongStr) = Note
            Next
        Next

        Return rv
    End Function

    Public Function Site_Department(DeptCode As String) As Core.Department
        Dim D As Integer
        Dim Key As String
        Dim rv As New Core.Department

        If _departments Is Nothing Then Call LoadDepartmentsForSite(False)

        ' The loop does not exit on a match, so the last key that matches case-insensitively wins.
        ' With no match, the newly created empty Department is returned.
        For D = 0 To _departments.Items.Count - 1
            Key = _departments.Items.Keys(D)
            If UCase(Key) = UCase(DeptCode) Then
                rv = _departments.Items(Key)
            End If
        Next

        Return rv
    End Function

    ''' <summary>
    ''' Returns a Clone of the cached departments.
    ''' </summary>
    Public Function Site_Departments(Optional CalledFromConvertGarviDex As Boolean = False) As Core.Departments
        ' CalledFromConvertGarviDex only matters on the first load, because later calls reuse the
        ' cache.
        If _departments Is Nothing Then Call LoadDepartmentsForSite(CalledFromConvertGarviDex)

        Return Clone(_departments)
    End Function

    Public Function Site_Dept_Colour_V1(DeptName As String) As clColours.clDeptColour
        Dim D As Integer
        Dim DeptColours As List(Of clColours.clDeptColour)

        If ColourCache Is Nothing Then
            Call _GetSiteColors()
        End If

        DeptColours = ColourCache.DepartmentColours

        For D = 0 To DeptColours.Count - 1
            ' Unlike the allowance and department lookups, this name comparison is case-sensitive.
            If DeptColours(D).DepartmentName = DeptName Then
                Return DeptColours(D)
            End If
        Next

        DeptColours = Nothing
        ' An unknown department gets the site's standard shift fill and text colours under the
        ' requested name.
        Return New clColours.clDeptColour With {.DepartmentName = DeptName, .FillColour = ColourCache.Standard.StandardShiftFillColour, .TextColour = ColourCache.Standard.StandardShiftTextColour}
    End Function

    Public Function Site_Role_Colour_V1(RoleName As String) As clColours.clRoleColour
        Dim R As Integer
        Dim RoleColours As List(Of clColours.clRoleColour)

        If ColourCache Is Nothing Then
            Call _GetSiteColors()
        End If

        RoleColours = ColourCache.RoleColours

        For R = 0 To RoleColours.Count - 1
            ' The comparison is case-sensitive, and an unknown role falls back to the standard
            ' shift colours.
            If RoleColours(R).RoleName = RoleName Then
                Return RoleColours(R)
            End If
        Next

        RoleColours = Nothing
        Return New clColours.clRoleColour With {.RoleName = RoleName, .FillColour = ColourCache.Standard.StandardShiftFillColour, .TextColour = ColourCache.Standard.StandardShiftTextColour}
    End Function

    Public Function Site_Roles() As List(Of Core.Role)
        ' Every call throws, with the message held in FEATURENOTYETAVAILABLEINTHISVERSION.
        Throw New Exception(FEATURENOTYETAVAILABLEINTHISVERSION)
    End Function

    Public Function Site_Groups_V1(Form As System.Windows.Forms.Form) As clGroups
        If GroupsV1 Is Nothing Then
            Call _GetPayGroups_ForSite(Form)
        End If

        Return Clone(GroupsV1)
    End Function

    Public Function Site_PubHols_V1() As clPubHols
        If _publicHolidays Is Nothing Then
            Call _GetPubHols_ForSite()
        End If

        Return Clone(_publicHolidays)
    End Function

    Public Function Site_Leave_V1() As clLeave
        If LeaveCache Is Nothing Then
            ' The 1/1/1900 value is passed for both dates. This overload shares LeaveCache with
            ' the ranged overload, so it returns whatever the last ranged load left in that field.
            Call _GetLeaveBookings_ForSite(#1/1/1900#, #1/1/1900#)
        End If

        Return Clone(LeaveCache)
    End Function

    Public Function Site_Leave_V1(FromDate As DateTime, ToDate As DateTime) As clLeave
        Dim rv As clLeave

        ' When the dates differ from the stored parameters, the cache is cleared and reloaded, and
        ' the new dates and result are recorded. A repeat call with the same FromDate and ToDate
        ' returns a Clone of the stored result without reading again.
        If FunctionCacheOne.CacheDirty(FromDate, ToDate) = True Then
            LeaveCache = Nothing
            If LeaveCache Is Nothing Then
                Call _GetLeaveBookings_ForSite(FromDate, ToDate)
            End If
            FunctionCacheOne.Params("FromDate") = FromDate
            FunctionCacheOne.Params("ToDate") = ToDate
            FunctionCacheOne.FunctionResult = LeaveCache
            rv = Clone(LeaveCache)
        Else
            rv = Clone(CType(FunctionCacheOne.FunctionResult, clLeave))
        End If

        Return rv
    End Function

    Public Function Site_Accruals_V1(Form As System.Windows.Forms.Form, Optional ForDate As DateTime = #1/1/1900#, Optional IncludeAdjustments As Boolean = False) As clAccruals
        ' The 1/1/1900 default stands for today's date. Accruals are fetched on every call,
        ' because _accruals is never checked before loading.
        If ForDate = #1/1/1900# Then ForDate = Now.Date
        Call _GetAccruals_ForSite(Form, ForDate, IncludeAdjustments)

        Return Clone(_accruals)
    End Function

    Public Function Site_Pay_Levels_V1() As clPayLevels
        ' Pay levels are loaded once and then reused.
        If _payLevels Is Nothing Then
            Call _GetPayLevels_ForSite()
        End If

        Return Clone(_payLevels)
    End Function

    Public Function Site_Pay_Level_Auto_Adjustments_V1() As clQualifications
        ' Qualifications are loaded once and returned through Clone, like the other V1 getters.
        If _qualifications Is Nothing Then
            Call _GetPayLevelAutoAdjustments_ForSite()
        End If

        Return Clone(_qualifications)
    End Function

End Class
End Namespace

' Manages the site's configuration objects held in _comodFiles and in this class's own fields. The
' constructor resets every field and cache, calls SaveStateOfGlobals, then builds two forms of the
' supplied GarviDex settings and resolves the site. SetGlobalsToValue fills one _comodFiles slot
' from a caller's object. RestoreStateOfGlobals writes the stored *Config fields back into
' _comodFiles. EnsureSiteSettings loads GarviDexSettings on demand, and _GetLeaveRoles_ForSite
' relies on it and on CurrentPayGroups before it rebuilds LeaveRoleNames.
Imports ObsaTo
Imports WelroDex.Cloud.Session.modSession
Imports WelroDex.comodSportal.Sportal

Namespace WelroDex
Partial Public Class clsSiteFiles

    ''' <summary>
    ''' Passes UsingObject through _comodMain.Clone and stores the result in the _comodFiles slot
    ''' chosen by whichGlobal. The result must be of that slot's type, or CType throws
    ''' InvalidCastException.
    ''' </summary>
    Public Sub SetGlobalsToValue(ByVal whichGlobal As eGlobalFiles, ByVal UsingObject As Object)

        Select Case whichGlobal
            Case eGlobalFiles.PubHols
                _comodFiles.PubHols = CType(_comodMain.Clone(Of Object)(UsingObject), clPubHols)
            Case eGlobalFiles.SiteSettings
                _comodFiles.SiteSettings = CType(_comodMain.Clone(Of Object)(UsingObject), clSiteSettings)
            Case eGlobalFiles.GarviDex
                _comodFiles.GarviDex = CType(_comodMain.Clone(Of Object)(UsingObject), clGarviDexSettings)
            Case eGlobalFiles.Batches
                _comodFiles.Batches = CType(_comodMain.Clone(Of Object)(UsingObject), clBatches)
            Case eGlobalFiles.GlobalSettings
                _comodFiles.GlobalSettings = CType(_comodMain.Clone(Of Object)(UsingObject), clGlobalSettings)
            Case eGlobalFiles.Groups
                _comodFiles.Groups = CType(_comodMain.Clone(Of Object)(UsingObject), clGroups)
            Case eGlobalFiles.Access
                _comodFiles.Access = CType(_comodMain.Clone(Of Object)(UsingObject), clAccess)
            Case eGlobalFiles.Availability
            Case eGlobalFiles.Depts
            Case eGlobalFiles.Accruals
            Case eGlobalFiles.CustomisedAward
        End Select

    End Sub


    ''' <summary>
    ''' Each _comodFiles slot is overwritten only when its stored *Config field is not Nothing. For
    ''' example, if only SiteConfig is set, only SiteSettings changes and every other slot keeps its
    ''' current value.
    ''' </summary>
    Public Sub RestoreStateOfGlobals()

        If Not GarviDexConfig Is Nothing Then
            _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(GarviDexConfig)
        End If
        If Not GlobalSettingsConfig Is Nothing Then _comodFiles.GlobalSettings = _comodMain.Clone(Of clGlobalSettings)(GlobalSettingsConfig)
        If Not SiteConfig Is Nothing Then _comodFiles.SiteSettings = _comodMain.Clone(Of clSiteSettings)(SiteConfig)
        If Not AccessConfig Is Nothing Then _comodFiles.Access = _comodMain.Clone(AccessConfig)
        If Not GroupsConfig Is Nothing Then _comodFiles.Groups = _comodMain.Clone(Of clGroups)(GroupsConfig)

        If Not PublicHolidaysConfig Is Nothing Then
            _comodFiles.PubHols = _comodMain.Clone(Of clPubHols)(PublicHolidaysConfig)
        End If
        If Not BatchesConfig Is Nothing Then _comodFiles.Batches = _comodMain.Clone(Of clBatches)(BatchesConfig)
        If Not DepartmentsConfig Is Nothing Then _comodFiles.Depts = _comodMain.Clone(Of clDepartments)(DepartmentsConfig)
        If Not AvailabilityConfig Is Nothing Then _comodFiles.Avail = _comodMain.Clone(Of clAvailability)(AvailabilityConfig)

    End Sub


    Private Sub EnsureSiteSettings()

        If GarviDexSettings Is Nothing Then

            ' If the site code check or the read fails, the stored settings end up as
            ' GarviDexConfig, which may be Nothing.
            Dim UserSite1 As clGarviDexSettings = GarviDexConfig

            If CheckSiteCode(SiteCode) Then

                ' The sites are adjusted only when the read reports success. Otherwise UserSite1
                ' keeps the GarviDexConfig value taken above.
                If _comodSerialise.ReadGarviDexSettings(True, Nothing, UserSite1, False, enumStatus.OK, True) Then

                    ' Applies only to a centralised payroll bureau setup viewed from a location
                    ' that is not the bureau. A site whose name matches string-table entry 25274
                    ' and has SeparatePayrollForMainSite "X" is renamed "X". A blank value leaves
                    ' the name unchanged.
                    If UserSite1.CentralisedPayrollBureau = True AndAlso UserSite1.ThisLocationIsPayrollBureau = False Then
                        ' find the bureau inside of the list of sites

                        Dim intRow As Integer
                        For intRow = 0 To UserSite1.Sites.Count - 1

                            If UserSite1.Sites(intRow).SiteName = StringResources2.StringTable.GetMessageText(25274) Then
                                If UserSite1.Sites(intRow).SeparatePayrollForMainSite <> "" Then
                                    UserSite1.Sites(intRow).SiteName = UserSite1.Sites(intRow).SeparatePayrollForMainSite
                                End If
                            End If

                        Next intRow
                    End If

                    If UserSite1.Sites.Count = 0 Then
                        UserSite1.Sites.Add(New clGarviDexSettings.clSite)
                        UserSite1.Sites(0).SiteName = SiteCode
                    End If

                    ' convert user setting to new API
                    CoreGarviDexCache = _ConvertV0GarviDexToV2(UserSite1)
                    If CoreGarviDexCache.Sites(0).SiteName = DirectCast(LookupFunctionValue(25274), String) Then
                        CoreGarviDexCache.Sites(0).SiteName = SiteCode
                    End If

                    If UserSite1.Sites(0).SiteName = DirectCast(LookupFunctionValue(25274), String) Then
                        UserSite1.Sites(0).SiteName = SiteCode
                    End If
                End If
            End If

            GarviDexSettings = UserSite1
            CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        End If

    End Sub


#Region "Constructors"
    ''' <summary>
    ''' NEW OLD CONSTRUCTOR
    ''' </summary>
    ''' <param name="SiteCode"></param>
    ''' <param name="OriginalGarviDex"></param>
    ''' <param name="CalledFromForm"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal SiteCode As String, ByVal OriginalGarviDex As clGarviDexSettings, _
                   ByVal UserAccess As clAccess, Optional ByVal CalledFromForm As Form = Nothing)
        ' Every field is cleared, and each function-value cache is created with its second
        ' argument (2, 4 or 0), before SaveStateOfGlobals runs. ParentForm and SiteCode are
        ' assigned only after that call, so it still sees ParentForm as Nothing.
        MyBase.New()

        ProgressCaption = ""
        GarviDexConfig = Nothing
        GlobalSettingsConfig = Nothing
        SiteConfig = Nothing
        AccessConfig = Nothing
        GroupsConfig = Nothing
        PublicHolidaysConfig = Nothing
        BatchesConfig = Nothing
        StaffConfig = Nothing
        StaffExtConfig = Nothing
        DepartmentsConfig = Nothing
        AvailabilityConfig = Nothing
        PayLevelsConfig = Nothing
        AccrualsConfig = Nothing
        LeaveConfig = Nothing
        CoreGarviDexSettings = Nothing
        GarviDexSettings = Nothing
        GlobalSettingsData = Nothing
        SiteSettings2 = Nothing
        AccessV1 = Nothing
        GroupsV1 = Nothing
        _publicHolidays = Nothing
        PayBatchesV1 = Nothing
        DefaultStaff = Nothing
        AllStaff = Nothing
        StaffExtV1 = Nothing
        DepartmentsV1 = Nothing
        AvailabilityV1 = Nothing
        _accruals = Nothing
        _payLevels = Nothing
        LeaveCache = Nothing
        CorePublicHolidays = Nothing
        CorePublicHolidaysAlt = Nothing
        PendingText = ""
        CoreGarviDexCache = Nothing
        CoreStaffCache = Nothing
        RosterCache = Nothing
        _departments = Nothing
        RoleList = Nothing
        UserSettingsData = Nothing
        UserMappings = Nothing
        PayDetailsData = Nothing
        CurrentPayGroups = Nothing
        CustomisedAwardData = Nothing
        LeaveRoleNames = Nothing
        TimesheetCache = Nothing
        PrimaryGarviDexSettings = Nothing
        GlobalSettings2 = Nothing
        Access2 = Nothing
        MainSiteCode = ""
        SiteDisplayName = ""
        ParentForm = Nothing
        IsInitialised = False
        AccessibleDeptCodes = New List(Of String)
        DeptRestrictionActive = False
        AvailabilityCache = New clCachedFunctionValues(DirectCast(LookupFunctionValue(526138), String), 2)
        FunctionCacheOne = New clCachedFunctionValues(DirectCast(LookupFunctionValue(526168), String), 2)
        FunctionCacheTwo = New clCachedFunctionValues(StringResources2.StringTable.GetMessageText(526198), 2)
        FunctionCacheThree = New clCachedFunctionValues(DirectCast(LookupFunctionValue(526238), String), 2)
        FunctionCacheFour = New clCachedFunctionValues(DirectCast(LookupFunctionValue(526280), String), 2)
        FunctionCacheFive = New clCachedFunctionValues(DirectCast(LookupFunctionValue(526316), String), 2)
        FunctionCacheSix = New clCachedFunctionValues(StringResources2.StringTable.GetMessageText(526370), 4)
        AwardCache = New clCachedFunctionValues(DirectCast(LookupFunctionValue(526416), String), 0)
        FunctionCacheSeven = New clCachedFunctionValues(StringResources2.StringTable.GetMessageText(526474), 0)

        ' Runs while all the fields above are still empty. It must stay ahead of the assignments
        ' below.
        SaveStateOfGlobals()

        ParentForm = CalledFromForm
        Me.SiteCode = SiteCode

        GlobalSettings2 = _comodMain.Clone(Of clGarviDexSettings)(OriginalGarviDex)
        ' Conversion reads OriginalGarviDex before the rename below, and that rename changes only
        ' GlobalSettings2.
        PrimaryGarviDexSettings = _ConvertV0GarviDexToV2(OriginalGarviDex)

        If GlobalSettings2.Sites(0).SiteName = StringResources2.StringTable.GetMessageText(25274) Then
            GlobalSettings2.Sites(0).SiteName = SiteCode
        End If

        Access2 = UserAccess
        ' The loop does not stop at the first match, so the last site whose Username equals
        ' SiteCode sets MainSiteCode. For example, matching sites named "N1" and then "N2" give
        ' "N2". With no match, MainSiteCode stays "".
        For intSite As Integer = 0 To UserAccess.Sites.Count - 1
            If UserAccess.Sites(intSite).Username = SiteCode Then
                MainSiteCode = UserAccess.Sites(intSite).Name
            End If
        Next

        ' Receives the converted PrimaryGarviDexSettings built above, not the renamed
        ' GlobalSettings2.
        ResolveSiteApi(SiteCode, _comodMain.BridaToAPIv2_0, PrimaryGarviDexSettings, UserAccess)

        ' Runs last, after the site has been resolved and MainSiteCode has been set.
        SetupDeptRestrictions()

    End Sub

    ''' <summary>
    ''' Loads site settings and pay groups first if they are missing. It then replaces
    ''' LeaveRoleNames with the leave roles of the pay group active now, plus extra names read from
    ''' a table.
    ''' </summary>
    Public Sub _GetLeaveRoles_ForSite(ByVal Form As Form)

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        If GarviDexSettings Is Nothing Then
            EnsureSiteSettings()
            CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        End If

        If CurrentPayGroups Is Nothing Then
            _GetPayGroups_ForSite(Form)
        End If

        ' A new list is made on every call, so names from an earlier call are not kept.
        LeaveRoleNames = New List(Of String)
        ' The active pay group is chosen from CurrentPayGroups for the current time, and only its
        ' roles flagged IsLeave are collected.
        Dim payGroup As Core.PayGroup = CType(GetActivePayGroup(CurrentPayGroups, Now), Core.PayGroup)
        For Each role As Core.Role In payGroup.Roles
            If role.IsLeave Then
                LeaveRoleNames.Add(role.Name)
            End If
        Next

        Try
            ' The table query is built by placing SiteCode between two strings looked up from
            ' resources. Any exception raised while reading the table is caught and discarded, so
            ' the list keeps the roles already taken from the pay group.
            Dim table As DataTable = modSportal.Get_SportalTable(DirectCast(LookupFunctionValue(526520), String) & SiteCode & StringResources2.StringTable.GetMessageText(526644))
            If table IsNot Nothing Then
                If table.Rows.Count > 0 Then
                    For index As Integer = 0 To table.Rows.Count - 1
                        ' A row with a DBNull in this column is skipped, and the remaining rows
                        ' are still read.
                        If table.Rows(index).IsNull(StringResources2.StringTable.GetMessageText(87932)) Then Continue For
                        Dim pgName As String = CStr(table.Rows(index)(StringResources2.StringTable.GetMessageText(87932)))
                        ' Names already in the list are skipped. For example, pay-group leave role
                        ' "A" plus rows "A" and "C" give the list A, C.
                        If Not LeaveRoleNames.Contains(pgName) Then
                            LeaveRoleNames.Add(pgName)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
        End Try

        ' UnlockForm runs at the start, after a settings load, and here at the end, each time with
        ' the same ParentForm and ProgressCaption.
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

    End Sub


#End Region

End Class
End Namespace

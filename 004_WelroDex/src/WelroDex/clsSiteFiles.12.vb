' Loads a site's pay groups, staff list and departments into this class and answers accrual and
' staff-code lookups from them. Each loader refreshes the form's progress display and ensures site
' settings. It then saves or clones the shared globals such as GarviDex, swaps in the settings its
' read needs, and puts the saved globals back afterwards. Pay groups come from PayGroupsCache when
' it is not dirty. Loading staff fills _StaffCodeMappings, a sorted list from old staff codes to
' IDs, which the two lookup functions read and extend on demand.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clsSiteFiles

    ''' <summary>
    ''' Set by LoadStaffForSite from the entry FindStaffInList returns for the site code.
    ''' </summary>
    Private SiteStaffExt As clStaffExt

    ''' <summary>
    ''' Holds the V1 pay groups after a successful read, so later calls can skip the file read while
    ''' the cache is not dirty.
    ''' </summary>
    Private PayGroupsCache As clCachedFunctionValues

    ''' <summary>
    ''' Fills GroupsV1 and CurrentPayGroups, from the cache when possible and otherwise by reading
    ''' the pay group file for the current site.
    ''' </summary>
    Public Sub _GetPayGroups_ForSite(ByVal Form As System.Windows.Forms.Form)
        'loads payroll pgroups for a site
        Dim SiteCodeLocal As String
        Dim SiteGroupsLocal As clGroups
        Dim SiteGarviDexLocal As clGarviDexSettings
        Dim SiteBatchesLocal As clBatches
        Dim PayGroupFileName As String
        Dim SiteIndex As Integer
        Dim CloneOfSiteGroups As Object

        If Not PayGroupsCache.CacheDirty() Then
            ' The cached value is cloned before use, so later changes go to the copy rather than
            ' to the cached object.
            CloneOfSiteGroups = ToObjectValue(_comodMain.Clone(Of Object)(ToObjectValue(GetFunctionResult(PayGroupsCache))))

            GroupsV1 = CType(CloneOfSiteGroups, clGroups)
            ' GroupsV1 and the V2 conversion are both built from the same clone.
            CurrentPayGroups = _ConvertV0GroupsToV2(CType(CloneOfSiteGroups, clGroups))
            Exit Sub
        End If

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        EnsureSiteSettings()
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        ' A fresh, empty PayGroups is passed to the read, so this site's groups are not merged
        ' into an earlier set.
        CurrentPayGroups = New PayGroups

        SiteCodeLocal = SiteCode

        ' The groups, GarviDex and batches globals are saved here and put back after the read.
        SiteGroupsLocal = CType(GetCurrentGlobalsValue(clsSiteFiles.eGlobalFiles.Groups), clGroups)

        SiteGarviDexLocal = CType(GetCurrentGlobalsValue(clsSiteFiles.eGlobalFiles.GarviDex), clGarviDexSettings)

        SiteBatchesLocal = CType(GetCurrentGlobalsValue(clsSiteFiles.eGlobalFiles.Batches), clBatches)

        CheckSiteCode(SiteCodeLocal)

        PayGroupFileName = SiteCodeLocal
        ' IndexOf gives -1 for a site that GarviDex does not list, and the file name then stays
        ' the site code. For example, site S2 with SeparatePayrollForMainSite set to S1 reads file
        ' S1, while an empty value keeps S2.
        SiteIndex = _comodFiles.GarviDex.Sites.IndexOf(SiteCodeLocal)
        If SiteIndex <> -1 Then
            If CompareStrings(_comodFiles.GarviDex.Sites(SiteIndex).SeparatePayrollForMainSite, "", False) <> 0 Then
                PayGroupFileName = _comodFiles.GarviDex.Sites(SiteIndex).SeparatePayrollForMainSite
            End If
        End If

        'Reads PayGroups
        If PayGroupUtilsv2_0.modAPIPayGroupv2_0.Read(Nothing, PayGroupFileName, CurrentPayGroups, True, True) Then
            ' Only a successful read updates GroupsV1 and the cache; after a failed read GroupsV1
            ' keeps its previous value.
            GroupsV1 = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupsFormat(CurrentPayGroups)
            SetFunctionResult(PayGroupsCache, GroupsV1)
        End If

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        ' Batches, groups and GarviDex are put back from the values saved before the read, so
        ' callers see the globals as they were.
        SetGlobalsToValue(clsSiteFiles.eGlobalFiles.Batches, SiteBatchesLocal)

        SetGlobalsToValue(clsSiteFiles.eGlobalFiles.Groups, SiteGroupsLocal)

        SetGlobalsToValue(clsSiteFiles.eGlobalFiles.GarviDex, SiteGarviDexLocal)

        ' The centralised pay group read and the startup task run only after the globals have been
        ' restored.
        _comodSerialise.CentralisedReadPayGroups("")

        StartupHelpers.StartupTasks.RunStartupTask()

    End Sub

    ''' <summary>
    ''' Reads the site's staff with the site's own GarviDex in place, and the bureau settings when
    ''' they list the site. It records a code mapping for each staff member, then restores the saved
    ''' GarviDex and publishes AllStaff as CoreStaffCache.
    ''' </summary>
    Private Sub LoadStaffForSite()
        'reads staff list and staff ext for all staff in the site
        'first reads list of staff from site's db

        Dim TempStaffList As StaffList
        Dim SiteGarviDexLocal As clGarviDexSettings
        Dim StaffIndex, StaffIndexMax As Integer
        Dim TempStaffListItem As StaffListItem
        Dim TempIdAsString As String
        Dim OriginalGarviDex As clGarviDexSettings

        TempStaffList = Nothing

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        EnsureSiteSettings()
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        CheckSiteCode(SiteCode)

        ' This copy is put back after the staff read, whichever GarviDex the bureau check swaps in.
        SiteGarviDexLocal = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        ' The global GarviDex is replaced by the site's V1 settings, so the staff read uses the
        ' site's configuration.
        SetGlobalsToValue(clsSiteFiles.eGlobalFiles.GarviDex, Site_GarviDexV1())

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        CheckSiteCode(SiteCode)

        ' With no site GarviDex, the saved copy is restored and the method returns early, leaving
        ' AllStaff and CoreStaffCache as they were.
        If Site_GarviDex() Is Nothing Then
            _comodFiles.GarviDex = SiteGarviDexLocal
            Exit Sub
        End If

        ' The reference is kept so the bureau branch can undo its swap.
        OriginalGarviDex = _comodFiles.GarviDex

        'if the GarviDex object is HO then must load the central staff list too
        If GlobalSettings2.CentralisedPayrollBureau And GlobalSettings2.ThisLocationIsPayrollBureau Then
            ' Bureau settings are used only if they list this site; otherwise the original GarviDex
            ' is restored.
            _comodFiles.GarviDex = GlobalSettings2
            If _comodFiles.GarviDex.Sites.IndexOf(SiteCode) = -1 Then
                _comodFiles.GarviDex = OriginalGarviDex
            End If
        End If

        'reads staff list
        If StaffUtilsv2_0.modAPIStaffv2_0.Read _
            (ParentForm, SiteCode, UsingSiteLevelDepartments(), False, _comodFiles.UserSettings.Clock.UseLocations, TempStaffList, AllStaff, True, False, False, False) Then

            'add to staff codes mappings object
            'for each staff member in staff object
            StaffIndexMax = AllStaff.Items.Count - 1
            ' Each staff member's own code is mapped to the long string form of that code, and the
            ' same string is written into the item.
            For StaffIndex = 0 To StaffIndexMax
                TempStaffListItem = AllStaff.Items(StaffIndex)

                'add a staff code mapping for each staff member
                TempIdAsString = StaffCodeToLongStr(CStr(GetStaffItemCode(TempStaffListItem)))

                AddToStaffCodeMappings(TempStaffListItem.Code, TempIdAsString)

                ' Stores the converted ID in a non-public instance field of the item, located by
                ' reflection.
                SetFieldValue(TypeFromHandle(ResolveTypeHandle(16777374)).GetField _
                    (CStr(LookupFunctionValue(16302)), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic), TempStaffListItem, TempIdAsString)
            Next

            ' DefaultStaff and SiteStaffExt are refreshed only when the staff read succeeds.
            DefaultStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(AllStaff)

            SiteStaffExt = CType(FindStaffInList(SiteCode, AllStaff), clStaffExt)
        End If

        'reset to original GarviDex settings
        _comodFiles.GarviDex = SiteGarviDexLocal

        CompilerShims.RosterHelpers.UnlockForm(Nothing, ProgressCaption, True, False)

        ' On every path that reaches here, CoreStaffCache is given a list rather than Nothing,
        ' even after a failed read.
        If AllStaff Is Nothing Then
            AllStaff = New StaffList
        End If

        CoreStaffCache = AllStaff

    End Sub

    ''' <summary>
    ''' Reads departments with GlobalSettings2 in place of the site GarviDex and stores their V2
    ''' form in _departments. The saved departments and GarviDex are then put back. Passing True for
    ''' EmptyFlag skips the first progress refresh and EnsureSiteSettings.
    ''' </summary>
    Private Sub LoadDepartmentsForSite(Optional ByVal EmptyFlag As Boolean = False)
        'reads the departments for the site

        Dim SiteGarviDexLocal As clGarviDexSettings
        Dim SiteDeptsLocal As clDepartments

        If EmptyFlag = False Then
            CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
            EnsureSiteSettings()
        End If

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        ' Departments and GarviDex are copied so they can be restored after the read with the
        ' global settings swapped in.
        SiteDeptsLocal = _comodMain.Clone(Of clDepartments)(_comodFiles.Depts)
        SiteGarviDexLocal = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        ' The swap must come after both clones, or the saved GarviDex would be the global
        ' settings.
        _comodFiles.GarviDex = GlobalSettings2

        ' Departments are read only for a valid site code. When the first read succeeds and the
        ' result is not under central control, ReadDepartments runs a second time with the same
        ' arguments.
        If CheckSiteCode(SiteCode) Then
            If _comodSerialise.ReadDepartments(ParentForm, False, False, True) Then
                If _comodFiles.Depts.CentralControl = False Then
                    _comodSerialise.ReadDepartments(ParentForm, False, False, True)
                End If
            End If
        End If

        'create depts_V2
        _departments = _ConvertDeptsV0toV2(_comodFiles.Depts)

        ' _comodFiles.Depts goes back to its copy from before the call, so the departments just
        ' read remain only in _departments.
        _comodFiles.Depts = SiteDeptsLocal
        _comodFiles.GarviDex = SiteGarviDexLocal

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
    End Sub

    ''' <summary>
    ''' Looks up the role within the employee's pay group in the groups in effect now, and returns
    ''' that role's Accrue code, or an empty string when the role is not found.
    ''' </summary>
    Public Function AccrualCodeForRole(ByVal Form As System.Windows.Forms.Form, ByVal EmployeePayGroup As String, ByVal Role As String) As String
        'gets the accrual code for the role specified
        Dim PayGroup As clGroups.clPayGroup
        Dim ReturnCode As String
        Dim RoleIndex As Integer
        PayGroup = Site_Groups_V1(Form).At(GetCurrentTime())
        RoleIndex = PayGroup.IndexOfRole(Role, EmployeePayGroup)
        FindGroupIndex(PayGroup, EmployeePayGroup)
        ReturnCode = ""
        If RoleIndex >= 0 Then
            ReturnCode = PayGroup.Roles(RoleIndex).Accrue
        End If
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Returns the staff member's accrual hours for a role at AsAt, using the pay group in effect
    ''' on that date. The result is 0 when the staff member's pay group or role is not found, or the
    ''' staff member has no accrual entry. It is also 0 when the group or the entry lacks the role's
    ''' accrual.
    ''' </summary>
    Public Function AccrualBalanceForRole _
        (ByVal Form As System.Windows.Forms.Form, ByVal StaffCode As String, ByVal Role As String, Optional ByVal AsAt As Date = #1/1/1900#) As Single
        'gets the accrual ammount for the staff member and role code specified
        Dim PayGroup As clGroups.clPayGroup
        Dim RoleIndex As Integer
        Dim PayGroupIndex As Integer
        Dim AccrualIndex As Integer
        Dim MaxAccrualIndex As Integer
        Dim EntryAccrualIndex As Integer
        Dim TempAccrualEntryIndex As Integer
        Dim StaffListItemVariable As StaffListItem
        Dim ReturnAccrualAmount As Single
        Dim RoleAccrual As String

        Dim TempAccrualEntry As clAccruals.clEntry
        Dim TempAccrualItem As clAccruals.clAccrual

        ' The default date of 1/1/1900 stands for the current time.
        If CompareDates(AsAt, #1/1/1900#) = 0 Then
            AsAt = GetCurrentTime()
        End If

        StaffListItemVariable = Nothing
        StaffListItemVariable = Me.StaffRecord(StaffCode)

        PayGroup = CType(GetGroupAtDate(Site_Groups_V1(Form), AsAt), clGroups.clPayGroup)

        ' Both lookups are scoped by the staff member's own pay group.
        RoleIndex = FindRoleIndex(PayGroup, Role, StaffListItemVariable.PayGroup)
        PayGroupIndex = FindGroupIndex(PayGroup, StaffListItemVariable.PayGroup)

        If PayGroupIndex < 0 Or RoleIndex < 0 Then
            Return 0
        End If

        RoleAccrual = ""
        If RoleIndex >= 0 Then
            RoleAccrual = PayGroup.Roles(RoleIndex).Accrue
        End If

        ReturnAccrualAmount = 0

        TempAccrualEntryIndex = FindAccrualEntryIndex(Site_Accruals_V1(Form, AsAt, False), StaffCode)

        If TempAccrualEntryIndex >= 0 Then
            TempAccrualEntry = Site_Accruals_V1(Form, AsAt, False).Entries(TempAccrualEntryIndex)
            If RoleIndex >= 0 Then
                If PayGroupIndex >= 0 Then
                    RoleAccrual = PayGroup.Roles(RoleIndex).Accrue

                    AccrualIndex = -1
                    MaxAccrualIndex = AccrualCount(PayGroup.Groups(PayGroupIndex).Accruals) - 1
                    ' Finds the first accrual in the staff member's group whose Name matches the
                    ' role's accrual code. For example, with role accrual AL and group accruals
                    ' SL, AL, AccrualIndex becomes 1.
                    For i As Integer = 0 To MaxAccrualIndex
                        If CompareStrings(PayGroup.Groups(PayGroupIndex).Accruals(i).Name, RoleAccrual, False) = 0 Then
                            AccrualIndex = i
                            Exit For
                        End If
                    Next

                    If AccrualIndex >= 0 Then
                        ' The staff member's entry must also hold that accrual by name; its
                        ' adjustments feed the balance calculation.
                        EntryAccrualIndex = TempAccrualEntry.IndexOfAccrual(RoleAccrual)
                        If EntryAccrualIndex < 0 Then Return 0
                        TempAccrualItem = TempAccrualEntry.Accruals(EntryAccrualIndex)
                        ' Hours are worked out from the staff start date, the group's accrual
                        ' definition and the pay group at the end of AsAt.
                        ReturnAccrualAmount = AccrualUtilsv2_0.modAPIAccrualv2_0.GetHoursAtEndOfDay(StaffListItemVariable.StartDate.Set,
                            StaffListItemVariable.StartDate.Value, PayGroup.Groups(PayGroupIndex).Accruals(AccrualIndex),
                            PayGroup, AsAt, TempAccrualItem.Adjustments)
                    End If
                End If
            End If
        End If

        Return ReturnAccrualAmount
    End Function

    ''' <summary>
    ''' Adds a trimmed old-code key if it is not already present and always returns True. An
    ''' existing key keeps its current value. When IsInitialised is set, the code maps to itself and
    ''' newCode is not used. For example, " 12 " is stored under the key "12".
    ''' </summary>
    Public Function AddToStaffCodeMappings(ByVal OldCode As String, ByVal newCode As String) As Boolean

        If _StaffCodeMappings Is Nothing Then
            'initiates the mapping object
            _StaffCodeMappings = New SortedList(Of String, String)
        End If

        'add a staff code mapping for each staff member
        If _StaffCodeMappings.ContainsKey(CStr(TrimString(OldCode))) Then
            Return True
        End If

        If IsInitialised Then
            _StaffCodeMappings.Add(CStr(TrimString(OldCode)), CStr(TrimString(OldCode)))
        Else
            _StaffCodeMappings.Add(OldCode.Trim, CStr(TrimString(newCode)))
        End If

        Return True

    End Function

    ''' <summary>
    ''' Resolves an old staff code to its ID through _StaffCodeMappings. If the mappings do not
    ''' exist yet, an empty list is created and Site_Stafflist is called. An unknown code is
    ''' converted, stored and returned, so repeated lookups come from the map.
    ''' </summary>
    Public Function GetStaffIDFromOldCode(ByVal OldCode As String) As String
        'searches the staff code to staff id mappings (sorted list)
        'for an old staff code
        Dim b, FinalOldCode, x As String

        If _StaffCodeMappings Is Nothing Then
            _StaffCodeMappings = New SortedList(Of String, String)
            Site_Stafflist()
        End If

        If OldCode IsNot Nothing Then
            b = OldCode
        Else
            ' Nothing is treated as an empty code, which then goes through the conversion path and
            ' is added as key "".
            b = ""
        End If

        If OldCode IsNot Nothing AndAlso _StaffCodeMappings.ContainsKey(CStr(TrimString(b))) Then
            FinalOldCode = _StaffCodeMappings(CStr(TrimString(b)))
        Else
            'try converting an oldstyle code to a new code
            'add it to the mapping list
            'and return it
            x = StaffCodeToLongStr(b.Trim)
            ' Once IsInitialised is set, an unknown code is stored and returned as its trimmed
            ' self instead of in long string form.
            If IsInitialised Then
                x = CStr(TrimString(b))
            End If
            AddToStaffCodeMappings(b.Trim, x)
            FinalOldCode = x
        End If

        Return FinalOldCode

    End Function

    ''' <summary>
    ''' Reverse lookup from an ID to its old code. It expects _StaffCodeMappings to exist already,
    ''' since unlike GetStaffIDFromOldCode it does not create it.
    ''' </summary>
    Public Function GetStaffOldCodeFromStaffId(ByVal StaffId As String) As String
        'searches the staff code to staff id mappings (sortedlist)
        'for an old staff code
        Dim x As String, i, MaxListPosition As Integer
        ' The presence check uses the numeric-parsed trimmed ID, while the scan below compares the
        ' trimmed ID as written. An ID that passes the check but matches no value by text is
        ' returned unchanged.
        If _StaffCodeMappings.ContainsValue(CStr(ParseNumericValue(TrimString(StaffId)))) = False Then
            x = CStr(LookupFunctionValue(114552))
        Else
            MaxListPosition = (StringCollectionCount(_StaffCodeMappings.Values) - 1)
            ' The scan is linear over the values and returns the key of the first match.
            For i = 0 To MaxListPosition
                If CompareStrings(ToStringValue2(_StaffCodeMappings.Values(i)), TrimString(StaffId), False) = 0 Then
                    x = _StaffCodeMappings.Keys(i)
                    Return x
                End If
            Next
            x = StaffId
        End If
        Return x
    End Function
End Class
End Namespace

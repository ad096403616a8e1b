Imports System.Reflection
Imports ObsaTo
Imports WelroDex

''' <summary>
''' Settings, payroll mapping, staff import, pay level, onboarding, access, audit and debug jobs
''' through the program's own classes and API modules;
''' backup and restore goes on only through hidden text.
''' </summary>
Public Class SettingsTests

    Private Const Cafe = "harbourcafe"

    ''' <summary>A user logged in at the cafe whose desktop rights there are the given ones.</summary>
    Private Shared Function LoggedIn(rights As enumUserPerm, isAdmin As Boolean) As clAccess
        _comodFiles.AppCredentials = New clLocation With {.Username = Cafe}
        Cloud.Session.modSession.Username = Cafe
        Dim a As New clAccess
        Dim u As New clAccess.User("ann@harbour.test", "pw")
        u.SetAPIPermissions(Cafe, New SecurityUtilsv2_0.modAPISecurityv2_0.AuthDetails.Permissions With {.Desktop = rights, .IsAdmin = isAdmin})
        a.Users.Add(u)
        a.ForceLoggedInUserIndex(0)
        Return a
    End Function

    ' ---- tests ----

    ''' <summary>A user's sites and departments changed through the access module are saved to the API and read back for printing.</summary>
    <Fact>
    Public Sub AccessChangedForAUserIsSavedAndReadBack()
        WithApi(Sub(api)
                    Dim orig As Core.Access = Nothing, edit As Core.Access = Nothing, err = ""
                    Assert.True(AccessUtilsv2_0.modAPIAccessv2_0.Read(api, Cafe, orig, edit, err), err)
                    Dim m = edit.Users("manager@harbour.test")
                    m.AllowSites.Add(Cafe)
                    m.DisallowMainSite = True
                    Assert.True(AccessUtilsv2_0.modAPIAccessv2_0.Write(api, Cafe, True, orig, edit, err), err)
                    Dim again As Core.Access = Nothing
                    Assert.True(AccessUtilsv2_0.modAPIAccessv2_0.Read(api, Cafe, again, edit, err), err)
                    Dim printed = AccessUtilsv2_0.modAPIAccessv2_0.ConvertToclAccessForPrinting(again)
                    Dim u = printed.Users(printed.IndexOfUser("manager@harbour.test"))
                    Assert.Equal({"harbourbar", Cafe}, u.AvailableSiteNames.OrderBy(Function(s) s))
                    Assert.True(u.MainSiteUnavailable)
                    Assert.Equal(2, printed.Users.Count)
                End Sub)
    End Sub

    ''' <summary>The pay level dialog's rates of a new age-based level are kept per age slot, current and future apart.</summary>
    <Fact>
    Public Sub NewAgeBasedPayLevelKeepsARatePerAge()
        Dim level As New clPayLevels.clLevel With {.Name = "Level 1", .IsAgeBased = True}
        level.SetHourlyRate(16, "Ord", False, False, "ORD16", 15.5F)
        level.SetHourlyRate(21, "Ord", False, False, "ORD", 25.0F)
        level.SetHourlyRate(21, "Ord", True, True, "ORD", 26.0F)
        Dim useEmp As Boolean, mapping = ""
        Assert.Equal(15.5F, level.GetHourlyRate(16, "Ord", False, useEmp, mapping))
        Assert.Equal("ORD16", mapping)
        Assert.Equal(25.0F, level.GetHourlyRate(35, "Ord", False, useEmp, mapping))
        Assert.False(useEmp)
        Assert.Equal(26.0F, level.GetHourlyRate(40, "Ord", True, useEmp, mapping))
        Assert.True(useEmp)
        Assert.Equal(0F, level.GetHourlyRate(17, "Ord", False, useEmp, mapping))
    End Sub

    ''' <summary>An accrual's payroll name is mapped back to the program's accrual within the site's batch only.</summary>
    <Fact>
    Public Sub AccrualMappingIsLookedUpInTheSitesBatch()
        Dim map As New Core.APIDictionaryList(Of Core.DBAccrualMappingKey, String)
        map(New Core.DBAccrualMappingKey With {.Batch = "North", .AccrName = "Annual Leave"}) = "HOLIDAY"
        map(New Core.DBAccrualMappingKey With {.Batch = "", .AccrName = "Sick Leave"}) = "HOLIDAY"
        Dim tabs As New Core.GarviDexSettings With {.PayrollFormat = Core.PayrollFormat.TABS}
        Assert.Equal("Annual Leave", MappingUtilsv2_0.modAPIMappingsv2_0.GetDBAccrualMapping(map, tabs, "HOLIDAY", "North", Cafe, ""))
        Dim csv As New Core.GarviDexSettings With {.PayrollFormat = Core.PayrollFormat.CSV_FILES}
        Assert.Equal("Sick Leave", MappingUtilsv2_0.modAPIMappingsv2_0.GetDBAccrualMapping(map, csv, "HOLIDAY", "North", Cafe, ""))
        Assert.Equal("", MappingUtilsv2_0.modAPIMappingsv2_0.GetDBAccrualMapping(map, tabs, "HOLIDAY", "South", Cafe, ""))
    End Sub

    ''' <summary>Saving the accrual-only mapping form replaces a batch's entry for an edited accrual instead of adding a second one beside it.</summary>
    <Fact>
    Public Sub AccrualOnlyMappingReplacesTheOldEntry()
        _comodFiles.GarviDex = New clGarviDexSettings
        Using f As New frmSettingsDBMap(False, modEnums.enmPayrollFormat.MYOB, New clGlobalSettings, "North", Cafe)
            Dim maps = DirectCast(Member(f, "mMYOBAccrualMappings"), List(Of clGlobalSettings.MyobSettings.clAccrualMapping))
            maps.Add(New clGlobalSettings.MyobSettings.clAccrualMapping("North", "Annual Leave", "OLD"))
            maps.Add(New clGlobalSettings.MyobSettings.clAccrualMapping("South", "Annual Leave", "SOUTH"))
            ' The designer gives the accrual grid no columns: here the accrual name and its mapping, as SetKeyFields fills them on screen.
            f.grdAccruals.usrAdvanced = "100" & vbTab & "Accrual" & vbTab & "0" & vbTab & "1" & vbTab & "1" & vbLf & "100" & vbTab & "Mapping" & vbTab & "0" & vbTab & "0" & vbTab & "1"
            f.grdAccruals.usrRows.Add("Annual Leave", New Object() {"Annual Leave", "NEW"})
            Member(f, "StoreGridMappings", True)
            Assert.Equal({"South|SOUTH", "North|NEW"}, maps.Select(Function(m) m.Batch & "|" & m.MYOBAccrual))
        End Using
    End Sub

    ''' <summary>The staff import matches a payroll employee to a member by payroll code, zero-padded for Micropay, an active member before a terminated one.</summary>
    <Fact>
    Public Sub StaffImportMatchesPayrollCodesOfActiveStaff()
        Dim staff As New Core.StaffList
        For Each c In {("123", False), ("77", True), ("77", False), ("88", True)}
            Dim s As New Core.StaffListItem With {.ExternalPayrollCode = c.Item1}
            s.Sites.Add(Cafe)
            If c.Item2 Then s.TerminationDate.Set = True : s.TerminationDate.Value = Now.AddDays(-3)
            staff.Items.Add(s)
        Next
        Assert.Equal(0, StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(staff, Cafe, "00123", False, True))
        Assert.Equal(-1, StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(staff, Cafe, "00123", False, False))
        Assert.Equal(2, StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(staff, Cafe, "77", True, False))
        Assert.Equal(3, StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(staff, Cafe, "88", True, False))
        Assert.Equal(-1, StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(staff, Cafe, "88", False, False))
        Assert.Equal(-1, StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(staff, "harbourbar", "77", True, False))
    End Sub

    ''' <summary>The audit text a change is saved with is split back by the audit viewer into user, site, description and location (the last two are set nowhere).</summary>
    <Fact>
    Public Sub AuditDescriptionIsReadBackInItsFourFields()
        _comodFiles.Access = LoggedIn(0, False)
        Cloud.Session.modSession.ForceLoginDetails("", Cafe, "", True)
        Dim e As New clAudit.Entry With {.Location = "?"}
        _comodMain.DissembleAuditDescription(_comodMain.GetAuditDescription, e.LocalUser, e.UserName, e.UserDesc, e.Location)
        Assert.Equal({"ann@harbour.test", Cafe, "", ""}, {e.LocalUser, e.UserName, e.UserDesc, e.Location})
    End Sub

    ''' <summary>With the API debug window shown, each call to the API is logged in it, request and reply, with its endpoint.</summary>
    <Fact>
    Public Sub DebugWindowLogsEachApiCall()
        WithApi(Sub(api)
                    api.ShowDebugWindow()
                    Try
                        Dim o As Core.Access = Nothing, c As Core.Access = Nothing, err = ""
                        Assert.True(api.GetAccess(Cafe, o, c, err), err)
                        Dim f = CType(GetType(Core).GetField("mfrmDebug", All).GetValue(api), Form)
                        Dim rows = CType(f.Controls.Find("lvwMain", True)(0), ListView).Items
                        Assert.Equal({"DOWN", "UP"}, {rows(0).Text, rows(1).Text})
                        Assert.Equal("Access", rows(0).SubItems(6).Text)
                        Assert.Contains("manager@harbour.test", CStr(rows(0).Tag))
                    Finally
                        api.CloseDebugWindow()
                    End Try
                End Sub)
    End Sub

    ''' <summary>The payroll connection's pay category, employee and accrual mappings go to the API's mappings and come back per batch.</summary>
    <Fact>
    Public Sub PayrollMappingsGoToTheApiFormAndBack()
        Dim g As New clGlobalSettings
        g.MYOB.Mappings.Add(New clGlobalSettings.MyobSettings.clMapping("North", "Casual", "Ord", "BASE"))
        g.MYOB.Mappings.Add(New clGlobalSettings.MyobSettings.clMapping("South", "Casual", "Ord", "CASUAL-S"))
        g.MYOB.EmployeeMappings.Add(New clGlobalSettings.MyobSettings.clEmployeeMapping("North", "7", "EMP007"))
        g.MYOB.AccrualMappings.Add(New clGlobalSettings.MyobSettings.clAccrualMapping("North", "Annual Leave", "HOLIDAY"))
        Dim m As New Core.Mappings
        MappingUtilsv2_0.modAPIMappingsv2_0.ConvertFromGlobalSettings(m, g)
        Assert.Equal("CASUAL-S", m.DB("South").Items(New Core.DBMappingKey With {.PayGroup = "Casual", .ColName = "Ord"}))
        Dim back As New clGlobalSettings
        MappingUtilsv2_0.modAPIMappingsv2_0.PopulateclGlobalSettings(back, m)
        Assert.Equal({"North|Casual|Ord|BASE", "South|Casual|Ord|CASUAL-S"}, back.MYOB.Mappings.Select(Function(x) x.Batch & "|" & x.PayGroup & "|" & x.ColumnName & "|" & x.MYOBPayCategory))
        Assert.Equal("EMP007", back.MYOB.EmployeeMappings.Single.MYOBEmployeeMap)
        Assert.Equal("HOLIDAY", back.MYOB.AccrualMappings.Single.MYOBAccrual)
        ' The parallel payroll's settings take the parallel store mapping.
        g.StoreMapping.Add(New clGlobalSettings.clStoreMapping With {.SiteName = "North", .Prefix = "D"})
        g.ParallelStoreMapping.Add(New clGlobalSettings.clStoreMapping With {.SiteName = "North", .Prefix = "P"})
        Assert.Equal("P", ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(g).StoreMapping.Single.Prefix)
    End Sub

    ''' <summary>Departments with their linked roles are saved to the API's user settings and read back in the order they were listed.</summary>
    <Fact>
    Public Sub DepartmentsAndTheirRolesAreSavedInTheirOrder()
        WithApi(Sub(api)
                    Dim depts As New clDepartments With {.Use = True}
                    depts.Add("Kitchen", "K1", "", 2, 38)
                    depts.Add("Bar", "B1", "", 1, 0)
                    depts.Items(0).LinkedRoles.Add("Chef")
                    Dim changed As New Core.UserSettings
                    UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclDepartments(changed, depts)
                    Dim err = ""
                    Assert.True(UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(api, Cafe, New Core.UserSettings, changed, err), err)
                    Dim stored As Core.UserSettings = Nothing, edit As Core.UserSettings = Nothing
                    Assert.True(UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(api, Cafe, stored, edit, err), err)
                    Dim back = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclDepartmentsForPrinting(stored)
                    Assert.True(back.Use)
                    Assert.Equal({"Kitchen", "Bar"}, back.Items.Select(Function(d) d.Name))
                    Assert.Equal({"Chef"}, back.Items(0).LinkedRoles)
                    Assert.Equal({"K1", "38"}, {back.Items(0).MYOBJob, CStr(back.Items(0).MaxHours)})
                End Sub)
    End Sub

    ''' <summary>Saving the departments form with the parallel payroll's job column shown and the main job column not keeps each department's parallel job.</summary>
    <Fact>
    Public Sub DepartmentsParallelJobIsSavedWithoutTheMainJobColumn()
        WithApi(Sub(api)
                    _comodMain.BridaToAPIv2_0 = api
                    Cloud.Session.modSession.Username = Cafe
                    _comodFiles.GarviDex = New clGarviDexSettings With {.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE}
                    _comodFiles.GarviDex.Sites.Add(New clGarviDexSettings.clSite With {.SiteName = Cafe})
                    _comodFiles.GlobalSettings = New clGlobalSettings
                    _comodFiles.Depts = New clDepartments
                    Try
                        Using f As New frmDepartments_API
                            Dim t = GetType(frmDepartments_API)
                            t.GetField("terminalSettings", All).SetValue(f, New Core.UserSettings)
                            t.GetField("AllStaff", All).SetValue(f, New Core.StaffList)
                            t.GetField("DisplayedStaff", All).SetValue(f, New Core.StaffList)
                            t.GetField("IncludeParallelMyobColumn", All).SetValue(f, True)
                            f.lvwDepartments.Items.Add("Kitchen").SubItems.Add("P7")
                            ' With the form, the staff write that follows the departments stops on hidden text (as in StaffTests).
                            Dim stopped = Record.Exception(Sub() Member(f, "SyncDepartmentsToSettings"))
                            If stopped IsNot Nothing Then Assert.Contains("WriteStaffAPI2_0", stopped.InnerException.StackTrace)
                        End Using
                        Assert.Equal({"Kitchen", "", "P7"}, {_comodFiles.Depts.Items(0).Name, _comodFiles.Depts.Items(0).MYOBJob, _comodFiles.Depts.Items(0).ParallelMYOBJob})
                    Finally
                        _comodMain.BridaToAPIv2_0 = Nothing
                    End Try
                End Sub)
    End Sub

    ''' <summary>The mobile clock's proximity check (site point, metres, by role) and a role's point are saved to the API and read back.</summary>
    <Fact>
    Public Sub MobileProximitySettingsAreSavedAndReadBack()
        WithApi(Sub(api)
                    Dim stored As Core.UserSettings = Nothing, edit As Core.UserSettings = Nothing, err = ""
                    Assert.True(UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(api, Cafe, stored, edit, err), err)
                    Dim site = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(edit)
                    site.EnableMobileClockProximityCheck = True
                    site.ProximitySiteGPSx = "-33.86"
                    site.ProximitySiteGPSy = "151.2"
                    site.MobileClockProximityMeters = 150
                    site.ProximityType = modEnums.enmProximityType.ROLE
                    site.Allowances.Add("Delivery", False, "", "", "-33.9", "151.1", False)
                    Dim changed = api.JSONDeserialise(Of Core.UserSettings)(api.JSONSerialise(edit))
                    UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertFromclSiteSettings(changed, site)
                    Assert.True(UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(api, Cafe, edit, changed, err), err)
                    Assert.True(UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(api, Cafe, stored, edit, err), err)
                    Dim back = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(stored)
                    Assert.True(back.EnableMobileClockProximityCheck)
                    Assert.Equal({"-33.86", "151.2", "150"}, {back.ProximitySiteGPSx, back.ProximitySiteGPSy, CStr(back.MobileClockProximityMeters)})
                    Assert.Equal(modEnums.enmProximityType.ROLE, back.ProximityType)
                    Dim a = back.Allowances(back.Allowances.IndexOf("Delivery"))
                    Assert.Equal({"-33.9", "151.1"}, {a.GPSx, a.GPSy})
                End Sub)
    End Sub

    ''' <summary>A department without a colour gets a pair no other uses, keeps it, and a colour set in the colour settings is the one read.</summary>
    <Fact>
    Public Sub DepartmentColoursAreAssignedOnceAndKept()
        Dim c As New Core.Colours
        Dim t1, f1, t2, f2, t3, f3 As Drawing.Color
        UserSettingsUtilsv2_0._Colours.modAPIColours.GetDeptColours(c, "Kitchen", t1, f1)
        UserSettingsUtilsv2_0._Colours.modAPIColours.GetDeptColours(c, "Bar", t2, f2)
        Assert.NotEqual(f1.ToArgb, f2.ToArgb)
        UserSettingsUtilsv2_0._Colours.modAPIColours.GetDeptColours(c, "Kitchen", t3, f3)
        Assert.Equal({t1.ToArgb, f1.ToArgb}, {t3.ToArgb, f3.ToArgb})
        UserSettingsUtilsv2_0._Colours.modAPIColours.SetColours(c.Dept, "Bar", Drawing.Color.Black, Drawing.Color.Yellow)
        UserSettingsUtilsv2_0._Colours.modAPIColours.GetDeptColours(c, "Bar", t3, f3)
        Assert.Equal(Drawing.Color.Yellow.ToArgb, f3.ToArgb)
    End Sub

    ''' <summary>The onboarding form's sections are ordered by position, renumbered when one is removed, found by text in any case.</summary>
    <Fact>
    Public Sub OnboardingSectionsAreRenumberedWhenOneIsRemoved()
        Dim sections As New Staff_OnBoarding.UserPromptSections
        Dim personal = sections.Add("Personal details")
        Dim bank = sections.Add("Bank account")
        Dim superFund = sections.Add("Super fund")
        Assert.Equal(3, sections(superFund.SectionId))
        sections.Remove(bank)
        Assert.Equal({1, 2}, {sections(personal.SectionId), sections(superFund.SectionId)})
        Assert.True(sections.ContainsSectionText("SUPER FUND"))
        Assert.False(sections.ContainsSectionText("Bank account"))
    End Sub

    ''' <summary>Survey questions are numbered as added, sub-questions under their parent, and renumbered when one is removed.</summary>
    <Fact>
    Public Sub SurveyQuestionsAreRenumberedWhenOneIsRemoved()
        Dim survey As New Surveys.Survey
        Dim q1 As New Surveys.SurveyQuestion With {.PromptText = "Did you take a break?"}
        Dim q2 As New Surveys.SurveyQuestion With {.PromptText = "Any injuries?"}
        q2.SubQuestions.Add(New Surveys.SurveyQuestion With {.PromptText = "Describe"})
        survey.AddQuestion(q1)
        survey.AddQuestion(q2)
        Assert.Equal({"1", "2", "2" & Chr(160) & "1"}, {q1.Qno, q2.Qno, q2.SubQuestions(0).Qno})
        survey.RemoveQuestion(q1)
        Assert.Equal({"1", "1" & Chr(160) & "1"}, {q2.Qno, q2.SubQuestions(0).Qno})
        Assert.Same(q2, survey.SurveyQuestions.Single)
    End Sub

    ''' <summary>At a location set up as the central payroll bureau, with no developer file, the payroll menu's tools hold one entry more than elsewhere (the window itself stops on hidden text in NewCombo, so its menu is built on a bare one).</summary>
    <Fact>
    Public Sub PayrollToolsHoldTheBureauEntryAtTheBureau()
        _comodFiles.Access = LoggedIn(0, False)
        _comodFiles.GlobalSettings = New clGlobalSettings
        Dim entries = Function(bureau As Boolean)
                          _comodFiles.GarviDex = New clGarviDexSettings With {.CentralisedPayrollBureau = bureau, .ThisLocationIsPayrollBureau = bureau}
                          Dim f = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(frmNewLookMain))
                          GC.SuppressFinalize(f)
                          Dim menu As New NewContextMenu
                          GetType(frmNewLookMain).GetProperty("mnuSettings", All).SetValue(f, menu)
                          Member(f, "BuildPayrollMenu", True)
                          Return menu.MenuItems.Cast(Of MenuItem).Sum(Function(i) i.MenuItems.Count)
                      End Function
        Assert.Equal(entries(False) + 1, entries(True))
    End Sub

    ''' <summary>The sales settings' department links load with departments in use for site-level sales but none set up yet: no default department, no linked department selected.</summary>
    <Fact>
    Public Sub SalesDepartmentLinksLoadWithNoDepartmentsYet()
        _comodFiles.Depts = New clDepartments With {.Use = True}
        _comodFiles.SiteSettings = New clSiteSettings With {.SiteLevelSalesByDepartment = True}
        _comodFiles.GarviDex = New clGarviDexSettings
        _comodFiles.GlobalSettings = New clGlobalSettings
        Using f As New frmSalesSettings
            Member(f, "LoadDepartmentsOrCostCentres")
            Assert.True(String.IsNullOrEmpty(_comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.DefDeptorCC))
            Assert.Equal(-1, DirectCast(Member(f, "cmbDepttoLink"), ComboBox).SelectedIndex)
        End Using
    End Sub

    ''' <summary>A department with a linked till is listed by its name in the sales settings' department links, and becomes the default when none was set.</summary>
    <Fact>
    Public Sub SalesDepartmentLinksListALinkedDepartmentByName()
        _comodFiles.Depts = New clDepartments With {.Use = True}
        _comodFiles.Depts.Add("Kitchen", "K1", "", 1, 0)
        _comodFiles.SiteSettings = New clSiteSettings With {.SiteLevelSalesByDepartment = True}
        _comodFiles.GarviDex = New clGarviDexSettings
        _comodFiles.GlobalSettings = New clGlobalSettings
        _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.AddUnitToDept_Or_CC("Kitchen", "Till 1")
        Using f As New frmSalesSettings
            Member(f, "LoadDepartmentsOrCostCentres")
            Dim linked = DirectCast(Member(f, "cmbDepttoLink"), ComboBox)
            Assert.Equal({"Kitchen", "Kitchen"}, {linked.Text, _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.DefDeptorCC})
            Assert.Equal("Kitchen", linked.SelectedValue)
        End Using
    End Sub

    ''' <summary>Ticking the remote address option on the payroll connection window stores the address shown as MYOB's remote address and leaves the user ID as it was.</summary>
    <Fact>
    Public Sub MyobRemoteAddressOptionKeepsTheUserId()
        Dim g As New clGlobalSettings
        g.MYOB.UserID = "ann"
        Dim saved = _comodFiles.GarviDex
        _comodFiles.GarviDex = Nothing ' the window then skips its format setup, which reads the location options
        Try
            Using f As New frmSettingsDB(False, modEnums.enmPayrollFormat.MYOB, g)
                f.mMappings = g
                GetType(frmSettingsDB).GetField("IsInitializing", All).SetValue(f, True)
                f.chkMYOBIP(True) = True
                f.txtMYOBIP.Text = "10.0.0.5"
                Member(f, "LoadMyobUserId")
            End Using
        Finally
            _comodFiles.GarviDex = saved
        End Try
        Assert.Equal({"ann", "10.0.0.5"}, {g.MYOB.UserID, g.MYOB.RemoteIPAddress})
    End Sub

    ''' <summary>The pay category mapping gathers the columns of the pay group it is given (the bureau passes each group of every batch), not of the group selected on screen.</summary>
    <Fact>
    Public Sub PayMappingGathersTheColumnsOfTheGivenGroup()
        _comodFiles.GarviDex = New clGarviDexSettings
        _comodFiles.Groups = New clGroups
        Dim casual As New clGroups.clGroup With {.Name = "Casual"}
        casual.Accruals.Add(New clGroups.clAccrual With {.Name = "Annual Leave", .AddTSCol = "AL"})
        _comodFiles.Groups.Current.Groups.AddRange({casual, New clGroups.clGroup With {.Name = "Full Time"}})
        _comodFiles.Groups.Current.Columns.Add(New clGroups.clColumn With {.Name = "AL"})
        _comodFiles.CustomisedAwardBatches.Items("North") = New Core.CustomisedAwards
        Using f As New frmSettingsDBMap(False, modEnums.enmPayrollFormat.MYOB, New clGlobalSettings, "North", Cafe)
            f.cboPayGroup.Items.AddRange({"Casual", "Full Time"})
            f.cboPayGroup.SelectedIndex = 1
            Dim entries = Activator.CreateInstance(GetType(List(Of )).MakeGenericType(GetType(frmSettingsDBMap).GetNestedType("ColumnEntry", All)))
            Member(f, "AddGroupColumns", "Casual", entries)
            Assert.Equal({"AL"}, DirectCast(entries, IEnumerable).Cast(Of Object).Select(Function(x) CStr(Member(x, "_columnName"))))
        End Using
    End Sub

    ' ---- rules ----

    ''' <summary>A right the logged-in user lacks at the session's site is refused; an admin has all; another site gives none.</summary>
    <Fact>
    Public Sub AccessRefusesARightTheUserLacksAtTheSite()
        Dim a = LoggedIn(enumUserPerm.SEE_FINANCIALS, False)
        Assert.True(a.Allowed(enumUserPerm.SEE_FINANCIALS))
        Assert.False(a.Allowed(enumUserPerm.PROCESS_PAYROLLS))
        Assert.True(LoggedIn(0, True).Allowed(enumUserPerm.PROCESS_PAYROLLS))
        Cloud.Session.modSession.Username = "harbourbar"
        Assert.False(a.Allowed(enumUserPerm.SEE_FINANCIALS))
    End Sub

    ''' <summary>A user who is not a system engineer is refused the site dialog in add mode as in edit mode: told so, and the dialog closes.</summary>
    <Fact>
    Public Sub AddSiteDialogIsRefusedToAUserWhoIsNoEngineer()
        _comodFiles.Access = LoggedIn(0, False)
        Dim told = False
        Using f As New frmAddSite(New List(Of String)), t As New Timer With {.Interval = 100}
            ' Closes the message box the dialog shows, as its user would.
            AddHandler t.Tick, Sub()
                                   For Each box In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList
                                       told = True
                                       box.Close()
                                   Next
                               End Sub
            t.Start()
            f.Show()
            Application.DoEvents()
            Assert.True(told)
            Assert.False(f.Visible)
        End Using
    End Sub

    ''' <summary>The access module reports the API's refusal of a site the key does not reach, and hands back no access.</summary>
    <Fact>
    Public Sub AccessOfASiteOutsideTheCompanyIsRefused()
        WithApi(Sub(api)
                    Dim orig As Core.Access = Nothing, edit As Core.Access = Nothing, err = ""
                    Assert.False(AccessUtilsv2_0.modAPIAccessv2_0.Read(api, "hillsidebakery", orig, edit, err))
                    Assert.NotEqual("", err)
                    Assert.Null(edit)
                End Sub)
    End Sub

    ''' <summary>A pay level is found for its own pay group and batch, a level of no pay group serves any group, and another batch's level is not used.</summary>
    <Fact>
    Public Sub PayLevelIsFoundForItsPayGroupAndBatchOnly()
        Dim levels As New clPayLevels
        levels.Add(New clPayLevels.clLevel With {.Name = "L1", .PayGroup = "Casual", .Batch = "North"})
        levels.Add(New clPayLevels.clLevel With {.Name = "L2", .PayGroup = "Casual", .Batch = "North"})
        levels.Add("L2", False, "")
        Assert.Equal(0, levels.IndexOf("L1", "Casual", "North"))
        Assert.Equal(-1, levels.IndexOf("L1", "Casual", "South"))
        Assert.Equal(-1, levels.IndexOf("L1", "Fulltime", "North"))
        Assert.Equal(2, levels.IndexOf("L2", "Fulltime", "South"))
        Assert.Equal(0, levels.IndexOf("L1", "Casual", ""))
    End Sub

    ''' <summary>An employee's payroll mapping is matched only within its batch and, when columns are given, only for those columns.</summary>
    <Fact>
    Public Sub EmployeeMappingIsMatchedInItsBatchAndColumns()
        Dim m As New Core.Mappings
        m.DBEmps(New Core.DBEmployeeMappingKey With {.Batch = "North", .EmployeeMap = "Ord"}) = "EMP7"
        m.DBEmps(New Core.DBEmployeeMappingKey With {.Batch = "South", .EmployeeMap = "OT15"}) = "EMP7"
        Assert.Equal(1, MappingUtilsv2_0.modAPIMappingsv2_0.IndexOfEmployeeMYOBMap(m, "EMP7", "South"))
        Assert.Equal(-1, MappingUtilsv2_0.modAPIMappingsv2_0.IndexOfEmployeeMYOBMap(m, "EMP7", "North", New List(Of String) From {"OT15"}))
        Assert.Equal(0, MappingUtilsv2_0.modAPIMappingsv2_0.IndexOfEmployeeMYOBMap(m, "EMP7", "North", New List(Of String)))
        Assert.Equal(-1, MappingUtilsv2_0.modAPIMappingsv2_0.IndexOfEmployeeMap(m, "Ord", "South"))
    End Sub

    ''' <summary>OK on the timesheet column order form for one batch keeps the orders saved for the other batches.</summary>
    <Fact>
    Public Sub TimesheetColumnOrderOfOtherBatchesIsKept()
        Dim myob As New clGlobalSettings.MyobSettings
        myob.TimesheetColumnOrder.Add(New clGlobalSettings.MyobSettings.clTimesheetColOrder("North", "Ord", 1))
        myob.TimesheetColumnOrder.Add(New clGlobalSettings.MyobSettings.clTimesheetColOrder("South", "Ord", 2))
        Using f As New frmTimesheetColumnOrder(New clGroups.clPayGroup, "North", myob)
            Member(f, "btnOK_Click")
        End Using
        Assert.Equal({"South|Ord|2"}, myob.TimesheetColumnOrder.Select(Function(x) x.Batch & "|" & x.ColumnName & "|" & x.OrderNumber))
    End Sub

    ''' <summary>An Ascender staff import row takes the code of the member it matches in the site's own staff list, not of the member at the same place in the shared list.</summary>
    <Fact>
    Public Sub AscenderImportRowTakesTheCodeOfTheMemberMatchedInTheSitesList()
        Dim person = Function(code As String, payrollCode As String)
                         Dim s As New Core.StaffListItem With {.ExternalPayrollCode = payrollCode}
                         GetType(Core.StaffListItem).GetField("msCode", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(s, code)
                         s.Sites.Add(Cafe)
                         Return s
                     End Function
        Dim saved = _comodFiles.StaffAPI
        ' The shared list holds Ann (E100) first; the cafe's own list holds Bob (E200) first.
        _comodFiles.StaffAPI = New Core.StaffList
        _comodFiles.StaffAPI.Items.Add(person("1", "E100"))
        _comodFiles.StaffAPI.Items.Add(person("2", "E200"))
        Dim cafeStaff As New Core.StaffList
        cafeStaff.Items.Add(person("2", "E200"))
        cafeStaff.Items.Add(person("1", "E100"))
        Try
            Using f As New frmImportMeridianStaff_API(False, New clGarviDexSettings With {.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER}, New clGlobalSettings)
                ' Ann's row as the Ascender file lists it: payroll code in column 2, the site in the tag.
                Dim row = DirectCast(Member(f, "lvwStaff"), ListView).Items.Add("Lee")
                For c = 1 To 12
                    row.SubItems.Add(If(c = 2, "E100", ""))
                Next
                row.Tag = Cafe
                row.Checked = True
                Dim rows = DirectCast(Member(f, "BuildImportRows", Cafe, cafeStaff), List(Of String()))
                Assert.Equal("1", rows.Single()(13))
            End Using
        Finally
            _comodFiles.StaffAPI = saved
        End Try
    End Sub

    ''' <summary>The staff import (MYOB Advanced) stores a mobile in international form with its inner zeros, 0410 203 040 as 61410203040.</summary>
    <Fact>
    Public Sub StaffImportKeepsTheInnerZerosOfAMobile()
        Dim contact As New MYOB_Advanced._comodMYOB_Advanced_API.MainContact With {.Phone1 = New MYOB_Advanced._comodMYOB_Advanced_API.StringValue With {.value = "0410 203 040"}}
        Using f As New frmImportStaff_API
            Assert.Equal("61410203040", Member(f, "BuildContactPhone", contact))
        End Using
    End Sub

End Class

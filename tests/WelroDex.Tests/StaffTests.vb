Imports ObsaTo
Imports WelroDex
Imports WelroDex.StaffUtilsv2_0

''' <summary>
''' Staff list and edit and staff locations through the modules and forms that load and save
''' them, against the vendor API stand-in.
''' </summary>
Public Class StaffTests
    Implements IDisposable

    Private Const Cafe = "harbourcafe"

    Public Sub Dispose() Implements IDisposable.Dispose
        _comodMain.BridaToAPIv2_0 = Nothing
    End Sub

    ''' <summary>Globals the staff modules read, as the program's start leaves them, with the site's departments Bar and Kitchen.</summary>
    Private Shared Sub Settings(api As Core)
        _comodMain.BridaToAPIv2_0 = api
        Cloud.Session.modSession.Username = Cafe
        _comodFiles.Access = New clAccess
        _comodFiles.AppCredentials = New clLocation With {.LocationName = "Back office"}
        _comodFiles.GarviDex = New clGarviDexSettings
        _comodFiles.GarviDex.Departments.Add("Bar", "B1", "", 1)
        _comodFiles.GarviDex.Departments.Add("Kitchen", "K1", "", 2)
        _comodFiles.GlobalSettings = New clGlobalSettings
        _comodFiles.Depts = New clDepartments
        _comodFiles.UserSettings = New Core.UserSettings
    End Sub

    ''' <summary>A new member as the staff editor saves one (frmStaffEdit_API's SaveStaff: the single-member write, with notes).</summary>
    Private Shared Function AddMember(first As String, surname As String, notes As String, ParamArray sites As String()) As Boolean
        Dim m As New Core.StaffListItem With {.FirstName = first, .Surname = surname}
        For Each s In sites
            m.Sites.Add(s)
            m.SiteInfo(s).Departments.Add("Bar")
        Next
        Return modAPIStaffv2_0.Write(Nothing, Cafe, False, New Core.StaffListItem, m, True, New Core.StaffDetailListItem, New Core.StaffDetailListItem, "", notes, True)
    End Function

    ' ---- tests ----

    ''' <summary>A member added in the staff editor is listed by the staff list's read, opens in the editor with the notes, and an edit there is saved.</summary>
    <Fact>
    Public Sub MemberAddedInTheEditorIsListedAndEditedAgain()
        WithApi(Sub(api)
                    Settings(api)
                    Assert.True(AddMember("Ann", "Lee", "Keys holder", Cafe))
                    Dim active As Core.StaffList = Nothing, all As Core.StaffList = Nothing
                    _comodSerialise.ReadStaffAPI2_0(Nothing, Cafe, Cafe, active, all, False)
                    Assert.Equal(1, all.Items.Count)
                    Dim listed = all.Items(0)
                    Assert.Equal({"Ann", "Lee"}, {listed.FirstName, listed.Surname})
                    Assert.Equal("Lee", _comodFiles.StaffAPI.Items(0).Surname)

                    ' As the list opens the editor on a row (OpenStaffEditor) for a user without payroll or HR rights, and the editor saves.
                    Dim orig As New Core.StaffListItem, edit As New Core.StaffListItem, dOrig As New Core.StaffDetailListItem, dEdit As New Core.StaffDetailListItem
                    Dim notesOrig = "", notes = ""
                    Assert.True(modAPIStaffv2_0.Read(Nothing, Cafe, CLng(listed.Code), orig, edit, False, dOrig, dEdit, notesOrig, notes, False))
                    Assert.Equal("Keys holder", notes)
                    edit.Surname = "Lee-Smith"
                    Assert.True(modAPIStaffv2_0.Write(Nothing, Cafe, True, orig, edit, False, dOrig, dEdit, notesOrig, notes, True))
                    _comodSerialise.ReadStaffAPI2_0(Nothing, Cafe, Cafe, active, all, False)
                    Assert.Equal("Lee-Smith", all.Items(0).Surname)
                End Sub)
    End Sub

    ''' <summary>Clock locations ticked for a member in the staff locations dialog, and the dialog's location abbreviations, are saved and read back through the reads and writes the dialog makes (with the dialog's form they stop on hidden text).</summary>
    <Fact>
    Public Sub StaffLocationsAndAbbreviationsAreSavedAndReadBack()
        WithApi(Sub(api)
                    Settings(api)
                    _comodFiles.GarviDex.Sites.Add(New clGarviDexSettings.clSite With {.SiteName = Cafe})
                    Assert.True(AddMember("Ann", "Lee", "", Cafe))
                    Dim orig As Core.StaffList = Nothing, change As Core.StaffList = Nothing
                    Assert.True(_comodSerialise.ReadStaff(Nothing, False, False, Cafe, Nothing, orig, change, False, False, False, False, True, False, True, Nothing, False))
                    Dim locs As New Core.APIUnorderedUniqueList(Of String)
                    locs.Add("Back office")
                    locs.Add("Kiosk")
                    change.Items(0).SiteInfo(Cafe).LocNames = locs
                    _comodSerialise.WriteStaffAPI2_0(Nothing, _comodFiles.GarviDex.Sites(0).SiteName, False, orig, change, False, False)

                    Dim di As Core.UserSettings = Nothing
                    Assert.True(UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Nothing, Cafe, di, _comodFiles.UserSettings, True, False))
                    _comodFiles.UserSettings.Clock.UseLocations = True
                    _comodFiles.UserSettings.Clock.LocAbbrevs("Kiosk") = "K"
                    Assert.True(UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Nothing, Cafe, di, _comodFiles.UserSettings, True))

                    Assert.True(_comodSerialise.ReadStaff(Nothing, False, False, Cafe, Nothing, orig, change, False, False, False, False, True, False, True, Nothing, False))
                    Dim back = orig.Items(0).SiteInfo(Cafe).LocNames
                    Assert.Equal({2, True, True}, {CObj(back.Count), back.Contains("Back office"), back.Contains("Kiosk")})
                    Dim stored As Core.UserSettings = Nothing, edit As Core.UserSettings = Nothing, err = ""
                    Assert.True(UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(api, Cafe, stored, edit, err), err)
                    Assert.True(stored.Clock.UseLocations)
                    Assert.Equal("K", stored.Clock.LocAbbrevs("Kiosk"))
                End Sub)
    End Sub

    ' ---- rules ----

    ''' <summary>The staff editor's USI check takes a suffix of 100 to 999 with a zero inside it.</summary>
    <Fact>
    Public Sub AUsiWhoseSuffixHasAZeroInTheMiddleIsValid()
        Assert.True(WelroDex.PayrollUtilsv2_0.modAPIPayrollv2_0.IsValidUSI("12345678901-101", ""))
    End Sub

    ''' <summary>The list read drops a department the site no longer has from the copy to change only, and a read for another store (cross-store) keeps only that store's staff.</summary>
    <Fact>
    Public Sub StaffReadDropsRetiredDepartmentsAndFiltersByStore()
        WithApi(Sub(api)
                    Settings(api)
                    Assert.True(AddMember("Ann", "Lee", "", Cafe))
                    Assert.True(AddMember("Bob", "Ray", "", Cafe, "harbourbar"))
                    _comodFiles.GarviDex.Departments.RemoveAt(0)
                    Dim active As Core.StaffList = Nothing, all As Core.StaffList = Nothing
                    _comodSerialise.ReadStaffAPI2_0(Nothing, Cafe, "harbourbar", active, all, False)
                    Assert.Equal({1, 1}, {all.Items.Count, active.Items.Count})
                    Assert.Equal("Bob", all.Items(0).FirstName)
                    Dim kept = active.Items(0).SiteInfo(Cafe).Departments
                    Assert.Equal({1, "Bar"}, {CObj(kept.Count), kept(0)})
                    Assert.Equal(0, all.Items(0).SiteInfo(Cafe).Departments.Count)
                End Sub)
    End Sub

    ''' <summary>The balance the staff editor's accrual dialog (frmAccrual) shows: leave taken after a set-to lowers it.</summary>
    <Fact>
    Public Sub LeaveTakenAfterASetToLowersTheAccrualBalance()
        Dim accrual As New clGroups.clAccrual With {.Name = "Annual Leave", .Basis = modEnums.enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked}
        Dim adjusts As New List(Of Core.AccrualAdjustment) From {
            New Core.AccrualAdjustment With {.IsSetTo = True, .Minutes = 600, .Effective = New Date(2025, 3, 3, 23, 59, 59)},
            New Core.AccrualAdjustment With {.Minutes = -120, .Effective = New Date(2025, 3, 4)}}
        Assert.Equal(8.0F, AccrualUtilsv2_0.modAPIAccrualv2_0.GetHoursAtEndOfDay(False, Date.MinValue, accrual, New clGroups.clPayGroup, New Date(2025, 3, 5), adjusts))
    End Sub

    ''' <summary>Bulk staff import: the pay group chosen for every row (frmBulkImportPayGroupSelect's top list) offers only groups that every site's award has.</summary>
    <Fact>
    Public Sub BulkImportOffersForEveryRowOnlyPayGroupsOfEveryAward()
        Dim awards As New SortedList(Of String, clGroups)
        For Each award In {({"B1", "Casual", "Full Time"}), ({"B2", "Casual"})}
            Dim g As New clGroups
            For Each name In award.Skip(1)
                g.Current.Groups.Add(New clGroups.clGroup With {.Name = name})
            Next
            awards.Add(award(0), g)
        Next
        Using f As New frmBulkImportPayGroupSelect(True, New SortedList(Of String, SortedList(Of String, Core.StaffListItem)), awards, New SortedList(Of String, String), New List(Of String))
            Member(f, "frmChangeStaffPayGroup_Load")
            Assert.Equal({"", "Casual"}, CType(Member(f, "cbPayGroups"), ComboBox).Items.Cast(Of String))
        End Using
    End Sub

    ''' <summary>Bulk import's pay group dialog opened with the non-API staff list (FullStaffDetails) lists a member without a pay group, and OK sets the group chosen for the row on the member.</summary>
    <Fact>
    Public Sub BulkImportPayGroupChosenIsSetOnANonApiMember()
        _comodFiles.GarviDex = New clGarviDexSettings
        _comodFiles.GarviDex.Sites.Add(New clGarviDexSettings.clSite With {.SiteName = Cafe})
        Dim ann As New frmBulkImport_API.FullStaffDetails(New clStaff.Entry With {.ExternalPayrollCode = "E100", .FirstName = "Ann", .Surname = "Lee"}, Nothing)
        Dim staff As New SortedList(Of String, SortedList(Of String, frmBulkImport_API.FullStaffDetails)) From {{Cafe, New SortedList(Of String, frmBulkImport_API.FullStaffDetails) From {{"E100 Ann Lee", ann}}}}
        Using f As New frmBulkImportPayGroupSelect(True, staff, New SortedList(Of String, clGroups), New SortedList(Of String, String) From {{Cafe, ""}}, New List(Of String))
            Member(f, "frmChangeStaffPayGroup_Load")
            Dim grid = CType(Member(f, "grdStaff"), C1.Win.C1FlexGrid.C1FlexGrid)
            Assert.Equal(2, grid.Rows.Count)
            grid.Rows(1).Item("PayGroup") = "Casual"
            Member(f, "btnOK_Click")
        End Using
        Assert.Equal("Casual", ann.Staff.PayGroup)
    End Sub

    ''' <summary>Bulk import's pay group dialog: the fixed hours entered for a member keyed as the staff file read keys them (frmBulkImport_API.ReadStaffListFile) are set at OK.</summary>
    <Fact>
    Public Sub BulkImportFixedHoursAreSetOnAMemberReadFromTheStaffFile()
        _comodFiles.GarviDex = New clGarviDexSettings
        _comodFiles.GarviDex.Sites.Add(New clGarviDexSettings.clSite With {.SiteName = Cafe})
        Dim ann As New Core.StaffListItem With {.ExternalPayrollCode = "E100", .FirstName = "Ann", .Surname = "Lee", .PayGroup = "Salaried"}
        Dim staff As New SortedList(Of String, SortedList(Of String, Core.StaffListItem)) From {{Cafe, New SortedList(Of String, Core.StaffListItem) From {{"E100" & ChrW(61548) & "Ann" & ChrW(61548) & "Lee", ann}}}}
        Using f As New frmBulkImportPayGroupSelect(False, staff, New SortedList(Of String, clGroups), New SortedList(Of String, String) From {{Cafe, ""}}, New List(Of String) From {"Salaried"})
            Member(f, "frmChangeStaffPayGroup_Load")
            CType(Member(f, "grdStaff"), C1.Win.C1FlexGrid.C1FlexGrid).Rows(1).Item("Fixed Hours") = 38.0
            Member(f, "btnOK_Click")
        End Using
        Assert.Equal(38.0F, ann.FixedHours)
    End Sub

    ''' <summary>Bulk staff import's list of ticked rows (frmBulkImport_API.AddToImportStaff) takes a ticked member under the row's site.</summary>
    <Fact>
    Public Sub BulkImportListsATickedRowUnderItsSite()
        _comodFiles.GarviDex = New clGarviDexSettings
        Using f As New frmBulkImport_API
            Dim rows = CType(Member(f, "lvwStaff"), ListView)
            rows.Columns.Clear()
            For Each heading In {"Name", "PrimarySite", "External Payroll Code"}
                rows.Columns.Add(heading)
            Next
            rows.Items.Add(New ListViewItem({"Ann Lee", Cafe, "E100"}) With {.Tag = Cafe, .Checked = True})
            Dim ticked As New SortedList(Of String, List(Of String))
            f.AddToImportStaff(ticked)
            Assert.Equal(1, ticked(Cafe).Count)
        End Using
    End Sub

    ''' <summary>Staff import's delete list (frmImportDelete_API): a ticked employee at several sites, listed as MULTIPLE, is taken for a site whose staff list holds them.</summary>
    <Fact>
    Public Sub ImportDeleteTakesATickedEmployeeListedAtSeveralSites()
        _comodFiles.GarviDex = New clGarviDexSettings
        Dim ann As New Core.StaffListItem With {.FirstName = "Ann", .Surname = "Lee", .ExternalPayrollCode = "E100"}
        Dim staff As New Core.StaffList
        staff.Items.Add(ann)
        Dim gone As New List(Of frmImportDelete_API.delInfo) From {New frmImportDelete_API.delInfo(-1, New Date(2025, 3, 3), "E100", "Lee", "Ann", "Casual", ann.Code)}
        Using f As New frmImportDelete_API(gone, modEnums.enmPayrollFormat.TABS)
            Dim rows = CType(Member(f, "DeleteIndex", Cafe, staff), List(Of String()))
            Assert.Equal({"MULTIPLE", "E100", "Lee", "Ann", ann.Code}, rows.Select(Function(r) {r(0), r(1), r(2), r(3), r(5)}).Single)
        End Using
    End Sub

    ''' <summary>Payroll-file staff import (frmImportMeridianStaff_API): a new start at a site paid through a main site loads the main site's pay group batch.</summary>
    <Fact>
    Public Sub ImportedNewStartAtASiteWithAMainPayrollSiteLoadsTheMainSitesPayGroups()
        Dim batches = _comodFiles.Batches, groups = _comodFiles.Groups
        ' The staff write locks the form by control names read through hidden text; with the waiting overlay up it leaves the form alone.
        Dim overlay = GetType(clStaff).Assembly.GetType("AppSettings.ControlHelpers", True).GetField("_overlayShown", All)
        overlay.SetValue(Nothing, True)
        Try
            WithApi(Sub(api)
                        Settings(api)
                        _comodFiles.GarviDex.UsePayGroupBatches = True
                        _comodFiles.GarviDex.PortalURL = "http://127.0.0.1:1"
                        modSportal.WhichSportalServer = "http://127.0.0.1:1"
                        _comodFiles.GarviDex.Sites.Add(New clGarviDexSettings.clSite With {.SiteName = Cafe, .PayGroupBatch = "Main"})
                        _comodFiles.GarviDex.Sites.Add(New clGarviDexSettings.clSite With {.SiteName = "harbourbar", .PayGroupBatch = "Bar", .SeparatePayrollForMainSite = Cafe})
                        _comodFiles.Batches = New clBatches
                        For Each batch In {"Main", "Bar"}
                            Dim g As New clGroups
                            g.Current.Groups.Add(New clGroups.clGroup With {.Name = batch & " casual"})
                            _comodFiles.Batches.Add(batch, g)
                        Next
                        Using f As New frmImportMeridianStaff_API(False, New clGarviDexSettings With {.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_MERIDIAN}, New clGlobalSettings)
                            GetType(frmImportMeridianStaff_API).GetField("_selectedPayGroup", All).SetValue(f, New clGroups.clPayGroup)
                            Dim row = Enumerable.Repeat("", 16).ToArray
                            row(0) = "-" : row(3) = "Lee" : row(4) = "Ann" : row(6) = "20" : row(12) = "harbourbar"
                            Assert.True(CBool(Member(f, "AddStaffMember_NewTABS", New Core.StaffList, New Core.StaffList, "harbourbar", New List(Of String()) From {row}, 0, 0, New List(Of frmImportDelete_API.delInfo), "")))
                        End Using
                        Assert.Equal("Main casual", _comodFiles.Groups.Current.Groups(0).Name)
                    End Sub)
        Finally
            overlay.SetValue(Nothing, False)
            _comodFiles.Batches = batches
            _comodFiles.Groups = groups
        End Try
    End Sub

End Class

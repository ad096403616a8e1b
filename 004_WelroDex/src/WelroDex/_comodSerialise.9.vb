' Filters a payroll timesheet by each staff member's sites before sending it back to the server,
' and unlocks a site's timesheet by connecting to whichever site holds its payroll. It also reads
' and writes user settings, site settings, departments and pay details, converting them into the
' module-level GlobalSettings, SiteSettings, Colours, Depts, PayLevels, PayLevelAutoAdjust and
' Qualification values. ReadSiteSettings and ReadDepartments take one of three paths: the locally
' saved settings file, a server read, or reconciling the already loaded globals against GarviDex.
' The reconciling path of ReadDepartments reads SiteSettings.UseLinkedRoles, so SiteSettings must
' be loaded before it runs.
Imports WelroDex.Cloud.Session

Imports ObsaTo.Core

Namespace WelroDex
Partial Public Module _comodSerialise

    ''' <summary>
    ''' Edits the caller's Timesheet in place by dropping every shift of staff who should not be
    ''' paid from the current site, then returns whatever Replace reports for saving the result as
    ''' the PAYROLL timesheet.
    ''' </summary>
    Public Function CentralisedCreateAndUploadPayFileFromMainTsh_API(Form As Form, SubSites As List(Of String), stfUse As StaffList, ByRef Timesheet As Timesheet, MainSiteIndex As Integer, CurrentSiteIndex As Integer, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim CollatedTimesheetRows = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(Timesheet)
        ' Each collated row is visited once, from the last key to the first, and each removal acts
        ' on Timesheet's day shifts rather than on this collection.
        For lCount As Integer = CollatedTimesheetRows.Keys.Count - 1 To 0 Step -1
            Dim CollRow = CollatedTimesheetRows(CollatedTimesheetRows.Keys(lCount))

            ' Non-payroll entries are dropped only when a sub-site is being processed; at the main
            ' site they go on to the staff checks below like any other row.
            If CollRow.IsNonPayrollEntry(stfUse) AndAlso Not CurrentSiteIndex = MainSiteIndex Then
                RemoveStaffShifts(Timesheet, CollRow.StaffCode)
            Else
                Dim stfIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stfUse, CollRow.StaffCode, True)
                If stfIndex = -1 Then
                    'Row has a duplicate StaffCode and we need to ignore it
                    RemoveStaffShifts(Timesheet, CollRow.StaffCode)

                ElseIf stfUse.Items(stfIndex).Sites.Count = 0 OrElse Not stfUse.Items(stfIndex).Sites.Contains(GarviDex.Sites(CurrentSiteIndex).SiteName) Then
                    'Staff member doesn't have a site nominated which is usually a programming/DEBUG type issue
                    RemoveStaffShifts(Timesheet, CollRow.StaffCode)

                ElseIf MainSiteIndex = CurrentSiteIndex Then
                    'Confirm that person is not in any of the subsites
                    'If so, remove them from the timesheet
                    For SubSite As Integer = 0 To SubSites.Count - 1
                        ' At the main site, one matching sub-site is enough to drop the person, so
                        ' the loop stops at the first match.
                        If stfUse.Items(stfIndex).Sites.Contains(SubSites(SubSite)) Then
                            RemoveStaffShifts(Timesheet, CollRow.StaffCode)
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        ' The file is stored under the current site's name, even when the index is a sub-site.
        Return TimesheetUtilsv2_0.modAPITimesheetv2_0.Replace(Form, GarviDex.Sites(CurrentSiteIndex).SiteName, TimesheetType.PAYROLL, Timesheet, ReEnableControlsOnSuccess)
    End Function

    ''' <summary>
    ''' Removes every shift with this StaffCode on every day. Shifts are walked backwards so
    ''' RemoveAt never moves an unvisited shift: for [A,B,A] and code A, index 2 goes, B at index 1
    ''' stays, index 0 goes, leaving [B]; a forward walk would skip the shift after each removal.
    ''' </summary>
    Private Sub RemoveStaffShifts(ByRef Timesheet As Timesheet, StaffCode As String)
        For Day As Integer = 0 To Timesheet.Days.Items.Count - 1
            Dim tshDay = Timesheet.Days(Timesheet.Days.Items.Keys(Day))
            For Shift As Integer = tshDay.Shifts.Count - 1 To 0 Step -1
                If tshDay.Shifts(Shift).StaffCode = StaffCode Then
                    tshDay.Shifts.RemoveAt(Shift)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns False only when SiteName is not a known site; otherwise it connects to the site
    ''' holding payroll and returns True, since ConnectToSite's outcome is not checked.
    ''' </summary>
    Public Function CentralisedUnlockTimesheetFile(Form As Form, SiteName As String, StartDate As Date, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean
        CentralisedUnlockTimesheetFile = False

        Dim ThisSiteIndex As Integer = GarviDex.Sites.IndexOf(SiteName)
        Dim SiteIndexWithPayroll As Integer = ThisSiteIndex
        If Not ThisSiteIndex = -1 Then
            ' A non-empty SeparatePayrollForMainSite names the site whose index is used for the
            ' connection; if that name is not found, SiteIndexWithPayroll keeps the original site.
            If Not GarviDex.Sites(ThisSiteIndex).SeparatePayrollForMainSite = "" Then
                'Remove lock from sub-site
                ThisSiteIndex = GarviDex.Sites.IndexOf(GarviDex.Sites(ThisSiteIndex).SeparatePayrollForMainSite)
                If Not ThisSiteIndex = -1 Then
                    SiteIndexWithPayroll = ThisSiteIndex
                End If
            End If
        Else
            Exit Function
        End If

        Dim Site As clGarviDexSettings.clSite = GarviDex.Sites(SiteIndexWithPayroll)
        ' The server address and the path lookup key are both built from the site's server plus
        ' string resource 210402, with the site name and password passed alongside.
        StartupHelpers.StartupTasks.ConnectToSite(Form, Site.Server & CStr(GetStringResource(210402)), CStr(GetPathByKeys(Paths, Site.Server & StringTable.StringTable.GetMessageText(210402), Site.SiteName)), Site.SiteName, Site.Password, False)

        Call StartupHelpers.StartupTasks.ShowNoMainSite(Form, ReEnableControlsOnSuccess, False)

        Return (True)
    End Function

    ''' <summary>
    ''' Reads the original and editable copies of the settings; when the read fails it returns False
    ''' before any global is touched, otherwise the globals are rebuilt from the editable copy.
    ''' </summary>
    Public Function ReadUserSettingsAPI2_0(Form As Form, SiteName As String, ByRef outOrigUserSettings As UserSettings, ByRef outUserSettingsToChange As UserSettings, ReEnableControlsOnSuccess As Boolean, IgnoreWhenCentralEDitDepartments As Boolean) As Boolean
        ReadUserSettingsAPI2_0 = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Form, SiteName, outOrigUserSettings, outUserSettingsToChange, ReEnableControlsOnSuccess, False)

        If ReadUserSettingsAPI2_0 = False Then Exit Function

        If IgnoreWhenCentralEDitDepartments Then

        Else
            Dim lMappings As Mappings = Nothing

            ' Mappings are needed only to build GlobalSettings, and the result of this read is not
            ' checked.
            Call MappingUtilsv2_0.modAPIMappingsv2_0.Read(Form, SiteName, Nothing, lMappings, ReEnableControlsOnSuccess, False)

            GlobalSettings = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclGlobalSettingsForPrinting(outUserSettingsToChange, lMappings, UsingXero(False))
        End If

        ' Colours is replaced before ApplyPastelColours is called, and Depts is rebuilt last from
        ' the same editable copy.
        SiteSettings = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(outUserSettingsToChange)
        Colours = CType(ConvertColoursForPrinting(outUserSettingsToChange), clColours)
        Call ApplyPastelColours()
        Depts = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclDepartmentsForPrinting(outUserSettingsToChange)
    End Function

    ''' <summary>
    ''' Writes the changes, then rebuilds the same globals as ReadUserSettingsAPI2_0 from
    ''' ChangedUserSettings. Write's result is not checked, so the globals are refreshed either way.
    ''' </summary>
    Public Sub WriteUserSettingsAPI2_0(Form As Form, SiteName As String, ByRef OrigUserSettings As UserSettings, ByRef ChangedUserSettings As UserSettings, ReEnableControlsOnSuccess As Boolean, IgnoreWhenCentralEDitDepartments As Boolean)
        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Form, SiteName, OrigUserSettings, ChangedUserSettings, ReEnableControlsOnSuccess)

        Dim lMappings As Mappings = Nothing
        If IgnoreWhenCentralEDitDepartments Then

        Else
            Call MappingUtilsv2_0.modAPIMappingsv2_0.Read(Form, SiteName, Nothing, lMappings, False, False)

            GlobalSettings = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclGlobalSettingsForPrinting(ChangedUserSettings, lMappings, UsingXero(False))
        End If

        SiteSettings = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(ChangedUserSettings)
        Colours = CType(ConvertColoursForPrinting(ChangedUserSettings), clColours)
        Call ApplyPastelColours()
        Depts = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclDepartmentsForPrinting(ChangedUserSettings)

    End Sub

    ''' <summary>
    ''' Returns the server read result when RefreshFromServer is set; every other path returns True,
    ''' because blnResult is never changed.
    ''' </summary>
    Public Function ReadSiteSettings(Form As Form, GetLock As Boolean, Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean
        Dim blnResult As Boolean = True

        ' GarviDex is created only for this local read and conversion. It is reset to Nothing so
        ' callers still see no site configuration loaded.
        If GarviDex Is Nothing AndAlso Not RefreshFromServer Then
            ' Without a saved settings file this path is skipped, and the code falls through to
            ' the checks below with GarviDex still Nothing.
            If UserSettingsStorage.UserSettingsFile.HasSavedSettings() Then
                GarviDex = New clGarviDexSettings()
                Dim outUserSettings As UserSettings = Nothing
                UserSettingsStorage.UserSettingsFile.Read(Form, outUserSettings)
                SiteSettings = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(outUserSettings)
                GarviDex = Nothing
                Return True
            End If
        End If

        ' modSession.Username is passed where the other Read calls pass a site name, and
        ' SiteSettings is replaced only if the read succeeds.
        If RefreshFromServer Then
            Dim outOrigUserSettings As UserSettings = Nothing
            Dim outUserSettingsToChange As UserSettings = Nothing
            ReadSiteSettings = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Form, modSession.Username, outOrigUserSettings, outUserSettingsToChange, ReEnableControlsOnSuccess, False)
            If ReadSiteSettings Then
                SiteSettings = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(outUserSettingsToChange)
            End If
            Exit Function
        End If

        ' A SiteSettings that is already loaded is kept as it stands; otherwise the saved file is
        ' used, if there is one, and allowance filtering is skipped for it.
        If Not SiteSettings Is Nothing Then
            'Take the as read values from the UserSettings read at startup
        ElseIf UserSettingsStorage.UserSettingsFile.HasSavedSettings() Then
            Dim outSavedUserSettings As UserSettings = Nothing
            UserSettingsStorage.UserSettingsFile.Read(Form, outSavedUserSettings)
            SiteSettings = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclSiteSettingsForPrinting(outSavedUserSettings)
            Return True
        End If

        If GarviDex Is Nothing Then Return blnResult
        ' At a centralised payroll bureau location the allowances are left unfiltered.
        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then Return blnResult

        ' Removes any allowance whose name matches a role of the pay group in effect now, after
        ' trimming and upper-casing both names: role " cook " matches allowance "Cook". The
        ' backward walk keeps RemoveAllowanceAt from skipping the next allowance.
        If Not Groups Is Nothing Then
            Dim PayGroup As clGroups.clPayGroup = CType(GetGroupForDate(Groups, Now), clGroups.clPayGroup)
            For lAllowance As Integer = SiteSettings.Allowances.Count - 1 To 0 Step -1
                For lRole As Integer = 0 To PayGroup.Roles.Count - 1
                    If CStr(ToUpperText(PayGroup.Roles(lRole).Name.Trim())) = CStr(ToUpperText(TrimText(SiteSettings.Allowances(lAllowance).Name))) Then
                        RemoveAllowanceAt(SiteSettings.Allowances, lAllowance)
                        Exit For
                    End If
                Next
            Next
        End If

        Return blnResult
    End Function

    ''' <summary>
    ''' Same three paths as ReadSiteSettings, except that the local file is read only when
    ''' IsRadEnabled, and the reconciling path rebuilds Depts from GarviDex.Departments.
    ''' </summary>
    Public Function ReadDepartments(Form As Form, GetLock As Boolean, Optional ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean
        Dim blnResult As Boolean = True

        ' The local copy is read only when IsRadEnabled. A temporary GarviDex is created only if
        ' none exists, then cleared again.
        If Not RefreshFromServer AndAlso IsRadEnabled() Then
            Dim blnClearGarviDex As Boolean = False
            If GarviDex Is Nothing Then
                blnClearGarviDex = True
                GarviDex = New clGarviDexSettings()
            End If
            Dim outUserSettings As UserSettings = Nothing
            UserSettingsStorage.UserSettingsFile.Read(Form, outUserSettings)
            Depts = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclDepartmentsForPrinting(outUserSettings)
            If blnClearGarviDex Then
                GarviDex = Nothing
            End If
            Return True
        End If

        If RefreshFromServer Then
            Dim outOrigUserSettings As UserSettings = Nothing
            Dim outUserSettingsToChange As UserSettings = Nothing
            ' Depts is replaced only when the server read succeeds, and the read's result is what
            ' the function returns.
            ReadDepartments = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Form, modSession.Username, outOrigUserSettings, outUserSettingsToChange, ReEnableControlsOnSuccess, False)
            If ReadDepartments Then
                Depts = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclDepartmentsForPrinting(outUserSettingsToChange)
            End If
            Exit Function
        End If

        If GarviDex Is Nothing Then Return blnResult
        ' Depts is rebuilt only when rostering is by department; in any other case the current
        ' Depts stays as it is.
        If Not GarviDex.DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT Then Return blnResult

        ' Saves each department's linked roles by name before ClearDepartments wipes them.
        ' SortedList.Add throws on a duplicate key, so two departments with the same name would
        ' raise an exception here.
        Dim DeptLinkedRoles As New SortedList(Of String, List(Of String))
        If SiteSettings.UseLinkedRoles Then
            For lDept As Integer = 0 To Depts.Items.Count - 1
                Dim DeptName As String = Depts.Items(lDept).Name
                Dim Roles As New List(Of String)
                If Depts.Items(lDept).LinkedRoles.Count > 0 Then
                    Roles = Clone(Of List(Of String))(Depts.Items(lDept).LinkedRoles)
                End If
                DeptLinkedRoles.Add(DeptName, Roles)
            Next
        End If

        ' Depts is rebuilt in GarviDex order, so departments removed from GarviDex disappear and
        ' new ones start with no linked roles.
        Depts.Use = True
        ClearDepartments(Depts.Items)
        For lDept As Integer = 0 To GarviDex.Departments.Count - 1
            AddDepartment(Depts, GarviDex.Departments(lDept).Name, GarviDex.Departments(lDept).MYOBJob, GarviDex.Departments(lDept).ParallelMYOBJob, GarviDex.Departments(lDept).GPSx, GarviDex.Departments(lDept).GPSy, GarviDex.Departments(lDept).Ratio, GarviDex.Departments(lDept).MaxHours)
            ' Depts.Items.Count - 1 is the department just added. Only departments still listed in
            ' GarviDex get their roles back.
            If SiteSettings.UseLinkedRoles AndAlso DeptLinkedRoles.ContainsKey(Depts.Items(Depts.Items.Count - 1).Name) Then
                Depts.Items(Depts.Items.Count - 1).LinkedRoles = DeptLinkedRoles(Depts.Items(Depts.Items.Count - 1).Name)
            End If
        Next

        Return blnResult
    End Function

    ''' <summary>
    ''' Returns the Read result, but unlike ReadUserSettingsAPI2_0 it converts PayLevels,
    ''' PayLevelAutoAdjust and Qualification even when that read fails.
    ''' </summary>
    Public Function ReadPayDetailsAPI2_0(Form As Form, SiteName As String, ByRef outOrigPayDetails As PayDetails, ByRef outPayDetailsToChange As PayDetails, ReEnableControlsOnSuccess As Boolean) As Boolean
        ReadPayDetailsAPI2_0 = PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Read(Form, SiteName, outOrigPayDetails, outPayDetailsToChange, ReEnableControlsOnSuccess, False)

        PayLevels = PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.ConvertToclPayLevelsForPrinting(outPayDetailsToChange)
        PayLevelAutoAdjust = CType(ConvertQualificationsForPrinting(outPayDetailsToChange), clQualifications)
        Qualification = CType(ConvertQualificationForPrinting(outPayDetailsToChange), clQualification)
    End Function

End Module
End Namespace

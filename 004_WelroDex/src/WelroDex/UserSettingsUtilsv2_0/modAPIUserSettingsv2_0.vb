#If Not mainwinconfig Then
Imports System.ServiceModel
Imports WelroDex.API2_1_UserSetup
Imports ObsaTo.Core
Imports ObsaTo
Imports MemCompressor

Namespace WelroDex.UserSettingsUtilsv2_0
#Else
Namespace WelroDex.UserSettingsUtilsv2_0
#End If
Partial Public Module modAPIUserSettingsv2_0

#If Not mainwinconfig Then
#Region "Get User Settings"
    Private Function LoadUserSettings(ByVal updatePercentage As _comodLockForm.delUpdatePercentage, ByVal state As SettingsExportState) As ProcessResult
        Dim result As New ProcessResult
        result.IsEnabled = state.Core.GetUserSettings(state.Name, result.CurrentSettings, result.PreviousSettings, result.Title)

        Return result
    End Function

    Private Function LoadUserSettingsByKey(ByVal updatePercentage As _comodLockForm.delUpdatePercentage, ByVal request As ProcessResult) As ProcessResult
        Dim result As New ProcessResult
        result.IsEnabled = request.Core.GetUserSettings(request.Names, request.Lines, result.UserSettingsList, result.Notes, result.Title)

        Return result
    End Function

    Private Function LoadUserSettingsAndMappings(ByVal updatePercentage As _comodLockForm.delUpdatePercentage, ByVal state As SettingsExportState) As ProcessResult
        Dim result As New ProcessResult
        result.IsEnabled = state.Core.GetUserSettingsAndMappings(state.Name, result.CurrentSettings, result.PreviousSettings, result.Mappings, result.Title)

        Return result
    End Function
#End Region

#Region "Update User Settings"

    Private Function SaveUserSettings(ByVal updatePercentage As _comodLockForm.delUpdatePercentage, ByVal state As SettingsExportState) As SettingsExportState
        Dim result As New SettingsExportState
        result.IsActive = state.Core.UpdateUserSettings(GetAuditDescription(), state.Name, state.Settings, state.OtherSettings, result.Values, result.Path)
        Return result
    End Function
#End Region
#End If

#Region "User Settings Accessors"
    Public Function GetPassword(ByVal userSettings As UserSettings) As String
        Return userSettings.DB.Auth.Password
    End Function

    Public Function GetPassword2(ByVal userSettings As UserSettings) As String
        Return userSettings.DB.Auth.Password2
    End Function

    Public Function GetPOSPassword(ByVal userSettings As UserSettings) As String
        Return userSettings.POS.Password
    End Function
#End Region

#Region "Convert from/to clDepartments class"
    Public Function ConvertToclDepartmentsForPrinting(ByVal UserSettings As UserSettings) As clDepartments
        Dim newDepts As New clDepartments
        Dim Depts As Departments = UserSettings.Departments
        newDepts.Use = Depts.Use
        newDepts.CentralControl = Depts.ControlledBy = DeptsControlledBy.CENTRAL

        Dim UseStr As String = MultilingualResources.strUse
        Dim UseIndexStr As String = MultilingualResources.strDisplayIndex
        Dim dt As New DataTable
        Dim i As Integer
        Dim ii As Integer
        Dim kStr As String
        dt.Columns.Add(UseStr)
        dt.Columns.Add(UseIndexStr, GetType(Integer)).DefaultValue = 0
        For i = 0 To Depts.Items.Count - 1
            kStr = Depts.Items.Keys(i)
            Dim dr As DataRow = dt.NewRow()
            dr(UseStr) = kStr
            dr(UseIndexStr) = Depts.Items(kStr).DisplayIndex
            dt.Rows.Add(dr)
        Next

        'sort dt by DisplayIndex
        Dim dv As New DataView(dt)
        dv.Sort = UseIndexStr
        dt = dv.ToTable

        Dim kStrI As Integer
        For kStrI = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(kStrI)
            Dim kStr2 As String = dr.Item(UseStr).ToString
            Dim Item As New clGarviDexSettings.clDepartment
            Item.Name = kStr2
            Item.Ratio = Depts.Items(kStr2).Ratio
            Item.MYOBJob = Depts.Items(kStr2).MYOBJob
            Item.ParallelMYOBJob = Depts.Items(kStr2).ParallelJobCode
            For ii = 0 To Depts.Items(kStr2).LinkedRoles.Count - 1
                Item.LinkedRoles.Add(Depts.Items(kStr2).LinkedRoles(ii))
            Next
            Item.GPSx = Depts.Items(kStr2).GPSx
            Item.GPSy = Depts.Items(kStr2).GPSy
            Item.MaxHours = Depts.Items(kStr2).MaxHours
            newDepts.Items.Add(Item)
        Next
        Depts = Nothing
        Return newDepts
    End Function
    Public Function ConvertToclDepartmentsForPrinting(ByVal UserSettingsDepartments As Departments) As clGarviDexSettings.clDepartments
        Dim newDepts As New clGarviDexSettings.clDepartments
        If UserSettingsDepartments Is Nothing Then
            Return newDepts
        End If
        Dim Depts As Departments = UserSettingsDepartments

        Dim UseStr As String = MultilingualResources.strUse
        Dim UseIndexStr As String = MultilingualResources.strDisplayIndex
        Dim dt As New DataTable
        Dim i As Integer
        Dim ii As Integer
        Dim kStr As String
        dt.Columns.Add(UseStr)
        dt.Columns.Add(UseIndexStr, GetType(Integer)).DefaultValue = 0
        For i = 0 To Depts.Items.Count - 1
            kStr = Depts.Items.Keys(i)
            Dim dr As DataRow = dt.NewRow()
            dr(UseStr) = kStr
            dr(UseIndexStr) = Depts.Items(kStr).DisplayIndex
            dt.Rows.Add(dr)
        Next

        'sort dt by DisplayIndex
        Dim dv As New DataView(dt)
        dv.Sort = UseIndexStr
        dt = dv.ToTable

        Dim kStrI As Integer
        For kStrI = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(kStrI)
            Dim kStr2 As String = dr.Item(UseStr).ToString
            Dim Item As New clGarviDexSettings.clDepartment
            Item.Name = kStr2
            Item.Ratio = Depts.Items(kStr2).Ratio
            Item.MYOBJob = Depts.Items(kStr2).MYOBJob
            Item.ParallelMYOBJob = Depts.Items(kStr2).ParallelJobCode
            For ii = 0 To Depts.Items(kStr2).LinkedRoles.Count - 1
                Item.LinkedRoles.Add(Depts.Items(kStr2).LinkedRoles(ii))
            Next
            Item.GPSx = Depts.Items(kStr2).GPSx
            Item.GPSy = Depts.Items(kStr2).GPSy
            Item.MaxHours = Depts.Items(kStr2).MaxHours
            newDepts.Add(Item)
        Next

        Depts = Nothing
        Return newDepts
    End Function

    Public Sub ConvertFromclDepartments(ByRef IntoUserSettings As UserSettings, Depts As clDepartments)
        Dim UserSettingsDepartments As Departments = IntoUserSettings.Departments


        UserSettingsDepartments.Use = Depts.Use

        If Depts.CentralControl Then
            UserSettingsDepartments.ControlledBy = DeptsControlledBy.CENTRAL
        ElseIf UserSettingsDepartments.ControlledBy = DeptsControlledBy.CENTRAL Then
            UserSettingsDepartments.ControlledBy = Nothing
        End If

        UserSettingsDepartments.Items.Clear()
        Dim i As Integer
        For i = 0 To Depts.Items.Count - 1

            Dim D As Department = UserSettingsDepartments.Items(Depts.Items(i).Name)

            D.Ratio = Depts.Items(i).Ratio
            D.MYOBJob = Depts.Items(i).MYOBJob
            D.ParallelJobCode = Depts.Items(i).ParallelMYOBJob

            Dim ii As Integer
            For ii = 0 To Depts.Items(i).LinkedRoles.Count - 1
                D.LinkedRoles.Add(Depts.Items(i).LinkedRoles(ii))
            Next

            D.GPSx = Depts.Items(i).GPSx
            D.GPSy = Depts.Items(i).GPSy
            D.MaxHours = Depts.Items(i).MaxHours
            D.DisplayIndex = i + 1
            D = Nothing
        Next

        UserSettingsDepartments = Nothing
    End Sub

    Public Sub ConvertFromclGlobalRosterSettings(ByRef IntoUserSettings As UserSettings, ByVal GlobalRosterSettings As clGlobalSettings.clRoster)
        With IntoUserSettings.Roster
            .UseCloseOrReqd = GlobalRosterSettings.AllowRosterUntilCloseOrRequired
            .Print.AlwaysPrintAllStaff = GlobalRosterSettings.AlwaysPrintAllStaff
            .Print.Breaks = CType(GlobalRosterSettings.BreakPrint, BreakPrinting)
            .CustomDeptOrder = GlobalRosterSettings.CustomDeptOrder
            .Print.Header.Set = GlobalRosterSettings.CustomHeader
            .Print.Header.Value = GlobalRosterSettings.CustomHeaderText
            .Print.DayByDayDetailed = GlobalRosterSettings.DayByDayDetailed
            .Print.NoPrintUnassignedShifts = GlobalRosterSettings.DoNotPrintUnassignedShiftsOnRoster
            .EnableAlertForMaxSplitHours = GlobalRosterSettings.EnableAlertForMaxSplitHours
            .EnableAlertForMaxDeptHours = GlobalRosterSettings.EnableAlertForMaxDeptHours
            .EnableBudgetDollarCheck = GlobalRosterSettings.EnableBudgetDollarCheck
            .EnableBudgetDollarCheckByDept = GlobalRosterSettings.EnableBudgetDollarCheckByDepartment
            .EnableManualTime = GlobalRosterSettings.EnableManualTime
            .UseSearchContextMenu = GlobalRosterSettings.EnableSearchingContextMenu
            .ExtendNotes = GlobalRosterSettings.ExtendNotes
            .MaxSplitMinutes = GlobalRosterSettings.MaxSplitMinutes
            .NoSalaryCost = GlobalRosterSettings.NoSalaryCost
            .PcntBudgetLoading = GlobalRosterSettings.PercentageBudgetLoading
            .Print.AllDeptsIfShiftMatches = GlobalRosterSettings.PrintAllDepartmentsIfShiftMatches
            .Print.BreaksInsteadOfDepts = GlobalRosterSettings.PrintBreaksInsteadOfDepts
            .Print.DailyCount = GlobalRosterSettings.PrintDailyCount
            .Print.RosterByDay = GlobalRosterSettings.PrintRosterByDay
            .Print.Footer.Set = GlobalRosterSettings.PrintTextAtBottom
            .Print.OnlyPrintDaysWithShifts = GlobalRosterSettings.OnlyPrintDaysWithShifts
            .SepNotesByDept = GlobalRosterSettings.SepNotesByDept
            .Print.Sort = CType(GlobalRosterSettings.SortPrintedRoster, RosterSortOption)
            .SpreadAmtAcrossBudgets = GlobalRosterSettings.SpreadAmountAcrossBudgets
            .Print.Footer.Value = GlobalRosterSettings.TextToPrintAtBottom
            .UseDailyNotes = GlobalRosterSettings.UseDailyNotes
            .UseGradient = GlobalRosterSettings.UseGradient
            .WholeDayLeaveAction = CType(GlobalRosterSettings.WholeDay_Leave_Request_RosterLeaveAction, LeaveBehaviourIntoRoster)
            .EmailRosterChanges.Set = GlobalRosterSettings.EmailOnRosterChanges
            .EmailRosterChanges.Value = GlobalRosterSettings.RosterChangeEmails
            .Print.FooterPerEmp.Set = GlobalRosterSettings.EnableRosterByEmployeeFooter
            .Print.FooterPerEmp.Value = GlobalRosterSettings.RosterByEmployeeFooterText
            .EmailRosterChanges.Set = GlobalRosterSettings.EmailOnRosterChanges
            .EmailRosterChanges.Value = GlobalRosterSettings.RosterChangeEmails
            .UseQuals = GlobalRosterSettings.UseQualifications
            .MultiDepts = GlobalRosterSettings.MultiDepts
            .Publish = CType(GlobalRosterSettings.Publish, RosterPublishOption)
            .AllowDailyNotes = GlobalRosterSettings.AllowDailyNote
            .EnableDefaultPHRole.Set = GlobalRosterSettings.EnableDefaultPHRole
            .EnableDefaultPHRole.Value = GlobalRosterSettings.DefaultPHRole
        End With
    End Sub

#End Region

    Friend Function GetMessageById(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Function GetMyobAdvancedClientId(ByVal MYOBAdvanced As DBMYOBAdvanced) As String
        Return Global.WelroDex.MappingUtilsv2_0.modAPIMappingsv2_0.GetMYOBAdvancedClientId(MYOBAdvanced)
    End Function

    Friend Function GetMyobAdvancedClientSecret(ByVal MYOBAdvanced As DBMYOBAdvanced) As String
        Return Global.WelroDex.MappingUtilsv2_0.modAPIMappingsv2_0.GetMYOBAdvancedClientSecret(MYOBAdvanced)
    End Function

    Friend Function GetAllowAvailability(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).AllowAvailability
    End Function

    Friend Function GetAllowBackDatedLeave(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).AllowBackDatedLeave
    End Function

    Friend Function GetAllowLeaveIntoFinRoster(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).AllowLeaveRequestsIntoFinalisedRoster
    End Function

    Friend Function GetAllowLeaveIntoPublishedRoster(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).AllowLeaveRequestsIntoPublishedRoster
    End Function

    Friend Function GetAllowBlankLocOnManualClock(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).AllowBlankLocOnManualClock
    End Function

    Friend Function GetAllowMobileClockNotesOnDesktop(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).AllowMobileClockNotesOnDesktop
    End Function

    Friend Function GetAllowViewCompleteRoster(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).AllowViewCompleteRoster
    End Function

    Friend Function GetAllowViewingOfUnpublishedRoster(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).AllowViewingOfUnpublishedRoster
    End Function

    Friend Function GetButtonTextForMobileClockNotesOnDesktop(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).ButtonTextForMobileClockNotesOnDesktop
    End Function

    Friend Function GetCredentials(ByVal target As Object) As Object
        Return DirectCast(target, POSSalesSettings).Credentials
    End Function

    Friend Function GetDoNotAllowManualClockin(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).DoNotAllowManualClockin
    End Function

    Friend Function GetEmailStaffNotesToEmployer(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).EmailStaffNotesToEmployer
    End Function

    Friend Function GetEmailStaffOnLeaveChanges(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).EmailStaffOnLeaveChanges
    End Function

    Friend Function GetEnablePubchange(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).EnablePubchange
    End Function

    Friend Function GetFixedTextForMobileClockNotesOnDesktop(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).FixedTextForMobileClockNotesOnDesktop
    End Function

    Friend Function GetGpsAccuracyLow(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).GPSAccuracyLow
    End Function

    Friend Function GetLateClockSettingsJson(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).LateClockSettingsJSON
    End Function

    Friend Function GetLeaveBookingEnabled(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).LeaveBookingEnabled
    End Function

    Friend Function GetManPortAccess(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).ManPortAccess
    End Function

    Friend Function GetMaxLeaveCountForDay(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).MaxleaveCountForDay
    End Function

    Friend Function GetPubChangeFooter(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).PubChangeFooter
    End Function

    Friend Function GetRosterEnabled(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).RosterEnabled
    End Function

    Friend Function GetRosterPrintSurnameFirst(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).RosterPrintSurnameFirst
    End Function

    Friend Function GetSendEmailOnPubchange(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).SendEmailOnPubchange
    End Function

    Friend Function GetSiteEnabled(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).SiteEnabled
    End Function

    Friend Function GetSiteIsLive(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).SiteIsLive
    End Function

    Friend Function GetSiteTerminated(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).SiteTerminated
    End Function

    Friend Function GetSiteTimeOffsetId(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).SiteTimeOffsetID
    End Function

    Friend Function GetTreatFirstPubasPubchange(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).TreatFirstPubasPubchange
    End Function

    Friend Function GetUseDeptLevelEmailsForNotes(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).UseDeptLevelEmailsForNotes
    End Function

    Friend Sub SetPassword(ByVal target As Object, ByVal value As Object)
        DirectCast(target, POSSalesSettings.clPOSInterfaceCredentials).Password = DirectCast(value, String)
    End Sub

    Friend Sub SetServerName(ByVal target As Object, ByVal value As Object)
        DirectCast(target, POSSalesSettings).ServerName = DirectCast(value, String)
    End Sub

    Friend Sub SetStoreCode(ByVal target As Object, ByVal value As Object)
        DirectCast(target, POSSalesSettings).StoreCode = DirectCast(value, String)
    End Sub

    Friend Sub SetUsername(ByVal target As Object, ByVal value As Object)
        DirectCast(target, POSSalesSettings.clPOSInterfaceCredentials).Username = DirectCast(value, String)
    End Sub
End Module
End Namespace

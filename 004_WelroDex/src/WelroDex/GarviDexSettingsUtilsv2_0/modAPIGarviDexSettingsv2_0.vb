' Reads site settings through the API client and converts them between the API's GarviDexSettings
' shape and the local clGarviDexSettings class. Read, ReadWithDepartments and List each fill a
' SettingsRequest with the site name or names and the client from _comodMain.BridaToAPIv2_0. Each
' then hands a private worker function and that request to _comodLockForm.DoProcess and unpacks
' the SettingsRequest it gets back into ByRef outputs, showing a message box unless told to
' suppress it. ConvertToOldGarviDexFormat and ConvertToNewGarviDexFormat are field-by-field
' mirrors of each other and must change together. The last few functions derive a default
' split-break value and test business hours against midnight and a 24-hour span using clTime
' values.
Option Explicit On

Imports ObsaTo.Core

Namespace WelroDex.GarviDexSettingsUtilsv2_0
Public Module modAPIGarviDexSettingsv2_0

    ''' <summary>
    ''' One class serves as both the request and the reply of a worker call. Callers set only
    ''' SiteName or SiteNames, FieldNames and ApiClient, while each worker returns a new instance
    ''' holding only the result fields. As a result, the input values never appear in the object the
    ''' caller reads back.
    ''' </summary>
    Private Class SettingsRequest
        ''' <summary>
        ''' Result of a single-site read. It is set only when the worker's client call fills it, and
        ''' Read and ReadWithDepartments copy it out only when Success is True.
        ''' </summary>
        Public Settings As ObsaTo.Core.GarviDexSettings
        ''' <summary>
        ''' Result of List, one entry per returned site, copied to the caller only on success.
        ''' </summary>
        Public SettingsList As List(Of ObsaTo.Core.GarviDexSettings)
        Public Departments As ObsaTo.Core.Departments
        Public SiteName As String
        Public SiteNames As List(Of String)
        Public FieldNames As List(Of String)
        ''' <summary>
        ''' Extra messages from a list call. List reads their Count on every successful call, so a
        ''' successful reply must carry a list here, even if it is empty.
        ''' </summary>
        Public Messages As List(Of String)
        Public ErrorMessage As String
        ''' <summary>
        ''' The Boolean returned by the client call. The public readers branch on it, and never on
        ''' whether Settings or ErrorMessage was filled.
        ''' </summary>
        Public Success As Boolean
        ''' <summary>
        ''' The client the workers call. Every public reader sets it from _comodMain.BridaToAPIv2_0
        ''' just before calling DoProcess, so each call uses whatever client that member holds at
        ''' that moment.
        ''' </summary>
        Public ApiClient As ObsaTo.Core
    End Class

    ''' <summary>
    ''' The worker for Read is passed by AddressOf to DoProcess, so its parameter list must match
    ''' the delegate DoProcess expects. UpdatePercentage is part of that shape and is not used here.
    ''' Only SiteName and ApiClient are read from Params.
    ''' </summary>
    Private Function GetGarviDexSettings(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As SettingsRequest) As SettingsRequest
        Dim retVal As New SettingsRequest
        ' The client receives the site name together with the new result's Settings and
        ' ErrorMessage fields. Read later takes Settings from this object when Success is True, or
        ' ErrorMessage when it is False.
        retVal.Success = Params.ApiClient.GetGarviDexSettings(Params.SiteName, retVal.Settings, retVal.ErrorMessage)
        Return retVal
    End Function

    ''' <summary>
    ''' The worker for ReadWithDepartments has the same shape as GetGarviDexSettings, but it also
    ''' passes a Departments field to the client so that settings and departments come back from a
    ''' single call.
    ''' </summary>
    Private Function GetGarviDexSettingsAndDepartments(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As SettingsRequest) As SettingsRequest
        Dim retVal As New SettingsRequest
        retVal.Success = Params.ApiClient.GetGarviDexSettingsAndDepartments(Params.SiteName, retVal.Settings, retVal.Departments, retVal.ErrorMessage)
        Return retVal
    End Function

    ''' <summary>
    ''' The worker for List calls the client's list overload with SiteNames and FieldNames. It
    ''' passes SettingsList, Messages and ErrorMessage from the new result object, so the caller's
    ''' request object is never written to.
    ''' </summary>
    Private Function GetListOfGarviDexSettings(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As SettingsRequest) As SettingsRequest
        Dim retVal As New SettingsRequest
        retVal.Success = Params.ApiClient.GetGarviDexSettings(Params.SiteNames, Params.FieldNames, retVal.SettingsList, retVal.Messages, retVal.ErrorMessage)
        Return retVal
    End Function

    ''' <summary>
    ''' Builds a new clGarviDexSettings from the cloud settings plus departments. GarviDexSettings and
    ''' the nested objects read here (Flare, BusinessHours, SMS, Custom, PullClockTimes and the
    ''' lists) must not be Nothing, as each is read without a check.
    ''' </summary>
    Public Function ConvertToOldGarviDexFormat(GarviDexSettings As ObsaTo.Core.GarviDexSettings, Departments As ObsaTo.Core.Departments) As clGarviDexSettings
        ' NewLS is only a shorter name for the GarviDexSettings argument and refers to the same
        ' object. Nothing in the source is changed by this function.
        Dim NewLS As ObsaTo.Core.GarviDexSettings
        Dim OldGarviDexSettings As New clGarviDexSettings
        With OldGarviDexSettings
            NewLS = GarviDexSettings
            .AllowAssigningStaffToMultipleStores = NewLS.AllowAssigningStaffToMultipleStores
            ' Flare is rebuilt as a fresh clFlare and assigned whole, unlike BusinessHours below,
            ' which is written into the target's existing objects. The webhook members are spelled
            ' WebHook here and Webhook on the API type, so a rename on either side must be
            ' followed in both converters.
            Dim OldFlare As New clGarviDexSettings.clFlare
            OldFlare.AccountId = NewLS.Flare.AccountId
            OldFlare.APIKey = NewLS.Flare.APIKey
            OldFlare.WebHookSubscriptionId = NewLS.Flare.WebhookSubscriptionId
            OldFlare.WebHookComplete = NewLS.Flare.WebhookComplete
            .Flare = OldFlare
            .AllowCentralAccrualImport = NewLS.AllowCentralAccrualImport
            .AllowDuplicatePayrollCode = NewLS.AllowDuplicatePayrollCode
            .AllowEmailingClockTimesToStaff = NewLS.AllowEmailingClockTimesToStaff
            .AllowRosterUpdateAfterConfirmed = NewLS.AllowRosterUpdateAfterConfirmed
            .AllowSameNameAtDiffStore = NewLS.AllowSameNameAtDiffStore
            .AllowUnsubmit = NewLS.AllowUnsubmit
            .AllowZeroAltRates = NewLS.AllowZeroAltRates
            .APIKey = NewLS.APIKey
            .APISecret = NewLS.APISecret
            ' Items are appended to the new object's own Areas list in source order, so that list
            ' must already exist after construction. If it started non-empty, the source items
            ' would follow the existing ones.
            For intC As Integer = 0 To NewLS.Areas.Count - 1
                .Areas.Add(NewLS.Areas(intC))
            Next
            .AssignHrsToMainDept = NewLS.AssignHrsToMainDept
            .AssumeClockOffAfterHours = NewLS.AssumeClockOffAfterHours
            .PutEarlyClockInAtEndOfPrevDay = NewLS.PutEarlyClockInAtEndOfPrevDay
            ' Copied member by member into the target's own time objects, so EarlyClockInCutoff
            ' and the BusinessHours times must already exist on a new clGarviDexSettings.
            .EarlyClockInCutoff.Hour = NewLS.EarlyClockInCutoff.Hour
            .EarlyClockInCutoff.Minute = NewLS.EarlyClockInCutoff.Minute
            .BusinessHours.BlockLength = NewLS.BusinessHours.BlockLength
            .BusinessHours.ClockBeforeThisTimeIsClockOff.Hour = NewLS.BusinessHours.ClockBeforeThisTimeIsClockOff.Hour
            .BusinessHours.ClockBeforeThisTimeIsClockOff.Minute = NewLS.BusinessHours.ClockBeforeThisTimeIsClockOff.Minute
            .BusinessHours.Span.StartTime.Hour = NewLS.BusinessHours.Span.StartTime.Hour
            .BusinessHours.Span.StartTime.Minute = NewLS.BusinessHours.Span.StartTime.Minute
            .BusinessHours.Span.EndTime.Hour = NewLS.BusinessHours.Span.EndTime.Hour
            .BusinessHours.Span.EndTime.Minute = NewLS.BusinessHours.Span.EndTime.Minute
            .CentralisedPayrollBureau = NewLS.CentralisedPayrollBureau
            .CentralisedPayrollStartDate = NewLS.CentralisedPayrollStartDate
            .colourCodeButtons = NewLS.ColourCodeButtons
            .CombinedIRoster = NewLS.CombinedIRoster
            ' Same append pattern as Areas: the target CostCentres list must exist, and items keep
            ' their source order.
            For intC As Integer = 0 To NewLS.CostCentres.Count - 1
                .CostCentres.Add(NewLS.CostCentres(intC))
            Next
            .CreateTABSXML = NewLS.CreateTABSXML
            .CreateUnreallocTS = NewLS.CreateUnreallocTS
            ' The department option is chosen from who controls departments. For BRIDATO, the
            ' option is ROSTER_BY_DEPARTMENT and every department is copied whatever
            ' Departments.Use says. Otherwise the option is ALLOW_SETUP_AT_SITE and departments
            ' are copied only when Use is True. For example, with ControlledBy not BRIDATO, Use
            ' False and three items, the result has no departments.
            If Departments.ControlledBy = ObsaTo.Core.DeptsControlledBy.BRIDATO Then
                .DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT
                For intC As Integer = 0 To Departments.Items.Count - 1
                    ' Items is walked by index through its Keys collection and then looked up by
                    ' that key. The key, not any field on the item, becomes the department's Name.
                    Dim key As String = Departments.Items.Keys(intC)
                    Dim dept As New clGarviDexSettings.clDepartment
                    With Departments.Items(key)
                        For intR As Integer = 0 To .LinkedRoles.Count - 1
                            ' Each linked role is converted with CStr before it is stored, so the
                            ' target list holds strings whatever element type the source list
                            ' uses.
                            dept.LinkedRoles.Add(CStr(.LinkedRoles(intR)))
                        Next
                        dept.MYOBJob = .MYOBJob
                        ' ParallelJobCode on the API side maps to ParallelMYOBJob on the old side;
                        ' only the names differ.
                        dept.ParallelMYOBJob = .ParallelJobCode
                        dept.Name = key
                        dept.Ratio = .Ratio
                        dept.MaxHours = .MaxHours
                    End With
                    .Departments.Add(dept)
                Next
            Else
                .DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE
                ' This repeats the copy loop of the BRIDATO branch exactly. A change to how one
                ' department is built must be made in both loops.
                If Departments.Use Then
                    For intC As Integer = 0 To Departments.Items.Count - 1
                        Dim key As String = Departments.Items.Keys(intC)
                        Dim dept As New clGarviDexSettings.clDepartment
                        With Departments.Items(key)
                            For intR As Integer = 0 To .LinkedRoles.Count - 1
                                dept.LinkedRoles.Add(CStr(.LinkedRoles(intR)))
                            Next
                            dept.MYOBJob = .MYOBJob
                            dept.ParallelMYOBJob = .ParallelJobCode
                            dept.Name = key
                            dept.Ratio = .Ratio
                            dept.MaxHours = .MaxHours
                        End With
                        .Departments.Add(dept)
                    Next
                End If
            End If
            .EmailNonPayrollTS = NewLS.EmailNonPayrollTS
            .EmailPayrollWhenSubmitted = NewLS.EmailPayrollWhenSubmitted
            .EmailsForTSNonPayroll = NewLS.EmailsForTSNonPayroll
            .EnableCostCentres = NewLS.EnableCostCentres
            .EnableMobileApp = NewLS.EnableMobileApp
            .EndOfDayByDepartment = NewLS.EndOfDayByDepartment
            .ForceSalesByCostCentre = NewLS.ForceSalesByCostCentre
            .FortnightlyRoster = NewLS.FortnightlyRoster
            .FortnightlyTimesheet = NewLS.FortnightlyTimesheet
            .HideRateChangesOnTS = NewLS.HideRateChangesOnTS
            .InternetRosterIndexTitle = NewLS.InternetRosterIndexTitle
            .InternetRosterURL = NewLS.InternetRosterURL
            .IsDemo = NewLS.IsDemo
            .LateClockMessage = NewLS.LateClockMessage
            .LockEndOfDay = NewLS.LockEndOfDay
            .MeridianLocationsToIgnore = NewLS.MeridianLocationsToIgnore
            .OverrideMeridianRates = NewLS.OverrideMeridianRates
            .MapPayLevelsToMeridianPayClasses = NewLS.MapPayLevelsToMeridianPayClasses
            .MYOBByBatch = NewLS.MYOBByBatch
            .PayrollCodeOnTSCSV = NewLS.PayrollCodeOnTSCSV
            ' CType between two enum types keeps the underlying number, so the API PayrollFormat
            ' and enmPayrollFormat must list matching values for each format, or a setting
            ' silently changes meaning.
            .PayrollFormat = CType(NewLS.PayrollFormat, modEnums.enmPayrollFormat)
            .PortalURL = NewLS.PortalURL
            .PrintOtherDepts = NewLS.PrintOtherDepts
            ' The old property is spelled PrintSubSitesSeperatelty and the API one
            ' PrintSubSitesSeparately. Both converters rely on these exact names.
            .PrintSubSitesSeperatelty = NewLS.PrintSubSitesSeparately
            .RegLine1 = NewLS.RegLine1
            .RegLine2 = NewLS.RegLine2
            .RestartSoftwareAtTime = NewLS.RestartSoftwareAtTime
            .SeparatePubHolsByArea = NewLS.SeparatePubHolsByArea
            .SeparateSalesByDepartment = NewLS.SeparateSalesByDepartment
            .ShowCoverage = NewLS.ShowCoverage
            .ShowDepartmentsSeparatelyOnTimesheet = NewLS.ShowDepartmentsSeparatelyOnTimesheet
            .ShowPayrollCodeOnEndOfDay = NewLS.ShowPayrollCodeOnEndOfDay
            .ShowRatios = NewLS.ShowRatios
            .ShowXLottoFigures = NewLS.ShowXLottoFigures
            .SiteDoesNotUseAccruals = NewLS.SiteDoesNotUseAccruals
            .SiteMaintainsAccruals = NewLS.SiteMaintainsAccruals
            ' Each site becomes a new clSite; the same thirteen fields are copied back in
            ' ConvertToNewGarviDexFormat.
            For intC As Integer = 0 To NewLS.Sites.Count - 1
                Dim clSite As New clGarviDexSettings.clSite
                With NewLS.Sites(intC)
                    clSite.Area = .Area
                    clSite.FullSiteName = .FullSiteName
                    clSite.MaintainWageRates = .MaintainWageRates
                    ' The value is copied as stored, with no adjustment for the PlusOne in its
                    ' name. Both formats therefore hold the same number.
                    clSite.OverrideStartingWeekDayIndexPlusOne = .OverrideStartingWeekDayIndexPlusOne
                    clSite.Password = .Password
                    clSite.PayGroupBatch = .PayGroupBatch
                    clSite.ProcessOnAlternateFortnights = .ProcessOnAlternateFortnights
                    clSite.ProcessWeekly = .ProcessWeekly
                    clSite.SeparatePayrollForMainSite = .SeparatePayrollForMainSite
                    clSite.Server = .Server
                    clSite.SiteName = .SiteName
                    clSite.TABSLocationID = .TABSLocationID
                    clSite.UseACTAtek = .UseACTAtek
                End With
                .Sites.Add(clSite)
            Next
            ' SMS is written member by member into the target's existing SMS object, not replaced,
            ' so a new clGarviDexSettings must already carry one.
            .SMS.MyEmail = NewLS.SMS.MyEmail
            .SMS.MyMobile = NewLS.SMS.MyMobile
            ' ReplyOption crosses enum types by numeric value, the same way as PayrollFormat, so
            ' the two SMS reply enums must stay aligned.
            .SMS.ReplyOption = CType(NewLS.SMS.ReplyOption, modEnums.enmSMSReplyOption)
            .SMS.Enabled = NewLS.SMS.Enabled
            .SMS.Password = NewLS.SMS.Password
            .SMS.Username = NewLS.SMS.Username
            .SMS.APIKey = NewLS.SMS.APIKey
            .SortEndOfDayByName = NewLS.SortEndOfDayByName
            .SplitBrkDifferential = NewLS.SplitBrkDifferential
            .StartingWeekDayIndex = NewLS.StartingWeekDayIndex
            .SubtractMinutesFromPrintedRoster = NewLS.SubtractMinutesFromPrintedRoster
            .TABSClientID = NewLS.TABSClientID
            .ThisLocationIsPayrollBureau = NewLS.ThisLocationIsPayrollBureau
            .TimesheetToEmailAddress = NewLS.TimesheetToEmailAddress
            .UpdateBackToRosterOnTimesheetSubmit = NewLS.UpdateBackToRosterOnTimesheetSubmit
            .UseCostCentres = NewLS.UseCostCentres
            .UseTaldetecAccountCodes = NewLS.UseTaldetecAccountCodes
            .UseOldInternetRoster = NewLS.UseOldInternetRoster
            .UsePayGroupBatches = NewLS.UsePayGroupBatches
            .UsePayrollDept = NewLS.UsePayrollDept
            .UsePortal = NewLS.UsePortal
            .UsingRalderex = NewLS.UsingRalderex
            .UsingRFID = NewLS.UsingRFID
            .TESTING_MULTI_STORE_ROSTER = NewLS.TESTING_MULTI_STORE_ROSTER
            .AllowFullAccessToAllSites = NewLS.AllowFullAccessToAllSites
            .AllowFinalisingRosters = NewLS.AllowFinalisingRosters
            ' Inside this block the leading dot means NewLS.Custom, so every target is written
            ' with the full OldGarviDexSettings prefix. Most values land in the old Custom object,
            ' but a few land on top-level properties.
            With NewLS.Custom
                ' AllowRosterFromOpen is a Custom member in the API format but the top-level
                ' AllowFromOpenExtendedTypes in the old format. ConvertToNewGarviDexFormat reads
                ' it back from there.
                OldGarviDexSettings.AllowFromOpenExtendedTypes = .AllowRosterFromOpen
                OldGarviDexSettings.Custom.AllowMedicalOpenExtendedTypes = .AllowRosterFromFirstPatient
                OldGarviDexSettings.Custom.PrintRosterBreaks = .RosterBreakPrint
                OldGarviDexSettings.Custom.AllowDeptandRoleClockon = .AllowDeptandRoleClockon
                OldGarviDexSettings.Custom.IncludeTSRolesForClocking = .IncludeTSRolesForClocking
                OldGarviDexSettings.Custom.IncludeTSRolesForLinking = .IncludeTSRolesForLinking
                OldGarviDexSettings.Custom.PromptAtClockOutForRoleOrDept = .PromptForRoleOrDeptAtClockOut
                OldGarviDexSettings.Custom.SnapPaidToClockTimes = .SnapPaidToClockTimes
                ' ShowClockTimesInNLRoster is also flattened to a top-level old property,
                ' ShowClocktimesInRoster, rather than into Custom.
                OldGarviDexSettings.ShowClocktimesInRoster = .ShowClockTimesInNLRoster
                OldGarviDexSettings.Custom.ApplyAutoBreakOnPortalLeave = .ApplyAutoBreakOnPortalLeave
                OldGarviDexSettings.Custom.CentralImportProvidesDefaultEmailAddress = .CentralImportProvidesDefaultEmailAddress
                OldGarviDexSettings.Custom.CentralImportProvidesDefaultMobileNumber = .CentralImportProvidesDefaultMobileNo
                OldGarviDexSettings.Custom.UseDeptImages = .UseDeptImages
                OldGarviDexSettings.Custom.UseSurveyAtClockPoint = .UseSurveyAtClockPoint
                OldGarviDexSettings.Custom.NoPromptForClockOnRoleOnDesktop = .NoPromptForClockOnRoleOnDesktop
                OldGarviDexSettings.Custom.ExcludeMobileClockTimes = .ExcludeMobileClockTimes
                OldGarviDexSettings.Custom.SuppressNoShiftWhenEmailingRoster = .SuppressNoShiftWhenEmailingRoster
                OldGarviDexSettings.Custom.UsingSimpleSalon = .UsingSimpleSalon
                ' Each API ExtendDeptLength or ExtendRoleLength pair of Set and Value is split
                ' into two flat old fields: a Using flag and a length. Both parts are written, so
                ' a length is carried over even when the flag is off.
                OldGarviDexSettings.Custom.UsingExtendedDeptLength = .ExtendDeptLength.Set
                OldGarviDexSettings.Custom.UsingExtendedRoleLength = .ExtendRoleLength.Set
                OldGarviDexSettings.Custom.ExtendedDeptLength = .ExtendDeptLength.Value
                OldGarviDexSettings.Custom.ExtendedRoleLength = .ExtendRoleLength.Value
                OldGarviDexSettings.Custom.SiteUnderCentralCanCreateStaff = .SiteUnderCentralCanCreateStaff
                OldGarviDexSettings.Custom.EnableFinalisingAllTimesheets = .CanFinaliseEntireTimesheetAtOnce
                OldGarviDexSettings.Custom.CentralMaintainQualifications = .CentralMaintainsQualifications
                OldGarviDexSettings.Custom.UserDepartmentRestrictionOnStaff = .UserDepartmentRestrictionOnStaff
                OldGarviDexSettings.Custom.ShowContractedHours = .ShowContractedHours
                OldGarviDexSettings.Custom.UsesOptAllow = .UseOptAllows
                OldGarviDexSettings.Custom.singleDaySMSPublishing = .SingleDaySMSPublish
                OldGarviDexSettings.Custom.ShowRosterRoleInClocking = .ShowRosterRoleInClocking
                OldGarviDexSettings.Custom.DisableAutoPays = .DisableAutoPays
                OldGarviDexSettings.Custom.EnableFlareHRBulkStaffImport = .EnableFlareHRBulkStaffImport
                OldGarviDexSettings.Custom.DisableDefaultJobCosting = .DisableDefaultJobCosting
                OldGarviDexSettings.Custom.OverrideBaseHourlyInXero = .OverrideBaseHourlyInXero
            End With
            .ShowClockOffset = NewLS.ShowClockOffset
            ' PullClockTimes is flattened into three top-level properties of the old settings and
            ' rebuilt from them in ConvertToNewGarviDexFormat.
            .ReadClockTimesFromExternalLocation = NewLS.PullClockTimes.Use
            .ExternalClockFileUsername = NewLS.PullClockTimes.Username
            .ExternalClockFileInstallCode = NewLS.PullClockTimes.InstallCode
            ' Version, ForceTimeOffsetZone and Country below all cross enum types by numeric
            ' value, so each pair of enums must keep the same numbers.
            .Version = CType(NewLS.Version, modEnums.enmVersion)
            .SRTM = NewLS.SRTM
            .UseBudgetPercLoadingIntoEODView = NewLS.ApplyBudgetPCLoadingToEOD
            .ForceTimeOffset = NewLS.ForceTimeOffset
            .ForceTimeOffsetZone = CType(NewLS.ForceTimeOffsetZone, modEnums.enmTimeZone)
            .DisableLegacyLook = NewLS.DisableLegacyLook
            .FinishOnboardingAndSendWelcomeEmail = NewLS.FinishOnboardingAndSendWelcomeEmail
            .OpenFlareOnceOnboarded = NewLS.OpenFlareOnceOnboarded
            .RunningParallelPayrolls = NewLS.RunningParallelPayrolls
            .ParallelPayrollFormat = CType(NewLS.ParallelPayrollFormat, modEnums.enmPayrollFormat)
            .EnablePayroll = NewLS.EnablePayroll
            .PayrollEarlyAdopter = NewLS.PayrollEarlyAdopter
            .EnableHR = NewLS.EnableHR
            .HREarlyAdopter = NewLS.HREarlyAdopter
            .Country = CType(NewLS.Country, modEnums.enmCountry)
        End With
        ' The result is a new object. Its Flare, Departments and Sites entries are newly built,
        ' while list items and strings are assigned from the source.
        Return OldGarviDexSettings
    End Function

    ''' <summary>
    ''' This is the inverse of ConvertToOldGarviDexFormat. A field added to one must be added to the
    ''' other, or it is lost on a round trip.
    ''' </summary>
    Public Function ConvertToNewGarviDexFormat(OldGarviDex As clGarviDexSettings) As ObsaTo.Core.GarviDexSettings
        ' Departments and DepartmentOption are not written here. In the new format departments sit
        ' in a separate Departments object, which is why ConvertToOldGarviDexFormat takes them as a
        ' second argument.
        Dim GarviDex As New ObsaTo.Core.GarviDexSettings
        ' Inside this block the leading dot writes the new GarviDexSettings, and every value is
        ' read through the OldGarviDex prefix.
        With GarviDex
            .AllowAssigningStaffToMultipleStores = OldGarviDex.AllowAssigningStaffToMultipleStores
            ' As in the old direction, Flare is built fresh and assigned whole, with the WebHook
            ' and Webhook spellings mapped across.
            Dim NewFlare As New ObsaTo.Core.Flare
            NewFlare.AccountId = OldGarviDex.Flare.AccountId
            NewFlare.APIKey = OldGarviDex.Flare.APIKey
            NewFlare.WebhookSubscriptionId = OldGarviDex.Flare.WebHookSubscriptionId
            NewFlare.WebhookComplete = OldGarviDex.Flare.WebHookComplete
            .Flare = NewFlare
            .AllowCentralAccrualImport = OldGarviDex.AllowCentralAccrualImport
            .AllowDuplicatePayrollCode = OldGarviDex.AllowDuplicatePayrollCode
            .AllowEmailingClockTimesToStaff = OldGarviDex.AllowEmailingClockTimesToStaff
            .AllowRosterUpdateAfterConfirmed = OldGarviDex.AllowRosterUpdateAfterConfirmed
            .AllowSameNameAtDiffStore = OldGarviDex.AllowSameNameAtDiffStore
            .AllowUnsubmit = OldGarviDex.AllowUnsubmit
            .AllowZeroAltRates = OldGarviDex.AllowZeroAltRates
            .APIKey = OldGarviDex.APIKey
            .APISecret = OldGarviDex.APISecret
            ' Areas and CostCentres are appended to lists that a new GarviDexSettings must already
            ' hold. The items keep the order of the old lists.
            For intC As Integer = 0 To OldGarviDex.Areas.Count - 1
                .Areas.Add(OldGarviDex.Areas(intC))
            Next
            .AssignHrsToMainDept = OldGarviDex.AssignHrsToMainDept
            .AssumeClockOffAfterHours = OldGarviDex.AssumeClockOffAfterHours
            .PutEarlyClockInAtEndOfPrevDay = OldGarviDex.PutEarlyClockInAtEndOfPrevDay
            ' Same member-by-member copy as in ConvertToOldGarviDexFormat; the time objects on a
            ' new GarviDexSettings must already exist.
            .EarlyClockInCutoff.Hour = OldGarviDex.EarlyClockInCutoff.Hour
            .EarlyClockInCutoff.Minute = OldGarviDex.EarlyClockInCutoff.Minute
            .BusinessHours.BlockLength = OldGarviDex.BusinessHours.BlockLength
            .BusinessHours.ClockBeforeThisTimeIsClockOff.Hour = OldGarviDex.BusinessHours.ClockBeforeThisTimeIsClockOff.Hour
            .BusinessHours.ClockBeforeThisTimeIsClockOff.Minute = OldGarviDex.BusinessHours.ClockBeforeThisTimeIsClockOff.Minute
            .BusinessHours.Span.StartTime.Hour = OldGarviDex.BusinessHours.Span.StartTime.Hour
            .BusinessHours.Span.StartTime.Minute = OldGarviDex.BusinessHours.Span.StartTime.Minute
            .BusinessHours.Span.EndTime.Hour = OldGarviDex.BusinessHours.Span.EndTime.Hour
            .BusinessHours.Span.EndTime.Minute = OldGarviDex.BusinessHours.Span.EndTime.Minute
            .CentralisedPayrollBureau = OldGarviDex.CentralisedPayrollBureau
            .CentralisedPayrollStartDate = OldGarviDex.CentralisedPayrollStartDate
            .ColourCodeButtons = OldGarviDex.colourCodeButtons
            .CombinedIRoster = OldGarviDex.CombinedIRoster
            For intC As Integer = 0 To OldGarviDex.CostCentres.Count - 1
                .CostCentres.Add(OldGarviDex.CostCentres(intC))
            Next
            .CreateTABSXML = OldGarviDex.CreateTABSXML
            .CreateUnreallocTS = OldGarviDex.CreateUnreallocTS
            .EmailNonPayrollTS = OldGarviDex.EmailNonPayrollTS
            .EmailPayrollWhenSubmitted = OldGarviDex.EmailPayrollWhenSubmitted
            .EmailsForTSNonPayroll = OldGarviDex.EmailsForTSNonPayroll
            .EnableCostCentres = OldGarviDex.EnableCostCentres
            .EnableMobileApp = OldGarviDex.EnableMobileApp
            .EndOfDayByDepartment = OldGarviDex.EndOfDayByDepartment
            .ForceSalesByCostCentre = OldGarviDex.ForceSalesByCostCentre
            .FortnightlyRoster = OldGarviDex.FortnightlyRoster
            .FortnightlyTimesheet = OldGarviDex.FortnightlyTimesheet
            .HideRateChangesOnTS = OldGarviDex.HideRateChangesOnTS
            .InternetRosterIndexTitle = OldGarviDex.InternetRosterIndexTitle
            .InternetRosterURL = OldGarviDex.InternetRosterURL
            .IsDemo = OldGarviDex.IsDemo
            .LateClockMessage = OldGarviDex.LateClockMessage
            .LockEndOfDay = OldGarviDex.LockEndOfDay
            .MeridianLocationsToIgnore = OldGarviDex.MeridianLocationsToIgnore
            .OverrideMeridianRates = OldGarviDex.OverrideMeridianRates
            .MapPayLevelsToMeridianPayClasses = OldGarviDex.MapPayLevelsToMeridianPayClasses
            .MYOBByBatch = OldGarviDex.MYOBByBatch
            .PayrollCodeOnTSCSV = OldGarviDex.PayrollCodeOnTSCSV
            ' The numeric cast back to the API PayrollFormat undoes the cast in
            ' ConvertToOldGarviDexFormat, so a value survives a round trip only while both enums
            ' agree.
            .PayrollFormat = CType(OldGarviDex.PayrollFormat, ObsaTo.Core.PayrollFormat)
            .PortalURL = OldGarviDex.PortalURL
            .PrintOtherDepts = OldGarviDex.PrintOtherDepts
            ' This maps the misspelled old property back to the API name.
            .PrintSubSitesSeparately = OldGarviDex.PrintSubSitesSeperatelty
            .RegLine1 = OldGarviDex.RegLine1
            .RegLine2 = OldGarviDex.RegLine2
            .RestartSoftwareAtTime = OldGarviDex.RestartSoftwareAtTime
            .SeparatePubHolsByArea = OldGarviDex.SeparatePubHolsByArea
            .SeparateSalesByDepartment = OldGarviDex.SeparateSalesByDepartment
            .ShowCoverage = OldGarviDex.ShowCoverage
            .ShowDepartmentsSeparatelyOnTimesheet = OldGarviDex.ShowDepartmentsSeparatelyOnTimesheet
            .ShowPayrollCodeOnEndOfDay = OldGarviDex.ShowPayrollCodeOnEndOfDay
            .ShowRatios = OldGarviDex.ShowRatios
            .ShowXLottoFigures = OldGarviDex.ShowXLottoFigures
            .SiteMaintainsAccruals = OldGarviDex.SiteMaintainsAccruals
            .SiteDoesNotUseAccruals = OldGarviDex.SiteDoesNotUseAccruals
            ' Each old site becomes a new Site with the same thirteen fields. The site count and
            ' order match the old list.
            For intC As Integer = 0 To OldGarviDex.Sites.Count - 1
                Dim site As New ObsaTo.Core.Site
                With OldGarviDex.Sites(intC)
                    site.Area = .Area
                    site.FullSiteName = .FullSiteName
                    site.MaintainWageRates = .MaintainWageRates
                    site.OverrideStartingWeekDayIndexPlusOne = .OverrideStartingWeekDayIndexPlusOne
                    site.Password = .Password
                    site.PayGroupBatch = .PayGroupBatch
                    site.ProcessOnAlternateFortnights = .ProcessOnAlternateFortnights
                    site.ProcessWeekly = .ProcessWeekly
                    site.SeparatePayrollForMainSite = .SeparatePayrollForMainSite
                    site.Server = .Server
                    site.SiteName = .SiteName
                    site.TABSLocationID = .TABSLocationID
                    site.UseACTAtek = .UseACTAtek
                End With
                .Sites.Add(site)
            Next
            ' SMS is written into the new object's existing SMS member, and ReplyOption is cast
            ' back by numeric value.
            .SMS.MyEmail = OldGarviDex.SMS.MyEmail
            .SMS.MyMobile = OldGarviDex.SMS.MyMobile
            .SMS.ReplyOption = CType(OldGarviDex.SMS.ReplyOption, ObsaTo.Core.SMSReplyOption)
            .SMS.Enabled = OldGarviDex.SMS.Enabled
            .SMS.Password = OldGarviDex.SMS.Password
            .SMS.Username = OldGarviDex.SMS.Username
            .SMS.APIKey = OldGarviDex.SMS.APIKey
            .SortEndOfDayByName = OldGarviDex.SortEndOfDayByName
            .SplitBrkDifferential = OldGarviDex.SplitBrkDifferential
            .StartingWeekDayIndex = OldGarviDex.StartingWeekDayIndex
            .SubtractMinutesFromPrintedRoster = OldGarviDex.SubtractMinutesFromPrintedRoster
            .TABSClientID = OldGarviDex.TABSClientID
            .ThisLocationIsPayrollBureau = OldGarviDex.ThisLocationIsPayrollBureau
            .TimesheetToEmailAddress = OldGarviDex.TimesheetToEmailAddress
            .UpdateBackToRosterOnTimesheetSubmit = OldGarviDex.UpdateBackToRosterOnTimesheetSubmit
            .UseCostCentres = OldGarviDex.UseCostCentres
            .UseTaldetecAccountCodes = OldGarviDex.UseTaldetecAccountCodes
            .UseOldInternetRoster = OldGarviDex.UseOldInternetRoster
            .UsePayGroupBatches = OldGarviDex.UsePayGroupBatches
            .UsePayrollDept = OldGarviDex.UsePayrollDept
            .UsePortal = OldGarviDex.UsePortal
            .UsingRalderex = OldGarviDex.UsingRalderex
            .UsingRFID = OldGarviDex.UsingRFID
            .TESTING_MULTI_STORE_ROSTER = OldGarviDex.TESTING_MULTI_STORE_ROSTER
            .AllowFullAccessToAllSites = OldGarviDex.AllowFullAccessToAllSites
            .AllowFinalisingRosters = OldGarviDex.AllowFinalisingRosters
            ' This With is nested in the GarviDex With, so the leading dot now means
            ' GarviDex.Custom. Sources still need the OldGarviDex prefix, and two of them come
            ' from top-level old properties rather than from Custom.
            With .Custom
                .AllowRosterFromOpen = OldGarviDex.AllowFromOpenExtendedTypes
                .AllowRosterFromFirstPatient = OldGarviDex.Custom.AllowMedicalOpenExtendedTypes
                .RosterBreakPrint = OldGarviDex.Custom.PrintRosterBreaks
                .AllowDeptandRoleClockon = OldGarviDex.Custom.AllowDeptandRoleClockon
                .IncludeTSRolesForClocking = OldGarviDex.Custom.IncludeTSRolesForClocking
                .IncludeTSRolesForLinking = OldGarviDex.Custom.IncludeTSRolesForLinking
                .PromptForRoleOrDeptAtClockOut = OldGarviDex.Custom.PromptAtClockOutForRoleOrDept
                .SnapPaidToClockTimes = OldGarviDex.Custom.SnapPaidToClockTimes
                .ShowClockTimesInNLRoster = OldGarviDex.ShowClocktimesInRoster
                .ApplyAutoBreakOnPortalLeave = OldGarviDex.Custom.ApplyAutoBreakOnPortalLeave
                .CentralImportProvidesDefaultEmailAddress = OldGarviDex.Custom.CentralImportProvidesDefaultEmailAddress
                .CentralImportProvidesDefaultMobileNo = OldGarviDex.Custom.CentralImportProvidesDefaultMobileNumber
                .UseDeptImages = OldGarviDex.Custom.UseDeptImages
                .UseSurveyAtClockPoint = OldGarviDex.Custom.UseSurveyAtClockPoint
                .NoPromptForClockOnRoleOnDesktop = OldGarviDex.Custom.NoPromptForClockOnRoleOnDesktop
                .ExcludeMobileClockTimes = OldGarviDex.Custom.ExcludeMobileClockTimes
                .SuppressNoShiftWhenEmailingRoster = OldGarviDex.Custom.SuppressNoShiftWhenEmailingRoster
                .UsingSimpleSalon = OldGarviDex.Custom.UsingSimpleSalon
                ' The two flat old fields are folded back into the Set and Value of
                ' ExtendDeptLength and ExtendRoleLength. Those objects must already exist on a new
                ' GarviDexSettings.
                .ExtendDeptLength.Set = OldGarviDex.Custom.UsingExtendedDeptLength
                .ExtendRoleLength.Set = OldGarviDex.Custom.UsingExtendedRoleLength
                .ExtendDeptLength.Value = OldGarviDex.Custom.ExtendedDeptLength
                .ExtendRoleLength.Value = OldGarviDex.Custom.ExtendedRoleLength
                .SiteUnderCentralCanCreateStaff = OldGarviDex.Custom.SiteUnderCentralCanCreateStaff
                .CanFinaliseEntireTimesheetAtOnce = OldGarviDex.Custom.EnableFinalisingAllTimesheets
                .CentralMaintainsQualifications = OldGarviDex.Custom.CentralMaintainQualifications
                .UserDepartmentRestrictionOnStaff = OldGarviDex.Custom.UserDepartmentRestrictionOnStaff
                .ShowContractedHours = OldGarviDex.Custom.ShowContractedHours
                .UseOptAllows = OldGarviDex.Custom.UsesOptAllow
                .SingleDaySMSPublish = OldGarviDex.Custom.singleDaySMSPublishing
                .ShowRosterRoleInClocking = OldGarviDex.Custom.ShowRosterRoleInClocking
                .DisableAutoPays = OldGarviDex.Custom.DisableAutoPays
                .EnableFlareHRBulkStaffImport = OldGarviDex.Custom.EnableFlareHRBulkStaffImport
                .DisableDefaultJobCosting = OldGarviDex.Custom.DisableDefaultJobCosting
                .OverrideBaseHourlyInXero = OldGarviDex.Custom.OverrideBaseHourlyInXero
            End With
            .ShowClockOffset = OldGarviDex.ShowClockOffset
            ' The three top-level old properties are folded back into the PullClockTimes object,
            ' which a new GarviDexSettings must already carry.
            .PullClockTimes.Use = OldGarviDex.ReadClockTimesFromExternalLocation
            .PullClockTimes.Username = OldGarviDex.ExternalClockFileUsername
            .PullClockTimes.InstallCode = OldGarviDex.ExternalClockFileInstallCode
            ' Version goes back to the API BridaToVersion enum by numeric value. The zone, payroll
            ' formats and Country below follow the same rule.
            .Version = CType(OldGarviDex.Version, ObsaTo.Core.BridaToVersion)
            .SRTM = OldGarviDex.SRTM
            .ApplyBudgetPCLoadingToEOD = OldGarviDex.UseBudgetPercLoadingIntoEODView
            .ForceTimeOffset = OldGarviDex.ForceTimeOffset
            .ForceTimeOffsetZone = CType(OldGarviDex.ForceTimeOffsetZone, ObsaTo.Core.TimeZone)
            .DisableLegacyLook = OldGarviDex.DisableLegacyLook
            .FinishOnboardingAndSendWelcomeEmail = OldGarviDex.FinishOnboardingAndSendWelcomeEmail
            .OpenFlareOnceOnboarded = OldGarviDex.OpenFlareOnceOnboarded
            .RunningParallelPayrolls = OldGarviDex.RunningParallelPayrolls
            .ParallelPayrollFormat = CType(OldGarviDex.ParallelPayrollFormat, ObsaTo.Core.PayrollFormat)
            .EnablePayroll = OldGarviDex.EnablePayroll
            .PayrollEarlyAdopter = OldGarviDex.PayrollEarlyAdopter
            .EnableHR = OldGarviDex.EnableHR
            .HREarlyAdopter = OldGarviDex.HREarlyAdopter
            .Country = CType(OldGarviDex.Country, ObsaTo.Core.Country)
        End With
        ' Departments and DepartmentOption do not appear in the result, as the existing comment
        ' explains, so a round trip through both converters loses department data unless it is
        ' handled separately.
        Return GarviDex
    End Function

    ''' <summary>
    ''' Returns the site's split-break differential, with 0 treated as not set. A stored 45 returns
    ''' 45, and a stored 0 returns 90. Any other non-zero value, negative ones included, is returned
    ''' unchanged.
    ''' </summary>
    Function SplitBreakDifferential(SiteGarviDexSettings As ObsaTo.Core.GarviDexSettings) As Integer
        If SiteGarviDexSettings.SplitBrkDifferential <> 0 Then
            Return SiteGarviDexSettings.SplitBrkDifferential
        Else Return 90
        End If
    End Function

    ''' <summary>
    ''' Converts the API time to a clTime and compares it with hour 24, minute 0 using clTime's own
    ''' comparison. Only the end time matters, so an end written as hour 24 or later counts as
    ''' reaching midnight, whatever the start.
    ''' </summary>
    Function BusinessHoursIncludeMidnight(businessEndTime As ObsaTo.Core.Time) As Boolean
        Dim endTime As New clTime(businessEndTime.Hour, businessEndTime.Minute)
        Return endTime >= New clTime(24, 0)
    End Function

    ''' <summary>
    ''' Subtracts 24 * 60, one day in minutes, from the end time and checks that the result is still
    ''' at or after the start. For example, a start of 6:00 and an end of 30:00 give 6:00 &gt;=
    ''' 6:00, which is True.
    ''' </summary>
    Function BusinessHoursSpanAtLeast24Hours(businesStartTime As ObsaTo.Core.Time, businessEndTime As ObsaTo.Core.Time) As Boolean
        Dim startTime As New clTime(businesStartTime.Hour, businesStartTime.Minute)
        Dim endTime As New clTime(businessEndTime.Hour, businessEndTime.Minute)
        Return (endTime - 1 * 24 * 60 >= startTime)
    End Function

    ''' <summary>
    ''' Same test as BusinessHoursSpanAtLeast24Hours but with a strict comparison. The 6:00 to 30:00
    ''' example gives False here, while an end of 30:01 gives True.
    ''' </summary>
    Function BusinessHoursSpanMoreThan24Hours(businesStartTime As ObsaTo.Core.Time, businessEndTime As ObsaTo.Core.Time) As Boolean
        Dim startTime As New clTime(businesStartTime.Hour, businesStartTime.Minute)
        Dim endTime As New clTime(businessEndTime.Hour, businessEndTime.Minute)
        Return (endTime - 1 * 24 * 60 > startTime)
    End Function

    ''' <summary>
    ''' Reads one site's settings with the form locked while the call runs. Returns True only when
    ''' the API call succeeded; on any failure outGarviDexSettings is left as the caller passed it.
    ''' </summary>
    Public Function Read(ByVal Form As System.Windows.Forms.Form, ByVal SiteName As String, ByRef outGarviDexSettings As ObsaTo.Core.GarviDexSettings, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False, Optional ByRef outErrorMessage As String = "") As Boolean

        ' dParams carries only the inputs. The reply is the separate SettingsRequest built by the
        ' worker, so nothing is read back from dParams.
        Dim dParams As New SettingsRequest
        Dim retVal As SettingsRequest
        With dParams
            'Send parameters for the method you want to execute
            .SiteName = SiteName
            .ApiClient = _comodMain.BridaToAPIv2_0
        End With

        ' DirectCast lets a Nothing reply through, but anything that is not a SettingsRequest
        ' would raise an InvalidCastException here. The empty strings and False are fixed
        ' DoProcess arguments, while the caller's re-enable and suppress flags are passed on.
        retVal = DirectCast(_comodLockForm.DoProcess(Form, AddressOf GetGarviDexSettings, dParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), SettingsRequest)
        ' A Nothing reply returns False without touching outErrorMessage or showing any message,
        ' so a caller cannot tell this case apart by the message text.
        If retVal Is Nothing Then
            Return False
        Else

            ' On success the error text is reset to an empty string, so a caller reusing one
            ' variable across calls does not keep an earlier failure's text.
            If retVal.Success Then
                outGarviDexSettings = retVal.Settings
                outErrorMessage = ""
                Return True
            Else
                ' On failure the client's text is returned and, unless suppressed, shown in a box
                ' owned by Form with the assembly name as its caption. outGarviDexSettings is left
                ' unchanged.
                outErrorMessage = retVal.ErrorMessage
                If Not SuppressAllErrorMessages Then
                    MessageBox.Show(Form, retVal.ErrorMessage, My.Application.Info.AssemblyName)
                End If
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Works like Read but uses the combined worker, which returns both settings and departments.
    ''' On success it fills both outputs, the pair of arguments that ConvertToOldGarviDexFormat
    ''' takes.
    ''' </summary>
    Function ReadWithDepartments(ByVal Form As System.Windows.Forms.Form, ByVal SiteName As String, ByRef outGarviDexSettings As ObsaTo.Core.GarviDexSettings, ByRef outDepartments As ObsaTo.Core.Departments, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False, Optional ByRef outErrorMessage As String = "") As Boolean

        Dim dParams As New SettingsRequest
        Dim retVal As SettingsRequest
        With dParams
            'Send parameters for the method you want to execute
            .SiteName = SiteName
            ' The client comes from _comodMain.BridaToAPIv2_0 at call time, as in Read and List.
            .ApiClient = _comodMain.BridaToAPIv2_0
        End With

        ' A Nothing result returns False and leaves outErrorMessage, outGarviDexSettings and
        ' outDepartments as passed.
        retVal = DirectCast(_comodLockForm.DoProcess(Form, AddressOf GetGarviDexSettingsAndDepartments, dParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), SettingsRequest)
        If retVal Is Nothing Then
            Return False
        Else

            ' Both outputs are written only together on success. On failure neither is written, so
            ' a caller never gets settings from one call and departments from another.
            If retVal.Success Then
                outGarviDexSettings = retVal.Settings
                outDepartments = retVal.Departments
                outErrorMessage = ""
                Return True
            Else
                ' Failure handling matches Read: the text is returned, and a box is shown unless
                ' all messages are suppressed.
                outErrorMessage = retVal.ErrorMessage
                If Not SuppressAllErrorMessages Then
                    MessageBox.Show(Form, retVal.ErrorMessage, My.Application.Info.AssemblyName)
                End If
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads several sites at once, passing SiteNames and FieldNames straight to the client. There
    ''' is no error-text output, so failure details reach the caller only through the message box,
    ''' and nowhere when messages are suppressed.
    ''' </summary>
    Public Function List(ByVal Form As System.Windows.Forms.Form, ByVal SiteNames As List(Of String), ByVal FieldNames As List(Of String), ByRef outGarviDexSettings As List(Of ObsaTo.Core.GarviDexSettings), Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim dParams As New SettingsRequest
        Dim retVal As SettingsRequest
        With dParams
            'Send parameters for the method you want to execute
            .SiteNames = SiteNames
            .FieldNames = FieldNames
            ' The list request sets SiteNames and FieldNames but no SiteName.
            ' GetListOfGarviDexSettings reads only the list fields.
            .ApiClient = _comodMain.BridaToAPIv2_0
        End With

        ' The worker is GetListOfGarviDexSettings. The cast and the handling of a Nothing reply
        ' are the same as in Read.
        retVal = DirectCast(_comodLockForm.DoProcess(Form, AddressOf GetListOfGarviDexSettings, dParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), SettingsRequest)
        If retVal Is Nothing Then
            Return False
        Else
            ' Success returns True even when the client also sent messages. Those messages are
            ' informational here and do not turn the call into a failure.
            If retVal.Success Then
                outGarviDexSettings = retVal.SettingsList
                ' Messages is read without a Nothing check, so a successful reply must include a
                ' list. An empty list skips the box entirely.
                If retVal.Messages.Count > 0 Then
                    Dim outputString As String = ""
                    For i = 0 To retVal.Messages.Count - 1
                        ' Messages are joined with a newline before every message except the
                        ' first. For example, "A" and "B" become "A", a newline, then "B", with no
                        ' leading or trailing newline.
                        outputString &= If(outputString = "", "", vbNewLine) & retVal.Messages(i)
                    Next

                    ' With messages suppressed, the joined text is discarded, because List has no
                    ' output for it.
                    If Not SuppressAllErrorMessages Then

                        MessageBox.Show(Form, outputString, My.Application.Info.AssemblyName)
                    End If

                End If
                Return True
            Else
                ' On failure outGarviDexSettings is not written, so the caller's list keeps
                ' whatever it held before the call.
                If Not SuppressAllErrorMessages Then
                    MessageBox.Show(Form, retVal.ErrorMessage, My.Application.Info.AssemblyName)
                End If
                Return False
            End If
        End If
    End Function
End Module
End Namespace

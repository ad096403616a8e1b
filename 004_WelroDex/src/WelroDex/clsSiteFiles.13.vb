' Converts legacy settings objects into their ObsaTo.Core counterparts: clock times, the GarviDex
' site settings, department lists and pay groups. _ConvertV0GarviDexToV2 builds a new
' GarviDexSettings by copying each legacy field, building nested Flare, BusinessHours, Site and
' SMS objects and converting business-hour times through _ConvertV0TimeToV2. It also writes
' department data into the class field _departments rather than into the returned settings, so
' callers must read both. _ConvertDeptsV0toV2 instead returns its departments, and the pay-group
' conversion hands off to ConvertFromLegacyPayGroups.
Option Explicit On
Option Strict On

Imports ObsaTo.BridaTo_Core
Imports MemCompressor
Imports System.Web
Imports System.Xml.Serialization
Imports WelroDex
Imports System.ServiceModel
Imports BridaTo_Library
Imports WelroDex.modEnums
Imports Renci.SshNet
Imports SolriNia.Utility
Imports Renci.SshNet.Common
Imports WSSf_Library
Namespace WelroDex
Partial Public Class clsSiteFiles

    ''' <summary>
    ''' The hour comes from GetTimeHour rather than being read straight off the legacy value, while
    ''' the minute is copied unchanged.
    ''' </summary>
    Public Function _ConvertV0TimeToV2(v1ClTime As clTime) As ObsaTo.Core.Time
        Return New ObsaTo.Core.Time With {.Hour = GetTimeHour(v1ClTime), .Minute = v1ClTime.Minute}
    End Function

    Public Function _ConvertV0GarviDexToV2(V1GarviDex As clGarviDexSettings) As ObsaTo.Core.GarviDexSettings
        Dim ct As New ObsaTo.Core.GarviDexSettings
        ' The department Select further down writes to _departments in both of its cases, so
        ' Site_Departments(True) is called first whenever the field is still Nothing.
        If _departments Is Nothing Then
            Site_Departments(True)
        End If
        ct.AllowAssigningStaffToMultipleStores = V1GarviDex.AllowAssigningStaffToMultipleStores
        ' The legacy Flare block is copied into a fresh ObsaTo.Core.Flare object field by field;
        ' the WebHook* names map onto the Webhook* properties.
        Dim NewFlare As New ObsaTo.Core.Flare
        With NewFlare
            .AccountId = V1GarviDex.Flare.AccountId
            .APIKey = V1GarviDex.Flare.APIKey
            .WebhookSubscriptionId = V1GarviDex.Flare.WebHookSubscriptionId
            .WebhookComplete = V1GarviDex.Flare.WebHookComplete
        End With
        ct.Flare = NewFlare
        ct.AllowCentralAccrualImport = V1GarviDex.AllowCentralAccrualImport
        ct.AllowDuplicatePayrollCode = V1GarviDex.AllowDuplicatePayrollCode
        ct.AllowEmailingClockTimesToStaff = V1GarviDex.AllowEmailingClockTimesToStaff
        ct.AllowRosterUpdateAfterConfirmed = V1GarviDex.AllowRosterUpdateAfterConfirmed
        ct.AllowSameNameAtDiffStore = V1GarviDex.AllowSameNameAtDiffStore
        ct.AllowUnsubmit = V1GarviDex.AllowUnsubmit
        ct.AllowZeroAltRates = V1GarviDex.AllowZeroAltRates
        ' The legacy APIKey2 and APISecret2 fields feed the new APIKey and APISecret properties.
        ct.APIKey = V1GarviDex.APIKey2
        ct.APISecret = V1GarviDex.APISecret2
        ct.Areas = V1GarviDex.Areas
        ct.AssignHrsToMainDept = V1GarviDex.AssignHrsToMainDept
        ct.AssumeClockOffAfterHours = V1GarviDex.AssumeClockOffAfterHours
        ' BusinessHours and its Span are built as new objects, and every legacy clTime inside them
        ' goes through _ConvertV0TimeToV2.
        ct.BusinessHours = New ObsaTo.Core.BusinessHours
        With ct.BusinessHours
            .BlockLength = V1GarviDex.BusinessHours.BlockLength
            .ClockBeforeThisTimeIsClockOff = _ConvertV0TimeToV2(V1GarviDex.BusinessHours.ClockBeforeThisTimeIsClockOff)
            .Span = New ObsaTo.Core.Period
            With .Span
                .StartTime = _ConvertV0TimeToV2(V1GarviDex.BusinessHours.Span.StartTime)
                .EndTime = _ConvertV0TimeToV2(V1GarviDex.BusinessHours.Span.EndTime)
            End With
        End With
        ct.CentralisedPayrollBureau = V1GarviDex.CentralisedPayrollBureau
        ct.CentralisedPayrollStartDate = V1GarviDex.CentralisedPayrollStartDate
        ct.ColourCodeButtons = V1GarviDex.colourCodeButtons
        ct.CombinedIRoster = V1GarviDex.CombinedIRoster
        ' String lists such as CostCentres go through _comodMain.Clone rather than being assigned
        ' directly; MeridianLocationsToIgnore and each department's LinkedRoles follow the same
        ' pattern.
        ct.CostCentres = _comodMain.Clone(Of List(Of String))(V1GarviDex.CostCentres)
        ct.CreateTABSXML = V1GarviDex.CreateTABSXML
        ct.CreateUnreallocTS = V1GarviDex.CreateUnreallocTS
        ' ROSTER_BY_DEPARTMENT replaces _departments.Items with a new dictionary rebuilt from the
        ' legacy departments. ALLOW_SETUP_AT_SITE only switches ControlledBy to SITE and keeps the
        ' existing Items. Any other option leaves _departments unchanged.
        Select Case V1GarviDex.DepartmentOption
            Case enmDeptOptions.ROSTER_BY_DEPARTMENT
                _departments.ControlledBy = ObsaTo.Core.DeptsControlledBy.BRIDATO
                _departments.Items = New ObsaTo.Core.APIOrderedDictionaryList(Of String, ObsaTo.Core.Department)
                Dim Depts As ObsaTo.Core.Department

                ' When DepartmentCount returns 0, the loop body never runs and Items stays as the
                ' empty dictionary created above. For a count of 3, icnt takes the values 0, 1 and
                ' 2.
                For icnt As Integer = 0 To DepartmentCount(V1GarviDex.Departments) - 1 Step 1
                    Depts = New ObsaTo.Core.Department
                    Depts.LinkedRoles = New ObsaTo.Core.APIUnorderedUniqueList(Of String)
                    Dim roles As List(Of String) = _comodMain.Clone(Of List(Of String))(V1GarviDex.Departments(icnt).LinkedRoles)
                    For Each role As String In roles
                        ' Roles are added through AddUniqueString here, whereas
                        ' _ConvertDeptsV0toV2 calls Add directly on the same list type.
                        AddUniqueString(Depts.LinkedRoles, role)
                    Next
                    Depts.MYOBJob = V1GarviDex.Departments(icnt).MYOBJob
                    ' The legacy ParallelMYOBJob field becomes ParallelJobCode in the new model.
                    Depts.ParallelJobCode = V1GarviDex.Departments(icnt).ParallelMYOBJob
                    Depts.Ratio = V1GarviDex.Departments(icnt).Ratio
                    Depts.MaxHours = V1GarviDex.Departments(icnt).MaxHours

                    ' Each department is stored under its legacy Name through the indexer rather
                    ' than through an Add call.
                    _departments.Items(V1GarviDex.Departments(icnt).Name) = Depts
                Next
            Case enmDeptOptions.ALLOW_SETUP_AT_SITE
                _departments.ControlledBy = ObsaTo.Core.DeptsControlledBy.SITE
        End Select
        ct.EmailNonPayrollTS = V1GarviDex.EmailNonPayrollTS
        ct.EmailPayrollWhenSubmitted = V1GarviDex.EmailPayrollWhenSubmitted
        ct.EmailsForTSNonPayroll = V1GarviDex.EmailsForTSNonPayroll
        ct.EnableCostCentres = V1GarviDex.EnableCostCentres
        ct.EnableMobileApp = V1GarviDex.EnableMobileApp
        ct.EndOfDayByDepartment = V1GarviDex.EndOfDayByDepartment
        ct.ForceSalesByCostCentre = V1GarviDex.ForceSalesByCostCentre
        ct.FortnightlyRoster = V1GarviDex.FortnightlyRoster
        ct.FortnightlyTimesheet = V1GarviDex.FortnightlyTimesheet
        ct.HideRateChangesOnTS = V1GarviDex.HideRateChangesOnTS
        ct.InternetRosterIndexTitle = V1GarviDex.InternetRosterIndexTitle
        ct.InternetRosterURL = V1GarviDex.InternetRosterURL
        ct.IsDemo = V1GarviDex.IsDemo
        ct.LateClockMessage = V1GarviDex.LateClockMessage
        ct.LockEndOfDay = V1GarviDex.LockEndOfDay
        ct.MeridianLocationsToIgnore = _comodMain.Clone(Of List(Of String))(V1GarviDex.MeridianLocationsToIgnore)
        ct.MYOBByBatch = V1GarviDex.MYOBByBatch
        ct.PayrollCodeOnTSCSV = V1GarviDex.PayrollCodeOnTSCSV
        ' Both payroll formats are converted with CType rather than mapped member by member, so
        ' the result depends on how each legacy value converts to ObsaTo.Core.PayrollFormat.
        ct.PayrollFormat = CType(V1GarviDex.PayrollFormat, ObsaTo.Core.PayrollFormat)
        ct.ParallelPayrollFormat = CType(V1GarviDex.ParallelPayrollFormat, ObsaTo.Core.PayrollFormat)
        ct.PortalURL = V1GarviDex.PortalURL
        ct.PrintOtherDepts = V1GarviDex.PrintOtherDepts
        ' The legacy field name is spelled PrintSubSitesSeperatelty and maps to
        ' PrintSubSitesSeparately.
        ct.PrintSubSitesSeparately = V1GarviDex.PrintSubSitesSeperatelty
        ct.RegLine1 = V1GarviDex.RegLine1
        ct.RegLine2 = V1GarviDex.RegLine2
        ct.RestartSoftwareAtTime = V1GarviDex.RestartSoftwareAtTime
        ct.SeparatePubHolsByArea = V1GarviDex.SeparatePubHolsByArea
        ct.SeparateSalesByDepartment = V1GarviDex.SeparateSalesByDepartment
        ct.ShowCoverage = V1GarviDex.ShowCoverage
        ct.ShowDepartmentsSeparatelyOnTimesheet = V1GarviDex.ShowDepartmentsSeparatelyOnTimesheet
        ct.ShowPayrollCodeOnEndOfDay = V1GarviDex.ShowPayrollCodeOnEndOfDay
        ct.ShowRatios = V1GarviDex.ShowRatios
        ct.ShowXLottoFigures = V1GarviDex.ShowXLottoFigures
        ct.SiteDoesNotUseAccruals = V1GarviDex.SiteDoesNotUseAccruals
        ct.SiteMaintainsAccruals = V1GarviDex.SiteMaintainsAccruals
        ' Sites is always a new list. Each legacy site becomes one new Site appended in the same
        ' order, so an empty legacy list yields an empty list.
        ct.Sites = New List(Of ObsaTo.Core.Site)
        For Each V1site As clGarviDexSettings.clSite In V1GarviDex.Sites
            Dim NewSite As New ObsaTo.Core.Site
            With NewSite
                .Area = V1site.Area
                .FullSiteName = V1site.FullSiteName
                .MaintainWageRates = V1site.MaintainWageRates
                .OverrideStartingWeekDayIndexPlusOne = V1site.OverrideStartingWeekDayIndexPlusOne
                .Password = V1site.Password
                .PayGroupBatch = V1site.PayGroupBatch
                .ProcessOnAlternateFortnights = V1site.ProcessOnAlternateFortnights
                .ProcessWeekly = V1site.ProcessWeekly
                .SeparatePayrollForMainSite = V1site.SeparatePayrollForMainSite
                .Server = V1site.Server
                .SiteName = V1site.SiteName
                .TABSLocationID = V1site.TABSLocationID
                .UseACTAtek = V1site.UseACTAtek
            End With
            ct.Sites.Add(NewSite)

        Next
        ' SMS settings are copied into a new ObsaTo.Core.SMS object in the same way as Flare.
        ct.SMS = New ObsaTo.Core.SMS
        With ct.SMS
            .Enabled = V1GarviDex.SMS.Enabled
            .Password = V1GarviDex.SMS.Password
            .Username = V1GarviDex.SMS.Username
            .APIKey = V1GarviDex.SMS.APIKey
        End With
        ct.SortEndOfDayByName = V1GarviDex.SortEndOfDayByName
        ct.SplitBrkDifferential = V1GarviDex.SplitBrkDifferential
        ct.StartingWeekDayIndex = V1GarviDex.StartingWeekDayIndex
        ct.SubtractMinutesFromPrintedRoster = V1GarviDex.SubtractMinutesFromPrintedRoster
        ct.TABSClientID = V1GarviDex.TABSClientID
        ct.ThisLocationIsPayrollBureau = V1GarviDex.ThisLocationIsPayrollBureau
        ct.TimesheetToEmailAddress = V1GarviDex.TimesheetToEmailAddress
        ct.UpdateBackToRosterOnTimesheetSubmit = V1GarviDex.UpdateBackToRosterOnTimesheetSubmit
        ct.UseCostCentres = V1GarviDex.UseCostCentres
        ct.UseTaldetecAccountCodes = V1GarviDex.UseTaldetecAccountCodes
        ct.UseOldInternetRoster = V1GarviDex.UseOldInternetRoster
        ct.UsePayGroupBatches = V1GarviDex.UsePayGroupBatches
        ct.UsePayrollDept = V1GarviDex.UsePayrollDept
        ct.UsePortal = V1GarviDex.UsePortal
        ct.UsingRalderex = V1GarviDex.UsingRalderex
        ct.UsingRFID = V1GarviDex.UsingRFID
        ' The returned settings carry no department items. Those are left in _departments by the
        ' Select above.
        Return ct
    End Function
    ''' <summary>
    ''' Unlike _ConvertV0GarviDexToV2, this returns a new Departments object and does not touch the
    ''' _departments field. Use is copied across, and each legacy item is stored under its Name.
    ''' </summary>
    Public Function _ConvertDeptsV0toV2(V0Depts As clDepartments) As ObsaTo.Core.Departments
        Dim vCl As ObsaTo.Core.Departments
        Dim D As ObsaTo.Core.Department
        Dim d2 As ObsaTo.Core.Department
        vCl = New ObsaTo.Core.Departments
        vCl.Use = V0Depts.Use
        ' The loop bound comes from DepartmentCount, as in the settings conversion, so a count of
        ' 0 produces a Departments object with no items added.
        For x As Integer = 0 To DepartmentCount(V0Depts.Items) - 1
            D = New ObsaTo.Core.Department
            d2 = D
            d2.LinkedRoles = New ObsaTo.Core.APIUnorderedUniqueList(Of String)
            ' The legacy LinkedRoles pass through _comodMain.Clone, and each role is then added to
            ' a new APIUnorderedUniqueList.
            Dim itmp As List(Of String) = _comodMain.Clone(Of List(Of String))(V0Depts.Items(x).LinkedRoles)
            For Each vi As String In itmp
                d2.LinkedRoles.Add(vi)
            Next
            d2.MYOBJob = V0Depts.Items(x).MYOBJob
            d2.ParallelJobCode = V0Depts.Items(x).ParallelMYOBJob
            d2.Ratio = V0Depts.Items(x).Ratio
            d2.MaxHours = V0Depts.Items(x).MaxHours
            d2 = Nothing
            vCl.Items.Item(V0Depts.Items(x).Name) = D
        Next
        Return vCl
    End Function

    ''' <summary>
    ''' The conversion is delegated entirely to ConvertFromLegacyPayGroups. CType then converts its
    ''' result to ObsaTo.Core.PayGroups, and under Option Strict a result that cannot convert raises
    ''' an InvalidCastException instead of returning Nothing.
    ''' </summary>
    Public Function _ConvertV0GroupsToV2(ClonedV1Groups As clGroups) As ObsaTo.Core.PayGroups
        Return CType(ConvertFromLegacyPayGroups(ClonedV1Groups), ObsaTo.Core.PayGroups)
    End Function

End Class
End Namespace

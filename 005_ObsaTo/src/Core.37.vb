' Settings data held as nested classes of Core, built only from public fields plus constructors
' that fill in defaults. GarviDexSettings, derived from APIMongoListMember, gathers site-wide
' options and owns Site, SMS, BusinessHours, Custom, ExternalClockTimesLocation and Flare objects.
' LoginSettings, derived from APICustomMongoListMember(Of Long), gathers per-login preferences in
' control, roster, time, award, reporting and web-app groups. Every field declared with New, and
' every object built in the Custom and BusinessHours constructors, exists once its root is
' constructed, so no call order is needed before the tree can be read. SubmittingSettings stands
' apart: no other type here refers to it.
Imports System.Windows.Forms
Imports Newtonsoft.Json

Partial Public Class Core

    ''' <summary>
    ''' Serializable lets binary serialization walk this object, and every class in this file
    ''' carries it; a field whose type lacks the attribute would make serializing the whole graph
    ''' throw SerializationException.
    ''' </summary>
    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class SubmittingSettings

        ''' <summary>
        ''' Only ToFileLoc is given a value here, turning it from Nothing into an empty string;
        ''' Method keeps its type's default and the three Booleans stay False.
        ''' </summary>
        Public Sub New()
            ToFileLoc = ""
        End Sub

        <APIChange>
        Public Method As SubmittingMethod

        <APIChange>
        Public ReadReceipt As Boolean

        <APIChange>
        Public ToFileLoc As String

        <APIChange>
        Public CreateClockTimesFile As Boolean

        <APIChange>
        Public ShowDollarsInTS As Boolean

    End Class

    ''' <summary>
    ''' Site-wide configuration record in which nearly every field carries APIChange; APIKey2 and
    ''' APISecret2 are the only two without it.
    ''' </summary>
    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class GarviDexSettings
        Inherits APIMongoListMember

        ''' <summary>
        ''' Empty on purpose: all defaults come from field initializers, which run on every New, so
        ''' a fresh instance already has an empty Sites list and its own SMS, BusinessHours, Custom,
        ''' ExternalClockTimesLocation and Flare objects.
        ''' </summary>
        Public Sub New()
        End Sub

        <APIChange>
        Public StartingWeekDayIndex As Integer

        <APIChange>
        Public FortnightlyTimesheet As Boolean

        <APIChange>
        Public FortnightlyRoster As Boolean

        <APIChange>
        Public SeparateSalesByDepartment As Boolean

        <APIChange>
        Public TABSClientID As String = ""

        ''' <summary>
        ''' Created empty with each instance, so callers can add Site entries without a Nothing
        ''' check; nothing here stops two entries from sharing a SiteName.
        ''' </summary>
        <APIChange>
        Public Sites As New List(Of Site)

        <APIChange>
        Public ShowDepartmentsSeparatelyOnTimesheet As Boolean

        <APIChange>
        Public InternetRosterURL As String = ""

        <APIChange>
        Public InternetRosterIndexTitle As String = ""

        <APIChange>
        Public SMS As New SMS

        <APIChange>
        Public CentralisedPayrollBureau As Boolean

        <APIChange>
        Public ThisLocationIsPayrollBureau As Boolean

        ''' <summary>
        ''' A Date with no initializer holds DateTime.MinValue until it is set, so compared with any
        ''' real date it sorts earlier; RestartSoftwareAtTime and DemoExpiry start the same way.
        ''' </summary>
        <APIChange>
        Public CentralisedPayrollStartDate As Date

        <APIChange>
        Public CreateTABSXML As Boolean

        <APIChange>
        Public AssignHrsToMainDept As Boolean

        ''' <summary>
        ''' One of only two string fields in this class with a non-empty default, the other being
        ''' PortalURL; the rest start as empty strings.
        ''' </summary>
        <APIChange>
        Public TimesheetToEmailAddress As String = "helpdesk@rostering.example"

        ''' <summary>
        ''' No initializer, so it holds the default value of its type; ParallelPayrollFormat further
        ''' down is a second, independent field of the same type.
        ''' </summary>
        <APIChange>
        Public PayrollFormat As PayrollFormat

        <APIChange>
        Public RestartSoftwareAtTime As Date

        ''' <summary>
        ''' Starts as an empty list per instance, like Areas and CostCentres, so each settings
        ''' object owns its own list rather than sharing one.
        ''' </summary>
        <APIChange>
        Public MeridianLocationsToIgnore As New List(Of String)

        <APIChange>
        Public OverrideMeridianRates As Boolean

        <APIChange>
        Public MapPayLevelsToMeridianPayClasses As Boolean

        <APIChange>
        Public BusinessHours As New BusinessHours

        <APIChange>
        Public SeparatePubHolsByArea As Boolean

        <APIChange>
        Public Areas As New List(Of String)

        <APIChange>
        Public AllowAssigningStaffToMultipleStores As Boolean

        <APIChange>
        Public CreateUnreallocTS As Boolean

        <APIChange>
        Public ShowXLottoFigures As Boolean

        <APIChange>
        Public AllowEmailingClockTimesToStaff As Boolean

        <APIChange>
        Public UpdateBackToRosterOnTimesheetSubmit As Boolean

        <APIChange>
        Public EnableCostCentres As Boolean

        <APIChange>
        Public SubtractMinutesFromPrintedRoster As Integer

        <APIChange>
        Public EndOfDayByDepartment As Boolean

        <APIChange>
        Public AssumeClockOffAfterHours As Integer

        ''' <summary>
        ''' New Boolean yields False, the same value a plain Boolean declaration gets, so this field
        ''' behaves like its neighbours.
        ''' </summary>
        <APIChange>
        Public PutEarlyClockInAtEndOfPrevDay As New Boolean

        ''' <summary>
        ''' Built with Time's parameterless constructor, so it is never Nothing on a fresh instance;
        ''' BusinessHours builds its cutoff field the same way.
        ''' </summary>
        <APIChange>
        Public EarlyClockInCutoff As New Time

        <APIChange>
        Public UsePayGroupBatches As Boolean

        <APIChange>
        Public HideRateChangesOnTS As Boolean

        <APIChange>
        Public UsePayrollDept As Boolean

        <APIChange>
        Public AllowSameNameAtDiffStore As Boolean

        <APIChange>
        Public AllowDuplicatePayrollCode As Boolean

        <APIChange>
        Public UseTaldetecAccountCodes As Boolean

        ''' <summary>
        ''' The only Integer field in this class with a non-zero default; StartingWeekDayIndex,
        ''' SubtractMinutesFromPrintedRoster and AssumeClockOffAfterHours all start at 0.
        ''' </summary>
        <APIChange>
        Public SplitBrkDifferential As Integer = 90

        <APIChange>
        Public PrintOtherDepts As Boolean

        <APIChange>
        Public SortEndOfDayByName As Boolean

        <APIChange>
        Public MYOBByBatch As Boolean

        <APIChange>
        Public CombinedIRoster As Boolean

        <APIChange>
        Public AllowZeroAltRates As Boolean

        <APIChange>
        Public RegLine1 As String = ""

        <APIChange>
        Public RegLine2 As String = ""

        <APIChange>
        Public PayrollCodeOnTSCSV As Boolean

        <APIChange>
        Public IsDemo As Boolean

        <APIChange>
        Public UsingRFID As Boolean

        <APIChange>
        Public ColourCodeButtons As Boolean

        ''' <summary>
        ''' Independent of EnableCostCentres: both flags are plain fields and nothing in this class
        ''' keeps them in step with each other or with the CostCentres list.
        ''' </summary>
        <APIChange>
        Public UseCostCentres As Boolean

        <APIChange>
        Public CostCentres As New List(Of String)

        <APIChange>
        Public ForceSalesByCostCentre As Boolean

        <APIChange>
        Public EnableMobileApp As Boolean

        <APIChange>
        Public APIKey As String = ""

        <APIChange>
        Public APISecret As String = ""

        ''' <summary>
        ''' Since these two fields lack APIChange, their attributes differ from every other field in
        ''' the class; Serializable still covers them, because binary serialization includes all
        ''' fields that are not marked NonSerialized.
        ''' </summary>
        Public APIKey2 As String = "" 'for use by adminodoo to get API for client

        Public APISecret2 As String = ""


        <APIChange>
        Public EmailPayrollWhenSubmitted As Boolean

        <APIChange>
        Public EmailsForTSNonPayroll As String = ""

        <APIChange>
        Public EmailNonPayrollTS As Boolean

        <APIChange>
        Public LockEndOfDay As Boolean

        <APIChange>
        Public AllowUnsubmit As Boolean

        <APIChange>
        Public PrintSubSitesSeparately As Boolean

        <APIChange>
        Public SiteMaintainsAccruals As Boolean

        <APIChange>
        Public AllowCentralAccrualImport As Boolean

        <APIChange>
        Public ShowCoverage As Boolean

        <APIChange>
        Public PortalURL As String = "portal.rostering.example"

        <APIChange>
        Public UsePortal As Boolean

        <APIChange>
        Public LateClockMessage As Boolean

        <APIChange>
        Public ShowRatios As Boolean

        <APIChange>
        Public UsingRalderex As Boolean

        <APIChange>
        Public AllowRosterUpdateAfterConfirmed As Boolean

        <APIChange>
        Public ShowPayrollCodeOnEndOfDay As Boolean

        <APIChange>
        Public UseOldInternetRoster As Boolean

        <APIChange>
        Public SiteDoesNotUseAccruals As Boolean

        ''' <summary>
        ''' The explicit False initializers from here on give the same value a bare Boolean
        ''' declaration would; in this class only FinishOnboardingAndSendWelcomeEmail starts True.
        ''' </summary>
        <APIChange>
        Public TESTING_MULTI_STORE_ROSTER As Boolean = False

        <APIChange>
        Public AllowFullAccessToAllSites As Boolean = False

        <APIChange>
        Public SRTM As Boolean = False

        <APIChange>
        Public AllowFinalisingRosters As Boolean = False

        ''' <summary>
        ''' Custom's constructor builds its two OptionalInteger fields, so Custom.ExtendDeptLength
        ''' and Custom.ExtendRoleLength can be read straight after a new GarviDexSettings is made.
        ''' </summary>
        <APIChange>
        Public Custom As New Custom

        <APIChange>
        Public ApplyBudgetPCLoadingToEOD As Boolean = False

        <APIChange>
        Public ShowClockOffset As Boolean = False

        ''' <summary>
        ''' ExternalClockTimesLocation's constructor sets Use to False and both strings to empty, so
        ''' this sub-object starts switched off with no Nothing strings.
        ''' </summary>
        <APIChange>
        Public PullClockTimes As New ExternalClockTimesLocation

        <APIChange>
        Public Version As BridaToVersion = BridaToVersion.NORMAL

        <APIChange>
        Public ForceTimeOffset As Boolean = False

        ''' <summary>
        ''' Holds TimeZone.SA from construction even while ForceTimeOffset is False; the two fields
        ''' are set independently and nothing here links them.
        ''' </summary>
        <APIChange>
        Public ForceTimeOffsetZone As TimeZone = TimeZone.SA

        <APIChange>
        Public AccountType As AccountType = AccountType.END_USER

        <APIChange>
        Public DemoExpiry As Date

        <APIChange>
        Public DisableLegacyLook As Boolean = False

        ''' <summary>
        ''' Flare's fields all have initializers, so this object starts with empty strings and
        ''' WebhookComplete False.
        ''' </summary>
        <APIChange>
        Public Flare As New Flare

        ''' <summary>
        ''' The only Boolean in this class that starts True, so a newly built record opts into this
        ''' behaviour unless a caller clears it.
        ''' </summary>
        <APIChange>
        Public FinishOnboardingAndSendWelcomeEmail As Boolean = True

        <APIChange>
        Public OpenFlareOnceOnboarded As Boolean = False

        <APIChange>
        Public RunningParallelPayrolls As Boolean = False

        <APIChange>
        Public ParallelPayrollFormat As PayrollFormat

        <APIChange>
        Public EnablePayroll As Boolean = False

        <APIChange>
        Public EnableHR As Boolean = False

        ''' <summary>
        ''' No initializer, so it holds its type's default until assigned; PayrollFormat and
        ''' ParallelPayrollFormat are left the same way.
        ''' </summary>
        <APIChange>
        Public Country As Country

        <APIChange>
        Public PayrollEarlyAdopter As Boolean = False

        <APIChange>
        Public HREarlyAdopter As Boolean = False

    End Class

    <Serializable()>
    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Flare
        ''' <summary>
        ''' None of Flare's fields carry APIChange, although the Flare field on GarviDexSettings
        ''' does.
        ''' </summary>
        Public AccountId As String = ""
        ''' <summary>
        ''' Separate from GarviDexSettings.APIKey and SMS.APIKey; the three key fields live on
        ''' different objects and no code here copies one into another.
        ''' </summary>
        Public APIKey As String = ""
        ''' <summary>
        ''' WebhookSubscriptionId and WebhookComplete are independent fields; nothing in this class
        ''' keeps the flag consistent with whether the id is empty.
        ''' </summary>
        Public WebhookSubscriptionId As String = ""
        Public WebhookComplete As Boolean = False
    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class ExternalClockTimesLocation

        ''' <summary>
        ''' Without these assignments Username and InstallCode would be Nothing, since they have no
        ''' initializers; after New they are empty strings, and Use is False as a Boolean would be
        ''' anyway.
        ''' </summary>
        Public Sub New()
            Use = False
            Username = ""
            InstallCode = ""
        End Sub

        <APIChange>
        Public Use As Boolean

        <APIChange>
        Public Username As String

        <APIChange>
        Public InstallCode As String

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Custom

        ''' <summary>
        ''' Both OptionalInteger fields get the same constructor arguments, so a new Custom never
        ''' has either of them as Nothing; every other field in Custom is a Boolean and starts
        ''' False.
        ''' </summary>
        Public Sub New()
            Me.ExtendDeptLength = New OptionalInteger(False, 14)
            Me.ExtendRoleLength = New OptionalInteger(False, 14)
        End Sub

        <APIChange>
        Public RosterBreakPrint As Boolean

        <APIChange>
        Public ShowClockTimesInNLRoster As Boolean

        <APIChange>
        Public PromptForRoleOrDeptAtClockOut As Boolean

        <APIChange>
        Public IncludeTSRolesForLinking As Boolean

        <APIChange>
        Public IncludeTSRolesForClocking As Boolean

        <APIChange>
        Public AllowDeptandRoleClockon As Boolean

        <APIChange>
        Public SnapPaidToClockTimes As Boolean

        <APIChange>
        Public ApplyAutoBreakOnPortalLeave As Boolean

        <APIChange>
        Public CentralImportProvidesDefaultEmailAddress As Boolean

        <APIChange>
        Public CentralImportProvidesDefaultMobileNo As Boolean

        <APIChange>
        Public CentralMaintainsQualifications As Boolean

        <APIChange>
        Public UseDeptImages As Boolean

        <APIChange>
        Public UseSurveyAtClockPoint As Boolean

        <APIChange>
        Public NoPromptForClockOnRoleOnDesktop As Boolean

        <APIChange>
        Public ExcludeMobileClockTimes As Boolean

        <APIChange>
        Public SuppressNoShiftWhenEmailingRoster As Boolean

        <APIChange>
        Public AllowRosterFromOpen As Boolean

        <APIChange>
        Public AllowRosterFromFirstPatient As Boolean

        <APIChange>
        Public UsingSimpleSalon As Boolean

        <APIChange>
        Public ExtendDeptLength As OptionalInteger

        <APIChange>
        Public ExtendRoleLength As OptionalInteger

        <APIChange>
        Public SiteUnderCentralCanCreateStaff As Boolean

        <APIChange>
        Public CanFinaliseEntireTimesheetAtOnce As Boolean

        <APIChange>
        Public UseOptAllows As Boolean

        <APIChange>
        Public ShowContractedHours As Boolean

        <APIChange>
        Public SingleDaySMSPublish As Boolean

        <APIChange>
        Public UserDepartmentRestrictionOnStaff As Boolean

        <APIChange>
        Public ShowRosterRoleInClocking As Boolean

        <APIChange>
        Public DisableAutoPays As Boolean

        <APIChange>
        Public EnableFlareHRBulkStaffImport As Boolean

        <APIChange>
        Public DisableDefaultJobCosting As Boolean

        <APIChange>
        Public OverrideBaseHourlyInXero As Boolean

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Site

        ''' <summary>
        ''' Empty: the string fields start empty through their initializers, the Booleans start
        ''' False and OverrideStartingWeekDayIndexPlusOne starts at 0.
        ''' </summary>
        Public Sub New()
        End Sub

        <APIChange>
        Public SiteName As String = ""

        <APIChange>
        Public FullSiteName As String = ""

        <APIChange>
        Public TABSLocationID As String = ""

        <APIChange>
        Public MaintainWageRates As Boolean

        <APIChange>
        Public ProcessOnAlternateFortnights As Boolean

        <APIChange>
        Public ProcessWeekly As Boolean

        <APIChange>
        Public Server As String = ""

        <APIChange>
        Public Password As String = ""

        <APIChange>
        Public Area As String = ""

        <APIChange>
        Public PayGroupBatch As String = ""

        <APIChange>
        Public SeparatePayrollForMainSite As String = ""

        <APIChange>
        Public OverrideStartingWeekDayIndexPlusOne As Integer

        <APIChange>
        Public UseACTAtek As Boolean

    End Class

    ''' <summary>
    ''' No constructor is declared, so VB supplies a public parameterless one, and the string
    ''' initializers still run when it is called.
    ''' </summary>
    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class SMS

        ''' <summary>
        ''' No initializer, so ReplyOption holds the default value of SMSReplyOption until set,
        ''' while Enabled starts False.
        ''' </summary>
        <APIChange>
        Public ReplyOption As SMSReplyOption

        <APIChange>
        Public MyEmail As String = ""

        <APIChange>
        Public MyMobile As String = ""

        <APIChange>
        Public Enabled As Boolean

        <APIChange>
        Public Username As String = ""

        <APIChange>
        Public Password As String = ""

        <APIChange>
        Public APIKey As String = ""

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class BusinessHours

        ''' <summary>
        ''' Span and ClockBeforeThisTimeIsClockOff are built here rather than by initializers;
        ''' either way both exist before New returns, and BlockLength has already received its
        ''' initializer value.
        ''' </summary>
        Public Sub New()
            Me.Span = New Period
            Me.ClockBeforeThisTimeIsClockOff = New Time
        End Sub

        <APIChange>
        Public Span As Period

        ''' <summary>
        ''' Byte limits the value to 0 through 255, so converting a larger Integer into it, for
        ''' example 300, throws OverflowException unless integer overflow checks are turned off.
        ''' </summary>
        <APIChange>
        Public BlockLength As Byte = 15

        <APIChange>
        Public ClockBeforeThisTimeIsClockOff As Time

    End Class

    ''' <summary>
    ''' Each of the six nested groups is created by New in its field initializer, and so are their
    ''' own sub-objects, so paths such as Control.LastSelected.Store or Roster.Printing.Compact.Type
    ''' can be read on a fresh instance.
    ''' </summary>
    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LoginSettings
        Inherits APICustomMongoListMember(Of Long)

        ''' <summary>
        ''' The base type is keyed by Long, unlike GarviDexSettings, whose base type takes no key
        ''' type.
        ''' </summary>
        Public Sub New()
        End Sub

        <APIChange>
        Public MYOBUser As String = ""

        ''' <summary>
        ''' Starts at 30, while LastInsertIntoShiftMins and ClockCompTolMins start at 0 because they
        ''' have no initializers.
        ''' </summary>
        <APIChange>
        Public MinShiftMins As Integer = 30

        <APIChange>
        Public LastInsertIntoShiftMins As Integer

        ''' <summary>
        ''' The only field in this class that starts True; SortTSByFirstName is set to False
        ''' explicitly, which matches the plain default.
        ''' </summary>
        <APIChange>
        Public ShowSurnameLast As Boolean = True

        <APIChange>
        Public SortTSByFirstName As Boolean = False

        <APIChange>
        Public MyEmail As String = ""

        <APIChange>
        Public ClockCompTolMins As Integer

        <APIChange>
        Public ClockCompHideNoClock As Boolean

        <APIChange>
        Public Control As New LoginControlSettings

        <APIChange>
        Public Roster As New LoginRosterSettings

        <APIChange>
        Public Time As New LoginTimeSettings

        <APIChange>
        Public Award As New LoginAwardSettings

        <APIChange>
        Public Reporting As New LoginReportingSettings

        <APIChange>
        Public WebApp As New LoginWebAppSettings

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LoginReportingSettings

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Created empty per instance and keyed by Long; each value is a PayComparisonEntry, whose
        ''' defaults are an empty PayGroup and a BaseRate of 0.
        ''' </summary>
        <APIChange>
        <APIKeyFieldName("StaffId")>
        <APIMaintainKeysDespiteDefaultValues>
        Public PayComparison As New APIDictionaryList(Of Long, PayComparisonEntry)

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class PayComparisonEntry

        ''' <summary>
        ''' Sets PayGroup to an empty string so it is never Nothing after New; BaseRate is left at
        ''' 0.
        ''' </summary>
        Public Sub New()
            Me.PayGroup = ""
        End Sub

        <APIChange>
        Public PayGroup As String

        ''' <summary>
        ''' Single keeps about seven significant digits, so a value such as 0.1 is stored only
        ''' approximately and can differ slightly after arithmetic or conversion to Double.
        ''' </summary>
        <APIChange>
        Public BaseRate As Single

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LoginControlSettings

        Public Sub New()
        End Sub

        <APIChange>
        Public LastSelected As New LastControlSettings

        <APIChange>
        Public Import As New StaffImportSettings

        <APIChange>
        Public PrintByPayrollCode As Boolean

        <APIChange>
        Public ReverseAvailability As Boolean

        ''' <summary>
        ''' Starts as an empty string, unlike LoginTimeSettings.ExportDirectory, which has no
        ''' initializer and starts as Nothing.
        ''' </summary>
        <APIChange>
        Public TSOutputPath As String = ""

        <APIChange>
        Public HideEmptyTSCols As Boolean

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class StaffImportSettings

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Empty list per instance; nothing here checks the stored integers for range or
        ''' duplicates.
        ''' </summary>
        <APIChange>
        Public Cols As New List(Of Integer)

        <APIChange>
        Public MatchByPayrollCode As Boolean

        <APIChange>
        Public Format As String = ""

        <APIChange>
        Public UpdateExisting As Boolean

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LastControlSettings

        ''' <summary>
        ''' No constructor is declared in LastControlSettings, so the implicit parameterless one
        ''' runs these initializers and every path field starts empty.
        ''' </summary>
        <APIChange>
        Public MeridianContractorsPath As String = ""

        <APIChange>
        Public ExportDir As String = ""

        <APIChange>
        Public MeridianDir As String = ""

        <APIChange>
        Public PayrollDir As String = ""

        <APIChange>
        Public AwardTesterSiteName As String = ""

        <APIChange>
        Public SiteStaffMemberWasCreatedIn As String = ""

        <APIChange>
        Public Store As String = ""

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LoginRosterSettings

        Public Sub New()
        End Sub

        <APIChange>
        Public LastSelected As New LastRosterSettings

        <APIChange>
        Public AllDeptsSelected As Boolean

        <APIChange>
        Public UseShortRosterPrintout As Boolean

        <APIChange>
        Public ReadReceipt As Boolean

        <APIChange>
        Public EmailWeekly As Boolean

        ''' <summary>
        ''' Built with OptionalString's parameterless constructor, whereas Custom builds its
        ''' OptionalInteger fields with explicit arguments.
        ''' </summary>
        <APIChange>
        Public EmailText As New OptionalString

        <APIChange>
        Public HideCosts As Boolean

        <APIChange>
        Public Printing As New LoginRosterPrintSettings

        <APIChange>
        Public InclNonWorkedHoursInPays As Boolean

        <APIChange>
        Public SetRatio As Boolean

        <APIChange>
        Public DisableBGImage As Boolean

        <APIChange>
        Public UseDeptColors As Boolean

        <APIChange>
        Public ConsolidateShifts As Boolean

        ''' <summary>
        ''' Defaults to FIRST_NAME_OR_DISPLAY_NAME; LoginTimeSettings has its own Sorting field of a
        ''' different enum type, starting at ROSTER, and the two are set separately.
        ''' </summary>
        <APIChange>
        Public Sorting As RosterSortingOption = RosterSortingOption.FIRST_NAME_OR_DISPLAY_NAME

        <APIChange>
        Public NewLook As New LoginRosterNewLookSettings

        <APIChange>
        Public DarkMode As Boolean = False

        <APIChange>
        Public AAAMode As Boolean = False

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LoginRosterNewLookSettings

        Public Sub New()
        End Sub

        <APIChange>
        Public OverrideTabs As Boolean

        <APIChange>
        Public TabWidth As Integer = 115

        <APIChange>
        Public TabFontSize As Single = 9.749999F

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LoginRosterPrintSettings

        Public Sub New()
        End Sub

        <APIChange>
        Public NoRosterColours As Boolean

        <APIChange>
        Public ByDept As Boolean

        <APIChange>
        Public TotHrs As Boolean

        <APIChange>
        Public Compact As New LoginRosterCompactPrintSettings

        <APIChange>
        Public Qualifications As Boolean

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LoginRosterCompactPrintSettings

        Public Sub New()


        End Sub

        ''' <summary>
        ''' Both compact-print enums get explicit starting members here, so a new instance does not
        ''' depend on which enum member has the value zero.
        ''' </summary>
        <APIChange>
        Public Type As CompactPrintingType = CompactPrintingType.DEPT_ROLE_TIME

        <APIChange>
        Public Colour As CompactPrintingColour = CompactPrintingColour.DEFAULT

        <APIChange>
        Public UltraCompactRows As Boolean

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LastRosterSettings

        <APIChange>
        Public ExportDir As String = ""

        <APIChange>
        Public NoCopyNames As Boolean

        <APIChange>
        Public ViewTSOnBudget As Boolean

        <APIChange>
        Public ViewTimesOnHoursTab As Boolean

        <APIChange>
        Public ViewTimesOnPaysHoursTab As Boolean

        <APIChange>
        Public TemplateIndex As Integer

        <APIChange>
        Public CreateRosterIndex As Integer

        <APIChange>
        Public RosterByEmp As Boolean

        <APIChange>
        Public Depts As New List(Of String)

        <APIChange>
        Public HideBaseRate As Boolean

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LoginTimeSettings

        Public Sub New()
        End Sub

        <APIChange>
        Public HideCosts As Boolean

        <APIChange>
        Public FlipClockTimes As Boolean

        ''' <summary>
        ''' The only string field in this class with no initializer, so it is Nothing on a fresh
        ''' instance and code reading it must allow for that.
        ''' </summary>
        <APIChange>
        Public ExportDirectory As String

        <APIChange>
        Public LastSelected As New LastTimeSettings

        <APIChange>
        Public HideRoleDept As Boolean

        <APIChange>
        Public ShowTerminated As Boolean

        <APIChange>
        Public Sorting As TimeSortingOption = TimeSortingOption.ROSTER

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LastTimeSettings

        <APIChange>
        Public EndOfDayDept As String = ""

        ''' <summary>
        ''' Kept alongside the single EndOfDayDept string; the list starts empty, and nothing here
        ''' keeps the two consistent.
        ''' </summary>
        <APIChange>
        Public EndOfDayDepts As New List(Of String)

        <APIChange>
        Public ExportToFile As String = ""

        ''' <summary>
        ''' EndOfDayOpt and PrintTSOpt have no initializers, so each holds its type's default until
        ''' assigned.
        ''' </summary>
        <APIChange>
        Public EndOfDayOpt As EndOfDayOpts

        <APIChange>
        Public ImportExportDir As String = ""

        <APIChange>
        Public PrintTSOpt As LastSelectedPrintTS

        <APIChange>
        Public HideEmptyRows As Boolean

        <APIChange>
        Public HideEmptyCols As Boolean

        <APIChange>
        Public HideManualCols As Boolean

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LoginAwardSettings

        <APIChange>
        Public LastExportDir As String = ""

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LoginWebAppSettings

        ''' <summary>
        ''' The explicit 0 gives the same value an Integer gets without an initializer.
        ''' </summary>
        <APIChange>
        Public SessionTimeout As Integer = 0

    End Class

End Class

' Declares the enumerations, a progress callback and the collection interfaces nested in Core, so
' other code names them as Core.X and passes options as these typed values instead of bare
' integers. Most enums give explicit numbers, and several are marked Serializable, so a member's
' number is what a serialised value carries. Inserting, removing or renumbering a member can
' change what an already stored number decodes to. Several enums repeat a concept with different
' numbering, and a cast between two of them maps by number, not by name. The interfaces let
' generic code handle list and dictionary types through Object-typed members and TypeOf tests.
Imports Newtonsoft.Json
Imports System.ComponentModel

Partial Public Class Core

#Region "Public Enumerated Types"

    ''' <summary>
    ''' Reports progress as one Integer; the delegate itself does not bound the value to 0..100, so
    ''' a caller that needs that range must clamp it.
    ''' </summary>
    Public Delegate Sub Progress(Percentage As Integer)

    ''' <summary>
    ''' No values are given, so the members number 0, 1 and 2 in order, and an unassigned field of
    ''' this type reads as Boolean.
    ''' </summary>
    Public Enum FieldNotSetType
        [Boolean]
        [String]
        [Array]
    End Enum

    Public Enum FieldNotSetCollection
        Staff
        StaffDetail
    End Enum

    ''' <summary>
    ''' Has the same three numbers as enumEndOfDayOpts below, but the two are separate types, so
    ''' moving a value between them needs an explicit cast, which keeps the number.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum EndOfDayOpts
        SHOW_ALL = 0
        HIDE_MATCH_ROSTER = 1
        HIDE_NO_PAY = 2
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum ExceptType
        ''' <summary>
        ''' Each of the first twelve members, &amp;H1 through &amp;H800, is its own single bit, so
        ''' for example STARTS_BEFORE Or ENDS_AFTER gives &amp;H240, and testing that value with And
        ''' &amp;H40 finds STARTS_BEFORE.
        ''' </summary>
        SPANS_TIME = &H1
        DOES_NOT_SPAN_TIME = &H2
        MAJORITY_BEFORE = &H4
        MAJORITY_AFTER = &H8
        IS_LONGER_THAN = &H10
        IS_SHORTER_THAN = &H20
        STARTS_BEFORE = &H40
        STARTS_AFTER = &H80
        ENDS_BEFORE = &H100
        ENDS_AFTER = &H200
        STARTS_BETWEEN = &H400
        OVER_HOURS_IN_A_DAY_INCL_ROLES_EX_OT = &H800
        OVER_HOURS_IN_A_DAY_EX_ROLES_EX_OT = &H13E8
        ENDS_BETWEEN = &H27D0
        OVER_HOURS_IN_A_DAY_IN_THIS_ROLE = &H4FA0
        OVER_HOURS_IN_A_SPLIT_BEFORE_BREAK = &H9F40
        SPLIT_STARTS_BEFORE = &H13E80
        SPLIT_STARTS_AFTER = &H27D00
        SPLIT_IS_LONGER_THAN = &H4FA00
        SPLIT_IS_SHORTER_THAN = &H9F400
        OVER_HOURS_IN_A_DAY_IN_TS_COLUMN = &H13E800
        BREAK_BETWEEN_SHIFT_MORE_THAN_BUT_LESS_THAN = &H27D000
        ONCE_HOURS_GO_PAST_TIME = &H4FA000
        SPLIT_ENDS_BEFORE = &H9F4000
        SPLIT_ENDS_AFTER = &H13E8000
        WORKED_THIS_DAY_LAST_4_WEEKS = &H27D0000
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum ProximityType
        SITE = 0
        DEPARTMENT = 1
        ROLE = 2
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum OnboardingStatus
        DO_NOT_ONBOARD = 0
        AVAILABLE_FOR_ONBOARDING = 1
        ONBOARDING = 2
        ONBOARDED = 3
        EXPORTED = 4
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum RoleOption
        ''' <summary>
        ''' Numbers are explicit, 0 to 11, so an unassigned field reads as USE_RULES.
        ''' </summary>
        USE_RULES = 0
        PROCESS_NORMALLY = 1
        USE_RULES_AND_ALSO_PROCESS_NORMALLY = 2
        MARK_AS_OT = 3
        PROCESS_NORMALLY_FOR_PENALTIES_ONLY = 4
        USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_PENALTIES_ONLY = 5
        USE_RULES_AND_ACCOUNT_FOR_PENALTIES = 6
        USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE = 7
        PROCESS_NORMALLY_FOR_NON_CORE_ONLY = 8
        USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_NON_CORE_ONLY = 9
        USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY = 10
        MARK_AS_OT_AND_USE_RULES = 11
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum RoleOTOption
        REMOVE = 0
        PROCESS_NORMAL_OT_RULES = 1
        USE_RULES = 2
        USE_SAME_RULES_AS_WHEN_NOT_IN_OT = 3
        USE_RULES_AND_PROCESS_NORMAL_OT_RULES = 4
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum RoleDeptClockOnAction
        NONE = 0
        SPLIT_SHIFT = 1
        WHOLE_SHIFT_GETS_CLOSEST = 2
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum enumEndOfDayOpts
        SHOW_ALL = 0
        HIDE_MATCH_ROSTER = 1
        HIDE_NO_PAY = 2
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum RosterSortOption
        ''' <summary>
        ''' Numbered differently from RosterSortingOption further down, where START_TIME is 4 rather
        ''' than 9, so a cast between the two sort enums lands on a different option.
        ''' </summary>
        SURNAME = 0
        FIRST_NAME = 1
        PAYROLL_CODE_THEN_FIRST_NAME = 2
        PAYROLL_CODE_THEN_SURNAME = 3
        DEPARTMENT_THEN_FIRST_NAME = 4
        DEPARTMENT_THEN_SURNAME = 5
        ROSTER_BY_EMPLOYEE = 6
        ROLE_THEN_FIRST_NAME = 7
        ROLE_THEN_SURNAME = 8
        START_TIME = 9
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum RosterPublishOption
        EMAIL = 0
        PORTAL_ONLY = 1
        SMS = 2
        NO_PUBLISH = 3
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum LeaveBehaviourIntoRoster
        ''' <summary>
        ''' Numbering starts at 1 and no member has 0, so an unassigned field holds a number that
        ''' matches neither member.
        ''' </summary>
        InsertLeaveShift_Into_Roster = 1
        RemoveRosterShift_And_UseLeaveShift = 2
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum ShiftEndType
        ''' <summary>
        ''' Each number equals start kind times 3 plus end kind, with starts NORMAL, FROM_OPEN and
        ''' FIRST_PATIENT as 0, 1 and 2 and ends none, UNTIL_CLOSE and UNTIL_REQUIRED as 0, 1 and 2;
        ''' for example FIRST_PATIENT_UNTIL_REQUIRED is 2 * 3 + 2 = 8, so value \ 3 gives the start
        ''' and value Mod 3 the end.
        ''' </summary>
        NORMAL = 0
        UNTIL_CLOSE = 1
        UNTIL_REQUIRED = 2
        FROM_OPEN = 3
        FROM_OPEN_UNTIL_CLOSE = 4
        FROM_OPEN_UNTIL_REQUIRED = 5
        FIRST_PATIENT = 6
        FIRST_PATIENT_UNTIL_CLOSE = 7
        FIRST_PATIENT_UNTIL_REQUIRED = 8
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum TimesheetType
        ''' <summary>
        ''' ORIGINAL and TIMESHEET share 0, so ToString or Enum.GetName on 0 may return either name;
        ''' compare these by value, not by their text.
        ''' </summary>
        ORIGINAL = 0
        PAYROLL = 1
        ' A site's own timesheet, as the payroll merge reads it.
        TIMESHEET = ORIGINAL
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum PAYGClassification
        ''' <summary>
        ''' Regular is 0, so an unassigned classification reads as Regular.
        ''' </summary>
        Regular = 0
        Horticultural_or_shearing_industry = 1
        Actor_variety_artist_or_other_entertainer = 2
        Working_holiday_maker = 3
        Seasonal_worker_programme = 4
        Foreign_Resident = 5
        No_TFN = 6
        ATO_Defined = 7
        Voluntary_Agreement = 8
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum EmploymentBasis
        ''' <summary>
        ''' Not_Set is 0, so a field of this type that was never assigned reads as Not_Set.
        ''' </summary>
        Not_Set = 0
        Full_Time = 1
        Part_Time = 2
        Casual = 3
        Labour_Hire = 4
        Voluntary_Agreement = 5
        Death_Beneficiary = 6
        Non_Employee = 7
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum FlareEmploymentBasis
        ''' <summary>
        ''' Numbered apart from EmploymentBasis, so a direct cast goes by number and not by name;
        ''' for example EmploymentBasis.Casual (3) cast to this type becomes LabourHire, and
        ''' translating between the two needs an explicit mapping.
        ''' </summary>
        FullTime = 0
        PartTime = 1
        Casual = 2
        LabourHire = 3
        SuperIncomeStream = 4
        CommissionOnly = 5
        FixedTerm = 6
        Contractor = 7
        FixedTermPartTime = 8
        Volunteer = 9
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum TFNStatus
        ''' <summary>
        ''' The first member, Provided, is 0, so a TFNStatus that was never assigned reads as
        ''' Provided.
        ''' </summary>
        Provided
        Employee_has_advised_application_or_enquiry_is_lodged
        Employee_has_claimed_an_exemption_under_18_low_income
        Employee_has_claimed_an_exemption_pensioner
        Not_Provided
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum MedicareLevyVariation
        None
        Half_levy_exemption_claimed
        Full_levy_exemption_claimed
        Reduction
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum PensionerStatus
        Not_a_pensioner
        [Single]
        Member_of_a_couple
        Member_of_an_illness_separated_couple
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum State
        ''' <summary>
        ''' Implicit numbering gives Not_Set 0, AAT 1 and so on to WA 9, so adding a member anywhere
        ''' but the end shifts every later state's number.
        ''' </summary>
        Not_Set
        AAT
        ACT
        NSW
        NT
        QLD
        SA
        TAS
        VIC
        WA
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum EntityType
        ''' <summary>
        ''' ABN is 0 and is therefore the value of an unassigned EntityType.
        ''' </summary>
        ABN
        ACN
        ARBN
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum DeptsControlledBy
        ''' <summary>
        ''' Explicit values 0 to 2, with SITE as the default.
        ''' </summary>
        SITE = 0
        CENTRAL = 1
        BRIDATO = 2
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum DeptOptions
        ''' <summary>
        ''' ALLOW_SETUP_AT_SITE is 5, which is 4 Or 1, so it carries the ROSTER_BY_DEPARTMENT bit:
        ''' (ALLOW_SETUP_AT_SITE And ROSTER_BY_DEPARTMENT) is nonzero and
        ''' HasFlag(ROSTER_BY_DEPARTMENT) returns True for it.
        ''' </summary>
        NO_DEPARTMENTS = 0
        ROSTER_BY_DEPARTMENT = 1
        ALLOW_SETUP_AT_SITE = 5
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum LastSelectedPrintTS
        PRINT_TIMESHEET = 0
        PRINT_BY_PAY_GROUP = 1
        PRINT_BY_DEPARTMENT = 2
        PRINT_DETAILED = 3
    End Enum

    <Serializable(), Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum MYOBEdition
        PLUS = 0
        PREMIER = 1
        ENTERPRISE = 2
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum SubmittingMethod
        ''' <summary>
        ''' NO_SUBMIT is 0, so an unassigned method means nothing is submitted under these names.
        ''' </summary>
        NO_SUBMIT = 0
        SUBMIT_TO_CENTRAL = 1
        EMAIL_TO_PAYROLL = 2
        SUBMIT_TO_FILE = 3
        SUBMIT_TO_DB = 4
        SUBMIT_LOCAL = 5
        CONFIRM_BUT_DONT_SUBMIT = 6
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum UserType
        ''' <summary>
        ''' Explicit values 0 to 6, with END_USER as the default.
        ''' </summary>
        END_USER = 0
        BRIDATO_INTERNAL = 1
        API_INTEGRATOR = 2
        DEMO_BRIDATO = 3
        DEMO_CLIENT = 4
        TESTING = 5
        API_SANDBOX = 6
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum TimeZone
        SA = 0
        NT = 1
        WA = 2
        ACT_NSW_TAS_VIC = 3
        QLD = 4
        NEW_ZEALAND = 5
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum POSType
        ''' <summary>
        ''' No member uses 5 or 6, so a stored 5 or 6 converts to a POSType that matches no name and
        ''' falls through any Select Case on its members.
        ''' </summary>
        RALDEREX = 0
        Z_SOFTWARE = 1
        BRIDATO_API = 2
        BLUIZE = 3
        MYOB = 4
        DOSHII = 7
        LOTS = 8
        HANDL = 9
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum ScannerThreshold
        HIGH = 0
        MEDIUM = 1
        LOW = 2
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum BridaToVersion
        NORMAL = 0
        LITE = 1
        SCHOOLS = 2
    End Enum

    Public Enum TimingOfRateChange
        ACTUAL_DATE = 0
        START_OF_THIS_PAY_PERIOD = 1
        START_OF_NEXT_PAY_PERIOD = 2
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum SMSReplyOption
        MOBILE = 0
        EMAIL = 1
        POLL = 2
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum PayrollMappingType
        REMUNERATION
        DEDUCTION
        SUPERANNUATION
        FRINGE_BENEFIT
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum PayrollFormat
        ''' <summary>
        ''' Numbers run from 0 to 73 with no member for 13, 52 or 57, so a stored value that holds
        ''' one of those numbers matches no name.
        ''' </summary>
        MICROPAY_DALSALIO = 0
        ADP = 1
        WAGELINK = 2
        CSV_FILES = 3
        MYOB = 4
        QUICKBOOKS = 5
        TABS = 6
        LANDMARK = 7
        WAGELINK_DEPARTMENT_XMLS = 8
        INTEGRATED_PAYROLL_SYSTEMS = 9
        PAYPAC = 10
        ATTACHE = 11
        MICROPAY_MERIDIAN = 12
        ATTACHE_SINGLE_FILE = 14
        XERO_API = 15
        RECKON = 16
        WAGEEASY = 17
        TALDETEC = 18
        MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES = 19
        TALDETEC_CROSS_CHARGING = 20
        MYOB_CLOUD = 21
        SYBIZ = 22
        ROCKFAST = 23
        ADP_PAYFORCE = 24
        MYOB_TEXT_FILE = 25
        RECKON_IIF_FILE = 26
        PAYS_ONLINE = 27
        MYOB_EXO = 28
        DATAPAY = 29
        ATTACHE_BI = 30
        E_PAYDAY_CSV = 31
        ACCRIVIA = 32
        EMPLOYMENT_INNOVATIONS = 33
        XML = 34
        XML_DEPARTMENTS = 35
        RECKON_HOSTED = 36
        PRECEDA = 37
        KEYPAY = 38
        SYMPAC = 39
        PAYTEK = 40
        MICROSOFT_NAV = 41
        FLAREHR = 42
        SAPPHIRE_ONE = 43
        RECKON_ONE = 44
        SMOOTHPAY = 45
        XERO_WEB_AUTH_ONCE = 46
        MYOB_WEB_AUTH_ONCE = 47
        ASCENDER = 48
        REDCAT = 49
        INFINET_CLOUD = 50
        PAY_PACK = 51
        MYOB_ADVANCED_CSV = 53
        E_PAYROLL_CSV = 54
        CLOCK_ON = 55
        HR3 = 56
        RECKON_HOSTED_AUTH_ONCE = 58
        NORVOTOR = 59
        ACCENTIS = 60
        PAY_FOCUS = 61
        COMPANION_SOFTWARE = 62
        HR3_TEXT_FILE = 63
        MYOB_IMS = 64
        CRYSTAL_PAYROLL_CSV = 65
        PAY_SAUCE_CSV = 66
        IPAYROLL = 67
        MYOB_ADVANCED_API = 68
        MYOB_ACE = 69
        SMARTLY = 70
        KEYPAY_TIMES = 71
        SAASU = 72
        VIEWPOINT = 73

        ''' <summary>
        ''' Lies outside the 0 to 73 run, so a test such as value &lt;= VIEWPOINT leaves BRIDATO
        ''' out.
        ''' </summary>
        BRIDATO = 69420
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum TaskRepetition
        ''' <summary>
        ''' Implicit numbering makes NONE 0, Daily 1 and so on to Nth_X_Of_Month 6, so the default
        ''' is NONE and new members belong at the end.
        ''' </summary>
        NONE
        Daily
        Weekly
        Fortnightly
        Monthly
        Annually
        Nth_X_Of_Month
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum HRCustomFieldType
        ''' <summary>
        ''' Implicit numbers 0 to 8, with Text as the default field type.
        ''' </summary>
        Text
        Number
        [Date]
        Time
        DateTime
        [Option]
        MultiOption
        Flag
        Hyperlink
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum HRCustomPlaceholderType
        ''' <summary>
        ''' Text, Option and MultiOption match HRCustomFieldType in name but not in number beyond
        ''' Text, since Option is 1 here and 5 there.
        ''' </summary>
        Text
        [Option]
        MultiOption
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum HRTaskTemplateBasisDate
        ''' <summary>
        ''' NONE is 0, so a template that never set its basis date reads as NONE.
        ''' </summary>
        NONE
        After_task_creation_date
        Before_employee_start_date
        After_employee_start_date
        Before_employee_birth_date
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum HRTaskTemplateDuePeriod
        Days
        Months
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum HRTaskType
        None
        Sign_Contract
        Sign_Policy
        Complete_Onboarding
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum HRWorkFlowType
        STAFF
        EMAIL
        ORGCHART
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags>
    Public Enum HRWorkflowStageType
        HTML
        Contract
        Policy
        Payroll_details
        Super_details
        Banking_details
        Custom_data
        Document_upload
        Personal_details
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Enum HRDocumentType_Internal
        ''' <summary>
        ''' Private, and numbered implicitly from EMPLOYEE_DOCUMENT = 0, so inserting a member
        ''' before others renumbers them, and HRDocumentType below moves with it because it copies
        ''' these constants.
        ''' </summary>
        EMPLOYEE_DOCUMENT
        CONTRACT_TEMPLATE
        CONTRACT_TEMPLATE_LIBRARY
        IN_FLIGHT_CONTRACT
        POLICY
        POLICY_LIBRARY
        IN_FLIGHT_POLICY
        ONBOARDING_TEMPLATE
        ONBOARDING_TEMPLATE_LIBRARY
        IN_FLIGHT_ONBOARDING
        ONBOARDING_CONTRACT
        ONBOARDING_POLICY
    End Enum

    ' HR_ListStaffDocs sends the number of HEAD (0) as its Type.
    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum HRDocumentVersion
        HEAD
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum HRDocumentType
        ''' <summary>
        ''' Exposes only six of the internal kinds, with their internal numbers, for example
        ''' CONTRACT_TEMPLATE 1 and POLICY 4, so a public value cast to Integer is the same number
        ''' the internal enum uses; 0 and 7 to 11 have no public name.
        ''' </summary>
        CONTRACT_TEMPLATE = HRDocumentType_Internal.CONTRACT_TEMPLATE
        CONTRACT_TEMPLATE_LIBRARY = HRDocumentType_Internal.CONTRACT_TEMPLATE_LIBRARY
        IN_FLIGHT_CONTRACT = HRDocumentType_Internal.IN_FLIGHT_CONTRACT
        POLICY = HRDocumentType_Internal.POLICY
        POLICY_LIBRARY = HRDocumentType_Internal.POLICY_LIBRARY
        IN_FLIGHT_POLICY = HRDocumentType_Internal.IN_FLIGHT_POLICY
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum RosterType
        ''' <summary>
        ''' ROSTER is 0 and is the default.
        ''' </summary>
        ROSTER
        ROTATING
        TEMPLATE
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum IncomeType
        ''' <summary>
        ''' The five members match the first five of RemunerationType in name and number, 0 to 4, so
        ''' a cast keeps the meaning in that direction; going back, LEAVE (5) and later values have
        ''' no IncomeType name.
        ''' </summary>
        REGULAR
        OVERTIME
        BONUS_OR_COMMISSION
        DIRECTORS_FEES
        CDEP
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum RemunerationType
        REGULAR
        OVERTIME
        BONUS_OR_COMMISSION
        DIRECTORS_FEES
        CDEP
        LEAVE
        [ALLOWANCE]
        [SALARY_SACRIFICE]
        [LUMP_SUM]
        [ETP]
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum RosterSortingOption
        FIRST_NAME_OR_DISPLAY_NAME
        SURNAME_OR_DISPLAY_NAME
        PAYROLL_CODE
        DEPARTMENT_ALPHA
        START_TIME
        END_TIME
        ROSTER_BY_EMPLOYEE
        ROLE
        START_TIME_ROLE_EMPNAME
        DEPARTMENT_CUSTOM
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum TimeSortingOption
        ''' <summary>
        ''' ROSTER takes 0, which pushes FIRST_NAME_OR_DISPLAY_NAME to 1, where RosterSortingOption
        ''' has it at 0, so the two sort enums do not line up by number.
        ''' </summary>
        ROSTER
        FIRST_NAME_OR_DISPLAY_NAME
        SURNAME_OR_DISPLAY_NAME
        PAYROLL_CODE
        DEPARTMENT
        START_TIME
        END_TIME
        ROSTER_BY_EMPLOYEE
        ROLE
    End Enum

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum NoteType
        STAFF
        DEPARTMENT
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum TaxScaleType
        ''' <summary>
        ''' Implicit numbers 0 to 11, so the first scale is what an unassigned TaxScaleType holds.
        ''' </summary>
        Tax_free_threshold_claimed__NAT_1004
        Tax_free_threshold_not_claimed__NAT_1004
        Foreign_resident__NAT_1004
        Full_exemption_from_Medicare_levy__NAT_1004
        Half_exemption_from_Medicare_levy__NAT_1004
        Pensioner_single__NAT_4466
        Pensioner_illness__NAT_4466
        Pensioner_couple__NAT_4466
        Actors_tax_free_threshold_claimed__NAT_1023
        Actors_tax_free_threshold_not_claimed__NAT_1023
        HELP_tax_free_threshold_claimed__NAT_3539
        HELP_tax_free_threshold_not_claimed__NAT_3539
    End Enum

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Enum RequestType
        ''' <summary>
        ''' The square brackets only escape the names, so ToString returns exactly GET, POST,
        ''' DELETE, PUT or PATCH, the HTTP method words.
        ''' </summary>
        [GET]
        [POST]
        [DELETE]
        [PUT]
        [PATCH]
    End Enum
#End Region

#Region "Public Interfaces"
    ' Markers only: the serialiser and the diff test for these list types with TypeOf.
    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Interface IAPIMongoList
    End Interface

    ''' <summary>
    ''' Separate from IAPIMongoList, so a TypeOf test can treat the two kinds of list differently.
    ''' </summary>
    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Interface IAPICustomMongoList
    End Interface

    ''' <summary>
    ''' Items go in and out as Object, so one TypeOf check covers any element type, and callers cast
    ''' items back to their own type.
    ''' </summary>
    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Interface IAPIUnorderedUniqueList
        ReadOnly Property Count As Integer
        ReadOnly Property LastIndexOf(item As Object) As Integer
        Default Property Item(index As Integer) As Object
        Sub Add(ByVal item As Object)

        Sub RemoveAt(ByVal index As Integer)
        Sub Insert(ByVal index As Integer, ByVal item As Object)
    End Interface

    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Interface IAPIDictionaryList(Of TKey, TValue)
        ''' <summary>
        ''' Keys is read by position, not by key, so a caller can walk an implementation's keys in
        ''' order and then use ContainsKey or ContainsValue to test for membership.
        ''' </summary>
        ReadOnly Property Keys(index As Integer) As TKey
        ReadOnly Property ContainsKey(key As TKey) As Boolean

        ReadOnly Property ContainsValue(checkvalue As TValue) As Boolean

    End Interface
#End Region

End Class

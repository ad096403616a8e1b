Namespace WelroDex
''' <summary>
''' Members without an explicit value are numbered from 0 in declaration order, so inserting or
''' moving one renumbers every member after it and changes any value already stored.
''' </summary>
Public Module modEnums

    ''' <summary>
    ''' NORMAL is 0, the value an unset field of this type holds.
    ''' </summary>
    <Serializable()> _
    <Flags()> _
    Public Enum enmVersion
        NORMAL
        ''' <summary>
        ''' Square brackets only escape the identifier; the member is still named LITE.
        ''' </summary>
        [LITE]
        SCHOOLS
    End Enum

    Public Enum enmCountry
        AU
        NZ
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmTimeZone
        SA
        NT
        WA
        ACT_NSW_TAS_VIC
        QLD
        NEW_ZEALAND
    End Enum

    ''' <summary>
    ''' RALDEREX is 0, so an unset field reads as RALDEREX.
    ''' </summary>
    <Serializable()> _
    <Flags()> _
    Public Enum enmSalesType
        RALDEREX
        Z_SOFTWARE
        BRIDATO_API
        BLUIZE
        MYOB
        ''' <summary>
        ''' Explicit 7 leaves 5 and 6 unused; LOTS follows as 8 and HANDL as 9.
        ''' </summary>
        DOSHII = 7
        LOTS
        HANDL
    End Enum

    ''' <summary>
    ''' Add new formats before BRIDATO, where they number on from 74; placed after it they would
    ''' start at 69421.
    ''' </summary>
    <Serializable()> _
    <Flags()> _
    Public Enum enmPayrollFormat
        MICROPAY_DALSALIO
        ADP
        WAGELINK
        CSV_FILES
        MYOB
        QUICKBOOKS
        TABS
        LANDMARK
        WAGELINK_DEPARTMENT_XMLS
        INTEGRATED_PAYROLL_SYSTEMS
        PAYPAC
        ATTACHE
        MICROPAY_MERIDIAN
        ''' <summary>
        ''' Explicit 14 leaves 13 unused; members after it count on from 15.
        ''' </summary>
        ATTACHE_SINGLE_FILE = 14
        XERO_API
        RECKON
        WAGEEASY
        TALDETEC
        MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
        TALDETEC_CROSS_CHARGING
        MYOB_CLOUD
        SYBIZ
        ROCKFAST
        ADP_PAYFORCE
        MYOB_TEXT_FILE
        RECKON_IIF_FILE
        PAYS_ONLINE
        MYOB_EXO
        DATAPAY
        ATTACHE_BI
        E_PAYDAY_CSV
        ACCRIVIA
        EMPLOYMENT_INNOVATIONS
        XML
        XML_DEPARTMENTS
        RECKON_HOSTED
        PRECEDA
        KEYPAY
        SYMPAC
        PAYTEK
        MICROSOFT_NAV
        FLAREHR
        SAPPHIRE_ONE
        RECKON_ONE
        SMOOTHPAY
        XERO_WEB_AUTH_ONCE
        MYOB_WEB_AUTH_ONCE
        ASCENDER
        REDCAT
        INFINET_CLOUD
        PAY_PACK
        MICROPAY_DRALATOR
        MYOB_ADVANCED_CSV
        E_PAYROLL_CSV
        CLOCK_ON
        HR3
        ''' <summary>
        ''' Explicit 58 leaves 57 unused; the run then ends with VIEWPOINT at 73.
        ''' </summary>
        RECKON_HOSTED_AUTH_ONCE = 58
        NORVOTOR
        ACCENTIS
        PAY_FOCUS
        COMPANION_SOFTWARE
        HR3_TEXT_FILE
        MYOB_IMS
        CRYSTAL_PAYROLL_CSV
        PAY_SAUCE_CSV
        IPAYROLL
        MYOB_ADVANCED_API
        MYOB_ACE
        SMARTLY
        KEYPAY_TIMES
        SAASU
        VIEWPOINT
        ''' <summary>
        ''' Formats the code names that the cloud's list (Core.PayrollFormat) does not number: they
        ''' follow VIEWPOINT, so no setting read from the cloud takes them. NONE is no format.
        ''' </summary>
        NONE = -1
        PAY2G2 = 74
        Approve_For_Payroll
        ATTACHE_V7
        F1
        MYOB_ACCOUNTRIGHT
        MYOB_ACCOUNTRIGHT_LIVE
        MYOB_ESSENTIALS
        PAYAUTOMATE_MACH1
        PAYDAY_FILLER
        PAYROLL_HERO
        PAY_GLIDE
        PAY_TO_GO
        REALTIME
        SMARTPAY
        SUN_SYSTEMS
        XERO_PAYROLL
        XERO_PAYROLL_UK
        XERO_RAAS

        ''' <summary>
        ''' Set far above the sequential run so later numbering cannot reach it.
        ''' </summary>
        BRIDATO = 69420
    End Enum

    <Serializable()> _
    Public Enum enmRosterSort
        FIRST_NAME_OR_DISPLAY_NAME
        SURNAME_OR_DISPLAY_NAME
        PAYROLL_CODE ' leave for legacy use
        DEPARTMENT_ALPHA
        START_TIME
        END_TIME
        ROSTER_BY_EMPLOYEE
        ROLE
        START_TIME_ROLE_EMPNAME
        DEPARTMENT_CUSTOM
        ' The pays list sorts staff by these names.
        StaffSurname = SURNAME_OR_DISPLAY_NAME
        StaffFirstName = FIRST_NAME_OR_DISPLAY_NAME
    End Enum

    <Serializable()> _
    Public Enum enmTimeSort
        ROSTER                  ' all jobs per shift per employee before moving on to second employee
        ''' <summary>
        ''' XmlEnum keeps the XML text equal to the matching enmRosterSort name; changing it stops
        ''' earlier XML from reading back, while renaming the member does not.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("FIRST_NAME_OR_DISPLAY_NAME")> _
        FIRST_NAME
        ''' <summary>
        ''' Same mapping as FIRST_NAME, to SURNAME_OR_DISPLAY_NAME.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("SURNAME_OR_DISPLAY_NAME")> _
        SURNAME
        PAYROLL_CODE            ' leave for legacy use
        DEPARTMENT
        START_TIME
        END_TIME
        ROSTER_BY_EMPLOYEE
        ROLE
        ROSTER_STAFF_NAME_ORDER
    End Enum

    ''' <summary>
    ''' Values 0 to 8 follow declaration order; combined names such as FROM_OPEN_UNTIL_CLOSE are
    ''' members of their own, not an Or of two others.
    ''' </summary>
    <Serializable()> _
    <Flags()> _
    Public Enum enmSplitEnds
        NORMAL
        UNTIL_CLOSE
        UNTIL_REQUIRED
        FROM_OPEN
        FROM_OPEN_UNTIL_CLOSE
        FROM_OPEN_UNTIL_REQUIRED
        FIRST_PATIENT
        FIRST_PATIENT_UNTIL_CLOSE
        FIRST_PATIENT_UNTIL_REQUIRED
        ' Each piece keeps its own end type rather than one for the whole shift.
        USE_GLOBAL
    End Enum

    <Serializable()> _
    Public Enum enmRoleOptions
        ''' <summary>
        ''' Values run 0 to 12 in declaration order, so new options go after the last member.
        ''' </summary>
        USE_RULES
        PROCESS_NORMALLY
        USE_RULES_AND_ALSO_PROCESS_NORMALLY
        MARK_AS_OT
        PROCESS_NORMALLY_FOR_PENALTIES_ONLY
        USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_PENALTIES_ONLY
        USE_RULES_AND_ACCOUNT_FOR_PENALTIES
        USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE
        PROCESS_NORMALLY_FOR_NON_CORE_ONLY
        USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_NON_CORE_ONLY
        USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY
        MARK_AS_OT_AND_USE_RULES
        PROCESS_NORMALLY_BUT_USE_ALTERNATE_MAPPINGS
    End Enum

    <Serializable()> _
    Public Enum enmRoleOTOptions
        REMOVE
        PROCESS_NORMAL_OT_RULES
        USE_RULES
        USE_SAME_RULES_AS_WHEN_NOT_IN_OT
        USE_RULES_AND_PROCESS_NORMAL_OT_RULES
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmDeptOptions
        NO_DEPARTMENTS
        ROSTER_BY_DEPARTMENT
        ''' <summary>
        ''' Explicit 5 leaves 2 to 4 unused.
        ''' </summary>
        ALLOW_SETUP_AT_SITE = 5
    End Enum

    <Serializable()> _
    Public Enum enmRosterSortOptions
        SORT_BY_SURNAME
        SORT_BY_FIRST_NAME
        SORT_BY_PAYROLL_CODE_THEN_FIRST_NAME
        SORT_BY_PAYROLL_CODE_THEN_SURNAME
        SORT_BY_DEPARTMENT_THEN_FIRST_NAME
        SORT_BY_DEPARTMENT_THEN_SURNAME
        SORT_BY_ROSTER_BY_EMPLOYEE
        SORT_BY_ROLE_THEN_FIRST_NAME
        SORT_BY_ROLE_THEN_SURNAME
        SORT_BY_START_TIME
        ' The department sorts the day-by-day print sorts each day by (RosterPrintDayHead); no
        ' roster setting offers them yet.
        SORT_BY_DEPARTMENT
        SORT_BY_DEPARTMENT_THEN_START_TIME
        SORT_BY_DEPARTMENT_ROLECODE_ALPHABETICALLY_THEN_BY_WCUCODE
        SORT_BY_DEPARTMENT_ROLECODE_ALPHABETICALLY_THEN_BY_SWAPPED_WCUCODE
        SORT_BY_DEPARTMENT_ROLECODE_ALPHABETICALLY_THEN_BY_STAFF_SURNAME
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmDefaultMethod
        PAY_BY_ROSTER
        PAY_BY_CLOCK_TIMES
        PAY_BY_ROSTER_EXCLUDING_EMPLOYEES_WITHOUT_CLOCK_TIMES
        PAY_BY_ROSTER_INCLUDING_EMPLOYEES_WITH_CLOCK_TIMES
        ' UpdateDay pays plain roster times under this name.
        PAY_BY_ROSTER_WORKED = PAY_BY_ROSTER
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmDaylightSaving
        ACCEPT_LOCAL_SETTINGS
        FORCE_DAYLIGHT_SAVING
        FORCE_NORMAL
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmCompactPrinting
        ROLE_TIME
        DEPT_TIME
        DEPT_ROLE_TIME
        TIME_ONLY
        ' The compact print's role-first layouts (role, qualifications, time) under the names
        ' its two printers test for.
        TIME_AND_ROLE = ROLE_TIME
        GROUP_DEPT_TIME = ROLE_TIME
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmCompactPrintingColour
        DEFAULT_COLOUR
        ROLE_COLOUR
        DEPT_COLOUR
        QUALIFICATION_COLOUR
        ' The department colouring of the compact roster grid.
        DEPARTMENT_COLOUR = DEPT_COLOUR
        ' Role colours where the split has a role, otherwise its department's colours.
        ROLE_DEPT_COLOUR = 4
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmBreakPrinting
        PRINT_BREAK_HOURS
        PRINT_BREAK_TIMES
        DO_NOT_PRINT_BREAKS
        ' Printing the break's length, as the weekly roster calls it.
        PRINT_BREAK_LENGTH = PRINT_BREAK_HOURS
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmProximityType
        SITE
        DEPARTMENT
        ROLE
        ' No proximity: clock marks keep the department and role they were given.
        None
    End Enum

    <Serializable()> _
    Public Enum enmBreakdownFlag
        PH_SPLITS_ONLY
        NON_PH_SPLITS_ONLY
        ALL_SPLITS
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmPubHolRules
        APPLICABLE_PUB_HOLS_AND_NORMAL
        APPLICABLE_NORMAL_ONLY
        APPLICABLE_PUB_HOLS_ONLY
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmAvailTypes
        ANY_TIME
        NOT_AT_ALL
        BEFORE
        AFTER
        BETWEEN
        OUTSIDE
    End Enum

    ''' <summary>
    ''' DO_NOT_ONBOARD is 0, the value of an unset field.
    ''' </summary>
    Public Enum enmOnboardingStatus
        DO_NOT_ONBOARD
        AVAILABLE_FOR_ONBOARDING
        ONBOARDING
        ONBOARDED
        EXPORTED
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmCalcColComparison
        GREATEST_COLUMN_VALUE
        LEAST_COLUMN_VALUE
        SUM_OF_COLUMNS
        DIFFERENCE_BETWEEN_COLUMNS
        HOURS_GREATER_THAN_COMPARISON_FIGURE
        FIXED_RATE
        EQUALS_COLUMN
        FIXED_HOURS_BY_STAFF_MEMBER
        MULTIPLE_OF_BASE_RATE
        REALLOCATE_DAILY_HOURS
        PENALTY_WHEN_CONDITION_MET
        WEEKLY_PENALTY_WHEN_CONDITION_MET
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmColumnType
        ALLOCATE_WORKED_HOURS
        CALCULATED
        TRIM_DAILY
        TRIM_WEEKLY_FORTNIGHTLY
        OVERtime_SPECIAL
        PHARMACY_SPECIAL
    End Enum
    'set to application setting type too
    <Serializable()> _
    <Flags()> _
    Public Enum enmCalcType
        ''' <summary>
        ''' Values run from 0 to 44 in declaration order; append new calculation types after the
        ''' last member.
        ''' </summary>
        Set_to_be_the_same_as_column
        Fixed_each_day_plus_roles_at
        Fixed_each_week_plus_roles_at
        Fixed_each_fortnight_plus_roles_at
        Fixed_each_day_at_an_amount_specified_per_employee_less_roles
        Fixed_each_week_at_an_amount_specified_per_employee_less_roles
        Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles
        Add_this_to_each_day_worked
        Add_this_to_each_week_worked
        Add_this_to_each_fortnight_worked
        Set_to_be_all_hours_excluding_overtime
        Set_to_be_all_hours_including_overtime
        Fixed_each_day_at_an_amount_specified_per_employee_plus_roles
        Fixed_each_week_at_an_amount_specified_per_employee_plus_roles
        Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles
        Add_a_unit_to_each_day_worked_over_this_many_hours_straight
        Fixed_each_day_less_roles_at
        Fixed_each_week_less_roles_at
        Fixed_each_fortnight_less_roles_at
        Add_a_unit_to_each_day_with_broken_shifts_spanning
        Compare_and_zero_least_expensive_columns
        Compare_and_zero_most_expensive_columns
        Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_least_expensive
        Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_most_expensive
        Add_this_to_each_day_worked_over_this_many_hours_straight
        Add_this_to_each_public_holiday_worked
        Salaried_weekly
        Salaried_fortnightly
        Add_this_to_each_day_worked_over_this_many_hours_with_no_break_in_day
        Add_this_to_each_public_holiday_not_worked
        Set_to_be_all_hours_including_overtime_with_a_maximum_and_multipled_by_base_rate
        Add_this_to_each_day_worked_over_this_many_hours
        Set_to_be_flagged_hours_with_a_maximum_and_multipled_by_base_rate
        Set_to_be_flagged_hours_with_a_maximum
        Add_a_unit_to_each_day_where_break_between_broken_shifts_is
        Compare_penalties_and_alt_rates_with_leave_loading_and_zero_least_expensive
        Add_this_for_each_split_worked
        Add_this_to_each_day_where_overtime_hours_are_more_than
        Add_this_to_each_day_worked_over_this_many_non_overtime_hours
        Add_this_to_each_day_worked_over_this_many_hours_not_in_a_role
        Set_to_be_flagged_hours_with_a_maximum_per_day
        Add_this_to_each_day_with_any_hours
        Add_this_to_each_week_with_any_hours
        Add_this_to_each_fortnight_with_any_hours
        Use_Units_From_Supplied_Opt_Allowance_For_role
        ' The names clSubmitted's post-dollar pass dispatches on, for the five comparison types
        ' its two handlers process (columns: least, most; roles: least, most, leave loading).
        NoOvertimeRDOJudgement = Compare_and_zero_least_expensive_columns
        Compare_penalties_and_alt_rates_with_leave_loading_and_overtime_and_RDO = Compare_and_zero_most_expensive_columns
        Compare_penalties_and_alt_rates_with_leave_loading = Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_least_expensive
        Compare_penalties_and_alt_rates_with_leave_loading_and_overtime = Compare_penalties_and_alt_rates_in_a_role_with_columns_and_zero_most_expensive
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmExceptType
        ''' <summary>
        ''' ^ returns Double in VB, so CInt makes each power of two an Integer constant, e.g. 2 ^ 10
        ''' gives 1024. The first twelve members are single bits from 1 to 2048.
        ''' </summary>
        SPANS_TIME = CInt(2 ^ 0)
        DOES_NOT_SPAN_TIME = CInt(2 ^ 1)
        MAJORITY_BEFORE = CInt(2 ^ 2)
        MAJORITY_AFTER = CInt(2 ^ 3)
        IS_LONGER_THAN = CInt(2 ^ 4)
        IS_SHORTER_THAN = CInt(2 ^ 5)
        STARTS_BEFORE = CInt(2 ^ 6)
        STARTS_AFTER = CInt(2 ^ 7)
        ENDS_BEFORE = CInt(2 ^ 8)
        ENDS_AFTER = CInt(2 ^ 9)
        STARTS_BETWEEN = CInt(2 ^ 10)
        OVER_HOURS_IN_A_DAY_INCL_ROLES_EX_OT = CInt(2 ^ 11)
        ''' <summary>
        ''' After this member each value is twice the previous one, up to 41746432 for
        ''' WORKED_THIS_DAY_LAST_4_WEEKS, which still fits in Integer.
        ''' </summary>
        OVER_HOURS_IN_A_DAY_EX_ROLES_EX_OT = 5096
        ENDS_BETWEEN = 10192
        OVER_HOURS_IN_A_DAY_IN_THIS_ROLE = 20384
        OVER_HOURS_IN_A_SPLIT_BEFORE_BREAK = 40768
        SPLIT_STARTS_BEFORE = 81536
        SPLIT_STARTS_AFTER = 163072
        SPLIT_IS_LONGER_THAN = 326144
        SPLIT_IS_SHORTER_THAN = 652288
        OVER_HOURS_IN_A_DAY_IN_TS_COLUMN = 1304576
        BREAK_BETWEEN_SHIFT_MORE_THAN_BUT_LESS_THAN = 2609152
        ONCE_HOURS_GO_PAST_TIME = 5218304
        SPLIT_ENDS_BEFORE = 10436608
        SPLIT_ENDS_AFTER = 20873216
        WORKED_THIS_DAY_LAST_4_WEEKS = 41746432
    End Enum

    <Flags()> _
    Public Enum enumRosterType
        NORMAL_ROSTER
        ROTATING_ROSTER
        TEMPLATE
    End Enum

    Public Enum enmJobMapping
        RoleAsClassOrProject
        DeptAsClassOrProject
        ' The MYOB job split names the first mapping by where the role goes.
        RoleAsLocation = RoleAsClassOrProject
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmAuditType
        ROSTER
        TIMESHEETS
        STAFF
    End Enum

    <Serializable()> _
    Public Enum enmRosterPublishOptions
        EMAIL
        PORTAL_ONLY
        SMS
        NO_PUBLISH
    End Enum

    <Serializable()> _
    Public Enum enmSMSReplyOption
        MOBILE
        EMAIL
        POLL
    End Enum

    <Serializable()> _
    Public Enum enmClockMethod
        NO_CLOCKING
        PASSWORD
        U_ARE_U_4000
        RFID_KEY_TAG
        ACTATEK
        IRISHIELD
        FACE
        ''' <summary>Every clocking method at once; the clock prompt keeps inter-site clocks for it.</summary>
        All
    End Enum

    <Serializable()> _
    Public Enum enmEndOfDayOpts
        SHOW_ALL
        HIDE_MATCH_ROSTER
        HIDE_NO_PAY
    End Enum

    <Flags()> _
    Public Enum ExceptionReason
        ''' <summary>
        ''' OKAY means no bit is set; a result can carry several reasons, e.g. NO_CLOCK_OUT Or
        ''' CLOCKED_IN_WHEN_NOT_ROSTERED gives 2 + 64 = 66, so test each reason with And.
        ''' </summary>
        OKAY = 0
        NO_CLOCK_IN = CInt(2 ^ 0)
        NO_CLOCK_OUT = CInt(2 ^ 1)
        OUTSIDE_EARLY_ARRIVAL_TOLERANCE = CInt(2 ^ 2)
        OUTSIDE_LATE_ARRIVAL_TOLERANCE = CInt(2 ^ 3)
        OUTSIDE_EARLY_DEPARTURE_TOLERANCE = CInt(2 ^ 4)
        OUTSIDE_LATE_DEPARTURE_TOLERANCE = CInt(2 ^ 5)
        CLOCKED_IN_WHEN_NOT_ROSTERED = CInt(2 ^ 6)
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmCritTimes
        NOT_SET
        ALL_DAY
        BEFORE
        AFTER
        BETWEEN
        OUTSIDE
    End Enum

    ''' <summary>
    ''' Numbers 0 to 5 line up with enmCritTimes member for member; ADD_A_UNIT_PER_SPLIT is the
    ''' extra 6.
    ''' </summary>
    <Serializable()> _
    <Flags()> _
    Public Enum enmApplicTimeTypes
        NOT_APPLICABLE
        ALL_DAY
        BEFORE
        AFTER
        BETWEEN
        OUTSIDE
        ADD_A_UNIT_PER_SPLIT
    End Enum

    Public Enum enmActualRateChange
        ACTUAL_DATE
        START_OF_THIS_PAY_PERIOD
        START_OF_NEXT_PAY_PERIOD
    End Enum

    <Serializable()> _
    Public Enum enmAdjustType
        SET_TO_VALUE
        ADD_VALUE
        SUBTRACT_VALUE
        TOTAL_VALUE_IN_MIN_EDITED
    End Enum

    <Serializable()> _
    Public Enum enmAccrualBasis
        ''' <summary>
        ''' -1 keeps 0 free for weekly accrual, and the explicit numbers keep each basis fixed if
        ''' members are reordered.
        ''' </summary>
        not_set = -1
        accrue_fixed_hours_per_week = 0 ' (+ / - based on Type and Amount) (Used in AU)
        accrue_fixed_hours_per_fortnight = 1 ' (+ / - based on Type and Amount) (Used in AU)
        accrue_fixed_hours_per_non_overtime_hour_worked = 2 ' (+ based on Amount * Source Line Hours)  accrue_on_any_hours_worked_each_day
        top_up_hours_each_year_worked = 3 ' (+ / - to set value between Min Date and Max Date) (Used in AU)
        no_accrual = 4 ' (+ / -) (Used in AU)
        accrue_fixed_hours_per_year_worked_from_date = 5 ' same as accrue_fixed_hours_per_fortnight = 1 but for each year accrued from certain date
        nz_accrue_fixed_days_per_year_worked_from_date = 6 ' In the NZ version, by default, this value is set to be 20 days per year from the employee's hire date.
        top_up_days_each_year_worked = 7 ' (+ / - to congregate balance to units specified in Minimum Amount)
        state_based_accrue_weeks_per_year_worked = 8 ' Basically the same as option 5 but has a day of month as well
        nz_accrue_fixed_weeks_per_year_worked = 9 ' ditto as above but in weeks
        ''' <summary>
        ''' Bases the code names that the cloud's list (Core.AccrualBasis) does not number; no
        ''' accrual read from the cloud takes them.
        ''' </summary>
        accrue_weeks_per_year_worked = 10
        accrue_fixed_weeks_per_year_worked
        nz_accrue_fixed_days_per_year_worked
        nz_accrue_variable_days_per_year_worked
        nz_accrue_fixed_hours_per_day_worked
        nz_accrue_fixed_hours_per_day_not_worked
        nz_accrue_worked
        nz_accrue_paid
        uk_accrue_by_staff_hours_worked
        uk_accrue_by_site_hours_worked
    End Enum

    <Serializable()> _
    Public Enum enmSubmittingMethod
        NO_SUBMIT
        SUBMIT_TO_CENTRAL
        EMAIL_TO_PAYROLL
        SUBMIT_TO_FILE
        SUBMIT_TO_DB
        SUBMIT_LOCAL
        CONFIRM_BUT_DONT_SUBMIT
        CONFIRM_THEN_SUBMIT
    End Enum

    <Serializable()> _
    Public Enum enmScannerThreshold
        HIGH
        MEDIUM
        LOW
    End Enum

    <Serializable()> _
    Public Enum enmLastSelectedPrintTS
        PRINT_TIMESHEET
        PRINT_BY_PAY_GROUP
        PRINT_BY_DEPARTMENT
        PRINT_DETAILED
    End Enum

    <Serializable()> _
    Public Enum enmNotesType
        STAFF
        DEPARTMENT
    End Enum

    <Serializable()> _
    <Flags()> _
    Public Enum enmAccess_Flags
        ''' <summary>
        ''' STANDARD_ACCESS is 0, so HasFlag(STANDARD_ACCESS) is true for every value; test rights
        ''' with the nonzero bits. CHANGE_STAFF Or VIEW_FINANCIALS gives 2 + 8 = 10.
        ''' </summary>
        STANDARD_ACCESS = 0
        ACCESS_ADMIN_SECTION = CInt(2 ^ 0)
        CHANGE_STAFF = CInt(2 ^ 1)
        SUBMIT_TIMESHEETS = CInt(2 ^ 2)
        VIEW_FINANCIALS = CInt(2 ^ 3)
    End Enum

    ''' <summary>Joins department names in a printed roster caption.</summary>
    Public Const LABEL_VERTICAL_BAR As String = " | "

End Module

End Namespace

Namespace WelroDex
''' <summary>
''' A user's desktop permissions at a site, one bit each, as the cloud API stores them
''' (Core.AccessUserPermissions numbers the shared bits alike). A DENY_ bit set takes the right
''' away; the others grant it.
''' </summary>
<Serializable(), Flags()> _
Public Enum enumUserPerm
    SEE_FINANCIALS = 1
    SUBMIT_TIMESHEETS = 2
    COMPLETE_END_OF_DAY = 4
    MODIFY_STAFF_LIST = 8
    PROCESS_PAYROLLS = 16
    DENY_ROSTER_SETUP = 32
    SEE_ADMIN_FINANCIALS = 64
    SHOW_SALES_PERCENTAGE = 128
    DENY_REVIEW_CONFIRMED_END_OF_DAY = 256
    DENY_MODIFY_CLOCK_TIMES = 512
    DENY_ACCESS_LEAVE = 1024
    DENY_MODIFY_ROSTERS = 2048
    DENY_UNFINALISE_ROSTERS = 4096
    DENY_MODIFY_END_OF_DAY = 8192
    DENY_ASSIGN_STAFF_DEPT = 16384
    DENY_ACCESS_REPORT = 32768
    PAYROLL_MODULE = 65536
    DENY_HR_MODULE = 131072
    DENY_TIMESHEET_SETTINGS = 262144
    DENY_TIME_SETTINGS = 524288
End Enum
End Namespace

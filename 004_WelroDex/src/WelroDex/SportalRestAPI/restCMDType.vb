' Numbers command kinds explicitly, from 1 to 12 and then 14 and 15. No member is 13 or 0, so an
' unset value matches none of them.
Namespace WelroDex.SportalRestAPI


Public Enum restCMDType
    SqlDatatable = 1
    SqlCommand = 2
    SportalStaffUpdate = 3
    NationalPublicHolidayList = 4
    PureAPIRemapCodes = 5
    BlobStorage = 6
    SportalObjectFromSQL = 7
    SendEmail = 8
    ActionLeaveRequest = 9
    ActionUnavailability = 10
    GetStaffList = 11
    ExternalSqlServerAccess = 12
    GetBridaToCombined = 14
    SportalIndividualStaffUpdate = 15
End Enum

End Namespace

' Maps one customer-site settings row onto properties, each reading or writing a named entry in
' the field collection inherited from clsDbUpdate through Field(name).Value. DefineFields
' registers every column with its name, default and field kind, followed by positional options,
' and each property except NoOfFields looks its entry up by exactly that spelling. The constructor
' that takes a connection hands it and the optional names to the base class, then applies the
' BridaToDB and CustomerSitesList defaults. DoRead forwards a site key to the base read. Setters
' come in two kinds: unconditional ones, and write-once ones that assign only while the field's
' Value is Nothing. Option Strict Off lets the untyped properties and the DoRead parameter pass
' values as Object and bind late.
Option Strict Off
Option Explicit On

Namespace WelroDex
''' <summary>
''' Marked Serializable so that runtime serializers accept instances; for that to succeed, every
''' object reachable from an instance must also be serializable, including the inherited state and
''' the clsFieldInfo entries.
''' </summary>
<Serializable()> _
Public Class cls_v2_WlCustomerSitesList
    Inherits clsDbUpdate
    ''' <summary>
    ''' Counts whatever the inherited mFields collection holds, which DefineFields fills with one
    ''' clsFieldInfo per column. The count includes entries that no property looks up, such as the
    ''' one registered as oSiteEnabled.
    ''' </summary>
    Public ReadOnly Property NoOfFields As Integer
        Get
            Return mFields.Count
        End Get
    End Property
    ''' <summary>
    ''' Has no setter, so code using this class cannot change the identifier through a property.
    ''' DefineFields registers it as a numeric field with a default of -1.
    ''' </summary>
    Public ReadOnly Property SiteID
        Get
            Return Field("SiteID").Value
        End Get
    End Property
    Public Property Sitecode
        Get
            ' The getter returns Object because the property declares no type. With Option Strict
            ' Off, a caller can assign the result to a String or Integer without a cast, and a bad
            ' conversion only fails at run time.
            Return Field("Sitecode").Value
        End Get
        Set(value)
            'if sitecode could ever change, would need to change database name
            'so only setting when it is null
            If Field("Sitecode").Value Is Nothing Then
                ' This branch is the only path in this class that writes Sitecode. Once a value
                ' such as "ABC" is held, a later assignment of "XYZ" leaves "ABC" in place and
                ' raises no error.
                Field("Sitecode").Value = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' The setter assigns unconditionally, so the name can be changed as often as needed.
    ''' DefineFields describes it as at most 30 characters, but this property checks no length.
    ''' </summary>
    Public Property SiteName
        Get
            Return Field("SiteName").Value
        End Get
        Set(value)
            Field("SiteName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once: an assignment is kept only while the current Value is Nothing, and any later
    ''' assignment is dropped.
    ''' </summary>
    Public Property BridaToSiteName
        Get
            Return Field("BridaToSiteName").Value
        End Get
        Set(value)
            ' Is Nothing is a reference test, so an empty string or a 0 already in the field
            ' counts as a value, and the new value is silently ignored.
            If Field("BridaToSiteName").Value Is Nothing Then
                Field("BridaToSiteName").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The property is named ApiKey, but the field is registered and looked up as Apikey. This
    ''' lookup string must keep matching the name used in DefineFields.
    ''' </summary>
    Public Property ApiKey
        Get
            Return Field("Apikey").Value
        End Get
        Set(value)
            ' Write-once, so the key cannot be replaced through this property once it holds any
            ' value. ApiSecret, by contrast, has an unconditional setter, so the two can be
            ' changed independently.
            If Field("Apikey").Value Is Nothing Then
                Field("Apikey").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable at any time, unlike ApiKey.
    ''' </summary>
    Public Property ApiSecret
        Get
            Return Field("ApiSecret").Value
        End Get
        Set(value)
            Field("ApiSecret").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once. The DefineFields text says the code will be converted to upper case, but this
    ''' setter stores the value exactly as given.
    ''' </summary>
    Public Property InstallCode
        Get
            Return Field("InstallCode").Value
        End Get
        Set(value)
            If Field("InstallCode").Value Is Nothing Then
                Field("InstallCode").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Has no setter. Writes to the same field go through oSiteEnabled.
    ''' </summary>
    Public ReadOnly Property SiteEnabled
        Get
            Return Field("SiteEnabled").Value
        End Get
    End Property
    ''' <summary>
    ''' Reads and writes the SiteEnabled field, not the separate oSiteEnabled entry registered in
    ''' DefineFields. For example, assigning "Yes" here makes SiteEnabled also return "Yes".
    ''' </summary>
    Public Property oSiteEnabled
        Get
            Return Field("SiteEnabled").Value
        End Get
        Set(value)
            Field("SiteEnabled").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Overwritable. DefineFields gives this field the default "No", whereas MobileAppEnabled
    ''' defaults to "Yes".
    ''' </summary>
    Public Property RosterEnabled
        Get
            Return Field("RosterEnabled").Value
        End Get
        Set(value)
            Field("RosterEnabled").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property AllowAvailability
        Get
            Return Field("AllowAvailability").Value
        End Get
        Set(value)
            ' If the field holds the "" default given in DefineFields, this test is False and the
            ' assignment is skipped. Only a Nothing value lets a new value through.
            If Field("AllowAvailability").Value Is Nothing Then
                Field("AllowAvailability").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overwritable. The default in DefineFields is the string "Yes".
    ''' </summary>
    Public Property MobileAppEnabled
        Get
            Return Field("MobileAppEnabled").Value
        End Get
        Set(value)
            Field("MobileAppEnabled").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Overwritable. The field is registered as a string field with the numeric default 0; the
    ''' setter stores whatever it is given, of whatever type.
    ''' </summary>
    Public Property LeaveBookingEnabled
        Get
            Return Field("LeaveBookingEnabled").Value
        End Get
        Set(value)
            Field("LeaveBookingEnabled").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property AllowBackDatedLeave
        Get
            Return Field("AllowBackDatedLeave").Value
        End Get
        Set(value)
            ' Follows the same rule as AllowAvailability, and DefineFields gives it the same ""
            ' default.
            If Field("AllowBackDatedLeave").Value Is Nothing Then
                Field("AllowBackDatedLeave").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' A numeric field with default 0, described as the number of hours in a full day shift. The
    ''' setter stores any value with no range check.
    ''' </summary>
    Public Property LengthOfDayHours
        Get
            Return Field("LengthOfDayHours").Value
        End Get
        Set(value)
            Field("LengthOfDayHours").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as a time-of-day string. Per the DefineFields text, a setting of "02:00 am" makes a
    ''' clock-in at 01:30 count as occurring before midnight, on the previous day.
    ''' </summary>
    Public Property DayStartsAt
        Get
            Return Field("DayStartsAt").Value
        End Get
        Set(value)
            Field("DayStartsAt").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once, with "2.1" as the DefineFields default. For example, while Value is Nothing,
    ''' assigning "2.1" stores it, and a later assignment of "3.0" is ignored.
    ''' </summary>
    Public Property ApiVersion
        Get
            Return Field("ApiVersion").Value
        End Get
        Set(value)
            If Field("ApiVersion").Value Is Nothing Then
                Field("ApiVersion").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Write-once, with "AllowALL" as the DefineFields default.
    ''' </summary>
    Public Property AccessLevel
        Get
            Return Field("AccessLevel").Value
        End Get
        Set(value)
            If Field("AccessLevel").Value Is Nothing Then
                Field("AccessLevel").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Write-once, with "Blue" as the DefineFields default.
    ''' </summary>
    Public Property SiteColour
        Get
            Return Field("SiteColour").Value
        End Get
        Set(value)
            If Field("SiteColour").Value Is Nothing Then
                Field("SiteColour").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' WhoCreated, WhenCreated, WhoChanged and WhenChanged all have unconditional setters. Nothing
    ''' in this class fills them in automatically, so they hold whatever callers assign.
    ''' </summary>
    Public Property WhoCreated
        Get
            Return Field("WhoCreated").Value
        End Get
        Set(value)
            Field("WhoCreated").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Registered as a DateField with DbType.DateTime2. The DefineFields text asks for the date to
    ''' be supplied as a string.
    ''' </summary>
    Public Property WhenCreated
        Get
            Return Field("WhenCreated").Value
        End Get
        Set(value)
            Field("WhenCreated").Value = value
        End Set
    End Property
    Public Property WhoChanged
        Get
            Return Field("WhoChanged").Value
        End Get
        Set(value)
            Field("WhoChanged").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Like WhenCreated, this is a DateField. Its setter is independent and does not compare the
    ''' new value with WhenCreated.
    ''' </summary>
    Public Property WhenChanged
        Get
            Return Field("WhenChanged").Value
        End Get
        Set(value)
            Field("WhenChanged").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property AdminUserCanApproveOwnLeave
        Get
            Return Field("AdminUserCanApproveOwnLeave").Value
        End Get
        Set(value)
            If Field("AdminUserCanApproveOwnLeave").Value Is Nothing Then
                Field("AdminUserCanApproveOwnLeave").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Write-once. In DefineFields its DbType is the seventh argument, not the ninth as in
    ''' neighbouring flag entries.
    ''' </summary>
    Public Property EmailStaffOnLeaveChanges
        Get
            Return Field("EmailStaffOnLeaveChanges").Value
        End Get
        Set(value)
            If Field("EmailStaffOnLeaveChanges").Value Is Nothing Then
                Field("EmailStaffOnLeaveChanges").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable, so this flag can be switched on and off repeatedly. The address in
    ''' EmailToReceiveLeaveRequests, however, is fixed once set.
    ''' </summary>
    Public Property EmailLeaveRequestToAdmin
        Get
            Return Field("EmailLeaveRequestToAdmin").Value
        End Get
        Set(value)
            Field("EmailLeaveRequestToAdmin").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once, with Nothing as the DefineFields default.
    ''' </summary>
    Public Property EmailToReceiveLeaveRequests
        Get
            Return Field("EmailToReceiveLeaveRequests").Value
        End Get
        Set(value)
            If Field("EmailToReceiveLeaveRequests").Value Is Nothing Then
                Field("EmailToReceiveLeaveRequests").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Write-once. The related RemoteAppHostName below can be overwritten.
    ''' </summary>
    Public Property RemoteAppAccess
        Get
            Return Field("RemoteAppAccess").Value
        End Get
        Set(value)
            If Field("RemoteAppAccess").Value Is Nothing Then
                Field("RemoteAppAccess").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable. The DefineFields description explains when the host is needed.
    ''' </summary>
    Public Property RemoteAppHostName
        Get
            Return Field("RemoteAppHostName").Value
        End Get
        Set(value)
            Field("RemoteAppHostName").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once. The DefineFields default is the string "1", not a number.
    ''' </summary>
    Public Property RosterPrintSurnameFirst
        Get
            Return Field("RosterPrintSurnameFirst").Value
        End Get
        Set(value)
            If Field("RosterPrintSurnameFirst").Value Is Nothing Then
                Field("RosterPrintSurnameFirst").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the write-once setters, this setter assigns every time, even when the same value is
    ''' already held.
    ''' </summary>
    Public Property SiteIsLive
        Get
            Return Field("SiteIsLive").Value
        End Get
        Set(value)
            'site live only set when install is completed, or set in BridaTo.
            'Sitelive string set to Yes or No (default is No)
            ' Assume Value must be one of these two values
            ' (by virtue of being only set using the two exit points)
            ' so no need to update db if same value already present
            Field("SiteIsLive").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once, with the string "0" as the DefineFields default.
    ''' </summary>
    Public Property ManPortAccess
        Get
            Return Field("ManPortAccess").Value
        End Get
        Set(value)
            If Field("ManPortAccess").Value Is Nothing Then
                Field("ManPortAccess").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Write-once. The finalised-roster counterpart, AllowLeaveRequestsIntoFinalisedRoster, has an
    ''' unconditional setter.
    ''' </summary>
    Public Property AllowLeaveRequestsIntoPublishedRoster
        Get
            Return Field("AllowLeaveRequestsIntoPublishedRoster").Value
        End Get
        Set(value)
            If Field("AllowLeaveRequestsIntoPublishedRoster").Value Is Nothing Then
                Field("AllowLeaveRequestsIntoPublishedRoster").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable, with "" as the DefineFields default.
    ''' </summary>
    Public Property AllowViewingOfUnpublishedRoster
        Get
            Return Field("AllowViewingOfUnpublishedRoster").Value
        End Get
        Set(value)
            Field("AllowViewingOfUnpublishedRoster").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property AllowViewCompleteRoster
        Get
            Return Field("AllowViewCompleteRoster").Value
        End Get
        Set(value)
            If Field("AllowViewCompleteRoster").Value Is Nothing Then
                Field("AllowViewCompleteRoster").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable. DefineFields registers it with only a name, default and field kind, and no
    ''' DbType.
    ''' </summary>
    Public Property AllowStaffNotesToEmployer
        Get
            Return Field("AllowStaffNotesToEmployer").Value
        End Get
        Set(value)
            Field("AllowStaffNotesToEmployer").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once, whereas StaffNotesToEmployerEmail below is overwritable: the flag is fixed once
    ''' set, but the address can change.
    ''' </summary>
    Public Property EmailStaffNotesToEmployer
        Get
            Return Field("EmailStaffNotesToEmployer").Value
        End Get
        Set(value)
            If Field("EmailStaffNotesToEmployer").Value Is Nothing Then
                Field("EmailStaffNotesToEmployer").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable, with Nothing as the DefineFields default.
    ''' </summary>
    Public Property StaffNotesToEmployerEmail
        Get
            Return Field("StaffNotesToEmployerEmail").Value
        End Get
        Set(value)
            Field("StaffNotesToEmployerEmail").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once. The DefineFields text asks for a two-letter code used together with StateCode to
    ''' pick the time zone.
    ''' </summary>
    Public Property CountryCode
        Get
            Return Field("CountryCode").Value
        End Get
        Set(value)
            If Field("CountryCode").Value Is Nothing Then
                Field("CountryCode").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Write-once. DefineFields describes it as a code of one to three letters.
    ''' </summary>
    Public Property StateCode
        Get
            Return Field("StateCode").Value
        End Get
        Set(value)
            If Field("StateCode").Value Is Nothing Then
                Field("StateCode").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overwritable, whereas EmployerContactNumber is write-once.
    ''' </summary>
    Public Property EmployerContact
        Get
            Return Field("EmployerContact").Value
        End Get
        Set(value)
            Field("EmployerContact").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property EmployerContactNumber
        Get
            Return Field("EmployerContactNumber").Value
        End Get
        Set(value)
            If Field("EmployerContactNumber").Value Is Nothing Then
                Field("EmployerContactNumber").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overwritable, with the string "0" as the DefineFields default; the same holds for
    ''' UseDeptLevelEmailsForNotes.
    ''' </summary>
    Public Property UseDeptLevelEmails
        Get
            Return Field("UseDeptLevelEmails").Value
        End Get
        Set(value)
            Field("UseDeptLevelEmails").Value = value
        End Set
    End Property
    Public Property UseDeptLevelEmailsForNotes
        Get
            Return Field("UseDeptLevelEmailsForNotes").Value
        End Get
        Set(value)
            Field("UseDeptLevelEmailsForNotes").Value = value
        End Set
    End Property

    ''' <summary>
    ''' A numeric field with DbType.Double, so fractional minutes such as 7.5 can be stored. Per the
    ''' DefineFields description, it is the extra minutes to deduct after the published time.
    ''' </summary>
    Public Property BreakPrint
        Get
            Return Field("BreakPrint").Value
        End Get
        Set(value)
            Field("BreakPrint").Value = value
        End Set
    End Property
    ''' <summary>
    ''' A numeric field with DbType.Double, described as the advance notice in minutes needed for
    ''' split-break changes.
    ''' </summary>
    Public Property SplitBreakDifferentialMins
        Get
            Return Field("SplitBreakDifferentialMins").Value
        End Get
        Set(value)
            Field("SplitBreakDifferentialMins").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Overwritable, with the string "0" as the default. Setting it does not fill WhenTerminated;
    ''' each of the two must be set on its own.
    ''' </summary>
    Public Property SiteTerminated
        Get
            Return Field("SiteTerminated").Value
        End Get
        Set(value)
            Field("SiteTerminated").Value = value
        End Set
    End Property
    ''' <summary>
    ''' A DateField with DbType.DateTime2, and Nothing as the default.
    ''' </summary>
    Public Property WhenTerminated
        Get
            Return Field("WhenTerminated").Value
        End Get
        Set(value)
            Field("WhenTerminated").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Overwritable, whereas DelayLeaveRequestEmailingUntil below is write-once.
    ''' </summary>
    Public Property DelayLeaveRequestNotifications
        Get
            Return Field("DelayLeaveRequestNotifications").Value
        End Get
        Set(value)
            Field("DelayLeaveRequestNotifications").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once. It is registered as a string field rather than a DateField, so any date is held
    ''' as text.
    ''' </summary>
    Public Property DelayLeaveRequestEmailingUntil
        Get
            Return Field("DelayLeaveRequestEmailingUntil").Value
        End Get
        Set(value)
            If Field("DelayLeaveRequestEmailingUntil").Value Is Nothing Then
                Field("DelayLeaveRequestEmailingUntil").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable, with "" as the DefineFields default.
    ''' </summary>
    Public Property SiteTimeOffsetID
        Get
            Return Field("SiteTimeOffsetID").Value
        End Get
        Set(value)
            Field("SiteTimeOffsetID").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Overwritable, with "0" as the default.
    ''' </summary>
    Public Property ShowStaffBirthdayMsg
        Get
            Return Field("ShowStaffBirthdayMsg").Value
        End Get
        Set(value)
            Field("ShowStaffBirthdayMsg").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once, with the numeric 0 as the default although it is registered as a string field.
    ''' </summary>
    Public Property ShowChristmasNewYearMsg
        Get
            Return Field("ShowChristmasNewYearMsg").Value
        End Get
        Set(value)
            If Field("ShowChristmasNewYearMsg").Value Is Nothing Then
                Field("ShowChristmasNewYearMsg").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property ShowOtherStaffBirthdays
        Get
            Return Field("ShowOtherStaffBirthdays").Value
        End Get
        Set(value)
            If Field("ShowOtherStaffBirthdays").Value Is Nothing Then
                Field("ShowOtherStaffBirthdays").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable.
    ''' </summary>
    Public Property ShowWorkAnniversary
        Get
            Return Field("ShowWorkAnniversary").Value
        End Get
        Set(value)
            Field("ShowWorkAnniversary").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Registered as a numeric field with DbType.Double but an empty-string default.
    ''' DaysOutForAnniversary, by contrast, is a string field.
    ''' </summary>
    Public Property DaysOutForBirthday
        Get
            Return Field("DaysOutForBirthday").Value
        End Get
        Set(value)
            Field("DaysOutForBirthday").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Overwritable. It is a string field with AnsiString, unlike the other DaysOutFor entries.
    ''' </summary>
    Public Property DaysOutForAnniversary
        Get
            Return Field("DaysOutForAnniversary").Value
        End Get
        Set(value)
            Field("DaysOutForAnniversary").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once, numeric, with default 0. DaysOutForNY follows the same rule.
    ''' </summary>
    Public Property DaysOutForXmas
        Get
            Return Field("DaysOutForXmas").Value
        End Get
        Set(value)
            If Field("DaysOutForXmas").Value Is Nothing Then
                Field("DaysOutForXmas").Value = value
            End If
        End Set
    End Property
    Public Property DaysOutForNY
        Get
            Return Field("DaysOutForNY").Value
        End Get
        Set(value)
            If Field("DaysOutForNY").Value Is Nothing Then
                Field("DaysOutForNY").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable, with "" as the default.
    ''' </summary>
    Public Property ShowLeaveCalFor
        Get
            Return Field("ShowLeaveCalFor").Value
        End Get
        Set(value)
            Field("ShowLeaveCalFor").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the JSON as one string. This property does no parsing or validation.
    ''' </summary>
    Public Property SiteSettingsAsJSON
        Get
            Return Field("SiteSettingsAsJSON").Value
        End Get
        Set(value)
            Field("SiteSettingsAsJSON").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Write-once. It is a numeric field with DbType.Double and default 0.
    ''' </summary>
    Public Property MaxleaveCountForDay
        Get
            Return Field("MaxleaveCountForDay").Value
        End Get
        Set(value)
            If Field("MaxleaveCountForDay").Value Is Nothing Then
                Field("MaxleaveCountForDay").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable. The value is stored and returned as given, with no encoding or decoding in
    ''' this class.
    ''' </summary>
    Public Property OnBoardingConfigXML_GZ64e
        Get
            Return Field("OnBoardingConfigXML_GZ64e").Value
        End Get
        Set(value)
            Field("OnBoardingConfigXML_GZ64e").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Overwritable, with the string "0" as the default.
    ''' </summary>
    Public Property IsCentralisedPayroll
        Get
            Return Field("IsCentralisedPayroll").Value
        End Get
        Set(value)
            Field("IsCentralisedPayroll").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Overwritable, whereas the published-roster counterpart is write-once.
    ''' </summary>
    Public Property AllowLeaveRequestsIntoFinalisedRoster
        Get
            Return Field("AllowLeaveRequestsIntoFinalisedRoster").Value
        End Get
        Set(value)
            Field("AllowLeaveRequestsIntoFinalisedRoster").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Overwritable. It is the first of the entries grouped as mobile app config in DefineFields.
    ''' </summary>
    Public Property DoNotAllowManualClockin
        Get
            Return Field("DoNotAllowManualClockin").Value
        End Get
        Set(value)
            Field("DoNotAllowManualClockin").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Overwritable, with "" as the default. DefineFields registers it with only three arguments.
    ''' </summary>
    Public Property MobileappDeptPromptText
        Get
            Return Field("MobileappDeptPromptText").Value
        End Get
        Set(value)
            Field("MobileappDeptPromptText").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once, with "Group" as the DefineFields default.
    ''' </summary>
    Public Property MobileappRolePromptText
        Get
            Return Field("MobileappRolePromptText").Value
        End Get
        Set(value)
            If Field("MobileappRolePromptText").Value Is Nothing Then
                Field("MobileappRolePromptText").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overwritable, with the numeric 0 as the default on a string field.
    ''' </summary>
    Public Property GPSAccuracyLow
        Get
            Return Field("GPSAccuracyLow").Value
        End Get
        Set(value)
            Field("GPSAccuracyLow").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Overwritable.
    ''' </summary>
    Public Property SkipWritingMobileTimesToBridaTo
        Get
            Return Field("SkipWritingMobileTimesToBridaTo").Value
        End Get
        Set(value)
            Field("SkipWritingMobileTimesToBridaTo").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once. NFToken below follows the same rule, while the UsingNoahFace flag can be changed
    ''' freely.
    ''' </summary>
    Public Property NFSitename
        Get
            Return Field("NFSitename").Value
        End Get
        Set(value)
            If Field("NFSitename").Value Is Nothing Then
                Field("NFSitename").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property NFToken
        Get
            Return Field("NFToken").Value
        End Get
        Set(value)
            If Field("NFToken").Value Is Nothing Then
                Field("NFToken").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable.
    ''' </summary>
    Public Property UsingNoahFace
        Get
            Return Field("UsingNoahFace").Value
        End Get
        Set(value)
            Field("UsingNoahFace").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once, whereas RepublishOptional below is overwritable.
    ''' </summary>
    Public Property UsingPublishedRosterSnapshot
        Get
            Return Field("UsingPublishedRosterSnapshot").Value
        End Get
        Set(value)
            If Field("UsingPublishedRosterSnapshot").Value Is Nothing Then
                Field("UsingPublishedRosterSnapshot").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable.
    ''' </summary>
    Public Property RepublishOptional
        Get
            Return Field("RepublishOptional").Value
        End Get
        Set(value)
            Field("RepublishOptional").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Write-once. DefineFields registers this string field with the numeric default 0.
    ''' </summary>
    Public Property oauthJson
        Get
            Return Field("oauthJson").Value
        End Get
        Set(value)
            If Field("oauthJson").Value Is Nothing Then
                Field("oauthJson").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overwritable, with "Yes" as the default. ShowPaidtimesonApp below is write-once.
    ''' </summary>
    Public Property ShowClocktimesOnApp
        Get
            Return Field("ShowClocktimesOnApp").Value
        End Get
        Set(value)
            Field("ShowClocktimesOnApp").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property ShowPaidtimesonApp
        Get
            Return Field("ShowPaidtimesonApp").Value
        End Get
        Set(value)
            If Field("ShowPaidtimesonApp").Value Is Nothing Then
                Field("ShowPaidtimesonApp").Value = value
            End If
        End Set
    End Property

    ' Added May 2018
    Public Property AllowBlankLocOnManualClock
        Get
            Return Field("AllowBlankLocOnManualClock").Value
        End Get
        Set(value)
            ' Write-once. DefineFields passes an empty description and no DbType for this entry.
            If Field("AllowBlankLocOnManualClock").Value Is Nothing Then
                Field("AllowBlankLocOnManualClock").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Write-once. The same rule applies to the button and fixed texts that follow it.
    ''' </summary>
    Public Property AllowMobileClockNotesOnDesktop
        Get
            Return Field("AllowMobileClockNotesOnDesktop").Value
        End Get
        Set(value)
            If Field("AllowMobileClockNotesOnDesktop").Value Is Nothing Then
                Field("AllowMobileClockNotesOnDesktop").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property ButtonTextForMobileClockNotesOnDesktop
        Get
            Return Field("ButtonTextForMobileClockNotesOnDesktop").Value
        End Get
        Set(value)
            If Field("ButtonTextForMobileClockNotesOnDesktop").Value Is Nothing Then
                Field("ButtonTextForMobileClockNotesOnDesktop").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property FixedTextForMobileClockNotesOnDesktop
        Get
            Return Field("FixedTextForMobileClockNotesOnDesktop").Value
        End Get
        Set(value)
            If Field("FixedTextForMobileClockNotesOnDesktop").Value Is Nothing Then
                Field("FixedTextForMobileClockNotesOnDesktop").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overwritable. Its DefineFields entry passes True as the seventh argument and no DbType.
    ''' </summary>
    Public Property EnableLogBook
        Get
            Return Field("EnableLogBook").Value
        End Get
        Set(value)
            Field("EnableLogBook").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property EnableShiftSwapForStaff
        Get
            Return Field("EnableShiftSwapForStaff").Value
        End Get
        Set(value)
            If Field("EnableShiftSwapForStaff").Value Is Nothing Then
                Field("EnableShiftSwapForStaff").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property EnablePubchange
        Get
            Return Field("EnablePubchange").Value
        End Get
        Set(value)
            If Field("EnablePubchange").Value Is Nothing Then
                Field("EnablePubchange").Value = value
            End If
        End Set
    End Property

    ' Added January 2021
    Public Property RequirePubChangeConfirm
        Get
            Return Field("RequirePubChangeConfirm").Value
        End Get
        Set(value)
            ' Overwritable, whereas TreatFirstPubasPubchange below is write-once.
            Field("RequirePubChangeConfirm").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property TreatFirstPubasPubchange
        Get
            Return Field("TreatFirstPubasPubchange").Value
        End Get
        Set(value)
            If Field("TreatFirstPubasPubchange").Value Is Nothing Then
                Field("TreatFirstPubasPubchange").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overwritable. SendEmailOnPubchangebyDept follows the same rule.
    ''' </summary>
    Public Property SendEmailOnPubchange
        Get
            Return Field("SendEmailOnPubchange").Value
        End Get
        Set(value)
            Field("SendEmailOnPubchange").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Overwritable.
    ''' </summary>
    Public Property SendEmailOnPubchangebyDept
        Get
            Return Field("SendEmailOnPubchangebyDept").Value
        End Get
        Set(value)
            Field("SendEmailOnPubchangebyDept").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Write-once. PubChangeFooter follows the same rule, so neither the flag nor its text can be
    ''' replaced once held.
    ''' </summary>
    Public Property UsePubChangeFooter
        Get
            Return Field("UsePubChangeFooter").Value
        End Get
        Set(value)
            If Field("UsePubChangeFooter").Value Is Nothing Then
                Field("UsePubChangeFooter").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property PubChangeFooter
        Get
            Return Field("PubChangeFooter").Value
        End Get
        Set(value)
            If Field("PubChangeFooter").Value Is Nothing Then
                Field("PubChangeFooter").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property UseDisplayNameOnly
        Get
            Return Field("UseDisplayNameOnly").Value
        End Get
        Set(value)
            If Field("UseDisplayNameOnly").Value Is Nothing Then
                Field("UseDisplayNameOnly").Value = value
            End If
        End Set
    End Property

    'Added summer 2022
    Public Property HideLeaveReqIfbooked
        Get
            Return Field("HideLeaveReqIfbooked").Value
        End Get
        Set(value)
            ' Write-once.
            If Field("HideLeaveReqIfbooked").Value Is Nothing Then
                Field("HideLeaveReqIfbooked").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Overwritable.
    ''' </summary>
    Public Property UpdateRosterOnShiftSwap
        Get
            Return Field("UpdateRosterOnShiftSwap").Value
        End Get
        Set(value)
            Field("UpdateRosterOnShiftSwap").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the JSON as a single string, with no parsing here. It is overwritable.
    ''' </summary>
    Public Property LateClockSettingsJSON
        Get
            Return Field("LateClockSettingsJSON").Value
        End Get
        Set(value)
            Field("LateClockSettingsJSON").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Write-once. PushSwapRequestsTo follows the same rule.
    ''' </summary>
    Public Property EmailSwapRequestTo
        Get
            Return Field("EmailSwapRequestTo").Value
        End Get
        Set(value)
            If Field("EmailSwapRequestTo").Value Is Nothing Then
                Field("EmailSwapRequestTo").Value = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Write-once.
    ''' </summary>
    Public Property PushSwapRequestsTo
        Get
            Return Field("PushSwapRequestsTo").Value
        End Get
        Set(value)
            If Field("PushSwapRequestsTo").Value Is Nothing Then
                Field("PushSwapRequestsTo").Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passes the connection, both optional names and SupressErrors unchanged to the base
    ''' constructor, then applies the default names.
    ''' </summary>
    Public Sub New(ByVal SqlC As SqlClient.SqlConnection, _
                           Optional ByVal AltDBName As String = "", _
                           Optional ByVal AltTableName As String = "", _
                           Optional ByVal SupressErrors As Boolean = False)

        'Annoyingly BridaToDB is capitalised in e.g. DBName field
        ' So will use that naming convention
        MyBase.New(SqlC, AltDBName, AltTableName, SupressErrors)
        ' These lines run after MyBase.New, so they override anything the base constructor set on
        ' DataBaseName or TableName. Only an empty name selects a default. A Nothing string
        ' compares equal to "" in VB, so passing Nothing also gives "BridaToDB" and
        ' "CustomerSitesList".
        If AltDBName = "" Then DataBaseName = "BridaToDB"
        If AltTableName = "" Then TableName = "CustomerSitesList"
    End Sub
    ''' <summary>
    ''' Creates an instance without a connection. Unlike the other constructor, it applies no
    ''' BridaToDB or CustomerSitesList defaults, so both names stay as the base class leaves them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Overrides the base hook that declares the columns, adding one clsFieldInfo per column. Each
    ''' call passes the name, default and field kind first, then positional options. The argument
    ''' positions vary: a description may be fourth or eighth, and DbType sixth, seventh or ninth,
    ''' so read each call against the clsFieldInfo parameter list rather than copying a neighbour. A
    ''' new column needs both an entry here and a property that uses exactly the same name string.
    ''' </summary>
    Public Overrides Sub DefineFields()
        ' SiteID is the only entry that fills the fifth argument, here with True. Its default is
        ' -1.
        mFields.Add(New clsFieldInfo("SiteID", -1, clsDbUpdate.myFieldTypes.NumericField,, True, DbType.AnsiString))
        ' These site-identity entries put a description fourth and DbType.AnsiString seventh.
        ' Sitecode alone also passes True sixth.
        mFields.Add(New clsFieldInfo("Sitecode", Nothing, clsDbUpdate.myFieldTypes.StringField, "*** Set this field with the short code you want in your logbook of your customer site (suggest something similar to the site name unless 3 digits is all that makes sense for your site)", , True, DbType.AnsiString))
        mFields.Add(New clsFieldInfo("SiteName", Nothing, clsDbUpdate.myFieldTypes.StringField, "*** Set this field with the name you want in your logbook of your customer site (no more than 30 characters)", , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("BridaToSiteName", Nothing, clsDbUpdate.myFieldTypes.StringField, "*** Set this field with the name used in BridaTo for our records (so we can contact you about your BridaTo application)", , , DbType.AnsiString))
        ' Apikey and ApiSecret are registered with a description but no DbType argument.
        mFields.Add(New clsFieldInfo("Apikey", Nothing, clsDbUpdate.myFieldTypes.StringField, "Contains the public key for BridaTo to synchronise with this site"))
        mFields.Add(New clsFieldInfo("ApiSecret", Nothing, clsDbUpdate.myFieldTypes.StringField, "Contains the secure key for BridaTo to synchronise with this site"))
        mFields.Add(New clsFieldInfo("InstallCode", Nothing, clsDbUpdate.myFieldTypes.StringField, "*** Set this to something meaningful to your IT team to make identifying the site easier, e.g., please use site street number or IP address - will be converted to upper case.", , , DbType.AnsiString))
        ' Most flag entries from here on leave the fourth to eighth arguments empty and pass
        ' DbType ninth and True tenth.
        mFields.Add(New clsFieldInfo("SiteEnabled", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        ' No property in this class looks up this entry; the oSiteEnabled property uses
        ' SiteEnabled instead.
        mFields.Add(New clsFieldInfo("oSiteEnabled", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("RosterEnabled", "No", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("AllowAvailability", "", clsDbUpdate.myFieldTypes.StringField,, , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("MobileAppEnabled", "Yes", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("LeaveBookingEnabled", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("AllowBackDatedLeave", "", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        ' Carries its description in the eighth position and has no DbType argument.
        mFields.Add(New clsFieldInfo("LengthOfDayHours", 0, clsDbUpdate.myFieldTypes.NumericField, , , , , "Number of hours in a full day shift"))
        mFields.Add(New clsFieldInfo("DayStartsAt", "", clsDbUpdate.myFieldTypes.StringField, , , , , "Time of day when new day starts e.g., 6 am (set to '02:00 am' if you want to treat a clock in time before 2 am as occuring prior to midnight"))
        mFields.Add(New clsFieldInfo("ApiVersion", "2.1", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("AccessLevel", "AllowALL", clsDbUpdate.myFieldTypes.StringField,, , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("SiteColour", "Blue", clsDbUpdate.myFieldTypes.StringField,, , , , , DbType.AnsiString, True))

        mFields.Add(New clsFieldInfo("WhoCreated", Nothing, clsDbUpdate.myFieldTypes.StringField, "***Set to your User name (used for record keeping only)", , , DbType.AnsiString))
        ' WhenCreated and WhenChanged pass DbType.DateTime2 as the sixth argument, while
        ' WhenTerminated passes it ninth.
        mFields.Add(New clsFieldInfo("WhenCreated", Nothing, clsDbUpdate.myFieldTypes.DateField, "***Set to Today's Date as string: e.g., 14 March 2013", , DbType.DateTime2))
        mFields.Add(New clsFieldInfo("WhoChanged", Nothing, clsDbUpdate.myFieldTypes.StringField, "*** Set to your user name ***", , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("WhenChanged", Nothing, clsDbUpdate.myFieldTypes.DateField, "*** Set (again) to Today's Date as string: e.g., 14 March 2013", , DbType.DateTime2))

        mFields.Add(New clsFieldInfo("AdminUserCanApproveOwnLeave", "", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        ' This entry passes DbType seventh and no tenth argument, unlike the flag entries around
        ' it.
        mFields.Add(New clsFieldInfo("EmailStaffOnLeaveChanges", "", clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("EmailLeaveRequestToAdmin", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("EmailToReceiveLeaveRequests", Nothing, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("RemoteAppAccess", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("RemoteAppHostName", Nothing, clsDbUpdate.myFieldTypes.StringField, "*** If you are using the remote app, set to the host to contact here (only required if you want to use the desktop version of BridaTo) For users outside of Australia and New Zealand, Set this to au.rostercloud.example", , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("RosterPrintSurnameFirst", "1", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("SiteIsLive", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("ManPortAccess", "0", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("AllowLeaveRequestsIntoPublishedRoster", "", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("AllowViewingOfUnpublishedRoster", "", clsDbUpdate.myFieldTypes.StringField,,,,,,DbType.AnsiString,True))
        mFields.Add(New clsFieldInfo("AllowViewCompleteRoster", "", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        ' Registered with only a name, default and field kind.
        mFields.Add(New clsFieldInfo("AllowStaffNotesToEmployer", 0, clsDbUpdate.myFieldTypes.StringField))
        mFields.Add(New clsFieldInfo("EmailStaffNotesToEmployer", "", clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("StaffNotesToEmployerEmail", Nothing, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("CountryCode", Nothing, clsDbUpdate.myFieldTypes.StringField, "*** Used for correct timezone - 2 letter code ***", , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("StateCode", Nothing, clsDbUpdate.myFieldTypes.StringField, "*** Used for correct timezone - 1 to 3 letter code ***", , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("EmployerContact", Nothing, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("EmployerContactNumber", Nothing, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("UseDeptLevelEmails", "0", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("UseDeptLevelEmailsForNotes", "0", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        ' BreakPrint and SplitBreakDifferentialMins carry a description eighth and DbType.Double
        ' ninth.
        mFields.Add(New clsFieldInfo("BreakPrint", 0, clsDbUpdate.myFieldTypes.NumericField, , , , , "Extra minutes to deduct (after published time) on early departure if break is to be deducted on late departures", DbType.Double))
        mFields.Add(New clsFieldInfo("SplitBreakDifferentialMins", 0, clsDbUpdate.myFieldTypes.NumericField,, , , , "Required advance notice for split break modifications in minutes",DbType.Double))
        mFields.Add(New clsFieldInfo("SiteTerminated", "0", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("WhenTerminated", Nothing, clsDbUpdate.myFieldTypes.DateField, , , , , , DbType.DateTime2))
        mFields.Add(New clsFieldInfo("DelayLeaveRequestNotifications", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("DelayLeaveRequestEmailingUntil", Nothing, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("SiteTimeOffsetID", "", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("ShowStaffBirthdayMsg", "0", clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("ShowChristmasNewYearMsg", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("ShowOtherStaffBirthdays", "0", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("ShowWorkAnniversary", "0", clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        ' A numeric field whose default is an empty string.
        mFields.Add(New clsFieldInfo("DaysOutForBirthday", "", clsDbUpdate.myFieldTypes.NumericField, , , , , , DbType.Double))
        mFields.Add(New clsFieldInfo("DaysOutForAnniversary", "", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("DaysOutForXmas", 0, clsDbUpdate.myFieldTypes.NumericField, , , , , , DbType.Double))
        mFields.Add(New clsFieldInfo("DaysOutForNY", 0, clsDbUpdate.myFieldTypes.NumericField, , , , , , DbType.Double))
        mFields.Add(New clsFieldInfo("ShowLeaveCalFor", "", clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("SiteSettingsAsJSON", "", clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("MaxleaveCountForDay", 0, clsDbUpdate.myFieldTypes.NumericField, , , , , , DbType.Double))
        ' A string field with a description fourth and no DbType.
        mFields.Add(New clsFieldInfo("OnBoardingConfigXML_GZ64e", "", clsDbUpdate.myFieldTypes.StringField, "JSON data to send to meezan geoX api for staff onboarding"))
        mFields.Add(New clsFieldInfo("IsCentralisedPayroll", "0", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("AllowLeaveRequestsIntoFinalisedRoster", 0, clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        ' MobileApp Config Fields
        mFields.Add(New clsFieldInfo("DoNotAllowManualClockin", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("MobileappDeptPromptText", "", clsDbUpdate.myFieldTypes.StringField))
        mFields.Add(New clsFieldInfo("MobileappRolePromptText", "Group", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("GPSAccuracyLow", 0, clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("SkipWritingMobileTimesToBridaTo", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("NFSitename", "", clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("NFToken", "", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("UsingNoahFace", 0, clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("UsingPublishedRosterSnapshot", "", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("RepublishOptional", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        ' A string field whose default is the numeric 0.
        mFields.Add(New clsFieldInfo("oauthJson", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("ShowClocktimesOnApp", "Yes", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        mFields.Add(New clsFieldInfo("ShowPaidtimesonApp", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))
        ' This entry and the two clock-note entries around it pass an empty description fourth;
        ' ButtonText also passes True seventh and DbType ninth.
        mFields.Add(New clsFieldInfo("AllowBlankLocOnManualClock", 0, clsDbUpdate.myFieldTypes.StringField, "")) ' Added May 2018
        mFields.Add(New clsFieldInfo("AllowMobileClockNotesOnDesktop", 0, clsDbUpdate.myFieldTypes.StringField, "")) ' Added October 2018
        mFields.Add(New clsFieldInfo("ButtonTextForMobileClockNotesOnDesktop", "", clsDbUpdate.myFieldTypes.StringField, "", , , True , , DbType.AnsiString)) ' Added October 2018
        mFields.Add(New clsFieldInfo("FixedTextForMobileClockNotesOnDesktop", "", clsDbUpdate.myFieldTypes.StringField, "")) ' Added October 2018
        ' Passes True seventh, with no DbType.
        mFields.Add(New clsFieldInfo("EnableLogBook", 0, clsDbUpdate.myFieldTypes.StringField, , , , True)) ' Added 18 June 2018
        mFields.Add(New clsFieldInfo("EnableShiftSwapForStaff", 0, clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("EnablePubchange", 0, clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("RequirePubChangeConfirm", 0, clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("TreatFirstPubasPubchange", 0, clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("SendEmailOnPubchange", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("SendEmailOnPubchangebyDept", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("UsePubChangeFooter", 0, clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("PubChangeFooter", "", clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("UseDisplayNameOnly", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("HideLeaveReqIfbooked", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("UpdateRosterOnShiftSwap", 0, clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("LateClockSettingsJSON", "", clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        mFields.Add(New clsFieldInfo("EmailSwapRequestTo", "", clsDbUpdate.myFieldTypes.StringField, , , , DbType.AnsiString))
        ' This is the last column registered, so NoOfFields counts up to and including this entry.
        mFields.Add(New clsFieldInfo("PushSwapRequestsTo", "", clsDbUpdate.myFieldTypes.StringField, , , , , , DbType.AnsiString, True))

    End Sub
    ''' <summary>
    ''' Takes the site key as an untyped parameter, so a string code or a number arrives as Object.
    ''' Inside this method the parameter name shadows the Sitecode property, so the argument is what
    ''' gets passed. Calling through MyBase runs the base DoRead rather than this method again, and
    ''' its Boolean result is returned unchanged.
    ''' </summary>
    Public Overloads Function DoRead(ByVal Sitecode) As Boolean
        Return MyBase.DoRead(Sitecode)
    End Function

End Class
End Namespace

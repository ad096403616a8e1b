Imports ObsaTo.Rest
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports System.Reflection
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class Core


#Region "Staff"

    '   GETSTAFFLIST - get complete list of staff
    '      - /apiv2/staff/list
    '      - GET
    '      - returns StaffList object

    '   GETSTAFFLISTWITHSTATES - get complete list of staff with state for each
    '      - /apiv2/staff/listwithstates
    '      - GET
    '      - returns StaffListWithStates object

    '   GETSTAFFCHANGESSINCE - get list of what has changed for staff since timestamp was generated
    '      - /apiv2/staff/getchangessince
    '      - GET
    '         - Timestamp - (Date?)
    '      - returns XChangesSinceResponse of SiteGroupId and LastChangeUTC
    '         - Changes - Core.XChangesSince

    '   SAVESTAFFITEM - saves a staff item
    '      - /apiv2/staff/save
    '      - POST
    '         - Body - Core.StaffListItem
    '      - Returns status - Success, ValidationError, MustMergeInChanges, SiteGroupLimitExceeded
    '         - if MustMergeInChanges object returned as StaffListItem (latest changes)
    '         - if SiteGroupLimitExceeded then StaffListData Max 
    '         - if ValidationError then array of invalid fields?

    '   GETSTAFFLASTPAY - gets the Last Pay date as of today for all staff
    '      - /apiv2/staff/lastpay
    '      - POST
    '      - Returns the LastPayDate object

    '   GETSTAFFSET - gets the Last Pay date as of today for specified staff
    '      - /apiv2/staff/set
    '      - POST
    '         - body - StaffSetQuery
    '      - Returns the StaffList object (Items = List(Of StaffListItem)

    '   GETSTAFFITEM - Get Staff Item Detail
    '      - apiv2/staff/get
    '      -GET
    '         -StaffID - String

    '      -Returns the StaffListItem object

    ' Documents

    'GETSTAFFDOCLIST - Get list of all Staff Documents
    '   -apiv2/staff/info/docs/list
    '   -GET
    '      -StaffID - String
    '   -Returns list of HRStaffDoc 

    'GETSTAFFDOC - Get Document
    '   -apiv2/staff/info/docs/retrieve
    '   -GET
    '      -DocID - String
    '   -Returns byte stream

    'SAVESTAFFDOCDETAIL - Save Document Details
    '   -apiv2/staff/info/docs/saveinfo
    '   -POST
    '      -DocID
    '      -NewName
    '      -NewCategory
    '      -NewComment
    '      -Force - Boolean - if an Onboarding Workflow is in progress and it would update the 
    '               workflow, the user must confirm they still wish to overwrite - if Force = true,
    '               it will ignore the possibility that it will update a workflow

    '   -Returns SaveStaffDocDetailRequestResult
    '      - RequestStatus - Success, ImmutableDoc(ie it has at least one form to complete)


    'SAVESTAFFDOC - Save Document
    '   -apiv2/staff/info/docs/save
    '   -POST
    '      -CategoryID
    '      -Content (Max 20Mb)
    '      -Name
    '      -Comment
    '      -SiteGroupID

    ' Custom File Fields

    'GETPOSSIBLECUSTOMFIELDS - Get list of possible Custom Fields
    '   -apiv2/staff/info/customfields/getallpossible
    '   -GET
    '      -SiteGroupID
    '   -Returns PossibleCustomFieldModule- List(Of PossibleCustomField)
    '      - PossibleCustomField.Libraries
    '      - PossibleCustomField.Fields (list of Name, Type)

    'GETCUSTOMFIELDLIBRARIES - Get any linked Custom Field Libaries for staff
    '   -apiv2/staff/info/customfields/getlibraries
    '   -GET
    '      -StaffID - String - Staff Code (Integer)
    '      -SiteGroupID - Integer
    '   -Returns GetStaffLinkedLibsRequestResult
    '      - Status - Success

    'SETCUSTOMFIELDLIBRARIES - Save any changed Custom Field Libaries for staff
    '   -apiv2/staff/info/customfields/setlibraries
    '   -POST
    '      -StaffID - String - Staff Code (Integer)
    '      -SiteGroupID - Integer
    '   -Returns GetStaffLinkedLibsRequestResult
    '      - Status - Success

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class HRStaffDoc
        ''' <summary>
        ''' Only the name, category and comment are tagged for change tracking. The content dates,
        ''' storage key, size and onboarding details below are read-only on this side.
        ''' </summary>
        <APIChange>
        Public Name As String = ""
        <APIChange>
        Public Category As String = ""
        <APIChange>
        Public Comment As String = ""
        ''' <summary>
        ''' These fields are ReadOnly with no constructor that sets them, so code in this class
        ''' never assigns them.
        ''' </summary>
        Public ReadOnly UTCContentCreated As Date
        Public ReadOnly UTCContentLastChanged As Date
        Public ReadOnly S3GUID As String = ""
        Public ReadOnly SizeBytes As Int64
        Public ReadOnly OnboardingWFDetails As String = ""
    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class HRCustomFieldLibraryList
        <APIChange>
        Public Items As New APICustomMongoList(Of HRCustomFieldLibrary)
    End Class

    ''' <summary>
    ''' A named set of custom fields tied to one site group, with an Int64 id from its base list
    ''' member.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class HRCustomFieldLibrary : Inherits APICustomMongoListMember(Of Int64)
        <APIChange>
        Public Name As String = ""
        ''' <summary>
        ''' -1 marks a library that has no site group yet.
        ''' </summary>
        <APIChange>
        Public SiteGroupId As Int64 = -1
        <APIChange>
        Public Fields As New APIIDList(Of HRCustomField)
    End Class

    ''' <summary>
    ''' DecPlaces and Options apply depending on Type. Value holds the field's content as text
    ''' whatever the type.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class HRCustomField : Inherits APIIDListMember
        <APIChange>
        Public Name As String = ""
        <APIChange>
        Public Type As HRCustomFieldType
        <APIChange>
        Public Value As String = ""
        <APIChange>
        Public DecPlaces As Integer = 0
        <APIChange>
        Public Options As New List(Of String)
        <APIChange>
        Public [Required] As Boolean = False
    End Class

    ''' <summary>
    ''' Wraps the staff items and can reorder them so current staff come before terminated staff.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class StaffList
        <APIChange>
        Public Items As New APICustomMongoList(Of StaffListItem)
        ''' <summary>
        ''' The comparer holds one fixed date so every comparison in a single sort uses the same
        ''' cut-off, even if the sort runs across midnight.
        ''' </summary>
        Private Class cmpEntry : Implements IComparer(Of StaffListItem)

            Private mtCurrentDate As Date
            Public Sub New(ByVal CurrentDate As Date)
                mtCurrentDate = CurrentDate
            End Sub

            ''' <summary>
            ''' Returns 1 when only x is terminated and -1 when only y is, so sorting moves
            ''' terminated staff after everyone else. Two items in the same group compare equal, so
            ''' their relative order is left to the list's sort and is not guaranteed. A Nothing
            ''' item throws a NullReferenceException here.
            ''' </summary>
            Public Function Compare(ByVal x As StaffListItem, ByVal y As StaffListItem) As Integer Implements IComparer(Of StaffListItem).Compare

                ' A person counts as terminated only when a termination date is set and falls
                ' strictly before the comparison date. Someone whose termination date is today
                ' still sorts with the current staff. The time of day on the termination date is
                ' dropped before comparing.
                Dim blnXTerminated As Boolean = x.TerminationDate.Set AndAlso x.TerminationDate.Value.Date < mtCurrentDate
                Dim blnYTerminated As Boolean = y.TerminationDate.Set AndAlso y.TerminationDate.Value.Date < mtCurrentDate
                If blnXTerminated AndAlso Not blnYTerminated Then
                    Return 1
                ElseIf blnYTerminated AndAlso Not blnXTerminated Then
                    Return -1
                Else
                    Return 0
                End If

            End Function
        End Class

        ''' <summary>
        ''' Uses the local clock's date, so the split between current and terminated staff depends
        ''' on the machine's time zone. With a termination date of yesterday the item sorts last;
        ''' with today it does not.
        ''' </summary>
        Public Sub SortTerminatedLast()
            Me.Items.Sort(New cmpEntry(Now.Date))
        End Sub
    End Class
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class StaffListItem : Inherits APICustomMongoListMember(Of Int64)

        ''' <summary>
        ''' Filled from API data and, when non-blank, takes precedence over the record's _id as the
        ''' staff code.
        ''' </summary>
        <APIChange>
        Private msCode As String 'overrides _id
        ''' <summary>
        ''' Falls back to the base class's private "_id" field, read by reflection, when no code has
        ''' been set. Renaming that field or changing the base type's generic argument makes
        ''' GetField return Nothing and this getter throws. A Nothing code compares equal to "" in
        ''' VB, so it also takes the fallback.
        ''' </summary>
        Public ReadOnly Property Code As String
            Get
                If msCode = "" Then
                    ' CStr turns the Int64 id into its decimal text. For example, an _id of 1042
                    ' gives the code "1042".
                    Return CStr(GetType(APICustomMongoListMember(Of Int64)).GetField("_id", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Me))
                Else
                    Return msCode
                End If
            End Get
        End Property
        <APIChange>
        Public OldStaffCode As String = ""
        <APIChange>
        Public FirstName As String = ""
        <APIChange>
        Public Surname As String = ""
        <APIChange>
        Public DOB As New OptionalDate
        <APIChange>
        Public Gender As String = "" 'Usually Male, Female or blank ("")
        <APIChange>
        Public StartDate As New OptionalDate
        <APIChange>
        Public TerminationDate As New OptionalDate
        <APIChange>
        Public TerminationATOType As ATOCessationType
        <APIChange>
        Public ExternalPayrollCode As String = "" 'pa ActualPayrollCode
        <APIChange>
        Public ParallelPayrollCode As String = "" 'pa ActualPayrollCode
        <APIChange, APIMaintainFirstItem>
        Public Sites As New APIUnorderedUniqueList(Of String) 'prev USites (set of sites)
        <APIChange>
        Public PayGroup As String = "" 'pa pg PayGroup1
        <APIChange>
        Public PayLevel As String = "" 'prev m_sPayLevel - maybe was too many payroll ucodes? outdate until completely replaced by rates? no it has rates in from pa set AL=0/CL and very normal
        <APIChange>
        Public BaseHourlyRate As Single 'prev m_fBaseHourlyRate
        <APIChange>
        Public FixedHours As Single 'prev m_fFixedHours
        <APIChange>
        Public HideOnTimesheet As Boolean 'prev m_bHideonTS
        <APIChange>
        Public HideOnReports As Boolean
        <APIChange>
        Public IsContractor As Boolean 'pa con IsC
        <APIChange>
        Public AutoPay As Boolean = False
        <APIChange>
        Public IsNonPayroll As Boolean 'py Non-store staff, previously m_bExternalStaff
        <APIChange>
        Public ExternalPayrollLoc As String = ""
        <APIChange>
        Public UseManualMins As Boolean 'm_bUseManualMins
        ''' <summary>
        ''' Fixed at 14 entries, indexes 0 to 13. Index 14 or above throws IndexOutOfRangeException.
        ''' </summary>
        <APIChange>
        Public ManualMins(0 To 13) As Single
        <APIChange>
        Public CostCentre As String = ""
        <APIKeyFieldName("Column")>
        <APIChange>
        Public AltRates As New APIDictionaryList(Of String, AltRate)
        <APIKeyFieldName("Name")>
        <APIChange>
        Public DefaultAllows As New APIDictionaryList(Of String, Single)
        <APIChange>
        Public NotAllowed As New APIUnorderedUniqueList(Of String)
        <APIChange>
        Public CentralOverrides As New CentralOverrides
        <APIChange>
        Public Password As String = ""
        <APIChange>
        Public OldScannerID As Integer
        ''' <summary>
        ''' Same fallback as Code. When OldScannerID is 0 the scanner id is the record's _id, so a
        ''' real scanner id of 0 can never be stored distinctly.
        ''' </summary>
        Public ReadOnly Property ScannerId As Int64
            Get
                If OldScannerID = 0 Then
                    ' Reads the private base field by name, so it carries the same rename risk as
                    ' Code.
                    Return CLng(GetType(APICustomMongoListMember(Of Int64)).GetField("_id", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Me))
                Else
                    Return OldScannerID
                End If
            End Get
        End Property
        <APIChange>
        Public KeyTagID As Int64
        <APIChange>
        Public Email As String = ""
        <APIChange>
        Public MobileNo As String = ""
        <APIChange>
        Public ClockWithPassword As Boolean
        <APIChange>
        Public RateLastTS As Single
        <APIChange>
        Public EmailLastTS As String = ""
        <APIChange>
        Public AllowMobileClock As Boolean
        <APIChange>
        Public MobileClockUsername As String = ""
        <APIChange>
        Public MobileClockPassword As String = ""
        <APIChange>
        Public HideFromNonAdminUsers As Boolean 'prev Core                 m_bStaffPrivate
        <APIChange>
        Public MinHours As New OptionalSingle
        <APIChange>
        Public MaxHours As New OptionalSingle
        <APIChange>
        Public MaxShiftsPerWeek As New OptionalInteger
        <APIChange>
        Public LengthofWorkDayForLeave As Single = 0.0# 'prev m_fAvgWorkdayForLeave
        <APIChange>
        Public PayLevelAdjust As String = ""
        <APIChange>
        Public PayLevelAdjustDate As New OptionalDate
        <APIChange>
        Public Contacts As New APIIDList(Of Contact)
        <APIKeyFieldName("Site")>
        <APIChange>
        Public SiteInfo As New APIDictionaryList(Of String, SiteInfo)
        <APIChange>
        Public Custom As New List(Of String)
        <APIChange>
        Public ContractHrs As New OptionalSingle
        <APIChange>
        Public UseLogBook As Boolean
        <APIChange>
        Public OverrideOvertimeHours As Single 'pa
        <APIChange>
        Public EmpJob As OptionalString
        <APIChange>
        Public IsSupplier As Boolean
        <APIChange>
        Public AvgWeeklyHrs As Single
        <APIChange>
        Public CopiedFromStaffID As Int64
        ''' <summary>
        ''' These image fields are ReadOnly and carry no APIChange tag, so changes to them are not
        ''' tracked like the editable fields.
        ''' </summary>
        Public ReadOnly HasS3Image As Boolean
        Public ReadOnly S3Filename As String = ""
        Public ReadOnly S3UTCContentCreated As Date
        Public ReadOnly S3UTCContentLastChanged As Date
        Public ReadOnly S3SizeBytes As Int64

        ''' <summary>
        ''' Calls Code, so it runs the reflection fallback when no code is set. For example, code
        ''' "17", first name "Ann" and surname "Lee" gives "17 - Ann Lee".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Code & " - " & FirstName & " " & Surname
        End Function


        ' staffListItem code setting changes on app restart. How to see the old ones that get populated on server?
        ' new code comes back and may need to delete/archive old one - eek. Also to get new staff from what just created not easy as API retrieved and warnong that deleted staff present
        ' can get out of state mismatch. Flush and/or reload from API until warning mesage does not show
        ' if modified 2 staff off different old code - one gets wiped.

        ' A possible solution to these issues is:
        ' 1/Making a note of your new employee's last name.
        ' 2/Before creating a staff record in our rostering module, check to make sure someone with this name does not already have a record. 
        ' 3/If so (or if rehiring), do NOT create a new record for this person, just reactivate their existing record.
        ' 4/Then, update the existing record, instead of creating a new one. The LMS process can then kick in and update that employee on the fly.

    End Class

    ''' <summary>
    ''' Flags that come from central settings for one staff record. These are separate from the
    ''' per-site values in SiteInfo.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class CentralOverrides
        <APIChange>
        Public ExcludeFromBudget As Boolean 'prev m_bUseBudget 0
        <APIChange>
        Public HideFromNonAdminUsers As Boolean 'prev  m_bStaffPrivate 
        <APIChange>
        Public Mobile As Boolean 'prev m_bMobile
        <APIChange>
        Public Email As Boolean 'prev m_bEmail
        <APIChange>
        Public HideOnClockList As Boolean 'Applies to all sites (pick biggest order? need brs). no start date (nobody root choose enable on date?). prev m_bHideonDS
        <APIChange>
        Public MinHours As Boolean
        <APIChange>
        Public MaxHours As Boolean
    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class AltRate
        <APIChange>
        Public Rate As Single
        <APIChange>
        Public PayrollCode As String = "" 'prev pa MPC PayrollCode2
        <APIChange>
        Public ParallelPayrollCode As String = ""
        Public Overrides Function ToString() As String
            ' The rate always prints with two decimals, and the payroll code is added only when it
            ' is non-blank. For example, Rate 25.5 with PayrollCode "ORD" gives "$25.50,
            ' PayrollCode: ORD", and Rate 30 with a blank code gives "$30.00".
            Return "$" & Format(Rate, "0.00") & If(PayrollCode = "", "", ", PayrollCode: " & PayrollCode)
        End Function
    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Contact : Inherits APIIDListMember
        <APIChange>
        Public Name As String = ""
        <APIChange>
        Public Email As String = ""
        <APIChange>
        Public Mobile As String = "" 'prev e2
        <APIChange>
        Public Phone As String = "" 'prev e1
        <APIChange>
        Public Address As String = "" 'prev e3
        <APIChange>
        Public Relation As String = "" 'v3.6 shifted to contact, used to be NoK
    End Class


    ''' <summary>
    ''' Settings for one staff member at one site. It is stored under the site key in
    ''' StaffListItem.SiteInfo.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class SiteInfo
        <APIChange>
        Public DispName As String = ""
        <APIChange>
        Public HideOnClockList As Boolean 'previously m_bHideOnDS (On Display Screens)
        <APIChange>
        Public HideOnPrintedRoster As Boolean 'HideOnPrintedRoster replaces part of NumberOfRosters
        <APIChange>
        Public ExcludeFromBudget As Boolean 'HideOnTS - previously Not m_bUseBudget
        <APIChange>
        Public AlwaysShowOnEOD As Boolean ' replaces 0x80000000 / NoAutoScroll part of Staff and Sub Dept
        <APIChange>
        Public HideOnEOD As Boolean ' replaces 0x20000000 / Not Stock Take  part of Staff and Sub Dept
        <APIChange, APIMaintainFirstItem>
        Public Departments As New APIUnorderedUniqueList(Of String)
        <APIChange>
        Public LocIDs As New APIUnorderedUniqueList(Of Int64)
        <APIChange>
        Public LocNames As New APIUnorderedUniqueList(Of String)
        <APIChange>
        Public ShiftTemplateStartDate As Date
        <APIChange>
        Public ShiftTemplates As New List(Of ShiftTemplate)
        ''' <summary>
        ''' Keyed by qualification type. The attribute name indicates that keys are kept even when
        ''' their dates hold default values.
        ''' </summary>
        <APIKeyFieldName("Type"), APIChange, APIMaintainKeysDespiteDefaultValues>
        Public Qualifications As New APIDictionaryList(Of String, Qualification)
        <APIChange>
        Public Onboarding As OnboardingStatus = OnboardingStatus.DO_NOT_ONBOARD
        <APIChange>
        Public FlareId As Int64 ' in original flare version was Int32 but GUI put a check on it - may need to put a re-work on this somewhere in case people had forced more digits in for the flare id currently\06jan16
        <APIChange>
        Public FlareEmployStatus As String = ""

        ' Flare CSV has leading 0 in employStatus, site name not ID\06jan16
        'ﬁEmployeeStatus: One of the values in the following table. Default is “Active.”
        'The value of this column defines the listing under which contractors appear
        'in the output .csv file. Note that most of these values exist mainly for
        'historical reasons and are no longer used, so they appear as option
        'choices, but should not be used. They are listed here for completeness only.
        'Active Deleted
        '01 Deleted
        '02 Terminated
        '03 Dormant
        '04 PreEmployment
        '05 Suspended
        '07 ConflictedInterest
        '08 Prospective
        '06 Deferred - Internal Use Only
        '09 FailedToSecure - Internal Use Only
        '10 Guard - Internal Use Only

        ' tracking facilities - plan is send site name with delimiter AAAAA|XYZ and import utility can turn it to a flareid
        ' if there are two sites with same name and different id it won't be possible and will need to use id and require import changes

        'The following must all occur at least once: FirstName, LastName, SiteIDFlare, ExternalID, ClientID, EmployStatus, IsContractor

        'flare doesn't have holiday accrual for staff and keeps tack of hours separately for leave and hours. It handles all types of leave

    End Class

    ''' <summary>
    ''' A template holds one Week and seven Days, and each Day holds any number of timed splits with
    ''' a role and a department.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class ShiftTemplate
        <APIChange>
        Public Week As Int32
        ''' <summary>
        ''' Always seven entries, indexes 0 to 6. The constructor fills every slot.
        ''' </summary>
        <APIChange>
        Public Days(0 To 6) As Day ' Office Manager seems to always see patterns of 7 days, never 30 etc
        ''' <summary>
        ''' Pre-creates all seven Day objects so callers can add splits to any day without first
        ''' checking for Nothing. A template built without this constructor would have empty slots.
        ''' </summary>
        Public Sub New()
            'Create a day so subsequent updates can happen without having to define itemmissing
            For iDay = 0 To 6
                Days(iDay) = New ShiftTemplate.Day()
            Next
        End Sub

        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class Day
            <APIChange>
            Public Splits As New List(Of Split)
        End Class

        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class Split
            <APIChange>
            Public Span As New Period
            <APIChange>
            Public Role As String = ""
            <APIChange>
            Public Department As String = ""
        End Class

    End Class

    ''' <summary>
    ''' Both dates are optional, so a qualification can exist with no attained or expiry date.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Qualification
        <APIChange>
        Public Attained As New OptionalDate
        <APIChange>
        Public Expiry As New OptionalDate
    End Class

    ' implement this and get states seperately ' not gonna be used - its under beta 6, without daily totals
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class StaffListWithStates
        ''' <summary>
        ''' This list is a plain List and carries no change-tracking tags.
        ''' </summary>
        Public Items As New List(Of StaffListItemWithState)
    End Class

    ' implement this and get states seperately ' not gonna be used - its under beta 6, without daily totals
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class StaffListItemWithState : Inherits StaffListItem
        ''' <summary>
        ''' Adds a State to each staff item. Everything else comes from StaffListItem.
        ''' </summary>
        Public State As State
    End Class


#End Region

#Region "Timesheet"

    ''' <summary>
    ''' Exposes read access by index, a count and removal only. Items are not added through this
    ''' wrapper.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class TimesheetShiftsList
        Private mItems As New List(Of TimesheetShiftsDetail)
        Default Public ReadOnly Property Item(ByVal Index As Integer) As TimesheetShiftsDetail
            Get
                Return mItems.Item(Index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        ''' <summary>
        ''' Removing shifts the later items down one place. When removing several items in a loop,
        ''' go from the highest index down.
        ''' </summary>
        Public Sub RemoveAt(ByVal Index As Integer)
            mItems.RemoveAt(Index)
        End Sub

    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class TimesheetShiftsDetail
        Public [Date] As Date
        Public IsSubmitted As Boolean
        Public IsConfirmed As Boolean
        Public Shifts As New List(Of TimesheetShift)
    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class TimesheetShift
        Public StaffCode As String = ""
        Public Splits As New TimesheetSplitDetails
    End Class


    ' avoid setting boolean or conditions for splits, just put in everything
    'using isPh to keep a ph indicator here 

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class TimesheetSplitDetails
        ''' <summary>
        ''' Backed by a List, so an index outside 0 to Count - 1 throws ArgumentOutOfRangeException
        ''' on both get and set. The setter only replaces an existing entry and never adds one.
        ''' </summary>
        Private Values As New List(Of TimesheetSplitDetail)
        Default Public Property Items(ByVal Index As Integer) As TimesheetSplitDetail
            Get
                Return Values.Item(Index)
            End Get
            Set(value As TimesheetSplitDetail)
                Values.Item(Index) = value
            End Set
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Values.Count
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Department has no default, so it is Nothing until it is set, while the other text fields
    ''' start as "".
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class TimesheetSplitDetail
        Public StartTime As Date
        Public EndTime As Date
        Public Department As String
        Public Role As String = ""
        Public Job As String = ""
        Public IsOT As Boolean = False
        Public IsPH As Boolean = False
        Public ReallocatedFrom As String = ""
    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class TimesheetList
        Private mItems As New List(Of TimesheetDetail)
        Default Public ReadOnly Property Item(ByVal Index As Integer) As TimesheetDetail
            Get
                Return mItems.Item(Index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class TimesheetDetail

        Private mtStartDate As Date
        Private mtEndDate As Date
        Private mType As TimesheetType
        ''' <summary>
        ''' Assigning Nothing to a Boolean gives False, so an item starts as not submitted.
        ''' </summary>
        Public IsSubmitted As Boolean = Nothing
        Private _id As Int64

        Public ReadOnly Property StartDate As Date ' date
            Get
                Return mtStartDate
            End Get
        End Property
        Public ReadOnly Property EndDate As Date 'date
            Get
                Return mtEndDate
            End Get
        End Property
        Public ReadOnly Property Type As TimesheetType ' year month
            Get
                Return mType
            End Get
        End Property
        Public ReadOnly Property Mongo_Id As Int64
            Get
                Return _id
            End Get
        End Property

        ''' <summary>
        ''' Dates print day-first with no leading zeros. For example, 5 March 2024 to 18 March 2024
        ''' prints as "5/3/24 - 18/3/24", with " (submitted)" added when IsSubmitted is set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Format(mtStartDate, "d/M/yy") & " - " & Format(mtEndDate, "d/M/yy") &
                   If(IsSubmitted, " (submitted)", "")
        End Function

    End Class


    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class TimesheetStatusList
        Private mItems As New List(Of TimesheetStatusDetail)
        Default Public ReadOnly Property Item(ByVal Index As Integer) As TimesheetStatusDetail
            Get
                Return mItems.Item(Index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class TimesheetStatusDetail

        Private msSite As String
        Private mtStartDate As Date
        Private mtEndDate As Date
        Private mType As TimesheetType
        Public IsSubmitted As Boolean = Nothing

        ''' <summary>
        ''' Returns the site value. It is a String even though the trailing comment says date.
        ''' </summary>
        Public ReadOnly Property Client As String ' date
            Get
                Return msSite
            End Get
        End Property
        Public ReadOnly Property StartDate As Date ' date
            Get
                Return mtStartDate
            End Get
        End Property
        Public ReadOnly Property EndDate As Date 'date
            Get
                Return mtEndDate
            End Get
        End Property
        Public ReadOnly Property Type As TimesheetType ' year month
            Get
                Return mType
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' Prefixes the site held in msSite, which Client also returns. For example, site
            ' "North" prints as "North => 5/3/24 - 18/3/24".
            Return msSite & " => " & Format(mtStartDate, "d/M/yy") & " - " & Format(mtEndDate, "d/M/yy") &
                   If(IsSubmitted, " (submitted)", "")
        End Function

    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Partial Public Class Timesheet : Inherits APICustomMongoListMember(Of Int64)

        ' not so much Days as adjustments for doubletimers

        <APIChange>
        Private mtStartDate As Date
        ''' <summary>
        ''' Private and changed only through the dated constructor or deserialisation, so a
        ''' timesheet's period cannot be moved after it is built.
        ''' </summary>
        <APIChange>
        Private mtEndDate As Date
        <APINonSerialised>
        Private mType As TimesheetType 'redundant now contained in start date\\er
        <APIChange>
        Public AccrualsProcessed As Boolean = False
        <APIChange>
        Public SoftwareVersion As String = ""
        <APIChange>
        Public AllReallocatedToAnotherStore As Boolean = False 'prev m_bAllMovedToAnotherStore
        <APIChange>
        Public Days As New DayList ' originally had 61, 40
        <APIChange>
        Public AllowancesSavedAtLeastOnce As Boolean = False
        <APIChange>
        Public PayGroups As New PayGroup
        <APIChange>
        Public CustomisedAward As New CustomisedAward 'm_CustomisedAward 'Nothing
        <APIChange>
        Public Staff As New List(Of StaffListItem) 'FS Staff
        <APIChange>
        Public StaffDetail As New List(Of StaffDetailListItem) ' old details
        <APIChange>
        Public IsSubmitted As Boolean = False
        ''' <summary>
        ''' Keyed by the allowance Id. Each id maps to one OptAllowance.
        ''' </summary>
        <APIKeyFieldName("Id"), APIChange>
        Public OptAllow As New APIDictionaryList(Of Int64, OptAllowance)
        ''' <summary>
        ''' Keyed by staff code. Each staff member has a list of column adjustments, and that list
        ''' may be empty.
        ''' </summary>
        <APIKeyFieldName("StaffCode"), APIChange>
        Public Adjustments As New APIDictionaryList(Of String, List(Of Adjustment))

        ''' <summary>
        ''' Keyed by department. The value is the staff code bookmarked in that department.
        ''' </summary>
        <APIKeyFieldName("Dept"), APIChange>
        Public BookmarkStaffCode As New APIDictionaryList(Of String, String)


        ''' <summary>
        ''' The parameterless constructor lets deserialisation build an instance without start and
        ''' end dates set from code.
        ''' </summary>
        Public Sub New()
            ' Blank constructor for de-serialising (otherwise some values are always present
        End Sub
        ''' <summary>
        ''' Both dates are cut to midnight, so times passed in are discarded. The end date is not
        ''' checked against the start date here.
        ''' </summary>
        Public Sub New(ByVal StartDate As Date, ByVal EndDate As Date)
            mtStartDate = StartDate.Date : mtEndDate = EndDate.Date
            ' new rules 2 weeks or more must be start date must be weekday
        End Sub

        Public Overrides Function ToString() As String
            Return Format(mtStartDate, "d/M/yy") & " - " & Format(mtEndDate, "d/M/yy") &
                   If(IsSubmitted, " (submitted)", "")
        End Function

        Public ReadOnly Property StartDate As Date
            Get
                Return mtStartDate
            End Get
        End Property
        Public ReadOnly Property EndDate As Date
            Get
                Return mtEndDate
            End Get
        End Property
        Public ReadOnly Property Type As TimesheetType
            Get
                Return mType
            End Get
        End Property

        'Choose one of the approaches below:
        '   - Ensure all columns are present with 0 values, so inserting actual values updates them
        '   - Ensure all column indexes are added and avoid trying to update non existent indexes
        ' filling the skinny transactions.
        '     - if item missing and updating, then the new list should be filled with 0's to the required index and the value set.
        '     - if id missing and increment, TimeslipItemClass should prep item at index filling in with 0s up to index

        ' this changes day to an arraylist and redefines timer manager and sales timer screen iterators

        'Anything keying by column e.g. ActualSales etc. should be custom dict and default to 0.00

        ' replace all the old sales timer code
        ' it actually tracks all timesheets for all staff and all costs
        ' old regime only did weekly ts for fs. not ds. not hols or leave?
        ' old code needs to work out variances - not stored in profile. For whole pay period will this just be hours chargeables with a lot of cost centres

        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class Adjustment
            ''' <summary>
            ''' Index is the column being adjusted and Adjust is the amount added to it. For
            ''' example, Index 3 and Adjust 1.5 print as "Column 3 adjusted by 1.5".
            ''' </summary>
            <APIChange>
            Public Index As Integer = 0
            <APIChange>
            Public Adjust As Single = 0.0#

            Public Overrides Function ToString() As String
                Return "Column " & Index & " adjusted by " & Adjust
            End Function

        End Class

        ''' <summary>
        ''' Wraps a date-keyed dictionary of days. Its own indexers go through the private list so
        ''' that keys always stay whole dates.
        ''' </summary>
        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class DayList

            'DayList.Items (type APIDictionaryList(of Date, Day)) is probably a better type).
            'New vb object acts fully as current APIDictionaryList(of Date, Day) but is serialized accordingly.

            <APIKeyFieldName("Date"), APIChange>
            Private mItems As New APIDictionaryList(Of Date, Day)
            Public ReadOnly Property Count As Integer
                Get
                    Return mItems.Count
                End Get
            End Property
            Public ReadOnly Property Items As APIDictionaryList(Of Date, Day)
                Get
                    Return mItems
                End Get
            End Property
            ''' <summary>
            ''' Both get and set drop the time part of the key. Entries are stored per calendar
            ''' date, so 9:00 and 17:00 on the same day reach the same Day.
            ''' </summary>
            Default Public Property Item(key As Date) As Day
                Get
                    Return mItems(key.Date)
                End Get
                Set(value As Day)
                    mItems(key.Date) = value
                End Set
            End Property
            ''' <summary>
            ''' Indexing by an Integer returns the date key at that position, not the Day; so does
            ''' Item(Integer). The default Item(date) gets the Day itself.
            ''' </summary>
            Public ReadOnly Property Keys(ByVal Index As Integer) As Date
                Get
                    Return mItems.Keys(Index)
                End Get
            End Property
            Default Public ReadOnly Property Item(ByVal Index As Integer) As Date
                Get
                    Return mItems.Keys(Index)
                End Get
            End Property


        End Class

        ' just needed to initialise to start of pay period
        ' will be updated once budget vs actual view has default start place\31mar16

        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class Bookmark
            <APIChange>
            Public StaffCode As String = ""
        End Class

        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class DeptInfo
            <APIChange>
            Public Bookmark As New Bookmark
            <APIChange>
            Public ActualSales As Single = 0.0#
            <APIChange>
            Public IsConfirmed As Boolean = False
            <APIChange>
            Public Notes As String = "" 'set but never displayed on old main ts
        End Class

        ''' <summary>
        ''' One day of a timesheet. It holds confirmation and lock flags, public holiday spans,
        ''' per-department info and the shifts worked.
        ''' </summary>
        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class Day

            ' in old TS the day seems to include depts if you have them defined (generates new rows I think)
            ' DetailDepartmentTotal (boxshift in C TS) indexed [iDept, iStaffCodeOrDay] but transactions are stored in local  basedgrid as staff code . day or date . week

            'Storing
            'if we do store only key we should help developer create code\26mar16
            'Keep list of changes for storing (collapsing in event of multiple updates)
            'Don’t store changes as it is local computer storing changes per types, storing only changed values.
            'Shift updates
            'Adjustment - column only and on/offs - row is staff name attribute
            'times and bookmark - for sales timer we don't want bookmark of sales entry location, usually just the tab
            'sales (hidden from the app if sales timesheets not on)
            'days can be locked or not (hidden from the app if leave submission not on)
            'Sales Timer point in time totals
            'notes per day and department - has a process of updating key
            'public holidays except when midnight shift(s) label with the previous date

            ' totals for staff &/or department for reporting
            ' actual sales
            ' indicator if confirmed already made

            'hasDepartmentBreak, DepartmentBreakName

            <APIChange>
            Public IsConfirmed As Boolean = False ' fs timesheet confirmation for payroll\17sep15
            <APIChange>
            Public IsLocked As Boolean = False ' from ds options

            ' ignoring stuff with '99\26jan16 removed

            'Also dept info needs to be tracked un deleted so it surivies if deleted (probably mud)
            ' leave is a missing shift

            <APIChange>
            Public PHParts As New List(Of PHPart)
            ''' <summary>
            ''' Keyed by department name. Each department has at most one DeptInfo per day.
            ''' </summary>
            <APIKeyFieldName("Department"), APIChange>
            Public DepartmentInfo As New APIDictionaryList(Of String, DeptInfo)
            ''' <summary>
            ''' The attribute name indicates that a non-blank staff code may appear on at most one
            ''' shift per day.
            ''' </summary>
            <APIChange, APIUniqueOrBlank("StaffCode")>
            Public Shifts As New APIIDList(Of Shift)

            Public Overrides Function ToString() As String
                Return Shifts.Count & " shifts"
            End Function
        End Class

        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class PHPart
            <APIChange>
            Public StartDate As Date
            <APIChange>
            Public EndDate As Date
            ''' <summary>
            ''' Uses 24-hour time, so a part from 10pm to 2am prints as "1/1/24 22:00 - 2/1/24
            ''' 02:00".
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Format(StartDate, "d/M/yy HH:mm") & " - " & Format(EndDate, "d/M/yy HH:mm")
            End Function
        End Class

    End Class

#End Region


End Class

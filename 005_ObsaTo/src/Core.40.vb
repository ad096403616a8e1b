' Declares the serialisable data shapes that pass through the API: tax adjustment tables, portal
' users with per-site permissions, public holidays, rosters down to single shift splits, sales
' figures, received SMS messages, and staff personal, tax, super, bank and HR records. Most types
' are plain bags of fields with "" or empty-collection defaults, so a new instance has no Nothing
' strings or lists, with Split.Opt as the one exception. A few wrappers (RosterShiftsList,
' RosterList, RosterSplitDetails, StaffDetailList, HRStaffList) hide a private List or Dictionary
' and expose only indexed access, Count and a few mutators. Roster nests DayList, Day, Shift and
' Split, so a roster is walked by date, then shift, then split. Keyed collections are
' APIDictionaryList instances whose APIKeyFieldName names the key.
Option Explicit On
Option Strict On
Option Infer Off

Imports Newtonsoft.Json

Partial Public Class Core

    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class MedicareAdjustment
        <APIChange> Public WeeklyEarningsThreshold As Integer               'Above this exemption starts to reduce for each dollar above the this up to the maximum exemption
        <APIChange> Public WeeklyEarningsShadeInThreshold As Integer        'Above this exemption starts to reduce with each dollar above this
        <APIChange> Public FamilyThreshold As Integer
        <APIChange> Public AdditionalChild As Integer
        ''' <summary>
        ''' The four Times10000 fields are Long while the threshold fields above are Integer.
        ''' Nothing in this class converts or checks them, so any scaling is applied by the code
        ''' that reads them.
        ''' </summary>
        <APIChange> Public SOPMultiplierTimes10000 As Long
        <APIChange> Public SOPDivisorTimes10000 As Long
        <APIChange> Public WeeklyAdjustmentFactorTimes10000 As Long
        <APIChange> Public LevyTimes10000 As Long
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class MedicareDependent
        <APIChange> Public Threshold As Integer
        <APIChange> Public ReductionTimes10000 As Long

        ''' <summary>
        ''' Obsolete with error set to True makes any direct "New MedicareDependent()" in source
        ''' fail to compile. A serialiser that creates instances through reflection is not stopped
        ''' by that check, so code must use the two-argument constructor and deserialisation can
        ''' still build instances.
        ''' </summary>
        <Obsolete("For serialiser only", True)> Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies both arguments unchanged with no range check, so zero or negative values are
        ''' stored as given.
        ''' </summary>
        Public Sub New(Threshold As Integer, ReductionTimes10000 As Long)
            Me.Threshold = Threshold
            Me.ReductionTimes10000 = ReductionTimes10000
        End Sub
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class PortalUserList
        ''' <summary>
        ''' Created with the instance, so Items is never Nothing on a freshly constructed list and
        ''' callers can add to it straight away.
        ''' </summary>
        <APIChange> Public Items As New APICustomMongoList(Of PortalUserListItem)
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class PortalUserListItem
        Inherits APICustomMongoListMember(Of Long)
        ''' <summary>
        ''' Defaults to -1, not 0, unlike SMSReceived.StaffId, so code testing whether an item has a
        ''' staff id yet must compare against -1.
        ''' </summary>
        <APIChange> Public StaffId As Long = -1
        <APIChange> Public FirstName As String = ""
        <APIChange> Public Surname As String = ""
        <APIChange> Public Email As String = ""
        <APIChange> Public Password As String = ""
        <APIChange> Public IsInactive As Boolean
        ''' <summary>
        ''' One SitePermissions object per site, keyed by the value labelled "Site". A user with no
        ''' entry for a site has no flags for it at all, which is different from an entry whose
        ''' flags are all False.
        ''' </summary>
        <APIChange, APIKeyFieldName("Site")> Public Permissions As New APIDictionaryList(Of String, SitePermissions)

        ''' <summary>
        ''' Always inserts the space, so an empty FirstName with Surname "Brown" gives " Brown", and
        ''' a blank user gives a single space rather than "".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return FirstName & " " & Surname
        End Function
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class SitePermissions
        ''' <summary>
        ''' Every flag defaults to False, so a new SitePermissions grants nothing until each flag is
        ''' set explicitly.
        ''' </summary>
        <APIChange> Public IsContractAdmin As Boolean
        <APIChange> Public IsAdmin As Boolean
        <APIChange> Public ViewRosterSingle As Boolean
        <APIChange> Public ViewRosterAll As Boolean
        <APIChange> Public BookLeave As Boolean
        <APIChange> Public ApproveLeave As Boolean
        <APIChange> Public Availability As Boolean
        <APIChange> Public ViewSales As Boolean
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class PubHols
        Inherits APICustomMongoListMember(Of Long)
        ''' <summary>
        ''' msSite is exposed through the Client property, not through a property named Site. Both
        ''' fields start as "" and have no setter here.
        ''' </summary>
        Private msSite As String = "", msArea As String = ""
        ''' <summary>
        ''' Maps each holiday date to a PubHolDayParts, whose Period list holds the parts of that
        ''' date.
        ''' </summary>
        <APIChange, APIKeyFieldName("Date")> Public Items As New APIDictionaryList(Of Date, PubHolDayParts)

        Public ReadOnly Property Client As String
            Get
                Return msSite
            End Get
        End Property
        Public ReadOnly Property Area As String
            Get
                Return msArea
            End Get
        End Property
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class PubHolDayParts
        ''' <summary>
        ''' Starts empty. An empty list is an ordinary state and is different from the date being
        ''' absent from PubHols.Items.
        ''' </summary>
        <APIChange> Public Items As New List(Of Period)
    End Class

    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class RosterShiftsList
        ''' <summary>
        ''' The private list is exposed only through read by index, Count and RemoveAt. No member
        ''' here adds entries, so callers cannot grow the list through this class.
        ''' </summary>
        Private mItems As New List(Of RosterShiftsDetail)
        Default Public ReadOnly Property Item(Index As Integer) As RosterShiftsDetail
            Get
                Return mItems(Index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
        ''' <summary>
        ''' List.RemoveAt shifts every later item down one place. When removing several items in a
        ''' loop, iterate from Count - 1 down to 0, or the item after each removed one gets skipped.
        ''' </summary>
        Public Sub RemoveAt(Index As Integer)
            mItems.RemoveAt(Index)
        End Sub
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class RosterShiftsDetail
        ''' <summary>
        ''' Brackets let the field use the name Date, which is a Visual Basic keyword. The value is
        ''' a DateTime and may carry a time part.
        ''' </summary>
        Public [Date] As [DateTime]
        Public Published As Boolean
        Public Shifts As New List(Of RosterShift)
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class RosterShift
        Public StaffCode As String = ""
        Public Splits As New RosterSplitDetails
        Public Qualifications As New APIUnorderedUniqueList(Of String)
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class RosterSplitDetails
        ''' <summary>
        ''' The setter only replaces an element that already exists. Assigning at Index = Count or
        ''' higher throws ArgumentOutOfRangeException, as the List(Of T) indexer requires 0 &lt;=
        ''' Index &lt; Count.
        ''' </summary>
        Private Values As New List(Of RosterSplitDetail)
        Default Public Property Items(Index As Integer) As RosterSplitDetail
            Get
                Return Values(Index)
            End Get
            Set(value As RosterSplitDetail)
                Values(Index) = value
            End Set
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Values.Count
            End Get
        End Property
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class RosterSplitDetail
        Public StartTime As [DateTime]
        Public EndTime As [DateTime]
        Public Department As String = ""
        Public Role As String = ""
        ''' <summary>
        ''' An enum field left unset holds the ShiftEndType member whose value is 0.
        ''' </summary>
        Public EndShiftType As ShiftEndType
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class RosterList
        ''' <summary>
        ''' A read-only wrapper: callers get indexed reads and Count but no member to add, remove or
        ''' replace items.
        ''' </summary>
        Private mItems As New List(Of RosterDetail)
        Default Public ReadOnly Property Item(Index As Integer) As RosterDetail
            Get
                Return mItems(Index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class RosterDetail
        ''' <summary>
        ''' Holds the same header values Roster exposes (dates, type, template, rotation week) plus
        ''' published and finalised flags. All are private and read-only from outside.
        ''' </summary>
        Private mtStartDate As [DateTime]
        Private mtEndDate As [DateTime]
        Private mType As RosterType
        Private msTemplateName As String = ""
        Private miRotationWeek As Integer
        Private mbPublished As Boolean
        Private mbFinalised As Boolean
        ''' <summary>
        ''' Backs Mongo_Id. The leading underscore differs from the m-prefixed naming of the other
        ''' fields.
        ''' </summary>
        Private _id As Long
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
        Public ReadOnly Property Type As RosterType
            Get
                Return mType
            End Get
        End Property
        Public ReadOnly Property TemplateName As String
            Get
                Return msTemplateName
            End Get
        End Property
        Public ReadOnly Property RotationWeek As Integer
            Get
                Return miRotationWeek
            End Get
        End Property
        Public ReadOnly Property Published As Boolean
            Get
                Return mbPublished
            End Get
        End Property
        Public ReadOnly Property Finalised As Boolean
            Get
                Return mbFinalised
            End Get
        End Property
        Public ReadOnly Property Mongo_Id As Long
            Get
                Return _id
            End Get
        End Property
        Public Overrides Function ToString() As String
            ' The "d/M/yy" format gives no leading zeros, day before month and a two-digit year.
            ' The "/" in a custom .NET date format is replaced by the current culture's date
            ' separator, so the text varies by locale.
            Return Format(mtStartDate, "d/M/yy") & " - " & Format(mtEndDate, "d/M/yy")
        End Function
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class StaffDetailItem
        ''' <summary>
        ''' Per-staff pay settings inside a Roster, held in Roster.StaffDetail by staff code.
        ''' </summary>
        <APIChange> Public PayGroup As String = ""
        <APIChange> Public CostCentre As String = ""
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class Roster
        Inherits APICustomMongoListMember(Of Long)
        <APIChange> Public SoftwareVersion As String = ""
        ''' <summary>
        ''' A plain List, so the order of codes is kept exactly as stored and nothing here prevents
        ''' a code appearing twice.
        ''' </summary>
        <APIChange> Public StaffCodeOrder As New List(Of String)
        <APIChange, APIKeyFieldName("StaffCode")> Public StaffDetail As New APIDictionaryList(Of String, StaffDetailItem)
        <APIChange> Public InBudgetColInd As New List(Of Integer)
        <APIChange> Public PublishedDepts As New APIUnorderedUniqueList(Of String)
        ''' <summary>
        ''' In VB an attribute on a multi-variable declaration applies to every variable in it, so
        ''' both mtStartDate and mtEndDate carry APIChange even though they are private.
        ''' </summary>
        <APIChange> Private mtStartDate, mtEndDate As Date
        ''' <summary>
        ''' Only mType is marked APINonSerialised. msTemplateName and miRotationWeek below carry no
        ''' API attribute at all.
        ''' </summary>
        <APINonSerialised> Private mType As RosterType
        Private msTemplateName As String = ""
        Private miRotationWeek As Integer
        <APIChange> Public BudgetWages As Single = 0
        <APIChange> Public Days As New DayList
        <APIChange> Public Finalised As Boolean
        ''' <summary>
        ''' Optional allowances keyed by the value labelled "Id". Split.Opt holds OptAllowance.Input
        ''' entries, a nested type of the same allowance class.
        ''' </summary>
        <APIChange, APIKeyFieldName("Id")> Public OptAllow As New APIDictionaryList(Of Long, OptAllowance)

        ''' <summary>
        ''' Leaves both dates at Date.MinValue, so ToString on such a roster shows "1/1/01 - 1/1/01"
        ''' in a culture whose separator is "/".
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' .Date drops the time of day, so a start passed as 09:30 on a day is stored as midnight
        ''' of that day, and StartDate/EndDate never return a time part set through this
        ''' constructor.
        ''' </summary>
        Public Sub New(StartDate As Date, EndDate As Date)
            mtStartDate = StartDate.Date
            mtEndDate = EndDate.Date
        End Sub
        Public Overrides Function ToString() As String
            Return Format(mtStartDate, "d/M/yy") & " - " & Format(mtEndDate, "d/M/yy")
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
        Public ReadOnly Property Type As RosterType
            Get
                Return mType
            End Get
        End Property
        Public ReadOnly Property TemplateName As String
            Get
                Return msTemplateName
            End Get
        End Property
        Public ReadOnly Property RotationWeek As Integer
            Get
                Return miRotationWeek
            End Get
        End Property

        <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class DayList
            ''' <summary>
            ''' Keyed by the value labelled "Date". The Item(Date) property below strips the time
            ''' before every lookup or store.
            ''' </summary>
            <APIChange, APIKeyFieldName("Date")> Private mItems As New APIDictionaryList(Of Date, Day)
            Public ReadOnly Property Count As Integer
                Get
                    Return mItems.Count
                End Get
            End Property
            ''' <summary>
            ''' Returns the underlying collection itself. Entries added through it skip the .Date
            ''' normalisation that Item(Date) applies, so a key with a time part would not be found
            ''' by a later Item(Date) call.
            ''' </summary>
            Public ReadOnly Property Items As APIDictionaryList(Of Date, Day)
                Get
                    Return mItems
                End Get
            End Property
            ''' <summary>
            ''' Takes a position and returns the date key at that position, not the Day; so does
            ''' Item(Integer). The default Item(date) gets the Day itself.
            ''' </summary>
            Public ReadOnly Property Keys(Index As Integer) As Date
                Get
                    Return mItems.Keys(Index)
                End Get
            End Property
            ''' <summary>
            ''' Overload resolution picks by argument type: days(0) returns the Date key at position
            ''' 0, while days(someDate) returns the Day stored for that date.
            ''' </summary>
            Default Public ReadOnly Property Item(Index As Integer) As Date
                Get
                    Return mItems.Keys(Index)
                End Get
            End Property
            Default Public Property Item(key As Date) As Day
                Get
                    ' Calling key.Date before the lookup means 14:00 and 08:00 on the same day
                    ' both find the entry stored under that day's midnight.
                    Return mItems(key.Date)
                End Get
                Set(value As Day)
                    ' The setter normalises the key the same way, so Day entries stored through
                    ' this property always sit under midnight keys and match later reads on any
                    ' time of that day.
                    mItems(key.Date) = value
                End Set
            End Property

        End Class
        <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class Day
            <APIChange> Public Published As Boolean
            <APIChange> Public Budget As Single
            <APIChange, APIUniqueOrBlank("StaffCode")> Public Shifts As New APIIDList(Of Shift)
            <APIChange, APIKeyFieldName("Department")> Public DepartmentInfo As New APIDictionaryList(Of String, DeptInfo)
            Public Overrides Function ToString() As String
                ' Uses the count without singular handling, so one shift reads "1 shifts".
                Return Shifts.Count & " shifts"
            End Function
        End Class
        <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class DeptInfo
            <APIChange> Public Budget As Single
            <APIChange> Public ProjectedSales As Single
            <APIChange> Public OverrideActualSales As Single
            <APIChange> Public Notes As String = ""
            <APIChange> Public ChildCount As Integer
        End Class
        <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class Shift
            Inherits APIIDListMember
            <APIChange> Public StaffCode As String = ""
            <APIChange> Public AddedForBudget As Boolean
            ''' <summary>
            ''' Neither name field carries APIChange and neither has a setter, so FirstName and
            ''' Surname are read-only from outside the class.
            ''' </summary>
            Private msFirstName As String = "", msSurname As String = ""
            <APIChange> Public Splits As New APIIDList(Of Split)
            <APIChange> Public Qualifications As New APIUnorderedUniqueList(Of String)
            Public ReadOnly Property FirstName As String
                Get
                    Return msFirstName
                End Get
            End Property
            Public ReadOnly Property Surname As String
                Get
                    Return msSurname
                End Get
            End Property
            Public Overrides Function ToString() As String
                ' A shift with code "A1" and two splits gives "A1 - 2 splits". With zero splits
                ' only the staff code is returned.
                Return StaffCode & If(Splits.Count > 0, " - " & Splits.Count & " splits", "")
            End Function

        End Class
        <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
        Public Class Split
            Inherits APIIDListMember
            <APIChange> Public StartTime As [DateTime]
            <APIChange> Public EndTime As [DateTime]
            <APIChange> Public Department As String = ""
            <APIChange> Public Role As String = ""
            <APIChange> Public EndShiftType As ShiftEndType
            ''' <summary>
            ''' The only collection in this file that starts as Nothing rather than empty, so code
            ''' must check for Nothing before iterating or adding to Opt.
            ''' </summary>
            <APIChange> Public Opt As List(Of OptAllowance.Input) = Nothing
            ''' <summary>
            ''' Timesheet columns keyed by the integer labelled "Index".
            ''' </summary>
            <APIChange, APIKeyFieldName("Index")> Public TSColumns As New APIDictionaryList(Of Integer, Timesheet.Column)
            Public Overrides Function ToString() As String
                Dim sRole As String = If(Role = "", "", "Role: " & Role)
                Dim sDept As String = If(Department = "", "", "Dept: " & Department)
                ' The space goes between role and department only when both are non-blank. Role
                ' "Chef" with Department "Bar" gives "Role: Chef Dept: Bar"; Role "" with
                ' Department "Bar" gives "Dept: Bar"; both blank give "".
                Dim sDeptRole As String = sRole & If(sRole = "" OrElse sDept = "", sDept, " " & sDept)
                ' Times use "HH:mm", a 24-hour clock, so 2:05 pm shows as "14:05". When sDeptRole
                ' is blank the result ends with the end time and has no trailing space.
                Return Format(StartTime, "d/M/yy HH:mm") & " - " & Format(EndTime, "d/M/yy HH:mm") & If(sDeptRole = "", "", " " & sDeptRole)
            End Function
        End Class
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class SalesList
        ''' <summary>
        ''' A plain List without a key, so nothing here stops two SalesListItem entries sharing the
        ''' same date.
        ''' </summary>
        Public Items As New List(Of SalesListItem)
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class SalesListItem
        <APIChange> Public [Date] As Date
        <APIChange> Public Sales As Single
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class SMSReceivedList
        <APIChange> Public Received As New List(Of SMSReceived)
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class SMSReceived
        <APIChange> Public MobileNo As String = ""
        ''' <summary>
        ''' The brackets let the field share the name of the DateTime type.
        ''' </summary>
        <APIChange> Public [DateTime] As [DateTime]
        ''' <summary>
        ''' Defaults to 0, unlike PortalUserListItem.StaffId, which starts at -1.
        ''' </summary>
        <APIChange> Public StaffId As Long
        <APIChange> Public MessageText As String = ""
        <APIChange> Public MessageId As String = ""
    End Class
    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class StaffDetailList
        ''' <summary>
        ''' The getter throws KeyNotFoundException for an id that is not present, so check Contains
        ''' first. The setter adds a new id or replaces the item for an existing one.
        ''' </summary>
        Private mItems As New Dictionary(Of Long, StaffDetailListItem)
        Default Public Property Items(StaffId As Long) As StaffDetailListItem
            Get
                Return mItems(StaffId)
            End Get
            Set(value As StaffDetailListItem)
                mItems(StaffId) = value
            End Set
        End Property
        Public Function Contains(StaffId As Long) As Boolean
            Return mItems.ContainsKey(StaffId)
        End Function
        ''' <summary>
        ''' Returns the live key collection of the dictionary. Adding a new id through the Items
        ''' setter while enumerating these keys throws InvalidOperationException.
        ''' </summary>
        Public ReadOnly Property Keys As Dictionary(Of Long, StaffDetailListItem).KeyCollection
            Get
                Return mItems.Keys
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Private Class StaffDetailList_Internal
        <APIChange> Public Items As New APICustomMongoList(Of StaffDetailListItem)
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class StaffDetailListItem
        Inherits APICustomMongoListMember(Of Long)
        <APIChange> Public AltPhone As String = ""
        <APIChange> Public Address As New Address
        <APIChange> Public MiddleName As String = ""
        <APIChange> Public PrevSurname As String = ""
        <APIChange> Public Taxation As New TaxationDetails
        ''' <summary>
        ''' SuperFundPortionIsPercent is one flag for the whole SuperFunds list. Each fund carries
        ''' only its PortionTimes100 value, with no per-fund flag.
        ''' </summary>
        <APIChange> Public SuperFunds As New List(Of SuperFund)
        <APIChange> Public SuperFundPortionIsPercent As Boolean
        <APIChange> Public Payment As New PaymentDetails
        <APIChange> Public EmergContacts As New List(Of EmergencyContact)
        <APIChange> Public KiwiSaver As New KiwiSaverDetails
        <APIChange> Public MYOBAdvanced As New MYOBAdvanced
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class EmergencyContact
        <APIChange> Public Name As String = ""
        <APIChange> Public Phone As String = ""
        <APIChange> Public AltPhone As String = ""
        <APIChange> Public Address As New Address
        <APIChange> Public Relationship As String = ""
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class TaxationDetails
        <APIChange> Public TFN As String = ""
        ''' <summary>
        ''' The enum fields here start at named members rather than relying on the zero value of
        ''' each enum.
        ''' </summary>
        <APIChange> Public TFNStatus As TFNStatus = TFNStatus.Not_Provided
        <APIChange> Public Basis As EmploymentBasis = EmploymentBasis.Not_Set
        <APIChange> Public PAYGClass As PAYGClassification = PAYGClassification.Regular
        <APIChange> Public PensionerStatus As PensionerStatus = PensionerStatus.Not_a_pensioner
        <APIChange> Public MedicareVariation As MedicareLevyVariation = MedicareLevyVariation.None
        ''' <summary>
        ''' Stored as Integer cents per pay, so the largest amount it can hold is 2,147,483,647
        ''' cents.
        ''' </summary>
        <APIChange> Public ExtraWithholdingCentsPerPay As Integer
        <APIChange> Public TFNStatusAdvisedOn As Date
        <APIChange> Public TaxFreeThreshClaimed As Boolean
        <APIChange> Public ForeignResident As Boolean
        <APIChange> Public HasLoan As Boolean
        <APIChange> Public TaxOffset As Integer
        <APIChange> Public MedicarePcntTimes100 As Integer
        <APIChange> Public HasSpouse As Boolean
        ''' <summary>
        ''' Integer cents, so the weekly figure is capped at 2,147,483,647 cents, i.e. 21,474,836.47
        ''' in currency units.
        ''' </summary>
        <APIChange> Public WklyIncomeWithSpouseCents As Integer
        <APIChange> Public DependentChildren As Integer
        <APIChange> Public IRD As String = ""
        <APIChange> Public TaxCode As String = ""
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class SuperFund
        <APIChange> Public ABN As String = ""
        <APIChange> Public Name As String = ""
        <APIChange> Public Address As New Address
        <APIChange> Public Phone As String = ""
        <APIChange> Public Url As String = ""
        <APIChange> Public IsSMSF As Boolean = False
        <APIChange> Public USIorESA As String = ""
        <APIChange> Public AccountName As String = ""
        <APIChange> Public MemberNo As String = ""
        <APIChange> Public SMSF_BSB As String = ""
        <APIChange> Public SMSF_AccountNo As String = ""
        <APIChange> Public PortionTimes100 As Integer
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class PaymentDetails
        <APIChange> Public BankAccounts As New List(Of BankAccount)
        ''' <summary>
        ''' Like SuperFundPortionIsPercent, a single flag covers every BankAccount in the list. Each
        ''' account holds only its PortionTimes100 value.
        ''' </summary>
        <APIChange> Public PortionIsPercent As Boolean
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class BankAccount
        <APIChange> Public Name As String = ""
        <APIChange> Public BSB As String = ""
        <APIChange> Public Number As String = ""
        <APIChange> Public PortionTimes100 As Integer
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class Address
        <APIChange> Public Line1 As String = ""
        <APIChange> Public Line2 As String = ""
        <APIChange> Public Suburb As String = ""
        <APIChange> Public TownOrCity As String = ""
        ''' <summary>
        ''' The field and its enum type share the name State, and Visual Basic resolves
        ''' State.Not_Set in the initializer to the enum member.
        ''' </summary>
        <APIChange> Public State As State = State.Not_Set
        <APIChange> Public Postcode As String = ""
        ''' <summary>
        ''' A new Address starts with Country set to au, while State starts as Not_Set, so a blank
        ''' address already names a country.
        ''' </summary>
        <APIChange> Public Country As ATOCountry = ATOCountry.au
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class KiwiSaverDetails
        ''' <summary>
        ''' The explicit False matches the Boolean default and changes nothing at run time.
        ''' </summary>
        <APIChange> Public IsMember As Boolean = False
        <APIChange> Public OnSuspension As Boolean = False
        <APIChange> Public ContributionTimes100 As Integer
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class MYOBAdvanced
        ''' <summary>
        ''' Every field defaults to "", so an unset value is an empty string, never Nothing.
        ''' </summary>
        <APIChange> Public EmployeeClass As String = ""
        <APIChange> Public Branch As String = ""
        <APIChange> Public Department As String = ""
        <APIChange> Public Calendar As String = ""
        <APIChange> Public Position As String = ""
        <APIChange> Public EmploymentStatus As String = ""
        <APIChange> Public ExpenseAccount As String = ""
        <APIChange> Public ExpenseSubAccount As String = ""
        <APIChange> Public SalesAccount As String = ""
        <APIChange> Public SalesSubAccount As String = ""
        <APIChange> Public PaymentMethod As String = ""
        <APIChange> Public CashAccount As String = ""
        <APIChange> Public PayGroupID As String = ""
        <APIChange> Public SuperFundPayItem As String = ""
        <APIChange> Public SuperFundID As String = ""
    End Class
    <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRStaffList
        ''' <summary>
        ''' Same pattern as StaffDetailList: the getter throws KeyNotFoundException for an absent
        ''' id, so call Contains first. The setter adds a new id or replaces an existing one.
        ''' </summary>
        Private mItems As New Dictionary(Of Long, HRStaffListItem)
        Default Public Property Items(StaffId As Long) As HRStaffListItem
            Get
                Return mItems(StaffId)
            End Get
            Set(value As HRStaffListItem)
                mItems(StaffId) = value
            End Set
        End Property
        Public Function Contains(StaffId As Long) As Boolean
            Return mItems.ContainsKey(StaffId)
        End Function
        Public ReadOnly Property Keys As Dictionary(Of Long, HRStaffListItem).KeyCollection
            Get
                Return mItems.Keys
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Private Class StaffHRList_Internal
        <APIChange> Public Items As New APICustomMongoList(Of HRStaffListItem)
    End Class
    <Serializable()> <Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> _
    Public Class HRStaffListItem
        Inherits APICustomMongoListMember(Of Long)
        ''' <summary>
        ''' Both lists start empty, so a staff member with no HR custom fields or documents has
        ''' empty lists rather than Nothing.
        ''' </summary>
        <APIChange> Public CustomFields As New List(Of HRCustomField)
        <APIChange> Public Docs As New List(Of HRStaffDoc)
    End Class

End Class

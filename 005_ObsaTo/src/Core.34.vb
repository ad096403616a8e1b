' Defines the serializable data classes nested in Core that carry site access rights, staff
' accruals and availability, clock times, outgoing email, and the HR contract, template,
' org-chart, role and onboarding records. Most list classes are thin wrappers whose Items field
' holds members derived from APICustomMongoListMember(Of Long). Each of those members keeps its
' child records in APIIDList or keyed APIDictionaryList fields. Little logic lives here:
' constructors seed defaults such as the fourteen availability day slots, and the clock-time
' classes trim dates to midnight so that day keys line up. ReadOnly and private backing fields get
' no value from this code beyond their initializers.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Linq
Imports System.Reflection
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Core

  ''' <summary>
  ''' Holds the user table and the site table side by side, each an APIDictionaryList keyed by a
  ''' String. The APIKeyFieldName attributes give the key names Username and Site, and neither name
  ''' is a field of AccessUser or AccessSite. So the key lives only in the dictionary and not inside
  ''' the value it points to.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Access
    Inherits APIMongoListMember
    ' stored permissions for all sites against a user
    <APIKeyFieldName("Username")> <APIChange> Public Users As New APIDictionaryList(Of String, AccessUser)
    ' stored permissions for all sites this user is allowed to access
    <APIKeyFieldName("Site")> <APIChange> Public Sites As New APIDictionaryList(Of String, AccessSite)
    <APIChange> Public LoadAllSites As Boolean ' loads all sites automatically
    <APIChange> Public IncludeAvail As Boolean ' include availability records
    <APIChange> Public RestrictDepts As Boolean ' restrict by department
    <APIChange> Public MainSiteName As String = "" ' Network name for home screen
  End Class

  ''' <summary>
  ''' Holds one user's login details and what that user may reach. Permissions uses the same
  ''' AccessUserPermissions type that HRRole uses, so a role and a user describe rights in one
  ''' shape.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AccessUser
    <APIChange> Public Password As String = "" ' User password
    <APIChange> Public Email As String = "" ' Email of this user
    <APIChange> Public Permissions As AccessUserPermissions
    <APIChange> Public IsAdmin As Boolean
    <APIChange> Public DisallowMainSite As Boolean
    ''' <summary>
    ''' AllowSites and AllowDepts hold plain string codes and start as empty lists rather than
    ''' Nothing, so callers can enumerate or add to them without a null check.
    ''' </summary>
    <APIChange> Public AllowSites As New APIUnorderedUniqueList(Of String) ' Access to these locations
    <APIChange> Public AllowDepts As New APIUnorderedUniqueList(Of String) ' Access to these departments
  End Class

  ''' <summary>
  ''' Holds one site's connection details. Every text field defaults to an empty string, so a value
  ''' that was never set reads as "" rather than Nothing.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AccessSite
    <APIChange> Public Name As String = "" ' client code
    <APIChange> Public Server As String = "" ' OPTIONAL if site is empty default INTERNAL
    <APIChange> Public InstallCode As String = "" ' OPTIONAL if site is specified error if not
    <APIChange> Public APIKey As String = "" ' From the settings screen of the back office
    ''' <summary>
    ''' Sits beside APIKey and, like it, is stored as a plain string that defaults to empty.
    ''' </summary>
    <APIChange> Public APISecret As String = ""
  End Class

  ''' <summary>
  ''' Wraps the accrual records in a single Items list of AccrualsListItem members keyed by Long.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AccrualsList
    <APIChange> Public Items As New APICustomMongoList(Of AccrualsListItem)
  End Class

  ''' <summary>
  ''' Holds one staff member's accrual history for one site. Client only reads msSite, and no code
  ''' here assigns msSite, so Client stays "" unless it is filled from outside this class.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AccrualsListItem
    Inherits APICustomMongoListMember(Of Long)
    Private msSite As String = ""
    Public ReadOnly Property Client As String
      Get
        Return msSite
      End Get
    End Property
    <APIChange> Public StaffId As Long
    ''' <summary>
    ''' Maps each accrual name to its own List of adjustments, so several named accruals for one
    ''' staff member each keep a separate history.
    ''' </summary>
    <APIKeyFieldName("Name"), APIChange> Public Items As New APIDictionaryList(Of String, List(Of AccrualAdjustment))
  End Class

  ''' <summary>
  ''' Holds one change to an accrual balance. IsSetTo chooses between replacing the balance and
  ''' adding to it, and Minutes is a Single, so fractional minutes are kept.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AccrualAdjustment
    <APIChange> Public IsSetTo As Boolean 'Adding to or is setting to
    <APIChange> Public IsDay As Boolean
    <APIChange> Public IsWeek As Boolean
    <APIChange> Public Minutes As Single
    <APIChange> Public Effective As Date
    <APIChange> Public Comment As String = ""
    ''' <summary>
    ''' Starts as a new OptionalDate instance rather than Nothing, so it can be read without a null
    ''' check.
    ''' </summary>
    <APIChange> Public TSEndDate As New OptionalDate
  End Class

  ''' <summary>
  ''' Unlike its neighbours, this list and its items carry no APIChange attributes and use a plain
  ''' List.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AuditList
    Public Items As New List(Of AuditListItem)
  End Class

  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AuditListItem
    ''' <summary>
    ''' Holds the time in UTC, as the name states. Convert it before showing it as local time.
    ''' </summary>
    Public UTCDateTime As Date
    Public Description As String
  End Class

  ''' <summary>
  ''' Wraps the availability records in a single Items list, following the same pattern as
  ''' AccrualsList.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AvailabilityList
    <APIChange> Public Items As New APICustomMongoList(Of AvailabilityListItem)()
  End Class

  ''' <summary>
  ''' Holds one staff member's availability records. Client reads the private msSite, which nothing
  ''' here sets.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AvailabilityListItem
    Inherits APICustomMongoListMember(Of Long)
    Private msSite As String = ""
    Public ReadOnly Property Client As String
      Get
        Return msSite
      End Get
    End Property
    <APIChange> Public StaffId As Long
    <APIChange> Public Items As New APIIDList(Of AvailabilityItem)()
  End Class

#Region "Unavailability"

  ''' <summary>
  ''' Holds one availability pattern that runs from StartDate to EndDate, with a detail entry for
  ''' each day slot.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AvailabilityItem
    Inherits APIIDListMember
    <APIChange> Public StartDate As Date ' Stating Days & Time
    <APIChange> Public EndDate As Date ' Ending Days 00:00 -> is that day
    <APIChange> Public IsFN As Boolean
    ''' <summary>
    ''' Days(13) allocates 14 elements, indexes 0 to 13, which is enough for two seven-day weeks.
    ''' </summary>
    <APIChange> Public Days(13) As AvailabilityDetail
    ''' <summary>
    ''' Fills every slot so that no element of Days is Nothing. The loop bound must match the upper
    ''' bound in the array declaration, or some slots stay Nothing or the loop throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Sub New()
      For I = 0 To 13
        Days(I) = New AvailabilityDetail
      Next
    End Sub

  End Class

  ''' <summary>
  ''' Holds one day's availability kind plus its time span. Type starts at the enum's zero value,
  ''' and Span starts as a fresh Period.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AvailabilityDetail
    <APIChange> Public Type As AvailabilityTypes
    <APIChange> Public Span As New Period
  End Class

#End Region
#Region "Clock Times - Get Imp Staff By Client"

  ''' <summary>
  ''' Exposes a private list for reading only: by position and by Count. No code here adds to
  ''' mItems.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ClockTimesList
    Private mItems As New List(Of ClockTimesDetail)

    Default Public ReadOnly Property Item(ByVal Index As Integer) As ClockTimesDetail
      Get
        ' Index must lie between 0 and Count - 1. Outside that range, List(Of T) throws
        ' ArgumentOutOfRangeException.
        Return mItems(Index)
      End Get
    End Property

    Public ReadOnly Property Count As Integer
      Get
        Return mItems.Count
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Holds one clock period's dates and id. All three are private fields exposed through read-only
  ''' properties.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ClockTimesDetail
    Private mtStartDate As Date
    Private mtEndDate As Date
    Private _id As Long

    ReadOnly Property StartDate As Date
      Get
        Return mtStartDate
      End Get
    End Property

    ReadOnly Property EndDate As Date
      Get
        Return mtEndDate
      End Get
    End Property

    ReadOnly Property Mongo_Id As Long
      Get
        Return _id
      End Get
    End Property

    Public Overrides Function ToString() As String
      ' Uses the pattern "d/M/yy": day then month, with no padding, and a two-digit year, joined
      ' by " - ". In a .NET custom date format, "/" becomes the current culture's date separator,
      ' so the output can vary by culture.
      Return Format(mtStartDate, "d/M/yy") & " - " & Format(mtEndDate, "d/M/yy")
    End Function

  End Class

#End Region
#Region "Clock Times"

  ''' <summary>
  ''' Holds one block of clock edits for a date range. The days and their entries sit in Days, keyed
  ''' by date, and the optional allowances sit in OptAllow, keyed by a Long id.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ClockTimes : Inherits APICustomMongoListMember(Of Long)
    <APIChange> Public SoftwareVersion As String = ""

    ''' <summary>
    ''' Both date fields are private and are set only by the two-argument constructor. The StartDate
    ''' and EndDate properties read them.
    ''' </summary>
    <APIChange> Private mtStartDate As Date ' To be the first day to edit 00:00
    <APIChange> Private mtEndDate As Date ' Last day of edits 00:00

    <APIChange> Public Days As New DayList
    <APIKeyFieldName("Id"), APIChange> Public OptAllow As New APIDictionaryList(Of Long, OptAllowance)

    ''' <summary>
    ''' Leaves both dates at the default Date value (MinValue).
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Date strips the time of day, so both bounds sit at midnight. A value of 17:45 on a given day
    ''' is stored as 00:00 on that same day.
    ''' </summary>
    Public Sub New(StartDate As Date, EndDate As Date)
      mtStartDate = StartDate.Date
      mtEndDate = EndDate.Date
    End Sub

    ''' <summary>Orders clock weeks by end date, earliest first (for List.Sort).</summary>
    Public Shared Function SortByEndDate(ByVal x As ClockTimes, ByVal y As ClockTimes) As Integer
      ' Returns a negative number when x ends earlier, zero on equal end dates, and a positive
      ' number otherwise. Start dates are ignored. List.Sort is unstable, so blocks with the same
      ' end date may come out in any order.
      Return x.mtEndDate.CompareTo(y.mtEndDate)
    End Function

    ''' <summary>Orders clock weeks by end date, latest first (for List.Sort).</summary>
    Public Shared Function SortByEndDate_Descending(ByVal x As ClockTimes, ByVal y As ClockTimes) As Integer
      ' Swapping the operands reverses the order, so the block with the latest end date sorts
      ' first.
      Return y.mtEndDate.CompareTo(x.mtEndDate)
    End Function

    Public Overrides Function ToString() As String
      Return Format(mtStartDate, "d/M/yy") & " - " & Format(mtEndDate, "d/M/yy")
    End Function

    ReadOnly Property StartDate As Date
      Get
        Return mtStartDate
      End Get
    End Property

    ReadOnly Property EndDate As Date
      Get
        Return mtEndDate
      End Get
    End Property

    ''' <summary>
    ''' Wraps a dictionary of Day records keyed by date. Every lookup and store goes through
    ''' key.Date, so any time on a day reaches the same entry.
    ''' </summary>
    <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DayList
      <APIKeyFieldName("Date"), APIChange> Private mItems As New APIDictionaryList(Of Date, Day)

      ReadOnly Property Count() As Integer
        Get
          Return mItems.Count()
        End Get
      End Property

      ReadOnly Property Items As APIDictionaryList(Of Date, Day)
        Get
          Return mItems
        End Get
      End Property

      ''' <summary>
      ''' Normalizes the key on both get and set. Writing with 14:30 on a day and then reading with
      ''' 00:00 on that day address the same Day.
      ''' </summary>
      Default Property Item(key As Date) As Day
        Get
          Return mItems(key.Date)
        End Get
        Set
          mItems(key.Date) = Value
        End Set
      End Property

      ''' <summary>
      ''' This indexes by position and returns a date key, not a Day; so does Item(Integer). The
      ''' default Item(key) reaches the Day for a date.
      ''' </summary>
      ReadOnly Property Keys(ByVal index As Integer) As Date
        Get
          Return mItems.Keys(index)
        End Get
      End Property

      ''' <summary>
      ''' VB allows two Default property overloads that differ in parameter type. An Integer
      ''' argument binds here and returns a Date key, while a Date argument binds to the Day
      ''' overload above.
      ''' </summary>
      Default ReadOnly Property Item(ByVal index As Integer) As Date
        Get
          Return mItems.Keys(index)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Groups the entries recorded on one date. ToString reports only the entry count.
    ''' </summary>
    <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Day
      <APIChange> Public Entries As New APIIDList(Of Entry)()

      Public Overrides Function ToString() As String
        Return Entries.Count & " entries"
      End Function

    End Class

    ''' <summary>
    ''' Holds one staff member's clock times on a single day. Opt is Nothing by default, so check it
    ''' before enumerating.
    ''' </summary>
    <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Entry : Inherits APIIDListMember
      <APIChange> Public StaffId As Long ' Staff ID
      <APIChange> Public Times As New APIIDList(Of ClockTime)
      <APIChange> Public Opt As List(Of OptAllowance.Input) = Nothing

      Public Overrides Function ToString() As String
        ' With StaffId 42 and three times, this gives "42 - 3 times". With no times it gives just
        ' "42".
        Return StaffId & If(Times.Count > 0, " - " & Times.Count & " times", "")
      End Function
    End Class

    ''' <summary>
    ''' Holds a single clock event with its place, source and mobile details. Opt stays Nothing
    ''' until it is assigned.
    ''' </summary>
    <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ClockTime : Inherits APIIDListMember
      <APIChange> Public Time As Date
      <APIChange> Public Department As String = ""
      <APIChange> Public IsClockIn As Boolean
      <APIChange> Public IsAdded As Boolean
      <APIChange> Public LocID As Long
      <APIChange> Public IsMobile As Boolean
      <APIChange> Public IsMobileManual As Boolean
      <APIChange> Public GPSxTimes100000 As Long
      <APIChange> Public GPSyTimes100000 As Long
      <APIChange> Public MobileTimeDiffMins As Integer
      <APIChange> Public ClockedIntoRole As String = ""
      <APIChange> Public MobileManualLocation As String = ""
      <APIChange> Public Opt As List(Of OptAllowance.Input) = Nothing

      Public Overrides Function ToString() As String
        Dim lsDept = If(Department = "", "", "Dept: " & Department)
        ' An added time gets a leading "*", and a non-empty department is appended after a space.
        ' An added time in department Bar renders as "*" + date and time + " Dept: Bar".
        Return (If(IsAdded, "*", "")) & Format(Time, "d/M/yy HH:mm") & If(lsDept = "", "", " " & lsDept)
      End Function
    End Class
  End Class

#End Region

  ''' <summary>
  ''' Holds an outgoing message. The recipient and attachment lists start empty rather than Nothing.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class EmailMessage

    Public From As String
    Public SendTo As New List(Of String)
    Public Subject As String
    Public HTMLBody As String
    Public CC As New List(Of String)
    Public BCC As New List(Of String)
    Public ReadReceiptTo As String
    Public Attachments As New List(Of Attachment)

    ' On the web server when the upload is processed, if an UnsubscribeGroupID is specified then SendGrid will be
    ' used to send the email (instead of passing it on to another API). The group ID will be
    ' looked up for the site, and if the email address has been unsubscribed from this group then the message wont
    ' be sent. Emails without a group ID will always be sent!!!
    Public UnsubscribeGroupId As Long

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Always adds SendTo to the list, even when it is empty. CC and BCC are added only when they
    ''' are non-empty. Each of the three takes one address.
    ''' </summary>
    Public Sub New(ByVal From As String, ByVal SendTo As String, ByVal Subject As String, ByVal HTMLBody As String, Optional ByVal CC As String = "", Optional ByVal BCC As String = "", Optional ByVal ReadReceiptTo As String = "", Optional ByVal IsPlainText As Boolean = False)
      Me.From = From
      Me.SendTo.Add(SendTo)
      Me.Subject = Subject
      Me.HTMLBody = HTMLBody
      ' Only line feeds are converted. An input of "a" & vbCrLf & "b" becomes "a" & vbCr &
      ' "<br>b". When IsPlainText is True, HTMLBody must not be Nothing, or Replace throws.
      If IsPlainText Then
        Me.HTMLBody = Me.HTMLBody.Replace(vbLf, "<br>")
      End If
      Me.ReadReceiptTo = ReadReceiptTo
      If CC <> "" Then Me.CC.Add(CC)
      If BCC <> "" Then Me.BCC.Add(BCC)
    End Sub

    ''' <summary>
    ''' Holds one attachment as a bare file name plus its full contents in memory.
    ''' </summary>
    <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Attachment
      Public FileName As String
      Public Data As Byte()

      Public Sub New()
      End Sub

      Public Sub New(ByVal FileName As String, MemoryStream As IO.MemoryStream)
        ' GetName keeps only the last path segment, so "C:\files\report.pdf" becomes "report.pdf".
        Me.FileName = My.Computer.FileSystem.GetName(FileName)
        ' ToArray copies the stream's whole contents no matter where its Position stands.
        Data = MemoryStream.ToArray
        MemoryStream = Nothing
      End Sub

      Public Sub New(ByVal FileName As String)
        Me.FileName = My.Computer.FileSystem.GetName(FileName)
        ' Reads the whole file into memory. It throws if the file is missing or unreadable.
        Data = My.Computer.FileSystem.ReadAllBytes(FileName)
      End Sub
    End Class

  End Class

#Region "HR Contract Templates (Library)"

  ''' <summary>
  ''' Wraps the contract template libraries in a single Items list.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRContractTemplateLibraryList
    <APIChange> Public Items As New APICustomMongoList(Of HRContractTemplateLibrary)
  End Class
  ''' <summary>
  ''' Groups contract templates under a name. SiteGroupId defaults to -1, the same default as the
  ''' other HR library classes.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRContractTemplateLibrary
    Inherits APICustomMongoListMember(Of Long)
    <APIChange> Public Name As String = ""
    <APIChange> Public SiteGroupId As Long = -1L
    ''' <summary>
    ''' This field has no access modifier and no APIChange attribute, and nothing here adds to it.
    ''' </summary>
    ReadOnly ContractTemplateIds As New List(Of Long)
    ''' <summary>
    ''' AsReadOnly returns a wrapper, so callers cannot add or remove ids through it. The wrapper
    ''' still reflects later changes to the underlying list.
    ''' </summary>
    ReadOnly Property TemplateIds As IList(Of Long)
      Get
        Return ContractTemplateIds.AsReadOnly
      End Get
    End Property
  End Class

  ''' <summary>
  ''' Wraps the contract templates in a single Items list.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRContractTemplateList
    <APIChange> Public Items As New APICustomMongoList(Of HRContractTemplate)
  End Class
  ''' <summary>
  ''' Holds one reusable contract template. Its creation, update and stored-PDF fields are ReadOnly
  ''' and set nowhere here, while Name, Title, content, placeholders and signature rules are
  ''' editable.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRContractTemplate
    Inherits APICustomMongoListMember(Of Long)

    Public ReadOnly UTCCreated As Date
    Public ReadOnly UTCLastUpdated As Date
    <APIChange> Public Name As String = ""
    <APIChange> Public Title As String = ""

    <APIChange> Public HTMLContent As String = ""

    Public ReadOnly HasS3PDF As Boolean
    Public ReadOnly S3Filename As String = ""
    Public ReadOnly S3UTCContentCreated As Date
    Public ReadOnly S3UTCContentLastChanged As Date
    Public ReadOnly S3SizeBytes As Long

    <APIChange> Public Placeholders As New List(Of Placeholder)
    ''' <summary>
    ''' Uses HRTemplateSignatures, which states which signatures a contract built from this template
    ''' will need. HRContract instead holds an HRSignatureSet that records the actual signings.
    ''' </summary>
    <APIChange> Public Signatures As New HRTemplateSignatures

    ' Template category is used for the Full Contract Templates (and onboarding templates)
    <APIChange> Public Category As String = ""

  End Class

#End Region
#Region "HR Contracts (For Staff)"

  ''' <summary>
  ''' Wraps the staff contracts in a single Items list.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRContractList
    <APIChange> Public Items As New APICustomMongoList(Of HRContract)
  End Class
  ''' <summary>
  ''' Holds one contract issued to a staff member at a site. Its identity, PDF and finalisation
  ''' fields are ReadOnly, while Title, content, placeholders, signatures and Category can be
  ''' changed.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRContract
    Inherits APICustomMongoListMember(Of Long)

    Public ReadOnly UTCCreated As Date
    Public ReadOnly SiteCode As String = ""
    Public ReadOnly StaffId As Long

    <APIChange> Public Title As String = ""

    <APIChange> Public HTMLContent As String = ""

    Public ReadOnly HasS3PDF As Boolean
    Public ReadOnly S3Filename As String = ""
    Public ReadOnly S3UTCContentCreated As Date
    Public ReadOnly S3UTCContentLastChanged As Date
    Public ReadOnly S3SizeBytes As Long

    <APIChange> Public Placeholders As New List(Of Placeholder)
    <APIChange> Public Signatures As New HRSignatureSet

    ''' <summary>
    ''' Finalised and UTCFinalised are both ReadOnly. UTCFinalised keeps the default Date value
    ''' until it is filled from outside this class.
    ''' </summary>
    Public ReadOnly Finalised As Boolean
    Public ReadOnly UTCFinalised As Date

    ' Was this contract created specifically for onboarding?
    Public ReadOnly CreatedForOnboarding As Boolean

    ' Optionally set, per-contract category (FullContract or Qualification) to control the display in the app
    <APIChange> Public Category As String = ""

    ' When recalled is set then this ID is returned when requesting contracts but they are not shown in the My HR screen
    Public ReadOnly Recalled As New OptionalDate

  End Class

#End Region
#Region "HR Templates Shared Classes (Contract & Libraries)"

  ''' <summary>
  ''' Holds the employee signature, the counter signature and the identifier of who should
  ''' counter-sign.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRSignatureSet
    <APIChange> Public Employee As New HRSignature
    <APIChange> Public Counter As New HRSignature
    <APIChange> Public CounterWorkflow As New HRWorkflowIdentifier
  End Class
  ''' <summary>
  ''' Holds one signature slot. UTCSigned stays at the default Date value, and the signer fields
  ''' stay empty, until someone signs.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRSignature
    <APIChange> Public Required As Boolean ' Set by the template
    <APIChange> Public UTCSigned As Date
    <APIChange> Public SignerName As String = ""
    <APIChange> Public SignerEmail As String = ""
    <APIChange> Public SignerIP As String = ""
  End Class

  ''' <summary>
  ''' States a template's signature rules. The employee signature is required by default, while the
  ''' counter signature's Required flag starts False.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRTemplateSignatures
    <APIChange> Public EmployeeRequired As Boolean = True
    <APIChange> Public Counter As New HRTemplateSignature
  End Class
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRTemplateSignature
    <APIChange> Public Required As Boolean
    <APIChange> Public Workflow As New HRWorkflowIdentifier
  End Class

  ''' <summary>
  ''' Identifies a signer by staff id, by org-chart entry id, or by email and name. The ids default
  ''' to -1 and the text fields to "".
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRWorkflowIdentifier
    <APIChange> Public StaffId As Long = -1
    <APIChange> Public OrgChartEntryId As Long = -1
    <APIChange> Public Email As String = ""
    <APIChange> Public Name As String = ""
  End Class
#End Region

#Region "HR Contract Statuses"

  ''' <summary>
  ''' Lists contract statuses, one HRContractStatus per staff member.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRContractStatusList
    <APIChange> Public Items As New List(Of HRContractStatus)
  End Class
  ''' <summary>
  ''' Groups, for one staff member, each contract or template that was sent to them.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRContractStatus
    Public StaffId As Long
    Public Sent As New List(Of HRContractSentStatus)
  End Class
  ''' <summary>
  ''' Holds the status of one sent document at a site. Its fields are plain public fields without
  ''' APIChange.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRContractSentStatus
    Public SiteCode As String = ""
    Public UTCCreated As Date
    Public Finalised As Boolean
    Public UTCFinalised As Date
    Public ContractSentId As Long ' eg TemplateId or ContractId
    Public Signatures As New HRSignatureStatus
  End Class
#End Region

#Region "HR Placeholders"

  ''' <summary>
  ''' Holds one fillable field of a contract or template. Details holds where the field is drawn,
  ''' and there may be several positions for one field.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Placeholder
    <APIChange> Public AttrName As String = ""
    <APIChange> Public Name As String = ""
    <APIChange> Public Text As String = ""
    <APIChange> Public DefaultValue As String = ""
    <APIChange> Public Details As New List(Of PlaceholderDetials)
    <APIChange> Public IsSignature As Boolean
    <APIChange> Public IsCustom As Boolean
  End Class

  ''' <summary>
  ''' Gives one position for a placeholder: Single coordinates and size, an Integer PageIndex, and a
  ''' font size.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PlaceholderDetials
    <APIChange> Public PosX As Single
    <APIChange> Public PosY As Single
    <APIChange> Public Width As Single
    <APIChange> Public Height As Single
    <APIChange> Public PageIndex As Integer
    <APIChange> Public FontSize As Single
  End Class
#End Region

#Region "HR Org Chart (Library)"
  ''' <summary>
  ''' Wraps the org charts in a single Items list.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HROrgChartList
    <APIChange> Public Items As New APICustomMongoList(Of HROrgChart)
  End Class
  ''' <summary>
  ''' Names an org chart for a site group. Its entry ids are kept private and exposed read-only, in
  ''' the same way as HRContractTemplateLibrary.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HROrgChart
    Inherits APICustomMongoListMember(Of Long)
    <APIChange> Public Name As String = ""
    <APIChange> Public SiteGroupId As Long = -1
    ReadOnly OrgChartEntryIds As New List(Of Long)
    ''' <summary>
    ''' Returns an AsReadOnly view, so callers can read the ids but not change the list through it.
    ''' </summary>
    ReadOnly Property EntryIds As IList(Of Long)
      Get
        Return OrgChartEntryIds.AsReadOnly
      End Get
    End Property
  End Class
#End Region

#Region " HR Org Chart Details (Entries) "
  ''' <summary>
  ''' Wraps the org chart entries in a single Items list.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HROrgChartDetails
    <APIChange> Public Items As New APICustomMongoList(Of HROrgChartEntry)
  End Class
  ''' <summary>
  ''' Holds one person or position in an org chart. The id fields default to -1, and RequiredQuals
  ''' starts as an empty list.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HROrgChartEntry
    Inherits APICustomMongoListMember(Of Long)
    <APIChange> Public FirstName As String = ""
    <APIChange> Public Surname As String = ""
    <APIChange> Public Position As String = ""
    <APIChange> Public Department As String = ""
    <APIChange> Public Email As String = ""
    <APIChange> Public Mobile As String = ""
    <APIChange> Public HRRoleId As Long = -1
    <APIChange> Public RequiredQuals As New List(Of String)
    ''' <summary>
    ''' Holds another entry's id, or -1 by default.
    ''' </summary>
    <APIChange> Public ReportsToEntryId As Long = -1
    <APIChange> Public StaffId As Long = -1 ' If the user is matched to a staff member set this field
  End Class
#End Region

#Region "HR Roles (Library)"
  ''' <summary>
  ''' Wraps the role libraries in a single Items list.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRRoleLibraryList
    <APIChange> Public Items As New APICustomMongoList(Of HRRoleLibrary)
  End Class
  ''' <summary>
  ''' Groups roles for a site group. The roles sit in an APIIDList of HRRole members.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRRoleLibrary
    Inherits APICustomMongoListMember(Of Long)
    <APIChange> Public Name As String = ""
    <APIChange> Public SiteGroupId As Long = -1
    <APIChange> Public Roles As New APIIDList(Of HRRole)
  End Class
  ''' <summary>
  ''' Holds one named role with its permissions, which use the same AccessUserPermissions type as
  ''' AccessUser.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HRRole
    Inherits APIIDListMember
    <APIChange> Public Name As String = "" ' eg CEO, CTO Recruitment Lead, Managing Director etc...
    <APIChange> Public Permissions As AccessUserPermissions
  End Class
#End Region

#Region "HR Onboarding Libraries (Collections)"
  ''' <summary>
  ''' Wraps the onboarding libraries in a single Items list.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HROnboardingLibraryList
    <APIChange> Public Items As New APICustomMongoList(Of HROnboardingLibrary)
  End Class
  ''' <summary>
  ''' Groups onboarding templates under a name. Unlike the contract-template and org-chart
  ''' libraries, its id list is a public APIChange field, so callers edit it directly.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HROnboardingLibrary
    Inherits APICustomMongoListMember(Of Long)
    <APIChange> Public Name As String = ""
    <APIChange> Public SiteGroupId As Long = -1
    <APIChange> Public OnboardingTemplateIds As New List(Of Long)
  End Class
#End Region

#Region "HR Onboarding Templates (For use)"
  ''' <summary>
  ''' Wraps the onboarding templates in a single Items list.
  ''' </summary>
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class HROnboardingTemplateList
    <APIChange> Public Items As New APICustomMongoList(Of HROnboardingTemplate)
  End Class
  <Serializable> <Obfuscation(Exclude:=True, ApplyToMembers:=True)> Partial Public Class HROnboardingTemplate
    Inherits APICustomMongoListMember(Of Long)
    ' End user view
    ' A list of Tasks to complete and set against a specific role in the org chart (Admin Only)
  End Class

#End Region

End Class

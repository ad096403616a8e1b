' Maps one row of a staff-to-site link table onto named field descriptors held in the clsDbUpdate
' base. DefineFields fills mFields with 42 clsFieldInfo entries. Each property then reads or
' writes the Value of one entry, found through Field by the same string name. The connection
' constructor chooses the database and table names. DoRead packs a linked site code and a staff
' code into an array for the base DoRead. Every property takes and returns Object, so no type
' conversion happens in this class.
Namespace WelroDex
''' <summary>
''' Serializable is not inherited by subclasses, so this type needs its own attribute to be
''' serialized. Serialization also needs every type in the hierarchy, including clsDbUpdate, to be
''' serializable.
''' </summary>
<Serializable()> Public Class cls_v2_SiteStaffLink
    Inherits clsDbUpdate
    ''' <summary>
    ''' Counts whatever mFields holds at the time of the call and does not run DefineFields itself.
    ''' One run of DefineFields adds 42 entries.
    ''' </summary>
    Public ReadOnly Property NoOfFields() As Integer
        Get
            Return mFields.Count
        End Get
    End Property
    ''' <summary>
    ''' Read-only because no setter is exposed. Its descriptor is the only one in DefineFields whose
    ''' seventh argument is True, and it is a NumericField mapped to DbType.Double.
    ''' </summary>
    ReadOnly Property StaffSiteLinkID As Object
        Get
            Return [Field]("StaffSiteLinkID").Value
        End Get
    End Property
    ''' <summary>
    ''' Pattern for every property below: the getter returns Field(name).Value and the setter
    ''' assigns to it, with no conversion or check here, so any Object, including Nothing, is handed
    ''' to Value as given. The string must match the first argument of an entry in DefineFields
    ''' exactly, so renaming a column means changing both places.
    ''' </summary>
    Property StaffID() As Object
        Get
            Return [Field]("StaffID").Value
        End Get
        Set(ByVal value As Object)
            [Field]("StaffID").Value = value
        End Set
    End Property
    Property MainSiteCode() As Object
        Get
            Return [Field]("MainSiteCode").Value
        End Get
        Set(ByVal value As Object)
            [Field]("MainSiteCode").Value = value
        End Set
    End Property
    ''' <summary>
    ''' One of the two entries flagged True in the sixth argument of DefineFields, and the first
    ''' value DoRead passes.
    ''' </summary>
    Property LinkedSiteCode() As Object
        Get
            Return [Field]("LinkedSiteCode").Value
        End Get
        Set(ByVal value As Object)
            [Field]("LinkedSiteCode").Value = value
        End Set
    End Property
    ''' <summary>
    ''' The other entry flagged True in the sixth argument of DefineFields, and the second value
    ''' DoRead passes.
    ''' </summary>
    Property StaffCodeForSite() As Object
        Get
            Return [Field]("StaffCodeForSite").Value
        End Get
        Set(ByVal value As Object)
            [Field]("StaffCodeForSite").Value = value
        End Set
    End Property
    ''' <summary>
    ''' Flags such as this one are declared in DefineFields as StringField with
    ''' AnsiStringFixedLength, not as Booleans. A Boolean assigned here reaches Value unconverted by
    ''' this property.
    ''' </summary>
    Property IsStaff() As Object
        Get
            Return [Field]("IsStaff").Value
        End Get
        Set(ByVal value As Object)
            [Field]("IsStaff").Value = value
        End Set
    End Property
    Property NonPayRollStaff() As Object
        Get
            Return [Field]("NonPayRollStaff").Value
        End Get
        Set(ByVal value As Object)
            [Field]("NonPayRollStaff").Value = value
        End Set
    End Property
    Property IsAdmin() As Object
        Get
            Return [Field]("IsAdmin").Value
        End Get
        Set(ByVal value As Object)
            [Field]("IsAdmin").Value = value
        End Set
    End Property
    Property IsEnabled() As Object
        Get
            Return [Field]("IsEnabled").Value
        End Get
        Set(ByVal value As Object)
            [Field]("IsEnabled").Value = value
        End Set
    End Property
    Property ExternalPayrollCode() As Object
        Get
            Return [Field]("ExternalPayrollCode").Value
        End Get
        Set(ByVal value As Object)
            [Field]("ExternalPayrollCode").Value = value
        End Set
    End Property
    ''' <summary>
    ''' One of five DateField entries, along with StaffDOBforSite, TerminationDate, WhenCreated and
    ''' WhenChanged, all mapped to DbType.DateTime2.
    ''' </summary>
    Property Startdate() As Object
        Get
            Return [Field]("Startdate").Value
        End Get
        Set(ByVal value As Object)
            [Field]("Startdate").Value = value
        End Set
    End Property
    Property StaffEmailForSite() As Object
        Get
            Return [Field]("StaffEmailForSite").Value
        End Get
        Set(ByVal value As Object)
            [Field]("StaffEmailForSite").Value = value
        End Set
    End Property
    Property StaffFirstNameForSite() As Object
        Get
            Return [Field]("StaffFirstNameForSite").Value
        End Get
        Set(ByVal value As Object)
            [Field]("StaffFirstNameForSite").Value = value
        End Set
    End Property
    Property StaffSurnameForSite() As Object
        Get
            Return [Field]("StaffSurnameForSite").Value
        End Get
        Set(ByVal value As Object)
            [Field]("StaffSurnameForSite").Value = value
        End Set
    End Property
    Property DisplayName() As Object
        Get
            Return [Field]("DisplayName").Value
        End Get
        Set(ByVal value As Object)
            [Field]("DisplayName").Value = value
        End Set
    End Property
    Property StaffDOBforSite() As Object
        Get
            Return [Field]("StaffDOBforSite").Value
        End Get
        Set(ByVal value As Object)
            [Field]("StaffDOBforSite").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Phone numbers are string columns, so leading zeros or separators are not lost to numeric
    ''' conversion in this class.
    ''' </summary>
    Property EmployeePhNumber() As Object
        Get
            Return [Field]("EmployeePhNumber").Value
        End Get
        Set(ByVal value As Object)
            [Field]("EmployeePhNumber").Value = value
        End Set
    End Property
    Property EmployeeMobileNumber() As Object
        Get
            Return [Field]("EmployeeMobileNumber").Value
        End Get
        Set(ByVal value As Object)
            [Field]("EmployeeMobileNumber").Value = value
        End Set
    End Property

    Property PayGroup() As Object
        Get
            Return [Field]("PayGroup").Value
        End Get
        Set(ByVal value As Object)
            [Field]("PayGroup").Value = value
        End Set
    End Property
    Property Department() As Object
        Get
            Return [Field]("Department").Value
        End Get
        Set(ByVal value As Object)
            [Field]("Department").Value = value
        End Set
    End Property
    Property AllowRosterViewSingle() As Object
        Get
            Return [Field]("AllowRosterViewSingle").Value
        End Get
        Set(ByVal value As Object)
            [Field]("AllowRosterViewSingle").Value = value
        End Set
    End Property
    Property AllowRosterViewAll() As Object
        Get
            Return [Field]("AllowRosterViewAll").Value
        End Get
        Set(ByVal value As Object)
            [Field]("AllowRosterViewAll").Value = value
        End Set
    End Property
    Property AllowLeaveBooking() As Object
        Get
            Return [Field]("AllowLeaveBooking").Value
        End Get
        Set(ByVal value As Object)
            [Field]("AllowLeaveBooking").Value = value
        End Set
    End Property
    Property AllowAvailability() As Object
        Get
            Return [Field]("AllowAvailability").Value
        End Get
        Set(ByVal value As Object)
            [Field]("AllowAvailability").Value = value
        End Set
    End Property

    Property AllowStaffNotesToEmployer() As Object
        Get
            Return [Field]("AllowStaffNotesToEmployer").Value
        End Get
        Set(ByVal value As Object)
            [Field]("AllowStaffNotesToEmployer").Value = value
        End Set
    End Property
    Property AllowViewSales() As Object
        Get
            Return [Field]("AllowViewSales").Value
        End Get
        Set(ByVal value As Object)
            [Field]("AllowViewSales").Value = value
        End Set
    End Property
    Property AllowMobileClockin() As Object
        Get
            Return [Field]("AllowMobileClockin").Value
        End Get
        Set(ByVal value As Object)
            [Field]("AllowMobileClockin").Value = value
        End Set
    End Property

    Property MobileClockinWithApp() As Object
        Get
            Return [Field]("MobileClockinWithApp").Value
        End Get
        Set(ByVal value As Object)
            [Field]("MobileClockinWithApp").Value = value
        End Set
    End Property
    Property CanApproveLeave() As Object
        Get
            Return [Field]("CanApproveLeave").Value
        End Get
        Set(ByVal value As Object)
            [Field]("CanApproveLeave").Value = value
        End Set
    End Property
    ''' <summary>
    ''' StaffTerminated and TerminationDate are separate entries and nothing here keeps them
    ''' consistent; setting one does not change the other.
    ''' </summary>
    Property StaffTerminated() As Object
        Get
            Return [Field]("StaffTerminated").Value
        End Get
        Set(ByVal value As Object)
            [Field]("StaffTerminated").Value = value
        End Set
    End Property
    Property TerminationDate() As Object
        Get
            Return [Field]("TerminationDate").Value
        End Get
        Set(ByVal value As Object)
            [Field]("TerminationDate").Value = value
        End Set
    End Property
    Property InvalidEmail() As Object
        Get
            Return [Field]("InvalidEmail").Value
        End Get
        Set(ByVal value As Object)
            [Field]("InvalidEmail").Value = value
        End Set
    End Property
    Property DoNotShowOnPrintedRoster() As Object
        Get
            Return [Field]("DoNotShowOnPrintedRoster").Value
        End Get
        Set(ByVal value As Object)
            ' Value and value name the same parameter because Visual Basic identifiers are
            ' case-insensitive. The same holds in the setters that follow.
            [Field]("DoNotShowOnPrintedRoster").Value = Value
        End Set
    End Property
    Property WhoCreated() As Object
        Get
            Return [Field]("WhoCreated").Value
        End Get
        Set(ByVal value As Object)
            [Field]("WhoCreated").Value = Value
        End Set
    End Property
    Property WhenCreated() As Object
        Get
            Return [Field]("WhenCreated").Value
        End Get
        Set(ByVal value As Object)
            [Field]("WhenCreated").Value = Value
        End Set
    End Property
    Property WhoChanged() As Object
        Get
            Return [Field]("WhoChanged").Value
        End Get
        Set(ByVal value As Object)
            [Field]("WhoChanged").Value = Value
        End Set
    End Property
    Property WhenChanged() As Object
        Get
            Return [Field]("WhenChanged").Value
        End Get
        Set(ByVal value As Object)
            [Field]("WhenChanged").Value = value
        End Set
    End Property
    Property RecordStatus() As Object
        Get
            Return [Field]("RecordStatus").Value
        End Get
        Set(ByVal value As Object)
            [Field]("RecordStatus").Value = value
        End Set
    End Property
    ''' <summary>
    ''' One of only three numeric entries, with StaffSiteLinkID and StaffID. All three are mapped to
    ''' DbType.Double, so fractional values are representable.
    ''' </summary>
    Property LengthofWorkDayForLeave() As Object
        Get
            Return [Field]("LengthofWorkDayForLeave").Value
        End Get
        Set(ByVal value As Object)
            [Field]("LengthofWorkDayForLeave").Value = value
        End Set
    End Property
    Property SiteContractAdmin() As Object
        Get
            Return [Field]("SiteContractAdmin").Value
        End Get
        Set(ByVal value As Object)
            [Field]("SiteContractAdmin").Value = value
        End Set
    End Property
    Property RawStaffCodeForSite() As Object
        Get
            ' Field without brackets is the same member as [Field]; the brackets only escape the
            ' identifier and change nothing.
            Return Field("RawStaffCodeForSite").Value
        End Get
        Set(ByVal value As Object)
            [Field]("RawStaffCodeForSite").Value = value
        End Set
    End Property

    Property NFUserNumber() As Object
        Get
            ' Same unbracketed form as RawStaffCodeForSite. NFUserNumber is declared as a string
            ' column in DefineFields despite its name.
            Return Field("NFUserNumber").Value
        End Get
        Set(ByVal value As Object)
            [Field]("NFUserNumber").Value = value
        End Set
    End Property

    ''' <summary>
    ''' Passes all four arguments to the base first, then sets names. New(conn) sets DataBaseName to
    ''' the fixed name and TableName to v2_SiteStaffLink. A non-empty AltDBName leaves DataBaseName
    ''' to whatever the base set. New(conn, "", "OtherTable") still sets the fixed database name but
    ''' returns before TableName is assigned here.
    ''' </summary>
    Public Sub New(ByVal SqlC As SqlClient.SqlConnection, Optional ByVal AltDBName As String = "", Optional ByVal AltTableName As String = "", Optional ByVal SupressErrors As Boolean = False)
        MyBase.New(SqlC, AltDBName, AltTableName, SupressErrors)
        ' Compares with "" only, so an AltDBName made of spaces counts as supplied and skips this
        ' assignment.
        If AltDBName = "" Then DataBaseName = "DATABASE_NAME"
        If AltTableName <> "" Then Exit Sub
        ' Reached only when AltTableName is empty.
        TableName = "v2_SiteStaffLink"
    End Sub

    ''' <summary>
    ''' Sets neither DataBaseName nor TableName; only the base parameterless constructor runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Appends to mFields without clearing it first, so each call adds another 42 entries. Property
    ''' lookups depend on these names, so an entry removed here leaves its property asking Field for
    ''' a name that is not in the list.
    ''' </summary>
    Public Overrides Sub DefineFields()
        ' Arguments: the first is the name Field looks up, the second repeats it in every entry
        ' here, and the third is always empty. Then come the field kind, four Boolean flags and
        ' the DbType. Only three entries set a flag: this one sets the seventh argument, and
        ' LinkedSiteCode and StaffCodeForSite set the sixth.
        mFields.Add(New clsFieldInfo("StaffSiteLinkID", "StaffSiteLinkID", "", myFieldTypes.NumericField, False, False, True, False, DbType.Double))
        ' StaffID is numeric like the link ID but carries no flag, so it is not the value DoRead
        ' uses to locate a row.
        mFields.Add(New clsFieldInfo("StaffID", "StaffID", "", myFieldTypes.NumericField, False, False, False, False, DbType.Double))

        ' String columns here all use DbType.AnsiStringFixedLength, the ADO.NET type for
        ' fixed-length non-Unicode text. MainSiteCode, unlike LinkedSiteCode, has no flag set.
        mFields.Add(New clsFieldInfo("MainSiteCode", "MainSiteCode", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        ' These two True sixth flags match, in order, the two values DoRead packs into its array.
        mFields.Add(New clsFieldInfo("LinkedSiteCode", "LinkedSiteCode", "", myFieldTypes.StringField, False, True, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("StaffCodeForSite", "StaffCodeForSite", "", myFieldTypes.StringField, False, True, False, False, DbType.AnsiStringFixedLength))
        ' The flag-like columns from here on are declared the same way as the text columns,
        ' differing only in name.
        mFields.Add(New clsFieldInfo("IsStaff", "IsStaff", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("NonPayRollStaff", "NonPayRollStaff", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("IsAdmin", "IsAdmin", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("IsEnabled", "IsEnabled", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("ExternalPayrollCode", "ExternalPayrollCode", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        ' The first date entry; DateTime2 keeps a wider range and finer precision than
        ' DbType.DateTime.
        mFields.Add(New clsFieldInfo("Startdate", "Startdate", "", myFieldTypes.DateField, False, False, False, False, DbType.DateTime2))
        mFields.Add(New clsFieldInfo("StaffEmailForSite", "StaffEmailForSite", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("StaffFirstNameForSite", "StaffFirstNameForSite", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("StaffSurnameForSite", "StaffSurnameForSite", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("DisplayName", "DisplayName", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("StaffDOBforSite", "StaffDOBforSite", "", myFieldTypes.DateField, False, False, False, False, DbType.DateTime2))
        mFields.Add(New clsFieldInfo("EmployeePhNumber", "EmployeePhNumber", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("EmployeeMobileNumber", "EmployeeMobileNumber", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("PayGroup", "PayGroup", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("Department", "Department", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("AllowRosterViewSingle", "AllowRosterViewSingle", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("AllowRosterViewAll", "AllowRosterViewAll", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("AllowLeaveBooking", "AllowLeaveBooking", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("AllowAvailability", "AllowAvailability", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("AllowStaffNotesToEmployer", "AllowStaffNotesToEmployer", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("AllowViewSales", "AllowViewSales", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))

        ' AllowMobileClockin and MobileClockinWithApp are independent entries; nothing here
        ' requires one to be set when the other is.
        mFields.Add(New clsFieldInfo("AllowMobileClockin", "AllowMobileClockin", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("MobileClockinWithApp", "MobileClockinWithApp", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("CanApproveLeave", "CanApproveLeave", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("StaffTerminated", "StaffTerminated", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("TerminationDate", "TerminationDate", "", myFieldTypes.DateField, False, False, False, False, DbType.DateTime2))
        mFields.Add(New clsFieldInfo("InvalidEmail", "InvalidEmail", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("DoNotShowOnPrintedRoster", "DoNotShowOnPrintedRoster", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        ' The audit columns WhoCreated, WhenCreated, WhoChanged and WhenChanged are plain entries
        ' like the rest, and this class fills none of them automatically.
        mFields.Add(New clsFieldInfo("WhoCreated", "WhoCreated", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("WhenCreated", "WhenCreated", "", myFieldTypes.DateField, False, False, False, False, DbType.DateTime2))
        mFields.Add(New clsFieldInfo("WhoChanged", "WhoChanged", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("WhenChanged", "WhenChanged", "", myFieldTypes.DateField, False, False, False, False, DbType.DateTime2))
        mFields.Add(New clsFieldInfo("RecordStatus", "RecordStatus", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        ' The only numeric entry after StaffID, declared as Double like the two ID columns.
        mFields.Add(New clsFieldInfo("LengthofWorkDayForLeave", "LengthofWorkDayForLeave", "", myFieldTypes.NumericField, False, False, False, False, DbType.Double))
        mFields.Add(New clsFieldInfo("SiteContractAdmin", "SiteContractAdmin", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("RawStaffCodeForSite", "RawStaffCodeForSite", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
        ' Last entry, so it is the forty-second in mFields after one run.
        mFields.Add(New clsFieldInfo("NFUserNumber", "NFUserNumber", "", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))

    End Sub
    ''' <summary>
    ''' Overloads the base DoRead with two separate values. The parameters shadow the properties of
    ''' the same names, so the array holds the arguments, not the current field values.
    ''' LinkedSiteCode goes to index 0 and StaffCodeForSite to index 1, the same order as their
    ''' entries in DefineFields. Swapping the arguments puts each value in the other's slot.
    ''' </summary>
    Public Function DoRead(ByVal LinkedSiteCode As Object, ByVal StaffCodeForSite As Object) As Boolean
        ' Returns the base result unchanged; this method adds no checks of its own on Nothing or
        ' empty codes.
        Return MyBase.DoRead(New Object() {LinkedSiteCode, StaffCodeForSite})
    End Function
End Class
End Namespace

' Holds the serializable settings model inside the partial Core class. It covers lookup tables for
' sites, stores, pay groups, batches, accruals and employees, and also notes, optional allowances,
' pay details, customised awards and pay group rules. Top-level records such as Mappings, Notes,
' PayDetails, PayGroups and CustomisedAwards derive from the API list-member base classes, and the
' detail classes are plain field holders nested inside them. Lookups are APIDictionaryList fields
' whose APIKeyFieldName attribute names the key field. Composite keys implement IComparable by
' joining their parts with "|". Every list, dictionary and nested object is created when its owner
' is constructed, so no call order is needed before use.
Partial Public Class Core

    ''' <summary>
    ''' Groups the lookup tables into one record. Each table is an APIDictionaryList keyed either by
    ''' a plain String or by one of the composite key classes below.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Mappings
        Inherits APIMongoListMember
        ''' <summary>
        ''' Keyed by a site code string under the key field name "SiteCode". Each DBSiteInfo value
        ''' carries the database name, the job number and a nested connection settings object.
        ''' </summary>
        <APIChange, APIKeyFieldName("SiteCode")> Public SiteInfo As New APIDictionaryList(Of String, DBSiteInfo)
        ''' <summary>
        ''' Maps a site code and location pair to a string. Like DB below, this table is tagged
        ''' APIMaintainKeysDespiteDefaultValues, while PayGroupTrans, DBAccruals and DBEmps are not,
        ''' so keep that difference in mind when adding tables.
        ''' </summary>
        <APIChange, APIKeyFieldName("Key"), APIMaintainKeysDespiteDefaultValues> Public StorePrefix As New APIDictionaryList(Of DBStoreMappingKey, String)
        <APIChange, APIKeyFieldName("Key")> Public PayGroupTrans As New APIDictionaryList(Of PayGroupTranslationKey, String)
        ''' <summary>
        ''' Keyed by batch name. Each DBBatchMapping holds its own table keyed by pay group and
        ''' column, so a lookup goes through the batch first and then that inner table.
        ''' </summary>
        <APIChange, APIKeyFieldName("Batch"), APIMaintainKeysDespiteDefaultValues> Public DB As New APIDictionaryList(Of String, DBBatchMapping)
        <APIChange, APIKeyFieldName("Key")> Public DBAccruals As New APIDictionaryList(Of DBAccrualMappingKey, String)
        <APIChange, APIKeyFieldName("Key")> Public DBEmps As New APIDictionaryList(Of DBEmployeeMappingKey, String)
        ''' <summary>
        ''' Unlike the other tables here, each value is a whole AccrualFileMapping object rather
        ''' than a string. It is keyed by batch and profile name.
        ''' </summary>
        <APIChange, APIKeyFieldName("Key")> Public AccrImport As New APIDictionaryList(Of AccrualFileMappingKey, AccrualFileMapping)
    End Class


    ''' <summary>
    ''' Per-site details. All strings start as "" and the nested settings object is created with the
    ''' site, so a new entry holds no Nothing fields.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DBSiteInfo
        <APIChange> Public DBName As String = ""
        <APIChange> Public JobNumber As String = ""
        <APIChange> Public MYOBAdvanced As New DBMYOBAdvanced
    End Class

    ''' <summary>
    ''' Each credential is held twice, in a plain field and a separate encrypted field. Nothing in
    ''' this class derives one from the other.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DBMYOBAdvanced
        <APIChange> Public URL As String = ""
        <APIChange> Public ClientId As String = ""
        <APIChange> Public EncryptedClientId As String = ""
        <APIChange> Public ClientSecret As String = ""
        <APIChange> Public EncryptedClientSecret As String = ""
    End Class

    ''' <summary>
    ''' Composite key of site code and location, used by StorePrefix.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DBStoreMappingKey
        Implements IComparable(Of DBStoreMappingKey)

        <APIChange> Public SiteCode As String = ""
        <APIChange> Public Location As String = ""

        ''' <summary>
        ''' Returns 0 when both parts match. Otherwise it orders by the joined text: for example,
        ''' ("S1","North") against ("S1","South") compares "S1|North" with "S1|South" and returns a
        ''' negative number. Passing Nothing as other throws when its fields are read.
        ''' </summary>
        Public Overloads Function CompareTo(ByVal other As DBStoreMappingKey) As Integer Implements IComparable(Of DBStoreMappingKey).CompareTo
            ' VB string equality treats a Nothing field as "", so Nothing and "" count as the same
            ' part here.
            If other.SiteCode = SiteCode AndAlso other.Location = Location Then
                Return 0
            Else
                ' String.CompareTo is culture-sensitive, so this ordering need not agree with the
                ' binary equality test above. A part that contains "|" can make distinct keys join
                ' to the same text: ("A|B","C") and ("A","B|C") both give "A|B|C" and compare as
                ' 0.
                Return (SiteCode & "|" & Location).CompareTo(other.SiteCode & "|" & other.Location)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Composite key for PayGroupTrans, pairing EmpTypePrefix with JobClassContains.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayGroupTranslationKey
        Implements IComparable(Of PayGroupTranslationKey)

        <APIChange> Public EmpTypePrefix As String = ""
        <APIChange> Public JobClassContains As String = ""

        ''' <summary>
        ''' Ordering follows the joined text, not strictly field by field. For example, ("A","Z")
        ''' against ("AB","A") compares "A|Z" with "AB|A", and the result rests on how "|" compares
        ''' with "B".
        ''' </summary>
        Public Overloads Function CompareTo(ByVal other As PayGroupTranslationKey) As Integer Implements IComparable(Of PayGroupTranslationKey).CompareTo
            If other.EmpTypePrefix = EmpTypePrefix AndAlso other.JobClassContains = JobClassContains Then
                Return 0
            Else
                Return (EmpTypePrefix & "|" & JobClassContains).CompareTo(other.EmpTypePrefix & "|" & other.JobClassContains)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Per-batch mapping settings. MapPerPaygroup starts True, so a new batch mapping has it
    ''' switched on.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DBBatchMapping
        <APIChange> Public MapPerPaygroup As Boolean = True
        ''' <summary>
        ''' Maps each pay group and column name pair to a string. This table is tagged
        ''' APIMaintainKeysDespiteDefaultValues, as DB and StorePrefix are.
        ''' </summary>
        <APIChange, APIKeyFieldName("Key"), APIMaintainKeysDespiteDefaultValues> Public Items As New APIDictionaryList(Of DBMappingKey, String)
    End Class

    ''' <summary>
    ''' Composite key for DBBatchMapping.Items.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DBMappingKey
        Implements IComparable(Of DBMappingKey)

        <APIChange> Public PayGroup As String = ""
        <APIChange> Public ColName As String = ""


        ''' <summary>
        ''' Equal parts give 0. Otherwise, for example, ("Casual","Ord") against ("Casual","OT")
        ''' compares "Casual|Ord" with "Casual|OT".
        ''' </summary>
        Public Overloads Function CompareTo(ByVal other As DBMappingKey) As Integer Implements IComparable(Of DBMappingKey).CompareTo
            If other.PayGroup = PayGroup AndAlso other.ColName = ColName Then
                Return 0
            Else
                Return (PayGroup & "|" & ColName).CompareTo(other.PayGroup & "|" & other.ColName)
            End If
        End Function

        ''' <summary>
        ''' The display text uses " : " rather than the "|" used for ordering, so ("Casual","Ord")
        ''' shows as "Casual : Ord" and never as the comparison string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return PayGroup & " : " & ColName
        End Function
    End Class


    ''' <summary>
    ''' Composite key of batch and accrual name, used by DBAccruals.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DBAccrualMappingKey
        Implements IComparable(Of DBAccrualMappingKey)

        <APIChange> Public Batch As String = ""
        <APIChange> Public AccrName As String = ""


        ''' <summary>
        ''' Equal parts return 0. Otherwise keys are ordered by their "Batch|AccrName" text.
        ''' </summary>
        Public Overloads Function CompareTo(ByVal other As DBAccrualMappingKey) As Integer Implements IComparable(Of DBAccrualMappingKey).CompareTo
            If other.Batch = Batch AndAlso other.AccrName = AccrName Then
                Return 0
            Else
                Return (Batch & "|" & AccrName).CompareTo(other.Batch & "|" & other.AccrName)
            End If
        End Function

    End Class

    ''' <summary>
    ''' Composite key of batch and EmployeeMap text, used by DBEmps.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class DBEmployeeMappingKey
        Implements IComparable(Of DBEmployeeMappingKey)

        <APIChange> Public Batch As String = ""
        <APIChange> Public EmployeeMap As String = ""


        ''' <summary>
        ''' Same scheme as the other keys: 0 when both parts match, otherwise the
        ''' "Batch|EmployeeMap" strings are compared.
        ''' </summary>
        Public Overloads Function CompareTo(ByVal other As DBEmployeeMappingKey) As Integer Implements IComparable(Of DBEmployeeMappingKey).CompareTo
            If other.Batch = Batch AndAlso other.EmployeeMap = EmployeeMap Then
                Return 0
            Else
                Return (Batch & "|" & EmployeeMap).CompareTo(other.Batch & "|" & other.EmployeeMap)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Composite key of batch and profile name, used by AccrImport.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AccrualFileMappingKey
        Implements IComparable(Of AccrualFileMappingKey)

        <APIChange> Public Batch As String = ""
        <APIChange> Public ProfileName As String = ""


        ''' <summary>
        ''' Returns 0 only when Batch and ProfileName both match. Otherwise it compares the
        ''' "Batch|ProfileName" strings.
        ''' </summary>
        Public Overloads Function CompareTo(ByVal other As AccrualFileMappingKey) As Integer Implements IComparable(Of AccrualFileMappingKey).CompareTo
            If other.Batch = Batch AndAlso other.ProfileName = ProfileName Then
                Return 0
            Else
                Return (Batch & "|" & ProfileName).CompareTo(other.Batch & "|" & other.ProfileName)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Describes how an accrual file is laid out: a header row range, the staff matching mode, two
    ''' column lists and the data orientation. FirstRowColHead and LastRowColHead have no
    ''' initializer and start at 0, and nothing here checks that the first does not exceed the last.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class AccrualFileMapping
        <APIChange> Public FirstRowColHead As Integer
        <APIChange> Public LastRowColHead As Integer
        ''' <summary>
        ''' StaffMatch and DataOrientation have no initializer, so both start at their enum's zero
        ''' value.
        ''' </summary>
        <APIChange> Public StaffMatch As AFMStaffMatching
        ''' <summary>
        ''' AccrInfo and IDList are separate ColCodePair lists, and both start empty.
        ''' </summary>
        <APIChange> Public AccrInfo As New List(Of ColCodePair)
        <APIChange> Public IDList As New List(Of ColCodePair)
        <APIChange> Public DataOrientation As AFMDataOrientation
        ''' <summary>
        ''' GuildStamp is an OptionalDate object created together with the mapping, so it is never
        ''' Nothing on construction.
        ''' </summary>
        <APIChange> Public GuildStamp As New OptionalDate
    End Class

    ''' <summary>
    ''' Ties one file column to an accrual name, plus a button name and caption.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class ColCodePair
        ''' <summary>
        ''' ColNum starts at -1 rather than 0, so a new pair does not point at column 0. Check for
        ''' -1 before using it as an index.
        ''' </summary>
        <APIChange> Public ColNum As Integer = -1
        <APIChange> Public ColName As String = ""
        <APIChange> Public AccrualName As String = ""
        <APIChange> Public DesignBtnName As String = ""
        <APIChange> Public DesignBtnText As String = ""
    End Class


    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' NOTES 
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Notes
        Inherits APICustomMongoListMember(Of String)
        ''' <summary>
        ''' Notes are held in an APIIDList of Note. This base class is parameterised with String,
        ''' whereas CustomisedAwards and PayGroups use Long.
        ''' </summary>
        <APIChange> Public Items As New APIIDList(Of Note)
    End Class

    ''' <summary>
    ''' One note, aimed at a date range, a set of staff ids and a set of departments, with optional
    ''' confirmation tracking.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Note
        Inherits APIIDListMember
        ''' <summary>
        ''' FromDate and ToDate have no initializer, so both start at Date's default value until
        ''' set. Nothing here checks that FromDate precedes ToDate.
        ''' </summary>
        <APIChange> Public FromDate As Date
        <APIChange> Public ToDate As Date
        ''' <summary>
        ''' StaffIds holds Long ids and Departments holds strings. Both are APIUnorderedUniqueList
        ''' instances and start empty.
        ''' </summary>
        <APIChange> Public StaffIds As New APIUnorderedUniqueList(Of Long)
        <APIChange> Public Departments As New APIUnorderedUniqueList(Of String)
        <APIChange> Public Text As String = ""
        ''' <summary>
        ''' Type and RequireConfirm have no initializer, so they start at the zero enum value and
        ''' False.
        ''' </summary>
        <APIChange> Public Type As NoteType
        <APIChange> Public RequireConfirm As Boolean
        ''' <summary>
        ''' Maps a staff id to a Date under the key field name "StaffId". Being a dictionary, it
        ''' holds one date per staff id.
        ''' </summary>
        <APIChange, APIKeyFieldName("StaffId")> Public SeenBy As New APIDictionaryList(Of Long, Date)
    End Class

    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' OPTIONAL ALLOWANCES 
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class OptAllowance
        Inherits APIIDListMember
        ''' <summary>
        ''' Defines one optional allowance: its role, prompt text, prompt type, visibility,
        ''' grouping, value limits and effective period.
        ''' </summary>
        <APIChange> Public Role As String = ""
        <APIChange> Public UserTxt As String = ""
        ''' <summary>
        ''' A new allowance defaults to a Yes_Or_No prompt and to Do_Not_Show_When_Clocking, and
        ''' stays that way until Ptype or Show is changed.
        ''' </summary>
        <APIChange> Public Ptype As AllowancePromptType = AllowancePromptType.Yes_Or_No
        <APIChange> Public Show As AllowanceVisibility = AllowanceVisibility.Do_Not_Show_When_Clocking
        <APIChange> Public Grouping As String = ""
        <APIChange> Public InputReqd As Boolean = False
        <APIChange> Public DefVal As String = ""
        ''' <summary>
        ''' MinV and MaxV default to 0 and 999. This class does not enforce MinV not exceeding MaxV,
        ''' nor DefVal lying between them.
        ''' </summary>
        <APIChange> Public MinV As Single = 0
        <APIChange> Public MaxV As Single = 999
        <APIChange> Public Enabled As Boolean = True
        ''' <summary>
        ''' EffFrom and EffTo each read the clock when the object is built, in two separate calls.
        ''' EffTo is therefore ten years after a moment slightly later than EffFrom.
        ''' </summary>
        <APIChange> Public EffFrom As Date = Now()
        <APIChange> Public EffTo As Date = Now.AddYears(10)


        ''' <summary>
        ''' Pairs OptId, which starts at 0, with a string Val that starts as "".
        ''' </summary>
        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Input
            <APIChange> Public OptId As Long = 0
            <APIChange> Public Val As String = ""
        End Class
    End Class

    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' PARALLEL AWARDS MAPPINGS 
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Parallel
        Inherits APIMongoListMember
        ''' <summary>
        ''' Each Parallel record creates its own Mappings and DBSettings instances, so it does not
        ''' share them with any other record.
        ''' </summary>
        <APIChange> Public Mappings As New Mappings
        <APIChange> Public DBSettings As New DBSettings
        'not currently used but we will save it even though it does nothing.

    End Class

    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' PAY DETAILS 
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayDetails
        Inherits APIMongoListMember
        ''' <summary>
        ''' A new PayDetails record defaults to START_OF_NEXT_PAY_PERIOD.
        ''' </summary>
        <APIChange> Public WhenToChangeRates As TimingOfRateChange = TimingOfRateChange.START_OF_NEXT_PAY_PERIOD
        ''' <summary>
        ''' Keyed by name, pay group and batch together, so the same level name can have separate
        ''' entries for each pay group and batch.
        ''' </summary>
        <APIChange, APIKeyFieldName("Key")> Public Levels As New APIDictionaryList(Of PayLevelItemKey, PayLevelItem)
        ''' <summary>
        ''' Keyed by a name string stored under the key field name "Name".
        ''' </summary>
        <APIChange, APIKeyFieldName("Name")> Public LevelAutoChange As New APIDictionaryList(Of String, PayLevelAutoChangeItem)
        ''' <summary>
        ''' Keyed by qualification name. Unlike Levels and LevelAutoChange, this table is tagged
        ''' APIMaintainKeysDespiteDefaultValues.
        ''' </summary>
        <APIChange, APIKeyFieldName("Name"), APIMaintainKeysDespiteDefaultValues> Public Qualifications As New APIDictionaryList(Of String, QualificationItem)
        <APIChange> Public QualsControlledByCentral As Boolean
    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class QualificationItem
        <APIChange> Public RequiresRenewal As Boolean        'does this qual need to be renewed periodically
        ''' <summary>
        ''' NotifyDays is an OptionalInteger object created with the item rather than left Nothing.
        ''' </summary>
        <APIChange> Public NotifyDays As New OptionalInteger 'do we need to give warning a qual is about to expire
    End Class

    ''' <summary>
    ''' Three-part key for PayDetails.Levels.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayLevelItemKey
        Implements IComparable(Of PayLevelItemKey)

        <APIChange> Public Name As String = ""
        <APIChange> Public PayGroup As String = ""
        <APIChange> Public Batch As String = ""

        ''' <summary>
        ''' Returns 0 only when all three parts match. For example, ("L1","Casual","B1") against
        ''' ("L1","Casual","B2") compares "L1|Casual|B1" with "L1|Casual|B2" and returns a negative
        ''' number.
        ''' </summary>
        Public Overloads Function CompareTo(ByVal other As PayLevelItemKey) As Integer Implements IComparable(Of PayLevelItemKey).CompareTo
            If other.Name = Name AndAlso other.PayGroup = PayGroup AndAlso other.Batch = Batch Then
                Return 0
            Else
                Return (Name & "|" & PayGroup & "|" & Batch).CompareTo(other.Name & "|" & other.PayGroup & "|" & other.Batch)
            End If
        End Function
    End Class

    ''' <summary>
    ''' Rates for one pay level, held per split name, with a second set of splits and its own start
    ''' date.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayLevelItem
        <APIChange> Public IsAgeBased As Boolean 'PayLevelItemSplit.AgeBasedHrlyRate
        <APIChange, APIKeyFieldName("SplitName")> Public RatesBySplit As New APIDictionaryList(Of String, PayLevelItemSplit) 'might have alternate BaseHrlyRate parallel arrays for case where using alt base rates
        ''' <summary>
        ''' Uses the same PayLevelItemSplit shape and split-name key as RatesBySplit.
        ''' FutureRatesStartDate is an OptionalDate created with the item.
        ''' </summary>
        <APIChange, APIKeyFieldName("SplitName")> Public FutureRatesBySplit As New APIDictionaryList(Of String, PayLevelItemSplit)
        <APIChange> Public FutureRatesStartDate As New OptionalDate
    End Class

    ''' <summary>
    ''' Three arrays built to the same length by the constructor, plus a UseEmpRate switch.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayLevelItemSplit
        <APIChange> Public UseEmpRate As Boolean
        <APIChange> Public AgeBasedHrlyRate As Single()
        <APIChange> Public AltBaseHrlyRate As Single()
        <APIChange> Public Mapping As String()

        ''' <summary>
        ''' ReDim with upper bound 7 gives each array 8 elements, indices 0 to 7. The rate arrays
        ''' start at 0, and the loop sets every Mapping entry to "" so none is Nothing. Resizing one
        ''' array without the others leaves them different lengths.
        ''' </summary>
        Public Sub New()
            ReDim AgeBasedHrlyRate(7)
            ReDim AltBaseHrlyRate(7)
            ReDim Mapping(7)

            For i As Integer = 0 To 7
                Mapping(i) = ""
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Auto-change rules for one pay level: a PayLevel string and a list of entries that starts
    ''' empty.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayLevelAutoChangeItem
        <APIChange> Public PayLevel As String = ""
        <APIChange> Public Entries As New List(Of PayLevelAutoChangeEntry)
    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayLevelAutoChangeEntry
        <APIChange> Public SetTo As String = ""
        ''' <summary>
        ''' MonthToChange has no initializer and starts at 0, and nothing in this class limits its
        ''' range.
        ''' </summary>
        <APIChange> Public MonthToChange As Integer 'month when pay level code is changed for the profile
    End Class

    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' CUSTOMISED AWARDS 
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class CustomisedAwardBatches
        ''' <summary>
        ''' Customised awards keyed by batch name, tagged APIMaintainKeysDespiteDefaultValues like
        ''' PayGroupBatches.Items.
        ''' </summary>
        <APIChange, APIKeyFieldName("Batch"), APIMaintainKeysDespiteDefaultValues> Public Items As New APIDictionaryList(Of String, CustomisedAwards)
    End Class

    ''' <summary>
    ''' Award record for one batch. Its base class is parameterised with Long, and the record holds
    ''' a single CustomisedAward.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class CustomisedAwards
        Inherits APICustomMongoListMember(Of Long)
        <APIChange> Public CustomisedAward As New CustomisedAward

        ''' <summary>
        ''' msSite and msBatch start as "" and are exposed only through read-only properties, with
        ''' Client returning msSite. Unlike the public fields, they carry no APIChange attribute.
        ''' </summary>
        Dim msSite As String = ""
        Public ReadOnly Property Client As String
            Get
                Return msSite
            End Get
        End Property

        Dim msBatch As String = ""
        Public ReadOnly Property Batch As String
            Get
                Return msBatch
            End Get
        End Property
    End Class

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class CustomisedAward
        ''' <summary>
        ''' Adjustments keyed by column name, with each Column choosing a multiplier, a fixed rate
        ''' or neither.
        ''' </summary>
        <APIChange, APIKeyFieldName("ColumnName")> Public Columns As New APIDictionaryList(Of String, Column)

        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Column
            <APIChange> Public Mult As Single
            ''' <summary>
            ''' FixRate starts at -1 and AdjustmentType at NONE. Mult has no initializer and starts
            ''' at 0.
            ''' </summary>
            <APIChange> Public FixRate As Single = -1
            <APIChange> Public AdjustmentType As AdjustmentType = AdjustmentType.NONE
        End Class


        ''' <summary>
        ''' Values are implicit: NONE is 0, MULTI is 1 and FIX_RATE is 2. Because of the Flags
        ''' attribute, MULTI Or FIX_RATE gives 3, which has no named member, and HasFlag(NONE) is
        ''' True for every value.
        ''' </summary>
        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True), Flags()> Enum AdjustmentType
            NONE = 0    'ignore both
            MULTI   'use multiper
            FIX_RATE    'Use fix rate
        End Enum
    End Class

    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' PAY GROUPS 
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////

    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayGroupBatches
        ''' <summary>
        ''' Pay groups keyed by batch name, tagged APIMaintainKeysDespiteDefaultValues.
        ''' </summary>
        <APIChange, APIKeyFieldName("Batch"), APIMaintainKeysDespiteDefaultValues> Public Items As New APIDictionaryList(Of String, PayGroups)
    End Class

    ''' <summary>
    ''' Holds two PayGroup sets, Current and Future, for one batch, with
    ''' FutureFullPayPeriodStartDate as an OptionalDate created alongside them.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayGroups
        Inherits APICustomMongoListMember(Of Long)
        <APIChange> Public Current As New PayGroup
        <APIChange> Public Future As New PayGroup
        <APIChange> Public FutureFullPayPeriodStartDate As New OptionalDate


        ''' <summary>
        ''' Same pattern as CustomisedAwards: the fields start as "" and are reachable only through
        ''' read-only properties, with Client returning msSite.
        ''' </summary>
        Dim msSite As String = ""
        Public ReadOnly Property Client As String
            Get
                Return msSite
            End Get
        End Property

        Dim msBatch As String = ""
        Public ReadOnly Property Batch As String
            Get
                Return msBatch
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Full settings for a pay group: column, group and role lists, string flags, overtime period
    ''' switches, rounding, wrap and majority-day options, and a logbook column.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class PayGroup
        <APIChange> Public Columns As New List(Of Column)
        <APIChange> Public Groups As New List(Of Group)
        <APIChange> Public Roles As New List(Of Role)

        <APIChange> Public Flags As New List(Of String)

        ''' <summary>
        ''' Each overtime period has a Boolean switch paired with a start Date. The dates have no
        ''' initializer and start at Date's default value.
        ''' </summary>
        <APIChange> Public UseTwoWkOT As Boolean
        <APIChange> Public TwoWkOTStart As Date
        <APIChange> Public UseFourWkOT As Boolean
        <APIChange> Public FourWkOTStart As Date
        <APIChange> Public UseEightWkOT As Boolean
        <APIChange> Public EightWkOTStart As Date

        ''' <summary>
        ''' Accrual rounding defaults to 2 decimal places. The Booleans in this class have no
        ''' initializer and start False.
        ''' </summary>
        <APIChange> Public RoundAccrualsToDP As Integer = 2
        <APIChange> Public DSTOpt As DaylightSavingRule
        <APIChange> Public Shifts24Hr As Boolean
        ''Keep Wrapped Penalties on Same day
        <APIChange> Public KeepWrappedPenaltiesOnSameDay As Boolean
        ''' <summary>
        ''' Declared with upper bound 6, this array holds 7 Booleans indexed 0 to 6, all False on
        ''' construction. MajorityNextDayOnDayIndex below has the same size.
        ''' </summary>
        <APIChange> Public KeepWrapOnDayIndex(6) As Boolean
        <APIChange> Public KeepWrapOnPubHols As Boolean
        'Majority wrap rules
        <APIChange> Public UseMajorityDayForPenalties As Boolean
        <APIChange> Public WhenThereIsNoMajorityUseNextDay As Boolean
        <APIChange> Public MajorityNextDayOnDayIndex(6) As Boolean
        ''ApplyWrapRulesToOT
        <APIChange> Public ApplyWrapRulesToOT As Boolean
        <APIChange> Public UseLegacyPHRules As Boolean

        ''' <summary>
        ''' LogBookCol is an OptionalString object created with the pay group, not left Nothing.
        ''' </summary>
        <APIChange> Public LogBookCol As New OptionalString 'if logbook then note this col is used for log book stuff. eg student services 

        ''' <summary>
        ''' Pay settings for one column within a pay group.
        ''' </summary>
        <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Column
            <APIChange> Public Name As String = "" 'see if we can eliminate this
            <APIChange> Public [Alias] As String = "" 'see if we can eliminate this
            <APIChange> Public Mult As Single
            <APIChange> Public IsManual As Boolean
            ''' <summary>
            ''' InBudget and InclInHrsTot default to True and ExclFromHrsPaid to False. Every other
            ''' Boolean in this class also starts False.
            ''' </summary>
            <APIChange> Public InBudget As Boolean = True
            <APIChange> Public InclInHrsTot As Boolean = True
            <APIChange> Public ExclFromHrsPaid As Boolean = False
            <APIChange> Public PayrollCode As String = ""
            ''' <summary>
            ''' FixRate starts at -1, as in CustomisedAward.Column. Mult, MinHrs, MaxHrs and PCToAdd
            ''' start at 0.
            ''' </summary>
            <APIChange> Public FixRate As Single = -1
            <APIChange> Public UseAltRate As Boolean
            <APIChange> Public NotToPayroll As Boolean 'currently iNotToPayroll, In future replace workings to use flags appros. leave this for legacy conversion
            <APIChange> Public IsDollars As Boolean 'convert to flags when removing old flag in development
            <APIChange> Public NegForPayroll As Boolean 'convert to flags when removing old flag in development
            <APIChange> Public MapToMYOB As Boolean 'replace with flags eventualy
            <APIChange> Public LMFixRate As Boolean
            <APIChange> Public IsOpt As Boolean
            <APIChange> Public DefChecked As Boolean
            <APIChange> Public HideCentral As Boolean
            <APIChange> Public NoCasLoad As Boolean
            <APIChange> Public MinHrs As Single
            <APIChange> Public MinIsPerPay As Boolean 'can this be merged with MinPerWk
            <APIChange> Public MinIsPerWeek As Boolean 'can this be merged with MinPerPay
            <APIChange> Public MaxHrs As Single 'should be aligned with Min
            <APIChange> Public MaxIsPerPay As Boolean  'should be aligned with Min
            <APIChange> Public MaxIsPerWeek As Boolean  'should be aligned with Min
            <APIChange> Public RoundUp As Boolean
            <APIChange> Public IsLeave As Boolean


            <APIChange> Public AddPCToCol As String = ""
            <APIChange> Public PCToAdd As Single

            ''' <summary>
            ''' Flags starts empty, and this class neither sizes it nor checks its length.
            ''' </summary>
            <APIChange> Public Flags As New List(Of Boolean) 'should be same length as UserFlags in dbSettings
            <APIChange> Public AltBaseRate As String = ""
            <APIChange> Public WLPayrollOnly As Boolean 'If True the Column can only be seen in BridaTo Payroll system
        End Class

    End Class

    ''' <summary>
    ''' Rules for one named group inside a pay group, built from MinEngage, MinShiftBreak, OT,
    ''' PHRules, Rules, Calc, CasLoad, AutoIns and Accruals, each created with the group.
    ''' </summary>
    <Serializable, Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)> Public Class Group
        <APIChange> Public Name As String = ""
        <APIChange> Public MinEngage As New MinEngage
        <APIChange> Public MinShiftBreak As New MinShiftBreak
        <APIChange> Public OT As New OT
        <APIChange> Public UsePHRules As Boolean
        ''' <summary>
        ''' PHRules and Rules are separate lists. UsePHRules is a plain Boolean, and nothing in this
        ''' class ties it to whether PHRules holds entries.
        ''' </summary>
        <APIChange> Public PHRules As New List(Of Rule)
        <APIChange> Public Rules As New List(Of Rule)
        <APIChange> Public Calc As New List(Of Calc)
        <APIChange> Public CasLoad As New CasLoad
        <APIChange> Public AutoIns As New AutoIns
        <APIChange> Public NotToPayroll As Boolean
        <APIChange> Public ShowOnPayrollReports As Boolean
        <APIChange> Public Accruals As New List(Of Accrual)
        ''' <summary>
        ''' Only PHHoursDoNotCountAsWorked has an explicit False initializer. NotToPayroll,
        ''' ShowOnPayrollReports and UsePHRules also start False by default.
        ''' </summary>
        <APIChange> Public PHHoursDoNotCountAsWorked As Boolean = False
    End Class

End Class

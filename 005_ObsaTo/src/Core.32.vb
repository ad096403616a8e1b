' Keyed collections, marker attributes and plain data types that are nested in Core and carry
' values through the rest of the program. The two dictionary wrappers share the same indexer
' logic: reading a key that is absent returns a default for the value's type and, depending on
' FASTER and the type, may also add that default to mItems. The ordered variant adds access by
' position and a readable dump of its first 100 entries. Most other types only hold data: optional
' values paired with a Set flag, query and result envelopes, a query-string parser, accrual
' balances, a clock-time comparer, and payloads for Flare onboarding, employees, settings and
' tokens.
Imports System.Reflection
Imports System.Security.Cryptography
Imports Newtonsoft
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json
Imports System.Net.Mail

Partial Public Class Core
    Partial Public Class APIDictionaryList(Of TKey, TValue)
        Implements IAPIDictionaryList(Of TKey, TValue)

#Region "Variables"
#End Region


#Region "Item Access"
        ''' <summary>
        ''' Reads never throw for a missing key whose value type is listed below; instead they hand
        ''' back a default for TValue. Whether that default is also stored depends on FASTER and the
        ''' type code, so a read can change Count.
        ''' </summary>
        Default Public Property Item(ByVal key As TKey) As TValue
            Get
                ' This branch does one TryGetValue lookup. On a miss it stores a value only for
                ' TypeCode.Object types, so reading a missing Boolean, String or numeric key
                ' leaves mItems unchanged.
                If FASTER Then
                    Dim Value As TValue
                    If mItems.TryGetValue(key, Value) Then
                        Return Value
                    Else
                        ' The type code of TValue, not of any stored value, picks the default. For
                        ' example, TValue = Integer gives TypeCode.Int32 and falls into the
                        ' numeric case.
                        Dim T As TypeCode = Type.GetTypeCode(GetType(TValue))
                        Select Case T
                            Case TypeCode.Boolean : Return CType(Convert.ChangeType(False, GetType(TValue)), TValue)
                            Case TypeCode.DateTime : Return CType(Convert.ChangeType(New Date, GetType(TValue)), TValue)
                            Case TypeCode.String : Return CType(Convert.ChangeType("", GetType(TValue)), TValue)
                            ' Nothing converted to a numeric TValue is zero, so a missing Integer
                            ' key reads as 0 without being added.
                            Case TypeCode.Byte, TypeCode.Decimal, TypeCode.Double, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.SByte, TypeCode.Single, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64 : Return Nothing
                            Case TypeCode.Empty, TypeCode.DBNull, TypeCode.Char : Return Nothing
                            Case TypeCode.Object
                                ' Activator.CreateInstance(Of TValue) needs a parameterless
                                ' constructor on a class TValue. The new instance is stored, so
                                ' later reads of the same key return that same object and changes
                                ' made to it persist.
                                Value = Activator.CreateInstance(Of TValue)
                                mItems.Add(key, Value)
                            ' Covers any type code not listed in the cases above.
                            Case Else : Throw New Exception("Cannot create a basic type for TypeCode." + T.ToString)
                        End Select
                        Return Value
                    End If
                Else
                    ' This branch uses ContainsKey and then the indexer, which is two lookups, and
                    ' on a miss it always adds the new default for every type, including strings
                    ' and numbers.
                    If mItems.ContainsKey(key) Then
                        Return mItems(key)
                    Else
                        Dim T As TypeCode = Type.GetTypeCode(GetType(TValue))
                        Dim Value As TValue
                        If T = TypeCode.String Then
                            ' String has no parameterless constructor, so Activator cannot build
                            ' one. Calling the String(Char()) constructor with an empty array
                            ' yields an empty string instead.
                            Value = CType(GetType(String).GetConstructor(New Type() {GetType(Char())}).Invoke(New Object() {New Char() {}}), TValue)
                        Else
                            Value = Activator.CreateInstance(Of TValue)
                        End If
                        ' The value is added first and then read back through mItems, so the
                        ' caller receives exactly what is stored.
                        mItems.Add(key, Value)
                        Return mItems(key)
                    End If
                End If
            End Get
            Set(ByVal value As TValue)
                ' Adds the key when it is new and replaces the value when it already exists, so
                ' the setter never throws on a duplicate key.
                If mItems.ContainsKey(key) Then
                    mItems(key) = value
                Else
                    mItems.Add(key, value)
                End If
            End Set
        End Property

        Public Sub Remove(ByVal key As TKey)
            ' Dictionary.Remove returns False rather than throwing when the key is absent, so
            ' removing an unknown key does nothing.
            mItems.Remove(key)
        End Sub

        Public Sub Clear()
            mItems.Clear()
        End Sub
#End Region

    End Class


    ''' <summary>
    ''' The same keyed store as APIDictionaryList, plus access by position (Keys, Values) that
    ''' follows the dictionary's enumeration order, and a ToString meant for display.
    ''' </summary>
    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class APIOrderedDictionaryList(Of TKey, TValue)
        Implements IAPIDictionaryList(Of TKey, TValue)

#Region "Variables"
        <APIChange()>
        Private mItems As New Dictionary(Of TKey, TValue)
#End Region

#Region "Display"
        ''' <summary>
        ''' Builds "Count = n" and then one indented "(key): value" line per entry, stopping after
        ''' the first 100 entries.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim ReturnValue As String = "Count = " + CStr(mItems.Count)

            For I As Integer = 0 To 99
                ' Returns as soon as every entry has been written. For example, with 3 entries the
                ' lines for I = 0, 1 and 2 are added and the loop exits at I = 3. With exactly 100
                ' entries the loop runs to the end and no note is added.
                If I = mItems.Count Then Return ReturnValue
                ' mItems.Keys(I) reaches a key by position through enumeration, so each line walks
                ' the keys again from the start. A value of Nothing is shown as an empty string
                ' rather than throwing.
                ReturnValue = ReturnValue + vbCrLf + "    (" + mItems.Keys(I).ToString + "): " + If(mItems(mItems.Keys(I)) Is Nothing, "", mItems(mItems.Keys(I)).ToString)
            Next

            ' Only counts above 100 mean some entries were left out. For example, 250 entries
            ' print 100 lines followed by this note.
            If mItems.Count > 100 Then ReturnValue = ReturnValue + "    < More... (The first 100 of " + CStr(mItems.Count) + " items were displayed.) >"
            Return ReturnValue
        End Function
#End Region

#Region "Item Access"
        Public ReadOnly Property Count() As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Public ReadOnly Property Values(ByVal index As Integer) As TValue
            Get
                ' ElementAt throws ArgumentOutOfRangeException when index is negative or is Count
                ' or more.
                Return mItems.ElementAt(index).Value
            End Get
        End Property

        Public ReadOnly Property Keys(ByVal index As Integer) As TKey Implements IAPIDictionaryList(Of TKey, TValue).Keys
            Get
                ' Unlike Values, an index that is out of range does not throw. It yields the Key
                ' of a default KeyValuePair, which is Nothing for reference keys and zero for
                ' numeric keys.
                Return mItems.ElementAtOrDefault(index).Key
            End Get
        End Property

        Public ReadOnly Property ContainsKey(ByVal key As TKey) As Boolean Implements IAPIDictionaryList(Of TKey, TValue).ContainsKey
            Get
                Return mItems.ContainsKey(key)
            End Get
        End Property

        Public ReadOnly Property ContainsValue(ByVal checkvalue As TValue) As Boolean Implements IAPIDictionaryList(Of TKey, TValue).ContainsValue
            Get
                Return mItems.ContainsValue(checkvalue)
            End Get
        End Property

        Default Public Property Item(ByVal key As TKey) As TValue
            Get
                ' Same lookup rules as APIDictionaryList.Item, except that numeric types return a
                ' zero explicitly converted to TValue by Convert.ChangeType.
                If FASTER Then
                    Dim Value As TValue
                    If mItems.TryGetValue(key, Value) Then
                        Return Value
                    Else
                        Dim T As TypeCode = Type.GetTypeCode(GetType(TValue))
                        Select Case T
                            Case TypeCode.Boolean : Return CType(Convert.ChangeType(False, GetType(TValue)), TValue)
                            Case TypeCode.DateTime : Return CType(Convert.ChangeType(New Date, GetType(TValue)), TValue)
                            Case TypeCode.String : Return CType(Convert.ChangeType("", GetType(TValue)), TValue)
                            ' Convert.ChangeType turns the Integer 0 into the exact numeric
                            ' TValue, for example 0.0 for Double or 0D for Decimal.
                            Case TypeCode.Byte, TypeCode.Decimal, TypeCode.Double, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.SByte, TypeCode.Single, TypeCode.UInt16, TypeCode.UInt32, TypeCode.UInt64 : Return CType(Convert.ChangeType(0, GetType(TValue)), TValue)
                            Case TypeCode.Empty, TypeCode.DBNull, TypeCode.Char : Return Nothing
                            Case TypeCode.Object
                                Value = Activator.CreateInstance(Of TValue)
                                ' Only object-type defaults are stored on this branch, so the
                                ' created instance is shared with later reads of the key.
                                mItems.Add(key, Value)
                            Case Else : Throw New Exception("Cannot create a basic type for TypeCode." + T.ToString)
                        End Select
                        Return Value
                    End If
                Else
                    If mItems.ContainsKey(key) Then
                        Return mItems(key)
                    Else
                        Dim T As TypeCode = Type.GetTypeCode(GetType(TValue))
                        Dim Value As TValue
                        If T = TypeCode.String Then
                            ' An empty Char array passed to the String constructor produces an
                            ' empty string, because Activator cannot create a String.
                            Value = CType(GetType(String).GetConstructor(New Type() {GetType(Char())}).Invoke(New Object() {New Char() {}}), TValue)
                        Else
                            Value = Activator.CreateInstance(Of TValue)
                        End If
                        mItems.Add(key, Value)
                        Return mItems(key)
                    End If
                End If
            End Get
            Set(ByVal value As TValue)
                ' Insert-or-replace, so assigning to an existing key overwrites its value instead
                ' of throwing.
                If mItems.ContainsKey(key) Then
                    mItems(key) = value
                Else
                    mItems.Add(key, value)
                End If
            End Set
        End Property

        Public Sub Remove(ByVal key As TKey)
            mItems.Remove(key)
        End Sub

        Public Sub Clear()
            mItems.Clear()
        End Sub
#End Region

    End Class

#Region "Attributes"
    ''' <summary>
    ''' Pure marker attributes with no members. Any effect they have comes from code that checks for
    ''' them by reflection.
    ''' </summary>
    <AttributeUsage(AttributeTargets.All)>
    Public Class APINonSerialisedAttribute
        Inherits Attribute
    End Class

    <AttributeUsage(AttributeTargets.Field)>
    Public Class APIObjectIdAttribute
        Inherits Attribute
    End Class

    <AttributeUsage(AttributeTargets.All)>
    Public Class APIChangeAttribute
        Inherits Attribute
    End Class

    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public Class APIForceIncludeAttribute
        Inherits Attribute
    End Class

    <AttributeUsage(AttributeTargets.Field)>
    Public Class APIMaintainFirstItemAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Carries a single FieldName string, set only through the constructor, so every use of the
    ''' attribute must supply it.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Public Class APIUniqueOrBlankAttribute
        Inherits Attribute

        Public FieldName As String

        Public Sub New(ByVal FieldName As String)
            Me.FieldName = FieldName
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Field)>
    Public Class APIMaintainKeysDespiteDefaultValuesAttribute
        Inherits Attribute
    End Class
#End Region

#Region "Queries and Results"
    ''' <summary>
    ''' Holds name/value parameters. The ParamArray constructor reads its arguments as alternating
    ''' names and values.
    ''' </summary>
    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Query
        Public Parameters As New List(Of QueryParameter)

        Public Sub New()
        End Sub

        Public Sub New(ByVal ParamArray Parameters() As String)
            ' Steps over the arguments in pairs. For example, ("a", "1", "b", "2") adds a=1 and
            ' b=2, while ("a", "1", "b") adds only a=1 and drops the unpaired trailing "b". No
            ' arguments add nothing.
            For I As Integer = 1 To Parameters.Count - 1 Step 2
                Me.Parameters.Add(New QueryParameter(Parameters(I - 1), Parameters(I)))
            Next
        End Sub
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class QueryParameter
        Public Name As String
        Public Value As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal Name As String, ByVal Value As String)
            Me.Name = Name
            Me.Value = Value
        End Sub
    End Class

    ''' <summary>
    ''' Envelope for a single returned item: when ReadItemFailed is True, ReadItemFailReason
    ''' explains why, and Warnings gathers messages that are not fatal.
    ''' </summary>
    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class Result(Of T)
        Public MongoId As Long
        Public Warnings As New List(Of String)
        Public ReadItem As T
        Public ReadItemFailed As Boolean = False
        Public ReadItemFailReason As String = ""
    End Class

    ''' <summary>
    ''' List form of Result. The items sit inside the nested ResultListItem, so the shape is
    ''' ReadItem.Items, and T must have a parameterless constructor.
    ''' </summary>
    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class ResultList(Of T As New)
        Public MongoId As Long
        Public Warnings As New List(Of String)
        Public ReadItem As New ResultListItem
        Public ReadItemFailed As Boolean = False
        Public ReadItemFailReason As String = ""

        <Serializable()>
        <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class ResultListItem
            Public Items As New List(Of T)
        End Class
    End Class
#End Region

#Region "Optional Values"
    ''' <summary>
    ''' Each Optional type pairs a value with a Set flag that says whether the value was supplied.
    ''' The parameterless constructor leaves Set False and the value at its default.
    ''' </summary>
    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class OptionalBoolean
        <APIChange()>
        Public [Set] As Boolean
        <APIChange()>
        Public Value As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal [Set] As Boolean, ByVal Value As Boolean)
            Me.Set = [Set]
            Me.Value = Value
        End Sub
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class OptionalBooleanAndSingle
        <APIChange()>
        Public [Set] As Boolean
        <APIChange()>
        Public BooleanValue As Boolean
        <APIChange()>
        Public SingleValue As Single

        Public Sub New()
        End Sub

        Public Sub New(ByVal [Set] As Boolean, ByVal BooleanValue As Boolean, ByVal SingleValue As Single)
            Me.Set = [Set]
            Me.BooleanValue = BooleanValue
            Me.SingleValue = SingleValue
        End Sub
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class OptionalString
        <APIChange()>
        Public [Set] As Boolean
        <APIChange()>
        Public Value As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal [Set] As Boolean, ByVal Value As String)
            Me.Set = [Set]
            Me.Value = Value
        End Sub
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class OptionalInteger
        <APIChange()>
        Public [Set] As Boolean
        <APIChange()>
        Public Value As Integer

        Public Sub New()
        End Sub

        Public Sub New(ByVal [Set] As Boolean, ByVal Value As Integer)
            Me.Set = [Set]
            Me.Value = Value
        End Sub
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class OptionalSingle
        <APIChange()>
        Public [Set] As Boolean
        <APIChange()>
        Public Value As Single

        Public Sub New()
        End Sub

        Public Sub New(ByVal [Set] As Boolean, ByVal Value As Single)
            Me.Set = [Set]
            Me.Value = Value
        End Sub
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class OptionalDate
        <APIChange()>
        Public [Set] As Boolean
        <APIChange()>
        Public Value As Date

        Public Sub New()
        End Sub

        Public Sub New(ByVal [Set] As Boolean, ByVal Value As Date)
            Me.Set = [Set]
            Me.Value = Value
        End Sub
    End Class

    ''' <summary>
    ''' Its only constructor requires DoRefresh. RefreshFailed starts False, and FailReason starts
    ''' as Nothing rather than "".
    ''' </summary>
    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class LocalCopyRefresh
        Public DoRefresh As Boolean
        Public RefreshFailed As Boolean
        Public FailReason As String

        Public Sub New(ByVal DoRefresh As Boolean)
            Me.DoRefresh = DoRefresh
        End Sub
    End Class
#End Region

#Region "Query String"
    ''' <summary>
    ''' Parses a string of the form name=value&amp;name=value into an ordered list of unescaped
    ''' items, and looks names up case-insensitively.
    ''' </summary>
    Public Class QueryString
        Private mItems As New List(Of QueryItem)

        Public Sub New(ByVal StringValue As String)
            ' A blank or whitespace-only string yields no items. A Nothing argument throws when
            ' Trim is called on it.
            If StringValue.Trim <> "" Then
                Dim Parts() As String = StringValue.Split("&"c)
                For I As Integer = 0 To Parts.Count - 1
                    Dim Item As New QueryItem
                    ' Splits each part on "=". Empty parts still become items: for example,
                    ' "a=1&&b=2" gives three items, the middle one with Name "".
                    Dim NameValue() As String = Parts(I).Split("="c)
                    Item.Name = Uri.UnescapeDataString(NameValue(0))
                    ' Value is set only when there is exactly one "=". "x" and "x=1=2" both leave
                    ' Value as Nothing. Uri.UnescapeDataString decodes percent escapes, so
                    ' "y=a%20b" gives Value "a b", but it leaves "+" unchanged.
                    If NameValue.Count = 2 Then
                        Item.Value = Uri.UnescapeDataString(NameValue(1))
                    End If
                    mItems.Add(Item)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Joins the items with commas using QueryItem.ToString. For example, "x=1&amp;y=2" becomes
        ''' "x":"1","y":"2".
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim ReturnValue As String = ""
            For I As Integer = 0 To mItems.Count - 1
                ReturnValue = ReturnValue + If(ReturnValue = "", "", ",") + mItems(I).ToString
            Next
            Return ReturnValue
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Integer) As QueryItem
            Get
                Return mItems(Index)
            End Get
        End Property

        Public Sub Sort()
            ' Orders the items by Name using String.CompareTo, which compares with the current
            ' culture. GetValue then returns the first match in this new order.
            mItems.Sort(Function(x As QueryItem, y As QueryItem) x.Name.CompareTo(y.Name))
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        ''' <summary>
        ''' Compares names by upper-casing both sides, and the first match wins. It returns "" when
        ''' the name is absent, but Nothing when the name is present without a value.
        ''' </summary>
        Public Function GetValue(ByVal Name As String) As String
            For I As Integer = 0 To mItems.Count - 1
                If mItems(I).Name.ToUpper = Name.ToUpper Then
                    Return mItems(I).Value
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Uses the same case-insensitive match as GetValue, so Contains and GetValue agree on
        ''' which names exist.
        ''' </summary>
        Public Function Contains(ByVal Name As String) As Boolean
            For I As Integer = 0 To mItems.Count - 1
                If mItems(I).Name.ToUpper = Name.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Class QueryItem
            Public Name As String
            Public Value As String

            Public Overrides Function ToString() As String
                ' Wraps the name and the value in double quotes without escaping them, so a quote
                ' inside either one passes through unchanged. A Value of Nothing prints as "".
                Return """" + Name + """:""" + Value + """"
            End Function
        End Class
    End Class
#End Region

#Region "Accruals"
    ''' <summary>
    ''' Bundles a site's accrual balances with the staff, the settings and the end date of the last
    ''' TS processed, so that all of them travel together as one object.
    ''' </summary>
    Private Class SiteAccrualBalancesWithExtras
        Public SiteAccrualBalances As SiteAccrualBalances
        Public Staff As StaffList
        Public GarviDex As GarviDexSettings
        Public EndDateOfLastTSProcessed As Date
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class SiteAccrualBalances
        <APIChange()>
        Public Items As New List(Of AccrualBalanceList)
    End Class

    ''' <summary>
    ''' One entry per staff member, linked by StaffId, holding that member's named balances.
    ''' </summary>
    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class AccrualBalanceList
        <APIChange()>
        Public StaffId As Long
        <APIChange()>
        Public Accruals As New List(Of AccrualBalance)
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class StaffAccrualBalances
        <APIChange()>
        Public Items As New List(Of AccrualBalance)
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class AccrualBalance
        <APIChange()>
        Public Name As String = ""
        <APIChange()>
        Public Balance As Double
    End Class
#End Region

    ''' <summary>
    ''' Sorts clock times by Time, and breaks ties with API_ID so that entries with equal times
    ''' always come out in the same order. For example, two entries at the same Time with API_ID 5
    ''' and 3 sort as 3 then 5.
    ''' </summary>
    Private Class TimeSorter
        Implements IComparer(Of ClockTimes.ClockTime)

        Public Function Compare(ByVal x As ClockTimes.ClockTime, ByVal y As ClockTimes.ClockTime) As Integer Implements IComparer(Of ClockTimes.ClockTime).Compare
            ' Without the tiebreak, equal times would compare as 0, and List.Sort, which is not
            ' stable, could order them differently from run to run.
            If x.Time = y.Time Then
                Return x.API_ID.CompareTo(y.API_ID)
            Else
                Return x.Time.CompareTo(y.Time)
            End If
        End Function
    End Class

#Region "Flare"
    ''' <summary>
    ''' Holds an API key, a Debug flag and an Error string. The strings start as "" rather than
    ''' Nothing.
    ''' </summary>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class FlareAPIKey
        Public APIKey As String = ""
        Public Debug As Boolean
        Public [Error] As String = ""
    End Class

    ''' <summary>
    ''' Wraps a list of onboarded items and exposes Count and a default indexer by position. An
    ''' index that is out of range throws, as List(Of T) does.
    ''' </summary>
    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class FlareOnboarded
        Public Items As New List(Of Item)

        Public ReadOnly Property Count() As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property GetItem(ByVal index As Integer) As Item
            Get
                Return Items(index)
            End Get
        End Property

        <Serializable()>
        <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class Item
            Public _id As String = ""
            Public FlareEmployeeId As Long
        End Class
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class FlareEmployeeContactDetails
        Public title As String = ""
        Public firstName As String = ""
        Public middleName As String = ""
        Public lastName As String = ""
        Public preferredName As String = ""
        Public dateOfBirth As Date
        Public gender As String = ""
        Public email As String = ""
        Public mobilePhone As String = ""
        Public addressLine1 As String = ""
        Public addressLine2 As String = ""
        Public city As String = ""
        Public state As String = ""
        Public postalCode As String = ""
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class FlareEmployeeBankDetails
        Public bankAccounts As New List(Of FlareEmployeeBankAccount)
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class FlareEmployeeBankAccount
        Public bankAccountBsb As String = ""
        Public bankAccountNumber As String = ""
        Public bankAccountName As String = ""
        Public fixedAmount As Double
        Public fixedPercentage As Double
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class FlareEmployeeTaxDetails
        Public tfn As String = ""
        Public tfnExemptionCategory As String = ""
        Public isAustralianResidentForTaxPurposes As Boolean
        Public isForeignResident As Boolean
        Public isWorkingHolidayMaker As Boolean
        Public isTaxFreeThresholdClaimed As Boolean
        Public hasHELPDebt As Boolean
        Public hasSFSSDebt As Boolean
        Public hasTradeSupportLoanDebt As Boolean
        Public isEligibleToReceiveLeaveLoading As Boolean
        Public hasApprovedWithholdingVariationPercentage As Boolean
        Public approvedWithholdingVariationPercentage As Double
        Public otherTaxOffsetEstimated As Boolean
        Public taxOffsetEstimatedAmount As Double
        Public isUpwardVariationRequested As Boolean
        Public upwardVariationTaxWithholdingAmount As Double
        Public employmentBasis As String = ""
        Public taxScaleCode As String = ""
        Public isSeniorsAndPensionersTaxOffsetClaimed As Boolean
        Public seniorsAndPensionersMaritalStatus As String = ""
        Public isActor As Boolean
        Public increaseAmountWithheld As Boolean
        ''' <summary>
        ''' This percentage is held as a String, while approvedWithholdingVariationPercentage is a
        ''' Double, so each needs its own handling when read or compared.
        ''' </summary>
        Public amountWithheldPercentage As String = ""
        Public medicareLevyExemption As String = ""
        Public hasSpouce As Boolean
        Public isIncomeLessThanPrescribed As Boolean
        Public numberOfDependantChildren As Integer
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class FlareEmployeeSuperDetails
        Public occupation As String = ""
        Public smoker As String = ""
        Public superRecords As New List(Of FlareEmployeeSuperRecord)
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class FlareEmployeeSuperRecord
        Public fundType As String = ""
        Public isDefault As Boolean
        Public usi As String = ""
        Public fundName As String = ""
        Public fundAbn As String = ""
        Public linkedBankAccountBsb As String = ""
        Public linkedBankAccountName As String = ""
        Public linkedBankAccountNumber As String = ""
        Public electronicServiceAddress As String = ""
        Public memberNumber As String = ""
        Public contributionType As String = ""
        Public contributionAmount As Double
        Public calculationType As String = ""
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class FlareDocuments
        Public employeeDocuments As New List(Of FlareDocumentDetails)
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class FlareDocumentDetails
        Public documentId As String = ""
        Public title As String = ""
        Public fileName As String = ""
        Public libraryFolder As String = ""
        Public documentType As String = ""
        Public dateCreated As Date
        Public formData As New List(Of FlareFormData)
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class FlareFormData
        Public key As String = ""
        Public value As String = ""
    End Class
#End Region

#Region "Employees"
    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class Employee
        Public firstName As String = ""
        Public lastName As String = ""
        Public email As String = ""

        ''' <summary>
        ''' Marking the constructor Obsolete with error True makes any direct call in code a compile
        ''' error. Only creation by reflection, such as by a serializer, can still use it.
        ''' </summary>
        <Obsolete("For serialiser only", True)>
        Public Sub New()
        End Sub

        Public Sub New(ByVal FirstNameValue As String, ByVal Surname As String, ByVal EmailValue As String)
            firstName = FirstNameValue
            lastName = Surname
            email = EmailValue
        End Sub
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class EmployeePayrollDetails
        Public employeeId As Long
        Public employmentBasis As String = ""
        Public payGroup As New EmployeePayGroup
        ''' <summary>
        ''' paymentPeriod defaults to the string "1", and payGroup is created up front, so neither
        ''' is Nothing unless it is assigned.
        ''' </summary>
        Public paymentPeriod As String = "1"
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class EmployeePayGroup
        Public id As Long
        Public title As String = ""
        Public [type] As String = ""
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class CreateResponse
        Public [type] As String = ""
        Public employeeId As Long
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class HRSignatures
        ''' <summary>
        ''' By default the employee's signature is required and a countersignature is not.
        ''' CounterWorkflow is always created, so it is never Nothing on a new instance.
        ''' </summary>
        Public EmployeeRequired As Boolean = True
        Public CounterRequired As Boolean
        Public CounterWorkflow As New HRWorkflowIdentifier
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class EmailAddressUsernames
        Public Items As New List(Of EmailAddressUsername)
    End Class
#End Region

#Region "Settings and Tokens"
    ''' <summary>
    ''' Groups the settings with related departments, user settings, pay details, staff, pay groups
    ''' and the customised award. Only Departments is created up front; every other field stays
    ''' Nothing until it is assigned.
    ''' </summary>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class GarviDexWithExtras
        Public GarviDex As GarviDexSettings
        Public Departments As New Departments
        Public UserSettings As UserSettings
        Public PayDetails As PayDetails
        Public Staff As StaffList
        Public PayGroups As PayGroups
        Public CustomisedAward As CustomisedAward
    End Class

    ''' <summary>
    ''' Every token field starts as "", so callers can check for an empty string instead of Nothing.
    ''' </summary>
    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class OAuthToken
        Public AccessToken As String = ""
        Public AccessTokenSecret As String = ""
        Public LegalName As String = ""
        Public TenantId As String = ""
        Public TenantName As String = ""
    End Class

    <Serializable()>
    <Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class PayslipBatch
        <APIChange()>
        Public Items As New List(Of Payslip)
    End Class
#End Region

End Class

' Declares the data types that live inside Core: payroll financial-year totals keyed by staff id,
' report result shapes, staff-to-site settings, file and version records, and HR placeholder and
' document-category libraries. It also holds two reflection schema containers. clsSchema is an
' ordered list of path and FieldInfo pairs. clsSBSchema maps names to SchemaItem objects, each
' describing either a root type or a single field. A SchemaItem is built once, from a Type through
' AddRoot or from a FieldInfo. Its constructor finds the parameterless constructor and compiles
' field getter and setter delegates, and Create, GetValue and SetValue then reuse these for every
' object.
Imports System.CodeDom.Compiler
Imports System.Text
Imports Microsoft.VisualBasic
Imports Newtonsoft.Json
Imports System.Reflection
Imports System.Linq.Expressions
Partial Public Class Core

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class PayrollFYTDTotals

        ''' <summary>
        ''' Keyed by staff id, with one Item per staff member. The indexer, Count, Add, ContainsKey
        ''' and Keys below all pass straight through to this dictionary.
        ''' </summary>
        Public Items As New Dictionary(Of Long, Item)

        ''' <summary>
        ''' Reads Items directly with no fallback. An id that was never added throws
        ''' KeyNotFoundException rather than returning Nothing, so call ContainsKey first when the
        ''' id may be absent.
        ''' </summary>
        Default Public ReadOnly Property GetItem(StaffId As Long) As Item
            Get
                Return Items(StaffId)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>
        ''' Goes to Dictionary.Add, so a second Add for the same staff id throws ArgumentException
        ''' instead of replacing the first entry.
        ''' </summary>
        Public Sub Add(key As Long, value As PayrollFYTDTotals.Item)
            Items.Add(key, value)
        End Sub

        Public Function ContainsKey(key As Long) As Boolean
            Return Items.ContainsKey(key)
        End Function

        ''' <summary>
        ''' Live view of the dictionary's keys, so it reflects later Add calls. Adding while
        ''' enumerating it throws InvalidOperationException.
        ''' </summary>
        Public ReadOnly Property Keys() As Dictionary(Of Long, Item).KeyCollection
            Get
                Return Items.Keys
            End Get
        End Property

        ''' <summary>
        ''' Per-staff totals: the withheld PAYGW as a whole Long, plus a YTD object created together
        ''' with each Item, so YTD is not Nothing on a new Item.
        ''' </summary>
        Public Class Item
            Public PAYGW As Long
            Public YTD As New ATOPayEvent.Employee.YTD
        End Class

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class PayrollFYTDTotals_Internal
        ''' <summary>
        ''' Flat form of the totals. Each entry carries its staff id in _id rather than as a
        ''' dictionary key, so this list does not reject duplicate ids.
        ''' </summary>
        Public Items As New List(Of PayrollFYTDStaffTotal)
    End Class
    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class PayrollFYTDStaffTotal
        Public _id As Long
        Public PAYGW As Long
        ''' <summary>
        ''' One entry per TypeKey, each amount held as whole cents in a Long, so no fractional
        ''' amount can be stored.
        ''' </summary>
        Public Items As New List(Of PayrollFYTDStaffTotalItem)
    End Class
    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class PayrollFYTDStaffTotalItem
        Public TypeKey As String
        Public AmountCents As Long
    End Class

    ''' <summary>
    ''' Each string field starts as "" so a new link never holds Nothing there. Each Boolean starts
    ''' False, so a fresh link grants none of the Allow or Can permissions until they are set.
    ''' </summary>
    Public Class SiteStaffLink

        Public SiteCode As String = ""
        Public StaffCode As String = ""
        Public Email As String = ""
        Public IsEnabled As Boolean
        Public IsAdmin As Boolean
        Public IsStaff As Boolean
        ''' <summary>
        ''' Single precision, so a value such as 7.6 is stored only approximately; compare it with a
        ''' tolerance rather than for exact equality.
        ''' </summary>
        Public LengthofWorkDayForLeave As Single
        Public AllowRosterViewSingle As Boolean
        Public AllowRosterViewAll As Boolean
        Public AllowLeaveBooking As Boolean
        Public AllowAvailability As Boolean
        Public AllowStaffNotesToEmployer As Boolean
        Public AllowViewSales As Boolean
        Public AllowMobileClockin As Boolean
        Public CanApproveLeave As Boolean
    End Class



    Public Class ReportPayrollPayrunsResult
        ''' <summary>
        ''' Groups keyed by an _id that pairs payrun id with payment date; each group lists
        ''' per-staff amounts.
        ''' </summary>
        Public Items As New List(Of Result)
        Public Class Result
            Public _id As New Id
            Public Items As New List(Of Item)
        End Class
        Public Class Id
            Public PayrunId As Long
            Public PaymentDate As Date
        End Class
        Public Class Item
            Public StaffId As Long
            ''' <summary>
            ''' Payment and deduction are Long, while PAYGW and SuperCents below are Integer. Those
            ''' two therefore overflow past 2,147,483,647, where the Long fields would not.
            ''' </summary>
            Public PaymentCentsTimes1000 As Long
            Public DeductionCentsTimes1000 As Long
            Public PAYGW As Integer
            Public SuperCents As Integer
        End Class
    End Class

    Public Class ReportPayrollPayslipsResult
        Public Items As New List(Of Result)
        ''' <summary>
        ''' Each result pairs an id and payment date with the payslips for it; Payslips starts
        ''' empty, never Nothing.
        ''' </summary>
        Public Class Result
            Public _id As Long
            Public PaymentDate As Date
            Public Payslips As New List(Of Payslip)
        End Class
    End Class

    Private Class RosterWithExtras
        Public Roster As Roster
        Public Timesheet As Timesheet
        Public Staff As StaffList
        ''' <summary>
        ''' Starts as an empty list, while Roster, Timesheet and Staff start as Nothing until
        ''' assigned.
        ''' </summary>
        Public IsSubmitted As New List(Of Boolean)
    End Class
    Private Class RosterShiftsWithExtras
        Public RosterShifts As RosterShiftsList
        Public TimesheetShifts As TimesheetShiftsList
    End Class
    Private Class StaffWithExtras
        Public Staff As StaffList
        Public Departments As Departments
        Public StaffWithStates As StaffListWithStates
        Public PayGroups As PayGroups
    End Class
    Private Class StaffWithNotes
        Public Staff As StaffListItem
        Public Detail As StaffDetailListItem
        Public HRDetail As HRStaffListItem
        ''' <summary>
        ''' Notes starts as "" whereas the three record fields start as Nothing, so callers must
        ''' check those before use.
        ''' </summary>
        Public Notes As String = ""
    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class StaffSiteUsage
        Public Items As New List(Of Item)

        <Serializable()>
        <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class Item
            ''' <summary>
            ''' Site starts as "" and Dates as an empty list; StartDate is Date.MinValue until
            ''' assigned, since that is the default for Date.
            ''' </summary>
            Public Site As String = ""
            Public StartDate As Date
            Public Dates As New List(Of Date)
            Public IsPaysheet As Boolean
        End Class
    End Class

    Public Class FieldsNotSet
        Public Items As New List(Of Item)
        Public Class Item
            Public _id As Long
            ''' <summary>
            ''' Names collected for one _id. The list exists from construction, so an item with
            ''' nothing missing has an empty list, not Nothing.
            ''' </summary>
            Public missing As New List(Of String)
        End Class
    End Class
    Public Class FieldNotSetDetails
        ''' <summary>
        ''' Copies the three arguments into the public fields without checks, so a Nothing
        ''' collection or field name is kept as given.
        ''' </summary>
        Public Sub New(collection As FieldNotSetCollection, fieldName As String, type As FieldNotSetType)
            Me.Collection = collection
            Me.FieldName = fieldName
            Me.Type = type
        End Sub
        Public Collection As FieldNotSetCollection
        Public FieldName As String
        Public Type As FieldNotSetType
    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class UploadResponse
        ''' <summary>
        ''' Empty string rather than Nothing until a response value is assigned.
        ''' </summary>
        Public UploadId As String = ""
    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class FileList
        Public Files As New List(Of FileListItem)
    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class FileListItem
        Public Name As String = ""
    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Private Class HR_StaffDoc_Extra
        Public Name As String = ""
        Public Category As String = ""
        Public Comment As String = ""
        Public S3GUIDToReplace As String = ""
        Public OnboardingWFDetails As String = ""
    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class VersionDetails
        ''' <summary>
        ''' Version and DLLs are created with the object. Ver's four parts follow System.Version's
        ''' Major, Minor, Build and Revision and all start at 0.
        ''' </summary>
        Public Version As New Ver
        Public DLLs As New List(Of DLL)

        <Serializable()>
        <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class Ver
            Public Major As Integer
            Public Minor As Integer
            Public Build As Integer
            Public Revision As Integer
        End Class
        <Serializable()>
        <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Public Class DLL
            Public File As String = ""
            ''' <summary>
            ''' File name and checksum are plain text; nothing here computes or compares the
            ''' checksum.
            ''' </summary>
            Public Checksum As String = ""
        End Class
    End Class

    Private Class UserSettingsWithExtras
        Public UserSettings As UserSettings
        Public Mappings As Mappings
    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class HRCustomPlaceholderLibraryList
        ''' <summary>
        ''' SchemaItem's field constructor sets its APIChange flag from this attribute, so fields
        ''' marked like this are the ones that flag reports.
        ''' </summary>
        <APIChange()> Public Items As New APICustomMongoList(Of HRCustomPlaceholderLibrary)
    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class HRCustomPlaceholderLibrary
        Inherits APICustomMongoListMember(Of Long)

        <APIChange()> Public Name As String = ""
        ''' <summary>
        ''' Starts at -1 rather than the Long default of 0 on a new library.
        ''' </summary>
        <APIChange()> Public SiteGroupId As Long = -1
        <APIChange()> Public Items As New APIIDList(Of HRCustomPlaceholder)

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class HRCustomPlaceholder
        Inherits APIIDListMember

        <APIChange()> Public Name As String = ""
        <APIChange()> Public Type As HRCustomPlaceholderType
        <APIChange()> Public Value As String = ""
        ''' <summary>
        ''' Starts as an empty list, so a placeholder with no choices has zero Options rather than
        ''' Nothing.
        ''' </summary>
        <APIChange()> Public Options As New List(Of String)

    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class HRDocumentCategoryLibraryList
        <APIChange()> Public Items As New APICustomMongoList(Of HRDocumentCategoryLibrary)
    End Class

    <Serializable()>
    <System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class HRDocumentCategoryLibrary
        Inherits APICustomMongoListMember(Of Long)

        <APIChange()> Public Name As String = ""
        <APIChange()> Public Categories As New List(Of String)
        ''' <summary>
        ''' Starts at -1, as in the placeholder library, rather than 0.
        ''' </summary>
        <APIChange()> Public SiteGroupId As Long = -1

    End Class


    ''' <summary>
    ''' Ordered list of path and FieldInfo pairs. Add does not check for a repeated Path, so the
    ''' path lookups below return the first match.
    ''' </summary>
    Public Class clsSchema
        Implements ICollection(Of clsSchema.Item)

        Private mItems As List(Of Item) = New List(Of Item)

        Public Sub Add(item As Item) Implements System.Collections.Generic.ICollection(Of Item).Add
            mItems.Add(item)
        End Sub

        Public Sub Clear() Implements System.Collections.Generic.ICollection(Of Item).Clear
            mItems.Clear()
        End Sub

        ''' <summary>
        ''' Item does not override Equals, so this compares references. A new Item with the same
        ''' Path and FieldInfo is not found, and Remove below behaves the same way.
        ''' </summary>
        Public Overloads Function Contains(item As Item) As Boolean Implements System.Collections.Generic.ICollection(Of Item).Contains
            Return mItems.Contains(item)
        End Function

        ''' <summary>
        ''' Linear scan in insertion order, giving the same answer as IndexOf(Path) &gt;= 0. With
        ''' paths "A", "B", "A", IndexOf("A") returns 0, and Contains("C") returns False after three
        ''' comparisons.
        ''' </summary>
        Public Overloads Function Contains(Path As String) As Boolean
            For I = 0 To mItems.Count - 1
                If mItems(I).Path = Path Then Return True
            Next
            Return False
        End Function

        Public Sub CopyTo(array() As Item, arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of Item).CopyTo
            mItems.CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count As Integer Implements System.Collections.Generic.ICollection(Of Item).Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public Function IndexOf(Path As String) As Integer
            For I = 0 To mItems.Count - 1
                If mItems(I).Path = Path Then Return I
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Always False, so callers may freely Add, Remove and Clear.
        ''' </summary>
        Public ReadOnly Property IsReadOnly As Boolean Implements System.Collections.Generic.ICollection(Of Item).IsReadOnly
            Get
                Return False
            End Get
        End Property

        Public Function Remove(item As Item) As Boolean Implements System.Collections.Generic.ICollection(Of Item).Remove
            Return mItems.Remove(item)
        End Function

        ''' <summary>
        ''' Hands out the list's own enumerator, so changing the collection during a For Each throws
        ''' InvalidOperationException.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator(Of Item) Implements IEnumerable(Of Item).GetEnumerator
            Return mItems.GetEnumerator
        End Function

        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator
        End Function

        Public Class Item

            Public Path As String
            Public FieldInfo As FieldInfo

            Public Sub New(Path As String, FieldInfo As FieldInfo)
                Me.Path = Path
                Me.FieldInfo = FieldInfo
            End Sub

            Public Overrides Function ToString() As String
                ' Appends the FieldInfo text, its type and name. A Path "Staff.Name" on a String
                ' field named Name prints "Staff.Name {System.String Name}". Throws if FieldInfo
                ' is Nothing.
                Return Path & " {" & FieldInfo.ToString & "}"
            End Function

        End Class

    End Class

    ''' <summary>
    ''' Dictionary of SchemaItem by name. Roots are keyed by their type name and other items by
    ''' whatever key the caller passes.
    ''' </summary>
    Private Class clsSBSchema
        Implements IDictionary(Of String, clsSBSchema.SchemaItem)

        Private mItems As New Dictionary(Of String, clsSBSchema.SchemaItem)

        Public ReadOnly Property Keys As ICollection(Of String) Implements IDictionary(Of String, SchemaItem).Keys
            Get
                Return mItems.Keys
            End Get
        End Property

        Public ReadOnly Property Values As ICollection(Of SchemaItem) Implements IDictionary(Of String, SchemaItem).Values
            Get
                Return mItems.Values
            End Get
        End Property

        ''' <summary>
        ''' Keeps the first item for a key and silently ignores later ones, whereas Add below throws
        ''' ArgumentException on a repeated key; pick whichever matches whether a repeat is
        ''' expected.
        ''' </summary>
        Public Sub AddSchemaItem(key As String, item As SchemaItem)
            If Not mItems.ContainsKey(key) Then
                mItems.Add(key, item)
            End If
        End Sub

        Public Overloads Sub Add(key As String, item As SchemaItem) Implements IDictionary(Of String, SchemaItem).Add
            mItems.Add(key, item)
        End Sub
        Public Overloads Sub Add(item As System.Collections.Generic.KeyValuePair(Of String, SchemaItem)) Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of String, SchemaItem)).Add
            mItems.Add(item.Key, item.Value)
        End Sub
        ''' <summary>
        ''' Keys by Type.Name, the short name without namespace. Adding the same root twice, or two
        ''' types with the same short name, throws ArgumentException on the second. The SchemaItem
        ''' constructor may throw first, before anything is added.
        ''' </summary>
        Public Sub AddRoot(Of T)()
            Dim Si = New SchemaItem(GetType(T))
            mItems.Add(GetType(T).Name, Si)
        End Sub

        Public Sub Clear() Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of String, SchemaItem)).Clear
            mItems.Clear()
        End Sub

        Public Function ContainsKey(key As String) As Boolean Implements System.Collections.Generic.IDictionary(Of String, SchemaItem).ContainsKey
            Return mItems.ContainsKey(key)
        End Function

        Public ReadOnly Property Count As Integer Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of String, SchemaItem)).Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of String, SchemaItem)).IsReadOnly
            Get
                Return False
            End Get
        End Property

        Default Public Property Item(key As String) As SchemaItem Implements System.Collections.Generic.IDictionary(Of String, SchemaItem).Item
            Get
                Throw New NotImplementedException()
            End Get
            Set(value As SchemaItem)
                Throw New NotImplementedException()
            End Set
        End Property

        Public Overloads Function Remove(key As String) As Boolean Implements System.Collections.Generic.IDictionary(Of String, SchemaItem).Remove
            Return mItems.Remove(key)
        End Function

        Public Overloads Function Remove(item As System.Collections.Generic.KeyValuePair(Of String, SchemaItem)) As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of String, SchemaItem)).Remove
            ' Removes by key alone; the pair's value is not compared, so a pair with a different
            ' value still deletes the stored entry.
            Return mItems.Remove(item.Key)
        End Function

        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of System.Collections.Generic.KeyValuePair(Of String, SchemaItem)) Implements System.Collections.Generic.IEnumerable(Of System.Collections.Generic.KeyValuePair(Of String, SchemaItem)).GetEnumerator
            Return mItems.GetEnumerator
        End Function

        Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return mItems.GetEnumerator
        End Function

        Public Function TryGetValue(key As String, ByRef value As SchemaItem) As Boolean Implements System.Collections.Generic.IDictionary(Of String, SchemaItem).TryGetValue
            Return mItems.TryGetValue(key, value)
        End Function

        ''' <summary>
        ''' Same lookup as TryGetValue, but an absent key yields Nothing instead of False, so
        ''' callers must test the result for Nothing.
        ''' </summary>
        Public Function GetSchema(key As String) As SchemaItem
            Dim Result As SchemaItem = Nothing
            If mItems.TryGetValue(key, Result) Then
                Return Result
            Else
                Return Nothing
            End If
        End Function

        Public Function Contains(item As System.Collections.Generic.KeyValuePair(Of String, SchemaItem)) As Boolean Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of String, SchemaItem)).Contains
            Return mItems.Contains(item)
        End Function

        Public Sub CopyTo(array() As System.Collections.Generic.KeyValuePair(Of String, SchemaItem), arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of System.Collections.Generic.KeyValuePair(Of String, SchemaItem)).CopyTo
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Describes a dictionary-style field: its key type, value type and, when the value is a
        ''' collection, the value's item type. Each Create method passes one stored TypeCode and
        ''' ConstructorInfo pair to modExtensions.Create, so that pair must be filled in before the
        ''' call.
        ''' </summary>
        Public Class APIDictionaryList

            Public APIMaintainOrder As Boolean
            Public APIMaintainKeysDespiteDefaultValues As Boolean

            Public KeyName As String
            Public KeyType As Type
            Public KeyTypeCode As TypeCode
            Public KeyConstructor As ConstructorInfo

            Public ValueType As Type
            Public ValueTypeCode As TypeCode
            Public ValueTypeIsCollection As Boolean
            Public ValueConstructor As ConstructorInfo

            Public ValueItemType As Type
            Public ValueItemTypeCode As TypeCode
            Public ValueItemConstructor As ConstructorInfo

            Public Function CreateKey() As Object
                Return modExtensions.Create(KeyTypeCode, KeyConstructor)
            End Function

            Public Function CreateValue() As Object
                Return modExtensions.Create(ValueTypeCode, ValueConstructor)
            End Function

            Public Function CreateValueItem() As Object
                Return modExtensions.Create(ValueItemTypeCode, ValueItemConstructor)
            End Function

        End Class

        ''' <summary>
        ''' Reaches two private Long counters by reflection: mlNextAPI_ID on the list and mlAPI_ID
        ''' on each item. Their get and set delegates are compiled once in the constructor.
        ''' </summary>
        Public Class APIIDList

            Public APIUniqueOrBlank As String = ""
            Public ItemType As Type

            Public ItemTypeCode As TypeCode
            Public ItemConstructor As ConstructorInfo
            Private NextAPIIDField As FieldInfo
            Private ItemAPIIDField As FieldInfo

            Private mNextSetter As Action(Of Object, Object)
            Private mNextGetter As Func(Of Object, Object)

            Private mSetter As Action(Of Object, Object)
            Private mGetter As Func(Of Object, Object)

            ''' <summary>
            ''' Builds the lambda (obj, val) =&gt; CType(obj, type).field = CType(val, fieldType)
            ''' and compiles it, so each later set is a delegate call rather than a reflection call.
            ''' The value conversion unboxes to the exact field type, so a boxed Integer passed for
            ''' a Long field throws InvalidCastException.
            ''' </summary>
            Private Function CompileFieldSetter(type As Type, fieldInfo As FieldInfo) As Action(Of Object, Object)
                Dim instance = Expression.Parameter(GetType(Object))
                Dim value = Expression.Parameter(GetType(Object))
                Return Expression.Lambda(Of Action(Of Object, Object)) _
                (
                    Expression.Assign _
                    (
                        Expression.Field _
                        (
                            Expression.Convert(instance, type), fieldInfo
                        ),
                        Expression.Convert(value, fieldInfo.FieldType)
                    ),
                    instance, value
                ).Compile()
            End Function
            ''' <summary>
            ''' Getter counterpart of the setter above; value-type field contents come back boxed as
            ''' Object.
            ''' </summary>
            Private Function CompileFieldGetter(type As Type, fieldInfo As FieldInfo) As Func(Of Object, Object)
                Dim instance = Expression.Parameter(GetType(Object))
                Return Expression.Lambda(Of Func(Of Object, Object)) _
                (
                    Expression.Convert _
                    (
                        Expression.Field _
                        (
                            Expression.Convert(instance, type), fieldInfo
                        ),
                        GetType(Object)
                    ),
                    instance
                ).Compile()
            End Function

            ''' <summary>
            ''' Preconditions: the field's type must be generic, with the item type as its first
            ''' type argument. The direct base of that type must declare mlNextAPI_ID, and the item
            ''' type's direct base must declare mlAPI_ID, as non-public instance fields. Otherwise
            ''' GetField returns Nothing and the following DeclaringType access throws
            ''' NullReferenceException.
            ''' </summary>
            Public Sub New(Field As FieldInfo)
                NextAPIIDField = Field.FieldType.BaseType.GetField("mlNextAPI_ID", BindingFlags.NonPublic Or BindingFlags.Instance)
                ItemType = Field.FieldType.GetGenericArguments()(0)
                mNextSetter = CompileFieldSetter(NextAPIIDField.DeclaringType, NextAPIIDField)
                mNextGetter = CompileFieldGetter(NextAPIIDField.DeclaringType, NextAPIIDField)
                ItemAPIIDField = ItemType.BaseType.GetField("mlAPI_ID", BindingFlags.NonPublic Or BindingFlags.Instance)
                mSetter = CompileFieldSetter(ItemAPIIDField.DeclaringType, ItemAPIIDField)
                mGetter = CompileFieldGetter(ItemAPIIDField.DeclaringType, ItemAPIIDField)
            End Sub

            ''' <summary>
            ''' value is a Long, so it arrives boxed as Long and matches the compiled conversion for
            ''' a Long field. The delegate writes into the object obj refers to and does not replace
            ''' obj itself.
            ''' </summary>
            Public Sub SetNextAPIID(ByRef obj As Object, value As Long)
                mNextSetter(obj, value)
            End Sub
            Public Function GetNextAPIID(obj As Object) As Object
                Return mNextGetter(obj)
            End Function


            Public Sub SetAPIID(ByRef obj As Object, value As Long)
                mSetter(obj, value)
            End Sub
            Public Function GetAPIID(obj As Object) As Object
                Return mGetter(obj)
            End Function

            ''' <summary>
            ''' ItemTypeCode and ItemConstructor are not set by the constructor, so they must be
            ''' assigned before this is called.
            ''' </summary>
            Public Function CreateItem() As Object
                Return modExtensions.Create(ItemTypeCode, ItemConstructor)
            End Function

        End Class

        Public Class Array

            Public Constructor As ConstructorInfo
            Public ItemType As Type

            Public ItemTypeCode As TypeCode
            Public ItemConstructor As ConstructorInfo

            ''' <summary>
            ''' Constructor is expected to be an array type's Int32 constructor, which yields an
            ''' array of that length with default elements. For Long(), Create(3) returns three
            ''' zeros.
            ''' </summary>
            Public Function Create(Length As Integer) As Object
                Return Constructor.Invoke(New Object() {Length})
            End Function

            Public Function CreateItem() As Object
                Return modExtensions.Create(ItemTypeCode, ItemConstructor)
            End Function

        End Class

        Public Class Collection

            Public Constructor As ConstructorInfo
            Public ItemType As Type

            Public ItemTypeCode As TypeCode
            Public ItemConstructor As ConstructorInfo
            Public ItemClassName As String = ""

            ''' <summary>
            ''' Invokes Constructor with no arguments, so it must be a parameterless constructor of
            ''' the collection type.
            ''' </summary>
            Public Function Create() As Object
                Return Constructor.Invoke(New Object() {})
            End Function

            Public Function CreateItem() As Object
                Return modExtensions.Create(ItemTypeCode, ItemConstructor)
            End Function

        End Class

        ''' <summary>
        ''' Describes either a root type, built with the Type constructor, or one field, built with
        ''' the FieldInfo constructor. Create, SetValue, GetValue, FieldName and ToString each
        ''' branch on APIType.Root to tell the two apart.
        ''' </summary>
        Public Class SchemaItem

            Public ReadOnly Property FieldName As String
                Get
                    ' A root uses its type's short name, which matches the key AddRoot stores; a
                    ' field uses its own field name.
                    If APIType = APIType.Root Then Return RootType.Name Else Return FieldInfo.Name
                End Get
            End Property
            Public APIChange As Boolean
            Public APIForceInclude As Boolean
            Public Fields As New List(Of String)
            Public FieldInfo As FieldInfo
            Public FieldTypeCode As TypeCode
            Public Constructor As ConstructorInfo
            Public APIType As APIType
            Public APIDictionaryList As New APIDictionaryList
            Public APIIDList As APIIDList
            Public Array As New Array
            Public Collection As New Collection
            Public IsCollection As Boolean
            Private mSetter As Action(Of Object, Object)
            Private mGetter As Func(Of Object, Object)
            Private RootType As Type
            Public RootTypeCode As TypeCode

            ''' <summary>
            ''' Picks the root's or the field's type code. Constructor is set only for Object-coded
            ''' types, so other types rely on modExtensions.Create handling the type code alone.
            ''' </summary>
            Public Function Create() As Object
                If APIType = APIType.Root Then
                    Return modExtensions.Create(RootTypeCode, Constructor)
                Else
                    Return modExtensions.Create(FieldTypeCode, Constructor)
                End If
            End Function

            Private Function CompileFieldSetter(type As Type, fieldInfo As FieldInfo) As Action(Of Object, Object)
                Dim instance = Expression.Parameter(GetType(Object))
                Dim value = Expression.Parameter(GetType(Object))
                Return Expression.Lambda(Of Action(Of Object, Object)) _
                (
                    Expression.Assign _
                    (
                        Expression.Field _
                        (
                            Expression.Convert(instance, type), fieldInfo
                        ),
                        Expression.Convert(value, fieldInfo.FieldType)
                    ),
                    instance, value
                ).Compile()
            End Function
            Private Function CompileFieldGetter(type As Type, fieldInfo As FieldInfo) As Func(Of Object, Object)
                Dim instance = Expression.Parameter(GetType(Object))
                Return Expression.Lambda(Of Func(Of Object, Object)) _
                (
                    Expression.Convert _
                    (
                        Expression.Field _
                        (
                            Expression.Convert(instance, type), fieldInfo
                        ),
                        GetType(Object)
                    ),
                    instance
                ).Compile()
            End Function

            ''' <summary>
            ''' Type.GetTypeCode returns Object for classes, String for String and Int32 for
            ''' Integer. Only the Object case needs a constructor, and a missing parameterless one
            ''' fails here at schema-build time.
            ''' </summary>
            Public Sub New(Type As Type)
                APIType = APIType.Root
                RootType = Type
                RootTypeCode = System.Type.GetTypeCode(RootType)
                If RootTypeCode = TypeCode.Object Then
                    Constructor = RootType.GetConstructor(System.Type.EmptyTypes)
                    If Constructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & RootType.Name & "' as it does not have a parameterless constructor.")
                End If
            End Sub

            Public Sub New(FieldInfo As System.Reflection.FieldInfo, FieldTypeCode As TypeCode)
                ' Each flag needs exactly one instance of the attribute on the field; a Count
                ' other than 1 leaves the flag False.
                APIChange = FieldInfo.GetCustomAttributes(GetType(APIChangeAttribute), False).Count = 1
                APIForceInclude = FieldInfo.GetCustomAttributes(GetType(APIForceIncludeAttribute), False).Count = 1
                Me.FieldInfo = FieldInfo
                Me.FieldTypeCode = FieldTypeCode
                ' A ReadOnly field cannot be the target of a compiled Expression.Assign, so no
                ' setter is built for it. SetValue then writes through FieldInfo.SetValue, which
                ' reflection allows on such fields.
                If Not FieldInfo.IsInitOnly Then mSetter = CompileFieldSetter(FieldInfo.DeclaringType, FieldInfo)
                mGetter = CompileFieldGetter(FieldInfo.DeclaringType, FieldInfo)
                ' Arrays are built by length through the Array helper, and value types need no
                ' constructor. So only non-array reference types with TypeCode.Object must have a
                ' parameterless constructor: List(Of String) passes, and String, being
                ' TypeCode.String, is skipped.
                If FieldTypeCode = TypeCode.Object AndAlso Not FieldInfo.FieldType.IsArray AndAlso Not FieldInfo.FieldType.IsValueType Then
                    Constructor = FieldInfo.FieldType.GetConstructor(System.Type.EmptyTypes)
                    If Constructor Is Nothing Then Throw New Exception("Unable to deserialise class '" & FieldInfo.FieldType.Name & "' as it does not have a parameterless constructor.")
                End If
            End Sub

            Public Sub SetValue(ByRef obj As Object, value As Object)

                If APIType = APIType.Root Then
                    ' A root value replaces the caller's whole object through ByRef, with no
                    ' conversion.
                    obj = value

                ElseIf FieldInfo.IsInitOnly Then
                    FieldInfo.SetValue(obj, value)

                ElseIf FieldInfo.FieldType.IsValueType Then
                    ' If obj is a boxed struct, FieldInfo.SetValue writes into that box. obj is
                    ' then pointed back at the box so the caller gets the updated struct.
                    ' An enum field takes its value converted to the enum type, whatever integral
                    ' type the value was boxed as.
                    If FieldInfo.FieldType.IsEnum Then value = [Enum].ToObject(FieldInfo.FieldType, Convert.ToInt64(value))
                    Dim vt = TryCast(obj, ValueType)
                    If vt Is Nothing Then
                        mSetter(obj, value)
                    Else
                        FieldInfo.SetValue(vt, value)
                        obj = vt
                    End If

                ElseIf FieldInfo.FieldType.IsEnum Then
                    mSetter(obj, Convert.ToInt32(value))

                Else
                    ' Convert.ChangeType returns a value already of the field type unchanged and
                    ' keeps Nothing as Nothing. It converts IConvertible values, so Long 5 into a
                    ' String field stores "5"; anything else throws InvalidCastException.
                    mSetter(obj, Convert.ChangeType(value, FieldInfo.FieldType))

                End If

            End Sub

            ''' <summary>
            ''' Only field items compile a getter; for a root item mGetter is Nothing, so call this
            ''' on field items only.
            ''' </summary>
            Public Function GetValue(obj As Object) As Object
                Return mGetter(obj)
            End Function

            Public Overrides Function ToString() As String
                ' Gives the root type or FieldInfo text, for inspecting items while debugging.
                If APIType = APIType.Root Then Return RootType.ToString
                Return FieldInfo.ToString
            End Function

        End Class

        Public Enum APIType
            ''' <summary>
            ''' First member, so it is the default 0 value. The field constructor never sets
            ''' APIType, so field items stay UNKNOWN until assigned.
            ''' </summary>
            UNKNOWN
            Root
            APIIDList
            APIDictionaryList
        End Enum

    End Class

End Class

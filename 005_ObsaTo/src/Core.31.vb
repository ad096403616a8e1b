Option Strict Off
Imports Newtonsoft.Json
Imports System.IO
Imports System.Web
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Security
Imports Newtonsoft.Json.Serialization
Imports System.Text.Encoding

Partial Public Class Core

#Region "Core"

    Private msFlareAPIKey As String = ""
    Private msFlareAPIKeySiteCode As String = ""
    Private msAPIKey As String = ""
    Private msAPISecret As String = ""
    Private miMillisecsBetweenQueries As Integer = 0
    ''' <summary>
    ''' This is a placeholder; both Init overloads overwrite it from MillisecsBetweenQueries.
    ''' </summary>
    Private mtLastAccess As DateTime = Now.AddMinutes(-1)
    Private mbUseTokens As Boolean = False
    Private msSessionToken As String = ""
    Private msRefreshToken As String = ""
    Private mtTokenExpiresAt As DateTime = Now
    Private msMFAToken As String = ""
    Private mtMFATokenExpiresAt As DateTime = Now
    Private msEmail As String = ""
    Private msMasqueradeAsEmail As String = ""
    Private msPassthroughIPFromWebServer As String = ""

    ''' <summary>
    ''' Neither Init sets this. It stays END_USER until RerouteToDatabase is called, whichever
    ''' constructor was used.
    ''' </summary>
    Private mUserType As ObsaTo.Core.UserType = UserType.END_USER

    Public UseHTTP As Boolean = False ' Causes HTTP protocol to be used in place of SSL (HTTPS), for testing purposes

    Private mbDebugging As Boolean = False

    Private mbDoNotChangeDataOnServer As Boolean = False

    ''' <summary>
    ''' The Lox constructors overwrite this and API_VERSION before Init runs. Init never touches
    ''' them, so callers may also reassign them after construction.
    ''' </summary>
    Public ROUTING_SERVER As String = "api-route.payroll.example"
    Public API_VERSION As String = "2.1"

    ''' <summary>
    ''' Causes the Core class to show a debugging window on the screen
    ''' </summary>
    Public Sub ShowDebugWindow()

        mbDebugging = True
        ' A closed form is disposed and cannot be shown again, so a new one is created whenever
        ' the old one is missing or disposed.
        If mfrmDebug Is Nothing OrElse mfrmDebug.IsDisposed Then mfrmDebug = New frmDebug
        mfrmDebug.Show()

    End Sub

    ''' <summary>
    ''' Causes the Core class to close the debugging window on the screen (if one is present)
    ''' </summary>
    Public Sub CloseDebugWindow()

        ' Debugging is switched off even when there is no window to close.
        mbDebugging = False
        If Not mfrmDebug Is Nothing Then
            ' If the user has already closed the window, the disposed reference is left in place.
            ' ShowDebugWindow replaces it on the next call.
            If Not mfrmDebug.IsDisposed Then
                mfrmDebug.Close()
                mfrmDebug = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' This value is set when the Core Class is instantiated, and is used to masquerade the user's IP address.
    ''' The value entered in the constructor will only ever apply to users of type API_ADMIN, so if you don't 
    ''' want end users to be able to determine their IP address for logging purposes (which seems a little 
    ''' excessive to me), then do not populate this field with anything beyond a zero-length string ("").
    ''' </summary>
    Public ReadOnly Property PassThroughIPFromWebServer As String
        Get
            ' Returns the value given to the constructor. Both Init overloads store it unchanged,
            ' including an empty string.
            Return msPassthroughIPFromWebServer
        End Get
    End Property

    ''' <summary>
    ''' Creates a Core Class instance.
    ''' </summary>
    ''' <param name="APIKey">The Bridato-issued API Key to associate this instance with (found on the MY APPLICATIONS page once logged in)</param>
    ''' <param name="APISecret">The Bridato-issued API Secret to associate this instance with (found on the MY APPLICATIONS page once logged in)</param>
    ''' <param name="MillisecsBetweenQueries">Defines the number of milliseconds to reside between API Queries, in order to avoid clogging the Bridato servers. A value of 1000  is recommended.</param>
    ''' <param name="DoNotChangeDataOnServer">Set to TRUE if you do not want data to be adjusted on the Bridato servers in any way. Useful for testing purposes. (Test data will be ignored on a live account, but this will prevent data from being loaded and saved to the server, regardless of the account type.)</param>
    ''' <param name="PassThroughIPFromWebServer">This value, if passed a non zero-length string, will force the IP of the end user to be the IP address provided when connecting to the server. Note: This will not persist throughout sessions. It is intended to be used when making new calls to the Core class which can pass along the writer's IP address. This will only ever be honored by API calls if they come from a connection which has been flagged as an RTO (Registered Training Organisation) and are able to pass along the end user's originating IP address. In all other contexts, this value will be ignored.</param>
    ''' <remarks>This constructor is designed to be used Apps, ie 3rd party software designed to 'talk to' Bridato.</remarks>
    Public Sub New(
                    ByVal APIKey As String,
                    ByVal APISecret As String,
                    ByVal MillisecsBetweenQueries As Integer,
                    Optional ByVal DoNotChangeDataOnServer As Boolean = False,
                    Optional ByVal PassThroughIPFromWebServer As String = ""
                  )

        Init(APIKey, APISecret, MillisecsBetweenQueries, DoNotChangeDataOnServer, PassThroughIPFromWebServer)

    End Sub

    ''' <summary>
    ''' Creates a Core Class instance.
    ''' </summary>
    ''' <param name="Lox">If set to TRUE, this will override the ROUTING_SERVER and point it at Lox (instead of Bridato)</param>
    ''' <param name="APIKey">The Bridato-issued API Key to associate this instance with (found on the MY APPLICATIONS page once logged in)</param>
    ''' <param name="APISecret">The Bridato-issued API Secret to associate this instance with (found on the MY APPLICATIONS page once logged in)</param>
    ''' <param name="MillisecsBetweenQueries">Defines the number of milliseconds to reside between API Queries, in order to avoid clogging the Bridato servers. A value of 1000  is recommended.</param>
    ''' <param name="DoNotChangeDataOnServer">Set to TRUE if you do not want data to be adjusted on the Bridato servers in any way. Useful for testing purposes. (Test data will be ignored on a live account, but this will prevent data from being loaded and saved to the server, regardless of the account type.)</param>
    ''' <param name="PassThroughIPFromWebServer">This value, if passed a non zero-length string, will force the IP of the end user to be the IP address provided when connecting to the server. Note: This will not persist throughout sessions. It is intended to be used when making new calls to the Core class which can pass along the writer's IP address. This will only ever be honored by API calls if they come from a connection which has been flagged as an RTO (Registered Training Organisation) and are able to pass along the end user's originating IP address. In all other contexts, this value will be ignored.</param>
    ''' <remarks>This constructor is designed to be used Apps, ie 3rd party software designed to 'talk to' Bridato.</remarks>
    Public Sub New(
                    ByVal Lox As Boolean,
                    ByVal APIKey As String,
                    ByVal APISecret As String,
                    ByVal MillisecsBetweenQueries As Integer,
                    Optional ByVal DoNotChangeDataOnServer As Boolean = False,
                    Optional ByVal PassThroughIPFromWebServer As String = ""
                  )
        ' The override is applied before Init, so both settings are in place before any
        ' credentials are stored.
        If Lox Then
            ROUTING_SERVER = "api.timeclock.example"
            API_VERSION = "1.0"
        End If
        Init(APIKey, APISecret, MillisecsBetweenQueries, DoNotChangeDataOnServer, PassThroughIPFromWebServer)

    End Sub

    ''' <summary>
    ''' Creates a Core Class instance.
    ''' </summary>
    ''' <param name="Email">The End-User Email Address associated with this instance</param>
    ''' <param name="Password">The End-User Password used for the provided Email Address (only stays in memory in an encrypted form once passed)</param>
    ''' <param name="MillisecsBetweenQueries">Defines the number of milliseconds to reside between API Queries, in order to avoid clogging the Bridato servers. A value of 1000  is recommended.</param>
    ''' <param name="DoNotChangeDataOnServer">Set to TRUE if you do not want data to be adjusted on the Bridato servers in any way. Useful for testing purposes. (Test data will be ignored on a live account, but this will prevent data from being loaded and saved to the server, regardless of the account type.)</param>
    ''' <param name="MasqueradeAsEmail">If this is a non-blank string, then all calls will be made as if the end user were this account. It is assumed that this account is in the same group of accounts.</param>
    ''' <param name="PassThroughIPFromWebServer">This value, if passed a non zero-length string, will force the IP of the end user to be the IP address provided when connecting to the server. Note: This will not persist throughout sessions. It is intended to be used when making new calls to the Core class which can pass along the writer's IP address. This will only ever be honored by API calls if they come from a connection which has been flagged as an RTO (Registered Training Organisation) and are able to pass along the end user's originating IP address. In all other contexts, this value will be ignored.</param>
    ''' <remarks>This constructor is designed to be used in websites and User Applications, ie when you know the End User's Email Address and Password.</remarks>
    Public Sub New(
                    ByVal Email As String,
                    ByVal Password As SecureString,
                    ByVal MillisecsBetweenQueries As Integer,
                    Optional ByVal DoNotChangeDataOnServer As Boolean = False,
                    Optional ByVal MasqueradeAsEmail As String = "",
                    Optional ByVal PassThroughIPFromWebServer As String = "")

        Init(Email, Password, MillisecsBetweenQueries, DoNotChangeDataOnServer, MasqueradeAsEmail, PassThroughIPFromWebServer)

    End Sub

    ''' <summary>
    ''' Creates a Core Class instance.
    ''' </summary>
    ''' <param name="Lox">If set to TRUE, this will override the ROUTING_SERVER and point it at Lox (instead of Bridato)</param>
    ''' <param name="Email">The End-User Email Address associated with this instance</param>
    ''' <param name="Password">The End-User Password used for the provided Email Address (only stays in memory in an encrypted form once passed)</param>
    ''' <param name="MillisecsBetweenQueries">Defines the number of milliseconds to reside between API Queries, in order to avoid clogging the Bridato servers. A value of 1000  is recommended.</param>
    ''' <param name="DoNotChangeDataOnServer">Set to TRUE if you do not want data to be adjusted on the Bridato servers in any way. Useful for testing purposes. (Test data will be ignored on a live account, but this will prevent data from being loaded and saved to the server, regardless of the account type.)</param>
    ''' <param name="MasqueradeAsEmail">If this is a non-blank string, then all calls will be made as if the end user were this account. It is assumed that this account is in the same group of accounts.</param>
    ''' <param name="PassThroughIPFromWebServer">This value, if passed a non zero-length string, will force the IP of the end user to be the IP address provided when connecting to the server. Note: This will not persist throughout sessions. It is intended to be used when making new calls to the Core class which can pass along the writer's IP address. This will only ever be honored by API calls if they come from a connection which has been flagged as an RTO (Registered Training Organisation) and are able to pass along the end user's originating IP address. In all other contexts, this value will be ignored.</param>
    ''' <remarks>This constructor is designed to be used in websites and User Applications, ie when you know the End User's Email Address and Password.</remarks>
    Public Sub New(
                    ByVal Lox As Boolean,
                    ByVal Email As String,
                    ByVal Password As SecureString,
                    ByVal MillisecsBetweenQueries As Integer,
                    Optional ByVal DoNotChangeDataOnServer As Boolean = False,
                    Optional ByVal MasqueradeAsEmail As String = "",
                    Optional ByVal PassThroughIPFromWebServer As String = ""
                  )
        If Lox Then
            ROUTING_SERVER = "api.timeclock.example"
            API_VERSION = "1.0"
        End If
        Init(Email, Password, MillisecsBetweenQueries, DoNotChangeDataOnServer, MasqueradeAsEmail, PassThroughIPFromWebServer)

    End Sub


    ''' <summary>
    ''' This function allows you to change where the queries are routed to. If you constructed the Core class with an APIKey/APISecret combination, then the query goes to a different place than if you constructed the Core class with an Email Address/Password combination.
    ''' This function forces it to route to the Database every time if you call it with the parameter of "API_USER", and forces it to route to the API server if you call it with the parameter of "END_USER".
    ''' The default state is to route based upon whether you used an APIKey/APISecret combination or an Email Address/Password Combination, as shown above.
    ''' </summary>
    Public Sub RerouteToDatabase(ByVal UserType As ObsaTo.Core.UserType)
        ' This only stores the value. It affects calls made afterwards and can be called again at
        ' any time to switch back.
        mUserType = UserType
    End Sub


    ''' <summary>
    ''' Core Init Method. Use the appropriate constructor to call this method.
    ''' </summary>
    ''' <param name="APIKey">The Bridato-issued API Key to associate this instance with (found on the MY APPLICATIONS page once logged in)</param>
    ''' <param name="APISecret">The Bridato-issued API Secret to associate this instance with (found on the MY APPLICATIONS page once logged in)</param>
    ''' <param name="MillisecsBetweenQueries">Defines the number of milliseconds to reside between API Queries, in order to avoid clogging the Bridato servers. A value of 1000  is recommended.</param>
    ''' <param name="DoNotChangeDataOnServer">Set to TRUE if you do not want data to be adjusted on the Bridato servers in any way. Useful for testing purposes. (Test data will be ignored on a live account, but this will prevent data from being loaded and saved to the server, regardless of the account type.)</param>
    ''' <param name="PassThroughIPFromWebServer">This value, if passed a non zero-length string, will force the IP of the end user to be the IP address provided when connecting to the server. Note: This will not persist throughout sessions. It is intended to be used when making new calls to the Core class which can pass along the writer's IP address. This will only ever be honored by API calls if they come from a connection which has been flagged as an RTO (Registered Training Organisation) and are able to pass along the end user's originating IP address. In all other contexts, this value will be ignored.</param>
    ''' <remarks>This is used to setup for making calls as an Application (where only APIKey/APISecret tokens are used).</remarks>
    Private Sub Init(
                      ByVal APIKey As String,
                      ByVal APISecret As String,
                      ByVal MillisecsBetweenQueries As Integer,
                      ByVal DoNotChangeDataOnServer As Boolean,
                      ByVal PassthroughIPFromWebServer As String
                    )


        mbUseTokens = False
        msAPIKey = APIKey
        msAPISecret = APISecret
        msEmail = ""
        ' The password is replaced with an empty SecureString rather than Nothing, so msPassword
        ' is never Nothing after this Init.
        msPassword = New SecureString
        miMillisecsBetweenQueries = MillisecsBetweenQueries
        ' With MillisecsBetweenQueries = 1000, the last access is placed 1001 ms before now. A
        ' negative value places it in the future instead. Integer.MinValue overflows on negation
        ' and throws.
        mtLastAccess = Now.AddMilliseconds(-MillisecsBetweenQueries - 1) ' Make sure the last access is before the present moment by at least MillisecsBetweenQueries + 1, to ensure we can make a query on first call
        mbDoNotChangeDataOnServer = DoNotChangeDataOnServer
        ' Masquerading is always cleared in API-key mode, because these constructors take no
        ' masquerade address.
        msMasqueradeAsEmail = ""
        msPassthroughIPFromWebServer = PassthroughIPFromWebServer

    End Sub

    ''' <summary>
    ''' Core Init Method. Use the appropriate constructor to call this method.
    ''' </summary>
    ''' <param name="Email">The End-User Email Address associated with this instance</param>
    ''' <param name="Password">The End-User Password used for the provided Email Address (only stays in memory in an encrypted form once passed)</param>
    ''' <param name="MillisecsBetweenQueries">Defines the number of milliseconds to reside between API Queries, in order to avoid clogging the Bridato servers. A value of 1000  is recommended.</param>
    ''' <param name="DoNotChangeDataOnServer">Set to TRUE if you do not want data to be adjusted on the Bridato servers in any way. Useful for testing purposes. (Test data will be ignored on a live account, but this will prevent data from being loaded and saved to the server, regardless of the account type.)</param>
    ''' <param name="MasqueradeAsEmail">If this is a non-blank string, then all calls will be made as if the end user were this account. It is assumed that this account is in the same group of accounts.</param>
    ''' <param name="PassThroughIPFromWebServer">This value, if passed a non zero-length string, will force the IP of the end user to be the IP address provided when connecting to the server. Note: This will not persist throughout sessions. It is intended to be used when making new calls to the Core class which can pass along the writer's IP address. This will only ever be honored by API calls if they come from a connection which has been flagged as an RTO (Registered Training Organisation) and are able to pass along the end user's originating IP address. In all other contexts, this value will be ignored.</param>
    ''' <remarks>This is used to setup for making calls as an End User (where Email/Password are used to create tokens).</remarks>
    Private Sub Init(
                      ByVal Email As String,
                      ByVal Password As SecureString,
                      ByVal MillisecsBetweenQueries As Integer,
                      ByVal DoNotChangeDataOnServer As Boolean,
                      ByVal MasqueradeAsEmail As String,
                      ByVal PassthroughIPFromWebServer As String
                    )

        ' Switching modes clears the other mode's credentials, so key/secret and email/password
        ' are never both set by Init.
        mbUseTokens = True
        msAPIKey = ""
        msAPISecret = ""
        msEmail = Email
        ' The caller's SecureString instance is kept by reference, not copied. Disposing or
        ' changing it afterwards affects this instance.
        msPassword = Password
        miMillisecsBetweenQueries = MillisecsBetweenQueries
        ' Same reasoning as the API-key Init. With 1000 the last access lands 1001 ms in the past.
        mtLastAccess = Now.AddMilliseconds(-MillisecsBetweenQueries - 1) ' Make sure the last access is before the present moment by at least MillisecsBetweenQueries + 1, to ensure we can make a query on first call
        mbDoNotChangeDataOnServer = DoNotChangeDataOnServer
        msMasqueradeAsEmail = MasqueradeAsEmail
        msPassthroughIPFromWebServer = PassthroughIPFromWebServer

    End Sub


#End Region

#Region "JSON Diffing"

    ''' <summary>
    ''' Appends one JSON array element per item of NewValue to sb and reports through outChanged
    ''' whether anything differs. OldValue and NewValue must each be Nothing or an ICollection. Any
    ''' other type makes TryCast return Nothing, and the Count call then throws.
    ''' </summary>
    Private Sub ProcessJSONCollection_Intern(ByRef sb As StringBuilder,
                                             ByVal Schema As clsSBSchema,
                                             ByVal SchemaItem As clsSBSchema.SchemaItem,
                                             ByVal Path As String,
                                             ByVal OldValue As Object,
                                             ByVal NewValue As Object,
                                             ByVal ForceIncludeValuesRegardlessOfChange As Boolean,
                                             ByRef outChanged As Boolean)

        Dim ItemSchema As clsSBSchema.SchemaItem = Nothing
        If SchemaItem.Collection.ItemTypeCode = TypeCode.Object Then
            ItemSchema = Schema.GetSchema(Path & "\" & SchemaItem.Collection.ItemType.Name)
        End If

        Dim iOldCount As Integer = If(OldValue Is Nothing, 0, TryCast(OldValue, ICollection).Count)
        Dim iNewCount As Integer = If(NewValue Is Nothing, 0, TryCast(NewValue, ICollection).Count)

        ' When both collections are empty, nothing is appended and outChanged keeps whatever value
        ' the caller passed in.
        If iOldCount <> 0 OrElse iNewCount <> 0 Then
            ' The element type comes from the first old element, or from the first new element
            ' when the old list is empty, and it is applied to every item. A first element of
            ' Nothing throws on GetType.
            Dim typ As Type = TryCast(If(iOldCount = 0, NewValue, OldValue), ICollection).Cast(Of Object).ElementAtOrDefault(0).GetType
            Dim tc As TypeCode = Type.GetTypeCode(typ)

            ' A count difference alone marks the collection changed. Only the new items are
            ' emitted. With 3 old items and 2 new, two elements are written and the third simply
            ' disappears from the output.
            outChanged = Not (iNewCount = iOldCount)

            For i As Integer = 0 To iNewCount - 1
                If tc = TypeCode.Object Then
                    Dim bCustomMongo As Boolean = False
                    ' Items are paired by position, not by any ID. Sorting or inserting in the
                    ' middle therefore compares each item with whatever used to sit at that index.
                    Dim objOld As Object = If(i < iOldCount, TryCast(OldValue, ICollection).Cast(Of Object).ElementAtOrDefault(i), Nothing)
                    If objOld Is Nothing Then
                        ' An item past the old count has no counterpart, so it is diffed against a
                        ' fresh instance of the element type. That type needs a public
                        ' parameterless constructor.
                        objOld = Activator.CreateInstance(typ)
                    End If

                    ' Only the direct base type is checked. A class that reaches
                    ' APICustomMongoListMember(Of ) through an intermediate class is not treated
                    ' as a custom member.
                    If objOld.GetType.BaseType IsNot Nothing AndAlso objOld.GetType.BaseType.IsGenericType AndAlso objOld.GetType.BaseType.GetGenericTypeDefinition = GetType(APICustomMongoListMember(Of )) Then
                        bCustomMongo = True
                    End If

                    Dim sbItem As New StringBuilder
                    ' For custom members, the base-class fields, including the private _id, are
                    ' diffed first. They therefore precede the item's own fields inside its
                    ' braces.
                    If bCustomMongo AndAlso typ.BaseType IsNot Nothing AndAlso typ.BaseType.Name <> "Object" Then
                        GetBaseClassDiff(sbItem, Schema, SchemaItem, Path, typ.BaseType, objOld, TryCast(NewValue, ICollection).Cast(Of Object).ElementAtOrDefault(i))
                    End If

                    ' Without a schema for the item type, the collection's own schema item and
                    ' path are reused for each element.
                    If ItemSchema Is Nothing Then
                        ProcessJSONDiffNode(sbItem, Schema, SchemaItem, Path, True, objOld, TryCast(NewValue, ICollection).Cast(Of Object).ElementAtOrDefault(i), ForceIncludeValuesRegardlessOfChange, False, False)
                    Else
                        ProcessJSONDiffNode(sbItem, Schema, ItemSchema, Path & "\" & SchemaItem.Collection.ItemType.Name, True, objOld, TryCast(NewValue, ICollection).Cast(Of Object).ElementAtOrDefault(i), ForceIncludeValuesRegardlessOfChange, False, False)
                    End If

                    ' Any text produced for an item counts as a change, even when the counts
                    ' match.
                    If sbItem.Length > 0 Then
                        outChanged = True
                    End If

                    ' Every object item is written, as an empty {} when nothing in it changed. The
                    ' output array therefore keeps one entry per new item, at the same positions.
                    sb.Append(If(sb.Length = 0, "", ",") & "{" & sbItem.ToString & "}")
                Else
                    ' Scalars are compared with a late-bound <> under Option Strict Off. Positions
                    ' beyond the old count are not compared, because the count check has already
                    ' flagged the change.
                    If i < iOldCount AndAlso TryCast(OldValue, ICollection).Cast(Of Object).ElementAtOrDefault(i) <> TryCast(NewValue, ICollection).Cast(Of Object).ElementAtOrDefault(i) Then
                        outChanged = True
                    End If

                    ' Scalars are written whether or not they changed, so a scalar array is always
                    ' sent in full.
                    sb.Append(If(sb.Length = 0, "", ",") & FormatJSONValueForOutput(True, TryCast(NewValue, ICollection).Cast(Of Object).ElementAtOrDefault(i), typ))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes "name":value pairs for the fields declared on typ, using the two objects as before
    ''' and after. When one object is Nothing, all of its fields are treated as Nothing.
    ''' </summary>
    Private Sub GetBaseClassDiff(ByRef sb As StringBuilder,
                                 ByVal Schema As clsSBSchema,
                                 ByVal SchemaItem As clsSBSchema.SchemaItem,
                                 ByVal Path As String,
                                 ByVal typ As Type,
                                 ByVal ObjOrig As Object,
                                 ByVal ObjNew As Object)

        ' Non-public fields are included because members such as the _id of
        ' APICustomMongoListMember are private.
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

        For Each fi As FieldInfo In typ.GetFields(flags)
            ' The field is looked up again by name on typ. A Nothing object yields Nothing rather
            ' than throwing.
            Dim oOrig As Object = If(ObjOrig Is Nothing, Nothing, typ.GetField(fi.Name, flags).GetValue(ObjOrig))
            Dim oNew As Object = If(ObjNew Is Nothing, Nothing, typ.GetField(fi.Name, flags).GetValue(ObjNew))
            Dim bChanged As Boolean = False
            Dim sbField As New StringBuilder

            ' Each field is diffed against the parent schema item and path. Forced inclusion is
            ' always off here, whatever the caller of the collection diff asked for.
            ProcessJSONDiffNode(sbField, Schema, SchemaItem, Path, True, oOrig, oNew, False, bChanged, False)

            ' A field that is Nothing on both sides produces no output at all.
            If oOrig IsNot Nothing OrElse oNew IsNot Nothing Then
                ' The type code is taken from whichever side is not Nothing. Object-typed fields
                ' are written as a nested JSON object.
                If Type.GetTypeCode(If(oOrig Is Nothing, oNew.GetType, oOrig.GetType)) = TypeCode.Object Then
                    If bChanged OrElse sbField.Length > 0 Then
                        ' Keys are the raw field names from reflection, not any APIKeyFieldName
                        ' value.
                        sb.Append(If(sb.Length = 0, "", ",") & """" & fi.Name & """:{" & sbField.ToString & "}")
                    End If
                ElseIf bChanged OrElse (sbField.Length > 0 AndAlso sbField.ToString <> """""") Then
                    sb.Append(If(sb.Length = 0, "", ",") & """" & fi.Name & """:" & sbField.ToString)
                End If
            End If
        Next

    End Sub

#End Region

#Region "API Admin Comm Classes"

    ''' <summary>
    ''' APIIDList is used to create lists of objects belonging a given class, where each object within that list has its own unique, non-serialized (even in JSON) ID.
    '''   This ID will remain with its owner throughout the life of the list through modifications, and can have an objects change their position within the list (ie, sorting), 
    '''   while retaining the uniqueness of the ID. Because the objects are not serialized, they can only have this ID across the local network. This is used to match 
    '''   objects together across updates, ensuring that updates occur to those objects (having being passed to a stage which were later modified) are directed to those 
    '''   who are later modifed, even if they've been moved in the indexing.
    ''' </summary>
    <Serializable(),
    System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class APIIDList
        ''' <summary>
        ''' Not serialized. After binary deserialization it holds 0, not 1, because field
        ''' initializers do not run then.
        ''' </summary>
        <NonSerialized()> Private mlNextAPI_ID As Long = 1
    End Class

    ''' <summary>
    ''' This is a default class which specifies that the object can have a unique Integer value assigned to it, through its inheritence.
    ''' This value will be die with the instance of the object during serialization.
    ''' </summary>
    <Serializable(),
    System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class APIIDListMember
        ''' <summary>
        ''' Not serialized, so deserialized members carry 0. IndexOfAPI_ID and RemoveAPI_ID read
        ''' this field by its name through reflection, so renaming it breaks them.
        ''' </summary>
        <NonSerialized()> Private mlAPI_ID As Long

        Public ReadOnly Property API_ID As Long
            Get
                Return mlAPI_ID
            End Get
        End Property

    End Class

    <Serializable(),
    System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class APIMongoListMember
        ''' <summary>
        ''' Not serialized, so a deserialized member has Nothing here. Mongo_Id is read-only, so the
        ''' value can only be set through reflection.
        ''' </summary>
        <NonSerialized(), APIObjectId()> Private _id As String

        Public ReadOnly Property Mongo_Id As String
            Get
                Return _id
            End Get
        End Property

    End Class

    <Serializable(),
    System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public MustInherit Class APICustomMongoListMember(Of T)
        ''' <summary>
        ''' ProcessJSONCollection_Intern recognises this generic base by its type definition and
        ''' diffs its fields, including _id, ahead of the derived class's fields.
        ''' </summary>
        <NonSerialized()> Private _id As T

        Public ReadOnly Property Mongo_Id As T
            Get
                Return _id
            End Get
        End Property

    End Class

    <Serializable(),
    System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class APIIDList(Of T)
        Inherits APIIDList
        Implements ICollection
        <APIChange()> Private mItems As New List(Of T)

        ''' <summary>
        ''' Lists at most 100 items. For 150 items, 100 lines are shown and the "More..." notice is
        ''' appended to the last line without a line break. With 100 or fewer items, no notice is
        ''' added.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim i As Integer
            Dim s As String = "Count = " & CStr(mItems.Count)

            For i = 0 To 99
                If i = mItems.Count Then Return s
                s &= vbCrLf & "    (" & i & "): " & mItems.Item(i).ToString
            Next
            If mItems.Count > 100 Then
                s &= "    < More... (The first 100 of " & mItems.Count & " items were displayed.) >"
            End If

            Return s
        End Function

        ''' <summary>
        ''' The setter stores the value without the APIIDListMember check that Add performs.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As T
            Get
                Return mItems(Index)
            End Get
            Set(value As T)
                mItems(Index) = value
            End Set
        End Property

        Public Function IndexOfAPI_ID(ByVal API_ID As Long) As Integer
            ' Every item must derive from APIIDListMember, or GetValue throws. The comparison is
            ' late-bound under Option Strict Off.
            Dim fi As FieldInfo = GetType(APIIDListMember).GetField("mlAPI_ID", BindingFlags.Instance Or BindingFlags.NonPublic)

            For i As Integer = 0 To mItems.Count - 1
                If fi.GetValue(mItems(i)) = API_ID Then
                    Return i
                End If
            Next

            ' Returns the first match only, even if several items share the same API_ID.
            Return -1
        End Function

        Public Sub RemoveAPI_ID(ByVal API_ID As Long)
            Dim fi As FieldInfo = GetType(APIIDListMember).GetField("mlAPI_ID", BindingFlags.Instance Or BindingFlags.NonPublic)

            ' Walking backwards keeps RemoveAt from shifting an unvisited item into the current
            ' index. Every item with a matching API_ID is removed, not just the first.
            For i As Integer = mItems.Count - 1 To 0 Step -1
                If fi.GetValue(mItems(i)) = API_ID Then
                    mItems.RemoveAt(i)
                End If
            Next
        End Sub

        Public Sub Clear()
            mItems.Clear()
        End Sub

        Public Sub Add(ByVal ToAdd As T)

            ' T is unconstrained, so membership is checked at run time. Nothing fails TypeOf and
            ' raises this exception as well.
            If TypeOf ToAdd Is Core.APIIDListMember Then
                mItems.Add(ToAdd)
            Else
                Throw New Exception("Class " & GetType(T).Name & " must inherit APIIDListMember in order to be added to an APIIDList(Of " & GetType(T).Name & ").")
            End If

        End Sub

        Public Sub CopyTo(array As System.Array, index As Integer) Implements System.Collections.ICollection.CopyTo
            mItems.CopyTo(array, index)
        End Sub

        Public Function Remove(item As T) As Boolean
            Return mItems.Remove(item)
        End Function

        Public Sub RemoveAt(ByVal Index As Integer)
            mItems.RemoveAt(Index)
        End Sub

        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                ' No object is provided to lock on.
                Return Nothing
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            ' This is the inner list's enumerator, so changing the list while enumerating throws
            ' InvalidOperationException.
            Return mItems.GetEnumerator
        End Function

        Public Sub Sort()
            ' The default comparer needs T to implement IComparable; otherwise List.Sort throws
            ' InvalidOperationException.
            mItems.Sort()
        End Sub

        Public Sub Sort(ByVal comparer As IComparer(Of T))
            mItems.Sort(comparer)
        End Sub

        Public Sub Sort(ByVal comparison As Comparison(Of T))
            mItems.Sort(comparison)
        End Sub

        Public Sub Sort(ByVal index As Integer, ByVal count As Integer, ByVal comparer As IComparer(Of T))
            mItems.Sort(index, count, comparer)
        End Sub

        Public Function IndexOf(item As T) As Integer
            Return mItems.IndexOf(item)
        End Function

        Public Sub Insert(index As Integer, item As T)
            mItems.Insert(index, item)
        End Sub
    End Class

    ''' <summary>
    ''' APIMongoList is used to create lists of objects (of type APIMongoListMember) belonging a given class.
    '''   These objects hold their own unique ID, and therefore their ordinality is not important. When UPDATging or DELETing objects
    '''   based upon their Mongo_ID, it is critical that the returned object contains it's Mongo_ID value, and the object it is compared to is returned with it.
    '''   APIMongoList differers from APIIDList in that the Mongo_ID must be user-defined (an integer), whereas the Mognoid is controlled by the MongoDB system.
    '''   The ObjectId, "_id", is the MongoDB Primary Key.
    '''   You can use a List or SortedList instead if ordinality means anything, and you specifically know which objects are required to be moved.
    ''' </summary>
    <Serializable(),
    System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class APIMongoList(Of T)
        Implements ICollection, IAPIMongoList
        Private mItems As New System.Collections.Generic.List(Of T)


        Public Overrides Function ToString() As String
            Dim i As Integer
            Dim s As String = "Count = " & CStr(mItems.Count)

            For i = 0 To 99
                If i = mItems.Count Then Return s
                s &= vbCrLf & "    (" & i & "): " & mItems.Item(i).ToString
            Next
            If mItems.Count > 100 Then
                s &= "    < More... (The first 100 of " & mItems.Count & " items were displayed.) >"
            End If

            Return s
        End Function

        ''' <summary>
        ''' The indexer is read-only. Items change only through Add, Insert, RemoveAt and Clear.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Return mItems(Index)
            End Get
        End Property

        Public Sub Clear()
            mItems.Clear()
        End Sub

        ''' <summary>
        ''' Add a Member to the List. 
        ''' NOTE: if more than one T Object can have the same Mongo_ID, then the list will NOT be good for making queries by MongoDB ID.
        ''' This is not possible to check automatically, and should instead be set as the class is being created. Typically, neither you
        ''' nor the MongoDB owner should permitted that circumstance to arise in the first place.
        ''' </summary>
        ''' <param name="ToAdd"></param>
        Public Sub Add(ByVal ToAdd As T)

            ' Nothing fails TypeOf here and is rejected with this exception.
            If TypeOf ToAdd Is Core.APIMongoListMember Then
                mItems.Add(ToAdd)
            Else
                Throw New Exception("Class " & GetType(T).Name & " must inherit APIMongoListMember in order to be added to an APIMongoList(Of " & GetType(T).Name & ").")
            End If

        End Sub

        Public Sub CopyTo(array As System.Array, index As Integer) Implements System.Collections.ICollection.CopyTo
            mItems.CopyTo(array, index)
        End Sub

        Public Sub RemoveAt(ByVal Index As Integer)
            mItems.RemoveAt(Index)
        End Sub


        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return mItems.Count
            End Get
        End Property


        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return Nothing
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return mItems.GetEnumerator
        End Function


        Public Sub Sort()
            mItems.Sort()
        End Sub

        Public Sub Sort(ByVal comparer As IComparer(Of T))
            mItems.Sort(comparer)
        End Sub

        Public Sub Sort(ByVal comparison As Comparison(Of T))
            mItems.Sort(comparison)
        End Sub

        Public Sub Sort(ByVal index As Integer, ByVal count As Integer, ByVal comparer As IComparer(Of T))
            mItems.Sort(index, count, comparer)
        End Sub


        Public Sub Insert(index As Integer, item As T)
            ' Insert adds without the APIMongoListMember check that Add performs.
            mItems.Insert(index, item)
        End Sub
    End Class

    ''' <summary>
    ''' APICustomMongoList is used to create lists of objects (of type APICustomMongoListMember(of T)) belonging to a given class.
    '''   These objects hold their own unique ID, and therefore their ordinality is not important. When UPDATging or DELETing objects
    '''   based upon their Mongo_ID, it is critical that the returned object contains it's Mongo_ID value, and the object it is compared to is returned with it.
    '''   APICustomMongoList differers from APIIDList in that the Mongo_ID must be user-defined (an integer), whereas the Mognoid is controlled by the MongoDB system.
    '''   The ObjectId, "_id", is the MongoDB Primary Key.
    '''   You can use a List or SortedList instead if ordinality means anything, and you specifically know which objects are required to be moved.
    ''' </summary>
    <Serializable(),
    System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class APICustomMongoList(Of T)
        Implements ICollection, IAPICustomMongoList
        Private mItems As New System.Collections.Generic.List(Of T)


        Public Overrides Function ToString() As String
            Dim i As Integer
            Dim s As String = "Count = " & CStr(mItems.Count)

            For i = 0 To 99
                If i = mItems.Count Then Return s
                s &= vbCrLf & "    (" & i & "): " & mItems.Item(i).ToString
            Next
            If mItems.Count > 100 Then
                s &= "    < More... (The first 100 of " & mItems.Count & " items were displayed.) >"
            End If

            Return s
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Return mItems(Index)
            End Get
        End Property

        Public Sub Clear()
            mItems.Clear()
        End Sub

        ''' <summary>
        ''' Add a Member to the List. 
        ''' NOTE: if more than one T Object can have the same Mongo_ID, then the list will NOT be good for making queries by MongoDB ID.
        ''' This is not possible to check automatically, and should instead be set as the class is being created. Typically, neither you
        ''' nor the MongoDB owner should permitted that circumstance to arise in the first place.
        ''' </summary>
        ''' <param name="ToAdd"></param>
        Public Sub Add(ByVal ToAdd As T)

            ' The check matches the direct base type's name, backtick arity suffix included.
            ' Indirect inheritance is rejected, any base class with that name prefix passes, and
            ' Nothing throws NullReferenceException.
            If ToAdd.GetType.BaseType.Name.StartsWith("APICustomMongoListMember`") Then
                mItems.Add(ToAdd)
            Else
                Throw New Exception("Class " & GetType(T).Name & " must inherit APICustomMongoListMember(Of " & GetType(T).Name & ") in order to be added to an APICustomMongoList(Of " & GetType(T).Name & ").")
            End If

        End Sub

        Public Sub CopyTo(array As System.Array, index As Integer) Implements System.Collections.ICollection.CopyTo
            mItems.CopyTo(array, index)
        End Sub

        Public Sub RemoveAt(ByVal Index As Integer)
            mItems.RemoveAt(Index)
        End Sub


        Public Function Remove(item As T) As Boolean
            Return mItems.Remove(item)
        End Function


        Public ReadOnly Property Count As Integer Implements ICollection.Count
            Get
                Return mItems.Count
            End Get
        End Property


        Public ReadOnly Property IsSynchronized As Boolean Implements ICollection.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SyncRoot As Object Implements ICollection.SyncRoot
            Get
                Return Nothing
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return mItems.GetEnumerator
        End Function


        Public Sub Sort()
            mItems.Sort()
        End Sub

        Public Sub Sort(ByVal comparer As IComparer(Of T))
            mItems.Sort(comparer)
        End Sub

        Public Sub Sort(ByVal comparison As Comparison(Of T))
            mItems.Sort(comparison)
        End Sub

        Public Sub Sort(ByVal index As Integer, ByVal count As Integer, ByVal comparer As IComparer(Of T))
            mItems.Sort(index, count, comparer)
        End Sub

        Public Sub Insert(index As Integer, item As T)
            ' Insert adds without the base-type check that Add performs.
            mItems.Insert(index, item)
        End Sub
    End Class

    ''' <summary>
    ''' This class is designed to provide an unordered list of objects, which contain no Key or anything else. The ItemType must not be
    ''' specified, because otherwise this breaks the absolute uniqueness of the object. For instance, there is no way to Remove an 
    ''' APIUnorderedUniqueList(lList OBJECT, by simply instantiating a new object afterwards and adding it back to the list. This cannot work,
    ''' because the new object will have a new instance ID, even though it's essentially the same object as has a value elsewhere in the
    ''' list. To permit that, it will have to have the .Equals member overwritten to search through the entire list for duplicates, and then
    ''' to have the .GetHashCode member overwritten to cause the key to be recalculated if any part of the resulting value changes. That's
    ''' far too much to ask for during encoding.
    ''' </summary>
    <Serializable(),
    System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Public Class APIUnorderedUniqueList(Of T)
        Implements IAPIUnorderedUniqueList
        <APIChange()> Private mItems As New List(Of T)

        Public Overrides Function ToString() As String
            Dim i As Integer
            Dim s As String = "Count = " & CStr(mItems.Count)

            For i = 0 To 99
                If i = mItems.Count Then Return s
                s &= vbCrLf & "    (" & i & "): " & mItems.Item(i).ToString
            Next
            If mItems.Count > 100 Then
                s &= "    < More... (The first 100 of " & mItems.Count & " items were displayed.) >"
            End If

            Return s
        End Function

        Public Sub Add(item As Object) Implements IAPIUnorderedUniqueList.Add
            ' Only non-object type codes pass, which covers primitives, String, DateTime, Decimal
            ' and enums. Duplicates are not checked for. Nothing throws NullReferenceException on
            ' GetType.
            If Type.GetTypeCode(item.GetType) = TypeCode.Object Then
                Throw New Exception("Class " & GetType(T).Name & " must be a basic data type in order to be added to an APIUnorderedUniqueList.")
            Else
                ' Under Option Strict Off the Object is converted to T late, so a value of the
                ' wrong scalar type throws InvalidCastException here.
                mItems.Add(item)
            End If
        End Sub

        Public Sub AddRange(collection As System.Collections.Generic.IEnumerable(Of T))
            Dim i As Integer

            ' Count and ElementAtOrDefault may enumerate the sequence again for each index. Items
            ' before a rejected one stay in the list; there is no rollback.
            For i = 0 To collection.Count - 1
                If Type.GetTypeCode(collection.ElementAtOrDefault(i).GetType) = TypeCode.Object Then
                    Throw New Exception("Class " & GetType(T).Name & " must be a basic data type in order to be added to an APIUnorderedUniqueList.")
                Else
                    mItems.Add(collection.ElementAtOrDefault(i))
                End If
            Next
        End Sub

        Public Sub Remove(item As T)
            mItems.Remove(item)
        End Sub

        Public Sub RemoveAt(index As Integer) Implements IAPIUnorderedUniqueList.RemoveAt
            mItems.RemoveAt(index)
        End Sub

        Public Sub Insert(index As Integer, item As Object) Implements IAPIUnorderedUniqueList.Insert
            ' Insert and the Item setter store values without the basic-type check that Add
            ' performs.
            mItems.Insert(index, item)
        End Sub

        ''' <summary>
        ''' Returns the index boxed as Object, -1 when the item is absent.
        ''' </summary>
        Public Function IndexOf(item As T) As Object
            Return mItems.IndexOf(item)
        End Function

        Public ReadOnly Property LastIndexOf(item As Object) As Integer Implements IAPIUnorderedUniqueList.LastIndexOf
            Get
                Return mItems.LastIndexOf(item)
            End Get
        End Property

        Public Sub Clear()
            mItems.Clear()
        End Sub

        Public ReadOnly Property Contains(item As T) As Boolean
            Get
                ' Uses Equals, so value types and strings match by value.
                Return mItems.Contains(item)
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements IAPIUnorderedUniqueList.Count
            Get
                Return mItems.Count
            End Get
        End Property

        Default Public Property Item(index As Integer) As Object Implements IAPIUnorderedUniqueList.Item
            Get
                Return mItems.Item(index)
            End Get
            Set(value As Object)
                mItems.Item(index) = value
            End Set
        End Property
    End Class

#End Region

    ''' <summary>
    ''' Attribute denoting that a data field describes the class owner's API key name, which is used to look it up during Encoding and Decoding to JSON
    ''' even if its name has changed in the code (which can occur during a version update if we wish to maintain a backward-compatible API).
    ''' </summary>
    <Serializable(),
    System.AttributeUsage(AttributeTargets.All)>
    Public Class APIKeyFieldName
        Inherits Attribute

        ''' <summary>
        ''' The API name of the field to be used, including exact case sensitivity.
        ''' </summary>
        Public Name As String


        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub

    End Class

    <Serializable(),
    System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Partial Public Class APIDictionaryList(Of TKey, TValue)
        Implements IAPIDictionaryList(Of TKey, TValue)
        ''' <summary>
        ''' SortedDictionary keeps keys in sorted order. Every index used below is a position in
        ''' that order, and inserting a key shifts the positions after it. TKey must be comparable
        ''' by the default comparer.
        ''' </summary>
        <APIChange()> Private mItems As New SortedDictionary(Of TKey, TValue)

        Public Overrides Function ToString() As String
            Dim i As Integer
            Dim s As String = "Count = " & CStr(mItems.Count)

            For i = 0 To 99
                If i = mItems.Count Then Return s
                ' Each ElementAtOrDefault walks the keys from the start. The dictionary lookup
                ' then fetches the value for that key.
                s &= vbCrLf & "    (" & mItems.Keys.ElementAtOrDefault(i).ToString & "): " & If(mItems.Item(mItems.Keys.ElementAtOrDefault(i)) Is Nothing, "", mItems.Item(mItems.Keys.ElementAtOrDefault(i)).ToString)
            Next
            If mItems.Count > 100 Then
                s &= "    < More... (The first 100 of " & mItems.Count & " items were displayed.) >"
            End If

            Return s
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Public ReadOnly Property Values(index As Integer) As TValue
            Get
                ' ElementAt throws ArgumentOutOfRangeException past the end.
                Return mItems.ElementAt(index).Value
            End Get
        End Property

        Public ReadOnly Property Keys(index As Integer) As TKey Implements IAPIDictionaryList(Of TKey, TValue).Keys
            Get
                ' ElementAtOrDefault does not throw past the end; it returns the default TKey
                ' instead. This behaves differently from Values at the same index.
                Return mItems.ElementAtOrDefault(index).Key
            End Get
        End Property

        Public ReadOnly Property ContainsKey(key As TKey) As Boolean Implements IAPIDictionaryList(Of TKey, TValue).ContainsKey
            Get
                Return mItems.ContainsKey(key)
            End Get
        End Property

        Public ReadOnly Property ContainsValue(checkvalue As TValue) As Boolean Implements IAPIDictionaryList(Of TKey, TValue).ContainsValue
            Get
                ' ContainsValue scans every entry, unlike ContainsKey.
                Return mItems.ContainsValue(checkvalue)
            End Get
        End Property
    End Class

End Class

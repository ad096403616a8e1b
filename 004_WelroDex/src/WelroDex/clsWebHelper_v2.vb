' Two record classes map rows of two views in the Bridato_Roster database onto the inherited
' clsDbUpdate behaviour. One class covers registered devices and the other covers site
' send-to-group entries. Each class fills the inherited mFields list in DefineFields and exposes
' every column as an untyped property that reads or writes Field(name).Value. Each also adds a
' DoRead overload that packs its lookup values into an object array for the inherited DoRead.
' Constructors call the base constructor first and only afterwards replace an empty database or
' table name with the class default.
Imports System.Data.SqlClient

Namespace WelroDex
Public Class cls_v2_RegisteredDevices
    Inherits clsDbUpdate

    ''' <summary>
    ''' Counts the entries in mFields, and DefineFields below adds seven.
    ''' </summary>
    Public ReadOnly Property NoOfFields() As Integer
        Get
            Return mFields.Count()
        End Get
    End Property

    ''' <summary>
    ''' Get-only: DevicesID is the one field in this class whose seventh clsFieldInfo argument is
    ''' True.
    ''' </summary>
    Public ReadOnly Property DevicesID()
        Get
            Return Field("DevicesID").Value
        End Get
    End Property

    Public Property Email()
        Get
            Return Field("Email").Value
        End Get
        Set(ByVal value)
            Field("Email").Value = value
        End Set
    End Property

    Public Property DeviceID()
        Get
            Return Field("DeviceID").Value
        End Get
        Set(ByVal value)
            Field("DeviceID").Value = value
        End Set
    End Property

    Public Property LastUsedDate()
        Get
            Return Field("LastUsedDate").Value
        End Get
        Set(ByVal value)
            Field("LastUsedDate").Value = value
        End Set
    End Property

    Public Property ExpiryDate()
        Get
            Return Field("ExpiryDate").Value
        End Get
        Set(ByVal value)
            Field("ExpiryDate").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The property and column names differ here, so WhenCreated goes through "When_Created", and
    ''' WhoCreated below goes through "Who_Created".
    ''' </summary>
    Public Property WhenCreated()
        Get
            Return Field("When_Created").Value
        End Get
        Set(ByVal value)
            Field("When_Created").Value = value
        End Set
    End Property

    Public Property WhoCreated()
        Get
            Return Field("Who_Created").Value
        End Get
        Set(ByVal value)
            Field("Who_Created").Value = value
        End Set
    End Property

    ''' <summary>
    ''' The empty optional names are still passed to MyBase.New, and this constructor then swaps in
    ''' its own defaults.
    ''' </summary>
    Sub New(ByVal SqlC As SqlClient.SqlConnection, Optional ByVal AltDBName As String = "", Optional ByVal AltTableName As String = "", Optional ByVal SupressErrors As Boolean = False)
        MyBase.New(SqlC, AltDBName, AltTableName, SupressErrors)
        ' This runs after MyBase.New, so it overrides whatever the base set. For example,
        ' New(conn) ends with DataBaseName "Bridato_Roster" and TableName
        ' "Vue_Registered_Devices". New(conn, "Other") leaves the database name as the base
        ' constructor left it and still sets the default view name.
        If AltDBName = "" Then
            DataBaseName = "Bridato_Roster"
        End If
        If AltTableName = "" Then
            TableName = "Vue_Registered_Devices"
        End If
    End Sub

    ''' <summary>
    ''' Only Email and DeviceID pass True as the sixth clsFieldInfo argument, which is the same
    ''' pair, in the same order, that the DoRead overload below packs.
    ''' </summary>
    Public Overrides Sub DefineFields()
        mFields.Add(New clsFieldInfo("DevicesID", "DevicesID", "dbo", myFieldTypes.NumericField, False, False, True, False, DbType.Double))
        mFields.Add(New clsFieldInfo("Email", "Email", "dbo", myFieldTypes.StringField, False, True, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("DeviceID", "DeviceID", "dbo", myFieldTypes.StringField, False, True, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("LastUsedDate", "LastUsedDate", "dbo", myFieldTypes.DateField, False, False, False, False, DbType.Currency))
        mFields.Add(New clsFieldInfo("ExpiryDate", "ExpiryDate", "dbo", myFieldTypes.DateField, False, False, False, False, DbType.Currency))
        mFields.Add(New clsFieldInfo("When_Created", "When_Created", "dbo", myFieldTypes.DateField, False, False, False, False, DbType.Currency))
        mFields.Add(New clsFieldInfo("Who_Created", "Who_Created", "dbo", myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength))
    End Sub

    ''' <summary>
    ''' Builds a two-element object array ordered Email then DeviceID and hands it to the inherited
    ''' DoRead, returning its Boolean. Swapping the arguments would place the device id in the first
    ''' slot.
    ''' </summary>
    Public Overloads Function DoRead(ByVal Email, ByVal DeviceID) As Boolean
        Return DoRead(New Object() {Email, DeviceID})
    End Function

End Class

''' <summary>
''' Follows the same pattern as cls_v2_RegisteredDevices for the send-to-group view, but its lookup
''' uses four values.
''' </summary>
Public Class cls_v2_SendToGroups
    Inherits clsDbUpdate

    Public ReadOnly Property NoOfFields() As Integer
        Get
            Return mFields.Count()
        End Get
    End Property

    ''' <summary>
    ''' Get-only, and the only field here whose seventh clsFieldInfo argument is True.
    ''' </summary>
    Public ReadOnly Property SendToGroupID()
        Get
            Return Field("SendToGroupID").Value
        End Get
    End Property

    Public Property SiteCode()
        Get
            Return Field("SiteCode").Value
        End Get
        Set(ByVal value)
            Field("SiteCode").Value = value
        End Set
    End Property

    Public Property SiteCodeNoteId()
        Get
            Return Field("SiteCodeNoteId").Value
        End Get
        Set(ByVal value)
            Field("SiteCodeNoteId").Value = value
        End Set
    End Property

    Public Property PushNotificationsID()
        Get
            Return Field("PushNotificationsID").Value
        End Get
        Set(ByVal value)
            Field("PushNotificationsID").Value = value
        End Set
    End Property

    Public Property SendToGroupType()
        Get
            Return Field("SendToGroupType").Value
        End Get
        Set(ByVal value)
            Field("SendToGroupType").Value = value
        End Set
    End Property

    Public Property SendToGroupString()
        Get
            Return Field("SendToGroupString").Value
        End Get
        Set(ByVal value)
            Field("SendToGroupString").Value = value
        End Set
    End Property

    Sub New(ByVal SqlC As SqlClient.SqlConnection, Optional ByVal AltDBName As String = "", Optional ByVal AltTableName As String = "", Optional ByVal SupressErrors As Boolean = False)
        MyBase.New(SqlC, AltDBName, AltTableName, SupressErrors)
        If AltDBName = "" Then
            DataBaseName = "Bridato_Roster"
        End If
        ' With no table name given, rows come from Vue_sites_Send_To_Group in the default
        ' database.
        If AltTableName = "" Then
            TableName = "Vue_sites_Send_To_Group"
        End If
    End Sub

    ''' <summary>
    ''' The sixth argument is True for SiteCode, SiteCodeNoteId, SendToGroupType and
    ''' SendToGroupString. PushNotificationsID is the one column flagged by neither the sixth nor
    ''' the seventh argument.
    ''' </summary>
    Public Overrides Sub DefineFields()
        mFields.Add(New clsFieldInfo("SendToGroupID", "SendToGroupID", "dbo", myFieldTypes.NumericField, False, False, True, False, DbType.Double))
        mFields.Add(New clsFieldInfo("SiteCode", "SiteCode", "dbo", myFieldTypes.StringField, False, True, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("SiteCodeNoteId", "SiteCodeNoteId", "dbo", myFieldTypes.StringField, False, True, False, False, DbType.AnsiStringFixedLength))
        mFields.Add(New clsFieldInfo("PushNotificationsID", "PushNotificationsID", "dbo", myFieldTypes.NumericField, False, False, False, False, DbType.Double))
        mFields.Add(New clsFieldInfo("SendToGroupType", "SendToGroupType", "dbo", myFieldTypes.NumericField, False, True, False, False, DbType.Double))
        mFields.Add(New clsFieldInfo("SendToGroupString", "SendToGroupString", "dbo", myFieldTypes.StringField, False, True, False, False, DbType.AnsiStringFixedLength))
    End Sub

    ''' <summary>
    ''' Packs four values in the same order as the fields flagged by the sixth argument in
    ''' DefineFields. SendToGroupType is declared numeric there, while the other three are strings.
    ''' </summary>
    Public Overloads Function DoRead(ByVal SiteCode, ByVal SiteCodeNoteId, ByVal SendToGroupType, ByVal SendToGroupString) As Boolean
        Return DoRead(New Object() {SiteCode, SiteCodeNoteId, SendToGroupType, SendToGroupString})
    End Function
End Class

End Namespace

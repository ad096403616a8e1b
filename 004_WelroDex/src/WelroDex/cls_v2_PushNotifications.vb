' Wraps a push-notification table row as named properties over a field collection inherited from
' clsDbUpdate. The constructor picks the database and table names, DefineFields registers 13
' column descriptors in mFields, and each property reads or writes one of those entries by name
' through Field. DoRead loads a row by the SiteCode and SiteCodeNoteId pair. The field names in
' DefineFields and in the properties must match exactly, or the lookups will not find the entry.
Namespace WelroDex
Public Class cls_v2_PushNotifications
  Inherits clsDbUpdate

  ''' <summary>
  ''' Counts whatever mFields holds, which is 13 once DefineFields has added its descriptors.
  ''' </summary>
  Public ReadOnly Property NoOfFields As Integer
    Get
      Dim i As Integer
      i = mFields.Count
      Return i
    End Get
  End Property


  ''' <summary>
  ''' Has no setter, so this class can only read the value after it has been loaded into the field.
  ''' </summary>
  Public ReadOnly Property PushNotificationID
    Get
      Return Field("PushNotificationId").Value
    End Get
  End Property


  ''' <summary>
  ''' Like the other properties, this one has no declared type, so it passes the field's Object
  ''' value through without conversion.
  ''' </summary>
  Public Property SiteCode
    Get
      Return Field("SiteCode").Value
    End Get
    Set(ByVal value)
      Field("SiteCode").Value = value
    End Set
  End Property

  Public Property SiteCodeNoteId
    Get
      Return Field("SiteCodeNoteId").Value
    End Get
    Set(ByVal value)
      Field("SiteCodeNoteId").Value = value
    End Set
  End Property

  Public Property Title
    Get
      Return Field("Title").Value
    End Get
    Set(ByVal value)
      Field("Title").Value = value
    End Set
  End Property


  Public Property Body
    Get
      Return Field("Body").Value
    End Get
    Set(ByVal value)
      Field("Body").Value = value
    End Set
  End Property

  Public Property HasObject
    Get
      Return Field("HasObject").Value
    End Get
    Set(ByVal value)
      Field("HasObject").Value = value
    End Set
  End Property


  Public Property ObjectAsJson
    Get
      Return Field("ObjectAsJson").Value
    End Get
    Set(ByVal value)
      Field("ObjectAsJson").Value = value
    End Set
  End Property

  Public Property DelayUntil_UTC
    Get
      Return Field("DelayUntil_UTC").Value
    End Get
    Set(ByVal value)
      Field("DelayUntil_UTC").Value = value
    End Set
  End Property

  Public Property WhenCreated
    Get
      Return Field("WhenCreated").Value
    End Get
    Set(ByVal value)
      Field("WhenCreated").Value = value
    End Set
  End Property

  'This will be the UserID, or maybe 'SYSTEM'....
  Public Property WhoCreated
    Get
      Return Field("WhoCreated").Value
    End Get
    Set(ByVal value)
      Field("WhoCreated").Value = value
    End Set
  End Property


  Public Property WhenSent
    Get
      Return Field("WhenSent").Value
    End Get
    Set(ByVal value)
      Field("WhenSent").Value = value
    End Set
  End Property


  Public Property WhenSent_UTC
    Get
      Return Field("WhenSent_UTC").Value
    End Get
    Set(ByVal value)
      Field("WhenSent_UTC").Value = value
    End Set
  End Property

  Public Property ExpiresOn
    Get
      Return Field("ExpiresOn").Value
    End Get
    Set(ByVal value)
      Field("ExpiresOn").Value = value
    End Set
  End Property

  ''' <summary>
  ''' The base constructor runs first with the caller's values, and only after that are the defaults
  ''' filled in. An empty AltDBName gives DataBaseName "dbo", and an empty AltTableName gives
  ''' TableName "tbl_v2_PushNotifications".
  ''' </summary>
  Public Sub New(ByVal SqlC As SqlClient.SqlConnection, Optional AltDBName As String = "", Optional AltTableName As String = "", Optional SupressErrors As Boolean = False)
    MyBase.New(SqlC, AltDBName, AltTableName, SupressErrors)
    If AltDBName = "" Then
      DataBaseName = "dbo"
    End If
    If AltTableName = "" Then
      TableName = "tbl_v2_PushNotifications"
    End If
  End Sub

  ''' <summary>
  ''' The order of the Add calls sets the order of mFields. Each descriptor takes a property name, a
  ''' column name, a schema, a field kind, four flags and a DbType.
  ''' </summary>
  Public Overrides Sub DefineFields()
    Dim Fld As clsDbUpdate.clsFieldInfo

    Fld = New clsDbUpdate.clsFieldInfo("PushNotificationId", "PushNotificationId", "dbo", clsDbUpdate.myFieldTypes.NumericField, False, False, True, False, DbType.Double)
    mFields.Add(Fld)
    ' SiteCode and SiteCodeNoteId are the only fields with the second flag set. They are also the
    ' two values DoRead passes.
    Fld = New clsDbUpdate.clsFieldInfo("SiteCode", "SiteCode", "dbo", clsDbUpdate.myFieldTypes.StringField, False, True, False, False, DbType.AnsiStringFixedLength)
    mFields.Add(Fld)
    Fld = New clsDbUpdate.clsFieldInfo("SiteCodeNoteId", "SiteCodeNoteId", "dbo", clsDbUpdate.myFieldTypes.StringField, False, True, False, False, DbType.AnsiStringFixedLength)
    mFields.Add(Fld)

    Fld = New clsDbUpdate.clsFieldInfo("Title", "Title", "dbo", clsDbUpdate.myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength)
    mFields.Add(Fld)
    Fld = New clsDbUpdate.clsFieldInfo("Body", "Body", "dbo", clsDbUpdate.myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength)
    mFields.Add(Fld)
    Fld = New clsDbUpdate.clsFieldInfo("HasObject", "HasObject", "dbo", clsDbUpdate.myFieldTypes.stringfield, False, False, False, False, DbType.AnsiStringFixedLength)
    mFields.Add(Fld)
    Fld = New clsDbUpdate.clsFieldInfo("ObjectAsJson", "ObjectAsJson", "dbo", clsDbUpdate.myFieldTypes.stringfield, False, False, False, False, DbType.AnsiStringFixedLength)
    mFields.Add(Fld)
    ' The five date columns use the same field kind and flag pattern.
    Fld = New clsDbUpdate.clsFieldInfo("DelayUntil_UTC", "DelayUntil_UTC", "dbo", clsDbUpdate.myFieldTypes.DateField, False, False, False, False, DbType.Currency)
    mFields.Add(Fld)
    Fld = New clsDbUpdate.clsFieldInfo("WhenCreated", "WhenCreated", "dbo", clsDbUpdate.myFieldTypes.DateField, False, False, False, False, DbType.Currency)
    mFields.Add(Fld)
    Fld = New clsDbUpdate.clsFieldInfo("WhoCreated", "WhoCreated", "dbo", clsDbUpdate.myFieldTypes.StringField, False, False, False, False, DbType.AnsiStringFixedLength)
    mFields.Add(Fld)
    Fld = New clsDbUpdate.clsFieldInfo("WhenSent", "WhenSent", "dbo", clsDbUpdate.myFieldTypes.DateField, False, False, False, False, DbType.Currency)
    mFields.Add(Fld)
    Fld = New clsDbUpdate.clsFieldInfo("WhenSent_UTC", "WhenSent_UTC", "dbo", clsDbUpdate.myFieldTypes.DateField, False, False, False, False, DbType.Currency)
    mFields.Add(Fld)
    Fld = New clsDbUpdate.clsFieldInfo("ExpiresOn", "ExpiresOn", "dbo", clsDbUpdate.myFieldTypes.DateField, False, False, False, False, DbType.Currency)
    mFields.Add(Fld)
  End Sub


  ''' <summary>
  ''' Packs the two values into an Object array, SiteCode first, and hands it to the array-taking
  ''' DoRead. That call's Boolean result is returned unchanged.
  ''' </summary>
  Public Overloads Function DoRead(SiteCode, SiteCodeNoteId) As Boolean
    Return DoRead(New Object() {SiteCode, SiteCodeNoteId})
  End Function


End Class
End Namespace

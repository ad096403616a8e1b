' Maps one SQL Server table onto a list of column descriptions held in mFields, and reads,
' inserts, updates or deletes one row of it at a time. A derived class fills mFields in
' DefineFields, which both constructors call before blanking every value. Reads build a
' parameterised select, fetch it through GetDataSet and copy the first row into the matching
' fields' Value and OldValue. Writes first convert each Value into SqlUpdateValue, then look the
' row up to choose between insert, update and delete. The chosen statement runs with
' BuildSqlParams' parameters, followed by SELECT SCOPE_IDENTITY(). With UseAPI set, which is the
' default, both fetches and writes go through a REST command instead of SqlDBCon, and only
' SqlDBCon's connection string is sent along.
Imports System.Data.SqlClient

Namespace WelroDex
''' <summary>
''' After deserialisation the NonSerialized members below hold Nothing, because no constructor or
''' field initialiser runs then, so SqlDBCon must be assigned again before any database call.
''' </summary>
<Serializable()> Public MustInherit Class clsDbUpdate
    ''' <summary>
    ''' Must add one clsFieldInfo per column to mFields. It is called from the base constructors, so
    ''' the override runs before the derived class's own field initialisers and constructor body.
    ''' </summary>
    Public MustOverride Sub DefineFields()

    ''' <summary>
    ''' Chooses how LoadMeFromToDatatable converts a non-empty Value: CDate for dates, Val for
    ''' numbers, ToString for strings.
    ''' </summary>
    Public Enum myFieldTypes
        DateField = 1
        NumericField = 2
        StringField = 3
    End Enum
    Public Enum DbAccess
        ADONet = 1
        OLDDBNet = 2
    End Enum
    ''' <summary>
    ''' FromTable copies the first row of a table into the fields, and ToSqlValues turns each Value
    ''' into the SqlUpdateValue that is sent to the database.
    ''' </summary>
    Public Enum LoadDirection
        FromTable = 1
        ToSqlValues = 2
    End Enum
    ''' <summary>
    ''' The statement actually run also depends on whether the row exists: an Edit of a missing row
    ''' becomes an insert, and a Delete of a missing row runs nothing.
    ''' </summary>
    Public Enum UpdateTypes
        Edit = 1
        Delete = 2
        Add = 3
    End Enum
    ''' <summary>
    ''' Opened and closed here only when UseAPI is False; the API paths read just its
    ''' ConnectionString, so it must still be set.
    ''' </summary>
    <NonSerialized()> Public SqlDBCon As SqlConnection = Nothing
    <NonSerialized()> Private msqlXDatattable As DataTable = Nothing
    ''' <summary>
    ''' True only while this object itself opened SqlDBCon, so CloseSqlConnection leaves a
    ''' connection that the caller opened as it was.
    ''' </summary>
    Private bSqlConOpen As Boolean = False
    ''' <summary>
    ''' Example: DataBaseName "Sales" and TableName "[Orders]" give "[Sales].[Orders]".
    ''' </summary>
    Public ReadOnly Property FullTableName() As String
        Get
            Return DataBaseName & "." & TableName
        End Get
    End Property
    Private sDataBaseName As String = ""
    ''' <summary>
    ''' The setter strips square brackets and the getter adds them back, so "[Sales]" and "Sales"
    ''' both read back as "[Sales]" and the brackets are never doubled.
    ''' </summary>
    Public Property DataBaseName() As String
        Get
            Return DbSafeName(sDataBaseName)
        End Get
        Set(ByVal Value As String)
            sDataBaseName = Value.Replace("[", "")
            sDataBaseName = sDataBaseName.Replace("]", "")
        End Set
    End Property
    Private sTableName As String = ""

    Public Property TableName() As String
        Get
            Return DbSafeName(sTableName)
        End Get
        Set(ByVal Value As String)
            Value = Value.Replace("[", "")
            Value = Value.Replace("]", "")
            sTableName = Value
        End Set
    End Property
    ''' <summary>
    ''' Wraps the text as given; stripping existing brackets is left to the property setters.
    ''' </summary>
    Public Function DbSafeName(ByVal Item As String) As String
        Return "[" & Item & "]"
    End Function

    ''' <summary>
    ''' Does nothing when UseAPI is True. It opens a closed connection and records that this object
    ''' owns it; a connection that is already open stays the caller's.
    ''' </summary>
    Private Sub OpenConnection()
        If Me.UseAPI = False Then ' its not && its some other api
            If SqlDBCon.State <> ConnectionState.Open Then
                SqlDBCon.Open()
                bSqlConOpen = True ' we opened it so we close it
            Else
                bSqlConOpen = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closes only a connection that OpenConnection opened. Errors on close are swallowed and the
    ''' flag is cleared regardless, so repeated calls, as in DoUpdate, are harmless.
    ''' </summary>
    Private Sub CloseSqlConnection()
        If Me.UseAPI = False Then
            Try
                If SqlDBCon.State = ConnectionState.Open Then
                    If bSqlConOpen = True Then ' we opened it so now close it
                        SqlDBCon.Close()
                        bSqlConOpen = False
                    End If
                End If
            Catch ex As Exception
                'nothing can be done
            End Try
            bSqlConOpen = False
        End If
    End Sub

    ''' <summary>
    ''' Fetches the whole table without a filter, keeps the result in msqlXDatattable and returns
    ''' it.
    ''' </summary>
    Public Function SqlDatatable() As DataTable
        Dim Sql As String = ""
        Sql = "Select * From " & Me.FullTableName
        OpenConnection()
        msqlXDatattable = GetDataSet(Sql, SqlDBCon).Tables(0)
        CloseSqlConnection()
        Return msqlXDatattable

    End Function

    ''' <summary>
    ''' Used only to quote values in the debugger-only SQL preview built by the update methods.
    ''' </summary>
    <NonSerialized()> Private mEbUtils As New ebutils
    ''' <summary>
    ''' Holds the parameters from the last BuildSqlParams call; the update methods replace it before
    ''' each write.
    ''' </summary>
    <NonSerialized()> Private bParamList As New List(Of SqlParameter)
    ''' <summary>
    ''' After DoUpdate or DoUpdateByID this holds the new identity of an inserted row when one came
    ''' back, and otherwise the identity field's Value.
    ''' </summary>
    Public ReturnedID As Object = Nothing
    ''' <summary>
    ''' The order of this list sets the column order of the insert and update text, and the key
    ''' order that DoRead's arguments must follow.
    ''' </summary>
    Public mFields As New List(Of clsFieldInfo)
    ''' <summary>
    ''' The mFields initialiser runs before this body, so DefineFields can add to the list.
    ''' BlankFields then sets Value, OldValue and SqlUpdateValue to "" and leaves DefaultValue
    ''' untouched.
    ''' </summary>
    Sub New()
        SqlDBCon = Nothing
        SilentMode = False
        DefineFields()
        BlankFields()
    End Sub

    ''' <summary>
    ''' As New(), on the given connection; a database or table name given here is used as it is
    ''' (empty leaves it unset), and SupressErrors sets SilentMode.
    ''' </summary>
    Sub New(ByVal SqlC As SqlConnection, ByVal AltDBName As String, ByVal AltTableName As String, ByVal SupressErrors As Boolean)
        SqlDBCon = SqlC
        SilentMode = SupressErrors
        ' In VB, Nothing compares equal to "", so Nothing also leaves the name unset. The names
        ' are set before DefineFields runs, so an override that reads DataBaseName or TableName
        ' sees them.
        If AltDBName <> "" Then DataBaseName = AltDBName
        If AltTableName <> "" Then TableName = AltTableName
        DefineFields()
        BlankFields()
    End Sub
    Public ReadOnly Property mNoFields() As Integer
        Get
            Return mFields.Count
        End Get
    End Property


    Public SilentMode As Boolean = False
    ''' <summary>
    ''' True by default, so unless it is cleared every fetch and write goes through the REST
    ''' helpers, and OpenConnection and CloseSqlConnection do nothing.
    ''' </summary>
    Public UseAPI As Boolean = True

    ''' <summary>
    ''' Packs the SQL text, the converted parameters and the connection string into an extSqlAccess
    ''' marked as an update. It serialises that to JSON, passes the JSON through StringToFromB64 and
    ''' sends it as an ExternalSqlServerAccess command. The result is the DataSet the remote side
    ''' returns, or Nothing; no single scalar is taken out of it.
    ''' </summary>
    Public Function ExecuteScalerAPI(ByVal Sql As String, ByVal Con As SqlConnection, ByVal ParamList As List(Of System.Data.SqlClient.SqlParameter)) As Object
        Dim xSql As New WelroDex.SportalRestAPI.rest_modExternlSqlAccess.extSqlAccess
        Dim convertStop = SportalRestAPI.rest_modExternlSqlAccess.ConvertToXParamsList(ParamList)
        Dim Util As New Utils
        xSql.CommandType = SportalRestAPI.rest_modExternlSqlAccess.extSqlAccess.eSqlCommandType.update
        xSql.xParamList = SportalRestAPI.rest_modExternlSqlAccess.ConvertToXParamsList(ParamList)
        xSql.SqlString = Sql
        xSql.UserConnectionString = Con.ConnectionString


        Dim json As String = JSONUtils.JSON_Serialise(xSql)
        Dim b64 As String = Util.StringToFromB64(json, "TheClinicSqlAccessREST")

        ' A failed request comes back as False and is raised here, with its error text, so
        ' DoUpdate and DoUpdateByID do not report success; anything else that is not a DataSet
        ' becomes Nothing.
        Dim errorMsg As String = ""
        Dim x = RemoteRequests.RequestHelper.ExecuteRestCommand(New SportalRestAPI.restCommand(SportalRestAPI.restCMDType.ExternalSqlServerAccess, b64), "", errorMsg, 120)
        If TypeOf x Is Boolean AndAlso Not CBool(x) Then
            Throw New Exception(FullTableName & " | the remote update failed " & errorMsg)
        End If
        If TypeOf x Is DataSet Then
            Return CType(x, DataSet)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Builds the same envelope marked as a select. Unlike ExecuteScalerAPI, the SQL text itself
    ''' goes through StringToFromB64 before serialising, and then the whole JSON goes through it
    ''' again.
    ''' </summary>
    Public Function GetDataSetFromAPI(ByVal Sql As String, ByVal con As SqlConnection, Optional ParamList As List(Of SqlClient.SqlParameter) = Nothing) As DataSet
        Dim xSql As New WelroDex.SportalRestAPI.rest_modExternlSqlAccess.extSqlAccess
        Dim Util As New Utils
        xSql.CommandType = SportalRestAPI.rest_modExternlSqlAccess.extSqlAccess.eSqlCommandType.select
        xSql.xParamList = SportalRestAPI.rest_modExternlSqlAccess.ConvertToXParamsList(ParamList)
        xSql.SqlString = Util.StringToFromB64(Sql, "TheClinicSqlAccessREST")
        xSql.UserConnectionString = con.ConnectionString
        Dim json As String = JSONUtils.JSON_Serialise(xSql)
        Dim b64 As String = Util.StringToFromB64(json, "TheClinicSqlAccessREST")

        Dim errorMsg As String = ""
        Dim x = RemoteRequests.RequestHelper.ExecuteRestCommand(New SportalRestAPI.restCommand(SportalRestAPI.restCMDType.ExternalSqlServerAccess, b64), "", errorMsg, 120)
        ' A result that is not a DataSet raises errorMsg when it has text and otherwise yields
        ' Nothing, so callers must allow for Nothing.
        If TypeOf x Is DataSet Then
            Return CType(x, DataSet)
        Else
            If errorMsg <> "" Then
                Throw New Exception(errorMsg)
            End If
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' With copycon, a separate connection is opened from the same connection string for this one
    ''' fill and disposed afterwards. Otherwise con is used directly; SqlDataAdapter.Fill opens a
    ''' closed connection itself and closes it again, and leaves an open one open.
    ''' </summary>
    Public Function GetDataSet(ByVal Sql As String, ByVal con As SqlConnection, Optional ByVal copycon As Boolean = False, Optional ParamList As List(Of SqlClient.SqlParameter) = Nothing) As DataSet

        ' The API path ignores copycon.
        If Me.UseAPI Then
            Return GetDataSetFromAPI(Sql, con, ParamList)
        End If


        Dim scon As SqlConnection, scmd As SqlDataAdapter, dst As New DataSet
        If copycon = True Then
            scon = New SqlConnection
            scon.ConnectionString = con.ConnectionString
            scon.Open()
        Else
            scon = con
        End If
        scmd = New SqlDataAdapter(Sql, scon)
        ' A CommandTimeout of 0 makes the query wait without limit.
        scmd.SelectCommand.CommandTimeout = 0
        Try
            ' A SqlParameter can belong to only one command's collection at a time, so the callers
            ' build a fresh list for each call.
            If ParamList IsNot Nothing Then
                For Each p In ParamList
                    scmd.SelectCommand.Parameters.Add(p)
                Next
            End If

            ' The results go into a single table named "results", which is why callers read
            ' Tables(0).
            scmd.Fill(dst, "results")
            Dim xTable As DataTable = dst.Tables("results")

            Return dst
        Catch ex As Exception
            Throw New Exception(FullTableName & " | " & ex.Message)
        Finally
            ' Only the private copy is disposed; a connection passed in by the caller is left
            ' alone.
            If copycon = True Then scon.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Clearing mFields makes the object unusable: any later call that walks the field list raises
    ''' NullReferenceException. The connection is closed only when this object opened it.
    ''' </summary>
    Public Sub Dispose()
        mFields = Nothing
        If bSqlConOpen Then
            SqlDBCon.Close()
        End If
    End Sub

    ''' <summary>
    ''' Defaults are not applied here; DefaultValue is used only when values are converted for a
    ''' write.
    ''' </summary>
    Public Sub BlankFields()
        For i As Integer = 0 To mFields.Count - 1
            mFields(i).Value = ""
            mFields(i).OldValue = ""
            mFields(i).SqlUpdateValue = ""
        Next
    End Sub

    ''' <summary>
    ''' The comparison ignores case and surrounding spaces, and the first match wins. Example: "
    ''' custid " finds a field named "CustID"; an unknown name gives -1.
    ''' </summary>
    Public Function FieldIndex(ByVal FieldName As String) As Integer
        For i As Integer = 0 To mFields.Count - 1
            If mFields(i).Name.ToUpper.Trim = FieldName.ToUpper.Trim Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Works like FieldIndex but on DbFieldName; it is used to match table columns to fields.
    ''' </summary>
    Public Function DBFieldIndex(ByVal DBFieldName As String) As Integer
        For i As Integer = 0 To mFields.Count - 1
            If mFields(i).DbFieldName.ToUpper.Trim = DBFieldName.ToUpper.Trim Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Nothing checks for -1, so an unknown name indexes mFields(-1), which raises
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function Field(ByVal Name As String) As clsFieldInfo
        Dim idx As Integer = FieldIndex(Name)
        Return mFields(idx)
    End Function

    ''' <summary>
    ''' Builds a new list on each read, in mFields order; DoRead and DoUpdate read it again by index
    ''' inside their loops and rely on that order staying the same.
    ''' </summary>
    Public ReadOnly Property KeyFields() As List(Of clsFieldInfo)
        Get
            Dim xList As New List(Of clsFieldInfo)
            For i As Integer = 0 To mFields.Count - 1
                If mFields(i).IsKeyField = True Then
                    xList.Add(mFields(i))
                End If
            Next
            Return xList
        End Get
    End Property
    ''' <summary>
    ''' Returns the first identity field, or Nothing when there is none, in which case DoReadByID
    ''' and DoUpdateByID return False.
    ''' </summary>
    Public ReadOnly Property MyIDField() As clsFieldInfo
        Get

            For i As Integer = 0 To mFields.Count - 1
                If mFields(i).IsIdentity = True Then

                    Return mFields(i)
                End If
            Next
            Return Nothing

        End Get

    End Property
    Public Sub LoadMeFromToDatatable(ByVal ThisTable As DataTable, ByVal Direction As LoadDirection)

        Dim myDataRow As DataRow
        Dim myFieldName As String
        Dim FieldType As myFieldTypes
        If Direction = LoadDirection.FromTable Then
            ' Only the first row is used. An empty table raises here, so callers check the row
            ' count first.
            myDataRow = ThisTable.Rows(0)
            For ColNo = 0 To ThisTable.Columns.Count - 1
                myFieldName = ThisTable.Columns(ColNo).ColumnName
                Dim Myfieldno As Integer
                ' Columns are matched by DbFieldName, not Name. Columns with no field are ignored,
                ' and fields with no column keep the blanks the callers set beforehand.
                Myfieldno = Me.DBFieldIndex(myFieldName)
                If Myfieldno >= 0 Then
                    ' A DBNull becomes "" in Value and OldValue, while SqlUpdateValue below
                    ' receives the DBNull itself.
                    If IsDBNull(myDataRow(ColNo)) Then
                        mFields(Myfieldno).Value = ""
                        mFields(Myfieldno).OldValue = ""
                    Else
                        mFields(Myfieldno).Value = myDataRow(ColNo)
                        mFields(Myfieldno).OldValue = myDataRow(ColNo)
                    End If
                    mFields(Myfieldno).SqlUpdateValue = myDataRow(ColNo)
                End If
            Next
        Else
            bParamList.Clear()
            For Each xfield In mFields
                ' Computed fields are skipped, so their SqlUpdateValue keeps whatever it held
                ' before.
                If Not xfield.IsComputed Then
                    Dim param As New SqlParameter
                    param.ParameterName = xfield.ParamDBFieldName
                    ' For date fields the literal text "NULL", in any case, is treated as empty,
                    ' so the field gets its default instead of reaching CDate.
                    If xfield.FieldType = myFieldTypes.DateField Then
                        If TypeOf xfield.Value Is String Then
                            If xfield.Value.ToString.ToUpper = "NULL" Then
                                xfield.Value = ""
                            End If
                        End If
                    End If

                    ' Nothing and "" both take the default path; CStr(Nothing) gives "", so the
                    ' inner test holds in both cases.
                    If xfield.Value Is Nothing OrElse (TypeOf xfield.Value Is String AndAlso String.IsNullOrEmpty(CStr(xfield.Value))) Then
                        If String.IsNullOrEmpty(CStr(xfield.Value)) Then
                            xfield.Value = xfield.DefaultValue
                            ' A default of "NULL" or empty sends DBNull and leaves Value as "".
                            ' Any other default is sent as it is, without type conversion, and
                            ' stays in Value. Example: a numeric field with DefaultValue 0 ends
                            ' with Value 0 and SqlUpdateValue 0.
                            If xfield.Value.ToString.ToUpper = "NULL" Or String.IsNullOrEmpty(CStr(xfield.Value)) Then
                                xfield.SqlUpdateValue = DBNull.Value
                                xfield.Value = ""
                            Else
                                xfield.SqlUpdateValue = xfield.DefaultValue
                            End If
                        End If
                    Else
                        ' A non-empty value is converted by its type. Example: NumericField " 42 "
                        ' gives 42 and "12abc" gives 12 through Val. Text that CDate cannot parse
                        ' raises InvalidCastException.
                        FieldType = xfield.FieldType
                        Select Case FieldType
                            Case myFieldTypes.DateField
                                xfield.SqlUpdateValue = CDate(xfield.Value)
                            Case myFieldTypes.NumericField
                                xfield.SqlUpdateValue = Val(xfield.Value.ToString.Trim)
                            Case myFieldTypes.StringField
                                xfield.SqlUpdateValue = xfield.Value.ToString
                            Case Else
                                xfield.SqlUpdateValue = xfield.Value.ToString
                        End Select
                    End If
                    bParamList.AddRange(bParamList)
                End If
            Next
        End If
    End Sub

    Public Function DoReadByID(ByVal IDItem As Integer) As Boolean

        DoReadByID = False
        Dim Sql As String = "", WhereClause As String = ""
        Dim paramlist As New List(Of SqlClient.SqlParameter)
        Dim idx As clsFieldInfo
        idx = MyIDField
        Dim param As New System.Data.SqlClient.SqlParameter
        Dim myDataTable As DataTable = Nothing
        BlankFields()
        OpenConnection()
        Try
            If idx IsNot Nothing Then
                param.ParameterName = idx.ParamDBFieldName
                param.Value = IDItem
                Sql = "Select * From " & Me.FullTableName
                WhereClause = " Where " & idx.SafeDbFieldName & " =" & idx.ParamDBFieldName
                paramlist.Add(param)
                Sql = Sql & WhereClause
                myDataTable = GetDataSet(Sql, SqlDBCon, False, paramlist).Tables(0)
                DoReadByID = myDataTable.Rows.Count <> 0
                If DoReadByID Then
                    LoadMeFromToDatatable(myDataTable, LoadDirection.FromTable)
                End If
            End If
        Finally
            ' The Finally block closes a connection this object opened, even when the fetch
            ' throws.
            CloseSqlConnection()
        End Try
    End Function
    ''' <summary>
    ''' The arguments are matched by position to KeyFields, in mFields order, and a count mismatch
    ''' throws before any query is sent.
    ''' </summary>
    Public Function DoRead(ByVal ParamArray args() As Object) As Boolean
        Dim ThisWhereClause As String = ""
        Dim Sql As String = ""
        Dim paramlist As New List(Of SqlClient.SqlParameter)
        Dim mytable As DataTable = Nothing
        Dim mydataset As DataSet
        Dim fieldnocount As Integer = 0
        BlankFields()
        Dim xKeys As List(Of clsFieldInfo) = KeyFields
        If xKeys.Count <> args.Length Then
            Throw New Exception("Parameter count passed does not match the number of key fields")
        End If
        Sql = "Select * From " & Me.FullTableName
        ' Example: keys CustID and Line give " Where [CustID] =@CustID AND [Line] =@Line". With no
        ' key fields and no arguments there is no Where, so the whole table is fetched and its
        ' first row loaded.
        For fieldnocount = 0 To xKeys.Count - 1
            Dim param As New System.Data.SqlClient.SqlParameter
            param.ParameterName = KeyFields.Item(fieldnocount).ParamDBFieldName
            param.Value = args(fieldnocount)
            If fieldnocount = 0 Then
                ThisWhereClause = " Where " & KeyFields.Item(fieldnocount).SafeDbFieldName &
                    " =" & KeyFields.Item(fieldnocount).ParamDBFieldName
            Else
                ThisWhereClause = ThisWhereClause &
                    " AND " & KeyFields.Item(fieldnocount).SafeDbFieldName &
                    " =" & KeyFields.Item(fieldnocount).ParamDBFieldName
            End If
            paramlist.Add(param)
        Next
        Sql = Sql & ThisWhereClause
        OpenConnection()
        Try
            mydataset = GetDataSet(Sql, SqlDBCon, False, paramlist)
            DoRead = False
            ' A Nothing result from the API path leaves the function returning False.
            If mydataset IsNot Nothing Then
                mytable = mydataset.Tables(0)
                ' The row count is stored into the Boolean result, so any non-zero count becomes
                ' True.
                DoRead = mytable.Rows.Count
                If DoRead = False Then
                    ' Nothing read
                Else
                    LoadMeFromToDatatable(mytable, LoadDirection.FromTable)
                End If
            End If
        Finally
            CloseSqlConnection()
        End Try
    End Function

    ''' <summary>
    ''' Keys the write on the identity field alone. Values are converted first, then the row is
    ''' looked up by that field's SqlUpdateValue to choose the statement.
    ''' </summary>
    Public Function DoUpdateByID(ByVal How As UpdateTypes) As Boolean
        DoUpdateByID = False
        Dim SetClause As String = ""
        Dim Sql As String = ""
        Dim paramlist As New List(Of SqlClient.SqlParameter)
        Dim idx As clsFieldInfo
        Dim param As SqlClient.SqlParameter
        Dim bNewrecord As Boolean
        Dim uptype As UpdateTypes
        Dim xUpdateSql As String
        Dim CmdSql As String
        Dim xSqlUsingValues As String
        Dim cmd As SqlClient.SqlCommand
        idx = MyIDField
        param = New SqlParameter
        OpenConnection()
        Try
            Call LoadMeFromToDatatable(Nothing, LoadDirection.ToSqlValues)
            If idx Is Nothing Then
                CloseSqlConnection()
                DoUpdateByID = False
            Else
                param.ParameterName = idx.ParamDBFieldName
                param.Value = MyIDField.SqlUpdateValue
                Sql = "Select * From " & Me.FullTableName
                SetClause = " Where " & idx.SafeDbFieldName & " =" & idx.ParamDBFieldName
                paramlist.Add(param)
                Sql = Sql & SetClause
                ' This existence check uses its own parameter list; the write below uses a
                ' separate one from BuildSqlParams.
                bNewrecord = GetDataSet(Sql, SqlDBCon, False, paramlist).Tables(0).Rows.Count = 0
                xUpdateSql = ""
                ' Missing row: Delete returns True having run nothing, while Edit and Add insert.
                ' Existing row: Edit updates and Delete deletes under the Where clause kept in
                ' SetClause, while Add inserts and drops that clause.
                If bNewrecord Then
                    If How = UpdateTypes.Delete Then
                        Return True
                    End If
                    If How = UpdateTypes.Edit Then
                        xUpdateSql = SqlInsertText()
                        SetClause = ""
                    End If
                    If How = UpdateTypes.Add Then
                        xUpdateSql = SqlInsertText()
                        SetClause = ""
                    End If
                Else
                    uptype = How
                    Select Case uptype
                        Case UpdateTypes.Edit
                            xUpdateSql = SqlUpdateText()
                        Case UpdateTypes.Delete
                            xUpdateSql = SqlDeleteText()
                        Case UpdateTypes.Add
                            xUpdateSql = SqlInsertText()
                            SetClause = ""
                    End Select
                End If

                ' BuildSqlParams gives one parameter for every non-computed field, identity
                ' included, so the identity's placeholder in the reused Where clause is filled
                ' even though insert and update text leave that column out.
                bParamList = BuildSqlParams()
                CmdSql = xUpdateSql & SetClause & ";"
                ' SCOPE_IDENTITY() returns the identity from an insert in this batch and NULL
                ' otherwise, which ExecuteScalar hands back as DBNull.
                CmdSql = CmdSql & " SELECT SCOPE_IDENTITY();"
                If Not UseAPI Then
                    cmd = New SqlCommand(CmdSql, SqlDBCon)
                    cmd.CommandTimeout = 0
                    cmd.Parameters.AddRange(bParamList.ToArray)
                    xSqlUsingValues = CmdSql
                    ' Builds a readable copy of the SQL with values in place of parameter names,
                    ' for inspection only; it is never executed. A SqlTypes null prints as "Null",
                    ' hence the test.
                    If Debugger.IsAttached Then
                        ' try to resolve the t[aram references
                        For Each p In bParamList
                            If p.SqlValue.ToString = "Null" Then
                                xSqlUsingValues = xSqlUsingValues.Replace(p.ParameterName, "NULL")
                            Else
                                xSqlUsingValues = xSqlUsingValues.Replace(p.ParameterName, mEbUtils.Squote(p.SqlValue.ToString))
                            End If
                        Next
                    End If
                    ReturnedID = cmd.ExecuteScalar
                    If Me.MyIDField Is Nothing = False Then
                        ' For an existing row, or when no identity came back, ReturnedID takes the
                        ' ID field's Value. For a new row the new identity is stored into that
                        ' Value. Example: an insert yielding 105 sets both to 105.
                        If IsDBNull(ReturnedID) Or Not bNewrecord Then
                            ReturnedID = If(Me.MyIDField Is Nothing, -1, Me.MyIDField.Value)
                        ElseIf Not IsDBNull(ReturnedID) And bNewrecord Then
                            Me.MyIDField.Value = ReturnedID
                        End If
                    End If
                    CloseSqlConnection()
                    DoUpdateByID = True
                Else
                    ' Here ReturnedID is whatever ExecuteScalerAPI returns.
                    ReturnedID = ExecuteScalerAPI(CmdSql, SqlDBCon, bParamList)
                    If Me.MyIDField Is Nothing = False Then
                        If IsDBNull(ReturnedID) Or Not bNewrecord Then
                            ReturnedID = Me.MyIDField.Value
                        ElseIf Not IsDBNull(ReturnedID) And bNewrecord Then
                            Me.MyIDField.Value = ReturnedID
                        End If
                    End If
                    CloseSqlConnection()
                    DoUpdateByID = True
                End If
            End If
        Catch ex As Exception
            ' The exception is rethrown unchanged; Finally still closes a connection this object
            ' opened.
            Throw
        Finally
            CloseSqlConnection()
        End Try
        Return DoUpdateByID
    End Function
    ''' <summary>
    ''' Works like DoUpdateByID but keys the lookup and the Where clause on every key field.
    ''' </summary>
    Public Function DoUpdate(ByVal How As UpdateTypes) As Boolean
        DoUpdate = False
        Dim SetClause As String = ""
        Dim Sql As String = ""
        Dim paramlist As New List(Of SqlClient.SqlParameter)
        Dim param As SqlClient.SqlParameter
        Dim bNewrecord As Boolean
        Dim uptype As UpdateTypes
        Dim xUpdateSql As String
        Dim CmdSql As String
        Dim xSqlUsingValues As String
        Dim cmd As SqlClient.SqlCommand
        OpenConnection()
        Try
            Call LoadMeFromToDatatable(Nothing, LoadDirection.ToSqlValues)

            ' Build a where clause 
            Dim keyCurrentFields = KeyFields()
            Sql = "Select * From " & Me.FullTableName
            ' With no key fields the clause stays empty. The check then covers the whole table: an
            ' Edit or Delete applies to every row, and an insert happens only when the table is
            ' empty.
            Dim xCount As Integer = keyCurrentFields.Count - 1
            For ic = 0 To xCount
                param = New SqlParameter
                param.ParameterName = KeyFields.Item(ic).ParamDBFieldName
                param.Value = KeyFields.Item(ic).SqlUpdateValue
                If ic = 0 Then
                    SetClause = " Where " & KeyFields.Item(ic).SafeDbFieldName & " =" & KeyFields.Item(ic).ParamDBFieldName
                Else
                    SetClause = SetClause & " AND " & KeyFields.Item(ic).SafeDbFieldName & " =" & KeyFields.Item(ic).ParamDBFieldName
                End If
                paramlist.Add(param)
            Next
            Sql = Sql & SetClause
            bNewrecord = GetDataSet(Sql, SqlDBCon, False, paramlist).Tables(0).Rows.Count = 0
            xUpdateSql = ""
            If bNewrecord Then
                If How = UpdateTypes.Delete Then
                    ' Returning inside Try still runs the Finally block.
                    Return True
                End If
                If How = UpdateTypes.Edit Then
                    xUpdateSql = SqlInsertText()
                    SetClause = ""
                End If
                If How = UpdateTypes.Add Then
                    xUpdateSql = SqlInsertText()
                    SetClause = ""
                End If
            Else
                uptype = How
                Select Case uptype
                    Case UpdateTypes.Edit
                        xUpdateSql = SqlUpdateText()
                    Case UpdateTypes.Delete
                        xUpdateSql = SqlDeleteText()
                    Case UpdateTypes.Add
                        xUpdateSql = SqlInsertText()
                        SetClause = ""
                End Select
            End If

            ' The key placeholders in SetClause are filled by this list, which carries a parameter
            ' for every non-computed field under the same ParamDBFieldName.
            bParamList = BuildSqlParams() ' I want a routine that can do an update versus raw values to exchange with the API
            CmdSql = xUpdateSql & SetClause & ";"
            CmdSql = CmdSql & " SELECT SCOPE_IDENTITY();"

            If Me.UseAPI = False Then
                cmd = New SqlCommand(CmdSql, SqlDBCon)
                cmd.CommandTimeout = 0
                cmd.Parameters.AddRange(bParamList.ToArray)
                xSqlUsingValues = CmdSql
                If Debugger.IsAttached Then
                    ' try to resolve the t[aram references
                    For Each p In bParamList
                        If p.SqlValue.ToString = "Null" Then
                            xSqlUsingValues = xSqlUsingValues.Replace(p.ParameterName, "NULL")
                        Else
                            xSqlUsingValues = xSqlUsingValues.Replace(p.ParameterName, mEbUtils.Squote(p.SqlValue.ToString))
                        End If
                    Next
                End If
                ReturnedID = cmd.ExecuteScalar
                If Me.MyIDField Is Nothing = False Then
                    If IsDBNull(ReturnedID) Or Not bNewrecord Then
                        ReturnedID = Me.MyIDField.Value
                    ElseIf Not IsDBNull(ReturnedID) And bNewrecord Then
                        Me.MyIDField.Value = ReturnedID
                    End If
                End If
                CloseSqlConnection()
                DoUpdate = True
            Else
                ' The same preview is built on the API path, again only for inspection.
                xSqlUsingValues = CmdSql
                If Debugger.IsAttached Then
                    ' try to resolve the t[aram references
                    For Each p In bParamList
                        If p.SqlValue.ToString = "Null" Then
                            xSqlUsingValues = xSqlUsingValues.Replace(p.ParameterName, "NULL")
                        Else
                            xSqlUsingValues = xSqlUsingValues.Replace(p.ParameterName, mEbUtils.Squote(p.SqlValue.ToString))
                        End If
                    Next
                End If
                ReturnedID = ExecuteScalerAPI(CmdSql, SqlDBCon, bParamList)
                If Me.MyIDField Is Nothing = False Then
                    If IsDBNull(ReturnedID) Or Not bNewrecord Then
                        ReturnedID = Me.MyIDField.Value
                    ElseIf Not IsDBNull(ReturnedID) And bNewrecord Then
                        Me.MyIDField.Value = ReturnedID
                    End If
                End If
                CloseSqlConnection()
                DoUpdate = True
            End If
        Catch ex As Exception
            Throw
        Finally
            CloseSqlConnection()
        End Try
        Return DoUpdate
    End Function


    ''' <summary>
    ''' The trailing space lets a Where clause be appended directly.
    ''' </summary>
    Function SqlDeleteText() As String
        Dim Sql As String
        Sql = "Delete from " & Me.FullTableName
        SqlDeleteText = Sql & " "
    End Function

    Function SqlUpdateText() As String
        Dim Sql As String = ""
        Dim CurrentField As Integer = 0
        Dim DoSet As Boolean = True
        Sql = "Update " & Me.FullTableName
        For CurrentField = 0 To Me.mFields.Count - 1
            If Not (mFields(CurrentField).IsComputed Or mFields(CurrentField).IsIdentity) Then
                If DoSet Then
                    Sql = Sql & " Set " & Me.mFields(CurrentField).SafeDbFieldName & " =" & Me.mFields(CurrentField).ParamDBFieldName
                    DoSet = False
                Else
                    Sql = Sql & ", " & Me.mFields(CurrentField).SafeDbFieldName & " =" & Me.mFields(CurrentField).ParamDBFieldName
                End If
            End If
        Next
        SqlUpdateText = Sql
    End Function

    Function SqlInsertText() As String
        Dim Sql As String = ""
        Dim CurrentField As Integer = 0
        Dim ParamIdx As Integer = 0
        Dim EndParam As Integer
        Dim lastFieldNo As Integer
        Sql = "Insert Into " & Me.FullTableName & " ("
        lastFieldNo = Me.mFields.Count - 1

        For CurrentField = 0 To lastFieldNo
            If Not (mFields(CurrentField).IsComputed Or mFields(CurrentField).IsIdentity) Then
                If Right(Sql, 1) = "(" Then
                    Sql = Sql & "" & Me.mFields(CurrentField).SafeDbFieldName & " "
                Else
                    Sql = Sql & ", " & Me.mFields(CurrentField).SafeDbFieldName & " "
                End If
            End If
        Next
        Sql = Sql & ") Values ("
        EndParam = mFields.Count - 1
        For ParamIdx = 0 To EndParam
            If Not (mFields(ParamIdx).IsComputed Or mFields(ParamIdx).IsIdentity) Then
                If Right(Sql, 1) <> "(" Then
                    Sql = Sql & ", "
                End If
                Sql = Sql & "" & Me.mFields(ParamIdx).ParamDBFieldName.ToString
            End If
        Next ParamIdx
        Sql = Sql & ")"
        SqlInsertText = Sql
    End Function

    ''' <summary>
    ''' Reads SqlUpdateValue, so it must follow a ToSqlValues load. A field built without a database
    ''' type keeps UseDbType at the enum's zero member, BigInt.
    ''' </summary>
    Function BuildSqlParams() As List(Of SqlParameter)
        Dim qp As SqlParameter
        Dim xList As New List(Of SqlParameter)
        For i As Integer = 0 To mFields.Count - 1
            If mFields(i).IsComputed = False Then
                qp = New SqlParameter
                Dim z = mFields(i).UseDbType

                qp.SqlDbType = mFields(i).UseDbType
                qp.Value = mFields(i).SqlUpdateValue
                qp.ParameterName = mFields(i).ParamDBFieldName
                xList.Add(qp)
            End If
        Next

        Return xList
    End Function

    ''' <summary>
    ''' Describes one column. Value is the editable value, OldValue the value as read, and
    ''' SqlUpdateValue the converted value sent on a write.
    ''' </summary>
    <Serializable()> Public Class clsFieldInfo
        Public Name As String = ""
        Public DbFieldName As String = ""
        Public Value As Object = ""
        Public OldValue As Object = ""
        Public SqlUpdateValue As Object = ""
        Public AllowNulls As Boolean = True
        Public DefaultValue As Object = ""
        Public DisplayFormat As String = ""
        Public Mandatory As Boolean = False
        Public FieldType As myFieldTypes
        Public IsComputed As Boolean = False
        Public IsIdentity As Boolean = False
        Public IsKeyField As Boolean = False
        Public UseDbType As SqlDbType

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A column named by its table: DbFieldName, a default value, its type, whether it must be
        ''' filled, is part of the key, is the identity or is computed, and its database type (a
        ''' DbType or a SqlDbType).
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal DbFieldName As String, ByVal DefaultValue As Object, ByVal FieldType As myFieldTypes,
                       ByVal Mandatory As Boolean, ByVal IsKeyField As Boolean, ByVal IsIdentity As Boolean, ByVal IsComputed As Boolean, ByVal DbType As Object)
            Me.Name = Name
            Me.DbFieldName = DbFieldName
            Me.DefaultValue = DefaultValue
            Me.FieldType = FieldType
            Me.Mandatory = Mandatory
            Me.IsKeyField = IsKeyField
            Me.IsIdentity = IsIdentity
            Me.IsComputed = IsComputed
            ' Values that are neither a DbType nor a SqlDbType are ignored, leaving UseDbType at
            ' its default.
            SetDbType(DbType)
        End Sub

        ''' <summary>
        ''' A column whose database name is its name, with a default value, its type and a display
        ''' format, then optionally, in order, the flags Mandatory, IsKeyField, IsIdentity and
        ''' IsComputed, the database type and AllowNulls. A DbType or SqlDbType given in any of the
        ''' later places is taken as the database type.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal DefaultValue As Object, ByVal FieldType As myFieldTypes, Optional ByVal DisplayFormat As String = "",
                       Optional ByVal Mandatory As Object = Nothing, Optional ByVal IsKeyField As Object = Nothing, Optional ByVal IsIdentity As Object = Nothing,
                       Optional ByVal IsComputed As Object = Nothing, Optional ByVal DbType As Object = Nothing, Optional ByVal AllowNulls As Object = Nothing)
            Me.Name = Name
            Me.DbFieldName = Name
            Me.DefaultValue = DefaultValue
            Me.FieldType = FieldType
            ' If() turns a Nothing format into "".
            Me.DisplayFormat = If(DisplayFormat, "")
            ' The flags are read by position, with the database type in slot 4.
            Dim flags() As Object = {Mandatory, IsKeyField, IsIdentity, IsComputed, DbType, AllowNulls}
            For i As Integer = 0 To flags.Length - 1
                If flags(i) Is Nothing Then Continue For
                ' Example: New("Qty", 0, NumericField, "", True, SqlDbType.Int) sets Mandatory
                ' True and UseDbType Int; the other flags keep their defaults.
                If TypeOf flags(i) Is System.Data.DbType OrElse TypeOf flags(i) Is SqlDbType Then
                    SetDbType(flags(i))
                ElseIf TypeOf flags(i) Is Boolean Then
                    ' A Boolean in slot 4 matches no case and is ignored, as are values of other
                    ' types such as the Integer 1.
                    Select Case i
                        Case 0 : Me.Mandatory = CBool(flags(i))
                        Case 1 : Me.IsKeyField = CBool(flags(i))
                        Case 2 : Me.IsIdentity = CBool(flags(i))
                        Case 3 : Me.IsComputed = CBool(flags(i))
                        Case 5 : Me.AllowNulls = CBool(flags(i))
                    End Select
                End If
            Next
        End Sub

        ''' <summary>
        ''' Takes a SqlDbType as it is, and a DbType as the SqlDbType a SqlParameter gives it.
        ''' </summary>
        Private Sub SetDbType(ByVal DbType As Object)
            ' Example: DbType.Int32 becomes SqlDbType.Int, and DbType.String becomes NVarChar.
            If TypeOf DbType Is SqlDbType Then
                UseDbType = CType(DbType, SqlDbType)
            ElseIf TypeOf DbType Is System.Data.DbType Then
                Dim p As New SqlParameter
                p.DbType = CType(DbType, System.Data.DbType)
                UseDbType = p.SqlDbType
            End If
        End Sub

        ''' <summary>
        ''' Example: "Order Date" and "[Order Date]" both give "[Order Date]".
        ''' </summary>
        Public ReadOnly Property SafeDbFieldName() As String
            Get
                Dim sName As String
                sName = DbFieldName.Replace("[", "")
                sName = sName.Replace("]", "")
                sName = "[" & sName & "]"
                Return sName
            End Get
        End Property

        Public ReadOnly Property ParamDBFieldName() As String
            Get
                Return "@" & DbFieldName.Replace(" ", "_")
            End Get
        End Property
    End Class

End Class

End Namespace

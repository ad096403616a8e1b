' Converts SQL parameters to and from a serializable wrapper, and runs a SQL string with those
' parameters on a new connection. A caller fills CommandType, SqlString and xParamList on an
' extSqlAccess_APIWorker, then calls DoWork, which picks RunSelectCommand (returns a DataSet) or
' RunScalerCommand (returns one value). Each run turns the wrappers into new SqlParameter objects,
' opens its own connection, executes, and closes the connection again on both success and failure.
Imports WelroDex.ObsaTo
Imports System.Data.SqlClient
Imports Support.LateBinding

Namespace WelroDex.SportalRestAPI
Module rest_modExternlSqlAccess

    ''' <summary>
    ''' Copies name, type, direction, size and value from each wrapper into a new SqlParameter.
    ''' Nothing in gives Nothing out, and an empty list gives an empty list. A SqlParameter can
    ''' belong to only one command's collection, so each run builds new ones.
    ''' </summary>
    Public Function ConvertFromXParamsList(ByVal FromList As List(Of SQLParamSerializationWrapper)) As List(Of SqlParameter)
        If FromList Is Nothing Then Return Nothing
        Dim RetValue = New List(Of SqlParameter)
        For idx As Integer = 0 To FromList.Count - 1
            Dim fromItem = FromList(idx)
            Dim toItem = New SqlParameter
            toItem.ParameterName = fromItem.ParameterName
            toItem.DbType = fromItem.DbType
            toItem.Direction = fromItem.Direction
            toItem.Size = fromItem.Size
            ' A parameter whose Value is Nothing counts as not supplied, so Nothing becomes DBNull
            ' and is sent as SQL NULL.
            toItem.Value = If(fromItem.Value Is Nothing, System.DBNull.Value, fromItem.Value)
            RetValue.Add(toItem)
        Next
        Return RetValue
    End Function

    ''' <summary>
    ''' Reverse of ConvertFromXParamsList. Values are copied as they are, so DBNull stays DBNull and
    ''' does not turn back into Nothing.
    ''' </summary>
    Public Function ConvertToXParamsList(ByVal FromList As List(Of SqlParameter)) As List(Of SQLParamSerializationWrapper)
        If FromList Is Nothing Then Return Nothing
        Dim RetValue = New List(Of SQLParamSerializationWrapper)
        For idx As Integer = 0 To FromList.Count - 1
            Dim fromItem = FromList(idx)
            Dim toItem = New SQLParamSerializationWrapper()

            With fromItem
                toItem.DbType = .DbType
                toItem.Direction = .Direction
                toItem.ParameterName = .ParameterName
                toItem.Size = .Size
                toItem.Value = .Value
            End With
            RetValue.Add(toItem)
        Next
        Return RetValue
    End Function

    ''' <summary>
    ''' Every property reads and writes the inner SqlParameter. That field is NonSerialized, so the
    ''' five public properties are the data that crosses a serialization boundary.
    ''' </summary>
    <Serializable> Public Class SQLParamSerializationWrapper
        <NonSerialized> Private sqlParam As SqlParameter

        Public Sub New()
            sqlParam = New SqlParameter
        End Sub

        ''' <summary>
        ''' Wraps the given instance without copying it, so the setters change the caller's
        ''' parameter.
        ''' </summary>
        Public Sub New(ByVal param As SqlParameter)
            sqlParam = param
        End Sub


        Public Property DbType As System.Data.DbType
            Get
                Return sqlParam.DbType
            End Get
            Set(ByVal value As System.Data.DbType)
                sqlParam.DbType = value
            End Set
        End Property

        Public Property Direction As ParameterDirection
            Get
                Return sqlParam.Direction
            End Get
            Set(ByVal value As ParameterDirection)
                sqlParam.Direction = value
            End Set
        End Property

        Public Property ParameterName As String
            Get
                Return sqlParam.ParameterName
            End Get
            Set(ByVal value As String)
                sqlParam.ParameterName = value
            End Set
        End Property

        Public Property Size As Integer
            Get
                Return sqlParam.Size
            End Get
            Set(ByVal value As Integer)
                sqlParam.Size = value
            End Set
        End Property

        Public Property Value As Object
            Get
                Return sqlParam.Value
            End Get
            Set(ByVal value As Object)
                sqlParam.Value = value
            End Set
        End Property

    End Class

    Public Class extSqlAccess
        Public Enum eSqlCommandType
            [select] = 0
            update = 1
        End Enum
        Public CommandType As eSqlCommandType = eSqlCommandType.select
        Public xParamList As List(Of SQLParamSerializationWrapper)
        Public UserConnectionString As String
        Public SqlString As String
    End Class

    Public Class extSqlAccess_APIWorker
        Inherits extSqlAccess

        ''' <summary>
        ''' Dispatches on CommandType. Any value other than the two enum members returns Nothing.
        ''' </summary>
        Public Function DoWork() As Object

            Dim cmdType As eSqlCommandType = CommandType

            Select Case cmdType
                Case eSqlCommandType.select
                    Return RunSelectCommand()
                Case eSqlCommandType.update
                    Return RunScalerCommand()
            End Select

            Return Nothing
        End Function

        Public Function RunScalerCommand() As Object
            Dim cnn As clsSqlConnection
            Dim cmd As SqlCommand
            Dim sString As String
            Dim u As Utils
            Dim sParams As List(Of SqlParameter)

            cnn = CType(VbInteropHelpers.CreateSqlConnection(), clsSqlConnection)
            cmd = New SqlCommand(SqlString, cnn.Connection)
            u = New Utils
            ' A timeout of 0 makes the command wait with no time limit.
            cmd.CommandTimeout = 0

            sParams = Nothing

            If Not xParamList Is Nothing Then
                sParams = ConvertFromXParamsList(xParamList)
            End If

            If Not sParams Is Nothing Then
                For Each p As SqlParameter In sParams
                    cmd.Parameters.Add(p)
                Next
            End If

            sString = SqlString

            ' Only with a debugger attached, builds a copy of the SQL with each parameter name
            ' replaced by its value, for inspection. The command still runs with the real
            ' parameters. Replace is plain text, so with @p1 and @p10 the first replacement also
            ' changes the start of @p10.
            If Debugger.IsAttached AndAlso Not sParams Is Nothing Then

                '=====> build a list of substitute constants for the params
                For Each p As SqlParameter In sParams

                    ' A value whose text equals message 44792 is replaced by message 31428 rather
                    ' than by a quoted value.
                    If p.SqlValue.ToString = StringTable.StringTable.GetMessageText(44792) Then
                        sString = sString.Replace(p.ParameterName, StringTable.StringTable.GetMessageText(31428))
                    Else
                        sString = sString.Replace(p.ParameterName, u.Squote(p.SqlValue.ToString))
                    End If

                Next
            End If

            Dim iRetValue As Integer = -1
            cnn.ConnectionOpen()

            Try

                ' ExecuteScalar returns the first column of the first row. Here it is implicitly
                ' converted to Integer.
                iRetValue = cmd.ExecuteScalar()

            Catch ex As Exception
                ' Closes the connection before rethrowing, so a failed command does not leave it
                ' open.
                cnn.ConnectionClose()
                Throw
            End Try

            cnn.ConnectionClose()

            Return iRetValue

        End Function

        ''' <summary>
        ''' Fills one table in a new DataSet. The table is named by message 30874, and callers look
        ''' up the result by that name.
        ''' </summary>
        Public Function RunSelectCommand() As DataSet
            Dim cnn As clsSqlConnection
            Dim sqlAdapter As SqlDataAdapter
            Dim sParams As List(Of SqlParameter)

            cnn = CType(VbInteropHelpers.CreateSqlConnection(), clsSqlConnection)
            Dim ds As New DataSet
            Dim u As New Utils
            Try
                sParams = Nothing

                If Not xParamList Is Nothing Then
                    sParams = ConvertFromXParamsList(xParamList)
                End If

                ' The connection is opened before Fill. Fill leaves an already open connection
                ' open, so it must be closed explicitly afterwards.
                cnn.ConnectionOpen()
                sqlAdapter = New SqlDataAdapter(SqlString, cnn.Connection)
                sqlAdapter.SelectCommand.CommandTimeout = 0

                Try

                    If Not sParams Is Nothing Then
                        For Each p As SqlParameter In sParams
                            sqlAdapter.SelectCommand.Parameters.Add(p)
                        Next
                    End If

                    sqlAdapter.Fill(ds, StringTable.StringTable.GetMessageText(30874))
                    Dim y = ds.Tables(StringTable.StringTable.GetMessageText(30874))

                    cnn.ConnectionClose()
                    Return ds

                Catch ex As Exception
                    If Debugger.IsAttached Then
                        ' Stops in the debugger at the failure before the exception is rethrown.
                        Debugger.Break()
                    End If
                    Throw
                End Try

            Catch ex As Exception
                Throw
            Finally
                ' Runs on every path, including after the successful Return inside the inner Try.
                cnn.ConnectionClose()

            End Try
            Return ds

        End Function

    End Class

End Module
End Namespace

' Wraps one SqlClient connection held in mycon and runs SQL text on it. The parameterless
' constructor takes its connection string from GetConFromConfig, then opens and closes once. The
' other constructor builds a string with MakeSqlClientCon, which returns an already opened
' connection. GetDataTable and ExecuteNonQuery call ConnectionOpen and leave the connection open;
' Close and Dispose close it. When the connection's DataSource equals message text 100686,
' UsingAPI is set and the open and close helpers return True without touching the connection.
Imports System.Data.SqlClient

Namespace WelroDex
Public Class clsSqlConnection : Implements IDisposable
    Dim util As New ebutils
    Private WithEvents mycon As New SqlClient.SqlConnection
    ''' <summary>
    ''' Field initializers run in declaration order, so this call to GetConFromConfig happens before
    ''' UsingAPI's own initializer later assigns False.
    ''' </summary>
    Public mConnectionStr As String = GetConFromConfig()

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If mycon IsNot Nothing Then
                If mycon.State = ConnectionState.Open Then
                    mycon.Close()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function Squote(ByVal Item As String) As String
        ' Wraps Item with message text 32296 on both sides; a Nothing Item throws at ToString.
        Return StringTable.StringTable.GetMessageText(32296) & Item.ToString() & StringTable.StringTable.GetMessageText(32296)
    End Function

    Public Sub New()
        mycon = New SqlClient.SqlConnection
        ' A fresh connection has no connection string yet, so this compares its empty DataSource
        ' with message text 100686.
        UsingAPI = (mycon.DataSource = StringTable.StringTable.GetMessageText(100686))
        ' The open-then-close pass checks the configured string early: an open failure is thrown
        ' out of the constructor.
        OpenAPIConnection()
        CloseAPIConnection()
    End Sub

    Public Sub New(ByVal Svrname As String, ByVal uid As String, ByVal pwd As String, ByVal db As String, Optional ByVal TimeOut As String = "60", Optional ByVal Mars As String = "")
        ' When both open attempts fail, the open exception reaches the caller.
        mycon = MakeSqlClientCon(Svrname, uid, pwd, db, TimeOut, Mars)
    End Sub

    Public Function MakeSqlClientCon(ByVal Svrname As String, ByVal uid As String, ByVal pwd As String, ByVal db As String, Optional ByVal TimeOut As String = "60", Optional ByVal Mars As String = "") As SqlClient.SqlConnection
        Dim con As New SqlClient.SqlConnection
        Dim constr As String
        Dim tries As Integer

        ' Both message texts are stripped from the database name before it is placed in the
        ' string.
        db = Replace(db, StringTable.StringTable.GetMessageText(33694), "")
        db = Replace(db, StringTable.StringTable.GetMessageText(27660), "")
        constr = StringTable.StringTable.GetMessageText(33700) & Svrname & StringTable.StringTable.GetMessageText(33728) & db
        ' An empty uid selects one fixed segment; otherwise uid and pwd are embedded between
        ' message-text separators.
        If uid = "" Then
            constr &= StringTable.StringTable.GetMessageText(33766)
        Else
            constr &= StringTable.StringTable.GetMessageText(33822) & uid & StringTable.StringTable.GetMessageText(33844) & pwd & StringTable.StringTable.GetMessageText(33868)
        End If
        constr &= StringTable.StringTable.GetMessageText(33874)
        ' Only emptiness of Mars matters; any non-empty value selects segment 34006.
        If Mars <> "" Then
            constr &= StringTable.StringTable.GetMessageText(34006)
        Else
            constr &= StringTable.StringTable.GetMessageText(34074)
        End If
        constr &= StringTable.StringTable.GetMessageText(100696)
        Try
            ' Appends the executing assembly's name followed by the current hour, e.g.
            ' "WelroDex14" at 14:30, so the value changes hourly.
            constr = constr & StringTable.StringTable.GetMessageText(33968) & System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & Hour(Now).ToString()
            constr &= StringTable.StringTable.GetMessageText(33868)
        Catch ex As Exception
        End Try
        con.ConnectionString = constr
' The open is tried exactly twice. The first failure sets tries to 1 and jumps back; the second
' failure rethrows the exception.
TryOpen:
        Try
            tries += 1
            con.Open()
        Catch ex As Exception
            If tries <= 1 Then GoTo TryOpen
            Throw
        End Try
        Return con
    End Function

    Public Property ConnectionStr() As String
        Get
            ' An empty field is refilled from GetConFromConfig on each read.
            If mConnectionStr = "" Then mConnectionStr = GetConFromConfig()
            Return mConnectionStr
        End Get
        Set(ByVal value As String)
            mConnectionStr = value
        End Set
    End Property

    Public Property Connection() As SqlClient.SqlConnection
        Get
            ' The getter creates a connection when none is held, so callers never receive Nothing.
            If mycon Is Nothing Then
                mycon = New SqlConnection
                mycon.ConnectionString = GetConFromConfig()
            End If

            Return mycon
        End Get
        Set(ByVal value As SqlClient.SqlConnection)
            mycon = value
        End Set
    End Property

    Function ConnectionOpen() As Boolean
        ' With UsingAPI set, the Connection getter always supplies a connection, so this returns
        ' True without opening.
        If UsingAPI = False Then
            ConnectionOpen = OpenAPIConnection()
        Else
            If Connection Is Nothing Then
                ConnectionOpen = OpenAPIConnection()
            Else
                ConnectionOpen = True
            End If
        End If
    End Function

    Public Function ConnectionClose() As Boolean
        ' Mirrors ConnectionOpen: with UsingAPI set and a connection present nothing is closed.
        If UsingAPI Then
            If (Connection IsNot Nothing) Then
                Return True
            Else
                Return CloseAPIConnection()
            End If
        Else
            Return CloseAPIConnection()
        End If
    End Function

	''' <summary>
	''' May be set by GetConFromConfig, OpenAPIConnection or the parameterless constructor; once
	''' True, open and close become no-ops.
	''' </summary>
	Public UsingAPI As Boolean = False
	Private disposedValue As Boolean

	Private Function OpenAPIConnection() As Boolean
		Dim timedOut As Boolean = False
		Dim connStr As String = ""
		Dim conn As SqlConnection

		connStr = ConnectionStr
		' Does not return until ConnectionStr yields a non-empty string.
		Do While String.IsNullOrEmpty(connStr)
			connStr = ConnectionStr
		Loop

		If Not IsReference(mycon) Then
			mycon = New SqlConnection
			mycon.ConnectionString = connStr
		End If
		If IsNothing(mycon) Then
			mycon = New SqlConnection
			mycon.ConnectionString = connStr
		End If
		If mycon.DataSource = "" Then
			mycon.ConnectionString = connStr
		End If
		' Matching DataSource marks the API mode and skips every state check and open below.
		If mycon.DataSource = StringTable.StringTable.GetMessageText(100686) Then
			UsingAPI = True
			Return True
		End If

		conn = mycon
		Do While conn.State = ConnectionState.Connecting
			System.Threading.Thread.Sleep(1)
		Loop
		System.Threading.Thread.Sleep(1)
		' Records that an open is needed before waiting on busy states, since the state can change
		' during the waits.
		If conn.State = ConnectionState.Broken OrElse conn.State = ConnectionState.Closed Then
			timedOut = True
			If String.IsNullOrEmpty(conn.ConnectionString) Then
				If conn.State <> ConnectionState.Connecting Then
					conn.ConnectionString = connStr
				End If
			End If
		End If

		Do While conn.State = ConnectionState.Connecting _
		 Or conn.State = ConnectionState.Executing _
		 Or conn.State = ConnectionState.Fetching
			System.Threading.Thread.Sleep(1)
		Loop

		Try
			' Only a Closed connection is opened; Broken is flagged but not reopened, and an
			' already open connection falls through to return True.
			If timedOut And (conn.State = ConnectionState.Closed Or conn.State = ConnectionState.Broken) Then
				If conn.State = ConnectionState.Closed Then
					If conn.ConnectionString Is Nothing Then
						conn.ConnectionString = connStr
					End If
					conn.Open()
				End If
			End If
		Catch ex As Exception
			' Open failures reach the caller here, as in MakeSqlClientCon.
			Throw
		End Try

		conn = Nothing
		Return True
	End Function

	Private Function CloseAPIConnection() As Boolean
		Dim conn As SqlConnection
		Dim doClose As Boolean

		' With UsingAPI set the connection is left as it is.
		If UsingAPI Then
			Return True
		End If

		doClose = True
		conn = Connection
		' The close decision is taken from the state before the waits; a Broken or Closed
		' connection is not closed again.
		If conn.State = ConnectionState.Broken OrElse conn.State = ConnectionState.Closed Then
			doClose = False
		End If
		Do While conn.State = ConnectionState.Connecting
			System.Threading.Thread.Sleep(1)
		Loop
		Do While conn.State = ConnectionState.Executing
			System.Threading.Thread.Sleep(1)
		Loop
		Do While conn.State = ConnectionState.Fetching
			System.Threading.Thread.Sleep(1)
		Loop

		Try
			If doClose Then
				Connection.Close()
			End If
		Catch ex As Exception
			Throw
		End Try

		conn = Nothing
		Return True
	End Function

    ''' <summary>
    ''' Runs a select on this connection and returns its rows.
    ''' </summary>
    Public Function GetDataTable(ByVal Sql As String) As DataTable
        Dim dt As New DataTable
        ' The connection stays open afterwards; Close or Dispose must be called to release it.
        ConnectionOpen()
        Using da As New SqlDataAdapter(Sql, Connection)
            da.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' Runs an insert, update or delete on this connection; returns the rows it changed.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal Sql As String) As Integer
        ConnectionOpen()
        Using cmd As New SqlCommand(Sql, Connection)
            ' The count comes from SqlCommand.ExecuteNonQuery and the command is disposed on
            ' return.
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Sub RunQuery(ByVal Sql As String)
        ExecuteNonQuery(Sql)
    End Sub

    Public Sub Close()
        ConnectionClose()
    End Sub

    ' change of state handler
    Public Sub Conschange(ByVal sender As Object, ByVal e As System.EventArgs) Handles mycon.StateChange
        Dim CS As ConnectionState = Me.Connection.State
    End Sub

    Public Function GetConFromConfig() As String
        ' The returned string is message text 100736, not a value read from a configuration file.
        Dim constr As String = StringTable.StringTable.GetMessageText(100736)
        Dim con As New SqlClient.SqlConnection
        ' Setting ConnectionString lies outside the Try, so a string SqlConnection rejects raises
        ' to the caller; only the DataSource check is guarded.
        con.ConnectionString = constr.ToString()
        Try
            If con.DataSource = StringTable.StringTable.GetMessageText(100686) Then
                UsingAPI = True
            End If
        Catch ex As Exception
        End Try
        Return constr
    End Function
    End Class
End Namespace

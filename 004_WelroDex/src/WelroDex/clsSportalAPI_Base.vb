Namespace WelroDex
''' <summary>
''' The web client of the staff portal that clsSportalAPI builds its calls on. An end point (or a
''' CGI or method call) is fetched from the portal's host as a path and query string; SQL is posted
''' to the path named after its call type ("sqlquery", "sqlcommand"), with the text as the body. The reply is text (tab separated
''' or XML) or, for VbDatatable, a DataTable read from tab-separated text whose first line holds
''' the column names. A call that still fails after the retries returns its exception.
''' </summary>
Public Class clsSportalAPI_Base

    Public Enum eApiCallType
        EndPoint
        SQLQuery
        SqlCommand
        Cgi
        Method
    End Enum

    Public Enum eReturnAs
        TabString
        XmlString
        VbDatatable
    End Enum

    Public Enum eBlobactions
        GetData
        SetData
    End Enum

    Protected ReadOnly Host As String
    Protected ReadOnly UseSSL As Boolean
    Protected ReadOnly QueryTimeout As Integer

    Public Sub New(ByVal OverRideHost As String, Optional ByVal UseSSL As Boolean = True, Optional ByVal QueryTimeout As Integer = 600000)
        Me.Host = If(OverRideHost, "")
        Me.UseSSL = UseSSL
        Me.QueryTimeout = QueryTimeout
    End Sub

    ''' <summary>
    ''' The portal's address: the host as given when it names its scheme, else with https (or http
    ''' without SSL) put before it.
    ''' </summary>
    Public ReadOnly Property BaseAddress As String
        Get
            If Host.Contains("://") Then Return Host.TrimEnd("/"c)
            Return If(UseSSL, "https://", "http://") & Host.TrimEnd("/"c)
        End Get
    End Property

    ''' <summary>
    ''' A call whose text names its own type: Chr(254) and the type's name follow the path, and any
    ''' further parameters follow the name, e.g. "action?x=1" &amp; Chr(254) &amp; "Method&amp;y=2". Without
    ''' a type it is an end point. The reply comes back as text, with no retries.
    ''' </summary>
    Public Function RunAPIQuery(ByVal Query As String) As Object
        Dim callType As eApiCallType = eApiCallType.EndPoint
        Dim marker As Integer = If(Query, "").IndexOf(Chr(254))
        If marker >= 0 Then
            Dim rest As String = Query.Substring(marker + 1)
            Dim amp As Integer = rest.IndexOf("&"c)
            Dim typeName As String = If(amp >= 0, rest.Substring(0, amp), rest)
            [Enum].TryParse(typeName, True, callType)
            Query = Query.Substring(0, marker) & If(amp >= 0, rest.Substring(amp), "")
        End If
        Return RunAPIQuery(Query, callType, eReturnAs.TabString, 0)
    End Function

    Public Function RunAPIQuery(ByVal Query As String, ByVal CallType As eApiCallType, ByVal ReturnAs As eReturnAs, ByVal Retries As Integer) As Object
        Dim lastError As Exception = Nothing
        For attempt As Integer = 0 To Math.Max(0, Retries)
            Try
                Dim reply As String
                Using client As New SportalUtils.WebClient(QueryTimeout)
                    client.Encoding = System.Text.Encoding.UTF8
                    If CallType <> eApiCallType.SQLQuery AndAlso CallType <> eApiCallType.SqlCommand Then
                        reply = client.DownloadString(BaseAddress & "/" & If(Query, "").TrimStart("/"c))
                    Else
                        client.Headers(Net.HttpRequestHeader.ContentType) = "text/plain; charset=utf-8"
                        reply = client.UploadString(BaseAddress & "/" & CallType.ToString.ToLowerInvariant, "POST", If(Query, ""))
                    End If
                End Using
                If ReturnAs = eReturnAs.VbDatatable Then Return TabTextToTable(reply)
                Return reply
            Catch ex As Net.WebException
                lastError = ex
            End Try
        Next
        Return lastError
    End Function

    ''' <summary>
    ''' Reads tab-separated lines into a table of text columns named by the first line.
    ''' </summary>
    Public Shared Function TabTextToTable(ByVal Text As String) As DataTable
        Dim table As New DataTable
        If String.IsNullOrEmpty(Text) Then Return table
        Dim lines() As String = Text.Replace(vbCrLf, vbLf).Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        If lines.Length = 0 Then Return table
        For Each name As String In lines(0).Split(ControlChars.Tab)
            Dim colName As String = name
            Dim n As Integer = 1
            While table.Columns.Contains(colName)
                n += 1
                colName = name & n
            End While
            table.Columns.Add(colName, GetType(String))
        Next
        For i As Integer = 1 To lines.Length - 1
            Dim fields() As String = lines(i).Split(ControlChars.Tab)
            Dim row As DataRow = table.NewRow
            For c As Integer = 0 To Math.Min(fields.Length, table.Columns.Count) - 1
                row(c) = fields(c)
            Next
            table.Rows.Add(row)
        Next
        Return table
    End Function

End Class
End Namespace

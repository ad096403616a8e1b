' Stand-in for the QuickBooks SDK's COM session manager (QBFC, namespace Interop.QBFC10). There is no
' QuickBooks on this machine: the manager and its request sets are made and filled as usual, but
' opening a connection or a session throws a COMException, as QBFC does when QuickBooks cannot be
' reached; ending a session or closing a connection that is not open does nothing. A qbXML reply
' (from a hosted service) is read into a response set. Only the members the program calls.
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace Interop.QBFC10

    ''' <summary>Kinds of response, numbered in name order (callers test the employee query as 1002).</summary>
    Public Enum ENResponseType
        rtClassQueryRs = 1000
        rtCustomerQueryRs = 1001
        rtEmployeeQueryRs = 1002
        rtPayrollItemWageQueryRs = 1003
        rtTimeTrackingQueryRs = 1004
    End Enum

    Public Class QBSessionManager
        ' Class not registered: what COM reports when the QuickBooks application cannot be started.
        Private Const NotInstalled As Integer = &H80040154

        Public Function CreateMsgSetRequest(ByVal country As String, ByVal majorVersion As Short, ByVal minorVersion As Short) As IMsgSetRequest
            Return New IMsgSetRequest(country, majorVersion, minorVersion)
        End Function

        Public Sub OpenConnection(ByVal appId As String, ByVal appName As String)
            Throw New COMException("Could not start QuickBooks: it is not installed on this machine.", NotInstalled)
        End Sub

        Public Sub BeginSession(ByVal companyFile As String, ByVal openMode As Integer)
            Throw New COMException("A QuickBooks session cannot begin: there is no connection to QuickBooks.", NotInstalled)
        End Sub

        Public Function DoRequests(ByVal request As IMsgSetRequest) As IMsgSetResponse
            Throw New COMException("The request cannot be sent: no QuickBooks session is open.", NotInstalled)
        End Function

        ''' <summary>No session can be open, so there is nothing to end.</summary>
        Public Sub EndSession()
        End Sub

        ''' <summary>No connection can be open, so there is nothing to close.</summary>
        Public Sub CloseConnection()
        End Sub

        ''' <summary>Reads a qbXML reply: one response per element under QBXMLMsgsRs, with its status.</summary>
        Public Function ToMsgSetResponse(ByVal qbXmlText As String, ByVal country As String, ByVal majorVersion As Short, ByVal minorVersion As Short) As IMsgSetResponse
            Dim doc As XDocument = XDocument.Parse(qbXmlText)
            Dim list As New ResponseList
            Dim msgs As XElement = doc.Descendants("QBXMLMsgsRs").FirstOrDefault()
            If msgs IsNot Nothing Then
                For Each rs As XElement In msgs.Elements()
                    list.Items.Add(New Response(rs))
                Next
            End If
            Return New MsgSetResponse With {.ResponseList = list}
        End Function
    End Class

    Friend Class MsgSetResponse
        Implements IMsgSetResponse
        Public Property ResponseList As IResponseList Implements IMsgSetResponse.ResponseList
    End Class

    Friend Class ResponseList
        Implements IResponseList
        Friend ReadOnly Items As New List(Of IResponse)
        Public ReadOnly Property Count As Integer Implements IResponseList.Count
            Get
                Return Items.Count
            End Get
        End Property
        Public Function GetAt(ByVal index As Integer) As IResponse Implements IResponseList.GetAt
            Return Items(index)
        End Function
    End Class

    ''' <summary>One response of a reply: status from the element's attributes, kind from its name.</summary>
    Friend Class Response
        Implements IResponse
        Private ReadOnly _type As New IQBENResponseTypeType
        Private ReadOnly _code As Integer
        Private ReadOnly _message As String
        Private ReadOnly _severity As String

        Friend Sub New(ByVal rs As XElement)
            Integer.TryParse(CStr(rs.Attribute("statusCode")), _code)
            _message = If(CStr(rs.Attribute("statusMessage")), "")
            _severity = If(CStr(rs.Attribute("statusSeverity")), "")
            Dim kind As ENResponseType
            If [Enum].TryParse("rt" & rs.Name.LocalName, kind) Then _type.SetValue(kind)
        End Sub

        Public ReadOnly Property StatusCode As Integer Implements IResponse.StatusCode
            Get
                Return _code
            End Get
        End Property
        Public ReadOnly Property StatusMessage As String Implements IResponse.StatusMessage
            Get
                Return _message
            End Get
        End Property
        Public ReadOnly Property StatusSeverity As String Implements IResponse.StatusSeverity
            Get
                Return _severity
            End Get
        End Property
        Public ReadOnly Property Type As IQBENResponseTypeType Implements IResponse.Type
            Get
                Return _type
            End Get
        End Property
        ''' <summary>The returned records are not read into objects.</summary>
        Public ReadOnly Property Detail As Object Implements IResponse.Detail
            Get
                Return Nothing
            End Get
        End Property
    End Class
End Namespace

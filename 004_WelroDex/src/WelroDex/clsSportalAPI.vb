' Builds query-string requests for two calls on a remote API: updating a leave code and actioning
' a leave request. Both are sent through the base class's RunAPIQuery. Each public function either
' returns the finished URL unsent when BatchThis is True, or sends it and turns the reply into
' True or False. For an unexpected reply type, it first shows the reply in a message box over
' ParentForm. The constructors pass the host, SSL flag and timeout to the base class.
Imports WelroDex.ObsaTo

Namespace WelroDex
Public Class clsSportalAPI
    Inherits WelroDex.clsSportalAPI_Base

    ''' <summary>
    ''' The default timeout of 600000 milliseconds is ten minutes, and GenerateLoggedMessages stays
    ''' False with this constructor.
    ''' </summary>
    Sub New(OverRideHost As String, Optional UseSSL As Boolean = True, Optional QueryTimeout As Integer = 600000)
        MyBase.New(OverRideHost, UseSSL, QueryTimeout)

    End Sub

    ''' <summary>Whether the calls of this client are to be logged.</summary>
    Public ReadOnly GenerateLoggedMessages As Boolean

    ''' <summary>
    ''' A client over SSL that waits ConnectionTimeOut milliseconds for each reply.
    ''' </summary>
    Sub New(OverRideHost As String, GenerateLoggedMessages As Boolean, ConnectionTimeOut As Integer, Optional UseSSL As Boolean = True)
        MyBase.New(OverRideHost, UseSSL, ConnectionTimeOut)
        ' A ReadOnly field can only be assigned in a constructor, and this is the only place it is
        ' set.
        Me.GenerateLoggedMessages = GenerateLoggedMessages
    End Sub

#Region "Leave Codes"
    ''' <summary>
    ''' Declared without an As clause, so it returns Object: the URL String when batching, otherwise
    ''' a Boolean.
    ''' </summary>
    Public Function UpdateLeaveCodesOnSportal(ParentForm As Form, LeaveCodeRec As clsSportalLeavecodes, BatchThis As Boolean)
        Dim ApiUrl As String
        Dim check As Object

        ApiUrl = "api/leavecode/update?"
        If LeaveCodeRec.CodeType = "<code type>" Then
            ApiUrl = "<leave code url>"
        End If

        ApiUrl &= "&LeaveCodeID=" & LeaveCodeRec.LeaveCodesID
        ' Appending an empty string turns Nothing into an empty string, because
        ' Uri.EscapeDataString throws on a null argument.
        ApiUrl &= "&SiteCode=" & Uri.EscapeDataString(LeaveCodeRec.SiteCode & "")
        ApiUrl &= "&PayGroup=" & Uri.EscapeDataString(LeaveCodeRec.PayGroup & "")
        ApiUrl &= "&CodeType=" & Uri.EscapeDataString(LeaveCodeRec.CodeType & "")
        ApiUrl &= "&LeaveCode=" & Uri.EscapeDataString(LeaveCodeRec.LeaveCode & "")
        ' Boolean values concatenate as the text True or False and are sent unescaped.
        ApiUrl &= "&LeaveCodeActive=" & LeaveCodeRec.LeaveCodeActive
        ApiUrl &= "&IsBookable=" & LeaveCodeRec.IsBookable
        ApiUrl &= "&isViewable=" & LeaveCodeRec.isViewable

        If BatchThis Then
            Return ApiUrl
        End If

        check = RunAPIQuery(ApiUrl, eApiCallType.EndPoint, eReturnAs.TabString, 0)
        ' Select Case True takes the first Case whose expression is True, so a String reply is
        ' tested before the type-name check.
        Select Case True
            Case TypeOf check Is String
                If check.ToString.ToUpper.Contains("<result code>") Then
                    Return True
                Else
                    ' Late-bound call of the named method on the reply string; an empty reply also
                    ' counts as success.
                    Return CallByName(check, "<string method>", CallType.Get, "<result code>") Or check = ""
                End If
            Case check.GetType.Name = "ErrMsg"
                ' A reply whose type is named ErrMsg is decoded with the system default encoding
                ' and must equal the code exactly.
                Return System.Text.Encoding.Default.GetString(check) = "<result code>"
            Case Else
                ' Any other reply type is shown to the user and treated as failure.
                Call MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, check.ToString, MsgBoxStyle.OkOnly, Nothing)
                Return False
        End Select

    End Function
#End Region

#Region "Leave Requests"
    Public Function ActionLeaveRequest(ParentForm As Form, ReqId As String, WhoApproved As String, ActionStr As String, Comments As String, ApprovalComments As String, BatchThis As Boolean)
        Dim ApiUrl As String
        Dim check As Object
        Dim WhenActioned As Date
        Dim AuditInfo As modSportal.clLocalAuditInfoForSportal

        ApiUrl = ""
        WhenActioned = Now
        AuditInfo = New modSportal.clLocalAuditInfoForSportal

        ' An ActionStr matching no case leaves ApiUrl empty before the parameters are appended.
        Select Case ActionStr
            Case "<action 1>"
                ApiUrl = "api/leaverequest/update?"
            Case "<action 2>"
                ApiUrl = "<leave request url 2>"
            Case "<action 3>"
                ApiUrl = "<leave request url 3>"
            Case "<action 4>"
                ApiUrl = "<leave request url 4>"
        End Select

        ApiUrl &= "LeaveRequestID=" & ReqId.ToString
        ApiUrl &= "&ActionStr=" & ActionStr
        ApiUrl &= "&WhoApproved=" & WhoApproved

        ' 24-hour time with milliseconds, such as 14:05:09.250.
        ApiUrl &= "&when_actioned=" & WhenActioned.ToString("yyyy-MM-dd HH:mm:ss.fff")
        ApiUrl &= "<audit info parameter>" & AuditInfo.ToString

        ' Comments are sent only when non-blank after trimming.
        If Trim(Comments) <> "" Then ApiUrl &= "&leave_approval_reason=" & Uri.EscapeDataString(Comments)
        If Trim(ApprovalComments) <> "" Then ApiUrl &= "&ApprovalComments=" & Uri.EscapeDataString(ApprovalComments)

        If BatchThis Then
            Return ApiUrl
        End If

        check = RunAPIQuery(ApiUrl, eApiCallType.EndPoint, eReturnAs.TabString, 0)
        Select Case True
            Case TypeOf check Is String
                If check.ToString.ToUpper.Contains("<result code>") Then
                    Return True
                Else
                    ' Unlike the leave-code update, a String reply lacking the code counts as
                    ' failure.
                    Return False
                End If
            Case check.GetType.Name = "ErrMsg"
                Return System.Text.Encoding.Default.GetString(check) = "<result code>"
            Case Else
                Call MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, check.ToString, MsgBoxStyle.OkOnly, Nothing)
                Return False
        End Select

    End Function
#End Region

End Class
End Namespace

' Data-access helpers for portal setup: each class keeps one table row in public fields and moves
' it to or from the server through Run_SportalSqlCmd and Get_SportalTable. Every value is put into
' the SQL text by passing it through Utils.EscapeSql and then Squote. The add and update methods
' check DisableChangesToDataOnServer and send nothing when it is True. Read methods fill the
' instance from the first matching row and return whether a row was found. For password recovery,
' DoAdUpdate reads by email first and then picks update or insert.
Imports System.IO.Directory
Imports WelroDex.Cloud.Server.modServer
Imports WelroDex.Cloud.Session.modSession

Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits Form

    Partial Public Class clEmailApprovalPeople

        ''' <summary>
        ''' Inserts the current fields as a new row without checking for an existing one. Only
        ''' EmailType, ApprovalEmailAddr and ApprovalName are trimmed, while SiteCode, Department,
        ''' WhenChanged and WhoChanged are sent as they are.
        ''' </summary>
        Public Sub DoAdd()

            If DisableChangesToDataOnServer = False Then

                Dim iU As New Utils
                Run_SportalSqlCmd("Insert into tblEmailApprovalPeople " &
                                    "(SiteCode, Department, EmailType, ApprovalEmailAddr, ApprovalName, WhenChanged, WhoChanged) " &
                                  "Values (" & iU.Squote(iU.EscapeSql(SiteCode)) & ", " &
                                    iU.Squote(iU.EscapeSql(Department)) & ", " &
                                    iU.Squote(iU.EscapeSql(EmailType.Trim)) & ", " &
                                    iU.Squote(iU.EscapeSql(ApprovalEmailAddr.Trim)) & ", " &
                                    iU.Squote(iU.EscapeSql(ApprovalName.Trim)) & ", " &
                                    iU.Squote(iU.EscapeSql(WhenChanged)) & ", " &
                                    iU.Squote(iU.EscapeSql(WhoChanged)) &
                                  ")")
            End If

        End Sub
    End Class

    Public Class cls_PasswordRecovery
        Public RecoverRequestID As Integer
        Public GUID As String
        Public EmailAddress As String
        Public RequestDate As String
        Public Expires As String

        ''' <summary>
        ''' Matches the email exactly and copies only the first row if several match. Any exception
        ''' is swallowed and gives False, but fields assigned before the failure keep their new
        ''' values.
        ''' </summary>
        Public Function DoRead(Email As String) As Boolean

            Dim FoundPWrecRec As Boolean

            Dim Results As DataTable
            Dim iU As New Utils
            ' RecoverRequestID is aliased as UID, and the * still returns the original column as
            ' well.
            Dim Criteria As String = "Select RecoverRequestID as UID, * From tblPasswordResetRequests "

            Criteria = Criteria & " Where EmailAddress = " & iU.Squote(iU.EscapeSql(Email))

            Try

                Results = Get_SportalTable(Criteria)

                ' ToString turns DBNull columns into empty strings, so a found row never leaves
                ' these fields as Nothing.
                If Results.Rows.Count > 0 Then
                    ' We found a password recovery entry for this account
                    RecoverRequestID = CInt(Results.Rows(0).Item("UID").ToString)
                    GUID = Results.Rows(0).Item("GUID").ToString
                    EmailAddress = Results.Rows(0).Item("EmailAddress").ToString
                    RequestDate = Results.Rows(0).Item("RequestDate").ToString
                    Expires = Results.Rows(0).Item("Expires").ToString

                    FoundPWrecRec = True
                End If

            Catch ex As Exception
            End Try

            Return FoundPWrecRec

        End Function

        ''' <summary>
        ''' Rewrites every column of each row whose EmailAddress equals this object's trimmed
        ''' EmailAddress. The WHERE value is the same as the SET value, so the email itself never
        ''' changes. GUID, Expires and EmailAddress must not be Nothing, because Trim is called on
        ''' them outside any Try.
        ''' </summary>
        Public Sub DoUpdate()

            If DisableChangesToDataOnServer = False Then

                Dim Sql As String = ""

                Dim iU As New Utils
                Run_SportalSqlCmd(Sql &
                                  "Update tblPasswordResetRequests Set " &
                                  "RecoverRequestID = " & iU.Squote(iU.EscapeSql(RecoverRequestID.ToString)) & ", " &
                                  "GUID = " & iU.Squote(iU.EscapeSql(GUID.Trim)) & ", " &
                                  "RequestDate = " & iU.Squote(iU.EscapeSql(RequestDate)) & ", " &
                                  "Expires = " & iU.Squote(iU.EscapeSql(Expires.Trim)) & ", " &
                                  "EmailAddress = " & iU.Squote(iU.EscapeSql(EmailAddress.Trim)) &
                                  " Where EmailAddress = " & iU.Squote(iU.EscapeSql(EmailAddress.Trim)))

            End If

        End Sub

        ''' <summary>
        ''' RecoverRequestID is left out of the column list, so the server supplies it. Values are
        ''' sent untrimmed, unlike in DoUpdate.
        ''' </summary>
        Public Sub DoAdd()

            If DisableChangesToDataOnServer = False Then

                Dim Fields As String = ""

                Dim iU As New Utils
                Run_SportalSqlCmd(Fields &
                                  "Insert tblPasswordResetRequests ( " &
                                    "GUID" & ", " &
                                    "RequestDate" & ", " &
                                    "Expires" & ", " &
                                    "EmailAddress" &
                                  ") " &
                                  "Values ( " &
                                    iU.Squote(iU.EscapeSql(GUID)) & ", " &
                                    iU.Squote(iU.EscapeSql(RequestDate)) & ", " &
                                    iU.Squote(iU.EscapeSql(Expires)) & ", " &
                                    iU.Squote(iU.EscapeSql(EmailAddress)) &
                                  " )")

            End If

        End Sub

        ''' <summary>
        ''' Decides between update and insert by reading into a separate instance; only the stored
        ''' RecoverRequestID is copied into this object, so its other fields are not overwritten by
        ''' the stored row. Whichever path runs writes this object's current values, and its
        ''' EmailAddress selects the row. If writes are disabled, both paths do nothing.
        ''' </summary>
        Public Sub DoAdUpdate(staffEmail As String)

            Dim x As New cls_PasswordRecovery

            If x.DoRead(staffEmail) Then
                ' Copying the stored ID means DoUpdate writes back the stored ID and not this
                ' object's. For example, if the stored value is 42 and this object holds 0, the
                ' SET writes 42.
                RecoverRequestID = x.RecoverRequestID
                DoUpdate()
            Else
                DoAdd()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' For reading the Code tables 
    ''' </summary>
    Public Class cls_v2_Codes

        Public CodesID As Long
        Public Code_Type As String
        Public FilterCode As String
        Public Code As String
        Public CodeDescription As String

        ''' <summary>
        ''' One Utils instance is created per object and reused, while the other classes create one
        ''' on each call.
        ''' </summary>
        Private _helper As New Utils

        ''' <summary>
        ''' All three criteria must match exactly. The Code column is also returned under the alias
        ''' Description.
        ''' </summary>
        Public Function DoRead(CodeType As String, Code As String, Filter As String) As Boolean

            Dim FoundCodeRec As Boolean = False

            Dim Results As DataTable

            Results = Get_SportalTable(" Select CodesID as UID, [Code] as Description, * From tblCodes " &
                                       " Where Code_Type = " & _helper.Squote(_helper.EscapeSql(CodeType)) & " And " &
                                             " [Code] = " & _helper.Squote(_helper.EscapeSql(Code)) & " And " &
                                             " [Filter] = " & _helper.Squote(_helper.EscapeSql(Filter)))

            ' There is no Try here, so query or cast errors propagate to the caller. This check
            ' only covers a Nothing result.
            If Results IsNot Nothing Then
                If Results.Rows.Count > 0 Then
                    ' CStr on a DBNull column throws InvalidCastException, which stops the read
                    ' with some fields already overwritten.
                    CodesID = CLng(Results.Rows(0).Item("UID"))
                    Code_Type = CStr(Results.Rows(0).Item("Code_Type"))
                    FilterCode = CStr(Results.Rows(0).Item("FilterCode"))
                    ' Me is needed because the Code parameter shadows the field.
                    Me.Code = CStr(Results.Rows(0).Item("Code"))
                    CodeDescription = CStr(Results.Rows(0).Item("CodeDescription"))

                    FoundCodeRec = True
                End If
            End If

            ' Returns False when the result is Nothing or has no rows, and in that case the fields
            ' are left unchanged.
            Return FoundCodeRec

        End Function

    End Class

End Class
End Namespace

' Records an audit entry for an application function by building the text of a
' usp_SportalAUDITLogging call and running it through a new clsSportalAPI client, then emailing
' the result when the session user is on a fixed list. Context values are joined into one
' pipe-separated info string. Each value is added inside its own Try, so a failing lookup leaves
' an empty slot instead of stopping the call. Any other failure is caught and reported by email.
' The two staff-update functions forward unchanged to restModSportal.
Imports WelroDex.Cloud.Session
Imports ObsaTo.Core

Imports WelroDex.EmailUtilsv2_0.modAPIEmailsv2_0


Namespace WelroDex
Partial Public Module modSportal


#Region "Audit Logging"

    Public Function Send_BridaToAudit(ByVal SiteCode As String, ByVal UserName As String, ByVal AppName As String, ByVal FunctionId As String, ByVal FunctionTitle As String, Optional ByVal AppClosing As Boolean = False) As Boolean

        Dim sendErrorEmail As Boolean = True

        Dim termsUsers As List(Of String) = (New String() {
                "jsmith",
                "abrown",
                "kdavis"
                }).ToList()

        ClearStrings(termsUsers)

        Try

            Dim c As String
            Dim d As String
            Dim sEmailBody As String
            Dim u As Utils
            Dim oApi As clsSportalAPI
            Dim sInfo As String
            Dim sApiCall As String
            Dim results As Object

            c = Application.ExecutablePath.ToString()
            ' InStrRev returns 0 when the marker is absent, so Mid starts at position 1 and c
            ' keeps the whole executable path, up to 999 characters. When the marker is found, c
            ' starts at its second character.
            c = Mid(c, InStrRev(c, "Connection Time", -1, CompareMethod.Binary) + 1, 999)

            ' The name derived from the executable is used only when the caller passes an empty
            ' AppName.
            If AppName = "" Then
                AppName = c
            End If

            ' This sortable timestamp is sent as the sixth procedure argument.
            d = Format(Now, "yyyy-MM-dd HH:mm:ss")

            sEmailBody = ""

            u = New Utils

            oApi = New clsSportalAPI(GetSportalServer(), True, 600000)

            sInfo = UserName

            ' Every segment adds " | " even when it fails. The field order therefore stays fixed:
            ' for example, if the server lookup throws, sInfo becomes UserName followed by " | "
            ' and the next field still lands in the third slot.
            Try
                sInfo = sInfo & " | " & GetServerName(GetApplicationDefault())
            Catch ex As Exception
                sInfo = sInfo & " | "
            End Try

            Try
                sInfo = sInfo & " | " & My.User.Name
            Catch ex As Exception
                sInfo = sInfo & " | "
            End Try

            Try
                sInfo = sInfo & " | " & If(AppClosing, "Closing", "Running")
            Catch ex As Exception
                sInfo = sInfo & " | ?"
            End Try

            Try
                sInfo = sInfo & " | " & _comodFiles.AppCredentials.APILocId.ToString()
            Catch ex As Exception
                sInfo = sInfo & " | "
            End Try

            Try
                ' A clocking method of 0 is written as an empty slot rather than "0".
                If _comodFiles.LocOpts.Time.ClockingMethod = 0 Then
                    sInfo = sInfo & " | "
                Else
                    sInfo = sInfo & " | " & _comodFiles.LocOpts.Time.ClockingMethod.ToString()
                End If
            Catch ex As Exception
                sInfo = sInfo & " | "
            End Try

            Dim sVersion As String

            Try
                sVersion = My.Application.Info.AssemblyName
                sVersion = My.Application.Info.AssemblyName & " v" & CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Build) & "b" & CStr(My.Application.Info.Version.Revision) & If(_comodMain.gbTestingMode, " (TestMode)", "")
                sInfo = sInfo & " | " & sVersion
            Catch ex As Exception
                sInfo = sInfo & " | "
            End Try

            Dim sFoldPath As String

            Try
                sFoldPath = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                sInfo = sInfo & " | " & sFoldPath
            Catch ex As Exception
                sInfo = sInfo & " | "
            End Try

            Dim sFlag As String

            Try
                sFlag = If(AppSettings.ControlHelpers.CaptureInProgress, "Local, ", "Remote, ")
                sInfo = sInfo & " | " & sFlag
            Catch ex As Exception
                sInfo = sInfo & " | "
            End Try

            ' The assembled info string is escaped once as a whole. The other arguments are
            ' escaped one by one below, before Squote wraps them.
            sInfo = EscapeSqlText(u, sInfo)

            ' The arguments are in this order: site code, info, app name, function id, title,
            ' timestamp, and the Local/Remote flag.
            sApiCall = "usp_SportalAUDITLogging "

            sApiCall = sApiCall & " " & u.Squote(EscapeSqlText(u, SiteCode)) & ", "

            sApiCall = sApiCall & u.Squote(sInfo) & ", "

            sApiCall = sApiCall & u.Squote(EscapeSqlText(u, AppName)) & ", "

            sApiCall = sApiCall & u.Squote(EscapeSqlText(u, FunctionId)) & ", "

            sApiCall = sApiCall & u.Squote(EscapeSqlText(u, FunctionTitle)) & ", "

            sApiCall = sApiCall & u.Squote(d) & ", "

            ' The last argument is "Local, " for users with system engineer access or when a
            ' debugger is attached, otherwise "Remote, ".
            If HasSystemEngineerAccess(_comodFiles.Access) Or Debugger.IsAttached Then
                sApiCall &= u.Squote("Local, ")
            Else
                sApiCall = sApiCall & u.Squote("Remote, ")
            End If

            results = oApi.RunAPIQuery(sApiCall, clsSportalAPI_Base.eApiCallType.SqlCommand, clsSportalAPI_Base.eReturnAs.TabString, 2)

            If termsUsers.Contains(modSession.Username) Then

                Try

                    sEmailBody = "User: " & modSession.Username & " " & Now.ToString("dd/MM/yyyy HH:mm")

                    sEmailBody = sEmailBody & " Result: "

                    ' If results is Nothing, ToString throws, and the inner Catch lets the email
                    ' go out with an empty result.
                    Try
                        sEmailBody = sEmailBody & results.ToString()
                    Catch ex As Exception

                    End Try

                    Dim m As New EmailMessage("1", "BridaTo Cloud Roster Application Error/Audit Action Log...", "Audit Action Log", sEmailBody, "", "", "", False)
                    Send(_comodMain.BridaToAPIv2_0, modSession.Username, m, "", 0)

                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception

            ' sendErrorEmail is set to True at the top and never changed, so every caught failure
            ' triggers this email. Errors while sending are swallowed.
            If sendErrorEmail Then

                Try

                    Dim sErrorBody As String

                    sErrorBody = "User: " & modSession.Username & " at " & Now.ToString("dd/MM/yyyy HH:mm")

                    sErrorBody = sErrorBody & " Error: "

                    Try
                        sErrorBody = sErrorBody & " - " & ex.Message
                    Catch ex2 As Exception

                    End Try

                    Try
                        sErrorBody = sErrorBody & " - " & GetExceptionText(ex)
                    Catch ex2 As Exception

                    End Try

                    Dim mErr As New EmailMessage("1", "BridaTo Cloud Roster Application Error/Audit Action Log...", "Audit Action Log", sErrorBody, "", "", "", False)
                    Send(_comodMain.BridaToAPIv2_0, modSession.Username, mErr, "", 0)

                Catch ex2 As Exception

                End Try

            End If

        End Try

        ' Success and failure both reach this line, so callers cannot tell from the return value
        ' whether the audit call worked.
        Return True

    End Function

#End Region

    Public Function Send_UpdateStaffForSportal(ForSiteCode As String, ByRef ResStr As String) As Boolean
        ' Delegates directly, passing ResStr by reference so the REST layer's result text reaches
        ' the caller.
        Return WelroDex.SportalRestAPI.restModSportal.Send_UpdateStaffForSportal(ForSiteCode, ResStr)
    End Function

    Public Function Send_UpdateIndividualStaffForSportal(ForSiteCode As String, StaffItem As StaffListItem, ByRef ResStr As String) As Boolean
        Return WelroDex.SportalRestAPI.restModSportal.Send_UpdateIndividualStaffForSportal(ForSiteCode, StaffItem, ResStr)
    End Function

End Module
End Namespace

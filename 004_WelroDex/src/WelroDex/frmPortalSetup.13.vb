' Loads a staff login record from the Staff table by email into a clPortalLoginRec, builds a fresh
' current-user record inside an explicitly opened and closed connection, and maintains
' approval-notification recipients keyed by site, department and email type. Reads go through
' Get_SportalTable and writes through Run_SportalSqlCmd. Each SQL string is built by concatenating
' values passed through Utils.EscapeSql and then Squote. For approval people, the caller fills the
' public fields first; DoAddUpdate then checks for an existing row and routes to DoUpdate or
' DoAdd.
Imports WelroDex.Cloud.Session


Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    Partial Public Class clPortalLoginRec

        ''' <summary>
        ''' Fills this record's members from the first Staff row whose StaffEmail equals the
        ''' argument and returns True. It returns False when no row matches or when any step throws;
        ''' members assigned before such a failure keep their new values.
        ''' </summary>
        Public Function DoRead(StaffEmail As String) As Boolean
lbl_StartProc:
            Dim myCmd As String = ""
            Dim u As New Utils
#Region "  SQL - SELECT "
            myCmd = "SELECT s.StaffID, s.StaffEmail, "
            myCmd &= " s.StaffPassword, s.Enabled, s.FirstName, "
            myCmd &= " s.Surname, s.DOB, s.DisplayName, s.IsStaff, s.IsAdmin, s.IsSystemAdmin,  " _
                  & "s.Allowrosterviewsingle, s.AllowRosterViewAll, s.[Allowleavebooking], s.[AllowAvailability], " _
                  & "s.WhoCreated, s.WhenCreated, " _
                  & "s.WhoChanged, s.WhenChanged, s.RecordStatus, EmailSent, " _
                  & "ChangePasswordAtLogon, LoginCount, MobileLoginCount, " _
                  & "FailedLoginCount, LockoutCount, LastLoginAttempt, " _
                  & "AllowRemoteAppAccess, RemoteAppLoginID, ShowStaffBirthdayMsg, ShowChristmasNewYearMsg, ShowOtherStaffBirthdays, ShowWorkAnniversary, ShowDashboard"

            myCmd &= " FROM dbo.Staff s"
#End Region
            ' The email is compared exactly as passed, with no trimming. With no ORDER BY, if
            ' several rows share the email, which one lands in row 0 is up to the database.
            myCmd &= " WHERE StaffEmail = " & u.Squote(u.EscapeSql(StaffEmail))

            Try
                Dim dt As DataTable = Get_SportalTable(myCmd)
                ' Exit Try on an empty result skips every assignment and falls through to Return
                ' False below.
                If dt.Rows.Count <= 0 Then Exit Try
                ' CInt on the ToString text throws when the column is NULL, since DBNull gives an
                ' empty string, and the Catch turns that into a False result. The same holds for
                ' the four count columns further down.
                StaffID = CInt(dt.Rows(0).Item("StaffID").ToString)
                ' Me is required here because the parameter StaffEmail shadows the member of the
                ' same name.
                Me.StaffEmail = dt.Rows(0).Item("StaffEmail").ToString
                StaffPassword = dt.Rows(0).Item("StaffPassword").ToString
                Enabled = dt.Rows(0)("Enabled").ToString
                FirstName = dt.Rows(0)("FirstName").ToString
                Surname = dt.Rows(0)("Surname").ToString
                DOB = dt.Rows(0)("DOB").ToString
                DisplayName = dt.Rows(0)("DisplayName").ToString
                IsStaff = dt.Rows(0)("IsStaff").ToString
                IsAdmin = dt.Rows(0)("IsAdmin").ToString
                IsSystemAdmin = dt.Rows(0)("IsSystemAdmin").ToString
                Allowrosterviewsingle = dt.Rows(0)("Allowrosterviewsingle").ToString
                AllowRosterViewAll = dt.Rows(0)("AllowRosterViewAll").ToString
                Allowleavebooking = dt.Rows(0)("Allowleavebooking").ToString
                AllowAvailability = dt.Rows(0)("AllowAvailability").ToString
                WhoCreated = dt.Rows(0)("WhoCreated").ToString
                WhenCreated = dt.Rows(0)("WhenCreated").ToString
                WhoChanged = dt.Rows(0)("WhoChanged").ToString
                WhenChanged = dt.Rows(0)("WhenChanged").ToString
                RecordStatus = dt.Rows(0)("RecordStatus").ToString
                EmailSent = dt.Rows(0)("EmailSent").ToString
                ChangePasswordAtLogon = dt.Rows(0)("ChangePasswordAtLogon").ToString
                LoginCount = CInt(dt.Rows(0)("LoginCount").ToString)
                MobileLoginCount = CInt(dt.Rows(0)("MobileLoginCount").ToString)
                FailedLoginCount = CInt(dt.Rows(0)("FailedLoginCount").ToString)
                LockoutCount = CInt(dt.Rows(0)("LockoutCount").ToString)
                LastLoginAttempt = dt.Rows(0)("LastLoginAttempt").ToString
                AllowRemoteAppAccess = dt.Rows(0)("AllowRemoteAppAccess").ToString
                RemoteAppLoginID = dt.Rows(0)("RemoteAppLoginID").ToString
                ShowStaffBirthdayMsg = dt.Rows(0)("ShowStaffBirthdayMsg").ToString
                ShowChristmasNewYearMsg = dt.Rows(0)("ShowChristmasNewYearMsg").ToString
                ShowOtherStaffBirthdays = dt.Rows(0)("ShowOtherStaffBirthdays").ToString
                ShowWorkAnniversary = dt.Rows(0)("ShowWorkAnniversary").ToString
                ShowDashboard = dt.Rows(0).Item("ShowDashboard").ToString

                Return True


            Catch ex As Exception
            End Try
lbl_ExitProc:
            ' Both the no-match path and the exception path end here.
            Return False
        End Function


        ''' <summary>
        ''' Returns a new record read by this instance's StaffEmail and leaves this instance
        ''' unchanged. The connection is opened before ReadByEmail and is closed in Finally even if
        ''' the read throws.
        ''' </summary>
        Public Function MakeCurrentUser() As clPortalLoginRec
            Dim sqlconx As New clsSqlConnection
            Dim sportaluser As New clPortalLoginRec

            sqlconx.ConnectionOpen()
            Try
                sportaluser.ReadByEmail(StaffEmail, "")
            Finally
                sqlconx.ConnectionClose()
            End Try

            Return sportaluser
        End Function

        Enum UpdateTypes
            Edit = 1
            Delete = 2
            Add = 3
        End Enum


        ''' <summary>
        ''' Values are set explicitly, so LeaveRequestisBooked stays 8 and RemoteAppIdChanged stays
        ''' 7 whatever their order in the source.
        ''' </summary>
        Enum emailTypes
            PortalWelcome = 1
            PasswordReset = 2
            LeaveRequest = 3
            LeaveRequestApproved = 4
            LeaveRequestDeclined = 5
            LeaveRequestCancel = 6
            LeaveRequestisBooked = 8
            RemoteAppIdChanged = 7
            AvailabilityChanged = 9
            AvailabilityConfirmed = 10
        End Enum

    End Class

    Partial Public Class clEmailApprovalPeople
        ''' <summary>
        ''' The caller fills these public fields before calling DoAddUpdate or DoUpdate. SiteCode,
        ''' Department and EmailType together identify a row.
        ''' </summary>
        Public AppEmailId As Integer
        Public SiteCode As String
        Public Department As String
        Public EmailType As String
        Public ApprovalEmailAddr As String
        Public ApprovalName As String
        Public WhenChanged As String
        Public WhoChanged As String

        Public Sub New()
        End Sub

        ' -- POPULATE SECTION -- '
        Public Sub DoAddUpdate()
            Dim strUpdate As String = ""
            Dim u As New Utils
            ' The SELECT only tests whether a row with the same site, department and email type
            ' exists, matching the values untrimmed. One or more rows route to DoUpdate, none to
            ' DoAdd.
            Dim dt As DataTable = Get_SportalTable(strUpdate & "SELECT AppEmailId, SiteCode, Department, " _
                                                   & "EmailType, ApprovalEmailAddr, ApprovalName, WhoChanged FROM " _
                                                   & "dbo.[Companion_API_Email_Portal_Users_Notification] " _
                                                   & "WHERE SiteCode = " & u.Squote(u.EscapeSql(SiteCode)) _
                                                   & " AND Department = " & u.Squote(u.EscapeSql(Department)) _
                                                   & " AND EmailType = " & u.Squote(u.EscapeSql(EmailType)))

            If dt.Rows.Count > 0 Then
                DoUpdate()
            Else
                DoAdd()
            End If
        End Sub

        Public Sub DoUpdate()
            ' When the session flag DisableChangesToDataOnServer is set, nothing is written.
            If modSession.DisableChangesToDataOnServer Then Exit Sub
            Dim strUpdate As String = ""
            Dim u As New Utils
            ' ApprovalName and WhoChanged call the .Trim method, so they must not be Nothing. The
            ' fields wrapped in the VB Trim function are different, because Trim returns an empty
            ' string for Nothing. WhenChanged comes from the local clock in yyyy-MM-dd HH:mm:ss
            ' form, so 2:05 pm is written as 14:05:00. The WHERE clause matches on the trimmed key
            ' values.
            Run_SportalSqlCmd(strUpdate & "UPDATE dbo.[Companion_API_Email_Portal_Users_Notification] " _
                & "SET SiteCode = " & u.Squote(u.EscapeSql(SiteCode)) _
                & ", Department = " & u.Squote(u.EscapeSql(Department)) _
                & ", EmailType = " & u.Squote(u.EscapeSql(Trim(EmailType))) _
                & ", ApprovalEmailAddr = " & u.Squote(u.EscapeSql(Trim(ApprovalEmailAddr))) _
                & ", ApprovalName = " & u.Squote(u.EscapeSql(ApprovalName.Trim)) _
                & ", WhenChanged = " & u.Squote(Now.ToString("yyyy-MM-dd HH:mm:ss")) _
                & ", WhoChanged = " & u.Squote(u.EscapeSql(WhoChanged.Trim)) _
                & " WHERE SiteCode = " & u.Squote(u.EscapeSql(Trim(SiteCode))) _
                    & " AND Department = " & u.Squote(u.EscapeSql(Trim(Department))) _
                    & " AND EmailType = " & u.Squote(u.EscapeSql(Trim(EmailType))))
        End Sub

    End Class

End Class
End Namespace

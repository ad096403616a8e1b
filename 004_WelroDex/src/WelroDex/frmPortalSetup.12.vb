' Reads and writes staff login records and their site links in the portal database. DoAdd turns
' the record's fields into one INSERT statement. ReadByEmail loads a record through DoRead and
' then rebuilds SiteList with LoadSiteLinks. ReadStaffID fetches only the StaffID for an email
' address. DoAdd and ReadStaffID report errors through ShowErrorMessage rather than passing them
' to the caller.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports WelroDex.Cloud.Session
Imports C1.C1Pdf
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Drawing.Graphics
Imports C1.Win.C1Input
Imports cliDataClass
Imports CustomerInfoClass

Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits Form

    ''' <summary>
    ''' A connection to the portal database named in the configuration, for the login and site
    ''' link records below.
    ''' </summary>
    Friend Shared Function GetSqlConnection() As clsSqlConnection
        ' Each call builds a new connection object, and the caller owns it; DoAdd closes its own
        ' in a Finally block.
        Return New clsSqlConnection
    End Function

    Partial Public Class clPortalLoginRec

        Public Sub DoAdd()

            ' When changes to server data are disabled, the insert is skipped silently, with no
            ' message and no error.
            If DisableChangesToDataOnServer Then
                Exit Sub
            End If

            ' It is declared outside the Try so that Finally can reach it. It is still Nothing if
            ' GetSqlConnection threw, which is why Finally checks it before closing.
            Dim RosterConn As clsSqlConnection = Nothing

            Try

                Dim Utils As New Utils
                RosterConn = GetSqlConnection()

                ' The column list and the value list are matched by position, so adding or moving
                ' a column means changing both in the same order. Every value passes through
                ' CheckNull and is wrapped by Squote. Text and flag values also pass through
                ' EscapeSql; the four counters from LoginCount to LockoutCount are quoted without
                ' escaping. StaffID is not among the inserted columns.
                RosterConn.ExecuteNonQuery("Insert into wlsportalLogin (" &
                                               "StaffEmail, StaffPassword, Enabled, " &
                                               "FirstName, Surname, DOB, DisplayName, IsSystemAdmin, " &
                                               "WhoCreated, WhenCreated, WhoChanged, WhenChanged, RecordStatus, " &
                                               "EmailSent, ChangePasswordAtLogon, LoginCount, MobileLoginCount, " &
                                               "FailedLoginCount, LockoutCount, LastLoginAttempt, " &
                                               "AllowRemoteAppAccess, RemoteAppLoginID, ShowStaffBirthdayMsg, " &
                                               "ShowChristmasNewYearMsg, ShowOtherStaffBirthdays, " &
                                               "ShowWorkAnniversary, ShowDashboard, Migrated" &
                                               ") values (" &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(StaffEmail))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(StaffPassword))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(Enabled))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(FirstName))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(Surname))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(DOB))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(DisplayName))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(IsSystemAdmin))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(WhoCreated))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(WhenCreated))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(WhoChanged))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(WhenChanged))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(RecordStatus))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(EmailSent))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(ChangePasswordAtLogon))) & Utils.FSep() &
                                               Utils.Squote(CheckNull(LoginCount)) & Utils.FSep() &
                                               Utils.Squote(CheckNull(MobileLoginCount)) & Utils.FSep() &
                                               Utils.Squote(CheckNull(FailedLoginCount)) & Utils.FSep() &
                                               Utils.Squote(CheckNull(LockoutCount)) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(LastLoginAttempt))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(AllowRemoteAppAccess))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(RemoteAppLoginID))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(ShowStaffBirthdayMsg))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(ShowChristmasNewYearMsg))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(ShowOtherStaffBirthdays))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(ShowWorkAnniversary))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(ShowDashboard))) & Utils.FSep() &
                                               Utils.Squote(Utils.EscapeSql(CheckNull(Migrated))) & ")")


            Catch ex As Exception
                ' The exception is shown and not rethrown. Because DoAdd is a Sub, a caller cannot
                ' tell that the insert failed.
                ShowErrorMessage(ex)
            Finally
                If RosterConn IsNot Nothing Then
                    RosterConn.Close()
                End If
            End Try

        End Sub

        Private Sub LoadSiteLinks(StaffID As String)

            ' Clearing first means a second read never keeps links that belonged to the previously
            ' loaded staff member.
            SiteList.Clear()

            Dim Utils As New Utils
            Dim RosterConn As clsSqlConnection = GetSqlConnection()

            ' This customer-site reader is used only to confirm that each linked site code exists
            ' before its link is kept.
            Dim WlCustomerRec As New cls_WlCustomerSitesList(RosterConn.Connection, "", "", False)

            ' The StaffID is escaped and quoted before it is joined into the query text.
            Dim tbl As DataTable = Get_SportalTable("Select * from wlsportalSiteStaffLink where StaffID = " & Utils.Squote(Utils.EscapeSql(StaffID)))

            Dim rdr As DataRow

            Dim LinkRec As cls_SiteStaffLink = Nothing

            For Each rdr In tbl.Rows

                ' If several rows share a site code, the first row wins and later ones are
                ' skipped, so the dictionary's Add never meets a duplicate key.
                If SiteList.ContainsKey(rdr("LinkedSiteCode")) Then
                    Continue For
                End If

                'do some validation
                If Not WlCustomerRec.DoRead(rdr("LinkedSiteCode")) Then
                    ' A link whose site code DoRead cannot find is dropped, so SiteList holds only
                    ' sites that currently exist.
                    Continue For
                End If

                LinkRec = New cls_SiteStaffLink
                LinkRec.LinkedSiteCode = rdr("LinkedSiteCode")
                LinkRec.StaffCodeForSite = rdr("LinkedStaffCode")
                ' SiteList is keyed by site code, and each entry carries the code that identifies
                ' this staff member at that site.
                SiteList.Add(LinkRec.LinkedSiteCode, LinkRec)

            Next


        End Sub

        ''' <summary>
        ''' If DoRead finds no record, this returns False and leaves SiteList as it was. On success,
        ''' it sets IsEngineer and reloads the site links for the record's StaffID.
        ''' </summary>
        Public Function ReadByEmail(EmailAddr As String, Optional Password As String = "") As Boolean

            If DoRead(EmailAddr) Then
                ' In VB the second = is a comparison. IsEngineer therefore becomes True only when
                ' IsSystemAdmin equals pcBoolTrueString exactly.
                IsEngineer = IsSystemAdmin = pcBoolTrueString
                LoadSiteLinks(StaffID)
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' The result is an empty string when no row matches or the query throws. When several rows
        ''' match, the first row whose StaffID is not Nothing supplies the result.
        ''' </summary>
        Public Function ReadStaffID(EmailAddr As String, Optional Password As String = "") As String

            ReadStaffID = ""

            Dim Sql As String = ""
            Dim Utils As New Utils

            Sql &= "Select * from wlsportalLogin "
            Sql = Sql & "where StaffEmail = " & Utils.Squote(Utils.EscapeSql(EmailAddr))

            Try

                Dim PortalLoginRdr As DataTable = Get_SportalTable(Sql)

                If PortalLoginRdr.Rows.Count > 0 Then
                    For Each PortalLoginRow As DataRow In PortalLoginRdr.Rows
                        ' A database NULL arrives as DBNull.Value, which is not Nothing, so it
                        ' passes this check. Its ToString gives an empty string, and the loop then
                        ' stops at that row.
                        If PortalLoginRow("StaffID") IsNot Nothing Then
                            ReadStaffID = PortalLoginRow("StaffID").ToString
                            Exit For
                        End If
                    Next
                End If

            Catch ex As Exception
                ' After the error is shown, the function returns whatever ReadStaffID held at that
                ' point, which is still the empty string set at the start.
                ShowErrorMessage(ex)
            End Try

        End Function


    End Class

End Class
End Namespace

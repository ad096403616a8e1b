' Holds one staff portal login record and saves it to the onlineClientsStaff table. DoAddUpdate
' looks up an existing row by email, then either calls DoAdd or passes that row's ID to DoUpdate.
' DoUpdate builds its statement from string-table fragments, each followed by an escaped, quoted
' field value, and runs it through SqlC, which must be assigned before either method is called.
Imports C1.Win.C1FlexGrid
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits Form

    Partial Public Class clPortalLoginRec
        Public StaffID As Integer
        Public StaffEmail As String
        Public StaffPassword As String
        Public Enabled As String
        Public FirstName As String
        Public Surname As String
        Public DOB As String
        Public DisplayName As String
        Public IsStaff As String
        Public IsAdmin As String
        Public IsSystemAdmin As String
        Public Allowrosterviewsingle As String
        Public AllowRosterViewAll As String
        Public Allowleavebooking As String
        Public AllowAvailability As String
        Public WhoCreated As String
        Public WhenCreated As String
        Public WhoChanged As String
        Public WhenChanged As String
        Public RecordStatus As String
        Public EmailSent As String
        Public ChangePasswordAtLogon As String
        Public LoginCount As Integer
        Public MobileLoginCount As Integer
        Public FailedLoginCount As Integer
        Public LockoutCount As Integer
        Public LastLoginAttempt As String
        Public AllowRemoteAppAccess As String
        Public RemoteAppLoginID As String
        Public ShowStaffBirthdayMsg As String
        Public ShowChristmasNewYearMsg As String
        Public ShowOtherStaffBirthdays As String
        Public ShowWorkAnniversary As String
        Public ShowDashboard As String

        Public ReturnedID As String

        Public Migrated As String

        ''' <summary>
        ''' Backing flag for IsEngineer. It holds only the value that was set, not the system-admin
        ''' rule.
        ''' </summary>
        Public mIsEngineer As Boolean = False
        Public Property IsEngineer() As Boolean
            Get
                ' Or evaluates both sides. The result is True if the flag was set or if
                ' IsSystemAdmin is exactly "Yes", with a case-sensitive match. So with
                ' IsSystemAdmin = "Yes", setting IsEngineer to False still reads back True.
                Return mIsEngineer Or IsSystemAdmin = "Yes"
            End Get
            Set(ByVal value As Boolean)
                mIsEngineer = value
            End Set
        End Property

        ''' <summary>
        ''' Sorted by its string key, so enumeration follows key order, not insertion order.
        ''' </summary>
        Public SiteList As New SortedList(Of String, cls_SiteStaffLink)

        ' link to database
        Public SqlC As clsSqlConnection
        Public StaffRecord As clPortalLoginRec

        Public mFields As New List(Of clPortalLoginRec)
        Private _sqlConnection As SqlClient.SqlConnection
        Private Shared _cachedUser As frmPortalSetup.clPortalLoginRec

        Public Sub DoAddUpdate()

            ' is this a new record or an update
            Dim Dt As DataTable
            Dim sql As String
            Dim U As New Utils

            sql = ""
            sql = sql & "select * from onlineClientsStaff "
            ' The email is escaped and then quoted before being spliced in, so a quote inside the
            ' address cannot end the literal early.
            sql = sql & "Where StaffEmail=" & U.Squote(U.EscapeSql(StaffEmail))

            Dt = SqlC.GetDataTable(sql)
            ' With no match, the record is inserted. With one or more matches, only the first
            ' row's ID is updated.
            If Dt.Rows.Count = 0 Then
                DoAdd()
            Else
                Dim sID As String = Dt.Rows(0).Item("ID").ToString

                DoUpdate(sID)
            End If


        End Sub

        Public Sub DoUpdate(ByVal recordId As String)

            ' When this switch is on, nothing is sent to the server and the call returns silently.
            If DisableChangesToDataOnServer Then Exit Sub


            Dim sql As String
            sql = ""
            Dim U As New Utils

            sql = sql & "update OnlineClientsStaff "

            ' Each message-text ID supplies the SQL fragment that goes before the next value. The
            ' order of these appends is the order of the resulting statement.
            sql = sql & StringTable.StringTable.GetMessageText(1049084) & U.Squote(U.EscapeSql(StaffEmail.Trim))

            ' String.Trim is an instance call, so StaffEmail, Surname and Enabled must not be
            ' Nothing. The VB Trim() function used for the other fields returns "" for Nothing.
            sql = sql & StringTable.StringTable.GetMessageText(1049116) & U.Squote(U.EscapeSql(Surname.Trim))

            sql = sql & StringTable.StringTable.GetMessageText(1049144) & U.Squote(U.EscapeSql(Trim(FirstName)))

            sql = sql & StringTable.StringTable.GetMessageText(1049176) & U.Squote(U.EscapeSql(Enabled.Trim))

            sql = sql & StringTable.StringTable.GetMessageText(1049204) & U.Squote(U.EscapeSql(Trim(StaffPassword)))

            sql = sql & StringTable.StringTable.GetMessageText(1049244) & U.Squote(U.EscapeSql(Trim(IsSystemAdmin)))

            sql = sql & StringTable.StringTable.GetMessageText(1001846) & U.Squote(U.EscapeSql(Trim(WhoChanged)))

            ' The timestamp is the local time when the statement is built, formatted with a
            ' pattern taken from the string table.
            sql = sql & StringTable.StringTable.GetMessageText(1001810) & U.Squote(Now.ToString(StringTable.StringTable.GetMessageText(34360)))

            sql = sql & StringTable.StringTable.GetMessageText(1049284) & U.Squote(U.EscapeSql(EmailSent))

            ' recordId is the final value appended, after EmailSent.
            sql = sql & StringTable.StringTable.GetMessageText(1049316) & U.Squote(U.EscapeSql(recordId))

            SqlC.RunQuery(sql)

        End Sub

        ''' <summary>
        ''' Turns Nothing or "" into "" and returns any other text unchanged, without trimming it.
        ''' </summary>
        Function CheckNull(Item As String) As String
            Dim rv As String = ""
            If Not String.IsNullOrEmpty(Item) Then
                rv = Item
            End If
            Return rv
        End Function

    End Class


End Class
End Namespace

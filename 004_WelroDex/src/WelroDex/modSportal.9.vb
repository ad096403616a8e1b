' Sends queued events and site settings to the Sportal API and reads report lists back from it,
' building the command or SQL text locally. Every function creates its own clsSportalAPI with
' WhichSportalServer, True and 600000 before calling RunAPIQuery. The batch upload takes its lines
' from the shared EndPointBatchList and empties it. The update functions write to
' RecentlyUsedReports and count any DataTable reply as success. The query functions return that
' DataTable or Nothing, and the TabString calls treat the reply "ERROR|@@@" as failure.
Imports System.Net
Imports C1.Win.C1FlexGrid
Imports System.Reflection
Imports C1.Win.C1Command
Imports System.Text
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports WelroDex.Cloud.Data
Imports WelroDex.Cloud.Session
Imports ObsaTo


Namespace WelroDex
Partial Public Module modSportal


    Public Function ProcessBatchCommands() As Boolean
        Dim res As Object = Nothing
        Dim SQLText As String
        ' Chr(254) separates the endpoint name from each queued line, so lines A and B are sent as
        ' "Events_BatchUpload" & Chr(254) & "A" & Chr(254) & "B".
        Dim tab As String = Chr(254)        'tab 
        Dim batchErrors As Boolean

        Dim Sportal As New clsSportalAPI(WhichSportalServer, True, 600000)

        SQLText = "Events_BatchUpload"
        For Each BatchLine As String In EndPointBatchList
            SQLText = SQLText & tab & BatchLine
        Next
        res = Sportal.RunAPIQuery(SQLText, clsSportalAPI_Base.eApiCallType.EndPoint, clsSportalAPI_Base.eReturnAs.TabString, 0)

        ' The queue is cleared whatever the reply was, so lines from a failed upload are not sent
        ' again by a later call.
        EndPointBatchList.Clear()

        ' Nothing, or a reply equal to "ERROR|@@@" as a string or as bytes decoded with
        ' Encoding.Default, marks a failure; any other reply type counts as success.
        If res Is Nothing Then
            batchErrors = True
        ElseIf TypeOf res Is String Then
            If res = "ERROR|@@@" Then
                batchErrors = True
            Else
                batchErrors = False
            End If
        ElseIf res.GetType.Name = "Byte[]" Then
            batchErrors = (Encoding.Default.GetString(CType(res, Byte())) = "ERROR|@@@")
        Else
            batchErrors = False
        End If

        ' True here means the batch failed, which is the opposite of ExecuteSqlCommand's result.
        Return batchErrors

    End Function

    Public Function SendMobileappFlag(ForSiteCode As String, MobileAppenabled As Boolean) As Boolean
        Dim util As New Utils
        Dim sql As String
        Dim dt As DataTable
        Dim Susername As String

        Dim SportalAPI As New clsSportalAPI(WhichSportalServer, True, 600000)
        Dim PubHols() As clPubHols.Entry = _comodFiles.PubHols.ToArray()

        sql = ""

        ' The flag column holds "CloudRoster\" when the mobile app is enabled and an empty string
        ' when it is not.
        If MobileAppenabled = True Then
            Susername = "CloudRoster\"
        Else
            Susername = ""
        End If
        sql = "update RecentlyUsedReports set  " & vbCrLf
        sql = sql & "Mobileappflag = " & util.Squote(Susername)
        sql = sql & vbCrLf & "where SiteCode = " & util.Squote(ForSiteCode)

        ' Only the reply type is checked; a DataTable reply counts as success however many rows
        ' the update touched.
        Dim res = SportalAPI.RunAPIQuery(sql, clsSportalAPI_Base.eApiCallType.SqlCommand, clsSportalAPI_Base.eReturnAs.VbDatatable, 2)
        If TypeOf (res) Is DataTable Then
            dt = CType(res, DataTable)
        Else
            dt = Nothing
        End If
        Return dt IsNot Nothing
    End Function

    Public Function SendSiteSettings(ForSiteCode As String, SiteSettings As clSiteSettings) As Boolean
        Dim util As New Utils
        Dim siteJSON As String = ""
        Dim siteXML As String = ""
        Dim SiteSettingsStr As String = ""

        ' Serialisation errors are swallowed so that the second serialiser can still be tried.
        Try
            siteJSON = ObsaTo.Core.JSONSerialiseNonMongo(SiteSettings, New String() {})
        Catch ex As Exception
        End Try

        Try
            siteXML = JSONUtils.JSON_Serialise(SiteSettings)
        Catch ex As Exception
        End Try

        Dim dt As DataTable
        ' The ObsaTo JSON is preferred; if it came back empty or as the literal "null", the
        ' JSONUtils output is stored instead.
        If siteJSON = "null" OrElse siteJSON = "" Then
            SiteSettingsStr = siteXML
        Else
            SiteSettingsStr = siteJSON
        End If
        ' When neither serialiser produced text, nothing is sent and True is returned, so callers
        ' see success.
        If SiteSettingsStr = "" Then : Return True : End If


        Dim SportalAPI As New clsSportalAPI(WhichSportalServer, True, 600000)
        Dim PubHols() As clPubHols.Entry = _comodFiles.PubHols.ToArray()

        Dim sql As String = ""

        sql = "update RecentlyUsedReports set  " & vbCrLf
        ' EscapeSql is applied before Squote wraps the text, because the settings text is inserted
        ' straight into the statement.
        sql = sql & vbCrLf & "SiteSettings = " & util.Squote(util.EscapeSql(SiteSettingsStr))
        ' The special code "Pop3EmailList" is stored under the row whose SiteCode equals the
        ' current session's Username.
        sql = sql & vbCrLf & "where SiteCode = " & util.Squote(If(ForSiteCode = "Pop3EmailList", modSession.Username, ForSiteCode))
        Dim res = SportalAPI.RunAPIQuery(sql, clsSportalAPI_Base.eApiCallType.SqlCommand, clsSportalAPI_Base.eReturnAs.VbDatatable, 2)
        If TypeOf (res) Is DataTable Then
            dt = CType(res, DataTable)
        Else
            dt = Nothing
        End If
        Return dt IsNot Nothing
    End Function

    Public Function Get_RecentlyUsed_Reports(ForUser As String, SiteList As List(Of String)) As DataTable
        Dim Sportal As New clsSportalAPI(WhichSportalServer, True, 600000)

        Dim SQL As String = ""
        Dim SiteListStr As String = ""
        Dim util As New Utils

        SiteListStr = MakeSqlSelList(SiteList)

        ' The template's [ForUser], [SiteList] and [OnlyAdmin] placeholders are filled by plain
        ' text replacement; single quotes in ForUser are doubled, so O'Neil becomes O''Neil.
        SQL = _GetRecentlyUsedReports_SQL

        SQL = SQL.Replace("[ForUser]", Replace(ForUser, "'", "''"))
        SQL = SQL.Replace("[SiteList]", SiteListStr)


        ' System engineers see every report, while other users get the extra filter OnlyAdmin = 0.
        If _comodFiles.Access.IsSystemEngineer Then
            SQL = SQL.Replace("[OnlyAdmin]", "")
        Else
            SQL = SQL.Replace("[OnlyAdmin]", "AND OnlyAdmin = 0")
        End If


        Dim res As Object = Sportal.RunAPIQuery(SQL, clsSportalAPI_Base.eApiCallType.SQLQuery, clsSportalAPI_Base.eReturnAs.VbDatatable, 2)

        Dim DT As DataTable
        If res IsNot Nothing AndAlso TypeOf (res) Is DataTable Then
            DT = CType(res, DataTable)
        Else
            DT = Nothing
        End If

        ' The final SQL and whether a table came back are emailed through AuditToEmail; errors
        ' while auditing are ignored, so the result is still returned.
        Dim auditSql As String = ""
        Try
            auditSql = "SQL used for get recently used reports --> "
            auditSql &= vbCrLf & SQL

            If DT Is Nothing Then
                auditSql &= vbCrLf & "No data was returned for the above query."
            Else
                auditSql &= vbCrLf & "Data table returned."
            End If

            AuditToEmail(auditSql, "")
        Catch ex As Exception

        End Try
        Return DT
    End Function

    Public Function Get_CustomisedReports_FromSportal(ForUser As String, SiteList As List(Of String)) As DataTable
        Dim Sportal As New clsSportalAPI(WhichSportalServer, True, 600000)

        Dim SQL As String = ""
        Dim SiteListStr As String = ""
        Dim util As New Utils

        SiteListStr = MakeSqlSelList(SiteList)

        ' The Sites CTE takes the distinct site codes that the user has in RecentlyUsedReports
        ' within SiteList, with Agency as the first two characters, so "AB123" gives "AB".
        SQL = "WITH Sites As (SELECT DISTINCT LEFT(RW.SiteCode,2)Agency,RW.SiteCode "
        SQL = SQL & vbCrLf & "FROM RecentlyUsedReports RW "
        SQL = SQL & vbCrLf & "WHERE RW.ForUser =" & util.Squote(ForUser)
        SQL = SQL & vbCrLf & "  AND RW.sitecode in (" & SiteListStr & "))"
        SQL = SQL & vbCrLf & " SELECT S.SiteCode,Rep.Agency,d.Division,Rep.Report,Rep.GroupName,Rep.Parameters,Rep.UserName" &
            vbCrLf & " ,VPTx.ReportOrder,Rep.IsForced" &
            vbCrLf & "FROM VisiblePayTypeReports VPTx" &
            vbCrLf & "JOIN Sites S" &
            vbCrLf & "ON VPTx.SiteCode = S.SiteCode" &
            vbCrLf & "JOIN ReportTypeDB Rep" &
            vbCrLf & "ON Rep.ReportType=VPTx.ReportType" &
            vbCrLf & "JOIN Sections Sect" &
            vbCrLf & "ON Rep.GroupName = Sect.SectionName" &
            vbCrLf & "JOIN Divisions D" &
            vbCrLf & "ON VPTx.Division= D.DivisionCode"
        ' ForUser is matched against CSGCode here, and the same SiteList string also filters
        ' division codes.
        SQL = SQL & vbCrLf & "WHERE CSGCode = '" & Replace(ForUser, "'", "''") & "'"
        SQL = SQL & vbCrLf
        SQL = SQL & " AND D.DivisionCode IN "
        SQL = SQL & "(" & SiteListStr
        SQL = SQL & ")"
        SQL = SQL & vbCrLf


        Dim res As Object = Sportal.RunAPIQuery(SQL, clsSportalAPI_Base.eApiCallType.SQLQuery, clsSportalAPI_Base.eReturnAs.VbDatatable, 2)

        Dim DT As DataTable
        If res IsNot Nothing AndAlso TypeOf (res) Is DataTable Then
            DT = CType(res, DataTable)
        Else
            DT = Nothing
        End If
        Return DT
    End Function

    Private Function ExecuteSqlCommand(SQLText As String) As Boolean
        Dim util As New Utils

        Dim SportalAPI As New clsSportalAPI(WhichSportalServer, True, 600000)

        ' TabString is requested, so the reply may be a string or bytes, and bytes are decoded
        ' with Encoding.Default.
        Dim res As Object = SportalAPI.RunAPIQuery(SQLText, clsSportalAPI_Base.eApiCallType.SqlCommand, clsSportalAPI_Base.eReturnAs.TabString, 2)

        If res Is Nothing Then Return False
        If TypeOf res Is Byte() Then res = Encoding.Default.GetString(CType(res, Byte()))
        ' True only when a string reply came back and it is not the "ERROR|@@@" marker.
        Return TypeOf res Is String AndAlso CStr(res) <> "ERROR|@@@"
    End Function
End Module
End Namespace

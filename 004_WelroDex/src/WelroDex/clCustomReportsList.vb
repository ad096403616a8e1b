' Holds a user's saved custom report layouts in memory and syncs them with a remote API.
' ReadCustomReportsForUser fills the list from a DataTable: each row holds a report encoded by
' Utils.StringToFromB64 with a key text, which is then XML-deserialized. The lookup helpers filter
' the list by user, base report or id, always comparing in upper case. SaveCustomReports relies on
' CustomReportsforBaseReport and indexofCustomId to give new entries unique ids. It then hands one
' report to Send_CustomisedReport_ToSportal, which escapes and quotes each field and sends them as
' a single SQL command.
Namespace WelroDex
<Serializable()> Public Class clCustomReportsList
	Inherits Generic.List(Of clCustomReport)
	Public LastNewId As String = ""
	''' <summary>
	''' Returns a new list that holds the same report objects, not copies. Every entry's UserName
	''' must be set, because ToUpper is called on it.
	''' </summary>
	Public Function UsersReports(ByVal Username As String) As clCustomReportsList
		Dim rc As New clCustomReportsList
		Dim rep As clCustomReport
		For Each rep In Me
			If rep.UserName.ToUpper = Username.ToUpper Then rc.Add(rep)
		Next
		Return rc
	End Function
	''' <summary>
	''' Keeps list order, so the last match is the latest-added report for that base.
	''' SaveCustomReports starts numbering from it.
	''' </summary>
	Public Function CustomReportsforBaseReport(ByVal Reportid As String) As clCustomReportsList	'Doesn't care Username!
		Dim rc As New clCustomReportsList
		For Each rep In Me
			If rep.BaseReportId.ToUpper = Reportid.ToUpper Then rc.Add(rep)
		Next
		Return rc
	End Function
    ''' <summary>
    ''' Returns the first case-insensitive match, or Nothing if none matches.
    ''' </summary>
    Public Function CustomReportForID(ByVal CustomReportID As String) As clCustomReportsList.clCustomReport
		For Each R In Me
			If R.CustomReportId.ToUpper = CustomReportID.ToUpper Then Return R
		Next
		Return Nothing
	End Function
	''' <summary>
	''' Unlike the other lookups, this skips entries whose id is Nothing. It returns -1 when the id
	''' is absent, which ends the id-probing loop in SaveCustomReports.
	''' </summary>
	Public Function indexofCustomId(ByVal CustomId As String) As Integer

		For i = 0 To Me.Count - 1
			If Item(i).CustomReportId IsNot Nothing AndAlso Item(i).CustomReportId.ToUpper = CustomId.ToUpper Then Return i
		Next
		Return -1

	End Function
    ''' <summary>
    ''' Builds a distinct list. The session username comes first, then the GarviDex site names, then
    ''' the usernames of the Access sites that are available.
    ''' </summary>
    Public Function GetSitesForUser() As List(Of String)
		Dim L As New List(Of String)
		Dim s As New clAccess.Site

        s.Username = Cloud.Session.modSession.Username
		s.Name = _comodFiles.Access.MainSiteName
        If Not L.Contains(Cloud.Session.modSession.Username) Then L.Add(Cloud.Session.modSession.Username)

        For i = 0 To _comodFiles.GarviDex.Sites.Count - 1
            ' A site whose name equals this message text is listed as the session username rather
            ' than by its own name.
            If _comodFiles.GarviDex.Sites(i).SiteName = StringTable.StringTable.GetMessageText(25274) Then
                If Not L.Contains(Cloud.Session.modSession.Username) Then L.Add(Cloud.Session.modSession.Username)
            Else
                If Not L.Contains(_comodFiles.GarviDex.Sites(i).SiteName) Then L.Add(_comodFiles.GarviDex.Sites(i).SiteName)
            End If

        Next

		For Each St As clAccess.Site In _comodFiles.Access.Sites

            ' Available Access sites are added by their Username, not their Name. Any exception
            ' while adding is swallowed.
            If _comodFiles.Access.SiteIsAvailable(St.Username) Then
                Try
                    Dim E As String = St.Username
                    If Not L.Contains(E) Then
                        Dim Cln As String = E
                        If Not L.Contains(Cln) Then L.Add(Cln)
                    End If
                Catch ex As Exception

                End Try
			End If

		Next

        Return L
	End Function
	''' <summary>
	''' Returns False only when Username is empty, and the list is left untouched in that case.
	''' Otherwise the list is replaced and True is returned, even when no rows come back.
	''' </summary>
	Public Function ReadCustomReportsForUser(ByVal Username As String, Optional ByVal Sites As List(Of String) = Nothing) As Boolean

		Dim U As Utils
		Dim dt As DataTable
		Dim r As Boolean

		If Username = "" Then GoTo gohome

		' If Sites is Nothing, the sites come from GetSitesForUser.
		Dim L As List(Of String) = If(Sites, GetSitesForUser())
		U = New Utils

		LastNewId = ""
		dt = Get_CustomisedReports_FromSportal(Username, L)
		' The list is cleared only after the fetch. A Nothing or empty table therefore leaves an
		' empty list but still returns True.
		Me.Clear()

		If dt Is Nothing Then GoTo gotonothing
		If dt.Rows.Count <= 0 Then GoTo gotonothing

		Dim cus As clCustomReportsList.clCustomReport, ser As String

		For Each Ren As DataRow In dt.Rows

			' Reads the payload column and decodes it with the key text. Rows that deserialize to
			' Nothing are skipped.
			ser = CStr(Ren(StringTable.StringTable.GetMessageText(523578)))
			ser = U.StringToFromB64(ser, StringTable.StringTable.GetMessageText(23586))
			cus = GenericXmlSerializer.DeserializeObject(Of clCustomReportsList.clCustomReport)(ser)

			If cus IsNot Nothing Then Add(cus)

		Next

gotonothing:
		r = True
gohome:
		Return r
	End Function
	Public Function ReadCustomReportsForUserBySite(ByVal SiteCode As String, ByVal Username As String) As Boolean

        Dim L As New List(Of String)
        L.Add(SiteCode)
        Return ReadCustomReportsForUser(Username, L)

    End Function
    ''' <summary>
    ''' First gives every entry with an empty id the owner, the creation stamps and a fresh id. Then
    ''' it sends only ThisReport, using Action, which defaults to "U".
    ''' </summary>
    Public Function SaveCustomReports(ByVal SiteCode As String, ByVal Username As String, ByVal ThisReport As clCustomReportsList.clCustomReport, Optional ByVal Action As String = "U") As Boolean

        Dim ser As String = ""
        Dim cust As String = SiteCode & StringTable.StringTable.GetMessageText(25248) & Username
        Dim U As New Utils

        Try
            Dim m As clCustomReportsList.clCustomReport
            Dim usedrs As clCustomReportsList, cus As String, nr As String
            For Each m In Me
                ' VB's = treats Nothing as "", so reports built by the four-argument constructor
                ' also get an id here.
                If m.CustomReportId = "" Then	'next number in Ids
                    m.SiteCode = SiteCode
                    m.UserName = Username
                    m.WhoCreated = Username
                    m.WhoChanged = Username
                    m.WhenCreated = Now.ToString(StringTable.StringTable.GetMessageText(523608))
                    m.WhenChanged = CDate(Now.ToString(StringTable.StringTable.GetMessageText(523608)))
                    usedrs = CustomReportsforBaseReport(m.BaseReportId)
                    cus = ""
                    ' If the list has no report for this base, the id is the base id plus a suffix
                    ' text. Otherwise numbering starts from the last matching id. That last match
                    ' can be this entry itself, whose id is empty, in which case the
                    ' base-plus-suffix id is used instead.
                    If usedrs.Count = 0 Then
                        cus = m.BaseReportId & StringTable.StringTable.GetMessageText(114552)
                    Else
                        cus = usedrs(usedrs.Count - 1).CustomReportId
                        If cus = "" Then cus = m.BaseReportId & StringTable.StringTable.GetMessageText(114552)
                        ' Example: the last id is "R10-3". The part after the first "-" is "3",
                        ' Val gives 3, and the candidate becomes "R10", then the separator text,
                        ' then 4. This repeats until the id is unused. An id without "-" raises an
                        ' exception, which the Catch turns into False.
                        Do While indexofCustomId(cus) >= 0
                            nr = cus.Split("-"c)(1)
                            nr = (Val(nr) + 1).ToString
                            cus = m.BaseReportId & StringTable.StringTable.GetMessageText(25248) & nr
                        Loop
                    End If
                    LastNewId = cus
                    m.CustomReportId = cus
                End If
            Next

            'CUSTOM REPORT
            ser = GenericXmlSerializer.SerializeObject(Of clCustomReportsList.clCustomReport)(ThisReport)
            If ser = "" Then
                Return False
            End If
            ser = U.StringToFromB64(ser, StringTable.StringTable.GetMessageText(30740))

            ' The outgoing SiteCode always comes from SiteCodeForSportal. The SiteCode argument is
            ' only stamped onto the new entries.
            ThisReport.SiteCode = SiteCodeForSportal()
            ThisReport.WhenChanged = CDate(Now.ToString(StringTable.StringTable.GetMessageText(523608)))
            ThisReport.WhenChanged = CDate(Now.ToString(StringTable.StringTable.GetMessageText(523608)))
            Send_CustomisedReport_ToSportal(Action, ThisReport)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
	''' <summary>
	''' Field order matters. After the prefix come Action, table id, app user, report user, id,
	''' name, an always-empty favourite, the sharing text, created, creator, changed, changer and
	''' the payload, each escaped, quoted and separated. The query result is discarded, and the
	''' method returns True unless an exception escapes.
	''' </summary>
	Public Function Send_CustomisedReport_ToSportal(ByVal Action As String, ByVal thisreport As clCustomReportsList.clCustomReport) As Boolean

		Dim U As New Utils
		Dim SpApi_CR As New clsSportalAPI(WhichSportalServer, True, 600000)
		Dim orun As String = If(thisreport.AllowSharing, StringTable.StringTable.GetMessageText(12132), StringTable.StringTable.GetMessageText(12138))
		Dim Fav As String = ""

		Dim ser As String = GenericXmlSerializer.SerializeObject(Of clCustomReportsList.clCustomReport)(thisreport)
		' If serialization yields "", an empty payload is sent.
		If ser = "" Then
		Else
			ser = U.StringToFromB64(ser, StringTable.StringTable.GetMessageText(30740))
		End If

		Dim q As String = StringTable.StringTable.GetMessageText(523642)
		With thisreport
			q = q & StringTable.StringTable.GetMessageText(4832) & U.Squote(U.EscapeSql(Action)) & StringTable.StringTable.GetMessageText(21468)
			' A missing table id is set to the same text SaveCustomReports uses as the suffix of a
			' first id.
			If .CustomReportTableId Is Nothing Then .CustomReportTableId = StringTable.StringTable.GetMessageText(114552)
			Dim _whencrea As String = .WhenCreated
            ' WhenChanged is a Date, so it is formatted with the same format text used when
            ' stamping it. WhenCreated is already a string and is sent as is.
            Dim _wchange As String = .WhenChanged.ToString(StringTable.StringTable.GetMessageText(523608))
			q = q & U.Squote(U.EscapeSql(.CustomReportTableId)) & StringTable.StringTable.GetMessageText(21468)
			q = q & U.Squote(U.EscapeSql(_comodFiles.AppCredentials.Username)) & StringTable.StringTable.GetMessageText(21468)
            q = q & U.Squote(U.EscapeSql(.UserName)) & StringTable.StringTable.GetMessageText(21468)
			q = q & U.Squote(U.EscapeSql(.CustomReportId)) & StringTable.StringTable.GetMessageText(21468)
			q = q & U.Squote(U.EscapeSql(.CustomReportName)) & StringTable.StringTable.GetMessageText(21468)
			q = q & U.Squote(U.EscapeSql(Fav)) & StringTable.StringTable.GetMessageText(21468)
			q = q & U.Squote(U.EscapeSql(orun)) & StringTable.StringTable.GetMessageText(21468)
            q = q & U.Squote(U.EscapeSql(_whencrea)) & StringTable.StringTable.GetMessageText(21468)
			q = q & U.Squote(U.EscapeSql(.WhoCreated)) & StringTable.StringTable.GetMessageText(21468)
			q = q & U.Squote(U.EscapeSql(_wchange)) & StringTable.StringTable.GetMessageText(21468)
			q = q & U.Squote(U.EscapeSql(.WhoChanged)) & StringTable.StringTable.GetMessageText(21468)
            q = q & U.Squote(U.EscapeSql(ser))
		End With

		Dim check As Object = SpApi_CR.RunAPIQuery(q, clsSportalAPI_Base.eApiCallType.SqlCommand, clsSportalAPI_Base.eReturnAs.TabString, 2)

		check = Nothing

		Return True
	End Function


#Region "CustomAttributes"

    <Serializable()> Public Class CustomAttributes

    End Class
    ''' <summary>
    ''' Public fields plus a parameterless constructor let the XML serializer round-trip the report.
    ''' WhenCreated is stored as text, while WhenChanged is a Date.
    ''' </summary>
    <Serializable()> Public Class clCustomReport
        Public CustomReportTableId As String
        Public BaseReportId As String
        Public BaseReportName As String
        Public CustomReportId As String
        Public CustomReportName As String
        Public AllowSharing As Boolean = False
        Public UserName As String
        Public SiteCode As String
        Public FormName As String

        Public WhoChanged As String
        Public WhenChanged As Date
        Public WhoCreated As String
        Public WhenCreated As String

        'Custom Saved Var
        Public SelectionPreferences As New clUnSortedList(Of String, String)
        Public SavedReportInfo As clGRidActions

        ''' <summary>
        ''' Needed for XML deserialization in ReadCustomReportsForUser.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' A new layout of a base report, saved from the form named FormName.
        ''' </summary>
        Public Sub New(ByVal BaseReportId As String, ByVal BaseReportName As String, ByVal CustomReportName As String, ByVal FormName As String)
            ' Leaves CustomReportId, UserName and the stamps Nothing, so the next
            ' SaveCustomReports treats the report as new.
            Me.BaseReportId = BaseReportId
            Me.BaseReportName = BaseReportName
            Me.CustomReportName = CustomReportName
            Me.FormName = FormName
        End Sub

    End Class

#End Region

End Class
End Namespace

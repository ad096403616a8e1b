' Imports roster shifts from the SimpleSalon service into a BridaTo Roster and keeps each site's
' SimpleSalon settings as JSON in tblRosteringSettings. LoadSiteInfos and RunSiteUpdateScript read
' and rewrite those stored site records. BuildRosterBySite checks one site, fetches its operators
' and one or two weeks of rosters, and groups the entries under "company:operator" keys.
' ImportRosterForSite calls BuildRosterBySite, creates any missing allowance roles and colours,
' clears the import range of replaceable shifts and then adds one split per roster entry. Both
' methods change shared objects in _comodFiles: GarviDex is swapped and restored during the fetch,
' and SiteSettings and Colours are replaced during the import.
Imports JsonHelpers
Imports MessageDialogs
Imports Rostering.Calculations
Imports WelroDex
Imports WelroDex.SportalRestAPI
Imports WelroDex.StaffUtilsv2_0
Imports ObsaTo.Core

Namespace BridaToSync
Module RosterSync2

    Public DefaultLimit As Integer
    Public MinimumDate As Date
    Public ErrorCount As Integer
    ''' <summary>
    ''' Filled once by the module constructor. GetLookupValues reads it and treats the text before
    ''' the first "/" of an entry as its key and the text after it as its code.
    ''' </summary>
    Public LookupEntries As List(Of String)

    ''' <summary>
    ''' A Sub New in a Module runs once, before any member of RosterSync2 is first used, so every
    ''' caller sees these starting values.
    ''' </summary>
    Sub New()
        DefaultLimit = 5
        MinimumDate = #1/1/1900#
        ErrorCount = 0
        LookupEntries = New List(Of String)({"STAFF0101", "STAFF0102", "STAFF0103", "STAFF0104", "STAFF0105", "STAFF0106",
                                                "STAFF0107", "STAFF0108", "STAFF0109", "STAFF0110", "STAFF0111", "STAFF0112",
                                                "STAFF0113", "STAFF0114", "STAFF0115", "STAFF0116", "STAFF0117", "STAFF0118",
                                                "STAFF0119", "STAFF0120", "STAFF0121", "STAFF0122", "STAFF0123", "STAFF0124",
                                                "STAFF0125", "STAFF0126", "STAFF0127", "STAFF0128", "STAFF0129", "STAFF0130",
                                                "STAFF0131", "STAFF0132", "STAFF0133", "STAFF0134", "STAFF0135"})
    End Sub

    ''' <summary>
    ''' Returns a one-item list holding the code of the first entry whose key equals Elem. The list
    ''' is empty when no key matches or when the matching entry has no code or only a blank one. The
    ''' search stops at the first key match, so later entries with the same key are never read. For
    ''' an entry with no "/", such as "STAFF0101", Split gives one part, Code becomes "" and the
    ''' result is empty.
    ''' </summary>
    Function GetLookupValues(Elem As String) As List(Of String)
        Dim temp As New List(Of String)
        For i = 0 To LookupEntries.Count - 1
            If LookupEntries(i).Split("/")(0) = Elem Then
                Dim etemp As New List(Of String)
                Dim Parts As String() = LookupEntries(i).Split("/")
                Dim Code As String = If(Parts.Length > 1, Parts(1), "")
                If Trim(Code) <> "" Then
                    etemp.Add(Code)
                End If
                Return etemp
            End If
        Next
        Return temp
    End Function

#Region "Generic RosterUpdate Functions"
    ''' <summary>
    ''' Builds an uppercase key with spaces, apostrophes and periods removed. noTrim keeps only the
    ''' first character of wl. For example, wl "Mary Ann" and el "O'Neil" give "MARYANNONEIL", or
    ''' "MONEIL" when noTrim is True.
    ''' </summary>
    Function BuildSeparatedString(wl As String, el As String, noTrim As Boolean) As String
        Dim t As String
        t = wl & el
        If noTrim Then
            t = Left(wl, 1)
            t = t & el
        End If
        Return t.ToUpper.Replace(" ", "").Replace("'", "").Replace(".", "")
    End Function

    ''' <summary>
    ''' Joins the items with commas. A comma is added only once result is non-empty, so leading
    ''' empty items disappear: {"", "A"} gives "A", while {"A", "", "B"} gives "A,,B". An empty list
    ''' gives "".
    ''' </summary>
    Function JoinWithSeparator(Los As List(Of String)) As String
        Dim result As String = ""
        For i = 0 To Los.Count - 1
            If result <> "" Then result += ","
            result += Los(i)
        Next
        Return result
    End Function

    ''' <summary>
    ''' The session username must appear exactly in the fixed "~"-separated list. List.Contains uses
    ''' ordinal string equality, so a difference in case means the user is not authorised.
    ''' </summary>
    Public Function IsUserAuthorised(GarviDex As clGarviDexSettings) As Boolean
        Return "XMP3016~BLA1001~TIG0000~BREL~URB0002~TIG2705~BRA1010~SHA1011~HED2005~VER1020~VER1010".Split("~"c).ToList.Contains(WelroDex.Cloud.Session.modSession.Username)
    End Function

    ''' <summary>
    ''' Sorts the caller's list in place, with master sites first and the rest ordered by site name
    ''' ignoring case.
    ''' </summary>
    Public Sub RemoveNullsAndSort(ByRef Sites As List(Of SimpleSalonAPI.SimpleSalonSiteInfo))
        ' Walks backwards so that RemoveAt does not shift items that have not been checked yet.
        For i = Sites.Count - 1 To 0 Step -1
            If Sites(i) Is Nothing Then
                Sites.RemoveAt(i)
            End If
        Next

        ' A negative result puts i first. When both or neither are masters, the uppercase names
        ' decide, so "bondi" sorts before "Coogee".
        Sites.Sort(Function(i As SimpleSalonAPI.SimpleSalonSiteInfo, ii As SimpleSalonAPI.SimpleSalonSiteInfo)
                       If i Is Nothing Then
                           Return 0
                       ElseIf ii Is Nothing Then
                           Return 9999
                       Else
                           If i.IsMasterSite AndAlso Not ii.IsMasterSite Then
                               Return -1
                           ElseIf ii.IsMasterSite AndAlso Not i.IsMasterSite Then
                               Return 1
                           Else
                               Return i.SiteName.ToUpper.CompareTo(ii.SiteName.ToUpper)
                           End If
                       End If
                   End Function)

    End Sub

    ''' <summary>
    ''' Reads the stored JSON site records for the given site codes and returns them sorted by
    ''' RemoveNullsAndSort. wGaugeCreditials set to True leaves out every master site.
    ''' AddMissingSites adds a blank record for each requested code that has no stored row. If the
    ''' query returns no table, the result is an empty list.
    ''' </summary>
    Public Function LoadSiteInfos(CompaniesStrings As List(Of String), wGaugeCreditials As Boolean, AddMissingSites As Boolean) As List(Of SimpleSalonAPI.SimpleSalonSiteInfo)
        Dim Sites As New List(Of SimpleSalonAPI.SimpleSalonSiteInfo)
        ' An empty request returns at once, so no query is built from an empty selection.
        If CompaniesStrings.Count = 0 Then Return Sites

        Dim SqlUtils As New Utils
        Dim CompaniesStr As String = SqlUtils.MakeSel(CompaniesStrings)
        ' The rosterids column holds a whole SimpleSalonSiteInfo serialised as JSON, and the
        ' sitecode column is read but not used below.
        Dim dt As DataTable = restModSportal.Get_SportalTable( _
                "select rosterids as rosterID, sitecode as SiteCode from tblRosteringSettings sx " & _
                "where " & CompaniesStr & " ")
        Dim FoundMaster As SimpleSalonAPI.SimpleSalonSiteInfo = Nothing
        Dim FoundMaserAdded As Boolean = False


        ' Works on a clone so the caller's list is left alone. Codes are removed from the clone as
        ' their rows are parsed, and whatever remains are codes with no stored row.
        Dim Copy_CompaniesStrings As List(Of String) = _comodMain.Clone(Of List(Of String))(CompaniesStrings)

        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                For Each dr In dt.Rows
                    Dim str As String = dr("rosterID")
                    If str <> "" Then
                        Try
                            ' A row whose JSON fails to parse, or that throws later in this block,
                            ' is skipped by the empty Catch and does not stop the loop.
                            Dim SSD As SimpleSalonAPI.SimpleSalonSiteInfo = JsonHelper.FROMJS(Of SimpleSalonAPI.SimpleSalonSiteInfo)(str)
                            If Copy_CompaniesStrings.Contains(SSD.SiteCode) Then
                                Copy_CompaniesStrings.Remove(SSD.SiteCode)
                            End If
                            ' Only the first site using master authentication triggers a master
                            ' lookup. FoundMaster stays set even if doRead fails, so later rows
                            ' never try again, and missing sites still copy its token.
                            If SSD.UseMasterSiteAuthentication AndAlso FoundMaster Is Nothing Then
                                FoundMaster = New SimpleSalonAPI.SimpleSalonSiteInfo(SSD.SiteCodeForMasterSite)
                                If FoundMaster.doRead Then
                                    If Not wGaugeCreditials Then
                                        Sites.Add(FoundMaster)
                                        FoundMaserAdded = True
                                    End If
                                End If
                            End If
                            ' Non-master rows are always added. A master row is added only when
                            ' wGaugeCreditials is False and no master has been added yet, so the
                            ' list holds at most one master. For example, rows M (master) and A
                            ' (authenticates through M) give [M, A] when wGaugeCreditials is False
                            ' and [A] when it is True.
                            If (wGaugeCreditials AndAlso Not SSD.IsMasterSite) OrElse Not wGaugeCreditials Then
                                If Not SSD.IsMasterSite Then
                                    Sites.Add(SSD)
                                Else
                                    If Not wGaugeCreditials AndAlso SSD.IsMasterSite AndAlso Not FoundMaserAdded Then
                                        Sites.Add(SSD)
                                        FoundMaserAdded = True
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                Next
            End If
            ' Each code left over gets a new record keyed by that code. When a master was found,
            ' the record borrows the master's LastAuthToken and points SiteCodeForMasterSite at
            ' it.
            If Copy_CompaniesStrings.Count > 0 Then
                If AddMissingSites Then
                    For i = 0 To Copy_CompaniesStrings.Count - 1
                        Dim s As New SimpleSalonAPI.SimpleSalonSiteInfo(Copy_CompaniesStrings(i))
                        s.SiteCode = Copy_CompaniesStrings(i)
                        If FoundMaster IsNot Nothing Then
                            s.LastAuthToken = FoundMaster.LastAuthToken
                            s.UseMasterSiteAuthentication = True
                            s.SiteCodeForMasterSite = FoundMaster.SiteCode
                        End If
                        Sites.Add(s)
                    Next
                End If
            End If

        End If
        RemoveNullsAndSort(Sites)
        Return Sites
    End Function

    ''' <summary>
    ''' Rewrites the stored records in one batch: a single delete of the version-0 rows for all
    ''' listed site codes, followed by one insert per site. It always returns True once the command
    ''' has been sent. A site whose JSON comes out empty is covered by the delete but not inserted
    ''' again, so its stored row is dropped.
    ''' </summary>
    Public Function RunSiteUpdateScript(SiteInfos As List(Of SimpleSalonAPI.SimpleSalonSiteInfo)) As Boolean
        Dim Script As String = ""
        Dim SqlUtils As New Utils
        Dim Version As Integer = 0
        Dim DeleteSql As String = "delete from tblRosteringSettings "
        DeleteSql += "where version = @VERSION and @SITESEL"
        Dim InsertSql As String = "insert into tblRosteringSettings (sitecode, version, rosterids) "
        InsertSql += "values ('@SITECODE', @VERSION, '@ROSTERIDS')"
        Dim SiteCodes As New List(Of String)
        Dim SiteSel As String
        For i = 0 To SiteInfos.Count - 1
            Dim SiteInfo As SimpleSalonAPI.SimpleSalonSiteInfo = SiteInfos(i)
            SiteCodes.Add(SiteInfo.SiteCode)
            Dim MappingCount As Integer = SiteInfo.RosterTypeMappings.Count
            Dim Json As String = JsonHelper.JS(SiteInfo)
            If Json <> "" Then
                Json = SqlUtils.EscapeSql(Json)
                ' The JSON and the site code are escaped before they are placed inside the quoted
                ' '@ROSTERIDS' and '@SITECODE' slots of the template.
                Script += InsertSql.Replace("@SITECODE", SqlUtils.EscapeSql(SiteInfo.SiteCode)).Replace("@VERSION", Version.ToString).Replace("@ROSTERIDS", Json)
            End If
        Next
        SiteSel = SqlUtils.MakeSel(SiteCodes)
        ' The delete is placed ahead of the inserts so that the new rows, which share version 0,
        ' are not removed by it.
        Script = DeleteSql.Replace("@VERSION", Version.ToString).Replace("@SITESEL", SiteSel) & " " & Script
        restModSportal.Run_SportalSqlCmd(Script)
        Return True
    End Function

    ''' <summary>
    ''' Returns the first site flagged IsMasterSite in list order, or Nothing when there is none.
    ''' </summary>
    Public Function FindMasterSite(SiteInfos As List(Of SimpleSalonAPI.SimpleSalonSiteInfo)) As SimpleSalonAPI.SimpleSalonSiteInfo
        For i = 0 To SiteInfos.Count - 1
            If SiteInfos(i).IsMasterSite Then Return SiteInfos(i)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches the site code exactly and case-sensitively, and returns -1 when nothing matches.
    ''' </summary>
    Public Function IndexOfSiteCode(SiteInfos As List(Of SimpleSalonAPI.SimpleSalonSiteInfo), tSiteCode As String) As Integer
        For i = 0 To SiteInfos.Count - 1
            If SiteInfos(i).SiteCode = tSiteCode Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The result of doRead is ignored, so the caller gets a record keyed by SiteCode even when the
    ''' read did not succeed.
    ''' </summary>
    Public Function LoadSiteInfo(SiteCode As String) As SimpleSalonAPI.SimpleSalonSiteInfo
        Dim ResultSiteInfo As SimpleSalonAPI.SimpleSalonSiteInfo
        Dim SSI As SimpleSalonAPI.SimpleSalonSiteInfo
        SSI = New SimpleSalonAPI.SimpleSalonSiteInfo(SiteCode)
        SSI.doRead()
        ResultSiteInfo = SSI
        Return ResultSiteInfo
    End Function
#End Region

#Region "Read Roster from SimpleSalon"

    ''' <summary>
    ''' Returns the site's roster entries keyed "companyID:operatorID", each holding that operator's
    ''' entries across the fetched weeks. Any problem is added to Errors as a code "01" SSError, and
    ''' the method returns the result collected so far. Every pre-check failure returns an empty
    ''' result.
    ''' </summary>
    Public Function BuildRosterBySite(SiteCode As String, DateFrom As Date, Errors As List(Of SimpleSalonAPI.SSError), Optional pb_Progress As ProgressBar = Nothing, Optional lStatus As Label = Nothing) As SortedList(Of String, List(Of SimpleSalonAPI.SSRoster))
        ' Errors is passed ByVal, so when the caller passes Nothing the errors go into a local
        ' list the caller never sees.
        If Errors Is Nothing Then Errors = New List(Of SimpleSalonAPI.SSError)
        Dim Result As New SortedList(Of String, List(Of SimpleSalonAPI.SSRoster))

        Dim SI As New SimpleSalonAPI.SimpleSalonSiteInfo(SiteCode)
        Dim DateTo As Date = DateFrom.AddDays(6)


        ' The checks run in this order: the site record must be readable, enabled, not a master
        ' site that uses master authentication, and, for a site that authenticates through a
        ' master, able to read that master.
        If Not SI.doRead Then
            Dim e As New SimpleSalonAPI.SSError
            e.error = New SimpleSalonAPI.SSError.cError
            e.success = False
            e.error.code = "01"
            e.error.message = "Could not Find SiteCode on this current Site. Please check your SalonInternet settings."
            Errors.Add(e)


            Return Result
        End If
        If Not SI.Enabled Then
            Dim e As New SimpleSalonAPI.SSError
            e.success = False
            e.error = New SimpleSalonAPI.SSError.cError
            e.error.code = "01"
            e.error.message = "SiteCode on this current Site is not enabled in BridaTo.  This site cannot be used for shift imports."
            Errors.Add(e)

            Return Result
        End If
        If SI.UseMasterSiteAuthentication AndAlso SI.IsMasterSite Then
            Dim e As New SimpleSalonAPI.SSError
            e.success = False
            e.error = New SimpleSalonAPI.SSError.cError
            e.error.code = "01"
            e.error.message = "SiteCode on this current Site is defined as a master site. It is not possible to read a roster for this site. Instead specify a site that uses this site for authentication."
            Errors.Add(e)
            Return Result
        End If

        If SI.UseMasterSiteAuthentication AndAlso Not SI.IsMasterSite Then
            Dim sub_SI As New SimpleSalonAPI.SimpleSalonSiteInfo(SI.SiteCodeForMasterSite)
            If Not sub_SI.doRead Then
                Dim e As New SimpleSalonAPI.SSError
                e.error = New SimpleSalonAPI.SSError.cError
                e.success = False
                e.error.code = "01"
                e.error.message = "SiteCode on this current Site cannot Find its Master Site. Please setup the site on this system."
                Errors.Add(e)
                Return Result
            End If
        End If

        Dim SelSiteCode As String = SiteCode
        Dim u As New Utils
        Dim po As New List(Of String)
        Dim RosterList As New SortedList(Of String, List(Of SimpleSalonAPI.SSRosterList))

        Dim operatorsList As New SortedList(Of String, List(Of SimpleSalonAPI.SSoperators))

        Dim ErrorsList As New SortedList(Of String, List(Of SimpleSalonAPI.SSError))

        SelSiteCode = SI.SiteCode
        If Not lStatus Is Nothing Then
            lStatus.Text = "Getting Rosters for " & SI.SiteName
        End If
        Application.DoEvents()

        Dim lSet As clGarviDexSettings
        Dim saveGarviDex As clGarviDexSettings

        ' The global GarviDex settings are swapped for this site's settings while the booking
        ' service is queried. They are put back once both weeks have been read.
        lSet = ExternalInterfaces.BridatoData.devReadGarvidex(SelSiteCode)
        saveGarviDex = _comodMain.Clone(_comodFiles.GarviDex)
        _comodFiles.GarviDex = lSet

        Dim wd As Date = DateFrom
        Dim w As New SimpleSalonAPI(SI, lSet)

        Dim eList As SimpleSalonAPI.SSError = Nothing

        ' The operator list is fetched once and then serves every week. Only operators with a
        ' first or last name go into dictOper, and a repeated operator_id keeps its first entry.
        Dim sOpers As SimpleSalonAPI.SSoperators = w.getSSOperatorsList(eList, False)

        Dim dictOper As New SortedList(Of String, SimpleSalonAPI.SSoperators.Operator)

        If sOpers.success Then
            For i = 0 To sOpers.operators.Count - 1
                If sOpers.operators(i).firstname <> "" OrElse sOpers.operators(i).lastname <> "" Then
                    If Not dictOper.ContainsKey(sOpers.operators(i).operator_id) Then
                        dictOper.Add(sOpers.operators(i).operator_id, sOpers.operators(i))
                    End If
                End If
            Next
        End If

        ' One pass for a weekly roster, or two passes when the site's settings say
        ' FortnightlyRoster, where the second pass starts seven days after the date from
        ' GetClockFileName. DateTo is always six days after the week start.
        For i = 0 To If(lSet.FortnightlyRoster, 1, 0)
            wd = GetClockFileName(wd, False)

            If i = 1 Then wd = wd.AddDays(7)
            DateTo = wd.AddDays(6)
            Dim oRoster = w.getSSRosterList(wd, DateTo, False)
            If TypeOf oRoster Is SimpleSalonAPI.SSRosterList Then

                ' Drops entries for companies not listed in the site's CompanyIDs. The loop runs
                ' backwards so that RemoveAt cannot skip an entry.
                For index = oRoster.rosters.Count - 1 To 0 Step -1
                    If Not SI.CompanyIDs.Contains(oRoster.rosters(index).company_id) Then
                        oRoster.rosters.RemoveAt(index)

                    End If

                Next

                If Not RosterList.ContainsKey(SelSiteCode) Then RosterList.Add(SelSiteCode, New List(Of SimpleSalonAPI.SSRosterList))
                RosterList(SelSiteCode).Add(oRoster)
            ElseIf TypeOf oRoster Is SimpleSalonAPI.SSError Then
                ' A failed week adds its error but does not stop the loop, so a fortnight can
                ' yield only one week of entries.
                Errors.Add(oRoster)
            End If

        Next

        _comodFiles.GarviDex = saveGarviDex

        ' No week succeeded. This is reported as the site code not being found, with an empty
        ' result.
        If Not RosterList.ContainsKey(SI.SiteCode) Then
            Dim e As New SimpleSalonAPI.SSError
            e.error = New SimpleSalonAPI.SSError.cError
            e.success = False
            e.error.code = "01"
            e.error.message = "Not Found Site Code " & SI.SiteName
            Errors.Add(e)
            Return Result
        End If

        Dim StaffSiteCode As String = SI.SiteCode
        Dim SiteStaffList As StaffList = ExternalInterfaces.BridatoData.ReadStaffForSite(StaffSiteCode)


        For Each item In RosterList(StaffSiteCode)
            If item.success Then
                For Ri = 0 To item.rosters.Count - 1
                    Dim r As SimpleSalonAPI.Roster = item.rosters(Ri)
                    Dim sStaffCode As Integer = r.operator_id
                    Dim sStart As Date = r.StrictLocal_time_start
                    Dim sEnd As Date = r.StrictLocal_time_end
                    Dim sRosterID As Integer = r.roster_id
                    Dim sCompanyID As Integer = r.company_id
                    Dim BridaTo_Staff_Name As String = "UNASSIGNED"
                    Dim sd As Date = sStart.Date
                    ' With DoNotImportShiftForOperatorsWithBlankNames set, only operators kept in
                    ' dictOper pass, that is, operators with a non-empty name. Without it, every
                    ' entry passes.
                    If Not SI.RosterOptions.DoNotImportShiftForOperatorsWithBlankNames OrElse dictOper.ContainsKey(sStaffCode) Then

                        If SI.OperatorMappings.BridaToCode(sCompanyID, sStaffCode) <> "" Then
                            BridaTo_Staff_Name = SI.OperatorMappings.BridaToCode(sCompanyID, sStaffCode)
                            modAPIStaffv2_0.StaffName(StaffSiteCode, SiteStaffList, True, True, BridaTo_Staff_Name, False, False, False, False, "", False, False)
                        End If

                        ' Company 12 and operator 345 give the key "12:345". ImportRosterForSite
                        ' splits this key at ":" to recover both ids.
                        Dim sKey = sCompanyID & ":" & sStaffCode
                        Dim qrs As New SimpleSalonAPI.SSRoster
                        qrs.success = True
                        qrs.roster = item.rosters(Ri)
                        If TypeOf qrs Is SimpleSalonAPI.SSRoster Then
                            If Not Result.ContainsKey(sKey) Then
                                Result.Add(sKey, New List(Of SimpleSalonAPI.SSRoster))

                            End If
                            Result(sKey).Add(qrs)
                        End If

                    End If

                Next
            End If
        Next

        Return Result
    End Function

    ''' <summary>
    ''' Two passes shorten the word. The first removes the vowels A, E, I, O and U in either case,
    ''' keeping the first character when KeepFirst is set. The second collapses runs of the same
    ''' character. For example, "Summer" with KeepFirst becomes "Smmr" and then "Smr".
    ''' </summary>
    Private Function AbbreviateWord(Word As String, KeepFirst As Boolean) As String
        Dim Vowels As List(Of String) = "A,E,I,O,U,a,e,i,o,u".Split(","c).ToList
        Dim Result As String = If(KeepFirst, Mid(Word, 1, 1), "")
        For i = If(KeepFirst, 2, 1) To Len(Word)
            Dim ch As String = Mid(Word, i, 1)
            If Not Vowels.Contains(ch) Then
                Result += ch
            End If
        Next
        Word = Result
        Result = ""
        ' Result starts from the character before the loop's first position, then gains each
        ' character that differs from the one before it, so "Smmr" gives "S", then "Sm", skips the
        ' second m, and ends as "Smr".
        For i = 1 + If(KeepFirst, 1, 0) To Len(Word)
            Dim ch As String = Mid(Word, i, 1)
            Dim PrevCh As String = Mid(Word, i - 1, 1)
            If Result = "" Then
                Result = PrevCh
            End If
            If ch <> PrevCh Then
                Result += ch
            End If
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Underscores count as spaces, and text that already fits is returned with only that change.
    ''' Otherwise, words longer than three characters are abbreviated and swapped in until the text
    ''' fits, and the text is cut to MaxLength if needed. For example, "Annual_Leave_Payment" with a
    ''' limit of 15 has length 20. Payment becomes Pymnt, giving length 18, then Annual becomes Anl,
    ''' giving "Anl Leave Pymnt" at exactly 15.
    ''' </summary>
    Public Function ShortenToLength(Text As String, MaxLength As Integer) As String
        Text = Text.Replace("_", " ")
        Dim Words As List(Of String) = Text.Split(" "c).ToList
        If Len(Text.Trim) > MaxLength Then
            Dim ShortWords As New List(Of String)
            Dim Originals As New SortedList(Of String, String)
            For Each Word As String In Words
                If Word = "" Then Continue For
                Dim ShortWord As String = If(Len(Word) > 3, AbbreviateWord(Word, True), Word)
                ShortWords.Add(ShortWord)
                ' When two words abbreviate the same way, the first original is kept, and only
                ' that word is looked up and replaced for that short form.
                If Not Originals.ContainsKey(ShortWord) Then
                    Originals.Add(ShortWord, Word)
                End If
            Next
            ' Sorts by the length of the abbreviated form, longest first. This is not necessarily
            ' the order that saves the most characters.
            ShortWords.Sort(Function(FirstWord As String, SecondWord As String) Len(SecondWord).CompareTo(Len(FirstWord)))
            Dim Result As String = Text
            For i = 0 To ShortWords.Count - 1
                Dim ShortWord As String = ShortWords(i)
                Dim Original As String = Originals(ShortWord)
                ' String.Replace swaps every occurrence, including ones inside other words. The
                ' loop stops at the first swap that brings the text within MaxLength.
                If Len(Result.Replace(Original, ShortWord)) > MaxLength Then
                    Result = Result.Replace(Original, ShortWord)
                Else
                    Result = Result.Replace(Original, ShortWord)
                    Exit For
                End If
            Next
            If Len(Result) > MaxLength Then
                Result = Left(Result, MaxLength)
            End If
            Return Result
        Else
            Return Text
        End If
    End Function
#End Region

#Region "Import Roster into BridaTo"
    ''' <summary>
    ''' Replaces the shifts in part of tRoster with the site's SimpleSalon rosters. rosterDateFrom
    ''' and rosterDateTo are day offsets from tRoster.StartDate. Any fetch error, or an unreadable
    ''' site, returns before the roster is changed. New allowance roles may be added to the shared
    ''' site settings and colours along the way.
    ''' </summary>
    Public Sub ImportRosterForSite(SiteCode As String, ByRef tRoster As Roster, Optional rosterDateFrom As Integer = -1, Optional rosterDateTo As Integer = -1)

        Dim lSet As clGarviDexSettings = ExternalInterfaces.BridatoData.devReadGarvidex(SiteCode)
        Dim SalStartDate As Date = tRoster.StartDate
        Dim SalEndDate As Date = tRoster.EndDate
        Dim errors As New List(Of SimpleSalonAPI.SSError)
        Dim SiteStaffList As StaffList = ExternalInterfaces.BridatoData.ReadStaffForSite(SiteCode)
        ' The fetch starts at the roster's own start date, so both weeks of a fortnight line up
        ' with the offsets used below.
        Dim SiteRosters As SortedList(Of String, List(Of SimpleSalonAPI.SSRoster)) = BuildRosterBySite(SiteCode, SalStartDate, errors, Nothing, Nothing)
        Dim SI As New SimpleSalonAPI.SimpleSalonSiteInfo(SiteCode)
        If Not SI.doRead Then Return

        If errors.Count > 0 Then
            Dim ErrorText As String = "The roster could not be read from SimpleSalon:"
            For Each er As SimpleSalonAPI.SSError In errors
                ErrorText = ErrorText & vbCrLf & er.error.code & " " & er.error.message
            Next
            ErrorText = ErrorText & vbCrLf
            ErrorText += "No shifts have been imported."
            MessageBoxCompat.ShowMessage(Nothing, ErrorText, MsgBoxStyle.OkOnly, "Import Roster")
            Return
        End If

        Dim RoleColours As New SortedList(Of String, clColours.clRoleColour)
        Dim SavedRoleColours As List(Of clColours.clRoleColour) = _comodMain.Clone(Of List(Of clColours.clRoleColour))(_comodFiles.Colours.RoleColours)
        _comodFiles.Colours.Pastellise = False
        Dim RoleNames As New List(Of String)
        ' Collects the worked and leave role names in their own case and in uppercase, so the
        ' later check against an uppercased allowance name finds a role in any case.
        For RoleIx = 0 To _comodFiles.Groups.Current.Roles.Count - 1
            Dim Role As clGroups.clRole = _comodFiles.Groups.Current.Roles(RoleIx)
            If Role.IsWorked OrElse Role.IsLeave Then
                If Not RoleNames.Contains(Role.Name) Then
                    RoleNames.Add(Role.Name)
                End If
                If Not RoleNames.Contains(Role.Name.ToUpper) Then
                    RoleNames.Add(Role.Name.ToUpper)
                End If
            End If
        Next

        Dim AllowanceRoles As New SortedList(Of String, String)
        Dim SettingsChanged As Boolean = False
        _comodSerialise.ReadSiteSettings(Nothing, False, True, True)
        Dim SiteSettings As clSiteSettings = _comodMain.Clone(Of clSiteSettings)(_comodFiles.SiteSettings)
        Dim Colours As clColours = _comodMain.Clone(Of clColours)(_comodFiles.Colours)

        ' Each mapping marked Create_as_Allowance is named from its description cut to 15
        ' characters. An existing allowance with that name, in any case, is reused and recorded in
        ' AllowanceRoles. A role with that name counts as found but is not recorded. Any other
        ' name becomes a new allowance with a colour.
        For MapIx = 0 To SI.RosterTypeMappings.Count - 1
            Dim Mapping As SimpleSalonAPI.RoleMappingAction = SI.RosterTypeMappings.Values(MapIx)
            If Mapping.Create_as_Allowance Then
                Dim AllowanceName As String = ShortenToLength(Mapping.ExtDescription, 15)
                Dim Found As Boolean = False
                For AllowIx = 0 To SiteSettings.Allowances.Count - 1
                    If SiteSettings.Allowances(AllowIx).Name.ToUpper = AllowanceName.ToUpper Then
                        Mapping.BridaToRole = AllowanceName
                        SI.RosterTypeMappings.Values(MapIx).BridaToRole = AllowanceName
                        If Not AllowanceRoles.ContainsKey(SI.RosterTypeMappings.Keys(MapIx)) Then
                            AllowanceRoles.Add(SI.RosterTypeMappings.Keys(MapIx), AllowanceName)
                            SI.RosterTypeMappings.Values(MapIx).BridaToRole = AllowanceName
                        End If
                        Found = True
                        Exit For
                    End If
                Next
                If Not Found Then
                    If RoleNames.Contains(AllowanceName.ToUpper) Then
                        Found = True
                    End If
                End If
                If Not Found Then
                    ' The key is recorded before the duplicate check, so two mappings that shorten
                    ' to the same name both point at it, while only one colour entry is made.
                    AllowanceRoles.Add(SI.RosterTypeMappings.Keys(MapIx), AllowanceName)
                    If RoleColours.ContainsKey(AllowanceName) Then Continue For
                    RoleColours.Add(AllowanceName, New clColours.clRoleColour)
                    RoleColours(AllowanceName).RoleName = AllowanceName
                    Dim BackColour As Color = Color.White
                    Dim TextColour As Color = Color.Black
                    ' The fill comes from the mapping's HTML colour string, for example "#FF0000",
                    ' and the text colour is always black.
                    RoleColours(AllowanceName).FillColour = ColorTranslator.FromHtml(Mapping.SSColor).ToArgb
                    RoleColours(AllowanceName).TextColour = TextColour.ToArgb
                End If
            End If
        Next

        ' Each new name is added to the cloned colours and as a new allowance in the cloned site
        ' settings. These clones only replace the shared objects below.
        If RoleColours.Count > 0 Then
            For ColourIx = 0 To RoleColours.Count - 1
                Dim RoleName As String = RoleColours.Keys(ColourIx)
                Dim RoleColour As clColours.clRoleColour = RoleColours(RoleName)
                Colours.RoleColours.Add(RoleColour)
                SiteSettings.Allowances.Add(RoleName, False, "", "", "", "", False)
                SettingsChanged = True
            Next
        End If
        ' ReadSiteSettings and ReadColours are called with their second argument True, and the
        ' clones replaced, only when something was added. The shared SiteSettings is replaced by
        ' the clone in either case.
        If SettingsChanged Then
            _comodSerialise.ReadSiteSettings(Nothing, True, True, True)
            _comodFiles.SiteSettings = SiteSettings
            _comodSerialise.ReadColours(Nothing, True, True, True, False)
            _comodFiles.Colours = Colours
        End If
        _comodFiles.SiteSettings = SiteSettings

        ' SortedList.Add throws on a repeated key, so the site's staff codes must be unique here.
        Dim StaffByCode As New SortedList(Of String, StaffListItem)
        For StaffIx = 0 To SiteStaffList.Items.Count - 1
            StaffByCode.Add(SiteStaffList.Items(StaffIx).Code, SiteStaffList.Items(StaffIx))
        Next

        ' When no range is given, the range covers the first 7 days, offsets 0 to 6, or 14 days,
        ' offsets 0 to 13, when FortnightlyRoster is set.
        If rosterDateFrom = -1 AndAlso rosterDateTo = -1 Then
            rosterDateFrom = 0
            rosterDateTo = If(lSet.FortnightlyRoster, 13, 6)
        End If
        ' Passing only one bound leaves the other at -1. For example, from 2 and to -1 fails this
        ' test and shows the message.
        If rosterDateTo < rosterDateFrom Then
            MessageBoxCompat.ShowMessage(Nothing, "The selected import range is not valid.", MsgBoxStyle.OkOnly, Nothing)
            Return
        End If

        Dim RangeStart As Date = tRoster.StartDate.AddDays(rosterDateFrom)
        Dim RangeEnd As Date = tRoster.StartDate.AddDays(rosterDateTo)
        Dim RosterDays As New List(Of Date)
        For DayIx = 0 To tRoster.Days.Count - 1
            Dim d As Date = tRoster.Days.Keys(DayIx)
            RosterDays.Add(d)
        Next

        ' Clears the range before importing. Unassigned shifts are always removed. A staffed shift
        ' is removed only when KeepExistingShiftsforNonSimpleSalonOperators is set and its staff
        ' code maps to an external operator. Days missing from tRoster are skipped, and the loop
        ' runs backwards so that RemoveAt skips nothing.
        For Offset = rosterDateFrom To rosterDateTo
            Dim ShiftDate As Date = tRoster.StartDate.AddDays(Offset)
            If ShiftDate >= RangeStart AndAlso ShiftDate <= RangeEnd AndAlso RosterDays.Contains(ShiftDate) Then
                For ShiftIx = tRoster.Days(ShiftDate).Shifts.Count - 1 To 0 Step -1
                    Dim ShiftStaffCode As String = tRoster.Days(ShiftDate).Shifts(ShiftIx).StaffCode
                    If ShiftStaffCode <> "" AndAlso SI.RosterOptions.KeepExistingShiftsforNonSimpleSalonOperators Then
                        If SI.OperatorMappings.ExtSysId(ShiftStaffCode) <> "" Then
                            tRoster.Days(ShiftDate).Shifts.RemoveAt(ShiftIx)
                        End If
                    ElseIf ShiftStaffCode = "" Then
                        tRoster.Days(ShiftDate).Shifts.RemoveAt(ShiftIx)
                    End If
                Next
            End If
        Next

        ' Works through each "companyID:operatorID" key from BuildRosterBySite and maps it to a
        ' BridaTo staff code. An unmapped operator gives an empty code and is imported as an
        ' unassigned shift only when CreateShiftForUnknownStaffasUnassignedShift is set.
        For KeyIx = 0 To SiteRosters.Count - 1
            Dim RosterKey As String = SiteRosters.Keys(KeyIx)
            Dim CompanyID As String = RosterKey.Split(":"c)(0)
            Dim OperatorID As String = RosterKey.Split(":"c)(1)
            Dim OperatorRosters As List(Of SimpleSalonAPI.SSRoster) = SiteRosters(RosterKey)
            Dim StaffCode As String = SI.OperatorMappings.BridaToCode(CompanyID, OperatorID)
            If StaffCode <> "" OrElse SI.RosterOptions.CreateShiftForUnknownStaffasUnassignedShift Then
                Dim Department As String = ""
                ' The staff member's first department at this site, if any, is used for every
                ' split. Unassigned shifts keep an empty department.
                If StaffByCode.ContainsKey(StaffCode) Then
                    If StaffByCode(StaffCode).SiteInfo(SiteCode).Departments IsNot Nothing AndAlso StaffByCode(StaffCode).SiteInfo(SiteCode).Departments.Count > 0 Then
                        Department = StaffByCode(StaffCode).SiteInfo(SiteCode).Departments(0)
                    End If
                End If
                ' Sorting by start time means the splits are added to each shift in time order.
                OperatorRosters.Sort(Function(FirstRoster As SimpleSalonAPI.SSRoster, SecondRoster As SimpleSalonAPI.SSRoster) FirstRoster.roster.StrictLocal_time_start.CompareTo(SecondRoster.roster.StrictLocal_time_start))
                For RosterIx = 0 To OperatorRosters.Count - 1
                    Dim rs As SimpleSalonAPI.SSRoster = OperatorRosters(RosterIx)
                    Dim Mapping As SimpleSalonAPI.RoleMappingAction
                    ' Mappings are keyed by the roster type id as a string. An unknown type gets a
                    ' default RoleMappingAction, which is applied unless its DoNotApplyInBridaTo
                    ' is set.
                    If SI.RosterTypeMappings.ContainsKey(CStr(rs.roster.roster_type_id)) Then
                        Mapping = SI.RosterTypeMappings(CStr(rs.roster.roster_type_id))
                    Else
                        Mapping = New SimpleSalonAPI.RoleMappingAction
                    End If
                    If Not Mapping.DoNotApplyInBridaTo Then
                        Dim ShiftStart As Date = rs.roster.StrictLocal_time_start
                        Dim ShiftDay As Date = ShiftStart.Date
                        ' Only entries starting inside the range are added. tRoster.Days must hold
                        ' every day in the range, because the indexer is used without the
                        ' RosterDays check made above.
                        If ShiftDay >= RangeStart AndAlso ShiftDay <= RangeEnd Then
                            Dim RosterDay As Roster.Day = tRoster.Days(ShiftDay)
                            Dim NewShift As Roster.Shift = RosterCalculations2.FindOrAddShift(RosterDay, StaffCode)
                            ShortenToLength(Mapping.ExtDescription, 15)
                            Dim NewSplit As New Roster.Split
                            NewSplit.Department = Department
                            NewSplit.EndShiftType = ShiftEndType.NORMAL
                            NewSplit.EndTime = rs.roster.StrictLocal_time_end
                            NewSplit.StartTime = rs.roster.StrictLocal_time_start
                            NewSplit.Role = ""
                            ' An allowance type gets the name recorded in AllowanceRoles. A type
                            ' whose name matched an existing role was never recorded, so it keeps
                            ' an empty role.
                            If Mapping.Create_as_Allowance Then
                                If AllowanceRoles.ContainsKey(CStr(rs.roster.roster_type_id)) Then
                                    NewSplit.Role = AllowanceRoles(CStr(rs.roster.roster_type_id))
                                End If
                            Else
                                NewSplit.Role = Mapping.BridaToRole
                            End If
                            NewShift.Splits.Add(NewSplit)
                        End If
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a new Roster covering StartDate to EndDate from a clRoster. It copies the
    ''' roster-level fields, each day's department notes, sales and child counts, and each row as a
    ''' shift with its qualifications and splits.
    ''' </summary>
    Public Function ConvertToRoster(SourceRoster As clRoster, StartDate As Date, EndDate As Date) As Roster
        Dim Result As New Roster(StartDate, EndDate)
        With Result
            .BudgetWages = SourceRoster.BudgetWages
            .SoftwareVersion = SourceRoster.SoftwareVersion
            .StaffCodeOrder = SourceRoster.StaffCodeOrder
            For i = 0 To .StaffCodeOrder.Count - 1
                .StaffCodeOrder(i) = .StaffCodeOrder(i)
            Next
            Dim DaySpan As TimeSpan = EndDate - StartDate
            ' Dates are inclusive, so StartDate plus six days gives a span of 6 and seven
            ' iterations.
            For DayIx = 0 To CInt(DaySpan.TotalDays + 1) - 1
                Dim ShiftNo As Long = 1
                ' Source days are read by position rather than by date, so SourceRoster.Days must
                ' hold at least as many days as the range, in matching order.
                Dim SourceDay As clRoster.clDay = SourceRoster.Days(DayIx)
                Dim DayDate As Date = StartDate.AddDays(DayIx)
                With .Days(DayDate)
                    .Published = SourceDay.Published
                    For n = 0 To SourceDay.rawDeptNotes.Count - 1
                        .DepartmentInfo(SourceDay.rawDeptNotes(n).Dept).Notes = SourceDay.rawDeptNotes(n).Notes
                    Next
                    For n = 0 To SourceDay.rawOverrideActSales.Count - 1
                        .DepartmentInfo(SourceDay.rawOverrideActSales(n).Department).OverrideActualSales = SourceDay.rawOverrideActSales(n).Sales
                    Next
                    For n = 0 To SourceDay.rawProjSales.Count - 1
                        .DepartmentInfo(SourceDay.rawProjSales(n).Department).OverrideActualSales = SourceDay.rawProjSales(n).Sales
                    Next
                    For n = 0 To SourceDay.rawChildCount.Count - 1
                        .DepartmentInfo(SourceDay.rawChildCount(n).Dept).ChildCount = SourceDay.rawChildCount(n).Children
                    Next
                    For RowIx = 0 To SourceDay.Rows.Count - 1
                        Dim Row As clRoster.clRow = SourceDay.Rows(RowIx)
                        Dim NewShift As New Roster.Shift
                        NewShift.StaffCode = Row.StaffCode
                        If Row.ShiftQualifications IsNot Nothing Then
                            For QualIx = 0 To Row.ShiftQualifications.Count - 1
                                NewShift.Qualifications.Add(Row.ShiftQualifications(QualIx))
                            Next
                        End If
                        For SplitIx = 0 To Row.Splits.Count - 1
                            Dim SourceSplit As clRoster.clSplit = Row.Splits(SplitIx)
                            Dim NewSplit As New Roster.Split
                            ' Split times are stored as times of day, and each one is attached to
                            ' the date of the day being built.
                            NewSplit.StartTime = SourceSplit.Span.StartTime.ToDate(DayDate, False)
                            NewSplit.EndTime = SourceSplit.Span.EndTime.ToDate(DayDate, False)
                            NewSplit.Role = SourceSplit.RoleType
                            NewSplit.Department = SourceSplit.Department
                            NewSplit.EndShiftType = CType(SourceSplit.EndShiftType, ShiftEndType)
                            ' A non-zero EndOfShiftType on the row overrides the end type of the
                            ' row's last split only, and the other splits keep their own.
                            If CInt(Row.EndOfShiftType) <> 0 AndAlso SplitIx = Row.Splits.Count - 1 Then
                                NewSplit.EndShiftType = CType(Row.EndOfShiftType, ShiftEndType)
                            End If
                            NewShift.Splits.Add(NewSplit)
                        Next
                        ShiftNo += 1
                        .Shifts.Add(NewShift)
                    Next
                End With
            Next
        End With
        Return Result
    End Function
#End Region
End Module
End Namespace

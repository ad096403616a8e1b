' Imports one week or fortnight of external roster entries into a Core.Roster for one site.
' ImportRosterFromSimpleSalon drives the flow. It loads site settings through LoadSoftSettings and
' then the org config and staff. BuildSiteRosters fetches operators and roster lists and groups
' the entries per company and operator, and ImportRoleMappings creates any missing allowances. The
' chosen day range is cleared, and each entry is then added as a split on its staff member's
' shift. When auto breaks are configured, ApplyAutoBreaks uses SplitForBreak to cut breaks into
' long stretches of contiguous work, and WrapText with CompressWord shortens role descriptions
' into allowance names. User-facing text comes from StringTables.GetMessageText by numeric id, and
' warnings collect in a messages list shown in a dialog that can cancel the import.
Option Explicit On

Imports System.Collections.Generic
Imports ObsaTo
Imports WelroDex
Imports WelroDex.LorvoNo
Imports WelroDex.LorvoNo.BridaToClasses
Imports WelroDex.LorvoNo.ssClasses
Imports StringTables = StringTable.StringTable

Namespace RosterSync2
''' <summary>
''' Holds no state of its own. Shared state lives in _comodMain and _comodFiles, and
''' ImportRoleMappings updates _comodFiles after a successful settings write.
''' </summary>
Module RosterSyncHelpers
    ''' <summary>
    ''' Shortens one word in two passes. The first pass drops every character listed in the
    ''' comma-separated text of message 656362. The second collapses runs of the same adjacent
    ''' character into one. The list check uses List.Contains, so the comparison is ordinal and
    ''' case-sensitive.
    ''' </summary>
    Private Function CompressWord(ByVal word As String, ByVal keepFirst As Boolean) As String
        Dim removeChars As List(Of String) = StringTables.GetMessageText(656362).Split(","c).ToList
        Dim result As String
        Dim startAt As Integer
        If keepFirst Then
            startAt = 2
        Else
            startAt = 1
        End If
        ' With keepFirst the first character is copied as it is and scanning starts at position 2,
        ' so a leading character that is on the remove list still survives.
        result = If(keepFirst, Mid(word, 1, 1), "")
        For i = startAt To Len(word)
            Dim ch As String = Mid(word, i, 1)
            If Not removeChars.Contains(ch) Then
                result &= ch
            End If
        Next
        ' The filtered word replaces word, and the second pass reads neighbouring characters from
        ' it. Example: filtered "Bllt" seeds "B" at i = 2, appends "l", skips the second "l",
        ' appends "t" and returns "Blt".
        word = result
        result = ""
        For i = If(keepFirst, 2, 1) To Len(word)
            Dim ch As String = Mid(word, i, 1)
            Dim previous As String = Mid(word, i - 1, 1)
            ' The result is seeded with the character before the first scanned position, which
            ' carries the kept first letter over. If the filtered word has a single character,
            ' this loop never runs and an empty string is returned.
            If result = "" Then
                result = previous
            End If
            If ch <> previous Then
                result &= ch
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Fits a into at most b characters. Text whose trimmed length is already within b comes back
    ''' after only the string-table substitution. Otherwise words are replaced by their compressed
    ''' forms, longest compressed form first, until the text fits, and whatever still overflows is
    ''' cut to b characters. ImportRoleMappings calls this with b = 15 to derive allowance names.
    ''' </summary>
    Public Function WrapText(ByVal a As String, _
                             ByVal b As Integer) As String
        Dim c As String
        Dim words As List(Of String)
        Dim shortWords As List(Of String)
        Dim originals As SortedList(Of String, String)
        Dim working As String

        ' The substitution runs before both the length check and the split on spaces, so it is the
        ' substituted text that gets measured and split.
        a = a.Replace(StringTables.GetMessageText(25286), StringTables.GetMessageText(4832))
        words = a.Split(" "c).ToList

        'check entire length first
        If Len(a.Trim) <= b Then
            c = a
            Return c
        End If

        shortWords = New List(Of String)
        originals = New SortedList(Of String, String)
        For Each word As String In words
            Dim shortWord As String
            ' Words of three characters or fewer map to themselves, so their later Replace changes
            ' nothing. When two words compress to the same form, originals keeps only the first of
            ' them.
            If Len(word) > 3 Then
                shortWord = CompressWord(word, True)
            Else
                shortWord = word
            End If
            shortWords.Add(shortWord)
            If Not originals.ContainsKey(shortWord) Then
                originals.Add(shortWord, word)
            End If
        Next
        ' The sort is descending by compressed length. With short forms of 6, 4 and 3 characters,
        ' the 6-character form is substituted first.
        shortWords.Sort(Function(first As String, second As String) Len(second).CompareTo(Len(first)))

        working = a
        For i = 0 To shortWords.Count - 1
            Dim shortWord As String = shortWords(i)
            Dim original As String = originals(shortWord)
            ' String.Replace swaps every occurrence of the original, including occurrences inside
            ' longer words. The loop stops at the first substitution that brings the text within
            ' b.
            working = working.Replace(original, shortWord)
            If Len(working) <= b Then
                Exit For
            End If
        Next
        ' This is the fallback when all substitutions together still exceed b. Left keeps the
        ' first b characters and may cut a word in half.
        If Len(working) > b Then
            working = Left(working, b)
        End If
        c = working
        Return c
    End Function

    ''' <summary>
    ''' Fetches the site's GarviDexSettings through a Core client built from the user and key texts
    ''' in the string table. In testing mode the client is routed to the testing server first, and
    ''' SetRoutingServer with _comodMain.gsApiServer is applied in every case. Any failure returns
    ''' Nothing and discards errMsg, and the departments fetched alongside are not used.
    ''' ImportRosterFromSimpleSalon stops without a message when it gets Nothing.
    ''' </summary>
    Public Function LoadSoftSettings(ByVal siteCode As String) As Core.GarviDexSettings
        Dim apiUser As String = StringTables.GetMessageText(651302)
        Dim apiKey As String = StringTables.GetMessageText(651386)
        Dim settings As Core.GarviDexSettings = Nothing
        Dim api As New Core(apiUser, apiKey, 1, False, "")
        If _comodMain.gbTestingMode Then
            api.RouteToTestingServer()
        End If
        api.SetRoutingServer(False, _comodMain.gsApiServer)
        Dim errMsg As String = ""
        Dim departments As New Core.Departments
        If Not api.GetGarviDexSettingsAndDepartments(siteCode, settings, departments, errMsg) Then
            Return Nothing
        End If
        Return settings
    End Function

    ''' <summary>
    ''' Builds a query from a string-table base text, a second fragment and the text that
    ''' Utils.MakeSel returns for the collected ids. The query is then run through
    ''' modSportal.Get_SportalTable. Operators whose dome_operator_id is 0 are left out, and if none
    ''' remain MakeSel receives an empty list.
    ''' </summary>
    Public Function BuildSportalTable(ByVal operators As List(Of SSoperators.Operator)) As DataTable
        Dim helper As New Utils
        Dim sql As String = StringTables.GetMessageText(656404)
        Dim operatorIds As New List(Of String)
        Dim selection As String
        For i = 0 To operators.Count - 1
            If operators(i).dome_operator_id <> 0 Then
                operatorIds.Add(CStr(operators(i).dome_operator_id))
            End If
        Next
        selection = helper.MakeSel(operatorIds)
        sql = sql & StringTables.GetMessageText(657144) & selection
        Return modSportal.Get_SportalTable(sql)
    End Function

    ''' <summary>
    ''' Collects external roster entries for one site over one week, or two weeks when
    ''' FortnightlyRoster is set. Entries are grouped under a key made of company id and operator
    ''' id. Problems are appended to errors instead of being thrown, and the caller treats any
    ''' recorded error as fatal. operatorsByDomeId is replaced by a fresh index keyed by
    ''' dome_operator_id, which the caller later uses to name operators in messages.
    ''' </summary>
    Public Function BuildSiteRosters(ByVal config As clLorvoNoConfig, ByVal siteCode As String, ByVal startDate As Date, ByVal softSettings As Core.GarviDexSettings, ByVal errors As List(Of SSError), ByRef operatorsByDomeId As SortedList(Of String, SSoperators.Operator), Optional ByVal pbar As ProgressBar = Nothing, Optional ByVal lblinfo As Label = Nothing) As SortedList(Of String, List(Of SSRoster))
        ' errors is passed ByVal, so a list created here never reaches the caller. Callers that
        ' need the errors must pass their own list, as ImportRosterFromSimpleSalon does.
        If errors Is Nothing Then
            errors = New List(Of SSError)
        End If
        Dim result As SortedList(Of String, List(Of SSRoster))
        Dim rosters As New SortedList(Of String, List(Of SSRoster))
        Dim endDate As Date = startDate.AddDays(6)
        Dim site As String = siteCode
        ' The mapping is looked up with the raw siteCode. Further down, site switches to
        ' mapping.Sitecode, and that is the key used in rosterLists.
        Dim mapping As clSimpleSalonSiteMappings.clSiteMapping = config.SiteMappings(site)

        ' A missing, disabled or central mapping records one error each. All three use the same
        ' code text with a different message and return the empty dictionary without calling the
        ' API.
        If mapping Is Nothing Then
            Dim siteError As New SSError
            siteError.[error] = New SSError.cError
            siteError.success = False
            siteError.[error].code = StringTables.GetMessageText(657198)
            siteError.[error].message = StringTables.GetMessageText(657220)
            errors.Add(siteError)
            result = rosters
        ElseIf Not mapping.SiteEnabled Then
            Dim siteError As New SSError
            siteError.success = False
            siteError.[error] = New SSError.cError
            siteError.[error].code = StringTables.GetMessageText(657198)
            siteError.[error].message = StringTables.GetMessageText(657330)
            errors.Add(siteError)
            result = rosters
        ElseIf mapping.IsCentral Then
            Dim siteError As New SSError
            siteError.success = False
            siteError.[error] = New SSError.cError
            siteError.[error].code = StringTables.GetMessageText(657198)
            siteError.[error].message = StringTables.GetMessageText(657444)
            errors.Add(siteError)
            result = rosters
        Else
            Dim rosterLists As New SortedList(Of String, List(Of SSRosterList))
            site = mapping.Sitecode
            If lblinfo IsNot Nothing Then
                lblinfo.Text = StringTables.GetMessageText(657516) & mapping.Sitename
            End If
            ' Lets the label update paint before the API calls below block the UI thread.
            Application.DoEvents()

            Dim weekStart As Date = startDate
            Dim api As New LorvoNo.SimpleSalonAPI.clSimpleSalonAPI(config, False)
            Dim apiError As SSError = Nothing
            ' getOperators returns one SSoperators per company. If it returns Nothing, no error is
            ' recorded and the method ends with the empty dictionary; apiError is never read.
            Dim operatorsByCompany As SortedList(Of String, SSoperators) = api.getOperators(mapping.SiteCompanyID, apiError, False)
            If operatorsByCompany IsNot Nothing Then
                Dim allOperators As New SSoperators
                ' The merged success flag is copied from the first company's result only, so
                ' Values(0) needs at least one company entry.
                allOperators.success = operatorsByCompany.Values(0).success
                allOperators.operators = New List(Of SSoperators.Operator)
                operatorsByDomeId = New SortedList(Of String, SSoperators.Operator)
                For Each companyOperators As SSoperators In operatorsByCompany.Values
                    allOperators.operators.AddRange(companyOperators.operators)
                Next

                Dim operatorsById As New SortedList(Of String, SSoperators.Operator)
                If allOperators.success Then
                    For i = 0 To allOperators.operators.Count - 1
                        ' Operators with both first and last name empty are left out of both
                        ' indexes. When ids repeat, the first operator seen in company order wins.
                        If allOperators.operators(i).firstname <> "" OrElse allOperators.operators(i).lastname <> "" Then
                            If Not operatorsById.ContainsKey(CStr(allOperators.operators(i).operator_id)) Then
                                operatorsById.Add(CStr(allOperators.operators(i).operator_id), allOperators.operators(i))
                            End If
                            If Not operatorsByDomeId.ContainsKey(CStr(allOperators.operators(i).dome_operator_id)) Then
                                operatorsByDomeId.Add(CStr(allOperators.operators(i).dome_operator_id), allOperators.operators(i))
                            End If
                        End If
                    Next
                End If

                ' Makes two passes for a fortnightly roster and one otherwise. In the second pass,
                ' the weekStart already set by the first pass goes through GetClockFileName and
                ' CDate again and is then moved on 7 days. Each range ends 6 days after its start.
                For week = 0 To If(softSettings.FortnightlyRoster, 1, 0)
                    weekStart = CDate(_comodMain.GetClockFileName(weekStart, False))
                    If week = 1 Then
                        weekStart = weekStart.AddDays(7)
                    End If
                    endDate = weekStart.AddDays(6)
                    ' getSSRosterList returns an Object that is either an SSRosterList or an
                    ' SSError. Any other result is ignored.
                    Dim rosterResult As Object = api.getSSRosterList(mapping, weekStart, endDate, False)
                    If TypeOf rosterResult Is SSRosterList Then
                        ' Walks the roster list's collection late-bound, using member names from
                        ' the string table, from the last index down to 0. For each item whose
                        ' company id text is not among the comma-separated values of
                        ' mapping.SiteCompanyID, a string-table method is called with that index.
                        For rosterIndex As Object = CallByName(CallByName(rosterResult, StringTables.GetMessageText(37628), CallType.Get), StringTables.GetMessageText(29330), CallType.Get) - 1 To 0 Step -1
                            Dim companyIds As List(Of String) = mapping.SiteCompanyID.Split(","c).ToList
                            Dim rosterItem As Object = CallByName(rosterResult, StringTables.GetMessageText(37628), CallType.Get, rosterIndex)
                            If Not companyIds.Contains(CStr(CallByName(rosterItem, StringTables.GetMessageText(657564), CallType.Get))) Then
                                CallByName(CallByName(rosterResult, StringTables.GetMessageText(37628), CallType.Get), StringTables.GetMessageText(304494), CallType.Method, rosterIndex)
                            End If
                        Next
                        If Not rosterLists.ContainsKey(site) Then
                            rosterLists.Add(site, New List(Of SSRosterList))
                        End If
                        ' Both weeks' lists collect under the same site key, in week order.
                        rosterLists(site).Add(CType(rosterResult, SSRosterList))
                    ElseIf TypeOf rosterResult Is SSError Then
                        errors.Add(CType(rosterResult, SSError))
                    End If
                Next

                ' Reached when neither week produced a roster list, for example when both calls
                ' returned SSError. An error naming the site is added and the still-empty
                ' dictionary is returned.
                If Not rosterLists.ContainsKey(mapping.Sitecode) Then
                    Dim siteError As New SSError
                    siteError.[error] = New SSError.cError
                    siteError.success = False
                    siteError.[error].code = StringTables.GetMessageText(657198)
                    siteError.[error].message = StringTables.GetMessageText(657588) & mapping.Sitename
                    errors.Add(siteError)
                    Return rosters
                End If

                Dim siteKey As String = mapping.Sitecode
                ExternalInterfaces.BridatoData.ReadStaffForSite(siteKey)
                With rosterLists(siteKey)
                    For listIndex = 0 To .Count - 1
                        Dim rosterList As SSRosterList = .Item(listIndex)
                        If rosterList.success Then
                            For j = 0 To rosterList.rosters.Count - 1
                                Dim simpleRoster As ssClasses.Roster = rosterList.rosters(j)
                                Dim operatorId As Integer = simpleRoster.operator_id
                                Dim companyId As Integer = simpleRoster.company_id
                                ' With IgnoreBlankSSOperators set, entries whose operator is
                                ' missing from operatorsById are dropped, including operators
                                ' skipped for having no name. Otherwise such entries are kept
                                ' under their external operator_id, because only known operators
                                ' get their dome_operator_id copied in.
                                If Not config.IgnoreBlankSSOperators OrElse operatorsById.ContainsKey(CStr(operatorId)) Then
                                    If operatorsById.ContainsKey(CStr(simpleRoster.operator_id)) Then
                                        ' Writes the dome id back into the shared roster object.
                                        ' ImportRosterFromSimpleSalon later reads it from the
                                        ' first entry of each group.
                                        simpleRoster.dome_operator_id = operatorsById(CStr(simpleRoster.operator_id)).dome_operator_id
                                        operatorId = operatorsById(CStr(simpleRoster.operator_id)).dome_operator_id
                                    Else
                                        If Debugger.IsAttached Then
                                            Debugger.Break()
                                        End If
                                    End If
                                    ' The key is company_id, a string-table separator, then the
                                    ' operator id, which is the dome id when the operator is
                                    ' known. Example: company 12 with an operator whose dome id is
                                    ' 7 gives 12, the separator, then 7. All entries with the same
                                    ' key share one list across both weeks.
                                    Dim key As String = CStr(companyId) & StringTables.GetMessageText(24932) & CStr(operatorId)
                                    Dim ssRoster As New SSRoster
                                    ssRoster.success = True
                                    ssRoster.roster = rosterList.rosters(j)
                                    If TypeOf ssRoster Is SSRoster Then
                                        If Not rosters.ContainsKey(key) Then
                                            rosters.Add(key, New List(Of SSRoster))
                                        End If
                                        rosters(key).Add(ssRoster)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End With
            End If
            ' The serialised text is not kept. The method returns the grouped rosters themselves.
            JSONUtils.JSON_Serialise(rosters)
            result = rosters
        End If
        Return result
    End Function

    ''' <summary>
    ''' Ensures that every role mapping flagged Create_as_Allowance matches an allowance or a worked
    ''' or leave role. Each description is shortened with WrapText to 15 characters and compared
    ''' case-insensitively. A name that matches nothing is put in roleMap under the mapping's
    ''' ExtSysId, reported in messages and saved as a new coloured allowance, after which the
    ''' _comodFiles caches are refreshed. If the settings read fails, the method returns and leaves
    ''' roleMap and messages untouched.
    ''' </summary>
    Public Sub ImportRoleMappings(ByVal config As clLorvoNoConfig, ByVal siteCode As String, ByRef roleMap As SortedList(Of String, String), ByRef messages As List(Of String))
        Dim currentSettings As Core.UserSettings = Nothing
        Dim newSettings As Core.UserSettings = Nothing
        If Not UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Nothing, siteCode, currentSettings, newSettings, True, False) Then
            Return
        End If

        roleMap = New SortedList(Of String, String)
        Dim newColours As New SortedList(Of String, Core.Colour)
        _comodMain.Clone(Of Core.Colours)(currentSettings.Colours)

        Dim roleNames As New List(Of String)
        For i = 0 To _comodFiles.Groups.Current.Roles.Count - 1
            Dim role As clGroups.clRole = _comodFiles.Groups.Current.Roles(i)
            ' Only worked or leave roles count. Both the stored spelling and its upper-case form
            ' are listed, so the upper-case test further down finds mixed-case names.
            If role.IsWorked OrElse role.IsLeave Then
                If Not roleNames.Contains(role.Name) Then
                    roleNames.Add(role.Name)
                End If
                If Not roleNames.Contains(role.Name.ToUpper) Then
                    roleNames.Add(role.Name.ToUpper)
                End If
            End If
        Next

        With config
            For i = 0 To .RosterRoleMappings.Items.Count - 1
                Dim mapping As clSimpleSalonRosterRoleMappings.RoleMap = .RosterRoleMappings.Items.Values(i)
                If mapping.Create_as_Allowance Then
                    ' The shortened description is the allowance name. Mappings whose descriptions
                    ' shorten to the same 15 characters resolve to the same name.
                    Dim newRole As String = WrapText(mapping.ExtDescription, 15)
                    Dim found As Boolean = False
                    For j = 0 To newSettings.Allowances.Count - 1
                        Dim allowanceKey As String = newSettings.Allowances.Keys(j)
                        ' An existing allowance is matched case-insensitively. mapping.BridaToRole
                        ' then gets the stored key, while the item under mapping.ExtSysId and
                        ' roleMap get the shortened spelling.
                        If allowanceKey.ToUpper = newRole.ToUpper Then
                            mapping.BridaToRole = allowanceKey
                            .RosterRoleMappings.Items(mapping.ExtSysId).BridaToRole = newRole
                            If Not roleMap.ContainsKey(mapping.ExtSysId) Then
                                roleMap.Add(mapping.ExtSysId, newRole)
                            End If
                            found = True
                            Exit For
                        End If
                    Next
                    ' A match against a role name counts as found but adds nothing to roleMap.
                    ' Splits of that roster type therefore get an empty role later.
                    If Not found Then
                        If roleNames.Contains(newRole.ToUpper) Then
                            found = True
                        End If
                    End If
                    If Not found Then
                        ' The heading message is added only once, before the first per-mapping
                        ' line.
                        If Not messages.Contains(StringTables.GetMessageText(657702)) Then
                            messages.Add(StringTables.GetMessageText(657702))
                        End If
                        messages.Add(StringTables.GetMessageText(657776) & mapping.ExtDescription & StringTables.GetMessageText(657832) & newRole)
                        ' Descriptions that shorten to the same name share one allowance.
                        roleMap.Add(mapping.ExtSysId, newRole)
                        If Not newColours.ContainsKey(newRole) Then
                            newColours.Add(newRole, New Core.Colour)
                        End If
                        ' The foreground is always black. The background is parsed by
                        ' ColorTranslator.FromHtml from the mapping's SSColor text.
                        Dim foreColour As Color = Color.Black
                        Dim backColour As Color = ColorTranslator.FromHtml(mapping.SSColor)
                        newColours(newRole).BG = backColour.ToArgb
                        newColours(newRole).FG = foreColour.ToArgb
                    End If
                End If
            Next

            Dim saveNeeded As Boolean = False
            ' Each new name gets its role colour and a fresh Allowance with Inactive and
            ' NoFlowToEndOfDay both False, and Pastellise is turned off. Any new name makes a save
            ' necessary.
            If newColours.Count > 0 Then
                For i = 0 To newColours.Count - 1
                    Dim roleName As String = newColours.Keys(i)
                    Dim colour As Core.Colour = newColours(roleName)
                    newSettings.Colours.Role(roleName) = colour
                    newSettings.Colours.Pastellise = False
                    newSettings.Allowances(roleName) = New Core.Allowance
                    Dim allowance As Core.Allowance = newSettings.Allowances(roleName)
                    allowance.Inactive = False
                    allowance.NoFlowToEndOfDay = False
                    saveNeeded = True
                Next
            End If

            If saveNeeded Then
                ' The _comodFiles caches are refreshed only after a successful write, so a failed
                ' write leaves them as they were.
                If UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Nothing, siteCode, currentSettings, newSettings, True) Then
                    _comodFiles.SiteSettings.Allowances = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclAllowancesForPrinting(newSettings.Allowances)
                    _comodFiles.UserSettings.Allowances = newSettings.Allowances
                    _comodFiles.UserSettings.Colours = newSettings.Colours
                    _comodFiles.Colours = UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertToclColoursForPrinting(newSettings)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the roster's shifts for day offsets firstDay to lastDay from roster.StartDate; both
    ''' set to -1 means the whole week or fortnight. Shifts in range are cleared by the rules below,
    ''' and each external entry becomes a split on its staff member's shift. Unresolved staff go to
    ''' an exceptions dialog, where OK restarts the import from the saved copy and anything else
    ''' cancels. Auto breaks follow, and a final message dialog can cancel as well, leaving an empty
    ''' roster.
    ''' </summary>
    Public Sub ImportRosterFromSimpleSalon(ByVal siteCode As String, ByRef roster As Core.Roster, ByRef cancelled As Boolean, Optional ByVal firstDay As Integer = -1, Optional ByVal lastDay As Integer = -1)
        ' Declared above StartImport so its value survives the GoTo. Once the exceptions dialog
        ' has been shown, a rerun skips it.
        Dim exceptionsShown As Boolean = False
        cancelled = False
        ' This deep copy is made by a JSON round trip. Every pass through StartImport restores
        ' roster from it, so a restart never sees changes made by the previous pass.
        Dim originalRoster As Core.Roster = CType(Core.JSONDeserialise(Core.JSONSerialise(roster, New String() {}), GetType(Core.Roster)), Core.Roster)

StartImport:
        roster = CType(Core.JSONDeserialise(Core.JSONSerialise(originalRoster, New String() {}), GetType(Core.Roster)), Core.Roster)
        Dim softSettings As Core.GarviDexSettings = LoadSoftSettings(siteCode)
        If softSettings Is Nothing Then
            Return
        End If
        Dim weekStart As Date = roster.StartDate
        Dim errors As New List(Of SSError)
        Dim siteStaff As Core.StaffList = Nothing
        Dim allStaff As Core.StaffList = Nothing
        Dim config As New clLorvoNoConfig
        Dim orgName As String = modSimpleSalon.getSimpleSalonOrgnameFromSiteCode(siteCode)
        config.ReadConfig(orgName)
        Dim siteMapping As clSimpleSalonSiteMappings.clSiteMapping = config.SiteMappings(siteCode)
        ' An empty org name, a failed config read or a mapping that exists but is disabled all end
        ' the import without a message. A missing mapping goes on and is reported by
        ' BuildSiteRosters.
        If orgName = "" Then
            Return
        End If
        If Not config.ReadConfig(orgName) Then
            Return
        End If
        If siteMapping IsNot Nothing AndAlso Not siteMapping.SiteEnabled Then
            Return
        End If

        ' staffByCode maps a staff code to its staff mappings. The clearing pass reads the first
        ' mapping's DomeOperatorID from it.
        Dim staffByCode As SortedList(Of String, List(Of clSimpleSalonStaffMappings.clStaffMapping)) = config.StaffMappings.getSortedListOfItemsByStaffCodes()
        Dim domeIndex As New clSimpleSalonStaffMappings.DomeOperatorIndex(config)
        Dim staffExceptions As New clSimpleSalonStaffMappings.clExceptionInfo
        Dim operatorsByDomeId As New SortedList(Of String, SSoperators.Operator)
        ' weekStart is roster.StartDate. operatorsByDomeId is replaced inside this call whenever
        ' operators were fetched.
        Dim siteRosters As SortedList(Of String, List(Of SSRoster)) = BuildSiteRosters(config, siteCode, weekStart, softSettings, errors, operatorsByDomeId)
        Dim messages As New List(Of String)

        ' Every error from BuildSiteRosters is listed as code and message in one dialog, and the
        ' import stops. By this point roster has already been reset from the saved copy.
        If errors.Count > 0 Then
            Dim errorText As String = StringTables.GetMessageText(657874)
            For Each siteError As SSError In errors
                errorText = errorText & StringTables.GetMessageText(12150) & siteError.[error].code & StringTables.GetMessageText(4832) & siteError.[error].message
            Next
            errorText &= StringTables.GetMessageText(12150)
            errorText &= StringTables.GetMessageText(657998)
            MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, errorText, MsgBoxStyle.OkOnly, StringTables.GetMessageText(658040))
            Return
        End If

        ' Not softSettings.UsePayrollDept is passed as the third argument. siteStaff fills the
        ' staffByStaffCode index below.
        If Not StaffUtilsv2_0.modAPIStaffv2_0.Read(Nothing, siteCode, Not softSettings.UsePayrollDept, False, False, allStaff, siteStaff, True, False, True, False) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, StringTables.GetMessageText(658070), MsgBoxStyle.OkOnly, StringTables.GetMessageText(658040))
            Return
        End If

        Dim roleMap As New SortedList(Of String, String)
        ' This must run before leaveRoles is built, because it can change BridaToRole on mappings
        ' it matches to existing allowances.
        ImportRoleMappings(config, siteCode, roleMap, messages)

        Dim leaveRoles As New List(Of String)
        With config.RosterRoleMappings
            For i = 0 To .Items.Count - 1
                Dim roleKey As String = .Items.Keys(i)
                Dim roleMapping As clSimpleSalonRosterRoleMappings.RoleMap = .Items(roleKey)
                If roleMapping.IsLeaveRole Then
                    ' leaveRoles holds role names, not mapping keys. ApplyAutoBreaks compares
                    ' split roles against it.
                    leaveRoles.Add(roleMapping.BridaToRole)
                End If
            Next
        End With

        Dim staffByStaffCode As New SortedList(Of String, Core.StaffListItem)
        For i = 0 To siteStaff.Items.Count - 1
            ' SortedList.Add throws on a repeated code, so siteStaff must hold unique staff codes.
            staffByStaffCode.Add(siteStaff.Items(i).Code, siteStaff.Items(i))
        Next

        ' The defaults apply only when both bounds are -1: offsets 0 to 6, or 0 to 13 for a
        ' fortnightly roster. If only one is -1, for example firstDay 3 and lastDay -1, the check
        ' below rejects the range with a message.
        If firstDay = -1 AndAlso lastDay = -1 Then
            firstDay = 0
            If softSettings.FortnightlyRoster Then
                lastDay = 13
            Else
                lastDay = 6
            End If
        End If
        If lastDay < firstDay Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, StringTables.GetMessageText(658134), MsgBoxStyle.OkOnly, Nothing)
            Return
        End If

        ' fromDate and toDate are inclusive. They bound both the clearing pass and the entries
        ' imported later.
        Dim fromDate As Date = roster.StartDate.AddDays(firstDay)
        Dim toDate As Date = roster.StartDate.AddDays(lastDay)
        Dim rosterDays As New List(Of Date)
        For i = 0 To roster.Days.Count - 1
            rosterDays.Add(roster.Days.Keys(i))
        Next

        ' Days missing from roster.Days are skipped. Shifts are walked from the last index down,
        ' so RemoveAt does not move shifts that have not been visited yet.
        For dayOffset = firstDay To lastDay
            Dim dayDate As Date = roster.StartDate.AddDays(dayOffset)
            If dayDate >= fromDate AndAlso dayDate <= toDate AndAlso rosterDays.Contains(dayDate) Then
                For shiftIndex = roster.Days(dayDate).Shifts.Count - 1 To 0 Step -1
                    Dim staffCode As String = roster.Days(dayDate).Shifts(shiftIndex).StaffCode
                    ' With PreserveBridaToShiftsForUnknownOPS set, a named shift is removed only
                    ' when its code is on the site list and its first staff mapping has a
                    ' non-empty DomeOperatorID, because the import rebuilds it. Shifts for codes
                    ' not on the site list are kept and reported. With the flag off, named shifts
                    ' are removed.
                    If staffCode <> "" AndAlso config.PreserveBridaToShiftsForUnknownOPS Then
                        Dim domeOperatorId As String = ""
                        ' For a code on the site list, domeOperatorId is the first staff mapping's
                        ' DomeOperatorID. It stays empty when the code has no staff mapping, and
                        ' then the shift is kept.
                        If staffByStaffCode.ContainsKey(staffCode) Then
                            If staffByCode.ContainsKey(staffCode) Then
                                domeOperatorId = staffByCode(staffCode)(0).DomeOperatorID
                            End If
                        ElseIf roster.Days(dayDate).Shifts(shiftIndex).Splits.Count > 0 Then
                            Dim staffItem As Core.StaffListItem = Nothing
                            If staffByStaffCode.ContainsKey(staffCode) Then
                                staffItem = staffByStaffCode(staffCode)
                            End If
                            Dim text As String = StringTables.GetMessageText(658266)
                            text = text & StringTables.GetMessageText(4832) & If(staffItem Is Nothing, StringTables.GetMessageText(16318) & staffCode & StringTables.GetMessageText(4832), StringTables.GetMessageText(4832))
                            If staffItem IsNot Nothing Then
                                text = text & staffItem.FirstName & StringTables.GetMessageText(4832) & staffItem.Surname
                            End If
                            text &= StringTables.GetMessageText(658302)
                            text &= StringTables.GetMessageText(658364)
                            text = text & StringTables.GetMessageText(16286) & roster.Days(dayDate).Shifts(shiftIndex).Splits(0).StartTime.ToString(StringTables.GetMessageText(658382)).ToLower
                            text = text & StringTables.GetMessageText(63582) & roster.Days(dayDate).Shifts(shiftIndex).Splits(roster.Days(dayDate).Shifts(shiftIndex).Splits.Count - 1).EndTime.ToString(StringTables.GetMessageText(658382)).ToLower
                            text &= StringTables.GetMessageText(658414)
                            messages.Add(text)
                        End If
                        If domeOperatorId <> "" Then
                            roster.Days(dayDate).Shifts.RemoveAt(shiftIndex)
                        End If
                    ElseIf staffCode = "" Then
                        If roster.Days(dayDate).Shifts(shiftIndex).Splits.Count > 0 Then
                            Dim text As String = roster.Days(dayDate).Shifts(shiftIndex).Splits(0).StartTime.ToString(StringTables.GetMessageText(658570))
                            text = text & StringTables.GetMessageText(63582) & roster.Days(dayDate).Shifts(shiftIndex).Splits(roster.Days(dayDate).Shifts(shiftIndex).Splits.Count - 1).EndTime.ToString(StringTables.GetMessageText(658570))
                            text &= StringTables.GetMessageText(658596)
                            messages.Add(text)
                        End If
                        roster.Days(dayDate).Shifts.RemoveAt(shiftIndex)
                    Else
                        roster.Days(dayDate).Shifts.RemoveAt(shiftIndex)
                    End If
                Next
            End If
        Next

        ' Makes one pass per group from BuildSiteRosters. The dome id comes from the group's first
        ' entry, and ResolveStaffCode maps it to a staff code and may set exceptStaff.
        For groupIndex = 0 To siteRosters.Count - 1
            Dim rosterKey As String = siteRosters.Keys(groupIndex)
            Dim rosterGroup As List(Of SSRoster) = siteRosters(rosterKey)
            Dim domeOperatorId As String = CStr(rosterGroup(0).roster.dome_operator_id)
            Dim ssOperator As SSoperators.Operator = Nothing
            If operatorsByDomeId.ContainsKey(domeOperatorId) Then
                ssOperator = operatorsByDomeId(domeOperatorId)
            End If
            Dim staffCode As String = ""
            Dim exceptStaff As clSimpleSalonStaffMappings.clExceptionInfo.clExceptStaff = Nothing
            staffCode = domeIndex.ResolveStaffCode(siteCode, domeOperatorId, exceptStaff, operatorsByDomeId)

            ' Unresolved operator: the message names it by dome id when it is missing from
            ' operatorsByDomeId, and each entry's start and end follow on separate lines. Without
            ' CreateShiftForUnknownStaff the group is skipped. With it, the group goes on under a
            ' placeholder shift code.
            If staffCode = "" Then
                Dim text As String = StringTables.GetMessageText(658802)
                If ssOperator Is Nothing Then
                    text = text & domeOperatorId & StringTables.GetMessageText(4832)
                Else
                    text = text & ssOperator.firstname & StringTables.GetMessageText(4832) & ssOperator.lastname & StringTables.GetMessageText(4832) & ssOperator.display_name
                End If
                text &= StringTables.GetMessageText(658864)
                If Not config.CreateShiftForUnknownStaff Then
                    text &= StringTables.GetMessageText(658894)
                Else
                    text &= StringTables.GetMessageText(659104)
                End If
                messages.Add(text)
                For i = 0 To rosterGroup.Count - 1
                    Dim line As String = StringTables.GetMessageText(25286)
                    line = line & StringTables.GetMessageText(4832) & CStr(rosterGroup(i).roster.StrictLocal_time_start())
                    line = line & StringTables.GetMessageText(5448) & CStr(rosterGroup(i).roster.StrictLocal_time_end())
                    messages.Add(line)
                Next
                If Not config.CreateShiftForUnknownStaff Then
                    Continue For
                End If
            End If

            Dim department As String = ""
            If staffCode.Contains(StringTables.GetMessageText(33444)) Then
                ' A code holding the string-table marker is cut at its first "~". If the base code
                ' is on the site list, it is used and the exception is marked OK. Otherwise the
                ' group is reported and skipped, unless CreateShiftForUnknownStaff is set, in
                ' which case the base code is used anyway.
                Dim baseCode As String = staffCode.Split("~"c)(0)
                If staffByStaffCode.ContainsKey(baseCode) Then
                    staffCode = baseCode
                    exceptStaff.EType = clSimpleSalonStaffMappings.clExceptionInfo.eExcept.OK
                Else
                    If Not config.CreateShiftForUnknownStaff Then
                        Dim text As String = StringTables.GetMessageText(658802)
                        If ssOperator IsNot Nothing Then
                            text = text & ssOperator.firstname & StringTables.GetMessageText(4832) & ssOperator.lastname & StringTables.GetMessageText(4832) & ssOperator.display_name
                        Else
                            text = text & domeOperatorId & StringTables.GetMessageText(4832)
                        End If
                        text &= StringTables.GetMessageText(658864)
                        If config.CreateShiftForUnknownStaff Then
                            text &= StringTables.GetMessageText(659104)
                        Else
                            text &= StringTables.GetMessageText(658894)
                        End If
                        messages.Add(text)
                        For i = 0 To rosterGroup.Count - 1
                            Dim line As String = StringTables.GetMessageText(25286)
                            line = line & StringTables.GetMessageText(4832) & CStr(rosterGroup(i).roster.StrictLocal_time_start())
                            line = line & StringTables.GetMessageText(5448) & CStr(rosterGroup(i).roster.StrictLocal_time_end())
                            messages.Add(line)
                        Next
                        If Not config.CreateShiftForUnknownStaff Then
                            Continue For
                        End If
                    End If
                    staffCode = baseCode
                    If Debugger.IsAttached Then
                        Debugger.Break()
                    End If
                End If
            ElseIf staffByStaffCode.ContainsKey(staffCode) Then
                ' A code on the site list clears the exception and takes the staff member's first
                ' department for this site, when there is one. Other codes keep an empty
                ' department and whatever exception ResolveStaffCode set.
                If staffByStaffCode(staffCode).SiteInfo(siteCode).Departments IsNot Nothing AndAlso staffByStaffCode(staffCode).SiteInfo(siteCode).Departments.Count > 0 Then
                    department = CStr(staffByStaffCode(staffCode).SiteInfo(siteCode).Departments(0))
                End If
                exceptStaff.EType = clSimpleSalonStaffMappings.clExceptionInfo.eExcept.OK
            End If

            ' Only exceptions not marked OK reach the exceptions dialog.
            If exceptStaff IsNot Nothing AndAlso exceptStaff.EType <> clSimpleSalonStaffMappings.clExceptionInfo.eExcept.OK Then
                staffExceptions.Add(exceptStaff)
            End If

            ' Entries are ordered by local start time. A comparison that throws counts as equal,
            ' and an exception from the sort itself is swallowed.
            Try
                rosterGroup.Sort(Function(first As SSRoster, second As SSRoster)
                                     Try
                                         Return first.roster.StrictLocal_time_start().CompareTo(second.roster.StrictLocal_time_start())
                                     Catch ex As Exception
                                         Return 0
                                     End Try
                                 End Function)
            Catch ex As Exception
            End Try

            For rosterIndex = 0 To rosterGroup.Count - 1
                With rosterGroup(rosterIndex)
                    Dim roleAdded As Boolean = False
                    Dim roleMapping As clSimpleSalonRosterRoleMappings.RoleMap
                    ' The role mapping is looked up by roster_type_id. An unmapped type falls back
                    ' to the string-table default key and adds a message. That entry is skipped
                    ' when the default has DoNotApplyInBridaTo and is otherwise imported under the
                    ' default. With no default, a blank RoleMap is used.
                    If config.RosterRoleMappings.Items.ContainsKey(CStr(.roster.roster_type_id)) Then
                        roleMapping = config.RosterRoleMappings.Items(CStr(.roster.roster_type_id))
                    ElseIf config.RosterRoleMappings.Items.ContainsKey(StringTables.GetMessageText(114552)) Then
                        roleMapping = config.RosterRoleMappings.Items(StringTables.GetMessageText(114552))
                        Dim text As String = ""
                        text = StringTables.GetMessageText(659236) & CStr(.roster.roster_type_id) & StringTables.GetMessageText(69460)
                        text &= StringTables.GetMessageText(659282)
                        text = text & StringTables.GetMessageText(126568) & If(ssOperator Is Nothing, domeOperatorId & StringTables.GetMessageText(4832), "")
                        text &= StringTables.GetMessageText(659306)
                        If ssOperator Is Nothing Then
                            text = text & domeOperatorId & StringTables.GetMessageText(4832)
                        Else
                            text = text & ssOperator.firstname & StringTables.GetMessageText(4832) & ssOperator.lastname & StringTables.GetMessageText(4832) & If(ssOperator.display_name <> "", StringTables.GetMessageText(44902) & ssOperator.display_name & StringTables.GetMessageText(16844), "")
                        End If
                        text = text & StringTables.GetMessageText(659328) & CStr(.roster.roster_type_id)
                        text &= StringTables.GetMessageText(32296)
                        text = text & StringTables.GetMessageText(16286) & .roster.StrictLocal_time_start().ToString(StringTables.GetMessageText(658382)).ToLower
                        text = text & StringTables.GetMessageText(63582) & .roster.StrictLocal_time_end().ToString(StringTables.GetMessageText(658382)).ToLower
                        If roleMapping.DoNotApplyInBridaTo Then
                            text &= StringTables.GetMessageText(659426)
                            messages.Add(text)
                            Continue For
                        End If
                        text &= StringTables.GetMessageText(659650)
                        messages.Add(text)
                        roleAdded = True
                    Else
                        roleMapping = New clSimpleSalonRosterRoleMappings.RoleMap
                    End If

                    ' Covers a direct mapping or a blank one, since the fallback case has already
                    ' been reported and handled above. A mapping flagged DoNotApplyInBridaTo is
                    ' reported and its entry skipped.
                    If roleMapping.DoNotApplyInBridaTo And Not roleAdded Then
                        Dim text As String = ""
                        text = StringTables.GetMessageText(659810) & roleMapping.ExtDescription & StringTables.GetMessageText(32296)
                        text &= StringTables.GetMessageText(659282)
                        text = text & StringTables.GetMessageText(126568) & If(ssOperator Is Nothing, domeOperatorId & StringTables.GetMessageText(4832), "")
                        text &= StringTables.GetMessageText(659306)
                        If ssOperator IsNot Nothing Then
                            text = text & ssOperator.firstname & StringTables.GetMessageText(4832) & ssOperator.lastname & StringTables.GetMessageText(4832) & If(ssOperator.display_name <> "", StringTables.GetMessageText(44902) & ssOperator.display_name & StringTables.GetMessageText(16844), "")
                        Else
                            text = text & domeOperatorId & StringTables.GetMessageText(4832)
                        End If
                        text &= StringTables.GetMessageText(659840)
                        text = text & StringTables.GetMessageText(16286) & .roster.StrictLocal_time_start().ToString(StringTables.GetMessageText(658382)).ToLower
                        text = text & StringTables.GetMessageText(63582) & .roster.StrictLocal_time_end().ToString(StringTables.GetMessageText(658382)).ToLower
                        text &= StringTables.GetMessageText(659866)
                        messages.Add(text)
                        Continue For
                    End If

                    ' The entry's date is its local start date, so an entry that crosses midnight
                    ' belongs to the day it starts. Entries outside fromDate to toDate are
                    ' skipped, and roster.Days must hold every date inside that range.
                    Dim rosterDate As Date = .roster.StrictLocal_time_start().Date
                    If rosterDate < fromDate Then
                        Continue For
                    End If
                    If rosterDate > toDate Then
                        Continue For
                    End If

                    Dim day As Core.Roster.Day = roster.Days(rosterDate)
                    Dim shiftStaffCode As String = staffCode
                    ' A blank code occurs only when CreateShiftForUnknownStaff is set. The shift
                    ' code becomes a string-table prefix followed by the dome id, for example the
                    ' prefix then 7.
                    If shiftStaffCode = "" Then
                        shiftStaffCode = StringTables.GetMessageText(660000) & domeOperatorId
                    End If
                    Dim shift As Core.Roster.Shift = Rostering.Calculations.RosterCalculations2.FindOrAddShift(day, shiftStaffCode)
                    Dim newSplit As New Core.Roster.Split
                    newSplit.Department = department
                    newSplit.EndShiftType = Core.ShiftEndType.NORMAL
                    newSplit.EndTime = .roster.StrictLocal_time_end()
                    newSplit.StartTime = .roster.StrictLocal_time_start()
                    newSplit.Role = ""
                    ' Allowance roles come from roleMap, as filled by ImportRoleMappings, and stay
                    ' empty when the type has no entry there. Other roles use the mapping's
                    ' BridaToRole directly.
                    If roleMapping.Create_as_Allowance Then
                        If roleMap.ContainsKey(CStr(.roster.roster_type_id)) Then
                            newSplit.Role = roleMap(CStr(.roster.roster_type_id))
                        End If
                    Else
                        newSplit.Role = roleMapping.BridaToRole
                    End If
                    shift.Splits.Add(newSplit)
                End With
            Next
        Next

        ' The dialog is shown at most once per call. OK reruns the whole import from StartImport,
        ' rereading settings, config and external data. Any other answer cancels and returns an
        ' empty roster with the same dates.
        If staffExceptions.Count > 0 And Not exceptionsShown Then
            Dim exceptionsForm As New frmSSStaffExceptions(config, staffExceptions)
            Dim answer As DialogResult = exceptionsForm.ShowDialog()
            exceptionsShown = True
            If answer = DialogResult.OK Then
                GoTo StartImport
            End If
            cancelled = True
            roster = New Core.Roster(roster.StartDate, roster.EndDate)
            Return
        End If

        ' Auto breaks are applied to every shift in the roster, not only to the imported range.
        ' leaveRoles is passed so that a leave split does not extend the work block before it.
        If config.AutoBreak.IsSet Then
            For dayIndex = 0 To roster.Days.Count - 1
                ' Keys are used with their time part stripped, so the Days lookup needs keys
                ' without a time of day.
                Dim breakDate As Date = roster.Days.Keys(dayIndex).Date
                For shiftIndex = 0 To roster.Days(breakDate).Shifts.Count - 1
                    Dim withBreaks As Core.Roster.Shift = ApplyAutoBreaks(roster.Days(breakDate).Shifts(shiftIndex), config.AutoBreak, leaveRoles)
                    roster.Days(breakDate).Shifts(shiftIndex).Splits = withBreaks.Splits
                Next
            Next
        End If

        ' The messages include both warnings and notes about created allowances. The user must
        ' confirm with OK to keep the imported roster.
        If messages.Count > 0 Then
            Dim messagesForm As New frmSSStaffExceptions(config, messages)
            If messagesForm.ShowDialog() <> DialogResult.OK Then
                cancelled = True
                roster = New Core.Roster(roster.StartDate, roster.EndDate)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the list filled by restModSportal.GetStaffList, or Nothing when that call reports
    ''' failure.
    ''' </summary>
    Public Function GetStaffList(ByVal siteCode As String) As Core.StaffList
        Dim result As Core.StaffList
        Dim staff As Core.StaffList = Nothing
        If SportalRestAPI.restModSportal.GetStaffList(siteCode, staff) Then
            result = staff
        Else
            result = Nothing
        End If
        Return result
    End Function

    ''' <summary>
    ''' Cuts a break out of split. breakSplit receives a clone of split that ends AfterMins after
    ''' startTime, or 3/5 of AfterMins with earlyBreak, and split then starts Mins after that end.
    ''' startTime is the start of the contiguous work block and can be earlier than split.StartTime.
    ''' Example: startTime 09:00, AfterMins 300 and Mins 30 give a piece ending 14:00 and split
    ''' resuming at 14:30. With earlyBreak the piece ends 12:00 and split resumes at 12:30.
    ''' </summary>
    Public Sub SplitForBreak(ByRef split As Core.Roster.Split, ByRef breakSplit As Core.Roster.Split, ByVal startTime As Date, ByVal autoBreak As clAutoBreak, ByVal earlyBreak As Boolean)
        Dim piece As Core.Roster.Split = _comodMain.Clone(Of Core.Roster.Split)(split)
        If earlyBreak Then
            piece.EndTime = startTime.AddMinutes(3 * autoBreak.AfterMins / 5)
        Else
            piece.EndTime = startTime.AddMinutes(autoBreak.AfterMins)
        End If
        split.StartTime = piece.EndTime.AddMinutes(autoBreak.Mins)
        breakSplit = piece
    End Sub

    ''' <summary>
    ''' Returns a new shift with a break of autoBreak.Mins inserted after each autoBreak.AfterMins
    ''' of unbroken work. A shift with no splits is returned as the same object. Splits are handled
    ''' in stored order, and each is measured together with emitted pieces that end exactly where it
    ''' starts.
    ''' </summary>
    Public Function ApplyAutoBreaks(ByVal shift As Core.Roster.Shift, ByVal autoBreak As clAutoBreak, ByVal leaveRoles As List(Of String)) As Core.Roster.Shift
        Dim result As Core.Roster.Shift
        Dim copy As Core.Roster.Shift = _comodMain.Clone(Of Core.Roster.Shift)(shift)
        If shift.Splits.Count = 0 Then
            result = shift
        Else
            ' The sorted copy only supplies the returned shift's other properties. Its splits are
            ' cleared at the end.
            copy.Splits.Sort(Function(first As Core.Roster.Split, second As Core.Roster.Split) first.StartTime.CompareTo(second.StartTime))
            Dim splits As New List(Of Core.Roster.Split)
            For i = 0 To shift.Splits.Count - 1
                splits.Add(_comodMain.Clone(Of Core.Roster.Split)(shift.Splits(i)))
            Next
            ' shiftEnd is the end of the last split in stored order. The tail step below uses it.
            Dim lastSplit As Core.Roster.Split = shift.Splits(shift.Splits.Count - 1)
            Dim shiftEnd As Date = lastSplit.EndTime
            Dim firstBreak As Boolean = True
            Dim newSplits As New List(Of Core.Roster.Split)

            For i = 0 To splits.Count - 1
                Dim current As Core.Roster.Split = splits(i)
                Do
                    Dim workStart As Date = current.StartTime
                    _comodMain.Clone(Of Core.Roster.Split)(current)
                    ' Walks back over the emitted pieces. While the previous piece ends exactly at
                    ' workStart, workStart moves to that piece's start, so contiguous work counts
                    ' as one block. The walk stops at a gap, or when the current split's role is a
                    ' leave role that differs from the piece's role.
                    For j = newSplits.Count - 1 To 0 Step -1
                        Dim role As String = current.Role
                        Dim previousRole As String = newSplits(j).Role
                        Dim isLeave As Boolean = leaveRoles.Contains(role)
                        Dim roleChanged As Boolean = role <> previousRole
                        If (newSplits(j).EndTime - workStart).TotalMinutes <> 0 OrElse firstBreak AndAlso roleChanged AndAlso isLeave Then
                            Exit For
                        End If
                        workStart = newSplits(j).StartTime
                    Next
                    Dim worked As Double = (current.EndTime - workStart).TotalMinutes
                    ' A block shorter than AfterMins is kept whole. Example with AfterMins 300 and
                    ' Mins 30: 09:00 to 17:00 is 480 minutes, so 09:00 to 14:00 is emitted and the
                    ' rest becomes 14:30 to 17:00. On the next pass the 30-minute gap stops the
                    ' walk, 150 is below 300, and that part is kept.
                    If worked < autoBreak.AfterMins Then
                        newSplits.Add(current)
                        Exit Do
                    End If
                    ' Reached only when Mins is at least AfterMins. The split is made zero-length,
                    ' and the final filter drops it.
                    If worked = autoBreak.Mins Then
                        current.EndTime = current.StartTime
                        newSplits.Add(current)
                        Exit Do
                    End If
                    Dim piece As Core.Roster.Split = Nothing
                    SplitForBreak(current, piece, workStart, autoBreak, False)
                    newSplits.Add(piece)
                Loop While current.EndTime > current.StartTime
            Next

            Dim lastNew As Core.Roster.Split = newSplits(newSplits.Count - 1)
            ' Tail step. If the last emitted piece ends before shiftEnd, for example because a
            ' remainder was dropped, and that piece is longer than Mins, a break is put in its
            ' middle and a tail runs to shiftEnd. Example: 09:00 to 14:00 (300 minutes) now ends
            ' at 09:00 + 150 - 15 = 11:15, and a tail from 11:45 to 14:10 is added.
            If lastNew.EndTime < shiftEnd Then
                Dim remaining As Double = (lastNew.EndTime - lastNew.StartTime).TotalMinutes
                If remaining > autoBreak.Mins Then
                    Dim tail As Core.Roster.Split = _comodMain.Clone(Of Core.Roster.Split)(lastNew)
                    lastNew.EndTime = lastNew.StartTime.AddMinutes(remaining / 2 - autoBreak.Mins / 2)
                    tail.StartTime = lastNew.EndTime.AddMinutes(autoBreak.Mins)
                    tail.EndTime = shiftEnd
                    newSplits(newSplits.Count - 1) = lastNew
                    newSplits.Add(tail)
                End If
            End If

            ' The returned shift is a fresh clone of the sorted copy with its splits replaced.
            Dim newShift As Core.Roster.Shift = _comodMain.Clone(Of Core.Roster.Shift)(copy)
            newShift.Splits.Clear()
            If newSplits(newSplits.Count - 1).EndTime < lastSplit.EndTime Then
                lastSplit = _comodMain.Clone(Of Core.Roster.Split)(lastSplit)
                lastSplit.StartTime = newSplits(newSplits.Count - 1).EndTime
            End If
            splits = newSplits
            For i = 0 To splits.Count - 1
                Dim current As Core.Roster.Split = splits(i)
                ' Only pieces of positive length are kept, which drops the zero-length or reversed
                ' splits produced above.
                If (current.EndTime - current.StartTime).TotalMinutes > 0 Then
                    newShift.Splits.Add(current)
                End If
            Next
            result = newShift
        End If
        Return result
    End Function

    ''' <summary>
    ''' Inserts breaks the same way as ApplyAutoBreaks, but without the leave-role rule and without
    ''' the tail step. Each split is measured from the start of the contiguous block of emitted
    ''' pieces ending where it starts. At AfterMins or more it is cut and resumes Mins later. At
    ''' least one split is required, because the last split is read at index Count - 1. None of the
    ''' other methods in this module call it.
    ''' </summary>
    Public Function CompactSplits(ByVal shift As Core.Roster.Shift, ByVal autoBreak As clAutoBreak) As Core.Roster.Shift
        Dim copy As Core.Roster.Shift = _comodMain.Clone(Of Core.Roster.Shift)(shift)
        copy.Splits.Sort(Function(first As Core.Roster.Split, second As Core.Roster.Split) first.StartTime.CompareTo(second.StartTime))
        Dim splits As New List(Of Core.Roster.Split)
        For i = 0 To shift.Splits.Count - 1
            splits.Add(_comodMain.Clone(Of Core.Roster.Split)(shift.Splits(i)))
        Next
        Dim lastSplit As Core.Roster.Split = shift.Splits(shift.Splits.Count - 1)
        Dim newSplits As New List(Of Core.Roster.Split)

        For i = 0 To splits.Count - 1
            Dim current As Core.Roster.Split = splits(i)
            Do
                ' The back walk extends workStart only across pieces that end exactly where the
                ' block so far begins. Any gap ends it.
                Dim workStart As Date = current.StartTime
                Dim gap As TimeSpan
                For j = newSplits.Count - 1 To 0 Step -1
                    gap = newSplits(j).EndTime - workStart
                    If gap.TotalMinutes <> 0 Then
                        Exit For
                    End If
                    workStart = newSplits(j).StartTime
                Next
                gap = current.EndTime - workStart
                Dim worked As Double = gap.TotalMinutes
                If worked < autoBreak.AfterMins Then
                    newSplits.Add(current)
                    Exit Do
                End If
                If worked = autoBreak.Mins Then
                    current.EndTime = current.StartTime
                    newSplits.Add(current)
                    Exit Do
                End If
                Dim piece As Core.Roster.Split = _comodMain.Clone(Of Core.Roster.Split)(current)
                ' The cut point is measured from the block start, not from the split start.
                ' Example: with 08:00 to 10:00 emitted and 10:00 to 16:00 next, AfterMins 300 ends
                ' the piece at 13:00, and the split resumes at 13:30.
                piece.EndTime = workStart.AddMinutes(autoBreak.AfterMins)
                newSplits.Add(piece)
                current.StartTime = piece.EndTime.AddMinutes(autoBreak.Mins)
            Loop While current.EndTime > current.StartTime
        Next

        Dim newShift As Core.Roster.Shift = _comodMain.Clone(Of Core.Roster.Shift)(copy)
        newShift.Splits.Clear()
        If newSplits(newSplits.Count - 1).EndTime < lastSplit.EndTime Then
            lastSplit = _comodMain.Clone(Of Core.Roster.Split)(lastSplit)
            lastSplit.StartTime = newSplits(newSplits.Count - 1).EndTime
        End If
        splits = newSplits
        For i = 0 To splits.Count - 1
            Dim current As Core.Roster.Split = splits(i)
            ' This filter also removes the zero-length split made when the worked time equals
            ' Mins.
            If (current.EndTime - current.StartTime).TotalMinutes > 0 Then
                newShift.Splits.Add(current)
            End If
        Next
        Return newShift
    End Function

    ''' <summary>
    ''' A third variant of break insertion. Splits are taken in start-time order from a sorted copy,
    ''' and the result is built on a clone of that copy. worked runs from the start of the
    ''' contiguous block of emitted splits to the end of the current split. At AfterMins or more,
    ''' the split is cut at block start plus AfterMins and resumes Mins later. None of the other
    ''' methods in this module call it.
    ''' </summary>
    Public Function BreakUpShift(ByVal shift As Core.Roster.Shift, ByVal autoBreak As clAutoBreak) As Core.Roster.Shift
        Dim copy As Core.Roster.Shift = _comodMain.Clone(Of Core.Roster.Shift)(shift)
        copy.Splits.Sort(Function(first As Core.Roster.Split, second As Core.Roster.Split) first.StartTime.CompareTo(second.StartTime))
        Dim result As Core.Roster.Shift = _comodMain.Clone(Of Core.Roster.Shift)(copy)
        result.Splits.Clear()

        For i = 0 To copy.Splits.Count - 1
            Dim worked As Single = 0
            Dim current As Core.Roster.Split = copy.Splits(i)
            Do
                Dim blockStart As Core.Roster.Split = Nothing
                ' When nothing has been emitted there is no block yet, so worked is only the
                ' split's own length.
                If result.Splits.Count > 0 Then
                    Dim first As Core.Roster.Split = current
                    For j = result.Splits.Count - 1 To 0 Step -1
                        Dim previous As Core.Roster.Split = result.Splits(j)
                        If previous.EndTime <> first.StartTime Then
                            Exit For
                        End If
                        first = previous
                    Next
                    blockStart = first
                    ' The walk starts at the current split, so when a gap precedes it, blockStart
                    ' is the split itself and the cut falls AfterMins after its own start.
                    worked = CSng((current.StartTime - first.StartTime).TotalMinutes)
                End If
                worked = CSng(worked + (current.EndTime - current.StartTime).TotalMinutes)
                If worked < autoBreak.AfterMins Then
                    result.Splits.Add(current)
                    Exit Do
                End If
                If result.Splits.Count > 0 Then
                    Dim breakAt As Date = blockStart.StartTime.AddMinutes(autoBreak.AfterMins)
                    Dim piece As Core.Roster.Split = _comodMain.Clone(Of Core.Roster.Split)(current)
                    piece.EndTime = breakAt
                    current.StartTime = piece.EndTime.AddMinutes(autoBreak.Mins)
                    result.Splits.Add(piece)
                Else
                    ' This branch handles the first split of the shift. Example: 09:00 to 17:00
                    ' with AfterMins 300 and Mins 30 yields 09:00 to 14:00, and 14:30 to 17:00 is
                    ' kept on the next pass as its own 150-minute block. A remainder that ends
                    ' before it starts stops the loop.
                    Dim piece As Core.Roster.Split = _comodMain.Clone(Of Core.Roster.Split)(current)
                    piece.EndTime = piece.StartTime.AddMinutes(autoBreak.AfterMins)
                    current.StartTime = piece.EndTime.AddMinutes(autoBreak.Mins)
                    result.Splits.Add(piece)
                    If current.EndTime < current.StartTime Then
                        Exit Do
                    End If
                End If
            Loop
        Next
        Return result
    End Function

    ''' <summary>
    ''' Has an empty body, so a call has no effect on items.
    ''' </summary>
    Public Sub DoNothing(ByVal items As List(Of String))
    End Sub

End Module
End Namespace

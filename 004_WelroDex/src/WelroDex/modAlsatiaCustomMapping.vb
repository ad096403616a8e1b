' Derives a pay-group code from an employee's location, classification text and employment type,
' and builds the list of store mappings for a site under a given payroll format. The texts that
' are compared and returned come from StringTable.StringTable.GetMessageText, so the rules are
' keyed on message numbers. GetAlsatiaPayGroup branches on location and then uses
' GetClassificationPayGroup's ordered prefix and substring rules. GetAlsatiaPayGroupNew
' upper-cases its inputs, tries MapClassification's lookup tables, and uses GetLocationPayGroup,
' HasBothMarkers and IsLeadingMarked for the location-specific cases. Both return an empty string
' when no rule applies, and no state is kept between calls.
Imports ObsaTo.Core

Namespace WelroDex
Public Module modAlsatiaCustomMapping
    ''' <summary>
    ''' Location chooses the strategy. Locations 17680 and 17692 try the classification rules first
    ''' and fall back to an employment-type code. Location 17704 needs a marked classification, and
    ''' location 17716 always yields text 17956. Any other location uses the classification rules
    ''' alone. Location is compared exactly as passed, without the upper-casing
    ''' GetAlsatiaPayGroupNew applies. The result is "" when nothing matches.
    ''' </summary>
    Public Function GetAlsatiaPayGroup(ByVal Location As String, ByVal Classification As String, ByVal EmployType As String) As String
        Dim PayGroup As String
        Dim PayType As String = ""
        Dim Classification2 As String = ""
        Dim ClassificationOrig As String
        Dim Location1 As String
        Dim Classification1 As String

        ' A Nothing string equals "" in Visual Basic, so Nothing becomes "" and ToUpper is
        ' never called on it. EmployType gets no such check and is upper-cased directly, so
        ' callers must pass a non-Nothing value.
        If Classification = "" Then
            ClassificationOrig = ""
        Else
            ' Upper-casing, trimming and removing every occurrence of text 4832 normalises the
            ' classification for the marker tests below. GetClassificationPayGroup repeats this
            ' normalisation on the raw value it receives.
            ClassificationOrig = Classification.ToUpper.Trim.Replace(StringTable.StringTable.GetMessageText(4832), "")
        End If

        Location1 = Location

        If Location1 = StringTable.StringTable.GetMessageText(17680) OrElse Location1 = StringTable.StringTable.GetMessageText(17692) Then
            ' The raw Classification is passed rather than ClassificationOrig, because the callee
            ' normalises it itself.
            Classification1 = GetClassificationPayGroup(Classification, EmployType)

            ' A non-empty classification result wins. Only when GetClassificationPayGroup finds
            ' nothing does the employment-type prefix decide, giving 17736, 17770 or 17810, or ""
            ' if EmployType starts with none of 17728, 17762 and 17802.
            If Classification1 <> "" Then
                PayGroup = Classification1

            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
                PayGroup = StringTable.StringTable.GetMessageText(17736)

            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
                PayGroup = StringTable.StringTable.GetMessageText(17770)

            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
                PayGroup = StringTable.StringTable.GetMessageText(17810)

            Else
                PayGroup = ""
            End If

        ElseIf Location1 = StringTable.StringTable.GetMessageText(17704) Then
            ' This is the same condition as HasBothMarkers, IsLeadingMarked and the 17888 check in
            ' GetAlsatiaPayGroupNew. Unmarked classifications at this location get "".
            If (ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(17842)) AndAlso ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(17856))) OrElse ClassificationOrig.StartsWith(StringTable.StringTable.GetMessageText(17872)) OrElse ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(17888)) Then
                ' For a marked classification the result is the employment-type code (17924, 17936
                ' or 17946) followed by text 17910. For example, an EmployType starting with text
                ' 17762 yields 17936 & 17910.
                Classification2 = StringTable.StringTable.GetMessageText(17910)

                If EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
                    Classification2 = StringTable.StringTable.GetMessageText(17924) & Classification2
                    PayGroup = PayType & Classification2

                ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
                    Classification2 = StringTable.StringTable.GetMessageText(17936) & Classification2
                    PayGroup = PayType & Classification2

                ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
                    Classification2 = StringTable.StringTable.GetMessageText(17946) & Classification2
                    PayGroup = PayType & Classification2

                Else
                    PayGroup = ""
                End If

            Else
                PayGroup = ""
            End If

        ElseIf Location1 = StringTable.StringTable.GetMessageText(17716) Then
            ' Location 17716 ignores both classification and employment type, so every input here,
            ' including an empty classification, gets text 17956.
            Classification2 = StringTable.StringTable.GetMessageText(17956)
            PayGroup = PayType & Classification2

        Else
            ' Every location not listed above relies on the classification rules alone, with no
            ' employment-type fallback, so an unmatched classification returns "".
            PayGroup = GetClassificationPayGroup(Classification, EmployType)
        End If

        Return PayGroup
    End Function

    ''' <summary>
    ''' Returns the store mappings that belong to siteName. For the three formats named in the first
    ''' Case, at most one entry is built from SiteInfo, carrying the site's DBName as its location.
    ''' Every other format scans StorePrefix and adds one entry per key whose SiteCode equals
    ''' siteName, carrying that key's prefix. An unknown site gives an empty list, not Nothing.
    ''' </summary>
    Public Function GetMeridienLocations(ByVal payrollFormat As PayrollFormat, ByVal siteMappings As Mappings, ByVal siteName As String) As List(Of clGlobalSettings.clStoreMapping)
        Dim ret As New List(Of clGlobalSettings.clStoreMapping)

        Select Case payrollFormat
            Case ObsaTo.Core.PayrollFormat.MICROPAY_MERIDIAN, ObsaTo.Core.PayrollFormat.ATTACHE_SINGLE_FILE, ObsaTo.Core.PayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                ' This branch reads siteMappings without the Nothing check that Case Else makes,
                ' so callers using these formats must pass a non-Nothing siteMappings. ContainsKey
                ' guards the indexer on the next lines.
                If siteMappings.SiteInfo.ContainsKey(siteName) Then
                    Dim locInf As New clGlobalSettings.clStoreMapping
                    ' Only DBName is taken from SiteInfo; Prefix is not set for these formats.
                    locInf.MeridianLocation = siteMappings.SiteInfo(siteName).DBName
                    locInf.SiteName = siteName

                    ret.Add(locInf)
                End If

            Case Else
                If siteMappings IsNot Nothing Then
                    ' Keys are read by position, so entries are added in the collection's key
                    ' order. Several keys with the same SiteCode but different Location each
                    ' produce their own entry.
                    For i As Integer = 0 To siteMappings.StorePrefix.Count - 1
                        Dim key As DBStoreMappingKey = siteMappings.StorePrefix.Keys(i)

                        If key.SiteCode = siteName Then
                            Dim locInf As New clGlobalSettings.clStoreMapping
                            locInf.MeridianLocation = key.Location
                            locInf.SiteName = key.SiteCode
                            locInf.Prefix = siteMappings.StorePrefix(key)
                            ret.Add(locInf)
                        End If
                    Next
                End If
        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Applies a fixed order of rules and returns the first code that matches: exact matches first,
    ''' then the 18416 case, then the prefix rules, and finally substring markers combined with an
    ''' employment-type prefix. Earlier rules shadow later ones, so a classification matching two
    ''' rules gets the first, and reordering the checks changes results.
    ''' </summary>
    Private Function GetClassificationPayGroup(ByVal Classification As String, ByVal EmployType As String) As String
        Dim Classification2 As String = ""
        Dim ClassificationOrig As String

        If Classification = "" Then
            ClassificationOrig = ""
        Else
            ClassificationOrig = Classification.ToUpper.Trim.Replace(StringTable.StringTable.GetMessageText(4832), "")
        End If

        ' Exact matches on the normalised text map eight input texts to six codes. The same pairs
        ' appear in MapClassification's changedClassMappings, so both paths agree on these
        ' classifications.
        Select Case ClassificationOrig
            Case StringTable.StringTable.GetMessageText(17982), StringTable.StringTable.GetMessageText(18012)
                Return StringTable.StringTable.GetMessageText(18026)
            Case StringTable.StringTable.GetMessageText(18048)
                Return StringTable.StringTable.GetMessageText(18082)
            Case StringTable.StringTable.GetMessageText(18104), StringTable.StringTable.GetMessageText(18172)
                Return StringTable.StringTable.GetMessageText(18138)
            Case StringTable.StringTable.GetMessageText(18228)
                Return StringTable.StringTable.GetMessageText(18260)
            Case StringTable.StringTable.GetMessageText(18294)
                Return StringTable.StringTable.GetMessageText(18324)
            Case StringTable.StringTable.GetMessageText(18356)
                Return StringTable.StringTable.GetMessageText(18388)
        End Select

        ' When the classification equals text 18416 but EmployType starts with none of the three
        ' known prefixes, nothing is returned here and evaluation falls through to the prefix
        ' rules below.
        If ClassificationOrig = StringTable.StringTable.GetMessageText(18416) Then
            If EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
                Return StringTable.StringTable.GetMessageText(18450)
            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
                Return StringTable.StringTable.GetMessageText(18468)
            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
                Return StringTable.StringTable.GetMessageText(18484)
            End If
        End If

        ' Prefix rules are tested in this order. For example, a classification starting with text
        ' 18536 or 18600 returns 18572 before the later substring rules are reached. The 18714
        ' prefix, the exact 18758/18792 and the 18820 prefix cases depend on the employment type
        ' and return "" for an unknown type instead of falling through.
        If ClassificationOrig.StartsWith(StringTable.StringTable.GetMessageText(18500)) Then
            Return StringTable.StringTable.GetMessageText(18388)

        ElseIf ClassificationOrig.StartsWith(StringTable.StringTable.GetMessageText(18536)) OrElse ClassificationOrig.StartsWith(StringTable.StringTable.GetMessageText(18600)) Then
            Return StringTable.StringTable.GetMessageText(18572)

        ElseIf ClassificationOrig.StartsWith(StringTable.StringTable.GetMessageText(18636)) Then
            Return StringTable.StringTable.GetMessageText(18082)

        ElseIf ClassificationOrig.StartsWith(StringTable.StringTable.GetMessageText(18656)) Then
            Return StringTable.StringTable.GetMessageText(18692)

        ElseIf ClassificationOrig.StartsWith(StringTable.StringTable.GetMessageText(18714)) Then
            If EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
                Return StringTable.StringTable.GetMessageText(18736)
            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
                Return StringTable.StringTable.GetMessageText(18388)
            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
                Return StringTable.StringTable.GetMessageText(18572)
            Else
                Return ""
            End If

        ElseIf ClassificationOrig = StringTable.StringTable.GetMessageText(18758) OrElse ClassificationOrig = StringTable.StringTable.GetMessageText(18792) Then
            If EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
                Return StringTable.StringTable.GetMessageText(17736)
            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
                Return StringTable.StringTable.GetMessageText(17770)
            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
                Return StringTable.StringTable.GetMessageText(17810)
            Else
                Return ""
            End If

        ElseIf ClassificationOrig.StartsWith(StringTable.StringTable.GetMessageText(18820)) Then
            If EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
                Return StringTable.StringTable.GetMessageText(18860)
            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
                Return StringTable.StringTable.GetMessageText(18892)
            ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
                Return StringTable.StringTable.GetMessageText(18930)
            Else
                Return ""
            End If
        End If

        ' Substring markers come next. A classification that starts with text 8148 and contains
        ' 18968, 18992 or 19016 gets base 19038. Without the 8148 start, the same markers give
        ' 19060. Otherwise, any of the five texts from 19074 to 19204 gives 19244. Only these
        ' three outcomes go on to the employment-type step; anything else returns "" here.
        If ClassificationOrig.StartsWith(StringTable.StringTable.GetMessageText(8148)) AndAlso (ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(18968)) OrElse ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(18992)) OrElse ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(19016))) Then
            Classification2 = StringTable.StringTable.GetMessageText(19038)

        ElseIf ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(18968)) OrElse ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(18992)) OrElse ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(19016)) Then
            Classification2 = StringTable.StringTable.GetMessageText(19060)

        ElseIf ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(19074)) OrElse ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(19104)) OrElse ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(19132)) OrElse ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(19162)) OrElse ClassificationOrig.Contains(StringTable.StringTable.GetMessageText(19204)) Then
            Classification2 = StringTable.StringTable.GetMessageText(19244)

        Else
            Return ""
        End If

        ' The base code is prefixed with the employment-type code 17924, 17936 or 17946. For
        ' example, a classification that contains 18992 but does not start with 8148, with an
        ' EmployType starting with 17728, returns 17924 & 19060. An EmployType matching none of
        ' the three prefixes discards the base and returns "".
        If EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
            Classification2 = StringTable.StringTable.GetMessageText(17924) & Classification2
        ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
            Classification2 = StringTable.StringTable.GetMessageText(17936) & Classification2
        ElseIf EmployType.ToUpper.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
            Classification2 = StringTable.StringTable.GetMessageText(17946) & Classification2
        Else
            Return ""
        End If

        Return Classification2
    End Function

    ''' <summary>
    ''' Takes the same kind of input as GetAlsatiaPayGroup, but upper-cases all four inputs and
    ''' maps the classification through MapClassification's tables. The description matters only for
    ''' one special case there.
    ''' </summary>
    Public Function GetAlsatiaPayGroupNew(ByVal location As String, ByVal classification As String, ByVal employmentType As String, ByVal description As String) As String
        Dim ret As String
        Dim Location1 As String
        Dim Classification1 As String
        Dim PayType As String
        Dim description1 As String
        Dim mapped As String

        ' Each input is tested against "" first, which also turns Nothing into "", so unlike
        ' GetAlsatiaPayGroup this function accepts Nothing for every argument. An empty employment
        ' type then matches no prefix and produces no employment-type code.
        If location = "" Then
            Location1 = ""
        Else
            Location1 = location.ToUpper
        End If

        If classification = "" Then
            Classification1 = ""
        Else
            ' Text 4832 is removed as in GetAlsatiaPayGroup, but no Trim is applied, so leading or
            ' trailing spaces stay part of the key used in MapClassification's exact lookups.
            Classification1 = classification.ToUpper.Replace(StringTable.StringTable.GetMessageText(4832), "")
        End If

        If employmentType = "" Then
            PayType = ""
        Else
            PayType = employmentType.ToUpper
        End If

        If description = "" Then
            description1 = ""
        Else
            description1 = description.ToUpper
        End If

        ' mapped is computed for every location but is read only by the 17680/17692 branch and the
        ' final default branch; the 17704 and 17716 branches ignore it.
        mapped = MapClassification(Classification1, PayType, description1)

        If Location1 = StringTable.StringTable.GetMessageText(17680) OrElse Location1 = StringTable.StringTable.GetMessageText(17692) Then
            If mapped = "" Then
                ' For these locations GetLocationPayGroup returns the shared employment-type
                ' codes, the same ones GetAlsatiaPayGroup falls back to.
                ret = GetLocationPayGroup(Location1, PayType)
            Else
                ret = mapped
            End If

        ElseIf Location1 = StringTable.StringTable.GetMessageText(17704) Then
            ' This is the same classification condition GetAlsatiaPayGroup uses for this
            ' location; only the resulting code comes from GetLocationPayGroup instead.
            If HasBothMarkers(Classification1) OrElse IsLeadingMarked(Classification1) OrElse Classification1.Contains(StringTable.StringTable.GetMessageText(17888)) Then
                ' GetLocationPayGroup sees location 17704 here and returns its own codes 21406,
                ' 21428 or 21448, in place of the prefix-plus-17910 result GetAlsatiaPayGroup
                ' builds.
                ret = GetLocationPayGroup(Location1, PayType)
            Else
                ret = ""
            End If

        ElseIf Location1 = StringTable.StringTable.GetMessageText(17716) Then
            ' As in GetAlsatiaPayGroup, location 17716 gets text 17956 whatever the classification
            ' and employment type.
            ret = StringTable.StringTable.GetMessageText(17956)

        Else
            ' Other locations take the table result directly, which is "" when MapClassification
            ' finds no rule.
            ret = mapped
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Resolves an upper-cased classification to a pay-group code in a fixed order. It checks
    ''' changedClassMappings by exact key, then the 18968 description case, then classMapping with
    ''' an employment-type suffix and then by plain key, and finally the 18714 and 18820 prefix
    ''' rules. It returns "" when none applies. Both tables are rebuilt on each call.
    ''' </summary>
    Private Function MapClassification(ByVal Classification As String, ByVal EmployType As String, ByVal description As String) As String
        ' The From initialiser calls Add for each pair, so a repeated key throws ArgumentException
        ' while the table is built. The key texts within one list must therefore be distinct.
        Dim changedClassMappings As New SortedList(Of String, String) From {
            {StringTable.StringTable.GetMessageText(17982), StringTable.StringTable.GetMessageText(18026)},
            {StringTable.StringTable.GetMessageText(18012), StringTable.StringTable.GetMessageText(18026)},
            {StringTable.StringTable.GetMessageText(18048), StringTable.StringTable.GetMessageText(18082)},
            {StringTable.StringTable.GetMessageText(18104), StringTable.StringTable.GetMessageText(18138)},
            {StringTable.StringTable.GetMessageText(18172), StringTable.StringTable.GetMessageText(18138)},
            {StringTable.StringTable.GetMessageText(18228), StringTable.StringTable.GetMessageText(18260)},
            {StringTable.StringTable.GetMessageText(18294), StringTable.StringTable.GetMessageText(18324)},
            {StringTable.StringTable.GetMessageText(18356), StringTable.StringTable.GetMessageText(18388)}
        }

        ' Keys such as 18500, 18536, 18600, 18636 and 18656 are prefix rules in
        ' GetClassificationPayGroup, but here they match only as whole keys. Several keys share a
        ' target; for example, 19380 and 19500 both give 17736.
        Dim classMapping As New SortedList(Of String, String) From {
            {StringTable.StringTable.GetMessageText(19260), StringTable.StringTable.GetMessageText(18450)},
            {StringTable.StringTable.GetMessageText(19300), StringTable.StringTable.GetMessageText(18468)},
            {StringTable.StringTable.GetMessageText(19340), StringTable.StringTable.GetMessageText(18484)},
            {StringTable.StringTable.GetMessageText(18500), StringTable.StringTable.GetMessageText(18388)},
            {StringTable.StringTable.GetMessageText(18536), StringTable.StringTable.GetMessageText(18572)},
            {StringTable.StringTable.GetMessageText(18600), StringTable.StringTable.GetMessageText(18572)},
            {StringTable.StringTable.GetMessageText(18636), StringTable.StringTable.GetMessageText(18082)},
            {StringTable.StringTable.GetMessageText(18656), StringTable.StringTable.GetMessageText(18692)},
            {StringTable.StringTable.GetMessageText(19380), StringTable.StringTable.GetMessageText(17736)},
            {StringTable.StringTable.GetMessageText(19420), StringTable.StringTable.GetMessageText(17770)},
            {StringTable.StringTable.GetMessageText(19460), StringTable.StringTable.GetMessageText(17810)},
            {StringTable.StringTable.GetMessageText(19500), StringTable.StringTable.GetMessageText(17736)},
            {StringTable.StringTable.GetMessageText(19534), StringTable.StringTable.GetMessageText(17770)},
            {StringTable.StringTable.GetMessageText(19568), StringTable.StringTable.GetMessageText(17810)},
            {StringTable.StringTable.GetMessageText(19602), StringTable.StringTable.GetMessageText(19638)},
            {StringTable.StringTable.GetMessageText(19668), StringTable.StringTable.GetMessageText(19704)},
            {StringTable.StringTable.GetMessageText(19732), StringTable.StringTable.GetMessageText(19768)},
            {StringTable.StringTable.GetMessageText(19796), StringTable.StringTable.GetMessageText(19638)},
            {StringTable.StringTable.GetMessageText(19832), StringTable.StringTable.GetMessageText(19704)},
            {StringTable.StringTable.GetMessageText(19868), StringTable.StringTable.GetMessageText(19768)},
            {StringTable.StringTable.GetMessageText(19904), StringTable.StringTable.GetMessageText(19638)},
            {StringTable.StringTable.GetMessageText(19938), StringTable.StringTable.GetMessageText(19704)},
            {StringTable.StringTable.GetMessageText(19972), StringTable.StringTable.GetMessageText(19768)},
            {StringTable.StringTable.GetMessageText(20006), StringTable.StringTable.GetMessageText(20036)},
            {StringTable.StringTable.GetMessageText(20058), StringTable.StringTable.GetMessageText(20088)},
            {StringTable.StringTable.GetMessageText(20108), StringTable.StringTable.GetMessageText(20138)},
            {StringTable.StringTable.GetMessageText(20158), StringTable.StringTable.GetMessageText(20036)},
            {StringTable.StringTable.GetMessageText(20190), StringTable.StringTable.GetMessageText(20088)},
            {StringTable.StringTable.GetMessageText(20222), StringTable.StringTable.GetMessageText(20138)},
            {StringTable.StringTable.GetMessageText(20254), StringTable.StringTable.GetMessageText(20036)},
            {StringTable.StringTable.GetMessageText(20284), StringTable.StringTable.GetMessageText(20088)},
            {StringTable.StringTable.GetMessageText(20314), StringTable.StringTable.GetMessageText(20138)},
            {StringTable.StringTable.GetMessageText(20344), StringTable.StringTable.GetMessageText(20036)},
            {StringTable.StringTable.GetMessageText(20372), StringTable.StringTable.GetMessageText(20088)},
            {StringTable.StringTable.GetMessageText(20400), StringTable.StringTable.GetMessageText(20138)},
            {StringTable.StringTable.GetMessageText(20428), StringTable.StringTable.GetMessageText(20036)},
            {StringTable.StringTable.GetMessageText(20472), StringTable.StringTable.GetMessageText(20088)},
            {StringTable.StringTable.GetMessageText(20516), StringTable.StringTable.GetMessageText(20138)},
            {StringTable.StringTable.GetMessageText(20560), StringTable.StringTable.GetMessageText(20604)},
            {StringTable.StringTable.GetMessageText(20628), StringTable.StringTable.GetMessageText(20672)},
            {StringTable.StringTable.GetMessageText(20694), StringTable.StringTable.GetMessageText(20738)},
            {StringTable.StringTable.GetMessageText(20760), StringTable.StringTable.GetMessageText(20604)},
            {StringTable.StringTable.GetMessageText(20796), StringTable.StringTable.GetMessageText(20672)},
            {StringTable.StringTable.GetMessageText(20832), StringTable.StringTable.GetMessageText(20738)},
            {StringTable.StringTable.GetMessageText(20868), StringTable.StringTable.GetMessageText(20604)},
            {StringTable.StringTable.GetMessageText(20902), StringTable.StringTable.GetMessageText(20672)},
            {StringTable.StringTable.GetMessageText(20936), StringTable.StringTable.GetMessageText(20738)},
            {StringTable.StringTable.GetMessageText(20970), StringTable.StringTable.GetMessageText(20604)},
            {StringTable.StringTable.GetMessageText(21006), StringTable.StringTable.GetMessageText(20672)},
            {StringTable.StringTable.GetMessageText(21042), StringTable.StringTable.GetMessageText(20738)},
            {StringTable.StringTable.GetMessageText(21078), StringTable.StringTable.GetMessageText(20604)},
            {StringTable.StringTable.GetMessageText(21124), StringTable.StringTable.GetMessageText(20672)},
            {StringTable.StringTable.GetMessageText(21170), StringTable.StringTable.GetMessageText(20738)},
            {StringTable.StringTable.GetMessageText(21216), StringTable.StringTable.GetMessageText(20604)},
            {StringTable.StringTable.GetMessageText(21258), StringTable.StringTable.GetMessageText(20672)},
            {StringTable.StringTable.GetMessageText(21300), StringTable.StringTable.GetMessageText(20738)}
        }

        ' Checked first, so these classifications map the same way whatever the description or
        ' employment type.
        If changedClassMappings.ContainsKey(Classification) Then
            Return changedClassMappings(Classification)
        End If

        ' The description is consulted only here. A classification exactly equal to text 18968
        ' whose description contains 21342 gets 18260. Because this runs before the classMapping
        ' lookups, it overrides any classMapping entry for that classification.
        If Classification = StringTable.StringTable.GetMessageText(18968) AndAlso description.Contains(StringTable.StringTable.GetMessageText(21342)) Then
            Return StringTable.StringTable.GetMessageText(18260)
        End If

        ' EmployType arrives already upper-cased from GetAlsatiaPayGroupNew. The suffixed key is
        ' tried before the plain one; for example, with an EmployType starting with 17762, the
        ' lookup first asks for Classification & 21386 and only then for Classification itself. An
        ' EmployType matching none of the three prefixes skips classMapping entirely.
        If EmployType.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
            If classMapping.ContainsKey(Classification & StringTable.StringTable.GetMessageText(21376)) Then
                Return classMapping(Classification & StringTable.StringTable.GetMessageText(21376))
            ElseIf classMapping.ContainsKey(Classification) Then
                Return classMapping(Classification)
            End If

        ElseIf EmployType.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
            If classMapping.ContainsKey(Classification & StringTable.StringTable.GetMessageText(21386)) Then
                Return classMapping(Classification & StringTable.StringTable.GetMessageText(21386))
            ElseIf classMapping.ContainsKey(Classification) Then
                Return classMapping(Classification)
            End If

        ElseIf EmployType.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
            If classMapping.ContainsKey(Classification & StringTable.StringTable.GetMessageText(21396)) Then
                Return classMapping(Classification & StringTable.StringTable.GetMessageText(21396))
            ElseIf classMapping.ContainsKey(Classification) Then
                Return classMapping(Classification)
            End If
        End If

        ' These prefix fallbacks repeat GetClassificationPayGroup's 18714 and 18820 rules and
        ' codes. With an unrecognised EmployType, neither these rules nor classMapping can apply,
        ' so only the two earlier checks can give a non-empty result.
        If Classification.StartsWith(StringTable.StringTable.GetMessageText(18714)) Then
            If EmployType.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
                Return StringTable.StringTable.GetMessageText(18736)
            ElseIf EmployType.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
                Return StringTable.StringTable.GetMessageText(18388)
            ElseIf EmployType.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
                Return StringTable.StringTable.GetMessageText(18572)
            End If

        ElseIf Classification.StartsWith(StringTable.StringTable.GetMessageText(18820)) Then
            If EmployType.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
                Return StringTable.StringTable.GetMessageText(18860)
            ElseIf EmployType.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
                Return StringTable.StringTable.GetMessageText(18892)
            ElseIf EmployType.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
                Return StringTable.StringTable.GetMessageText(18930)
            End If
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Maps the employment-type prefix to a code. Location 17704 gets the 21406/21428/21448 set,
    ''' and any other location gets the shared 17736/17770/17810 set. An unrecognised type returns
    ''' "". Location is compared as given, which here is the upper-cased value GetAlsatiaPayGroupNew
    ''' builds.
    ''' </summary>
    Private Function GetLocationPayGroup(ByVal Location As String, ByVal EmployType As String) As String
        Dim ret As String

        If EmployType.StartsWith(StringTable.StringTable.GetMessageText(17728)) Then
            ret = If(Location = StringTable.StringTable.GetMessageText(17704), StringTable.StringTable.GetMessageText(21406), StringTable.StringTable.GetMessageText(17736))

        ElseIf EmployType.StartsWith(StringTable.StringTable.GetMessageText(17762)) Then
            ret = If(Location = StringTable.StringTable.GetMessageText(17704), StringTable.StringTable.GetMessageText(21428), StringTable.StringTable.GetMessageText(17770))

        ElseIf EmployType.StartsWith(StringTable.StringTable.GetMessageText(17802)) Then
            ret = If(Location = StringTable.StringTable.GetMessageText(17704), StringTable.StringTable.GetMessageText(21448), StringTable.StringTable.GetMessageText(17810))

        Else
            ret = ""
        End If

        Return ret
    End Function

    Private Function HasBothMarkers(ByVal value As String) As Boolean

        ' True only when the value contains both 17842 and 17856, at any position and in either
        ' order. The first test short-circuits the second. Its caller always passes a non-Nothing
        ' string, which Contains needs.
        If Not value.Contains(StringTable.StringTable.GetMessageText(17842)) Then Return False Else Return value.Contains(StringTable.StringTable.GetMessageText(17856))
    End Function

    Private Function IsLeadingMarked(ByVal value As String) As Boolean

        ' Unlike the Contains tests in HasBothMarkers, text 17872 counts only at the very start of
        ' the value.
        Return value.StartsWith(StringTable.StringTable.GetMessageText(17872))
    End Function

End Module
End Namespace

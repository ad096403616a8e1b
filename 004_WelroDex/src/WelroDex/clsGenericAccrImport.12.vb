' Defines the data shapes for an accrual import: source file formats, a per-row accrual record,
' and a serializable mapping profile whose column/code pairs tie file columns to accrual names and
' ID fields. The nested ImportState indexes the staff collection once, by staff code, by two name
' orders and by external payroll code, and then matches imported names against those indexes for a
' given site. Construct ImportState before calling FindMatchingStaff, because the constructor
' builds the indexes. Call GroupStaff again if the staff collection changes, or lookups will use
' stale groups.
Imports System.Windows.Forms
Imports ObsaTo


Namespace WelroDex
Partial Public Class clsGenericAccrImport

    Public Enum eFileFormatType
        Excel
        CSV
        TAB
        XML
    End Enum

    ''' <summary>
    ''' Holds one accrual read from an import file. AccrualValue starts at 0, and StartDate stays
    ''' Nothing unless a date is supplied.
    ''' </summary>
    Public Class clsGenericAccrualInfo
        Public SiteCode As String
        Public FileAccrualtext As String
        Public BridaToAccrualCode As String
        Public AccrualValue As Single = 0
        Public StartDate As Nullable(Of Date)
    End Class

    ''' <summary>
    ''' A saved import profile that records the heading row range, how staff are identified, the
    ''' data orientation, and the column pairs for accruals and IDs.
    ''' </summary>
    <Serializable()> _
    Public Class clsFileMapping
        Public PayGroupBatch As String
        Public ProfileName As String
        Public FirstRowOfColHeadings As Integer
        Public LastRowOfColHeadings As Integer

        Public FindstaffUsing As eHowToFindStaff

        Public AccrualInfo As List(Of ColCodePair)
        Public IDList As List(Of ColCodePair)
        Public DataOrientation As eDataOrientation
        Public GuildDateTimeStamp As Nullable(Of Date)


        'Constructors
        Public Sub New(ByVal ProfileName As String, ByVal PayGroupBatch As String, ByVal Orientation As eDataOrientation)
            Me.PayGroupBatch = ""
            AccrualInfo = New List(Of ColCodePair)
            IDList = New List(Of ColCodePair)
            GuildDateTimeStamp = Nothing

            Me.ProfileName = ProfileName
            Me.PayGroupBatch = PayGroupBatch
            DataOrientation = Orientation
        End Sub

        ''' <summary>
        ''' Parameterless constructor required for XML Deserialization
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Gives both lists empty instances so that deserialized or newly built profiles never
            ' expose Nothing lists, even when no pairs were saved.
            PayGroupBatch = ""
            AccrualInfo = New List(Of ColCodePair)
            IDList = New List(Of ColCodePair)
            GuildDateTimeStamp = Nothing
        End Sub


        'Nested Classes, Enums etc

        <Serializable()> _
        Public Enum eHowToFindStaff
            By_ExternalPayrollCode
            By_Surname_First_Name
            By_Surname_Comma_First_Name
            By_ExternalPayrollCode_Surname_Comma_First_Name
            By_FirstName_Space_Surname
        End Enum

        <Serializable()> _
        Public Enum eDataOrientation
            Horizontal
            Vertical
        End Enum

    End Class


    ''' <summary>
    ''' Links a file column number and heading to an accrual name and to the designer button that
    ''' represents it.
    ''' </summary>
    <Serializable()> _
    Public Class ColCodePair
        Public ColNum As Integer
        Public ColName As String
        Public AccrualName As String
        Public DesignerButtonName As String
        Public DesignerButtonText As String
        Public ReadOnly Property Value() As Integer
            Get
                Return ColNum
            End Get
        End Property

        ''' <summary>
        ''' Returns the heading with every occurrence of message text 12150 replaced by message text
        ''' 4832. ColName must not be Nothing, or Replace throws.
        ''' </summary>
        Public ReadOnly Property Name() As String
            Get
                Return ColName.Replace(StringTable.StringTable.GetMessageText(12150), StringTable.StringTable.GetMessageText(4832))
            End Get
        End Property

        'Parameterless constructor required for XML Deserialization
        Public Sub New()
            ' A column number of -1 and empty strings are the defaults until the object is
            ' deserialized or built with the second constructor.
            ColNum = -1
            ColName = ""
            AccrualName = ""
        End Sub


        Public Sub New(ByVal ColName As String, ByVal AccrualName As String, ByVal DesignerButtonName As String, ByVal DesignerButtonText As String, ByVal ColNum As Integer)
            Me.ColNum = -1
            Me.ColName = ""
            Me.AccrualName = ""


            Me.ColName = ColName
            Me.AccrualName = AccrualName
            Me.ColNum = ColNum
            Me.DesignerButtonName = DesignerButtonName
            Me.DesignerButtonText = DesignerButtonText
        End Sub


    End Class

    Partial Private Class ImportState
        'for matching profiles

        Public Sub New(ByVal BridaToStaff As clStaff, ByVal LiveSites As clGarviDexSettings)
            ' Each key maps to a list because several staff entries can share a code, a name or a
            ' payroll code.
            _entriesByNameKey = New SortedList(Of String, List(Of clStaff.Entry))()
            _entriesByPayrollCode = New SortedList(Of String, List(Of clStaff.Entry))()
            _entriesByCode = New SortedList(Of String, List(Of clStaff.Entry))()
            _utils = New Utils()
            _staff = BridaToStaff
            _settings = LiveSites

            GroupStaff()
        End Sub


        ''' <summary>
        ''' Clears and rebuilds all three indexes from _staff, so calling it again does not leave
        ''' stale or doubled groups.
        ''' </summary>
        Public Sub GroupStaff()
            _entriesByNameKey.Clear()
            _entriesByPayrollCode.Clear()
            _entriesByCode.Clear()

            Dim StaffIdx As Integer
            Dim StaffCount As Integer
            Dim FirstnameProcessed As String
            Dim Surname As String
            Dim Extid As String
            Dim StaffCode As String
            Dim DupeProofStaffMember As clStaff.Entry
            Dim FirstnameSpacedSurname As String
            Dim SurnameSpacedFirstname As String

            StaffCount = _staff.Count - 1
            StaffIdx = 0

            While StaffIdx <= StaffCount
                ' Names are stripped of control characters, trimmed and upper-cased, so lookups
                ' ignore case and stray whitespace.
                FirstnameProcessed = _utils.StripCtlChars(_staff(StaffIdx).FirstName).Trim.ToUpper
                Surname = _utils.StripCtlChars(_staff(StaffIdx).Surname).Trim.ToUpper
                ' The payroll code is trimmed but not upper-cased, so its keys keep the source
                ' case. Staff with a blank code all land under one key.
                Extid = _utils.StripCtlChars(_staff(StaffIdx).ExternalPayrollCode).Trim
                StaffCode = _staff(StaffIdx).Code
                DupeProofStaffMember = _staff(StaffIdx)
                ' Both name orders are indexed so a search in either order hits the same entry.
                ' For example, " anna " and "Lee" give "ANNA"+sep+"LEE" and "LEE"+sep+"ANNA",
                ' where sep is message text 4832.
                FirstnameSpacedSurname = FirstnameProcessed & StringTable.StringTable.GetMessageText(4832) & Surname
                SurnameSpacedFirstname = Surname & StringTable.StringTable.GetMessageText(4832) & FirstnameProcessed

                If _entriesByCode.ContainsKey(StaffCode) = False Then
                    _entriesByCode.Add(StaffCode, New List(Of clStaff.Entry)())
                End If
                ' The Contains checks stop the same entry from being added twice. This happens
                ' when _staff repeats an entry, or when first name and surname are equal so both
                ' name keys coincide.
                If _entriesByCode(StaffCode).Contains(_staff(StaffIdx)) = False Then
                    _entriesByCode(StaffCode).Add(_staff(StaffIdx))
                End If

                If _entriesByNameKey.ContainsKey(FirstnameSpacedSurname) = False Then
                    _entriesByNameKey.Add(FirstnameSpacedSurname, New List(Of clStaff.Entry)())
                End If
                If _entriesByNameKey(FirstnameSpacedSurname).Contains(DupeProofStaffMember) = False Then
                    _entriesByNameKey(FirstnameSpacedSurname).Add(DupeProofStaffMember)
                End If

                If _entriesByNameKey.ContainsKey(SurnameSpacedFirstname) = False Then
                    _entriesByNameKey.Add(SurnameSpacedFirstname, New List(Of clStaff.Entry)())
                End If
                If _entriesByNameKey(SurnameSpacedFirstname).Contains(DupeProofStaffMember) = False Then
                    _entriesByNameKey(SurnameSpacedFirstname).Add(DupeProofStaffMember)
                End If

                If _entriesByPayrollCode.ContainsKey(Extid) = False Then
                    _entriesByPayrollCode.Add(Extid, New List(Of clStaff.Entry)())
                End If
                If _entriesByPayrollCode(Extid).Contains(DupeProofStaffMember) = False Then
                    _entriesByPayrollCode(Extid).Add(DupeProofStaffMember)
                End If

                StaffIdx += 1
            End While
        End Sub

        'Returns true if at least one staff member matches the name at the given site
        Public Function FindMatchingStaff(ByVal SiteName As String, ByVal Surname As String, ByVal Firstname As String, ByVal SearchKey As String, ByRef ResultList As List(Of clStaff.Entry), ByVal IncludeTerminatedStaff As Boolean) As Boolean
            ' Fills ResultList with entries matching the name that are eligible at SiteName. If
            ' SearchKey is non-empty, it is used instead of the built surname-first key.
            Dim InitialSiteName As String
            Dim PartialSearchKey As String

            Dim SearchResults As List(Of clStaff.Entry)
            Dim SearchCount As Integer
            Dim Idx As Integer
            Dim Match As clStaff.Entry

            Dim MainSiteName As String
            Dim MainSiteIdx As Integer

            ' ResultList is always replaced with a fresh list, so the caller never sees leftovers
            ' from an earlier search.
            ResultList = New List(Of clStaff.Entry)()

            Surname = _utils.StripCtlChars(Surname).Trim.ToUpper
            Firstname = _utils.StripCtlChars(Firstname).Trim.ToUpper
            InitialSiteName = SiteName

            ' With no key given, the key is surname first, matching one of the two orders stored
            ' by GroupStaff.
            If SearchKey = "" Then
                SearchKey = Surname & StringTable.StringTable.GetMessageText(4832) & Firstname
            End If
            SearchKey = SearchKey.ToUpper.Trim

            ' Fallback for compound surnames: only the first space-separated word is kept. For
            ' example, "VAN DYKE" with "JO" becomes "VAN"+sep+"JO". That key is used only if it
            ' exists in the index.
            If _entriesByNameKey.ContainsKey(SearchKey) = False Then
                'try the first word of a compound name
                If Surname.Contains(StringTable.StringTable.GetMessageText(4832)) Then
                    PartialSearchKey = Surname.Split(" "c)(0).Trim & StringTable.StringTable.GetMessageText(4832) & Firstname.Trim
                    PartialSearchKey = PartialSearchKey.ToUpper
                    If _entriesByNameKey.ContainsKey(PartialSearchKey) Then
                        SearchKey = PartialSearchKey.Trim
                    End If
                End If
            End If

            If _entriesByNameKey.ContainsKey(SearchKey) Then
                SearchResults = _entriesByNameKey(SearchKey)

                SearchCount = SearchResults.Count - 1
                Idx = 0
                While Idx <= SearchCount
                    Match = SearchResults(Idx)

                    ' Unless terminated staff are requested, an entry is excluded only if it was
                    ' terminated before this time yesterday, so terminations within the last day
                    ' still match.
                    If IncludeTerminatedStaff OrElse Match.WasTerminatedBefore(Now.AddDays(-1)) = False Then
                        ' Accepts the entry if it is listed at the requested site, or if its first
                        ' site equals message text 25274.
                        If Match.Sites.Contains(InitialSiteName) OrElse Match.Sites(0) = StringTable.StringTable.GetMessageText(25274) Then
                            If ResultList.Contains(Match) = False Then
                                ResultList.Add(Match)
                            End If
                        ElseIf _settings.Sites.IndexOf(InitialSiteName) >= 0 Then
                            MainSiteName = Match.Sites(0)
                            MainSiteIdx = _settings.Sites.IndexOf(MainSiteName)
                            If MainSiteIdx >= 0 Then
                                If _settings.Sites(MainSiteIdx).SeparatePayrollForMainSite <> "" Then
                                    If _settings.Sites(MainSiteIdx).SeparatePayrollForMainSite = InitialSiteName Then
                                        If ResultList.Contains(Match) = False Then
                                            ResultList.Add(Match)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    Idx += 1
                End While
            End If

            ' Returns True when at least one eligible entry was collected. The ResultList.Contains
            ' checks keep each entry at most once.
            Return ResultList.Count <> 0
        End Function
    End Class

End Class
End Namespace

' Keeps a serializable list of staff entries and runs lookups, counts, sorts and conversions over
' it. Lookups scan the list in order by staff code, name, external payroll code or API ID. Most of
' them can skip terminated staff, which Entry.IsTerminated works out from TermDate against today's
' date. The adding methods give new entries an API ID one above the current highest. The nested
' Entry holds one person's fields, including per-site Flare records, entitlement exclusions,
' default allowances and alternative rates. Its rate and name methods read shared pay-level, site
' and session data from _comodFiles, _comodMain and Cloud.Session.
Namespace WelroDex
''' <summary>
''' Inherits List(Of Entry) directly, so base members such as Item, RemoveAt and IndexOf(Entry) stay
''' available alongside the overloads declared here.
''' </summary>
<Serializable()> Public Class clStaff
    Inherits List(Of Entry)

    ''' <summary>
    ''' Only the constructor writes this flag in this class, setting it to False; it is public and
    ''' serialized with the list, so any other change comes from outside.
    ''' </summary>
    Public IDsAssigned As Boolean


    Public Sub New()
        IDsAssigned = False
    End Sub

    ''' <summary>
    ''' Returns True when the session username, the session's original username or the fourth
    ''' command-line argument equals "MASTER", "GUILD" or message text 134248. The payroll-code
    ''' lookups use this result to take the code from the Custom fields instead.
    ''' </summary>
    Private Function mbAtGuild() As Boolean
        If Cloud.Session.modSession.Username = "MASTER" Then
            Return True
        ElseIf Cloud.Session.modSession.Username = Global.StringTable.StringTable.GetMessageText(134248) Then
            Return True
        ElseIf Cloud.Session.modSession.Username = "GUILD" Then
            Return True
        ElseIf Cloud.Session.modSession.OrigUsername = "MASTER" Then
            Return True
        ElseIf Cloud.Session.modSession.OrigUsername = Global.StringTable.StringTable.GetMessageText(134248) Then
            Return True
        ElseIf Cloud.Session.modSession.OrigUsername = "GUILD" Then
            Return True
        ElseIf My.Application.CommandLineArgs.Count > 3 Then
            If My.Application.CommandLineArgs(3) = "MASTER" Then
                Return True
            ElseIf My.Application.CommandLineArgs(3) = Global.StringTable.StringTable.GetMessageText(134248) Then
                Return True
            Else
                Return My.Application.CommandLineArgs(3) = "GUILD"
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the first index whose rawAPI_ID matches, or -1, and includes terminated entries;
    ''' when entries were added with DoNotSetAPIID an ID can repeat, and only its first holder is
    ''' found.
    ''' </summary>
    Public Function IndexOfAPI_ID(API_ID As Int64) As Integer
        Dim iTop As Integer = Count - 1
        For n As Integer = 0 To iTop
            If Item(n).rawAPI_ID = API_ID Then
                Return n
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns one more than the largest rawAPI_ID in the list, or 1 when the list is empty or
    ''' every ID is zero or less; for example, IDs 3, 7 and 5 give 8. Removing the highest entry
    ''' lets its ID be handed out again.
    ''' </summary>
    Public Function GetNextAPI_ID() As Int64
        Dim iIncrement As Int64 = 1
        Dim iTop As Integer = Count - 1
        For n As Integer = 0 To iTop
            If Item(n).rawAPI_ID >= iIncrement Then iIncrement = Item(n).rawAPI_ID + 1
        Next
        Return iIncrement
    End Function

    ''' <summary>
    ''' Appends the caller's own object, not a clone, and does not look for an existing entry with
    ''' the same Code the way Add does. Unless DoNotSetAPIID is set, rawAPI_ID is overwritten first,
    ''' while the item is not yet in the list.
    ''' </summary>
    Public Sub AddWithExistingStaffCode(item As Entry, Optional DoNotSetAPIID As Boolean = False)
        If Not DoNotSetAPIID Then
            item.rawAPI_ID = GetNextAPI_ID()
        End If
        MyBase.Add(item)
    End Sub

    ''' <summary>
    ''' Add never gives a new entry the caller's own object: it stores Clone(item) and returns the
    ''' object held in the list, so later edits must go through the returned entry. An existing code
    ''' is overwritten in place. A generated code is never already in use, so it is always appended.
    ''' </summary>
    Public Overloads Function Add(item As Entry, GenerateUniqueStaffCode As Boolean, Optional OtherStaff As clStaff = Nothing, Optional DoNotSetAPIID As Boolean = False) As Entry
        Dim sNewStaffCode As String
        ' A generated code has the form [ExternalPayrollCode-]FirstName-Surname from the trimmed
        ' names, with the hyphen dropped when either name is blank; payroll code P12 with Ann and
        ' Lee gives P12-Ann-Lee.
        If GenerateUniqueStaffCode Then

            sNewStaffCode = ""

            Dim sStaffCodeCorePart As String = ""
            Dim sSurname As String = ""

            If Not item.FirstName Is Nothing Then sStaffCodeCorePart = item.FirstName.Trim

            If Not item.Surname Is Nothing Then sSurname = item.Surname.Trim

            If sStaffCodeCorePart = "" Then
                sNewStaffCode = sSurname
            ElseIf sSurname = "" Then
                sNewStaffCode = sStaffCodeCorePart
            Else
                sNewStaffCode = sStaffCodeCorePart & "-" & sSurname
            End If

            ' In VB a Nothing string equals "", so an entry with no payroll code gets no prefix.
            If item.ExternalPayrollCode <> "" Then
                sNewStaffCode = item.ExternalPayrollCode & "-" & sNewStaffCode
            End If

            ' Underscores are added while any entry, terminated ones included, holds the code; if
            ' P12-Ann-Lee and P12-Ann-Lee_ both exist, the result is P12-Ann-Lee__.
            Do While Not IndexOf(sNewStaffCode, True) = -1
                sNewStaffCode = sNewStaffCode & "_"
            Loop

            ' When a second staff list is given, the code is lengthened further while that list
            ' holds it.
            If OtherStaff IsNot Nothing Then
                Do While Not OtherStaff.IndexOf(sNewStaffCode, True) = -1
                    sNewStaffCode = sNewStaffCode & "_"
                Loop
            End If

            item.Code = sNewStaffCode
        End If
        ' The first entry with exactly this Code, terminated or not, is replaced by a clone in its
        ' old position. The replacement keeps the caller's rawAPI_ID, because no new ID is
        ' assigned on this path.
        Dim iTop As Integer = Count - 1
        For n As Integer = 0 To iTop
            If MyBase.Item(n).Code = item.Code Then
                MyBase.Item(n) = Clone(item)
                Return MyBase.Item(n)
            End If
        Next

        ' The ID is written to the caller's item before cloning, so the caller's object and the
        ' stored clone carry the same ID.
        If DoNotSetAPIID = False Then
            item.rawAPI_ID = GetNextAPI_ID()
        End If

        MyBase.Add(Clone(item))

        ' Count - 1 points at the clone appended on the line above.
        Return MyBase.Item(Count - 1)
    End Function

    ''' <summary>
    ''' Builds an Entry from a non-payroll record, copying identity, site, rate and hours fields,
    ''' but does not add it to this list. Sites and AltRates go through Clone, and a missing
    ''' AltRates list becomes an empty one.
    ''' </summary>
    Public Function CreateStaffMemberFromNonPayrollStaff(NonPayroll As clStaffExt.clNonPayroll,
                                     Optional IsOnboarding As Boolean = False) As Entry
        Dim entNew As New Entry

        entNew.Code = NonPayroll.StaffCode
        entNew.Surname = NonPayroll.Surname
        entNew.FirstName = NonPayroll.FirstName
        entNew.Sites = Clone(NonPayroll.Sites)
        If NonPayroll.AltRates Is Nothing Then
            entNew.AltRates = New List(Of clStaff.clAltRate)
        Else
            entNew.AltRates = Clone(NonPayroll.AltRates)
        End If
        entNew.DOB = NonPayroll.DOB
        entNew.Gender = NonPayroll.Gender
        entNew.PayGroup = NonPayroll.PayGroup
        entNew.BaseHourlyRate = NonPayroll.BaseHourlyRate
        entNew.FixedHours = NonPayroll.FixedHours
        entNew.UseManualMins = NonPayroll.UseManualMins
        entNew.ManualMins = NonPayroll.ManualMins
        ' An onboarding conversion gives a normal staff entry; otherwise the entry is flagged
        ' non-payroll, which FullName reads when deciding whether to wrap the name in braces.
        If Not IsOnboarding Then entNew.IsNonPayrollEntry = True

        entNew.SetNotEntitledTo(NonPayroll.GetNotEntitledTo)

        ' The record must have at least one site. An empty first site, or the developer-only site
        ' name, falls back to the session username as the key for the Flare records.
        Dim sSite As String = entNew.Sites(0)
        If sSite = "" OrElse sSite = enmSiteName_Dev.DEVELOPERONLY.Sanitise Then sSite = Cloud.Session.modSession.Username

        ' CreateFlareSettingsIfNew on the new entry appends a record for the site, since the entry
        ' starts with none; the index from the source record supplies the FlareID copied across.
        Dim iIndex As Integer = entNew.CreateFlareSettingsIfNew(sSite)
        Dim iLinkIndex As Integer = NonPayroll.CreateFlareSettingsIfNew(sSite)

        entNew.Flare(iIndex).FlareID = NonPayroll.Flare(iLinkIndex).FlareID
        ' Onboarding marks the new entry ONBOARDED whatever the source's status; other conversions
        ' carry the source's status across.
        If IsOnboarding Then
            entNew.Flare(iIndex).Onboarding = modEnums.enmOnboardingStatus.ONBOARDED
        Else
            entNew.Flare(iIndex).Onboarding = NonPayroll.Flare(iLinkIndex).Onboarding
        End If
        Return entNew
    End Function

    ''' <summary>
    ''' Reverse of CreateStaffMemberFromNonPayrollStaff: copies an Entry's fields into a new
    ''' non-payroll record and links the two through the Flare record of the first site.
    ''' </summary>
    Public Function CreateNonPayrollStaffMemberFromStaff(FromStaff As Entry) As clStaffExt.clNonPayroll
        Dim entNew As New clStaffExt.clNonPayroll

        entNew.StaffCode = FromStaff.Code
        entNew.Surname = FromStaff.Surname
        entNew.FirstName = FromStaff.FirstName
        entNew.Sites = Clone(FromStaff.Sites)
        entNew.DOB = FromStaff.DOB
        entNew.Gender = FromStaff.Gender
        entNew.AltRates = Clone(FromStaff.AltRates)
        entNew.PayGroup = FromStaff.PayGroup
        entNew.BaseHourlyRate = FromStaff.BaseHourlyRate
        entNew.FixedHours = FromStaff.FixedHours
        entNew.UseManualMins = FromStaff.UseManualMins
        entNew.ManualMins = FromStaff.ManualMins

        entNew.SetNotEntitledTo(FromStaff.GetNotEntitledTo)

        ' FromStaff needs at least one site; the same fallback to the session username applies.
        Dim sSite As String = FromStaff.Sites(0)
        If sSite = "" OrElse sSite = enmSiteName_Dev.DEVELOPERONLY.Sanitise Then sSite = Cloud.Session.modSession.Username

        ' FromStaff gains a Flare record for the site when it had none, because
        ' Entry.CreateFlareSettingsIfNew appends one, so this conversion can change a listed
        ' entry.
        Dim iLinkIndex As Integer = FromStaff.CreateFlareSettingsIfNew(sSite)
        Dim iIndex As Integer = entNew.CreateFlareSettingsIfNew(sSite)

        entNew.Flare(iIndex).FlareID = FromStaff.Flare(iLinkIndex).FlareID
        entNew.Flare(iIndex).Onboarding = FromStaff.Flare(iLinkIndex).Onboarding

        Return entNew
    End Function

    ''' <summary>
    ''' Removes entries whose TermDate is more than 365 days before the current moment; entries with
    ''' no TermDate set always stay. The loop runs backwards so that RemoveAt does not shift entries
    ''' still to be visited. A TermDate a year and two days ago is removed.
    ''' </summary>
    Public Sub RemoveNonPayrollAndExpiredStaff()
        Dim iTop As Integer = Count - 1
        For n As Integer = iTop To 0 Step -1
            If Not Item(n).TermDateSet Then Continue For
            If Item(n).TermDate.AddDays(365) < Now Then
                RemoveAt(n)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hides this base List.Sort overload. The error flag on Obsolete turns any call into a compile
    ''' error, so callers must use the Sort overloads declared in this class.
    ''' </summary>
    <Obsolete("Staff object must be sorted with terminated employees last in order to speed up lookups", True)>
    Overloads Sub Sort(comparer As IComparer(Of Entry))

    End Sub

    ''' <summary>
    ''' The range overload is blocked in the same way.
    ''' </summary>
    <Obsolete("Staff object must be sorted with terminated employees last in order to speed up lookups", True)>
    Overloads Sub Sort(index As Integer, count As Integer, comparer As IComparer(Of Entry))

    End Sub

    ''' <summary>
    ''' The Comparison delegate overload is blocked in the same way.
    ''' </summary>
    <Obsolete("Staff object must be sorted with terminated employees last in order to speed up lookups", True)>
    Overloads Sub Sort(comparison As Comparison(Of Entry))

    End Sub

    ''' <summary>
    ''' Orders active staff before terminated staff, then by the name FullName builds (no payroll
    ''' prefix, non-payroll braces allowed), compared with String.CompareTo, which is
    ''' culture-sensitive.
    ''' </summary>
    Private Class NameSortComparer
        Implements IComparer(Of Entry)

        Dim mbSurnameFirstOverride As Boolean
        Dim mbUseDisplayNameIfAvailable As Boolean
        Sub New(SurnameFirst As Boolean, UseDisplayNameIfAvailable As Boolean)
            mbSurnameFirstOverride = SurnameFirst
            mbUseDisplayNameIfAvailable = UseDisplayNameIfAvailable
        End Sub
        Public Function Compare(ByVal a As Entry, ByVal b As Entry) As Integer Implements IComparer(Of Entry).Compare
            Dim sa As String
            Dim sb As String
            Dim iRet As Integer

            'Ensure "Terminated" employees are sorted after active ones
            If a.IsTerminated AndAlso b.IsTerminated = False Then
                Return 1
            ElseIf a.IsTerminated = False AndAlso b.IsTerminated Then
                Return -1
            End If

            sa = ""
            sb = ""

            If mbSurnameFirstOverride Then
                sa = a.FullName(True, mbUseDisplayNameIfAvailable, False, False)
                sb = b.FullName(True, mbUseDisplayNameIfAvailable, False, False)
            Else
                sa = a.FullName(False, mbUseDisplayNameIfAvailable, False, False)
                sb = b.FullName(False, mbUseDisplayNameIfAvailable, False, False)
            End If

            ' Equal names are ordered by termination date. When both entries have a TermDate set,
            ' or neither does, Code decides. When only one has a TermDate set, that entry sorts
            ' first, even when the date is still in the future.
            If sa <> sb Then
                iRet = sa.CompareTo(sb)
            ElseIf a.TermDateSet AndAlso b.TermDateSet Then
                iRet = a.Code.CompareTo(b.Code)
            ElseIf a.TermDateSet Then
                iRet = -1
            ElseIf b.TermDateSet Then
                iRet = 1
            Else
                iRet = a.Code.CompareTo(b.Code)
            End If

            Return iRet
        End Function
    End Class

    Overloads Sub Sort(SurnameFirst As Boolean, Optional UseDisplayNameIfAvailable As Boolean = False)
        MyBase.Sort(New NameSortComparer(SurnameFirst, UseDisplayNameIfAvailable))
    End Sub

    ''' <summary>
    ''' Only the split between terminated and active staff decides the order: any other pair
    ''' compares equal, because iRet is left at 0. List.Sort is unstable, so the order within each
    ''' group may change.
    ''' </summary>
    Private Class StaffDateComparer
        Implements IComparer(Of Entry)

        Dim mdHireDateProxy As Date
        Sub New(forHireDate As Date)
            mdHireDateProxy = forHireDate
        End Sub

        Public Function Compare(ByVal a As Entry, ByVal b As Entry) As Integer Implements IComparer(Of Entry).Compare
            Dim iRet As Integer
            'Ensure "Terminated" employees are sorted after active ones
            If a.IsTerminated AndAlso b.IsTerminated = False Then
                Return 1
            ElseIf a.IsTerminated = False AndAlso b.IsTerminated Then
                Return -1
            End If

            Return iRet
        End Function
    End Class

    ''' <summary>
    ''' Sorting with no arguments only moves terminated staff after active ones, which gives the
    ''' order the Obsolete messages above call for.
    ''' </summary>
    Overloads Sub Sort()
        MyBase.Sort(New StaffDateComparer(Now.Date))
    End Sub


    ''' <summary>
    ''' Staff whose first site is not in GarviDex.Sites come first. Known sites are ordered by
    ''' PayGroupBatch, then site name, then PayGroup. Terminated staff are not moved last by this
    ''' order.
    ''' </summary>
    Private Class PayGroupSiteComparer
        Implements IComparer(Of Entry)

        Public Function Compare(ByVal a As Entry, ByVal b As Entry) As Integer Implements IComparer(Of Entry).Compare
            Dim iRet As Integer

            Dim sSiteA As String
            Dim sSiteB As String

            ' Staff with no sites compare as site "", and both first-site names are looked up in
            ' GarviDex.Sites.
            If a.Sites.Count > 0 Then
                sSiteA = a.Sites(0)
            Else
                sSiteA = ""
            End If

            If b.Sites.Count > 0 Then
                sSiteB = b.Sites(0)
            Else
                sSiteB = ""
            End If

            Dim iIndexA As Integer = _comodFiles.GarviDex.Sites.IndexOf(sSiteA)
            Dim iIndexB As Integer = _comodFiles.GarviDex.Sites.IndexOf(sSiteB)

            ' Two unknown sites compare equal, so List.Sort, which is unstable, may put them in
            ' either order. For known sites, batch A sorts before batch B whatever the site names;
            ' within one batch, site name and then PayGroup decide.
            If iIndexA = -1 AndAlso iIndexB = -1 Then
                iRet = 0
            ElseIf iIndexA = -1 Then
                iRet = -1
            ElseIf iIndexB = -1 Then
                iRet = 1
            ElseIf _comodFiles.GarviDex.Sites(iIndexA).PayGroupBatch <> _comodFiles.GarviDex.Sites(iIndexB).PayGroupBatch Then
                iRet = String.Compare(_comodFiles.GarviDex.Sites(iIndexA).PayGroupBatch, _comodFiles.GarviDex.Sites(iIndexB).PayGroupBatch)
            ElseIf sSiteA <> sSiteB Then
                iRet = String.Compare(sSiteA, sSiteB)
            Else
                iRet = String.Compare(a.PayGroup, b.PayGroup)
            End If


            Return iRet
        End Function
    End Class

    ''' <summary>
    ''' Despite the name, the keys are applied as PayGroupBatch of the first site, then site name,
    ''' then PayGroup.
    ''' </summary>
    Sub SortByPayGroupThenSiteThenPayGroupBatch()
        MyBase.Sort(New PayGroupSiteComparer)
    End Sub

    ''' <summary>
    ''' Orders entries by where their Code stands in a caller-supplied list; codes missing from it
    ''' go last and compare equal to one another.
    ''' </summary>
    Private Class StaffCodeOrderComparer
        Implements IComparer(Of Entry)
        Dim mStaffCodes As New List(Of String)

        Sub New(StaffCodes As List(Of String))
            mStaffCodes = Clone(StaffCodes)
        End Sub

        Public Function Compare(ByVal a As Entry, ByVal b As Entry) As Integer Implements IComparer(Of Entry).Compare
            Dim iRet As Integer

            ' IndexOf returns the first occurrence, so a code listed twice uses its earlier
            ' position. With the list [B, A], entries A, C and B sort as B, A, C.
            Dim iA As Integer = mStaffCodes.IndexOf(a.Code)
            Dim iB As Integer = mStaffCodes.IndexOf(b.Code)

            If iA = iB Then
                iRet = 0
            ElseIf iA = -1 Then
                iRet = 1
            ElseIf iB = -1 Then
                iRet = -1
            Else
                If iA < iB Then
                    iRet = -1
                Else
                    iRet = 1
                End If
            End If

            Return iRet
        End Function
    End Class

    Public Sub SortByCodes(StaffCodes As List(Of String))
        MyBase.Sort(New StaffCodeOrderComparer(StaffCodes))
    End Sub

    ''' <summary>
    ''' Counts entries that IsTerminated marks as terminated, meaning their TermDate is before
    ''' today.
    ''' </summary>
    Public Function CountTerminated() As Integer
        Dim iRet As Integer
        Dim iTop As Integer = Count - 1
        iRet = 0

        For n As Integer = 0 To iTop
            If Item(n).IsTerminated Then
                iRet = iRet + 1
            End If
        Next

        Return iRet
    End Function

    ''' <summary>
    ''' Counts entries flagged IsNonPayrollEntry, terminated ones included.
    ''' </summary>
    Public Function CountNonPayroll() As Integer
        Dim iRet As Integer = 0
        Dim iTop As Integer = Count - 1


        For n As Integer = 0 To iTop
            If Item(n).IsNonPayrollEntry Then
                iRet = iRet + 1
            End If
        Next

        Return iRet
    End Function

    ''' <summary>
    ''' Removes every entry with this exact code, not just the first, terminated ones included;
    ''' walking backwards keeps RemoveAt from skipping the next entry.
    ''' </summary>
    Public Overloads Sub Remove(StaffCode As String)
        Dim n As Integer
        For n = Count - 1 To 0 Step -1
            If Item(n).Code = StaffCode Then RemoveAt(n)
        Next
    End Sub

    ''' <summary>
    ''' Returns the first index with exactly this Code, or -1. When IncludeTerminated is False,
    ''' terminated entries are skipped, so a later active entry with the same code can still be
    ''' found. Add relies on the True form to test whether a code is free.
    ''' </summary>
    Public Overloads Function IndexOf(StaffCode As String, IncludeTerminated As Boolean) As Integer
        Dim iRet As Integer = -1
        Dim i As Integer
        Dim iTop As Integer = Count - 1
        For i = 0 To iTop
            If Not IncludeTerminated AndAlso Item(i).IsTerminated Then
                Continue For
            End If

            If Item(i).Code = StaffCode Then
                iRet = i
                Exit For
            End If
        Next
        Return iRet
    End Function

    ''' <summary>
    ''' Collects the Code of every entry whose effective payroll code equals the one given. That
    ''' code is ExternalPayrollCode, except when mbAtGuild holds: a non-empty Custom(0) replaces it
    ''' under the TABS format, and a non-empty Custom(1) under ASCENDER.
    ''' </summary>
    Public Function GetStaffCodesForPayrollCode(ExternalPayrollCode As String, IncludeTerminated As Boolean) As List(Of String)
        Dim iRet As New List(Of String)

        For n As Integer = 0 To Count - 1
            Dim sPayrollCode As String = Item(n).ExternalPayrollCode
            ' mbAtGuild is evaluated again for each entry, reading the session and the command
            ' line every time.
            If mbAtGuild() AndAlso Item(n).Custom.Count > 0 Then
                If _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                    If Item(n).Custom(0) <> "" Then
                        sPayrollCode = Item(n).Custom(0)
                    End If
                ElseIf _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
                    ' Count > 1 guards index 1, because the outer check only ensures that index 0
                    ' exists.
                    If Item(n).Custom.Count > 1 AndAlso Item(n).Custom(1) <> "" Then
                        sPayrollCode = Item(n).Custom(1)
                    End If
                End If
            End If

            If sPayrollCode = ExternalPayrollCode Then
                If IncludeTerminated OrElse Not Item(n).IsTerminated Then
                    iRet.Add(Item(n).Code)
                End If
            End If
        Next

        Return iRet
    End Function

    ''' <summary>
    ''' Returns the Code of the first active entry whose ExternalPayrollCode matches exactly and
    ''' whose site list contains SiteName or the developer-only site. It returns "" when nothing
    ''' matches. It does not substitute the Custom fields the way the other payroll lookups do.
    ''' </summary>
    Public Function GetStaffCodeForPayrollCode(ExternalPayrollCode As String, SiteName As String) As String
        Dim iScan As Integer
        Dim iTop As Integer = Count - 1


        ' An empty or Nothing code returns at once, so entries without a payroll code are never
        ' matched.
        If ExternalPayrollCode = "" Then
            Return ""
        End If

        For n As Integer = 0 To iTop
            iScan = n
            If Item(iScan).ExternalPayrollCode <> ExternalPayrollCode Then Continue For
            If Item(iScan).IsTerminated Then Continue For

            If Item(iScan).Sites.Contains(enmSiteName_Dev.DEVELOPERONLY.Sanitise) OrElse Item(iScan).Sites.Contains(SiteName) Then
                Return Item(iScan).Code
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Matches StaffName against each entry's first-name-first FullName, with both sides trimmed
    ''' and lower-cased. An entry with FirstName Ann and Surname Lee gives ann-lee, so " Ann-Lee "
    ''' matches. The display-name check after it compares exactly.
    ''' </summary>
    Public Function IndexOfName(StaffName As String, CheckDisplayNamesAsWell As Boolean, IncludeTerminated As Boolean, Optional SiteName As String = "") As Integer
        Dim n As Integer
        Dim iTop As Integer = Count - 1
        For n = 0 To iTop
            If Not IncludeTerminated AndAlso Item(n).IsTerminated Then
                Continue For
            End If
            ' With a SiteName given, only entries whose first site is that site or the
            ' developer-only site qualify, and entries with no sites are skipped.
            If SiteName <> "" Then
                If Item(n).Sites.Count > 0 Then
                    If Item(n).Sites(0) <> SiteName AndAlso Item(n).Sites(0) <> enmSiteName_Dev.DEVELOPERONLY.Sanitise Then Continue For
                Else
                    Continue For
                End If
            End If
            If Item(n).FullName(False, False, False, False).Trim.ToLower = StaffName.Trim.ToLower Then
                Return n
            End If
            ' At a centralised payroll bureau location, display names are never looked up, so only
            ' the full-name match can succeed.
            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then Continue For
            End If
            If CheckDisplayNamesAsWell = False Then Continue For
            ' The display name comes from RosterRules2 for the session user and this code; it must
            ' equal StaffName including case and spaces.
            Dim sName As String = Global.RosterRules2.StaffRosterHelpers.GetStaffDisplayName(Cloud.Session.modSession.Username, Item(n).Code)
            If sName = StaffName Then Return n
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Compares only the first TrimLength characters of names. Each entry's lower-cased FullName is
    ''' cut to that length and then, if asked, stripped to the letters a to z. With TrimLength 6,
    ''' "Annabel Lee" becomes annabe, which matches both Annabel-Lee and Annabelle-Smith; the first
    ''' match in list order wins.
    ''' </summary>
    Public Function IndexOfTrimmedName(StaffName As String, TrimLength As Integer, CheckDisplayNamesAsWell As Boolean, IncludeTerminated As Boolean, Optional RemoveInvalidCharacters As Boolean = False, Optional SiteName As String = "") As Integer
        Dim n As Integer
        Dim sName As String
        Dim sVal As String

        ' StaffName is cut once, before the loop, so a search name longer than TrimLength can
        ' still match; StaffName itself is never stripped of characters.
        If StaffName.Length > TrimLength Then
            StaffName = StaffName.Substring(0, TrimLength)
        End If

        Dim iTop As Integer = Count - 1
        For n = 0 To iTop
            If Not IncludeTerminated AndAlso Item(n).IsTerminated Then
                Continue For
            End If
            If SiteName <> "" Then
                If Item(n).Sites.Count > 0 Then
                    ' Unlike IndexOfName, this site filter does not let the developer-only site
                    ' through.
                    If Item(n).Sites(0) <> SiteName Then Continue For
                Else
                    Continue For
                End If
            End If
            sName = Item(n).FullName(False, False, False, False).Trim.ToLower
            If sName.Length <= TrimLength Then

            Else
                sName = sName.Substring(0, TrimLength)
            End If

            If RemoveInvalidCharacters Then
                sName = System.Text.RegularExpressions.Regex.Replace(sName, "[^a-z]", "")
            End If
            If sName = StaffName.Trim.ToLower Then
                Return n
            End If

            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then Continue For
            End If

            ' The display name is fetched even when CheckDisplayNamesAsWell is False; that flag
            ' takes effect only just before the comparison.
            sVal = Global.RosterRules2.StaffRosterHelpers.GetStaffDisplayName(Cloud.Session.modSession.Username, Item(n).Code)
            If sVal Is Nothing Then
                Continue For
            End If
            If RemoveInvalidCharacters Then
                sVal = System.Text.RegularExpressions.Regex.Replace(sVal.ToLower, "[^a-z]", "")
            End If
            If sVal.Length <= TrimLength Then

            Else
                sVal = sVal.Substring(0, TrimLength)
            End If
            If CheckDisplayNamesAsWell = False Then Continue For
            ' This comparison uses StaffName as cut above but without the Trim and ToLower applied
            ' in the full-name check, and the display name is lower-cased only when
            ' RemoveInvalidCharacters is set.
            If sVal = StaffName Then Return n
        Next

        Return -1
    End Function

    ''' <summary>
    ''' An active match is returned at once. A terminated match is only remembered and returned when
    ''' no active match exists; the last terminated one found is the one returned. The site filter
    ''' works as in IndexOfName.
    ''' </summary>
    Public Function IndexOfExternalPayrollCode(SiteName As String, PayrollCode As String, IncludeTerminated As Boolean) As Integer
        Dim iRet As Integer = -1
        Dim sCode As String
        Dim iAt As Integer = Count - 1

        For n As Integer = 0 To iAt
            If SiteName <> "" Then
                If Item(n).Sites.Count > 0 Then
                    If Item(n).Sites(0) <> SiteName AndAlso Item(n).Sites(0) <> enmSiteName_Dev.DEVELOPERONLY.Sanitise Then Continue For
                Else
                    Continue For
                End If
            End If
            If IncludeTerminated = False Then
                If Item(n).IsTerminated Then Continue For
            End If
            ' Entries with no ExternalPayrollCode are skipped, even when a Custom field could
            ' supply a code.
            If Item(n).ExternalPayrollCode Is Nothing Then Continue For

            sCode = Item(n).ExternalPayrollCode

            If mbAtGuild() Then
                If Item(n).Custom.Count > 0 Then
                    If _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                        If Item(n).Custom(0) <> "" Then
                            sCode = Item(n).Custom(0)
                        End If
                    ElseIf _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
                        If Item(n).Custom.Count > 1 AndAlso Item(n).Custom(1) <> "" Then
                            sCode = Item(n).Custom(1)
                        End If
                    End If
                End If
            ElseIf _comodFiles.GarviDex.PayrollFormat = 0 Then
                Do While sCode.Length < 5
                    sCode = Global.StringTable.StringTable.GetMessageText(5324) & sCode
                Loop
            End If

            If sCode = PayrollCode Then
                If Item(n).IsTerminated Then
                    iRet = n
                Else
                    Return n
                End If
            End If
        Next

        Return iRet
    End Function
    ''' <summary>
    ''' Returns every index, terminated entries included, whose ExternalPayrollCode equals
    ''' PayrollCode, ignoring case and leading or trailing spaces, with no Custom substitution. Each
    ''' entry's ExternalPayrollCode must not be Nothing here, because Trim is called on it directly.
    ''' </summary>
    Public Function IndicesOfPayrollCode(PayrollCode As String) As List(Of Integer)
        Dim iRet As New List(Of Integer)
        For n As Integer = 0 To Count - 1
            If Item(n).ExternalPayrollCode.Trim.ToUpper = PayrollCode.Trim.ToUpper Then iRet.Add(n)
        Next

        Return iRet
    End Function

    ''' <summary>
    ''' Uses the first entry with this code, terminated or not. A Nothing or empty payroll code and
    ''' an unknown staff code both give "", so callers cannot tell the cases apart.
    ''' </summary>
    Public Function GetPayrollCode(StaffCode As String) As String
        For n As Integer = 0 To Count - 1
            If Item(n).Code = StaffCode Then
                If String.IsNullOrEmpty(Item(n).ExternalPayrollCode) Then Return ""
                Return Item(n).ExternalPayrollCode
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Unknown codes come back as "+" followed by the code rather than as a blank. ForceSurnameLast
    ''' overrides ShowSurnameLast and gives a first-name-first name; otherwise ShowSurnameLast False
    ''' gives surname first.
    ''' </summary>
    Public Function FullNameFromCode(StaffCode As String,
                                     ForceSurnameLast As Boolean,
                                     ShowSurnameLast As Boolean,
                                     UseDisplayNameIfAvailable As Boolean,
                                     Optional PrependPayrollCodeIfAvailable As Boolean = False) As String
        Dim iCurrent As Integer
        Dim iTop As Integer = Count - 1
        For iCurrent = 0 To iTop
            If Item(iCurrent).Code = StaffCode Then Exit For
        Next
        ' A loop that ends without Exit For leaves iCurrent at iTop + 1, and that is how a miss is
        ' detected; an empty list gives 0 > -1.
        If iCurrent > iTop Then Return "+" & StaffCode
        If ForceSurnameLast Then
            Return Item(iCurrent).FullName(False, UseDisplayNameIfAvailable, PrependPayrollCodeIfAvailable, False)
        End If
        Return Item(iCurrent).FullName(Not ShowSurnameLast, UseDisplayNameIfAvailable, PrependPayrollCodeIfAvailable, False)
    End Function

    ''' <summary>
    ''' One staff member's record. The list's lookups, sorts and conversions read these public
    ''' fields directly, and the record is serialized with them.
    ''' </summary>
    <Serializable()> Public Class Entry
        ''' <summary>
        ''' Holds the value from GetNextAPI_ID, which is Int64, so storing it narrows to Integer and
        ''' throws OverflowException above Integer.MaxValue.
        ''' </summary>
        Public rawAPI_ID As Integer
        Public Code As String = ""
        Public Surname As String
        Public FirstName As String
        Public DOB As Date
        Public Gender As String = ""
        Public UnknownDOB As Boolean
        Public DoNotShowOnTimesheet As Boolean
        Public IsContractor As Boolean
        Public ExternalPayrollCode As String
        Public ParallelPayrollCode As String
        Public Sites As New List(Of String)
        Public PayGroup As String
        Public PayLevel As String
        Public Qualification As String
        Public QualificationDate As Date
        Public QualificationDateSet As Boolean
        Public BaseHourlyRate As Single
        Public FixedHours As Single
        Public AutoPay As Boolean
        ''' <summary>
        ''' StartDate is meaningful only while StartDateSet is True; WillStartAfter and
        ''' WillStartOnOrAfter return False without it.
        ''' </summary>
        Public StartDateSet As Boolean
        Public StartDate As Date
        ''' <summary>
        ''' TermDate counts only while TermDateSet is True; IsTerminated, the comparers and
        ''' RemoveNonPayrollAndExpiredStaff test the flag first.
        ''' </summary>
        Public TermDateSet As Boolean
        Public TermDate As Date
        Public IsNonPayrollEntry As Boolean
        ''' <summary>
        ''' Named default allowances, read and written through DefaultAllowance, which recreates the
        ''' list if it is Nothing.
        ''' </summary>
        Public rawDefAllows As New List(Of clStaff.clDefAllow)
        Public AltRates As New List(Of clStaff.clAltRate)
        Public HideOnReports As Boolean
        ''' <summary>
        ''' Entitlements this person does not have. Nothing means entitled to everything, and
        ''' setting EntitledTo back to True returns an emptied list to Nothing.
        ''' </summary>
        Public rawNotEnt As New List(Of String)
        Public TABSLoc As String
        Public UseManualMins As Boolean
        ''' <summary>
        ''' Declared with upper bound 13, so the array has fourteen elements, indexed 0 to 13.
        ''' </summary>
        Public ManualMins(13) As Single
        Public CostCentre As String
        Public Custom As New List(Of String)
        Public LengthofWorkDayForLeave As Single = 0
        Public CentralOverrideExcludeFromBudgetSet As Boolean = False
        Public CentralOverrideExcludeFromBudgetValue As Boolean = False
        Public CentralOverrideHideFromNonAdminUsersSet As Boolean = False
        Public CentralOverrideHideFromNonAdminUsersValue As Boolean = False
        Public CentralOverrideMobileSet As Boolean = False
        Public CentralOverrideMobileValue As String = ""
        Public CentralOverrideEmailSet As Boolean = False
        Public CentralOverrideEmailValue As String = ""
        Public CentralOverrideHideOnClockListSet As Boolean = False
        Public CentralOverrideHideOnClockListValue As Boolean = False
        Public CentralOverrideLimitHoursSet As Boolean = False
        Public CentralOverrideLimitHoursCheckValue As Boolean = False
        Public CentralOverrideLimitHoursValue As Single = 0
        Public CentralOverrideMinHoursSet As Boolean = False
        Public CentralOverrideMinHoursCheckValue As Boolean = False
        Public CentralOverrideMinHoursValue As Single = 0
        ''' <summary>
        ''' Per-site Flare records; CreateFlareSettingsIfNew appends one only when no record already
        ''' has the site code.
        ''' </summary>
        Public Flare As New List(Of clStaff.Entry.clFlareSettings)
        Public UseLogBook As Boolean = False
        Public OverrideOvertimeHours As Single
        Public EnableEmpJob As Boolean = False
        Public EmpJob As String = ""
        Public IsSupplier As Boolean = False

        ''' <summary>
        ''' Returns the index of the first record with exactly this site code. When there is none it
        ''' appends a default record (FlareID 0, DO_NOT_ONBOARD), so the index returned is always
        ''' valid for Flare.
        ''' </summary>
        Public Function CreateFlareSettingsIfNew(SiteCode As String) As Integer
            Dim iTop As Integer = Flare.Count - 1
            For n As Integer = 0 To iTop
                If Flare(n).SiteCode = SiteCode Then
                    Return n
                End If
            Next
            Dim flsNew As New clFlareSettings
            flsNew.SiteCode = SiteCode
            Flare.Add(flsNew)
            Return Flare.Count - 1
        End Function

        ''' <summary>
        ''' Surname first, payroll-code prefix when available, and non-payroll braces allowed.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return FullName(True, False, True, False)
        End Function

        ''' <summary>
        ''' Returns rawNotEnt itself, so changes to the result change this entry; the result may be
        ''' Nothing.
        ''' </summary>
        Public Function GetNotEntitledTo() As List(Of String)
            Return rawNotEnt
        End Function

        ''' <summary>
        ''' Stores the list reference given, Nothing included, which EntitledTo then reads as
        ''' entitled to everything.
        ''' </summary>
        Public Sub SetNotEntitledTo(SetTo As List(Of String))
            If SetTo Is Nothing Then
                rawNotEnt = Nothing
                Return
            End If
            rawNotEnt = SetTo
        End Sub

        ''' <summary>
        ''' Default property, so entry("X") reads or sets whether the person is entitled to X.
        ''' Reading gives True unless X is in rawNotEnt. Setting True removes every copy of X, and
        ''' setting False adds X once, creating the list if needed. With the list [A], setting
        ''' entry("A") = True leaves rawNotEnt as Nothing.
        ''' </summary>
        Default Public Property EntitledTo(Entitlement As String) As Boolean
            Get
                If rawNotEnt Is Nothing Then Return True
                Dim iTop As Integer = rawNotEnt.Count - 1
                For n As Integer = 0 To iTop
                    If rawNotEnt(n) = Entitlement Then Return False
                Next
                Return True
            End Get
            Set(value As Boolean)
                If value Then
                    If rawNotEnt Is Nothing Then Return
                    For n As Integer = rawNotEnt.Count - 1 To 0 Step -1
                        If rawNotEnt(n) = Entitlement Then rawNotEnt.RemoveAt(n)
                    Next
                    If rawNotEnt.Count = 0 Then rawNotEnt = Nothing
                Else
                    If rawNotEnt Is Nothing Then rawNotEnt = New List(Of String)
                    Dim iTop As Integer = rawNotEnt.Count - 1
                    For n As Integer = 0 To iTop
                        If rawNotEnt(n) = Entitlement Then Return
                    Next
                    rawNotEnt.Add(Entitlement)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Replaces the list with a new one instead of clearing it, so a reference to the old list
        ''' held elsewhere keeps its contents.
        ''' </summary>
        Public Sub ClearDefaultAllowances()
            rawDefAllows = New List(Of clStaff.clDefAllow)
        End Sub

        ''' <summary>
        ''' Reading returns the first allowance with this exact name, or 0 when there is none, which
        ''' looks the same as a stored 0. Writing updates the first match or appends a new
        ''' allowance.
        ''' </summary>
        Public Property DefaultAllowance(Name As String) As Single
            Get
                If rawDefAllows Is Nothing Then rawDefAllows = New List(Of clStaff.clDefAllow)
                Dim iTop As Integer = rawDefAllows.Count - 1
                For n As Integer = 0 To iTop
                    If rawDefAllows(n).Name = Name Then Return rawDefAllows(n).Amount
                Next
                Return 0
            End Get
            Set(value As Single)
                If rawDefAllows Is Nothing Then rawDefAllows = New List(Of clStaff.clDefAllow)
                Dim iTop As Integer = rawDefAllows.Count - 1
                For n As Integer = 0 To iTop
                    If rawDefAllows(n).Name = Name Then
                        rawDefAllows(n).Amount = value
                        Return
                    End If
                Next
                Dim dalNew As New clStaff.clDefAllow
                dalNew.Name = Name
                dalNew.Amount = value
                rawDefAllows.Add(dalNew)
            End Set
        End Property

        ''' <summary>
        ''' Compares dates only, so a person counts as terminated from the day after TermDate. The
        ''' clock is read on every call, so an entry can become terminated while the program runs,
        ''' which changes the terminated-last order that sorting produces.
        ''' </summary>
        Public ReadOnly Property IsTerminated As Boolean
            Get
                If TermDateSet Then
                    Return TermDate.Date < Now.Date
                End If
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Same strict date-only test against a given date; False when no TermDate is set.
        ''' </summary>
        Public ReadOnly Property WasTerminatedBefore(BeforeDate As Date) As Boolean
            Get
                If TermDateSet Then
                    Return TermDate.Date < BeforeDate.Date
                End If
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Strictly after: with StartDate on 5 March and AfterDate on 5 March this gives False,
        ''' while WillStartOnOrAfter gives True.
        ''' </summary>
        Public ReadOnly Property WillStartAfter(AfterDate As Date) As Boolean
            Get
                If StartDateSet Then
                    Return StartDate.Date > AfterDate.Date
                End If
                Return False
            End Get
        End Property

        Public ReadOnly Property WillStartOnOrAfter(AfterDate As Date) As Boolean
            Get
                If StartDateSet Then
                    Return StartDate.Date >= AfterDate.Date
                End If
                Return False
            End Get
        End Property

        ''' <summary>The e-mail address the site's staff list holds for this staff member.</summary>
        Public ReadOnly Property Email() As String
            Get
                Return Global.RosterRules2.StaffRosterHelpers.GetEntryEmail(Me)
            End Get
        End Property

        ''' <summary>
        ''' Looks up the pay level from the level _comodMain.GetPayLevel derives from the
        ''' qualification, from PayGroup and, when SiteName names a known site, from that site's
        ''' PayGroupBatch. It asks that level for the hourly rate at the person's age on AtDate.
        ''' bUseOwnRate starts True and is passed to GetHourlyRate; while it is still True
        ''' afterwards, the stored BaseHourlyRate is returned. It also stays True when no pay level
        ''' is found.
        ''' </summary>
        Public Function GetBaseHourlyRate(AtDate As Date, Optional RegardlessIfNonAdmin As Boolean = False, Optional SiteName As String = "", Optional ByRef outMapping As String = "") As Single
            Dim bUseOwnRate As Boolean = True
            Dim sngRate As Single = 0
            Dim odQualificationDate As ObsaTo.Core.OptionalDate
            odQualificationDate = New ObsaTo.Core.OptionalDate
            odQualificationDate.[Set] = QualificationDateSet
            odQualificationDate.Value = QualificationDate
            Dim sPayGroupBatch As String = ""
            If SiteName <> "" Then
                Dim iSite As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
                If iSite <> -1 Then
                    sPayGroupBatch = _comodFiles.GarviDex.Sites(iSite).PayGroupBatch
                End If
            End If
            Dim iPayLevel As Integer = _comodFiles.PayLevels.IndexOf(_comodMain.GetPayLevel(Qualification, odQualificationDate, PayLevel), PayGroup, sPayGroupBatch)
            If iPayLevel <> -1 Then
                sngRate = _comodFiles.PayLevels(iPayLevel).GetHourlyRate(GetAge(AtDate), "", False, bUseOwnRate, outMapping)
            End If
            ' Users without SEE_ADMIN_FINANCIALS get 0 for staff hidden from non-admins unless
            ' RegardlessIfNonAdmin is set. The check runs after the lookup, so outMapping may
            ' already have been filled.
            If Not RegardlessIfNonAdmin Then
                If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                    If Global.RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(Me) Then Return 0
                End If
            End If
            If bUseOwnRate Then Return BaseHourlyRate
            Return sngRate
        End Function

        ''' <summary>
        ''' Builds new clAltRate objects, so callers can edit them without touching AltRates. First
        ''' comes one for each named split of the person's pay level that has no AltRates column of
        ''' the same name, added only when the level has a PayGroup. Then comes one copy of each
        ''' stored AltRates entry. Every rate is resolved through GetAltHourlyRate with the admin
        ''' check bypassed. The pay-level lookup here passes an empty PayGroupBatch.
        ''' </summary>
        Public Function GetAltHourlyRates(AtDate As Date) As List(Of clStaff.clAltRate)
            Dim lstRet As New List(Of clStaff.clAltRate)
            Dim odQualificationDate As New ObsaTo.Core.OptionalDate
            odQualificationDate.[Set] = QualificationDateSet
            odQualificationDate.Value = QualificationDate
            Dim iPayLevel As Integer = _comodFiles.PayLevels.IndexOf(_comodMain.GetPayLevel(Qualification, odQualificationDate, PayLevel), PayGroup, "")
            If iPayLevel <> -1 AndAlso _comodFiles.PayLevels(iPayLevel).PayGroup <> "" Then
                With _comodFiles.PayLevels(iPayLevel)
                    For n As Integer = 0 To .RatesByPaySplit.Count - 1
                        If .RatesByPaySplit(n).SplitName <> "" Then
                            Dim bFound As Boolean = False
                            For i As Integer = 0 To AltRates.Count - 1
                                If AltRates(i).Column = .RatesByPaySplit(n).SplitName Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                            If Not bFound Then
                                Dim altNew As New clStaff.clAltRate
                                altNew.Column = .RatesByPaySplit(n).SplitName
                                altNew.PayrollCode = ""
                                altNew.ParallelPayrollCode = ""
                                altNew.Rate = GetAltHourlyRate(altNew.Column, AtDate, True)
                                lstRet.Add(altNew)
                            End If
                        End If
                    Next
                End With
            End If
            For n As Integer = 0 To AltRates.Count - 1
                Dim altCopy As New clStaff.clAltRate
                altCopy.Column = AltRates(n).Column
                altCopy.PayrollCode = AltRates(n).PayrollCode
                altCopy.ParallelPayrollCode = AltRates(n).ParallelPayrollCode
                altCopy.Rate = GetAltHourlyRate(AltRates(n).Column, AtDate, True)
                lstRet.Add(altCopy)
            Next
            Return lstRet
        End Function

        ''' <summary>
        ''' Uses the same pay-level lookup as GetBaseHourlyRate, for the named split, and only when
        ''' the level has a PayGroup. When bUseOwnRate ends up False the pay-level rate is returned.
        ''' Otherwise the first AltRates entry whose Column matches gives the rate, and 0 when none
        ''' does.
        ''' </summary>
        Public Function GetAltHourlyRate(AltRateName As String, AtDate As Date, Optional RegardlessIfNonAdmin As Boolean = False, Optional SiteName As String = "", Optional ByRef outMapping As String = "") As Single
            Dim bUseOwnRate As Boolean = True
            Dim sngRate As Single = 0
            Dim odQualificationDate As ObsaTo.Core.OptionalDate
            odQualificationDate = New ObsaTo.Core.OptionalDate
            odQualificationDate.[Set] = QualificationDateSet
            odQualificationDate.Value = QualificationDate
            Dim sPayGroupBatch As String = ""
            If SiteName <> "" Then
                Dim iSite As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
                If iSite <> -1 Then
                    sPayGroupBatch = _comodFiles.GarviDex.Sites(iSite).PayGroupBatch
                End If
            End If
            Dim iPayLevel As Integer = _comodFiles.PayLevels.IndexOf(_comodMain.GetPayLevel(Qualification, odQualificationDate, PayLevel), PayGroup, sPayGroupBatch)
            If iPayLevel <> -1 Then
                If _comodFiles.PayLevels(iPayLevel).PayGroup <> "" Then
                    sngRate = _comodFiles.PayLevels(iPayLevel).GetHourlyRate(GetAge(AtDate), AltRateName, False, bUseOwnRate, outMapping)
                End If
            End If
            If Not RegardlessIfNonAdmin Then
                If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                    If Global.RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(Me) Then Return 0
                End If
            End If
            If Not bUseOwnRate Then Return sngRate
            If AltRates Is Nothing Then Return 0
            Dim iTop As Integer = AltRates.Count - 1
            For n As Integer = 0 To iTop
                If AltRates(n).Column = AltRateName Then Return AltRates(n).Rate
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Updates the first entry whose column matches, or appends a new one; a new entry's
        ''' payroll codes stay Nothing, and GetMYOBCodeForAltHourlyRate turns that into "".
        ''' </summary>
        Public Sub SetAltHourlyRate(ForColumnName As String, Rate As Single)
            If AltRates Is Nothing Then AltRates = New List(Of clStaff.clAltRate)
            Dim iTop As Integer = AltRates.Count - 1
            For n As Integer = 0 To iTop
                If AltRates(n).Column = ForColumnName Then
                    AltRates(n).Rate = Rate
                    Return
                End If
            Next
            Dim altNew As New clStaff.clAltRate
            altNew.Column = ForColumnName
            altNew.Rate = Rate
            AltRates.Add(altNew)
        End Sub

        ''' <summary>
        ''' Returns the requested code from the first entry with this column that has one; an entry
        ''' whose code is Nothing lets the search go on to later entries with the same column, and
        ''' the result is "" when none has a code.
        ''' </summary>
        Public Function GetMYOBCodeForAltHourlyRate(ForColumnName As String, ParallelPayroll As Boolean) As String
            If AltRates Is Nothing Then Return ""
            Dim iTop As Integer = AltRates.Count - 1
            For n As Integer = 0 To iTop
                If AltRates(n).Column = ForColumnName Then
                    If ParallelPayroll Then
                        If AltRates(n).ParallelPayrollCode IsNot Nothing Then Return AltRates(n).ParallelPayrollCode
                    Else
                        If AltRates(n).PayrollCode IsNot Nothing Then Return AltRates(n).PayrollCode
                    End If
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Builds the name in three steps: an optional payroll-code prefix (left out when
        ''' _comodMain.UsingXero(False) is True), the name part, then braces for non-payroll
        ''' entries. The name part is the display name when asked for, available, and not at a
        ''' centralised bureau location. Otherwise it is message text 16810 when both names are
        ''' empty, or the one non-empty name trimmed. With both names present, SurnameFirst gives
        ''' Surname, message text 16830, FirstName, and otherwise FirstName-Surname. Ann Lee with
        ''' code P1, prefix on and SurnameFirst False gives P1-Ann-Lee.
        ''' </summary>
        Public Function FullName(SurnameFirst As Boolean, UseDisplayNameIfAvailable As Boolean, Optional PrependPayrollCodeIfAvailable As Boolean = False, Optional DoNotShowBracesOnNonPayroll As Boolean = False) As String
            Dim sRet As String = ""
            Dim sDisplayName As String

            If Not _comodMain.UsingXero(False) Then
                If PrependPayrollCodeIfAvailable Then
                    If ExternalPayrollCode <> "" Then
                        sRet = sRet & ExternalPayrollCode & "-"
                    End If
                End If
            End If

            sDisplayName = ""
            If Not (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau) Then
                If UseDisplayNameIfAvailable Then
                    sDisplayName = Global.RosterRules2.StaffRosterHelpers.GetStaffDisplayName(Cloud.Session.modSession.Username, Code)
                End If
            End If

            If UseDisplayNameIfAvailable AndAlso sDisplayName <> "" Then
                sRet = sRet & sDisplayName
            ElseIf Surname = "" AndAlso FirstName = "" Then
                sRet = sRet & sDisplayName & Global.StringTable.StringTable.GetMessageText(16810)
            ElseIf Surname = "" Then
                sRet = sRet & FirstName.Trim
            ElseIf FirstName = "" Then
                sRet = sRet & Surname.Trim
            ElseIf SurnameFirst Then
                sRet = sRet & Surname.Trim & Global.StringTable.StringTable.GetMessageText(16830) & FirstName.Trim
            Else
                sRet = sRet & FirstName.Trim & "-" & Surname.Trim
            End If

            ' Adds a Flare record for the session username when the entry has none, so name
            ' lookups, sorting and ToString can change the entry's Flare list.
            Dim iFlare As Integer = CreateFlareSettingsIfNew(Cloud.Session.modSession.Username)
            ' Message texts 16838 and 16844 wrap the whole result, prefix included, only for
            ' non-payroll entries whose Flare record for the session has FlareID 0, unless the
            ' caller asks to leave them out.
            If Flare(iFlare).FlareID = 0 AndAlso IsNonPayrollEntry AndAlso Not DoNotShowBracesOnNonPayroll Then
                sRet = Global.StringTable.StringTable.GetMessageText(16838) & sRet & Global.StringTable.StringTable.GetMessageText(16844)
            End If

            Return sRet
        End Function

        ''' <summary>
        ''' Returns 0 when DOB is unknown. Otherwise it starts from the difference in calendar years
        ''' and subtracts one when the date built from DOB falls after the one built from AtDate.
        ''' Both dates are built the same way: formatted with message text 16782, followed by
        ''' message text 16796, and parsed back with CDate. The rate methods pass this age to the
        ''' pay level.
        ''' </summary>
        Public Function GetAge(AtDate As Date) As Integer
            If UnknownDOB Then Return 0
            Dim iAge As Integer = AtDate.Year - DOB.Year
            Dim dBirthday As Date = CDate(Format(DOB, Global.StringTable.StringTable.GetMessageText(16782)) & Global.StringTable.StringTable.GetMessageText(16796))
            Dim dAtDate As Date = CDate(Format(AtDate, Global.StringTable.StringTable.GetMessageText(16782)) & Global.StringTable.StringTable.GetMessageText(16796))
            If DateDiff(DateInterval.Day, dBirthday, dAtDate) < 0 Then
                iAge = iAge - 1
            End If
            Return iAge
        End Function

        ''' <summary>
        ''' Flare link data for one site code; FullName treats FlareID 0 as not linked when it
        ''' decides on non-payroll braces.
        ''' </summary>
        <Serializable()> Public Class clFlareSettings
            Public SiteCode As String = ""
            Public FlareID As Long = 0
            Public Onboarding As modEnums.enmOnboardingStatus = modEnums.enmOnboardingStatus.DO_NOT_ONBOARD
            Public FlareEmploymentStatus As String = ""
        End Class
    End Class

    <Serializable()> Public Class clFixedHours
        Public Column As String
        Public Hours As Single
    End Class

    ''' <summary>
    ''' Column names the pay split the rate applies to; GetMYOBCodeForAltHourlyRate returns
    ''' PayrollCode or ParallelPayrollCode for it.
    ''' </summary>
    <Serializable()> Public Class clAltRate
        Public Column As String
        Public Rate As Single
        Public PayrollCode As String
        Public ParallelPayrollCode As String
    End Class

    ''' <summary>
    ''' Name is matched exactly by DefaultAllowance.
    ''' </summary>
    <Serializable()> Public Class clDefAllow
        Public Name As String
        Public Amount As Single
    End Class

    ''' <summary>
    ''' A staff member's place in a pay group: their entry, and the group of the pay group their
    ''' PayGroup names (Nothing when the code or the group is not found).
    ''' </summary>
    Public Class PayGroupInfo
        Public Entry As Entry
        ''' <summary>
        ''' Stays -1 when the staff code is unknown, when payUse is Nothing, or when IndexOfGroup
        ''' finds no group.
        ''' </summary>
        Public GroupIndex As Integer = -1
        Public Group As clGroups.clGroup
    End Class

    ''' <summary>
    ''' Finds the staff member by code, terminated staff included, and the group of payUse that
    ''' their PayGroup names.
    ''' </summary>
    Public Function GetPayGroupInfo(ByVal StaffCode As String, ByVal payUse As clGroups.clPayGroup) As PayGroupInfo
        Dim info As New PayGroupInfo
        ' Terminated staff are included; for an unknown code the result comes back with Entry left
        ' as Nothing.
        Dim staffIndex As Integer = IndexOf(StaffCode, True)
        If staffIndex = -1 Then Return info
        info.Entry = Me(staffIndex)
        If payUse Is Nothing Then Return info
        info.GroupIndex = payUse.IndexOfGroup(info.Entry.PayGroup)
        ' Group is filled only when IndexOfGroup gives a valid index, so Group is Nothing whenever
        ' GroupIndex is -1.
        If info.GroupIndex <> -1 Then info.Group = payUse.Groups(info.GroupIndex)
        Return info
    End Function
End Class
End Namespace

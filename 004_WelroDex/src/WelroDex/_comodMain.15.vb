' Holds shared helpers for audit strings, department access, public-holiday periods, site lists,
' file clean-up and re-login. GetAuditDescription joins four fields with tabs, and
' DissembleAuditDescription reads them back in the same order. IsPubHol calls GetDaysParts.
' GetDaysParts and GetPHPartsForDay apply the same rules: they read holiday entries for yesterday,
' today and tomorrow, and keep neighbouring-day parts that fall inside the business-hours span.
' GetAccessibleSites and LoadUsersAndSites work on the shared _comodFiles.Access and
' AppCredentials state. LoadUsersAndSites snapshots Access before its dialogs and puts the
' snapshot back afterwards.
Imports System.Runtime.InteropServices
Imports WelroDex.frmSelectSite
Imports System.IO
Imports C1.C1Pdf
Imports System.Xml.Serialization
Imports System.ServiceModel
Imports ObsaTo.Core
Imports WelroDex.MemCompressor
Imports WelroDex.SolriNia

Imports WelroDex.Cloud

Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Module _comodMain

    ''' <summary>
    ''' The field order is access user name (empty when Access is Nothing), original username,
    ''' OrigUserDesc, OrigLocation. DissembleAuditDescription reads indexes 0 to 3 in exactly this
    ''' order, so both must change together.
    ''' </summary>
    Public Function GetAuditDescription() As String
        Return If(_comodFiles.Access Is Nothing, "", GetAccessUserName(_comodFiles.Access)) &
                vbTab & GetOriginalUsername() &
                vbTab & modSession.OrigUserDesc &
                vbTab & modSession.OrigLocation
    End Function

    ''' <summary>
    ''' Parses only two shapes. Exactly four tab-separated parts are assigned in order, so
    ''' "a&lt;tab&gt;b&lt;tab&gt;c&lt;tab&gt;d" gives a, b, c, d. The literal marker text blanks all
    ''' four outputs. Any other input leaves the ByRef outputs holding whatever the caller passed
    ''' in, so callers should initialise them first.
    ''' </summary>
    Public Sub DissembleAuditDescription(ByVal AuditDescription As String,
                                         ByRef outLocalUsername As String,
                                         ByRef outOrigSiteName As String,
                                         ByRef outOrigSiteDescription As String,
                                         ByRef outOrigLocation As String)
        Dim Splitted() As String
        Splitted = AuditDescription.Split(vbTab)
        If Splitted.Length = 4 Then
            outLocalUsername = Splitted(0)
            outOrigSiteName = Splitted(1)
            outOrigSiteDescription = Splitted(2)
            outOrigLocation = Splitted(3)
        ElseIf AuditDescription = "No localusername information " Then
            outLocalUsername = ""
            outOrigSiteName = ""
            outOrigSiteDescription = ""
            outOrigLocation = ""
        End If
    End Sub


    Public Function WithinMidnightEnd(ByVal Time As Date, ByVal NextDay As Boolean) As Boolean
        Dim CheckTime As Date = Time
        ' Midnight at the start of the following day, built from today's year and month plus
        ' tomorrow's day number.
        Dim CheckTimeEnd As Date = New Date(Now.Year, Now.Month, Now.AddDays(1).Day, 0, 0, 0)

        If NextDay Then
            ' With NextDay set, a time dated today or earlier is moved forward one day, so it is
            ' judged as tomorrow's time.
            If CheckTime.Date <= Now.Date Then CheckTime = CheckTime.AddDays(1)
        End If

        ' Anything still dated today or earlier can never count as past midnight.
        If CheckTime.Date <= Now.Date Then Return False
        ' DateDiff returns end minus CheckTime in minutes, so a negative value means CheckTime
        ' falls after the business-hours end, and the result is False.
        If DateDiff(DateInterval.Minute,
                    CheckTime,
                    _comodFiles.GarviDex.BusinessHours.Span.EndTime.ToDate(Now, False)) < 0 Then Return False

        ' True only for times at or after the midnight boundary that are not past the
        ' business-hours end.
        If CheckTime >= CheckTimeEnd Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Returns "Employee", or "employee" when LowerCase is set.
    ''' </summary>
    Public Function GetStringToNameEmployee(ByVal LowerCase As Boolean) As String
        Dim employeeTerm As String = ""

        employeeTerm = "Employee"

        If LowerCase Then employeeTerm = employeeTerm.ToLower


        Return employeeTerm
    End Function

    ''' <summary>
    ''' The checks run in order and the first match wins. If the site does not restrict departments,
    ''' or the user is a system engineer, access is allowed before the user list is touched.
    ''' LoggedInUserIndex must be a valid index into mAccess.Users once restriction is on.
    ''' </summary>
    Public Function CheckUserAccessCanAccessDepartment(ByVal mAccess As clAccess,
                                                       ByVal LoggedInUserIndex As Integer,
                                                       ByVal IsSystemEngineer As Boolean,
                                                       ByVal DepartmentName As String,
                                                       ByVal CurrentSiteName As String) As Boolean

        'settings do not restrict access to departments, all visible
        If Not mAccess.RestrictDepartments Then Return True

        'user is a system engineer
        If IsSystemEngineer Then Return True

        ' An empty department list means the user has no personal restriction, so every department
        ' is visible.
        If mAccess.Users(LoggedInUserIndex).AccessibleDepartments.Count = 0 Then Return True

        If mAccess.Users(LoggedInUserIndex).AccessibleDepartments.Contains(DepartmentName) Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Returns the departments the logged-in user may see. An empty list means no restriction: the
    ''' user is a system engineer, restriction is off, or the user has no entries. This matches the
    ''' empty-list rule in CheckUserAccessCanAccessDepartment.
    ''' </summary>
    Public Function GetUserAccessDepartments(ByVal mAccess As clAccess, ByVal CurrentSiteName As String) As List(Of String)
        Dim tmpUserDepts As List(Of String) = New List(Of String)
        Dim LoggedInUserIndex As Integer = mAccess.LoggedInUserIndex
        Dim IsSystemEngineer = mAccess.IsSystemEngineer
        Dim A As clAccess = New clAccess
        Dim T As Integer = -1

        If Not IsSystemEngineer Then
            ' Sub-site case, taken when there are sites and the current site is not the main one.
            ' The logged-in user is matched by username through IndexOfUser, and -1 means no
            ' match.
            If mAccess.Sites.Count > 0 AndAlso CurrentSiteName <> mAccess.MainSiteName Then
                A = mAccess
                T = A.IndexOfUser(mAccess.Users(LoggedInUserIndex).Username)
                If T <> -1 Then
                    'We have a site username match so check the department restrictions at this site, if any
                    If A.RestrictDepartments Then
                        ' The matched user's list is used only when this access object restricts
                        ' departments.
                        tmpUserDepts = A.Users(T).AccessibleDepartments
                    End If
                Else
                    'if user is not linked to sites then check access at top level only
                    If mAccess.RestrictDepartments Then
                        ' With no username match, the top-level user entry decides.
                        tmpUserDepts = mAccess.Users(LoggedInUserIndex).AccessibleDepartments
                    End If
                End If
            Else
                'main site or no sub sites, check top level
                If mAccess.RestrictDepartments Then
                    tmpUserDepts = mAccess.Users(LoggedInUserIndex).AccessibleDepartments
                End If
            End If
        End If

        'user is a system engineer or has no department restrictions
        Return tmpUserDepts
    End Function

    ''' <summary>
    ''' Passes no settings, so GetDaysParts falls back to the shared GarviDex business hours.
    ''' </summary>
    Public Function IsPubHol(ByVal CheckDate As Date, ByVal PHols As clPubHols, ByVal LHols As clPubHols, ByVal IncludeLocal As Boolean) As Boolean
        ' Any period in the window makes the date a holiday, including overnight spill from the
        ' day before or after.
        Return (GetDaysParts(CheckDate, PHols, LHols, IncludeLocal, Nothing).Count > 0)
    End Function


    ''' <summary>
    ''' Period times are offsets from the start of ForDate in units where one day is 24*60 = 1440,
    ''' so neighbouring-day parts are shifted by 1440. The settings are used only to read
    ''' BusinessHours.Span. They come from UseGarvidex when given, otherwise from the shared
    ''' GarviDex.
    ''' </summary>
    Public Function GetDaysParts(ByVal ForDate As Date, ByVal PHols As clPubHols, ByVal LHols As clPubHols, ByVal IncludeLocal As Boolean, Optional ByVal UseGarvidex As clGarviDexSettings = Nothing) As List(Of clPeriod)
        'This function returns a full set of
        'periods for this day. So it will include hangover periods
        'from yestrday and tomorrow, and may return two days if the day
        'translates to two days with hangover from 

        Dim TempGarvidex As clGarviDexSettings = Nothing
        If UseGarvidex Is Nothing Then
            TempGarvidex = Clone(_comodFiles.GarviDex)
        Else
            TempGarvidex = Clone(UseGarvidex)
        End If
        Dim tmpRet As List(Of clPeriod) = New List(Of clPeriod)
        ' An unset Date (the default value) yields an empty list before any holiday lookup.
        If ForDate = Nothing Then Return tmpRet

        Dim tmpPHPart As List(Of clPeriod)  'Relevant Part of PubHol
        Dim tmpLHPart As List(Of clPeriod)  'Relevant Part of Local Hol

        Dim X As clPubHols.Entry

        Dim E As Integer


        'find any PHs, LHs changes today, yesterday, tomorrow
        X = PHols.PubHolEntry(ForDate.AddDays(-1))
        If Not X Is Nothing Then
            tmpPHPart = X.rawGetDaysParts
            For E = 0 To tmpPHPart.Count - 1
                ' A part from yesterday is kept only when the business day starts before that
                ' part's shifted start. For example, with a business start of -120 and a part
                ' starting at 1380, -120 < 1380-1440 = -60, so the part is added shifted to start
                ' at -60. Only the start is compared.
                If TempGarvidex.BusinessHours.Span.StartTime < tmpPHPart(E).StartTime - (24 * 60) Then
                    tmpRet.Add(tmpPHPart(E) - 1440)
                End If
            Next
        End If

        X = PHols.PubHolEntry(ForDate)
        If Not X Is Nothing Then
            tmpPHPart = X.rawGetDaysParts
            For E = 0 To tmpPHPart.Count - 1
                ' Today's parts are added unshifted as new clPeriod instances.
                tmpRet.Add(New clPeriod(tmpPHPart(E)))
            Next
        End If

        X = PHols.PubHolEntry(ForDate.AddDays(1))
        If Not X Is Nothing Then
            tmpPHPart = X.rawGetDaysParts
            For E = 0 To tmpPHPart.Count - 1
                ' A part from tomorrow is kept only when the business day ends after its shifted
                ' start. For example, with a business end of 1620 and a part starting at 60, 1620
                ' > 60+1440 = 1500, so the part is added starting at 1500.
                If TempGarvidex.BusinessHours.Span.EndTime > tmpPHPart(E).StartTime + (24 * 60) Then
                    tmpRet.Add(tmpPHPart(E) + 1440)
                End If
            Next
        End If

        ' Local holidays use the same three-day rules, and only when IncludeLocal is set and LHols
        ' is supplied.
        If IncludeLocal AndAlso Not LHols Is Nothing Then
            X = LHols.PubHolEntry(ForDate.AddDays(-1))
            If Not X Is Nothing Then
                tmpLHPart = X.rawGetDaysParts
                For E = 0 To tmpLHPart.Count - 1
                    If TempGarvidex.BusinessHours.Span.StartTime < tmpLHPart(E).StartTime - (24 * 60) Then
                        tmpRet.Add(tmpLHPart(E) - (24 * 60))
                    End If
                Next
            End If

            X = LHols.PubHolEntry(ForDate)
            If Not X Is Nothing Then
                tmpLHPart = X.rawGetDaysParts
                For E = 0 To tmpLHPart.Count - 1
                    tmpRet.Add(New clPeriod(tmpLHPart(E)))
                Next
            End If

            X = LHols.PubHolEntry(ForDate.AddDays(1))
            If Not X Is Nothing Then
                tmpLHPart = X.rawGetDaysParts
                For E = 0 To tmpLHPart.Count - 1
                    If TempGarvidex.BusinessHours.Span.EndTime > tmpLHPart(E).StartTime + (24 * 60) Then
                        tmpRet.Add(tmpLHPart(E) + (24 * 60))
                    End If
                Next
            End If
        End If

        ' Joins periods that touch, so 0–600 followed by 600–900 becomes 0–900. The list is not
        ' sorted first. Only neighbours in insertion order are compared: public holidays for
        ' yesterday, today and tomorrow, then local ones. The loop walks backwards so RemoveAt
        ' never shifts an index that is still to be visited.
        For E = tmpRet.Count - 1 To 0 Step -1
            If E > 0 Then
                If tmpRet(E).StartTime = tmpRet(E - 1).EndTime Then
                    tmpRet(E - 1).EndTime = tmpRet(E).EndTime
                    tmpRet.RemoveAt(E)
                End If
            End If
        Next


        Return tmpRet
    End Function

    ''' <summary>
    ''' Uses the same window rules as GetDaysParts. Each kept period is converted to actual start
    ''' and end dates with ToDate relative to ForDate. Touching parts are not merged; the result is
    ''' sorted with SortPHPart instead.
    ''' </summary>
    Public Function GetPHPartsForDay(ByVal ForDate As Date, ByVal PHols As clPubHols, ByVal LHols As clPubHols, ByVal IncludeLocal As Boolean, Optional ByVal UsemGarvidex As clGarviDexSettings = Nothing) As List(Of Timesheet.PHPart)
        'This function returns the relevant PHpart periods
        'If there are none there will be a list(of PHpart) with 
        'count = 0 returned

        Dim tmpRet As List(Of Timesheet.PHPart) = New List(Of Timesheet.PHPart)

        If ForDate = Nothing Then Return tmpRet

        Dim X As clPubHols.Entry

        Dim E As Integer

        'find any PHs, LHs changes today, yesterday, tomorrow
        X = PHols.PubHolEntry(ForDate.AddDays(-1))

        Dim TempGarvidex As clGarviDexSettings
        If UsemGarvidex Is Nothing Then
            TempGarvidex = Clone(_comodFiles.GarviDex)
        Else
            TempGarvidex = Clone(UsemGarvidex)
        End If

        If Not X Is Nothing Then
            Dim tmpTemp As List(Of clPeriod) = X.rawGetDaysParts

            For E = 0 To tmpTemp.Count - 1
                If TempGarvidex.BusinessHours.Span.StartTime < tmpTemp(E).StartTime - (24 * 60) Then
                    Dim P As New Timesheet.PHPart
                    ' The one-day shift is applied before conversion, so the dates land on the
                    ' neighbouring day relative to ForDate.
                    P.StartDate = (tmpTemp(E) - 1440).StartTime.ToDate(ForDate, False)
                    P.EndDate = (tmpTemp(E) - 1440).EndTime.ToDate(ForDate, False)
                    tmpRet.Add(P)
                End If
            Next
        End If

        X = PHols.PubHolEntry(ForDate)
        If Not X Is Nothing Then
            Dim tmpTemp As List(Of clPeriod) = X.rawGetDaysParts

            For E = 0 To tmpTemp.Count - 1
                Dim P As New Timesheet.PHPart
                P.StartDate = tmpTemp(E).StartTime.ToDate(ForDate, False)
                P.EndDate = tmpTemp(E).EndTime.ToDate(ForDate, False)
                tmpRet.Add(P)
            Next
        End If

        X = PHols.PubHolEntry(ForDate.AddDays(1))
        If Not X Is Nothing Then
            Dim tmpTemp As List(Of clPeriod) = X.rawGetDaysParts

            For E = 0 To tmpTemp.Count - 1
                If TempGarvidex.BusinessHours.Span.EndTime > tmpTemp(E).StartTime + (24 * 60) Then
                    Dim P As New Timesheet.PHPart
                    P.StartDate = (tmpTemp(E) + 1440).StartTime.ToDate(ForDate, False)
                    P.EndDate = (tmpTemp(E) + 1440).EndTime.ToDate(ForDate, False)
                    tmpRet.Add(P)
                End If
            Next
        End If

        If IncludeLocal AndAlso Not LHols Is Nothing Then
            X = LHols.PubHolEntry(ForDate.AddDays(-1))
            If Not X Is Nothing Then
                Dim tmpTemp As List(Of clPeriod) = X.rawGetDaysParts

                For E = 0 To tmpTemp.Count - 1
                    If TempGarvidex.BusinessHours.Span.StartTime < tmpTemp(E).StartTime - (24 * 60) Then
                        Dim P As New Timesheet.PHPart
                        P.StartDate = (tmpTemp(E) - 1440).StartTime.ToDate(ForDate, False)
                        P.EndDate = (tmpTemp(E) - 1440).EndTime.ToDate(ForDate, False)
                        tmpRet.Add(P)
                    End If
                Next
            End If

            X = LHols.PubHolEntry(ForDate)
            If Not X Is Nothing Then
                Dim tmpTemp As List(Of clPeriod) = X.rawGetDaysParts

                For E = 0 To tmpTemp.Count - 1
                    Dim P As New Timesheet.PHPart
                    P.StartDate = tmpTemp(E).StartTime.ToDate(ForDate, False)
                    P.EndDate = tmpTemp(E).EndTime.ToDate(ForDate, False)
                    tmpRet.Add(P)
                Next
            End If

            X = LHols.PubHolEntry(ForDate.AddDays(1))
            If Not X Is Nothing Then
                Dim tmpTemp As List(Of clPeriod) = X.rawGetDaysParts

                For E = 0 To tmpTemp.Count - 1
                    If TempGarvidex.BusinessHours.Span.EndTime > tmpTemp(E).StartTime + (24 * 60) Then
                        Dim P As New Timesheet.PHPart
                        P.StartDate = (tmpTemp(E) + 1440).StartTime.ToDate(ForDate, False)
                        P.EndDate = (tmpTemp(E) + 1440).EndTime.ToDate(ForDate, False)
                        tmpRet.Add(P)
                    End If
                Next
            End If
        End If

        ' Sorting makes the order independent of the order in which the holiday lists were read.
        tmpRet.Sort(AddressOf SortPHPart)

        Return tmpRet
    End Function


    ''' <summary>
    ''' Builds two parallel lists: clSite entries for the caller, and cloned clAccess.Site entries
    ''' through outSiteList. outSiteList is always replaced with a new list, even when the caller
    ''' passes one in. The branch taken depends on whether API credentials exist.
    ''' </summary>
    Public Function GetAccessibleSites(ByVal frm As Form, Optional ByRef outSiteList As List(Of clAccess.Site) = Nothing, Optional ByVal SortWithMainSiteFirst As Boolean = False, Optional ByVal IncludePayrollBureaus As Boolean = False) As List(Of clSite)
        Dim mySiteList As List(Of clSite) = New List(Of clSite)
        outSiteList = New List(Of clAccess.Site)
        Dim SiteUsernames As List(Of String)

        Dim cServer As String = _comodFiles.AppCredentials.Server
        Dim cUsername As String = _comodFiles.AppCredentials.Username
        Dim cInstallCode As String = _comodFiles.AppCredentials.InstallCode

        If My.Application.CommandLineArgs.Count > 4 Then
            Dim ServerName As String = My.Application.CommandLineArgs.Item(0)
            Dim ServerUserName As String = My.Application.CommandLineArgs.Item(3)
            Dim ServerInstallCode As String = My.Application.CommandLineArgs.Item(4)
        End If


        ' Both APIKey and APISecret must be non-empty for this branch. In it, payroll-bureau
        ' status comes from flags on each site rather than from CheckStoreIsPayrollBureau.
        If _comodFiles.AppCredentials.APIKey <> "" AndAlso _comodFiles.AppCredentials.APISecret <> "" Then
            'New key
            SiteUsernames = New List(Of String)
            For E As Integer = 0 To _comodFiles.Access.Sites.Count - 1
                SiteUsernames.Add(_comodFiles.Access.Sites(E).Username)
            Next
            SiteUsernames.Add(_comodFiles.AppCredentials.Username)

            For E As Integer = 0 To _comodFiles.Access.Sites.Count - 1
                ' Payroll bureaus are excluded unless IncludePayrollBureaus is set. A site that
                ' passes must also be available to be listed.
                If IncludePayrollBureaus OrElse Not _comodFiles.Access.Sites(E).PureAPIIsCentralisedPayrollBureau Then
                    If _comodFiles.Access.SiteIsAvailable(_comodFiles.Access.Sites(E).Username) Then
                        outSiteList.Add(Clone(_comodFiles.Access.Sites(E)))
                        ' The clSite index is the site's position in Access.Sites. The main site
                        ' uses -1 below.
                        mySiteList.Add(New clSite(_comodFiles.Access.Sites(E).Name, E, _comodFiles.Access.Sites(E).Username))
                    End If
                End If
            Next

            ' The main site is built from AppCredentials and inserted at position 0 in both lists,
            ' so the two lists stay index-aligned.
            If _comodFiles.Access.MainSiteIsAvailable Then
                If IncludePayrollBureaus OrElse Not _comodFiles.Access.PureAPIMainSiteIsCentralisedPayrollBureau Then
                    Dim AS1 As New clAccess.Site
                    AS1.Name = _comodFiles.Access.MainSiteName
                    AS1.Username = _comodFiles.AppCredentials.Username
                    AS1.APIKey = _comodFiles.AppCredentials.APIKey
                    AS1.APISecret = _comodFiles.AppCredentials.APISecret

                    outSiteList.Insert(0, AS1)
                    mySiteList.Insert(0, New clSite(_comodFiles.Access.MainSiteName, -1, _comodFiles.AppCredentials.Username))
                End If
            End If

        Else
            'Old key
            For E As Integer = 0 To _comodFiles.Access.Sites.Count - 1
                ' CheckStoreIsPayrollBureau is told when the current site is the last sub-site
                ' through its fourth argument.
                If IncludePayrollBureaus OrElse Not CheckStoreIsPayrollBureau(frm, _comodFiles.Access.Sites(E).Name, App.RosterHelpers.DefaultSiteName, (E = _comodFiles.Access.Sites.Count - 1), False) Then
                    If _comodFiles.Access.SiteIsAvailable(_comodFiles.Access.Sites(E).Username) Then
                        outSiteList.Add(Clone(_comodFiles.Access.Sites(E)))
                        mySiteList.Add(New clSite(_comodFiles.Access.Sites(E).Name, E, _comodFiles.Access.Sites(E).Username))
                    End If
                End If
            Next
            If _comodFiles.Access.MainSiteIsAvailable Then
                ' The main site is dropped when the check marks it a bureau, or when GarviDex is
                ' centralised and this location is the bureau. IncludePayrollBureaus overrides
                ' both.
                If IncludePayrollBureaus OrElse (
                    Not CheckStoreIsPayrollBureau(frm, _comodFiles.Access.MainSiteName, App.RosterHelpers.DefaultSiteName, True, True) AndAlso
                    (Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
                    ) Then
                    Dim AS1 As New clAccess.Site
                    AS1.Name = _comodFiles.Access.MainSiteName
                    AS1.Username = _comodFiles.AppCredentials.Username
                    AS1.APIKey = _comodFiles.AppCredentials.APIKey
                    AS1.APISecret = _comodFiles.AppCredentials.APISecret

                    outSiteList.Insert(0, AS1)
                    mySiteList.Insert(0, New clSite(_comodFiles.Access.MainSiteName, -1, _comodFiles.AppCredentials.Username))
                End If
            Else
                ' Only this branch reports an unavailable main site. The API-key branch returns
                ' without it.
                StartupHelpers.StartupTasks.ShowNoMainSite(frm, True, False)
            End If
        End If

        ' Unsorted, both lists hold the main site first (when present), then sub-sites in
        ' Access.Sites order. The two lists are sorted separately, each with its own comparer.
        If SortWithMainSiteFirst Then
            mySiteList.Sort(New SiteNameComparer)
            outSiteList.Sort(New AccessSiteComparer)
        End If
        Return mySiteList
    End Function

    ''' <summary>
    ''' Matches only files in strDirectory itself whose names start with strFileName and end in
    ''' .ebc. Files whose path contains the looked-up text are kept. The rest go to the recycle bin,
    ''' showing dialogs only on errors. Directory.GetFiles throws if the directory does not exist.
    ''' </summary>
    Public Sub DeleteFiles(ByVal strDirectory As String, ByVal strFileName As String)

        Dim amsgFileArr As String()
        Dim amsgFileArrMax As Integer
        Dim amsgFileArrIndex As Integer
        Dim filename As String

        amsgFileArr = Directory.GetFiles(strDirectory, strFileName & "*.ebc")
        amsgFileArrMax = amsgFileArr.Count - 1
        For amsgFileArrIndex = 0 To amsgFileArrMax
            filename = amsgFileArr(amsgFileArrIndex)
            If Not StringContains(filename, LookupString(258022)) Then
                My.Computer.FileSystem.DeleteFile(amsgFileArr(amsgFileArrIndex), _
                                  Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            End If
        Next

    End Sub


    Public Sub LoadUsersAndSites(ByVal Form As Form)
        ' A snapshot taken before any dialog runs; it is restored at the end.
        Dim tmpAccess As Object = CloneAccess(_comodFiles.Access)

        Dim NewAccessForm As LoginDialogs2.LoginForm
        If AppSettings.ControlHelpers.CaptureInProgress Then
            NewAccessForm = New LoginDialogs.LoginForm(False, True, False)
        Else
            NewAccessForm = New LoginDialogs2.LoginForm(False, True, False)
        End If
        ShowFormDialog(NewAccessForm, Form)

        ' The API login form is shown only when the first dialog did not complete a login.
        If Not NewAccessForm._loginCompleted Then
            Dim fAPICallLogin As frmAccess_API
            If AppSettings.ControlHelpers.CaptureInProgress Then
                fAPICallLogin = New frmNewLookAccess_API
            Else
                fAPICallLogin = New frmAccess_API
            End If

            ShowFormDialog(fAPICallLogin, Form)
        End If

        ' In testing mode, the testing server is routed first, and then SetRoutingServer always
        ' runs with gsApiServer.
        If gbTestingMode Then
            BridaToAPIv2_0.RouteToTestingServer()
        End If
        BridaToAPIv2_0.SetRoutingServer(False, gsApiServer)

        ' Restores the snapshot, so changes the dialogs made to _comodFiles.Access do not last
        ' beyond this call.
        _comodFiles.Access = Clone(CType(tmpAccess, clAccess))
    End Sub

End Module
End Namespace

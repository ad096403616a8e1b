' Holds one installation's settings as a serializable object graph: a flat set of public switches
' and values, plus nested collections of sites, departments and time-sheet columns, and option
' groups for SMS, business hours, Flare and custom behaviour. The constructor creates the nested
' objects and sets starting values, so a new instance can be used without null checks on its
' lists. The helper methods scan Sites or Departments from the start and return the first match.
' When nothing matches they return -1, an empty string or the resource string src_garvidex. Every
' nested type is marked Serializable, so the whole tree can be persisted together with the outer
' object.
Option Strict On

Imports WelroDex.Cloud.Session

Namespace WelroDex
<Serializable()> Public Class clGarviDexSettings

    Public StartingWeekDayIndex As Integer
    Public FortnightlyTimesheet As Boolean
    Public FortnightlyRoster As Boolean
    Public SeparateSalesByDepartment As Boolean
    Public TABSClientID As String
    ''' <summary>
    ''' Sites is the source for GetPayGroupBatchNames, GetMainSiteNames, GetFullSiteName and
    ''' GetSiteFromFullSiteName. It starts empty, so those methods return empty lists or their
    ''' fallback values until sites are added.
    ''' </summary>
    Public Sites As clSites
    Public DepartmentOption As enmDeptOptions
    Public ShowDepartmentsSeparatelyOnTimesheet As Boolean
    ''' <summary>
    ''' Departments backs GetAllDepartmentNames and IsValidDepartment. Duplicate names can be added,
    ''' and the name lookups then only ever reach the first of them.
    ''' </summary>
    Public Departments As clDepartments

    Public InternetRosterURL As String
    Public InternetRosterIndexTitle As String
    Public SMS As clSMS

    Public CentralisedPayrollBureau As Boolean
    Public ThisLocationIsPayrollBureau As Boolean
    Public CentralisedPayrollStartDate As Date
    Public CreateTABSXML As Boolean
    Public AssignHrsToMainDept As Boolean
    Public TimesheetToEmailAddress As String
    Public PayrollFormat As enmPayrollFormat
    Public RestartSoftwareAtTime As Date
    Public MeridianLocationsToIgnore As List(Of String)
    Public OverrideMeridianRates As Boolean
    Public MapPayLevelsToMeridianPayClasses As Boolean
    Public BusinessHours As clBusHours
    Public SeparatePubHolsByArea As Boolean
    Public Areas As List(Of String)
    Public AllowAssigningStaffToMultipleStores As Boolean
    Public Flare As clFlare
    Public CreateUnreallocTS As Boolean
    Public ShowXLottoFigures As Boolean
    Public AllowEmailingClockTimesToStaff As Boolean
    Public UpdateBackToRosterOnTimesheetSubmit As Boolean
    Public EnableCostCentres As Boolean
    Public SubtractMinutesFromPrintedRoster As Integer
    Public EndOfDayByDepartment As Boolean
    Public AssumeClockOffAfterHours As Integer

    Public PutEarlyClockInAtEndOfPrevDay As Boolean
    Public EarlyClockInCutoff As clTime

    Public UsePayGroupBatches As Boolean
    Public HideRateChangesOnTS As Boolean
    Public UsePayrollDept As Boolean
    Public AllowSameNameAtDiffStore As Boolean
    Public AllowDuplicatePayrollCode As Boolean
    Public UseTaldetecAccountCodes As Boolean
    ''' <summary>
    ''' Code that reads this field directly sees the raw stored value. The SplitBreakDifferential
    ''' property instead turns a stored zero into 90.
    ''' </summary>
    Public SplitBrkDifferential As Integer
    Public PrintOtherDepts As Boolean
    Public SortEndOfDayByName As Boolean
    Public MYOBByBatch As Boolean
    Public MYOBBySite As Boolean
    Public CombinedIRoster As Boolean
    Public AllowZeroAltRates As Boolean
    Public RegLine1 As String
    Public RegLine2 As String
    Public Audit As clAudit

    Public PayrollCodeOnTSCSV As Boolean

    Public IsDemo As Boolean

    Public UsingRFID As Boolean
    Public colourCodeButtons As Boolean
    Public UseCostCentres As Boolean
    Public CostCentres As List(Of String)
    Public ForceSalesByCostCentre As Boolean

    Public EnableMobileApp As Boolean
    Public APIKey As String
    Public APISecret As String
    Public EmailPayrollWhenSubmitted As Boolean
    Public EmailsForTSNonPayroll As String
    Public EmailNonPayrollTS As Boolean
    Public LockEndOfDay As Boolean
    Public AllowUnsubmit As Boolean
    Public PrintSubSitesSeperatelty As Boolean
    Public SiteMaintainsAccruals As Boolean

    Public AllowCentralAccrualImport As Boolean
    Public ShowCoverage As Boolean
    Public PortalURL As String
    Public UsePortal As Boolean
    Public LateClockMessage As Boolean
    Public ShowRatios As Boolean
    Public UsingRalderex As Boolean
    Public AllowRosterUpdateAfterConfirmed As Boolean
    Public ShowPayrollCodeOnEndOfDay As Boolean
    Public UseOldInternetRoster As Boolean
    Public APIKey2 As String
    Public APISecret2 As String
    Public AllowFullAccessToAllSites As Boolean

    Public AllowFinalisingRosters As Boolean
    Public AllowFromOpenExtendedTypes As Boolean

    Public Custom As clCustom

    Public ReadClockTimesFromExternalLocation As Boolean
    Public ExternalClockFileUsername As String
    Public ExternalClockFileInstallCode As String
    Public Version As enmVersion
    Public SiteDoesNotUseAccruals As Boolean
    Public TESTING_MULTI_STORE_ROSTER As Boolean
    Public SRTM As Boolean
    Public UseBudgetPercLoadingIntoEODView As Boolean
    Public ShowClocktimesInRoster As Boolean
    Public ShowClockOffset As Boolean
    Public ForceTimeOffset As Boolean
    Public ForceTimeOffsetZone As enmTimeZone
    Public DisableLegacyLook As Boolean
    Public WebAppEnabled As Boolean
    Public FinishOnboardingAndSendWelcomeEmail As Boolean
    Public OpenFlareOnceOnboarded As Boolean
    Public RunningParallelPayrolls As Boolean
    Public ParallelPayrollFormat As enmPayrollFormat
    Public EnablePayroll As Boolean
    Public EnableHR As Boolean
    Public PayrollEarlyAdopter As Boolean
    Public HREarlyAdopter As Boolean
    Public Country As enmCountry


    ''' <summary>
    ''' Each list and nested settings object is created here. Fields not assigned here, such as
    ''' StartingWeekDayIndex, TABSClientID, InternetRosterURL and the API keys, keep the language
    ''' defaults of 0, False or Nothing.
    ''' </summary>
    Public Sub New()
        Sites = New clSites
        DepartmentOption = enmDeptOptions.ALLOW_SETUP_AT_SITE
        SMS = New clSMS
        Departments = New clDepartments

        PayrollCodeOnTSCSV = False
        IsDemo = False

        Audit = New clAudit

        UsingRFID = False
        CostCentres = New List(Of String)

        EnableMobileApp = False
        EmailPayrollWhenSubmitted = False
        EmailNonPayrollTS = False
        LockEndOfDay = False
        AllowUnsubmit = False

        PrintSubSitesSeperatelty = False

        SiteMaintainsAccruals = False

        AllowCentralAccrualImport = False
        ShowCoverage = False

        ' PortalURL starts from the same resource string that GetFullSiteName and
        ' GetSiteFromFullSiteName return as their fallback.
        PortalURL = My.Resources.src_garvidex
        UsePortal = False
        LateClockMessage = False

        ShowRatios = False

        UsingRalderex = False
        AllowRosterUpdateAfterConfirmed = False
        ShowPayrollCodeOnEndOfDay = False
        UseOldInternetRoster = False
        AllowFullAccessToAllSites = False
        AllowFinalisingRosters = False
        AllowFromOpenExtendedTypes = False

        Areas = New List(Of String)
        ' The clBusHours constructor builds its own clPeriod and clTime from these arguments
        ' instead of keeping the references passed in, so these temporaries are not shared with
        ' the settings.
        BusinessHours = New clBusHours(New clPeriod(5, 0, 23, 0), 15, New clTime(0, 0))
        MeridianLocationsToIgnore = New List(Of String)

        Flare = New clFlare
        CreateUnreallocTS = False
        EarlyClockInCutoff = New clTime(2, 0)
        UseTaldetecAccountCodes = False
        ' This 90 matches the value the SplitBreakDifferential getter substitutes for zero, so a
        ' new object and a read of a zero field give the same number.
        SplitBrkDifferential = 90
        AllowZeroAltRates = False
        ReadClockTimesFromExternalLocation = False
        ExternalClockFileUsername = ""
        ExternalClockFileInstallCode = ""
        Version = enmVersion.NORMAL
        SiteDoesNotUseAccruals = False
        TESTING_MULTI_STORE_ROSTER = False
        SRTM = False

        Custom = New clCustom

        UseBudgetPercLoadingIntoEODView = False
        ShowClocktimesInRoster = False
        ShowClockOffset = False
        ForceTimeOffset = False
        ForceTimeOffsetZone = enmTimeZone.SA

        DisableLegacyLook = False
        ' WebAppEnabled and FinishOnboardingAndSendWelcomeEmail are the only Boolean options this
        ' constructor starts as True.
        WebAppEnabled = True
        FinishOnboardingAndSendWelcomeEmail = True
        OpenFlareOnceOnboarded = False
        RunningParallelPayrolls = False
        EnablePayroll = False
        EnableHR = False
        PayrollEarlyAdopter = False
        HREarlyAdopter = False
        Country = enmCountry.AU

    End Sub

    ''' <summary>
    ''' Returns each distinct, non-empty PayGroupBatch in the order the sites are first seen. For
    ''' example, sites with batches "A", "", "B", "A" give {"A", "B"}. A Nothing batch is skipped as
    ''' well, because VB string comparison treats Nothing as equal to "".
    ''' </summary>
    Public Function GetPayGroupBatchNames() As List(Of String)

        ' Assigning to the function name makes that list the return value, which is returned when
        ' the loop ends. Contains scans the list each time, so the cost grows with the number of
        ' distinct batches.
        GetPayGroupBatchNames = New List(Of String)
        For i As Integer = 0 To Sites.Count - 1
            If Sites.Item(i).PayGroupBatch <> "" Then
                If GetPayGroupBatchNames.Contains(Sites.Item(i).PayGroupBatch) = False Then
                    GetPayGroupBatchNames.Add(Sites.Item(i).PayGroupBatch)
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Keeps only sites whose SeparatePayrollForMainSite is empty or Nothing, listing their
    ''' SiteName once each in site order. A site that names anything in that field is left out.
    ''' </summary>
    Public Function GetMainSiteNames() As List(Of String)

        GetMainSiteNames = New List(Of String)
        For i As Integer = 0 To Sites.Count - 1
            If Sites.Item(i).SeparatePayrollForMainSite = "" Then
                If GetMainSiteNames.Contains(Sites.Item(i).SiteName) = False Then
                    GetMainSiteNames.Add(Sites.Item(i).SiteName)
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Reading this property changes the object. A stored zero is replaced with 90 on the first
    ''' read, so zero can never survive a save that follows a read. Any other value, including a
    ''' negative one, is returned as it is. The constructor also sets 90, so zero only appears if it
    ''' is assigned directly to SplitBrkDifferential.
    ''' </summary>
    ''' <summary>
    ''' The site name that stands for the central payroll bureau itself, which the server knows by
    ''' the session's username; no real site is named so.
    ''' </summary>
    Public Const CENTRAL_PAYROLL_BUREAU_FAKE_SITE_NAME As String = "*CENTRAL PAYROLL BUREAU*"

    ''' <summary>The long date format of the user's language, for dates written into messages.</summary>
    Public ReadOnly Property Format_DateLanguage As String
        Get
            ' The culture is read on every call, so the pattern follows the current thread's
            ' culture and changes if that culture changes.
            Return Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern
        End Get
    End Property

    Public ReadOnly Property SplitBreakDifferential As Integer
        Get
            If SplitBrkDifferential = 0 Then
                SplitBrkDifferential = 90
            End If
            Return SplitBrkDifferential
        End Get
    End Property

    ''' <summary>
    ''' Copies every department name in list order, keeping duplicates and Nothing names. The site
    ''' helpers above filter their results; this one does not.
    ''' </summary>
    Public Function GetAllDepartmentNames() As List(Of String)

        GetAllDepartmentNames = New List(Of String)
        For i As Integer = 0 To Departments.Count - 1
            GetAllDepartmentNames.Add(Departments(i).Name)
        Next

    End Function

    Public Function IsValidDepartment(ByVal Department As String) As Boolean

        'RETURNS WHETHER GIVEN DEPARTMENT NAME IS VALID
        For i As Integer = 0 To Departments.Count - 1
            ' A match needs an exact equality with at least one department's Name. An empty
            ' Departments list always gives False, and a Nothing argument matches a department
            ' whose Name is "".
            If Departments(i).Name = Department Then
                Return True
            End If
        Next

        Return False

    End Function

    Public Function GetFullSiteName(ByVal FromSiteName As String) As String

        Dim Index As Integer

        ' This calls clSites.IndexOf(String), which compares SiteName, not the List(Of clSite)
        ' method that compares items. It returns -1 when no site has that name.
        Index = Sites.IndexOf(FromSiteName)
        If Index = -1 Then
            'IF CAN'T FIND THEN MUST BE SETTING UP FOR A NEW SITE 
            'AND HENCE BECAUSE ALL NEW SITES HAVE E-ROSTER 
            'THEN WANT ALL EROSTERS IN XML
            'PUT ALL IN XML ANYWAY AS CREATING EVEN WHEN NOT EROSTERED
            If Sites.Count > 0 Then
                ' Example: with sites A ("Alpha") and B ("Beta"), an input of "C" returns "Alpha".
                ' The caller gets no sign that this is a fallback rather than a match.
                Return Sites(0).FullSiteName
            Else
                ' The empty-list case returns the resource string, the same value PortalURL starts
                ' with.
                Return My.Resources.src_garvidex
            End If
        Else
            Return Sites(Index).FullSiteName
        End If

    End Function

    ''' <summary>
    ''' Reverses GetFullSiteName by finding the first site whose FullSiteName matches and returning
    ''' its short SiteName. When nothing matches, the flag picks between the resource string (True)
    ''' and "" (False).
    ''' </summary>
    Public Function GetSiteFromFullSiteName(ByVal FullSiteName As String, ByVal ReturnStringIfNotExist As Boolean) As String

        Dim Index As Integer

        Index = Sites.IndexOfFullSiteName(FullSiteName)
        If Index = -1 Then
            ' IIf evaluates both branches and returns Object, hence the CStr. Both branches here
            ' are plain values, so evaluating both has no side effects.
            Return CStr(IIf(ReturnStringIfNotExist = True, My.Resources.src_garvidex, ""))
        Else
            Return Sites.Item(Index).SiteName
        End If

    End Function

    ''' <summary>
    ''' An extra group of switches serialized with the outer settings. Its constructor sets every
    ''' Boolean False except SnapPaidToClockTimes, and sets both extended lengths to 14.
    ''' </summary>
    <Serializable()> Public Class clCustom
        Public PrintRosterBreaks As Boolean
        Public PromptAtClockOutForRoleOrDept As Boolean
        Public IncludeTSRolesForLinking As Boolean
        Public IncludeTSRolesForClocking As Boolean
        Public AllowDeptandRoleClockon As Boolean
        Public SnapPaidToClockTimes As Boolean
        Public ApplyAutoBreakOnPortalLeave As Boolean
        Public CentralImportProvidesDefaultEmailAddress As Boolean
        Public CentralImportProvidesDefaultMobileNumber As Boolean
        Public UseDeptImages As Boolean
        Public UseSurveyAtClockPoint As Boolean
        Public NoPromptForClockOnRoleOnDesktop As Boolean
        Public ExcludeMobileClockTimes As Boolean
        Public SuppressNoShiftWhenEmailingRoster As Boolean
        Public AllowMedicalOpenExtendedTypes As Boolean
        Public UsingSimpleSalon As Boolean
        Public UsingExtendedDeptLength As Boolean
        Public ExtendedDeptLength As Integer
        Public UsingExtendedRoleLength As Boolean
        Public ExtendedRoleLength As Integer
        Public SiteUnderCentralCanCreateStaff As Boolean
        Public EnableFinalisingAllTimesheets As Boolean
        Public UsesOptAllow As Boolean
        Public CentralMaintainQualifications As Boolean
        Public UserDepartmentRestrictionOnStaff As Boolean
        Public ShowContractedHours As Boolean
        Public singleDaySMSPublishing As Boolean
        Public ShowRosterRoleInClocking As Boolean
        Public DisableAutoPays As Boolean
        Public EnableFlareHRBulkStaffImport As Boolean
        Public DisableDefaultJobCosting As Boolean
        Public OverrideBaseHourlyInXero As Boolean
        Public Sub New()
            PrintRosterBreaks = False
            PromptAtClockOutForRoleOrDept = False
            IncludeTSRolesForLinking = False
            IncludeTSRolesForClocking = False
            AllowDeptandRoleClockon = False
            SnapPaidToClockTimes = True
            ApplyAutoBreakOnPortalLeave = False
            CentralImportProvidesDefaultEmailAddress = False
            CentralImportProvidesDefaultMobileNumber = False
            UseDeptImages = False
            UseSurveyAtClockPoint = False
            NoPromptForClockOnRoleOnDesktop = False
            ExcludeMobileClockTimes = False
            SuppressNoShiftWhenEmailingRoster = False
            AllowMedicalOpenExtendedTypes = False
            UsingSimpleSalon = False
            UsingExtendedDeptLength = False
            ExtendedDeptLength = 14
            UsingExtendedRoleLength = False
            ExtendedRoleLength = 14
            SiteUnderCentralCanCreateStaff = False
            EnableFinalisingAllTimesheets = False
            UsesOptAllow = False
            CentralMaintainQualifications = False
            UserDepartmentRestrictionOnStaff = False
            ShowContractedHours = False
            singleDaySMSPublishing = False
            ShowRosterRoleInClocking = False
            DisableAutoPays = False
            EnableFlareHRBulkStaffImport = False
            DisableDefaultJobCosting = False
            OverrideBaseHourlyInXero = False
        End Sub
    End Class

    ''' <summary>
    ''' Lookup methods here return the index of the first match or -1. Add does not check for
    ''' duplicates, so a later entry with the same name or job cannot be reached through these
    ''' lookups.
    ''' </summary>
    <Serializable()> Public Class clDepartments
        Inherits Generic.List(Of clDepartment)

        ''' <summary>
        ''' Returns the new item so the caller can fill the remaining fields. LinkedRoles (empty),
        ''' Image64bit, the GPS fields and MaxHours are left at their defaults. Duplicate names are
        ''' not rejected.
        ''' </summary>
        Public Overloads Function Add(ByVal Name As String, ByVal MYOBJob As String, ByVal ParallelMYOBJob As String, ByVal Ratio As Integer) As clDepartment

            ' The returned item is the same object stored in the list, so fields the caller sets
            ' on it afterwards show up in the collection.
            Dim NewItem As New clDepartment
            NewItem.Name = Name
            NewItem.MYOBJob = MYOBJob
            NewItem.ParallelMYOBJob = ParallelMYOBJob
            NewItem.Ratio = Ratio
            MyBase.Add(NewItem)

            Return NewItem

        End Function

        ''' <summary>
        ''' Adds a department that is already filled in.
        ''' </summary>
        Public Overloads Sub Add(ByVal Item As clDepartment)
            MyBase.Add(Item)
        End Sub

        ''' <summary>
        ''' IndexOf is declared without Overloads, so, through a clDepartments reference, this
        ''' by-name version shadows the List(Of clDepartment).IndexOf overloads.
        ''' </summary>
        Public Function IndexOf(ByVal Name As String) As Integer

            Dim MaxIndex As Integer

            ' On an empty list MaxIndex is -1, so the loop never runs and -1 is returned.
            MaxIndex = MyBase.Count - 1

            For i As Integer = 0 To MaxIndex

                If MyBase.Item(i).Name = Name Then
                    Return i
                End If

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Matches the department's MYOBJob code exactly and returns the first hit. A Nothing Job
        ''' matches a department whose MYOBJob is "".
        ''' </summary>
        Public Function IndexOfMYOBJob(ByVal Job As String) As Integer

            Dim MaxIndex As Integer

            MaxIndex = MyBase.Count - 1

            For i As Integer = 0 To MaxIndex

                If MyBase.Item(i).MYOBJob = Job Then
                    Return i
                End If

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Same search as IndexOfMYOBJob but over ParallelMYOBJob. Me.Count and MyBase.Count are
        ''' the same value here because Count is not overridden.
        ''' </summary>
        Public Function IndexOfParallelMYOBJob(ByVal Job As String) As Integer

            Dim MaxIndex As Integer

            MaxIndex = Me.Count - 1

            For i As Integer = 0 To MaxIndex

                If MyBase.Item(i).ParallelMYOBJob = Job Then
                    Return i
                End If

            Next

            Return -1

        End Function

    End Class

    <Serializable()> Public Class clDepartment
        Public Name As String
        Public MYOBJob As String
        Public ParallelMYOBJob As String
        Public Ratio As Integer
        ''' <summary>
        ''' The initializer runs for every new clDepartment, including those built by
        ''' clDepartments.Add, so LinkedRoles is never Nothing after construction.
        ''' </summary>
        Public LinkedRoles As New List(Of String)

        Public Image64bit As String
        Public GPSx As String
        Public GPSy As String
        Public MaxHours As Single
    End Class

    ''' <summary>
    ''' The empty constructor leaves every field at its default: Nothing strings, Enabled False, and
    ''' the zero value of enmSMSReplyOption.
    ''' </summary>
    <Serializable()> Public Class clSMS
        Public ReplyOption As enmSMSReplyOption
        Public MyEmail As String
        Public MyMobile As String
        Public Enabled As Boolean
        Public Username As String
        Public Password As String
        Public APIKey As String

        Public Sub New()
        End Sub

    End Class

    <Serializable()> Public Class clTSCols
        Inherits Generic.List(Of clTSCol)

        ''' <summary>
        ''' Add is declared without Overloads, so, through a clTSCols reference, it shadows
        ''' List.Add(clTSCol). Items are always built from these three values.
        ''' </summary>
        Public Sub Add(ByVal Name As String, ByVal IsDeduction As Boolean, ByVal TABSCode As String)

            Dim NewTSCol As New clTSCol

            NewTSCol.Name = Name
            NewTSCol.IsDeduction = IsDeduction
            NewTSCol.TABSCode = TABSCode
            MyBase.Add(NewTSCol)

        End Sub

    End Class

    <Serializable()> Public Class clTSCol
        Public Name As String
        Public IsDeduction As Boolean
        Public TABSCode As String
    End Class

    <Serializable()> Public Class clSites
        Inherits Generic.List(Of clSite)

        ''' <summary>
        ''' Returns the first site whose short SiteName matches, or -1. GetFullSiteName relies on
        ''' this overload.
        ''' </summary>
        Public Function IndexOf(ByVal SiteName As String) As Integer

            Dim MaxIndex As Integer

            MaxIndex = MyBase.Count - 1

            For i As Integer = 0 To MaxIndex

                If MyBase.Item(i).SiteName = SiteName Then
                    Return i
                End If

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Returns the first site whose FullSiteName matches, or -1. GetSiteFromFullSiteName relies
        ''' on this lookup.
        ''' </summary>
        Public Function IndexOfFullSiteName(ByVal FullSiteName As String) As Integer

            Dim MaxIndex As Integer

            MaxIndex = MyBase.Count - 1

            For i As Integer = 0 To MaxIndex

                If MyBase.Item(i).FullSiteName = FullSiteName Then
                    Return i
                End If

            Next

            Return -1

        End Function

        ''' <summary>
        ''' Sorts in place by FullSiteName. Any index obtained from IndexOf or IndexOfFullSiteName
        ''' before the sort may point at a different site afterwards.
        ''' </summary>
        Public Overloads Sub Sort()

            MyBase.Sort(New RowSorter)

        End Sub

        <Serializable()> Private Class RowSorter
            Implements IComparer(Of clSite)

            Public Function Compare(ByVal x As clSite, ByVal y As clSite) As Integer Implements IComparer(Of clSite).Compare

                ' String.Compare with two arguments is case-sensitive and uses the current
                ' culture. A Nothing FullSiteName sorts before any other name.
                Return String.Compare(x.FullSiteName, y.FullSiteName)

            End Function

        End Class

    End Class

    <Serializable()> Public Class clSite
        Public SiteName As String
        Public FullSiteName As String
        Public TABSLocationID As String
        Public MaintainWageRates As Boolean
        Public ProcessOnAlternateFortnights As Boolean
        Public ProcessWeekly As Boolean
        Public Server As String
        Public Password As String
        Public Area As String
        Public PayGroupBatch As String
        Public SeparatePayrollForMainSite As String
        Public OverrideStartingWeekDayIndexPlusOne As Integer
        Public UseACTAtek As Boolean

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Lists and combo boxes that display sites through ToString show the full name, not
        ''' SiteName.
        ''' </summary>
        Public Overrides Function ToString() As String

            Return FullSiteName

        End Function

    End Class

    <Serializable()> Public Class clBusHours
        Public Span As clPeriod
        Public BlockLength As Byte
        Public ClockBeforeThisTimeIsClockOff As clTime
        'Because sometimes central shift might be shown as part of rostering day (eg store is clocking them in)



        'span = begin and end dates of business
        'blocklength = length of time on rstd screen measured in mins
        'ClockBeforeThisTimeIsClockOff = eg if clockin less than xx mins from clock off of midnight shift, then previous day clockin

        Public Sub New()
            ' Only the clock-off cutoff is created here. Span stays Nothing and BlockLength stays
            ' 0 until they are assigned.
            ClockBeforeThisTimeIsClockOff = New clTime(0, 0)

        End Sub

        Public Sub New(ByVal Span As clPeriod, ByVal BlockLength As Byte, ByVal ClockBeforeThistimeIsClockOff As clTime)

            ' New clPeriod and clTime objects are built from the arguments, so later changes the
            ' caller makes to the objects passed in do not alter these business hours.
            Me.Span = New clPeriod(Span)
            Me.BlockLength = BlockLength
            Me.ClockBeforeThisTimeIsClockOff = New clTime(ClockBeforeThistimeIsClockOff)

        End Sub

    End Class

    ''' <summary>
    ''' There is no constructor, so a new clFlare has Nothing strings and WebHookComplete False
    ''' until they are set.
    ''' </summary>
    <Serializable()> Public Class clFlare
        Public AccountId As String
        Public APIKey As String
        Public WebHookSubscriptionId As String
        Public WebHookComplete As Boolean


    End Class


End Class
End Namespace

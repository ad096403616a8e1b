' Holds one site's configuration as a serializable object graph. clSiteSettings carries flat
' switches plus nested objects for breaks, rotating rosters, leave templates, allowances, clock-on
' behaviour and portal options, and its constructor sets the defaults a new site starts with. The
' nested clAllowances list adds lookups by name, job code or parallel job code that prefer active
' entries and fall back to inactive ones. Callers read and write the public fields directly; only
' AutoAdjustMinutes guards its value on the way out.
Option Explicit On
Option Strict On
Imports System.Xml.Serialization

Namespace WelroDex
<Serializable()> Public Class clSiteSettings
    ''' <summary>
    ''' Backing store for AutoAdjustMinutes. Because it is public, callers and serializers can set
    ''' it directly, and the zero guard only applies when the value is read through the property.
    ''' </summary>
    Public rawAutoAdjustMinutes As Integer

    Public Property AutoAdjustMinutes() As Integer
        Get
            ' Zero is treated as unset and read back as 1, so a caller never gets a zero interval.
            ' For example, a stored 0 reads as 1 and a stored 15 reads as 15. Negative values pass
            ' through unchanged.
            If rawAutoAdjustMinutes = 0 Then
                Return 1
            Else
                Return rawAutoAdjustMinutes
            End If
        End Get
        Set(ByVal value As Integer)
            ' Stores the value as given, including 0. The next read of a stored 0 then yields 1.
            rawAutoAdjustMinutes = value
        End Set
    End Property
    Public StartDateOfFirstTimesheet As Date
    Public Breaks As clBreaks
    Public SetupComplete As Boolean
    Public SiteLevelSalesByDepartment As Boolean
    Public RotatingRosters As clRotating
    Public LeaveTemplate As clRotating

    Public ShowSales As Boolean
    Public WagePercentTolerance As Single
    Public HighlightAboveWageTolerance As Boolean
    Public Allowances As clAllowances
    Public NotInitialised As Boolean
    Public InternetRosterUsername As String
    Public InternetRosterPassword As String
    Public InternetRosterNumberOfWeeksToPost As Integer
    Public EnableClockNotes As Boolean
    Public SnapPaid As Boolean
    Public SecondsForClockNotes As Integer 'If we prompt staff to add clocking notes - it will go away in X seconds
    Public DisableShowingStaffFromFilter As Boolean 'When the mobile app is searching for staff - ignore those with the filter set
    Public UseSales As Boolean 'Login to the site will fail if this is false (used to have Roster/Timesheet - legacy)
    Public CentralRoleControl As Boolean 'Centrally control staff member role list
    Public OnlyShowWorkedHours As Boolean 'Hides rostered shift times if we are not working on a roster

    'Mobile proximity information
    Public EnableMobileClockProximityCheck As Boolean
    Public ProximitySiteGPSx As String
    Public ProximitySiteGPSy As String
    Public ProximityType As enmProximityType
    Public MobileClockProximityMeters As Integer 'Must clock on within X meters of the site

    Public UseLinkedRoles As Boolean
    Public PromptForRoleAtClockon As Boolean 'If roles are linked - prompt for role at clockon
    Public PromptForDeptAtClockon As Boolean 'If this is roster site - prompt for dept at clockon
    Public ClockRoleDeptMandatory As Boolean 'Disable the Play arrow until dept/role is selected?

    'Merge 2021
    Public EndOfDayActions As enUMEndofDayActionsFromClockon
    Public AllowDeptFilteringInTime As Boolean
    Public TCP As clTCP
    'Merge 2025
    Public StaffOnboardingEnabled As Boolean
    Public CentralControlOnboarding As Boolean
    Public OnboardingEmails As List(Of String)
    Public UseCombinedLeaveForm As Boolean
    Public UseRoleLinkingAtClock As Boolean
    Public CheckUnassignedShift As Boolean
    Public TSNotesByDept As Boolean
    Public AllowImportingClockTimes As Boolean
    Public AllowImportingLeave As Boolean

    'Distibute For 4.0
    Public OptAllow As List(Of clOptAllowance)

    'Distibute for 4.1
    Public Portal As clSitePortalSettings
    Public EnableMobileClockingByDefault As Boolean

    Public BusinessName As String
    Sub New()
        ' New settings start at 15. The getter's fallback of 1 only appears if the stored value
        ' later becomes 0.
        rawAutoAdjustMinutes = 15
        Breaks = New clBreaks
        ShowSales = True
        LeaveTemplate = New clRotating
        RotatingRosters = New clRotating
        Allowances = New clAllowances

        ' Fresh instances start flagged as not initialised, and nothing in this file clears the
        ' flag.
        NotInitialised = True
        EnableClockNotes = False
        SnapPaid = False
        SecondsForClockNotes = 3
        DisableShowingStaffFromFilter = False
        UseSales = True
        CentralRoleControl = False
        OnlyShowWorkedHours = False
        EnableMobileClockProximityCheck = False

        ' Blank coordinates and a distance of 0 go together with the proximity check being
        ' disabled.
        ProximitySiteGPSx = ""
        ProximitySiteGPSy = ""
        ProximityType = enmProximityType.SITE
        MobileClockProximityMeters = 0
        UseLinkedRoles = False
        PromptForRoleAtClockon = False
        PromptForDeptAtClockon = False
        ClockRoleDeptMandatory = False

        EndOfDayActions = enUMEndofDayActionsFromClockon.NO_ACTION
        AllowDeptFilteringInTime = False
        TCP = New clTCP
        ' Onboarding defaults to on, unlike most of the other switches set here, which default to
        ' off.
        StaffOnboardingEnabled = True
        CentralControlOnboarding = False
        OnboardingEmails = New List(Of String)
        UseCombinedLeaveForm = False
        UseRoleLinkingAtClock = False
        CheckUnassignedShift = False
        TSNotesByDept = False
        AllowImportingClockTimes = False
        AllowImportingLeave = False
        ' OptAllow starts as Nothing rather than an empty list, unlike OnboardingEmails. Code that
        ' iterates it must first check for Nothing.
        OptAllow = Nothing

        Portal = New clSitePortalSettings
        BusinessName = ""
    End Sub

#Region "Classes"

    ''' <summary>
    ''' Has no constructor, so DefaultPays starts as Nothing, ShowYesterdaysEODBefore holds the
    ''' default Date, LateMinutes is 0 and both flags are False.
    ''' </summary>
    <Serializable()> Public Class clTCP
        Public ShowYesterdaysEOD As Boolean
        Public ShowYesterdaysEODBefore As Date
        Public DefaultPays As clDefaultPay
        Public ShowWhenLate As Boolean
        Public LateMinutes As Integer
    End Class

    <Serializable()> Public Class clDefaultPay
        Public DefaultMethod As enmDefaultMethod
        Public ClockInTolerance As Integer
        Public ClockOutTolerance As Integer
        Public UseBreakTolerance As Boolean
        Public BreakTolerance As Integer
        Public ClockInEarlyTolerance As Integer
        Public ClockOutLateTolerance As Integer
        ''' <summary>
        ''' A new instance pays by roster with zero clock-in and clock-out tolerance and 15 for the
        ''' early and late tolerances. Break tolerance is left off at 0.
        ''' </summary>
        Public Sub New()
            DefaultMethod = enmDefaultMethod.PAY_BY_ROSTER
            ClockInTolerance = 0
            ClockOutTolerance = 0
            ClockInEarlyTolerance = 15
            ClockOutLateTolerance = 15
        End Sub

    End Class

    ''' <summary>
    ''' Shared shape for both RotatingRosters and LeaveTemplate. Its fields keep their type defaults
    ''' until a caller sets them.
    ''' </summary>
    <Serializable()> Public Class clRotating
        Public Use As Boolean
        Public WeekCount As Integer
        Public StartDate As Date
    End Class
    ''' <summary>
    ''' Fields keep their type defaults, so a new site has breaks off with zero minutes.
    ''' </summary>
    <Serializable()> Public Class clBreaks
        Public Use As Boolean
        Public InsertMinutes As Integer
        Public InsertWhenLongerThan As Integer
    End Class

    <Serializable()> Public Class clAllowances
        Inherits List(Of clAllowance)

        ''' <summary>
        ''' Takes GPSx, GPSy and Inactive in a different order from the clAllowance constructor and
        ''' reorders them when passing them on. It does not check for duplicates and returns the new
        ''' item so the caller can keep changing it.
        ''' </summary>
        Public Overloads Function Add(ByVal Name As String, ByVal DoesNotFlowToEndOfDay As Boolean, ByVal JobCode As String, ByVal ParallelJobCode As String, ByVal GPSx As String, ByVal GPSy As String, ByVal Inactive As Boolean) As clAllowance
            Dim tmpAllowance As New clAllowance(Name, DoesNotFlowToEndOfDay, JobCode, ParallelJobCode, Inactive, GPSx, GPSy)
            MyBase.Add(tmpAllowance)
            Return tmpAllowance
        End Function

        ''' <summary>
        ''' Uses two passes. The first returns the first active entry whose name matches, and only
        ''' if none is active does the second return the first match regardless of Inactive. For
        ''' example, [A inactive, A active] gives 1, [A inactive] gives 0, and no match gives -1.
        ''' </summary>
        Public Function IndexOf(ByVal AllowanceName As String) As Integer
            Dim Count As Integer = Me.Count - 1
            For i As Integer = 0 To Count
                If Me.Item(i).Name = AllowanceName Then
                    If Me.Item(i).Inactive Then Continue For
                    Return i
                End If
            Next
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).Name = AllowanceName Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Applies the same active-first, then any-match rule to JobCode, returning -1 when nothing
        ''' matches.
        ''' </summary>
        Function IndexOfJob(ByVal Job As String) As Integer
            Dim Count As Integer = Me.Count - 1
            For x As Integer = 0 To Count
                If Me.Item(x).JobCode = Job Then
                    If Me.Item(x).Inactive Then Continue For
                    Return x
                End If
            Next
            For x As Integer = 0 To Me.Count - 1
                If Me.Item(x).JobCode = Job Then Return x
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Applies the same active-first, then any-match rule to ParallelJobCode, returning -1 when
        ''' nothing matches.
        ''' </summary>
        Function IndexOfParallelJob(ByVal Job As String) As Integer
            Dim Count As Integer = Me.Count - 1
            For x As Integer = 0 To Count
                If Me.Item(x).ParallelJobCode = Job Then
                    If Me.Item(x).Inactive Then Continue For
                    Return x
                End If
            Next
            For x As Integer = 0 To Me.Count - 1
                If Me.Item(x).ParallelJobCode = Job Then Return x
            Next
            Return -1
        End Function

    End Class

    <Serializable()> Public Class clAllowance
        Public Name As String
        Public DoesNotFlowToEndOfDay As Boolean
        Public JobCode As String
        Public ParallelJobCode As String
        Public Inactive As Boolean
        Public GPSx As String
        Public GPSy As String

        ''' <summary>
        ''' Sets every string to empty rather than Nothing and every flag to False. The public
        ''' constructor chains through it first.
        ''' </summary>
        Protected Sub New()
            Name = ""
            DoesNotFlowToEndOfDay = False
            JobCode = ""
            ParallelJobCode = ""
            Inactive = False
            GPSx = ""
            GPSy = ""
        End Sub

        Public Sub New(ByVal AllowanceName As String, ByVal DoesNotFlowToEndOfDay As Boolean, ByVal JobCode As String, ByVal ParallelJobCode As String, ByVal Inactive As Boolean, ByVal GPSx As String, ByVal GPSy As String)
            ' Calls Me.New first so the defaults are in place, then overwrites every field.
            ' Passing Nothing for a string argument therefore still stores Nothing.
            Me.New()
            Name = AllowanceName
            Me.DoesNotFlowToEndOfDay = DoesNotFlowToEndOfDay
            Me.JobCode = JobCode
            Me.ParallelJobCode = ParallelJobCode
            Me.Inactive = Inactive
            Me.GPSx = GPSx
            Me.GPSy = GPSy
        End Sub

    End Class

    ''' <summary>
    ''' The constructor creates LateClkAlert, so a new instance never starts with it as Nothing.
    ''' Late alerts to employees are off and leave-template comparison is off.
    ''' </summary>
    <Serializable()> Public Class clSitePortalSettings
        'Merged 2023
        Public CompareLveTplOnFirstPub As Boolean

        'Distributed (Alert frequency if late)
        Public LateClkAlert As clLateClockSettings

        Public Sub New()
            CompareLveTplOnFirstPub = False
            LateClkAlert = New clLateClockSettings
        End Sub

    End Class

    <Serializable()> Public Class clLateClockSettings
        'Distributed
        Public PNtoEmp As Boolean

        Public Sub New()
            PNtoEmp = False
        End Sub
    End Class

#End Region
#Region "Enums"
    ''' <summary>
    ''' Flags values are 0, 1 and 2, so a combined value of 3 is possible but has no member of its
    ''' own. The XmlEnum attributes fix the text written for each member in XML.
    ''' </summary>
    <Serializable(), Flags()> Public Enum enUMEndofDayActionsFromClockon As Integer
        <XmlEnum("NO_ACTION")> NO_ACTION = 0
        <XmlEnum("FILL_ONLY_WITHIN_CLOCK_INTERVAL")> FILL_ONLY_WITHIN_CLOCK_INTERVAL = 1
        <XmlEnum("REPLACE_WITH_CLOSEST_CLOCK_INTERVAL")> REPLACE_WITH_CLOSEST_CLOCK_INTERVAL = 2
    End Enum
#End Region
End Class
End Namespace

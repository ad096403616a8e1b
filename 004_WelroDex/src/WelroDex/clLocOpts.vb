' Holds one location's options as public fields with defaults, grouped into nested serializable
' classes for roster, time clock, award, web app, control and printing settings. Every nested
' class is marked Serializable, so the whole object graph can be persisted and reloaded as one
' unit. Field initializers and the `New` instances at the end give a fresh object its defaults.
' The two helper functions read `Time.ExternalDeviceList` to find a scanner by IP and to count
' enabled scanners, so they rely on `Time` and that list being non-null.
Imports System.Drawing
Namespace WelroDex
<System.Serializable()>
Public Class clLocOpts
    Public MYOBUser As String
    Public LastInsertIntoShiftMinutes As Integer
    Public LastUsername As String
    Public ShowSurnameLast As Boolean = True
    ''' <summary>Whether the roster shows the staff-per-hour row, whose label then follows the ratio box.</summary>
    Public ShowStaffPerHour As Boolean = True
    Public SortTimesheetsbyFirst As Boolean = False
    ''' <summary>
    ''' The constructor's arguments are left, right, top and bottom in that order, so a new instance
    ''' starts with 0.5 on all four margins.
    ''' </summary>
    Public Printing As New clPrinting(0.5, 0.5, 0.5, 0.5)
    Public MyEmailAddress As String
    Public LastPayrunNumber As Integer
    ''' <summary>
    ''' Defaults to 30 on a new instance, while `LastInsertIntoShiftMinutes` and the
    ''' clock-comparison tolerance start at 0.
    ''' </summary>
    Public MinShiftMinutes As Integer = 30
    Public ClockComparisonToleranceMins As Integer
    Public ClockComparisonHideNoClock As Boolean
    Public showEmptyColumnsOnBreakdowns As Boolean = False
    Public viewTimesheetPoint As RectangleF
    Public submitTimesheetPoint As RectangleF
    Public ForceTSAutoAuth As Boolean = False
    ''' <summary>
    ''' Both names on this line are String and start as Nothing.
    ''' </summary>
    Public TSAutoAuthUsername, TSAutoAuthPassword As String
    Public RalderexServerName As String = ""
    Public RalderexStoreCode As String = "139650"
    Public UsingRalderex As Boolean = False
    Public RalderexSettingsMoved As Boolean = False
    Public SalesType As enmSalesType = enmSalesType.RALDEREX
    Public ProcessSalesOnThisPC As Boolean = False
    ''' <summary>
    ''' Created here so code can reach `Control` and `APILogins` on a new instance without a null
    ''' check.
    ''' </summary>
    Public Control As New clControlSettings()
    Public APILogins As New List(Of clAPILoginEntry)

    Public StorePayrollCredentialsGlobally As Boolean = True
    Public LocalPayrollUserID As String = ""
    Public LocalPayrollPassword As String = ""
    Public LocalPayrollMyMYOBEmail As String = ""
    Public LocalPayrollMyMYOBPassword As String = ""

    <System.Serializable()>
    Public Class clAPILoginEntry
        Public Email As String
        Public DisplayName As String
    End Class
    Public LocationName As String = ""
    <System.Serializable()>
    Public Class clControlSettings
        Public MeridianContractorsPath As String
        Public LastSelectedExportDirectory As String
        Public LastAwardTesterSiteName As String
        Public LastSiteStaffMemberWasCreatedIn As String
        Public LastSelectedMeridianDir As String
        Public LastSelectedPayrollDir As String
        Public LastSelectedStore As String
        ''' <summary>
        ''' Starts as an empty list, not Nothing, so import code can add to it straight away.
        ''' </summary>
        Public StaffImportCols As New List(Of Integer)
        Public MatchImportsByPayrollCode As Boolean
        Public ImportFormat As String = ""
        Public UpdateExistingOnImport As Boolean
        Public PrintByPayrollCode As Boolean
        Public ReverseAvailability As Boolean
        Public TSOutputPath As String
        Public HideEmptyTSCols As Boolean
    End Class

    <System.Serializable()>
    Public Class clRosterSettings
        Public LastSelectedDepartments As List(Of String)
        Public AllDepartmentsSelected As Boolean
        Public LastSelectedExportDirectory As String
        Public LastSelectedDoNotCopyNames As Boolean
        Public LastSelectedViewtimesheetOnBudget As Boolean
        Public LastSelectedViewtimesOnHoursTab As Boolean
        Public LastSelectedViewtimesOnPaysHoursTab As Boolean
        Public LastSelectedTemplateIndex As Integer
        Public LastSelectedCreateRosterIndex As Integer
        Public LastSelectedRosterByEmployee As Boolean

        Public UseShortRosterPrintout As Boolean


        Public ReadReceipt As Boolean
        Public EmailWeekly As Boolean
        Public UseEmailText As Boolean
        Public EmailText As String

        Public HideCosts As Boolean
        Public UseSMSProxy As Boolean
        Public PrintRosterColours As Boolean
        Public IncludeNonWorkedHoursInPays As Boolean
        Public PrintByDepartment As Boolean
        Public PrintTotalHours As Boolean
        Public SetRatio As Boolean
        Public DisableBGImage As Boolean
        Public UseDeptColors As Boolean
        Public CompactPrint As enmCompactPrinting
        Public UltraCompactRowsInCompactRoster As Boolean
        Public PrintQualifications As Boolean
        Public CompactPrintingColour As enmCompactPrintingColour

        Public ConsolidateShifts As Boolean

        Public NlLeaveCal_Across_Maximised As Integer
        Public NlLeaveCal_Across_Normal As Integer
        Public NlLeaveCal_Down_Maximised As Integer
        Public NlLeaveCal_Down_Normal As Integer

        Public RosterSortingOption As enmRosterSort
        Public NLRosterTabsOverride As Boolean
        Public NLRosterTabWidth As Integer
        Public NlRosterTabFontSize As Single
        Public DarkMode As Boolean
        Public AAAMode As Boolean

        Public HideBaseRate As Boolean
    End Class
    <System.Serializable()>
    Public Class TimeSettings
        Public Initialised As Boolean
        Public NoFPRequired As Boolean
        Public DPHighPriority As Boolean
        Public FontSize As Integer

        Public AutoMinimiseAfterClock As Boolean
        Public RunInSystemTray As Boolean

        Public ClickNameToClock As Boolean

        Public Submitting As New SubmittingInfo

        Public ClockingMethod As enmClockMethod
        Public ShowLastClockTimeWithName As Boolean

        Public LastSelectedEndOfDayDepartment As String 'will be phased out
        Public LastSelectedEndOfDayDepartments As List(Of String)
        Public EmailPayDetailsSubject As String
        Public EmailPayDetailsMessage As String
        Public EmailPayDetailsCC As String

        Public HideCosts As Boolean
        Public FlipClockTimes As Boolean
        Public ExportDirectory As String
        Public LastExportToFileLocation As String
        Public LastSelectedEndOfDayOption As enmEndOfDayOpts
        Public LastImportExportLocation As String

        Public LastSelectedPrintTSOpt As enmLastSelectedPrintTS

        Public ScannerThreshold As enmScannerThreshold
        ''' <summary>
        ''' Each entry records a staff code and the time it was sent, as stored by the `EmailSent`
        ''' class below.
        ''' </summary>
        Public lstEmailSent As List(Of EmailSent)
        Public lstStoredEmails As List(Of String)
        Public ClearedStoredEmails As Boolean
        Public EmailsForEmailSent As String
        Public UsingEmailSent As Boolean
        Public EmailTolerance As Integer

        Public ClockWithPIN As Boolean
        Public ShowRosteredTimes As Boolean
        Public HideRoleDept As Boolean
        Public ShowTerminated As Boolean
        Public TimeLastClosed As DateTime
        Public Camera As String
        Public CameraIndex As Integer
        Public ExternalFacial As Boolean
        Public MatchClockTimesWithInternalID As Boolean
        Public ExternalDeviceIP As String 'THESE 2 only for older casio face scanner
        Public ExternalDevicePort As String
        'Stores a list of ip/port combos for external face scanners
        Public ExternalDeviceList As List(Of ExternalFaceScanner)

        Public TimeSortingOption As enmTimeSort
        Public SyncTimeWithComputerTime As Boolean
        Public EmailWagePercentages As Boolean
        Public WagePercentageEmails As String

        Public NLScanPrints As Integer
        Public NLListViewInOutFontSize As Single
        Public NLListViewRoleSelectFontSize As Single
        ''' <summary>
        ''' Stored as a RectangleF, so it holds a position and a size in single-precision values.
        ''' </summary>
        Public NLClockRoleFormSize As RectangleF

        Public NLCachedTSWorkedRoles As List(Of String)

        Public AddTimeOffset As Boolean
        Public TimeOffset As Integer
        Public TimeOffsetState As String

        Public HighlightNameForClockout As Boolean
        Public FaceScannerThreshold As Integer

        Public DarkMode As Boolean
        Public AAAMode As Boolean

        Public SendPushForLateClock As Boolean

        Public HideEmptyRows As Boolean
        Public HideEmptyCols As Boolean
        Public HideManualCols As Boolean

        Public ScreensaverTimeoutMins As Integer

    End Class

    <System.Serializable()>
    Public Class ExternalFaceScanner
        Public IP As String, Port As String 'make sure to save these as string because of leading '0's
        Public Enabled As Boolean
        Public Location As String
        Public TimeOffset As Integer
        Sub New(ByVal IP As String, Port As String, Enabled As Boolean, Location As String, TimeOffset As Integer)
            Me.IP = IP
            Me.Port = Port
            Me.Enabled = Enabled
            Me.Location = Location
            Me.TimeOffset = TimeOffset
        End Sub
        Sub New()
        End Sub
    End Class
    <System.Serializable()>
    Public Class EmailSent
        ''' <summary>
        ''' The staff code and send time are filled by the two-argument constructor; the empty
        ''' constructor leaves them as Nothing and the default DateTime.
        ''' </summary>
        Public StaffCode As String
        Public DateSent As DateTime

        Sub New(ByVal stfCode As String, ByVal sDate As DateTime)
            StaffCode = stfCode
            DateSent = sDate
        End Sub
        Sub New()
        End Sub

    End Class

    <System.Serializable()>
    Public Class AwardSettings
        Public LastSelectedExportDirectory As String

    End Class

    <System.Serializable()>
    Public Class WebAppSettings
        ''' <summary>
        ''' Set explicitly to 0, the same value an Integer field would get anyway.
        ''' </summary>
        Public SessionTimeout As Integer = 0

    End Class

    <System.Serializable()>
    Public Class SubmittingInfo
        Public Method As enmSubmittingMethod
        Public RequestReadReceipt As Boolean

        Public SubmitToFileLocation As String

        Public CreateClockTimesFile As Boolean

        Public ShowDollarsIntimesheet As Boolean

    End Class

    <Serializable>
    Public Class clPrinting
        Public LeftMargin As Single
        Public RightMargin As Single
        Public TopMargin As Single
        Public BottomMargin As Single
        ''' <summary>
        ''' Protected, so only derived classes can create an instance without margins; `clLocOpts`
        ''' itself uses the four-argument constructor.
        ''' </summary>
        Protected Sub New()
        End Sub
        Sub New(ByVal LftMargin As Single, ByVal rtMargin As Single, ByVal tpMargin As Single, ByVal btmMargin As Single)
            LeftMargin = LftMargin
            RightMargin = rtMargin
            TopMargin = tpMargin
            BottomMargin = btmMargin
        End Sub
    End Class


    ''' <summary>
    ''' Scans the list in order and returns the first index whose IP equals the argument, or -1 if
    ''' none does. Skipping `ExcludeCheckingIndex` lets a caller ask whether an IP is used by some
    ''' other entry. For example, with IPs [A, B, A], `IndexOfScanner(A)` gives 0,
    ''' `IndexOfScanner(A, 0)` gives 2, and `IndexOfScanner(C)` gives -1. The default of -1 never
    ''' equals a loop index, so nothing is skipped. A Nothing list throws a NullReferenceException
    ''' on `.Count`.
    ''' </summary>
    Function IndexOfScanner(ByVal IP As String, Optional ByVal ExcludeCheckingIndex As Integer = -1) As Integer
        Dim Index As Integer = -1

        ' Exit For below stops at the first match, so later duplicates are never reported.
        For i As Integer = 0 To Time.ExternalDeviceList.Count - 1
            If i = ExcludeCheckingIndex Then Continue For
            If Time.ExternalDeviceList(i).IP = IP Then
                Index = i
                Exit For
            End If
        Next
        Return Index
    End Function

    ''' <summary>
    ''' Counts the scanners whose `Enabled` flag is True. For example, flags True, False, True give
    ''' 2, and an empty list gives 0. Like `IndexOfScanner`, it throws if `ExternalDeviceList` is
    ''' Nothing.
    ''' </summary>
    Function EnabledScannerCount() As Integer
        Dim Count As Integer = 0
        For i As Integer = 0 To Time.ExternalDeviceList.Count - 1
            If Time.ExternalDeviceList(i).Enabled = True Then Count += 1
        Next
        Return Count
    End Function


    ''' <summary>
    ''' These settings objects are created when `clLocOpts` is constructed, so `Roster`, `Time`,
    ''' `Award` and `WebApp` exist before either helper function can be called, even though they are
    ''' declared below them.
    ''' </summary>
    Public Roster As New clRosterSettings

    ''' <summary>
    ''' Creating `TimeSettings` also creates its `Submitting` object, but not its
    ''' `ExternalDeviceList`, which the helpers above need.
    ''' </summary>
    Public Time As New TimeSettings()
    Public Award As New AwardSettings()

    Public WebApp As New WebAppSettings
End Class
End Namespace

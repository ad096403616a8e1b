' Implements the construction and first setup of the timesheet viewer form. There are four
' constructors. One builds the form for a single staff member's submission without calling Init,
' deriving its indexes and pay groups directly. The other three set the mode flags first and then
' call Init. Init chooses which reports are allowed, sets a default date range, lays out seven day
' rows on the first week tab, picks the starting step and runs RefreshStep.
Imports C1.C1Report
Imports System.Net.Mail
Imports WelroDex.Cloud.Session
Namespace WelroDex
Partial Public Class frmViewTimesheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clock times for the two weeks of a period, one object per week.
    ''' </summary>
    Protected ClockTimesWeek1 As clClockTimes = New clClockTimes()
    Protected ClockTimesWeek2 As clClockTimes = New clClockTimes()
    ' Repeats _selectedDates of frmViewTimesheet.2.vb (line 36), the copy that is built.
#If False Then
    Private _selectedDates As List(Of Date) = New List(Of Date)
#End If
    ''' <summary>
    ''' Every constructor shown hides this button before anything else uses the form.
    ''' </summary>
    Protected WithEvents btnSendToTester As Button

    Public Sub New(ByVal stfUse As clStaff, ByVal subUse As clSubmitted,
                      ByVal SortByPayrollCode As Boolean, ByVal SiteName As String,
                      ByVal ShowSurnameLast As Boolean, ByVal StaffCode As String)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The staff index comes from looking up StaffCode in the cloned list, not from a
        ' parameter. The subUse argument is kept as passed, whereas the preview constructor stores
        ' Clone(subUse).
        mStaff = Clone(stfUse)
        msubUse = subUse
        btnSendToTester.Visible = False
        msSiteName = SiteName
        mbShowSurnameLast = ShowSurnameLast
        _isLoadingData = SortByPayrollCode
        msStaffCode = StaffCode
        miStaffIndex = mStaff.IndexOf(msStaffCode, True)
        msFullSiteName = GarviDex.GetFullSiteName(msSiteName)
        mtStartDate = msubUse.TimeSheetStartDate

        ' Pay groups attached to the submission take precedence. Only an empty set falls back to
        ' the groups in force at the timesheet start date.
        If msubUse.PayGroups.Groups.Count > 0 Then
            mpayUse = msubUse.PayGroups
        Else
            mpayUse = Groups.GetPayGroupAt(mtStartDate)
        End If
        miRowIndex = msubUse.Rows.IndexOf(msStaffCode)
        ReadLocOpts(Me, "", "")

    End Sub
    Public Sub New(ByVal stfUse As clStaff, ByVal SortByPayrollCode As Boolean,
                        ByVal SiteName As String, ByVal ShowSurnameLast As Boolean,
                        ByVal subUse As clSubmitted, ByVal StartDate As Date,
                        ByVal isReadOnly As Boolean)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        mStaff = Clone(stfUse)
        btnSendToTester.Visible = False
        ' The start date and site name must be set before Init, because Init's preview branch
        ' reads msSiteName to build the full site name.
        mtStartDate = StartDate
        msSiteName = SiteName
        mbShowSurnameLast = ShowSurnameLast
        ' Preview mode is the inverse of the read-only flag, and it sends Init to step 2.
        mbPreview = Not isReadOnly
        msubUse = Clone(subUse)
        _isLoadingData = SortByPayrollCode
        Init(-1)
        ' Init(-1) marks the form as not being for a single staff member.
        mbStaffIndex = -1
        ReadLocOpts(Me, "", "")
    End Sub
    Public Sub New(ByVal stfUse As clStaff,
                      ByVal SortByPayrollCode As Boolean, ByVal SiteName As String,
                      ByVal ShowSurnameLast As Boolean, Optional ByVal StaffIndex As Integer = -1)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        mStaff = Clone(stfUse)
        btnSendToTester.Visible = False
        msSiteName = SiteName
        mbShowSurnameLast = ShowSurnameLast
        _isLoadingData = SortByPayrollCode
        Init(StaffIndex)
        mbStaffIndex = StaffIndex
        ReadLocOpts(Me, "", "")

    End Sub
    ''' <summary>
    ''' Opens the viewer at the central location, where staff and submissions are read site by site
    ''' rather than handed in. Init reads GarviDex.CreateUnreallocTS itself, so the
    ''' NoPrefixForUnreallocStaff flag the caller takes from it is not stored.
    ''' </summary>
    Public Sub New(ByVal NoPrefixForUnreallocStaff As Boolean, ByVal SortByPayrollCode As Boolean,
                      ByVal ShowSurnameLast As Boolean, Optional ByVal StaffIndex As Integer = -1)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        btnSendToTester.Visible = False
        ' This flag must be set before Init, which branches on it to pick step 0 and the
        ' consolidation-report check.
        mbViewingAtCentral = True
        mbShowSurnameLast = ShowSurnameLast
        _isLoadingData = SortByPayrollCode
        Init(StaffIndex)
        mbStaffIndex = StaffIndex
        ReadLocOpts(Me, "", "")
    End Sub

    Protected Overridable Sub Init(ByVal StaffIndex As Integer)
        Dim tStartDate As Date
        Dim iLastIndex As Integer
        Dim iStreet As Integer, iTop As Integer
        Dim bsh As clGarviDexSettings.clBusHours
        Dim iCount As Integer

        mbAtGuild = (Username = StringTable.StringTable.GetMessageText(183306)) OrElse
                    (Username = StringTable.StringTable.GetMessageText(183326)) OrElse
                    (Username = StringTable.StringTable.GetMessageText(134248)) OrElse
                    (Username = StringTable.StringTable.GetMessageText(236252))
        ' Preview and central viewing are exclusive branches here, so preview wins if both flags
        ' are set.
        If mbPreview Then
            optDateRange.Visible = False
        ElseIf mbViewingAtCentral Then
            If GarviDex.AllowAssigningStaffToMultipleStores Then
                If Not GarviDex.CreateUnreallocTS Then
                    ' Consolidation is allowed by default and then withdrawn at the first site
                    ' that breaks the shared period layout. A site breaks it if it processes on
                    ' alternate fortnights while timesheets are fortnightly, or if it overrides
                    ' the starting weekday.
                    mbAllowConsolidationReport = True
                    iLastIndex = GarviDex.Sites.Count - 1
                    For iCount = 0 To iLastIndex
                        If GarviDex.FortnightlyTimesheet Then
                            If GarviDex.Sites(iCount).ProcessOnAlternateFortnights Then
                                mbAllowConsolidationReport = False
                                Exit For
                            End If
                        End If
                        If GarviDex.Sites(iCount).OverrideStartingWeekDayIndexPlusOne > 0 Then
                            mbAllowConsolidationReport = False
                            Exit For
                        End If
                    Next iCount
                End If
            End If
        End If

        tStartDate = Today
        ' Weekday with FirstDayOfWeek.Monday returns 1 for Monday, so subtracting 1 gives 0 for
        ' Monday through 6 for Sunday. The loop walks back to the day before the starting weekday,
        ' staying on today if today already matches. For example, with StartingWeekDayIndex 0 the
        ' target is 6, a Sunday.
        Do While Weekday(tStartDate, FirstDayOfWeek.Monday) - 1 <> (GarviDex.StartingWeekDayIndex + 6) Mod 7
            tStartDate = tStartDate.AddDays(-1)
        Loop
        ' The range ends on that day and starts 6 days earlier, or 13 for fortnightly timesheets,
        ' so it covers one or two full weeks.
        dtpFrom.Value = tStartDate.AddDays(If(GarviDex.FortnightlyTimesheet, -13, -6))
        dtpTo.Value = tStartDate

        For iStreet = 0 To 6
            ' Rows are 36 pixels apart starting at 40, so they sit at 40, 76 and so on up to 256.
            iTop = 40 + iStreet * 36
            mlblDay(iStreet) = New Label()
            mlblDay(iStreet).Parent = tabWeek1
            mlblDay(iStreet).TextAlign = ContentAlignment.MiddleLeft
            mlblDay(iStreet).BackColor = Color.White
            mlblDay(iStreet).SetBounds(4, iTop, 86, 22)
            bsh = GarviDex.BusinessHours
            mroShift(iStreet) = New RosterStrip(False, bsh.Span, 6,
                                                bsh.BlockLength, bsh.BlockLength, 0,
                                                New List(Of
                                RosterStrip.RoleInfo),
                                                New List(Of Color), New List(Of Color),
                                                Nothing, Nothing, Nothing,
                                                "TIME", 60, Color.Black,
                                                Color.GreenYellow, Color.Black,
                                                Color.GreenYellow,
                                                False, False, False, False, Nothing,
                                                Nothing, False, "", False, False, True)
            ' The settings reference is only needed to build each strip.
            bsh = Nothing
            ' The strip is disabled so it only displays shifts and cannot be edited.
            mroShift(iStreet).Enabled = False
            mroShift(iStreet).Name = StringTable.StringTable.GetMessageText(236304) & iStreet
            mroShift(iStreet).Parent = tabWeek1
            mroShift(iStreet).BackColor = Color.White
            ' The strip widens by however much the form exceeds 749 pixels. At width 849 it is 640
            ' wide and the paid label moves from x 660 to 760.
            mroShift(iStreet).SetBounds(100, iTop, 540 + Width - 749, 22)
            mlblPaid(iStreet) = New Label()
            mlblPaid(iStreet).Parent = tabWeek1
            mlblPaid(iStreet).TextAlign = ContentAlignment.MiddleRight
            mlblPaid(iStreet).BackColor = Color.White
            mlblPaid(iStreet).SetBounds(660 + Width - 749, iTop, 40, 22)
        Next iStreet

        ' The three captions head the day, shift and paid columns, and their offsets use the same
        ' width adjustment as the rows.
        CreateCaption(0, StringTable.StringTable.GetMessageText(219000), ContentAlignment.MiddleLeft, 4, 86, True, StringTable.StringTable.GetMessageText(236332), tabWeek1)
        CreateCaption(1, StringTable.StringTable.GetMessageText(236348), ContentAlignment.MiddleCenter, 100, 540 + Width - 749, True, StringTable.StringTable.GetMessageText(236372), tabWeek1)
        CreateCaption(2, StringTable.StringTable.GetMessageText(236392), ContentAlignment.MiddleRight, 655 + Width - 749, 40, False, StringTable.StringTable.GetMessageText(236416), tabWeek1)

        miStaffIndex = StaffIndex
        ' Any index other than -1 limits the view to one staff member.
        mbForSingleStaffMember = (StaffIndex <> -1)
        If mbViewingAtCentral Then
            miCurrentStep = 0
        ElseIf mbPreview Then
            msFullSiteName = GarviDex.GetFullSiteName(msSiteName)
            miCurrentStep = 2
        Else
            msFullSiteName = GarviDex.GetFullSiteName(msSiteName)
            miCurrentStep = 1
            ' Only the local, non-preview path fills the pay period list before the first refresh.
            FillPayPeriodList()
        End If
        RefreshStep()
        ' This flag is set only after RefreshStep, so it is still False during that first refresh.
        mbInitialized = True

    End Sub

End Class
End Namespace

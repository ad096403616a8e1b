' Declares the serializable data types nested in Core for timesheet records and per-site settings.
' A Timesheet holds Shift entries, each with a list of Split time blocks, and each Split keys its
' pay Column results by an integer index; a Column totals its minutes and money from fixed-point
' fields plus a list of Span ranges. UserSettings is the root of a tree of setting objects, most
' of them created inline so a new instance already has its nested objects. Every field that holds
' data is tagged APIChange, and keyed collections name their key field in APIKeyFieldName.
' ToString overrides build one-line text summaries from these fields.
Partial Public Class Core

#Region "Classes"
    Partial Class Timesheet
        Inherits APICustomMongoListMember(Of Long)

        ''' <summary>
        ''' One staff member's entry within a Timesheet, identified through APIIDListMember so it
        ''' can sit in an APIIDList.
        ''' </summary>
        <Serializable(),
        Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Class Shift
            Inherits APIIDListMember

            ''' <summary>
            ''' Empty by default rather than Nothing, so ToString can concatenate it without a null
            ''' check.
            ''' </summary>
            <APIChange()> Public StaffCode As String = ""
            ''' <summary>
            ''' Holds the Split blocks for this shift; Split also inherits APIIDListMember, which
            ''' lets it be stored in this APIIDList.
            ''' </summary>
            <APIChange()> Public Splits As New APIIDList(Of Split)

            Public Overrides Function ToString() As String
                ' Appends a count only when there are splits: code "A12" with 3 splits gives "A12
                ' - 3 splits", and with none gives just "A12".
                Return StaffCode & If(Splits.Count > 0, " - " & Splits.Count & " splits", "")
            End Function

        End Class

        ''' <summary>
        ''' One continuous block of work inside a Shift, with its own times, department, role, job,
        ''' flags and computed pay columns.
        ''' </summary>
        <Serializable(),
        Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Class Split
            Inherits APIIDListMember

            ''' <summary>
            ''' StartTime and EndTime have no initializer, so a new Split holds the Date type's
            ''' default value until set, and ToString prints that value.
            ''' </summary>
            <APIChange()> Public StartTime As Date
            <APIChange()> Public EndTime As Date
            <APIChange()> Public Department As String = ""
            <APIChange()> Public Role As String = ""
            <APIChange()> Public Job As String = ""
            <APIChange()> Public IsOT As Boolean = False
            <APIChange()> Public IsPH As Boolean = False
            <APIChange()> Public ReallocatedFrom As String = ""
            ''' <summary>
            ''' Unlike the other collections here this starts as Nothing, so code that reads it must
            ''' check for Nothing before iterating.
            ''' </summary>
            <APIChange()> Public Opt As List(Of OptAllowance.Input) = Nothing
            ''' <summary>
            ''' Computed columns keyed by an Integer under the key field name Index; each value is a
            ''' Column holding minutes and money for that index.
            ''' </summary>
            <APIKeyFieldName("Index"), APIChange()> Public TSColumns As New APIDictionaryList(Of Integer, Column)

            ''' <summary>
            ''' Builds "start - end", then " (PH)" and " (OT)" in that order when flagged, then any
            ''' role and department text, each time formatted as d/M/yy HH:mm.
            ''' </summary>
            Public Overrides Function ToString() As String
                Dim NewText As String = If(Role = "", "", "Role: " & Role)
                Dim DeptText As String = If(Department = "", "", "Dept: " & Department)
                ' Adds a separating space only when both parts are present: Role "Cook" with
                ' Department "Bar" gives "Role: Cook Dept: Bar"; with no role the result is just
                ' "Dept: Bar"; with neither it is empty and no trailing space is added at the
                ' return.
                Dim RoleText As String = NewText & If(NewText = "" OrElse DeptText = "", DeptText, " " & DeptText)
                Return Format(StartTime, "d/M/yy HH:mm") & " - " & Format(EndTime, "d/M/yy HH:mm") &
                    If(IsPH, " (PH)", "") & If(IsOT, " (OT)", "") &
                    If(RoleText = "", "", " " & RoleText)
            End Function

        End Class

        ''' <summary>
        ''' Result for one timesheet column of a Split; it has no base class and no ID, because it
        ''' is located by its Integer key in TSColumns.
        ''' </summary>
        <Serializable(),
        Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
        Class Column

            ''' <summary>
            ''' Money is fixed-point in thousandths of a cent: 12.34 dollars is 1234 cents, stored
            ''' as 1,234,000.
            ''' </summary>
            <APIChange()> Public BeforeBonusCentsTimes1000 As Long = 0
            <APIChange()> Public BonusCentsTimes1000 As Long = 0
            <APIChange()> Public Spans As New List(Of Span)
            ''' <summary>
            ''' Minutes not tied to any Span, also scaled by 1000: 90500 means 90.5 minutes.
            ''' </summary>
            <APIChange()> Public MinsNoSpanTimes1000 As Long = 0

            ''' <summary>
            ''' Reports total minutes as the unscaled minutes plus the summed Span lengths, then the
            ''' span count if any, then the dollar total of both money fields.
            ''' </summary>
            Public Overrides Function ToString() As String
                Dim SpanMins As Integer = 0
                For i As Integer = 0 To Spans.Count - 1
                    ' TotalMinutes is a Double; the sum is converted back to Integer on each pass,
                    ' rounding to the nearest whole number with ties to even, and a span whose end
                    ' precedes its start reduces the total.
                    SpanMins += (Spans(i).EndTime - Spans(i).StartTime).TotalMinutes
                Next
                ' The "/" operator divides as Double, so 90500 gives 90.5; with one 30-minute span
                ' the text starts "120.5 minutes (1 spans)". Money divides by 100000 to turn
                ' thousandths of a cent into dollars: 2,550,000 plus 500,000 gives 25.5 + 5, shown
                ' as "$30.50".
                Return CStr(MinsNoSpanTimes1000 / 1000 + SpanMins) & " minutes" &
                        If(Spans.Count > 0, " (" & Spans.Count & " spans)", "") &
                        ", $" & Format(BeforeBonusCentsTimes1000 / 100000 +
                                       BonusCentsTimes1000 / 100000, "0.00")
            End Function

            ''' <summary>
            ''' A start and end time inside a Column; ToString adds up EndTime minus StartTime
            ''' across all of them.
            ''' </summary>
            <Serializable(),
        Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
            Class Span

                <APIChange()> Public StartTime As Date
                <APIChange()> Public EndTime As Date

            End Class

        End Class

    End Class

    ''' <summary>
    ''' Root of the per-site settings tree, stored as an APIMongoListMember; nested settings are
    ''' created inline, except OnboardingEmails, which starts as Nothing.
    ''' </summary>
    <Serializable(),
       Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class UserSettings
        Inherits APIMongoListMember

        <APIChange()> Public BusinessName As String = ""
        <APIChange()> Public Roster As New RosterSettings
        <APIChange()> Public Time As New TimeSettings
        <APIChange()> Public Clock As New UserClockSettings
        <APIChange()> Public SetupComplete As Boolean
        <APIChange()> Public DB As New DBSettings
        <APIChange()> Public DollarsOnTSSummary As Boolean
        <APIChange()> Public HrsAndCodesOnTSSummary As Boolean
        <APIChange()> Public PayGroupOnTSSummary As Boolean
        <APIChange()> Public MinimumHoursOnTSSummary As Boolean
        <APIChange()> Public JobCostByRole As Boolean
        <APIChange()> Public EndDateOfLastTSProcessedForAccruals As New OptionalDate
        ''' <summary>
        ''' Starts at 15. The other non-zero integer defaults in this tree are SecsForClockNotes 3,
        ''' MaxSplitMinutes 300, and the two early and late clock tolerances of 15.
        ''' </summary>
        <APIChange()> Public AutoAdjustMins As Integer = 15
        <APIChange()> Public StartDateOfFirstTS As Date
        <APIChange()> Public Breaks As New AutoBreaks
        <APIChange()> Public SiteLevelSalesByDept As Boolean
        <APIChange()> Public Rotations As New RotatingRosters
        <APIChange()> Public LeaveTemplates As New RotatingRosters
        <APIChange()> Public HideSales As Boolean
        <APIChange()> Public ShowGPInsteadOfSales As Boolean
        <APIChange()> Public WagePcntTolerance As Single
        <APIChange()> Public HighlightAboveWageTolerance As Boolean
        ''' <summary>
        ''' Keyed by Name with the same attribute set as Departments.Items and
        ''' UserClockSettings.LocAbbrevs; an Allowance has no Name field of its own, so its name
        ''' exists only as this key.
        ''' </summary>
        <APIKeyFieldName("Name"), APIChange(), APIMaintainKeysDespiteDefaultValues()> Public Allowances As New APIDictionaryList(Of String, Allowance)
        <APIChange()> Public SiteSettingsInitialised As Boolean
        <APIChange()> Public INetRoster As New INetRosterSettings
        <APIChange()> Public EnableClockNotes As Boolean
        <APIChange()> Public SnapPaid As Boolean
        <APIChange()> Public SecsForClockNotes As Integer = 3
        <APIChange()> Public DisableShowStaffFromFilter As Boolean
        <APIChange()> Public CentralRoleControl As Boolean
        <APIChange()> Public UseLinkedRoles As Boolean
        <APIChange()> Public PromptRoleAtClockon As Boolean
        <APIChange()> Public PromptDeptAtClockon As Boolean
        <APIChange()> Public Colours As New Colours
        <APIChange()> Public Departments As New Departments
        <APIChange()> Public EnableOnboarding As Boolean
        <APIChange()> Public CentralControlOnboarding As Boolean
        ''' <summary>
        ''' Has no initializer, so it is Nothing until assigned; callers must check before adding to
        ''' it or reading it.
        ''' </summary>
        <APIChange()> Public OnboardingEmails As List(Of String)
        <APIChange()> Public POS As New POSSettings
        <APIChange()> Public UseRoleLinkAtClock As Boolean
        <APIChange()> Public ClockReqRoleDept As Boolean
        ''' <summary>
        ''' Allowance definitions held in an ID list; Split.Opt holds OptAllowance.Input values
        ''' rather than these entries.
        ''' </summary>
        <APIChange()> Public OptAllow As New APIIDList(Of OptAllowance)
        <APIChange()> Public TSNotesByDept As Boolean
        <APIChange()> Public Portal As New SitePortalSettings
        <APIChange()> Public HR As New HRSettings
        <APIChange()> Public DefaultSuperFund As New SuperFund
        <APIChange()> Public ForceMFA As Boolean = False
        <APIChange()> Public ControllingCustomAwards As Boolean = False
        <APIChange()> Public AllowImportingClockTimes As Boolean = False
        <APIChange()> Public AllowImportingLeave As Boolean = False

        <APIChange()> Public NoahFace As New NFSettings

    End Class

    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class POSSettings

        <APIChange()> Public Server As New OptionalString
        <APIChange()> Public StoreCode As String = ""
        <APIChange()> Public Type As POSType = POSType.RALDEREX
        <APIChange()> Public Username As String = ""
        <APIChange()> Public Password As String = ""
        <APIChange()> Public EncryptedPassword As String = ""
        <APIChange()> Public DefDept As String = ""
        <APIChange()> Public StoreId As New OptionalString
        ''' <summary>
        ''' Each department key maps to a list of strings; the key field name is Dept.
        ''' </summary>
        <APIKeyFieldName("Dept"), APIChange()> Public DeptUnits As New APIDictionaryList(Of String, List(Of String))

    End Class

    ''' <summary>
    ''' Roster behaviour and printing options; the nested Print object is created inline.
    ''' </summary>
    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class RosterSettings

        <APIChange()> Public UseCloseOrReqd As Boolean
        <APIChange()> Public UseSearchContextMenu As Boolean
        <APIChange()> Public Print As New RosterPrintSettings
        <APIChange()> Public ExtendNotes As Boolean
        <APIChange()> Public NoSalaryCost As Boolean
        <APIChange()> Public PcntBudgetLoading As Single
        <APIChange()> Public SepNotesByDept As Boolean
        <APIChange()> Public SpreadAmtAcrossBudgets As Single
        ''' <summary>
        ''' These three start True; every other Boolean in RosterSettings without an initializer,
        ''' along with the four set explicitly to False, starts False.
        ''' </summary>
        <APIChange()> Public UseDailyNotes As Boolean = True
        <APIChange()> Public AllowDailyNotes As Boolean = True
        <APIChange()> Public UseGradient As Boolean = True
        <APIChange()> Public CustomDeptOrder As Boolean
        <APIChange()> Public EnableManualTime As Boolean
        <APIChange()> Public EnableAlertForMaxSplitHours As Boolean
        ''' <summary>
        ''' 300 minutes is five hours; the value sits next to EnableAlertForMaxSplitHours, which
        ''' defaults to False.
        ''' </summary>
        <APIChange()> Public MaxSplitMinutes As Integer = 300
        <APIChange()> Public EnableBudgetDollarCheck As Boolean
        <APIChange()> Public EnableBudgetDollarCheckByDept As Boolean
        <APIChange()> Public WholeDayLeaveAction As LeaveBehaviourIntoRoster = LeaveBehaviourIntoRoster.InsertLeaveShift_Into_Roster
        <APIChange()> Public MarkLeaveAsUnavbl As Boolean = False
        <APIChange()> Public EmailRosterChanges As New OptionalString
        <APIChange()> Public UseQuals As Boolean = False
        <APIChange()> Public MultiDepts As Boolean = False
        <APIChange()> Public Publish As RosterPublishOption = RosterPublishOption.EMAIL
        <APIChange()> Public CheckUnassignedShifts As Boolean = False
        <APIChange()> Public EnableAlertForMaxDeptHours As Boolean
        <APIChange()> Public EnableDefaultPHRole As New OptionalString
        <APIChange()> Public EmailText As New OptionalString

    End Class

    ''' <summary>
    ''' AT IS HOURS IN ADVANCE, eg 23.5 + 24 = 47.5, or 11.5 + 0 = 11.5
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class TimeSettings

        <APIChange()> Public ShowYesterdaysEOD As New OptionalDate(True, CDate("23:00")) 'defaults as we expect many sites must want to see a yesterdays EOD, and on
        ' dates where they don't they can turn it off. No need to surprise them.
        <APIChange()> Public DefaultPays As New DefaultPay
        <APIChange()> Public ShowWhenLateMins As New OptionalInteger
        <APIChange()> Public AllowDeptFiltering As Boolean
        <APIChange()> Public OnlyShowWorkedHours As Boolean

    End Class

    ''' <summary>
    ''' Department list with an on/off switch and a DeptsControlledBy value that defaults to SITE.
    ''' </summary>
    <Serializable(),
   Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class Departments

        <APIChange()> Public Use As Boolean
        <APIChange()> Public ControlledBy As DeptsControlledBy = DeptsControlledBy.SITE
        ''' <summary>
        ''' Departments keyed by Name in an ordered dictionary list; Department has no Name field,
        ''' so the name exists only as this key.
        ''' </summary>
        <APIKeyFieldName("Name"), APIChange(), APIMaintainKeysDespiteDefaultValues()> Public Items As New APIOrderedDictionaryList(Of String, Department)

    End Class

    <Serializable(),
   Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class Department

        <APIChange()> Public MYOBJob As String = ""
        <APIChange()> Public ParallelJobCode As String = ""
        <APIChange()> Public Ratio As Integer
        <APIChange()> Public LinkedRoles As New APIUnorderedUniqueList(Of String)
        <APIChange()> Public GPSx As String = ""
        <APIChange()> Public GPSy As String = ""
        ''' <summary>
        ''' Stored apart from the order of Items; nothing here keeps the two in step.
        ''' </summary>
        <APIChange()> Public DisplayIndex As Integer
        <APIChange()> Public MaxHours As Single

    End Class

    ''' <summary>
    ''' Colour defaults for the interface; each colour is a signed 32-bit ARGB Integer, the form
    ''' Color.ToArgb returns, as RosterAltRow builds explicitly below.
    ''' </summary>
    <Serializable(),
   Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class Colours

        <APIChange()> Public Pastellise As Boolean = True
        ''' <summary>
        ''' Each Colour takes the foreground value first and the background value second.
        ''' </summary>
        <APIChange()> Public Standard As New Colour(-16777216, -8586240)
        <APIChange()> Public Err As New Colour(-1, -360334)
        <APIChange()> Public RepGenView As New Colour(-16777216, -986896)
        <APIChange()> Public RepGenPrint As New Colour(-16777216, -986896)

        ''' <summary>
        ''' used in search, hours and ot tabs
        ''' </summary>
        ''' <remarks></remarks>
        <APIChange()> Public AltRowBG As Integer = -7876870
        ''' <summary>
        ''' Single colours for clock-in, clock-out and manual entries, with no foreground and
        ''' background pair.
        ''' </summary>
        <APIChange()> Public ClockIn As Integer = -16751616
        <APIChange()> Public ClockOut As Integer = -65536
        <APIChange()> Public ClockManual As Integer = -16776961

        ''' <summary>
        ''' Actually the alt row colour is converted into Long (vba) upon saving settings, and stored as such. convert from vba colour to vbnet colour with "fromargb" then ".toargb"
        ''' </summary>
        ''' <remarks></remarks>
        <APIChange()> Public RosterAltRow As Integer = Color.FromArgb(255, 248, 251, 253).ToArgb()

        ''' <summary>
        ''' Per-name colour overrides, each keyed under the key field name given in its attribute.
        ''' </summary>
        <APIKeyFieldName("Dept"), APIChange()> Public Dept As New APIDictionaryList(Of String, Colour)
        <APIKeyFieldName("PayGroupCol"), APIChange()> Public PayGroupCol As New APIDictionaryList(Of String, Colour)
        <APIKeyFieldName("Role"), APIChange()> Public Role As New APIDictionaryList(Of String, Colour)
        ''' <summary>
        ''' Unlike the neighbouring maps, this one stores a single Integer colour per key instead of
        ''' a Colour pair.
        ''' </summary>
        <APIKeyFieldName("OTCol"), APIChange()> Public OTCol As New APIDictionaryList(Of String, Integer)
        <APIKeyFieldName("Qual"), APIChange()> Public Qual As New APIDictionaryList(Of String, Colour)

    End Class

    ''' <summary>
    ''' Foreground and background pair, both stored as ARGB Integers.
    ''' </summary>
    <Serializable(),
Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class Colour

        <APIChange()> Public FG As Integer
        <APIChange()> Public BG As Integer

        ''' <summary>
        ''' Declaring the two-argument constructor removes the implicit parameterless one, so this
        ''' empty one is what keeps New Colour() valid; it leaves both values at 0.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(FG As Integer, BG As Integer)
            Me.FG = FG
            Me.BG = BG
        End Sub

    End Class

    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class UserClockSettings

        <APIChange()> Public UseLocations As Boolean
        <APIChange()> Public ShowLocAbbrev As Boolean
        <APIChange()> Public NoInterSiteClocks As Boolean
        ''' <summary>
        ''' Maps a location name, the key field Name, to its abbreviation text.
        ''' </summary>
        <APIKeyFieldName("Name"), APIChange(), APIMaintainKeysDespiteDefaultValues()> Public LocAbbrevs As New APIDictionaryList(Of String, String)
        <APIChange()> Public Proximity As New ProximitySettings
        <APIChange()> Public EnableMobileClockingByDefault As Boolean

    End Class

    ''' <summary>
    ''' Proximity check settings; Use defaults to False, Type to SITE, and ToleranceMeters to 0.
    ''' </summary>
    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class ProximitySettings

        <APIChange()> Public Use As Boolean
        <APIChange()> Public GPSx As String = ""
        <APIChange()> Public GPSy As String = ""
        <APIChange()> Public Type As ProximityType = ProximityType.SITE
        <APIChange()> Public ToleranceMeters As Integer

    End Class

    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class RosterPrintSettings

        <APIChange()> Public Sort As RosterSortOption = RosterSortOption.FIRST_NAME
        <APIChange()> Public AlwaysPrintAllStaff As Boolean
        <APIChange()> Public Breaks As BreakPrinting = BreakPrinting.BREAK_HOURS
        <APIChange()> Public DayByDayDetailed As Boolean
        <APIChange()> Public NoPrintUnassignedShifts As Boolean
        <APIChange()> Public BreaksInsteadOfDepts As Boolean
        <APIChange()> Public DailyCount As Boolean
        <APIChange()> Public RosterByDay As Boolean
        <APIChange()> Public Header As New OptionalString
        <APIChange()> Public Footer As New OptionalString
        <APIChange()> Public FooterPerEmp As New OptionalString
        <APIChange()> Public AllDeptsIfShiftMatches As Boolean
        <APIChange()> Public OnlyPrintDaysWithShifts As Boolean
    End Class

    ''' <summary>
    ''' Settings for the external payroll database connection and timesheet export.
    ''' </summary>
    <Serializable(),
   Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class DBSettings

        <APIChange()> Public Driver As String = ""
        <APIChange()> Public MYOBEdition As MYOBEdition = MYOBEdition.PLUS
        <APIChange()> Public PremierConnectType As String = "TCPIP" ' this needs to be TCPIP on transitioning to .net cos after that version of VB, they redesigned the API to this TCPIP. Legacy SITES will have to do their own data connection.
        <APIChange()> Public RateTreatment As DBRateTreatment = DBRateTreatment.UPDATE
        <APIChange()> Public AllocTSToStartOfPeriod As Boolean
        <APIChange()> Public ByDept As Boolean
        <APIChange()> Public ByRole As Boolean
        <APIChange()> Public NoNegOneTS As Boolean
        <APIChange()> Public DefaultJobCode As String = ""
        <APIChange()> Public CreateTSIndividually As Boolean
        <APIChange()> Public TimesheetStatus As String = "Approved"
        <APIChange()> Public TimeoutSecs As New OptionalInteger
        <APIChange()> Public SplitTimesheetBatches As New OptionalInteger
        ''' <summary>
        ''' Column order entries, each pairing a batch and a column with an Order number; nothing
        ''' here derives TSColCount from this list's length.
        ''' </summary>
        <APIChange()> Public TSColOrder As New List(Of DBTSColOrder)
        <APIChange()> Public TSColCount As Integer
        <APIChange()> Public Auth As New DBAuth
        ''' <summary>
        ''' Has no initializer, so it holds the default value of DBJobMapping until set.
        ''' </summary>
        <APIChange()> Public JobMapping As DBJobMapping
        <APIChange()> Public EmpJobCost As Boolean
        <APIChange()> Public EnableSuppliers As Boolean

    End Class

    <Serializable(),
Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class DBTSColOrder

        <APIChange()> Public Batch As String = ""
        <APIChange()> Public Column As String = ""
        <APIChange()> Public Order As Integer

    End Class

    ''' <summary>
    ''' Two username and password pairs plus encrypted counterparts, with connection mode flags that
    ''' all default to False.
    ''' </summary>
    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class DBAuth

        <APIChange()> Public Username As String = ""
        <APIChange()> Public Password As String = ""
        <APIChange()> Public Username2 As String = ""
        <APIChange()> Public Password2 As String = ""
        <APIChange()> Public EncryptedPassword As String = ""
        <APIChange()> Public EncryptedPassword2 As String = ""
        <APIChange()> Public UseCloud As Boolean
        <APIChange()> Public RemoteIPAddress As String = ""
        <APIChange()> Public Manual As Boolean
        <APIChange()> Public PromptAtConnect As Boolean
        <APIChange()> Public FullManual As Boolean

    End Class

    <Serializable(),
Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class INetRosterSettings

        ''' <summary>
        ''' These strings have no initializer, so they are Nothing on a new instance, unlike the
        ''' strings in DBAuth and POSSettings, which start as "".
        ''' </summary>
        <APIChange()> Public Username As String
        <APIChange()> Public Password As String
        <APIChange()> Public NoOfWeeksToPost As Integer

    End Class

    ''' <summary>
    ''' Defaults pay to the ROSTER method; the in and out tolerances start at 0, while the early and
    ''' late tolerances start at 15.
    ''' </summary>
    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class DefaultPay

        <APIChange()> Public Method As DefaultPayByMethod = DefaultPayByMethod.ROSTER
        <APIChange()> Public ClockInToler As Integer
        <APIChange()> Public ClockOutToler As Integer
        <APIChange()> Public BreakToler As New OptionalInteger
        <APIChange()> Public ClockInEarlyToler As Integer = 15
        <APIChange()> Public ClockOutLateToler As Integer = 15
        <APIChange()> Public RoleDeptAction As RoleDeptClockOnAction = RoleDeptClockOnAction.NONE

    End Class

    ''' <summary>
    ''' Automatic break settings; all three fields start at zero or False, so nothing is inserted
    ''' until they are set.
    ''' </summary>
    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class AutoBreaks

        <APIChange()> Public Use As Boolean
        <APIChange()> Public InsertMins As Integer
        <APIChange()> Public InsertWhenLongerThan As Integer

    End Class

    ''' <summary>
    ''' Used twice in UserSettings, for Rotations and LeaveTemplates; StartDate holds the Date
    ''' default until assigned.
    ''' </summary>
    <Serializable(),
Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class RotatingRosters

        <APIChange()> Public Use As Boolean
        <APIChange()> Public WeekCount As Integer
        <APIChange()> Public StartDate As Date

    End Class

    ''' <summary>
    ''' Allowance options stored as values in UserSettings.Allowances and found by name through that
    ''' key.
    ''' </summary>
    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Class Allowance

        <APIChange()> Public NoFlowToEndOfDay As Boolean
        <APIChange()> Public JobCode As String = ""
        <APIChange()> Public ParallelJobCode As String = ""
        <APIChange()> Public Inactive As Boolean
        <APIChange()> Public GPSx As String = ""
        <APIChange()> Public GPSy As String = ""

    End Class

    <Serializable(),
    Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=True)>
    Partial Class SitePortalSettings

    End Class

#End Region

End Class

' Builds the HTML files of an internet roster in WebFolder: one page per posted week, an index
' page listing those weeks, and two pages of fixed text. PostRosterWeeks walks WeekStartDates, up
' to the site's configured number of weeks, and decides which weeks are the second half of a
' fortnightly roster. For each week it calls WriteWeekRoster, which reads the roster, marks the
' posted days published, saves it back and then renders the page. All markup comes from the
' message table through GetMessageText and is joined with Add. WriteWebFile saves every page and
' records its name in WebFiles. WeekStartDates and WebFolder must be filled before any writer
' runs. WriteIndexPage counts weeks exactly as PostRosterWeeks does, so the numbers it shows match
' the numbers in the week file names.
Imports StringTable.StringTable

Namespace RosterExport
''' <summary>
''' Module-level state shared by every writer below; nothing here resets it, so the lists keep their
''' contents across calls.
''' </summary>
Module RosterExportHelpers
    ''' <summary>
    ''' Week start dates stored as text and parsed with CDate, which uses the current culture.
    ''' PostRosterWeeks and WriteIndexPage both read it from index 0 in order and stop at the same
    ''' cap, so its order decides both the week numbers and the page contents.
    ''' </summary>
    Private WeekStartDates As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Destination folder for every file WriteWebFile and PathPair.FullPath build; it is joined to
    ''' the file name with the message 17466 text.
    ''' </summary>
    Private WebFolder As String
    ''' <summary>
    ''' Names of the files written so far, in write order; WriteWebFile appends one entry per call,
    ''' so writing the same name twice leaves it listed twice.
    ''' </summary>
    Private WebFiles As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Appends to the caller's string through the ByRef parameter, putting the message 12150 text
    ''' in front of every added piece. Because each page starts with a plain assignment, that text
    ''' appears between pieces and never before the first: starting from "A", Add(x, "B") then
    ''' Add(x, "C") gives "A" &amp; t &amp; "B" &amp; t &amp; "C".
    ''' </summary>
    Private Sub Add(ByRef ToString As String, ByVal ToAdd As String)
        ToString &= GetMessageText(12150) & ToAdd
    End Sub

    ''' <summary>
    ''' Writes one roster page per entry in WeekStartDates until InternetRosterNumberOfWeeksToPost
    ''' pages exist, returning False as soon as any week fails. Pages already written stay on disk
    ''' when that happens.
    ''' </summary>
    Private Function PostRosterWeeks(ByVal OwnerForm As System.Windows.Forms.Form, ByVal FirstIsSecondWeek As Boolean) As Boolean
        ' Counts pages written so far; it sets the cap check and gives the 1-based WeekNumber
        ' passed to WriteWeekRoster, so file numbers follow posting order rather than dates.
        Dim WeeksPosted As Integer = 0
        Dim SecondWeek As Boolean
        Dim index As Integer

        For index = 0 To WeekStartDates.Count - 1
            ' The cap is checked before each week, so a setting of 0 writes no pages and still
            ' returns True; the same happens when WeekStartDates is empty.
            If WeeksPosted >= WelroDex._comodFiles.SiteSettings.InternetRosterNumberOfWeeksToPost Then
                Exit For
            End If

            ' Weekly rosters always treat every week as a first week; only fortnightly rosters
            ' alternate.
            SecondWeek = False
            If WelroDex._comodFiles.GarviDex.FortnightlyRoster Then
                ' Picks the parity that marks a second week. With FirstIsSecondWeek True, indexes
                ' 0, 2, 4 are second weeks; otherwise indexes 1, 3, 5 are. For example, index 3
                ' with FirstIsSecondWeek False gives 3 Mod 2 = 1, so it is a second week.
                If FirstIsSecondWeek Then
                    SecondWeek = index Mod 2 = 0
                Else
                    SecondWeek = index Mod 2 = 1
                End If
            End If

            ' WeeksPosted + 1 becomes the number in the file name, so the first posted week is 1
            ' even when WeekStartDates is longer than the cap.
            If WriteWeekRoster(OwnerForm, CDate(WeekStartDates.Item(index)), WeeksPosted + 1, SecondWeek) = False Then
                Return False
            End If

            WeeksPosted += 1
        Next

        Return True
    End Function

    ''' <summary>
    ''' Loads the roster that covers WeekStart and marks its seven days published before saving it.
    ''' It then flattens the roster into rows with clHoursRoster and appends the whole page as one
    ''' string, and writes it as the file numbered WeekNumber. It returns False only when ReadRoster
    ''' fails, before anything is written or changed for this week.
    ''' </summary>
    Private Function WriteWeekRoster(ByVal OwnerForm As System.Windows.Forms.Form, ByVal WeekStart As Date, ByVal WeekNumber As Integer, ByVal IsSecondWeek As Boolean) As Boolean
        Dim CurrentRosterAPIv1 As SolriNia.Core.Roster
        Dim PrevRosterAPIv1 As SolriNia.Core.Roster
        Dim PrevRosterAPIv2_1 As ObsaTo.Core.Roster
        Dim CurrentRosterAPIv2_1 As ObsaTo.Core.Roster

        Dim pGroup As WelroDex.clGroups.clPayGroup
        Dim d As WelroDex.clHoursRoster
        Dim clRoster As WelroDex.clRoster

        Dim RosterHTML As String
        Dim SiteName As String
        Dim DateCellsHTML As String

        Dim DeptColor1 As Color 'dept column heading colour
        Dim DeptColor2 As Color 'dept column heading text colour
        Dim DeptColHeaderColor1 As String 'dept column heading colour in hex
        Dim DeptColHeaderColor2 As String 'dept column heading text colour in hex

        Dim SiteColor1 As Color 'site column heading colour
        Dim SiteColor2 As Color 'site column heading text colour
        Dim SiteColHeaderColor1 As String 'site column heading colour in hex
        Dim SiteColHeaderColor2 As String 'site column heading text colour in hex

        Dim RoleColor1 As Color 'column heading colour
        Dim RoleColor2 As Color 'column heading text colour
        Dim ColHeaderColor1 As String 'column heading colour in hex
        Dim ColHeaderColor2 As String 'column heading text colour in hex

        Dim PayGroupColor1 As Color 'paygroup column heading colour
        Dim PayGroupColor2 As Color 'paygroup column heading text colour
        Dim PayGroupColHeaderColor1 As String 'paygroup column heading colour in hex
        Dim PayGroupColHeaderColor2 As String 'paygroup column heading text colour in hex

        Dim DayNumber As Integer
        Dim deptIndex As Integer
        Dim siteIndex As Integer
        Dim allowanceIndex As Integer
        Dim RoleCounter As Integer

        Dim rowIndex As Integer
        Dim staffindex As Integer
        Dim StaffName As String
        Dim HideStaff As Boolean
        Dim ShiftsHTML As String
        Dim NotesHTML As String
        Dim StaffHTML As String
        Dim RowStyle As String
        Dim ShiftText As String
        Dim ShiftCollection As List(Of String)
        Dim ShiftLines As String
        Dim ShiftIndex As Integer
        Dim CellText As String
        Dim DayTimes As String

        ' Fresh objects per call; ReadRoster fills the four API roster objects, and clRoster is
        ' replaced by the converted roster below.
        d = New WelroDex.clHoursRoster
        clRoster = New WelroDex.clRoster

        CurrentRosterAPIv1 = New SolriNia.Core.Roster
        PrevRosterAPIv1 = New SolriNia.Core.Roster
        PrevRosterAPIv2_1 = New ObsaTo.Core.Roster
        CurrentRosterAPIv2_1 = New ObsaTo.Core.Roster

        ' In a second week the pay group is looked up at the fortnight's start, seven days before
        ' WeekStart, so both halves of a fortnight use the same group. For example, WeekStart 14th
        ' gives the group at the 7th.
        pGroup = WelroDex._comodFiles.Groups.At(If(IsSecondWeek, WeekStart.AddDays(-7), WeekStart))

        ' A second week is read as part of the fortnight that began seven days earlier. Its days
        ' are then found at offsets 7 to 13 from that start.
        If IsSecondWeek Then
            If WelroDex._comodSerialise.ReadRoster(OwnerForm, WeekStart.AddDays(-7), App.RosterHelpers.CurrentStaff, WelroDex._comodFiles.StaffAPI, CurrentRosterAPIv1, PrevRosterAPIv1, PrevRosterAPIv2_1, CurrentRosterAPIv2_1, clRoster, True, False, False, False, True, False) = False Then
                Return False
            End If

            ' The printable roster is built from CurrentRosterAPIv2_1 before the Published flags
            ' change. That same object is what WriteRoster saves and what GetWeek2 later narrows.
            clRoster = WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(WeekStart.AddDays(-7), CurrentRosterAPIv2_1)

            ' Offsets run from the fortnight start: -7 + 7 = 0 through -7 + 13 = 6, so exactly
            ' WeekStart through WeekStart + 6 are marked published, not the first half of the
            ' fortnight.
            For DayNumber = 7 To 13
                CurrentRosterAPIv2_1.Days(WeekStart.AddDays(-7 + DayNumber)).Published = True
            Next

            ' Saves the fortnight with the new Published flags. The clRoster passed here still
            ' covers the whole period, because it is narrowed to the second week only afterwards.
            WelroDex._comodSerialise.WriteRoster(OwnerForm, WeekStart.AddDays(-7), CurrentRosterAPIv1, PrevRosterAPIv1, False, WelroDex._comodFiles.StaffAPI, PrevRosterAPIv2_1, CurrentRosterAPIv2_1, clRoster, True, True, False)

            ' From here on clRoster holds only the second week, which is what FillFromRoster and
            ' the daily-notes section read.
            clRoster = clRoster.GetWeek2()
        Else
            If WelroDex._comodSerialise.ReadRoster(OwnerForm, WeekStart, App.RosterHelpers.CurrentStaff, WelroDex._comodFiles.StaffAPI, CurrentRosterAPIv1, PrevRosterAPIv1, PrevRosterAPIv2_1, CurrentRosterAPIv2_1, clRoster, True, False, False, False, True, False) = False Then
                Return False
            End If

            clRoster = WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(WeekStart, CurrentRosterAPIv2_1)

            ' Marks the seven days WeekStart to WeekStart + 6 published before saving the roster
            ' back.
            For DayNumber = 0 To 6
                CurrentRosterAPIv2_1.Days(WeekStart.AddDays(DayNumber)).Published = True
            Next

            WelroDex._comodSerialise.WriteRoster(OwnerForm, WeekStart, CurrentRosterAPIv1, PrevRosterAPIv1, False, WelroDex._comodFiles.StaffAPI, PrevRosterAPIv2_1, CurrentRosterAPIv2_1, clRoster, True, True, False)
        End If

        ' Turns the roster into one row per staff member with seven day entries each. The global
        ' sort, unassigned-shift and print-all-staff roster options decide which rows exist and in
        ' what order, and the staff loop below iterates those rows.
        d.FillFromRoster(WeekStart, pGroup, App.RosterHelpers.CurrentStaff, clRoster, New List(Of String), WelroDex._comodFiles.GlobalSettings.Roster.SortPrintedRoster, WelroDex._comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, WelroDex._comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, False, True)

        ' Sites(0) must exist. Its full name is used, falling back to the short name when the full
        ' name is empty.
        SiteName = WelroDex._comodFiles.GarviDex.Sites(0).FullSiteName
        If SiteName = "" Then
            SiteName = WelroDex._comodFiles.GarviDex.Sites(0).SiteName
        End If

        ' A combined roster with more than one site uses the configured index title instead of the
        ' first site's name; a single-site combined roster keeps the site name.
        If WelroDex._comodFiles.GarviDex.CombinedIRoster Then
            If WelroDex._comodFiles.GarviDex.Sites.Count > 1 Then
                SiteName = WelroDex._comodFiles.GarviDex.InternetRosterIndexTitle
            End If
        End If

        ' Fixed opening markup for the page, built from message-table texts in this order; the
        ' same opening sequence starts the index page.
        RosterHTML = GetMessageText(815902)
        Add(RosterHTML, GetMessageText(815968))
        Add(RosterHTML, GetMessageText(816214))
        Add(RosterHTML, GetMessageText(816324))
        Add(RosterHTML, GetMessageText(816340))
        Add(RosterHTML, GetMessageText(816382))
        Add(RosterHTML, GetMessageText(816518))
        Add(RosterHTML, GetMessageText(816594))
        Add(RosterHTML, GetMessageText(816678))
        Add(RosterHTML, GetMessageText(816786))
        Add(RosterHTML, GetMessageText(816880))
        Add(RosterHTML, GetMessageText(816996))
        Add(RosterHTML, GetMessageText(817070))
        Add(RosterHTML, GetMessageText(817082))
        Add(RosterHTML, GetMessageText(817102))
        Add(RosterHTML, GetMessageText(817158))
        Add(RosterHTML, GetMessageText(13352))
        Add(RosterHTML, GetMessageText(817186))
        Add(RosterHTML, GetMessageText(817214))
        Add(RosterHTML, GetMessageText(817268))
        Add(RosterHTML, GetMessageText(817356))
        Add(RosterHTML, GetMessageText(817396))
        Add(RosterHTML, GetMessageText(817430))
        Add(RosterHTML, GetMessageText(817458))
        Add(RosterHTML, GetMessageText(13352))
        Add(RosterHTML, GetMessageText(817484))
        Add(RosterHTML, GetMessageText(817102))
        Add(RosterHTML, GetMessageText(817514))
        Add(RosterHTML, GetMessageText(13352))
        Add(RosterHTML, GetMessageText(817542))
        Add(RosterHTML, GetMessageText(817214))
        Add(RosterHTML, GetMessageText(817268))
        Add(RosterHTML, GetMessageText(817356))
        Add(RosterHTML, GetMessageText(817396))
        Add(RosterHTML, GetMessageText(817580))
        Add(RosterHTML, GetMessageText(817458))
        Add(RosterHTML, GetMessageText(13352))
        Add(RosterHTML, GetMessageText(817608))
        Add(RosterHTML, GetMessageText(817628))
        Add(RosterHTML, GetMessageText(817666))
        Add(RosterHTML, GetMessageText(817698))
        Add(RosterHTML, GetMessageText(13352))
        Add(RosterHTML, GetMessageText(817740))
        Add(RosterHTML, GetMessageText(817666))
        Add(RosterHTML, GetMessageText(817758))
        Add(RosterHTML, GetMessageText(817698))
        Add(RosterHTML, GetMessageText(13352))
        Add(RosterHTML, GetMessageText(817812))
        Add(RosterHTML, GetMessageText(817666))
        Add(RosterHTML, GetMessageText(817834))
        Add(RosterHTML, GetMessageText(817698))
        Add(RosterHTML, GetMessageText(13352))

        ' Header entries per department or site, allowance and role are only added for combined
        ' rosters. Each entry holds the name with every occurrence of the message 4832 text
        ' removed, plus a background and a text colour in hex.
        If WelroDex._comodFiles.GarviDex.CombinedIRoster Then
            ' When departments are in use, each department gets an entry and sites get none;
            ' otherwise each site gets one instead.
            If WelroDex._comodFiles.Depts.Use Then
                For deptIndex = 0 To WelroDex._comodFiles.GarviDex.Departments.Count - 1
                    Add(RosterHTML, GetMessageText(817882) & WelroDex._comodFiles.GarviDex.Departments(deptIndex).Name.Replace(GetMessageText(4832), "") & GetMessageText(184102))
                    WelroDex._comodFiles.Colours.GetDeptColours(WelroDex._comodFiles.GarviDex.Departments(deptIndex).Name, DeptColor1, DeptColor2)
                    ' Builds the colour from the message 36696 text followed by the red, green and
                    ' blue bytes, each turned to hex by ToHexByte, for example R 255, G 8, B 0
                    ' gives FF, then padded 8, then padded 0.
                    DeptColHeaderColor1 = GetMessageText(36696) & ToHexByte(DeptColor1.R) & ToHexByte(DeptColor1.G) & ToHexByte(DeptColor1.B)
                    DeptColHeaderColor2 = GetMessageText(36696) & ToHexByte(DeptColor2.R) & ToHexByte(DeptColor2.G) & ToHexByte(DeptColor2.B)
                    Add(RosterHTML, GetMessageText(817892) & DeptColHeaderColor1 & GetMessageText(33868))
                    Add(RosterHTML, GetMessageText(817908) & DeptColHeaderColor2 & GetMessageText(33868))
                    Add(RosterHTML, GetMessageText(817698))
                    Add(RosterHTML, GetMessageText(13352))
                Next
            Else
                For siteIndex = 0 To WelroDex._comodFiles.GarviDex.Sites.Count - 1
                    Add(RosterHTML, GetMessageText(817882) & WelroDex._comodFiles.GarviDex.Sites(siteIndex).SiteName.Replace(GetMessageText(4832), "") & GetMessageText(184102))
                    ' Site colours are looked up through GetDeptColours using the site name, the
                    ' same lookup departments use.
                    WelroDex._comodFiles.Colours.GetDeptColours(WelroDex._comodFiles.GarviDex.Sites(siteIndex).SiteName, SiteColor1, SiteColor2)
                    SiteColHeaderColor1 = GetMessageText(36696) & ToHexByte(SiteColor1.R) & ToHexByte(SiteColor1.G) & ToHexByte(SiteColor1.B)
                    SiteColHeaderColor2 = GetMessageText(36696) & ToHexByte(SiteColor2.R) & ToHexByte(SiteColor2.G) & ToHexByte(SiteColor2.B)
                    Add(RosterHTML, GetMessageText(817892) & SiteColHeaderColor1 & GetMessageText(33868))
                    Add(RosterHTML, GetMessageText(817908) & SiteColHeaderColor2 & GetMessageText(33868))
                    Add(RosterHTML, GetMessageText(817698))
                    Add(RosterHTML, GetMessageText(13352))
                Next
            End If

            ' Every allowance in the site settings gets an entry, coloured by GetRoleColours under
            ' the allowance name.
            For allowanceIndex = 0 To WelroDex._comodFiles.SiteSettings.Allowances.Count - 1
                Add(RosterHTML, GetMessageText(817882) & WelroDex._comodFiles.SiteSettings.Allowances(allowanceIndex).Name.Replace(GetMessageText(4832), "") & GetMessageText(184102))
                WelroDex._comodFiles.Colours.GetRoleColours(WelroDex._comodFiles.SiteSettings.Allowances(allowanceIndex).Name, RoleColor1, RoleColor2)
                ColHeaderColor1 = GetMessageText(36696) & ToHexByte(RoleColor1.R) & ToHexByte(RoleColor1.G) & ToHexByte(RoleColor1.B)
                ColHeaderColor2 = GetMessageText(36696) & ToHexByte(RoleColor2.R) & ToHexByte(RoleColor2.G) & ToHexByte(RoleColor2.B)
                Add(RosterHTML, GetMessageText(817892) & ColHeaderColor1 & GetMessageText(33868))
                Add(RosterHTML, GetMessageText(817908) & ColHeaderColor2 & GetMessageText(33868))
                Add(RosterHTML, GetMessageText(817698))
                Add(RosterHTML, GetMessageText(13352))
            Next

            ' Every role of the pay group chosen above gets an entry, coloured by
            ' GetPayGroupColColours under the role name.
            For RoleCounter = 0 To pGroup.Roles.Count - 1
                Add(RosterHTML, GetMessageText(817882) & pGroup.Roles(RoleCounter).Name.Replace(GetMessageText(4832), "") & GetMessageText(184102))
                WelroDex._comodFiles.Colours.GetPayGroupColColours(pGroup.Roles(RoleCounter).Name, PayGroupColor1, PayGroupColor2)
                PayGroupColHeaderColor1 = GetMessageText(36696) & ToHexByte(PayGroupColor1.R) & ToHexByte(PayGroupColor1.G) & ToHexByte(PayGroupColor1.B)
                PayGroupColHeaderColor2 = GetMessageText(36696) & ToHexByte(PayGroupColor2.R) & ToHexByte(PayGroupColor2.G) & ToHexByte(PayGroupColor2.B)
                Add(RosterHTML, GetMessageText(817892) & PayGroupColHeaderColor1 & GetMessageText(33868))
                Add(RosterHTML, GetMessageText(817908) & PayGroupColHeaderColor2 & GetMessageText(33868))
                Add(RosterHTML, GetMessageText(817698))
                Add(RosterHTML, GetMessageText(13352))
            Next
        End If

        ' Fixed markup follows; the week start is inserted twice with format 818996.
        Add(RosterHTML, GetMessageText(817946))
        Add(RosterHTML, GetMessageText(817954))
        Add(RosterHTML, GetMessageText(13352))
        Add(RosterHTML, GetMessageText(817984))
        Add(RosterHTML, GetMessageText(818004))
        Add(RosterHTML, GetMessageText(13352))
        Add(RosterHTML, GetMessageText(818052))
        Add(RosterHTML, GetMessageText(818072))
        Add(RosterHTML, GetMessageText(818090))
        Add(RosterHTML, GetMessageText(817070))
        Add(RosterHTML, GetMessageText(818200))
        Add(RosterHTML, GetMessageText(818536))
        Add(RosterHTML, GetMessageText(818628))
        Add(RosterHTML, GetMessageText(818756))
        Add(RosterHTML, GetMessageText(818810) & Format(WeekStart, GetMessageText(818996)) & GetMessageText(819036))
        Add(RosterHTML, GetMessageText(819062))
        Add(RosterHTML, GetMessageText(819130))
        Add(RosterHTML, GetMessageText(819216) & Format(WeekStart, GetMessageText(818996)) & GetMessageText(819370))
        Add(RosterHTML, GetMessageText(819404))

        ' Adds markup for days 1 to 7. Odd days (1, 3, 5, 7) get the extra message 819624 text,
        ' even days get nothing there, and combined rosters add a third day-numbered entry.
        For DayNumber = 1 To 7
            Add(RosterHTML, GetMessageText(819540) & IIf(DayNumber Mod 2 = 1, GetMessageText(819624), "") & GetMessageText(819658))
            Add(RosterHTML, GetMessageText(819670) & CStr(DayNumber) & GetMessageText(819776))
            Add(RosterHTML, GetMessageText(819804) & CStr(DayNumber) & GetMessageText(819776))
            If WelroDex._comodFiles.GarviDex.CombinedIRoster Then
                Add(RosterHTML, GetMessageText(819912) & CStr(DayNumber) & GetMessageText(819776))
            End If
            Add(RosterHTML, GetMessageText(820020))
        Next

        Add(RosterHTML, GetMessageText(820090))
        Add(RosterHTML, GetMessageText(820166))
        Add(RosterHTML, GetMessageText(820238))
        Add(RosterHTML, GetMessageText(820336))
        Add(RosterHTML, GetMessageText(820424))
        Add(RosterHTML, GetMessageText(820480))
        Add(RosterHTML, GetMessageText(820518))
        Add(RosterHTML, GetMessageText(13352))
        Add(RosterHTML, GetMessageText(820556))
        Add(RosterHTML, GetMessageText(820578))
        Add(RosterHTML, GetMessageText(820594))
        Add(RosterHTML, GetMessageText(820642))
        Add(RosterHTML, GetMessageText(820658))
        Add(RosterHTML, GetMessageText(820698))
        Add(RosterHTML, GetMessageText(820732))
        ' The site name chosen above is inserted here, again at 300 and in the footer, so all
        ' three always show the same title.
        Add(RosterHTML, GetMessageText(820744) & SiteName & GetMessageText(820834))
        Add(RosterHTML, GetMessageText(820886))
        Add(RosterHTML, GetMessageText(820642))
        Add(RosterHTML, GetMessageText(820900))
        Add(RosterHTML, GetMessageText(820944))
        Add(RosterHTML, GetMessageText(820984) & SiteName & GetMessageText(820996))
        Add(RosterHTML, GetMessageText(821024) & Format(WeekStart, GetMessageText(818996)) & GetMessageText(51276))
        Add(RosterHTML, GetMessageText(821122))
        Add(RosterHTML, GetMessageText(821248))
        Add(RosterHTML, GetMessageText(821350))
        Add(RosterHTML, GetMessageText(821392))

        ' The seven date cells are built once per page and later copied into every staff row's
        ' StaffHTML. The same dates are also appended directly as the column headings.
        DateCellsHTML = ""
        For DayNumber = 0 To 6
            ' Dates use format 246070 for both the shared cells and the headings, so both show the
            ' same text for a given day.
            DateCellsHTML = DateCellsHTML & GetMessageText(154850) & Format(WeekStart.AddDays(DayNumber), GetMessageText(246070)) & GetMessageText(32296)
            Add(RosterHTML, GetMessageText(33286) & Format(WeekStart.AddDays(DayNumber), GetMessageText(246070)) & GetMessageText(33298))
        Next

        Add(RosterHTML, GetMessageText(33312))
        ' A fixed row of seven identical cells, one per day.
        Add(RosterHTML, GetMessageText(821424))
        Add(RosterHTML, GetMessageText(821464))
        Add(RosterHTML, GetMessageText(821498))
        Add(RosterHTML, GetMessageText(821498))
        Add(RosterHTML, GetMessageText(821498))
        Add(RosterHTML, GetMessageText(821498))
        Add(RosterHTML, GetMessageText(821498))
        Add(RosterHTML, GetMessageText(821498))
        Add(RosterHTML, GetMessageText(821498))
        Add(RosterHTML, GetMessageText(33312))

        ' A daily-notes row is added only when notes are enabled and the roster has at least one,
        ' so rosters without notes get no empty row.
        If WelroDex._comodFiles.GlobalSettings.Roster.UseDailyNotes Then
            If clRoster.ContainsDailyNotes("", False) Then
                Add(RosterHTML, GetMessageText(821520))
                Add(RosterHTML, GetMessageText(821464))
                For DayNumber = 0 To 6
                    ' Reads each day's note from clRoster by day number 0 to 6. In a second week
                    ' clRoster has already been narrowed by GetWeek2, so these are that week's
                    ' notes.
                    Add(RosterHTML, GetMessageText(33286) & clRoster.Days(DayNumber)("") & GetMessageText(33298))
                Next
                Add(RosterHTML, GetMessageText(33312))
            End If
        End If

        'loop through all staff
        For rowIndex = 0 To d.Rows.Count - 1
            ' A row whose staff code is not in CurrentStaff gets IndexOf -1. It keeps the message
            ' 16318 text plus the raw code as its name and is never hidden.
            staffindex = App.RosterHelpers.CurrentStaff.IndexOf(d.Rows(rowIndex).StaffCode, True)
            StaffName = GetMessageText(16318) & d.Rows(rowIndex).StaffCode
            HideStaff = False

            If staffindex <> -1 Then
                ' Known staff get their full name, with surname order taken from the inverted
                ' ShowSurnameLast option. Whether they are hidden is decided per signed-in user
                ' and staff code.
                StaffName = App.RosterHelpers.CurrentStaff(staffindex).FullName(Not WelroDex._comodFiles.LocOpts.ShowSurnameLast, True, False, False)
                HideStaff = RosterRules2.StaffRosterHelpers.IsHiddenOnPrintedRoster(WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(staffindex).Code)
            End If

            ' Hidden staff produce no markup at all. rowIndex still advances, so the row styling
            ' below follows the position in d.Rows, not the number of visible rows.
            If Not HideStaff Then
                ShiftsHTML = ""
                NotesHTML = ""

                For DayNumber = 0 To 6
                    ShiftCollection = New List(Of String)
                    ' Breaks are included unless BreakPrint is DO_NOT_PRINT_BREAKS. The call also
                    ' fills ShiftCollection with that day's shift lines, which are used just
                    ' below.
                    ShiftText = d.Rows(rowIndex).Days(DayNumber).GetInternetRosterTimeString(WelroDex._comodFiles.GarviDex, Not (WelroDex._comodFiles.GlobalSettings.Roster.BreakPrint = WelroDex.modEnums.enmBreakPrinting.DO_NOT_PRINT_BREAKS), ShiftCollection)
                    ' A day with no shifts gets the message 30410 text instead of an empty cell.
                    If ShiftText = "" Then
                        ShiftText = GetMessageText(30410)
                    End If
                    ShiftsHTML = ShiftsHTML & GetMessageText(154850) & ShiftText & GetMessageText(32296)

                    ShiftLines = ""
                    ' Joins the shift lines with the message 12504 text only between entries.
                    ' ["a","b","c"] gives "a" & s & "b" & s & "c", one line gives just that line,
                    ' and none gives "".
                    For ShiftIndex = 0 To ShiftCollection.Count - 1
                        If ShiftLines <> "" Then
                            ShiftLines &= GetMessageText(12504)
                        End If
                        ShiftLines = ShiftLines & ShiftCollection(ShiftIndex)
                    Next
                    NotesHTML = NotesHTML & GetMessageText(154850) & ShiftLines & GetMessageText(32296)
                Next

                ' Combines the name, the shared date cells, the seven shift cells and the seven
                ' note cells, closing with the name again. This block sits in the first cell of
                ' the visible row.
                StaffHTML = GetMessageText(821556) & StaffName & GetMessageText(32296) & DateCellsHTML & ShiftsHTML & NotesHTML & GetMessageText(821624) & StaffName & GetMessageText(821674)

                ' Even rowIndex values get style 821700 and odd ones 821686. For example, rows 0
                ' and 2 share one style and row 1 gets the other.
                RowStyle = GetMessageText(821686)
                If rowIndex Mod 2 = 0 Then
                    RowStyle = GetMessageText(821700)
                End If

                Add(RosterHTML, GetMessageText(821716) & RowStyle & GetMessageText(33400))
                Add(RosterHTML, GetMessageText(33286) & StaffHTML & GetMessageText(33298))

                ' The visible day cells use the clean time string with a throwaway list, so shift
                ' lines collected here are discarded. Break inclusion follows the same setting as
                ' above.
                For DayNumber = 0 To 6
                    CellText = ""
                    DayTimes = d.Rows(rowIndex).Days(DayNumber).GetCleanInternetRosterTimeString(WelroDex._comodFiles.GarviDex, Not (WelroDex._comodFiles.GlobalSettings.Roster.BreakPrint = WelroDex.modEnums.enmBreakPrinting.DO_NOT_PRINT_BREAKS), New List(Of String))
                    Add(RosterHTML, GetMessageText(821742) & CellText & GetMessageText(33400) & DayTimes & GetMessageText(33298))
                Next

                Add(RosterHTML, GetMessageText(33312))
            End If
        Next

        ' Closing markup: the site name, the time of generation formatted with 821912, and the
        ' same fixed closing sequence the index page ends with.
        Add(RosterHTML, GetMessageText(33326))
        Add(RosterHTML, GetMessageText(821772) & SiteName & GetMessageText(821838))
        Add(RosterHTML, GetMessageText(821874) & Format(Now, GetMessageText(821912)) & GetMessageText(51276))
        Add(RosterHTML, GetMessageText(820642))
        Add(RosterHTML, GetMessageText(820642))
        Add(RosterHTML, GetMessageText(821942))
        Add(RosterHTML, GetMessageText(820642))
        Add(RosterHTML, GetMessageText(822006))
        Add(RosterHTML, GetMessageText(822266))
        Add(RosterHTML, GetMessageText(16484))

        ' The file name is the message 125904 text, the week number and the message 822284 text.
        ' Week 1 therefore always names the first posted week, and a later run overwrites files
        ' with the same numbers.
        WriteWebFile(GetMessageText(125904) & WeekNumber.ToString() & GetMessageText(822284), RosterHTML)

        Return True
    End Function

    ''' <summary>
    ''' Converts one colour byte to hex text. One-digit results such as Hex(10) = "A" get the
    ''' message 5324 text put in front, while two-digit ones such as Hex(200) = "C8" are returned
    ''' unchanged.
    ''' </summary>
    Private Function ToHexByte(ByVal Value As Byte) As String
        Dim Temp As String

        Temp = Hex(Value)
        If Temp.Length = 1 Then
            Temp = GetMessageText(5324) & Temp
        End If

        ToHexByte = Temp
    End Function

    ''' <summary>
    ''' Writes the index page that lists the posted weeks, with the same title logic and opening and
    ''' closing markup as the week pages.
    ''' </summary>
    Private Sub WriteIndexPage()
        Dim SiteName As String
        Dim HTML As String
        Dim x As Integer
        Dim CurrentDate As Date
        Dim WeeksPrinted As Integer

        ' Same title rule as WriteWeekRoster: Sites(0) full name, then short name, then the index
        ' title for combined multi-site rosters.
        SiteName = WelroDex._comodFiles.GarviDex.Sites(0).FullSiteName
        If SiteName = "" Then
            SiteName = WelroDex._comodFiles.GarviDex.Sites(0).SiteName
        End If

        If WelroDex._comodFiles.GarviDex.CombinedIRoster Then
            If WelroDex._comodFiles.GarviDex.Sites.Count > 1 Then
                SiteName = WelroDex._comodFiles.GarviDex.InternetRosterIndexTitle
            End If
        End If

        HTML = GetMessageText(815902)
        Add(HTML, GetMessageText(815968))
        Add(HTML, GetMessageText(816214))
        Add(HTML, GetMessageText(816324))
        Add(HTML, GetMessageText(816340))
        Add(HTML, GetMessageText(816382))
        Add(HTML, GetMessageText(816518))
        Add(HTML, GetMessageText(816594))
        Add(HTML, GetMessageText(816678))
        Add(HTML, GetMessageText(816786))
        Add(HTML, GetMessageText(816880))
        Add(HTML, GetMessageText(818072))
        Add(HTML, GetMessageText(820578))
        Add(HTML, GetMessageText(820658))
        Add(HTML, GetMessageText(820698))
        Add(HTML, GetMessageText(820732))
        Add(HTML, GetMessageText(822296) & SiteName & GetMessageText(820834))
        Add(HTML, GetMessageText(820886))
        Add(HTML, GetMessageText(820642))
        Add(HTML, GetMessageText(820900))
        Add(HTML, GetMessageText(820944))
        Add(HTML, GetMessageText(822370) & SiteName & GetMessageText(822406))

        'find how many weeks have columns in this report
        WeeksPrinted = 0

        ' Uses the same cap and the same order as PostRosterWeeks, so entry N here describes the
        ' week written as file N there.
        For x = 0 To WeekStartDates.Count - 1
            If WeeksPrinted >= WelroDex._comodFiles.SiteSettings.InternetRosterNumberOfWeeksToPost Then
                Exit For
            End If

            CurrentDate = CDate(WeekStartDates.Item(x))

            ' Each entry shows the week number and a date range from the start to start + 6, both
            ' formatted with 22826. For example, a week starting on the 3rd runs to the 9th.
            Add(HTML, GetMessageText(822420) & CStr(WeeksPrinted + 1) & GetMessageText(822484) & Format(CurrentDate, GetMessageText(22826)) & GetMessageText(25248) & Format(CurrentDate.AddDays(6), GetMessageText(22826)) & GetMessageText(822500))

            WeeksPrinted += 1
        Next

        Add(HTML, GetMessageText(820642))
        Add(HTML, GetMessageText(820642))
        Add(HTML, GetMessageText(821942))
        Add(HTML, GetMessageText(820642))
        Add(HTML, GetMessageText(822006))
        Add(HTML, GetMessageText(822266))
        Add(HTML, GetMessageText(16484))

        ' The index is saved under the fixed name from message 822520 and recorded in WebFiles
        ' like every other page.
        WriteWebFile(GetMessageText(822520), HTML)
    End Sub

    ''' <summary>
    ''' Saves Content to WebFolder under FileName, replacing any existing file because the append
    ''' flag is False, then records FileName in WebFiles.
    ''' </summary>
    Private Sub WriteWebFile(ByVal FileName As String, ByVal Content As String)
        Dim index As Integer
        Dim bytes() As Byte
        Dim path As String

        ' WebFolder must already be set; the message 17466 text sits between folder and file name,
        ' as in PathPair.FullPath.
        path = WebFolder & GetMessageText(17466) & FileName

        ' Makes one byte per character, so the file length always equals Content.Length. An empty
        ' Content makes a zero-length array and an empty file.
        bytes = New Byte(Content.Length - 1) {}
        For index = 0 To Content.Length - 1
            ' Each byte is the Asc value of that single character converted with CByte, so every
            ' character is written as exactly one byte.
            bytes(index) = CByte(Asc(Content.Substring(index, 1)))
        Next

        My.Computer.FileSystem.WriteAllBytes(path, bytes, False)

        ' The name is recorded only after WriteAllBytes returns, so a failed write leaves WebFiles
        ' unchanged.
        WebFiles.Add(FileName)
    End Sub

    ''' <summary>
    ''' Writes a page of fixed message-table text. Its only variable content is the configured
    ''' internet-roster username and password, placed between message texts.
    ''' </summary>
    Private Sub WriteFtpSetupPage()
        Dim HTML As String

        HTML = GetMessageText(822542)
        Add(HTML, GetMessageText(822556))
        ' Both settings are inserted exactly as stored.
        Add(HTML, GetMessageText(32296) & WelroDex._comodFiles.SiteSettings.InternetRosterUsername & GetMessageText(822614) & WelroDex._comodFiles.SiteSettings.InternetRosterPassword & GetMessageText(32296))
        Add(HTML, GetMessageText(822630))
        Add(HTML, GetMessageText(822638))
        Add(HTML, GetMessageText(822700))
        Add(HTML, GetMessageText(822808))
        Add(HTML, GetMessageText(822920))
        Add(HTML, GetMessageText(823058))
        Add(HTML, GetMessageText(823120))
        Add(HTML, GetMessageText(823254))
        Add(HTML, GetMessageText(823406))
        Add(HTML, GetMessageText(823488))
        Add(HTML, GetMessageText(823602))
        Add(HTML, GetMessageText(823488))
        Add(HTML, GetMessageText(823660))
        Add(HTML, GetMessageText(823706))
        Add(HTML, GetMessageText(823850))
        Add(HTML, GetMessageText(823874))
        Add(HTML, GetMessageText(823934))
        Add(HTML, GetMessageText(824054))
        Add(HTML, GetMessageText(824126))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(824144))
        Add(HTML, GetMessageText(824248))
        Add(HTML, GetMessageText(824288))
        Add(HTML, GetMessageText(824386))
        ' The rest of this page is fixed text in a set order; changing any number here changes the
        ' page for every site.
        Add(HTML, GetMessageText(629894))
        Add(HTML, GetMessageText(816324))
        Add(HTML, GetMessageText(824394))
        Add(HTML, GetMessageText(824510))
        Add(HTML, GetMessageText(824618))
        Add(HTML, GetMessageText(818072))
        Add(HTML, GetMessageText(820578))
        Add(HTML, GetMessageText(824712))
        Add(HTML, GetMessageText(824730))
        Add(HTML, GetMessageText(818052))
        Add(HTML, GetMessageText(824802))
        Add(HTML, GetMessageText(824846))
        Add(HTML, GetMessageText(824950))
        Add(HTML, GetMessageText(825066))
        Add(HTML, GetMessageText(825246))
        Add(HTML, GetMessageText(825294))
        Add(HTML, GetMessageText(825512))
        Add(HTML, GetMessageText(822266))
        Add(HTML, GetMessageText(16484))
        ' The page's opening text 822542 appears again here, so it occurs twice in the output.
        Add(HTML, GetMessageText(822542))
        Add(HTML, GetMessageText(825530))
        Add(HTML, GetMessageText(825576))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(825592))
        Add(HTML, GetMessageText(825646))
        Add(HTML, GetMessageText(825728))
        Add(HTML, GetMessageText(825870))
        Add(HTML, GetMessageText(825942))
        Add(HTML, GetMessageText(826060))
        Add(HTML, GetMessageText(826206))
        Add(HTML, GetMessageText(826290))
        Add(HTML, GetMessageText(826300))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(826400))
        Add(HTML, GetMessageText(826416))
        Add(HTML, GetMessageText(826498))
        Add(HTML, GetMessageText(826618))
        Add(HTML, GetMessageText(826788))
        Add(HTML, GetMessageText(826888))
        Add(HTML, GetMessageText(826952))
        Add(HTML, GetMessageText(827022))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(826400))
        Add(HTML, GetMessageText(827074))
        Add(HTML, GetMessageText(827146))
        Add(HTML, GetMessageText(827216))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(827278))
        Add(HTML, GetMessageText(827334))
        Add(HTML, GetMessageText(827368))
        Add(HTML, GetMessageText(827458))
        Add(HTML, GetMessageText(827548))
        Add(HTML, GetMessageText(827626))
        Add(HTML, GetMessageText(827658))
        Add(HTML, GetMessageText(827698))
        Add(HTML, GetMessageText(827760))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(827854))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(827870))
        Add(HTML, GetMessageText(827216))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(824386))

        ' Saved under the fixed name from message 827902.
        WriteWebFile(GetMessageText(827902), HTML)
    End Sub

    ''' <summary>
    ''' Writes a page made entirely of message-table text with no settings or roster data. Every run
    ''' produces the same content, saved under the fixed name from message 835736.
    ''' </summary>
    Private Sub WriteFtpAdvicePage()
        Dim HTML As String

        HTML = GetMessageText(827926)
        Add(HTML, GetMessageText(827964))
        ' The message 4832 text removed from names in WriteWeekRoster is written into this page
        ' as-is.
        Add(HTML, GetMessageText(4832))
        Add(HTML, GetMessageText(828004))
        Add(HTML, GetMessageText(184102))
        Add(HTML, GetMessageText(828030))
        Add(HTML, GetMessageText(828070))
        Add(HTML, GetMessageText(828096))
        Add(HTML, GetMessageText(828122))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828148))
        Add(HTML, GetMessageText(184102))
        Add(HTML, GetMessageText(828030))
        Add(HTML, GetMessageText(828174))
        Add(HTML, GetMessageText(828200))
        Add(HTML, GetMessageText(828122))
        Add(HTML, GetMessageText(828226))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828260))
        Add(HTML, GetMessageText(184102))
        Add(HTML, GetMessageText(828030))
        Add(HTML, GetMessageText(828286))
        Add(HTML, GetMessageText(828312))
        Add(HTML, GetMessageText(828122))
        Add(HTML, GetMessageText(828226))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828338))
        Add(HTML, GetMessageText(184102))
        Add(HTML, GetMessageText(828030))
        Add(HTML, GetMessageText(828364))
        Add(HTML, GetMessageText(828096))
        Add(HTML, GetMessageText(828122))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828390))
        Add(HTML, GetMessageText(184102))
        Add(HTML, GetMessageText(828030))
        Add(HTML, GetMessageText(828070))
        Add(HTML, GetMessageText(828096))
        Add(HTML, GetMessageText(828122))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828416))
        Add(HTML, GetMessageText(184102))
        Add(HTML, GetMessageText(828030))
        Add(HTML, GetMessageText(828070))
        Add(HTML, GetMessageText(828096))
        Add(HTML, GetMessageText(828122))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828442))
        Add(HTML, GetMessageText(184102))
        Add(HTML, GetMessageText(828030))
        Add(HTML, GetMessageText(828468))
        Add(HTML, GetMessageText(828490))
        Add(HTML, GetMessageText(828122))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828514))
        Add(HTML, GetMessageText(184102))
        Add(HTML, GetMessageText(828030))
        Add(HTML, GetMessageText(828540))
        Add(HTML, GetMessageText(828566))
        Add(HTML, GetMessageText(828122))
        Add(HTML, GetMessageText(828226))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828592))
        Add(HTML, GetMessageText(184102))
        Add(HTML, GetMessageText(828030))
        Add(HTML, GetMessageText(828618))
        Add(HTML, GetMessageText(828566))
        Add(HTML, GetMessageText(828122))
        Add(HTML, GetMessageText(828226))
        Add(HTML, GetMessageText(13352))
        ' Sections below follow the same pattern: fixed texts separated by repeated entries such
        ' as 13352, in a set order.
        Add(HTML, GetMessageText(4832))
        Add(HTML, GetMessageText(828644))
        Add(HTML, GetMessageText(828700))
        Add(HTML, GetMessageText(828708))
        Add(HTML, GetMessageText(828730))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828754))
        Add(HTML, GetMessageText(828770))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828792))
        Add(HTML, GetMessageText(828812))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828844))
        Add(HTML, GetMessageText(828812))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(828876))
        Add(HTML, GetMessageText(817268))
        Add(HTML, GetMessageText(828892))
        Add(HTML, GetMessageText(817396))
        Add(HTML, GetMessageText(828932))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(4832))
        Add(HTML, GetMessageText(828988))
        Add(HTML, GetMessageText(829050))
        Add(HTML, GetMessageText(829074))
        Add(HTML, GetMessageText(829106))
        Add(HTML, GetMessageText(829134))
        Add(HTML, GetMessageText(829172))
        Add(HTML, GetMessageText(829226))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(829280))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(829332))
        Add(HTML, GetMessageText(829106))
        Add(HTML, GetMessageText(829374))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(4832))
        Add(HTML, GetMessageText(829408))
        Add(HTML, GetMessageText(829462))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(829106))
        Add(HTML, GetMessageText(829482))
        Add(HTML, GetMessageText(829512))
        Add(HTML, GetMessageText(828730))
        Add(HTML, GetMessageText(817758))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(4832))
        Add(HTML, GetMessageText(829538))
        Add(HTML, GetMessageText(829632))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(829648))
        Add(HTML, GetMessageText(829678))
        Add(HTML, GetMessageText(829706))
        Add(HTML, GetMessageText(829760))
        Add(HTML, GetMessageText(829900))
        Add(HTML, GetMessageText(829960))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(829996))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(830018))
        Add(HTML, GetMessageText(830054))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(830102))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(828812))
        Add(HTML, GetMessageText(830130))
        Add(HTML, GetMessageText(830196))
        Add(HTML, GetMessageText(830262))
        Add(HTML, GetMessageText(817628))
        Add(HTML, GetMessageText(830296))
        Add(HTML, GetMessageText(829678))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(830336))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(828812))
        Add(HTML, GetMessageText(830370))
        Add(HTML, GetMessageText(830404))
        Add(HTML, GetMessageText(830450))
        Add(HTML, GetMessageText(828770))
        Add(HTML, GetMessageText(830516))
        Add(HTML, GetMessageText(830556))
        Add(HTML, GetMessageText(829760))
        Add(HTML, GetMessageText(830598))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(830656))
        Add(HTML, GetMessageText(830698))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(830746))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(830790))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(830832))
        Add(HTML, GetMessageText(829074))
        Add(HTML, GetMessageText(829106))
        Add(HTML, GetMessageText(830864))
        Add(HTML, GetMessageText(830892))
        Add(HTML, GetMessageText(830946))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(830980))
        Add(HTML, GetMessageText(831016))
        Add(HTML, GetMessageText(817396))
        Add(HTML, GetMessageText(830698))
        Add(HTML, GetMessageText(831056))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(831094))
        Add(HTML, GetMessageText(817628))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(831134))
        Add(HTML, GetMessageText(830698))
        Add(HTML, GetMessageText(828770))
        Add(HTML, GetMessageText(831152))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(831188))
        Add(HTML, GetMessageText(831226))
        Add(HTML, GetMessageText(831268))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(831292))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(831306))
        Add(HTML, GetMessageText(817430))
        Add(HTML, GetMessageText(829332))
        Add(HTML, GetMessageText(831334))
        ' The order of these Add calls is the order of the page, because Add only ever appends to
        ' the end of HTML.
        Add(HTML, GetMessageText(831372))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(831408))
        Add(HTML, GetMessageText(4832))
        Add(HTML, GetMessageText(831538))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(831564))
        Add(HTML, GetMessageText(831608))
        Add(HTML, GetMessageText(831638))
        Add(HTML, GetMessageText(831668))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(831704))
        Add(HTML, GetMessageText(831732))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(831774))
        Add(HTML, GetMessageText(831840))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(831872))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(831892))
        Add(HTML, GetMessageText(831920))
        Add(HTML, GetMessageText(831732))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(831960))
        Add(HTML, GetMessageText(831984))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(832020))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(831892))
        Add(HTML, GetMessageText(831732))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(832036))
        Add(HTML, GetMessageText(831984))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(832056))
        Add(HTML, GetMessageText(832116))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(832142))
        Add(HTML, GetMessageText(832184))
        Add(HTML, GetMessageText(832212))
        Add(HTML, GetMessageText(832352))
        Add(HTML, GetMessageText(832412))
        Add(HTML, GetMessageText(832456))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(832496))
        Add(HTML, GetMessageText(831984))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(832532))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(832556))
        Add(HTML, GetMessageText(832582))
        Add(HTML, GetMessageText(829226))
        Add(HTML, GetMessageText(832610))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(832650))
        Add(HTML, GetMessageText(829306))
        Add(HTML, GetMessageText(832676))
        Add(HTML, GetMessageText(828730))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(832704))
        Add(HTML, GetMessageText(4832))
        Add(HTML, GetMessageText(832834))
        Add(HTML, GetMessageText(830130))
        Add(HTML, GetMessageText(832846))
        Add(HTML, GetMessageText(832882))
        Add(HTML, GetMessageText(832916))
        Add(HTML, GetMessageText(832952))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(832994))
        Add(HTML, GetMessageText(833014))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833046))
        Add(HTML, GetMessageText(833062))
        Add(HTML, GetMessageText(830404))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833096))
        Add(HTML, GetMessageText(833062))
        Add(HTML, GetMessageText(833124))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833180))
        Add(HTML, GetMessageText(832116))
        Add(HTML, GetMessageText(833190))
        Add(HTML, GetMessageText(832882))
        Add(HTML, GetMessageText(831372))
        Add(HTML, GetMessageText(831732))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833226))
        Add(HTML, GetMessageText(830262))
        Add(HTML, GetMessageText(817628))
        Add(HTML, GetMessageText(833258))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833298))
        Add(HTML, GetMessageText(833062))
        Add(HTML, GetMessageText(830404))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833314))
        Add(HTML, GetMessageText(833062))
        Add(HTML, GetMessageText(833124))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833340))
        Add(HTML, GetMessageText(833014))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833360))
        Add(HTML, GetMessageText(833374))
        Add(HTML, GetMessageText(833062))
        Add(HTML, GetMessageText(817628))
        Add(HTML, GetMessageText(833410))
        Add(HTML, GetMessageText(832116))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833450))
        Add(HTML, GetMessageText(833062))
        Add(HTML, GetMessageText(830404))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833464))
        Add(HTML, GetMessageText(833492))
        Add(HTML, GetMessageText(833124))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833528))
        Add(HTML, GetMessageText(833552))
        Add(HTML, GetMessageText(833590))
        Add(HTML, GetMessageText(833632))
        Add(HTML, GetMessageText(817628))
        Add(HTML, GetMessageText(830404))
        Add(HTML, GetMessageText(831732))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833664))
        Add(HTML, GetMessageText(833124))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833690))
        Add(HTML, GetMessageText(4832))
        Add(HTML, GetMessageText(833746))
        Add(HTML, GetMessageText(833776))
        Add(HTML, GetMessageText(833862))
        Add(HTML, GetMessageText(832882))
        Add(HTML, GetMessageText(828892))
        Add(HTML, GetMessageText(833924))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(833958))
        Add(HTML, GetMessageText(833972))
        Add(HTML, GetMessageText(830404))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834004))
        Add(HTML, GetMessageText(833014))
        Add(HTML, GetMessageText(833124))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834028))
        Add(HTML, GetMessageText(834076))
        Add(HTML, GetMessageText(834164))
        Add(HTML, GetMessageText(817396))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834198))
        Add(HTML, GetMessageText(830262))
        Add(HTML, GetMessageText(834218))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834250))
        Add(HTML, GetMessageText(834270))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834304))
        Add(HTML, GetMessageText(4832))
        Add(HTML, GetMessageText(834416))
        Add(HTML, GetMessageText(834450))
        Add(HTML, GetMessageText(834486))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834522))
        Add(HTML, GetMessageText(834538))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834574))
        Add(HTML, GetMessageText(834598))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834652))
        Add(HTML, GetMessageText(831056))
        Add(HTML, GetMessageText(834668))
        Add(HTML, GetMessageText(834704))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834746))
        Add(HTML, GetMessageText(831056))
        Add(HTML, GetMessageText(834668))
        Add(HTML, GetMessageText(834704))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834774))
        Add(HTML, GetMessageText(4832))
        Add(HTML, GetMessageText(834886))
        Add(HTML, GetMessageText(834164))
        Add(HTML, GetMessageText(817396))
        Add(HTML, GetMessageText(834896))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834924))
        Add(HTML, GetMessageText(834940))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(834994))
        Add(HTML, GetMessageText(830404))
        Add(HTML, GetMessageText(835008))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(835040))
        Add(HTML, GetMessageText(835066))
        Add(HTML, GetMessageText(833124))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(835100))
        Add(HTML, GetMessageText(835196))
        Add(HTML, GetMessageText(835218))
        Add(HTML, GetMessageText(829074))
        Add(HTML, GetMessageText(833374))
        Add(HTML, GetMessageText(835246))
        Add(HTML, GetMessageText(832882))
        Add(HTML, GetMessageText(835286))
        Add(HTML, GetMessageText(835322))
        Add(HTML, GetMessageText(835350))
        Add(HTML, GetMessageText(835378))
        Add(HTML, GetMessageText(835416))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(835452))
        Add(HTML, GetMessageText(832882))
        Add(HTML, GetMessageText(830404))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(835476))
        Add(HTML, GetMessageText(832882))
        Add(HTML, GetMessageText(833124))
        Add(HTML, GetMessageText(13352))
        Add(HTML, GetMessageText(835512))
        Add(HTML, GetMessageText(835536))
        Add(HTML, GetMessageText(835590))
        Add(HTML, GetMessageText(835636))
        Add(HTML, GetMessageText(835246))
        Add(HTML, GetMessageText(835676))
        Add(HTML, GetMessageText(835706))
        Add(HTML, GetMessageText(833924))
        Add(HTML, GetMessageText(817628))
        Add(HTML, GetMessageText(13352))

        ' Saved under the fixed name from message 835736 and added to WebFiles.
        WriteWebFile(GetMessageText(835736), HTML)
    End Sub

    ''' <summary>
    ''' Holds a folder and file name plus a Prefix that FullPath does not use.
    ''' </summary>
    Private Class PathPair
        Public Prefix As String
        Public Folder As String
        Public FileName As String

        Public ReadOnly Property FullPath As String
            Get
                ' Joins the folder and file name with the message 17466 text, the same way
                ' WriteWebFile builds its path.
                Return Folder & GetMessageText(17466) & FileName
            End Get
        End Property
    End Class

End Module
End Namespace

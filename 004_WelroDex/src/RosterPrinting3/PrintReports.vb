' Builds printable report sections and list-view contents about staff attendance and availability
' for the current day, plus per-staff clock-time and timesheet history sections.
' BuildPrintSections reads the staff list once and stores it in the module field SelStaff.
' AddPerItemSections and AddSectionsForList then reuse that field, so BuildPrintSections has to
' have succeeded before either is called. OnSiteReport and ClockingsReport turn today's clock
' entries into rows of a clPrintData.SectionDetail, filtered by association areas and optionally
' split into on-site and mobile groups. FillRosterListView colours staff by today's status from
' roster and availability data, and FillRosterDaysListView lists today's shifts.
' AddListViewSections can then print either list view.
Imports WelroDex
Imports RosterRules2
Imports App

Namespace RosterPrinting3
Module PrintReports

    ''' <summary>
    ''' Staff list captured by BuildPrintSections. AddPerItemSections and AddSectionsForList read it
    ''' instead of taking staff as a parameter, so they see whatever the last successful
    ''' BuildPrintSections call stored, or Nothing before any call.
    ''' </summary>
    Private SelStaff As clStaff

    ''' <summary>
    ''' Reads staff for the first site and converts them to a clStaff for printing. It then builds
    ''' three alternative print jobs, each with one section: the standard on-site list, the
    ''' two-pages-wide on-site list and the clockings table. Returns False when ReadStaff fails,
    ''' leaving the ByRef outputs and SelStaff untouched; otherwise returns True with all three
    ''' outputs set.
    ''' </summary>
    Public Function BuildPrintSections(ByVal iFrom As System.Windows.Forms.Form,
                                       ByRef oFrom As clPrintData,
                                       ByRef oFromTwoPagesWide As clPrintData,
                                       ByRef oFromBlank As clPrintData,
                                       ByVal iSelStaff As clStaff,
                                       ByVal iAssociationAreas As List(Of String)) As Boolean

        Dim lStaffs As New ObsaTo.Core.StaffList()
        ' A failed read stops here, before SelStaff is replaced, so any previously stored staff
        ' list stays in place.
        If _comodSerialise.ReadStaff(iFrom, _comodMain.gbUsingSiteLevelDepartments, False, _comodFiles.GarviDex.Sites(0).SiteName, iSelStaff, Nothing, lStaffs, False, False, False, True, True, False, True, Nothing, False) = False Then Return False
        ' The parameter is reassigned to the converted list; because it is ByVal, the caller's
        ' variable keeps its original object.
        iSelStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(lStaffs)

        ' Stored for the later per-item and list calls, which take no staff argument.
        SelStaff = iSelStaff

        ' Sections are built into locals and assigned to the ByRef outputs only at the end, so the
        ' outputs change only after all three sections are built.
        Dim lFrom As New clPrintData()
        Dim lFromTwoPagesWide As New clPrintData()
        Dim lFromBlank As New clPrintData()
        lFrom.Sections.Add(OnSiteReport(iSelStaff, False, iAssociationAreas))
        lFromTwoPagesWide.Sections.Add(OnSiteReport(iSelStaff, True, iAssociationAreas))
        ' The blank variant holds the clockings table, not an on-site list, and is built with the
        ' two-pages-wide flag set to True.
        lFromBlank.Sections.Add(ClockingsReport(iSelStaff, True, iAssociationAreas))

        oFrom = lFrom
        oFromTwoPagesWide = lFromTwoPagesWide
        oFromBlank = lFromBlank

        Return True

    End Function

    ''' <summary>
    ''' Replaces ioFrom with a new print job for the stored SelStaff. With iPerArea, each
    ''' association area gets its own two-pages-wide section built with iHideEmpty True, and
    ''' iFromBlank chooses clockings instead of on-site lists. Without iPerArea a single section is
    ''' built, and iTwoPagesWide takes precedence over iFromBlank. Example: iPerArea False,
    ''' iTwoPagesWide True and iFromBlank True yields one two-pages-wide on-site section.
    ''' </summary>
    Public Sub AddPerItemSections(ByVal iTwoPagesWide As Boolean,
                                  ByVal iFromBlank As Boolean,
                                  ByVal iAssociationAreas As List(Of String),
                                  ByRef ioFrom As clPrintData,
                                  ByVal iSplitMobile As Boolean,
                                  ByVal iPerArea As Boolean,
                                  ByRef ioResult As Boolean)
        ' Any previous contents of ioFrom are discarded, not appended to.
        ioFrom = New clPrintData()
        If iPerArea Then
            If iFromBlank Then
                For lIndex As Integer = 0 To iAssociationAreas.Count - 1
                    ' A one-element list makes the area filter inside the report match only this
                    ' area.
                    Dim lAreas As New List(Of String)
                    lAreas.Add(iAssociationAreas(lIndex))
                    Dim lFrom As clPrintData.SectionDetail = ClockingsReport(SelStaff, True, lAreas, iSplitMobile, True)
                    ' AutoResize is set only on per-area sections; the single-section paths below
                    ' leave it as constructed.
                    lFrom.AutoResize = True
                    ' Only sections that produced rows are kept.
                    If lFrom.Rows.Count > 0 Then
                        ioFrom.Sections.Add(lFrom)
                    End If
                Next
            Else
                For lIndex As Integer = 0 To iAssociationAreas.Count - 1
                    Dim lAreas As New List(Of String)
                    lAreas.Add(iAssociationAreas(lIndex))
                    ' Per-area on-site sections always use the two-pages-wide layout, whatever
                    ' iTwoPagesWide says. iHideEmpty True suppresses the placeholder row, so an
                    ' area with nobody listed yields zero rows and is dropped by the check below.
                    Dim lFrom As clPrintData.SectionDetail = OnSiteReport(SelStaff, True, lAreas, iSplitMobile, True)
                    lFrom.AutoResize = True
                    If lFrom.Rows.Count > 0 Then
                        ioFrom.Sections.Add(lFrom)
                    End If
                Next
            End If
        ElseIf iTwoPagesWide Then
            ' One section covering all the given association areas; the mobile split is still
            ' passed through.
            ioFrom.Sections.Add(OnSiteReport(SelStaff, True, iAssociationAreas, iSplitMobile))
        ElseIf iFromBlank Then
            ioFrom.Sections.Add(ClockingsReport(SelStaff, True, iAssociationAreas, iSplitMobile))
        Else
            ioFrom.Sections.Add(OnSiteReport(SelStaff, False, iAssociationAreas, iSplitMobile))
        End If
    End Sub

    ''' <summary>
    ''' Builds a one-section print job from the stored SelStaff for the chosen areas. Two-pages-wide
    ''' takes precedence over the blank clockings layout, and the standard on-site list is the
    ''' fallback. ioFrom is replaced, and the result depends on BuildPrintSections having stored
    ''' SelStaff first.
    ''' </summary>
    Public Sub AddSectionsForList(ByVal iFrom As System.Windows.Forms.Form,
                                  ByRef oFrom As clPrintData,
                                  ByVal iAreasSelected As List(Of String),
                                  ByVal iFromBlank As Boolean,
                                  ByVal iFortnightly As Boolean,
                                  ByVal iFromTwoPagesWide As Boolean,
                                  ByVal iSplitMobile As Boolean)

        oFrom = New clPrintData()
        If iFromTwoPagesWide Then
            oFrom.Sections.Add(OnSiteReport(SelStaff, True, iAreasSelected, iSplitMobile))
        ElseIf iFromBlank Then
            oFrom.Sections.Add(ClockingsReport(SelStaff, True, iAreasSelected, iSplitMobile))
        Else
            oFrom.Sections.Add(OnSiteReport(SelStaff, False, iAreasSelected, iSplitMobile))
        End If
    End Sub

    ''' <summary>
    ''' Builds a section that lists each qualifying staff member once, with the time of their last
    ''' clock event today and, when departments are in use, the department. A staff member is kept
    ''' when they pass the association-area filter and their effective department (lWage) is in the
    ''' area list. With iSplitMobile, staff whose last clock is mobile go into a separate block
    ''' after the on-site lines. iHideEmpty only controls the placeholder row shown when both lists
    ''' end up empty.
    ''' </summary>
    Private Function OnSiteReport(ByVal iSelStaff As clStaff, ByVal iTwoPagesWide As Boolean, ByVal iAssociationAreas As List(Of String), Optional ByVal iSplitMobile As Boolean = False, Optional ByVal iHideEmpty As Boolean = False) As clPrintData.SectionDetail
        Dim lOnSite As New List(Of String)
        Dim lMobile As New List(Of String)
        ' Title is a string-table prefix plus the current time formatted with a string-table
        ' pattern; the numeric arguments go straight to the section constructor.
        Dim lsd As New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(522904) & Format(Now, StringTable.StringTable.GetMessageText(522936)), 50, 28, 100, False)

        ' A single bold heading cell, so the section has one column.
        Dim gdf As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        gdf.Cells.AddText(StringTable.StringTable.GetMessageText(29224))
        lsd.HeadingRows.Add(gdf)

        ' Accumulates each emitted staff code followed by the separator from entry 4824. It is
        ' used to emit every code at most once across both the on-site and mobile lists.
        Dim lastCode As String = ""

        Dim ClockInfoForDay As clClockTimes.clDay
        ' Clock data for today, for the session user and this staff list.
        ClockInfoForDay = _comodMain.GetClockInfoForDay(Cloud.Session.modSession.Username, iSelStaff, Now, iTwoPagesWide)

        For Each lEntry As clClockTimes.clEntry In ClockInfoForDay.Entries
            ' Only entries for which this default-member call with GarviDex returns True are
            ' reported.
            If lEntry(_comodFiles.GarviDex) Then
                ' lWage starts as the staff member's first department.
                Dim lWage As String = StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, lEntry.StaffCode)
                ' The department on the last clock event replaces lWage when it is non-empty, so a
                ' clock in another department wins.
                If lEntry.ClockTimes(lEntry.ClockTimes.Count - 1).Department <> "" Then lWage = lEntry.ClockTimes(lEntry.ClockTimes.Count - 1).Department

                Dim associationAreaContainsStaffCode As Boolean = False
                ' A missing or empty area list lets every entry through; otherwise any one of the
                ' staff member's departments matching any area is enough.
                If iAssociationAreas IsNot Nothing AndAlso iAssociationAreas.Count > 0 Then
                    For lArea As Integer = 0 To iAssociationAreas.Count - 1
                        If StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, lEntry.StaffCode).Contains(iAssociationAreas(lArea)) Then
                            associationAreaContainsStaffCode = True
                            Exit For
                        End If
                    Next
                Else
                    associationAreaContainsStaffCode = True
                End If

                If associationAreaContainsStaffCode Then
                    ' On-site line when the last clock is not mobile, or when mobile splitting is
                    ' off, so that mobile staff are then listed here too.
                    If Not lEntry.ClockTimes(lEntry.ClockTimes.Count - 1).IsMobile OrElse Not iSplitMobile Then
                        ' Wrapping both sides in the separator makes the test match whole codes
                        ' only. With separator S and lastCode "A1SB12S", the haystack is
                        ' "SA1SB12S". Probing code B1 looks for "SB1S", which is absent, whereas a
                        ' plain Contains on "B1" would match inside B12.
                        If Not (StringTable.StringTable.GetMessageText(4824) & lastCode).Contains(StringTable.StringTable.GetMessageText(4824) & lEntry.StaffCode & StringTable.StringTable.GetMessageText(4824)) Then
                            ' A second filter on the effective department, separate from the
                            ' staff-department test above. When areas are given, a staff member
                            ' whose lWage is not itself in the list is skipped even if another of
                            ' their departments matched.
                            If iAssociationAreas.Count = 0 OrElse iAssociationAreas.Contains(lWage) Then
                                lastCode = lastCode & lEntry.StaffCode & StringTable.StringTable.GetMessageText(4824)
                                ' The last clock event's time is used, whether that event is an in
                                ' or an out clock.
                                Dim lHour As Integer = lEntry.ClockTimes(lEntry.ClockTimes.Count - 1).Time.Hour
                                Dim lAmPm As String = StringTable.StringTable.GetMessageText(210454)
                                ' 12-hour conversion. Hours 13 to 23 drop by 12 and take the
                                ' suffix from entry 29728; hour 12 keeps its value with that
                                ' suffix; hours below 12 keep their value and the suffix from
                                ' entry 210454. Example: 17:05 prints as hour 5, minute "05".
                                If lHour >= 12 Then
                                    If lHour > 12 Then
                                        lHour = lHour - 12
                                    End If
                                    lAmPm = StringTable.StringTable.GetMessageText(29728)
                                End If
                                ' The department suffix appears only when departments are switched
                                ' on, at least one exists and the entry has a department.
                                Dim lShowDept As Boolean = _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0
                                If lWage = "" Then
                                    lShowDept = False
                                End If
                                ' Built as one string starting with the staff name, so sorting the
                                ' list later orders lines by that name text.
                                lOnSite.Add(_comodMain.StaffName(iSelStaff, True, True, lEntry.StaffCode, False, False, "", False) &
                                            StringTable.StringTable.GetMessageText(522974) &
                                            lHour &
                                            StringTable.StringTable.GetMessageText(24932) &
                                            lEntry.ClockTimes(lEntry.ClockTimes.Count - 1).Time.Minute.ToString("00") &
                                            lAmPm &
                                            If(lShowDept, StringTable.StringTable.GetMessageText(44902) & lWage & StringTable.StringTable.GetMessageText(16844), ""))
                            End If
                        End If
                    End If

                    ' Mobile block: reached only with splitting on and a mobile last clock. It is
                    ' guarded by the same once-per-code check, so nobody lands in both lists.
                    If lEntry.ClockTimes(lEntry.ClockTimes.Count - 1).IsMobile Then
                        If iSplitMobile AndAlso Not (StringTable.StringTable.GetMessageText(4824) & lastCode).Contains(StringTable.StringTable.GetMessageText(4824) & lEntry.StaffCode & StringTable.StringTable.GetMessageText(4824)) Then
                            If iAssociationAreas.Count = 0 OrElse iAssociationAreas.Contains(lWage) Then
                                lastCode = lastCode & lEntry.StaffCode & StringTable.StringTable.GetMessageText(4824)
                                Dim lHour As Integer = lEntry.ClockTimes(lEntry.ClockTimes.Count - 1).Time.Hour
                                Dim lAmPm As String = StringTable.StringTable.GetMessageText(210454)
                                If lHour >= 12 Then
                                    If lHour > 12 Then
                                        lHour = lHour - 12
                                    End If
                                    lAmPm = StringTable.StringTable.GetMessageText(29728)
                                End If
                                Dim lShowDept As Boolean = _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0
                                If lWage = "" Then
                                    lShowDept = False
                                End If
                                lMobile.Add(_comodMain.StaffName(iSelStaff, True, True, lEntry.StaffCode, False, False, "", False) &
                                            StringTable.StringTable.GetMessageText(522974) &
                                            lHour &
                                            StringTable.StringTable.GetMessageText(24932) &
                                            lEntry.ClockTimes(lEntry.ClockTimes.Count - 1).Time.Minute.ToString("00") &
                                            lAmPm &
                                            If(lShowDept, StringTable.StringTable.GetMessageText(44902) & lWage & StringTable.StringTable.GetMessageText(16844), ""))
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Sorted as whole strings with the default string comparer, so the order follows the
        ' formatted name at the start of each line.
        lOnSite.Sort()
        lMobile.Sort()

        For Each lLine As String In lOnSite
            Dim rdi As New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rdi.Cells.AddText(lLine, modPrint.enumTextAlignment.MiddleLeft)
            lsd.Rows.Add(rdi)
        Next

        ' The mobile block is a heading row followed by its lines. The blank spacer row is added
        ' only when on-site lines precede it, so a mobile-only report starts directly with the
        ' heading.
        If lMobile.Count > 0 Then
            Dim rdiBlank As New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rdiBlank.Cells.AddText("", modPrint.enumTextAlignment.MiddleLeft)
            If lOnSite.Count > 0 Then
                lsd.Rows.Add(rdiBlank)
            End If
            Dim rdiMobile As New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rdiMobile.Cells.AddText(StringTable.StringTable.GetMessageText(522982), modPrint.enumTextAlignment.MiddleLeft)
            lsd.Rows.Add(rdiMobile)
            For Each lLine As String In lMobile
                Dim rdi As New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                rdi.Cells.AddText(lLine, modPrint.enumTextAlignment.MiddleLeft)
                lsd.Rows.Add(rdi)
            Next
        End If

        ' Placeholder row for an empty report unless iHideEmpty is set; AddPerItemSections relies
        ' on its absence to drop empty per-area on-site sections by checking Rows.Count.
        If lOnSite.Count < 1 AndAlso lMobile.Count < 1 AndAlso Not iHideEmpty Then
            Dim rdi As New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rdi.Cells.AddText(StringTable.StringTable.GetMessageText(523026), modPrint.enumTextAlignment.MiddleLeft)
            lsd.Rows.Add(rdi)
        End If

        ' Left-aligns column 0 at 12pt regular across the whole section.
        lsd.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
        Return lsd
    End Function

    ''' <summary>
    ''' Builds a four-column table with one row per clock event today for each staff member who
    ''' passes the association-area filter. The columns are name, 12-hour time, an in or out label
    ''' and a location. Unlike OnSiteReport, every entry is considered and every clock event is
    ''' listed rather than just the last. There is no once-per-code check and no mobile block.
    ''' </summary>
    Private Function ClockingsReport(ByVal iSelStaff As clStaff, ByVal iTwoPagesWide As Boolean, ByVal iAssociationAreas As List(Of String), Optional ByVal iSplitMobile As Boolean = False, Optional ByVal iHideEmpty As Boolean = False) As clPrintData.SectionDetail
        Dim lsd As New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(523072) & Format(Now, StringTable.StringTable.GetMessageText(522936)), 50, 28, 100, False)

        ' Four heading cells fix the column count that every data row and the placeholder row must
        ' match.
        Dim gdf As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        gdf.Cells.AddText(StringTable.StringTable.GetMessageText(29224))
        gdf.Cells.AddText(StringTable.StringTable.GetMessageText(523120))
        gdf.Cells.AddText(StringTable.StringTable.GetMessageText(523144))
        gdf.Cells.AddText(StringTable.StringTable.GetMessageText(138186))
        lsd.HeadingRows.Add(gdf)

        Dim ClockInfoForDay As clClockTimes.clDay
        ClockInfoForDay = _comodMain.GetClockInfoForDay(Cloud.Session.modSession.Username, iSelStaff, Now, iTwoPagesWide)

        For Each lEntry As clClockTimes.clEntry In ClockInfoForDay.Entries
            Dim lWage As String = StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, lEntry.StaffCode)

            Dim associationAreaContainsStaffCode As Boolean = False
            If iAssociationAreas IsNot Nothing AndAlso iAssociationAreas.Count > 0 Then
                For lArea As Integer = 0 To iAssociationAreas.Count - 1
                    If StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, lEntry.StaffCode).Contains(iAssociationAreas(lArea)) Then
                        associationAreaContainsStaffCode = True
                        Exit For
                    End If
                Next
            Else
                associationAreaContainsStaffCode = True
            End If

            If associationAreaContainsStaffCode Then
                ' Every clock event of the entry becomes its own row, in the order stored on the
                ' entry.
                Dim lClocks As List(Of clClockTimes.clClock) = lEntry.ClockTimes
                For lIndex As Integer = 0 To lClocks.Count - 1
                    ' Same effective-department test as in OnSiteReport. It does not depend on
                    ' lIndex, so it admits either all of this entry's clocks or none.
                    If iAssociationAreas.Count = 0 OrElse iAssociationAreas.Contains(lWage) Then
                        Dim lHour As Integer = lClocks(lIndex).Time.Hour
                        Dim lAmPm As String = StringTable.StringTable.GetMessageText(210454)
                        ' Same 12-hour conversion as in OnSiteReport: 13 to 23 drop by 12, and 12
                        ' and above take the entry 29728 suffix.
                        If lHour >= 12 Then
                            If lHour > 12 Then
                                lHour = lHour - 12
                            End If
                            lAmPm = StringTable.StringTable.GetMessageText(29728)
                        End If
                        Dim lShowDept As Boolean = _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0
                        If lWage = "" Then
                            lShowDept = False
                        End If

                        Dim rdi As New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                        rdi.Cells.AddText(_comodMain.StaffName(iSelStaff, True, True, lEntry.StaffCode, False, False, "", False), modPrint.enumTextAlignment.MiddleLeft)
                        rdi.Cells.AddText(lHour & StringTable.StringTable.GetMessageText(24932) & lClocks(lIndex).Time.Minute.ToString("00") & lAmPm)
                        rdi.Cells.AddText(If(lClocks(lIndex).IsClockIn, StringTable.StringTable.GetMessageText(246228), StringTable.StringTable.GetMessageText(246236)))
                        ' Location column: the manually entered mobile location when present,
                        ' otherwise the clock's department, since the flag is always True inside
                        ' this branch.
                        rdi.Cells.AddText(If(lClocks(lIndex).MobileManualLocation <> "", lClocks(lIndex).MobileManualLocation, If(associationAreaContainsStaffCode, lClocks(lIndex).Department, "")))
                        lsd.Rows.Add(rdi)
                    End If
                Next
            End If
        Next

        ' When nothing qualified, a placeholder row with three empty cells keeps the four-column
        ' shape of the heading.
        If lsd.Rows.Count = 0 Then
            Dim rdi As New clPrintData.RowDetail(20, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rdi.Cells.AddText(StringTable.StringTable.GetMessageText(523164), modPrint.enumTextAlignment.MiddleLeft)
            rdi.Cells.AddText("")
            rdi.Cells.AddText("")
            rdi.Cells.AddText("")
            lsd.Rows.Add(rdi)
        End If

        lsd.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
        Return lsd
    End Function

    ''' <summary>
    ''' Loads staff for the credentials user and converts them for printing. For three specific
    ''' session usernames it fills ExternalPayrollCode from a custom field. It then shows the
    ''' timesheet viewer modally over iFrom and returns True once the dialog closes.
    ''' </summary>
    Public Function OpenTimesheetViewer(ByVal iFrom As System.Windows.Forms.Form, ByRef ioFrom As clPrintData) As Boolean
        Dim lStaff As New clStaff()
        Dim lStaffs As New ObsaTo.Core.StaffList()
        _comodSerialise.ReadStaff(Nothing, _comodMain.gbUsingSiteLevelDepartments, False, _comodFiles.AppCredentials.Username, lStaff, Nothing, lStaffs, False, True, True, True, True, False, True, Nothing, False)
        lStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(lStaffs)

        ' Applies only to session usernames equal to one of three string-table entries.
        If Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183306) OrElse
           Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(134248) OrElse
           Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183326) Then
            For lIndex As Integer = 0 To lStaff.Count - 1
                If lStaff(lIndex).Custom.Count > 0 Then
                    ' Two of those usernames take the code from the first custom field, the third
                    ' from the second. An empty field leaves ExternalPayrollCode unchanged, and
                    ' staff with no custom fields are skipped.
                    If Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183306) OrElse
                       Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(183326) Then
                        If lStaff(lIndex).Custom(0) <> "" Then
                            lStaff(lIndex).ExternalPayrollCode = lStaff(lIndex).Custom(0)
                        End If
                    Else
                        If lStaff(lIndex).Custom.Count > 1 AndAlso lStaff(lIndex).Custom(1) <> "" Then
                            lStaff(lIndex).ExternalPayrollCode = lStaff(lIndex).Custom(1)
                        End If
                    End If
                End If
            Next
        End If

        ' ShowDialog blocks until the viewer closes; its dialog result is discarded.
        Call New frmViewTimesheet(lStaff, False, _comodFiles.AppCredentials.Username, _comodFiles.LocOpts.ShowSurnameLast, -1).ShowDialog(iFrom)
        Return True
    End Function

    ''' <summary>
    ''' Builds one staff member's clock-time history as a section: one row per day with date, worked
    ''' hours and each clock time, then a total row and headings. The section is added to ioFrom
    ''' only if it has rows. Clock files come from iFileDates, optionally merged with an external
    ''' clock source. Days are filtered to iFromDate through iToDate unless iAllDates is set. With
    ''' iRounded, the first clock time is rounded up to a quarter hour before hours are computed.
    ''' </summary>
    Private Sub AddClockTimesSection(ByRef ioFrom As clPrintData,
                                     ByVal iStaffIndex As Integer,
                                     ByVal iFileDates As List(Of String),
                                     ByVal iShowRange As Boolean,
                                     ByVal iAllDates As Boolean,
                                     ByVal iFromDate As DateTime,
                                     ByVal iToDate As DateTime,
                                     ByVal iRounded As Boolean,
                                     ByVal iFrom As System.Windows.Forms.Form,
                                     ByVal iStaff As clStaff)
        ' Optional title suffix giving the date range, formatted by string-table patterns.
        Dim lRange As String = ""
        If iShowRange Then
            lRange = StringTable.StringTable.GetMessageText(16286) & Format(iFromDate, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(63582) & Format(iToDate, StringTable.StringTable.GetMessageText(22826))
        End If

        ' The title picks one of two string-table prefixes by iRounded, then adds the staff name
        ' in the order set by ShowSurnameLast.
        Dim lsd As New clPrintData.SectionDetail(CStr(IIf(iRounded, StringTable.StringTable.GetMessageText(217728), StringTable.StringTable.GetMessageText(217760)) & StringTable.StringTable.GetMessageText(217774) & iStaff(iStaffIndex).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False) & lRange), 20, 15, 100, False)

        If iFileDates.Count > 0 Then
            ' Sorts the caller's list in place, as text.
            iFileDates.Sort()
            Dim lTotalMinutes As Long = 0

            ' Walks files from the last in sorted order back to the first, and days from 6 down to
            ' 0. Because rows are inserted at index 0, they end up in sorted-file order with day 0
            ' first within each file.
            For lFile As Integer = iFileDates.Count - 1 To 0 Step -1
                Dim lStart As Object = Nothing
                Try
                    ' The start date is the text before the separator from entry 17374. A parse
                    ' failure, or a missing separator that makes Substring throw, leaves lStart
                    ' Nothing and the file is skipped.
                    lStart = CDate(iFileDates(lFile).Substring(0, iFileDates(lFile).IndexOf(StringTable.StringTable.GetMessageText(17374))))
                Catch ex As Exception
                End Try

                If lStart IsNot Nothing Then
                    ' Late-bound call of the method named by entry 217800 on the start date, with
                    ' argument 6. Its result is compared with the range start, and the start date
                    ' itself with the range end. ToShortDateString strips the time from both
                    ' bounds before comparing.
                    If iAllDates OrElse (CallByName(lStart, StringTable.StringTable.GetMessageText(217800), CallType.Method, 6) >= CDate(iFromDate.ToShortDateString()) AndAlso lStart <= CDate(iToDate.ToShortDateString())) Then
                        ' Local clock file for the session user, keyed by the parsed start date.
                        Dim lClockTimes As clClockTimes = _comodSerialise.ReadLocalClockFile(Cloud.Session.modSession.Username, CDate(lStart), False, RosterHelpers.ItemCount, False, False)
                        ' When configured, clocks from an external location for the same start
                        ' date are read, converted and merged into the local ones via
                        ' MergeClockTimes.
                        If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation Then
                            Dim lExternal As ObsaTo.Core.ClockTimes = Nothing
                            ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Nothing, _comodFiles.GarviDex.ExternalClockFileUsername, CDate(lStart), CDate(lStart), Nothing, lExternal, True, False)
                            Dim lExternalTimes As clClockTimes = ClockTimeUtilsv2_0.modAPIClockTimev2_0.ConvertToclClockTimesForPrinting(lExternal, CDate(lStart))
                            lClockTimes = _comodMain.MergeClockTimes(iStaff, lClockTimes, lExternalTimes)
                        End If

                        ' Seven day indices, each matching Days(lDay) of the clock file; the
                        ' late-bound call with the same index gives the row's date.
                        For lDay As Integer = 6 To 0 Step -1
                            Dim lDate As DateTime = CDate(CallByName(lStart, StringTable.StringTable.GetMessageText(217800), CallType.Method, lDay))
                            If iAllDates OrElse (lDate >= CDate(iFromDate.ToShortDateString()) AndAlso lDate <= CDate(iToDate.ToShortDateString())) Then
                                ' Entries are looked up by staff code; a day with no entry or no
                                ' clock events gives no row.
                                Dim lIndex As Integer = lClockTimes.Days(lDay).Entries.IndexOf(iStaff(iStaffIndex).Code)
                                If lIndex <> -1 AndAlso lClockTimes.Days(lDay).Entries(lIndex).ClockTimes.Count > 0 Then
                                    Dim lEntry As clClockTimes.clEntry = lClockTimes.Days(lDay).Entries(lIndex)
                                    Dim lIn As clTime = lEntry.ClockTimes(0).Time
                                    If iRounded Then
                                        ' Rounds the first clock up to a quarter hour: 1-14
                                        ' becomes 15, 16-29 becomes 30, 31-44 becomes 45, and
                                        ' 46-59 moves to the next hour at 0. Exact quarters stay.
                                        ' Each raised value fails the following tests, so a minute
                                        ' moves at most once. Example: 8:52 becomes 9:00.
                                        If lIn.Minute > 0 AndAlso lIn.Minute < 15 Then
                                            lIn.Minute = 15
                                        End If
                                        If lIn.Minute > 15 AndAlso lIn.Minute < 30 Then
                                            lIn.Minute = 30
                                        End If
                                        If lIn.Minute > 30 AndAlso lIn.Minute < 45 Then
                                            lIn.Minute = 45
                                        End If
                                        If lIn.Minute > 45 Then
                                            lIn.Hour += 1
                                            lIn.Minute = 0
                                        End If
                                    End If

                                    Dim rdi As New clPrintData.RowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                                    rdi.Cells.AddText(Format(lDate, StringTable.StringTable.GetMessageText(217818)))
                                    ' Worked time is the last clock minus the possibly rounded
                                    ' first clock, minus total break minutes, treated as minutes.
                                    ' Example: in at 8:52 rounded to 9:00, out at 17:00, 30 break
                                    ' minutes gives 480 - 30 = 450 minutes, printed as 450 / 60 =
                                    ' 7.5 hours with the entry 17134 pattern.
                                    Dim lMinutes As Integer = lEntry.ClockTimes(lEntry.ClockTimes.Count - 1).Time - lIn - lEntry.TotalBreakMinutes()
                                    lTotalMinutes += lMinutes
                                    rdi.Cells.AddText(Format(lMinutes / 60, StringTable.StringTable.GetMessageText(17134)))
                                    ' Every clock time gets its own cell, prefixed by entry 16318
                                    ' when IsAdded is set, so rows can differ in cell count.
                                    For lClock As Integer = 0 To lEntry.ClockTimes.Count - 1
                                        If lEntry.ClockTimes(lClock).IsAdded Then
                                            rdi.Cells.AddText(StringTable.StringTable.GetMessageText(16318) & lEntry.ClockTimes(lClock).Time.ToString(True, False))
                                        Else
                                            rdi.Cells.AddText(lEntry.ClockTimes(lClock).Time.ToString(True, False))
                                        End If
                                    Next
                                    ' Insert at 0 rather than Add reverses the backward iteration
                                    ' order of files and days.
                                    lsd.Rows.Insert(0, rdi)
                                    lEntry = Nothing
                                End If
                            End If
                        Next
                    End If
                End If
            Next

            ' The total row goes after all day rows and sums every lMinutes added above.
            If lsd.Rows.Count > 0 Then
                Dim rdiTotal As New clPrintData.RowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                rdiTotal.Cells.AddText(StringTable.StringTable.GetMessageText(217838))
                rdiTotal.Cells.AddText(Format(lTotalMinutes / 60, StringTable.StringTable.GetMessageText(17134)))
                lsd.Rows.Add(rdiTotal)
            End If

            ' Headings are built after the rows because the column loop's bound, lsd(False), is
            ' evaluated on the filled section. The first two columns get fixed headings; the rest
            ' alternate between entry 217878 for odd counters and 217868 for even ones.
            Dim gdf As New clPrintData.HeadingRowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Bold, False)
            gdf.Cells.AddText(StringTable.StringTable.GetMessageText(131624), , clPrintData.enumBorders.ALL, clPrintData.enumBorders.BOTTOM)
            gdf.Cells.AddText(StringTable.StringTable.GetMessageText(217854), , clPrintData.enumBorders.ALL, clPrintData.enumBorders.BOTTOM)
            For lCol As Integer = 1 To lsd(False) - 2
                gdf.Cells.AddText(If(lCol Mod 2 = 1, StringTable.StringTable.GetMessageText(217878), StringTable.StringTable.GetMessageText(217868)), , clPrintData.enumBorders.ALL, clPrintData.enumBorders.BOTTOM)
            Next
            lsd.HeadingRows.Add(gdf)
        End If

        ' A staff member with no matching clock days adds nothing to ioFrom.
        If lsd.Rows.Count > 0 Then
            ioFrom.Sections.Add(lsd)
        End If
    End Sub

    ''' <summary>
    ''' Builds one staff member's timesheet history from submitted timesheets: one row per paid day
    ''' with date, hours and paid split start/end pairs, then a total row and headings. Timesheet
    ''' start dates are listed for the user, sorted and processed from the last sorted entry back. A
    ''' start date is read only once, and each timesheet covers 14 day indices. A failed list or
    ''' timesheet read returns at once and adds nothing to ioFrom, even if rows were built for
    ''' earlier timesheets.
    ''' </summary>
    Private Sub AddTimesheetSection(ByVal iUsername As String,
                                    ByRef ioFrom As clPrintData,
                                    ByVal iStaffIndex As Integer,
                                    ByVal iShowRange As Boolean,
                                    ByVal iFromDate As DateTime,
                                    ByVal iToDate As DateTime,
                                    ByVal iRounded As Boolean,
                                    ByVal iStaff As clStaff,
                                    ByVal iFrom As System.Windows.Forms.Form,
                                    ByVal iAllDates As Boolean)
        Dim lRange As String = ""
        If iShowRange Then
            lRange = StringTable.StringTable.GetMessageText(16286) & Format(iFromDate, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(63582) & Format(iToDate, StringTable.StringTable.GetMessageText(22826))
        End If

        Dim lsd As New clPrintData.SectionDetail(CStr(IIf(iRounded, StringTable.StringTable.GetMessageText(523236), StringTable.StringTable.GetMessageText(523266)) & StringTable.StringTable.GetMessageText(217774) & iStaff(iStaffIndex).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False) & lRange), 20, 15, 100, False)

        Dim lDates As New List(Of String)
        Dim lTimesheets As ObsaTo.Core.TimesheetList = Nothing

        ' A username equal to entry 25274 is replaced by the session user before listing.
        If iUsername = StringTable.StringTable.GetMessageText(25274) Then
            iUsername = Cloud.Session.modSession.Username
        End If

        ' Only original timesheets are listed; on failure the method ends without adding a
        ' section.
        If Not TimesheetUtilsv2_0.modAPITimesheetv2_0.List(iFrom, iUsername, ObsaTo.Core.TimesheetType.ORIGINAL, lTimesheets, True) Then Return

        For lIndex As Integer = 0 To lTimesheets.Count - 1
            ' Start dates are rendered as text and later parsed back by cutting at the separator
            ' from entry 17374.
            lDates.Add(Format(lTimesheets(lIndex).StartDate, StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(523278))
        Next

        If lDates.Count > 0 Then
            ' Copied to an array and sorted as text; the loop then runs from the last sorted entry
            ' to the first.
            Dim lSorted(lDates.Count - 1) As String
            Dim lDone As New List(Of DateTime)
            lDates.CopyTo(lSorted, 0)
            Array.Sort(lSorted)
            Dim lTotalMinutes As Long = 0

            For lFile As Integer = lSorted.Length - 1 To 0 Step -1
                Dim lStart As Object = Nothing
                Try
                    lStart = CDate(lSorted(lFile).Substring(0, lSorted(lFile).IndexOf(StringTable.StringTable.GetMessageText(17374))))
                Catch ex As Exception
                End Try

                ' lDone skips a start date already processed, so several timesheets with one start
                ' date are read once.
                If lStart IsNot Nothing AndAlso Not lDone.Contains(CDate(lStart)) Then
                    lDone.Add(CDate(lStart))
                    Dim lTimesheet As ObsaTo.Core.Timesheet = Nothing
                    Dim lSubmitted As clSubmitted = Nothing
                    ' A failed read aborts the whole method, discarding rows built so far.
                    If Not _comodSerialise.ReadSubmittedOrTimesheet(iFrom, iUsername, CDate(lStart), lTimesheet, lSubmitted, True, True, False, False) Then Return
                    ' The converted result replaces whatever ReadSubmittedOrTimesheet put in
                    ' lSubmitted.
                    lSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(CDate(lStart), lTimesheet, False, Nothing)

                    ' Staff row looked up by code; a staff member absent from this timesheet
                    ' contributes nothing for it.
                    Dim lRow As Integer = lSubmitted.Rows.IndexOf(iStaff(iStaffIndex).Code)
                    If lRow <> -1 Then
                        ' Fourteen day indices, 13 down to 0, appended with Add, so within a
                        ' timesheet the higher indices come first.
                        For lDay As Integer = 13 To 0 Step -1
                            Dim lDate As DateTime = CDate(CallByName(lStart, StringTable.StringTable.GetMessageText(217800), CallType.Method, lDay))
                            If iAllDates OrElse (lDate >= CDate(iFromDate.ToShortDateString()) AndAlso lDate <= CDate(iToDate.ToShortDateString())) Then
                                Dim lDayData As clSubmitted.clDay = lSubmitted.Rows(lRow).Days(lDay)
                                ' Days with no paid splits give no row.
                                If lDayData.PaidSplits.Count > 0 Then
                                    ' The start of the first paid split is the in time; rounding
                                    ' follows the same quarter-hour rules as AddClockTimesSection.
                                    Dim lIn As clTime = lDayData.PaidSplits(0).Span.StartTime
                                    If iRounded Then
                                        If lIn.Minute > 0 AndAlso lIn.Minute < 15 Then
                                            lIn.Minute = 15
                                        End If
                                        If lIn.Minute > 15 AndAlso lIn.Minute < 30 Then
                                            lIn.Minute = 30
                                        End If
                                        If lIn.Minute > 30 AndAlso lIn.Minute < 45 Then
                                            lIn.Minute = 45
                                        End If
                                        If lIn.Minute > 45 Then
                                            lIn.Hour += 1
                                            lIn.Minute = 0
                                        End If
                                    End If

                                    Dim rdi As New clPrintData.RowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                                    rdi.Cells.AddText(Format(lDate, StringTable.StringTable.GetMessageText(217818)))
                                    ' Minutes are the last paid split's end minus the rounded
                                    ' start, minus the day's break minutes. Example: splits
                                    ' 9:10-12:00 and 12:30-17:00 with 30 break minutes, rounded.
                                    ' 9:10 becomes 9:15, 17:00 - 9:15 = 465, less 30 = 435
                                    ' minutes, shown as 7.25 hours.
                                    Dim lMinutes As Integer = lDayData.PaidSplits(lDayData.PaidSplits.Count - 1).Span.EndTime - lIn - lDayData.BreakMinutes
                                    lTotalMinutes += lMinutes
                                    rdi.Cells.AddText(Format(lMinutes / 60, StringTable.StringTable.GetMessageText(17134)))
                                    ' The first pair shows the rounded start with the first
                                    ' split's end; later splits add their own start and end cells.
                                    rdi.Cells.AddText(lIn.ToString(True, False))
                                    rdi.Cells.AddText(lDayData.PaidSplits(0).Span.EndTime.ToString(True, False))
                                    For lSplit As Integer = 1 To lDayData.PaidSplits.Count - 1
                                        rdi.Cells.AddText(lDayData.PaidSplits(lSplit).Span.StartTime.ToString(True, False))
                                        rdi.Cells.AddText(lDayData.PaidSplits(lSplit).Span.EndTime.ToString(True, False))
                                    Next
                                    lsd.Rows.Add(rdi)
                                End If
                                lDayData = Nothing
                            End If
                        Next
                    End If
                End If
            Next

            ' The total row is added whenever any timesheet dates existed, even if no day rows
            ' were produced, so such a section still reaches ioFrom.
            Dim rdiTotal As New clPrintData.RowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            rdiTotal.Cells.AddText(StringTable.StringTable.GetMessageText(217838))
            rdiTotal.Cells.AddText(Format(lTotalMinutes / 60, StringTable.StringTable.GetMessageText(17134)))
            lsd.Rows.Add(rdiTotal)

            Dim gdf As New clPrintData.HeadingRowDetail(15, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Bold, False)
            gdf.Cells.AddText(StringTable.StringTable.GetMessageText(131624), , clPrintData.enumBorders.ALL, clPrintData.enumBorders.BOTTOM)
            gdf.Cells.AddText(StringTable.StringTable.GetMessageText(217854), , clPrintData.enumBorders.ALL, clPrintData.enumBorders.BOTTOM)
            For lCol As Integer = 1 To lsd(False) - 2
                gdf.Cells.AddText(If(lCol Mod 2 = 1, StringTable.StringTable.GetMessageText(217878), StringTable.StringTable.GetMessageText(217868)), , clPrintData.enumBorders.ALL, clPrintData.enumBorders.BOTTOM)
            Next
            lsd.HeadingRows.Add(gdf)
        End If

        If lsd.Rows.Count > 0 Then
            ioFrom.Sections.Add(lsd)
        End If
    End Sub

    ''' <summary>
    ''' Copies a list view into a new section added to ioFrom. The two-pages-wide form prints two
    ''' columns, item text and SubItems(1), in the control's current order, so every item needs that
    ''' subitem. The other form sorts the control first and prints only the item text.
    ''' </summary>
    Public Sub AddListViewSections(ByRef ioFrom As clPrintData, ByVal iFrom As System.Windows.Forms.ListView, ByVal iTwoPagesWide As Boolean)

        If iTwoPagesWide Then
            Dim lsd As clPrintData.SectionDetail = ioFrom.Sections.Add(StringTable.StringTable.GetMessageText(523290), 45, 30)

            Dim gdf As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
            gdf.Cells.AddText(StringTable.StringTable.GetMessageText(523330))
            gdf.Cells.AddText(StringTable.StringTable.GetMessageText(247422))
            lsd.HeadingRows.Add(gdf)

            For lRow As Integer = 0 To iFrom.Items.Count - 1
                Dim rdi As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                rdi.Cells.AddText(iFrom.Items(lRow).Text)
                rdi.Cells.AddText(iFrom.Items(lRow).SubItems(1).Text)
                lsd.Rows.Add(rdi)
            Next
        Else
            ' Sorts the on-screen control itself, so its visible order changes too; ListView.Sort
            ' follows the control's Sorting setting or ListViewItemSorter.
            iFrom.Sort()
            Dim lsd As clPrintData.SectionDetail = ioFrom.Sections.Add(StringTable.StringTable.GetMessageText(523350), 100, 30)

            Dim gdf As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleLeft, 14, FontStyle.Bold, False)
            gdf.Cells.AddText(StringTable.StringTable.GetMessageText(523330))
            lsd.HeadingRows.Add(gdf)

            For lRow As Integer = 0 To iFrom.Items.Count - 1
                Dim rdi As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                rdi.Cells.AddText(iFrom.Items(lRow).Text)
                lsd.Rows.Add(rdi)
            Next
        End If

    End Sub

#Region "ClassificationReports"
    ''' <summary>
    ''' Fills gridToPopulate with every non-terminated staff member, coloured by today's status:
    ''' available (green), partly available (orange, with a time note), rostered (blue, with a shift
    ''' start) or unavailable (red). Status comes from today's availability records, from today's
    ''' row of the roster file whose period covers today, and from the leave roles of the pay group
    ''' in force now. Later categories override earlier ones for the same staff code, so unavailable
    ''' beats rostered, which beats partly available.
    ''' </summary>
    Public Sub FillRosterListView(ByVal iSelStaff As clStaff, ByVal lstgrp As ObsaTo.Core.StaffList, ByRef gridToPopulate As System.Windows.Forms.ListView)
        Dim lR As New clRoster()
        Dim oldroster As New SolriNia.Core.Roster()
        Dim newroster As New ObsaTo.Core.Roster()

        Dim lTodayThenForward As DateTime = Now()
        Dim lStartDate As DateTime = lTodayThenForward
        ' Roster file start dates as strings; each is parsed with CDate below.
        Dim lFileDates As List(Of String) = _comodMain.GetRosterFileDates(Nothing, lStartDate, False, False, False, True, Cloud.Session.modSession.enumStatus.ROSTER, True, False, Nothing)
        gridToPopulate.Font = New Font(gridToPopulate.Font.Name, 12)

        Dim lFound As Boolean = False
        If lFileDates.Count > 0 Then
            ' Finds the first file whose 7-day period, or 14-day when FortnightlyRoster is set,
            ' includes today. For example, a weekly file starting on a Monday matches a Thursday
            ' at index 3. When none matches, lStartDate stays at the current time and lFound stays
            ' False, which skips the roster pass below.
            For lFile As Integer = 0 To lFileDates.Count - 1
                If lFound Then Exit For
                Dim lFileDate As DateTime = CDate(lFileDates(lFile))
                Dim lDay As DateTime = lFileDate.Date
                For lDayIndex As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                    If lTodayThenForward.Date = lDay.Date Then
                        lStartDate = CDate(lFileDates(lFile))
                        lFound = True
                        Exit For
                    End If
                    lDay = lDay.AddDays(1)
                Next
            Next
        End If

        ' Reads the roster for the chosen start date; lR is then replaced by the conversion of
        ' newroster.
        _comodSerialise.ReadRoster(Nothing, lStartDate, iSelStaff, lstgrp, oldroster, Nothing, newroster, Nothing, lR, False, False, False, False, True, True)
        lR = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(lStartDate, newroster)

        ' Reloads availability before the loop below reads _comodFiles.Avail.
        _comodSerialise.ReadAvailability(Nothing, False, True, True)

        ' Staff codes per category; rostered and partly available entries keep display text
        ' alongside the code in SortedLine.
        Dim lUnavailable As New List(Of String)
        Dim lRostered As New List(Of SortedLine)
        Dim lPartlyAvailable As New List(Of SortedLine)
        Dim lAvailable As New List(Of String)
        Dim lToday As DateTime = Now.Date

        For lAvail As Integer = 0 To _comodFiles.Avail.Count - 1
            Dim lDate As DateTime = _comodFiles.Avail(lAvail).StartDate.Date
            ' Walks each record's date range a day at a time until it reaches today; records whose
            ' range does not cover today add nothing.
            Do While lDate <= _comodFiles.Avail(lAvail).EndDate.Date
                If lDate = lToday Then
                    ' Day within the availability cycle: days from the roster start to today,
                    ' modulo 14 for fortnightly records and 7 otherwise. Example: a roster start 9
                    ' days ago gives index 2 for a weekly record and 9 for a fortnightly one.
                    Dim lDayIndex As Integer = CInt(DateDiff(DateInterval.Day, lR.RosterStartDate, lToday)) Mod If(_comodFiles.Avail(lAvail).FortnightlyCycle, 14, 7)
                    Dim lAvailDay As clAvailability.clDay = _comodFiles.Avail(lAvail).rawDays(lDayIndex)
                    ' NOT_AT_ALL means unavailable. BEFORE is partly available while now is
                    ' earlier than the span start, then unavailable. AFTER is partly available
                    ' while now is before the start, otherwise no category, so the staff member
                    ' ends up available. BETWEEN is partly available until the span end passes,
                    ' then unavailable. OUTSIDE is always partly available.
                    Select Case lAvailDay.AvailabilityType
                        Case modEnums.enmAvailTypes.NOT_AT_ALL
                            lUnavailable.Add(_comodFiles.Avail(lAvail).StaffCode)
                        Case modEnums.enmAvailTypes.BEFORE
                            If lTodayThenForward < lAvailDay.Span.StartTime.ToDate(lTodayThenForward, False) Then
                                lPartlyAvailable.Add(New SortedLine(_comodFiles.Avail(lAvail).StaffCode, StringTable.StringTable.GetMessageText(523406) & Format(lAvailDay.Span.StartTime.ToDate(lTodayThenForward, False), StringTable.StringTable.GetMessageText(523400))))
                            Else
                                lUnavailable.Add(_comodFiles.Avail(lAvail).StaffCode)
                            End If
                        Case modEnums.enmAvailTypes.AFTER
                            If lTodayThenForward < lAvailDay.Span.StartTime.ToDate(lTodayThenForward, False) Then
                                lPartlyAvailable.Add(New SortedLine(_comodFiles.Avail(lAvail).StaffCode, StringTable.StringTable.GetMessageText(523384) & Format(lAvailDay.Span.StartTime.ToDate(lTodayThenForward, False), StringTable.StringTable.GetMessageText(523400))))
                            End If
                        Case modEnums.enmAvailTypes.BETWEEN
                            If lTodayThenForward < lAvailDay.Span.EndTime.ToDate(lTodayThenForward, False) Then
                                lPartlyAvailable.Add(New SortedLine(_comodFiles.Avail(lAvail).StaffCode, StringTable.StringTable.GetMessageText(523424) & Format(lAvailDay.Span.StartTime.ToDate(lTodayThenForward, False), StringTable.StringTable.GetMessageText(523400)) & StringTable.StringTable.GetMessageText(5448) & Format(lAvailDay.Span.EndTime.ToDate(lTodayThenForward, False), StringTable.StringTable.GetMessageText(523400))))
                            Else
                                lUnavailable.Add(_comodFiles.Avail(lAvail).StaffCode)
                            End If
                        Case modEnums.enmAvailTypes.OUTSIDE
                            lPartlyAvailable.Add(New SortedLine(_comodFiles.Avail(lAvail).StaffCode, StringTable.StringTable.GetMessageText(523470) & Format(lAvailDay.Span.StartTime.ToDate(lTodayThenForward, False), StringTable.StringTable.GetMessageText(523400)) & StringTable.StringTable.GetMessageText(5448) & Format(lAvailDay.Span.EndTime.ToDate(lTodayThenForward, False), StringTable.StringTable.GetMessageText(523400))))
                    End Select
                    lAvailDay = Nothing
                    ' Today was handled, so the rest of the range is not walked.
                    Exit Do
                End If
                lDate = lDate.AddDays(1)
            Loop
        Next

        Dim lLeaveRoles As New List(Of String)
        ' Role names flagged as leave in the pay group in effect now; splits in these roles never
        ' count as being on shift.
        Dim lGroup As clGroups.clPayGroup = _comodFiles.Groups.At(lTodayThenForward)
        For lRole As Integer = 0 To lGroup.Roles.Count - 1
            If lGroup.Roles(lRole).IsLeave Then
                lLeaveRoles.Add(lGroup.Roles(lRole).Name)
            End If
        Next

        If lFound Then
            ' Index of today within the roster period, for example 3 when the file started three
            ' days ago.
            Dim lRosterDay As clRoster.clDay = lR.rawDays(CInt(lTodayThenForward.Date.Subtract(lStartDate).TotalDays))
            For lRow As Integer = 0 To lRosterDay.Rows.Count - 1
                Dim lSplit As New clRoster.clSplit()
                Dim lOnShift As Boolean = False
                Dim lPrevSplit As New clRoster.clSplit()
                Dim lCode As String = lRosterDay.Rows(lRow).StaffCode

                ' Stops at the first split that puts the staff member on shift; lSplit then still
                ' holds that split for the displayed start time.
                For lSplitIndex As Integer = 0 To lRosterDay.Rows(lRow).Splits.Count - 1
                    If lRosterDay.Rows(lRow).Splits.Count > 0 Then
                        lSplit = lRosterDay.Rows(lRow).Splits(lSplitIndex)
                        ' Single-split rows count as on shift if the shift ends after now, or if
                        ' it started no more than three hours ago, which includes shifts not yet
                        ' started. Leave roles are excluded. Example: shift 14:00-22:00 with now
                        ' at 10:00 ends later, so it counts.
                        If lSplitIndex = 0 AndAlso lRosterDay.Rows(lRow).Splits.Count = 1 Then
                            If lSplit.Span.EndTime.ToDate(lTodayThenForward, False) > lTodayThenForward Then
                                If Not lLeaveRoles.Contains(lSplit.RoleType) Then
                                    lOnShift = True
                                End If
                            End If
                            Dim lStart As DateTime = lSplit.Span.StartTime.ToDate(lTodayThenForward, False)
                            If lStart.AddHours(3) >= lTodayThenForward Then
                                If Not lLeaveRoles.Contains(lSplit.RoleType) Then
                                    lOnShift = True
                                End If
                            End If
                        ElseIf lSplitIndex <> 0 Then
                            If lSplit.Span.StartTime.ToDate(lTodayThenForward, False) > lTodayThenForward Then
                                Dim lStart As DateTime = lSplit.Span.StartTime.ToDate(lTodayThenForward, False)
                                If lStart.AddHours(-3) >= lPrevSplit.Span.EndTime.ToDate(lTodayThenForward, False) Then
                                    If Not lLeaveRoles.Contains(lSplit.RoleType) Then
                                        lOnShift = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Becomes the previous split for the next iteration.
                    lPrevSplit = lSplit
                    If lOnShift Then Exit For
                Next

                If lOnShift Then
                    ' Added only once per staff code; the text is a string-table prefix plus the
                    ' qualifying split's start time.
                    If (New SortedLine()).IsAbsentFrom(lRostered, lCode) Then
                        lRostered.Add(New SortedLine(lCode, StringTable.StringTable.GetMessageText(523516) & lSplit.Span.StartTime.ToString()))
                    End If
                ElseIf lRosterDay.Rows(lRow).Splits.Count > 0 Then
                    If Not lUnavailable.Contains(lCode) Then
                        lUnavailable.Add(lCode)
                    End If
                End If
            Next
            lRosterDay = Nothing
        End If

        ' Available means not terminated and in none of the other three categories.
        For lStaff As Integer = 0 To iSelStaff.Count - 1
            If Not iSelStaff(lStaff).IsTerminated Then
                Dim lLine As New SortedLine()
                If Not lUnavailable.Contains(iSelStaff(lStaff).Code) AndAlso lLine.IsAbsentFrom(lRostered, iSelStaff(lStaff).Code) AndAlso lLine.IsAbsentFrom(lPartlyAvailable, iSelStaff(lStaff).Code) Then
                    lAvailable.Add(iSelStaff(lStaff).Code)
                End If
            End If
        Next

        ' Each list is ordered by staff code, not by name, and list items are added in this order
        ' within each colour.
        lUnavailable.Sort()
        lRostered.Sort(Function(lLeft, lRight) lLeft.SortKey.CompareTo(lRight.SortKey))
        lPartlyAvailable.Sort(Function(lLeft, lRight) lLeft.SortKey.CompareTo(lRight.SortKey))
        lAvailable.Sort()

        ' Sorting is turned off before adding so items keep insertion order; Clear also removes
        ' any columns.
        gridToPopulate.Sorting = SortOrder.None
        gridToPopulate.Clear()

        ' Green items first; Tag holds the staff code that the later passes use to find and
        ' replace items.
        For lIndex As Integer = 0 To lAvailable.Count - 1
            Dim lStaffIndex As Integer = iSelStaff.IndexOf(lAvailable(lIndex), False)
            ' FullName(False, ...) is used for every item here, whereas FillRosterDaysListView
            ' follows ShowSurnameLast.
            With gridToPopulate.Items.Add(iSelStaff(lStaffIndex).FullName(False, False, False, False))
                .Tag = iSelStaff(lStaffIndex).Code
                .ForeColor = Color.White
                .BackColor = Color.Green
            End With
        Next

        ' Orange pass: any earlier item with the same code is removed first, then the replacement
        ' is appended at the end. Codes not found in iSelStaff are skipped.
        For lIndex As Integer = 0 To lPartlyAvailable.Count - 1
            Dim lCode As String = lPartlyAvailable(lIndex).SortKey
            Dim lStaffIndex As Integer = iSelStaff.IndexOf(lCode, False)
            Dim lText As String = lPartlyAvailable(lIndex).DisplayText
            If lStaffIndex <> -1 Then
                For lItem As Integer = 0 To gridToPopulate.Items.Count - 1
                    Dim lListItem As ListViewItem = gridToPopulate.Items(lItem)
                    ' Tag is an Object, so this comparison is late-bound; only the first match is
                    ' removed.
                    If lListItem.Tag = lCode Then
                        lListItem.Remove()
                        Exit For
                    End If
                Next
                With gridToPopulate.Items.Add(iSelStaff(lStaffIndex).FullName(False, False, False, False) & StringTable.StringTable.GetMessageText(5448) & lText)
                    .Tag = lCode
                    .ForeColor = Color.Black
                    .BackColor = Color.Orange
                End With
            End If
        Next

        ' Blue pass: replaces any orange item for the same code, the same way.
        For lIndex As Integer = 0 To lRostered.Count - 1
            Dim lCode As String = lRostered(lIndex).SortKey
            Dim lStaffIndex As Integer = iSelStaff.IndexOf(lCode, False)
            Dim lText As String = lRostered(lIndex).DisplayText
            If lStaffIndex <> -1 Then
                For lItem As Integer = 0 To gridToPopulate.Items.Count - 1
                    Dim lListItem As ListViewItem = gridToPopulate.Items(lItem)
                    If lListItem.Tag = lCode Then
                        lListItem.Remove()
                        Exit For
                    End If
                Next
                With gridToPopulate.Items.Add(iSelStaff(lStaffIndex).FullName(False, False, False, False) & StringTable.StringTable.GetMessageText(5448) & lText)
                    .Tag = lCode
                    .ForeColor = Color.White
                    .BackColor = Color.Blue
                End With
            End If
        Next

        ' Red pass runs last, so unavailable wins over every other category. A code listed twice
        ' in lUnavailable, for example from two availability records, is removed and re-added,
        ' still leaving one item.
        For lIndex As Integer = 0 To lUnavailable.Count - 1
            Dim lStaffIndex As Integer = iSelStaff.IndexOf(lUnavailable(lIndex), False)
            If lStaffIndex <> -1 Then
                For lItem As Integer = 0 To gridToPopulate.Items.Count - 1
                    Dim lListItem As ListViewItem = gridToPopulate.Items(lItem)
                    If lListItem.Tag = iSelStaff(lStaffIndex).Code Then
                        lListItem.Remove()
                        Exit For
                    End If
                Next
                With gridToPopulate.Items.Add(iSelStaff(lStaffIndex).FullName(False, False, False, False) & StringTable.StringTable.GetMessageText(523542))
                    .Tag = iSelStaff(lStaffIndex).Code
                    .ForeColor = Color.Black
                    .BackColor = Color.Red
                End With
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds one item per staff member rostered today, with a subitem listing every split as start
    ''' and end times and tagging leave-role splits with the role name. Uses the same
    ''' covering-roster-file search as FillRosterListView. Staff hidden on printed rosters or
    ''' missing from iSelStaff are skipped, and the grid's existing items are kept before adding.
    ''' </summary>
    Public Sub FillRosterDaysListView(ByVal iSelStaff As clStaff, ByVal lstgrp As ObsaTo.Core.StaffList, ByRef gridToPopulate As System.Windows.Forms.ListView)
        Dim lR As New clRoster()
        Dim oldroster As New SolriNia.Core.Roster()
        Dim newroster As New ObsaTo.Core.Roster()

        Dim lTodayThenForward As DateTime = Now()
        Dim lStartDate As DateTime = lTodayThenForward
        Dim lFileDates As List(Of String) = _comodMain.GetRosterFileDates(Nothing, lStartDate, False, False, False, True, Cloud.Session.modSession.enumStatus.ROSTER, True, False, Nothing)
        gridToPopulate.Font = New Font(gridToPopulate.Font.Name, 12)

        Dim lFound As Boolean = False
        If lFileDates.Count > 0 Then
            For lFile As Integer = 0 To lFileDates.Count - 1
                If lFound Then Exit For
                Dim lFileDate As DateTime = CDate(lFileDates(lFile))
                Dim lDay As DateTime = lFileDate.Date
                For lDayIndex As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                    If lTodayThenForward.Date = lDay.Date Then
                        lStartDate = CDate(lFileDates(lFile))
                        lFound = True
                        Exit For
                    End If
                    lDay = lDay.AddDays(1)
                Next
            Next
        End If

        _comodSerialise.ReadRoster(Nothing, lStartDate, iSelStaff, lstgrp, oldroster, Nothing, newroster, Nothing, lR, False, False, False, False, True, True)
        lR = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(lStartDate, newroster)

        Dim lLeaveRoles As New List(Of String)
        Dim lGroup As clGroups.clPayGroup = _comodFiles.Groups.At(lTodayThenForward)
        For lRole As Integer = 0 To lGroup.Roles.Count - 1
            If lGroup.Roles(lRole).IsLeave Then
                lLeaveRoles.Add(lGroup.Roles(lRole).Name)
            End If
        Next

        If lFound Then
            ' Index of today within the roster period, as in FillRosterListView.
            Dim lRosterDay As clRoster.clDay = lR.rawDays(CInt(lTodayThenForward.Date.Subtract(lStartDate).TotalDays))
            For lRow As Integer = 0 To lRosterDay.Rows.Count - 1
                ' Index into iSelStaff, or -1 when the rostered code is not in the list; that row
                ' then adds nothing.
                Dim lStaffIndex As Integer = iSelStaff.IndexOf(lRosterDay.Rows(lRow).StaffCode, False)
                If Not StaffRosterHelpers.IsHiddenOnPrintedRoster(Cloud.Session.modSession.Username, lRosterDay.Rows(lRow).StaffCode) Then
                    Dim lTimes As String = ""
                    For lSplit As Integer = 0 To lRosterDay.Rows(lRow).Splits.Count - 1
                        ' The separator from entry 246668 goes between splits only, not before the
                        ' first.
                        If lTimes <> "" Then
                            lTimes = lTimes & StringTable.StringTable.GetMessageText(246668)
                        End If
                        ' Each split reads start, separator 5448, end, then the role name wrapped
                        ' in entries 44902 and 16844 when the role is a leave role.
                        lTimes = lTimes &
                                 lRosterDay.Rows(lRow).Splits(lSplit).Span.StartTime.ToString(True, False) &
                                 StringTable.StringTable.GetMessageText(5448) &
                                 lRosterDay.Rows(lRow).Splits(lSplit).Span.EndTime.ToString(True, False) &
                                 If(lLeaveRoles.Contains(lRosterDay.Rows(lRow).Splits(lSplit).RoleType), StringTable.StringTable.GetMessageText(44902) & lRosterDay.Rows(lRow).Splits(lSplit).RoleType & StringTable.StringTable.GetMessageText(16844), "")
                    Next

                    If lRosterDay.Rows(lRow).Splits.Count > 0 AndAlso lTimes <> "" AndAlso lStaffIndex <> -1 Then
                        With gridToPopulate.Items.Add(iSelStaff(lStaffIndex).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False))
                            ' Tag is the staff index here, not the code as in FillRosterListView.
                            .Tag = lStaffIndex
                            ' AddListViewSections prints this subitem as its second column in the
                            ' two-pages-wide form.
                            .SubItems.Add(lTimes)
                        End With
                    End If
                End If
            Next
            lRosterDay = Nothing
        End If

        ' Sorts by the control's current Sorting or ListViewItemSorter, neither of which this
        ' method sets.
        gridToPopulate.Sort()

    End Sub
#End Region

    ''' <summary>
    ''' Pairs a staff code (SortKey) with the text shown after the name in FillRosterListView. The
    ''' IComparer ordering is by SortKey using String.CompareTo, the same ordering the Sort lambdas
    ''' there use.
    ''' </summary>
    <Serializable()>
    Private Class SortedLine
        Implements IComparer

        Public SortKey As String
        Public DisplayText As String

        ''' <summary>
        ''' Empty instance used in FillRosterListView only to call IsAbsentFrom, which reads no
        ''' instance state.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal iSortKey As String, ByVal iDisplayText As String)
            SortKey = iSortKey
            DisplayText = iDisplayText
        End Sub

        ''' <summary>
        ''' Linear scan; True when no line in iLines has this key, so an empty list gives True.
        ''' </summary>
        Public Function IsAbsentFrom(ByVal iLines As List(Of SortedLine), ByVal iSortKey As String) As Boolean
            For lIndex As Integer = 0 To iLines.Count - 1
                If iLines(lIndex).SortKey = iSortKey Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' A non-SortedLine argument throws InvalidCastException, and a Nothing argument throws on
        ''' the SortKey access.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return DirectCast(x, SortedLine).SortKey.CompareTo(DirectCast(y, SortedLine).SortKey)
        End Function
    End Class

End Module
End Namespace

' Builds the two print documents for a roster week and hands them back through the ByRef
' arguments. The first document comes from a ListView that RosterHelpers.PopulateSubmittedList
' fills, which AddRosterSection (when AllDepartments is true) or AddTitledRosterSection
' (otherwise) turns into sections. The second comes from ConvertMgmtData, with a second week
' appended when the roster is fortnightly. _rosterType and ClonedStaff are module state set at the
' start of BuildRosterPrintData: AddTitledRosterSection reads _rosterType, and ClonedStaff is
' passed to ConvertMgmtData, so both must be assigned before those calls. The final contents of
' Results are also what ConvertMgmtData receives.
Option Strict On
Imports WelroDex
Imports WelroDex.modEnums
Imports App

Namespace RosterPrinting2
Partial Module RosterPrintHelper

    ''' <summary>
    ''' Builds the print data of a roster.
    ''' </summary>
    ''' <param name="bPreview">If true, a section is built for each department.</param>
    Public Function BuildRosterPrintData(frm As Form, sTitle As String, _
                                          iStaff As clStaff, _
                                          iRoster As clRoster, _
                                          ByVal bPreview As Boolean, ByRef bTooWideForPortrait As Boolean, _
                                          ByRef ReportData As clPrintData, ByRef ReportData2 As clPrintData, _
                                          SunDate As Date, _
                                          DepartmentsToPrint As List(Of String), _
                                          AllDepartments As Boolean, _
                                          iRosterType As enumRosterType, _
                                          sRosteringGroup As String, _
                                          kIANameOfTimezone As Integer, _
                                          ByRef strRosterSubject As String) As Boolean

        ' Chosen only after the sections are built, at the pay group selection below.
        Dim Department As clGroups.clPayGroup

        Dim objReportData As New clPrintData
        Dim objReportData2 As New clPrintData
        Dim Results As New List(Of String)
        Dim iTempRoster As New clRoster
        Dim lvwRoster As New ListView
        Dim rText As String = ""
        ' Must be set before any AddTitledRosterSection call, because that method reads
        ' _rosterType to decide whether to use the template heading.
        _rosterType = iRosterType
        ClonedStaff = iStaff

        ' Built once and shared by every PopulateSubmittedList call and by both ConvertMgmtData
        ' calls, so all parts of both documents use the same submitted data.
        Dim currentSubmittedRostersForGroup As clSubmitted = BuildSubmittedTimesheet(frm, sTitle, SunDate, iRoster, iStaff)

        ' AllDepartments only chooses which section builder runs and whether the portrait-width
        ' flag is set. The preview and department-list logic is the same in both branches.
        If AllDepartments Then

            If bPreview Then

                rText = StringTable.StringTable.GetMessageText(521520)

                ' Results was just created and is still empty, so this copy is empty. After the
                ' loop, Results becomes an empty list again.
                Dim old_Results As New List(Of String)(Results)

                ' Gives each department its own section. Results is cut down to that single name,
                ' the list view is refilled for it, and a section is appended. With three
                ' departments, objReportData gets three sections.
                For Each d As clGarviDexSettings.clDepartment In _comodFiles.Depts.Items
                    Results.Clear()
                    Results.Add(d.Name)
                    RosterHelpers.PopulateSubmittedList(sTitle, SunDate, Results, lvwRoster, currentSubmittedRostersForGroup, AllDepartments)
                    AddRosterSection(objReportData, Results, SunDate, lvwRoster)

                Next

                Results = old_Results
                ' Refills the list view for the restored list, which is empty in preview mode.
                ' That list is then passed to ConvertMgmtData.
                RosterHelpers.PopulateSubmittedList(sTitle, SunDate, Results, lvwRoster, currentSubmittedRostersForGroup, AllDepartments)

            Else

                ' This is the caller's own list object, not a copy. Anything later done to Results
                ' acts on DepartmentsToPrint.
                Results = DepartmentsToPrint

                Dim sCriteria As String = ""

                ' Joins the names with separator text 16830. For example, "A" and "B" become "A",
                ' then the separator, then "B". An empty list leaves sCriteria empty.
                For I As Integer = 0 To Results.Count - 1

                    If sCriteria <> "" Then sCriteria = sCriteria & StringTable.StringTable.GetMessageText(16830)
                    sCriteria = sCriteria & Results(I)

                Next

                RosterHelpers.PopulateSubmittedList(sTitle, SunDate, Results, lvwRoster, currentSubmittedRostersForGroup, AllDepartments)

                ' The subject is a fixed message when no departments were chosen. Otherwise it is
                ' the joined names followed by a message.
                If Results.Count = 0 Then
                    rText = StringTable.StringTable.GetMessageText(521598)
                Else
                    rText = sCriteria & StringTable.StringTable.GetMessageText(521648)
                End If

                AddRosterSection(objReportData, Results, SunDate, lvwRoster)

            End If

            ' Column 0 holds the row label, so only the other columns are counted. With 17 list
            ' view columns, 16 > 15 gives True. The flag is only assigned in the AllDepartments
            ' branch, so otherwise it keeps the caller's value.
            bTooWideForPortrait = (lvwRoster.Columns.Count - 1) > 15

        Else

            If bPreview Then

                rText = StringTable.StringTable.GetMessageText(521690)

                Dim old_Results As New List(Of String)(Results)

                For Each dp As clGarviDexSettings.clDepartment In _comodFiles.Depts.Items
                    Results.Clear()
                    Results.Add(dp.Name)
                    RosterHelpers.PopulateSubmittedList(sTitle, SunDate, Results, lvwRoster, currentSubmittedRostersForGroup, AllDepartments)
                    AddTitledRosterSection(objReportData, Results, SunDate, lvwRoster)

                Next

                Results = old_Results
                RosterHelpers.PopulateSubmittedList(sTitle, SunDate, Results, lvwRoster, currentSubmittedRostersForGroup, AllDepartments)

            Else

                Results = DepartmentsToPrint

                Dim sCriteria As String = ""

                For I As Integer = 0 To Results.Count - 1

                    If sCriteria <> "" Then sCriteria = sCriteria & StringTable.StringTable.GetMessageText(16830)
                    sCriteria = sCriteria & Results(I)

                Next

                RosterHelpers.PopulateSubmittedList(sTitle, SunDate, Results, lvwRoster, currentSubmittedRostersForGroup, AllDepartments)


                If Results.Count = 0 Then
                    rText = StringTable.StringTable.GetMessageText(521744)
                Else
                    rText = sCriteria & StringTable.StringTable.GetMessageText(521770)
                End If

                AddTitledRosterSection(objReportData, Results, SunDate, lvwRoster)

            End If

        End If

        ' Normal rosters take the pay group in effect at SunDate; every other roster type uses the
        ' current group.
        Department = If(iRosterType = enumRosterType.NORMAL_ROSTER, _comodFiles.Groups.GetPayGroupAt(SunDate), _comodFiles.Groups.Current)

        ' Converts the first week. The False here becomes True in the second-week call below, and
        ' that argument is the only one that differs between the two calls apart from the date.
        objReportData2 = ConvertMgmtData(SunDate, _
                                         Department, _
                                         currentSubmittedRostersForGroup, _
                                         Results, _
                                         bPreview, _
                                         _comodFiles.LocOpts.ShowSurnameLast, _
                                         iRosterType = enumRosterType.ROTATING_ROSTER, _
                                         kIANameOfTimezone, _
                                         iRosterType = enumRosterType.TEMPLATE, _
                                         sRosteringGroup, _
                                         _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _
                                         False, True, _
                                         _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), ClonedStaff)

        ' Fortnightly rosters append a second week that starts seven days after SunDate, so
        ' objReportData2 covers days 0 to 13.
        If _comodFiles.GarviDex.FortnightlyRoster Then

            objReportData2.Append(ConvertMgmtData(SunDate.AddDays(7), _
                                             Department, _
                                             currentSubmittedRostersForGroup, _
                                             Results, _
                                             bPreview, _
                                             _comodFiles.LocOpts.ShowSurnameLast, _
                                             iRosterType = enumRosterType.ROTATING_ROSTER, _
                                             kIANameOfTimezone, _
                                             iRosterType = enumRosterType.TEMPLATE, _
                                             sRosteringGroup, _
                                             _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _
                                             True, True, _
                                             _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), ClonedStaff))

        End If

        ' The outputs are only assigned here, at the end. The only Return in BuildRosterPrintData
        ' gives True, so an exception is the only way out without these assignments.
        ReportData2 = objReportData2
        ReportData = objReportData
        strRosterSubject = rText
        Return True

    End Function

    ''' <summary>
    ''' Copies the list view into one new section and styles it with a fixed column layout: 9 styled
    ''' columns for a weekly roster, 19 for a fortnightly one.
    ''' </summary>
    Private Sub AddTitledRosterSection(ByRef objReportData As clPrintData, Departments As List(Of String), ByVal SunDate As Date, ByRef lvwRoster As ListView)

        'Define the sections

        Dim objSection As clPrintData.SectionDetail

        Dim objheaderRow As clPrintData.HeadingRowDetail

        Dim SectoionName As String = ""

        ' For template rosters, the heading is a message plus ReportTitle. This non-empty name
        ' stops the date-range heading from being used below.
        If _rosterType = enumRosterType.TEMPLATE Then SectoionName = StringTable.StringTable.GetMessageText(521788) & ReportTitle

        If Departments.Count = 0 Then

            ' The range runs from SunDate to SunDate plus 13 days when fortnightly, or plus 6 days
            ' when weekly. Each end is formatted with its own format message.
            If SectoionName = "" Then SectoionName = StringTable.StringTable.GetMessageText(521806) & Format(SunDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(SunDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), StringTable.StringTable.GetMessageText(226154))
            ' The second argument is 10 for fortnightly and 20 for weekly, while the third is
            ' always 20.
            objSection = objReportData.Sections.Add(SectoionName, CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 20)), 20)

        Else

            Dim SctNm As String = ""

            For I As Integer = 0 To Departments.Count - 1
                If SctNm <> "" Then SctNm = SctNm & StringTable.StringTable.GetMessageText(16830)
                SctNm = SctNm & Departments(I)
            Next

            If SectoionName = "" Then SectoionName = StringTable.StringTable.GetMessageText(246154) & Format(SunDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(SunDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), StringTable.StringTable.GetMessageText(226154))

            ' The joined department names are put in front of the heading, including the template
            ' heading.
            objSection = objReportData.Sections.Add(SctNm & SectoionName, CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 20)), 20)

        End If

        objheaderRow = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

        ' The first header cell is fixed text in place of list view column 0's header. The headers
        ' of columns 1 to n-1 are copied after it.
        objheaderRow.Cells.AddText(StringTable.StringTable.GetMessageText(29224))

        For I As Integer = 1 To lvwRoster.Columns.Count - 1
            objheaderRow.Cells.AddText(lvwRoster.Columns.Item(I).Text)
        Next


        objSection.HeadingRows.Add(objheaderRow)

        ' Each list view item becomes a row: its text, then subitems 1 to n-1. Every item needs at
        ' least as many subitems as there are columns, or SubItems(J) throws.
        For I As Integer = 0 To lvwRoster.Items.Count - 1

            Dim objrow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            objrow.Cells.AddText(lvwRoster.Items.Item(I).Text)

            For J As Integer = 1 To lvwRoster.Columns.Count - 1
                objrow.Cells.AddText(lvwRoster.Items.Item(I).SubItems(J).Text)
            Next
            objSection.Rows.Add(objrow)

        Next

        ' The font size is 10 for fortnightly and 14 for weekly. Column 0 is bold, and column 1 is
        ' regular, both left-aligned.
        objSection.ApplyColumnStyle(0, _
                                    enumTextAlignment.MiddleLeft, _
                                    CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 14)), _
                                    FontStyle.Bold)
        objSection.ApplyColumnStyle(1, _
            enumTextAlignment.MiddleLeft, _
            CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 14)), _
            FontStyle.Regular)

        ' The range is fixed, not taken from the list view: columns 2 to 8 for weekly, 2 to 16 for
        ' fortnightly. Each is right-aligned with a left border.
        For I As Integer = 2 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 16, 8))
            objSection.ApplyColumnStyle(I, _
                enumTextAlignment.MiddleRight, _
                CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 14)), _
                FontStyle.Regular, _
                clPrintData.enumBorders.LEFT)
        Next

        ' Applied after the loop, so column 9 gets its bold style after the regular one from the
        ' loop. Fortnightly rosters also make columns 17 and 18 bold, since they fall outside the
        ' loop's range.
        If _comodFiles.GarviDex.FortnightlyRoster Then
            objSection.ApplyColumnStyle(9, _
                                    enumTextAlignment.MiddleRight, _
                                    10, _
                                    FontStyle.Bold, _
                                    clPrintData.enumBorders.LEFT)

            objSection.ApplyColumnStyle(17, _
                                      enumTextAlignment.MiddleRight, _
                                      10, _
                                      FontStyle.Bold, _
                                      clPrintData.enumBorders.LEFT)

            objSection.ApplyColumnStyle(18, _
                                      enumTextAlignment.MiddleRight, _
                                      10, _
                                      FontStyle.Bold, _
                                      clPrintData.enumBorders.LEFT)

        Else

            objSection.ApplyColumnStyle(9, _
                                      enumTextAlignment.MiddleRight, _
                                      14, _
                                      FontStyle.Bold, _
                                      clPrintData.enumBorders.LEFT)

        End If

        ' The last copied row is styled bold and right-aligned, in the same font size as the
        ' columns.
        objSection.ApplyRowStyle(objSection.Rows.Count - 1, _
            enumTextAlignment.MiddleRight, _
            CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 14)), _
            FontStyle.Bold, _
            clPrintData.enumBorders.LEFT)

    End Sub

    ''' <summary>
    ''' Builds one section from the list view like AddTitledRosterSection does, but styles every
    ''' column the list view actually has instead of fixed indices. It also never uses the template
    ''' heading.
    ''' </summary>
    Private Sub AddRosterSection(ByRef objReportData As clPrintData, Departments As List(Of String), ByVal SunDate As Date, ByRef lvwRoster As ListView)

        'Define the sections

        Dim objSection As clPrintData.SectionDetail

        Dim objheaderRow As clPrintData.HeadingRowDetail


        If Departments.Count = 0 Then

            ' With no departments, the heading is just a message and the date range: SunDate to
            ' SunDate plus 13 days (fortnightly) or plus 6 days (weekly).
            objSection = objReportData.Sections.Add(StringTable.StringTable.GetMessageText(521836) & Format(SunDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(SunDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), StringTable.StringTable.GetMessageText(226154)), _
            CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 20)), 20)

        Else

            Dim SectionName As String = ""

            For I As Integer = 0 To Departments.Count - 1
                If SectionName <> "" Then SectionName = SectionName & StringTable.StringTable.GetMessageText(16830)
                SectionName = SectionName & Departments(I)
            Next


            ' The department names, joined with separator 16830, come first. They are followed by
            ' a message and the same date range.
            objSection = objReportData.Sections.Add(SectionName & StringTable.StringTable.GetMessageText(521888) & Format(SunDate, StringTable.StringTable.GetMessageText(218742)) & StringTable.StringTable.GetMessageText(63582) & Format(SunDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), StringTable.StringTable.GetMessageText(226154)), _
            CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 10, 20)), 20)

        End If

        ' The header font is 10 here, against 14 in AddTitledRosterSection.
        objheaderRow = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 10, FontStyle.Bold, False)
        objheaderRow.Cells.AddText(StringTable.StringTable.GetMessageText(29224))

        For I As Integer = 1 To lvwRoster.Columns.Count - 1
            objheaderRow.Cells.AddText(lvwRoster.Columns.Item(I).Text)
        Next


        objSection.HeadingRows.Add(objheaderRow)

        For I As Integer = 0 To lvwRoster.Items.Count - 1
            Dim objrow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            objrow.Cells.AddText(lvwRoster.Items.Item(I).Text)
            For J As Integer = 1 To lvwRoster.Columns.Count - 1
                objrow.Cells.AddText(lvwRoster.Items.Item(I).SubItems(J).Text)
            Next
            objSection.Rows.Add(objrow)
        Next

        objSection.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 10, FontStyle.Bold)

        ' Styles columns 1 to n-1, following the real column count, so wide rosters get every
        ' column right-aligned with a left border.
        For I As Integer = 1 To lvwRoster.Columns.Count - 1
            objSection.ApplyColumnStyle(I, enumTextAlignment.MiddleRight, 9, FontStyle.Regular, clPrintData.enumBorders.LEFT)
        Next

        ' The last row is bold at size 9, matching the other data columns.
        objSection.ApplyRowStyle(objSection.Rows.Count - 1, enumTextAlignment.MiddleRight, 9, FontStyle.Bold, clPrintData.enumBorders.LEFT)

    End Sub

End Module

End Namespace

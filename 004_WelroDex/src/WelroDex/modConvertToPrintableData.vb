' Builds printable data (clPrintData) from a submitted timesheet, and holds thin wrappers around
' helpers in other modules. ConvertSubmittedTimesheetData calls Clone on the submission, sorts the
' result and builds the body sections: one per department and pay group pair, one per pay group,
' one per department, or a single whole-site section. It then calls FinalisePrintData, and only
' after that inserts the notes, rate-change and terminations sections at index 0.
' ConvertSubmittedTimesheetSplitRole builds a single whole-site section through BuildPayLine. Most
' of the remaining members either forward to one helper or cast an Object argument with DirectCast
' and read one member.
Option Explicit On

Imports C1.C1Pdf
Imports System.Drawing.Printing
Imports WelroDex.modPrint
Imports C1.C1Preview
Imports System.Reflection
Imports System.Web
Namespace WelroDex
Partial Public Module modConvertToPrintableData

    ' Headings of the printed timesheet sections.
    Private Const RES_Timesheet As String = "Timesheet"
    ''' <summary>
    ''' Joins the site or department name to the period heading in section titles.
    ''' </summary>
    Private Const RES_X_Timesheet As String = " - "
    ''' <summary>
    ''' Heading of the date column in both the end-of-day notes section and the terminations
    ''' section.
    ''' </summary>
    Private Const RES_DateTotalStaffNote As String = "Date"
    Private Const RES_Notes As String = "Notes"
    Private Const RES_Surname As String = "Surname"
    Private Const RES_FirstName As String = "First Name"
    ''' <summary>Put before the code of a staff member not in the staff list.</summary>
    Private Const RES_Code As String = "Code "
    ''' <summary>Dates in the heading of a printed roster week.</summary>
    Private Const LongDateFormat As String = "dddd d MMMM yyyy"

    ''' <summary>
    ''' Returns print data in this order: terminations, rate changes, notes, then the body sections.
    ''' The optional flags reach only the body sections. override2PagesWide = True leaves every
    ''' section's TwoPagesWide as its builder set it.
    ''' </summary>
    Public Function ConvertSubmittedTimesheetData(ByVal Form As System.Windows.Forms.Form, ByVal stfUse As clStaff, ByVal StartDate As Date, ByVal useSubmit As clSubmitted, ByVal SendByPayGroup As Boolean, ByVal FormatForPayroll As Boolean, ByVal ForExport As Boolean, ByVal IncludeFinancials As Boolean, ByVal ForBeldalia As Boolean, ByVal ShowSurnameLast As Boolean, ByVal FullSiteName As String, ByVal AllowedToViewFinancials As Boolean, ByVal ShowOntimesheetEvenIfMarkedNotTo As Boolean, ByVal PutTotalColumnsFirst As Boolean, _
                                                     Optional printNotes As Boolean = True, Optional override2PagesWide As Boolean = False, Optional ByVal ByDepartment As Boolean = False, Optional ByVal ShowPayrollCode As Boolean = False, Optional ByVal SortByPayrollCode As Boolean = False, Optional ByVal ForcePayGroup As Boolean = False) As clPrintData

        'For this routine, can assume that every clWeeklyWages row is a timesheet line with hours
        Dim useGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(StartDate)
        ' Sorting and section building below use newSubmit, the value returned by Clone, rather
        ' than useSubmit itself.
        Dim newSubmit As clSubmitted = Clone(useSubmit)
        'make copy so can sort
        Dim usingDepartments As Boolean = (_comodFiles.GarviDex.ShowDepartmentsSeparatelyOnTimesheet OrElse ByDepartment) AndAlso _comodFiles.GarviDex.Departments.Count > 0
        Dim strPayGroup As String

        ' One variable per kind of section. Each loop pass reassigns its variable, and a section
        ' that was already added stays in Sections.
        Dim stblWages As clPrintData.SectionDetail
        Dim stblDept As clPrintData.SectionDetail
        Dim stblGroup As clPrintData.SectionDetail
        Dim stblDeptGroup As clPrintData.SectionDetail
        Dim stblDeptNotes As clPrintData.SectionDetail
        Dim stblTerms As clPrintData.SectionDetail
        Dim stblNotes As clPrintData.SectionDetail
        ' One list is passed to every BuildTimesheetSection call below, so whatever those calls
        ' add to it builds up across all body sections.
        Dim strNotFoundStaffCodes As List(Of String)

        Dim deptIndex As Int32
        Dim grpIndex As Int32

        ' Reads the local options before the sort, because the sort argument below reads
        ' LocOpts.SortTimesheetsbyFirst.
        _comodSerialise.ReadLocOpts(Form, "", "")

        '-------------------------------------
        'Sort so that it is sorted in assigned rate order
        newSubmit.Rows.Sort(stfUse, False, ShowSurnameLast, Not _comodFiles.LocOpts.SortTimesheetsbyFirst, False)

        ConvertSubmittedTimesheetData = New clPrintData

        ' The period ends 13 days after StartDate for fortnightly timesheets and 6 days after
        ' otherwise. A Monday start therefore ends on the Sunday of the same week, or on the
        ' Sunday of the following week.
        strPayGroup = RES_Timesheet & " " & Format(StartDate, "dd MMMM, yyyy") & " to " & Format(StartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "dd MMMM, yyyy")
        strNotFoundStaffCodes = New List(Of String)

        '-------------------------------------
        'Main body section
        If SendByPayGroup Then
            ' Builds departments × pay groups sections. For example, 2 departments and 3 groups
            ' give 6 build calls, and the empty ones are dropped.
            If usingDepartments Then
                For deptIndex = 0 To _comodFiles.GarviDex.Departments.Count - 1
                    For grpIndex = 0 To useGroup.Groups.Count - 1
                        ' The group name is passed as the pay group name. The final False means
                        ' ForcePayGroup is never applied in the pay-group branches.
                        stblDeptGroup = BuildTimesheetSection(Form, useGroup, stfUse, StartDate, newSubmit, _
                                                              _comodFiles.GarviDex.Departments(deptIndex).Name & " - " & useGroup.Groups(grpIndex).Name & strPayGroup, useGroup.Groups(grpIndex).Name, _
                                                              True, FormatForPayroll, ForExport, _comodFiles.GarviDex.Departments(deptIndex).Name, IncludeFinancials, ForBeldalia, AllowedToViewFinancials, ShowOntimesheetEvenIfMarkedNotTo, True, _
                                                              PutTotalColumnsFirst, ShowPayrollCode, SortByPayrollCode, strNotFoundStaffCodes, False)
                        ' Wide layout is the default for body sections unless the caller overrides
                        ' it.
                        If Not override2PagesWide Then stblDeptGroup.TwoPagesWide = True
                        ' Formatting runs after the build and before the row-count test, so the
                        ' test sees the finished section.
                        FormatSubmittedTimesheetPrintSection(newSubmit, stblDeptGroup, FormatForPayroll, IncludeFinancials, AllowedToViewFinancials, ShowPayrollCode, False)
                        ' Sections with no rows are left out, so a department with no staff in a
                        ' group adds no page.
                        If stblDeptGroup.Rows.Count > 0 Then
                            ConvertSubmittedTimesheetData.Sections.Add(stblDeptGroup)
                        End If
                    Next grpIndex
                Next deptIndex
            Else
                'Add a section for each Pay group
                For grpIndex = 0 To useGroup.Groups.Count - 1
                    ' Same as the department branch, but titled with FullSiteName and with no
                    ' department filter ("").
                    stblGroup = BuildTimesheetSection(Form, useGroup, stfUse, StartDate, newSubmit, _
                                                      FullSiteName & " - " & useGroup.Groups(grpIndex).Name & strPayGroup, useGroup.Groups(grpIndex).Name, _
                                                      True, FormatForPayroll, ForExport, "", IncludeFinancials, ForBeldalia, AllowedToViewFinancials, ShowOntimesheetEvenIfMarkedNotTo, True, _
                                                      PutTotalColumnsFirst, ShowPayrollCode, SortByPayrollCode, strNotFoundStaffCodes, False)
                    If Not override2PagesWide Then stblGroup.TwoPagesWide = True
                    FormatSubmittedTimesheetPrintSection(newSubmit, stblGroup, FormatForPayroll, IncludeFinancials, AllowedToViewFinancials, ShowPayrollCode, False)
                    If stblGroup.Rows.Count > 0 Then
                        ConvertSubmittedTimesheetData.Sections.Add(stblGroup)
                    End If
                Next grpIndex
            End If
        ElseIf usingDepartments Then
            ' One section per department, with no pay group name. ForcePayGroup is passed to both
            ' the build and the format calls.
            For deptIndex = 0 To _comodFiles.GarviDex.Departments.Count - 1
                stblDept = BuildTimesheetSection(Form, useGroup, stfUse, StartDate, newSubmit, _
                                                 _comodFiles.GarviDex.Departments(deptIndex).Name & RES_X_Timesheet & strPayGroup, "", _
                                                 True, FormatForPayroll, ForExport, _comodFiles.GarviDex.Departments(deptIndex).Name, IncludeFinancials, ForBeldalia, AllowedToViewFinancials, ShowOntimesheetEvenIfMarkedNotTo, True, _
                                                 PutTotalColumnsFirst, ShowPayrollCode, SortByPayrollCode, strNotFoundStaffCodes, ForcePayGroup)
                If Not override2PagesWide Then stblDept.TwoPagesWide = True
                FormatSubmittedTimesheetPrintSection(newSubmit, stblDept, FormatForPayroll, IncludeFinancials, AllowedToViewFinancials, ShowPayrollCode, ForcePayGroup)
                If stblDept.Rows.Count > 0 Then
                    ConvertSubmittedTimesheetData.Sections.Add(stblDept)
                End If
            Next deptIndex
        Else
            ' A single whole-site section. It is added even when it has no rows, unlike the
            ' sections in the other branches.
            stblWages = BuildTimesheetSection(Form, useGroup, stfUse, StartDate, newSubmit, _
                                              FullSiteName & RES_X_Timesheet & strPayGroup, "", _
                                              True, FormatForPayroll, ForExport, "", IncludeFinancials, ForBeldalia, AllowedToViewFinancials, ShowOntimesheetEvenIfMarkedNotTo, True, _
                                              PutTotalColumnsFirst, ShowPayrollCode, SortByPayrollCode, strNotFoundStaffCodes, ForcePayGroup)
            If Not override2PagesWide Then stblWages.TwoPagesWide = True
            FormatSubmittedTimesheetPrintSection(newSubmit, stblWages, FormatForPayroll, IncludeFinancials, AllowedToViewFinancials, ShowPayrollCode, ForcePayGroup)
            ConvertSubmittedTimesheetData.Sections.Add(stblWages)
        End If

        ' Runs before the extra sections are inserted, so any empty-column stripping applies only
        ' to the body sections already in Sections.
        FinalisePrintData(ConvertSubmittedTimesheetData)

        '-------------------------------------
        'Notes section
        stblNotes = BuildEndOfDayNotesSection(StartDate, newSubmit.DayNotes, newSubmit.rawDeptNotes, FullSiteName & " For the Week Ending: " & Format(StartDate, "dd MMMM, yyyy") & " to " & Format(StartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "dd MMMM, yyyy"))
        ' The notes, rate-change and terminations sections are set to single width unless
        ' overridden.
        If Not override2PagesWide Then stblNotes.TwoPagesWide = False

        ' The notes section is included only when it has rows and printNotes is True. Inserting at
        ' index 0 puts it ahead of the body.
        If stblNotes.Rows.Count > 0 AndAlso printNotes Then
            'add a new section
            ConvertSubmittedTimesheetData.Sections.Insert(0, stblNotes)
        End If

        ' Rate changes and terminations are added only when ForBeldalia is set. Rate changes also
        ' need HideRateChangesOnTS to be off.
        If ForBeldalia Then
            'Rate changes section
            If Not _comodFiles.GarviDex.HideRateChangesOnTS Then
                ' Rate changes are read from newSubmit.WageRates. AllowedToViewFinancials is
                ' passed on to the builder.
                stblDeptNotes = BuildChangedRatesSection(stfUse, StartDate, newSubmit.WageRates, FullSiteName & " Rate Changes: " & Format(StartDate, "dd MMMM, yyyy") & " to " & Format(StartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "dd MMMM, yyyy"), AllowedToViewFinancials)
                If Not override2PagesWide Then stblDeptNotes.TwoPagesWide = False

                ' Inserted at index 0 after the notes, so it ends up in front of them.
                If stblDeptNotes.Rows.Count > 0 Then
                    'add a new section
                    ConvertSubmittedTimesheetData.Sections.Insert(0, stblDeptNotes)
                End If
            End If

            'Terminations section
            stblTerms = BuildTerminationsSection(stfUse, StartDate, newSubmit.Terminations, FullSiteName & " Terminations: " & Format(StartDate, "dd MMMM, yyyy") & " to " & Format(StartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "dd MMMM, yyyy"))
            ' The terminations section is built even if rate changes are hidden. Only its row
            ' count decides whether it is inserted.
            If Not override2PagesWide Then stblTerms.TwoPagesWide = False

            If stblTerms.Rows.Count > 0 Then
                ' Inserted last at index 0, so terminations become the first section.
                ConvertSubmittedTimesheetData.Sections.Insert(0, stblTerms)
            End If
        End If

    End Function


    ''' <summary>
    ''' A simpler variant with no form, no department or pay-group split, and no notes, rate-change
    ''' or terminations sections. printNotes is accepted but not read.
    ''' </summary>
    Public Function ConvertSubmittedTimesheetSplitRole(ByVal stfUse As clStaff, ByVal StartDate As Date, ByVal useSubmit As clSubmitted, ByVal SendByPayGroup As Boolean, ByVal FormatForPayroll As Boolean, ByVal ForExport As Boolean, ByVal IncludeFinancials As Boolean, ByVal ForBeldalia As Boolean, ByVal ShowSurnameLast As Boolean, ByVal FullSiteName As String, ByVal AllowedToViewFinancials As Boolean, ByVal ShowOntimesheetEvenIfMarkedNotTo As Boolean, ByVal PutTotalColumnsFirst As Boolean, _
                                                       Optional printNotes As Boolean = True) As clPrintData

        'For this routine, can assume that every clWeeklyWages row is a timesheet line with hours
        Dim useGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(StartDate)
        ' Here too the sort works on the value returned by Clone, not on useSubmit.
        Dim newSubmit As clSubmitted = Clone(useSubmit)
        'make copy so can sort
        Dim strPayGroup As String

        ' Unlike the main routine, this one does not call ReadLocOpts, and the sort below passes
        ' True where the main routine passes Not SortTimesheetsbyFirst.
        Dim stblWeekly As clPrintData.SectionDetail

        '-------------------------------------
        'Sort so that it is sorted in assigned rate order
        newSubmit.Rows.Sort(stfUse, False, ShowSurnameLast, True, False)

        '-------------------------------------
        ConvertSubmittedTimesheetSplitRole = New clPrintData
        '-------------------------------------

        strPayGroup = RES_Timesheet & " " & Format(StartDate, "dd MMMM, yyyy") & " to " & Format(StartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "dd MMMM, yyyy")


        ' The arguments follow the same positions that ConvertSubmittedTimesheetData passes to
        ' BuildTimesheetSection. BuildPayLine adds the payroll-code and force-pay-group arguments
        ' itself.
        stblWeekly = BuildPayLine(useGroup, stfUse, StartDate, newSubmit, FullSiteName & RES_X_Timesheet & strPayGroup, "", True, FormatForPayroll, ForExport, "", IncludeFinancials, ForBeldalia, AllowedToViewFinancials, ShowOntimesheetEvenIfMarkedNotTo, True, _
                                  PutTotalColumnsFirst)
        ConvertSubmittedTimesheetSplitRole.Sections.Add(stblWeekly)
        ' Empty-column stripping, when enabled, covers this single section.
        FinalisePrintData(ConvertSubmittedTimesheetSplitRole)


    End Function


    ''' <summary>
    ''' Makes a two-column Date/Notes section. Days 0 to 13 after StartDate are always scanned,
    ''' whether or not the timesheet is fortnightly. In the per-day mode DayNotes is indexed 0 to
    ''' 13, so the array needs at least 14 elements.
    ''' </summary>
    Private Function BuildEndOfDayNotesSection(ByVal StartDate As Date, ByVal DayNotes() As String, ByVal DeptNotes As List(Of List(Of clSubmitted.clDeptNotes)), ByVal Title As String) As clPrintData.SectionDetail

        Dim stbl As New clPrintData.SectionDetail(Title, 10, 28, 100, False)
        Dim rowHeading As New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, System.Drawing.FontStyle.Bold, False)
        Dim rowDetail As clPrintData.RowDetail
        Dim i As Int32, x As Int32, deptNote As String

        ' Only one heading row is added. It is added even when no notes follow, so callers check
        ' Rows.Count instead.
        rowHeading.Cells.AddText(RES_DateTotalStaffNote, -1, -1, -1, False, Nothing)
        rowHeading.Cells.AddText(RES_Notes, -1, -1, -1, False, Nothing)

        stbl.HeadingRows.Add(rowHeading)

        For i = 0 To 13
            ' The site setting chooses the source: per-department notes from DeptNotes, or one
            ' note per day from DayNotes. The other source is ignored.
            If _comodFiles.GarviDex.EndOfDayByDepartment Then
                ' A missing list, or a list shorter than the day index, skips that day instead of
                ' failing. For example, 7 inner lists cover only days 0 to 6.
                If DeptNotes Is Nothing Then Continue For
                If DeptNotes.Count <= i Then Continue For
                For x = 0 To DeptNotes(i).Count - 1
                    deptNote = DeptNotes(i)(x).Notes.Trim
                    ' Notes that are blank after trimming produce no row, so a day can give zero
                    ' or several rows.
                    If deptNote = "" Then Continue For
                    rowDetail = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    rowDetail.Cells.AddText(Format(StartDate.AddDays(i), "ddd dd MMM"), -1, -1, -1, False, Nothing)
                    ' Each department's note is prefixed with its department name, so several
                    ' notes on the same date stay distinguishable.
                    rowDetail.Cells.AddText(DeptNotes(i)(x).Department & ": " & deptNote, -1, -1, -1, False, Nothing)
                    stbl.Rows.Add(rowDetail)
                    ' Replaces the constructor's height of 30 with the measured height of the note
                    ' text plus 5. The department prefix is not measured.
                    rowDetail.Height = measureStringHeight(deptNote, -1, Nothing) + 5
                Next
            Else
                ' A null or whitespace-only note is skipped. The Nothing test must come first
                ' because OrElse short-circuits, so Trim is never called on Nothing.
                If DayNotes(i) Is Nothing OrElse DayNotes(i).Trim = "" Then Continue For
                rowDetail = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                rowDetail.Cells.AddText(Format(StartDate.AddDays(i), "ddd dd MMM"), -1, -1, -1, False, Nothing)
                rowDetail.Cells.AddText(DayNotes(i).Trim, -1, -1, -1, False, Nothing)
                stbl.Rows.Add(rowDetail)
                ' As in the department branch, the row height follows the trimmed note text plus
                ' 5.
                rowDetail.Height = measureStringHeight(DayNotes(i).Trim, -1, Nothing) + 5
            End If

        Next i

        ' Column styles are applied only when there is at least one row: the date column bold, the
        ' note column regular, both left aligned.
        If stbl.Rows.Count > 0 Then
            stbl.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Bold, -1)
            stbl.ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, -1)
        End If

        Return stbl

    End Function

    ''' <summary>
    ''' Makes a Surname, First Name, Date section with one row per entry of submitTerms, in list
    ''' order.
    ''' </summary>
    Private Function BuildTerminationsSection(ByVal stfUse As clStaff, ByVal StartDate As Date, ByVal submitTerms As List(Of clSubmitted.clTerm), ByVal FullSiteName As String) As clPrintData.SectionDetail


        Dim stblTerms As New clPrintData.SectionDetail(FullSiteName, 10, 28, 100, False)
        Dim rowHeading As clPrintData.HeadingRowDetail
        Dim rowDetail As clPrintData.RowDetail
        Dim i As Int32, staffIndex As Int32


        ' When the list is Nothing, the section has no heading row and no rows. An empty list
        ' gives a heading row but no rows.
        If submitTerms Is Nothing Then Return stblTerms

        rowHeading = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, System.Drawing.FontStyle.Bold, False)
        rowHeading.Cells.AddText(RES_Surname, -1, -1, -1, False, Nothing)
        rowHeading.Cells.AddText(RES_FirstName, -1, -1, -1, False, Nothing)
        rowHeading.Cells.AddText(RES_DateTotalStaffNote, -1, -1, -1, False, Nothing)

        stblTerms.HeadingRows.Add(rowHeading)
        For i = 0 To submitTerms.Count - 1
            rowDetail = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            ' The second argument of IndexOf is True. A result of -1 means the code was not found
            ' in stfUse.
            staffIndex = stfUse.IndexOf(submitTerms(i).StaffCode, True)
            If staffIndex = -1 Then
                ' An unknown code prints as RES_Code followed by the staff code, for example "Code
                ' 123". The empty cell after it keeps all three columns aligned.
                rowDetail.Cells.AddText(RES_Code & submitTerms(i).StaffCode, -1, -1, -1, False, Nothing)
                rowDetail.Cells.AddText("", -1, -1, -1, False, Nothing)
            Else
                rowDetail.Cells.AddText(stfUse(staffIndex).Surname, -1, -1, -1, False, Nothing)
                rowDetail.Cells.AddText(stfUse(staffIndex).FirstName, -1, -1, -1, False, Nothing)
            End If

            ' The termination date shows only day and month.
            rowDetail.Cells.AddText(Format(submitTerms(i).TermDate, "dd MMM"), -1, -1, -1, False, Nothing)
            stblTerms.Rows.Add(rowDetail)
        Next i
        ' Both name columns are bold and the date column regular, all left aligned, and only when
        ' rows exist.
        If stblTerms.Rows.Count > 0 Then
            stblTerms.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Bold, -1)
            stblTerms.ApplyColumnStyle(1, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Bold, -1)
            stblTerms.ApplyColumnStyle(2, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Regular, -1)
        End If

        Return stblTerms

    End Function

    ''' <summary>
    ''' The Friend and Private functions from here on forward a call to one helper elsewhere or cast
    ''' an Object argument. With DirectCast, an argument of the wrong type throws
    ''' InvalidCastException.
    ''' </summary>
    Friend Function LookupString(ByVal id As Integer) As Object
        ' Returns the text that StringTable.GetMessageText gives for the numeric id, typed as
        ' Object.
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Function AddValues(ByVal a As Object, ByVal b As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.AddValues(a, b)
    End Function

    Friend Function ConcatArray(ByVal parts As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.ConcatArray(parts)
    End Function

    Friend Function ConcatFour(ByVal first As Object, ByVal second As Object, ByVal third As Object, ByVal fourth As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ConcatFour(first, second, third, fourth)
    End Function

    ''' <summary>
    ''' Department and staff-entry counts come from clsSiteFiles helpers that take an Object.
    ''' </summary>
    Friend Function DepartmentCount(ByVal departments As Object) As Integer
        Return Global.WelroDex.clsSiteFiles.DepartmentCount(departments)
    End Function

    Friend Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Function GetSplitBreakDifferential(ByVal a As Object) As Integer
        Return Global.WelroDex.RosterStripAPIv1_0.GetSplitBreakDifferential(a)
    End Function

    Friend Function GetWeekdayName(ByVal a As Integer, ByVal b As Boolean, ByVal c As FirstDayOfWeek) As Object
        Return Global.WelroDex.frmNewLookSettingsRoster.GetWeekdayName(a, b, c)
    End Function

    Friend Function IntToString(ByVal value As Integer) As Object
        Return Global.WelroDex.Xero.modXero.IntToString(value)
    End Function

    ''' <summary>
    ''' The permission check is answered by the static IsActionAllowed on frmRGMultiSiteTimeSheet.
    ''' </summary>
    Friend Function IsActionAllowed(ByVal access As Object, ByVal Action As enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, Action)
    End Function

    Friend Function RoundTo(ByVal a As Double, ByVal b As Integer) As Double
        Return Global.WelroDex.RosterStripAPIv1_0.RoundTo(a, b)
    End Function

    Friend Function StaffEntryCount(ByVal entries As Object) As Integer
        Return Global.WelroDex.clsSiteFiles.StaffEntryCount(entries)
    End Function

    Friend Function StringToSingle(ByVal a As Object) As Single
        Return Global.WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.StringToSingle(a)
    End Function

    Friend Function ToSingleValue(ByVal a As Object) As Single
        Return Global.RosterPrinting2.RosterPrintHelper.ToSingleValue(a)
    End Function

    Friend Function GetRosterBreakMinutes(ByVal target As Object) As Integer
        ' target must be a clHoursRoster.clDay. DirectCast passes Nothing through, and reading
        ' RosterBreakMinutes from Nothing then throws NullReferenceException.
        Return DirectCast(target, clHoursRoster.clDay).RosterBreakMinutes
    End Function

    Friend Function GetText(ByVal target As Object) As Object
        Return DirectCast(target, clPrintData.clTextInfo).Text
    End Function

    ''' <summary>
    ''' IncludeTerminated is passed through unchanged to RosterPrintHelper.FindStaffIndex.
    ''' </summary>
    Friend Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    Friend Sub SetText(ByVal target As Object, ByVal value As Object)
        ' value must be a String or Nothing. Any other type, including a number, makes DirectCast
        ' throw rather than convert.
        DirectCast(target, clPrintData.clTextInfo).Text = DirectCast(value, String)
    End Sub

    Friend Function FindGroupIndex(ByVal a As Object, ByVal b As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindGroupIndex(a, b)
    End Function

    Friend Function ConcatTwo(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Function ColumnCount(ByVal list As Object) As Integer
        ' Works for any ICollection, such as an array, List or Hashtable. Something that is not an
        ' ICollection throws.
        Return DirectCast(list, ICollection).Count
    End Function

    Friend Function FindEntryIndex(ByVal entries As Object, ByVal staffCode As Object) As Integer
        ' CStr turns the code into a string before the lookup, so a numeric code such as 42 is
        ' looked up as "42".
        Return DirectCast(entries, clClockTimes.clEntries).IndexOf(CStr(staffCode))
    End Function

    Private Function FindRowIndex(ByVal rows As Object, ByVal staffCode As Object) As Integer
        Return DirectCast(rows, clRoster.clRows).IndexOf(CStr(staffCode))
    End Function

    ''' <summary>The day-by-day roster pages: one section per day (RosterPrintDayHead).</summary>
    Private Sub ConvertDataRosterByDay(ByVal thePayGroup As clGroups.clPayGroup, ByVal TheDate As Date, ByVal Roster As clRoster, ByRef Report As clPrintData, ByVal DatesToPrint As List(Of String), ByVal PrintDailyNotes As Boolean, ByVal SwapStaffCodeForName As Boolean, ByVal PrintStaffNames As Boolean,
                                       ByVal NoOfWeek As Integer, ByVal PrintRosterSplitType As Boolean, ByVal Heading As String, ByVal OnlyScheduledStaff As Boolean, ByVal DepartmentBreakColumns As Boolean, ByVal SortBy As enmRosterSortOptions, ByVal ShowBlankRows As Boolean,
                                       ByVal PrintTotalHours As Boolean, ByVal DepartmentNotes As Boolean, ByVal SquashToOnePagePerRosterDayMode As Boolean, ByVal Staff As clStaff, ByVal SelectedDepts As List(Of String), ByVal ListOnly As Boolean)
        ' ConvertDataRosterByDay and AddDayByDayRosterData forward the same arguments to
        ' RosterPrintDayHead. Report is passed ByRef through both layers, so the callee can
        ' replace the caller's clPrintData.
        RosterPrintDayHead(thePayGroup, TheDate, Roster, Report, DatesToPrint, PrintDailyNotes, SwapStaffCodeForName, PrintStaffNames, NoOfWeek, PrintRosterSplitType, Heading, OnlyScheduledStaff, DepartmentBreakColumns, SortBy, ShowBlankRows, PrintTotalHours, DepartmentNotes, SquashToOnePagePerRosterDayMode, Staff, SelectedDepts, ListOnly)
    End Sub

    Private Sub AddDayByDayRosterData(ByVal thePayGroup As clGroups.clPayGroup, ByVal TheDate As Date, ByVal Roster As clRoster, ByRef Report As clPrintData, ByVal DatesToPrint As List(Of String), ByVal PrintDailyNotes As Boolean, ByVal SwapStaffCodeForName As Boolean, ByVal PrintStaffNames As Boolean,
                                      ByVal NoOfWeek As Integer, ByVal PrintRosterSplitType As Boolean, ByVal Heading As String, ByVal OnlyScheduledStaff As Boolean, ByVal DepartmentBreakColumns As Boolean, ByVal SortBy As enmRosterSortOptions, ByVal ShowBlankRows As Boolean,
                                      ByVal PrintTotalHours As Boolean, ByVal DepartmentNotes As Boolean, ByVal SquashToOnePagePerRosterDayMode As Boolean, ByVal Staff As clStaff, ByVal SelectedDepts As List(Of String), ByVal ListOnly As Boolean)
        RosterPrintDayHead(thePayGroup, TheDate, Roster, Report, DatesToPrint, PrintDailyNotes, SwapStaffCodeForName, PrintStaffNames, NoOfWeek, PrintRosterSplitType, Heading, OnlyScheduledStaff, DepartmentBreakColumns, SortBy, ShowBlankRows, PrintTotalHours, DepartmentNotes, SquashToOnePagePerRosterDayMode, Staff, SelectedDepts, ListOnly)
    End Sub

    ''' <summary>One day's cells of a staff row: the split times and break (CreateNormalSplit).</summary>
    Private Function AddLeaveTimesToCells(ByVal pg As clGroups.clPayGroup, ByVal pt As String, ByVal breaksThisShift As Integer, ByVal splitID As Integer, ByVal actualDayName As String, ByVal dayPointer As clHoursRoster.clDay,
                                          ByRef cdPreBreak As clPrintData.CellDetail, ByRef cdPostBreak As clPrintData.CellDetail, ByRef outReverseBackColor As Boolean, ByVal breakType As enmBreakPrinting, ByVal showHoursForBreaksWhenApplicable As Boolean, ByVal showTheseDepartmentsOnly As List(Of String)) As Boolean
        ' AddLeaveTimesToCells and PrintSplitAreas forward identically to CreateNormalSplit. The
        ' ByRef cell details and outReverseBackColor pass through, so the callee's values reach
        ' the caller.
        Return CreateNormalSplit(pg, pt, breaksThisShift, splitID, actualDayName, dayPointer, cdPreBreak, cdPostBreak, outReverseBackColor, breakType, showHoursForBreaksWhenApplicable, showTheseDepartmentsOnly)
    End Function

    Private Function PrintSplitAreas(ByVal pg As clGroups.clPayGroup, ByVal pt As String, ByVal breaksThisShift As Integer, ByVal splitID As Integer, ByVal actualDayName As String, ByVal dayPointer As clHoursRoster.clDay,
                                     ByRef cdPreBreak As clPrintData.CellDetail, ByRef cdPostBreak As clPrintData.CellDetail, ByRef outReverseBackColor As Boolean, ByVal breakType As enmBreakPrinting, ByVal showHoursForBreaksWhenApplicable As Boolean, ByVal showTheseDepartmentsOnly As List(Of String)) As Boolean
        Return CreateNormalSplit(pg, pt, breaksThisShift, splitID, actualDayName, dayPointer, cdPreBreak, cdPostBreak, outReverseBackColor, breakType, showHoursForBreaksWhenApplicable, showTheseDepartmentsOnly)
    End Function

    Private Function HoursRowCount(ByVal rows As Object) As Integer
        ' HoursRowCount, SplitCount, RowCount, RowDetailCount, CellDetailCount, PeriodCount and
        ' StringListCount all return the ICollection count of their argument.
        Return DirectCast(rows, System.Collections.ICollection).Count
    End Function

    ''' <summary>The role's index in the pay group for the given group, or -1.</summary>
    Private Function FindRoleIndex(ByVal payGroup As clGroups.clPayGroup, ByVal roleName As String, ByVal groupName As String) As Integer
        ' The role is looked up by role name and group name together.
        Return payGroup.IndexOfRole(roleName, groupName)
    End Function

    Private Function PeriodToString(ByVal span As Object, ByVal twentyFourHour As Boolean) As Object
        ' twentyFourHour is passed on to clPeriod.ToString.
        Return DirectCast(span, clPeriod).ToString(twentyFourHour)
    End Function

    ''' <summary>The colours a cell prints in when nothing colours it: black text on white.</summary>
    Private Function DefaultTextColour() As Color
        Return Color.Black
    End Function

    Private Function DefaultBackColour() As Color
        Return Color.White
    End Function

    Private Sub ApplyColours(ByVal text As Object, ByVal backColour As Color, ByVal foreColour As Color)
        ' The back colour is passed before the fore colour, in the same order that SetColours
        ' takes them.
        DirectCast(text, clPrintData.clTextInfo).SetColours(backColour, foreColour)
    End Sub

    Private Function SplitCount(ByVal splits As Object) As Integer
        Return DirectCast(splits, System.Collections.ICollection).Count
    End Function

    ''' <summary>Minutes from the first time to the second (negative when the second is earlier).</summary>
    Private Function DifferenceMinutes(ByVal fromTime As clTime, ByVal toTime As clTime) As Integer
        ' Relies on the subtraction operator that clTime defines, with the result returned as an
        ' Integer.
        Return toTime - fromTime
    End Function

    Private Function GetLongPrintedSplits(ByVal row As Object) As clMgmtRoster.clSplits
        ' row must be a clMgmtRoster.clRow.
        Return DirectCast(row, clMgmtRoster.clRow).LongPrintedSplits()
    End Function

    Private Function FindColumnIndex(ByVal payGroup As clGroups.clPayGroup, ByVal columnName As String) As Integer
        Return payGroup.IndexOfColumn(columnName)
    End Function

    Private Function GetNameOrAlias(ByVal column As clSubmitted.clColumn) As Object
        ' The column's NameOrAlias result is returned as Object.
        Return column.NameOrAlias()
    End Function

    Private Function RowCount(ByVal rows As Object) As Integer
        Return DirectCast(rows, System.Collections.ICollection).Count
    End Function

    ''' <summary>The row's minutes in every column, in one department ("" for all).</summary>
    Private Function SplitColumnMinutes(ByVal row As clSubmitted.clRow, ByVal department As String) As Single
        ' department is passed unchanged to GetSplitColumnMinutes.
        Return row.GetSplitColumnMinutes(department)
    End Function

    Private Function IsInDepartment(ByVal staffCode As String, ByVal department As String) As Boolean
        ' Department membership is checked with the current session's Username passed along with
        ' the staff code and department.
        Return RosterRules2.StaffRosterHelpers.IsStaffInDepartment(Cloud.Session.modSession.Username, staffCode, department)
    End Function

    Private Function RowDetailCount(ByVal rows As Object) As Integer
        Return DirectCast(rows, System.Collections.ICollection).Count
    End Function

    Private Function CellDetailCount(ByVal cells As Object) As Integer
        Return DirectCast(cells, System.Collections.ICollection).Count
    End Function

    Private Function IifValue(ByVal condition As Boolean, ByVal whenTrue As Object, ByVal whenFalse As Object) As Object
        ' Unlike the If operator written inline, both whenTrue and whenFalse are evaluated by the
        ' caller before this runs.
        Return If(condition, whenTrue, whenFalse)
    End Function

    Private Function ValToDouble(ByVal text As Object) As Double
        ' Val reads only the leading numeric part, so "12.5h" gives 12.5 and "abc" gives 0, and it
        ' always uses "." as the decimal separator.
        Return Conversion.Val(CStr(text))
    End Function

    ''' <summary>The day's paid minutes in one role; overtime counts only when IncludeOverTime.</summary>
    Private Function GetRoleMinutes(ByVal day As clSubmitted.clDay, ByVal roleName As String, ByVal includeOverTime As Boolean) As Integer
        ' Adds Span.Minutes of each paid split whose RoleType equals roleName. For example, splits
        ' of 120 (regular) and 60 (IsOT) in the same role give 180 with overtime and 120 without.
        Dim minutes As Integer = 0
        For Each split As clSubmitted.clPaidSplit In day.PaidSplits
            If split.RoleType = roleName AndAlso (includeOverTime OrElse Not split.IsOT) Then minutes += split.Span.Minutes
        Next
        Return minutes
    End Function

    Private Function PeriodCount(ByVal periods As Object) As Integer
        Return DirectCast(periods, System.Collections.ICollection).Count
    End Function

    Private Function StringListCount(ByVal list As Object) As Integer
        Return DirectCast(list, System.Collections.ICollection).Count
    End Function

    Private Function SplitColumnMinutesByIndex(ByVal row As clSubmitted.clRow, ByVal columnIndex As Integer, ByVal department As String) As Single
        ' Overload that picks the column by index instead of summing every column.
        Return row.GetSplitColumnMinutes(columnIndex, department)
    End Function

    Private Function ResolveFixedRate(ByVal column As clGroups.clColumn, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        ' The fixed rate and the multiplier both come from the award API, given the group column
        ' and the site's customised award.
        Return AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(column, siteCustomisedAward)
    End Function

    Private Function ResolveMultiplier(ByVal column As clGroups.clColumn, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Return AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(column, siteCustomisedAward)
    End Function

    Private Function ComputeLoadedRate(ByVal baseRate As Single, ByVal multiplier As Single, ByVal casLoad As Object, ByVal noCasLoad As Boolean) As Single
        ' Chooses the GetHourlyRateLoadedAndMultiplied overload by the runtime type of casLoad.
        ' Anything that is not an ObsaTo.Core.CasLoad, including Nothing, goes to the
        ' clGroups.clCasLoad overload, and other types throw.
        If TypeOf casLoad Is ObsaTo.Core.CasLoad Then Return _comodMain.GetHourlyRateLoadedAndMultiplied(baseRate, multiplier, DirectCast(casLoad, ObsaTo.Core.CasLoad), noCasLoad)
        Return _comodMain.GetHourlyRateLoadedAndMultiplied(baseRate, multiplier, DirectCast(casLoad, clGroups.clCasLoad), noCasLoad)
    End Function

    Private Function StringToDouble(ByVal text As Object) As Double
        ' CDbl parses with the current culture and throws on text that is not numeric, unlike
        ' ValToDouble, which returns 0.
        Return CDbl(text)
    End Function

    ''' <summary>Whether the staff member's wages are hidden from users who are not administrators.</summary>
    Private Function IsEntryIncluded(ByVal staffEntry As clStaff.Entry) As Boolean
        ' Returns IsHiddenFromNonAdmins as it is, so True means the entry is hidden.
        Return RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(staffEntry)
    End Function

    ''' <summary>Whether the staff member has a minimum of hours to be rostered.</summary>
    Private Function IsEntryRestricted(ByVal staffEntry As clStaff.Entry) As Boolean
        Return RosterRules2.StaffRosterHelpers.HasMinHours(staffEntry)
    End Function

    Private Function GetAdjustments(ByVal row As clSubmitted.clRow, ByVal columnIndex As Integer) As Single
        ' Reads the row's adjustment for one column index.
        Return row.Adjustments(columnIndex)
    End Function

    Private Function GetNameOrAltBaseRate(ByVal column As clGroups.clColumn) As Object
        Return column.NameOrAltBaseRate()
    End Function

    Private Function GetPayGroupAt(ByVal groups As Object, ByVal periodStart As Date) As Object
        ' groups must be a clGroups instance. The pay group found for the date is returned as
        ' Object.
        Return DirectCast(groups, clGroups).GetPayGroupAt(periodStart)
    End Function

    ''' <summary>The time clock page of one staff member (BuildTimeClockSectionDetail).</summary>
    Private Function BuildPayRoster(ByVal Pay As clGroups.clPayGroup, ByVal Staff As clStaff, ByVal Roster As clRoster, ByVal StartDate As Date, ByVal ClockTimes As clClockTimes, ByVal StaffCode As String, ByVal ShowRate As Boolean) As clPrintData.SectionDetail
        ' ShowRate is passed through to BuildTimeClockSectionDetail.
        Return BuildTimeClockSectionDetail(Pay, Staff, Roster, StartDate, ClockTimes, StaffCode, ShowRate)
    End Function

    Private Sub InitialiseColumns2(ByVal submitted As clSubmitted, ByVal payGroup As clGroups.clPayGroup)
        submitted.InitialiseColumns(payGroup)
    End Sub

    ''' <summary>Drops the columns empty in every row, when the site hides empty timesheet columns.</summary>
    Private Sub FinalisePrintData(ByVal printData As clPrintData)
        ' Stripping runs only when the site option HideEmptyTSCols is set. Otherwise printData is
        ' left as built.
        If _comodFiles.LocOpts.Control.HideEmptyTSCols Then printData.StripEmptyColumns()
    End Sub

    ''' <summary>
    ''' The whole-site timesheet section (BuildTimesheetSection) without a form: no payroll code
    ''' column, no payroll-code sort and no pay group forced.
    ''' </summary>
    Private Function BuildPayLine(ByVal PayGroup As clGroups.clPayGroup, ByVal SelectedStaff As clStaff, ByVal PayEndDate As Date, ByVal SupTim As clSubmitted, ByVal SectionTitle As String, ByVal PayGroupName As String, ByVal IncludeTotalsCol As Boolean,
                                  ByVal ShowJobSummary As Boolean, ByVal GroupTotalsForAllRows As Boolean, ByVal SplitCode As String, ByVal IncludeTotalsRow As Boolean, ByVal PrintRates As Boolean, ByVal AddExportPreTaxHoursTotal As Boolean,
                                  ByVal AddExportPreTaxDollarsTotal As Boolean, ByVal AddTotalsByGroup As Boolean, ByVal AddTotalRow As Boolean) As clPrintData.SectionDetail
        ' A new list on every call, so not-found codes are not carried between calls. The form
        ' argument is Nothing.
        Dim uniqueStaff As New List(Of String)
        ' The arguments pass through by position, and several names here differ from the matching
        ' parameter names of the caller. The last four arguments set ShowPayrollCode,
        ' SortByPayrollCode and ForcePayGroup to False, with uniqueStaff in between.
        Return BuildTimesheetSection(Nothing, PayGroup, SelectedStaff, PayEndDate, SupTim, SectionTitle, PayGroupName, IncludeTotalsCol, ShowJobSummary, GroupTotalsForAllRows, SplitCode, IncludeTotalsRow, PrintRates, AddExportPreTaxHoursTotal, AddExportPreTaxDollarsTotal, AddTotalsByGroup, AddTotalRow, False, False, uniqueStaff, False)
    End Function

    ''' <summary>One staff member's timesheet row (FormatTimesheetPrintSection).</summary>
    Private Function GetTimesheetRowDetail(ByVal payGroup As clGroups.clPayGroup, ByVal staff As clStaff, ByVal rateDate As Date, ByVal submitted As clSubmitted, ByVal rowIndex As Integer, ByRef totalHours As Single, ByVal isNormalRoster As Boolean, ByVal staffGroup As clGroups.clGroup,
                                           ByVal includeFinancials As Boolean, ByVal surnameFirst As Boolean, ByVal allowedToViewFinancials As Boolean, ByVal showPayrollCode As Boolean, ByVal forcePayGroup As Boolean) As clPrintData.RowDetail
        ' totalHours is passed ByRef, so the running total that FormatTimesheetPrintSection
        ' updates reaches the caller.
        Return FormatTimesheetPrintSection(payGroup, staff, rateDate, submitted, rowIndex, totalHours, isNormalRoster, staffGroup, includeFinancials, surnameFirst, allowedToViewFinancials, showPayrollCode, forcePayGroup)
    End Function

    ''' <summary>
    ''' A timesheet row built from the row's element (convert_Timesheet_element_to_printable), for
    ''' the department timesheet section.
    ''' </summary>
    Private Function BuildTimesheetRow(ByVal Department As clGroups.clPayGroup, ByVal Staff As clStaff, ByVal Thedate As Date, ByVal CorresspondingTimesheet As clSubmitted, ByVal Index As Integer, ByRef RunningTotalWorkedHours As Single,
                                       ByVal ShowStaffCode As Boolean, ByVal Award As clGroups.clGroup, ByVal UseCasualLoadOnTS As Boolean, ByVal DepartmentForDeptTS As String, ByVal ShowGrossWages As Boolean, ByVal DisplayExclusiveFromHoursPaid As Boolean,
                                       ByVal ShowDoubleHoursInRosterGroup As Boolean, ByVal DimSundaysTimesheets As Boolean, ByVal DimPublicHolTimesheets As Boolean, ByVal DimAnnualLeaveTimesheets As Boolean, ByRef TotalWorkedHoursForRow As Single,
                                       ByRef ColumnTotals() As Single, ByRef HoursPaidTotals As Single, ByRef IncludingLeaveTotals As Single, ByVal ShowTimesheet As Boolean) As clPrintData.RowDetail
        ' All ByRef totals, including the ColumnTotals array, are passed through, so updates made
        ' by convert_Timesheet_element_to_printable build up in the caller's variables.
        Return convert_Timesheet_element_to_printable(Department, Staff, Thedate, CorresspondingTimesheet, Index, RunningTotalWorkedHours, ShowStaffCode, Award, UseCasualLoadOnTS, DepartmentForDeptTS, ShowGrossWages, DisplayExclusiveFromHoursPaid,
                                                      ShowDoubleHoursInRosterGroup, DimSundaysTimesheets, DimPublicHolTimesheets, DimAnnualLeaveTimesheets, TotalWorkedHoursForRow, ColumnTotals, HoursPaidTotals, IncludingLeaveTotals, ShowTimesheet)
    End Function

    Private Function WasTerminatedBefore(ByVal staffEntry As clStaff.Entry, ByVal beforeDate As Date) As Boolean
        ' The cut-off date is passed to the staff entry's own WasTerminatedBefore.
        Return staffEntry.WasTerminatedBefore(beforeDate)
    End Function
End Module
End Namespace

' Builds printable staff availability report data and supplies site-name and roster-file lists for
' roster printing. PrintAvailabilityReport clones the shared availability list and filters each
' entry by archive state, a staff-code list and a location scope. Each kept entry becomes one row,
' or two for a fortnightly cycle, under a weekday heading row. Two small formatters turn an
' availability type and its time span into the cell text. The site helpers fill the public
' SiteNames list, placing the main site first when it qualifies, and PickRosterFiles appends
' roster file dates to a list the caller supplies.
Option Explicit On

Imports WelroDex
Imports WelroDex.Cloud.Session
Imports WelroDex.MessageBox
Imports App
Imports RosterRules2

Namespace RosterPrinting2
Partial Module RosterPrintHelper

    Private ClonedStaff As clStaff = New clStaff
    ''' <summary>
    ''' Filled by RefreshSiteNames, which replaces the whole list with a new one rather than
    ''' updating it in place, so a reference taken earlier keeps the old names.
    ''' </summary>
    Public SiteNames As List(Of String) = New List(Of String)
    Private LoadedRoster As clRoster
    Private GroupDate As DateTime
    Private IsRosterLoaded As Boolean
    Private IsSiteLoaded As Boolean
    Private CurrentSite As clGarviDexSettings.clSite
    Private SelectedSiteName As String
    Private ColumnFilter As List(Of String)
    Private _rosterType As enumRosterType
    Private ReportTitle As String = ""
    Private ReportYear As Integer
    Private IsPrintPending As Boolean
    Private IsSaveRequired As Boolean
    Private IsLoading As Boolean
    Private SelectedIndex As Integer
    Private SubmittedRoster As clSubmitted
    Private RosterListView As ListView
    Private IncludeUnassigned As Boolean
    Private IncludeInactive As Boolean
    Private IsDirty As Boolean
    Private CurrentDeptName As String
    Private RosterFileNames As List(Of String)
    Private BoolFlagText As String
    Private RosterStartDate As DateTime
    Private CurrentRosterType As enumRosterType
    Private ExportFileName As String = ""
    Private PageNumber As Integer
    Private PreviousRoster As clRoster

    ''' <summary>
    ''' Returns True and sets Out to a one-section printout when at least one availability entry
    ''' passes the filters; otherwise it shows a message over CopyToForm and returns False with Out
    ''' left untouched. InList holds the staff codes to include, and an empty or missing
    ''' LocationList means no location filter.
    ''' </summary>
    Public Function PrintAvailabilityReport(ByVal CopyToForm As Form, ByRef Out As clPrintData, ByVal InList As List(Of String), ByVal FixedCycle As Boolean, ByVal ShowArchived As Boolean, ByVal TruStaff As clStaff, Optional ByVal Title As String = "", Optional LocationList As List(Of String) = Nothing) As Boolean
        If LocationList Is Nothing Then
            LocationList = New List(Of String)
        End If

        Dim LocationListStr As String = ""

        ' Joins the locations for the title, adding the separator before every item but the first,
        ' so locations A and B give "A, B".
        For X = 0 To LocationList.Count - 1
            If LocationListStr <> "" Then
                LocationListStr &= ", "
            End If

            LocationListStr &= LocationList(X)
        Next

        Dim Printout As New clPrintData
        Dim Section As clPrintData.SectionDetail
        Dim Row As clPrintData.RowDetail

        ' The location suffix in brackets is added only when at least one location was given.
        Section = New clPrintData.SectionDetail("Availability Report" & If(Title <> "", ": " & Title & " ", "") & " Last Updated On: " & Format(Now, "ddd dd MMM yy hh:mm:ss tt") & If(LocationListStr <> "", " (" & LocationListStr & ")", ""), 12, 28, 100, False)

        Dim AddedHeadings As Boolean
        AddedHeadings = False

        Dim DayOfWeekHeading As clPrintData.HeadingRowDetail

        DayOfWeekHeading = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

        ' The first three heading columns sit over the name, start date and end date cells of each
        ' staff row, and over the blank, Week 2 and blank cells of the second row; the next seven
        ' are the weekdays.
        DayOfWeekHeading.Cells.AddText(" ", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.Right, clPrintData.enumBorders.NotSet, False, Nothing)
        DayOfWeekHeading.Cells.AddText("Period", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.Right, clPrintData.enumBorders.NotSet, False, Nothing)
        DayOfWeekHeading.Cells.AddText("Day", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.Right, clPrintData.enumBorders.NotSet, False, Nothing)

        For X = 0 To 6
            DayOfWeekHeading.Cells.AddText(GetWeekdayNameFromGarviDexDayIndex(X, True) & " ", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.Right, clPrintData.enumBorders.NotSet, False, Nothing)
        Next

        Section.HeadingRows.Add(DayOfWeekHeading)

        ' Sorting a clone leaves the shared availability list in its own order.
        Dim AvailList As clAvailability = Clone(Avail)

        If FixedCycle Then
            AvailList.Sort(AddressOf CompareStartDateAscending)
        Else
            AvailList.Sort(AddressOf CompareStartDateDescending)
        End If

        Dim TimeNow As DateTime = Now

        ' The loop runs from the last index down, so rows come out in the reverse of the sort:
        ' with FixedCycle the latest start date prints first, otherwise the earliest does.
        For X = AvailList.Count - 1 To 0 Step -1
            With AvailList(X)
                ' Entries whose end date is at or before the moment taken just above are skipped
                ' unless ShowArchived is set.
                If ShowArchived OrElse (Not ShowArchived AndAlso .EndDate > TimeNow) Then
                    If InList.Contains(.StaffCode) AndAlso LocationBotInScope(modSession.Username, .StaffCode, LocationList) Then
                        'Staff rows
                        Row = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                        ' Row2 is built for every entry but added to the section only for
                        ' fortnightly cycles.
                        Dim Row2 As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)


                        Row.Cells.AddText(StaffName(TruStaff, False, LocOpts.ShowSurnameLast, .StaffCode, False, False, "", False), enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        Row.Cells.AddText(Format(.StartDate, "ddd dd MMM yy"), enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        Row.Cells.AddText(Format(.EndDate.Date, "ddd dd MMM yy"), enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        Row2.Cells.AddText("", enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        Row2.Cells.AddText("Week 2", enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        Row2.Cells.AddText("", enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)

                        'Check the total length of availability since a start date to determine
                        'whether Week 1 / Week 2 analysis needs to take place.

                        If CInt(DateDiff(DateInterval.Day, .StartDate, .EndDate)) < If(.FortnightlyCycle, 12, 5) Then
                            ' Short ranges (under 12 days fortnightly, under 5 weekly) fill only
                            ' the days the range covers: clvr starts at StartDate and moves one
                            ' day per matching heading column. For example, a Wednesday start with
                            ' EndDate equal to StartDate never advances, so only the Wednesday
                            ' column gets text and the other six are blank.
                            Dim clvr As DateTime = .StartDate

                            For Y = 0 To 6
                                If clvr.ToString("dddd") = GetWeekdayNameFromGarviDexDayIndex(Y, True) Then
                                    ' Maps heading column Y to a stored day by offsetting with the
                                    ' starting weekday index and wrapping at the cycle length,
                                    ' e.g. index 2 and Y = 6 give (2 + 6) Mod 7 = 1 weekly, or 8
                                    ' fortnightly.
                                    Dim int210 As Integer = (GarviDex.StartingWeekDayIndex + Y) Mod If(.FortnightlyCycle, 14, 7)

                                    ' The date advances only while it is on or before EndDate and
                                    ' the range spans more than zero days; once it stops, later
                                    ' columns no longer match its weekday and get empty cells.
                                    If clvr <= .EndDate AndAlso .EndDate <> .StartDate Then
                                        clvr = clvr.AddDays(1)
                                    End If

                                    Dim ttlstr As String = GetAvailabilityTypeText(.rawDays(int210).AvailabilityType)
                                    ttlstr += ConvertAvailabilityDayToString(.rawDays(int210))

                                    Row.Cells.AddText(ttlstr, enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                                Else
                                    Row.Cells.AddText("", enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                                End If
                            Next

                            If .FortnightlyCycle Then
                                ' The second week carries on from wherever clvr stopped in the
                                ' first loop, so only columns whose weekday still matches get
                                ' text.
                                For Y = 7 To 13
                                    If clvr.ToString("dddd") = GetWeekdayNameFromGarviDexDayIndex(Y, True) Then
                                        ' This branch runs only for fortnightly cycles, so the
                                        ' wrap is always at 14.
                                        Dim int111 As Integer = (GarviDex.StartingWeekDayIndex + Y) Mod If(.FortnightlyCycle, 14, 7)

                                        If clvr <= .EndDate AndAlso .EndDate <> .StartDate Then
                                            clvr = clvr.AddDays(1)
                                        End If

                                        Dim ttlstr As String = GetAvailabilityTypeText(.rawDays(int111).AvailabilityType)
                                        ttlstr += ConvertAvailabilityDayToString(.rawDays(int111))

                                        Row2.Cells.AddText(ttlstr, enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                                    Else
                                        Row2.Cells.AddText("", enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                                    End If
                                Next
                            End If
                        Else
                            Dim WeekdayCrnt As clAvailability.clDay
                            Dim int99 As Integer
                            Dim ttlstr As String

                            ' Longer ranges print every stored day by position with no
                            ' starting-weekday offset: indexes 0 to 6 on the first row and 7 to 13
                            ' on the second.
                            For Y = 0 To 6
                                int99 = Y
                                WeekdayCrnt = .rawDays(int99)

                                ttlstr = GetAvailabilityTypeText(WeekdayCrnt.AvailabilityType)
                                ttlstr += ConvertAvailabilityDayToString(WeekdayCrnt)

                                Row.Cells.AddText(ttlstr, enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                            Next

                            If .FortnightlyCycle Then
                                For Y = 7 To 13
                                    int99 = Y
                                    WeekdayCrnt = .rawDays(int99)

                                    ttlstr = GetAvailabilityTypeText(WeekdayCrnt.AvailabilityType)
                                    ttlstr += ConvertAvailabilityDayToString(WeekdayCrnt)

                                    Row2.Cells.AddText(ttlstr, enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                                Next
                            End If
                        End If

                        ' Adding both rows here keeps each Week 2 row directly after its staff
                        ' row.
                        Section.Rows.Add(Row)

                        If .FortnightlyCycle Then
                            Section.Rows.Add(Row2)
                        End If

                        AddedHeadings = True
                    End If
                End If
            End With
        Next

        ' Despite its name, the flag is set once any staff row has been added; the headings are
        ' always present.
        If Not AddedHeadings Then
            modMessageBox.Show(CopyToForm, "No items returned.  Check dates specified and try again.")
            Return False
        Else
            ' Column 0, the staff names, is styled bold and left-aligned only after all rows have
            ' been added.
            Section.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 12, FontStyle.Bold, clPrintData.enumBorders.NotSet)

            Printout.Sections.Add(Section)
            Dim Margins As New clMargins

            Margins.Bottom = 5
            Margins.Top = 5
            Margins.Left = 15
            Margins.Right = 15

            Out = Printout

            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True when no locations are given, or when any department returned for the staff
    ''' member appears in LocationList; the department lookup runs even when there is no filter.
    ''' </summary>
    Private Function LocationBotInScope(ByVal CurrentUser As String, ByVal StaffCode As String, ByVal LocationList As List(Of String)) As Boolean
        Dim StaffLoc As List(Of String) = StaffRosterHelpers.GetStaffDepartments(CurrentUser, StaffCode)

        If LocationList.Count = 0 Then
            Return True
        Else
            For Each L In StaffLoc
                If LocationList.Contains(L) Then
                    Return True
                End If
            Next

            Return False
        End If
    End Function

    ''' <summary>
    ''' Gives the time part of a day's cell: nothing for any-time and not-at-all, the start time
    ''' alone for before and after, and start to end otherwise. Each result begins with a space so
    ''' it follows the label from GetAvailabilityTypeText.
    ''' </summary>
    Private Function ConvertAvailabilityDayToString(ByVal AvailDay As clAvailability.clDay) As String
        Dim Out As String

        Select Case AvailDay.AvailabilityType
            Case enmAvailTypes.ANY_TIME, enmAvailTypes.NOT_AT_ALL
                Out = ""
            Case enmAvailTypes.BEFORE
                Out = " " & AvailDay.Span.StartTime.ToString(True, True)
            Case enmAvailTypes.AFTER
                Out = " " & AvailDay.Span.StartTime.ToString(True, True)
            Case Else
                Out = " " & AvailDay.Span.StartTime.ToString(True, True) & " - " & AvailDay.Span.EndTime.ToString(True, True)
        End Select

        Return Out
    End Function

    ''' <summary>
    ''' Returns the label that begins each day cell; a value outside the five listed leaves Out as
    ''' Nothing, which the caller's += treats as an empty string.
    ''' </summary>
    Private Function GetAvailabilityTypeText(ByVal AvailabilityPeriod As enmAvailTypes) As String
        Dim Out As String

        Select Case AvailabilityPeriod
            Case enmAvailTypes.AFTER
                Out = " All day on or after: "
            Case enmAvailTypes.ANY_TIME
                Out = " All day "
            Case enmAvailTypes.BEFORE
                Out = " All day on or before: "
            Case enmAvailTypes.BETWEEN
                Out = " All day between: "
            Case enmAvailTypes.NOT_AT_ALL
                Out = " Not at all "
        End Select

        Return Out
    End Function

    ''' <summary>
    ''' Uses the full name when FindStaffMember finds the code, otherwise a label with the code
    ''' itself; ChrW(160) is a non-breaking space that keeps the label and the code on one line.
    ''' </summary>
    Public Function BuildStaffNameLabel(ByVal Source As clStaff, ByVal StaffCode As String) As String
        Dim Out As String
        Dim staffIndex As Integer = FindStaffMember(Source, StaffCode)

        If staffIndex = -1 Then
            Out = "Staff Code:" & ChrW(160) & StaffCode
        Else
            ' The name-order argument is the negation of ShowSurnameLast.
            Out = Source(staffIndex).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True)
        End If

        Return Out
    End Function

    Public Sub RefreshSiteNames()
        SiteNames = GetAccessibleSiteNames(Nothing)
    End Sub

    ''' <summary>
    ''' Lists each site that is not a payroll bureau and is available, then inserts the main site at
    ''' the front if it passes the same two tests. ParentForm is passed to the bureau check and may
    ''' be Nothing, as RefreshSiteNames passes.
    ''' </summary>
    Public Function GetAccessibleSiteNames(ByVal ParentForm As Form) As List(Of String)
        Dim Out As New List(Of String)

        If Access.Sites.Count > 0 Then
            For X = 0 To Access.Sites.Count - 1
                If Not CheckStoreIsPayrollBureau(ParentForm, Access.Sites(X).Name, RosterHelpers.DefaultSiteName, False, False) AndAlso Access.SiteIsAvailable(Access.Sites(X).Username) Then
                    Out.Add(Access.Sites(X).Name)
                End If
            Next
        End If

        If Not CheckStoreIsPayrollBureau(ParentForm, Access.MainSiteName, RosterHelpers.DefaultSiteName, True, True) AndAlso Access.MainSiteIsAvailable() Then
            Out.Insert(0, Access.MainSiteName)
        End If

        Return Out
    End Function

    ''' <summary>
    ''' Appends roster file dates to Files, which must already exist and is not cleared first; it
    ''' returns False and leaves Files alone when no dates come back.
    ''' </summary>
    Public Function PickRosterFiles(ByVal ParentForm As Form, ByRef Files As List(Of String)) As Boolean
        Dim ReturnedFiles As List(Of String) = Nothing
        Dim Dates As List(Of String)

        Dates = GetRosterFileDates(ParentForm, DateTime.MinValue, False, False, False, True, modSession.enumStatus.All, True, False, ReturnedFiles)

        If Dates.Count = 0 Then
            Return False
        End If

        For Each Item As String In Dates
            Files.Add(Item)
        Next

        Return True
    End Function

End Module
End Namespace

' Builds a clock-on report, broken down by department and role, from a site's clock times for the
' selected period. GetDataFromClockTimes works in two passes. The first pass pairs each staff
' member's clock-ons with the clock-offs that follow them and files the resulting splits in a
' sorted list keyed by staff, date, department and role. The second pass walks that list in key
' order, resolves each staff name and hands every split to AddLeaveRow as one row. The form's
' period pickers, staff and site selectors and name-order option supply the inputs.
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster

Namespace WelroDex
Partial Public Class frmRGClockOnDeptandRole
    Inherits WelroDex.frmRGBaseReport

    ''' <summary>
    ''' Pulls the clock times for the selected period and adds a row for each clocked shift by department and role
    ''' </summary>
    ''' <param name="SiteCode">Site Identifier</param>
    ''' <param name="ThisSiteInfo">Object which contains all of the Site/Business Details and code to manipulate the Site/Business Details</param>
    ''' <remarks></remarks>
    Public Overridable Sub GetDataFromClockTimes(ByVal SiteCode As String, ByVal ThisSiteInfo As clsSiteFiles)

        ' Maps a site code to the staff IDs picked in the staff selector; an empty list means
        ' every staff member is reported.
        Dim StaffAndWeekKeys As SortedList(Of String, List(Of String)) 'the selected staff for each site
        ' Keys are built as staff~dd/MM/yyyy~department~role, so splits sharing all four values
        ' land in one list; the second pass splits the key on "~" to recover the staff ID and
        ' date.
        Dim MasterRosterKeys As SortedList(Of String, List(Of Split)) 'staff~date~department~role, list of splits
        Dim PrintSubSeperate As Boolean 'this is a flag to print the sub sites seperately
        Dim SiteName As String

        StaffAndWeekKeys = Me.SRStaffSel.SelectedStaff
        ' With no site code the report gets nothing, and no clock times are read.
        If String.IsNullOrEmpty(SiteCode) Then Exit Sub
        MasterRosterKeys = New SortedList(Of String, List(Of Split))

        Dim PeriodClockTimes As List(Of ClockTimes) = ThisSiteInfo.Site_ListOfClockTimes(Me.SrPeriodSel.dtpStart.Value, Me.SrPeriodSel.dtpEnd.Value)
        ' Sub-sites are treated separately when both the form checkbox and the site option are
        ' set, or always when this location is the bureau of a centralised payroll; only then are
        ' the clock times remapped for dummy sites.
        PrintSubSeperate = Me.SRSites.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then PrintSubSeperate = True
        If PrintSubSeperate Then PeriodClockTimes = ThisSiteInfo.AdjustForDummysites_FromCentralised(PeriodClockTimes)
        ThisSiteInfo.Site_Stafflist()

        'first add in the clock timesheets
        For Each Timesheet As ClockTimes In PeriodClockTimes
            Dim ThisDate As DateTime
            Dim LastDay As Integer = Timesheet.Days.Count - 1
            Dim DayIndex As Integer
            For DayIndex = 0 To LastDay
                ' Each timesheet covers Days.Count consecutive days from its StartDate, so day
                ' index 3 is StartDate plus three days.
                ThisDate = Timesheet.StartDate.AddDays(DayIndex)
                ' The upper bound is the day after the period's end, so for a period ending on day
                ' 10 an entry dated day 11 still passes.
                If ThisDate >= Me.SrPeriodSel.dtpStart.Value.Date AndAlso ThisDate <= Me.SrPeriodSel.dtpEnd.Value.Date.AddDays(1) Then
                    For Each ClkEntry As ClockTimes.Entry In Timesheet.Days(ThisDate).Entries
                        Dim ClkIndex As Integer
                        Dim StartTimes As List(Of ClockTimes.ClockTime)
                        Dim EndTimes As List(Of ClockTimes.ClockTime)
                        Dim ThisCLK As ClockTimes.ClockTime
                        Dim NextCLK As ClockTimes.ClockTime
                        Dim StaffID As String
                        Dim StaffRecord As StaffListItem
                        Dim StaffNameString As String
                        Dim StaffDateKey As String
                        Dim SplitKey As String
                        Dim DefaultDepartment As String
                        Dim ThisStartRoster As ClockTimes.ClockTime
                        Dim ClockEndtime As ClockTimes.ClockTime
                        Dim TxtDepartment As String
                        Dim ThisRole As String
                        Dim ThisRoster As Split
                        Dim Minutes As Integer

                        ClkIndex = 0
                        StartTimes = New List(Of ClockTimes.ClockTime)
                        EndTimes = New List(Of ClockTimes.ClockTime)
                        'pair each clock on with the clock off that follows it
                        While ClkIndex <= ClkEntry.Times.Count - 1
                            ThisCLK = ClkEntry.Times(ClkIndex) 'get the clock object
                            NextCLK = Nothing
                            ' A clock-off with no clock-on before it becomes a pair with an empty
                            ' start.
                            If Not ThisCLK.IsClockIn Then
                                StartTimes.Add(Nothing)
                                EndTimes.Add(ThisCLK)
                            Else
                                StartTimes.Add(ThisCLK)
                                EndTimes.Add(NextCLK)
                                ' A clock-on consumes the next time only if it is a clock-off; two
                                ' clock-ons in a row leave the first with an empty end, and the
                                ' second opens its own pair on the next pass.
                                If ClkIndex + 1 <= ClkEntry.Times.Count - 1 Then
                                    NextCLK = ClkEntry.Times(ClkIndex + 1)
                                    If Not NextCLK.IsClockIn Then
                                        ClkIndex = ClkIndex + 1
                                        EndTimes(EndTimes.Count - 1) = NextCLK
                                    End If
                                End If
                            End If
                            ClkIndex = ClkIndex + 1
                        End While
                        ' StartTimes and EndTimes always grow together and stay index-aligned; an
                        ' entry with no times yields no pairs and is skipped.
                        If StartTimes.Count <= 0 OrElse EndTimes.Count <= 0 Then Continue For

                        StaffID = ClkEntry.StaffId
                        StaffRecord = ThisSiteInfo.StaffRecord(StaffID)
                        ' When department restriction is on and not every department is
                        ' accessible, staff outside the allowed departments are dropped entirely.
                        If ThisSiteInfo.RestrictDepartments Then
                            If Not ThisSiteInfo.AllDepartmentsAccessible Then
                                If Not ThisSiteInfo.EmployeeInAllowedDepts(StaffRecord) Then Continue For
                            End If
                        End If
                        WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(ThisSiteInfo.SiteCode, StaffRecord, Me.rdSurnameFirstName.Checked, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)
                        WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(ThisSiteInfo.Site_Stafflist(), StaffID, True)
                        ' Fallback department for pairs whose clock record supplies none.
                        DefaultDepartment = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDefaultDepartment(StaffRecord, ThisSiteInfo.SiteCode, _comodFiles.GarviDex)

                        For ClkIndex = 0 To StartTimes.Count - 1
                            ThisStartRoster = StartTimes(ClkIndex)
                            ClockEndtime = EndTimes(ClkIndex)
                            TxtDepartment = ""
                            ThisRole = ""
                            ThisRoster = New Split
                            If TxtDepartment = "" Then TxtDepartment = DefaultDepartment
                            ' A full pair takes its department and role from the clock-on record
                            ' and gets both a start and an end time.
                            If ThisStartRoster IsNot Nothing AndAlso ClockEndtime IsNot Nothing Then
                                TxtDepartment = ThisStartRoster.Department
                                ThisRole = ThisStartRoster.ClockedIntoRole
                                Minutes = DateDiff(DateInterval.Minute, ThisStartRoster.Time, ClockEndtime.Time)
                                ThisRoster.Department = TxtDepartment
                                ThisRoster.Role = ThisRole
                                ThisRoster.StartTime = ThisStartRoster.Time
                                ThisRoster.EndTime = ClockEndtime.Time
                            ElseIf ClockEndtime IsNot Nothing Then
                                'clocked off without a clock on
                                ThisRoster.Department = ClockEndtime.Department
                                ' A lone clock-off takes the split's department and role from the
                                ' clock-off, but TxtDepartment and ThisRole keep the default
                                ' department and an empty role, so the grouping key can differ
                                ' from the split's own department.
                                ThisRoster.Role = ClockEndtime.ClockedIntoRole
                                ThisRoster.EndTime = ClockEndtime.Time
                            Else
                                'clocked on without a clock off
                                ThisRoster.Department = TxtDepartment
                                ' A lone clock-on gets the default department, an empty role and
                                ' only a start time.
                                ThisRoster.Role = ThisRole
                                ThisRoster.StartTime = ThisStartRoster.Time
                            End If
                            ' Covers a clock-on whose department is empty: the key falls back to
                            ' the default department, and the next line gives the split the same
                            ' fallback.
                            If TxtDepartment = "" Then TxtDepartment = DefaultDepartment
                            If ThisRoster.Department = "" Then ThisRoster.Department = TxtDepartment

                            StaffNameString = ""
                            StaffNameString = StaffID
                            ' With no staff selection everyone passes; otherwise the staff ID must
                            ' be listed under this site code.
                            If StaffAndWeekKeys.Count = 0 OrElse (StaffAndWeekKeys.ContainsKey(SiteCode) AndAlso StaffAndWeekKeys(SiteCode).Contains(StaffID)) Then
                                ' The date is formatted with the current culture, so "/" becomes
                                ' that culture's date separator; the second pass parses it back
                                ' with the same culture.
                                StaffDateKey = StaffNameString & "~" & ThisDate.ToString("dd/MM/yyyy")
                                SplitKey = StaffDateKey & "~" & TxtDepartment & "~" & ThisRole
                                ' Repeated shifts for the same staff, day, department and role are
                                ' appended to one list instead of replacing each other.
                                If Not MasterRosterKeys.ContainsKey(SplitKey) Then
                                    MasterRosterKeys.Add(SplitKey, New List(Of Split))
                                End If
                                MasterRosterKeys(SplitKey).Add(ThisRoster)
                            End If
                        Next
                    Next
                End If
            Next
        Next

        'use the collected splits to add the rows
        Dim StaffKey As String  'staff id, date, department, role
        Dim ItemIndex As Integer
        Dim LastItem As Integer
        Dim ThisStaffID As String
        Dim ThisDateText As String
        Dim ThisRosterStaffRecord As StaffListItem
        Dim StaffName As String
        Dim ThisStaffIndex As Integer
        SiteName = ThisSiteInfo.SiteName
        ' SortedList orders keys as text, so rows come out by staff ID and then by date text with
        ' the day digits first; a date starting 02 sorts before one starting 15, whatever the
        ' month.
        LastItem = MasterRosterKeys.Count - 1
        For ItemIndex = 0 To LastItem
            StaffKey = MasterRosterKeys.Keys(ItemIndex)
            ThisStaffID = StaffKey.Split("~"c)(0)
            ThisDateText = StaffKey.Split("~"c)(1)
            ThisRosterStaffRecord = Nothing
            ' A staff ID missing from the site list leaves the record as Nothing, which is still
            ' passed to FullName.
            ThisStaffIndex = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(ThisSiteInfo.Site_Stafflist(), ThisStaffID, True)
            If ThisStaffIndex >= 0 Then
                ThisRosterStaffRecord = ThisSiteInfo.Site_Stafflist().Items(ThisStaffIndex)
            End If
            StaffName = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteCode, ThisRosterStaffRecord, Me.rdSurnameFirstName.Checked, False, False, False, False, False, False, False)
            For Each thissplit As Split In MasterRosterKeys.Values(ItemIndex)
                Dim Total As Integer
                Dim StartTime As String
                Dim EndTime As String
                Dim SplitRole As String
                Dim DeptName As String
                DeptName = thissplit.Department
                SplitRole = thissplit.Role
                StartTime = ""
                ' Hour and minute are joined without a separator or padding: 14:30 gives "1430",
                ' 09:05 gives "95" and midnight gives "00".
                StartTime = thissplit.StartTime.Hour.ToString("")
                StartTime = StartTime & "" & thissplit.StartTime.Minute.ToString("")
                EndTime = thissplit.EndTime.Hour.ToString("")
                EndTime = EndTime & "" & thissplit.EndTime.Minute.ToString("")
                Total = 0
                ' Minutes are counted only when neither time lies on the DateTime.MinValue date; a
                ' start of 22:00 and an end of 06:00 the next day gives 480, while a half pair
                ' totals 0.
                If thissplit.StartTime.Date <> DateTime.MinValue AndAlso thissplit.EndTime.Date <> DateTime.MinValue Then
                    Total = DateDiff(DateInterval.Minute, thissplit.StartTime, thissplit.EndTime)
                Else
                    Total = 0
                End If
                ' Each split becomes one report row, with the key's date text parsed back using
                ' the same pattern and culture that produced it.
                AddLeaveRow(SiteCode, ThisStaffID, StaffName, SiteName, DeptName, Date.ParseExact(ThisDateText, "dd/MM/yyyy", System.Globalization.CultureInfo.CurrentCulture), StartTime, EndTime, SplitRole, Total)
            Next
        Next
    End Sub

End Class
End Namespace

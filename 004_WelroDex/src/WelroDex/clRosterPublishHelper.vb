' Compares a previously published roster with a newly published one and records, per staff code
' and shift date, the original and new splits wherever they differ, in ChangedShifts. The
' constructor keeps both rosters and flags and builds StaffByDepartment from the staff list for
' departments in the filter. HasChangedShifts, or HasChangedShifts_Old, then collates each roster
' through CollateShiftsbyStaffcode, fills OldNewSplits entries and drops dates where
' SplitsDifferent finds no difference. SendDiff walks ChangedShifts, so it gives results only
' after one of those calls. GetNewChangedShiftsbySite uses none of this state and reads stored
' change rows from the SportalShiftChangesJSON table.
Imports System.Collections.Generic
Imports ObsaTo


Namespace WelroDex
Public Class clRosterPublishHelper
    Public SiteCode As String

    ''' <summary>
    ''' Keyed by staff code, then shift date. Each value holds the original and new splits for that
    ''' day. The HasChangedShifts methods clear and rebuild it, and HasChangedShifts keeps only
    ''' entries whose splits differ.
    ''' </summary>
    Public ChangedShifts As New SortedList(Of String, SortedList(Of DateTime, OldNewSplits)) '(Staffcode)(datestart)(newsplits)
    ''' <summary>
    ''' Maps a department code to staff codes. The constructor fills it only when departments are
    ''' used, and only for departments in DepartmentFilter, so CKStaff can never match a department
    ''' outside the filter.
    ''' </summary>
    Public StaffByDepartment As New SortedList(Of String, List(Of String))
    'these can be private
    Private PreviousPublishedRoster As Core.Roster
    Private PublishedRoster As Core.Roster
    ''' <summary>
    ''' When set and the previous roster exists but is unpublished, HasChangedShifts leaves every
    ''' OrigSplits empty, so all new splits count as changes.
    ''' </summary>
    Private TreatFirstPubasPubchange As Boolean
    Private UsesDepartments As Boolean = False
    Private DepartmentFilter As New List(Of String)
    ''' <summary>
    ''' Read only by HasChangedShifts, where it lets the whole DepartmentFilter count as original
    ''' departments for an unpublished previous roster.
    ''' </summary>
    Private UsesLeaveTemplate As Boolean = False
    ''' <summary>
    ''' Leaves both rosters Nothing and all flags False. HasChangedShifts then finds nothing and
    ''' returns False.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Returns outer key = staffcode column, middle key = the StaffCode argument, inner key = shift
    ''' date, giving one OldNewSplits per day. Leave and paid-leave rows and rows whose JSON cannot
    ''' be read are skipped.
    ''' </summary>
    Public Function GetNewChangedShiftsbySite(StaffCode As String, SiteCode As String, StartingFrom As Date) As SortedList(Of String, SortedList(Of String, SortedList(Of DateTime, OldNewSplits)))
        'Returns a list changes in shifts which are changes since the last publication
        'Removes all leave shifts
        Dim rtn As New SortedList(Of String, SortedList(Of String, SortedList(Of DateTime, OldNewSplits)))

        Dim Utils As New Utils


        ' Only roster rows ('R') for the given staff and site are read. Both values pass through
        ' Utils.Squote before being joined into the SQL text. The ModifiedDate descending order
        ' makes the newest row for each day come first.
        Dim ds = modSportal.Get_SportalTable("select staffcode, rosterstart,  ShiftInfo,StartDate,RowDescription,LeaveShift, payLeaveShift from SportalShiftChangesJSON where RosterOrStaff='R'" & _
                                             " and StaffCode = " & Utils.Squote(StaffCode) & " and SiteCode = " & Utils.Squote(SiteCode) & "" &
                                             " order by staffcode, startdate, ModifiedDate desc")

        ' A missing table or no rows returns the empty map.
        If ds Is Nothing OrElse ds.Rows.Count = 0 Then
        Else

            For Each rw In ds.Rows

                Dim sc As String = rw("staffcode")
                Dim rosterstart As Date = rw("rosterstart")
                ' Entries are keyed on the shift day's date, so each day of a roster keeps its own
                ' entry.
                Dim shiftOnlyDate As DateTime = rw("StartDate")
                shiftOnlyDate = shiftOnlyDate.Date
                Dim rowJson As String = rw("ShiftInfo")
                ' Rows with either Y/N flag set are excluded below, which is how leave shifts are
                ' removed.
                Dim leaveshift = modSportal_SharedClasses.YNToBool(rw("LeaveShift"))
                Dim payLv = modSportal_SharedClasses.YNToBool(rw("payLeaveShift"))
                Dim ccs As OldNewSplits = Nothing

                ' A ShiftInfo value that fails to deserialise becomes Nothing, so only that row is
                ' skipped and the rest of the read continues.
                Try
                    ccs = Core.JSONDeserialise(rowJson, GetType(OldNewSplits))
                Catch ex As Exception
                    ccs = Nothing
                End Try

                If leaveshift = False AndAlso payLv = False AndAlso ccs IsNot Nothing Then
                    If Not rtn.ContainsKey(sc) Then
                        rtn.Add(sc, New SortedList(Of String, SortedList(Of DateTime, OldNewSplits)))
                    End If

                    If Not rtn(sc).ContainsKey(StaffCode) Then
                        rtn(sc).Add(StaffCode, New SortedList(Of DateTime, OldNewSplits))
                    End If

                    ' Rows come newest first, so the first row for a day is kept.
                    If Not rtn(sc)(StaffCode).ContainsKey(shiftOnlyDate) Then
                        rtn(sc)(StaffCode).Add(shiftOnlyDate, ccs)
                    End If
                End If


            Next
        End If

        Return rtn
    End Function


    ''' <summary>
    ''' Builds StaffByDepartment when departments are used. With UsesDepartments True,
    ''' DepartmentFilter must not be Nothing, because HasChangedShifts calls Contains on it outside
    ''' any Try.
    ''' </summary>
    Public Sub New(ByVal SiteCode As String, ByVal StaffList As Core.StaffList, UsesDepartments As Boolean, PreviousPublishedRoster As Core.Roster,
        PublishedRoster As Core.Roster, TreatFirstPubasPubchange As Boolean, DepartmentFilter As List(Of String), Optional UseLeaveTemplate As Boolean = False)
        Me.PreviousPublishedRoster = _comodMain.BridatoAPIClone(Of Core.Roster)(PreviousPublishedRoster)
        Me.PublishedRoster = _comodMain.BridatoAPIClone(Of Core.Roster)(PublishedRoster)
        Me.TreatFirstPubasPubchange = TreatFirstPubasPubchange
        Me.SiteCode = SiteCode
        Me.UsesDepartments = UsesDepartments
        ChangedShifts = New SortedList(Of String, SortedList(Of Date, OldNewSplits))
        Me.DepartmentFilter = DepartmentFilter
        UsesLeaveTemplate = UseLeaveTemplate
        ' For each staff item, its departments at this site that appear in DepartmentFilter are
        ' recorded. Any exception while reading an item's site info or departments skips that item
        ' through the empty Catch.
        If UsesDepartments Then

            For i = 0 To StaffList.Items.Count - 1

                Dim item = StaffList.Items(i)
                Dim s = item.Code

                Try
                    Dim si As Core.SiteInfo = item.SiteInfo(SiteCode)

                    For j = 0 To si.Departments.Count - 1
                        Dim dept As String = si.Departments(j)
                        If DepartmentFilter.Contains(dept) Then
                            If Not StaffByDepartment.ContainsKey(dept) Then
                                StaffByDepartment.Add(dept, New List(Of String))
                            End If

                            ' A staff code is stored once per department even if it repeats in the
                            ' staff list or departments.
                            If Not StaffByDepartment(dept).Contains(s) Then
                                StaffByDepartment(dept).Add(s)
                            End If
                        End If
                    Next


                Catch ex As Exception

                End Try

            Next

        End If
    End Sub

    ''' <summary>
    ''' True as soon as any day of the roster is marked published. A Nothing roster or one with no
    ''' days gives False.
    ''' </summary>
    Private Function Published(ByRef Roster As Core.Roster) As Boolean
        If Roster Is Nothing Then
            Return False
        End If

        For i = 0 To Roster.Days.Count - 1
            Dim d = Roster.Days.Keys(i)
            If Roster.Days(d).Published Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Decides first whether a comparison is due, then fills ChangedShifts in two passes over the
    ''' collated rosters.
    ''' </summary>
    Public Function HasChangedShifts_Old() As Boolean
        'Fills ChangedShifts with the changes in shifts since the last publication
        Dim PubChange As Boolean = False

        'If no previous roster and this flag is set then dont get changes
        If TreatFirstPubasPubchange Then
            Dim HasStaffedShifts As Boolean = False
            If PreviousPublishedRoster Is Nothing OrElse Published(PreviousPublishedRoster) Then
                PubChange = True
            Else
                For i = 0 To PreviousPublishedRoster.Days.Count - 1
                    Dim d As Date = PreviousPublishedRoster.Days.Keys(i)
                    For k = 0 To PreviousPublishedRoster.Days(d).Shifts.Count - 1
                        If PreviousPublishedRoster.Days(d).Shifts(k).StaffCode <> "" Then
                            If PreviousPublishedRoster.Days(d).Shifts(k).Splits.Count > 0 Then
                                HasStaffedShifts = True
                                Exit For
                            End If
                        End If
                    Next
                    If HasStaffedShifts Then
                        Exit For
                    End If
                Next
                PubChange = Not Published(PreviousPublishedRoster) OrElse Not HasStaffedShifts
            End If
        End If

        ' Without the flag, a missing or unpublished previous roster returns False before
        ' ChangedShifts is cleared, so entries from an earlier call stay in place.
        If Not Published(PreviousPublishedRoster) AndAlso Not PubChange Then
            Return False
        End If

        Dim org As SortedList(Of String, SortedList(Of Date, List(Of Core.Roster.Split))) = CollateShiftsbyStaffcode(PreviousPublishedRoster)
        Dim pub As SortedList(Of String, SortedList(Of Date, List(Of Core.Roster.Split))) = CollateShiftsbyStaffcode(PublishedRoster)

        ChangedShifts.Clear()

        Dim StartDate As Date
        Dim EndDate As Date
        ' The published roster's dates override the previous roster's. If both are Nothing, the
        ' Date default (0001-01-01) is kept, though no entries are made then.
        If PreviousPublishedRoster IsNot Nothing Then
            StartDate = PreviousPublishedRoster.StartDate
            EndDate = PreviousPublishedRoster.EndDate
        End If
        If PublishedRoster IsNot Nothing Then
            StartDate = PublishedRoster.StartDate
            EndDate = PublishedRoster.EndDate
        End If

        'first pass collects the original splits, second pass the new splits
        Dim chgs As SortedList(Of String, SortedList(Of Date, List(Of Core.Roster.Split)))
        ' Pass 1 adds OrigSplits from org and pass 2 adds NewSplits from pub into the same
        ' entries. Only dates visited in pass 2 are checked with SplitsDifferent, so a date found
        ' only in org keeps its entry.
        For pass = 1 To 2
            chgs = org
            If pass = 2 Then
                chgs = pub
            End If

            For i = 0 To chgs.Count - 1
                Dim StaffCode As String = chgs.Keys(i)
                Dim InDept As Boolean = False
                If UsesDepartments Then
                    ' Membership is tested against the published roster's PublishedDepts, or the
                    ' previous roster's when there is no published one. A staff code matches if it
                    ' is listed in StaffByDepartment under any of them.
                    Dim rc = If(PublishedRoster IsNot Nothing, PublishedRoster.PublishedDepts, PreviousPublishedRoster.PublishedDepts)
                    For k = 0 To rc.Count - 1
                        Dim Dept As String = rc(k)
                        If StaffByDepartment.ContainsKey(Dept) Then
                            If StaffByDepartment(Dept).Contains(StaffCode) Then
                                InDept = True
                                Exit For
                            End If
                        End If
                    Next
                Else
                    InDept = True
                End If

                If InDept Then
                    For j = 0 To chgs(StaffCode).Count - 1
                        Dim ShiftDate As Date = chgs(StaffCode).Keys(j)
                        If Not ChangedShifts.ContainsKey(StaffCode) Then
                            ChangedShifts.Add(StaffCode, New SortedList(Of Date, OldNewSplits))
                        End If
                        If Not ChangedShifts(StaffCode).ContainsKey(ShiftDate) Then
                            ChangedShifts(StaffCode).Add(ShiftDate, New OldNewSplits)
                        End If

                        With ChangedShifts(StaffCode)(ShiftDate)
                            ' Formatting to yyyy-MM-dd and converting back keeps only the date
                            ' part of the roster range.
                            .RosterStart = CDate(StartDate.ToString("yyyy-MM-dd"))
                            .RosterEnd = CDate(EndDate.ToString("yyyy-MM-dd"))
                            If pass = 1 Then
                                For s = 0 To chgs(StaffCode)(ShiftDate).Count - 1
                                    .OrigSplits.Add(chgs(StaffCode)(ShiftDate)(s))
                                Next
                            Else
                                For s = 0 To chgs(StaffCode)(ShiftDate).Count - 1
                                    .NewSplits.Add(chgs(StaffCode)(ShiftDate)(s))
                                Next
                            End If
                        End With

                        If pass = 2 Then
                            If Not ChangedShifts(StaffCode)(ShiftDate).SplitsDifferent Then
                                ChangedShifts(StaffCode).Remove(ShiftDate)
                                If ChangedShifts(StaffCode).Count = 0 Then
                                    ChangedShifts.Remove(StaffCode)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        Next

        Return ChangedShifts.Count > 0
    End Function



    ''' <summary>
    ''' Clears ChangedShifts and rebuilds it. Original splits come from the previous roster, limited
    ''' to OrigDepts. New splits come from the published roster, limited to NewDepts. Returns True
    ''' when any staff date has differing splits.
    ''' </summary>
    Public Function HasChangedShifts() As Boolean

        'Fills ChangedShifts with the changes in shifts since the last publication
        Dim PrevNotPublished As Boolean = PreviousPublishedRoster IsNot Nothing AndAlso Not Published(PreviousPublishedRoster)
        Dim IncludeOrig As Boolean = True

        ChangedShifts.Clear()

        'get dates of previous and current publishing 
        Dim StartDate As Date
        Dim EndDate As Date
        If PreviousPublishedRoster IsNot Nothing Then
            StartDate = PreviousPublishedRoster.StartDate
            EndDate = PreviousPublishedRoster.EndDate
        End If
        If PublishedRoster IsNot Nothing Then
            StartDate = PublishedRoster.StartDate
            EndDate = PublishedRoster.EndDate
        End If

        ' Example: with the flag set and an existing unpublished previous roster, a staff date
        ' with two new splits has 0 original splits. The counts differ, so the date is reported.
        If TreatFirstPubasPubchange AndAlso PrevNotPublished Then
            IncludeOrig = False
        End If

        Dim org As SortedList(Of String, SortedList(Of Date, List(Of Core.Roster.Split))) = CollateShiftsbyStaffcode(PreviousPublishedRoster)
        Dim pub As SortedList(Of String, SortedList(Of Date, List(Of Core.Roster.Split))) = CollateShiftsbyStaffcode(PublishedRoster)

        ChangedShifts.Clear()

        Dim OrigDepts As New List(Of String)
        ' Example: filter {A,B} and previous PublishedDepts {B,C} give OrigDepts {B}. When this
        ' leave-template case applies, the filter copy is taken first and OrigDepts is {A,B}.
        If PrevNotPublished AndAlso UsesLeaveTemplate AndAlso Not TreatFirstPubasPubchange AndAlso PreviousPublishedRoster IsNot Nothing AndAlso UsesDepartments Then
            OrigDepts = _comodMain.Clone(Of List(Of String))(DepartmentFilter)
        End If

        If PreviousPublishedRoster IsNot Nothing AndAlso UsesDepartments Then
            For i = 0 To PreviousPublishedRoster.PublishedDepts.Count - 1
                Dim Dept As String = PreviousPublishedRoster.PublishedDepts(i)
                If DepartmentFilter.Contains(Dept) Then
                    If Not OrigDepts.Contains(Dept) Then
                        OrigDepts.Add(Dept)
                    End If
                End If
            Next
        End If

        'Original splits
        For i = 0 To org.Count - 1
            Dim StaffCode As String = org.Keys(i)
            ' With departments used and OrigDepts empty, no staff code passes, so no original
            ' entries are created.
            If CKStaff(OrigDepts, StaffCode) Then
                For j = 0 To org(StaffCode).Count - 1
                    Dim ShiftDate As Date = org(StaffCode).Keys(j)
                    If Not ChangedShifts.ContainsKey(StaffCode) Then
                        ChangedShifts.Add(StaffCode, New SortedList(Of Date, OldNewSplits))
                    End If
                    If Not ChangedShifts(StaffCode).ContainsKey(ShiftDate) Then
                        ChangedShifts(StaffCode).Add(ShiftDate, New OldNewSplits)
                    End If

                    With ChangedShifts(StaffCode)(ShiftDate)
                        .RosterStart = CDate(StartDate.ToString("yyyy-MM-dd"))
                        .RosterEnd = CDate(EndDate.ToString("yyyy-MM-dd"))
                        ' The entry for the date is created even when no original splits are
                        ' added. Entries with no difference are dropped after the second loop.
                        If PreviousPublishedRoster IsNot Nothing AndAlso IncludeOrig Then
                            For k = 0 To org(StaffCode)(ShiftDate).Count - 1
                                Dim sp As Core.Roster.Split = org(StaffCode)(ShiftDate)(k)
                                ' Each split is also filtered by its own department. A staff
                                ' member in departments A and B with only B included contributes
                                ' only B splits.
                                If UsesDepartments Then
                                    If OrigDepts.Contains(sp.Department) Then
                                        .OrigSplits.Add(sp)
                                    End If
                                Else
                                    .OrigSplits.Add(sp)
                                End If
                            Next
                        End If
                    End With
                Next
            End If
        Next

        ' New splits are limited by the whole DepartmentFilter, not by the published roster's
        ' PublishedDepts.
        Dim NewDepts As New List(Of String)
        If PublishedRoster IsNot Nothing AndAlso UsesDepartments Then
            NewDepts = _comodMain.Clone(Of List(Of String))(DepartmentFilter)
        End If

        'New splits
        For i = 0 To pub.Count - 1
            Dim StaffCode As String = pub.Keys(i)
            If CKStaff(NewDepts, StaffCode) Then
                For j = 0 To pub(StaffCode).Count - 1
                    Dim ShiftDate As Date = pub(StaffCode).Keys(j)
                    If Not ChangedShifts.ContainsKey(StaffCode) Then
                        ChangedShifts.Add(StaffCode, New SortedList(Of Date, OldNewSplits))
                    End If
                    If Not ChangedShifts(StaffCode).ContainsKey(ShiftDate) Then
                        ChangedShifts(StaffCode).Add(ShiftDate, New OldNewSplits)
                    End If

                    With ChangedShifts(StaffCode)(ShiftDate)
                        .RosterStart = CDate(StartDate.ToString("yyyy-MM-dd"))
                        .RosterEnd = CDate(EndDate.ToString("yyyy-MM-dd"))
                        For k = 0 To pub(StaffCode)(ShiftDate).Count - 1
                            Dim sp As Core.Roster.Split = pub(StaffCode)(ShiftDate)(k)
                            If UsesDepartments Then
                                If NewDepts.Contains(sp.Department) Then
                                    .NewSplits.Add(sp)
                                End If
                            Else
                                .NewSplits.Add(sp)
                            End If
                        Next

                        ' Example: original 09:00–17:00 and new 09:00–17:00 with the same
                        ' department, role and end type are not different, so the date is removed.
                        ' A new end of 18:00 keeps it.
                        If Not .SplitsDifferent Then
                            ChangedShifts(StaffCode).Remove(ShiftDate)
                            If ChangedShifts(StaffCode).Count = 0 Then
                                ChangedShifts.Remove(StaffCode)
                            End If
                        End If
                    End With
                Next
            End If
        Next

        ' Drops entries the second loop never visited when their splits match.
        For i = ChangedShifts.Count - 1 To 0 Step -1
            Dim StaffCode As String = ChangedShifts.Keys(i)
            ' Walking backwards lets RemoveAt work without shifting entries not yet checked. The
            ' outer loop does the same for staff codes.
            For j = ChangedShifts(StaffCode).Count - 1 To 0 Step -1
                If Not ChangedShifts(StaffCode).Values(j).SplitsDifferent Then
                    ChangedShifts(StaffCode).RemoveAt(j)
                End If
            Next
            If ChangedShifts(StaffCode).Count = 0 Then
                ChangedShifts.RemoveAt(i)
            End If
        Next

        Return ChangedShifts.Count > 0
    End Function

    'True if departments aren't used or the staff member is assigned to one of the departments
    Private Function CKStaff(Depts As List(Of String), StaffCode As String) As Boolean
        ' If departments are used and Depts is empty, the result is False.
        Dim rtn As Boolean = False
        If UsesDepartments Then
            For i = 0 To Depts.Count - 1
                Dim Dept As String = Depts(i)
                If StaffByDepartment.ContainsKey(Dept) AndAlso StaffByDepartment(Dept).Contains(StaffCode) Then
                    rtn = True
                    Exit For
                End If
            Next
        Else
            rtn = True
        End If
        Return rtn
    End Function


    ''' <summary>
    ''' Returns staff code → date → that day's splits, sorted by StartTime. A Nothing roster gives
    ''' an empty map. Shifts with an empty or null staff code are skipped. Several shifts for one
    ''' staff member on a day are merged into one list.
    ''' </summary>
    Public Function CollateShiftsbyStaffcode(forRoster As Core.Roster) As SortedList(Of String, SortedList(Of Date, List(Of Core.Roster.Split)))

        Dim rtn As New SortedList(Of String, SortedList(Of Date, List(Of Core.Roster.Split)))

        If forRoster Is Nothing Then
            Return rtn
        End If

        'Get day by day shifts from the select roster
        For i = 0 To forRoster.Days.Count - 1

            Dim d As Date = forRoster.Days.Keys(i)
            If forRoster.Days.Items.ContainsKey(d) Then

                For k = 0 To forRoster.Days.Items(d).Shifts.Count - 1
                    Dim Shift As Core.Roster.Shift = forRoster.Days.Items(d).Shifts(k)
                    If Not String.IsNullOrEmpty(Shift.StaffCode) Then
                        If Not rtn.ContainsKey(Shift.StaffCode) Then
                            rtn.Add(Shift.StaffCode, New SortedList(Of Date, List(Of Core.Roster.Split)))
                        End If

                        If Not rtn(Shift.StaffCode).ContainsKey(d) Then
                            ' A staffed shift with no splits still creates an empty list for the
                            ' date. SplitsDifferent treats it like no shift at all.
                            rtn(Shift.StaffCode).Add(d, New List(Of Core.Roster.Split))
                        End If

                        For s = 0 To Shift.Splits.Count - 1
                            ' Clears TSColumns on each split of the roster being collated before
                            ' adding it, so the supplied roster is changed by this call.
                            Shift.Splits(s).TSColumns.Clear()
                            rtn(Shift.StaffCode)(d).Add(Shift.Splits(s))
                        Next

                        ' Sorting after each shift is added leaves the day's final list ordered
                        ' across all that staff member's shifts.
                        rtn(Shift.StaffCode)(d).Sort(Function(x, y) x.StartTime.CompareTo(y.StartTime))
                    End If
                Next
            End If
        Next

        Return rtn
    End Function




    'Needs to send a list of person, shift date, added, removed, shift had a change
    Public Function SendDiff() As Boolean

        Dim newChangedShifts As String = ""
        Dim utils As New Utils

        Dim PrevUnpublished As Boolean = False
        ' Published returns False for a Nothing roster, so a missing previous roster also marks
        ' the rows as previously unpublished.
        If Not Published(PreviousPublishedRoster) Then
            PrevUnpublished = True
        End If

        newChangedShifts = ""
        Dim sql As String = ""

        ' One publication date, the local current date, is used for every row written by this
        ' call.
        Dim PubD As Date = Now
        Dim PubDate As String = PubD.ToString("yyyy-MM-dd")

        For p = 0 To ChangedShifts.Count - 1

            Dim st As String = ChangedShifts.Keys(p)

            If st <> "" Then
                sql = ""

                For s = 0 To ChangedShifts(st).Count - 1
                    Dim ShiftDate As Date = ChangedShifts(st).Keys(s)
                    Dim ons As OldNewSplits = ChangedShifts(st)(ShiftDate)
                    ' The serialised pair is passed through EscapeSql before substitution, as are
                    ' the site and staff code below.
                    Dim jsn As String = utils.EscapeSql(Core.JSONSerialise(ons))

                    Dim cmd As String = newChangedShifts
                    cmd = cmd.Replace("{SITEPUB}", utils.EscapeSql(SiteCode))
                    cmd = cmd.Replace("{LunchPubchange}", ShiftDate.ToString("yyyy-MM-dd"))
                    cmd = cmd.Replace("{DinnerChange}", utils.EscapeSql(st))
                    cmd = cmd.Replace("{ShiftChangeJSON}", jsn)
                    cmd = cmd.Replace("{DATECHANGE}", PubDate)
                    cmd = cmd.Replace("{MorningPubchange}", "")
                    cmd = cmd.Replace("{RosterStart}", ons.RosterStart.ToString("yyyy-MM-dd"))
                    cmd = cmd.Replace("{EveningPubchange}", ons.RosterEnd.ToString("yyyy-MM-dd"))
                    cmd = cmd.Replace("{NightPubchange}", modSportal_SharedClasses.BoolToYN(PrevUnpublished))

                    sql = sql & cmd & ""
                Next

                ' Nothing is sent for a staff member whose commands joined to an empty string.
                If sql <> "" Then
                    SportalRestAPI.restModSportal.Run_SportalSqlCmd(sql)
                End If
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Holds one staff member's original and new splits for one date, plus the roster's date range.
    ''' It is the type SendDiff serialises and GetNewChangedShiftsbySite deserialises.
    ''' </summary>
    Public Class OldNewSplits
        Public RosterStart As DateTime
        Public RosterEnd As DateTime
        Public OrigSplits As New List(Of Core.Roster.Split)
        Public NewSplits As New List(Of Core.Roster.Split)

        Public Sub New()
            OrigSplits = New List(Of Core.Roster.Split)
            NewSplits = New List(Of Core.Roster.Split)
        End Sub

        ''' <summary>
        ''' Differing counts return True at once. Otherwise both lists are sorted in place by
        ''' StartTime and compared pair by pair on start, end, department, role and end shift type.
        ''' Other split properties are ignored. Example: original [09–12, 13–17] and new [13–17,
        ''' 09–12] match after sorting, so the result is False. Two empty lists also give False.
        ''' </summary>
        Public Function SplitsDifferent() As Boolean
            If OrigSplits.Count <> NewSplits.Count Then
                Return True
            End If

            OrigSplits.Sort(Function(x, y) x.StartTime.CompareTo(y.StartTime))
            NewSplits.Sort(Function(x, y) x.StartTime.CompareTo(y.StartTime))

            For i = 0 To OrigSplits.Count - 1
                If NewSplits(i).StartTime <> OrigSplits(i).StartTime Then
                    Return True
                End If
                If NewSplits(i).EndTime <> OrigSplits(i).EndTime Then
                    Return True
                End If
                If NewSplits(i).Department <> OrigSplits(i).Department Then
                    Return True
                End If
                If NewSplits(i).Role <> OrigSplits(i).Role Then
                    Return True
                End If
                If NewSplits(i).EndShiftType <> OrigSplits(i).EndShiftType Then
                    Return True
                End If
            Next

            Return False
        End Function

        Public Function AllSplitsSame(Orig As List(Of Core.Roster.Split), NewSplit As List(Of Core.Roster.Split)) As Boolean
            Return True
        End Function

        Private Class AllowanceRequest
            Public PeriodStart As DateTime
            Public PeriodEnd As DateTime
            Public Reference As String = ""
            Public Description As String = ""
            Public Inputs As List(Of Core.OptAllowance.Input)
        End Class
    End Class
End Class


End Namespace

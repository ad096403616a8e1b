Imports ObsaTo.Core
Imports System.ServiceModel
Imports System.Web.Extensions
Imports Renci.SshNet
Imports C1.C1Pdf
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid
Imports System.Web

Namespace WelroDex.RosterUtilsv2_0

    Partial Module modAPIRosterv2_0

        ''' <summary>
        ''' Check whether a role of the pay group may be used for the split, given the public holidays and the role's N/A days
        ''' </summary>
        Private Function IsRoleAvailableForSplit(SiteGarviDex As GarviDexSettings,
                                                 PHParts As List(Of Timesheet.PHPart),
                                                 PeriodStartDate As Date,
                                                 ShiftNo As Integer,
                                                 SitePayGroup As PayGroup,
                                                 RoleNo As Integer,
                                                 CurrSplit As Roster.Split) As Boolean

            Dim StartDayNo As Integer
            Dim EndDayNo As Integer

            ' ApplicPHOnly is tested first, so ApplicNotPH is ignored when both are set.
            If SitePayGroup.Roles(RoleNo).ApplicPHOnly Then
                'Role only applies if the split lies inside a public holiday
                Dim Found As Boolean = False
                For i = 0 To PHParts.Count - 1
                    ' The whole split must fall inside one public holiday part; a split spanning
                    ' two adjoining parts is rejected.
                    If PHParts(i).StartDate <= CurrSplit.StartTime AndAlso PHParts(i).EndDate >= CurrSplit.EndTime Then
                        Found = True
                        Exit For
                    End If
                Next
                If Not Found Then
                    Return False
                End If
            ElseIf SitePayGroup.Roles(RoleNo).ApplicNotPH Then
                'Role does not apply if the split overlaps a public holiday
                For i = 0 To PHParts.Count - 1
                    ' Any positive overlap with a holiday part rules the role out.
                    If WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.OverlapMinutes(PHParts(i).StartDate, PHParts(i).EndDate, CurrSplit.StartTime, CurrSplit.EndTime) > 0 Then
                        Return False
                    End If
                Next
            End If

            ' Day numbers count calendar days from the period start and ignore time of day. With a
            ' Monday start, a split from Tuesday 22:00 to Wednesday 06:00 gives StartDayNo 1 and
            ' EndDayNo 2, and both days are checked.
            StartDayNo = CInt((CurrSplit.StartTime.Date - PeriodStartDate.Date).TotalDays)
            EndDayNo = CInt((CurrSplit.EndTime.Date - PeriodStartDate.Date).TotalDays)

            ' NADays is indexed from Monday, so the period-relative day number is converted using
            ' the site's starting weekday.
            If SitePayGroup.Roles(RoleNo).NADays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(SiteGarviDex.StartingWeekDayIndex, StartDayNo)) Then
                Return False
            ElseIf SitePayGroup.Roles(RoleNo).NADays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(SiteGarviDex.StartingWeekDayIndex, EndDayNo)) Then
                Return False
            Else
                Return True
            End If

        End Function

#Region "Checking for Writing"
        ''' <summary>
        ''' Go thru the Roster and clean it up in preparation for writing
        ''' Note that this may change the content
        ''' </summary>
        ''' <param name="ToCheck">Roster to check</param>
        ''' <param name="SiteLochsSoft">Site Garvidex Settings (for the fortnightly roster setting)</param>
        ''' <param name="SiteUsersettings">Site User Settings (for the Sep. notes by Dept setting)</param>
        ''' <param name="StartDate">Start date of period to process</param>
        Public Sub CheckForWrite(ByRef ToCheck As Roster,
                              SiteLochsSoft As GarviDexSettings,
                              SiteUsersettings As UserSettings,
                              StartDate As Date)

            Dim N As Integer

            'Check that the version is filled in
            ToCheck.SoftwareVersion = My.Application.Info.Version.ToString()

            Dim day As Roster.Day
            Dim s As Integer
            Dim ss As Integer
            Dim sp As Integer
            Dim DeptNo As Integer
            Dim CurrDeptCode As String
            Dim CurrStaffCode As String
            Dim Checkin As Boolean

            ' Fourteen days for a fortnightly roster, otherwise seven, each looked up by its date.
            For x = 0 To If(SiteLochsSoft.FortnightlyRoster, 13, 6)
                day = ToCheck.Days(StartDate.AddDays(x))

                'Check Notes
                'Remove comments if Sep. notes by Dept not selected
                If Not SiteUsersettings.Roster.SepNotesByDept Then
                    If day.DepartmentInfo IsNot Nothing Then
                        For DeptNo = 0 To day.DepartmentInfo.Count - 1
                            CurrDeptCode = day.DepartmentInfo.Keys(DeptNo)
                            ' Notes under an empty department code are left as they are.
                            If CurrDeptCode <> "" Then
                                day.DepartmentInfo(CurrDeptCode).Notes = ""
                            End If
                        Next
                    End If
                End If

                ' Walk backwards so RemoveAt only shifts entries already visited; as a result the
                ' earliest shift for each staff code is the one kept.
                For s = day.Shifts.Count - 1 To 0 Step -1
                    CurrStaffCode = day.Shifts(s).StaffCode
                    'Remove empty shifts
                    If CurrStaffCode = "" AndAlso day.Shifts(s).Splits.Count = 0 Then
                        day.Shifts.RemoveAt(s)
                    Else
                        Checkin = False
                        'If there's another shift further up with the same staffcode remove the current one
                        If CurrStaffCode <> "" Then
                            For N = s - 1 To 0 Step -1
                                If day.Shifts(N).StaffCode = CurrStaffCode Then
                                    ' Once shift s is removed, Checkin skips the split pass, since
                                    ' index s now refers to another shift or lies past the end.
                                    day.Shifts.RemoveAt(s)
                                    Checkin = True
                                    Exit For
                                End If
                            Next
                        End If

                        If Not Checkin Then
                            'For all splits of the selected shift
                            For ss = day.Shifts(s).Splits.Count - 1 To 0 Step -1
                                'If there's an earlier split in the same shift, remove it if it's identical to the current split
                                For sp = ss - 1 To 0 Step -1
                                    'If split shares the save start and end time
                                    If (day.Shifts(s).Splits(sp).StartTime - day.Shifts(s).Splits(ss).StartTime).TotalMinutes = 0 AndAlso
                                        (day.Shifts(s).Splits(sp).EndTime - day.Shifts(s).Splits(ss).EndTime).TotalMinutes = 0 Then
                                        'Remove it
                                        day.Shifts(s).Splits.RemoveAt(ss)
                                        ' Split ss is gone, so stop comparing it; the outer loop
                                        ' moves on to ss - 1, and the earliest of identical splits
                                        ' survives.
                                        Exit For
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next

                day = Nothing
            Next

        End Sub

        Public Sub StoreStaffPayGroupsAndInBudgetColumns(ByRef StoreInto As Roster, StaffList As StaffList, SitePayGroup As PayGroup)

            ' The detail list is rebuilt on every call, so staff no longer in the list lose their
            ' entries.
            StoreInto.StaffDetail = New APIDictionaryList(Of String, StaffDetailItem)

            For i = 0 To StaffList.Items.Count - 1
                Dim staff = StaffList.Items(i)
                'If staff member is still active in this roster then add their details
                If Not WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WasTerminatedBefore(staff, StoreInto.StartDate) Then
                    Dim D = StoreInto.StaffDetail(staff.Code)
                    D.PayGroup = staff.PayGroup
                    D.CostCentre = staff.CostCentre
                End If
            Next

            'Also store which columns are "in budget" in InBudgetColInd

            StoreInto.InBudgetColInd = New List(Of Integer)

            ' Column positions are stored, not the columns themselves, so they only match while
            ' the pay group keeps the same column order.
            For i = 0 To SitePayGroup.Columns.Count - 1
                If SitePayGroup.Columns(i).InBudget Then
                    StoreInto.InBudgetColInd.Add(i)
                End If
            Next

        End Sub

        Public Sub SetSecondWeek(ByRef Roster As Roster, FromRoster As Roster, Staff As StaffList,
                              SiteGarviDex As GarviDexSettings,
                              SiteUserSettings As UserSettings, SitePayGroups As PayGroups,
                              SitePubHols As PubHols, SiteLocHols As PubHols)
            ' Day i of this roster takes day i - 7 of FromRoster, so i = 7 copies FromRoster's
            ' first day.
            For i = 7 To 13
                Dim FromDate As Date = FromRoster.StartDate.AddDays(i - 7)
                Roster.Days(Roster.StartDate.AddDays(i)) = CopyDay(FromRoster.Days(FromDate), FromDate, Roster.StartDate.AddDays(i))
            Next
            ' Roles are checked again after copying because the copied days fall on new dates
            ' whose holidays may differ.
            ValidateRoles(Roster, SiteGarviDex, SiteUserSettings, Staff, SitePayGroups, SitePubHols, SiteLocHols, FromRoster.StartDate, False)
        End Sub
#End Region

    End Module

End Namespace

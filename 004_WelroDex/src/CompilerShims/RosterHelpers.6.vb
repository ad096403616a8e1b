' Turns a roster into a new timesheet and supplies helpers for staff lookup, department access and
' role filtering, plus thin Object-typed wrappers over strings, files and access objects.
' BuildTimesheet first seeds pay groups and staff from the incoming timesheet when it has any,
' falling back to the passed-in ones. It then blanks every day and copies roster shifts into
' timesheet shifts, skipping hidden staff. Finally, it hands the result to the award interpreter.
' FindStaffIndex is the lookup that ContainsStaff and GetOrCreateStaffItem build on. The two
' Remove functions work on JSON round-trip copies, so the caller's roster or timesheet is left
' unchanged.
Imports WelroDex

Namespace CompilerShims
    Partial Friend Module RosterHelpers

        ''' <summary>
        ''' Builds a fresh timesheet covering the roster's dates from the roster's shifts. With
        ''' CovidPandemicMode on, a day already confirmed in INtimesheet is cloned unchanged instead
        ''' of being rebuilt.
        ''' </summary>
        Public Function BuildTimesheet(ByVal frmOrig As Form, ByVal Dept As String, ByVal INtimesheet As ObsaTo.Core.Timesheet, ByVal roster As ObsaTo.Core.Roster, ByVal StaffList As ObsaTo.Core.StaffList,
         ByVal PayGroup As ObsaTo.Core.PayGroup, ByVal CovidPandemicMode As Boolean) As ObsaTo.Core.Timesheet
            Dim rosterType As String
            Dim rostStartDate, rostEndDate As Date

            rostStartDate = roster.StartDate
            rostEndDate = GetRosterEndDate(roster)
            ' The roster type is turned into text here and later parsed back as a number. Only
            ' type 0 gets public holiday parts, a previous timesheet and a base timesheet.
            rosterType = DirectCast(IntToText(CInt(roster.Type)), String)

            Dim Timesheet As New ObsaTo.Core.Timesheet(rostStartDate, rostEndDate)

            ' The incoming timesheet's pay groups and staff win whenever it has at least one of
            ' each. Otherwise the PayGroup and StaffList arguments are used.
            If CountGroups(INtimesheet.PayGroups.Groups) > 0 Then
                Timesheet.PayGroups = INtimesheet.PayGroups
            Else
                Timesheet.PayGroups = PayGroup
            End If

            If CountStaffItems(INtimesheet.Staff) <= 0 Then
                TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaff(Timesheet, StaffList)
            Else
                TimesheetUtilsv2_0.modAPITimesheetv2_0.StoreStaff(Timesheet, INtimesheet.Staff)
            End If

            'start every day empty and add the public holiday parts
            For daynum As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
                Dim dayDate As Date = rostStartDate.AddDays(daynum)
                CType(GetDayByDate(Timesheet.Days, dayDate), ObsaTo.Core.Timesheet.Day).Shifts = New ObsaTo.Core.APIIDList(Of ObsaTo.Core.Timesheet.Shift)
                If ParseDouble(rosterType) = 0 Then
                    Timesheet.Days(dayDate).PHParts = _comodFiles.PubHols.GetPHPartsForDay(dayDate)
                End If
            Next

            ' Walks as many days as the roster holds, each offset from its start date. Day n is
            ' therefore taken to be StartDate plus n days.
            For daynum As Integer = 0 To roster.Days.Count - 1
                Dim THISDATE As Date = rostStartDate.AddDays(daynum)

                'a confirmed day is kept as it is
                If CovidPandemicMode AndAlso INtimesheet.Days(THISDATE).IsConfirmed Then
                    ' The confirmed day is cloned rather than shared, so later edits to the new
                    ' timesheet cannot reach INtimesheet.
                    Timesheet.Days(THISDATE) = _comodMain.Clone(Of ObsaTo.Core.Timesheet.Day)(CType(GetDayByDate(INtimesheet.Days, THISDATE), ObsaTo.Core.Timesheet.Day))
                Else
                    For shiftnum As Integer = 0 To roster.Days(THISDATE).Shifts.Count - 1

                        Dim staffcode As String = CType(GetRosterDay(roster.Days, THISDATE), ObsaTo.Core.Roster.Day).Shifts(shiftnum).StaffCode

                        ' Shifts with no staff code, or with the code equal to message text
                        ' 114552, produce nothing in the timesheet.
                        If staffcode <> "" AndAlso staffcode <> StringTable.StringTable.GetMessageText(114552) Then

                            ' An index of -1 means the code is not in StaffList. In that case a
                            ' blank StaffListItem stands in, so the permission checks below still
                            ' have an object to read.
                            Dim staffIdx As Integer = FindStaffIndex(StaffList, staffcode, True)
                            Dim staff As ObsaTo.Core.StaffListItem = New ObsaTo.Core.StaffListItem
                            If staffIdx <> -1 Then
                                staff = StaffList.Items(staffIdx)
                            End If

                            ' blnEmptyStaff ends True when the staff member is excluded from the
                            ' department's budget. It is also True when they are hidden from
                            ' non-admin users and the current user lacks SEE_ADMIN_FINANCIALS. For
                            ' example, a found staff member with HideFromNonAdminUsers set, seen
                            ' by a user without that permission, gets True and their shift is
                            ' dropped.
                            Dim blnEmptyStaff As Boolean = staff.SiteInfo(Dept).ExcludeFromBudget
                            If Not blnEmptyStaff Then
                                If CheckPermission(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                                    blnEmptyStaff = False
                                ElseIf staff.HideFromNonAdminUsers Then
                                    'nothing goes into the timesheet for that shift
                                    blnEmptyStaff = True
                                Else
                                    blnEmptyStaff = False
                                End If
                            End If

                            ' Shifts for staff missing from StaffList are always copied. Known
                            ' staff are copied only when not flagged empty above.
                            If staffIdx < 0 OrElse Not blnEmptyStaff Then
                                Dim shift As New ObsaTo.Core.Timesheet.Shift
                                shift.StaffCode = staffcode

                                For tspltnum As Integer = 0 To CountSplits(CType(GetRosterDay(roster.Days, THISDATE), ObsaTo.Core.Roster.Day).Shifts(shiftnum).Splits) - 1

                                    Dim rostersplit As ObsaTo.Core.Roster.Split = CType(GetRosterDay(roster.Days, THISDATE), ObsaTo.Core.Roster.Day).Shifts(shiftnum).Splits(tspltnum)

                                    Dim ss As New ObsaTo.Core.Timesheet.Split
                                    ss.StartTime = rostersplit.StartTime
                                    ss.EndTime = rostersplit.EndTime
                                    ss.Department = rostersplit.Department
                                    ' A role name that matches a site allowance is stored as the
                                    ' split's Job. Any other role name is stored as its Role.
                                    If FindAllowanceIndex(_comodFiles.SiteSettings.Allowances, rostersplit.Role) <> -1 Then
                                        ss.Job = rostersplit.Role
                                    Else
                                        ss.Role = rostersplit.Role
                                    End If

                                    shift.Splits.Add(ss)
                                    rostersplit = Nothing
                                Next

                                CType(GetDayByDate(Timesheet.Days, THISDATE), ObsaTo.Core.Timesheet.Day).Shifts.Add(shift)
                            End If
                        End If
                    Next
                End If
            Next

            ' The interpreter is bound to the new timesheet before any shifts are allocated.
            Dim TSaward As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(Timesheet)
            Dim lastTimesheet As ObsaTo.Core.Timesheet = Nothing
            Dim baseTS As New AwardUtilsv2_0.modAPIAwardv2_0.EightFourTwoWeekBaseTS

            ' For other roster types, lastTimesheet stays Nothing and baseTS stays a freshly
            ' constructed default.
            If CDbl(rosterType) = 0 Then
                lastTimesheet = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetLastTimesheet(_comodMain.BridaToAPIv2_0, Dept, rostStartDate, _comodFiles.GarviDex.FortnightlyRoster, "")
                baseTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, rostStartDate, rostEndDate, True,
                                                                                                      _comodFiles.GarviDex.ThisLocationIsPayrollBureau, Dept,
                                                                                                      Not _comodFiles.GarviDex.FortnightlyRoster, Timesheet.PayGroups, "", "")
            End If

            Dim customisedAward As ObsaTo.Core.CustomisedAward = CType(UseCustomisedAward(Timesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), ObsaTo.Core.CustomisedAward)

            ' Paid shifts are allocated in place on Timesheet, which is then returned.
            TSaward.AllocateAllPaidShiftsToPayMinutes(frmOrig, Dept, Timesheet.Staff, rostStartDate,
                                                      True, lastTimesheet, roster, baseTS,
                                                      True, Not _comodFiles.GarviDex.FortnightlyTimesheet,
                                                      customisedAward, False, True, True)

            Return Timesheet

        End Function


        ''' <summary>
        ''' Linear search that returns the index of the first item whose Code equals sStaffCode. It
        ''' returns -1 for an empty list or when there is no match; with duplicate codes, the
        ''' earliest one wins.
        ''' </summary>
        Public Function FindStaffIndex(ByVal sStaffCode As String, ByVal StaffListItems As List(Of ObsaTo.Core.StaffListItem)) As Integer

            Dim lStaffIndex As Integer = -1

            For count As Integer = 0 To StaffListItems.Count - 1
                If StaffListItems(count).Code = sStaffCode Then
                    lStaffIndex = count
                    Exit For
                End If
            Next

            Return lStaffIndex

        End Function

        Public Function ContainsStaff(sStaffCode As String, StaffListItems As List(Of ObsaTo.Core.StaffListItem)) As Boolean

            Return FindStaffIndex(sStaffCode, StaffListItems) >= 0

        End Function

        ''' <summary>
        ''' An unknown code yields a new item whose FirstName is message text 16318 followed by the
        ''' code. That new item is not added to StaffListItems, so a second call builds another one.
        ''' </summary>
        Public Function GetOrCreateStaffItem(sStaffCode As String, StaffListItems As List(Of ObsaTo.Core.StaffListItem)) As ObsaTo.Core.StaffListItem

            Dim iSIndex As Integer = FindStaffIndex(sStaffCode, StaffListItems)
            Dim staffListItem As ObsaTo.Core.StaffListItem = Nothing

            If iSIndex < 0 Then    'if the staff member doesn't exist in this location...
                staffListItem = New ObsaTo.Core.StaffListItem
                staffListItem.FirstName = StringTable.StringTable.GetMessageText(16318) + sStaffCode
            Else
                staffListItem = StaffListItems(iSIndex)
            End If

            Return staffListItem

        End Function

        ''' <summary>
        ''' Grants access at the first passing check, in this order: department restrictions are
        ''' off, the user is a system engineer, the site is both centralised payroll bureau and this
        ''' location is the bureau, or departments are not in use. Both bureau flags must be true
        ''' for that check to pass.
        ''' </summary>
        Public Function HasDepartmentAccess(ByVal sDept As String, ByVal staff As ObsaTo.Core.StaffListItem) As Boolean

            Dim bHasAccessToDept As Boolean

            If Not CheckRestrictDepartments(_comodFiles.Access) Then
                bHasAccessToDept = True
            ElseIf CheckSystemEngineer(_comodFiles.Access) Then
                bHasAccessToDept = True
            ElseIf _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                bHasAccessToDept = True
            ElseIf Not _comodFiles.Depts.Use Then
                bHasAccessToDept = True
            Else
                ' Otherwise, access is granted if any department in the staff member's site info
                ' for sDept appears in the logged-in user's accessible departments.
                Dim sDeptsWithAccess As List(Of String) = _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments

                For count As Integer = 0 To staff.SiteInfo(sDept).Departments.Count - 1
                    If sDeptsWithAccess.Contains(CStr(staff.SiteInfo(sDept).Departments(count))) Then
                        Return True
                    End If
                Next

                bHasAccessToDept = False
            End If

            Return bHasAccessToDept

        End Function

        ''' <summary>
        ''' Removes every split whose Role is in DepartmentList and returns the filtered copy.
        ''' Shifts left with no splits stay in place.
        ''' </summary>
        Public Function RemoveRolesFromRoster(Roster As ObsaTo.Core.Roster, DepartmentList As List(Of String)) As ObsaTo.Core.Roster
            Dim FilteredRoster As ObsaTo.Core.Roster = CType(ObsaTo.Core.JSONDeserialise(ObsaTo.Core.JSONSerialise(Roster), GetType(ObsaTo.Core.Roster)), ObsaTo.Core.Roster) 'copy the roster so we can remove roles from it

            With FilteredRoster

                For daynum As Integer = 0 To .Days.Count - 1

                    Dim corDate As Date = .StartDate.AddDays(daynum)

                    ' Days absent from the Days collection are skipped rather than created.
                    If .Days.Items.ContainsKey(corDate) Then

                        With .Days(corDate)

                            For shiftnum As Integer = 0 To .Shifts.Count - 1

                                ' Iterating backwards keeps RemoveAt from shifting splits that are
                                ' still to be visited. For example, with splits A, B and C and
                                ' only B listed, C at index 2 is kept, B at index 1 is removed,
                                ' and A at index 0 is still visited.
                                For splitnum As Integer = .Shifts(shiftnum).Splits.Count - 1 To 0 Step -1

                                    Dim DeptOfRole As String = .Shifts(shiftnum).Splits(splitnum).Role
                                    If DepartmentList.Contains(DeptOfRole) Then
                                        .Shifts(shiftnum).Splits.RemoveAt(splitnum)
                                    End If

                                Next

                            Next

                        End With

                    End If

                Next

            End With

            Return FilteredRoster

        End Function

        ''' <summary>
        ''' Mirrors RemoveRolesFromRoster for a timesheet, with the same copy, skipped missing days
        ''' and backwards removal.
        ''' </summary>
        Public Function RemoveRolesFromTimesheet(TimeSheet As ObsaTo.Core.Timesheet, DepartmentList As List(Of String)) As ObsaTo.Core.Timesheet
            Dim FilteredTS As ObsaTo.Core.Timesheet = CType(ObsaTo.Core.JSONDeserialise(ObsaTo.Core.JSONSerialise(
                                                                                    TimeSheet), GetType(ObsaTo.Core.Timesheet)), ObsaTo.Core.Timesheet) 'copy the timesheet so we can remove roles from it

            With FilteredTS

                For daynum As Integer = 0 To .Days.Count - 1

                    Dim corDate As Date = .StartDate.AddDays(daynum)

                    If .Days.Items.ContainsKey(corDate) Then

                        With .Days(corDate)

                            For shiftnum As Integer = 0 To .Shifts.Count - 1

                                For splitnum As Integer = .Shifts(shiftnum).Splits.Count - 1 To 0 Step -1

                                    Dim DeptOfRole As String = .Shifts(shiftnum).Splits(splitnum).Role
                                    If DepartmentList.Contains(DeptOfRole) Then
                                        .Shifts(shiftnum).Splits.RemoveAt(splitnum)
                                    End If

                                Next

                            Next

                        End With

                    End If

                Next

            End With

            Return FilteredTS

        End Function

        ''' <summary>
        ''' The wrappers below take and return Object. Each DirectCast throws InvalidCastException
        ''' when a non-Nothing argument is not of the named type.
        ''' </summary>
        Friend Function GetTempFolder() As Object
            Return System.IO.Path.GetTempPath()
        End Function

        Friend Function GetStringById(ByVal id As Integer) As Object
            Return StringTable.StringTable.GetMessageText(id)
        End Function

        Friend Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
            ' String.Concat treats a Nothing argument as an empty string, so one missing part does
            ' not throw.
            Return String.Concat(DirectCast(first, String), DirectCast(second, String))
        End Function

        Friend Function ToObject(ByVal value As Integer) As Object
            Return BuildKey(value)
        End Function

        Friend Function GetMissingValue() As Object
            ' Returns the My.Computer object, which GetFileSystem expects as its argument.
            Return My.Computer
        End Function

        Friend Function GetFileSystem(ByVal computer As Object) As Object
            ' The cast accepts any object deriving from ServerComputer, which includes the
            ' My.Computer value.
            Return DirectCast(computer, Microsoft.VisualBasic.Devices.ServerComputer).FileSystem
        End Function

        Friend Function DecompressFile(ByVal source As Object, ByVal target As Object) As Boolean
            Return _comodMain.DecompressFile(DirectCast(source, String), DirectCast(target, String))
        End Function

        Friend Function FileExists2(ByVal fileSystem As Object, ByVal path As Object) As Boolean
            Return DirectCast(fileSystem, Microsoft.VisualBasic.MyServices.FileSystemProxy).FileExists(DirectCast(path, String))
        End Function

        Friend Function ReadAllText2(ByVal fileSystem As Object, ByVal path As Object) As Object
            Return DirectCast(fileSystem, Microsoft.VisualBasic.MyServices.FileSystemProxy).ReadAllText(DirectCast(path, String))
        End Function

        Friend Function SerialiseToJson(ByVal value As Object) As Object
            Return JSONUtils.JSON_Serialise(value)
        End Function

        Friend Sub WriteAllText2(ByVal fileSystem As Object, ByVal path As Object, ByVal text As Object, ByVal append As Boolean)
            ' When append is True the text is added to the end of an existing file. Otherwise the
            ' file is overwritten.
            DirectCast(fileSystem, Microsoft.VisualBasic.MyServices.FileSystemProxy).WriteAllText(DirectCast(path, String), DirectCast(text, String), append)
        End Sub

        Friend Sub DeleteFile(ByVal path As Object)
            ' Kill accepts wildcards, so a path containing * or ? can delete several files.
            Kill(DirectCast(path, String))
        End Sub

        Friend Sub CompressFile(ByVal source As Object, ByVal target As Object)
            _comodMain.CompressFile(DirectCast(source, String), DirectCast(target, String))
        End Sub

        Friend Sub ClearSortedSiteFiles(ByVal siteFiles As Object)
            ' Expects the outer list keyed by Long whose values are lists keyed by String. Only
            ' the outer list is cleared.
            DirectCast(siteFiles, SortedList(Of Long, SortedList(Of String, clsSiteFiles))).Clear()
        End Sub

        Friend Sub ClearUnsortedSiteFiles(ByVal siteFiles As Object)
            DirectCast(siteFiles, clUnSortedList(Of String, clsSiteFiles)).Clear()
        End Sub

        Friend Function ToUpperCase(ByVal text As Object) As Object
            ' ToUpper uses the current culture's casing rules. A Nothing argument raises
            ' NullReferenceException.
            Return DirectCast(text, String).ToUpper()
        End Function

        Friend Function CompareStrings(ByVal first As Object, ByVal second As Object, ByVal textCompare As Boolean) As Integer
            ' Returns -1, 0 or 1, as StrComp does. textCompare True makes the comparison
            ' case-insensitive; False compares binary character codes.
            Return StrComp(DirectCast(first, String), DirectCast(second, String), If(textCompare, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Function CloneAccess(ByVal access As Object) As Object
            ' Returns the clone made by _comodMain.Clone, so changes to it do not touch the
            ' passed-in clAccess.
            Return _comodMain.Clone(DirectCast(access, clAccess))
        End Function

        Friend Function IsSiteAvailable(ByVal access As Object, ByVal site As Object) As Boolean
            Return DirectCast(access, clAccess).SiteIsAvailable(DirectCast(site, String))
        End Function

    End Module
End Namespace

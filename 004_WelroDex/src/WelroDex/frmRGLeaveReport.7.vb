' Builds the leave rows for one site from its timesheets in the chosen date range. The shared
' group set is swapped for the site's own groups and the saved copy is put back at the end. The
' first pass walks every timesheet day, shift and split. It keeps splits whose role is one of the
' site's leave names and whose staff are selected, and groups them by a staff, date, department
' and role key with a running minute total. The second pass resolves each key's staff member,
' checks department access, deducts breaks and emits rows through AddLeaveRow.
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class frmRGLeaveReport
    Inherits frmRGBaseReport

    Public Sub GetDataFromTimeSheets(ByVal SiteCode As String, ByVal ThisInfo As clsSiteFiles)
        Dim A As Integer
        Dim Fd As DateTime
        Dim Td As DateTime
        Dim nStartDate As DateTime
        Dim nSave As clGroups

        Dim nSplitList As SortedList(Of String, List(Of Timesheet.Split))
        Dim nMinuteList As SortedList(Of String, Integer)
        Dim nStaffList As SortedList(Of String, List(Of String))

        Dim U As ObsaTo.Core.UserSettings
        Dim NN As List(Of Timesheet)

        Dim Bl As Boolean
        Dim X As Integer
        Dim X1 As Integer
        Dim nTimeSheet As Timesheet
        Dim Y As Integer
        Dim nDate As DateTime
        Dim tDay As Timesheet.Day
        Dim Z As Integer

        Dim nShift As Timesheet.Shift
        Dim nStaff As String
        Dim nTheDate As DateTime
        Dim nDept As String
        Dim nKey As String
        Dim nListKey As String
        Dim nStaffCode As String
        Dim nDateText As String
        Dim nDeptCode As String
        Dim nRoleCode As String
        Dim nSt As ObsaTo.Core.StaffListItem
        Dim nSI As Integer
        Dim nName As String
        Dim nsp As Timesheet.Split
        Dim nStartTime As String
        Dim nEndTime As String
        Dim nsh As Integer
        Dim Z1 As Integer
        Dim nSiteName As String
        Dim nRole As String

        A = 0
        ' Both dates are turned into text with a resolved pattern and parsed back. Any part the
        ' pattern leaves out, such as the time, is lost. Td is then used as an inclusive upper
        ' bound.
        Fd = CDate(Format(CType(GetStartDatePicker(_dateRangeSelection), DateTimePicker).Value, CStr(ResolveString(17108))))
        Td = CDate(Format(CType(GetEndDatePicker(_dateRangeSelection), DateTimePicker).Value, CStr(ResolveString(17108))))
        nStartDate = Now
        ' The cloned copy is what the last line of the method restores into _comodFiles.Groups.
        nSave = _comodMain.Clone(Of clGroups)(_comodFiles.Groups)
        _comodFiles.Groups = ThisInfo.Site_Groups_V1(Me)
        CompilerShims.RosterHelpers.TryLoadAccount(SiteCode)

        nSplitList = New SortedList(Of String, List(Of Timesheet.Split))
        nMinuteList = New SortedList(Of String, Integer)
        ' An empty selection lets every staff member through the filter in the shift loop.
        nStaffList = _staffSelection.SelectedStaff

        U = CType(GetSiteUserSettings(ThisInfo), ObsaTo.Core.UserSettings)
        NN = ThisInfo.Site_ListOfTimeSheets(Me, Fd, Td, False, False, False)

        ' Bl decides whether each timesheet is passed through AdjustForDummysites_FromCentralised.
        ' Under centralised payroll, a location that is the payroll bureau forces this on whatever
        ' the checkbox says.
        If CType(GetReportAsSubsitesCheckBox(_siteListSelection), CheckBox).Checked Then
            Bl = _comodFiles.GarviDex.PrintSubSitesSeperatelty
        Else
            Bl = False
        End If
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                Bl = True
            End If
        End If

        If Bl Then
            For X = 0 To NN.Count - 1
                NN(X) = CType(ThisInfo.AdjustForDummysites_FromCentralised(NN(X)), ObsaTo.Core.Timesheet)
            Next
        End If

        For X1 = 0 To NN.Count - 1
            nStartDate = NN(X1).StartDate
            nTimeSheet = NN(X1)
            A = 0
            For Y = 0 To nTimeSheet.Days.Count - 1
                ' Day Y's date is the timesheet start plus Y days, and that date is the key into
                ' Days.
                nDate = nStartDate.AddDays(Y)
                tDay = nTimeSheet.Days(nDate)
                For Z = 0 To tDay.Shifts.Count - 1
                    nShift = tDay.Shifts(Z)
                    nStaff = tDay.Shifts(Z).StaffCode
                    GetSiteName(ThisInfo)
                    If nStaffList.Count = 0 OrElse (nStaffList.ContainsKey(SiteCode) AndAlso nStaffList(SiteCode).Contains(nStaff)) Then
                        ' Days of a fetched timesheet that fall outside Fd to Td inclusive are
                        ' skipped.
                        If nDate >= Fd And nDate <= Td Then
                            nTheDate = nDate
                            If nShift.Splits.Count > 0 Then
                                For Z1 = 0 To nShift.Splits.Count - 1
                                    nDept = nShift.Splits(Z1).Department
                                    nRole = nShift.Splits(Z1).Role
                                    If LeaveNamesBySite(SiteCode).Contains(nRole) Then
                                        ' Each distinct key gets one split list and one minute
                                        ' total. The SortedList orders keys by their text,
                                        ' starting with the staff code.
                                        nKey = nStaff & CStr(ResolveString(33444)) & nTheDate.ToString(CStr(ResolveString(12760))) & CStr(ResolveString(33444)) & nDept & CStr(ResolveString(33444)) & nRole
                                        If Not nSplitList.ContainsKey(nKey) Then
                                            nSplitList.Add(nKey, New List(Of Timesheet.Split))
                                            nMinuteList.Add(nKey, 0)
                                        End If
                                        ' With shifts shown, every split is kept as its own entry.
                                        ' Otherwise only the first split object is stored, and its
                                        ' EndTime is overwritten by each later split. For example,
                                        ' 09:00-12:00 then 13:00-17:00 becomes a single
                                        ' 09:00-17:00 entry.
                                        If CType(GetShowShiftsCheck(Me), CheckBox).Checked Then
                                            nSplitList(nKey).Add(nShift.Splits(Z1))
                                        Else
                                            If nSplitList(nKey).Count = 0 Then
                                                nSplitList(nKey).Add(nShift.Splits(Z1))
                                            Else
                                                nSplitList(nKey)(0).EndTime = nShift.Splits(Z1).EndTime
                                            End If
                                        End If
                                        ' Minutes are added in both modes, so the example above
                                        ' totals 180 + 240 = 420, not the 480 of the merged span.
                                        nMinuteList(nKey) = CInt(nMinuteList(nKey) + DateDiff(DateInterval.Minute, nShift.Splits(Z1).StartTime, nShift.Splits(Z1).EndTime))
                                    End If
                                Next
                            End If
                        End If
                    End If
                    A = A + 1
                Next
            Next
        Next

        For Each nListKey In nSplitList.Keys
            ' Splitting the key gives back staff code, date text, department and role in the order
            ' they were joined.
            nStaffCode = nListKey.Split("~"c)(0)
            nDateText = nListKey.Split("~"c)(1)
            nDeptCode = nListKey.Split("~"c)(2)
            nRoleCode = nListKey.Split("~"c)(3)
            ' A key whose staff code has no match in the site staff list gives no row.
            nSI = FindStaffIndex(ThisInfo.Site_Stafflist, nStaffCode, True)
            If nSI >= 0 Then
                nSt = ThisInfo.Site_Stafflist.Items(nSI)
                ' A row is kept if there is no department restriction, or all departments are
                ' accessible, or the employee is in an allowed department.
                If Not CheckDepartmentRestriction(ThisInfo) OrElse AreAllDepartmentsAccessible6(ThisInfo) OrElse IsEmployeeInAllowedDepartments(ThisInfo, nSt) Then
                    nName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteCode, nSt, rdSurnameFirstName.Checked, False, False, False, False, False, False, False)
                    nSiteName = CStr(GetSiteName(ThisInfo))
                    nsh = nMinuteList(nListKey)
                    For Each nsp In nSplitList(nListKey)
                        nStartTime = nsp.StartTime.Hour.ToString("00")
                        nStartTime = nStartTime & ":" & nsp.StartTime.Minute.ToString("00")
                        nEndTime = nsp.EndTime.Hour.ToString("00")
                        nEndTime = nEndTime & ":" & nsp.EndTime.Minute.ToString("00")
                        ' With shifts shown, each row carries its own split's minutes instead of
                        ' the key's summed total.
                        If CType(GetShowShiftsCheck(Me), CheckBox).Checked Then
                            nsh = CInt(DateDiff(DateInterval.Minute, nsp.StartTime, nsp.EndTime))
                        End If
                        ' A break is deducted only when the minutes are strictly greater than the
                        ' threshold. With InsertWhenLongerThan 360 and InsertMins 30, 420 becomes
                        ' 390, while 360 stays 360.
                        If U.Breaks.Use Then
                            If nsh > U.Breaks.InsertWhenLongerThan Then
                                nsh = nsh - U.Breaks.InsertMins
                            End If
                        End If
                        AddLeaveRow(SiteCode, nStaffCode, nName, nSiteName, nDeptCode, CDate(nDateText), nStartTime, nEndTime, nRoleCode, nsh, "")
                    Next
                End If
            End If
        Next

        ' Puts back the groups saved before they were replaced with the site's groups.
        _comodFiles.Groups = nSave
    End Sub
End Class
End Namespace

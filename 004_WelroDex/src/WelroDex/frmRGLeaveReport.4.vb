' Builds leave report rows for one site from its leave bookings over the selected date range, then
' completes them with request details read from the database. Each leave request's splits are
' grouped under a composite key of staff code, date, department and role. Each group keeps its
' splits, its total minutes and the first request id seen for it. The groups become rows through
' AddLeaveRow. The final step only updates rows already in _leaveTable that match a request id, so
' it must run after the rows are added.
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.StaffUtilsv2_0
Imports ObsaTo.Core


Namespace WelroDex
Partial Public Class frmRGLeaveReport
    Inherits frmRGBaseReport

    Private Utils As Utils

#Region " DataFetching, transfer to datatable for report "

    ''' <summary>
    ''' Only numeric site codes are grouped; for any other code the id list stays empty, so no rows
    ''' are added and no database query is made.
    ''' </summary>
    Public Sub GetDataFromLeaveBookings(ByVal SiteCode As String, ByVal ThisSiteInfo As clsSiteFiles)
        Dim TSL As New clLeave
        Dim PayerSiteGroups As SortedList(Of String, List(Of String))
        Dim PayerSiteNoOfStaff As SortedList(Of String, String)
        Dim ThisContract As UserSettings

        TSL = New clLeave   'initialise it
        ' Maps site code to selected staff codes; an empty map means every staff member is
        ' reported.
        PayerSiteGroups = _staffSelection.SelectedStaff
        ' Holds the first request id seen for each composite key.
        PayerSiteNoOfStaff = New SortedList(Of String, String)
        ThisContract = ThisSiteInfo.Site_UserSettings

        If IsNumeric(SiteCode) Then
            Try
                ' Both lists share the composite key: one holds the splits to print, the other the
                ' summed minutes for that key.
                Dim PayerSiteGroupsWithSiteNames As New SortedList(Of String, List(Of clLeave.clSplit))
                Dim StaffCodeWorkingPeriod As New SortedList(Of String, Integer)

                TSL = ThisSiteInfo.Site_Leave_V1(_dateRangeSelection.dtpStart.Value, _dateRangeSelection.dtpEnd.Value)

                ' Bookings are adjusted for the dummy sites when the user asks to report subsites
                ' and subsites are printed separately, or when this location is the payroll bureau
                ' of a centralised payroll.
                Dim AdjustForBureau As Boolean = _siteListSelection.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty

                If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then AdjustForBureau = True

                If AdjustForBureau Then TSL = ThisSiteInfo.AdjustForDummysites_FromCentralised(TSL)

                For Each ThisEntry As clLeave.Entry In TSL.Items
                    Dim ThisStaffCode As String = ""
                    ThisStaffCode = ThisEntry.StaffCode

                    ' Reset for each entry, so one request per day applies within one entry's
                    ' requests. A date is recorded even when its request falls outside the range,
                    ' which still blocks later requests on that date.
                    Dim DatesDone As New List(Of String)

                    'only staff selected for this site, if any were selected
                    If PayerSiteGroups.Count <> 0 Then
                        ' With a selection in force, every staff member of a site missing from the
                        ' selection is skipped, as is any staff member not selected for this site.
                        If Not PayerSiteGroups.ContainsKey(SiteCode) Then Continue For
                        If Not PayerSiteGroups.Item(SiteCode).Contains(ThisStaffCode) Then Continue For
                    End If

                    For r As Integer = 0 To ThisEntry.LeaveReqs.Count - 1
                        Dim leavereq As clLeave.clLeaveReq = ThisEntry.LeaveReqs(r)
                        Dim ReqId As String = CStr(leavereq.ReqId)
                        Dim DateKey As String = ThisStaffCode & StringResources2.StringTable.GetMessageText(33444) & leavereq.Date.ToString(StringResources2.StringTable.GetMessageText(12760))
                        Dim IncludeReq As Boolean = False

                        If leavereq.Date >= _dateRangeSelection.dtpStart.Value.Date AndAlso leavereq.Date <= _dateRangeSelection.dtpEnd.Value.Date Then IncludeReq = True

                        'one request per staff member per day
                        If DatesDone.Contains(leavereq.Date.ToString(StringResources2.StringTable.GetMessageText(12760))) Then
                            IncludeReq = False
                        Else
                            DatesDone.Add(leavereq.Date.ToString(StringResources2.StringTable.GetMessageText(12760)))
                        End If

                        If IncludeReq Then
                            For i As Integer = 0 To leavereq.Splits.Count - 1
                                ' Each split gets its own key, so one day with two roles gives two
                                ' groups, each with its own minutes and rows.
                                Dim Key As String = DateKey & StringResources2.StringTable.GetMessageText(33444) & leavereq.Splits(i).Department & StringResources2.StringTable.GetMessageText(33444) & leavereq.Splits(i).Role

                                If Not PayerSiteNoOfStaff.ContainsKey(Key) Then
                                    ' The first id stored for a key is kept; a request whose id
                                    ' equals the excluded message text stores nothing and so gets
                                    ' no database details.
                                    If ReqId <> StringResources2.StringTable.GetMessageText(5324) Then PayerSiteNoOfStaff.Add(Key, ReqId)
                                End If

                                If Not PayerSiteGroupsWithSiteNames.ContainsKey(Key) Then
                                    PayerSiteGroupsWithSiteNames.Add(Key, New List(Of clLeave.clSplit))
                                    StaffCodeWorkingPeriod.Add(Key, 0)
                                End If

                                ' Without shift detail, only the first split is stored, and later
                                ' splits stretch its end time. Example: 09:00-12:00 then
                                ' 13:00-17:00 leaves one split 09:00-17:00, while the minutes
                                ' below sum to 180 + 240 = 420, so the gap is not counted.
                                If chkShowShifts.Checked OrElse PayerSiteGroupsWithSiteNames.Item(Key).Count = 0 Then
                                    PayerSiteGroupsWithSiteNames.Item(Key).Add(leavereq.Splits(i))
                                Else
                                    'placeholder is the 1st entry in the list
                                    PayerSiteGroupsWithSiteNames.Item(Key)(0).Span.EndTime = leavereq.Splits(i).Span.EndTime
                                End If

                                StaffCodeWorkingPeriod.Item(Key) += leavereq.Splits(i).Span.Minutes
                            Next
                        End If

                        leavereq = Nothing
                    Next
                Next

                Dim SiteName As String = ThisSiteInfo.SiteName

                For k As Integer = 0 To PayerSiteGroupsWithSiteNames.Count - 1
                    Dim Key As String = PayerSiteGroupsWithSiteNames.Keys(k)
                    ' The staff code and the date text are read back by position from the key
                    ' built above.
                    Dim StaffCode As String = Key.Split("~"c)(0)
                    Dim TheDate As String = Key.Split("~"c)(1)
                    Dim ThisStaffItem As StaffListItem = Nothing
                    Dim StaffIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(ThisSiteInfo.Site_Stafflist(), StaffCode, True)

                    ThisSiteInfo.Site_Groups_V1(Me).At(Now)

                    Dim ReqIdText As String = ""
                    If PayerSiteNoOfStaff.ContainsKey(Key) Then ReqIdText = PayerSiteNoOfStaff.Item(Key)

                    ' A staff code missing from the site staff list produces no rows, though its
                    ' request id is still queried below.
                    If StaffIndex >= 0 Then
                        ThisStaffItem = ThisSiteInfo.Site_Stafflist().Items(StaffIndex)

                        ' With department restriction on, only staff in allowed departments are
                        ' reported unless every department is accessible.
                        If Not ThisSiteInfo.RestrictDepartments OrElse ThisSiteInfo.AllDepartmentsAccessible OrElse ThisSiteInfo.EmployeeInAllowedDepts(ThisStaffItem) Then
                            Dim ThisStaffName As String = modAPIStaffListItem.FullName(SiteCode, ThisStaffItem, rdSurnameFirstName.Checked, False, False, False, False, False, False, False)

                            For Each ThisSplit As clLeave.clSplit In PayerSiteGroupsWithSiteNames.Values(k)
                                Dim DEPT As String = ThisSplit.Department
                                Dim Role As String = ThisSplit.Role
                                Dim StartTime As String = ""
                                StartTime = ThisSplit.Span.StartTime.Hour.ToString(StringResources2.StringTable.GetMessageText(80660))
                                StartTime = StartTime & StringResources2.StringTable.GetMessageText(24932) & ThisSplit.Span.StartTime.Minute.ToString(StringResources2.StringTable.GetMessageText(80660))
                                Dim EndTime As String = ThisSplit.Span.EndTime.Hour.ToString(StringResources2.StringTable.GetMessageText(80660))
                                EndTime = EndTime & StringResources2.StringTable.GetMessageText(24932) & ThisSplit.Span.EndTime.Minute.ToString(StringResources2.StringTable.GetMessageText(80660))
                                ' Each row shows the key's total minutes, unless shift detail is
                                ' on, in which case each split shows its own minutes.
                                Dim WorkedMins As Integer = StaffCodeWorkingPeriod.Item(Key)

                                If chkShowShifts.Checked Then WorkedMins = ThisSplit.Span.Minutes

                                ' A single break is deducted once the minutes pass the threshold.
                                ' Example: 420 minutes with a 360 threshold and a 30 minute break
                                ' gives 390; exactly 360 is not reduced.
                                If ThisContract.Breaks.Use Then
                                    If WorkedMins > ThisContract.Breaks.InsertWhenLongerThan Then
                                        WorkedMins -= ThisContract.Breaks.InsertMins
                                    End If
                                End If

                                ' The date text was written with the format used in DateKey, so
                                ' CDate must be able to read that format back.
                                AddLeaveRow(SiteCode, StaffCode, ThisStaffName, SiteName, DEPT, CDate(TheDate), StartTime, EndTime, Role, WorkedMins, ReqIdText)
                            Next
                        End If
                    End If
                Next
            Catch ex As Exception
                Throw ex
            End Try
        End If

        'fill in the request details from the database
        Dim ReqIds As New List(Of String)

        ' Collects each distinct non-empty request id, so one query covers every request in the
        ' report.
        For i As Integer = 0 To PayerSiteNoOfStaff.Values.Count - 1
            If PayerSiteNoOfStaff.Values(i) <> "" Then
                If Not ReqIds.Contains(PayerSiteNoOfStaff.Values(i)) Then ReqIds.Add(PayerSiteNoOfStaff.Values(i))
            End If
        Next

        Dim Sel As String = Utils.MakeSel(ReqIds)

        ' The query only runs when there is at least one id.
        If ReqIds.Count > 0 Then
            Dim dtLeave As DataTable = modSportal.Get_SportalTable(StringResources2.StringTable.GetMessageText(567154) & StringResources2.StringTable.GetMessageText(567232) & StringResources2.StringTable.GetMessageText(567274) & Sel)

            If dtLeave IsNot Nothing Then
                For Each Row As Object In dtLeave.Rows
                    Try
                        Dim ThisReqId As String = CStr(Row(StringResources2.StringTable.GetMessageText(67428)))
                        Dim NewValue As String = CStr(Utils.DBValue(Row(StringResources2.StringTable.GetMessageText(567310))))
                        Dim NewDate As String = CStr(Utils.DBValue(Row(StringResources2.StringTable.GetMessageText(567334))))
                        ' Every report row carrying this request id gets the same two values,
                        ' including rows for different departments or roles.
                        Dim Rows() As DataRow = _leaveTable.Select(StringResources2.StringTable.GetMessageText(567362) & ThisReqId & StringResources2.StringTable.GetMessageText(32296))

                        If Rows.Length > 0 Then
                            For j As Integer = 0 To Rows.Length - 1
                                Rows(j).Item(StringResources2.StringTable.GetMessageText(566884)) = NewValue

                                Try
                                    If NewDate <> "" Then
                                        ' A date that cannot be parsed is left as the raw text,
                                        ' because the exception is ignored.
                                        NewDate = CDate(NewDate).ToString(StringResources2.StringTable.GetMessageText(27050))
                                    End If
                                Catch ex As Exception
                                End Try

                                Rows(j).Item(StringResources2.StringTable.GetMessageText(566910)) = NewDate
                            Next
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                Next
            End If
        End If
    End Sub

#End Region

  End Class

End Namespace

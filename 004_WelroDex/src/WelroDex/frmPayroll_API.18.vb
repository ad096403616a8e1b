' Moves one staff member's timesheet splits from a source site's timesheet into a destination
' site's timesheet. Along the way it records, in a DataTable, each pair of source and destination
' splits whose times overlap. Moved splits are tagged with the source site, and the staff member's
' shifts and pay adjustments are removed from the source. When the destination row exists and the
' staff member is in the staff list, the adjustments are merged into the destination and its pay
' minutes are recalculated by the award interpreter. The global week-start index and the loaded
' pay groups are changed at the start of the move and put back at the end.
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

#Region "Create Payroll funcs"
    ''' <summary>
    ''' The source timesheet and row are allts and allcr, for site subgr_code. The destination is
    ''' sts, whose collated rows dic_cr are keyed by staff code, for site dest_code. b is the period
    ''' start date, and dt receives the overlap rows. The source row is emptied as a side effect,
    ''' and dic_cr gains a row if the staff member had none.
    ''' </summary>
    Private Sub BuildPayrollRows(ByVal a As ObsaTo.Core.StaffList, ByVal b As DateTime, ByVal subgr_code As String, ByRef allts As ObsaTo.Core.Timesheet, ByRef allcr As CollatedTimesheetRow, ByVal dest_code As String, ByRef sts As ObsaTo.Core.Timesheet, ByRef dic_cr As Dictionary(Of String, CollatedTimesheetRow), ByVal StartLeaveColumn As String, ByVal EndLeaveColumn As String, ByVal Une As String, ByVal Ent As String, ByVal impdate As Boolean, ByVal idx As Integer, ByRef dt As DataTable)
        Dim oldStartDay As Integer
        Dim pgrp As ObsaTo.Core.PayGroup
        Dim sc As String
        Dim sh As ObsaTo.Core.StaffListItem
        Dim nm As String
        Dim est As Integer
        Dim cr As CollatedTimesheetRow
        Dim dayDate As DateTime
        Dim mys As List(Of ObsaTo.Core.Timesheet.Split)
        Dim dmys As List(Of ObsaTo.Core.Timesheet.Split)
        Dim nr As ObsaTo.Core.Timesheet.Split
        Dim rw As DataRow
        Dim ntp As Boolean
        Dim wpI As Integer
        Dim wpopt As String
        Dim wcI As Integer
        Dim rlI As Integer
        Dim rlcol As String
        Dim colI As Integer
        Dim shI As Integer
        Dim nsh As ObsaTo.Core.Timesheet.Shift
        Dim dsh As ObsaTo.Core.Timesheet.Shift
        Dim adjIdx As Integer
        Dim adjAmt As Single
        Dim found As Boolean
        Dim nadj As ObsaTo.Core.Timesheet.Adjustment
        Dim dshift As ObsaTo.Core.Timesheet.Shift
        Dim dur As TimeSpan
        Dim weekly As Boolean

        ' The week-start index is saved so it can be restored at the end. For example, idx 3 sets
        ' it to 2 for the duration of the call, while idx 0 leaves it unchanged.
        oldStartDay = _comodFiles.GarviDex.StartingWeekDayIndex
        If idx > 0 Then
            _comodFiles.GarviDex.StartingWeekDayIndex = idx - 1
        End If
        ' Pay groups are read for Ent so the group at date b can be converted and copied into the
        ' destination. The read is reset with an empty argument before returning.
        _comodSerialise.CentralisedReadPayGroups(Ent)
        pgrp = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertFromOldPayGroupFormat(_comodFiles.Groups.GetPayGroupAt(b))
        sc = allcr.StaffCode
        sts.PayGroups = _comodMain.Clone(Of ObsaTo.Core.PayGroup)(pgrp)

        sh = New ObsaTo.Core.StaffListItem
        nm = ""
        ' When the staff code is not in the list, sh stays a blank item and the name stays empty.
        ' The adjustment merge and pay recalculation further down are then skipped.
        est = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(a, sc, True)
        If est <> -1 Then
            sh = a.Items(est)
            nm = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(subgr_code, sh, False, False, _comodMain.UsingXero(False), IsPayrollMode(), True, False, False, False)
        End If

        cr = Nothing
        ' An existing destination row first has any splits previously reallocated from this source
        ' site removed, so repeating the move does not duplicate them.
        dic_cr.TryGetValue(sc, cr)
        If cr IsNot Nothing Then
            RemoveReallocatedSplits(subgr_code, cr)
        End If

        ' The fourteen passes cover two weeks from b. For example, with b on a Monday, tcI 13 is
        ' the Sunday of the second week.
        For tcI As Integer = 0 To 13
            dayDate = b.AddDays(tcI)
            mys = allcr.Days(tcI).GetMergedSplits(allts.PayGroups.Columns)
            dmys = New List(Of ObsaTo.Core.Timesheet.Split)
            If cr IsNot Nothing Then
                ' Without a destination row there is nothing to compare against. Once the first
                ' moved split creates a row, later days do read the destination's splits.
                dmys = cr.Days(tcI).GetMergedSplits(sts.PayGroups.Columns)
            End If

            For sp As Integer = 0 To mys.Count - 1

                ' One report row is considered per source and destination split pair. When the
                ' destination has no splits that day, no rows are produced, but the source splits
                ' are still moved below.
                For dI As Integer = 0 To dmys.Count - 1
                    rw = dt.NewRow
                    ntp = False

                    ' The not-to-payroll check runs only for the two session users matched here.
                    ' For every other user ntp stays False, so all overlaps are reported.
                    If CompareStringValues(WelroDex.Cloud.Session.modSession.Username, LookupString(236252), False) = 0 OrElse WelroDex.Cloud.Session.modSession.Username = CStr(LookupString(370878)) Then
                        If CompareStringValues(dmys(dI).Role, "", False) <> 0 Then
                            wpI = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(sts.PayGroups, dmys(dI).Role, sh.PayGroup)
                            If wpI <> -1 Then
                                For wpC As Integer = 0 To sts.PayGroups.Roles(wpI).Rules.Count - 1
                                    wpopt = sts.PayGroups.Roles(wpI).Rules(wpC).Col
                                    wcI = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(allts.PayGroups, wpopt)
                                    If wcI <> -1 Then
                                        ' If any column referenced by the destination split's role
                                        ' rules is marked not-to-payroll, the pair is left out of
                                        ' the report.
                                        ntp = ntp OrElse allts.PayGroups.Columns(wcI).NotToPayroll
                                    End If
                                Next
                            End If
                        End If

                        If mys(sp).Role <> "" Then
                            rlI = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfRole(allts.PayGroups, mys(sp).Role, sh.PayGroup)
                            If rlI <> -1 Then
                                ' The source split's role rules are checked the same way, so
                                ' either side can suppress the row.
                                For rlC As Integer = 0 To GetRuleCount(sts.PayGroups.Roles(rlI).Rules) - 1
                                    rlcol = sts.PayGroups.Roles(rlI).Rules(rlC).Col
                                    colI = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(allts.PayGroups, rlcol)
                                    If colI <> -1 Then
                                        If Not ntp Then
                                            ntp = allts.PayGroups.Columns(colI).NotToPayroll
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' A row is added only when the two splits share at least one minute. Splits
                    ' that merely touch end to start produce no row.
                    If WelroDex.TimesheetUtilsv2_0._Split.modAPISplit.OverlapMinutes(dmys(dI), mys(sp)) > 0 Then
                        If Not ntp Then
                            SetDataRowValue(rw, StringTable.StringTable.GetMessageText(272234), nm)
                            SetDataRowValue(rw, LookupString(131624), FormatValue(b.AddDays(tcI), StringTable.StringTable.GetMessageText(131112)))
                            ' The source text is the site name plus the start and end times. When
                            ' the split was itself reallocated earlier, its originating site is
                            ' appended as well.
                            SetDataRowValue(rw, StringTable.StringTable.GetMessageText(272280), ConcatenateStrings(New String() {CStr(_comodFiles.GarviDex.GetFullSiteName(subgr_code)), StringTable.StringTable.GetMessageText(4824), CStr(FormatValue(mys(sp).StartTime, StringTable.StringTable.GetMessageText(67500))), CStr(LookupString(25248)), CStr(FormatValue(mys(sp).EndTime, LookupString(67500))), If(CompareStringValues(mys(sp).ReallocatedFrom, "", False) <> 0, StringTable.StringTable.GetMessageText(272616) & CStr(_comodFiles.GarviDex.GetFullSiteName(mys(sp).ReallocatedFrom)) & CStr(LookupString(16844)), "")}))
                            SetDataRowValue(rw, StringTable.StringTable.GetMessageText(272348), ConcatenateStrings(New String() {CStr(_comodFiles.GarviDex.GetFullSiteName(dest_code)), CStr(LookupString(4824)), CStr(FormatValue(dmys(dI).StartTime, LookupString(67500))), CStr(LookupString(25248)), CStr(FormatValue(dmys(dI).EndTime, LookupString(67500))), If(CompareStringValues(dmys(dI).ReallocatedFrom, "", False) <> 0, CStr(LookupString(272616)) & CStr(_comodFiles.GarviDex.GetFullSiteName(dmys(dI).ReallocatedFrom)) & StringTable.StringTable.GetMessageText(16844), "")}))
                            AddDataRow(GetTableRows(dt), rw)
                        End If
                    End If
                Next

                ' The moved split is a clone, marked with the source site so
                ' RemoveReallocatedSplits can find it on a later run.
                nr = _comodMain.Clone(Of ObsaTo.Core.Timesheet.Split)(mys(sp))
                nr.ReallocatedFrom = subgr_code
                ' A missing row is created from a new shift and registered in dic_cr. A row
                ' without a shift that day gets a new shift attached to both the day and the row.
                ' Otherwise the split is appended to the existing shift.
                If cr Is Nothing Then
                    nsh = New ObsaTo.Core.Timesheet.Shift
                    nsh.StaffCode = sc
                    nsh.Splits.Add(nr)
                    sts.Days(dayDate).Shifts.Add(nsh)
                    cr = AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRow(sts, sc)
                    dic_cr(sc) = cr
                ElseIf cr.Days(tcI).Shift Is Nothing Then
                    dsh = New ObsaTo.Core.Timesheet.Shift
                    dsh.StaffCode = sc
                    dsh.Splits.Add(nr)
                    CType(GetDayByDate(sts.Days, dayDate), ObsaTo.Core.Timesheet.Day).Shifts.Add(dsh)
                    cr.Days(tcI).Shift = dsh
                Else
                    cr.Days(tcI).Shift.Splits.Add(nr)
                End If
            Next

            ' After its splits are copied, the staff member's shift leaves the source day, and the
            ' source row gets an empty shift for that day.
            shI = TimesheetUtilsv2_0._Day.modAPIDay.IndexOfShift(CType(GetDayByDate(allts.Days, dayDate), ObsaTo.Core.Timesheet.Day), sc)
            If shI <> -1 Then
                CType(GetDayByDate(allts.Days, dayDate), ObsaTo.Core.Timesheet.Day).Shifts.RemoveAt(shI)
            End If
            allcr.Days(tcI).Shift = New ObsaTo.Core.Timesheet.Shift
        Next

        If cr IsNot Nothing AndAlso est <> -1 Then
            ' Source adjustments are merged only when the source has at least one. The source
            ' entry is then removed, so they are not counted twice.
            If allts.Adjustments.ContainsKey(sc) AndAlso GetAdjustmentCount(allts.Adjustments(sc)) > 0 Then
                ' add any new adjustments
                If sts.Adjustments.ContainsKey(sc) Then
                    ' Adjustments are matched by Index, and matching amounts are summed. For
                    ' example, source Index 4 of 1.5 and destination Index 4 of 2 become 3.5; an
                    ' Index not yet in the destination is added as a new adjustment.
                    For adjC As Integer = 0 To allts.Adjustments(sc).Count - 1
                        adjIdx = allts.Adjustments(sc)(adjC).Index
                        adjAmt = allts.Adjustments(sc)(adjC).Adjust
                        found = False
                        For dadjC As Integer = 0 To GetAdjustmentCount(sts.Adjustments(sc)) - 1
                            If sts.Adjustments(sc)(dadjC).Index = adjIdx Then
                                sts.Adjustments(sc)(dadjC).Adjust += adjAmt
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            nadj = New ObsaTo.Core.Timesheet.Adjustment
                            nadj.Index = adjIdx
                            nadj.Adjust = adjAmt
                            sts.Adjustments(sc).Add(nadj)
                        End If
                    Next
                Else
                    sts.Adjustments(sc).AddRange(allts.Adjustments(sc))
                End If

                ' delete removed pay adjustments
                allts.Adjustments.Remove(sc)
            End If
        End If

        If cr IsNot Nothing AndAlso est <> -1 Then
            ' Calculated minutes are cleared before reallocation, while manual columns keep their
            ' entered values.
            For colC As Integer = 0 To GetColumnCount(sts.PayGroups.Columns) - 1
                If Not sts.PayGroups.Columns(colC).IsManual Then
                    cr.ClearPayMinutes(colC, -1, False, False)
                End If
            Next

            For dayI As Integer = 0 To 13
                If cr.Days(dayI).Shift IsNot Nothing Then
                    dshift = cr.Days(dayI).Shift
                    ' Iterating downward lets RemoveAt drop a split without shifting the splits
                    ' still to be checked. Only zero-length splits carrying no column minutes are
                    ' removed.
                    For splI As Integer = GetSplitCount(dshift.Splits) - 1 To 0 Step -1
                        dur = dshift.Splits(splI).EndTime - dshift.Splits(splI).StartTime
                        If dur.TotalMinutes = 0 Then
                            If TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(dshift.Splits(splI)) = 0.0F Then
                                dshift.Splits.RemoveAt(splI)
                            End If
                        End If
                    Next
                    dshift = Nothing
                End If
            Next

            ' allocate paid shifts to minutes > only call once per timesheet, not once every iteration
            ' of loop above - otherwise - very very slow especially if you have to query the API to
            ' get a rates template file from the server because there is a customised award which
            ' overrides the normal rates template system information
            Dim _int As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(sts)
            ' Weekly handling applies when impdate is set or the timesheets are not fortnightly.
            ' This choice picks the previous timesheet and the base-period timesheet passed to the
            ' interpreter.
            weekly = impdate OrElse Not _comodFiles.GarviDex.FortnightlyTimesheet
            _int.AllocatePaidShiftsToPayMinutesForRow(Me, dest_code, a, cr, b, True, WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.GetLastTimesheet(_comodMain.BridaToAPIv2_0, dest_code, b, Not weekly, ""), Nothing, WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(_comodMain.BridaToAPIv2_0, b, GetTimesheetEndDate(sts), False, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, dest_code, weekly, sts.PayGroups, "", sc), weekly, _comodMain.UseCustomisedAwardFromTimesheetOrServer(sts, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), True, False)
        End If

        ' Pay groups are read back with an empty argument and the saved week-start index is
        ' restored. This undoes the changes made at the top of the method.
        _comodSerialise.CentralisedReadPayGroups("")
        _comodFiles.GarviDex.StartingWeekDayIndex = oldStartDay

    End Sub

#End Region

#Region "Navigate Reports"
#End Region

#Region "Handlers"


#End Region

End Class
End Namespace

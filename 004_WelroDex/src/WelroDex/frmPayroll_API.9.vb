' Lets the user pick stores in a list and rebuild their timesheets from their rosters.
' RefreshStoreCheckStates matches check marks to the blue highlight, and CollectCheckedStoreIds
' validates the checked stores and passes their site indices to DoRecalculate. DoRecalculate asks
' whether to exclude starting staff and derives the fortnight from dtpEndingOn. For each store it
' reads staff from the store or its host payroll site, and stops the run when staff also work at
' stores that weren't selected. It then puts the site's settings into the shared
' _comodFiles.GarviDex around a call to ReadRosters, which refills and saves each unconfirmed
' timesheet day, and restores them afterwards.
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    ' Check the Stores highlighted in blue.
    Private Sub RefreshStoreCheckStates(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim lFirst As Integer, lLast As Integer

        lLast = Me.lvwStores.Items.Count - 1
        ' lFirst is never assigned, so it keeps its default of 0 and the loop covers every item;
        ' items that aren't blue are unchecked, not left as they were.
        For i = lFirst To lLast
            Me.lvwStores.Items.Item(i).Checked = (Me.lvwStores.Items.Item(i).BackColor = Color.Blue)
        Next
    End Sub

    ' Recalculate the checked Stores.
    Private Sub CollectCheckedStoreIds(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer, lLast As Integer
        Dim GarviDexSiteIndices As List(Of Integer)

        ' With nothing checked, a message is shown and no recalculation starts.
        If Me.lvwStores.CheckedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(363362), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If
        GarviDexSiteIndices = New List(Of Integer)
        lLast = Me.lvwStores.CheckedItems.Count - 1
        For i = 0 To lLast
            ' A red item stops the whole run before DoRecalculate, even when earlier checked items
            ' were fine; the message includes that item's text.
            If Me.lvwStores.CheckedItems.Item(i).BackColor = Color.Red Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(363494) & Me.lvwStores.CheckedItems.Item(i).Text & StringTable.StringTable.GetMessageText(363568), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If
            ' The item Tag holds the index into GarviDex.Sites.
            GarviDexSiteIndices.Add(CInt(Me.lvwStores.CheckedItems.Item(i).Tag))
        Next
        ' The success message appears only when DoRecalculate returns True, and a store skipped
        ' for unreadable staff does not stop that.
        If DoRecalculate(GarviDexSiteIndices, Nothing) = False Then
            Exit Sub
        End If
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(363694), MsgBoxStyle.OkOnly, Nothing)
    End Sub

    Protected Function DoRecalculate(ByVal GarviDexSiteIndices As List(Of Integer), Optional ByVal OtherListsGarviDexSiteIndices As List(Of Integer) = Nothing) As Boolean
        Dim bExcludeStartingEmpsDuringExport As Boolean = False
        ' Only Cancel aborts, and only Yes turns on excluding staff who start in the period; any
        ' other answer recalculates with them included.
        Select Case MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(363708), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton2, Nothing)
            Case DialogResult.Cancel
                Return False
            Case DialogResult.Yes
                bExcludeStartingEmpsDuringExport = True
        End Select

        Dim Staff As ObsaTo.Core.StaffList = Nothing
        Dim dtCompanyPeriodStart As Date, dtThisWeekEnd As Date
        Dim Weeksites As List(Of String)

        ' Taking the date part drops the time of day. The period is 14 days including both
        ' ends, so ending on the 14th starts on the 1st.
        dtCompanyPeriodStart = dtpEndingOn.Value.Date.AddDays(-13)
        ' Seven days after the start is the first day of the second week; with a start on the 1st
        ' this is the 8th, which ReadRosters takes as WeekTwoStart.
        dtThisWeekEnd = dtCompanyPeriodStart.AddDays(7)

        ' Names of every selected store, so that staff whose work areas all lie among them pass
        ' the check below.
        Weeksites = New List(Of String)
        For i As Integer = 0 To GarviDexSiteIndices.Count - 1
            Weeksites.Add(_comodFiles.GarviDex.Sites(GarviDexSiteIndices.Item(i)).SiteName)
        Next

        For i As Integer = 0 To GarviDexSiteIndices.Count - 1
            Dim GarviDexSiteIndex As Integer = GarviDexSiteIndices.Item(i)
            Dim GarviDexSiteIndex_actual As Integer = GarviDexSiteIndex
            ' Is there a separate payroll for this Outlet (say a canteen?)
            Dim hostSite As String = _comodFiles.GarviDex.Sites(GarviDexSiteIndex).SeparatePayrollForMainSite
            ' A store with a host payroll site takes its staff, site settings and weekly flag from
            ' the host, but ReadRosters still gets the store's own index, so the store's own
            ' roster and timesheet are rebuilt.
            If hostSite <> "" Then
                GarviDexSiteIndex_actual = _comodFiles.GarviDex.Sites.IndexOf(hostSite)
                ' An unknown host stops the run, and stores handled earlier in the loop keep their
                ' saved timesheets.
                If GarviDexSiteIndex_actual = -1 Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(361894) & hostSite & StringTable.StringTable.GetMessageText(362084) & _comodFiles.GarviDex.Sites(GarviDexSiteIndex).SiteName & StringTable.StringTable.GetMessageText(362112), MsgBoxStyle.Critical, Nothing)
                    Return False
                End If
            End If

            ' A store whose staff can't be read is skipped without a message and does not make the
            ' result False.
            If _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, _comodFiles.GarviDex.Sites(GarviDexSiteIndex_actual).SiteName, Nothing, Nothing, Staff, False, False, False, False, True, False, True, Nothing, True) = False Then
                Continue For
            End If

            For i2 As Integer = 0 To Staff.Items.Count - 1
                For i3 As Integer = 0 To Staff.Items(i2).Sites.Count - 1
                    ' A work-area store that isn't selected but is known to GarviDex blocks the
                    ' run; names not found in Sites are ignored.
                    If Weeksites.Contains(Staff.Items(i2).Sites(i3)) = False Then
                        Dim ii As Integer = _comodFiles.GarviDex.Sites.IndexOf(Staff.Items(i2).Sites(i3))
                        If ii <> -1 Then
                            ' Continue For moves on to the staff member's next work area. The
                            ' cutoff is dtCompanyPeriodStart only for a fortnightly timesheet
                            ' whose payroll site isn't processed weekly, otherwise dtThisWeekEnd;
                            ' with a start on the 1st, a weekly site ignores staff terminated on
                            ' the 7th.
                            If Staff.Items(i2).TerminationDate.Set Then
                                If Staff.Items(i2).TerminationDate.Value < If(_comodFiles.GarviDex.FortnightlyTimesheet, If(_comodFiles.GarviDex.Sites(GarviDexSiteIndex_actual).ProcessWeekly, dtThisWeekEnd, dtCompanyPeriodStart), dtThisWeekEnd) Then
                                    Continue For
                                End If
                            End If
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You haven't selected Weekly Process for """ & _comodFiles.GarviDex.Sites(GarviDexSiteIndex).FullSiteName & _
                                    """ BUT one or more Staff have their Work Areas set to the Weekly Process Stores (""" & _
                                        _comodFiles.GarviDex.Sites(ii).FullSiteName & """)." & vbNewLine & "Either select these Stores for processing or " & _
                                            "change the Work Area Stores of the Staff who don't work at these Stores.", MsgBoxStyle.OkOnly, Nothing)
                            ' UnlockForm runs on this path before returning False.
                            UnlockForm(Me, True, False)
                            Return False
                        End If
                    End If
                Next
            Next

            ' The company-wide values are kept first because the block below writes the payroll
            ' site's values straight into the shared _comodFiles.GarviDex, which UpdateDay
            ' receives inside ReadRosters.
            Dim oBusinessHours As clGarviDexSettings.clBusHours = _comodMain.Clone(Of clGarviDexSettings.clBusHours)(_comodFiles.GarviDex.BusinessHours)
            Dim nDiffSiteDiffTimeBreaks As Integer = _comodFiles.GarviDex.SplitBrkDifferential
            Dim bCheckOptionalAlowances As Boolean = _comodFiles.GarviDex.Custom.UsesOptAllow
            Dim tempLSSettings As ObsaTo.Core.GarviDexSettings = Nothing
            ' When the site settings can't be read, the company-wide values stay in force for this
            ' store.
            If WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.Read(Me, _comodFiles.GarviDex.Sites(GarviDexSiteIndex_actual).SiteName, tempLSSettings, False, False, "") Then
                _comodFiles.GarviDex.BusinessHours.Span.StartTime.Hour = tempLSSettings.BusinessHours.Span.StartTime.Hour
                _comodFiles.GarviDex.BusinessHours.Span.StartTime.Minute = tempLSSettings.BusinessHours.Span.StartTime.Minute
                _comodFiles.GarviDex.BusinessHours.Span.EndTime.Hour = tempLSSettings.BusinessHours.Span.EndTime.Hour
                _comodFiles.GarviDex.BusinessHours.Span.EndTime.Minute = tempLSSettings.BusinessHours.Span.EndTime.Minute
                _comodFiles.GarviDex.SplitBrkDifferential = tempLSSettings.SplitBrkDifferential
                _comodFiles.GarviDex.Custom.UsesOptAllow = tempLSSettings.Custom.UseOptAllows
            End If

            ' Both outcomes put the kept values back; on failure the pay groups are also reloaded,
            ' since ReadRosters may have loaded the store's pay group batch.
            If ReadRosters(Staff, GarviDexSiteIndex, dtCompanyPeriodStart, dtThisWeekEnd, bExcludeStartingEmpsDuringExport) = False Then
                _comodSerialise.CentralisedReadPayGroups("")
                _comodFiles.GarviDex.BusinessHours = oBusinessHours
                _comodFiles.GarviDex.SplitBrkDifferential = nDiffSiteDiffTimeBreaks
                _comodFiles.GarviDex.Custom.UsesOptAllow = bCheckOptionalAlowances
                Return False
            End If
            _comodFiles.GarviDex.BusinessHours = oBusinessHours
            _comodFiles.GarviDex.SplitBrkDifferential = nDiffSiteDiffTimeBreaks
            _comodFiles.GarviDex.Custom.UsesOptAllow = bCheckOptionalAlowances
        Next
        ' Pay groups are reloaded once after all stores, after any batch a store loaded.
        _comodSerialise.CentralisedReadPayGroups("")


        Return True
    End Function

    ''' <summary>
    ''' Recalculates one store's timesheet from its roster: the fortnight from PeriodStart, or for
    ''' a weekly timesheet or a store processed weekly the week from WeekTwoStart. Every day not yet
    ''' confirmed is cleared and refilled from the roster with the shared settings (which the
    ''' caller has set to the store's business hours), and the timesheet is saved back. With
    ''' ExcludeStartingEmps, staff who start within the period are left out. Returns False when the
    ''' roster, the timesheet or the save fails.
    ''' </summary>
    Private Function ReadRosters(ByVal Staff As ObsaTo.Core.StaffList, ByVal GarviDexSiteIndex As Integer, ByVal PeriodStart As Date, ByVal WeekTwoStart As Date, ByVal ExcludeStartingEmps As Boolean) As Boolean
        Dim site As clGarviDexSettings.clSite = _comodFiles.GarviDex.Sites(GarviDexSiteIndex)
        ' With PeriodStart on the 1st and WeekTwoStart on the 8th, a weekly store covers the 8th
        ' to the 14th and a fortnightly one the 1st to the 14th, so both end on dtpEndingOn's day.
        Dim weekly As Boolean = Not _comodFiles.GarviDex.FortnightlyTimesheet OrElse site.ProcessWeekly
        Dim startDate As Date = If(weekly, WeekTwoStart, PeriodStart)
        Dim endDate As Date = startDate.AddDays(If(weekly, 6, 13))

        Dim rosterStaff As New ObsaTo.Core.StaffList
        For i As Integer = 0 To Staff.Items.Count - 1
            ' WillStartAfter is checked against the day before startDate; the filtered list drives
            ' both the roster read and the day refill.
            If ExcludeStartingEmps AndAlso StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WillStartAfter(Staff.Items(i), startDate.AddDays(-1)) Then Continue For
            rosterStaff.Items.Add(Staff.Items(i))
        Next

        ' The batch has to be loaded before Groups.At, so that payUse is the pay group from that
        ' batch in effect on startDate.
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso site.PayGroupBatch <> "" Then
            _comodSerialise.CentralisedReadPayGroups(site.PayGroupBatch)
        End If
        Dim payUse As clGroups.clPayGroup = _comodFiles.Groups.At(startDate)

        Dim origRoster As ObsaTo.Core.Roster = Nothing
        Dim roster As ObsaTo.Core.Roster = Nothing
        If Not RosterUtilsv2_0.modAPIRosterv2_0.Read(Me, site.SiteName, startDate, endDate, rosterStaff, origRoster, roster) Then Return False

        Dim origTimesheet As ObsaTo.Core.Timesheet = Nothing
        Dim timesheet As ObsaTo.Core.Timesheet = Nothing
        If Not TimesheetUtilsv2_0.modAPITimesheetv2_0.Read(Me, site.SiteName, ObsaTo.Core.TimesheetType.ORIGINAL, startDate, endDate, origTimesheet, timesheet) Then Return False

        ' The bound is inclusive, giving 7 or 14 days. Shifts are cleared first so that
        ' UpdateDay's refill does not stack onto old ones, and confirmed days keep their shifts.
        For dayIndex As Integer = 0 To (endDate - startDate).Days
            Dim dayDate As Date = startDate.AddDays(dayIndex)
            If Not timesheet.Days(dayDate).IsConfirmed Then
                timesheet.Days(dayDate).Shifts.Clear()
                TimesheetUtilsv2_0.modAPITimesheetFillv2_0.UpdateDay(timesheet, site.SiteName, rosterStaff, New List(Of String), startDate, dayIndex, roster, Nothing, Nothing, True, True, Nothing, _comodFiles.GarviDex, _comodFiles.SiteSettings, payUse)
            End If
        Next

        Dim outError As String = ""
        ' Replace writes the edited timesheet back; on failure its error text is shown as given
        ' and nothing else is undone.
        If Not TimesheetUtilsv2_0.modAPITimesheetv2_0.Replace(_comodMain.BridaToAPIv2_0, site.SiteName, ObsaTo.Core.TimesheetType.ORIGINAL, timesheet, outError) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, outError, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If
        Return True
    End Function

End Class
End Namespace

' Builds the pay view's data for the week at the roster date by combining the submitted timesheet
' (or the live timesheet), clock times and the roster. ExtInit runs the steps in a fixed order:
' pay groups, then timesheet rows, then award, staff list and clock times, then shift allocation,
' then FillPays into mPays. Shift allocation must finish before FillPays reads mSubmitted.
' mbPayUseInited is set only after staff order and notes are also in place.
Option Explicit On

Imports System.Math

Imports WelroDex.Groups
Imports WelroDex.RosterUtilsv2_0
Imports ObsaTo.Core
Imports WelroDex.Cloud
Imports Renci.SshNet
Imports WelroDex.TimesheetUtilsv2_0
Imports App
Imports AppSettings


Namespace WelroDex
Partial Friend Class uctPays
    Inherits System.Windows.Forms.UserControl

    Public Sub ExtInit()
        Dim lRoster As WelroDex.clRoster
        Dim lDs As ObsaTo.Core.Timesheet
        Dim lbGotClockTimes As Boolean
        Dim lbSecondWeek As Boolean
        Dim lDts As ObsaTo.Core.ClockTimes
        Dim lNextFortClockTimes As WelroDex.clClockTimes
        Dim lGot As Boolean
        Dim lCRows As WelroDex.clSubmitted.clRows
        Dim lDts1 As ObsaTo.Core.ClockTimes
        Dim lCustAwardBase As ObsaTo.Core.CustomisedAward
        Dim lFirstClockTimes As clClockTimes
        Dim lExtFirstClockTimes As clClockTimes
        Dim lExtNextFortClockTimes As clClockTimes
        Dim lNextSubmitted As clSubmitted
        Dim lGp As clPays
        Dim lR As clPays.clRow
        Dim lRow As Integer
        Dim lRSub As WelroDex.clSubmitted.clRow
        Dim lSubRow As Integer
        Dim lNextRow As Integer
        Dim lDay As Integer

        ' A fresh clPays is made on every call, so rows from an earlier call are not carried over.
        mPays = New clPays

        ' Roster type 0 takes the group set in effect on the roster date; any other type takes the
        ' current group set.
        mpayUse = If(RosterHelpers.RosterType = 0, GetGroupAt(_comodFiles.Groups, RosterHelpers.RosterDate), _comodFiles.Groups.Current)

        lbSecondWeek = CheckSecondWeekOfFortnight(_comodFiles.GarviDex.FortnightlyTimesheet, RosterHelpers.RosterDate, _comodFiles.SiteSettings.StartDateOfFirstTimesheet)
        mSubmitted = New clSubmitted
        lbGotClockTimes = False

        ' In the second week of a fortnightly timesheet the two halves come from different reads.
        ' Rows read from the week before supply days 0–6, and rows read from the week after supply
        ' days 7–13.
        If lbSecondWeek Then
            lDs = Nothing
            _comodSerialise.ReadSubmittedOrTimesheet(Me.ParentForm, Cloud.Session.modSession.Username, RosterHelpers.RosterDate.AddDays(-7),
                                                     lDs, mSubmitted, True, True, False, False)

            ' Only this first read's submitted state counts in this branch; the later read of the
            ' following week does not change lbGotClockTimes.
            If lDs.IsSubmitted Then
                lbGotClockTimes = True
            End If

            lCRows = Nothing
            mSubmitted = ConvertToclSubmittedForPrinting(RosterHelpers.RosterDate.AddDays(-7), lDs, False, lCRows)

            lNextSubmitted = Nothing
            _comodSerialise.ReadSubmittedOrTimesheet(Me.ParentForm, Cloud.Session.modSession.Username, RosterHelpers.RosterDate.AddDays(7),
                                                     lDs, lNextSubmitted, True, True, False, False)

            lCRows = Nothing
            ' lDs now holds the second read's result. The conversion is anchored at RosterDate, so
            ' its days 7–13 are what get merged below.
            lNextSubmitted = ConvertToclSubmittedForPrinting(RosterHelpers.RosterDate, lDs, False, lCRows)

            ' This shifts the earlier timesheet's second half to the front: slot 7 goes to 0 and
            ' slot 13 goes to 6. Days 7–13 keep their old values until the next loop overwrites
            ' them, and only for staff found in the next read.
            For lSubRow = 0 To GetSubmittedRowCount(mSubmitted.Rows) - 1
                For lDay = 0 To 6
                    mSubmitted.Rows(lSubRow).Days(lDay) = Clone(mSubmitted.Rows(lSubRow).Days(lDay + 7))
                Next
            Next

            For lNextRow = 0 To GetSubmittedRowCount(lNextSubmitted.Rows) - 1
                ' Staff who appear only in the next read get a new row. Existing rows are matched
                ' by staff code and the non-payroll flag.
                lRSub = AddSubmittedRowIfNew(mSubmitted.Rows, lNextSubmitted.Rows(lNextRow).StaffCode, lNextSubmitted.Rows(lNextRow).IsNonPayrollEntry)
                For lDay = 0 To 6
                    lRSub.Days(lDay + 7) = Clone(lNextSubmitted.Rows(lNextRow).Days(lDay + 7))
                Next
            Next
        Else
            lDs = Nothing
            _comodSerialise.ReadSubmittedOrTimesheet(GetParentForm(Me), Cloud.Session.modSession.Username, RosterHelpers.RosterDate,
                                                     lDs, mSubmitted, True, True, False, False)

            If lDs.IsSubmitted Then
                lbGotClockTimes = True
            End If

            lCRows = Nothing
            mSubmitted = ConvertToclSubmittedForPrinting(RosterHelpers.RosterDate, lDs, False, lCRows)
        End If

        lCustAwardBase = UseAwardForSubmitted(mSubmitted, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        mTSStaff = RosterHelpers.CurrentStaff
        ' When the timesheet is submitted, the staff list saved with it replaces the roster's
        ' current staff.
        If lbGotClockTimes Then
            mTSStaff = mSubmitted.Staff
        End If

        lFirstClockTimes = New clClockTimes
        lNextFortClockTimes = New WelroDex.clClockTimes
        lDts = Nothing

        ' A single 14-day read covers both weeks. If it fails, both clClockTimes stay empty rather
        ' than Nothing, so the merge and FillPays still get objects.
        lGot = ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Nothing, Cloud.Session.modSession.Username, RosterHelpers.RosterDate, RosterHelpers.RosterDate.AddDays(14), Nothing, lDts, False, False)

        If lGot Then
            lFirstClockTimes = ConvertClockTimesForPrinting(lDts, RosterHelpers.RosterDate, RosterHelpers.RosterDate.AddDays(6))
            lNextFortClockTimes = ConvertClockTimesForPrinting(lDts, RosterHelpers.RosterDate.AddDays(7), RosterHelpers.RosterDate.AddDays(13))
        End If

        ' External clock times are read under a separate username and merged per staff member. The
        ' second week is merged only for fortnightly rosters.
        If _comodFiles.GarviDex.ReadClockTimesFromExternalLocation Then
            lDts1 = Nothing
            ClockTimeUtilsv2_0.modAPIClockTimev2_0.Read(Nothing, _comodFiles.GarviDex.ExternalClockFileUsername, RosterHelpers.RosterDate, RosterHelpers.RosterDate.AddDays(14), Nothing, lDts1, False, False)

            lExtFirstClockTimes = ConvertClockTimesForPrinting(lDts1, RosterHelpers.RosterDate, RosterHelpers.RosterDate.AddDays(6))
            lFirstClockTimes = MergeStaffClockTimes(mTSStaff, lFirstClockTimes, lExtFirstClockTimes)

            If _comodFiles.GarviDex.FortnightlyRoster Then
                lExtNextFortClockTimes = ConvertClockTimesForPrinting(lDts1, RosterHelpers.RosterDate.AddDays(7), RosterHelpers.RosterDate.AddDays(13))
                lNextFortClockTimes = MergeStaffClockTimes(mTSStaff, lNextFortClockTimes, lExtNextFortClockTimes)
            End If
        End If

        lRoster = ConvertRosterForPrinting(RosterHelpers.RosterDate, mRosterAPIv2_0)

        ' A timesheet with no pay groups takes the group set in effect at the roster date before
        ' allocation.
        If GetGroupCount(mSubmitted.PayGroups.Groups) = 0 Then
            mSubmitted.PayGroups = GetGroupAt(_comodFiles.Groups, RosterHelpers.RosterDate)
        End If

        ' The base timesheet is built as a fortnight or a single week depending on
        ' FortnightlyTimesheet, and the same flag is passed negated to the allocation. This must
        ' run before FillPays, which reads the allocated minutes from mSubmitted.
        mSubmitted.AllocateAllPaidShiftsToPayMinutes(Me.ParentForm, Cloud.Session.modSession.Username,
                                                     mTSStaff, RosterHelpers.RosterDate,
                                                     True, OpenRosterPreview(GetParentForm(Me), RosterHelpers.RosterDate, True),
                                                     lRoster,
                                                     GetEightWeekOrFourWeekOr2WeekBaseTS(GetParentForm(Me), True, "", Not _comodFiles.GarviDex.FortnightlyTimesheet,
                                                                                         RosterHelpers.RosterDate, mSubmitted.PayGroups, True, False),
                                                     False, Not _comodFiles.GarviDex.FortnightlyTimesheet, lCustAwardBase, True)

        FillPays(mPays, lRoster, lFirstClockTimes, lNextFortClockTimes, mSubmitted)

        mPays.StaffCodeOrderFromRoster = New List(Of String)

        ' Outside capture, staff order follows a sort of a throwaway clPays whose day 0 holds one
        ' row per staff member. This reuses the pay-row sort by surname or first name and the
        ' roster's order.
        If Not ControlHelpers.CaptureInProgress Then
            lGp = New clPays

            For lRow = 0 To GetStaffEntryCount(mTSStaff) - 1
                lR = New clPays.clRow(mTSStaff(lRow).Code)
                lGp.Days(0).Rows.Add(lR)
            Next

            lGp.Days(0).Rows.Sort(RosterHelpers.CurrentStaff, If(_comodFiles.LocOpts.ShowSurnameLast, modEnums.enmRosterSort.StaffSurname, modEnums.enmRosterSort.StaffFirstName), lRoster.StaffCodeOrder)

            For lRow = 0 To GetPayRowCount(lGp.Days(0).Rows) - 1
                mPays.StaffCodeOrderFromRoster.Add(lGp.Days(0).Rows(lRow).StaffCode)
            Next
        Else
            ' During capture, mTSStaff order is kept as is, and staff terminated before the roster
            ' start are left out.
            Dim lERow As Integer
            For lERow = 0 To GetStaffEntryCount(mTSStaff) - 1
                If IsTerminatedBefore(mTSStaff(lERow), lRoster.RosterStartDate) Then Continue For
                mPays.StaffCodeOrderFromRoster.Add(mTSStaff(lERow).Code)
            Next lERow
        End If

        RefreshTimesheetNotes()

        ' Set last, so the flag shows that pays, staff order and notes are all in place.
        mbPayUseInited = True

    End Sub

End Class
End Namespace

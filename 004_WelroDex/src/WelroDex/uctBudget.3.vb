' Hosts the roster budget and costing display: RefreshMe rebuilds the costing data behind a
' progress panel, sets the maximum budget for the roster date, and then calls LoadData. FillWages
' and FillHours bind the grid to wage or hours tables and set the totals labels. The shared flag
' mbFirstSweep divides the progress bar into two halves, one for each build stage.
Imports ObsaTo

Namespace WelroDex
Partial Public Class uctBudget
    Inherits UserControl

    Public Sub RefreshMe(RosterMayHaveChanged As Boolean)
        Dim Supes As clRoster
        ' Starts in the first half of the progress bar; it is cleared before the second build
        ' stage.
        mbFirstSweep = True
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            pnlCalc.Visible = True
        End If
        ' Hides the budget and commands while the build runs; the same controls are shown again
        ' further down, unless a capture is in progress.
        CType(GetBudgetPanel(Me), Control).Visible = False
        GetWagesCommandsGroup(Me).Visible = False
        pbrCalc.Value = 0
        pbrCalc.Refresh()
        Refresh()
        ' Lets the form repaint the reset progress bar before the long build starts.
        Application.DoEvents()
        ' Detached so that loading the stored budget into updMaxBudget does not run
        ' updMaxBudget_ValueChanged; it is attached again after both branches.
        RemoveHandler updMaxBudget.ValueChanged, AddressOf updMaxBudget_ValueChanged
        If RosterMayHaveChanged Then
            Supes = New clRoster
            msubUse = New clSubmitted
            AddHandler msubUse.ProgressChanged, AddressOf ProgressChanged
            Supes = CType(BuildPrintableRoster(App.RosterHelpers.RosterDate, mRosterAPIv2_0), clRoster)
            ' Progress from here on maps to the 50–100 range in UpdateProgress.
            mbFirstSweep = False
            RemoveHandler msubUse.ProgressChanged, AddressOf ProgressChanged
            AddHandler msubUse.ProgressChanged, AddressOf ProgressChanged
            msubUse = CreateCostingSubmitted(Me.ParentForm, Cloud.Session.modSession.Username, mSubmitted, Supes, App.RosterHelpers.CurrentStaff)
            RemoveHandler msubUse.ProgressChanged, AddressOf ProgressChanged
            ' The maximum budget is read from the Days entry for the roster date in both branches.
            updMaxBudget.Value = CDec(CType(GetDayEntry(mRosterAPIv2_0.Days, App.RosterHelpers.RosterDate), ObsaTo.Core.Roster.Day).Budget)
        Else
            updMaxBudget.Value = CDec(CType(GetDayEntry(mRosterAPIv2_0.Days, App.RosterHelpers.RosterDate), ObsaTo.Core.Roster.Day).Budget)
        End If
        AddHandler updMaxBudget.ValueChanged, AddressOf updMaxBudget_ValueChanged
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            CType(GetBudgetPanel(Me), Control).Visible = True
            GetWagesCommandsGroup(Me).Visible = True
            lblDollar.Visible = _comodFiles.GlobalSettings.Roster.EnableBudgetDollarCheck
        End If
        pnlCalc.Visible = False
        ' The budget input and its label appear only when the budget dollar check is enabled.
        updMaxBudget.Visible = _comodFiles.GlobalSettings.Roster.EnableBudgetDollarCheck
        lblMaxBudget.Visible = _comodFiles.GlobalSettings.Roster.EnableBudgetDollarCheck
        DisableFinancials()
        Call LoadData()
    End Sub

    Private Sub FillWages()
        Dim WeeklyWage As Single = 0.0F
        Dim WeeklyHours As Single = 0.0F

        ' After this call, WeeklyWage and WeeklyHours are read as totals; the hours arrive in
        ' minutes.
        dtCosting = FillWagesDT(msubUse, msDepartmentFilter, WeeklyWage, WeeklyHours, Nothing)
        grdCosting.DataSource = dtCosting
        lblWeeklyTotal.Text = Format(WeeklyWage, "#,##0")
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            lblWeeklyTotalHeading.Text = "Roster Total " & IIf(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight: ", "Week: ")
            ' Right-aligns the total 10 pixels from the parent's edge and places the heading
            ' directly to its left.
            lblWeeklyTotal.Left = lblWeeklyTotal.Parent.Width - 10 - lblWeeklyTotal.Width
            lblWeeklyTotalHeading.Left = lblWeeklyTotal.Left - lblWeeklyTotalHeading.Width
        End If
        Dim weeklyCostPerHr As Single = 0.0F
        Dim weeklyHrs As Single = WeeklyHours / 60.0F
        ' The guard avoids dividing by zero; for example, a wage of 3000 over 6000 minutes (100
        ' hours) gives "30.00".
        If weeklyHrs > 0.0F Then weeklyCostPerHr = WeeklyWage / weeklyHrs
        lblCostPerHour.Text = Format(weeklyCostPerHr, "0.00")

        If AppSettings.ControlHelpers.CaptureInProgress Then
            lblDollar.Text = CStr(GetLocalizedText(1004566))
        Else
            lblCostPerHour.Left = lblCostPerHour.Parent.Width - 10 - lblCostPerHour.Width
            lblDollar.Left = lblCostPerHour.Left - lblDollar.Width
        End If
        lblCostPerHour.Visible = True
        lblDollar.Visible = True
    End Sub

    Private Sub FillHours(Optional payUse As clGroups.clPayGroup = Nothing)
        Dim WeeklyWage As Single = 0.0F
        Dim WeeklyHours As Single = 0.0F
        dtCosting = FillHoursDT(msubUse, msDepartmentFilter, WeeklyWage, WeeklyHours, Nothing)
        grdCosting.DataSource = dtCosting
        ' Despite its name, this holds hours (minutes / 60), not a cost.
        Dim weeklyCostPerHr As Single = WeeklyHours / 60.0F
        If AppSettings.ControlHelpers.CaptureInProgress Then
            If Not IsPermissionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) Then
                lblWeeklyTotal.Text = "0.00"
            Else
                lblWeeklyTotal.Text = Format(WeeklyWage, "#,##0")
            End If
            lblCostPerHour.Text = Format(weeklyCostPerHr, "#,0.00")
            lblDollar.Text = CStr(GetLocalizedText(226180))
        Else
            ' Shows hours and, only with SEE_FINANCIALS, the wage; for example, 6000 minutes and
            ' 3000 give "100.00 ($ 3,000)".
            lblWeeklyTotal.Text = Format(weeklyCostPerHr, "#,0.00") & If(IsPermissionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS), " ($ " & Format(WeeklyWage, "#,##0") & ")", "")
            lblWeeklyTotalHeading.Text = "Roster Total " & IIf(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight: ", "Week: ")
            lblWeeklyTotal.Left = lblWeeklyTotal.Parent.Width - 10 - lblWeeklyTotal.Width
            lblWeeklyTotalHeading.Left = lblWeeklyTotal.Left - lblWeeklyTotalHeading.Width
            lblCostPerHour.Visible = False
            lblDollar.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the staff member has no start date, or starts on or before the last day of
    ''' the roster period (7 days, or 14 for a fortnightly roster).
    ''' </summary>
    Private Function StaffMemberHasNoStartDateOrStartDateWithinRosterPeriod(StaffIndex As Integer) As Boolean
        Dim staffMember As clStaff.Entry = App.RosterHelpers.CurrentStaff(StaffIndex)
        If Not staffMember.StartDateSet OrElse staffMember.StartDate.Date = Nothing Then
            Return True
        End If
        If App.RosterHelpers.RosterDate >= staffMember.StartDate.Date Then
            Return True
        End If

        Dim CurrentDate As Date = App.RosterHelpers.RosterDate
        Dim DaysAtEnd As Integer
        ' DaysAtEnd is inclusive, so 6 covers days 0–6.
        If _comodFiles.GarviDex.FortnightlyRoster Then DaysAtEnd = 13 Else DaysAtEnd = 6
        For currentDay As Integer = 0 To DaysAtEnd
            ' For example, with a start date two days after RosterDate, the check passes at
            ' currentDay 2; a start 20 days later returns False.
            If CurrentDate.Date >= staffMember.StartDate.Date Then
                Return True
            End If
            CurrentDate = CurrentDate.AddDays(1)
        Next

        staffMember = Nothing
        Return False
    End Function

    Private Sub ProgressChanged(Percentage As Integer)
        UpdateProgress(Percentage)
    End Sub

    Private Sub UpdateProgress(Percentage As Integer)
        ' Clamps only the upper end; values below zero pass through.
        If Percentage > 100 Then
            Percentage = 100
        End If
        If mbFirstSweep Then
            ' The first sweep maps 0–100 to 0–50, and the second maps it to 50–100, so 60 gives 30
            ' or 80.
            Percentage = CInt(Percentage / 2.0)
        Else
            Percentage = CInt(50.0 + Percentage / 2.0)
        End If
        pbrCalc.Value = Percentage
        pbrCalc.Refresh()
        Refresh()

        Application.DoEvents()
    End Sub
End Class
End Namespace

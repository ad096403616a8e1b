' Builds one department's weekly or fortnightly sales, wages, wage-percentage, hours and
' sales-per-labour-hour figures, each as a list with one value per roster day. Raw figures come
' from the day entries of the ObsaTo roster, keyed by date, and from the submitted timesheet data
' (clSubmitted), keyed by day offset and department. Derived lists (variances, percentages, sales
' per labour hour) are computed from lists filled earlier, so the Add methods must run in the
' order the full constructor uses. Every loop runs to offset 6, or to 13 when
' GarviDex.FortnightlyRoster is set, so each filled list holds 7 or 14 entries.
Namespace WelroDex
Public Class clRosterSales

    ''' <summary>
    ''' Every list below is indexed by day offset from the roster start date, so index 0 is the
    ''' first roster day.
    ''' </summary>
    Public Property DepartmentName As String
    Public Property ProjectedSales As List(Of Double)
    Public Property ProjectedXLottoSales As List(Of Double)
    Public Property ActualSales As List(Of Double)
    Public Property ActualXLottoSales As List(Of Double)
    ''' <summary>
    ''' SalesVariance, WagesVariance, WagePercentVariance and HoursVariance hold actual minus
    ''' projected or rostered.
    ''' </summary>
    Public Property SalesVariance As List(Of Double)
    Public Property ProjectedWages As List(Of Double)
    Public Property ActualWages As List(Of Double)
    Public Property WagesVariance As List(Of Double)
    Public Property ProjectedWagePercent As List(Of Double)
    Public Property ActualWagePercent As List(Of Double)
    Public Property WagePercentVariance As List(Of Double)
    Public Property RosteredHours As List(Of Double)
    Public Property ActualHours As List(Of Double)
    Public Property HoursVariance As List(Of Double)

    ''' <summary>
    ''' SalesPerLabourHourVariance is the reverse of the other variances: projected minus actual.
    ''' </summary>
    Public Property ProjectedSalesPerLabourHour As List(Of Double)
    Public Property ActualSalesPerLabourHour As List(Of Double)
    Public Property SalesPerLabourHourVariance As List(Of Double)

    ''' <summary>
    ''' Creates empty lists only; the Add methods must fill the source lists before the derived
    ''' ones, or the derived loops index past the end of an empty list.
    ''' </summary>
    Public Sub New(ByVal DepartmentName As String)
        Me.DepartmentName = DepartmentName

        ProjectedSalesPerLabourHour = New List(Of Double)
        ActualSalesPerLabourHour = New List(Of Double)
        SalesPerLabourHourVariance = New List(Of Double)

        ProjectedSales = New List(Of Double)
        ProjectedXLottoSales = New List(Of Double)
        ActualSales = New List(Of Double)
        ActualXLottoSales = New List(Of Double)
        SalesVariance = New List(Of Double)
        ProjectedWages = New List(Of Double)
        ActualWages = New List(Of Double)
        WagesVariance = New List(Of Double)
        ProjectedWagePercent = New List(Of Double)
        ActualWagePercent = New List(Of Double)
        WagePercentVariance = New List(Of Double)
        RosteredHours = New List(Of Double)
        ActualHours = New List(Of Double)
        HoursVariance = New List(Of Double)
    End Sub

    ''' <summary>
    ''' Fills every list in dependency order: each variance or ratio step reads only lists filled by
    ''' earlier calls, so moving a call earlier would throw on an empty list.
    ''' </summary>
    Public Sub New(ByVal DepartmentName As String, ByVal RosterStartDate As Date, ByVal mRoster As clRoster, ByVal mRosterAPIv1_0 As SolriNia.Core.Roster, ByVal mRosterAPIv2_0 As ObsaTo.Core.Roster, ByVal ProjectedWages As clSubmitted, ByVal ActualWages As clSubmitted, ByVal IncludedRoles As List(Of String), Optional ByVal ForceShowDollars As Boolean = False)
        ProjectedSales = New List(Of Double)
        ProjectedXLottoSales = New List(Of Double)
        ActualSales = New List(Of Double)
        ActualXLottoSales = New List(Of Double)
        SalesVariance = New List(Of Double)
        Me.ProjectedWages = New List(Of Double)
        Me.ActualWages = New List(Of Double)
        WagesVariance = New List(Of Double)
        ProjectedWagePercent = New List(Of Double)
        ActualWagePercent = New List(Of Double)
        WagePercentVariance = New List(Of Double)
        RosteredHours = New List(Of Double)
        ActualHours = New List(Of Double)
        HoursVariance = New List(Of Double)

        ProjectedSalesPerLabourHour = New List(Of Double)
        ActualSalesPerLabourHour = New List(Of Double)
        SalesPerLabourHourVariance = New List(Of Double)

        Me.DepartmentName = DepartmentName
        AddProjectedSales(DepartmentName, RosterStartDate, mRoster, mRosterAPIv1_0, mRosterAPIv2_0)
        AddActualSales(DepartmentName, RosterStartDate, ActualWages, mRoster, mRosterAPIv1_0, mRosterAPIv2_0)
        AddSalesVariance()
        AddProjectedWages(DepartmentName, ProjectedWages, ForceShowDollars)
        AddActualWages(DepartmentName, ActualWages, ForceShowDollars)
        AddWagesVariance()
        AddProjectedWagePercentage()
        AddActualWagePercentage()
        AddWagePercentVariance()
        AddRosteredHours(DepartmentName, RosterStartDate, mRoster, mRosterAPIv1_0, mRosterAPIv2_0, IncludedRoles)
        AddActualHours(DepartmentName, ActualWages, IncludedRoles)
        AddHoursVariance()
        AddProjectedSalesPerLabourHour()
        AddActualSalesPerLabourHour()
        AddSalesPerLabourHourVariance()
    End Sub

    Public Sub AddProjectedSales(ByVal DepartmentName As String, ByVal RosterStartDate As Date, ByVal mRoster As clRoster, ByVal mRosterAPIv1_0 As SolriNia.Core.Roster, ByVal mRosterAPIv2_0 As ObsaTo.Core.Roster)
        ProjectedSales.Clear()
        ' Last day offset: 6 for a weekly roster (7 days), 13 for a fortnightly one (14 days).
        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For i As Integer = 0 To mEndOfRoster
            ' Days is looked up by the calendar date of each offset, so the roster must hold an
            ' entry for every date in the period.
            Dim mRow As ObsaTo.Core.Roster.Day = mRosterAPIv2_0.Days.Item(RosterStartDate.AddDays(i))
            ProjectedSales.Add(mRow.DepartmentInfo(DepartmentName).ProjectedSales)
        Next
    End Sub

    Public Sub AddActualSales(ByVal DepartmentName As String, ByVal RosterStartDate As Date, ByVal mSubmittedInfo As clSubmitted, ByVal mRoster As clRoster, ByVal mRosterAPIv1_0 As SolriNia.Core.Roster, ByVal mRosterAPIv2_0 As ObsaTo.Core.Roster)
        ActualSales.Clear()
        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For i As Integer = 0 To mEndOfRoster
            ' A non-zero override on the roster day takes precedence over the submitted actual
            ' sales; an override of exactly zero counts as "no override".
            If mRosterAPIv2_0.Days(RosterStartDate.AddDays(i)).DepartmentInfo(DepartmentName).OverrideActualSales <> 0 Then
                ActualSales.Add(mRosterAPIv2_0.Days(RosterStartDate.AddDays(i)).DepartmentInfo(DepartmentName).OverrideActualSales)
            Else
                ActualSales.Add(mSubmittedInfo.ActualSales(i, DepartmentName))
                ' With ShowXLottoFigures on, the store-wide figure divided by 0.3 is added to the
                ' department's submitted sales, e.g. a WholeOfStore value of 30 adds 100. Days
                ' that used a department override skip this addition.
                If GarviDex.ShowXLottoFigures Then
                    If mRosterAPIv2_0.Days(RosterStartDate.AddDays(i)).DepartmentInfo("WholeOfStore").OverrideActualSales <> 0 Then
                        ' Replaces the entry just added, so the adjusted value keeps the same
                        ' index as the day.
                        ActualSales(ActualSales.Count - 1) += mRosterAPIv2_0.Days(RosterStartDate.AddDays(i)).DepartmentInfo("WholeOfStore").OverrideActualSales / 0.3
                    Else
                        ActualSales(ActualSales.Count - 1) += mSubmittedInfo.ActualSales(i, "WholeOfStore") / 0.3
                    End If
                End If
            End If
        Next
    End Sub

    Public Sub AddSalesVariance()
        SalesVariance.Clear()
        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For i As Integer = 0 To mEndOfRoster
            ' Requires both ActualSales and ProjectedSales to already hold an entry for every day
            ' offset.
            SalesVariance.Add(ActualSales(i) - ProjectedSales(i))
        Next
    End Sub

    Public Sub AddProjectedWages(ByVal DepartmentName As String, ByVal mUseSub As clSubmitted, ByVal ForceShowDollars As Boolean)
        ProjectedWages.Clear()
        Dim Divider As Single = 0
        ' The spread amount is divided evenly over the 7 or 14 days, e.g. 100 on a weekly roster
        ' gives about 14.2857 per day.
        If GlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0 Then
            Divider = GlobalSettings.Roster.SpreadAmountAcrossBudgets / IIf(GarviDex.FortnightlyRoster, 14, 7)
        End If
        ' The last day gets the remainder instead of the even share, so the day shares add back to
        ' the spread amount despite Single rounding: 100 − 14.2857 × 6 ≈ 14.2858.
        Dim Temp As Single = GlobalSettings.Roster.SpreadAmountAcrossBudgets - (Divider * IIf(GarviDex.FortnightlyRoster, 13, 6))

        Dim DepartmentNames = New List(Of String)
        If GarviDex.UseCostCentres AndAlso GarviDex.ForceSalesByCostCentre Then
            DepartmentNames = Clone(GarviDex.CostCentres)
        Else
            DepartmentNames = Clone(GarviDex.GetAllDepartmentNames)
        End If

        ' When sales are by department, each department gets an equal part of both the daily share
        ' and the remainder, e.g. with 4 departments the weekly 100 above becomes about 3.57 per
        ' day.
        If SiteSettings.SiteLevelSalesByDepartment AndAlso DepartmentNames.Count > 0 Then
            Divider /= DepartmentNames.Count
            Temp /= DepartmentNames.Count
        End If

        ' Chooses the customised award from the timesheet or from the batch stored under the empty
        ' key; it is passed to every TotalWage call below.
        Dim UseCustomisedAward As ObsaTo.Core.CustomisedAward = UseCustomisedAwardFromTimesheetOrServer(mUseSub, CustomisedAwardBatches.Items("").CustomisedAward)

        Dim mRow As clSubmitted.clRow
        Dim l As Integer

        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For i As Integer = 0 To mEndOfRoster
            Dim DayBudget As Single = Divider
            If i = IIf(GarviDex.FortnightlyRoster, 13, 6) Then
                DayBudget = Temp
            End If

            Dim Budget As Single = 0
            For j As Integer = 0 To mUseSub.Rows.Count - 1
                mRow = mUseSub.Rows(j)
                ' IndexOf returns -1 when the staff code has no staff record; such rows are never
                ' skipped.
                l = mUseSub.Staff.IndexOf(mRow.StaffCode, True)
                ' Rows for a known staff member for which CanViewStaffEntry returns True are
                ' passed over and add nothing to the budget.
                If l <> -1 AndAlso Global.RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, mUseSub.Staff(l), False, False) Then Continue For

                ' Cost-centre mode counts only staff in this cost centre, and department mode only
                ' staff in this department, both priced for this department. Otherwise every row's
                ' full wage for the day is counted, with no department filter.
                If GarviDex.UseCostCentres AndAlso GarviDex.ForceSalesByCostCentre Then
                    If InCostCentre(mUseSub.Staff, mRow.StaffCode, DepartmentName) Then
                        Budget += mRow.Days(i).TotalWage(DepartmentName, mUseSub.Columns, UseCustomisedAward, True)
                    End If
                ElseIf SiteSettings.SiteLevelSalesByDepartment Then
                    If InDepartment(mRow.StaffCode, DepartmentName) Then
                        Budget += mRow.Days(i).TotalWage(DepartmentName, mUseSub.Columns, UseCustomisedAward, True)
                    End If
                Else
                    Budget += mRow.Days(i).TotalWage("", mUseSub.Columns, UseCustomisedAward, True)
                End If
            Next
            ' Applies the percentage loading, then adds the day's spread share, e.g. wages 1000
            ' with a 10 percent loading and a share of 14.29 give 1114.29.
            Budget += Budget * (GlobalSettings.Roster.PercentageBudgetLoading / 100) + DayBudget
            ProjectedWages.Add(Budget)
        Next
    End Sub

    Public Sub AddActualWages(ByVal DepartmentName As String, ByVal mUseSub As clSubmitted, ByVal ForceShowDollars As Boolean)
        ActualWages.Clear()
        Dim Divider As Single = 0
        If GlobalSettings.Roster.SpreadAmountAcrossBudgets <> 0 Then
            Divider = GlobalSettings.Roster.SpreadAmountAcrossBudgets / IIf(GarviDex.FortnightlyRoster, 14, 7)
        End If
        Dim Temp As Single = GlobalSettings.Roster.SpreadAmountAcrossBudgets - (Divider * IIf(GarviDex.FortnightlyRoster, 13, 6))

        Dim mUseCostCentres As List(Of String) = New List(Of String)
        If GarviDex.UseCostCentres AndAlso GarviDex.ForceSalesByCostCentre Then
            mUseCostCentres = Clone(GarviDex.CostCentres)
        Else
            mUseCostCentres = Clone(GarviDex.GetAllDepartmentNames)
        End If

        If SiteSettings.SiteLevelSalesByDepartment AndAlso mUseCostCentres.Count > 0 Then
            Divider /= mUseCostCentres.Count
            Temp /= mUseCostCentres.Count
        End If

        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For j As Integer = 0 To mEndOfRoster
            Dim DayBudget As Single = Divider
            If j = IIf(GarviDex.FortnightlyRoster, 13, 6) Then
                DayBudget = Temp
            End If
            ' The same loading and day share are passed to the submitted data, which works out the
            ' actual wage for day offset j.
            Dim Temp2 As Single = mUseSub.ActualWages(mUseSub.Staff, j, DepartmentName, GlobalSettings.Roster.PercentageBudgetLoading, DayBudget, "")
            ActualWages.Add(Temp2)
        Next
    End Sub

    Public Sub AddWagesVariance()
        WagesVariance.Clear()
        For j As Integer = 0 To IIf(GarviDex.FortnightlyRoster, 13, 6)
            ' Requires both wage lists to be filled for every day offset.
            WagesVariance.Add(ActualWages(j) - ProjectedWages(j))
        Next
    End Sub

    Public Sub AddProjectedWagePercentage()
        ProjectedWagePercent.Clear()
        For j As Integer = 0 To IIf(GarviDex.FortnightlyRoster, 13, 6)
            Dim mWage As Single = ProjectedWages(j)
            Dim mSales As Single = ProjectedSales(j)
            ' A day with no sales records 0 percent instead of dividing by zero.
            If mSales = 0 Then
                ProjectedWagePercent.Add(0)
                Continue For
            End If
            Try
                ' Wages as a percentage of sales, e.g. 300 of wages on 1000 of sales gives 30. If
                ' the calculation throws, 100 is recorded instead.
                ProjectedWagePercent.Add(mWage / mSales * 100)
            Catch ex As Exception
                ProjectedWagePercent.Add(100)
            End Try
        Next
    End Sub

    Public Sub AddActualWagePercentage()
        ActualWagePercent.Clear()
        For j As Integer = 0 To IIf(GarviDex.FortnightlyRoster, 13, 6)
            Dim mWage As Single = ActualWages(j)
            Dim mSales As Single = ActualSales(j)
            ' As for projected figures, zero actual sales gives 0 percent, and a failed division
            ' gives 100.
            If mSales = 0 Then
                ActualWagePercent.Add(0)
                Continue For
            End If
            Try
                ActualWagePercent.Add(mWage / mSales * 100)
            Catch ex As Exception
                ActualWagePercent.Add(100)
            End Try
        Next

    End Sub

    Public Sub AddWagePercentVariance()
        WagePercentVariance.Clear()
        For j As Integer = 0 To IIf(GarviDex.FortnightlyRoster, 13, 6)
            ' Needs both percentage lists, and therefore all four sales and wage lists, to be
            ' filled first.
            WagePercentVariance.Add(ActualWagePercent(j) - ProjectedWagePercent(j))
        Next

    End Sub

    Public Sub AddRosteredHours(ByVal DepartmentName As String, ByVal RosterStartDate As Date, ByVal mRoster As clRoster, ByVal mRosterAPIv1_0 As SolriNia.Core.Roster, ByVal mRosterAPIv2_0 As ObsaTo.Core.Roster, ByVal IncludedRoles As List(Of String))
        RosteredHours.Clear()
        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For i As Integer = 0 To mEndOfRoster
            ' Rostered minutes for the chosen roles in this department, with break minutes handled
            ' by the site's break settings, converted to hours by dividing by 60 (e.g. 450 minutes
            ' gives 7.5).
            RosteredHours.Add(Rostering.Calculations.RosterCalculations2.TotalMinutesForRoleAndDepartment(mRosterAPIv2_0.Days.Item(RosterStartDate.AddDays(i)), DepartmentName, IncludedRoles, SiteSettings.Breaks.Use, SiteSettings.Breaks.InsertWhenLongerThan, SiteSettings.Breaks.InsertMinutes) / 60)
        Next
    End Sub

    Public Sub AddActualHours(ByVal DepartmentName As String, ByVal mSubmittedInfo As clSubmitted, ByVal IncludedRoles As List(Of String))
        ActualHours.Clear()
        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For i As Integer = 0 To mEndOfRoster
            ' Actual hours come from the submitted data for the same day offset, department and
            ' roles as the rostered hours.
            ActualHours.Add(mSubmittedInfo.ActualHours(i, DepartmentName, IncludedRoles))
        Next
    End Sub

    Public Sub AddHoursVariance()
        HoursVariance.Clear()
        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For j As Integer = 0 To mEndOfRoster
            ' Positive values mean more hours were worked than rostered.
            HoursVariance.Add(ActualHours(j) - RosteredHours(j))
        Next
    End Sub

    Public Sub AddProjectedSalesPerLabourHour()
        ProjectedSalesPerLabourHour.Clear()
        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For j As Integer = 0 To mEndOfRoster
            Dim mSales As Single = ProjectedSales(j)
            Dim mHours As Single = RosteredHours(j)
            ' A day with no rostered hours records 0 instead of dividing by zero.
            If mHours = 0 Then
                ProjectedSalesPerLabourHour.Add(0)
                Continue For
            End If
            ' Sales earned per rostered hour, e.g. 1200 of sales over 40 hours gives 30.
            ProjectedSalesPerLabourHour.Add(mSales / mHours)
        Next
    End Sub

    Public Sub AddActualSalesPerLabourHour()
        ActualSalesPerLabourHour.Clear()
        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For j As Integer = 0 To mEndOfRoster
            Dim mSales As Single = ActualSales(j)
            Dim mHours As Single = ActualHours(j)
            ' A day with no actual hours records 0.
            If mHours = 0 Then
                ActualSalesPerLabourHour.Add(0)
                Continue For
            End If
            ActualSalesPerLabourHour.Add(mSales / mHours)
        Next
    End Sub

    Public Sub AddSalesPerLabourHourVariance()
        SalesPerLabourHourVariance.Clear()
        Dim mEndOfRoster As Integer = IIf(GarviDex.FortnightlyRoster, 13, 6)
        For j As Integer = 0 To mEndOfRoster
            ' Projected minus actual, so a positive value means actual sales per hour came in
            ' below projection.
            SalesPerLabourHourVariance.Add(ProjectedSalesPerLabourHour(j) - ActualSalesPerLabourHour(j))
        Next
    End Sub

End Class
End Namespace

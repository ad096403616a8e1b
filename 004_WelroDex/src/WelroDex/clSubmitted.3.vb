' Turns one staff member's timesheet data and an accrual rule into a list of dated accrual
' entries, and refreshes the submission's staff snapshot, wage rates and terminations for a pay
' period. GetAPIAccrualInfo first adds hour-based entries from the staff member's row in Rows,
' then adds fixed, pro-rata or anniversary entries chosen by the accrual basis; the state-based
' case calls AnniversaryReachedInPeriod. UpdateWageRatesAndTerminations replaces Staff, WageRates
' and Terminations wholesale, so it must run before anything reads those members. The
' MinutesPaidForDepartment(s) properties sum per-row department split minutes over the rows.
Imports System.Xml.Serialization

Namespace WelroDex
Partial Public Class clSubmitted

  ' Repeats the Staff field of clSubmitted.vb (line 35), the copy that is built.
#If False Then
  <XmlElement(Namespace:="StaffNS")>
  Public Staff As clStaff
#End If

  ''' <summary>
  ''' Returns an empty list when nothing applies. Each entry's date takes its calendar day from the
  ''' period (usually tsEndDate) and its time from the current clock.
  ''' </summary>
  Public Function GetAPIAccrualInfo(ByVal staffCode As String, ByVal staffStartDateSet As Boolean, ByVal staffStartDate As Date, ByVal staffState As ObsaTo.Core.State,
    ByVal staffAvgWeeklyHrs As Single, ByVal payUse As clGroups.clPayGroup, ByVal payGroupName As String, ByVal accrual As clGroups.clAccrual,
    ByVal tsStartDate As Date, ByVal tsEndDate As Date, ByVal isWeekly As Boolean) As List(Of clSubmitted.clAPIAccrual)

    ' A value of -1 means the accrual names no extra timesheet column, or the pay group has no
    ' column with that name.
    Dim intColIndex As Integer = -1
    If accrual.AddTSCol <> "" Then intColIndex = payUse.IndexOfColumn(accrual.AddTSCol)
    Dim APIAccruals As New List(Of clSubmitted.clAPIAccrual)

    ' The row lookup is only done for per-hour accrual or when a matching column exists; a staff
    ' code with no row adds no hour-based entries.
    If accrual.Basis = enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked _
    OrElse intColIndex <> -1 Then
      Dim intSTRIndex As Integer = Rows.IndexOf(staffCode)
      If intSTRIndex <> -1 Then
        Dim sngAltHrsToRateAccruePay As Single = 0
        ' sngAltHrsToRateAccruePay starts at zero and is only non-zero afterwards if
        ' HoursToAccrueOn writes a value back into it.
        Dim sngHoursPaidToAccrueOn As Single = Rows(intSTRIndex).HoursToAccrueOn(payUse, payGroupName, intColIndex, sngAltHrsToRateAccruePay)
        'Do we need to add time for work performed?
        If accrual.Basis = enmAccrualBasis.accrue_fixed_hours_per_non_overtime_hour_worked AndAlso sngHoursPaidToAccrueOn <> 0 Then
          ' Minutes are hours times the per-hour minutes, e.g. 38 hours × 2 = 76, passed through
          ' Format with a string-table pattern and converted back to Single.
          APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(sngHoursPaidToAccrueOn * accrual.Minutes, StringTable.StringTable.GetMessageText(4932))),
            New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second),
            StringTable.StringTable.GetMessageText(5156)))
        End If
        'Do we need to add time worked with specified rate?
        If sngAltHrsToRateAccruePay <> 0 Then
          APIAccruals.Add(New clSubmitted.clAPIAccrual(sngAltHrsToRateAccruePay,
              New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second),
              StringTable.StringTable.GetMessageText(5230) & If(intColIndex = -1, StringTable.StringTable.GetMessageText(5286), payUse.Columns(intColIndex).NameOrAlias)))
        End If
      End If
    End If

    ' Bases not listed here add only the hour-based entries above.
    Select Case accrual.Basis
      Case enmAccrualBasis.accrue_fixed_hours_per_week
        ' Nothing is added when the start date is unset or later than the period end.
        If staffStartDateSet AndAlso staffStartDate <= tsEndDate Then
          If Not isWeekly Then
            ' A staff member employed for the whole two-week period gets two full weekly entries,
            ' one dated seven days before the end.
            If staffStartDate <= TimeSheetStartDate.Date Then
              Dim tsDate As Date = tsEndDate.AddDays(-7)
              APIAccruals.Add(New clSubmitted.clAPIAccrual(accrual.Minutes,
                New Date(tsDate.Year, tsDate.Month, tsDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210132)))
              APIAccruals.Add(New clSubmitted.clAPIAccrual(accrual.Minutes,
                New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210132)))
            Else
              ' The day count includes both ends: a start 9 days before tsEndDate gives 10. CInt
              ' rounds any fraction left by time-of-day parts.
              Dim intDays = CInt((tsEndDate - staffStartDate).TotalDays + 1)
              'Are they starting after being employed for a week?
              If intDays > 7 Then
                Dim tsDate As Date = tsEndDate.AddDays(-7)
                ' With 10 days, the earlier week gets (10 - 7) / 7 = 3/7 of the weekly minutes and
                ' the last week gets the full amount.
                Dim sngTime As Single = CSng((intDays - 7) / 7 * accrual.Minutes)
                APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(sngTime, StringTable.StringTable.GetMessageText(4932))),
                  New Date(tsDate.Year, tsDate.Month, tsDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210132)))
                APIAccruals.Add(New clSubmitted.clAPIAccrual(accrual.Minutes,
                  New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210132)))
              Else
                ' When no more than a week is worked, only a pro-rata entry is added; 3 days gives
                ' 3/7 of the weekly minutes.
                Dim sngTime As Single = CSng(intDays / 7 * accrual.Minutes)
                APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(sngTime, StringTable.StringTable.GetMessageText(4932))),
                  New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210132)))
              End If
            End If
          ElseIf staffStartDate <= TimeSheetStartDate.Date Then
            ' On a weekly sheet, a staff member employed before the sheet start gets one full
            ' week.
            APIAccruals.Add(New clSubmitted.clAPIAccrual(accrual.Minutes,
              New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210132)))
          Else
            Dim intDays = CInt((tsEndDate - staffStartDate).TotalDays + 1)
            Dim sngTime As Single = CSng(intDays / 7 * accrual.Minutes)
            APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(sngTime, StringTable.StringTable.GetMessageText(4932))),
              New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210132)))
          End If
        End If
      Case enmAccrualBasis.accrue_fixed_hours_per_fortnight
        If staffStartDateSet AndAlso staffStartDate <= tsEndDate Then
          If Not isWeekly Then
            If staffStartDate <= TimeSheetStartDate.Date Then
              APIAccruals.Add(New clSubmitted.clAPIAccrual(accrual.Minutes,
                New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210176)))
            Else
              Dim intDays = CInt((tsEndDate - staffStartDate).TotalDays + 1)
              ' A partial fortnight is prorated over 14 days, e.g. 5 days gives 5/14 of the
              ' fortnightly minutes.
              Dim sngTime As Single = CSng(intDays / 14 * accrual.Minutes)
              APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(sngTime, StringTable.StringTable.GetMessageText(4932))),
                New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210176)))
            End If
          Else
            If staffStartDate <= TimeSheetStartDate.Date Then
              ' A weekly sheet gets half the fortnightly amount per week.
              APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(accrual.Minutes / 2, StringTable.StringTable.GetMessageText(4932))),
                New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210176)))
            Else
              Dim intDays = CInt((tsEndDate - staffStartDate).TotalDays + 1)
              Dim sngTime As Single = CSng(intDays / 7 * accrual.Minutes)
              ' Dividing the 7-day proportion by 2 gives the same days/14 proration as the
              ' fortnightly case.
              APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(sngTime / 2, StringTable.StringTable.GetMessageText(4932))),
                New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second), StringTable.StringTable.GetMessageText(210176)))
            End If
          End If
        End If
      Case enmAccrualBasis.nz_accrue_fixed_days_per_year_worked_from_date
        If staffStartDateSet Then
          ' The first grant falls six months after the start. A start on 15 Mar 2020 gives 15 Sep
          ' 2020, and a period starting in 2023 moves the date to 15 Sep 2023 for the yearly
          ' check.
          Dim NZaccrueDate As Date = staffStartDate.AddMonths(6).Date
          Dim NZyearDif As Integer = tsStartDate.Year - NZaccrueDate.Year
          Dim NZaccrueDate2 As Date = NZaccrueDate.AddYears(NZyearDif)
          ' The first branch fires when the six-month date itself falls in the period. The second
          ' fires for later years, once a full year past that date has ended within the period,
          ' when its same-year anniversary falls inside the period.
          If NZaccrueDate.Date >= tsStartDate.Date AndAlso NZaccrueDate.Date <= tsEndDate.Date Then
            APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(accrual.Minutes, StringTable.StringTable.GetMessageText(4932))),
                New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second),
                StringTable.StringTable.GetMessageText(210230)))
          ElseIf NZaccrueDate.AddYears(1).Date <= tsEndDate.Date AndAlso NZaccrueDate2.Date >= tsStartDate.Date AndAlso NZaccrueDate2.Date <= tsEndDate.Date Then
            APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(accrual.Minutes, StringTable.StringTable.GetMessageText(4932))),
                New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second),
                StringTable.StringTable.GetMessageText(210286)))
          End If
        End If
      Case enmAccrualBasis.top_up_days_each_year_worked
        If staffStartDateSet Then
          ' A start date inside the period adds an initial entry dated on the start date itself.
          If staffStartDate.Date >= tsStartDate.Date AndAlso staffStartDate.Date <= tsEndDate.Date Then
            APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(accrual.Minutes, StringTable.StringTable.GetMessageText(4932))),
                New Date(staffStartDate.Year, staffStartDate.Month, staffStartDate.Day, Now.Hour, Now.Minute, Now.Second),
                StringTable.StringTable.GetMessageText(210350)))
          End If
          ' Each later yearly anniversary is checked in turn, and any that fall inside the period
          ' add an entry dated at the period end. The loop stops at the first anniversary past
          ' tsEndDate.
          Dim startDate As Date = staffStartDate.Date
          While startDate < tsEndDate
            startDate = startDate.AddYears(1)
            If startDate > tsEndDate Then Exit While
            If startDate.Date >= tsStartDate.Date AndAlso startDate.Date <= tsEndDate.Date Then
              APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(accrual.Minutes, StringTable.StringTable.GetMessageText(4932))),
                  New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second),
                  StringTable.StringTable.GetMessageText(210286)))
            End If
          End While
        End If
      Case enmAccrualBasis.state_based_accrue_weeks_per_year_worked
        ' Requires a known start date, a non-zero state and positive average weekly hours. The
        ' amount is weeks × weekly hours × 60, e.g. 4 × 38 × 60 = 9120 minutes.
        If staffStartDateSet AndAlso staffState <> 0 AndAlso staffAvgWeeklyHrs > 0 Then
          Dim staffStartDateDate As Date = staffStartDate.Date
          ' Nothing is added before the first full year has passed, even if an anniversary date
          ' falls in the period.
          If staffStartDateDate.AddYears(1) <= tsEndDate.Date AndAlso AnniversaryReachedInPeriod(staffStartDateDate, tsStartDate, tsEndDate) Then
            APIAccruals.Add(New clSubmitted.clAPIAccrual(CSng(Format(accrual.StateWeeks(staffState) * staffAvgWeeklyHrs * 60, StringTable.StringTable.GetMessageText(4932))),
                New Date(tsEndDate.Year, tsEndDate.Month, tsEndDate.Day, Now.Hour, Now.Minute, Now.Second),
                StringTable.StringTable.GetMessageText(210350)))
          End If
        End If
    End Select

    Return APIAccruals
  End Function

  ''' <summary>
  ''' Builds the anniversary in startDate's year, clamping the day to the month's length (29 Feb
  ''' becomes 28 Feb in a non-leap year). It moves a year ahead if that date is earlier. For
  ''' example, anniversary 10 Jun with period 3–16 Jun 2024 gives true; with period 20 Dec 2024 to 2
  ''' Jan 2025 it checks 10 Jun 2025 and gives false.
  ''' </summary>
  Public Shared Function AnniversaryReachedInPeriod(ByVal anniversary As Date, ByVal startDate As Date,
    ByVal endDate As Date) As Boolean

    Dim AnnivDate As Date = New Date(startDate.Year, anniversary.Month,
      Math.Min(anniversary.Day, Date.DaysInMonth(startDate.Year, anniversary.Month)))

    If AnnivDate < startDate Then
      AnnivDate = AnnivDate.AddYears(1)
    End If

    If AnnivDate < startDate Then
      Return False
    End If
    Return AnnivDate <= endDate

  End Function

  ''' <summary>
  ''' Takes a cloned snapshot of stfUse into Staff and rebuilds WageRates and Terminations from
  ''' empty, so repeated calls do not accumulate entries. Rates are read as at dteEnd, which depends
  ''' on the pay level's rate-change setting.
  ''' </summary>
  Public Sub UpdateWageRatesAndTerminations(ByVal stfUse As clStaff, ByVal SiteName As String, StartDate As Date)

    Dim dteEnd As Date
    Dim CurBlock As clPayLevels.clLevel
    Dim CurBatch As String
    Dim intChangeType As enmActualRateChange

    'Update staff leave pay details and terminations
    Staff = Clone(Of clStaff)(stfUse)

    WageRates = New List(Of clSubmitted.clWageRate)
    Terminations = New List(Of clSubmitted.clTerm)

    ' Without pay levels, or for other change types, rates are read as at the period start.
    dteEnd = StartDate

    If PayLevels.Count > 0 Then
      CurBlock = New clPayLevels.clLevel
      ' With batches on, the site's pay group batch picks the level. If no level has that batch,
      ' CurBlock stays the empty level created above. With an unknown site or blank batch, the
      ' first level is used.
      If GarviDex.UsePayGroupBatches AndAlso SiteName <> "" Then
        Dim intSiteIndex As Integer = GarviDex.Sites.IndexOf(SiteName)
        If intSiteIndex <> -1 Then
          CurBatch = GarviDex.Sites(intSiteIndex).PayGroupBatch
        Else
          CurBatch = ""
        End If

        If CurBatch <> "" Then
          Dim intLast As Integer = PayLevels.Count - 1
          For intBatch As Integer = 0 To intLast
            If PayLevels(intBatch).Batch = CurBatch Then
              CurBlock = PayLevels(intBatch)
              Exit For
            End If
          Next
        Else
          CurBlock = PayLevels(0)
        End If
      Else
        CurBlock = PayLevels(0)
      End If
      intChangeType = CurBlock.ActualRateChange

      'Do we need to go to the end of the pay period?
      If intChangeType = enmActualRateChange.START_OF_THIS_PAY_PERIOD Then
        ' The period end is 13 days after the start for fortnightly timesheets and 6 for weekly
        ' ones.
        dteEnd = StartDate.AddDays(If(GarviDex.FortnightlyTimesheet, 13, 6))
      ElseIf intChangeType = enmActualRateChange.START_OF_NEXT_PAY_PERIOD Then
        dteEnd = StartDate
      End If
    End If

    With stfUse
      For intPsn As Integer = 0 To .Count - 1
        Dim cStf As clStaff.Entry = stfUse(intPsn)

        ' Active staff get a base rate plus alternative rates as at dteEnd. Terminated staff only
        ' get a termination record, and only when the termination date falls within the period.
        If Not IsEntryTerminated(cStf) Then
          Dim sngRate As Single = cStf.GetBaseHourlyRate(dteEnd, True, SiteName)
          AddWageRate(cStf.Code, sngRate, True, cStf.GetAltHourlyRates(dteEnd), .Item(intPsn).CentralOverrideEmailValue, True)
        Else
          ' Converting through a short date string drops the time of day, so the comparison is by
          ' calendar date.
          Dim dteTerm As Date = CDate(cStf.TermDate.ToShortDateString())
          Dim dteStart As Date = CDate(StartDate.ToShortDateString())
          Dim dteFinish As Date = dteStart.AddDays(CDbl(IIf(GarviDex.FortnightlyTimesheet, 13, 6)))
          If dteTerm >= dteStart AndAlso dteTerm <= dteFinish Then
            AddTermination(cStf.Code, cStf.TermDate)
          End If
        End If
      Next
    End With

  End Sub

  ''' <summary>
  ''' Totals split minutes for one department across every row and every day index of the timesheet,
  ''' 0–13 or 0–6.
  ''' </summary>
  Public Overloads ReadOnly Property MinutesPaidForDepartment(ByVal Department As String) As Long
    Get
      MinutesPaidForDepartment = 0

      For intRow = 0 To Rows.Count - 1
        With Rows(intRow)
          For intDay = 0 To If(GarviDex.FortnightlyTimesheet, 13, 6)
            MinutesPaidForDepartment += .TotalDepartmentPaidSplitMinutes(intDay, Department)
          Next
        End With
      Next

    End Get
  End Property

  ''' <summary>
  ''' Same total, restricted to a single day index shared by all rows.
  ''' </summary>
  Public Overloads ReadOnly Property MinutesPaidForDepartment(ByVal Department As String, ByVal DayIndex As Integer) As Long
    Get
      MinutesPaidForDepartment = 0

      For intRow = 0 To Rows.Count - 1
        With Rows(intRow)
          MinutesPaidForDepartment += .TotalDepartmentPaidSplitMinutes(DayIndex, Department)
        End With
      Next

    End Get
  End Property

  ''' <summary>
  ''' Sums, for one day index, each row's paid split minutes over the whole department list.
  ''' </summary>
  Public Overloads ReadOnly Property MinutesPaidForDepartments(ByVal Departments As List(Of String),
  ByVal DayIndex As Integer) As Long
    Get
      MinutesPaidForDepartments = 0

      For intRow = 0 To Rows.Count - 1
        With Rows(intRow)
          MinutesPaidForDepartments += .TotalDepartmentsPaidSplitMinutes(DayIndex, Departments)
        End With
      Next

    End Get
  End Property

End Class
End Namespace

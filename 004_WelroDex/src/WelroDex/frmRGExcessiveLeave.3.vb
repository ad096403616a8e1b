' Builds the rows and grid layout for a report of leave taken, one pass per selected site. GetData
' first calls MakeDataTable to replace the shared _resultTable. It then loads each site's files
' and account and hands the files to one of three leave gatherers, chosen by the source option.
' Afterwards it sets up grouping, totals and hidden columns on the grid. The GarviDex and Access
' settings are saved before the loop and put back on both the normal exit and the error path.
' AddRow appends one row to _resultTable, and GetPeriodDate maps a date to the end of its chosen
' period.
Imports WelroDex.Cloud.Session
Imports CompilerShims

Namespace WelroDex
Partial Public Class frmRGExcessiveLeave : Inherits frmRGBaseReport

#Region " Common Procedures and Functions "

  Public Sub MakeDataTable()

    ' Each call makes a new table, so every report run starts with no rows. Columns added without
    ' a type hold strings, and the Decimal and Date columns accept only convertible values or
    ' DBNull.
    _resultTable = New DataTable
    With _resultTable
      .Columns.Add("SiteName")
      .Columns.Add("StaffName")
      .Columns.Add("Department")
      .Columns.Add("PayGroup")
      .Columns.Add("LeaveType")
      .Columns.Add("TotalOccurrences", GetType(Decimal))
      .Columns.Add("AccrualCode")
      .Columns.Add("AccrualBalance", GetType(Decimal))
      .Columns.Add("AccrualBalancePeriodEnding")
      .Columns.Add("LeaveDate", GetType(Date))
      .Columns.Add("LeaveStartDateTime", GetType(Date))
      .Columns.Add("LeaveEndDateTime", GetType(Date))
      .Columns.Add("Hours", GetType(Decimal))
      .Columns.Add("StaffCode")
      .Columns.Add("SiteCode")
    End With

  End Sub

  Public Overrides Function GetData() As DataTable

    ' This must run before the gatherers are called, so that their rows go into the fresh table.
    MakeDataTable()

    Dim user = Cloud.Session.modSession.Username
    ' The settings are kept here so that both the Catch block and the normal exit can assign them
    ' back to _comodFiles once the sites have been processed.
    Dim oldLoch As clGarviDexSettings = _comodMain.Clone(_comodFiles.GarviDex)
    Dim oldAccess As clAccess = _comodMain.Clone(_comodFiles.Access)

    Me.ShowTotalsAtTop = True

    Try

      ' _siteSelection(False) is used as the site count, so p is the last zero-based index; with
      ' no sites selected p is -1 and the loop body never runs.
      Dim p As Integer = _siteSelection(False) - 1
      Dim tmp As clsSiteFiles
      Dim site As String
      Dim i As Integer

      For i = 0 To p

        site = _siteSelection.SelectedSitesList(True).Keys(i)
        tmp = RosterHelpers.GetSiteFiles(Me, site, oldLoch, oldAccess)

        ' A site whose account fails to load adds no rows, but it is still unlocked below.
        If RosterHelpers.TryLoadAccount(site) Then

          ' The progress position is one-based, e.g. the second of five sites shows 2 of 5.
          ShowProgress(i + 1, _siteSelection(False), "Processing ")

          ' Booked leave is checked before roster, and any other choice falls through to the
          ' timesheet source.
          If Me.rdBookedLeave.Checked = True Then

            'The Booked Leave file.
            GetLeaveBookings(tmp)

          ElseIf Me.rdRoster.Checked = True Then

            'The Roster file.
            GetLeaveRoster(tmp)

          Else
            'The detailed Leave Balance report.
            GetLeaveTimeSheet(tmp)

          End If

        End If

        ' This unlock runs for every site in the loop, whether or not its account loaded.
        RosterHelpers.UnlockForm(Nothing, user, True, False)

      Next

      _comodLockForm.ForceReEnableControls(Nothing)

      'Set column properties against the grid.
      With GridActions
        ' Grouping nests as site, then period ending, then staff, and only the site level forces a
        ' page break, so each site starts a new page.
        With .addColumn("SiteName", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .PageBreak = True
          .GroupBy = True
        End With

        With .addColumn("AccrualBalancePeriodEnding", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .PageBreak = False
          .GroupBy = True
        End With

        With .addColumn("StaffName", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .PageBreak = False
          .GroupBy = True
        End With

        ' Every row stores 1 here, so the total counts the leave rows in each group and in the
        ' grand total.
        With .addColumn("TotalOccurrences", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .PageBreak = False
          .GroupBy = False
          .Visible = True
          .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
        End With

        With .addColumn("LeaveDate", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .ColumnFormat = ""
        End With

        With .addColumn("LeaveStartDateTime", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .ColumnFormat = ""
        End With

        With .addColumn("LeaveEndDateTime", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .ColumnFormat = ""
        End With

        With .addColumn("Hours", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
          .ColumnFormat = ""
        End With

        With .addColumn("AccrualBalance", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .ColumnFormat = ""
          .WordWrap = True
          .WordWrapColWidth = 100
        End With

        ' Site and staff codes stay in the table but are marked private on the grid.
        With .addColumn("SiteCode", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .IsPrivate = True
        End With

        With .addColumn("StaffCode", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
          .IsPrivate = True
        End With

        .ShowGrandTotal = True
      End With

      _ReportGroup.ShowGroups = True
      _ReportGroup.FilterRow = True

    Catch ex As Exception
      ' The error path unlocks, puts back the saved settings and rethrows, so the caller still
      ' sees the failure.
      RosterHelpers.UnlockForm(Nothing, user, True, False)
      _comodFiles.GarviDex = oldLoch
      _comodFiles.Access = oldAccess
      Throw ex
    End Try

    RosterHelpers.UnlockForm(Nothing, user, True, False)

    _comodFiles.GarviDex = oldLoch
    _comodFiles.Access = oldAccess

    ' The title is refreshed only after the data and grid settings are complete.
    TitleValuesChanged(Nothing, Nothing)

    Return _resultTable

  End Function

  Public Function GetPeriodDate(ByVal UseDate As Date) As Date

    Dim p As Date

    ' Week is checked first, then month and year. With none of them checked the date is returned
    ' unchanged.
    If WeekButton.Checked Then
      p = _dateUtils.EOWDate(UseDate)
    ElseIf rdMonth.Checked Then
      p = _dateUtils.EOMDate(UseDate)
    ElseIf rdYear.Checked Then
      ' Year roll-up uses 30 June of the leave date's own calendar year, e.g. 3/03/2021 gives
      ' 30/06/2021. The date is built directly, whatever the current culture's date order.
      p = New Date(UseDate.Year, 6, 30)
    Else
      p = UseDate
    End If

    Return p

  End Function

  ''' <summary>
  ''' A value left Nothing or empty is stored as DBNull, so the typed columns (dates, hours) stay
  ''' empty rather than failing the conversion.
  ''' </summary>
  Private Shared Function ConvertNullField(ByVal Value As Object) As Object
    If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
    ' Only an empty string counts as empty, so a string of spaces is stored as it is.
    If TypeOf Value Is String AndAlso CStr(Value) = "" Then Return DBNull.Value
    Return Value
  End Function

  ''' <summary>
  '''   Need to manually add each row of data required in the report.
  ''' </summary>
  Sub AddRow(ByVal SiteName, ByVal StaffName, ByVal PayGroup, ByVal Department, ByVal LeaveType, ByVal AccrualCode, _
             ByVal AccrualBalance, ByVal PeriodEnding, ByVal LeaveDate, ByVal StartTime, ByVal EndTime, ByVal Hours, _
             ByVal StaffCode, ByVal SiteCode)

    With _resultTable
      Dim r As DataRow = .NewRow
      r("SiteName") = ConvertNullField(SiteName)
      r("StaffName") = StaffName
      r("Department") = ConvertNullField(Department)
      r("PayGroup") = ConvertNullField(PayGroup)
      r("LeaveType") = ConvertNullField(LeaveType)
      ' Each row counts as one occurrence for the total on TotalOccurrences.
      r("TotalOccurrences") = 1
      r("AccrualCode") = ConvertNullField(AccrualCode)
      r("AccrualBalance") = AccrualBalance
      r("AccrualBalancePeriodEnding") = ConvertNullField(PeriodEnding)
      r("LeaveDate") = ConvertNullField(LeaveDate)
      ' The start and end columns are filled only when StartTime is a TimeSpan; otherwise both
      ' stay DBNull. EndTime is then also read as a TimeSpan, and LeaveDate must convert with
      ' CDate.
      If TypeOf StartTime Is TimeSpan Then
        Dim tmpDate As DateTime = CDate(LeaveDate)
        ' Only the Hours and Minutes parts are added to the leave date, so days and seconds are
        ' dropped. For example, 3/03/2021 with 09:30 gives 3/03/2021 09:30, and a TimeSpan of
        ' 1.02:00 gives 02:00 on the same date.
        tmpDate = tmpDate.AddHours(DirectCast(StartTime, TimeSpan).Hours)
        tmpDate = tmpDate.AddMinutes(DirectCast(StartTime, TimeSpan).Minutes)
        Dim endDt As DateTime = CDate(LeaveDate)
        endDt = endDt.AddHours(DirectCast(EndTime, TimeSpan).Hours)
        endDt = endDt.AddMinutes(DirectCast(EndTime, TimeSpan).Minutes)
        r("LeaveStartDateTime") = tmpDate
        r("LeaveEndDateTime") = endDt
      End If

      r("Hours") = ConvertNullField(Hours)
      r("StaffCode") = ConvertNullField(StaffCode)
      r("SiteCode") = ConvertNullField(SiteCode)
      .Rows.Add(r)
    End With

  End Sub

#End Region

End Class
End Namespace

' Runs a stepped wizard for viewing a staff member's timesheet. Step 0 picks a site, step 1 a pay
' period or date range, and step 2 staff, leading to the timesheet view at step 3.
' RefreshTimesheetView checks the current step's choice and stores it in form fields such as
' msSiteName, mtStartDate and the active tab and grid. It then advances miCurrentStep and calls
' RefreshStep. LoadTimesheetData copies the selected row's two weeks of paid splits into a one-row
' submission, writes it as a temporary timesheet and opens the award tester with credentials from
' the matching site or the app defaults.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmViewTimesheet
  Inherits System.Windows.Forms.Form

  Protected WithEvents tbc2Weeks As System.Windows.Forms.TabControl

  ''' <summary>
  ''' The window bounds are kept only when the form closes on step 3, the timesheet view.
  ''' </summary>
  Private Sub OnFormClosedSaveLayout(sender As Object, e As FormClosedEventArgs)
    If miCurrentStep = 3 Then
      ' Skips storing bounds when the form's right edge is at or left of x = 0, for example Left =
      ' -900 with Width = 800.
      If Me.Left + Me.Width > 0 Then
        _comodFiles.LocOpts.viewTimesheetPoint = New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
        ' Writes the whole LocOpts to storage, including the rectangle just set.
        _comodSerialise.WriteLocOpts(Me)
      End If
    End If

    ' When viewing at central, ShowNoMainSite runs on every close, whatever the step.
    If mbViewingAtCentral Then
      StartupHelpers.StartupTasks.ShowNoMainSite(Me, False, False)
    End If

    ' The GarviDex settings held in _garviDexSettings are put back into _comodFiles on every close,
    ' whichever step the form reached.
    _comodFiles.GarviDex = _garviDexSettings
  End Sub

  Private Sub OnKeyDownHelp(sender As Object, e As KeyEventArgs)
    If e.KeyCode = Keys.F1 Then
      ' Marking the key handled stops F1 reaching other KeyDown processing before the video assist
      ' starts.
      e.Handled = True
      _comodMain.StartVideoAssist()
    End If
  End Sub

  ''' <summary>
  ''' Builds a single-row test submission from row miRowIndex of msubUse, then hands it to the award
  ''' tester.
  ''' </summary>
  Private Sub LoadTimesheetData(sender As Object, e As EventArgs)
    Dim subTest As New clSubmitted
    Dim rowUse As clSubmitted.clRow
    Dim payGroup As clGroups.clGroup
    Dim mergedSplits As List(Of clSubmitted.clPaidSplit)

    'build submitted data for tester
    Dim testStaff As New clStaff
    Dim staffEntry As New clStaff.Entry
    staffEntry.Surname = Global.StringTable.StringTable.GetMessageText(237602)
    testStaff.Add(staffEntry, True, Nothing, False)
    ' The row is named with the same message text used for the test staff surname above.
    rowUse = subTest.Rows.Add(Global.StringTable.StringTable.GetMessageText(237602), False)
    ' Always copies 14 days (indices 0 to 13), even when the timesheet is weekly.
    For idx = 0 To 13
      ' Merging uses msubUse.Columns, so splits are combined according to the source submission's
      ' columns.
      mergedSplits = msubUse.Rows(miRowIndex).Days(idx).GetMergedSplits(msubUse.Columns)
      For splitIdx = 0 To mergedSplits.Count - 1
        With mergedSplits(splitIdx)
          rowUse.Days(idx).PaidSplits.Add(New clSubmitted.clPaidSplit(.Span, .RoleType, .Department, .AllowanceName, .IsOT, .IsPH, .optAllow))
        End With
      Next
      ' Public-holiday parts are taken for the same day index from msubUse through
      ' _comodMain.Clone.
      subTest.DayPHParts(idx) = _comodMain.Clone(Of List(Of clPeriod))(msubUse.DayPHParts(idx))
    Next

    ' The pay group name goes into DayNotes(0) only when a group is found for the row's staff
    ' code; otherwise that note is left unset.
    payGroup = _comodMain.GetPayGroup(mStaff, msubUse.Rows(miRowIndex).StaffCode, mpayUse)
    If Not payGroup Is Nothing Then
      subTest.DayNotes(0) = payGroup.Name
    End If

    ' The temporary timesheet is written before the site lookup, so it exists even when the bureau
    ' message below ends the method.
    WriteTempTimesheet(subTest)

    Dim timesheetIndex As Integer = FindSiteIndex(_comodFiles.GarviDex.Sites, msSiteName)
    If timesheetIndex = -1 Then
      ' A payroll bureau must have a matching site; without one the user is told and no tester is
      ' opened.
      If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(237666) & msSiteName & Global.StringTable.StringTable.GetMessageText(237706), MsgBoxStyle.OkOnly, Nothing)
        Exit Sub
      End If

      Dim server As String
      Dim userAndPassword As String
      Dim timesheetPassword As String

      ' Default connection values: the app server, the session username and an empty timesheet
      ' password.
      server = _comodFiles.AppCredentials.Server
      userAndPassword = modSession.Username
      timesheetPassword = ""
      ' When at least five command-line arguments are given, index 0 is the server, 3 the
      ' username and 4 the timesheet password.
      If My.Application.CommandLineArgs.Count > 4 Then
        server = My.Application.CommandLineArgs(0)
        userAndPassword = My.Application.CommandLineArgs(3)
        timesheetPassword = My.Application.CommandLineArgs(4)
      End If

      ' The end date is start + 13 days for fortnightly timesheets, otherwise start + 6; a start
      ' of 01/07 gives 14/07 or 07/07. This branch takes the site name from Sites(0).
      Dim title As String = _comodFiles.GarviDex.Sites(0).FullSiteName & " - " & _siteTitleSuffix & " week ending " & Format(mtStartDate, "dd/MM/yyyy") & " - " & Format(mtStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "dd/MM/yyyy")
      Dim prms As New _comodMain.AwardTesterParams
      prms.APIKey = _comodFiles.AppCredentials.APIKey
      prms.APISecret = _comodFiles.AppCredentials.APISecret
      prms.locationName = _comodFiles.AppCredentials.LocationName
      prms.form = Me
      prms.fullSiteName = _comodFiles.GarviDex.Sites(0).FullSiteName
      prms.server = server
      prms.username = userAndPassword
      prms.password = timesheetPassword
      prms.title = title
      prms.includeStartDate = True
      prms.startDate = mtStartDate
      prms.bridaToUsername = _comodFiles.AppCredentials.Username
      prms.bridaToPassword = _comodFiles.AppCredentials.InstallCode
      prms.usingTestingServer = _comodMain.gbTestingMode

      ' Both branches fill the same parameters apart from full site name, server, username and
      ' password.
      Call _comodMain.LoadAwardTester(prms, "", "")
    Else
      ' With a matching site, its Server, SiteName and Password replace the app or command-line
      ' defaults.
      Dim title As String = _comodFiles.GarviDex.Sites(timesheetIndex).FullSiteName & " - " & _siteTitleSuffix & " week ending " & Format(mtStartDate, "dd/MM/yyyy") & " - " & Format(mtStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), "dd/MM/yyyy")
      With _comodFiles.GarviDex.Sites(timesheetIndex)
        Dim prms As New _comodMain.AwardTesterParams
        prms.APIKey = _comodFiles.AppCredentials.APIKey
        prms.APISecret = _comodFiles.AppCredentials.APISecret
        prms.locationName = _comodFiles.AppCredentials.LocationName
        prms.form = Me
        prms.fullSiteName = .FullSiteName
        prms.server = .Server
        prms.username = .SiteName
        prms.password = .Password
        prms.title = title
        prms.includeStartDate = True
        prms.startDate = mtStartDate
        prms.bridaToUsername = _comodFiles.AppCredentials.Username
        prms.bridaToPassword = _comodFiles.AppCredentials.InstallCode
        prms.usingTestingServer = _comodMain.gbTestingMode

        Call _comodMain.LoadAwardTester(prms, "", "")
      End With
    End If
  End Sub

  ''' <summary>
  ''' Only a single selected store advances the wizard.
  ''' </summary>
  Private Sub OnStaffSelectionChanged(sender As Object, e As EventArgs)
    If lvwStores.SelectedItems.Count = 1 Then RefreshTimesheetView()
  End Sub

  ''' <summary>
  ''' Checks the current step's selection, records it, then moves forward one step; any failed check
  ''' exits before the step changes.
  ''' </summary>
  Private Sub RefreshTimesheetView()
    Dim payGroupSite As Integer
    Dim mainSiteIndex As Integer

    Select Case miCurrentStep
      Case 0
        If lvwStores.SelectedItems.Count = 0 Then
          MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(237738), MsgBoxStyle.OkOnly, Nothing)
          Exit Sub
        End If
        ' The list item's Tag holds the index into GarviDex.Sites, which all the lookups below
        ' use.
        _reportFlags = CInt(lvwStores.SelectedItems(0).Tag)
        msSiteName = _comodFiles.GarviDex.Sites(_reportFlags).SiteName
        msFullSiteName = _comodFiles.GarviDex.Sites(_reportFlags).FullSiteName
        If _comodFiles.GarviDex.UsePayGroupBatches Then
          payGroupSite = _reportFlags
          ' Pay groups come from the named main site's batch when that name is found; otherwise
          ' from the selected site's own batch.
          If _comodFiles.GarviDex.Sites(_reportFlags).SeparatePayrollForMainSite <> "" Then
            mainSiteIndex = FindSiteIndex(_comodFiles.GarviDex.Sites, _comodFiles.GarviDex.Sites(_reportFlags).SeparatePayrollForMainSite)
            If mainSiteIndex <> -1 Then
              payGroupSite = mainSiteIndex
            End If
          End If
          _comodSerialise.CentralisedReadPayGroups(_comodFiles.GarviDex.Sites(payGroupSite).PayGroupBatch)
        End If
        IsFortnightly = _comodFiles.GarviDex.Sites(_reportFlags).ProcessWeekly
        ' The two-week tab and grid are used only when timesheets are fortnightly overall and the
        ' site does not process weekly.
        If _comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not IsFortnightly Then
          tbcUse = _tbc2Weeks
          OneWeekTabs.Visible = False
          _tbc2Weeks.Visible = True
          grdUse = _grd2Weeks
        Else
          tbcUse = OneWeekTabs
          OneWeekTabs.Visible = True
          _tbc2Weeks.Visible = False
          grdUse = OneWeekGrid
        End If
        ' Fills the period list that step 1 chooses from.
        FillPayPeriodList()

      Case 1
        If optPayPeriod.Checked Then
          If lvwWeeks.SelectedItems.Count = 0 Then
            If _comodFiles.GarviDex.FortnightlyTimesheet Then
              MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(237802), MsgBoxStyle.OkOnly, Nothing)
            Else
              MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(237874), MsgBoxStyle.OkOnly, Nothing)
            End If
            Exit Sub
          End If
          ' Each week item's Tag holds its start date.
          mtStartDate = CDate(lvwWeeks.SelectedItems(0).Tag)
          If _comodFiles.GarviDex.FortnightlyTimesheet Then
            ' Week 1 covers start to start + 6 and week 2 start + 7 to start + 13; a start on the
            ' 1st gives the 1st–7th and 8th–14th.
            tabWeek1.Text = Format(mtStartDate, Global.StringTable.StringTable.GetMessageText(237936)) & Global.StringTable.StringTable.GetMessageText(5448) & Format(mtStartDate.AddDays(6), Global.StringTable.StringTable.GetMessageText(237936))
            tabWeek2.Text = Format(mtStartDate.AddDays(7), Global.StringTable.StringTable.GetMessageText(237936)) & Global.StringTable.StringTable.GetMessageText(5448) & Format(mtStartDate.AddDays(13), Global.StringTable.StringTable.GetMessageText(237936))
          Else
            tabWeek1.Text = Format(mtStartDate, Global.StringTable.StringTable.GetMessageText(237936)) & Global.StringTable.StringTable.GetMessageText(5448) & Format(mtStartDate.AddDays(6), Global.StringTable.StringTable.GetMessageText(237936))
          End If
        Else
          ' Converting through the short date string drops the time of day, so the range check
          ' compares dates only.
          mtStartDate = CDate(dtpFrom.Value.ToShortDateString())
          _mtEndDate = CDate(dtpTo.Value.ToShortDateString())
          ' An end equal to the start is accepted; only an earlier end is rejected.
          If _mtEndDate < mtStartDate Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(237950), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
          End If
        End If

      Case 2
        ' While a capture is in progress, staff are chosen by checking items rather than selecting
        ' them.
        If AppSettings.ControlHelpers.CaptureInProgress Then
          If lvwNames.CheckedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(238072), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
          End If
        Else
          If lvwNames.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(238072), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
          End If
        End If
        ' Repeats the step 0 layout choice, using the IsFortnightly value set at step 0.
        If _comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not IsFortnightly Then
          tbcUse = _tbc2Weeks
          OneWeekTabs.Visible = False
          _tbc2Weeks.Visible = True
          grdUse = _grd2Weeks
        Else
          tbcUse = OneWeekTabs
          OneWeekTabs.Visible = True
          _tbc2Weeks.Visible = False
          grdUse = OneWeekGrid
        End If
    End Select

    miCurrentStep += 1
    ' A single-staff view jumps straight to step 3, whatever step was just completed.
    If mbForSingleStaffMember Then
      miCurrentStep = 3
    End If
    RefreshStep()
  End Sub

  Private Sub OnWeekSelectedAdvance(sender As Object, e As EventArgs)
    ' Choosing exactly one week moves on through ProcessNext.
    If lvwWeeks.SelectedItems.Count = 1 Then ProcessNext()
  End Sub

  Private Sub OnStoreCheckedChanged(sender As Object, e As EventArgs)
    ' In date-range mode, selecting a name does not advance the wizard.
    If optDateRange.Checked Then Exit Sub
    If lvwNames.SelectedItems.Count = 1 Then
      RefreshTimesheetView()
    End If
  End Sub

  Public Sub scrnPrint()

  End Sub

End Class
End Namespace

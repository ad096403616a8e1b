' Runs the timesheet viewing form as a four-step wizard. RefreshStep reads miCurrentStep and
' resets captions, buttons, list views and window geometry for that step, then shows only the
' panel for it. Step 0 lists sites. Step 1 chooses how the period is picked. Step 2 loads the
' staff names for one start date or for every stored week in a date range, reading centrally for a
' site or stand-alone under the session user. Step 3 shows one person's timesheet. The steps hand
' data on through form fields such as mStaff, msubUse, ClockTimesWeek1/2, _selectedDates and
' _checkedWeekIndex, so step 3 depends on step 2 having filled them.
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.ClockTimeUtilsv2_0
Imports WelroDex.UserSettingsUtilsv2_0
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmViewTimesheet
    Inherits Form

    ''' <summary>
    ''' Callers set miCurrentStep before calling this. A value outside 0–3 matches no Case, so only
    ''' the panel and button visibility at the end runs, and every step panel ends up hidden.
    ''' </summary>
    Protected Sub RefreshStep()

        ' Extra height added when the skin is ready. MaximumSize is then set from a height that
        ' already includes it, so a skinned form gets twice the spacing of headroom. For example,
        ' with frmBounds.Height 400 the form is 460 high and its maximum height is 520.
        Dim liSpacing As Integer = 0
        Dim liSite As Integer
        Dim liSiteIndex As Integer
        Dim id As Integer
        Dim Staff As StaffList
        Dim sDates As List(Of String)
        Dim settSettings As UserSettings
        Dim liCurrentDate As Integer
        Dim objDate As Object
        Dim bInRange As Boolean
        Dim dteCurrentDate As DateTime
        Dim msubWeek As clSubmitted
        Dim tmsSiteSubmitted As Timesheet
        Dim tmsCentral As Timesheet
        Dim tmsStandAlone As Timesheet
        Dim sSiteName As String
        Dim siteClockFiles As clsSiteFiles
        Dim SeperateSiteSettings As UserSettings
        Dim SiteClockTimes As List(Of ClockTimes)
        Dim liClock As Integer
        Dim SiteClockTimesWeek2 As List(Of ClockTimes)
        Dim liClockWeek2 As Integer
        Dim sPeriod As String
        Dim PayGroup As String

        If Helpers2.SkinModule.IsSkinReady Then
            liSpacing = 60
        End If

        Select Case miCurrentStep

            ' Step 0 fills the site list and clears _checkedWeekIndex to -1, so a later step 2
            ' pre-checks no name until a new index is stored.
            Case 0

                '-------------------------------------------------------------------------
                ' List the sites.
                '-------------------------------------------------------------------------

                Me.Text = BoxInt(236436)

                ' While a capture is in progress the Next caption is left unchanged.
                If Not AppSettings.ControlHelpers.CaptureInProgress Then
                    btnNext.Text = BoxInt(228192)
                End If

                btnNext.Enabled = True
                btnSendToTester.Visible = False

                ' The Print button appears here only when the consolidation report is allowed.
                If mbAllowConsolidationReport Then
                    btnPrint.Text = BoxInt(236494)
                    btnPrint.Visible = True
                Else
                    btnPrint.Visible = False
                End If

                btnPrintTimesheet.Visible = False
                btnPrintSummary.Visible = False
                btnPrev.Enabled = False

                lblInstruct.Text = BoxInt(236524)

                lvwStores.Items.Clear()

                ' Each row's Tag holds its position in Sites, so a checked or selected row maps
                ' straight back to the site entry.
                For liSite = 0 To _comodFiles.GarviDex.Sites.Count - 1
                    lvwStores.Items.Add(_comodFiles.GarviDex.Sites(liSite).FullSiteName).Tag = liSite
                Next liSite

                _checkedWeekIndex = -1

                ' Centre the form on the screen.
                Me.Size = New Size(frmBounds.Width, frmBounds.Height + liSpacing)
                ' Integer division centres the form in the working area. For example, an area 1080
                ' high and a form 460 high give Top = 540 − 230 = 310.
                Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
                Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
                Me.MaximumSize = New Size(Me.Width, Me.Height + liSpacing)

            Case 1

                ' Once the form is initialised, step 1 hides the date range option and uses fixed
                ' captions. Otherwise the options, Back button and captions depend on preview,
                ' central viewing and the pay period choice.
                If _initialised Then

                    optDateRange.Visible = False
                    btnPrev.Enabled = True
                    btnNext.Enabled = True
                    btnNext.Text = BoxInt(218632)
                    Me.Text = BoxInt(236558)
                    btnSendToTester.Visible = False
                    btnPrint.Visible = False
                    btnPrintTimesheet.Visible = False
                    btnPrintSummary.Visible = False
                    lblInstruct.Text = StringTable.StringTable.GetMessageText(236616)

                Else

                    ' The date range option is hidden in preview. Back is enabled only when
                    ' viewing at central, the only case where step 0's site list lies behind this
                    ' step.
                    optDateRange.Visible = Not mbPreview
                    btnPrev.Enabled = mbViewingAtCentral
                    btnNext.Enabled = True
                    btnSendToTester.Visible = False
                    btnPrint.Visible = False
                    btnPrintTimesheet.Visible = False
                    btnPrintSummary.Visible = False

                    If mbForSingleStaffMember Then
                        lblInstruct.Text = mStaff(miStaffIndex).FullName(False, False, False, False) & BoxInt(236700)
                    Else
                        lblInstruct.Text = BoxInt(236774) & If(mbViewingAtCentral, StringTable.StringTable.GetMessageText(189260) & msFullSiteName, "") & BoxInt(24932)
                    End If

                    ' The caption depends on whether the pay period option is checked and whether
                    ' one staff member is being viewed. The branches differ only in which texts
                    ' are fetched through BoxInt and which through GetMessageText.
                    If GetPayPeriodOption(Me).Checked Then
                        If mbForSingleStaffMember Then
                            Me.Text = BoxInt(236842) & IIf(mbViewingAtCentral, BoxInt(236882), BoxInt(236898))
                            btnNext.Enabled = True
                        Else
                            Me.Text = StringTable.StringTable.GetMessageText(236914) & IIf(mbViewingAtCentral, StringTable.StringTable.GetMessageText(236960), BoxInt(236976))
                        End If
                    Else
                        If mbForSingleStaffMember Then
                            Me.Text = StringTable.StringTable.GetMessageText(236842) & IIf(mbViewingAtCentral, StringTable.StringTable.GetMessageText(236882), StringTable.StringTable.GetMessageText(236898))
                            btnNext.Enabled = True
                        Else
                            Me.Text = BoxInt(236914) & IIf(mbViewingAtCentral, StringTable.StringTable.GetMessageText(236882), BoxInt(236898))
                        End If
                    End If

                    ' Centre the form on the screen.
                    Me.Size = New Size(frmBounds.Width, frmBounds.Height + liSpacing)
                    Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
                    Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
                    Me.MaximumSize = New Size(Me.Width, Me.Height + liSpacing)

                End If

            Case 2

                lvwNames.Items.Clear()

                ' Picks the pay group in force on the chosen start date.
                mpayUse = GetGroupAt(_comodFiles.Groups, mtStartDate)

                ' Clears the role names and colours so nothing from an earlier pass through this
                ' step carries over.
                RoleNames = Nothing
                RoleTextColours = Nothing
                RoleFillColours = Nothing

                ' At central, staff are re-read for the site named in msSiteName into a new list
                ' and converted into mStaff. Stand-alone, mStaff is only replaced later, from the
                ' read submission, in the single-period non-preview path.
                If mbViewingAtCentral Then
                    Staff = New StaffList()
                    _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, msSiteName, mStaff, Nothing, Staff, False, False, False, False, True, False, True, Nothing, False)
                    mStaff = ConvertStaffListForPrinting(Staff)
                End If

                ' At a guild the Print button is hidden, and the print timesheet button is widened
                ' so its right edge meets where btnPrint's right edge was.
                If mbAtGuild Then
                    btnPrintTimesheet.Width = btnPrint.Right - btnPrintTimesheet.Left
                    btnPrintTimesheet.Text = BoxInt(236992)
                    btnPrint.Visible = False
                Else
                    btnPrint.Visible = True
                    btnPrint.Text = StringTable.StringTable.GetMessageText(237058)
                    btnPrintTimesheet.Text = BoxInt(237094)
                End If

                btnPrintTimesheet.Visible = True

                lblInstruct.Text = BoxInt(237130) & If(mbViewingAtCentral, StringTable.StringTable.GetMessageText(189260) & msFullSiteName, "") & BoxInt(24932)

                ' Date range mode lists every stored timesheet that overlaps the range. Next stays
                ' disabled, so the user cannot move on from here in this mode.
                If optDateRange.Checked Then

                    _hasChanges = True
                    btnPrintSummary.Visible = False
                    btnNext.Enabled = False
                    btnSendToTester.Visible = False
                    Me.Text = BoxInt(236914) & IIf(mbViewingAtCentral, StringTable.StringTable.GetMessageText(237176), BoxInt(237192))
                    btnPrev.Enabled = True

                    sDates = New List(Of String)

                    If mbViewingAtCentral Then

                        ' _reportFlags is used as the index of the site in Sites.
                        liSiteIndex = _reportFlags
                        sDates = New clsSiteFiles(_comodFiles.GarviDex.Sites(liSiteIndex).SiteName, _comodFiles.GarviDex, _comodFiles.Access, Me).Site_TimeSheetDates(mtStartDate, _mtEndDate, False)

                        settSettings = Nothing
                        ' Departments are replaced from the session user's settings only when the
                        ' read returns True; otherwise the existing Depts stays in use.
                        If modAPIUserSettingsv2_0.Read(Me, Cloud.Session.modSession.Username, Nothing, settSettings, False, False) Then
                            _comodFiles.Depts = ConvertDepartmentsForPrinting(settSettings)
                        End If

                        ' Both checks copy the same Depts list into the site settings. Either
                        ' condition holding is enough for the copy to happen, and when both hold
                        ' the copy runs twice with the same result.
                        If _comodFiles.Depts.CentralControl Then
                            If _comodFiles.Depts.Use Then
                                ApplyCentralDepartments()
                            End If
                        End If

                        If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                            If _comodFiles.Depts.Use Then
                                _comodFiles.GarviDex.Departments = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.Depts.Items)
                            End If
                        End If

                    Else

                        ' Stand-alone, the session user name serves as the site name for finding
                        ' timesheet files.
                        sDates = New clsSiteFiles(Cloud.Session.modSession.Username, _comodFiles.GarviDex, _comodFiles.Access, Me).Site_TimeSheetDates(mtStartDate, _mtEndDate, False)

                    End If

                    _selectedDates = New List(Of DateTime)

                    ' Only the first 10 characters of each entry are parsed as a date. An entry
                    ' shorter than 10 characters, or one that will not parse, throws inside the
                    ' Try; objDate stays Nothing and that entry is skipped.
                    For liCurrentDate = 0 To sDates.Count - 1

                        objDate = Nothing

                        Try
                            objDate = CDate(sDates(liCurrentDate).Substring(0, 10))
                        Catch ex As Exception
                        End Try

                        If objDate IsNot Nothing Then

                            ' A timesheet starting on dteCurrentDate covers 7 days, or 14 when
                            ' fortnightly. It counts when its last day is on or after the start
                            ' and its first day is on or before the end. For example, with a range
                            ' of the 10th–20th, a weekly sheet from the 4th ends on the 10th and
                            ' is kept, while one from the 3rd ends on the 9th and is dropped.
                            If _comodFiles.GarviDex.FortnightlyTimesheet Then
                                dteCurrentDate = CDate(objDate)
                                bInRange = dteCurrentDate.AddDays(13) >= mtStartDate AndAlso CDate(objDate) <= _mtEndDate
                            Else
                                dteCurrentDate = CDate(objDate)
                                bInRange = dteCurrentDate.AddDays(6) >= mtStartDate AndAlso CDate(objDate) <= _mtEndDate
                            End If

                            If bInRange Then

                                _selectedDates.Add(CDate(objDate))

                                msubWeek = Nothing
                                tmsSiteSubmitted = Nothing

                                ' The read fills tmsSiteSubmitted. msubWeek is then rebuilt from
                                ' it by the conversion, so the read's own msubWeek output is
                                ' replaced.
                                If mbViewingAtCentral Then
                                    _comodSerialise.CentralisedReadTimesheet(Me, False, False, msSiteName, CDate(objDate), New clSubmitted.clRows(), New Timesheet.DayList(), msubWeek, Nothing, tmsSiteSubmitted, False, False, False, False)
                                Else
                                    _comodSerialise.StandAloneReadTimesheet(Me, Cloud.Session.modSession.Username, CDate(objDate), Nothing, tmsSiteSubmitted, msubWeek, False, False, False)
                                End If

                                msubWeek = ConvertToclSubmittedForPrinting(CDate(objDate), tmsSiteSubmitted, False, Nothing)

                                ' lvwNames is cleared once at the start of the step, not once per
                                ' week.
                                LoadStaffNames(msubWeek)

                                ' The stored check is restored only for an index from 0 to two
                                ' below the row count. For example, with 5 rows, indexes 0–3
                                ' qualify.
                                If lvwNames.Items.Count > 0 Then
                                    If _checkedWeekIndex < lvwNames.Items.Count - 1 Then
                                        If _checkedWeekIndex > -1 Then
                                            lvwNames.Items(_checkedWeekIndex).Selected = True
                                            lvwNames.Items(_checkedWeekIndex).Checked = True
                                            lvwNames.TopItem = lvwNames.Items(_checkedWeekIndex)
                                        End If
                                    End If
                                End If

                            End If

                        End If

                    Next liCurrentDate

                    ' Runs once, after every week in the range has been processed.
                    RunStartupSequence()

                Else

                    ' A single period is being viewed, so the summary print and Next are
                    ' available.
                    _hasChanges = False
                    btnPrintSummary.Visible = True
                    btnNext.Enabled = True
                    btnSendToTester.Visible = False

                    ' Preview reads clock times directly and disables Back.
                    If mbPreview Then

                        Me.Text = BoxInt(237208)
                        btnPrev.Enabled = False

                        GetClockTime(If(mbViewingAtCentral, msSiteName, Cloud.Session.modSession.Username), mtStartDate, ClockTimesWeek1, ClockTimesWeek2)

                    Else

                        Me.Text = BoxInt(236914) & IIf(mbViewingAtCentral, BoxInt(237266), BoxInt(236882))
                        btnPrev.Enabled = True

                        If mbViewingAtCentral Then

                            tmsCentral = Nothing
                            ' The central read fills tmsCentral, and msubUse is rebuilt from it by
                            ' the conversion.
                            _comodSerialise.CentralisedReadTimesheet(Me, False, False, msSiteName, mtStartDate, New clSubmitted.clRows(), New Timesheet.DayList(), msubUse, Nothing, tmsCentral, False, False, True, False)

                            msubUse = ConvertToclSubmittedForPrinting(mtStartDate, tmsCentral, False, Nothing)

                            id = _reportFlags
                            ' Clock times and settings are read under the site's own name unless
                            ' the site points at a separate payroll main site, in which case that
                            ' name is used.
                            sSiteName = _comodFiles.GarviDex.Sites(id).SiteName

                            If _comodFiles.GarviDex.Sites(id).SeparatePayrollForMainSite <> "" Then
                                sSiteName = _comodFiles.GarviDex.Sites(id).SeparatePayrollForMainSite
                            End If

                            ' New, empty holders mean that if the site code is unknown to Access,
                            ' both weeks stay empty rather than keeping data from an earlier pass.
                            ClockTimesWeek1 = New clClockTimes()
                            ClockTimesWeek2 = New clClockTimes()

                            siteClockFiles = Nothing

                            ' IndexOfSiteCode returns -1 for an unknown code, and then no clock
                            ' files are read.
                            If _comodFiles.Access.IndexOfSiteCode(sSiteName) <> -1 Then

                                siteClockFiles = New clsSiteFiles(sSiteName, _comodFiles.GarviDex, _comodFiles.Access, Me)

                                SiteClockTimes = _comodMain.Clone(siteClockFiles.Site_ListOfClockTimes(mtStartDate, mtStartDate.AddDays(6)))

                                ' Each pass assigns ClockTimesWeek1 afresh, so it ends up holding
                                ' the conversion of the last list entry. An empty list leaves the
                                ' new empty object in place.
                                For liClock = 0 To SiteClockTimes.Count - 1
                                    ClockTimesWeek1 = ConvertToclClockTimesForPrinting(SiteClockTimes(liClock), mtStartDate, mtStartDate.AddDays(6))
                                Next liClock

                                ' Week 2 is loaded only when the settings are fortnightly and
                                ' IsFortnightly is False. It covers days 7–13 after the start, so
                                ' a start on the 1st gives week 1 as the 1st–7th and week 2 as the
                                ' 8th–14th.
                                If _comodFiles.GarviDex.FortnightlyTimesheet Then
                                    If Not IsFortnightly Then

                                        SiteClockTimesWeek2 = _comodMain.Clone(siteClockFiles.Site_ListOfClockTimes(mtStartDate.AddDays(7), mtStartDate.AddDays(13)))

                                        For liClockWeek2 = 0 To SiteClockTimesWeek2.Count - 1
                                            ClockTimesWeek2 = ConvertToclClockTimesForPrinting(SiteClockTimesWeek2(liClockWeek2), mtStartDate.AddDays(7), mtStartDate.AddDays(13))
                                        Next liClockWeek2

                                    End If
                                End If

                            End If

                            SeperateSiteSettings = Nothing
                            ' Settings are read under the same site name used for the clock files,
                            ' and Depts changes only when that read succeeds.
                            If modAPIUserSettingsv2_0.Read(Me, sSiteName, Nothing, SeperateSiteSettings, False, False) Then
                                _comodFiles.Depts = ConvertDepartmentsForPrinting(SeperateSiteSettings)
                            End If

                            If _comodFiles.Depts.CentralControl Then
                                If _comodFiles.Depts.Use Then
                                    ApplyCentralDepartments()
                                End If
                            End If

                            If _comodFiles.GarviDex.DepartmentOption = modEnums.enmDeptOptions.ALLOW_SETUP_AT_SITE Then
                                If _comodFiles.Depts.Use Then
                                    _comodFiles.GarviDex.Departments = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.Depts.Items)
                                End If
                            End If

                            StartupHelpers.StartupTasks.RunStartupTask()

                        Else

                            tmsStandAlone = Nothing
                            ' Stand-alone, the staff list is taken from the converted submission
                            ' rather than read separately.
                            _comodSerialise.StandAloneReadTimesheet(Me, Cloud.Session.modSession.Username, mtStartDate, Nothing, tmsStandAlone, msubUse, False, True, True)

                            msubUse = ConvertToclSubmittedForPrinting(mtStartDate, tmsStandAlone, False, Nothing)

                            mStaff = msubUse.Staff

                            GetClockTime(If(mbViewingAtCentral, msSiteName, Cloud.Session.modSession.Username), mtStartDate, ClockTimesWeek1, ClockTimesWeek2)

                        End If

                    End If

                    ' Names come from msubUse in this single-period path, whichever branch above
                    ' filled it.
                    LoadStaffNames(msubUse)

                    If lvwNames.Items.Count > 0 Then
                        If _checkedWeekIndex < lvwNames.Items.Count - 1 Then
                            If _checkedWeekIndex > -1 Then
                                lvwNames.Items(_checkedWeekIndex).Selected = True
                                lvwNames.Items(_checkedWeekIndex).Checked = True
                                lvwNames.TopItem = lvwNames.Items(_checkedWeekIndex)
                            End If
                        End If
                    End If

                End If

                ' Leaves the maximised state first so that the size and position set next take
                ' effect on screen.
                If WindowState = FormWindowState.Maximized Then
                    WindowState = FormWindowState.Normal
                End If

                ' Centre the form on the screen.
                Me.Size = New Size(frmBounds.Width, frmBounds.Height + liSpacing)
                Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
                Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
                Me.MaximumSize = New Size(Me.Width, Me.Height + liSpacing)

            Case 3

                '-------------------------------------------------------------------------
                ' Show the time sheet.
                '-------------------------------------------------------------------------

                If Not AppSettings.ControlHelpers.CaptureInProgress Then
                    ' Tab state is left untouched while a capture is in progress.
                    ApplyTabState(tbcUse, False)
                End If

                If mbPreview Then
                    Me.Text = BoxInt(236558)
                ElseIf mbForSingleStaffMember Then
                    Me.Text = BoxInt(236842) & IIf(mbViewingAtCentral, StringTable.StringTable.GetMessageText(237176), BoxInt(237192))
                Else
                    Me.Text = BoxInt(236914) & IIf(mbViewingAtCentral, BoxInt(237282), BoxInt(237176))
                End If

                btnPrev.Enabled = True
                btnSendToTester.Visible = True
                btnPrint.Visible = True
                btnPrintTimesheet.Visible = True
                btnPrintSummary.Visible = False
                btnNext.Enabled = False

                ' In a multi-person view the staff code comes from the list: the first checked row
                ' during a capture, otherwise the first selected row. At least one such row must
                ' exist, or indexing the empty collection throws.
                If mbForSingleStaffMember Then
                    msStaffCode = mStaff(miStaffIndex).Code
                Else
                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        msStaffCode = lvwNames.CheckedItems(0).Tag
                    Else
                        msStaffCode = lvwNames.SelectedItems(0).Tag
                    End If
                    ' miStaffIndex can come back as -1. The external payroll prefix below checks
                    ' for that before using it.
                    miStaffIndex = FindStaffIndex(mStaff, msStaffCode, True)
                End If

                sPeriod = BoxInt(125904)

                ' The fortnight text is used only when the settings are fortnightly and
                ' IsFortnightly is False.
                If _comodFiles.GarviDex.FortnightlyTimesheet Then
                    If Not IsFortnightly Then
                        sPeriod = StringTable.StringTable.GetMessageText(125882)
                    End If
                End If

                ' The title suffix is the staff member's full name, prefixed by their external
                ' payroll code and a separator when a code is set.
                _siteTitleSuffix = mStaff.FullNameFromCode(msStaffCode, True, mbShowSurnameLast, False, False)

                If miStaffIndex <> -1 Then
                    If mStaff(miStaffIndex).ExternalPayrollCode <> "" Then
                        _siteTitleSuffix = mStaff(miStaffIndex).ExternalPayrollCode & StringTable.StringTable.GetMessageText(4832) & _siteTitleSuffix
                    End If
                End If

                ' PayGroup stays empty, with no separator, when the staff code has no row in
                ' msubUse.
                miRowIndex = msubUse.Rows.IndexOf(msStaffCode)

                PayGroup = ""

                If miRowIndex <> -1 Then
                    PayGroup = msubUse.Rows(miRowIndex).PayGroup & StringTable.StringTable.GetMessageText(4832)
                End If

                If mbForSingleStaffMember Then
                    ' When UsingXero returns True, the plain name is shown instead of the suffix
                    ' with the payroll code. The site name is added only when viewing at central.
                    lblInstruct.Text = StringTable.StringTable.GetMessageText(237298) & PayGroup & If(_comodMain.UsingXero(False), mStaff.FullNameFromCode(msStaffCode, True, mbShowSurnameLast, False, False), _siteTitleSuffix) & If(mbViewingAtCentral, BoxInt(189260) & msFullSiteName, "") & BoxInt(125860) & sPeriod & BoxInt(237334) & Format(mtStartDate, StringTable.StringTable.GetMessageText(237358)) & StringTable.StringTable.GetMessageText(24932)
                Else
                    lblInstruct.Text = StringTable.StringTable.GetMessageText(237382) & PayGroup & If(_comodMain.UsingXero(False), mStaff.FullNameFromCode(msStaffCode, True, mbShowSurnameLast, False, False), _siteTitleSuffix) & If(mbViewingAtCentral, BoxInt(189260) & msFullSiteName, "") & BoxInt(125860) & sPeriod & BoxInt(237334) & Format(mtStartDate, BoxInt(237358)) & StringTable.StringTable.GetMessageText(24932)
                End If

                ' The grid is filled before the shifts are refreshed. RefreshShifts receives True
                ' only when the selected tab's Tag matches the given text.
                FillTimesheetGrid()

                RefreshShifts(tbcUse.SelectedTab.Tag = BoxInt(235862))

                ' A (0, 0) maximum removes the limit set in earlier steps, so the form can grow to
                ' full size.
                Me.MaximumSize = New Size(0, 0)

                ' A width of 0 or less means no bounds have been stored, so the form fills the
                ' working area. Otherwise the stored position and size are restored.
                If _comodFiles.LocOpts.viewTimesheetPoint.Width <= 0 Then
                    Me.SetBounds(0, 0, My.Computer.Screen.WorkingArea.Width, My.Computer.Screen.WorkingArea.Height)
                Else
                    Me.SetBounds(CInt(_comodFiles.LocOpts.viewTimesheetPoint.X), CInt(_comodFiles.LocOpts.viewTimesheetPoint.Y), CInt(_comodFiles.LocOpts.viewTimesheetPoint.Width), CInt(_comodFiles.LocOpts.viewTimesheetPoint.Height))
                End If

                ' Controls are laid out only after the final bounds are set.
                ResizeControls()

        End Select

        ' Each panel is visible only on its own step. Step 2 shows both its own panel and the
        ' detail panel.
        GetStep0Panel(Me).Visible = (miCurrentStep = 0)
        GetStep1Panel(Me).Visible = (miCurrentStep = 1)
        GetStep2Panel(Me).Visible = (miCurrentStep = 2)
        GetDetailPanel(Me).Visible = (miCurrentStep = 2)
        GetStep3Panel(Me).Visible = (miCurrentStep = 3)
        ' The award comparison button appears only on step 1, and only for a system engineer
        ' login.
        GetAwardCompareButton(Me).Visible = IsLoggedInAsSystemEngineer(_comodFiles.Access) AndAlso miCurrentStep = 1

        ' Runs on every call, whichever step is current.
        ShowFlipClockTimes()

    End Sub


    ''' <summary>
    ''' Departments under central control are the ones in force at every site, so the central
    ''' list read into Depts becomes the site settings' department list.
    ''' </summary>
    Private Sub ApplyCentralDepartments()
        _comodFiles.GarviDex.Departments = _comodMain.Clone(Of clGarviDexSettings.clDepartments)(_comodFiles.Depts.Items)
    End Sub
End Class
End Namespace

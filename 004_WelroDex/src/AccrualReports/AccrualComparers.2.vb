' Builds printable report data for staff. One routine produces a staff listing section filtered by
' termination, site and department, with a pay-rate column only for users with financial
' permission. The other builds a timesheet comparison across every configured site and returns it
' through ByRef arguments. Both rely on the shared StaffList and the _comodFiles options. The
' timesheet path first saves the caller's comparison options, then for each site optionally
' reloads StaffList, loads submitted and clock data, and appends rows through BuildSectionRows.
Imports WelroDex

Namespace AccrualReports

    Partial Module AccrualComparers

        ''' <summary>
        ''' Adds at most one section to rclsPrintData, covering the StaffList entries that pass the
        ''' terminated, site and department filters.
        ''' </summary>
        Private Sub BuildStaffReport(ByVal pstrSiteName As String, ByVal pstrDepartment As String, ByVal pdteDate As Date, ByRef rclsPrintData As clPrintData, ByVal pclsSiteSettings As clSiteSettings, ByVal pblnShowTerminated As Boolean, Optional ByVal pstrNoShowsSite As String = "", Optional ByVal pstrTitleName As String = "")

            Dim lngRow As Integer
            Dim lngLastRow As Integer

            Dim strTitle As String

            Dim lclsSection As WelroDex.clPrintData.SectionDetail

            Dim lintStaffIndex As Integer

            Dim lclsRow As WelroDex.clPrintData.RowDetail
            Dim lclsHeadingRow As WelroDex.clPrintData.HeadingRowDetail

            Dim lblnShowFinancials As Boolean

            strTitle = StringTable.StringTable.GetMessageText(439556) & Format(pdteDate, StringTable.StringTable.GetMessageText(247362))

            ' The title has a set precedence: the default title, then the department, then a
            ' non-empty pstrTitleName, which wins when both are given.
            If pstrDepartment <> "" Then
                strTitle = CStr(pstrDepartment & LookupString(439602) & Format(pdteDate, CStr(LookupString(247362))))
            End If

            If pstrTitleName <> "" Then
                strTitle = CStr(pstrTitleName & LookupString(439602) & Format(pdteDate, CStr(LookupString(247362))))
            End If

            lclsSection = New WelroDex.clPrintData.SectionDetail(strTitle, 20, 28, 100, False)

            lclsHeadingRow = New WelroDex.clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

            ' The first two headings swap with ShowSurnameLast, and the row cells below use the
            ' same test, so names stay under the matching heading.
            With lclsHeadingRow.Cells
                .AddText(CStr(If(_comodFiles.LocOpts.ShowSurnameLast, LookupString(245464), LookupString(25432))))
                .AddText(CStr(If(_comodFiles.LocOpts.ShowSurnameLast, LookupString(25432), LookupString(245464))))
                .AddText(StringTable.StringTable.GetMessageText(101256))
                .AddText(CStr(LookupString(245782)))
                .AddText(StringTable.StringTable.GetMessageText(320756))

                ' The permission is checked once and gates the heading, the rate cell and column
                ' 5's style, so every row has the same number of cells as the heading.
                lblnShowFinancials = IsAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) OrElse
                IsAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS)

                If lblnShowFinancials Then
                    .AddText(CStr(LookupString(257972)))
                End If
            End With
            lclsSection.HeadingRows.Add(lclsHeadingRow)

            ' An empty StaffList gives -1 here, so the loop does not run and no section is added.
            lngLastRow = StaffList.Count - 1

            For lngRow = 0 To lngLastRow Step 1

                If pblnShowTerminated OrElse Not StaffList(lngRow).IsTerminated Then

                    If pstrNoShowsSite = "" OrElse StaffList(lngRow).Sites.Contains(pstrNoShowsSite) Then

                        ' When pstrDepartment is non-empty, departments are looked up per staff
                        ' member for pstrSiteName on each pass.
                        If pstrDepartment = "" OrElse RosterRules2.StaffRosterHelpers.GetStaffDepartments(pstrSiteName, StaffList(lngRow).Code).Contains(pstrDepartment) Then

                            lclsRow = New WelroDex.clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

                            With lclsRow.Cells
                                ' Terminated staff, shown only when pblnShowTerminated is set, get
                                ' an extra string prefixed to the first name cell.
                                .AddText(CStr(If(StaffList(lngRow).IsTerminated, LookupString(16318), "") & IIf(_comodFiles.LocOpts.ShowSurnameLast, StaffList(lngRow).FirstName, StaffList(lngRow).Surname)))
                                .AddText(CStr(IIf(_comodFiles.LocOpts.ShowSurnameLast, StaffList(lngRow).Surname, StaffList(lngRow).FirstName)))

                                ' A staff code not found in StaffAPI gives -1, which leaves the
                                ' email cell empty instead of indexing out of range.
                                lintStaffIndex = FindStaffIndex(_comodFiles.StaffAPI, StaffList(lngRow).Code, False)
                                .AddText(If(lintStaffIndex = -1, "", _comodFiles.StaffAPI.Items(lintStaffIndex).Email))

                                .AddText(StaffList(lngRow).PayGroup)
                                .AddText(StaffList(lngRow).PayLevel)

                                If lblnShowFinancials Then
                                    ' The rate is taken at the current time, not at pdteDate.
                                    .AddText(Format(StaffList(lngRow).GetBaseHourlyRate(Now), CStr(LookupString(4932))))
                                End If
                            End With

                            lclsSection.Rows.Add(lclsRow)

                        End If

                    End If

                End If

            Next lngRow

            ' A section with no matching rows is dropped, leaving rclsPrintData unchanged.
            If lclsSection.Rows.Count > 0 Then

                ' Rows are sorted before the column styles are applied to the section.
                lclsSection.Rows.Sort(New RowDetailComparer())

                With lclsSection
                    .ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                    .ApplyColumnStyle(1, enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                    .ApplyColumnStyle(2, enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                    .ApplyColumnStyle(3, enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
                    .ApplyColumnStyle(4, enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)

                    If lblnShowFinancials Then
                        ' Column 5 exists only when the financial column was added above.
                        .ApplyColumnStyle(5, enumTextAlignment.MiddleRight, 12, FontStyle.Regular)
                    End If
                End With

                rclsPrintData.Sections.Add(lclsSection)

            End If

        End Sub

        ''' <summary>
        ''' Returns True only when at least one section was built. On False, rclsPrintData and
        ''' rstrTitle are not assigned.
        ''' </summary>
        Public Function BuildTimesheetReport(ByVal frmMain As Form, ByRef rclsPrintData As clPrintData,
                                             ByRef rstrTitle As String,
                                             ByVal pblnHideAllNoClockStaff As Boolean,
                                             ByVal pintClockCompareToleranceMins As Integer,
                                             ByVal pdteStartDateTime As Date) As Boolean

            Const DAYS_IN_WEEK = 7

            Const DAYS_IN_FORTNIGHT = 14

            Dim lclsPrintData As clPrintData

            Dim lintSiteCnt As Integer

            Dim lintOffsetDays As Integer

            Dim lclsSubmitted_Order As clSubmitted
            Dim lclsClockTimes_submitted As clClockTimes
            Dim lclsClockTimes_order As clClockTimes

            Dim lclsSubmitted_actual As clSubmitted
            Dim lclsClockTimes_actual As clClockTimes
            Dim lclsClockTimes_clocked As clClockTimes

            Dim ldteFortnightStart As Date

            Dim lblnIsFortnightStart As Boolean
            Dim lblnIsSecondWeek As Boolean

            Try

                ' The two comparison options are read, overwritten and written back before the
                ' date is checked, so the caller's choices are saved even when the report is
                ' refused.
                _comodSerialise.ReadLocOpts(frmMain, "", "")

                _comodFiles.LocOpts.ClockComparisonHideNoClock = pblnHideAllNoClockStaff
                _comodFiles.LocOpts.ClockComparisonToleranceMins = pintClockCompareToleranceMins

                _comodSerialise.WriteLocOpts(frmMain)

                ' DateTime.MinValue is treated as no start date chosen.
                If pdteStartDateTime = DateTime.MinValue Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(frmMain, StringTable.StringTable.GetMessageText(218758), MsgBoxStyle.OkOnly, Nothing)
                    BuildTimesheetReport = False
                    Exit Function
                End If

                lclsPrintData = New clPrintData()

                For lintSiteCnt = 0 To _comodFiles.GarviDex.Sites.Count - 1 Step 1

                    ' The fortnightly path applies only when fortnightly timesheets are on and the
                    ' site is not processed weekly. Otherwise the requested week is loaded
                    ' directly.
                    If _comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not _comodFiles.GarviDex.Sites(lintSiteCnt).ProcessWeekly Then

                        ' find the start of the pay fortnight on or after the requested date
                        ldteFortnightStart = CDate(Format(_comodFiles.GarviDex.CentralisedPayrollStartDate, StringTable.StringTable.GetMessageText(17108)))

                        ' The date steps in 14-day jumps from the payroll start to the first
                        ' fortnight boundary on or after the requested date. With a start at day 0
                        ' and a request for day 21, it stops at day 28.
                        Do While ldteFortnightStart < pdteStartDateTime
                            ldteFortnightStart = ldteFortnightStart.AddDays(DAYS_IN_FORTNIGHT)
                        Loop

                        ' Only the short date strings are compared, so a time of day on either
                        ' value does not affect the match.
                        lblnIsFortnightStart = (ldteFortnightStart.ToShortDateString() = pdteStartDateTime.ToShortDateString())
                        lblnIsSecondWeek = False
                        lintOffsetDays = 0

                        ' Landing on a boundary means the second week for sites on alternate
                        ' fortnights. Not landing on one means the second week for other sites. In
                        ' the day-21 example, a non-alternate site becomes second week and loads
                        ' from day 14.
                        If lblnIsFortnightStart Then
                            If _comodFiles.GarviDex.Sites(lintSiteCnt).ProcessOnAlternateFortnights Then
                                lblnIsSecondWeek = True
                                lintOffsetDays = DAYS_IN_WEEK * -1
                            End If
                        Else
                            If Not _comodFiles.GarviDex.Sites(lintSiteCnt).ProcessOnAlternateFortnights Then
                                lblnIsSecondWeek = True
                                lintOffsetDays = DAYS_IN_WEEK * -1
                            End If
                        End If

                        lclsSubmitted_Order = New clSubmitted

                        ' Only a central payroll bureau reloads StaffList for each site. Otherwise
                        ' the list already loaded is reused for every site.
                        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                            LoadStaffList(frmMain, _comodFiles.GarviDex.Sites(lintSiteCnt).SiteName, StaffList)
                        End If

                        lclsClockTimes_submitted = New clClockTimes
                        lclsClockTimes_order = New clClockTimes

                        ' The seven-day offset shifts only the load date. BuildSectionRows gets
                        ' the unshifted start date plus the second-week flag.
                        LoadSourceData(frmMain, _comodFiles.GarviDex.Sites(lintSiteCnt).SiteName, pdteStartDateTime.AddDays(lintOffsetDays), lclsSubmitted_Order, lclsClockTimes_submitted, lclsClockTimes_order)

                        BuildSectionRows(StaffList, lclsPrintData, lclsSubmitted_Order, lclsClockTimes_submitted, lclsClockTimes_order,
                                         _comodFiles.GarviDex.Sites(lintSiteCnt).FullSiteName, lblnIsSecondWeek, pdteStartDateTime,
                                         pblnHideAllNoClockStaff, pintClockCompareToleranceMins)

                    Else

                        ' Weekly path: data loads from the requested date, and the second-week
                        ' flag is passed as False.
                        lclsSubmitted_actual = New clSubmitted

                        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                            LoadStaffList(frmMain, _comodFiles.GarviDex.Sites(lintSiteCnt).SiteName, StaffList)
                        End If

                        lclsClockTimes_actual = New clClockTimes
                        lclsClockTimes_clocked = New clClockTimes

                        LoadSourceData(frmMain, _comodFiles.GarviDex.Sites(lintSiteCnt).SiteName, pdteStartDateTime, lclsSubmitted_actual, lclsClockTimes_actual, lclsClockTimes_clocked)

                        BuildSectionRows(StaffList, lclsPrintData, lclsSubmitted_actual, lclsClockTimes_actual, lclsClockTimes_clocked,
                                         _comodFiles.GarviDex.Sites(lintSiteCnt).FullSiteName, False, pdteStartDateTime,
                                         pblnHideAllNoClockStaff, pintClockCompareToleranceMins)

                    End If

                Next lintSiteCnt

                StartupHelpers.StartupTasks.RunStartupTask()

                ' The ByRef outputs are set only when some site produced a section.
                If lclsPrintData.Sections.Count > 0 Then

                    rclsPrintData = lclsPrintData

                    rstrTitle = StringTable.StringTable.GetMessageText(218822) & Format(pdteStartDateTime, CStr(LookupString(12760)))

                    BuildTimesheetReport = True

                Else

                    BuildTimesheetReport = False

                End If

            Catch x As Exception

                ' Any exception is shown to the user and reported as False, leaving the ByRef
                ' outputs unassigned.
                MessageDialogs.MessageBoxCompat.ShowMessage(frmMain, x.Message, MsgBoxStyle.OkOnly, Nothing)
                BuildTimesheetReport = False

            End Try

        End Function

    End Module

End Namespace

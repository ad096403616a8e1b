' Builds the roster header text and loads one week or fortnight of roster data into the form,
' starting at RosterHelpers.RosterDate. Loading blocks refreshes of the roster control, then reads
' roster and staff through the API, with or without per-day submitted flags depending on a
' setting. It then records confirmation state, computes alerts, and rebuilds the view and footer
' labels before unblocking refreshes. A failed read unblocks and leaves the form's view unchanged.
Imports App
Imports WelroDex
Imports WelroDex.Cloud.Session

Namespace RosterForms
    Partial Friend Class RosterForm
        Inherits Form

        ''' <summary>
        ''' Created on the first reload that shows alerts, then reused on later reloads instead of
        ''' allocating a new Font each time.
        ''' </summary>
        Private _alertsBoldFont As Font

        ''' <summary>
        ''' Joins the build version info, string-table texts chosen by the fortnightly flag, and the
        ''' roster date formatted with a string-table pattern. When rotating rosters are on, the
        ''' rotating week suffix is appended.
        ''' </summary>
        Public Function GetRotatingWeekLabel() As String
            Dim rotatingText As String = ""

            Dim clsRot As clSiteSettings.clRotating = _comodFiles.SiteSettings.RotatingRosters
            If clsRot.Use Then
                Dim ts As TimeSpan = RosterHelpers.RosterDate - clsRot.StartDate
                ' VB applies / before Mod before +, so this is Floor((|days| / period) Mod
                ' WeekCount + 1), giving 1..WeekCount. For example, weekly with WeekCount 2: 17
                ' days gives 2.43 Mod 2 + 1 = 1.43, so week 1; 7 days gives 1 + 1, so week 2.
                ' Dates before StartDate count the same as dates after it. WeekCount is expected
                ' to be positive.
                Dim week As Integer = CInt(Math.Floor(Math.Abs(ts.Days) / If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) Mod clsRot.WeekCount + 1))
                rotatingText = CStr(StringTable.StringTable.GetMessageText(44902) & IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(247068), StringTable.StringTable.GetMessageText(247056)) & StringTable.StringTable.GetMessageText(4832) & week.ToString() & ")")
            End If
            clsRot = Nothing

            Return CStr(BuildVersionInfo() & StringTable.StringTable.GetMessageText(777904) & IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(125882), StringTable.StringTable.GetMessageText(125904)) & StringTable.StringTable.GetMessageText(125916) & Format(RosterHelpers.RosterDate, StringTable.StringTable.GetMessageText(247118)) & rotatingText)
        End Function

        Private Sub LoadRoster(ByVal FirstDayOfRoster As Date)
            LoadRosterDetails(FirstDayOfRoster)
        End Sub

        Private Sub LoadRosterDetails(ByVal FirstDayOfRoster As Date)

            ' Using disposes the DelayCursor on every exit from this block, including the early
            ' Exit Sub paths.
            Using cWait As New DelayCursor(Me)
                RosterHelpers.IsReadOnly = False

                ' This runs before CurrentStaff is replaced from the API result, so leave dates
                ' come from the previously loaded staff. The year is passed as a string.
                _comodMain.LoadLeaveDates(RosterHelpers.CurrentStaff, Me, CStr(FirstDayOfRoster.Year), False, False)

                ' Refreshes stay blocked until one of the three unblock calls below: two on read
                ' failure and one at the end.
                GetRosterControl().BlockCallsToRefreshMe()
                SetRosterDate(enumRosterType.NORMAL_ROSTER, FirstDayOfRoster)

                Dim bReadOnly As Boolean = False
                If _comodFiles.GarviDex.AllowRosterUpdateAfterConfirmed Then
                    ' The period is inclusive: RosterDate to +13 days (fortnightly) or +6
                    ' (weekly), so 14 or 7 days. The call fills StaffRoster, _currentRoster2 and
                    ' StaffAPI.
                    If Not RosterUtilsv2_0.modAPIRosterv2_0.ReadWithStaff(CType(Me.Parent, Form), modSession.Username, RosterHelpers.RosterDate, RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), StaffRoster, _currentRoster2, _comodFiles.StaffAPI, False) Then
                        UnblockRefreshCalls(GetFormInstance(Me), False)
                        Exit Sub
                    End If
                    ' In this branch _submittedRoster is not rebuilt, so the delete check below
                    ' sees whatever it held before.
                    RosterHelpers.CurrentStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(_comodFiles.StaffAPI)
                Else
                    Dim dayConfirmed As New List(Of Boolean)
                    If Not RosterUtilsv2_0.modAPIRosterv2_0.ReadWithStaffAndSubmittedFlags(CType(Me.Parent, Form), modSession.Username, RosterHelpers.RosterDate, RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), StaffRoster, _currentRoster2, _comodFiles.StaffAPI, dayConfirmed, False) Then
                        GetRosterControl().UnblockCallsToRefreshMe(False)
                        Exit Sub
                    End If
                    RosterHelpers.CurrentStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(_comodFiles.StaffAPI)

                    ' Fresh objects are created so confirmation flags from a previously loaded
                    ' period do not carry over.
                    _submittedRoster = New clSubmitted
                    _timesheet = New ObsaTo.Core.Timesheet(RosterHelpers.RosterDate, RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))
                    ' All 14 slots are visited, but the Count guard limits updates to the flags
                    ' actually returned. A weekly read with 7 flags sets only days 0 to 6.
                    For dayIndex As Integer = 0 To 13
                        If dayIndex < dayConfirmed.Count Then
                            _submittedRoster.DayIsConfirmed(dayIndex) = dayConfirmed(dayIndex)
                            _timesheet.Days(RosterHelpers.RosterDate.AddDays(dayIndex)).IsConfirmed = dayConfirmed(dayIndex)
                        End If
                    Next
                End If

                ' The roster becomes read-only only for non-admin users who have the deny-modify
                ' permission.
                bReadOnly = bReadOnly OrElse (Not IsAdminUser(_comodFiles.Access) AndAlso IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_MODIFY_ROSTERS))

                If _comodFiles.Access.LoadAllSites Then
                    ' The entries list is emptied before RunSiteSync so the sync starts from
                    ' nothing.
                    RosterHelpers.RosterEntries = New List(Of RosterHelpers.RosterEntry)
                    RunSiteSync(RosterHelpers.RosterDate)
                End If

                Alerts = modAlert.Alert(False, RosterHelpers.RosterDate, RosterHelpers.RosterType, _currentRoster, _legacyRoster, _currentRoster2)
                If Alerts.Count > 0 Then
                    ' Three alerts, for example, show as "ALERTS (3)".
                    btnAlerts.Text = "ALERTS (" & CStr(Alerts.Count) & ")"
                    btnAlerts.TextAlign = ContentAlignment.BottomCenter
                    If _alertsBoldFont Is Nothing Then
                        _alertsBoldFont = New Font(StringTable.StringTable.GetMessageText(213860), 8.75F, FontStyle.Bold)
                    End If
                    btnAlerts.Font = _alertsBoldFont
                    btnAlerts.Image = My.Resources.Alert
                    btnAlerts.ImageAlign = ContentAlignment.TopCenter

                Else
                    btnAlerts.Text = StringTable.StringTable.GetMessageText(676434)
                    btnAlerts.TextAlign = ContentAlignment.MiddleCenter
                    btnAlerts.Image = Nothing

                End If

                LoadRosterView(enumRosterType.NORMAL_ROSTER, bReadOnly, 0, "", True)
                FixSplitDepartment2(GetRosterControl())
                CType(GetFormInstance(Me), ILeaveView).populateLeave()
                LoadBaseWeekSpan(GetFormInstance(Me))
                _comodLockForm.ForceReEnableControls(Nothing)
                ResetUndoRedo(_comodMain.rstUndoRedo)
                SyncRosters()

                lblLastModified.Text = StringTable.StringTable.GetMessageText(777964)
                ' The label is placed against the form's bottom edge: 1 pixel up when the skin is
                ' ready, otherwise 40.
                lblLastModified.Top = Me.Height - lblLastModified.Height - If(Helpers2.SkinModule.IsSkinReady, 1, 40)

                lblPublished.Visible = (RosterHelpers.RosterType = enumRosterType.NORMAL_ROSTER)
                ' "YES" appears only when HasPublishedDay finds every day of the period published.
                lblPublished.Text = "Published: " & If(HasPublishedDay(), "YES", "NO")
                lblPublished.Top = Me.Height - lblPublished.Height - If(Helpers2.SkinModule.IsSkinReady, 1, 40)
                lblPublished.Left = lblLastModified.Right + 15

                ' The first confirmed day limits Delete to a system engineer. This only narrows
                ' the button: a button already disabled stays disabled.
                For dayIndex As Integer = 0 To 13
                    If _submittedRoster.DayIsConfirmed(dayIndex) Then
                        If btnDelete.Enabled Then
                            btnDelete.Enabled = IsSystemEngineerLoggedIn(_comodFiles.Access)
                        End If
                        Exit For
                    End If
                Next

                ' The same narrowing applies when the roster date is finalised, or when a
                ' template's department filter is finalised.
                If ContainsFinalisedDate(_comodFiles.FinalisedRosters, RosterHelpers.RosterDate) OrElse
                        (RosterHelpers.RosterType = enumRosterType.TEMPLATE AndAlso _comodFiles.FinalisedRosters.ContainsTemplate(RosterHelpers.DepartmentFilter)) Then
                    If btnDelete.Enabled Then
                        btnDelete.Enabled = IsSystemEngineerLoggedIn(_comodFiles.Access)
                    End If
                End If

                GetRosterControl().UnblockCallsToRefreshMe(True)

            End Using

        End Sub

        ''' <summary>
        ''' Returns True only when every day of the 7- or 14-day period is published. The first
        ''' unpublished day returns False.
        ''' </summary>
        Private Function HasPublishedDay() As Boolean
            Dim lastDay As Integer = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
            For dayIndex As Integer = 0 To lastDay
                If Not _currentRoster2.Days(RosterHelpers.RosterDate.AddDays(dayIndex)).Published Then
                    Return False
                End If
            Next
            Return True
        End Function
    End Class
End Namespace

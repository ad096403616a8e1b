' Rebuilds the roster view: it sizes the shift rows from the control's height, builds one tab per
' staff member or one per day, and then creates the time strip, the staff header, the hours label
' and the roster rows. When CaptureInProgress is set, tab names and data go to NewLookDayStrip and
' the layout is taken from GetShiftControlParent. Otherwise real pages are added to tbcRoster. The
' SHIFT_SELECTOR_* fields set here are shared with RepositionScrollbar and CreateRosterRow, so the
' sizes must be settled before the arrays and rows are built. Drawing is suspended at the start
' and resumed at the end only in capture mode.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl

#Region "Extended Setup Routine"

    ''' <summary>
    ''' Can be called again to rebuild the view, because it clears the tab pages and the shift
    ''' parent's controls before recreating them.
    ''' </summary>
    Public Sub ExtSetupTabAndRosterStrips()

        Dim lstTabNames As List(Of String)
        Dim iTotalsLeft As Integer
        Dim blnPublicHoliday As Boolean
        Dim colStaff As clStaff
        Dim iStaff As Integer
        Dim blnShowStaff As Boolean
        Dim iSplitCount As Integer
        Dim idxDay As Object
        Dim iShift As Integer
        Dim iDay As Integer
        Dim lstTabData As List(Of Object)
        Dim iRow As Integer

        ' In capture mode the width comes from the shift control parent rather than the user
        ' control. Row height switches at 984 pixels of control height. SuspendDrawing here is
        ' paired with ResumeDrawing at the end of the method under the same flag.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            SHIFT_SELECTOR_WIDTH = GetShiftControlParent().Width - SHIFT_SELECTOR_WIDTH_OFFSET
            SHIFT_SELECTOR_HEIGHT = If(Me.Height >= 984, NEW_LOOK_LARGE_SHIFT_SELECTOR_HEIGHT, NEW_LOOK_SMALL_SHIFT_SELECTOR_HEIGHT)
            ControlTools.ControlLayout.SuspendDrawing(Me)
        Else
            SHIFT_SELECTOR_WIDTH = Me.Width - SHIFT_SELECTOR_WIDTH_OFFSET
        End If

        ' The maximum row count depends on the available height, measured from the same surface
        ' used for the width.
        MAX_SHIFT_SELECTOR_COUNT = GetMaxVisibleShiftSelectorCount(If(AppSettings.ControlHelpers.CaptureInProgress, GetShiftControlParent().Height, Me.Height), False)
        SHIFT_SELECTOR_COUNT = MAX_SHIFT_SELECTOR_COUNT

        ' All per-row arrays are sized to the maximum count. The later cut to 7 or 14 rows by
        ' employee can only lower SHIFT_SELECTOR_COUNT, so row indices stay within bounds.
        mbtnStaff = New Button(SHIFT_SELECTOR_COUNT - 1) {}
        mbtnQualifications = New Button(SHIFT_SELECTOR_COUNT - 1) {}
        ' This is an array of lists, and each element stays Nothing until it is assigned
        ' elsewhere.
        SelectedQualifications = New List(Of String)(SHIFT_SELECTOR_COUNT - 1) {}
        mroShift = New RosterStripAPIv2_0(SHIFT_SELECTOR_COUNT - 1) {}
        mlblDate = New Label(SHIFT_SELECTOR_COUNT - 1) {}
        mlblShiftHours = New Label(SHIFT_SELECTOR_COUNT - 1) {}
        mlblShiftCost = New Label(SHIFT_SELECTOR_COUNT - 1) {}

        ' make sure the pay use filter is pointed to the correct pay group
        mpayUse = CType(ConvertOldPayGroup(If(App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, GetGroupAtPeriodStart(Groups, App.RosterHelpers.RosterDate), Groups.Current)), ObsaTo.Core.PayGroup)

        ' Capture mode keeps tbcRoster's pages, because its tabs are drawn by NewLookDayStrip
        ' instead.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            tbcRoster.TabPages.Clear()
        End If

        ' Clearing the parent also drops the previous scroll bar and time strip. A new scroll bar
        ' is then created, and the handler is attached to that new instance only.
        GetShiftControlParent().Controls.Clear()

        vscRoster = New VScrollBar
        vscRoster.Parent = GetShiftControlParent()

        ' By employee, each row is a day of the period: 14 for a fortnightly roster or 7
        ' otherwise, capped at the maximum. For example, a fortnight with room for 10 rows gives
        ' 10 rows.
        If mbRosterByEmployee Then
            SHIFT_SELECTOR_COUNT = CInt(IIf(GarviDex.FortnightlyRoster, 14, 7))
            If SHIFT_SELECTOR_COUNT > MAX_SHIFT_SELECTOR_COUNT Then
                SHIFT_SELECTOR_COUNT = MAX_SHIFT_SELECTOR_COUNT
            End If
        Else
            SHIFT_SELECTOR_COUNT = MAX_SHIFT_SELECTOR_COUNT
        End If

        ' Called only after SHIFT_SELECTOR_COUNT has its final value.
        RepositionScrollbar()
        AddHandler vscRoster.ValueChanged, AddressOf vscRoster_ValueChanged
        vscRoster.Visible = True

        lstTabNames = New List(Of String)
        lstTabData = New List(Of Object)

        If mbRosterByEmployee Then
            ' one tab per staff member
            colStaff = Clone(Of clStaff)(App.RosterHelpers.CurrentStaff)
            If StaffCodeOrder.Count > 0 Then
                colStaff.SortByCodes(StaffCodeOrder)
            End If

            For iStaff = 0 To colStaff.Count - 1
                blnShowStaff = True
                ' An empty department filter leaves every staff member shown.
                If msNewDepartmentFilter.Count > 0 Then
                    blnShowStaff = RosterRules2.StaffRosterHelpers.StaffMatchesDepartments(modSession.Username, colStaff(iStaff).Code, msNewDepartmentFilter)
                End If

                ' For a terminated staff member, each day of the period is scanned. On each day
                ' the first shift with their code adds its split count, and the scan stops at the
                ' first day with any splits. They are hidden when no day has splits.
                If IsStaffTerminated(colStaff(iStaff)) Then
                    ' only show this staff member if they have shifts on the roster
                    iSplitCount = 0
                    For idxDay = 0 To IIf(GarviDex.FortnightlyRoster, 13, 6)
                        For iShift = 0 To mRoster.Days(App.RosterHelpers.RosterDate.AddDays(idxDay)).Shifts.Count - 1
                            If mRoster.Days(App.RosterHelpers.RosterDate.AddDays(idxDay)).Shifts(iShift).StaffCode = colStaff(iStaff).Code Then
                                iSplitCount += mRoster.Days(App.RosterHelpers.RosterDate.AddDays(idxDay)).Shifts(iShift).Splits.Count
                                Exit For
                            End If
                        Next
                        If iSplitCount > 0 Then
                            Exit For
                        End If
                    Next
                    If iSplitCount = 0 Then
                        blnShowStaff = False
                    End If
                End If

                ' The staff member must also be found in CurrentStaff (IndexOf not -1) before a
                ' tab is made.
                If blnShowStaff AndAlso App.RosterHelpers.CurrentStaff.IndexOf(colStaff(iStaff).Code, True) <> -1 Then
                    ' Capture mode collects the display name with the staff code as its item data.
                    ' Otherwise a tab page is named with a message-text prefix followed by the
                    ' code.
                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        lstTabNames.Add(StaffName(colStaff, True, LocOpts.ShowSurnameLast, colStaff(iStaff).Code, False, False, "", False))
                        lstTabData.Add(colStaff(iStaff).Code)
                    Else
                        tbcRoster.TabPages.Add(StaffName(colStaff, True, LocOpts.ShowSurnameLast, colStaff(iStaff).Code, False, False, "", False))
                        tbcRoster.TabPages(tbcRoster.TabPages.Count - 1).Name = StringTable.StringTable.GetMessageText(1005682) & colStaff(iStaff).Code
                        tbcRoster.TabPages(tbcRoster.TabPages.Count - 1).UseVisualStyleBackColor = True
                    End If
                End If
            Next
        Else
            ' one tab per day
            For iDay = 0 To If(GarviDex.FortnightlyRoster, 13, 6)
                ' The date label format depends on roster type. In capture mode day items get no
                ' data, so lstTabData stays empty.
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                        lstTabNames.Add(Format(App.RosterHelpers.RosterDate.AddDays(iDay), StringTable.StringTable.GetMessageText(246650)))
                    Else
                        lstTabNames.Add(Format(App.RosterHelpers.RosterDate.AddDays(iDay), StringTable.StringTable.GetMessageText(219136)))
                    End If
                Else
                    If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                        tbcRoster.TabPages.Add(Format(App.RosterHelpers.RosterDate.AddDays(iDay), StringTable.StringTable.GetMessageText(246070)))
                    Else
                        tbcRoster.TabPages.Add(Format(App.RosterHelpers.RosterDate.AddDays(iDay), StringTable.StringTable.GetMessageText(219136)))
                    End If
                    ' Page name uses the same prefix plus the day offset, so page index iDay is
                    ' RosterDate plus iDay days.
                    tbcRoster.TabPages(iDay).Name = StringTable.StringTable.GetMessageText(1005682) & CStr(iDay)
                    tbcRoster.TabPages(iDay).UseVisualStyleBackColor = True
                End If
            Next
        End If

        ' Either hands the collected lists to the strip or moves grpDay onto the selected tab
        ' page.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            NewLookDayStrip().SetItemsAndData(lstTabNames, lstTabData)
        Else
            grpDay.Parent = tbcRoster.SelectedTab
        End If

        With GarviDex.BusinessHours
            ' The time strip covers the business-hours span at the selector width.
            mtiTimes = New TimeStrip(TIME_STRIP_OVERHANG, SHIFT_SELECTOR_WIDTH, TIME_STRIP_HEIGHT, .Span, .BlockLength, New List(Of clPeriod))
            mtiTimes.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        End With

        ' Starts TIME_STRIP_OVERHANG left of the selectors. Its top sits under the staff strip in
        ' capture mode, otherwise directly above the first selector.
        mtiTimes.SetBounds(SHIFT_SELECTORS_LEFT - TIME_STRIP_OVERHANG, If(AppSettings.ControlHelpers.CaptureInProgress, STAFF_STRIP_HEIGHT, FIRST_SHIFT_SELECTOR_TOP - TIME_STRIP_HEIGHT), 0, 0, BoundsSpecified.Location)
        mtiTimes.Parent = GetShiftControlParent()

        If AppSettings.ControlHelpers.CaptureInProgress Then
            lblNewLookTime.Parent = GetShiftControlParent()
            lblNewLookTime.AutoSize = False
            lblNewLookTime.SetBounds(0, STAFF_STRIP_HEIGHT, SHIFT_SELECTORS_LEFT, TIME_STRIP_HEIGHT)
            lblNewLookTime.TextAlign = ContentAlignment.MiddleLeft
            lblNewLookTime.Text = StringTable.StringTable.GetMessageText(578560)
            lblNewLookTime.Font = New Font(lblNewLookTime.Font.FontFamily, 10.0F, FontStyle.Bold)
            lblNewLookTime.BackColor = Color.FromArgb(255, 243, 243, 243)
            If modRebrand.ENABLE_REBRAND Then
                lblNewLookTime.ForeColor = Color.Black
            End If
        End If

        ' The staff count panel and its header label exist only in the one-tab-per-day layout.
        If Not mbRosterByEmployee Then
            AddStaffHourPanel(GetShiftControlParent())
            lblStaff.Parent = pnlStaffCount

            If AppSettings.ControlHelpers.CaptureInProgress Then
                lblNewLookStaffBorder.Parent = pnlStaffCount
                lblNewLookStaffBorder.AutoSize = False
                lblNewLookStaffBorder.SetBounds(0, 0, SHIFT_SELECTORS_LEFT, STAFF_STRIP_HEIGHT)
                lblNewLookStaffBorder.BackColor = Color.FromArgb(255, 242, 242, 242)
                lblNewLookStaffBorder.SendToBack()
                lblStaff.AutoSize = False
                lblStaff.SetBounds(1, 1, SHIFT_SELECTORS_LEFT - 2, STAFF_STRIP_HEIGHT - 2)
                lblStaff.TextAlign = ContentAlignment.MiddleLeft
                lblStaff.Text = StringTable.StringTable.GetMessageText(1005700)
                lblStaff.Font = New Font(lblStaff.Font.FontFamily, 10.0F, FontStyle.Bold)
                If modRebrand.ENABLE_REBRAND Then
                    lblStaff.ForeColor = NewLook.Colours.modNewLookColours.REBRAND_FG
                    lblStaff.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG
                Else
                    lblStaff.BackColor = Color.White
                    lblStaff.ForeColor = Color.Black
                End If
            Else
                lblStaff.AutoSize = True
                lblStaff.Text = StringTable.StringTable.GetMessageText(1005026)
                lblStaff.Font = New Font(lblStaff.Font, FontStyle.Bold)
                lblStaff.BackColor = Color.Moccasin
                lblStaff.ForeColor = Color.Black
            End If

            lblStaff.Visible = True
        End If

        ' Staff hour strips use the same span and block length as the time strip.
        setupStaffHourStrips(GarviDex.BusinessHours.Span, GarviDex.BusinessHours.BlockLength)

        ' The totals column starts right of the selectors. For example, left 100, width 600 and
        ' offset 5 give 705.
        iTotalsLeft = SHIFT_SELECTORS_LEFT + SHIFT_SELECTOR_WIDTH + TOTALS_OFFSET

        If AppSettings.ControlHelpers.CaptureInProgress Then
            If modRebrand.ENABLE_REBRAND Then
                pnlStaffCount.ForeColor = GetRebrandForeColour()
                pnlStaffCount.BackColor = GetRebrandBackColour()
            End If
        Else
            ' Outside capture mode an hours heading is placed 14 pixels above the first row at the
            ' totals column.
            mlblHours = New Label
            mlblHours.Parent = GetShiftControlParent()
            mlblHours.Text = StringTable.StringTable.GetMessageText(573026)
            mlblHours.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            mlblHours.Font = New Font(mlblHours.Font, FontStyle.Bold Or FontStyle.Underline)
            mlblHours.Top = FIRST_SHIFT_SELECTOR_TOP - 14
            mlblHours.Visible = True
            mlblHours.Left = iTotalsLeft
            mlblHours.Size = New Size(55, 13)
            mlblHours.TextAlign = ContentAlignment.TopRight
        End If

        GetCurrentDayIndex()

        ' The holiday check applies only to normal rosters, uses RosterDate, and passes the same
        ' flag to every row.
        blnPublicHoliday = False
        If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
            blnPublicHoliday = IsPubHol(App.RosterHelpers.RosterDate, PubHols, LocHols, True)
        End If

        ' Creates exactly SHIFT_SELECTOR_COUNT rows, never more than the arrays hold.
        For iRow = 0 To SHIFT_SELECTOR_COUNT - 1
            CreateRosterRow(iRow, blnPublicHoliday, iTotalsLeft, False)
        Next

        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' By employee the first tab is always selected. By day the last index is restored, and
            ' a failed assignment falls back to the first day.
            If mbRosterByEmployee Then
                NewLookDayStrip().SelectedIndex = 0
            Else
                Try
                    NewLookDayStrip().SelectedIndex = miLastSelectedTabIndex
                Catch
                    NewLookDayStrip().SelectedIndex = 0
                End Try
            End If
        Else
            ' A failed restore leaves the tab control's current selection.
            Try
                tbcRoster.SelectedIndex = miLastSelectedTabIndex
            Catch
            End Try
        End If

        ' Runs after rows exist and a tab has been selected.
        InitialiseRosterAndTimeStrips(False)

        ' Ratio controls show only when ratios are enabled and the view is by day.
        CType(GetChildCountLabel(Me), Control).Visible = GarviDex.ShowRatios AndAlso Not mbRosterByEmployee
        GetChildRatio().Visible = GarviDex.ShowRatios AndAlso Not mbRosterByEmployee

        ' Hours are refreshed only when the selected page is the hours tab, matched by name.
        If tbcRoster.SelectedTab IsNot Nothing AndAlso tbcRoster.SelectedTab.Name = CType(GetHoursTab(Me), Control).Name Then
            RefreshHours()
        End If

        ' Ends the capture-mode suspension begun at the top.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ControlTools.ControlLayout.ResumeDrawing(Me)
        End If

    End Sub

#End Region

End Class
End Namespace

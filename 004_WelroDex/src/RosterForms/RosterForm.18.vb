' Part of the roster form: it loads the form's options behind a progress dialog, passes the
' current roster objects to the roster, budget, pay and sales controls, and opens the accruals,
' hours and audit log windows. OnFormLoad2 hides the form off screen, checks the screen size,
' anchors the controls and runs LoadRosterOptions through a modal progress dialog.
' RefreshRosterReferences pushes the shared roster fields (_currentRoster, _legacyRoster,
' _currentRoster2, _submittedRoster, _timesheet) into the child controls. The button handlers read
' the same fields and RosterHelpers' date and roster type.
Imports System.Threading
Imports App
Imports AppSettings
Imports Helpers2
Imports MessageDialogs
Imports RosterSerialisation
Imports WelroDex

Namespace RosterForms
    Partial Friend Class RosterForm
        Inherits Form

#Region "Constants & Variables"

#End Region

        Private Sub RefreshRosterReferences(ByVal refreshAdjacentDays As Boolean)
            ' Adjacent days are only fetched for a normal roster whose business hours span at
            ' least 24 hours, so the caller's request is overridden in every other case.
            If RosterHelpers.RosterType <> modEnums.enumRosterType.NORMAL_ROSTER OrElse Not _comodMain.BusinessHoursSpanAtLeast24Hours(_comodFiles.GarviDex) Then
                refreshAdjacentDays = False
            End If

            ' Empty day objects in all three roster models are handed to GetAdjacentRosterDays to
            ' be filled, but only the v2 pair is used afterwards.
            Dim previousDay As New clRoster.clDay
            Dim nextDay As New clRoster.clDay
            Dim previousDayV1 As New SolriNia.Core.RosterDay
            Dim nextDayV1 As New SolriNia.Core.RosterDay
            Dim previousDayV2 As New ObsaTo.Core.Roster.Day
            Dim nextDayV2 As New ObsaTo.Core.Roster.Day

            If refreshAdjacentDays Then
                ' The end date is the roster date plus 13 days for a fortnightly roster, or
                ' plus 6 otherwise, so 14 or 7 days inclusive. For example, a start on day 0 ends
                ' on day 6.
                RosterBridge.GetAdjacentRosterDays(Me, RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, RosterHelpers.RosterDate, RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), previousDay, nextDay, previousDayV1, nextDayV1, previousDayV2, nextDayV2, True)
                ' Loads the days just before and after the roster period into the v2 roster
                ' control, so it can show shifts that cross the period's edges.
                RefreshBoundaryDays(ctlRosterAPIv2_0, previousDayV2, nextDayV2)
            End If

            ' These reference updates run whether or not adjacent days were refreshed, so each
            ' control always ends up holding the form's current roster objects.
            ctlRosterAPIv2_0.UpdateRosterObjectRef(_currentRoster2, _submittedRoster, _timesheet)
            ctlBudget.UpdateRosterObjectRef(_currentRoster, _legacyRoster, _currentRoster2, _submittedRoster)
            ctlPays.UpdateRosterObjectRef(_currentRoster, _legacyRoster, _currentRoster2)
            ctlSales.UpdateRosterObjectRef(_currentRoster, _legacyRoster, _currentRoster2)
        End Sub

        Public Sub SyncSenderState(ByVal sender As Object)
            Dim skinReady As Boolean = SkinModule.IsSkinReady
        End Sub

        Private Sub OnFormPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
            SyncSenderState(sender)
        End Sub

#Region "Form Events"

        Private Sub OnFormLoad2(ByVal sender As Object, ByVal e As EventArgs)
            If Me.DesignMode Then
                Return
            End If

            ' not changing dropdowns etc...
            Control.CheckForIllegalCrossThreadCalls = False

            ' Moves the form far off screen at zero size while it loads under a skin, so it is not
            ' seen before it is laid out.
            If SkinModule.IsSkinReady Then
                Me.SetBounds(-5000, -5000, 0, 0)
            End If
            SetTabControl(Me, ctlRosterAPIv2_0)

            Dim screenRect As Rectangle = Screen.AllScreens(0).Bounds

            ' Only the first screen in Screen.AllScreens is checked; below 800x600 the user gets a
            ' message and the form closes before anything is loaded.
            If screenRect.Width < 800 OrElse screenRect.Height < 600 Then
                MessageBoxCompat.ShowMessage(Me, CStr(LoadResourceString(781510)), MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
                Return
            End If

            GetRosterControl().Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            ctlPays.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            ctlBudget.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            ctlSales.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

            ' The theme and layout are skipped while ControlHelpers reports a capture in progress.
            If Not ControlHelpers.CaptureInProgress Then
                ApplyThemeAndLayout()
            End If

            ' LoadRosterOptions is handed to the progress dialog as a ThreadStart, and ShowDialog
            ' blocks the load handler until that dialog closes.
            Dim loadOptions As New ThreadStart(AddressOf LoadRosterOptions)
            Dim progressForm As Form = New ProgressDlg(CStr(LoadResourceString(781630)), loadOptions, False)
            SkinModule.SkinFormAndFitScreen(progressForm, True)
            DirectCast(progressForm, ProgressDlg).ShowDialog()

            ' Both combos widen their drop-down to fit the longest item each time they open.
            AddHandler cboSort.DropDown, AddressOf OnComboDropDown
            AddHandler ComboBox1.DropDown, AddressOf OnComboDropDown

            ' A form recorded in SessionSource is closed once this form has loaded, and the field
            ' is cleared so it is not closed again.
            If RosterHelpers.SessionSource IsNot Nothing Then
                CloseForm2(RosterHelpers.SessionSource)
            End If
            RosterHelpers.SessionSource = Nothing
        End Sub

        Private Sub LoadRosterOptions()
            LayoutControls()
            ' _isLoading is cleared before LoadSiteOptions, so handlers that run during site
            ' option loading act as they would after loading.
            _isLoading = False
            LoadSiteOptions()
            _allDepartments = True
            chkRosterByEmployee.Text = CStr(LoadResourceString(781682))

            ' user must have access to see financial info
            If Not IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) Then
                ' Without the SEE_FINANCIALS permission the budget control's financial figures are
                ' turned off.
                ctlBudget.DisableFinancials()
            End If

            Me.Enabled = True
            CheckDepartmentAccess()
            GetUpdateTimer().Enabled = True
            Me.Enabled = True
            _accrualsVisible = True

            ' accruals for the current pay group...
            Dim selected_group As clGroups.clPayGroup
            selected_group = _comodFiles.Groups.GetPayGroupAt(RosterHelpers.RosterDate)
            ' The accruals button shows only when the pay group in force on the roster date uses
            ' accruals and the site has not turned accruals off.
            Me.btnCheckAccruals.Visible = selected_group.UsesAccruals() AndAlso Not _comodFiles.GarviDex.SiteDoesNotUseAccruals

            ' When departments are in use and at least one exists, the method returns here, so the
            ' location options are not read and the form layout is not saved.
            If _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0 Then
                Return
            End If

            ' load the Roster conditions into memory
            _comodSerialise.ReadLocOpts(Me, "", "")
            _comodFiles.LocOpts.Roster.UseDeptColors = False
            SaveFormLayout(Me)
        End Sub

#End Region

        Private Sub OnCheckAccrualsClick(ByVal sender As Object, ByVal e As EventArgs)

            ' get accrual employees for pop up
            _currentRoster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(RosterHelpers.RosterDate, _currentRoster2)
            Dim employees As New List(Of String)
            ' Only the checked departments are passed. With none checked, the list is empty.
            For Each employeeName As String In UctComboboxChecklist1.CheckedItems
                employees.Add(employeeName)
            Next

            Dim f As New frmCheckAccruals(_currentRoster, employees)
            f.ShowDialog(Me)
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            f.Dispose()

        End Sub

        Private Sub btnHoursCategory_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim g As clGroups.clPayGroup

            ' A normal roster uses the pay group in force on the roster date, and rotating or
            ' template rosters use the current pay group.
            If RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                g = _comodFiles.Groups.GetPayGroupAt(RosterHelpers.RosterDate)
            Else
                g = _comodFiles.Groups.Current
            End If

            ' Only one hours window is kept open; if any frmHours is already open, the one held in
            ' _hoursForm is restored and brought forward instead of a new one being made.
            Dim any As Boolean = Application.OpenForms.OfType(Of frmHours)().Any()
            If Not any Then
                _hoursForm = New frmHours(_selectedDepartments, RosterHelpers.RosterDate, _currentRoster, _legacyRoster, _currentRoster2, g, _accrualsVisible)
                _hoursForm.Show()
            Else
                _hoursForm.WindowState = FormWindowState.Normal
                _hoursForm.BringToFront()
            End If

        End Sub

        Private Sub OnComboDropDown(ByVal sender As Object, ByVal e As EventArgs)
            Dim combo As ComboBox = CType(sender, ComboBox)
            Dim dropDownWidth As Integer = combo.DropDownWidth
            Dim g As Graphics = combo.CreateGraphics()
            Dim itemFont As Font = combo.Font
            Dim scrollBarWidth As Integer

            ' Room for the vertical scroll bar is added only when the list has more items than the
            ' drop-down shows at once.
            If combo.Items.Count > combo.MaxDropDownItems Then
                scrollBarWidth = SystemInformation.VerticalScrollBarWidth
            Else
                scrollBarWidth = 0
            End If

            ' The width starts from the current DropDownWidth and only grows, never shrinks. For
            ' example, at 120 with the longest item measuring 150.7 and a 17 pixel scroll bar,
            ' CInt gives 151 and the new width is 168.
            For Each item As Object In CType(sender, ComboBox).Items
                Dim itemText As String = combo.GetItemText(item)
                Dim textSize As SizeF = g.MeasureString(itemText, itemFont)
                Dim newWidth As Integer = CInt(textSize.Width) + scrollBarWidth
                If dropDownWidth < newWidth Then
                    dropDownWidth = newWidth
                End If
            Next

            g.Dispose()
            combo.DropDownWidth = dropDownWidth
        End Sub

        Private Sub OnViewAuditLogClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim audit As New clAudit

            ' get the audit list
            Dim auditList As ObsaTo.Core.AuditList = Nothing
            ' GetAudit fills auditList; if it fails, the log opens with no entries rather than not
            ' opening at all.
            If RosterUtilsv2_0.modAPIRosterv2_0.GetAudit(Me, Cloud.Session.modSession.Username, RosterHelpers.RosterDate, auditList, True) Then
                For audit_index As Integer = 0 To auditList.Items.Count - 1
                    Dim entry As New clAudit.Entry
                    entry.UTCDateTime = auditList.Items(audit_index).UTCDateTime
                    ' Each stored description is parsed into the entry's local user, user name,
                    ' user description and location.
                    _comodMain.DissembleAuditDescription(auditList.Items(audit_index).Description, entry.LocalUser, entry.UserName, entry.UserDesc, entry.Location)
                    audit.Entries.Add(entry)
                Next
            End If

            Dim description As String = ""
            Dim roster_type As modEnums.enumRosterType = RosterHelpers.RosterType

            ' The heading is chosen by roster type: a rotating roster shows the fortnight or week
            ' text with the rotation week, a template shows the department filter, and any other
            ' type shows the roster date in the resource-defined format.
            If roster_type = modEnums.enumRosterType.ROTATING_ROSTER Then
                description = LoadResourceString(781978) & If(_comodFiles.GarviDex.FortnightlyRoster, LoadResourceString(246902), StringTable.StringTable.GetMessageText(246926)) & CStr(RosterHelpers.RotationWeek2)
            ElseIf roster_type <> modEnums.enumRosterType.TEMPLATE Then
                description = LoadResourceString(521502) & RosterHelpers.RosterDate.ToString(CStr(LoadResourceString(131112)))
            Else
                description = LoadResourceString(781956) & RosterHelpers.DepartmentFilter
            End If

            Dim auditLog As New frmAuditLog(audit, description)
            auditLog.ShowDialog()

        End Sub

    End Class
End Namespace

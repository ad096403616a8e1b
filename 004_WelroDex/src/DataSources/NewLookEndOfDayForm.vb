' Embeds an end-of-day form inside a parent frmNewLookTimesheet_API and exposes thin public
' wrappers over base-class state such as day confirmation, clock-time flipping, option selection
' and per-day processing. The constructor runs designer set-up, then Initialise, then optionally
' makes the form read-only. LoadTimesheetControls links this form's plain controls to the parent's
' styled ones. CalcWageSalesPcnt later reads the parent's cost label and sales grid to show a
' wage-to-sales percentage. Both methods cast ParentForm, so they depend on this form already
' being hosted by that parent type.
Imports WelroDex

Namespace DataSources
    Partial Class NewLookEndOfDayForm

        ''' <summary>
        ''' All arguments except pbAllowEditClockTimeFlip are passed straight to Initialise, after
        ''' InitializeComponent has created the controls that Initialise works on.
        ''' </summary>
        Public Sub New(ByRef Timesheet As ObsaTo.Core.Timesheet, _
                     ByVal bAuto As Boolean, _
                     ByVal ClockTimes As ObsaTo.Core.ClockTimes, _
                     ByVal OriginalLandClockTimes As clClockTimes, _
                     ByVal CurrentLandClockTimes As clClockTimes, _
                     ByVal RoleRoster As ObsaTo.Core.Roster, _
                     ByVal dteTimesheetStartDate As Date, _
                     ByVal dteTimesheetEndDate As Date, _
                     ByVal dteDayToShow As Date, _
                     ByVal lsShowRosteredDepartmentBeforeRosteredRole As List(Of String), _
                     ByVal lsShowActualDepartmentBeforeActualRole As List(Of String), _
                     ByVal pbAllowEditClockTimeFlip As Boolean, _
                     Optional ByVal bDayExists As Boolean = False, _
                     Optional ByVal bSave As Boolean = False)

            'This call is required by the Windows Form Designer.
            InitializeComponent()
            'Add any initialization after the InitializeComponent() call

            Me.MaximumSize = New Size()

            Initialise(Timesheet, _
                       bAuto, _
                       ClockTimes, _
                       OriginalLandClockTimes, _
                       CurrentLandClockTimes, _
                       RoleRoster, _
                       dteTimesheetStartDate, _
                       dteTimesheetEndDate, _
                       dteDayToShow, _
                       lsShowRosteredDepartmentBeforeRosteredRole, _
                       lsShowActualDepartmentBeforeActualRole, _
                       bDayExists, _
                       bSave)

            ' The read-only call comes after Initialise, so it acts on fully set-up controls; when
            ' the flag is False the constructor leaves editing state as Initialise set it.
            If pbAllowEditClockTimeFlip = True Then
                SetReadOnly(True, "fnjUqhHQrEy7WHI3oUB")
            End If

        End Sub

        ''' <summary>
        ''' Each block pairs one of this form's controls with the parent's matching control and
        ''' hands both to ReplaceControl, then writes both variables back into their fields so each
        ''' field holds whatever the helper leaves there. ParentForm must already be a
        ''' frmNewLookTimesheet_API: another type makes CType throw, and Nothing causes a
        ''' NullReferenceException on the first parent field read.
        ''' </summary>
        Public Sub LoadTimesheetControls()
            Dim loOld As Control
            Dim loParent As frmNewLookTimesheet_API
            Dim loNew As Control
            Dim grdOld As DataGridView
            Dim ndgNew As NewDataGridView

            loOld = Me.txtSearch
            loParent = CType(Me.ParentForm, frmNewLookTimesheet_API)
            loNew = loParent.nltxtSearch
            AppSettings.ControlHelpers.ReplaceControl(loOld, loNew)
            loParent.nltxtSearch = CType(loNew, NewTextBox)
            Me.txtSearch = CType(loOld, TextBox)

            loOld = Me.cboSort
            loParent = CType(Me.ParentForm, frmNewLookTimesheet_API)
            loNew = loParent.nlcboSort
            AppSettings.ControlHelpers.ReplaceControl(loOld, loNew)
            loParent.nlcboSort = CType(loNew, NewCombo)
            Me.cboSort = CType(loOld, ComboBox)

            loOld = Me.lblDailyHours
            loParent = CType(Me.ParentForm, frmNewLookTimesheet_API)
            loNew = loParent.nlbTotalHours
            AppSettings.ControlHelpers.ReplaceControl(loOld, loNew)
            loParent.nlbTotalHours = CType(loNew, NewLabel)
            Me.lblDailyHours = CType(loOld, Label)

            loOld = Me.lblDailyCost
            loParent = CType(Me.ParentForm, frmNewLookTimesheet_API)
            loNew = loParent.nlbTotalCost
            AppSettings.ControlHelpers.ReplaceControl(loOld, loNew)
            loParent.nlbTotalCost = CType(loNew, NewLabel)
            Me.lblDailyCost = CType(loOld, Label)

            ' The sales grid is not swapped. Its settings are copied into the parent's
            ' NewDataGridView instead, and CalcWageSalesPcnt later reads that parent grid.
            grdOld = Me.grdSales
            loParent = CType(Me.ParentForm, frmNewLookTimesheet_API)
            ndgNew = loParent.ndgSales
            AppSettings.ControlHelpers.CopyDataGridViewSettings(grdOld, ndgNew, True)
            loParent.ndgSales = ndgNew
            Me.grdSales = grdOld

            loOld = Me.txtNotes
            loParent = CType(Me.ParentForm, frmNewLookTimesheet_API)
            loNew = loParent.ntbNotes
            AppSettings.ControlHelpers.ReplaceControl(loOld, loNew)
            loParent.ntbNotes = CType(loNew, NewTextBox)
            Me.txtNotes = CType(loOld, TextBox)

            ' Scrolling is switched on for the parent's notes box only after the replacement above
            ' has run.
            CType(Me.ParentForm, frmNewLookTimesheet_API).ntbNotes.EnableScrollBar = True

            loOld = Me.chkCostPerShift
            loParent = CType(Me.ParentForm, frmNewLookTimesheet_API)
            loNew = loParent.nlchkShowCostPerShift
            AppSettings.ControlHelpers.ReplaceControl(loOld, loNew)
            loParent.nlchkShowCostPerShift = CType(loNew, NewCheckBox)
            Me.chkCostPerShift = CType(loOld, CheckBox)

            loOld = Me.lblAccruals
            loParent = CType(Me.ParentForm, frmNewLookTimesheet_API)
            loNew = loParent.nllblAccrual
            AppSettings.ControlHelpers.ReplaceControl(loOld, loNew)
            loParent.nllblAccrual = CType(loNew, NewLabel)
            Me.lblAccruals = CType(loOld, Label)

            loOld = Me.btnReloadSales
            loParent = CType(Me.ParentForm, frmNewLookTimesheet_API)
            loNew = loParent.nlbtnReloadSales
            AppSettings.ControlHelpers.ReplaceControl(loOld, loNew)
            loParent.nlbtnReloadSales = CType(loNew, NewButton)
            Me.btnReloadSales = CType(loOld, Button)

            ' The brand colours are applied only when the rebrand switch is on; otherwise the form
            ' keeps its designer colours.
            If modRebrand.ENABLE_REBRAND Then
                ApplyBrandTheme()
            End If
        End Sub

        ''' <summary>
        ''' Shift controls and the time strip both go in pnlNewLook, the same panel whose mouse
        ''' wheel drives vscMain below.
        ''' </summary>
        Public Overrides Function GetShiftControlParent() As Control
            Return pnlNewLook
        End Function

        Public Overrides Function GetTimeStripParent() As Control
            Return pnlNewLook
        End Function

        Public Sub ApplyOption(ByVal pOption As frmEndOfDay_API.enumOptions)
            MyBase.SetOption(pOption)
        End Sub

        Public Function IsDayConfirmed(ByVal piDay As Integer) As Boolean
            Return DayIsConfirmed(piDay)
        End Function

        Public Sub SetDayConfirmed(ByVal piDay As Integer, ByVal pbConfirmed As Boolean)
            DayIsConfirmed(piDay) = pbConfirmed
        End Sub

        Public Function IsDayConfirmedForDepartment(ByVal piDay As Integer, ByVal psDepartment As String) As Boolean
            Return DayIsConfirmedForDepartment(piDay, psDepartment)
        End Function

        Public Sub SetDayConfirmedForDepartment(ByVal piDay As Integer, ByVal psDepartment As String, ByVal pbConfirmed As Boolean)
            DayIsConfirmedForDepartment(piDay, psDepartment) = pbConfirmed
        End Sub

        Public Function GetTimesheetApi() As ObsaTo.Core.Timesheet
            Return mTimesheetAPIv2_0
        End Function

        ''' <summary>
        ''' Uses the form's default indexed property with just a day number; the overload below adds
        ''' a department.
        ''' </summary>
        Public Function IsDayConfirmedByIndex(ByVal piDay As Integer) As Boolean
            Return Me(piDay)
        End Function

        Public Function IsDayConfirmedByIndexAndDepartment(ByVal piDay As Integer, ByVal psDepartment As String) As Boolean
            Return Me(piDay, psDepartment)
        End Function

        Public Function GetDayIndexBase() As Integer
            Return miDayIndexBase14
        End Function

        ''' <summary>
        ''' piDay is a day offset from the timesheet start date. For example, piDay 2 with a start
        ''' of Monday looks up Wednesday's day in the timesheet and returns its lock flag.
        ''' </summary>
        Public Function IsDayLocked(ByVal piDay As Integer) As Boolean
            Return mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(piDay)).IsLocked
        End Function

        ''' <summary>
        ''' Reading gives True only when the raw flag is set and AlreadyProcessed is False. After
        ''' Changed = True, a read can therefore still return False once the day has been processed.
        ''' </summary>
        Public Property Changed() As Boolean
            Get
                If mbChanged Then
                    Return Not AlreadyProcessed
                End If
                Return False
            End Get
            Set(ByVal value As Boolean)
                mbChanged = value
            End Set
        End Property

        Public Function TryConfirmDay(ByVal pbFirst As Boolean, ByVal pbSecond As Boolean, ByRef poTimesheet As ObsaTo.Core.Timesheet, ByRef poOriginalTimesheet As ObsaTo.Core.Timesheet) As Boolean
            Return ConfirmDay(pbFirst, pbSecond, poTimesheet, poOriginalTimesheet)
        End Function

        ''' <summary>
        ''' Calls the click handler directly, with this form as sender and empty EventArgs, so the
        ''' reset runs exactly as if the button had been pressed.
        ''' </summary>
        Public Sub OnResetClick()
            btnReset_Click(Me, New EventArgs())
        End Sub

        Public Sub OnLockDayClick()
            btnLockDay_Click(Me, New EventArgs())
        End Sub

        ''' <summary>
        ''' Always passes False as the second flag to ProcessShown, so callers choose only the first
        ''' flag, the date, the timesheets and the roster days.
        ''' </summary>
        Public Sub ProcessShownDay(ByVal pbFirst As Boolean, ByVal pdDate As Date, ByRef poTimesheet As ObsaTo.Core.Timesheet, ByRef poOriginalTimesheet As ObsaTo.Core.Timesheet, ByVal poRosterDay As ObsaTo.Core.Roster.Day, ByVal poOtherRosterDay As ObsaTo.Core.Roster.Day, ByVal pbLast As Boolean)
            ProcessShown(pbFirst, False, pdDate, poTimesheet, poOriginalTimesheet, poRosterDay, poOtherRosterDay, pbLast)
        End Sub

        Public Function GetFlipClockTimes() As Boolean
            Return MyBase.FlipClockTimes
        End Function

        Public Sub SetFlipClockTimes(ByVal value As Boolean)
            MyBase.FlipClockTimes = value
        End Sub

        Public Function CanSeeFinancials() As Boolean
            Return _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS)
        End Function

        ''' <summary>
        ''' The box is ticked only when the caller asks for it and the user has the financials
        ''' permission. A True request without that permission leaves it unticked.
        ''' </summary>
        Public Sub SetCostPerShiftChecked(ByVal value As Boolean)
            MyBase.chkCostPerShift.Checked = value AndAlso _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS)
        End Sub

        ''' <summary>
        ''' The cost comes from the parent's total-cost label once a message-table string is removed
        ''' from its text. An empty label counts as 0, and any other non-numeric text makes CSng
        ''' throw.
        ''' </summary>
        Protected Overrides Sub CalcWageSalesPcnt()
            Dim loParent As frmNewLookTimesheet_API
            Dim loForm As frmNewLookTimesheet_API
            Dim lsSalesTotal As Single
            Dim lsPcnt As Single
            Dim lnLastCol As Integer
            Dim lnCol As Integer
            Dim lsCost As Single

            loParent = CType(Me.ParentForm, frmNewLookTimesheet_API)
            ' If there is no parent form, nothing is recalculated and the existing labels keep
            ' their text.
            If loParent IsNot Nothing Then
                loForm = loParent

                If loForm.nlbTotalCost.Text = "" Then
                    lsCost = 0
                Else
                    lsCost = CSng(loForm.nlbTotalCost.Text.Replace(StringTable.StringTable.GetMessageText(32352), ""))
                End If

                lsSalesTotal = 0
                lnLastCol = loForm.ndgSales.ColumnCount - 1
                ' Only row 0 of the parent's sales grid is summed, so the grid needs at least one
                ' row whenever it has columns. Val returns 0 for text without a leading number, so
                ' such cells add nothing to the total.
                For lnCol = 0 To lnLastCol
                    If loForm.ndgSales.Rows(0).Cells(lnCol).Value IsNot Nothing Then
                        If loForm.ndgSales.Rows(0).Cells(lnCol).Value.ToString() <> "" OrElse loForm.ndgSales.Rows(0).Cells(lnCol).Value.ToString() <> StringTable.StringTable.GetMessageText(5324) Then
                            lsSalesTotal = CSng(lsSalesTotal + Val(loForm.ndgSales.Rows(0).Cells(lnCol).Value))
                        End If
                    End If
                Next

                lsPcnt = 0
                ' For example, cost 250 and sales 1000 give 0.25, shown as 25.00% with no digit
                ' grouping. A sales total of zero or below leaves the ratio at 0, which avoids
                ' dividing by zero.
                If lsSalesTotal > 0 Then
                    lsPcnt = lsCost / lsSalesTotal
                End If

                loForm.nlblWageSalesPcnt.Text = FormatPercent(lsPcnt, 2, TriState.UseDefault, TriState.UseDefault, TriState.False)

                If loForm.nlbSalesTotal IsNot Nothing Then
                    ' The sales total label shows only when the grid has more than one column, but
                    ' its text is refreshed even while it is hidden.
                    loForm.nlbSalesTotal.Visible = (loForm.ndgSales.ColumnCount > 1)
                    loForm.nlbSalesTotal.Text = Format(lsSalesTotal, StringTable.StringTable.GetMessageText(552036))
                End If

                loForm = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Each wheel notch reports a Delta of 120, so integer division turns one notch up into one
        ''' line up. A Delta of -240 moves two lines down, and a partial Delta such as 60 moves
        ''' nothing.
        ''' </summary>
        Private Sub pnlNewLook_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlNewLook.MouseWheel
            Dim lnvalue As Integer

            ' mbIgnoreScroll stays True while vscMain's value is changed here and is reset at the
            ' end.
            mbIgnoreScroll = True
            lnvalue = Me.vscMain.Value

            lnvalue -= e.Delta \ 120
            If lnvalue > -1 Then
                If lnvalue <= Me.vscMain.Maximum - Me.SHIFT_SELECTOR_COUNT + 3 Then
                    Me.vscMain.Value = lnvalue
                    miTopVisibleLine = lnvalue
                    ' RefreshMe receives True only when the roster bridge does not support the
                    ' current session user.
                    RefreshMe(Not RosterSerialisation.RosterBridge.IsSupported(WelroDex.Cloud.Session.modSession.Username))
                End If
            End If

            mbIgnoreScroll = False
        End Sub

        Public Sub ApplyBrandTheme()

            ' The background colour is set before UpdateBrandTheme runs.
            BackColor = WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
            UpdateBrandTheme()

        End Sub

        ''' <summary>
        ''' The base form's notes are updated first, then the parent's styled notes box gets both
        ''' its ReadOnlyNewLook and ReadOnly flags. Any exception, such as a missing parent, is
        ''' swallowed, so whatever steps already ran stay in place.
        ''' </summary>
        Public Overrides Sub SetNotesReadonly(ByVal value As Boolean)
            Try
                MyBase.SetNotesReadonly(value)

                Dim lotxtNotes = CType(Me.ParentForm, frmNewLookTimesheet_API).ntbNotes

                lotxtNotes.ReadOnlyNewLook = value

                CType(Me.ParentForm, frmNewLookTimesheet_API).ntbNotes.ReadOnly = value

            Catch ex As Exception

            End Try
        End Sub

    End Class
End Namespace

' Hosts a per-day end-of-day editor form inside the pnlEndOfDay panel of this timesheet window,
' handles moving between days, draws the rounded panel borders and reports change and save state
' through INewLookTimesheet. TryOpenDay decides whether the user may leave the current day,
' checking read-only mode, day locks, future days and unsaved changes, and signals a refusal
' through its ByRef flag. When navigation goes ahead it calls OpenTimesheetForm, which closes any
' previous editor before building and embedding a new one. The _timesheetSource field is the state
' these members share: the filter handlers and ChangedForNewLook check it for Nothing before
' reapplying options or reading its Changed flag. Closing the window closes the editor and then
' uploads location options to the server.
Imports C1.Win.C1FlexGrid
Imports WelroDex.MessageBox
Imports WelroDex.Cloud
Imports WelroDex.Cloud.Session.modSession
Imports C1.Win.C1Input
Imports ObsaTo.Core
Imports System.Web.Script.Serialization

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm
    Implements INewLookTimesheet

    ''' <summary>
    ''' Builds the editor in a fixed order: create it, embed it, configure it, show it, apply the
    ''' staff filter and finally unblock refresh calls.
    ''' </summary>
    Private Sub OpenTimesheetForm(dayIndex As Integer, tabsShifts_Deselected As Boolean, Optional needToRecallNewOccupancy As Boolean = False, Optional NewOccupancy As Boolean = False)
        ' The Using block disposes the overlay on every exit, including the early Exit Sub after a
        ' failed Show.
        Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            If Me._timesheetSource IsNot Nothing Then
                ' The Reload Sales click handler is detached before closing, so the shared button
                ' never calls into a closed editor.
                RemoveHandler Me.nlbtnReloadSales.Click, AddressOf Me._timesheetSource.btnReloadSales_Click
                Me._timesheetSource.Close()
                Me._timesheetSource = Nothing
            End If

            ' The editor day is StartDate offset by dayIndex; for example, a StartDate on a Monday
            ' with dayIndex 2 gives the Wednesday.
            Dim firstWeekdayOfWeek As Date = Me.StartDate.AddDays(dayIndex)
            Me._timesheetSource = New DataSources.NewLookEndOfDayForm(Me._previousTimesheet, Me._isEditable, Me._clockTimes, Me._startClockTimes, Me._endClockTimes, Me._roster, firstWeekdayOfWeek, Me.StartDate, Me.EndDate, Me.AdjustmentCodes, New List(Of String), Me._isReadOnly, needToRecallNewOccupancy, NewOccupancy)
            ' A form must have TopLevel set to False before it can be parented to a panel as a
            ' child control.
            Me._timesheetSource.TopLevel = False
            Me._timesheetSource.Parent = Me.pnlEndOfDay
            Me._timesheetSource.Dock = DockStyle.Fill
            FinishTimesheetEdit(Me._timesheetSource)
            ' Refresh calls stay blocked until UnblockCallsToRefreshMe runs after the filter
            ' option is applied, so the setup steps between them run with refresh blocked.
            BlockRefreshCalls(Me._timesheetSource)
            Me._timesheetSource.ProcessShownDay(Me._isEditable, Me.SelectedDate, Me._originalTimesheet, Me._timesheet, Me._firstDay, Me._lastDay, tabsShifts_Deselected)
            SetEditorState(Me._timesheetSource, Me.nckFlipTimes.Checked)
            AssignParentForm(Me._timesheetSource, Me)

            ' If the editor was disposed during setup, Show throws. The window then raises
            ' NeedsClose and closes itself instead of carrying on with a dead editor.
            Try
                Me._timesheetSource.Show()
            Catch ex As ObjectDisposedException
                RaiseEvent NeedsClose()
                Me.Close()
                Exit Sub
            End Try

            ' The radio buttons are checked in priority order, and Show All is used when neither
            ' of the other two is checked.
            If Me.nraOnlyShowExceptions.Checked Then
                Me._timesheetSource.ApplyOption(frmEndOfDay_API.enumOptions.ONLY_SHOW_EXCEPTIONS)
            ElseIf Me.nraHideUnpaid.Checked Then
                Me._timesheetSource.ApplyOption(frmEndOfDay_API.enumOptions.HIDE_NO_PAY)
            Else
                Me._timesheetSource.ApplyOption(frmEndOfDay_API.enumOptions.SHOW_ALL_STAFF)
            End If

            ' The second argument is True when the session username fails IsValidTextInput.
            Me._timesheetSource.UnblockCallsToRefreshMe(True, Not IsValidTextInput(Cloud.Session.modSession.Username))

            ' _isEditable has already been passed to the constructor and to ProcessShownDay, so
            ' resetting it here affects only later opens and the button states.
            Me._isEditable = False
            UpdateButtonStates()
        End Using
    End Sub

    Private Sub OnResizeRoundedRegion(sender As System.Object, e As System.EventArgs)
        modNewControls.SetRoundedRegion(Me.pnlPreSubmit, 16)
        RefreshControl(Me.pnlPreSubmit)
    End Sub

    Private Sub OnLoadRoundedRegion(sender As System.Object, e As System.EventArgs)
        modNewControls.SetRoundedRegion(Me.pnlMain, 16)
        RefreshControl(Me.pnlMain)
    End Sub

    Private Sub OnPaintPanel(sender As System.Object, e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.TranslateTransform(Me.pnlMain.AutoScrollPosition.X, Me.pnlMain.AutoScrollPosition.Y)

        If modRebrand.ENABLE_REBRAND Then
            modNewControls.DrawRoundedRectangle(Me.pnlMain, e.Graphics, GetRebrandMagentaColour(), 16)
        Else
            modNewControls.DrawRoundedRectangle(Me.pnlMain, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)
        End If

    End Sub

    Private Sub OnPaintRoundedBorder(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles pnlPreSubmit.Paint
        e.Graphics.TranslateTransform(Me.pnlPreSubmit.AutoScrollPosition.X, Me.pnlPreSubmit.AutoScrollPosition.Y)

        If modRebrand.ENABLE_REBRAND Then
            modNewControls.DrawRoundedRectangle(Me.pnlPreSubmit, e.Graphics, GetRebrandMagentaColour(), 16)
        Else
            modNewControls.DrawRoundedRectangle(Me.pnlPreSubmit, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)
        End If

    End Sub

    ''' <summary>
    ''' currentDay is the day being shown and intOption is the day to open. blnAllowNavigationAway
    ''' is set to True on each path that keeps the current day and does not open the new one.
    ''' </summary>
    Private Sub TryOpenDay(currentDay As Integer, intOption As Integer, ByRef blnAllowNavigationAway As Boolean)
        ' Read-only mode skips the lock, future-day and unsaved-changes checks entirely.
        If Me._isReadOnly Then
            OpenTimesheetForm(intOption, Me._includeAdjustments, False, False)
            ApplyReadOnlyState(Me._timesheetSource, True, LookupByIndex(865946))
            Exit Sub
        End If

        ' The nested conditions block the open only when LockEndOfDay is on, an editor exists and
        ' reports its flag for the target day, and the user is neither an admin nor holds
        ' DENY_REVIEW_CONFIRMED_END_OF_DAY.
        If Not _comodFiles.GarviDex.LockEndOfDay OrElse (Me._timesheetSource IsNot Nothing AndAlso HasEditorFlag(Me._timesheetSource, intOption)) Then
            If Not _comodFiles.Access.IsAdmin() AndAlso Not _comodFiles.Access.Allowed(enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) AndAlso _comodFiles.GarviDex.LockEndOfDay Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "This Day is locked. Time cannot currently be edited.", MsgBoxStyle.OkOnly, Nothing)
                blnAllowNavigationAway = True
                Exit Sub
            End If
        End If

        ' Compares against midnight of the target day. For example, with StartDate on a Monday and
        ' intOption 3, opening Thursday before Thursday 00:00 triggers the OK/Cancel prompt.
        If (Now() < Me.StartDate.Date.AddDays(intOption)) Then
            If Cloud.Session.modSession.Username <> CStr(LookupByIndex(982568)) OrElse Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(982588) Then
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupByIndex(982608)), MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then
                    blnAllowNavigationAway = True
                    Exit Sub
                End If
            End If
        End If

        ' The prompt appears only when an editor exists and reports unsaved changes.
        If Me._timesheetSource IsNot Nothing AndAlso Me._timesheetSource.Changed Then
            Dim blnAllowNavigation As DialogResult = WelroDex.MessageBox.modMessageBox.Show(Me, "Warning: By proceeding, you will lose any timesheet changes made on this screen." & vbNewLine & "Are you sure you want to do this?", "Proceed?", System.Windows.Forms.MessageBoxButtons.YesNoCancel)

            ' Cancel stays, Yes confirms the current day first, No discards the autosaved
            ' timesheet and opens the new day without saving.
            If blnAllowNavigation = DialogResult.Cancel Then
                blnAllowNavigationAway = True
                Exit Sub
            ElseIf blnAllowNavigation = DialogResult.Yes Then
                ' If confirming fails, the user stays on the current day. If it succeeds and the
                ' day could not be edited, that day's row in scrDays is marked Confirmed.
                Dim blnCannotEditDay As Boolean = Not CanEditDay(Me._timesheetSource, currentDay)
                If Not Me._timesheetSource.TryConfirmDay(blnCannotEditDay, IsValidTextInput(Cloud.Session.modSession.Username), Me._originalTimesheet, Me._timesheet) Then
                    blnAllowNavigationAway = True
                    Exit Sub
                End If

                If blnCannotEditDay Then
                    ApplyRowAction(Me.scrDays, currentDay, ClientControls.ButtonListPanel.ButtonRole.Confirmed)
                End If
            ElseIf blnAllowNavigation = DialogResult.No Then
                _comodMain.DeleteAutoSaveTimesheet()
            End If
        End If

        OpenTimesheetForm(intOption, Me._includeAdjustments, False, False)

        ' Guards the button and finalise updates below against there being no editor to query.
        If Me._timesheetSource Is Nothing Then
            Exit Sub
        End If

        ' The Lock Day button caption depends on whether the editor's flag is set at the index
        ' returned by GetEditorCount.
        If Not HasEditorFlag(Me._timesheetSource, GetEditorCount(Me._timesheetSource)) Then
            Me.nbtLockDay.Text = StringTable.StringTable.GetMessageText(981414)
        Else
            Me.nbtLockDay.Text = StringTable.StringTable.GetMessageText(982732)
        End If

        UpdateFinaliseState()

    End Sub

    ''' <summary>
    ''' The editor is closed and cleared before the upload, so any later handler sees Nothing and
    ''' does no work.
    ''' </summary>
    Private Sub OnFormClosingUploadOptions(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs)
        If Not (Me._timesheetSource Is Nothing) Then
            Me._timesheetSource.Close()
            Me._timesheetSource = Nothing
        End If

        _comodSerialise.UploadLocOptsToServer(Me)
    End Sub

    ''' <summary>
    ''' This handler and the two after it act only when their button is checked, so unchecking a
    ''' radio button leaves the filter alone.
    ''' </summary>
    Private Sub OnShownOnlyExceptions(sender As System.Object, e As System.EventArgs)
        If Me._timesheetSource Is Nothing Then
            Exit Sub
        End If

        If Me.nraOnlyShowExceptions.Checked Then
            Me._timesheetSource.ApplyOption(frmEndOfDay_API.enumOptions.ONLY_SHOW_EXCEPTIONS)
        End If
    End Sub

    Private Sub OnShownHideNoPay(sender As System.Object, e As System.EventArgs)
        If Me._timesheetSource Is Nothing Then
            Exit Sub
        End If

        If Me.nraHideUnpaid.Checked Then
            Me._timesheetSource.ApplyOption(frmEndOfDay_API.enumOptions.HIDE_NO_PAY)
        End If
    End Sub

    Private Sub OnShownAllStaff(sender As System.Object, e As System.EventArgs) Handles nraShowAll.CheckedChanged
        If Me._timesheetSource Is Nothing Then
            Exit Sub
        End If

        If Me.nraShowAll.Checked Then
            Me._timesheetSource.ApplyOption(frmEndOfDay_API.enumOptions.SHOW_ALL_STAFF)
        End If
    End Sub

#Region "INewLookTimesheet"
    ''' <summary>
    ''' Read-only mode always reports no changes, even if the editor's Changed flag is set.
    ''' </summary>
    Public Function ChangedForNewLook() As Boolean Implements INewLookTimesheet.ChangedForNewLook
        If Not Me._isReadOnly AndAlso Me._timesheetSource IsNot Nothing Then
            Return Me._timesheetSource.Changed
        End If

        Return False
    End Function

    ''' <summary>
    ''' Read-only mode returns False without confirming. Otherwise the first argument is True when
    ''' the day is not yet confirmed at the GetEditorCount index.
    ''' </summary>
    Public Function SaveTimesheetDay() As Boolean Implements INewLookTimesheet.SaveTimesheetDay
        If Me._isReadOnly Then Return False

        Return Me._timesheetSource.TryConfirmDay(Not Me._timesheetSource.IsDayConfirmed(GetEditorCount(Me._timesheetSource)), False, Me._originalTimesheet, Me._timesheet)
    End Function
#End Region

End Class
End Namespace

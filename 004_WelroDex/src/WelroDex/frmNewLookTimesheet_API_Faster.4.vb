' Draws the rounded main panel and runs the end-of-day checks before a timesheet is submitted.
' Those checks cover the lock, an early-date warning and a prompt for unsaved edits. It also
' passes display-option changes to the timesheet source and reports or saves that source's changes
' through the new-look interface. The handlers check `_isReadOnly` and whether `_timesheetSource`
' is Nothing. Form closing releases the source and clears it, so the Nothing-checking handlers do
' nothing afterwards.
Imports EndOfDayView
Imports MessageDialogs
Imports WelroDex.Cloud.Session
Imports WelroDex.MessageBox
Imports WelroDex.NewLook.Colours

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, frmNewLookTimesheet_API.INewLookTimesheet

    Private Sub PaintRoundedBackground(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim backColour As Color

        ' AutoScrollPosition is negative once the panel scrolls, so shifting by it keeps the
        ' background aligned with the scrolled content.
        e.Graphics.TranslateTransform(Me.pnlMain.AutoScrollPosition.X, Me.pnlMain.AutoScrollPosition.Y)
        ' With the rebrand on, dark mode picks the darker grey; otherwise a fixed light grey is
        ' used. Every branch uses a corner radius of 16.
        If ENABLE_REBRAND = True Then
            backColour = REBRAND_DARK_GREY
            If IsRebrandDarkModeEnabled() Then
                backColour = REBRAND_VERY_DARK_GREY
            End If
            DrawRoundedRectangle(Me.pnlMain, e.Graphics, backColour, 16)
        Else
            DrawRoundedRectangle(Me.pnlMain, e.Graphics, Color.FromArgb(255, 229, 229, 229), 16)
        End If

    End Sub

    ''' <summary>
    ''' The clipping region depends on the panel size, so it is rebuilt on each resize. Refresh then
    ''' repaints it with the matching corners.
    ''' </summary>
    Private Sub ApplyRoundedRegion(sender As Object, e As EventArgs) Handles pnlMain.Resize

        'Round your corners!
        SetRoundedRegion(Me.pnlMain, 16)

        Me.pnlMain.Refresh()
    End Sub

    ''' <summary>
    ''' Setting `cancel` to True tells the caller to stop the submit. The checks run in order:
    ''' read-only, lock, early date, unsaved edits. Each check can exit early.
    ''' </summary>
    Private Sub CheckEndOfDayLock(ByVal dayNumber As Integer, ByVal iDays As Integer, ByRef cancel As Boolean)
        Dim answer As DialogResult
        Dim confirmAll As Boolean

        ' Read-only mode only shows the end-of-day view locked with a message and skips every
        ' prompt.
        If Me._isReadOnly Then
            ShowEndOfDay(iDays, False, False)
            SetEndOfDayReadOnly(Me._timesheetSource, True, StringTable.StringTable.GetMessageText(865946))
            Exit Sub
        End If

        ' The outer test passes when the lock is off or the row flag is set. The inner test needs
        ' the lock on. So a user is blocked only when the lock is on, the row flag is set, and
        ' they are neither an administrator nor holding that permission.
        If Not GarviDex.LockEndOfDay OrElse (Me._timesheetSource IsNot Nothing AndAlso HasRowFlag(Me._timesheetSource, iDays)) Then
            If Not IsAdministrator(Access) AndAlso Not Access.Allowed(enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) Then
                If GarviDex.LockEndOfDay Then
                    MessageBoxCompat.ShowMessage(Me, "Last day of the week has not yet started, you are not able to submit this timesheet yet", MsgBoxStyle.OkOnly, Nothing)
                    cancel = True
                    Exit Sub
                End If
            End If
        End If

        ' The deadline is the start date, reparsed through the looked-up format, plus `iDays`. For
        ' example, a Monday start with `iDays` = 6 gives the Sunday of that week. Before the
        ' deadline the user must confirm with OK; Cancel aborts.
        If Now < CDate(Format(Me._startDate, LookupValue(12760))).AddDays(iDays) Then
            If modSession.Username <> "Archivist" OrElse modSession.Username = LookupValue(982588) Then
                If MessageBoxCompat.ShowMessage(Me, LookupValue(982608), MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then
                    cancel = True
                    Exit Sub
                End If
            End If
        End If

        If IsEditorChanged(Me._timesheetSource) Then
            ' Yes confirms the day before continuing, No continues without confirming, and Cancel
            ' aborts the submit.
            answer = modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(625482), LookupValue(625590), MessageBoxButtons.YesNoCancel)
            If answer = DialogResult.Cancel Then
                cancel = True
                Exit Sub
            End If
            If answer = DialogResult.Yes Then
                ' All rows are confirmed only when `dayNumber` has no editor flag. Only in that
                ' case is the day's button marked Confirmed.
                confirmAll = Not HasEditorFlag(Me._timesheetSource, dayNumber)
                If Not Me._timesheetSource.TryConfirmDay(confirmAll, IsValidCode(modSession.Username), Me._originalTimesheet, Me._timesheet) Then
                    cancel = True
                    Exit Sub
                End If
                If confirmAll Then
                    SetComboItem(GetScreenDays(Me), dayNumber, ClientControls.ButtonListPanel.ButtonRole.Confirmed)
                End If
            End If
        End If

        ShowEndOfDay(iDays, False, False)
        If Me._timesheetSource Is Nothing Then
            Exit Sub
        End If

        ' The lock button caption follows the row flag at the source's base day index.
        If HasRowFlag(Me._timesheetSource, Me._timesheetSource.GetDayIndexBase()) Then
            nbtLockDay.Text = LookupValue(982732)
        Else
            nbtLockDay.Text = LookupValue(981414)
        End If
        UpdateEndOfDayButtons()

    End Sub

    Private Sub HandleFormClosing(sender As Object, e As FormClosingEventArgs)

        If Not Me._timesheetSource Is Nothing Then
            ' The source is released and then cleared, so later handlers find Nothing and do
            ' nothing.
            CloseForm2(Me._timesheetSource)
            Me._timesheetSource = Nothing
        End If

    End Sub

    Private Sub HandleOnlyShowExceptionsChanged(sender As Object, e As EventArgs)

        If Not Me._timesheetSource Is Nothing Then
            ' Unchecking also raises this event, so only the option that becomes checked is
            ' applied. The two handlers below do the same.
            If nraOnlyShowExceptions.Checked Then
                ApplyEditorOption(Me._timesheetSource, frmEndOfDay_API.enumOptions.ONLY_SHOW_EXCEPTIONS)
            End If
        End If

    End Sub

    Private Sub HandleHideUnpaidChanged(sender As Object, e As EventArgs)

        If Not Me._timesheetSource Is Nothing Then
            If nraHideUnpaid.Checked Then
                ApplyEditorOption(Me._timesheetSource, frmEndOfDay_API.enumOptions.HIDE_NO_PAY)
            End If
        End If

    End Sub

    Private Sub HandleShowAllStaff(sender As Object, e As EventArgs)

        If Not Me._timesheetSource Is Nothing Then
            If nraShowAll.Checked Then
                ApplyEditorOption(Me._timesheetSource, frmEndOfDay_API.enumOptions.SHOW_ALL_STAFF)
            End If
        End If

    End Sub

    ''' <summary>
    ''' No changes are reported in read-only mode or when no source is open.
    ''' </summary>
    Public Function ChangedForNewLook() As Boolean Implements frmNewLookTimesheet_API.INewLookTimesheet.ChangedForNewLook
        If Me._isReadOnly Then
            Return False
        ElseIf Me._timesheetSource Is Nothing Then
            Return False
        Else
            Return Me._timesheetSource.Changed
        End If
    End Function

    Public Function SaveTimesheetDay() As Boolean Implements frmNewLookTimesheet_API.INewLookTimesheet.SaveTimesheetDay

        Dim success As Boolean

        If Me._isReadOnly Then
            success = False
        Else
            ' The confirm-all argument is derived from the editor flag at the row-count index, not
            ' at a chosen day. No username check is passed here.
            success = Me._timesheetSource.TryConfirmDay(Not HasEditorFlag(Me._timesheetSource, CountEditorRows(Me._timesheetSource)), False, Me._originalTimesheet, Me._timesheet)
        End If
        Return success

    End Function

    Private Sub ApplyEndOfDayOptions(sender As Object, e As EventArgs)
        Dim showSales As Boolean

        If Me._timesheetSource Is Nothing Then
            Exit Sub
        End If

        ApplyDayStates()
        If HasRowFlag(Me._timesheetSource, CountEditorRows(Me._timesheetSource)) Then
            nbtLockDay.Text = StringTable.StringTable.GetMessageText(982732)
        Else
            nbtLockDay.Text = LookupValue(981414)
        End If
        UpdateEndOfDayButtons()

        ' Sales show if sales are enabled or forced by cost centre, and the department setting
        ' does not rule them out. For example, with ShowSales on and EndOfDayByDepartment on,
        ' sales still need SiteLevelSalesByDepartment.
        showSales = (SiteSettings.ShowSales OrElse (GarviDex.UseCostCentres AndAlso GarviDex.ForceSalesByCostCentre)) AndAlso (Not GarviDex.EndOfDayByDepartment OrElse SiteSettings.SiteLevelSalesByDepartment)

        nlblWageSalesPcnt.Visible = showSales
        nlbWagePcntTxt.Visible = showSales
        GetSalesLabel(Me).Visible = showSales

        If SiteSettings.UseSales Then
            GetSalesLabel(Me).Text = LookupValue(191182)
        Else
            GetSalesLabel(Me).Text = LookupValue(622112)
        End If

    End Sub

    Private Function JoinSelectedNames() As String
        Dim result As String

        ' This needs at least one department: an empty list fails on index 0. A single entry
        ' returns unchanged, and ["A","B"] gives A, then the looked-up separator, then B.
        result = Me._departments(0)
        For i As Integer = 1 To Me._departments.Count - 1
            result = result & LookupValue(17368) & Me._departments(i)
        Next i
        Return result

    End Function

End Class
End Namespace

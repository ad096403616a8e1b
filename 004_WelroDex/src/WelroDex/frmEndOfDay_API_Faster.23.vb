' Event handlers for an end-of-day form that step to the previous or next day, switch site, save
' the day as incomplete, size a combo drop-down and place the vertical scroll bar. MarkChanged and
' grid edits set the shared dirty flag mbChanged, which the day-change and site handlers check
' before leaving so that unsaved edits can be confirmed first. Leaving a day sets retReloadForm,
' retReloadStartDate and Cancelled and then closes the form. The site handler checks the new site
' after switching to it, and on any failure it puts back the default site with its own event
' handler detached.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    Private Sub HandleConfirmClick(sender As Object, e As EventArgs)

        ' Only a non-admin user for whom IsActionAllowed returns True on this permission is
        ' stopped, and only when the day keyed by RosterDate plus miDayIndexBase14 minus 1 is
        ' locked.
        If IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) = True Then

            If _comodFiles.Access.IsAdmin() = False Then

                If mTimesheetAPIv2_0.Days(RosterDate.AddDays(miDayIndexBase14 - 1)).IsLocked = True Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You may not access previously confirmed days", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

            End If

        End If


        ' The prompt appears only for an unprocessed, dirty day. Yes saves through ConfirmDay and
        ' stays on the day if the save fails, while No falls through and leaves without saving.
        If AlreadyProcessed = False Then

            If mbChanged = True Then

                Dim sMsg As String
                Dim sMsgHeader As String

                sMsgHeader = "You have unsaved changes on today. Do you wish to continue?"
                sMsg = ""

                If MessageBox.modMessageBox.Show(Me, sMsgHeader, sMsg, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    If ConfirmDay(False, RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username), Nothing, Nothing) = False Then
                        Exit Sub
                    End If
                End If

            End If

        End If

        retReloadForm = True
        ' The reload target is one day before RosterDate, so a form showing day 10 reloads at day
        ' 9.
        retReloadStartDate = RosterDate.AddDays(-1)

        Cancelled = False

        Me.Close()

    End Sub

    Private Sub HandleNextDayClick(sender As Object, e As EventArgs)

        If IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) = True Then

            If _comodFiles.Access.IsAdmin() = False Then

                ' Same lock rule as the previous-day handler, but the key is miDayIndexBase14 plus
                ' 1.
                If mTimesheetAPIv2_0.Days(RosterDate.AddDays(miDayIndexBase14 + 1)).IsLocked = True Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You may not access previously confirmed days", MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

            End If

        End If


        If AlreadyProcessed = False Then

            If mbChanged = True Then

                Dim sMsg As String
                Dim sMsgHeader As String

                sMsgHeader = "You have unsaved changes on today. Do you wish to continue?"
                sMsg = ""

                If MessageBox.modMessageBox.Show(Me, sMsgHeader, sMsg, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    If ConfirmDay(False, RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username), Nothing, Nothing) = False Then
                        Exit Sub
                    End If
                End If

            End If

        End If

        retReloadForm = True
        ' The reload target is one day after RosterDate, so day 10 reloads at day 11.
        retReloadStartDate = RosterDate.AddDays(1)

        Cancelled = False

        Me.Close()

    End Sub

    ''' <summary>
    ''' Sets the dirty flag that the day-change and site handlers check before leaving.
    ''' </summary>
    Private Sub MarkChanged(sender As Object, e As EventArgs)
        mbChanged = True
    End Sub

    Private Sub HandleGridCellChanged(sender As Object, e As DataGridViewCellEventArgs)
        mbChanged = True

        ' The wage-to-sales percentage is recalculated on every cell edit, not only when the day
        ' is saved.
        CalcWageSalesPcnt()
    End Sub

    Private Sub HandleComboSelectionChanged(sender As Object, e As EventArgs)
        Dim cob As ComboBox
        Dim strSite As String
        Dim bDoManager As Boolean

        cob = CType(sender, ComboBox)
        ' The default site name is captured now, so every failed check below can put the combo
        ' back on it.
        strSite = App.RosterHelpers.DefaultSiteName

        If _access Is Nothing Then
            ' The access object is cloned only once, on first use, and reused on later site
            ' switches.
            _access = CType(CloneAccess(_comodFiles.Access), clAccess)
        End If

        ' bDoManager reads the same setting checked later, so that later condition depends only on
        ' EndOfDayByDepartment.
        bDoManager = _comodFiles.GarviDex.EndOfDayByDepartment

        If mbChanged = True Then

            Dim sMsg As String
            Dim sMsgHeader As String

            sMsgHeader = "You have unsaved changes on today. Do you wish to continue?"
            sMsg = ""

            If MessageBox.modMessageBox.Show(Me, sMsgHeader, sMsg, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                ' Unlike the day-change handlers, this save passes Not DayIsConfirmed and a fixed
                ' False in place of the bridge support check.
                If ConfirmDay(Not DayIsConfirmed, False, Nothing, Nothing) = False Then
                    Exit Sub
                End If
            End If

        End If

        ' Site access and RunStaticAction run before the checks, so each rejection must reapply
        ' access for the default site.
        App.RosterHelpers.CheckUserSiteAccess(Me, CStr(cob.SelectedItem), _access)
        RunStaticAction()

        If IsBeforeUnsubmittedPeriod(mtTimesheetStartDate.AddDays(miDayIndexBase14)) = True Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(625618), MsgBoxStyle.OkOnly, Nothing)

            ' The handler is detached while SelectedItem is reset, so that the reset does not
            ' re-enter this method.
            RemoveHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf HandleComboSelectionChanged)
            ComboBox1.SelectedItem = strSite
            App.RosterHelpers.CheckUserSiteAccess(Me, strSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf HandleComboSelectionChanged)
            Exit Sub
        End If

        If IsWithinReviewWindow(mtTimesheetStartDate.AddDays(miDayIndexBase14)) = True Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(625816), MsgBoxStyle.OkOnly, Nothing)

            RemoveHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf HandleComboSelectionChanged)
            ComboBox1.SelectedItem = strSite
            App.RosterHelpers.CheckUserSiteAccess(Me, strSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf HandleComboSelectionChanged)
            Exit Sub
        End If

        If _comodFiles.GarviDex.EndOfDayByDepartment = True OrElse bDoManager = True Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(626018), MsgBoxStyle.OkOnly, Nothing)

            RemoveHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf HandleComboSelectionChanged)
            ComboBox1.SelectedItem = strSite
            App.RosterHelpers.CheckUserSiteAccess(Me, strSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf HandleComboSelectionChanged)
            Exit Sub
        End If

        ' A submitting method of 0 rejects the switch.
        If _comodFiles.LocOpts.Time.Submitting.Method = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(626178), MsgBoxStyle.OkOnly, Nothing)

            RemoveHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf HandleComboSelectionChanged)
            ComboBox1.SelectedItem = strSite
            App.RosterHelpers.CheckUserSiteAccess(Me, strSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf HandleComboSelectionChanged)
            Exit Sub
        End If

        ' The submitted timesheet is read again for the new site, and if the read fails the switch
        ' is rolled back.
        If _comodSerialise.ReadSubmitted(Me, Cloud.Session.modSession.Username, mtTimesheetStartDate, App.RosterHelpers.CurrentStaff, OriginalTimesheet, mTimesheetAPIv2_0, Nothing, False, True, False) = False Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(626324), MsgBoxStyle.OkOnly, Nothing)

            RemoveHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf HandleComboSelectionChanged)
            ComboBox1.SelectedItem = strSite
            App.RosterHelpers.CheckUserSiteAccess(Me, strSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf HandleComboSelectionChanged)
            Exit Sub
        End If

        retReloadForm = True
        retReloadStartDate = RosterDate

        Cancelled = False

        Me.Close()

        ' CompleteDayChange runs after Close has been called.
        CompleteDayChange()

    End Sub

    ''' <summary>
    ''' Returns True only for dates strictly earlier than the first unsubmitted timesheet date, so
    ''' that date itself is allowed.
    ''' </summary>
    Private Function IsBeforeUnsubmittedPeriod(ByVal dt As Date) As Boolean

        Dim dtFirstDay As Date

        dtFirstDay = CDate(ClockOn.Rules.ClockOnHelpers.GetFirstUnsubmittedTimesheetDate(Me, False))

        If dt < dtFirstDay Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns True when the date is past the first unsubmitted date plus 13 days for a fortnightly
    ''' timesheet or 6 days otherwise. For example, with a weekly timesheet and day 1 as the first
    ''' unsubmitted day, the limit is day 7 and day 8 returns True.
    ''' </summary>
    Private Function IsWithinReviewWindow(ByVal dt As Date) As Boolean

        Dim dtLastDay As Date

        dtLastDay = CDate(ClockOn.Rules.ClockOnHelpers.GetFirstUnsubmittedTimesheetDate(Me, False))

        If dt > dtLastDay.AddDays(If(IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6)) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' This handler is bound to btnSaveAsIncomplete and calls ConfirmDay with True. The form closes
    ''' only when that save succeeds, and otherwise stays open.
    ''' </summary>
    Private Sub HandleCancelClick(sender As Object, e As EventArgs) Handles btnSaveAsIncomplete.Click

        If ConfirmDay(True, RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username), Nothing, Nothing) = True Then

            Cancelled = False

            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Widens the drop-down to fit the widest item text plus 15 pixels of padding, plus a scroll
    ''' bar width when there are more items than MaxDropDownItems. It never narrows below the
    ''' current DropDownWidth. For example, a 120-pixel item in a list that scrolls, with a 17-pixel
    ''' scroll bar, gives 152.
    ''' </summary>
    Private Sub AdjustDropDownWidth(sender As Object, e As EventArgs)

        Dim cob As ComboBox
        Dim strItem As String

        Dim intWidthDropDown As Integer
        Dim intWidthCombo As Integer

        cob = CType(sender, ComboBox)
        intWidthCombo = cob.DropDownWidth

        Dim g As Graphics = cob.CreateGraphics()
        Dim fnt As Font = cob.Font
        Dim intSize As Integer = If(cob.Items.Count <= cob.MaxDropDownItems, 0, SystemInformation.VerticalScrollBarWidth)

        For Each item As Object In CType(sender, ComboBox).Items
            strItem = cob.GetItemText(item)
            intWidthDropDown = CInt(g.MeasureString(strItem, fnt).Width + 15) + intSize
            If intWidthCombo < intWidthDropDown Then
                intWidthCombo = intWidthDropDown
            End If
        Next

        ' The graphics object from CreateGraphics is released once measuring is done.
        g.Dispose()

        cob.DropDownWidth = intWidthCombo

    End Sub

    ''' <summary>
    ''' Runs only while a capture is in progress. It pins vscMain to the right edge of the shift
    ''' control parent, spanning from TopOffset to the bottom.
    ''' </summary>
    Private Sub LayoutScrollBar()

        Dim lNewWidth As Integer = 0

        If AppSettings.ControlHelpers.CaptureInProgress = True Then

            lNewWidth = Me.GetShiftControlParent().Width - Me.vscMain.Width

            ' The width argument of 0 is ignored because Width is not among the BoundsSpecified
            ' flags, so the scroll bar keeps its own width.
            Me.vscMain.SetBounds(lNewWidth, TopOffset, 0, Me.GetShiftControlParent().Height - TopOffset, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Height)

        End If

    End Sub

End Class
End Namespace

' Turns the inherited combined leave and unavailability form into a new-look layout, and switches
' between its five panels from a selector. The constructor first copies settings from the
' inherited grids into new grids and swaps the inherited buttons, calendar and filters for new
' controls. It then fills the selector `nssMain` with five captions and calls `ApplyActivityType`
' to show the matching panel. The calendar handlers shift `nlcMain` by a small or large step and
' then call `LoadCalendar` to redraw. `ApplyActivityType` compares the selector's current text
' with the same string-table captions, so those captions tie the two parts together.
Imports AppSettings
Imports ColorImaging
Imports FontApplier

Namespace WelroDex
Partial Public Class frmNewLookLeave
    Inherits frmCombinedLeaveUnavailability

#Region "Initialise"
    Public Sub New()
        ' This call is required by the designer.
        BuildControls()

        ' In the designer the constructor stops after `BuildControls`, so no grid copying, control
        ' replacement or selector setup runs there.
        If UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        '================================================'

        ControlHelpers.CopyFlexGridSettings(grdRequests, ngrRequests, True)

        '================================================'

        ControlHelpers.CopyFlexGridSettings(grdConfirmedDeclinedRequests, ngrApprovedDeclined, True)

        '================================================'

        ControlHelpers.ReplaceControl(butApprove, nbtApprove)
        ControlHelpers.ReplaceControl(butDecline, nbtDecline)
        ControlHelpers.ReplaceControl(btnSetToPending, nbtSetToPending)
        ControlHelpers.ReplaceControl(_calMain, nlcMain)

        With _calMain
            ' The year label inside `_calMain` is replaced on its own, after the calendar itself
            ' has been replaced.
            ControlHelpers.ReplaceControl(.lblYear, nllblYear)
        End With

        ControlHelpers.CopyFlexGridSettings(grdAvailability, ngrUnavailability, True)

        ControlHelpers.ReplaceControl(btnAvailCreate, nbtCreate)
        ControlHelpers.ReplaceControl(btnAvailEdit, nbtEdit)
        ControlHelpers.ReplaceControl(btnAvailDelete, nbtDelete)
        ControlHelpers.ReplaceControl(btnPrintUnavailability, nlbtnPrintAv)
        ControlHelpers.ReplaceControl(btnExport, nlbtnExport)

        'Load the hidden grid
        '================================================'
        GridStyler.ApplyGridStyle(Me, grdStaffOnLeave, New Font(StringTable.StringTable.GetMessageText(35834), 8.25F, FontStyle.Regular), 12.0F)
        ' The hidden staff-on-leave grid is styled before its settings are copied, and the new
        ' grid is styled again afterwards with the same font and size.
        ControlHelpers.CopyFlexGridSettings(grdStaffOnLeave, nlgrdStaffOnLeave, True)
        GridStyler.ApplyGridStyle(Me, nlgrdStaffOnLeave, New Font(StringTable.StringTable.GetMessageText(35834), 8.25F, FontStyle.Regular), 12.0F)

        '================================================'

        ControlHelpers.ReplaceControl(chkExpAllStaff, nlChkExpAllStaff)
        ControlHelpers.ReplaceControl(dtLeaveFrom, nldtLeaveFrom)
        ControlHelpers.ReplaceControl(chkShowByDay, nlChkShowByDay)
        ControlHelpers.ReplaceControl(btnrefreshLeave, nlbtnRefreshLeave)
        ControlHelpers.ReplaceControl(btnPrintStaffOnLeave, nlbtnPrintStaffOnLeave)
        ControlHelpers.ReplaceControl(ChkSelectAllRequests, nlChkSelectAllRequests)
        ControlHelpers.ReplaceControl(chkShowAll, nlChkShowOld)
        ControlHelpers.ReplaceControl(chkExcludeUnAvailability, nlChkExcludeUnAvailability)
        ControlHelpers.ReplaceControl(chkExcludeLeaveBooking, nchkExcludeLeaveBooking)

        '================================================'

        Dim items As New List(Of String)
        ' These captions fill the selector in this order. `ApplyActivityType` compares against the
        ' same message numbers, so changing a number here needs the same change there.
        items.Add(StringTable.StringTable.GetMessageText(679502))
        items.Add(StringTable.StringTable.GetMessageText(680476))
        items.Add(StringTable.StringTable.GetMessageText(676450))
        items.Add(StringTable.StringTable.GetMessageText(876930))
        items.Add(StringTable.StringTable.GetMessageText(583640))
        nssMain.SetItems(items)

        ' This call runs once at construction, so only the panel for the selector's starting item
        ' is shown.
        ApplyActivityType()
    End Sub

    Private Sub frmNewLookLeave_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
    End Sub

    Private Sub CloseLeaveForm(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
#End Region

#Region "Calendar Movement"
    Private Sub MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A negative delta moves the calendar forward one small step and a positive delta moves it
        ' back. A delta of zero does nothing. Each move is followed by a reload.
        If e.Delta < 0 Then
            Me.nlcMain.Process_Increase_Small()
            LoadCalendar()
            Exit Sub
        ElseIf e.Delta > 0 Then
            Me.nlcMain.Process_Decrease_Small()
            LoadCalendar()
            Exit Sub
        End If
    End Sub
    Private Sub ShowNextLarge(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.nlcMain.Process_Increase_Large()
        LoadCalendar()
    End Sub
    Private Sub ShowNextSmall(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.nlcMain.Process_Increase_Small()
        LoadCalendar()
    End Sub
    Private Sub ShowPreviousSmall(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.nlcMain.Process_Decrease_Small()
        LoadCalendar()
    End Sub
    Private Sub ShowPreviousLarge(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.nlcMain.Process_Decrease_Large()
        LoadCalendar()
    End Sub

#End Region

#Region "Change Activity Type"
    Private Sub ApplyActivityType()
        ' Each panel is visible only while the selector text equals its caption. With five
        ' different captions, at most one panel shows.
        Me.nlpPending.Visible = (nssMain(False) = StringTable.StringTable.GetMessageText(679502))
        Me.nlpCalendar.Visible = (nssMain(False) = StringTable.StringTable.GetMessageText(680476))
        Me.nlpUnavailability.Visible = (nssMain(False) = StringTable.StringTable.GetMessageText(676450))
        Me.nlpHistory.Visible = (nssMain(False) = StringTable.StringTable.GetMessageText(876930))

        ' The staff list is undocked and taken off its parent before its visibility changes. It is
        ' then put back into `pnlWrapper`, set to fill it, and brought to the front so it lies
        ' over its siblings.
        Me.nlpStaffList.Dock = DockStyle.None
        Me.nlpStaffList.Parent = Nothing
        Me.nlpStaffList.Visible = (nssMain(False) = StringTable.StringTable.GetMessageText(583640))
        Me.nlpStaffList.Parent = Me.pnlWrapper
        Me.nlpStaffList.Dock = DockStyle.Fill
        Me.nlpStaffList.BringToFront()

        ' The export button and the public holiday key follow the calendar panel and show only
        ' with it.
        Me.nlbtnExport.Visible = Me.nlpCalendar.Visible
        Me.nlblPubHolKey.Visible = Me.nlpCalendar.Visible

        ' Each time the history panel is chosen, the requests grid reloads with (True, False) and
        ' the filters are applied again. Set-to-pending is enabled here, and this method never
        ' disables it.
        If Me.nlpHistory.Visible Then
            LoadRequestsGrid(True, False)
            ApplyFilters()
            Me.nbtSetToPending.Enabled = True
        End If

        ' Each time the staff list is chosen, staff leaves reload before the filters are applied.
        If Me.nlpStaffList.Visible Then
            LoadStaffLeaves(True)
            ApplyFilters()
        End If
    End Sub
#End Region

End Class
End Namespace

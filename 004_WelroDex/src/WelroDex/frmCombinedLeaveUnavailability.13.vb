' Loads and annotates the leave-request grids of the combined leave and unavailability form. On
' load the form is skinned and initialised, request counts are fetched, and the requests grid is
' loaded only when leave or unavailability requests exist; a filter change repeats that check and
' load. Loading runs through a progress dialog on a worker delegate or, while a capture is in
' progress, directly under a waiting overlay. DocheckBoxStuff walks every row, fills in each staff
' member's auto-approval settings from the leave-code lookup keyed by pay group and leave code,
' appends messages to the row, and styles one cell per row by whether its leave code is excluded.
Imports C1.Win.C1FlexGrid
Imports System.Threading

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form


#Region "Requests Grid"


    ''' <summary>
    ''' Rows start at .Rows.Fixed, so fixed header rows are skipped. found is reset to True for each
    ''' row and becomes False only when LoadCurrent is False and the row's leave code equals
    ''' _excludedStatus. For example, with LoadCurrent True every row gets the first style.
    ''' </summary>
    Sub DocheckBoxStuff(ByVal whichGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal LoadCurrent As Boolean)
        With whichGrid
            Dim r As Integer
            Dim SportalCode As String
            Dim found As Boolean
            Dim StaffIndex As Integer
            Dim liPayGroup As String
            Dim AutoApprovalBookingonWeekend As String
            Dim AutoApprovalBookingonPubHol As String

            ' Styles are added only when missing, so repeated calls on the same grid reuse them
            ' instead of adding a duplicate name.
            If Not .Styles.Contains(StringTable.StringTable.GetMessageText(684012)) Then .Styles.Add(StringTable.StringTable.GetMessageText(684012)).ImageAlign = ImageAlignEnum.Hide
            If Not .Styles.Contains(StringTable.StringTable.GetMessageText(684028)) Then .Styles.Add(StringTable.StringTable.GetMessageText(684028)).ImageAlign = ImageAlignEnum.CenterCenter
            .Cols("Select").StyleNew.Font = New Font(.Font, FontStyle.Regular)

            For r = .Rows.Fixed To .Rows.Count - 1

                found = True
                Dim sError As String = ""

                If .Item(r, "Leave Code") <> _excludedStatus Then
                    SportalCode = .Item(r, "sPortalcode")

                    ' A negative index means no staff member matched, and the defaults set below
                    ' are kept.
                    StaffIndex = mStaff.IndexOf(SportalCode, True)

                    ' Both settings start from the same default text and keep it when the staff
                    ' member is not found or _leaveCodes has no entry for the composed key.
                    AutoApprovalBookingonWeekend = StringTable.StringTable.GetMessageText(86720)
                    AutoApprovalBookingonPubHol = StringTable.StringTable.GetMessageText(86720)

                    If StaffIndex >= 0 Then
                        'check if valid leave codes have been linked to this employee key
                        liPayGroup = mStaff(StaffIndex).PayGroup + StringTable.StringTable.GetMessageText(32762) + .Item(r, "Leave Code")
                        ' The key is the staff member's PayGroup, then a separator text, then the
                        ' row's leave code. It must match the way _leaveCodes was keyed, or the
                        ' defaults stay.
                        If _leaveCodes.ContainsKey(liPayGroup) Then
                            With _leaveCodes(liPayGroup)
                                AutoApprovalBookingonWeekend = .AutoApprovalBookingonWeekend
                                AutoApprovalBookingonPubHol = .AutoApprovalBookingonPubHol
                            End With
                        End If
                    End If

                    ' The resolved values are written back into the row, so they are visible even
                    ' when no message is produced.
                    .Item(r, StringTable.StringTable.GetMessageText(683510)) = AutoApprovalBookingonWeekend
                    .Item(r, StringTable.StringTable.GetMessageText(683548)) = AutoApprovalBookingonPubHol

                    ' The two flag columns are tested independently. When both are set, the second
                    ' block adds its pieces after the first block's message.
                    If CBool(.Item(r, StringTable.StringTable.GetMessageText(682780))) OrElse CBool(.Item(r, StringTable.StringTable.GetMessageText(682844))) Then
                        If .Item(r, StringTable.StringTable.GetMessageText(682780)) Then
                            If .Item(r, StringTable.StringTable.GetMessageText(682734)) Then
                                sError = StringTable.StringTable.GetMessageText(684104)
                            Else
                                ' Each of these comparisons assigns sError, so the last one that
                                ' matches decides the message. A value that matches none leaves
                                ' sError empty for this block.
                                If AutoApprovalBookingonWeekend = StringTable.StringTable.GetMessageText(86720) Then sError = StringTable.StringTable.GetMessageText(684174)
                                If AutoApprovalBookingonWeekend = StringTable.StringTable.GetMessageText(684282) Then sError = StringTable.StringTable.GetMessageText(684292)
                                If AutoApprovalBookingonWeekend = StringTable.StringTable.GetMessageText(684382) Then sError = StringTable.StringTable.GetMessageText(684392)
                            End If
                        End If

                        If .Item(r, StringTable.StringTable.GetMessageText(682844)) Then
                            If .Item(r, StringTable.StringTable.GetMessageText(682734)) Then sError = StringTable.StringTable.GetMessageText(684498)
                            If AutoApprovalBookingonPubHol = StringTable.StringTable.GetMessageText(86720) Then sError &= StringTable.StringTable.GetMessageText(684584)
                            If AutoApprovalBookingonPubHol = StringTable.StringTable.GetMessageText(684282) Then sError &= StringTable.StringTable.GetMessageText(684692)
                            If AutoApprovalBookingonPubHol = StringTable.StringTable.GetMessageText(684382) Then sError &= StringTable.StringTable.GetMessageText(684796)
                        End If
                    End If
                End If

                If Not LoadCurrent Then
                    If .Item(r, "Leave Code") = _excludedStatus Then found = False
                End If

                ' Messages are appended to the existing cell text rather than replacing it, so
                ' each run adds to what earlier runs wrote. During a capture they go to a
                ' different column and use a different delimiter.
                If sError <> "" And Not AppSettings.ControlHelpers.CaptureInProgress Then
                    .Item(r, StringTable.StringTable.GetMessageText(581066)) = .Item(r, StringTable.StringTable.GetMessageText(581066)) & (StringTable.StringTable.GetMessageText(12150) & sError & StringTable.StringTable.GetMessageText(12150))
                ElseIf sError <> "" And AppSettings.ControlHelpers.CaptureInProgress Then
                    .Item(r, StringTable.StringTable.GetMessageText(683366)) = .Item(r, StringTable.StringTable.GetMessageText(683366)) & (StringTable.StringTable.GetMessageText(12504) & sError & StringTable.StringTable.GetMessageText(12504))
                End If

                If found Then
                    .SetCellStyle(r, .Cols(StringTable.StringTable.GetMessageText(320574)).Index, .Styles(StringTable.StringTable.GetMessageText(684930)))
                Else
                    .SetCellStyle(r, .Cols(StringTable.StringTable.GetMessageText(320574)).Index, .Styles(StringTable.StringTable.GetMessageText(684914)))
                End If
            Next

            ' Column visibility is set once, after all rows are processed. The panel resize
            ' applies only to grdRequests.
            ShowColsForGrid(whichGrid)

            If whichGrid Is grdRequests Then
                FitRequestPanelToGrid(whichGrid)
            End If
        End With
    End Sub


    ''' <summary>
    ''' Nothing happens when ShouldReload returns False. The lambda captures both arguments for the
    ''' progress dialog's worker. ShowDialog blocks until the dialog closes, and Using disposes the
    ''' dialog afterwards.
    ''' </summary>
    Sub LoadRequestsGrid(ByVal ShowIfAny As Boolean, ByVal LoadCurrent As Boolean)

        If ShouldReload() Then
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                Dim worker As ThreadStart = Sub() DoloadRequestsGrid(ShowIfAny, LoadCurrent)
                Using frmProgress As Form = New ProgressDlg("Checking leave requests", worker, True)
                    Helpers2.SkinModule.SkinFormAndFitScreen(frmProgress, True)
                    CType(frmProgress, ProgressDlg).ShowDialog()
                End Using
            Else
                Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                    DoloadRequestsGrid(ShowIfAny, LoadCurrent)
                End Using
            End If
        End If
    End Sub

    Sub FitRequestPanelToGrid(ByVal whichgrid As C1.Win.C1FlexGrid.C1FlexGrid)

        ' The width is fixed at 400 whatever grid is passed.
        pnlRequests.Width = 400

    End Sub

    ''' <summary>
    ''' The hand cursor appears only over data cells of the "Select" column. Any exception from the
    ''' hit test or column lookup leaves showHand False, so the default cursor is set.
    ''' </summary>
    Private Sub OnGridMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdAvailability.MouseMove
        Dim g As C1FlexGrid = CType(sender, C1FlexGrid)
        Dim ht As HitTestInfo
        ht = g.HitTest(e.X, e.Y)
        Dim showHand As Boolean = False
        Try
            If ht.Type = HitTestTypeEnum.Cell AndAlso ht.Column = g.Cols.Item("Select").Index And ht.Row > 0 Then
                showHand = True
            End If
        Catch ex As Exception

        End Try
        Me.Cursor = If(showHand, Cursors.Hand, Cursors.Default)
    End Sub
#End Region


    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The DesignMode check stops the designer from running the data loading.
        If Not Me.DesignMode Then
            Control.CheckForIllegalCrossThreadCalls = False

            If AppSettings.ControlHelpers.CaptureInProgress Then
                Using overlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                    LoadFormData()
                End Using
            Else
                LoadFormData()
            End If
        End If
    End Sub


    Private Sub LoadFormData()
        Dim oForm As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(oForm, True)

        InitialiseForm()

        ' The counts must be fetched before the check below, which reads LeaveRequestCount and
        ' UnavailabilityRequestCount.
        GetSportalCounts()
        InitRequestGrids()
        ' Public holidays are handed to the calendar before any grid loading.
        _calMain._PubHols = _comodFiles.PubHols

        ' Redraw is switched off on both grids during loading and switched back on afterwards,
        ' even when no load happens.
        grdRequests.Redraw = False
        grdConfirmedDeclinedRequests.Redraw = False

        If LeaveRequestCount > 0 OrElse UnavailabilityRequestCount > 0 Then
            LoadRequestsGrid(True, True)
            chkShowRequestsGrid.Checked = True
        End If

        grdRequests.Redraw = True
        grdConfirmedDeclinedRequests.Redraw = True
    End Sub

    Private Sub OnFilterChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If LeaveRequestCount > 0 OrElse UnavailabilityRequestCount > 0 Then
            ' The first tab passes True for LoadCurrent. Any other tab passes False, so rows with
            ' the excluded leave code take the alternate style. Filters are reapplied after the
            ' reload.
            LoadRequestsGrid(True, tcRequests.SelectedIndex = 0)
            ApplyFilters()
        End If

    End Sub

End Class

End Namespace

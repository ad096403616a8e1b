' Code-behind for the combined leave and unavailability form: it sets button state on load and on
' tab change, reloads or filters staff leave on request, formats the availability grid, and
' handles clicks on that grid. A click either toggles a row's flag column or opens a detail dialog
' for that row's entry. SubmitAvailabilityChanges removes every flagged row's entry from
' _availabilityList, optionally sends those entries to Sportal as one batch, then saves the list
' and deletes the matching grid rows. Each grid row's UserData holds a clsTag whose ItemIndex and
' AvailabilityIndex locate its entry in _availabilityList.
Imports C1.Win.C1FlexGrid
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form

    Private Sub OnFormLoad2(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Skipped in the designer so that JumpToToday and button changes run only at runtime.
        If Me.DesignMode Then Return

        Me.butApprove.Enabled = True
        Me.butDecline.Enabled = True
        ' Set-to-pending starts visible but disabled, the same state OnRequestsTabChanged gives
        ' every tab other than index 1.
        Me.btnSetToPending.Visible = True
        Me.btnSetToPending.Enabled = False
        Me.JumpToToday()
    End Sub

    Private Sub OnRefreshClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.LoadStaffLeaves(True)
    End Sub

    Private Sub OnStaffReloadRequested(ByVal sender As Object, ByVal e As System.EventArgs)
        Call Me.LoadStaffLeaves(True)
    End Sub

    Private Sub OnFilterChanged2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.ApplyFilters()
    End Sub

    Private Sub OnFilterOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.ApplyFilters()
    End Sub

    Private Sub OnRequestsTabChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Tab index 1 is loaded lazily: a grid with at most one row (the header) has not been
        ' filled yet, so it is loaded and filtered on first visit only.
        If Me.tcRequests.SelectedIndex = 1 Then
            If Me.grdConfirmedDeclinedRequests.Rows.Count <= 1 Then
                Me.LoadRequestsGrid(True, False)
                Me.ApplyFilters()
            End If
            ' Approve/decline apply only to the first tab's requests, and set-to-pending only to
            ' this tab's, so the enabled states are swapped.
            Me.butApprove.Enabled = False
            Me.butDecline.Enabled = False
            Me.btnSetToPending.Enabled = True
        Else
            Me.butApprove.Enabled = True
            Me.butDecline.Enabled = True
            Me.btnSetToPending.Enabled = False
        End If
    End Sub

    Private Sub ApplyGridRowFormatting(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iCol, iRow As Integer
        Dim lRowCount As Integer
        Dim sColName As String
        Dim sValue As String
        Dim bRedraw As Boolean

        ' Redraw is suspended for the bulk update and turned back on at the end only if it was on
        ' to begin with.
        bRedraw = Me.grdAvailability.Redraw
        Me.grdAvailability.Redraw = False

        lRowCount = Me.grdAvailability.Rows.Count - 1

        ' Row 0 is the header, so data rows run from 1 to Count - 1.
        For iRow = 1 To lRowCount
            ' Fourteen day columns, named by a fixed prefix plus 0 to 13.
            For iCol = 0 To 13
                sColName = StringTable.StringTable.GetMessageText(595032) & iCol.ToString

                sValue = CStr(Me.grdAvailability(iRow, sColName))

                ' With detail shown, cells beginning with the summary text are replaced by the
                ' full text kept in the cell's UserData. Otherwise, cells beginning with either of
                ' two texts collapse to that summary text.
                If Me.chkShowDetail.Checked = True Then
                    If sValue.StartsWith(StringTable.StringTable.GetMessageText(595628)) Then
                        sValue = CStr(Me.grdAvailability.GetUserData(iRow, Me.grdAvailability.Cols(sColName).Index))
                    End If
                ElseIf sValue.StartsWith(StringTable.StringTable.GetMessageText(681824)) OrElse sValue.StartsWith(StringTable.StringTable.GetMessageText(681838)) Then
                    sValue = StringTable.StringTable.GetMessageText(595628)
                End If

                Me.grdAvailability(iRow, sColName) = sValue
            Next
        Next

        Call Me.grdAvailability.AutoSizeCols()
        Call Me.grdAvailability.AutoSizeRows()

        If bRedraw Then
            Me.grdAvailability.Redraw = True
        End If
    End Sub

    Private Sub OnClearSelection(ByVal sender As Object, ByVal e As System.EventArgs)
        Call Me.ApplyAvailabilityStyles()
    End Sub

    Private Sub OnGridSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdAvailability.Click
        Dim iCol As Integer
        Dim iRow As Integer
        Dim grd As C1FlexGrid

        iRow = Me.grdAvailability.MouseRow
        iCol = Me.grdAvailability.MouseCol

        Call SuperTooltip.Hide()

        ' Clicks on the header row or outside any column only hide the tooltip; the edit and
        ' delete buttons stay unchanged.
        If iRow < 1 Or iCol < 0 Then Return

        Me.btnAvailDelete.Enabled = True
        Me.btnAvailEdit.Enabled = True

        grd = DirectCast(sender, C1FlexGrid)

        If iCol = grd.Cols(StringTable.StringTable.GetMessageText(320574)).Index Then
            ' Clicking the flag column inverts that row's checkbox value; these flags are what
            ' SubmitAvailabilityChanges collects.
            grd(iRow, StringTable.StringTable.GetMessageText(320574)) = Not grd(iRow, StringTable.StringTable.GetMessageText(320574))
        End If

        If iCol = grd.Cols(StringTable.StringTable.GetMessageText(272256)).Index Then
            ' ShowAvailabilityDetail reads the grid's current Row, not MouseRow.
            Call Me.ShowAvailabilityDetail()
        End If
    End Sub

    Private Sub SubmitAvailabilityChanges()
        Dim ao As List(Of Row)
        Dim a As clAvailability
        Dim clTag As clsTag
        Dim iAvCount As Integer
        Dim iCount As Integer
        Dim sMessage As String
        Dim iIndex As Integer

        a = New clAvailability
        ' Collects every row whose flag column is True.
        ao = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(Me.grdAvailability, StringTable.StringTable.GetMessageText(320574), True)
        iCount = ao.Count

        ao.Sort(AddressOf PortalLeaveCallbacks.Instance.CompareRowsByAvailabilityIndex)

        sMessage = ""
        If iCount = 1 Then
            sMessage = StringTable.StringTable.GetMessageText(685240)
        Else
            ' Plural form wraps the count, e.g. 3 flagged rows give prefix & "3" & suffix.
            sMessage = StringTable.StringTable.GetMessageText(685360) & iCount.ToString & StringTable.StringTable.GetMessageText(685450)
        End If

        ' DefaultButton2 makes Cancel the default, and Cancel leaves the list and grid untouched.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Cancel Then
            Return
        End If

        iIndex = 0

        Do While iIndex <= ao.Count - 1
            clTag = DirectCast(ao(iIndex).UserData, clsTag)
            iAvCount = clTag.AvailabilityIndex

            If modSportal.SportalUsingAvailability() = True Then
                ' The entry is converted and added to the batch before RemoveAt, because
                ' afterwards AvailabilityIndex no longer points at it.
                Call AddAvailabilityEntry(a, AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertEntry(Me._availabilityList.Items(clTag.ItemIndex).StaffId, Me._availabilityList.Items(clTag.ItemIndex).Items(iAvCount)))
            End If

            Me._availabilityList.Items(clTag.ItemIndex).Items.RemoveAt(iAvCount)
            iIndex = iIndex + 1
        Loop

        If modSportal.SportalUsingAvailability() = True Then
            ' All removed entries go to Sportal in one call after the loop, not one call per row.
            Call modSportal.Send_AvailabilityToSportal(GetSportalSiteCode(), a, StringTable.StringTable.GetMessageText(23586), DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
        End If

        Call _comodSerialise.WriteAvailabilityAPI2_0(Me, True, Me._availabilityList2, Me._availabilityList, True)

        ' Grid rows are removed only after saving, in row-index order, using each Row object's
        ' current Index.
        ao.Sort(AddressOf PortalLeaveCallbacks.Instance.CompareRowsByIndex)

        iIndex = 0
        Do While iIndex <= ao.Count - 1
            Me.grdAvailability.Rows.Remove(ao(iIndex).Index)
            iIndex = iIndex + 1
        Loop
    End Sub

    Private Sub ShowAvailabilityDetail()
        Dim grd As C1FlexGrid
        Dim oTag As clsTag
        Dim frm As Availability.Dialogs.AvailabilityForm

        grd = Me.grdAvailability
        oTag = DirectCast(grd.Rows(grd.Row).UserData, clsTag)

        frm = New Availability.Dialogs.AvailabilityForm(Me, True, oTag, "", CStr(Me._availabilityList.Items(oTag.ItemIndex).StaffId), Me._availabilityList.Items(oTag.ItemIndex).Items(oTag.AvailabilityIndex), Nothing)

        ' The dialog is shown only if it was not already disposed; it is disposed either way.
        If Not frm.IsDisposed Then
            frm.ShowDialog(Me)
        End If
        frm.Dispose()

        grd = Nothing
    End Sub

End Class
End Namespace

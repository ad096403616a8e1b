' Keeps leave and unavailability requests on the form's grids in step with the in-memory
' availability list and the portal. UpdateSportalAvailabilityForSelected walks the flagged request
' rows and rebuilds an entry from each. It edits _availabilityList, queues the entries into an
' availability batch and an unavailability batch, sends them, and then serialises the list and
' restyles the grids. SetToPending resets the flagged confirmed or declined requests through
' per-user status updates and a progress dialog, then reloads both request grids. The click
' handlers confirm, toggle, print and load around these steps.
Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView

    Public Sub UpdateSportalAvailabilityForSelected(ByVal WhichGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal UpdateFlag As String)
        ' Returns before the grid's Redraw state is touched, so nothing is edited, sent or saved.
        If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer Then Exit Sub

        Dim aList As New clAvailability
        Dim uaList As New clAvailability
        Dim EditThisNeed As String = ""
        Dim Change As Boolean = False
        Dim FoundRow As Boolean = False
        Dim WhichRows As List(Of C1.Win.C1FlexGrid.Row) = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(WhichGrid, CStr(LookupString(320574)), True)
        ' Rows are handled in CompareRowsByField order, which is the order entries join the two
        ' send batches.
        WhichRows.Sort(AddressOf CompareRowsByField)
        Dim Grid As C1.Win.C1FlexGrid.C1FlexGrid = WhichGrid
        Dim Rdw As Boolean = Grid.Redraw
        Dim Entry As clAvailability.Entry
        Dim StaffToUpdate As ObsaTo.Core.AvailabilityListItem

        Grid.Redraw = False
        For Each rw As C1.Win.C1FlexGrid.Row In WhichRows
            Dim RowIndex As Integer = rw.Index
            ' Only flagged rows whose status equals _excludedStatus are handled; SetToPending
            ' picks the opposite set.
            If Grid.Item(RowIndex, CStr(LookupString(178570))) = _excludedStatus Then
                FoundRow = True
                ' MakeAvEntryFromRequestGrid reads the grid's current row, so the cursor must be
                ' moved first.
                Grid.Row = RowIndex
                Entry = MakeAvEntryFromRequestGrid(WhichGrid)
                EditThisNeed = CStr(Grid.Item(RowIndex, StringResources2.StringTable.GetMessageText(114424)))
                Dim FoundWrong As Boolean = False
                Dim FoundIndex As Integer = -1
                Dim staffMax As Integer = _availabilityList.Items.Count - 1

                ' staffMax is fixed before the loop, which is safe only because every path that
                ' removes a staff record leaves the loop straight after.
                For staffIndex As Integer = 0 To staffMax
                    StaffToUpdate = _availabilityList.Items(staffIndex)
                    If StaffToUpdate.StaffId = CDbl(Entry.StaffCode) Then
                        Dim itemMax As Integer = StaffToUpdate.Items.Count - 1
                        For itemIndex As Integer = 0 To itemMax
                            Dim ai As ObsaTo.Core.AvailabilityItem = StaffToUpdate.Items(itemIndex)
                            ' An item matches on start day, end day and fortnightly flag; times of
                            ' day are ignored. Only the first matching item is handled.
                            If ai.StartDate.Date = Entry.StartDate.Date AndAlso ai.EndDate.Date = Entry.EndDate.Date AndAlso ai.IsFN = Entry.FortnightlyCycle Then
                                FoundWrong = True
                                ' On a match, the old item is removed and the entry is queued
                                ' either for the availability send or for the unavailability send.
                                If UpdateFlag = StringResources2.StringTable.GetMessageText(23478) And EditThisNeed <> CStr(LookupString(688254)) Then
                                    _availabilityList.Items(staffIndex).Items.RemoveAt(itemIndex)
                                    aList.Add(Entry)
                                ElseIf UpdateFlag = CStr(LookupString(23586)) Or EditThisNeed = StringResources2.StringTable.GetMessageText(688254) Then
                                    _availabilityList.Items(staffIndex).Items.RemoveAt(itemIndex)
                                    uaList.Add(Entry)
                                End If
                                FoundIndex = itemIndex
                                Exit For
                            End If
                        Next

                        If FoundWrong Then
                            ' A staff record is dropped once its last item is gone. For example, a
                            ' record with two items keeps one after the match, but a record with
                            ' one item falls to zero and is removed.
                            If StaffToUpdate.Items.Count = 0 Then
                                _availabilityList.Items.RemoveAt(staffIndex)
                            End If
                        End If
                        ' Only the first record with this staff id is searched, whether or not it
                        ' held a matching item.
                        Exit For
                    End If
                Next

                If FoundWrong Then
                    ' In the unavailability case the item stays removed and only the
                    ' unavailability send and the save follow.
                    If EditThisNeed = CStr(LookupString(688254)) Or UpdateFlag = CStr(LookupString(23586)) Then
                        Change = True
                    Else
                        ' When EditThisNeed equals LookupString(282216), the entry is both sent
                        ' and re-stored locally; otherwise it is only re-stored.
                        If EditThisNeed <> CStr(LookupString(282216)) Then
                            ' This drops only this row's entry, the last one queued; entries
                            ' queued by earlier rows in this call stay.
                            aList.RemoveAt(aList.Count - 1)
                        End If

                        ' Puts the converted entry back as a replacement for the removed item. It
                        ' goes to the first record with this staff id, or to a new record if the
                        ' earlier removal emptied and dropped that staff.
                        Dim AddedToStaff As Boolean = False
                        Dim leaveMax As Integer = _availabilityList.Items.Count - 1
                        For ind As Integer = 0 To leaveMax
                            If _availabilityList.Items(ind).StaffId = CDbl(Entry.StaffCode) Then
                                _availabilityList.Items(ind).Items.Add(WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertFromEntry(Entry))
                                AddedToStaff = True
                                Exit For
                            End If
                        Next

                        If AddedToStaff = False Then
                            Dim cStaff As New ObsaTo.Core.AvailabilityListItem
                            cStaff.StaffId = CLng(Entry.StaffCode)
                            cStaff.Items.Add(WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertFromEntry(Entry))
                            _availabilityList.Items.Add(cStaff)
                        End If

                        Change = True
                    End If
                Else
                    ' No stored item matched, so FoundIndex is still -1. In unavailability mode
                    ' the entry is just queued. In the add mode it goes to ExtUpdateAvailability
                    ' with -1 and is not added to the batch.
                    If EditThisNeed = CStr(LookupString(688254)) Or UpdateFlag = CStr(LookupString(23586)) Then
                        If FoundIndex = -1 And UpdateFlag = StringResources2.StringTable.GetMessageText(23586) Then
                            uaList.Add(Entry)
                            Change = True
                        End If
                    ElseIf FoundIndex = -1 And UpdateFlag = CStr(LookupString(23478)) Then
                        ExtUpdateAvailability(Entry, -1)
                        Change = True
                    End If
                End If
            End If
        Next

        ' Redraw is turned back on only if it was on at entry, so a caller that had already
        ' suspended drawing keeps control of it.
        If Rdw Then
            Grid.Redraw = True
        End If
        Grid = Nothing

        ' If no row passed the status filter, the sends and the save are both skipped.
        If FoundRow = False Then Exit Sub

        ' Any queued entry counts as a change, even when no branch set the flag.
        Change = aList.Count > 0 Or uaList.Count > 0 Or Change

        If aList.Count > 0 Then
            modSportal.Send_AvailabilityToSportal(modSportal.SiteCodeForSportal(), aList, CStr(LookupString(23478)), WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
        End If

        If uaList.Count > 0 Then
            modSportal.Send_AvailabilityToSportal(modSportal.SiteCodeForSportal(), uaList, StringResources2.StringTable.GetMessageText(23586), WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer, App.RosterHelpers.CurrentStaff, False)
        End If

        ' The save and ApplyAvailabilityStyles run once, after both sends.
        If Change Then
            _comodSerialise.WriteAvailabilityAPI2_0(Me, True, _availabilityList2, _availabilityList, True)
            ApplyAvailabilityStyles()
        End If
    End Sub

    Public Sub SetToPending()

        Dim newUser As New List(Of String)
        Dim WLClRowsConfirmedDeclined As List(Of C1.Win.C1FlexGrid.Row)
        Dim x As Integer
        Dim xMax As Integer

        WLClRowsConfirmedDeclined = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdConfirmedDeclinedRequests, StringResources2.StringTable.GetMessageText(320574), True)
        xMax = WLClRowsConfirmedDeclined.Count - 1
        x = 0

        ' Gathers the user code of each flagged row whose status is not _excludedStatus. Codes are
        ' not de-duplicated, so a user with two such rows is sent two updates.
        While x <= xMax
            If WLClRowsConfirmedDeclined(x).Item(CStr(LookupString(178570))) <> _excludedStatus Then
                newUser.Add(CStr(WLClRowsConfirmedDeclined(x).Item(CStr(LookupString(682916)))))
            End If
            x += 1
        End While
        If newUser.Count > 0 Then
            For Each Usercode As String In newUser
                ' CInt makes the call fail on a non-numeric user code.
                modSportal.Send_UpdateLeaveRequestStatus(Me, CInt(Usercode), StringResources2.StringTable.GetMessageText(52328), "", LookupString(688290), True, WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer)
            Next

            ' The progress dialog runs RunBatchCommandsFirst modally, after every status update
            ' for this call has been issued, and is disposed once it closes.
            Dim f As Form = New ProgressDlg(CStr(LookupString(687742)), AddressOf PortalLeaveCallbacks.Instance.RunBatchCommandsFirst, True)
            Helpers2.SkinModule.SkinFormAndFitScreen(f, True)
            CType(f, ProgressDlg).ShowDialog()
            f.Dispose()
        End If

        ' Both request grids are reloaded, differing only in the second argument, even when
        ' nothing was sent.
        LoadRequestsGrid(True, True)
        LoadRequestsGrid(True, False)
    End Sub

#Region "Button Click Events"

    Private Sub ConfirmAndSetPending(sender As Object, e As EventArgs)
        Dim SelectedIds As List(Of C1.Win.C1FlexGrid.Row)
        SelectedIds = GridRowUtilities.GridRowHelper.FindRowsWithColumnFlag(grdConfirmedDeclinedRequests, CStr(LookupString(320574)), True)

        If SelectedIds.Count <> 0 Then
            ' The prompt embeds the number of selected rows, and DefaultButton2 makes No the
            ' default, so pressing Enter cancels.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupString(688468)) & SelectedIds.Count.ToString & CStr(LookupString(686674)), Microsoft.VisualBasic.MsgBoxStyle.YesNo + Microsoft.VisualBasic.MsgBoxStyle.DefaultButton2, Nothing) = System.Windows.Forms.DialogResult.Yes Then

                SetToPending()

            End If

        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LookupString(688360)), Microsoft.VisualBasic.MsgBoxStyle.OkOnly, Nothing)

        End If

    End Sub
    Private Sub RefreshGridLayout(sender As Object, e As EventArgs)
        ' Acts on grdRequests with the same flag column that the other handlers use to find
        ' selected rows.
        GridRowUtilities.GridRowHelper.NegateColumnValues(grdRequests, LookupString(320574), True)
    End Sub
    Private Sub OnPrintGridClick(sender As Object, e As EventArgs)
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = grdStaffOnLeave
        ' Prints grdStaffOnLeave with the default site name as a title prefix, alternate-row
        ' shading, and Integer.MaxValue as the upper bound argument.
        Call New clGridPrint(grid, App.RosterHelpers.DefaultSiteName & CStr(LookupString(688522)), CStr(LookupString(688522)), False, True, Nothing, _comodFiles.Colours.Standard.AlternateRowBackColour, 1, Integer.MaxValue, True, 0).Print()
    End Sub
    Private Sub OnFormLoaded(sender As Object, e As EventArgs)
        LoadStaffLeaves(True)
        ' Calls the checkbox handler directly so the grid reflects the checkbox's state at load,
        ' without a user click.
        ShowByDayChanged(chkExpAllStaff, Nothing)
    End Sub

#End Region


End Class
End Namespace

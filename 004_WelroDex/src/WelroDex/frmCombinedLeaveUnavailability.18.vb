' Approves the requests checked in the requests grid. PerformApprove refuses the whole batch if
' any checked row is blocked, asks the user to confirm the count, then splits the checked rows
' into leave and availability requests and sends each kind to its own approval routine. Afterwards
' it re-reads the data, sets the filter and readiness flags, rebuilds and reloads the grids and
' reapplies the filters. OnApproveClick runs PerformApprove behind a waiting overlay or a progress
' dialog and keeps the Approve button disabled meanwhile.
Imports C1.Win.C1FlexGrid
Imports AppSettings
Imports GridRowUtilities
Imports MessageDialogs

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form

#Region "Approvals"

    Public Sub PerformApprove()
        Dim iPending As Integer = 0
        ' Rows whose flag column is True are the checked rows; iPending starts at their count and
        ' drops by one for each blocked row.
        Dim Indices As List(Of Row) = GridRowHelper.FindRowsWithColumnFlag(grdRequests, StringTable.StringTable.GetMessageText(320574), True)
        iPending = Indices.Count
        Dim SelectedRows As New List(Of Integer)
        Dim bLeave As Boolean
        Dim bAvailability As Boolean
        Dim sRes As String

        'Determine which rows cannot be approved
        For Index As Integer = 0 To Indices.Count - 1
            ' A row is blocked when its status differs from _excludedStatus and either column pair
            ' has the LookupString(86720) value with its companion flag set, so rows with status
            ' _excludedStatus are never blocked.
            If grdRequests(Indices(Index).Index, CStr(LookupString(178570))) <> _excludedStatus AndAlso ((grdRequests(Indices(Index).Index, StringTable.StringTable.GetMessageText(683510)) = LookupString(86720) AndAlso grdRequests(Indices(Index).Index, CStr(LookupString(682780)))) OrElse (grdRequests(Indices(Index).Index, StringTable.StringTable.GetMessageText(683548)) = LookupString(86720) AndAlso grdRequests(Indices(Index).Index, CStr(LookupString(682844))))) Then
                iPending -= 1
                SelectedRows.Add(Indices(Index).Index)
            End If
        Next

        'Highlight the pending ones again
        For Index As Integer = 0 To SelectedRows.Count - 1
            ' Blocked rows are recoloured so the user can find them after the message below.
            grdRequests.Rows(SelectedRows(Index)).StyleNew.BackColor = GetPendingHighlightColor()
        Next

        sRes = ""

        ' One blocked row cancels the whole batch: with 5 checked rows and 2 blocked, iPending is
        ' 3, yet nothing is approved.
        If SelectedRows.Count > 0 Then
            sRes = StringTable.StringTable.GetMessageText(686026)
            sRes = sRes & StringTable.StringTable.GetMessageText(686260)
            sRes = sRes & LookupString(686466)
            sRes = sRes & StringTable.StringTable.GetMessageText(686532)

            MessageBoxCompat.ShowMessage(Me, If(sRes = "", "", sRes & CStr(LookupString(12150))) & StringTable.StringTable.GetMessageText(686540), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If iPending <> 0 Then
            ' DefaultButton2 makes No the default answer, so pressing Enter cancels.
            If MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(686634) & iPending.ToString() & CStr(LookupString(686674)), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes Then
            Else
                Exit Sub
            End If
        Else
            ' This branch runs only when no rows are checked, and sRes is still empty here, so
            ' only the closing text is shown.
            MessageBoxCompat.ShowMessage(Me, If(sRes = "", "", sRes & StringTable.StringTable.GetMessageText(12150)) & StringTable.StringTable.GetMessageText(686540), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        'Determine which kinds of request are checked
        bLeave = False
        bAvailability = False

        ' Rows with status _excludedStatus count as availability requests and all others as leave;
        ' the loop stops once both kinds are seen.
        For Each Request As Row In Indices
            If Request(StringTable.StringTable.GetMessageText(178570)) = _excludedStatus Then
                bAvailability = True
            Else
                bLeave = True
            End If

            If bLeave And bAvailability Then
                Exit For
            End If
        Next

        'If its leave then its very simple, just approve!
        If bLeave = True Then
            ApprovePortalLeaveRequest(-1)
        End If

        If bAvailability = True Then
            UpdateSportalAvailabilityForSelected(grdRequests, StringTable.StringTable.GetMessageText(23478))
        End If

        ReadLeaveAndAvailability(True)

        _filtersApplied = True
        _gridsReady = True

        InitRequestGrids()
        LoadRequestsGrid(True, True)

        ApplyFilters()

    End Sub


    Private Sub OnApproveClick(sender As Object, e As System.EventArgs)

        ' Disabled so a second click cannot start another approval while this one runs.
        butApprove.Enabled = False

        If ControlHelpers.CaptureInProgress Then
            Using Overlay As New ControlHelpers.WaitingOverlay(Me)
                PerformApprove()
            End Using
        Else
            ' PerformApprove is passed as a delegate and runs while the progress dialog is shown.
            Using Approve As New ProgressDlg(CStr(LookupString(686748)), AddressOf PerformApprove, False)
                Approve.ShowDialog()
            End Using
        End If

        butApprove.Enabled = True

    End Sub

#End Region

End Class
End Namespace

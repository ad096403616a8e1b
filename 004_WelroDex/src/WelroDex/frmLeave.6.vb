' Handles the leave-request grid on the leave form. Checked, visible rows become a filter on the
' grid's DataTable, and the matching rows are added to the shared leave dates before a batch runs
' in a progress dialog and the current year is saved. Cell clicks, right-clicks and mouse moves
' read per-row and per-cell user data to block selection, enable menu items and build tooltips.
' Edits open a detail form and end with a full refresh of the grid, the staff leaves, the day
' lists and the button states.
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class frmLeave
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets these components raise events to handlers on the form.
    ''' </summary>
    Public WithEvents tt As System.Windows.Forms.ToolTip
    Public WithEvents mnuAppandBook As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuDeclineRequest As System.Windows.Forms.ToolStripMenuItem

#Region " RunLeaveGetRequests "

    Private Sub LoadRequests(ByVal sender As Object, ByVal e As EventArgs)

        ' Sites that are not on the portal leave everything untouched, and nothing is saved.
        If Not modSportal.SiteUsingPortal(GetSportalSiteCode()) Then
            Exit Sub
        End If

        Dim Selected As DataTable = Nothing
        Dim Source As DataTable = CType(grdRequests.DataSource, DataTable)
        Dim Filter As String = ""
        Dim LastRow As Integer = grdRequests.Rows.Count - 1

        ' LastRow is fixed before the loop starts, but rows can be removed inside it.
        For RowIndex As Integer = 1 To LastRow
            ' Stops the loop once removals have made the grid shorter than LastRow.
            If RowIndex > grdRequests.Rows.Count - 1 Then Exit For

            If grdRequests(RowIndex, StringTable.StringTable.GetMessageText(750984)) And grdRequests.Rows(RowIndex).Visible Then
                If grdRequests(RowIndex, "ID").ToString().Contains(StringTable.StringTable.GetMessageText(67582)) Then
                    grdRequests.RemoveItem(RowIndex)
                    ' After a removal the next row moves into this index, so stepping back means
                    ' it is checked too.
                    RowIndex -= 1
                Else
                    Dim Key As String = CStr(grdRequests(RowIndex, "Type"))
                    ' Each kept row adds its Type followed by a separator, so the list ends with
                    ' one spare separator.
                    Filter = Filter & Key & StringTable.StringTable.GetMessageText(21468)
                End If
            End If
        Next

        If Filter <> "" Then
            ' Drops that trailing character, so two keys A and B become A, separator, B.
            Filter = Strings.Left(Filter, Len(Filter) - 1)
            Filter = StringTable.StringTable.GetMessageText(16838) & Filter & StringTable.StringTable.GetMessageText(16844)
            Dim Matches() As DataRow = Source.Select(StringTable.StringTable.GetMessageText(686792) & Filter)
            If Matches.Length > 0 Then
                ' CopyToDataTable is only called when there are matches, so Selected stays Nothing
                ' when nothing qualifies.
                Selected = Matches.CopyToDataTable()
            End If
        End If

        Dim Watch As New Stopwatch()
        Watch.Start()

        If Selected IsNot Nothing AndAlso Selected.Rows.Count > 0 Then
            modSportal.AddLeaveRequstsToLeaveDates(Me, Selected, True, _comodMain.gLeaveDates)
            BuildDayLeaveLists()
            ' A second query on the copied rows decides between reloading the grid and clearing
            ' it.
            If Selected.Select(StringTable.StringTable.GetMessageText(686834)).Length > 0 Then
                MessageBox.Show(Me, StringTable.StringTable.GetMessageText(686898))
                LoadRequestsGrid(StringTable.StringTable.GetMessageText(23586))
            Else
                grdRequests.DataSource = Nothing
                ' Keeps only the first row once the data source is removed.
                grdRequests.Rows.Count = 1
            End If
        End If

        ' The modal dialog blocks until the batch finishes, so the save below sees its results.
        Dim Uploader As ProgressDlg = New ProgressDlg(StringTable.StringTable.GetMessageText(687742), AddressOf DelegateCache.Instance.RunBatchTwo, True)
        Helpers2.SkinModule.SkinFormAndFitScreen(Uploader, True)
        Uploader.ShowDialog()
        Watch.Stop()

        Dim Year = Now.Year
        _comodMain.SaveLeaveDates(Year.ToString(), Nothing, Nothing)

    End Sub
    ''' <summary>
    ''' Responds only to clicks in the checkbox column, column 0.
    ''' </summary>
    Private Sub ValidateRequestSelection(ByVal sender As Object, ByVal e As EventArgs)

        Dim DecisionText As String
        Dim MessageText As String
        Dim Info As String

        If grdRequests.Col = 0 Then
            If grdRequests.Row > -1 Then

                ' Cell user data on the ID column holds a decision text, which prevents the row
                ' from being ticked again.
                DecisionText = CStr(grdRequests.GetUserData(grdRequests.Row, grdRequests.Cols("ID").Index))

                If DecisionText IsNot Nothing Then
                    MessageText = DecisionText
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, MessageText, MsgBoxStyle.OkOnly, Nothing)
                    grdRequests(grdRequests.Row, 0) = False
                ElseIf grdRequests.Rows(grdRequests.Row).UserData <> "" Then
                    Info = StringTable.StringTable.GetMessageText(771440)
                    Info = Info & (StringTable.StringTable.GetMessageText(30732) & grdRequests.Rows(grdRequests.Row).UserData)
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, Info, MsgBoxStyle.OkOnly, Nothing)
                    grdRequests(grdRequests.Row, 0) = False
                Else
                    grdRequests(grdRequests.Row, 0) = Not grdRequests(grdRequests.Row, 0)
                End If

            End If
        End If

        CheckandDisableSportButtons()

    End Sub
    Private Sub ShowRestrictions(ByVal sender As Object, ByVal e As EventArgs)

        Dim Restrictions As frmSportalLeaveRequestRestrictions = New frmSportalLeaveRequestRestrictions()
        Helpers2.SkinModule.SkinFormAndFitScreen(Restrictions, True)
        Restrictions.ShowDialog(Me)

    End Sub
    Private Sub OnRequestsGridMouse(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    Public Sub RefreshGrids()

        ' The grid is reloaded inside a modal dialog first, and the staff leaves and day lists are
        ' rebuilt afterwards from that state.
        Dim RGThread As ProgressDlg = New ProgressDlg("Refreshing...", AddressOf ReloadRequestsGridDeferred, True)
        Helpers2.SkinModule.SkinFormAndFitScreen(RGThread, True)
        RGThread.ShowDialog()
        LoadStaffLeaves()
        BuildDayLeaveLists()
        CheckandDisableSportButtons()
    End Sub
    Public Sub EditCurrentRow()

        Dim Index As Integer = grdRequests.Row

        ' Ignores no selection (-1) and row 0.
        If Index < 1 Then
            Exit Sub
        End If

        Dim StartDate As Date = grdRequests(Index, "Start Time")
        Dim EndDate As Date = grdRequests(Index, "End Time")
        Dim UID As String = grdRequests(Index, "ID")
        Dim LeaveType As String = grdRequests(Index, "Type")
        Dim Lname As String = grdRequests(Index, "Staff")

        ' See if this request has been accepted/declined before
        Dim DecisionText As String = grdRequests.GetUserData(Index, grdRequests.Cols("ID").Index)

        ' A row that already has a decision shows an error instead of opening the editor.
        If DecisionText IsNot Nothing Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, DecisionText, MsgBoxStyle.Critical, "Error")
        Else
            ' Re-populate the grid?
            If New frmLeaveSpecific(StartDate, EndDate, Me, LeaveType, UID, Lname, False).ShowDialog(Me) = DialogResult.OK Then
                Dim Year = Now.Year
                _comodMain.SaveLeaveDates(Year.ToString(), Nothing, Nothing)
                BuildDayLeaveLists()
            End If
            ' Runs whether or not the dialog returned OK, so the grid reloads even after a cancel.
            RefreshGrids()
            CheckandDisableSportButtons()
        End If

    End Sub
    Private Sub OnEditClick(ByVal sender As Object, ByVal e As EventArgs)
        EditCurrentRow()
        CheckandDisableSportButtons()

    End Sub
    Private Sub UpdateContextMenu(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim UID

        If e.Button = MouseButtons.Right Then

            ' Every item is enabled first, then one or two are turned off depending on marker text
            ' found in the row's ID.
            If grdRequests.Row >= 0 Then

                UID = grdRequests(grdRequests.Row, "ID")

                mnuAppandBook.Enabled = True
                mnuDeclineRequest.Enabled = True
                mnuEditRow.Enabled = True

                If UID.Contains(StringTable.StringTable.GetMessageText(67582)) Then
                    mnuEditRow.Enabled = False
                    mnuAppandBook.Enabled = False
                ElseIf UID.Contains(StringTable.StringTable.GetMessageText(576372)) Then
                    mnuDeclineRequest.Enabled = False
                End If

            End If

        End If

    End Sub
    Private Sub ShowCellTooltip(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim Hint As String
        Dim Tip As String

        Hint = StringTable.StringTable.GetMessageText(771734)
        Tip = ""

        ' Row 0 and positions outside the data rows get only the hint.
        If grdRequests.MouseRow > 0 And grdRequests.MouseRow <= grdRequests.Rows.Count - 1 Then

            Try

                If grdRequests.Rows(grdRequests.MouseRow).UserData <> "" Then

                    ' The row's user data comes before the hint, separated by two copies of the
                    ' same separator text.
                    Tip = grdRequests.Rows(grdRequests.MouseRow).UserData & StringTable.StringTable.GetMessageText(12150) & StringTable.StringTable.GetMessageText(12150) & Hint

                Else

                    Tip = Hint

                End If

            Catch ex As Exception

            End Try

        Else

            Tip = Hint

        End If

        ' The tooltip is reset only when its text changes, not on every mouse move.
        If tt.GetToolTip(grdRequests) <> Tip Then

            Me.tt.IsBalloon = True
            Me.tt.InitialDelay = 1
            Me.tt.AutoPopDelay = 10000

            Try
                Me.tt.SetToolTip(Me.grdRequests, Tip)

            Catch ex As Exception

            End Try

        End If

    End Sub
    Private Sub OnTooltipPopup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs)
        tt.Tag = "Post a Request"
    End Sub


#End Region

End Class
End Namespace

' Code for a report form that filters a table of report rows by the selected staff member, shows
' the result in the grid and exports the grid to a spreadsheet file. The shared IsLoaded flag is
' set True while HandleFormLoad fills the site list and sets up the grid. The change handlers only
' do their work while IsLoaded is False, so populating the controls during load does not start
' filtering. Both staff-filter handlers select matching rows from _reportTable, copy them into a
' new table, bind that table to grdExceptions and pass it to DoFiltering.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class ClockOnRoleReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Keeps the three display checkboxes mutually exclusive: checking one clears the other two.
    ''' Unchecking a box checks nothing else, so all three can end up cleared. If this handler is
    ''' wired to all three boxes, the resulting clears re-enter it with Checked False and do nothing
    ''' more.
    ''' </summary>
    Private Sub ToggleSelectionCheckboxes(sender As Object, e As System.EventArgs)
        If sender Is chkShowClock Then
            If chkShowClock.Checked Then
                chkShowRoster.Checked = False
                ChkShowPaid.Checked = False
            End If
        End If
        If sender Is chkShowRoster Then
            If chkShowRoster.Checked Then
                chkShowClock.Checked = False
                ChkShowPaid.Checked = False
            End If
        End If
        If sender Is ChkShowPaid Then
            If ChkShowPaid.Checked Then
                chkShowRoster.Checked = False
                chkShowClock.Checked = False
            End If
        End If
    End Sub

    Private Sub RefreshRosterGrid(sender As Object, e As System.EventArgs)
        If Not IsLoaded Then
            grdExceptions.DataSource = Nothing
            grdExceptions.Rows.Count = 1
            ' Single quotes in the staff name are doubled so that a name such as O'Neil stays a
            ' valid quoted literal in the DataTable.Select filter expression.
            Dim rows() As DataRow = _reportTable.Select(StringTable.StringTable.GetMessageText(497130) & cmbStaffList.Text.Replace("'", "''") & StringTable.StringTable.GetMessageText(497162))
            ' When no row matches, the grid stays unbound with one row and DoFiltering is not
            ' called.
            If rows.Length > 0 Then
                Dim filtered As New DataTable
                filtered = rows.CopyToDataTable()
                grdExceptions.DataSource = filtered
                DoFiltering(filtered)
            End If
        End If
    End Sub

    Private Sub ApplyStaffFilter(sender As Object, e As System.EventArgs)
        If Not IsLoaded Then
            ' An empty staff selection filters the whole report table and leaves the grid's
            ' current binding in place.
            If cmbStaffList.Text = "" Then
                DoFiltering(_reportTable)
            Else
                grdExceptions.DataSource = Nothing
                grdExceptions.Rows.Count = 1
                Dim rows() As DataRow = _reportTable.Select(StringTable.StringTable.GetMessageText(497130) & cmbStaffList.Text.Replace("'", "''") & StringTable.StringTable.GetMessageText(497162))
                If rows.Length > 0 Then
                    Dim filtered As New DataTable
                    filtered = rows.CopyToDataTable()
                    grdExceptions.DataSource = filtered
                    DoFiltering(filtered)
                End If
            End If
        End If
    End Sub

    Private Sub ExportRosterToFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butToXL.Click
        Dim report As String
        Dim msg As String

        Dim dlg As New SaveFileDialog
        Dim fileUtils As New Utils
        ' The suggested file name is the form caption followed by the start and end dates, both
        ' formatted with the same format text.
        report = Me.Text & StringTable.StringTable.GetMessageText(126568) & Format(dtpStartDate.Value, StringTable.StringTable.GetMessageText(148510)) & StringTable.StringTable.GetMessageText(63582) & Format(dtpEndDate.Value, StringTable.StringTable.GetMessageText(148510))
        report += StringTable.StringTable.GetMessageText(131570)
        dlg.Title = StringTable.StringTable.GetMessageText(497170)
        dlg.FileName = report
        ' Cancelling the dialog ends the export before anything is written.
        If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        Try
            grdExceptions.SaveExcel(dlg.FileName, FileFlags.IncludeMergedRanges)

            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(497204), MsgBoxStyle.YesNo, Nothing) = System.Windows.Forms.DialogResult.Yes Then
                fileUtils.OpenDefFile(dlg.FileName)
            End If
        Catch ex As Exception
            msg = ex.Message
            ' The inner exception's message is appended when present, so a wrapped failure still
            ' shows its cause.
            If ex.InnerException IsNot Nothing Then
                msg = msg & StringTable.StringTable.GetMessageText(12150) & ex.InnerException.Message
            End If
            msg += StringTable.StringTable.GetMessageText(497274)
            MessageBox.Show(Me, msg)
        End Try
    End Sub

    Private Sub OnDeptsCheckedChanged(sender As Object, e As System.EventArgs)
        chkCombineRoleandDept.Visible = chkDepts.Checked
    End Sub

    Private Sub HandleFormLoad(sender As Object, e As System.EventArgs)
        ' The timer is disabled first, so the load work runs only once.
        tmrLoad.Enabled = False
        IsLoaded = True
        LoadSiteList()
        SetupGrid()
        IsLoaded = False
    End Sub
End Class

End Namespace

' Switches the payroll form's action controls on and off from one checkbox, and resets sites that
' were already processed. Toggling chkNLEnableProcessing empties all three site lists, enables or
' disables the buttons, lists and date picker, and sets DisableProcessing to the opposite value.
' ProcessCheckedSites reads each checked site's payroll timesheet for a period worked out from
' ndtEnding and writes it back as unsubmitted. The other handlers set every cell of the active
' list to the select-all state or change the cursor.
Namespace WelroDex
Partial Public Class frmNewLookPayroll_API
    Inherits WelroDex.frmPayroll_API

    Public Sub SetActionButtons()
        nlpButtons1.Enabled = chkNLEnableProcessing.Checked
        nlpButtons2.Enabled = chkNLEnableProcessing.Checked
        nssMain.Enabled = chkNLEnableProcessing.Checked
        dtpEndingOn.Enabled = chkNLEnableProcessing.Checked

        ' The lists are emptied whatever the checkbox state, so disabling leaves them blank.
        nlvReady.Items.Clear()
        nlvNotSubmitted.Items.Clear()
        nlvProcessed.Items.Clear()

        nlvReady.Enabled = chkNLEnableProcessing.Checked
        nlvNotSubmitted.Enabled = chkNLEnableProcessing.Checked
        nlvProcessed.Enabled = chkNLEnableProcessing.Checked

        DisableProcessing = Not chkNLEnableProcessing.Checked

        ' The refresh runs only when processing is on, and passes the base form's date picker as
        ' sender.
        If Not DisableProcessing Then
            dtpEndingOn_ValueChanged(MyBase.dtpEndingOn, New System.EventArgs())
        End If
    End Sub

    Private Sub HandleActionStateChanged(sender As Object, e As EventArgs) Handles chkNLEnableProcessing.CheckedChanged
        SetActionButtons()
    End Sub

    Private Sub PopulateGridCells(sender As Object, e As EventArgs)
        Dim lv As NewListView
        Dim i As Integer
        Dim j As Integer

        ' Does nothing until _canLoadSites is set.
        If Not _canLoadSites Then Exit Sub

        lv = GetActiveListView()

        For i = 0 To lv.Items.Count - 1

            For j = 0 To lv.Items(i).SubItems.Count - 1

                ' The indexer takes the column first, then the row.
                lv(j, i) = nckSelectAll.Checked

            Next

        Next
    End Sub

    Private Sub ProcessCheckedSites(sender As Object, e As EventArgs)
        'Unprocess all selected sites which are processed
        Dim lv As NewListView = GetActiveListView()
        Dim i As Integer = 0
        Dim inc As Integer = 0
        Dim strs As New List(Of Integer)
        Dim ts As ObsaTo.Core.Timesheet, ts2 As ObsaTo.Core.Timesheet
        Dim d As DateTime, d2 As DateTime
        Dim b As Boolean = False
        Dim dt As Date
        Dim sd As Date
        Dim ed As Date

        ' Site indexes are collected from the item tags before any timesheet is read or written.
        For i = 0 To lv.CheckedItems.Count - 1

            strs.Add(CInt(lv.CheckedItems(i).Tag))

        Next

        For inc = 0 To strs.Count - 1

            ts = New ObsaTo.Core.Timesheet
            ts2 = New ObsaTo.Core.Timesheet

            ' Formatting to a date-only string and parsing it back drops the time of day.
            dt = CDate(Format(ndtEnding.Value, "dd-MMM-yyyy"))

            sd = dt.AddDays(-13)
            ed = sd.AddDays(7)

            ' Example: an ending date of the 14th gives sd the 1st and ed the 8th, so fortnightly
            ' sheets are read from the 1st and others from the 8th.
            d = CDate(IIf(GarviDex.FortnightlyTimesheet, sd, ed))
            ' Sites that process weekly are written at ed; all others are written at the read
            ' date.
            d2 = CDate(IIf(GarviDex.Sites(strs.Item(inc)).ProcessWeekly, ed, d))

            b = False

            If TimesheetUtilsv2_0.modAPITimesheetv2_0.ReadExisting(Me, GarviDex.Sites(strs.Item(inc)).SiteName, ObsaTo.Core.TimesheetType.PAYROLL, d, ts, ts2, b, False) Then

                ' Only sites whose read sets b are written back.
                If b Then

                    ts2.AccrualsProcessed = False
                    ts2.IsSubmitted = False

                    TimesheetUtilsv2_0.modAPITimesheetv2_0.Write(Me, GarviDex.Sites(strs.Item(inc)).SiteName, ObsaTo.Core.TimesheetType.PAYROLL, d2, False, ts, ts2, False)
                End If
            End If

        Next

        ' Runs once, after every checked site has been handled.
        FixStoreColours(True)

    End Sub

    Private Sub HandleActionStateRefresh(sender As Object, e As EventArgs)
        SetActionButtons()
    End Sub

    Private Sub nlpLabels_MouseEnter(sender As Object, e As MouseEventArgs)
        Cursor = Cursors.Hand

    End Sub

    Private Sub ShowDefaultCursor(sender As Object, e As EventArgs)
        Cursor = Cursors.Default

    End Sub

End Class
End Namespace

''' <summary>
''' Keeps a newest-first debug list of logged requests with their timing columns. AddLogItem is the
''' entry point and records nothing unless the log checkbox is checked. Each row's Tag holds the
''' JSON text: double-clicking a row copies it to the clipboard and shows it, and the clear button
''' empties the list.
''' </summary>
Public Class frmDebug

    Private Sub lvwMain_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwMain.DoubleClick
        If lvwMain.SelectedItems.Count > 0 Then
            ' Any exception from the clipboard or the message box is ignored.
            Try
                My.Computer.Clipboard.SetText(CStr(lvwMain.SelectedItems(0).Tag))
                MsgBox(lvwMain.SelectedItems(0).Tag)
            Catch
            End Try
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        lvwMain.Items.Clear()
    End Sub

    Public Sub AddLogItem(ByVal Server As String, ByVal Direction As String, ByVal EndPoint As String, ByVal JSON As String, ByVal SQLMs As Long, ByVal APIMs As Long, ByVal ServerMs As Long, ByVal RoundTripMs As Long)
        If chkLog.Checked Then
            ' The list holds at most 101 rows. At 101 rows, the last (oldest) row is dropped
            ' before the new row is inserted at the top.
            If lvwMain.Items.Count > 100 Then
                lvwMain.Items.RemoveAt(lvwMain.Items.Count - 1)
            End If
            Dim Item As ListViewItem = lvwMain.Items.Insert(0, Direction)
            ' Timing values of zero are shown as blank cells rather than "0".
            Item.SubItems.Add(If(SQLMs = 0, "", SQLMs))
            Item.SubItems.Add(If(APIMs = 0, "", APIMs))
            Item.SubItems.Add(If(RoundTripMs = 0, "", RoundTripMs))
            Item.SubItems.Add(If(ServerMs = 0, "", ServerMs))
            ' Latency is the round trip minus the server time, e.g. 250 - 180 = 70. If ServerMs is
            ' 0, the latency equals the whole round trip.
            Dim LatencyMS As Long = RoundTripMs - ServerMs
            Item.SubItems.Add(If(LatencyMS = 0, "", LatencyMS))
            Item.SubItems.Add(EndPoint)
            Item.Tag = JSON
        End If
    End Sub
End Class

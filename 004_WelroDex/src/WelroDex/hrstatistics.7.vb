' Runs the startup, site-selection, chart-export and resize handlers of a partial form. When the
' form is shown it loads the reports and skins the form. The action buttons are enabled only when
' _staffTable has rows. Toggling the site checkbox flips each site row and rebuilds the report
' tabs. Export walks every tab and saves each C1Chart it finds as a JPEG, with chart painting
' suspended until the export ends. Resizing suspends and restores chart painting the same way.
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Imaging

Namespace WelroDex
Partial Public Class hrstatistics
    Inherits System.Windows.Forms.Form

    Private Sub OnFormShown(sender As System.Object, e As System.EventArgs)
        ' _isInitialized is True only while LoadReports and skinning run, then reset before the
        ' buttons are set.
        Me._isInitialized = True
        Me.LoadReports()
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Me.Top = Me.Top + 10000
        Me._isInitialized = False
        Me.butPrint.Enabled = True
        Me.butRefresh.Enabled = True
        Me.butSave.Enabled = True
        ' With an empty staff table the user is told and all three buttons are turned off again.
        If _staffTable.Rows.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(519690), MsgBoxStyle.OkOnly, Nothing)
            Me.butPrint.Enabled = False
            Me.butRefresh.Enabled = False
            Me.butSave.Enabled = False
        End If
    End Sub


    Private Sub SetSiteRowChecks(sender As Object, e As System.EventArgs) Handles chkSelSites.CheckedChanged
        Dim rws As Integer
        Dim i As Integer
        rws = grdsites.Rows.Count - 1
        ' Starts at 1, so row 0 is never toggled; with Rows.Count 4, rows 1 to 3 each have their
        ' first-column value inverted.
        For i = 1 To rws
            grdsites.Rows(i).Item(0) = Not grdsites.Rows(i).Item(0)
        Next
        RebuildReportTabs(Me.grdsites, Nothing)
    End Sub

    Private Sub ExportChartsAsImages(sender As System.Object, e As System.EventArgs)

        Dim msg As String
        Dim tp As TabPage
        Dim ch As Object
        Dim cht As Object
        Dim path As String
        Dim result As String
        Dim rec As Rectangle
        Dim sz As Size

        ' Painting is switched off before the Try, and the Finally restores it even on the early
        ' Exit Sub returns.
        Me.EnableChartPaint(False)
        Try
        msg = StringTable.StringTable.GetMessageText(519792)

        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.YesNo, Nothing) = DialogResult.No Then
            Exit Sub
        End If

        path = ""
        Using fbd As New FolderBrowserDialog
            If fbd.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
            'fbd.SelectedPath contains the user selected folder
            path = fbd.SelectedPath
        End Using

        For i As Integer = 0 To Me.tcReports.TabPages.Count - 1
            tp = Me.tcReports.TabPages(i)
            ' Only the first control of each tab is inspected.
            ch = tp.Controls.Item(0)
            ' Output name is the chosen folder, a message-table text, the tab's Name and another
            ' message-table text.
            result = path & StringTable.StringTable.GetMessageText(17466) & tp.Name & StringTable.StringTable.GetMessageText(519960)

            If TypeOf ch Is frmgraph Then
                ' Late-bound chart lookup: the first control inside the graph panel returned for
                ' the frmgraph.
                cht = CType(GetGraphPanel(CType(ch, frmgraph)), Control).Controls.Item(0)
                If TypeOf cht Is C1.Win.C1Chart.C1Chart Then
                    rec.X = 0
                    rec.Y = 0
                    rec.Width = CInt(cht.Width)
                    rec.Height = CInt(cht.Height)
                    sz = New Size()
                    sz.Height = CInt(cht.Height)
                    sz.Width = CInt(cht.Width)
                    ' Saves at the chart's current on-screen size.
                    CType(cht, C1.Win.C1Chart.C1Chart).SaveImage(result, ImageFormat.Jpeg, sz)
                End If
            End If
        Next

        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(519972) & path, MsgBoxStyle.OkOnly, Nothing)
        Finally
            Me.EnableChartPaint(True)
        End Try
    End Sub

    Private Sub OnResizeBegin(sender As System.Object, e As System.EventArgs)
        'Enable or disable chart repainting.
        EnableChartPaint(False)
    End Sub
    Private Sub OnResizeEnd(sender As System.Object, e As System.EventArgs)
        'Enable or disable chart repainting.
        EnableChartPaint(True)
    End Sub

    Private Sub RebuildReportTabs(ByVal sender As Object, e As RowColEventArgs)
        Dim oldPages As New System.Collections.Generic.List(Of TabPage)
        ' Pages are copied out first because Clear only detaches them; they are disposed
        ' explicitly below.
        For Each oldPage As TabPage In Me.tcReports.TabPages
            oldPages.Add(oldPage)
        Next
        Me.tcReports.TabPages.Clear()
        Me.tcReports.TabPages.Add(StringTable.StringTable.GetMessageText(518148))  'add a new tab every time we make a change of site selection
        Dim newTabPage As TabPage = Me.tcReports.TabPages(Me.tcReports.TabPages.Count - 1)
        newTabPage.Name = StringTable.StringTable.GetMessageText(518168)
        ' Adding _detailGrid here reparents it, so disposing the old pages afterwards does not
        ' dispose the grid.
        newTabPage.Controls.Add(_detailGrid)   'add grid
        For Each oldPage As TabPage In oldPages
            oldPage.Dispose()
        Next

        _detailGrid.Dock = System.Windows.Forms.DockStyle.Fill
    End Sub

End Class
End Namespace

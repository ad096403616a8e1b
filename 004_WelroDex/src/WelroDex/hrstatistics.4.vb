' Handles the HR statistics form's checkbox grids, Excel export, tenure graph and chart printing.
' Clicks toggle checkboxes in column 0 of the grids, and the detail grid is saved to a workbook
' named from the caption and date range. Staff tenure is counted per whole year and handed to a
' new graph form added as a tab in tcReports. Printing walks those tabs, switching chart painting
' off through EnableChartPaint and back on in a Finally block, and sizes each chart with
' GetRectForChart.
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart

Namespace WelroDex
Partial Public Class hrstatistics
    Inherits Form

#Region "Load Screen"
    ''' <summary>
    ''' Closes the form as soon as this handler runs.
    ''' </summary>
    Private Sub HandleLoad(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Flips the column 0 value for each row from row 1 onward, so row 0 is left unchanged.
    ''' </summary>
    Private Sub ToggleAllRows(ByVal sender As Object, ByVal e As EventArgs)
        For i = 1 To Me.grdReports.Rows.Count - 1
            Me.grdReports.Rows(i)(0) = Not Me.grdReports.Rows(i)(0)
        Next
    End Sub

    Private Sub HandleSiteColumnChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdsites.Click
        ' Only a click in column 0 toggles the current row; clicks in other columns change
        ' nothing.
        If grdsites.Col = 0 Then
            Me.grdsites(Me.grdsites.Row, 0) = Not grdsites(Me.grdsites.Row, 0)
        End If
    End Sub

    Private Sub HandleReportColumnChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdReports.Click
        If grdReports.Col = 0 Then
            Me.grdReports(Me.grdReports.Row, 0) = Not grdReports(Me.grdReports.Row, 0)
        End If
    End Sub
#End Region

#Region "Report Tab"
    Private Sub ExportToExcel(ByVal sender As Object, ByVal e As EventArgs)
        Dim SaveFileDialog As New SaveFileDialog
        Dim Utils As New Utils

        Dim sFilePath As String
        ' The format strings begin with an underscore, so the parts are joined by double
        ' underscores, as in "Caption_Statistics__<start>__<end>.xlsx".
        sFilePath = Me.Text & "_Statistics_" & Format(Me.dtpStartDate.Value, "_ddMMMyy") & "_" & Me.dtpEndDate.Value.ToString("_ddMMMyy")
        sFilePath = sFilePath & ".xlsx"

        With SaveFileDialog
            .Title = cEXCEL & " Save"
            .FileName = sFilePath
        End With

        If SaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

            Try
                ' Fixed cells are included, so headers reach the workbook. Any failure while
                ' saving or opening is shown in a message box and does not propagate.
                _detailGrid.SaveExcel(SaveFileDialog.FileName, FileFlags.IncludeFixedCells)
                If MessageDialogs.MessageBoxCompat.ShowMessage(Me, mess186, MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.Yes Then
                    Utils.OpenDefFile(SaveFileDialog.FileName)
                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message)
            End Try
        End If
    End Sub
#End Region

#Region "For each tab, done"

    Public Sub ShowTenure()
        Dim TenureSummary As New SortedList(Of Integer, Integer)
        Dim dt As DataTable
        dt = GetActiveStaff()
        Dim ThisDate As DateTime
        If dt Is Nothing Then
            Exit Sub
        End If
        ' Each staff row adds one to the count for its tenure. SortedList keeps the tenure keys in
        ' ascending order for the graph.
        For Each dr As DataRow In dt.Rows
            ' Tenure runs to the earlier of the termination date and the report end date. A
            ' missing termination date uses the end date.
            If Not IsDBNull(dr.Item("DateTerminated")) Then
                If dr.Item("DateTerminated") > Me.dtpEndDate.Value Then
                    ThisDate = Me.dtpEndDate.Value
                Else
                    ThisDate = CDate(dr.Item("DateTerminated"))
                End If
            Else
                ThisDate = Me.dtpEndDate.Value
            End If
            Dim Tenure As Integer = 0
            If Not IsDBNull(dr.Item("DateCommenced")) Then
                ' DateDiff by year counts calendar-year boundaries crossed, so a December start
                ' and an end the next January give 1. A missing commencement date leaves 0.
                Tenure = DateDiff(DateInterval.Year, dr.Item("DateCommenced"), ThisDate)
            End If
            If TenureSummary.ContainsKey(Tenure) Then
                TenureSummary(Tenure) += 1
            Else
                TenureSummary.Add(Tenure, 1)
            End If
        Next

        Dim graph As New frmgraph
        graph.Name = "TenureGraph"
        graph.Footertext = "Roster Group: " & FromToDatesstr()
        graph.Text = "Tenure at " & Me.dtpEndDate.Value.ToString(cnShortDateFormat)
        graph.WhichReport = frmgraph.eReportList.TenureReport
        graph.DataList = TenureSummary
        _utils.AddFormToTab(tcReports, graph, True, False, "Tenure Graph")
    End Sub
#End Region

#Region "Graphs"
    Public Sub EnableChartPaint(ByVal Enable As Boolean)
        For i = 0 To Me.tcReports.TabPages.Count - 1
            Dim tb As TabPage = Me.tcReports.TabPages(i)
            ' Tabs for the work-hour graph are skipped by name or caption. Other tabs are read
            ' through their first control.
            If tb.Name IsNot Nothing AndAlso tb.Name <> WorkHourGraphCaption AndAlso tb.Text <> WorkHourGraphCaption Then
                Dim Control As Object = tb.Controls(0)
                If TypeOf Control Is frmgraph Then
                    ' Disabling stops charts from redrawing while they print. Enabling also forces
                    ' a repaint.
                    DirectCast(Control, frmgraph).DisablePaint = Not Enable
                    If Enable Then DirectCast(Control, frmgraph).Repaint()
                End If
            End If
        Next
    End Sub
#End Region

#Region "Print"
    Private Sub PrintReports(ByVal sender As Object, ByVal e As EventArgs) Handles butPrint.Click
        Dim sMessage As String
        Dim scale As C1.Win.C1Chart.PrintScaleEnum
        Dim ps As PageSettings
        Dim Tb As TabPage
        Dim GraphControl As Control
        Dim Control As Control

        ' Painting is turned off before the prompt. Exit Sub on No still runs the Finally block,
        ' which turns painting back on.
        EnableChartPaint(False)
        Try
        sMessage = "These reports will be run using the horizontal margins only, and may print across page breaks"
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.YesNo, Nothing) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If
        scale = C1.Win.C1Chart.PrintScaleEnum.ScaleToFit
        ps = New PageSettings()
        For i = 0 To Me.tcReports.TabPages.Count - 1
            Tb = tcReports.TabPages(i)
            If Tb.Name IsNot Nothing AndAlso Tb.Name <> WorkHourGraphCaption AndAlso Tb.Text <> WorkHourGraphCaption Then
                Control = Tb.Controls(0)
                If TypeOf Control Is frmgraph Then
                    GraphControl = DirectCast(Control, frmgraph).Panel1.Controls(0)

                    If TypeOf GraphControl Is C1Chart Then
                        Dim chart As C1Chart = DirectCast(GraphControl, C1Chart)
                        ' Each chart prints landscape, scaled to fit the margin rectangle, with no
                        ' printer dialog.
                        ps.Landscape = True
                        chart.UsePrintDialog = False
                        chart.PrintChart(scale, GetRectForChart(ps), ps)
                    End If
                End If
            End If
        Next
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Sorry, cannot print this graph, due to legacy issues", MsgBoxStyle.OkOnly, Nothing)
        Finally
            EnableChartPaint(True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the area inside the margins, in the same units as Bounds and Margins. For Bounds of
    ''' 1100 by 850 and margins of 100 on every side, the result is X 100, Y 100, width 900, height
    ''' 650.
    ''' </summary>
    Public Function GetRectForChart(ByVal Ps As PageSettings) As Rectangle
        Dim rect As New Rectangle
        Dim ra As Rectangle

        rect = Rectangle.Empty
        rect.X = Integer.Parse(Ps.Margins.Left.ToString())
        rect.Y = Integer.Parse(Ps.Margins.Top.ToString())
        ra = Ps.Bounds
        rect.Width = Integer.Parse((ra.Width - (Ps.Margins.Left + Ps.Margins.Right)).ToString())
        ra = Ps.Bounds
        rect.Height = Integer.Parse((ra.Height - (Ps.Margins.Top + Ps.Margins.Bottom)).ToString())
        Return rect
    End Function

#End Region

End Class
End Namespace

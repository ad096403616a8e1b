' Rebuilds the sales-and-wages chart view each time the report runs. Six blank charts are created
' and the data and per-report details are loaded; the charts are then placed in pairs on three tab
' pages of a new tab control. That control sits in a fresh form, which is added to the report
' group's parent. Any earlier control on the docking tab page with the same name is removed and
' disposed first, and grid options are set before _reportTable is returned.
Imports C1.Win.C1Report

Namespace WelroDex
Partial Public Class frmRGSalesAndWagesGraphs
    Inherits frmRGBaseReport

    Private arrCharts() As C1.Win.C1Chart.C1Chart

    Public Overrides Function GetData() As DataTable
        Dim dualGraphs As Boolean
        Dim i As Integer

        Dim cmdDoIt As C1.Win.C1Command.C1DockingTabPage
        Dim pForm As System.Windows.Forms.Form

        Dim tp As System.Windows.Forms.TabPage
        Dim tp2 As System.Windows.Forms.TabPage
        Dim tp3 As System.Windows.Forms.TabPage

        Dim spcTop As System.Windows.Forms.SplitContainer
        Dim spcTotal As System.Windows.Forms.SplitContainer
        Dim spcTotalTop As System.Windows.Forms.SplitContainer

        Dim iLoopMPG As Integer

        dualGraphs = False
        '
        Dim oUtils As New ebutils

        'reset charts to stop flickering, and to force blank chart before new chart applies
        For i = 0 To 5
            ' Each run replaces the chart objects by index without resizing arrCharts, so the
            ' array must already have at least six slots (0 to 5).
            arrCharts(i) = New C1.Win.C1Chart.C1Chart
            arrCharts(i).Dock = DockStyle.Fill
        Next i

        LoadSalesAndWagesData()

        ' One call per report kind: sales, wages and wage percentage, each in current and history
        ' form.
        LoadManportInfo(eWhichReport.SalesCurrent)
        LoadManportInfo(eWhichReport.SalesHistory)
        LoadManportInfo(eWhichReport.WagesCurrent)
        LoadManportInfo(eWhichReport.WagesHistory)
        LoadManportInfo(eWhichReport.WagePercCurrent)
        LoadManportInfo(eWhichReport.WagePercHistory)

        'hide report toolbar
        _fppagebreaks.Visible = False
        Me.ReportGroup.Visible = False

        cmdDoIt = CType(ReportTab, C1.Win.C1Command.C1DockingTabPage)

        pForm = New System.Windows.Forms.Form
        pForm.Name = StringResources2.StringTable.GetMessageText(581230)

        _tabControl = New System.Windows.Forms.TabControl
        _tabControl.Name = StringResources2.StringTable.GetMessageText(581262)
        pForm.Controls.Add(_tabControl)

        tp = New TabPage
        tp3 = New TabPage
        tp2 = New TabPage

        spcTop = New System.Windows.Forms.SplitContainer
        spcTotal = New System.Windows.Forms.SplitContainer
        spcTotalTop = New System.Windows.Forms.SplitContainer

        tp.Controls.Add(spcTop)
        spcTop.Dock = DockStyle.Fill
        ' Charts 0 and 1 go on tp, 2 and 3 on tp3, and 4 and 5 on tp2.
        spcTop.Panel1.Controls.Add(arrCharts(0))
        spcTop.Panel2.Controls.Add(arrCharts(1))
        _tabControl.TabPages.Add(tp)

        tp.ForeColor = Color.Black
        tp3.ForeColor = Color.Black
        tp2.ForeColor = Color.Black

        tp3.Controls.Add(spcTotal)
        spcTotal.Dock = DockStyle.Fill
        spcTotal.Panel1.Controls.Add(arrCharts(2))
        spcTotal.Panel2.Controls.Add(arrCharts(3))
        ' tp3 is added before tp2, so the tab order is tp, tp3, tp2.
        _tabControl.TabPages.Add(tp3)

        tp2.Controls.Add(spcTotalTop)
        spcTotalTop.Dock = DockStyle.Fill
        spcTotalTop.Panel1.Controls.Add(arrCharts(4))
        spcTotalTop.Panel2.Controls.Add(arrCharts(5))
        _tabControl.TabPages.Add(tp2)

        tp.Text = SalesProfitWord()
        tp2.Text = StringResources2.StringTable.GetMessageText(580386)
        tp3.Text = StringResources2.StringTable.GetMessageText(581298)

        ' Walking backwards keeps RemoveAt from shifting indices not yet checked. For example, if
        ' matches sit at 2 and 0, removing index 2 leaves index 0 still valid.
        For iLoopMPG = cmdDoIt.Controls.Count - 1 To 0 Step -1
            If cmdDoIt.Controls(iLoopMPG).Name = StringResources2.StringTable.GetMessageText(581230) Then
                Dim oldCtl As System.Windows.Forms.Control = cmdDoIt.Controls(iLoopMPG)
                cmdDoIt.Controls.RemoveAt(iLoopMPG)
                oldCtl.Dispose()
            End If
        Next

        _tabControl.Dock = DockStyle.Fill
        _tabControl.BringToFront()

        ' All three splitters take half of spcTop's width, so a width of 150 gives 75 for each.
        spcTop.SplitterDistance = spcTop.Width \ 2
        spcTotal.SplitterDistance = spcTop.Width \ 2
        spcTotalTop.SplitterDistance = spcTop.Width \ 2

        Utils.AddFormToPanel(ReportGroup.Parent, pForm)

        CycleChartTabsToForceResize(_tabControl)

        cmdDoIt = Nothing

        ShowTotalsAtTop = True
        ShrinkToFit = True
        ' dualGraphs is never set True in this method, so this always yields 2.
        ColumnsToRepeatOnOverflow = 2 + If(dualGraphs, 1, 0)
        '
        GridActions.ResetCols()
        ReportGroup.Text = ""
        GridActions.ShowGrandTotal = True
        ReportGroup.InstantGroupTotalEnabled = True
        ReportGroup.FilterRowVisible = True

        TitleValuesChanged(Nothing, Nothing)

        ' This method does not assign _reportTable itself.
        Return _reportTable
    End Function
End Class
End Namespace

' A reporting form that extends frmRGBaseReport with a tab page holding Daily, Weekly and Monthly
' radio buttons, where Daily starts checked. It also holds site and date-range selector forms,
' sorted lists keyed by string, a report table and an array of charts for the sales and wages
' graphs. Two shared helpers forward a resource lookup and a timesheet end-date lookup to other
' classes.
Namespace WelroDex
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class frmRGSalesAndWagesGraphs
        Inherits frmRGBaseReport

#Region "header"
        Private _captionText As String = ""
        Private _reportTitle As String = ""
        Private _imageUtils As Utils = New Utils

        ''' <summary>
        ''' Each form instance builds its own site selector and date-range selector when the form is
        ''' constructed.
        ''' </summary>
        Private _siteSelection As frmRGSiteListSelection = New frmRGSiteListSelection
        Private _dateRangeSelection As frmRGDateRangeOrPeriodSelection = New frmRGDateRangeOrPeriodSelection

        ''' <summary>
        ''' Each key maps to a list of strings, and SortedList keeps keys in sorted order, so adding
        ''' an existing key throws.
        ''' </summary>
        Private SW_Wagescosts As SortedList(Of String, List(Of String)) = New SortedList(Of String, List(Of String))
        Private _reportTable As DataTable = New DataTable

        Private SW_ActualFigures As SortedList(Of String, String) = New SortedList(Of String, String)

        Private _seriesValues As SortedList(Of String, String) = New SortedList(Of String, String)

        Private _selectedSiteKeys As List(Of String) = New List(Of String)
#End Region

        ''' <summary>
        ''' The bound 6 gives seven slots, indices 0 to 6, and each slot is Nothing until a chart is
        ''' assigned.
        ''' </summary>
        Private SWGraphsArray(6) As C1.Win.C1Chart.C1Chart
        Private _tabControl As TabControl
        Private _chartIndex As Integer = 0

        Public Sub New()
            ' This call is required by the designer.
            InitializeComponent()
        End Sub

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The component container is released only on an explicit dispose, but the base class
            ' is always called.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private _components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.tpdisplay = New C1.Win.C1Command.C1DockingTabPage()
            Me.GroupBox1 = New System.Windows.Forms.GroupBox()
            Me.rdMonthly = New System.Windows.Forms.RadioButton()
            Me.rdWeekly = New System.Windows.Forms.RadioButton()
            Me.RdDaily = New System.Windows.Forms.RadioButton()
            CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.C1TabControl.SuspendLayout()
            Me.tpdisplay.SuspendLayout()
            Me.GroupBox1.SuspendLayout()
            Me.SuspendLayout()
            '
            'C1TabControl
            '
            Me.C1TabControl.Controls.Add(Me.tpdisplay)
            Me.C1TabControl.ForeColor = System.Drawing.Color.Black
            Me.C1TabControl.Size = New System.Drawing.Size(874, 295)
            Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
            Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
            Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
            Me.C1TabControl.Controls.SetChildIndex(Me.tpdisplay, 0)
            '
            'ReportTab
            '
            Me.ReportTab.Size = New System.Drawing.Size(874, 271)
            '
            '_pnltotals
            '
            Me._pnltotals.Size = New System.Drawing.Size(874, 50)
            '
            'tpdisplay
            '
            Me.tpdisplay.Controls.Add(Me.GroupBox1)
            Me.tpdisplay.Location = New System.Drawing.Point(0, 24)
            Me.tpdisplay.Name = "tpdisplay"
            Me.tpdisplay.Size = New System.Drawing.Size(874, 271)
            Me.tpdisplay.TabIndex = 2
            Me.tpdisplay.Text = ""
            '
            'GroupBox1
            '
            Me.GroupBox1.Controls.Add(Me.rdMonthly)
            Me.GroupBox1.Controls.Add(Me.rdWeekly)
            Me.GroupBox1.Controls.Add(Me.RdDaily)
            Me.GroupBox1.Location = New System.Drawing.Point(32, 44)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(353, 205)
            Me.GroupBox1.TabIndex = 2
            Me.GroupBox1.TabStop = False
            Me.GroupBox1.Text = ""
            '
            'rdMonthly
            '
            Me.rdMonthly.AutoSize = True
            Me.rdMonthly.Location = New System.Drawing.Point(18, 82)
            Me.rdMonthly.Name = "rdMonthly"
            Me.rdMonthly.Size = New System.Drawing.Size(136, 17)
            Me.rdMonthly.TabIndex = 2
            Me.rdMonthly.Text = "Monthly"
            Me.rdMonthly.UseVisualStyleBackColor = True
            '
            'rdWeekly
            '
            Me.rdWeekly.AutoSize = True
            Me.rdWeekly.Location = New System.Drawing.Point(18, 57)
            Me.rdWeekly.Name = "rdWeekly"
            Me.rdWeekly.Size = New System.Drawing.Size(134, 17)
            Me.rdWeekly.TabIndex = 1
            Me.rdWeekly.Text = "Weekly"
            Me.rdWeekly.UseVisualStyleBackColor = True
            '
            'RdDaily
            '
            Me.RdDaily.AutoSize = True
            Me.RdDaily.Checked = True
            Me.RdDaily.Location = New System.Drawing.Point(18, 32)
            Me.RdDaily.Name = "RdDaily"
            Me.RdDaily.Size = New System.Drawing.Size(48, 17)
            Me.RdDaily.TabIndex = 0
            Me.RdDaily.TabStop = True
            Me.RdDaily.Text = "Daily"
            Me.RdDaily.UseVisualStyleBackColor = True
            '
            'frmRGSalesAndWagesGraphs
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.ClientSize = New System.Drawing.Size(874, 497)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Name = "frmRGSalesAndWagesGraphs"
            Me.Text = ""
            CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
            Me.C1TabControl.ResumeLayout(False)
            Me.tpdisplay.ResumeLayout(False)
            Me.GroupBox1.ResumeLayout(False)
            Me.GroupBox1.PerformLayout()
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents tpdisplay As C1.Win.C1Command.C1DockingTabPage
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents rdMonthly As System.Windows.Forms.RadioButton
        Friend WithEvents rdWeekly As System.Windows.Forms.RadioButton
        Friend WithEvents RdDaily As System.Windows.Forms.RadioButton
        Friend WithEvents C1Chart1 As C1.Win.C1Chart.C1Chart
        Friend WithEvents C1Chart2 As C1.Win.C1Chart.C1Chart
        Friend WithEvents C1Chart3 As C1.Win.C1Chart.C1Chart
        Friend WithEvents C1Chart4 As C1.Win.C1Chart.C1Chart

        ''' <summary>
        ''' Passes the id straight to the string table and returns its result as Object.
        ''' </summary>
        Friend Shared Function GetResourceString(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function

        ''' <summary>
        ''' Passes the timesheet unchanged to clsSiteFiles and returns its date.
        ''' </summary>
        Friend Shared Function GetTimesheetEndDate(ByVal timesheet As Object) As Date
            Return Global.WelroDex.clsSiteFiles.GetTimesheetEndDate(timesheet)
        End Function
    End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaseWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.mnuReport = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TotalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AverageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PageBreakToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.ReportProgress = New System.Windows.Forms.ProgressBar()
        Me.lblReportId = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlstatus = New System.Windows.Forms.Panel()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.c1dockingtab = New C1.Win.C1Command.C1DockingTab()
        Me.pnlReport = New System.Windows.Forms.Panel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnFinished = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.pnlInstructions = New System.Windows.Forms.Panel()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.mnuReport.SuspendLayout()
        Me.pnlstatus.SuspendLayout()
        CType(Me.c1dockingtab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.c1dockingtab.SuspendLayout()
        Me.pnlReport.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlInstructions.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuReport
        '
        Me.mnuReport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TotalToolStripMenuItem, Me.AverageToolStripMenuItem, Me.HideToolStripMenuItem, Me.PageBreakToolStripMenuItem})
        Me.mnuReport.Name = "mnuReport"
        Me.mnuReport.Size = New System.Drawing.Size(133, 92)
        '
        'TotalToolStripMenuItem
        '
        Me.TotalToolStripMenuItem.Name = "TotalToolStripMenuItem"
        Me.TotalToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.TotalToolStripMenuItem.Text = "Total"
        '
        'AverageToolStripMenuItem
        '
        Me.AverageToolStripMenuItem.Name = "AverageToolStripMenuItem"
        Me.AverageToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.AverageToolStripMenuItem.Text = "Average"
        '
        'HideToolStripMenuItem
        '
        Me.HideToolStripMenuItem.Name = "HideToolStripMenuItem"
        Me.HideToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.HideToolStripMenuItem.Text = "Hide"
        '
        'PageBreakToolStripMenuItem
        '
        Me.PageBreakToolStripMenuItem.Name = "PageBreakToolStripMenuItem"
        Me.PageBreakToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.PageBreakToolStripMenuItem.Text = "Page Break"
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgress.Location = New System.Drawing.Point(317, 9)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(24, 13)
        Me.lblProgress.TabIndex = 3
        Me.lblProgress.Text = " %"
        '
        'ReportProgress
        '
        Me.ReportProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReportProgress.Location = New System.Drawing.Point(413, 6)
        Me.ReportProgress.Name = "ReportProgress"
        Me.ReportProgress.Size = New System.Drawing.Size(212, 18)
        Me.ReportProgress.TabIndex = 2
        '
        'lblReportId
        '
        Me.lblReportId.AutoSize = True
        Me.lblReportId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportId.Location = New System.Drawing.Point(72, 8)
        Me.lblReportId.Name = "lblReportId"
        Me.lblReportId.Size = New System.Drawing.Size(31, 13)
        Me.lblReportId.TabIndex = 1
        Me.lblReportId.Text = "x"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Report Id:"
        '
        'pnlstatus
        '
        Me.pnlstatus.Controls.Add(Me.lblProgress)
        Me.pnlstatus.Controls.Add(Me.ReportProgress)
        Me.pnlstatus.Controls.Add(Me.lblReportId)
        Me.pnlstatus.Controls.Add(Me.Label2)
        Me.pnlstatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlstatus.Location = New System.Drawing.Point(0, 395)
        Me.pnlstatus.Name = "pnlstatus"
        Me.pnlstatus.Size = New System.Drawing.Size(637, 29)
        Me.pnlstatus.TabIndex = 6
        '
        'c1dockingtab
        '
        Me.c1dockingtab.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.c1dockingtab.Controls.Add(Me.C1DockingTabPage1)
        Me.c1dockingtab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.c1dockingtab.HotTrack = True
        Me.c1dockingtab.Location = New System.Drawing.Point(0, 0)
        Me.c1dockingtab.Name = "c1dockingtab"
        Me.c1dockingtab.SelectedTabBold = True
        Me.c1dockingtab.ShowTabList = True
        Me.c1dockingtab.Size = New System.Drawing.Size(637, 296)
        Me.c1dockingtab.TabIndex = 0
        Me.c1dockingtab.TabsSpacing = 5
        '
        'pnlReport
        '
        Me.pnlReport.Controls.Add(Me.c1dockingtab)
        Me.pnlReport.Controls.Add(Me.pnlButtons)
        Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReport.Location = New System.Drawing.Point(0, 52)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(637, 343)
        Me.pnlReport.TabIndex = 5
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnFinished)
        Me.pnlButtons.Controls.Add(Me.btnNext)
        Me.pnlButtons.Controls.Add(Me.btnPrevious)
        Me.pnlButtons.Controls.Add(Me.btnStart)
        Me.pnlButtons.Controls.Add(Me.btnClose)
        Me.pnlButtons.Controls.Add(Me.Label1)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 296)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(637, 47)
        Me.pnlButtons.TabIndex = 1
        '
        'btnFinished
        '
        Me.btnFinished.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinished.Location = New System.Drawing.Point(439, 13)
        Me.btnFinished.Name = "btnFinished"
        Me.btnFinished.Size = New System.Drawing.Size(75, 23)
        Me.btnFinished.TabIndex = 5
        Me.btnFinished.Text = "x"
        Me.btnFinished.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.Location = New System.Drawing.Point(342, 13)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 4
        Me.btnNext.Text = "x"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnPrevious
        '
        Me.btnPrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrevious.Location = New System.Drawing.Point(233, 13)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(87, 23)
        Me.btnPrevious.TabIndex = 3
        Me.btnPrevious.Text = "x"
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'btnStart
        '
        Me.btnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStart.Location = New System.Drawing.Point(136, 13)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 23)
        Me.btnStart.TabIndex = 2
        Me.btnStart.Text = "x"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(548, 13)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "x"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 0
        '
        'lblInstructions
        '
        Me.lblInstructions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInstructions.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions.Location = New System.Drawing.Point(5, 5)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(627, 42)
        Me.lblInstructions.TabIndex = 0
        Me.lblInstructions.Text = "x"
        '
        'pnlInstructions
        '
        Me.pnlInstructions.Controls.Add(Me.lblInstructions)
        Me.pnlInstructions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInstructions.Location = New System.Drawing.Point(0, 0)
        Me.pnlInstructions.Name = "pnlInstructions"
        Me.pnlInstructions.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlInstructions.Size = New System.Drawing.Size(637, 52)
        Me.pnlInstructions.TabIndex = 4
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(0, 24)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(637, 272)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "x"
        '
        'frmBaseWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(637, 424)
        Me.Controls.Add(Me.pnlReport)
        Me.Controls.Add(Me.pnlstatus)
        Me.Controls.Add(Me.pnlInstructions)
        Me.Name = "frmBaseWizard"
        Me.Text = "frmBaseWizard"
        Me.mnuReport.ResumeLayout(False)
        Me.pnlstatus.ResumeLayout(False)
        Me.pnlstatus.PerformLayout()
        CType(Me.c1dockingtab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.c1dockingtab.ResumeLayout(False)
        Me.pnlReport.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.pnlInstructions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuReport As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TotalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AverageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PageBreakToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents ReportProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblReportId As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlstatus As System.Windows.Forms.Panel
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Public WithEvents c1dockingtab As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnFinished As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents pnlInstructions As System.Windows.Forms.Panel


End Class
End Namespace

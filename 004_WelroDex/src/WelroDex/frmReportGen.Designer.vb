Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportGen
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
    Me.pnlInstructions = New System.Windows.Forms.Panel()
    Me.lblInstructions = New System.Windows.Forms.Label()
    Me.pnlButtons = New System.Windows.Forms.Panel()
    Me.btnFinished = New System.Windows.Forms.Button()
    Me.btnNext = New System.Windows.Forms.Button()
    Me.btnPrevious = New System.Windows.Forms.Button()
    Me.btnStart = New System.Windows.Forms.Button()
    Me.btnClose = New System.Windows.Forms.Button()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.pnlReport = New System.Windows.Forms.Panel()
    Me.c1dockingtab = New C1.Win.C1Command.C1DockingTab()
    Me.c1tp = New C1.Win.C1Command.C1DockingTabPage()
    Me.pnlInstructions.SuspendLayout()
    Me.pnlButtons.SuspendLayout()
    Me.pnlReport.SuspendLayout()
    CType(Me.c1dockingtab, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.c1dockingtab.SuspendLayout()
    Me.SuspendLayout()
    '
    'pnlInstructions
    '
    Me.pnlInstructions.Controls.Add(Me.lblInstructions)
    Me.pnlInstructions.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlInstructions.Location = New System.Drawing.Point(0, 0)
    Me.pnlInstructions.Name = "pnlInstructions"
    Me.pnlInstructions.Size = New System.Drawing.Size(758, 52)
    Me.pnlInstructions.TabIndex = 0
    '
    'lblInstructions
    '
    Me.lblInstructions.AutoSize = True
    Me.lblInstructions.Location = New System.Drawing.Point(13, 13)
    Me.lblInstructions.Name = "lblInstructions"
    Me.lblInstructions.Size = New System.Drawing.Size(0, 13)
    Me.lblInstructions.TabIndex = 0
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
    Me.pnlButtons.Location = New System.Drawing.Point(0, 343)
    Me.pnlButtons.Name = "pnlButtons"
    Me.pnlButtons.Size = New System.Drawing.Size(758, 47)
    Me.pnlButtons.TabIndex = 1
    '
    'btnFinished
    '
    Me.btnFinished.Location = New System.Drawing.Point(560, 13)
    Me.btnFinished.Name = "btnFinished"
    Me.btnFinished.Size = New System.Drawing.Size(75, 23)
    Me.btnFinished.TabIndex = 5
    Me.btnFinished.Text = "&Finish"
    Me.btnFinished.UseVisualStyleBackColor = True
    '
    'btnNext
    '
    Me.btnNext.Location = New System.Drawing.Point(463, 13)
    Me.btnNext.Name = "btnNext"
    Me.btnNext.Size = New System.Drawing.Size(75, 23)
    Me.btnNext.TabIndex = 4
    Me.btnNext.Text = "&Next"
    Me.btnNext.UseVisualStyleBackColor = True
    '
    'btnPrevious
    '
    Me.btnPrevious.Location = New System.Drawing.Point(354, 13)
    Me.btnPrevious.Name = "btnPrevious"
    Me.btnPrevious.Size = New System.Drawing.Size(87, 23)
    Me.btnPrevious.TabIndex = 3
    Me.btnPrevious.Text = "&Previous"
    Me.btnPrevious.UseVisualStyleBackColor = True
    '
    'btnStart
    '
    Me.btnStart.Location = New System.Drawing.Point(257, 13)
    Me.btnStart.Name = "btnStart"
    Me.btnStart.Size = New System.Drawing.Size(75, 23)
    Me.btnStart.TabIndex = 2
    Me.btnStart.Text = "&Start"
    Me.btnStart.UseVisualStyleBackColor = True
    '
    'btnClose
    '
    Me.btnClose.Location = New System.Drawing.Point(669, 13)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(75, 23)
    Me.btnClose.TabIndex = 1
    Me.btnClose.Text = "&Close"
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
    'pnlReport
    '
    Me.pnlReport.Controls.Add(Me.c1dockingtab)
    Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Fill
    Me.pnlReport.Location = New System.Drawing.Point(0, 52)
    Me.pnlReport.Name = "pnlReport"
    Me.pnlReport.Size = New System.Drawing.Size(758, 291)
    Me.pnlReport.TabIndex = 2
    '
    'c1dockingtab
    '
    Me.c1dockingtab.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.c1dockingtab.Controls.Add(Me.c1tp)
    Me.c1dockingtab.Dock = System.Windows.Forms.DockStyle.Fill
    Me.c1dockingtab.HotTrack = True
    Me.c1dockingtab.Location = New System.Drawing.Point(0, 0)
    Me.c1dockingtab.Name = "c1dockingtab"
    Me.c1dockingtab.SelectedIndex = 2
    Me.c1dockingtab.SelectedTabBold = True
    Me.c1dockingtab.ShowTabList = True
    Me.c1dockingtab.Size = New System.Drawing.Size(758, 291)
    Me.c1dockingtab.TabIndex = 0
    Me.c1dockingtab.TabsSpacing = 5
    Me.c1dockingtab.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2010
    Me.c1dockingtab.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Blue
    Me.c1dockingtab.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
    '
    'c1tp
    '
    Me.c1tp.Location = New System.Drawing.Point(0, 24)
    Me.c1tp.Name = "c1tp"
    Me.c1tp.Size = New System.Drawing.Size(758, 267)
    Me.c1tp.TabIndex = 0
    Me.c1tp.Text = "&Start"
    '
    'frmReportGen
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(758, 390)
    Me.Controls.Add(Me.pnlReport)
    Me.Controls.Add(Me.pnlButtons)
    Me.Controls.Add(Me.pnlInstructions)
    Me.Name = "frmReportGen"
    Me.Text = "frmReportGen"
    Me.pnlInstructions.ResumeLayout(False)
    Me.pnlInstructions.PerformLayout()
    Me.pnlButtons.ResumeLayout(False)
    Me.pnlButtons.PerformLayout()
    Me.pnlReport.ResumeLayout(False)
    CType(Me.c1dockingtab, System.ComponentModel.ISupportInitialize).EndInit()
    Me.c1dockingtab.ResumeLayout(False)
    Me.ResumeLayout(False)

End Sub
    Friend WithEvents pnlInstructions As System.Windows.Forms.Panel
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnFinished As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Friend WithEvents c1dockingtab As C1.Win.C1Command.C1DockingTab
    Friend WithEvents c1tp As C1.Win.C1Command.C1DockingTabPage
End Class
End Namespace

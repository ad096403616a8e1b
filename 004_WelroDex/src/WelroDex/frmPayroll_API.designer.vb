Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btnOutputPath = New System.Windows.Forms.Button
        Me.pnlProgress = New System.Windows.Forms.Panel
        Me.pbrProgress = New System.Windows.Forms.ProgressBar
        Me.lblProcess = New System.Windows.Forms.Label
        Me.fbdMain = New System.Windows.Forms.FolderBrowserDialog
        Me.sfdMain = New System.Windows.Forms.SaveFileDialog
        Me.lblMessage = New System.Windows.Forms.Label
        Me.btnExceptions = New System.Windows.Forms.Button
        Me.btnCompareMYOB = New System.Windows.Forms.Button
        Me.btnPrintRealloc = New System.Windows.Forms.Button
        Me.btnReallocate = New System.Windows.Forms.Button
        Me.btnReprint = New System.Windows.Forms.Button
        Me.btnRecalc = New System.Windows.Forms.Button
        Me.dtpEndingOn = New System.Windows.Forms.DateTimePicker
        Me.lblWeekFN = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnPrintStaffAccruals = New System.Windows.Forms.Button
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.btnPrintOverlapHours = New System.Windows.Forms.Button
        Me.btnGoPartPeriod = New System.Windows.Forms.Button
        Me.grpStores_0 = New System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnSelBlue = New System.Windows.Forms.Button
        Me.btnSelRed = New System.Windows.Forms.Button
        Me.btnSelGreen = New System.Windows.Forms.Button
        Me.btnSelNone = New System.Windows.Forms.Button
        Me.lvwStores = New System.Windows.Forms.ListView
        Me.btnSelAll = New System.Windows.Forms.Button
        Me.btnGO = New System.Windows.Forms.Button
        Me.pnlMessage = New System.Windows.Forms.Panel
        Me.pnlProgress.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.grpStores_0.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlMessage.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOutputPath
        '
        Me.btnOutputPath.Location = New System.Drawing.Point(560, 12)
        Me.btnOutputPath.Name = "btnOutputPath"
        Me.btnOutputPath.Size = New System.Drawing.Size(130, 23)
        Me.btnOutputPath.TabIndex = 73
        Me.btnOutputPath.Text = "..."
        Me.btnOutputPath.UseVisualStyleBackColor = True
        Me.btnOutputPath.Visible = False
        '
        'pnlProgress
        '
        Me.pnlProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlProgress.Controls.Add(Me.pbrProgress)
        Me.pnlProgress.Controls.Add(Me.lblProcess)
        Me.pnlProgress.Location = New System.Drawing.Point(5, 520)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(549, 30)
        Me.pnlProgress.TabIndex = 72
        Me.pnlProgress.Visible = False
        '
        'pbrProgress
        '
        Me.pbrProgress.Location = New System.Drawing.Point(269, 4)
        Me.pbrProgress.Name = "pbrProgress"
        Me.pbrProgress.Size = New System.Drawing.Size(216, 23)
        Me.pbrProgress.TabIndex = 50
        '
        'lblProcess
        '
        Me.lblProcess.Location = New System.Drawing.Point(3, 8)
        Me.lblProcess.Name = "lblProcess"
        Me.lblProcess.Size = New System.Drawing.Size(260, 19)
        Me.lblProcess.TabIndex = 49
        Me.lblProcess.Text = "Processing..."
        Me.lblProcess.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'sfdMain
        '
        Me.sfdMain.DefaultExt = ""
        Me.sfdMain.Filter = ""
        '
        'lblMessage
        '
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(9, 161)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(608, 78)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = ""
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnExceptions
        '
        Me.btnExceptions.Location = New System.Drawing.Point(569, 144)
        Me.btnExceptions.Name = "btnExceptions"
        Me.btnExceptions.Size = New System.Drawing.Size(116, 41)
        Me.btnExceptions.TabIndex = 63
        Me.btnExceptions.Text = ""
        Me.btnExceptions.UseVisualStyleBackColor = True
        '
        'btnCompareMYOB
        '
        Me.btnCompareMYOB.Location = New System.Drawing.Point(569, 191)
        Me.btnCompareMYOB.Name = "btnCompareMYOB"
        Me.btnCompareMYOB.Size = New System.Drawing.Size(116, 41)
        Me.btnCompareMYOB.TabIndex = 62
        Me.btnCompareMYOB.Text = "MYOB Compare"
        Me.btnCompareMYOB.UseVisualStyleBackColor = True
        '
        'btnPrintRealloc
        '
        Me.btnPrintRealloc.Location = New System.Drawing.Point(569, 285)
        Me.btnPrintRealloc.Name = "btnPrintRealloc"
        Me.btnPrintRealloc.Size = New System.Drawing.Size(116, 41)
        Me.btnPrintRealloc.TabIndex = 61
        Me.btnPrintRealloc.Text = "Print Recalc Totals"
        Me.btnPrintRealloc.UseVisualStyleBackColor = True
        '
        'btnReallocate
        '
        Me.btnReallocate.Location = New System.Drawing.Point(569, 238)
        Me.btnReallocate.Name = "btnReallocate"
        Me.btnReallocate.Size = New System.Drawing.Size(116, 41)
        Me.btnReallocate.TabIndex = 60
        Me.btnReallocate.Text = "Recalc Totals"
        Me.btnReallocate.UseVisualStyleBackColor = True
        '
        'btnReprint
        '
        Me.btnReprint.Location = New System.Drawing.Point(569, 50)
        Me.btnReprint.Name = "btnReprint"
        Me.btnReprint.Size = New System.Drawing.Size(116, 41)
        Me.btnReprint.TabIndex = 59
        Me.btnReprint.Text = "Reprint Existing"
        Me.btnReprint.UseVisualStyleBackColor = True
        '
        'btnRecalc
        '
        Me.btnRecalc.Location = New System.Drawing.Point(569, 3)
        Me.btnRecalc.Name = "btnRecalc"
        Me.btnRecalc.Size = New System.Drawing.Size(116, 41)
        Me.btnRecalc.TabIndex = 58
        Me.btnRecalc.Text = "Recalc Totals"
        Me.btnRecalc.UseVisualStyleBackColor = True
        '
        'dtpEndingOn
        '
        Me.dtpEndingOn.Location = New System.Drawing.Point(170, 17)
        Me.dtpEndingOn.Name = "dtpEndingOn"
        Me.dtpEndingOn.Size = New System.Drawing.Size(192, 20)
        Me.dtpEndingOn.TabIndex = 69
        '
        'lblWeekFN
        '
        Me.lblWeekFN.Location = New System.Drawing.Point(7, 21)
        Me.lblWeekFN.Name = "lblWeekFN"
        Me.lblWeekFN.Size = New System.Drawing.Size(157, 13)
        Me.lblWeekFN.TabIndex = 68
        Me.lblWeekFN.Text = ""
        Me.lblWeekFN.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(615, 528)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 67
        Me.btnClose.Text = "Exit"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnPrintStaffAccruals
        '
        Me.btnPrintStaffAccruals.Location = New System.Drawing.Point(569, 97)
        Me.btnPrintStaffAccruals.Name = "btnPrintStaffAccruals"
        Me.btnPrintStaffAccruals.Size = New System.Drawing.Size(116, 41)
        Me.btnPrintStaffAccruals.TabIndex = 64
        Me.btnPrintStaffAccruals.Text = "Print Staff Accruals Rpt"
        Me.btnPrintStaffAccruals.UseVisualStyleBackColor = True
        Me.btnPrintStaffAccruals.Visible = False
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.Controls.Add(Me.btnPrintOverlapHours)
        Me.pnlMain.Controls.Add(Me.btnGoPartPeriod)
        Me.pnlMain.Controls.Add(Me.btnPrintStaffAccruals)
        Me.pnlMain.Controls.Add(Me.btnExceptions)
        Me.pnlMain.Controls.Add(Me.btnCompareMYOB)
        Me.pnlMain.Controls.Add(Me.btnPrintRealloc)
        Me.pnlMain.Controls.Add(Me.btnReallocate)
        Me.pnlMain.Controls.Add(Me.btnReprint)
        Me.pnlMain.Controls.Add(Me.btnRecalc)
        Me.pnlMain.Controls.Add(Me.grpStores_0)
        Me.pnlMain.Controls.Add(Me.btnGO)
        Me.pnlMain.Location = New System.Drawing.Point(5, 43)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(697, 474)
        Me.pnlMain.TabIndex = 70
        '
        'btnPrintOverlapHours
        '
        Me.btnPrintOverlapHours.Location = New System.Drawing.Point(569, 426)
        Me.btnPrintOverlapHours.Name = "btnPrintOverlapHours"
        Me.btnPrintOverlapHours.Size = New System.Drawing.Size(116, 41)
        Me.btnPrintOverlapHours.TabIndex = 67
        Me.btnPrintOverlapHours.Text = "Print Casual Overlap Rpt"
        Me.btnPrintOverlapHours.UseVisualStyleBackColor = True
        '
        'btnGoPartPeriod
        '
        Me.btnGoPartPeriod.Location = New System.Drawing.Point(569, 379)
        Me.btnGoPartPeriod.Name = "btnGoPartPeriod"
        Me.btnGoPartPeriod.Size = New System.Drawing.Size(116, 41)
        Me.btnGoPartPeriod.TabIndex = 65
        Me.btnGoPartPeriod.Text = "Load Partial Periods"
        Me.btnGoPartPeriod.UseVisualStyleBackColor = True
        '
        'grpStores_0
        '
        Me.grpStores_0.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpStores_0.Controls.Add(Me.GroupBox1)
        Me.grpStores_0.Controls.Add(Me.btnSelBlue)
        Me.grpStores_0.Controls.Add(Me.btnSelRed)
        Me.grpStores_0.Controls.Add(Me.btnSelGreen)
        Me.grpStores_0.Controls.Add(Me.btnSelNone)
        Me.grpStores_0.Controls.Add(Me.lvwStores)
        Me.grpStores_0.Controls.Add(Me.btnSelAll)
        Me.grpStores_0.Location = New System.Drawing.Point(3, 3)
        Me.grpStores_0.Name = "grpStores_0"
        Me.grpStores_0.Size = New System.Drawing.Size(551, 467)
        Me.grpStores_0.TabIndex = 0
        Me.grpStores_0.TabStop = False
        Me.grpStores_0.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 389)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(530, 40)
        Me.GroupBox1.TabIndex = 65
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Label1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Blue
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(6, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(180, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Finalised User"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Red
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(390, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(126, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Processing Type"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Green
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(199, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(178, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Processing User"
        '
        'btnSelBlue
        '
        Me.btnSelBlue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelBlue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelBlue.Location = New System.Drawing.Point(235, 435)
        Me.btnSelBlue.Name = "btnSelBlue"
        Me.btnSelBlue.Size = New System.Drawing.Size(85, 23)
        Me.btnSelBlue.TabIndex = 43
        Me.btnSelBlue.Text = "Change Box"
        Me.btnSelBlue.UseVisualStyleBackColor = True
        '
        'btnSelRed
        '
        Me.btnSelRed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelRed.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelRed.Location = New System.Drawing.Point(455, 435)
        Me.btnSelRed.Name = "btnSelRed"
        Me.btnSelRed.Size = New System.Drawing.Size(85, 23)
        Me.btnSelRed.TabIndex = 42
        Me.btnSelRed.Text = "Zero Boxes"
        Me.btnSelRed.UseVisualStyleBackColor = True
        '
        'btnSelGreen
        '
        Me.btnSelGreen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelGreen.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelGreen.Location = New System.Drawing.Point(345, 435)
        Me.btnSelGreen.Name = "btnSelGreen"
        Me.btnSelGreen.Size = New System.Drawing.Size(85, 23)
        Me.btnSelGreen.TabIndex = 41
        Me.btnSelGreen.Text = "Red"
        Me.btnSelGreen.UseVisualStyleBackColor = True
        '
        'btnSelNone
        '
        Me.btnSelNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelNone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelNone.Location = New System.Drawing.Point(125, 435)
        Me.btnSelNone.Name = "btnSelNone"
        Me.btnSelNone.Size = New System.Drawing.Size(85, 23)
        Me.btnSelNone.TabIndex = 3
        Me.btnSelNone.Text = "Select None"
        Me.btnSelNone.UseVisualStyleBackColor = True
        '
        'lvwStores
        '
        Me.lvwStores.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwStores.CheckBoxes = True
        Me.lvwStores.FullRowSelect = True
        Me.lvwStores.HideSelection = False
        Me.lvwStores.Location = New System.Drawing.Point(11, 19)
        Me.lvwStores.MultiSelect = False
        Me.lvwStores.Name = "lvwStores"
        Me.lvwStores.Size = New System.Drawing.Size(529, 365)
        Me.lvwStores.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwStores.TabIndex = 40
        Me.lvwStores.UseCompatibleStateImageBehavior = False
        Me.lvwStores.View = System.Windows.Forms.View.List
        '
        'btnSelAll
        '
        Me.btnSelAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelAll.Location = New System.Drawing.Point(15, 435)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(85, 23)
        Me.btnSelAll.TabIndex = 2
        Me.btnSelAll.Text = "Select All"
        Me.btnSelAll.UseVisualStyleBackColor = True
        '
        'btnGO
        '
        Me.btnGO.Location = New System.Drawing.Point(569, 332)
        Me.btnGO.Name = "btnGO"
        Me.btnGO.Size = New System.Drawing.Size(116, 41)
        Me.btnGO.TabIndex = 43
        Me.btnGO.Text = "Load Single Existing"
        Me.btnGO.UseVisualStyleBackColor = True
        '
        'pnlMessage
        '
        Me.pnlMessage.Controls.Add(Me.lblMessage)
        Me.pnlMessage.Location = New System.Drawing.Point(5, 43)
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Size = New System.Drawing.Size(626, 401)
        Me.pnlMessage.TabIndex = 71
        '
        'frmPayroll_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(707, 561)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOutputPath)
        Me.Controls.Add(Me.pnlProgress)
        Me.Controls.Add(Me.dtpEndingOn)
        Me.Controls.Add(Me.lblWeekFN)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPayroll_API"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ""
        Me.pnlProgress.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.grpStores_0.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlMessage.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace

Namespace WelroDex
Partial Class frmRGAccruals
  Inherits WelroDex.frmRGBaseReport

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.tpSelection = New C1.Win.C1Command.C1DockingTabPage()
    Me.pnlDTSelection = New System.Windows.Forms.Panel()
    Me.dtAsAt = New System.Windows.Forms.DateTimePicker()
    Me.chkShowAsAtLastTimeSheet = New System.Windows.Forms.CheckBox()
    Me.chkIncludeEstimatedCost = New System.Windows.Forms.CheckBox()
    Me.chkShowTerminatedStaff = New System.Windows.Forms.CheckBox()
    Me.chkShowTransactions = New System.Windows.Forms.CheckBox()
    Me.chkIncludeBookings = New System.Windows.Forms.CheckBox()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.rdAccrualsAlongside = New System.Windows.Forms.RadioButton()
    Me.rdAcrrualsUnder = New System.Windows.Forms.RadioButton()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
    Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
    CType(Me.C1TabControl,System.ComponentModel.ISupportInitialize).BeginInit
    Me.C1TabControl.SuspendLayout
    Me.tpSelection.SuspendLayout
    Me.pnlDTSelection.SuspendLayout
    Me.GroupBox1.SuspendLayout
    Me.GroupBox2.SuspendLayout
    Me.SuspendLayout
    '
    'C1TabControl
    '
    Me.C1TabControl.Controls.Add(Me.tpSelection)
    Me.C1TabControl.ForeColor = System.Drawing.Color.Black
    Me.C1TabControl.Size = New System.Drawing.Size(872, 293)
    Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
    Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
    Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
    Me.C1TabControl.Controls.SetChildIndex(Me.tpSelection, 0)
    '
    'ReportTab
    '
    Me.ReportTab.Size = New System.Drawing.Size(872, 269)
    '
    '_pnltotals
    '
    Me._pnltotals.Size = New System.Drawing.Size(872, 50)
    '
    'tpSelection
    '
    Me.tpSelection.Controls.Add(Me.pnlDTSelection)
    Me.tpSelection.Controls.Add(Me.chkIncludeEstimatedCost)
    Me.tpSelection.Controls.Add(Me.chkShowTerminatedStaff)
    Me.tpSelection.Controls.Add(Me.chkShowTransactions)
    Me.tpSelection.Controls.Add(Me.chkIncludeBookings)
    Me.tpSelection.Controls.Add(Me.GroupBox1)
    Me.tpSelection.Controls.Add(Me.GroupBox2)
    Me.tpSelection.Location = New System.Drawing.Point(0, 24)
    Me.tpSelection.Name = "tpSelection"
    Me.tpSelection.Size = New System.Drawing.Size(872, 269)
    Me.tpSelection.TabIndex = 2
    Me.tpSelection.Text = "Selection Criteria"
    '
    'pnlDTSelection
    '
    Me.pnlDTSelection.BackColor = System.Drawing.Color.Transparent
    Me.pnlDTSelection.Controls.Add(Me.dtAsAt)
    Me.pnlDTSelection.Controls.Add(Me.chkShowAsAtLastTimeSheet)
    Me.pnlDTSelection.Location = New System.Drawing.Point(16, 234)
    Me.pnlDTSelection.Name = "pnlDTSelection"
    Me.pnlDTSelection.Size = New System.Drawing.Size(717, 61)
    Me.pnlDTSelection.TabIndex = 19
    '
    'dtAsAt
    '
    Me.dtAsAt.Location = New System.Drawing.Point(422, 19)
    Me.dtAsAt.Name = "dtAsAt"
    Me.dtAsAt.Size = New System.Drawing.Size(200, 20)
    Me.dtAsAt.TabIndex = 18
    '
    'chkShowAsAtLastTimeSheet
    '
    Me.chkShowAsAtLastTimeSheet.AutoSize = true
    Me.chkShowAsAtLastTimeSheet.BackColor = System.Drawing.Color.Transparent
    Me.chkShowAsAtLastTimeSheet.Location = New System.Drawing.Point(11, 22)
    Me.chkShowAsAtLastTimeSheet.Name = "chkShowAsAtLastTimeSheet"
    Me.chkShowAsAtLastTimeSheet.Size = New System.Drawing.Size(380, 17)
    Me.chkShowAsAtLastTimeSheet.TabIndex = 16
    Me.chkShowAsAtLastTimeSheet.Text = "Show opening balance as at last time sheet"
    Me.chkShowAsAtLastTimeSheet.UseVisualStyleBackColor = false
    '
    'chkIncludeEstimatedCost
    '
    Me.chkIncludeEstimatedCost.AutoSize = true
    Me.chkIncludeEstimatedCost.BackColor = System.Drawing.Color.Transparent
    Me.chkIncludeEstimatedCost.Location = New System.Drawing.Point(27, 201)
    Me.chkIncludeEstimatedCost.Name = "chkIncludeEstimatedCost"
    Me.chkIncludeEstimatedCost.Size = New System.Drawing.Size(183, 17)
    Me.chkIncludeEstimatedCost.TabIndex = 15
    Me.chkIncludeEstimatedCost.Text = "Include Closing Balance"
    Me.chkIncludeEstimatedCost.UseVisualStyleBackColor = false
    '
    'chkShowTerminatedStaff
    '
    Me.chkShowTerminatedStaff.AutoSize = true
    Me.chkShowTerminatedStaff.BackColor = System.Drawing.Color.Transparent
    Me.chkShowTerminatedStaff.Location = New System.Drawing.Point(27, 174)
    Me.chkShowTerminatedStaff.Name = "chkShowTerminatedStaff"
    Me.chkShowTerminatedStaff.Size = New System.Drawing.Size(134, 17)
    Me.chkShowTerminatedStaff.TabIndex = 14
    Me.chkShowTerminatedStaff.Text = "Show Terminated Staff"
    Me.chkShowTerminatedStaff.UseVisualStyleBackColor = false
    '
    'chkShowTransactions
    '
    Me.chkShowTransactions.AutoSize = true
    Me.chkShowTransactions.BackColor = System.Drawing.Color.Transparent
    Me.chkShowTransactions.Location = New System.Drawing.Point(27, 151)
    Me.chkShowTransactions.Name = "chkShowTransactions"
    Me.chkShowTransactions.Size = New System.Drawing.Size(193, 17)
    Me.chkShowTransactions.TabIndex = 13
    Me.chkShowTransactions.Text = "Show Transactions"
    Me.chkShowTransactions.UseVisualStyleBackColor = false
    '
    'chkIncludeBookings
    '
    Me.chkIncludeBookings.AutoSize = true
    Me.chkIncludeBookings.BackColor = System.Drawing.Color.Transparent
    Me.chkIncludeBookings.Location = New System.Drawing.Point(27, 128)
    Me.chkIncludeBookings.Name = "chkIncludeBookings"
    Me.chkIncludeBookings.Size = New System.Drawing.Size(206, 17)
    Me.chkIncludeBookings.TabIndex = 12
    Me.chkIncludeBookings.Text = "Include Bookings"
    Me.chkIncludeBookings.UseVisualStyleBackColor = false
    '
    'GroupBox1
    '
    Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
    Me.GroupBox1.Controls.Add(Me.rdAccrualsAlongside)
    Me.GroupBox1.Controls.Add(Me.rdAcrrualsUnder)
    Me.GroupBox1.Location = New System.Drawing.Point(274, 27)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(355, 95)
    Me.GroupBox1.TabIndex = 11
    Me.GroupBox1.TabStop = false
    Me.GroupBox1.Text = "Accruals"
    '
    'rdAccrualsAlongside
    '
    Me.rdAccrualsAlongside.AutoSize = true
    Me.rdAccrualsAlongside.Location = New System.Drawing.Point(6, 45)
    Me.rdAccrualsAlongside.Name = "rdAccrualsAlongside"
    Me.rdAccrualsAlongside.Size = New System.Drawing.Size(222, 17)
    Me.rdAccrualsAlongside.TabIndex = 1
    Me.rdAccrualsAlongside.Text = "Accruals alongside RG Leave"
    Me.rdAccrualsAlongside.UseVisualStyleBackColor = true
    '
    'rdAcrrualsUnder
    '
    Me.rdAcrrualsUnder.AutoSize = true
    Me.rdAcrrualsUnder.Checked = true
    Me.rdAcrrualsUnder.Location = New System.Drawing.Point(7, 20)
    Me.rdAcrrualsUnder.Name = "rdAcrrualsUnder"
    Me.rdAcrrualsUnder.Size = New System.Drawing.Size(200, 17)
    Me.rdAcrrualsUnder.TabIndex = 0
    Me.rdAcrrualsUnder.TabStop = true
    Me.rdAcrrualsUnder.Text = "Accruals over RG Leave"
    Me.rdAcrrualsUnder.UseVisualStyleBackColor = true
    '
    'GroupBox2
    '
    Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
    Me.GroupBox2.Controls.Add(Me.rdSurnameFirstName)
    Me.GroupBox2.Controls.Add(Me.rdFirstSurname)
    Me.GroupBox2.Location = New System.Drawing.Point(16, 27)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(200, 78)
    Me.GroupBox2.TabIndex = 10
    Me.GroupBox2.TabStop = false
    Me.GroupBox2.Text = "Print Name As"
    '
    'rdSurnameFirstName
    '
    Me.rdSurnameFirstName.AutoSize = true
    Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
    Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
    Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
    Me.rdSurnameFirstName.TabIndex = 1
    Me.rdSurnameFirstName.Text = "Surname, First Name"
    Me.rdSurnameFirstName.UseVisualStyleBackColor = true
    '
    'rdFirstSurname
    '
    Me.rdFirstSurname.AutoSize = true
    Me.rdFirstSurname.Checked = true
    Me.rdFirstSurname.Location = New System.Drawing.Point(7, 20)
    Me.rdFirstSurname.Name = "rdFirstSurname"
    Me.rdFirstSurname.Size = New System.Drawing.Size(115, 17)
    Me.rdFirstSurname.TabIndex = 0
    Me.rdFirstSurname.TabStop = true
    Me.rdFirstSurname.Text = "None"
    Me.rdFirstSurname.UseVisualStyleBackColor = true
    '
    'frmRGAccruals
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
    Me.ClientSize = New System.Drawing.Size(872, 495)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Name = "frmRGAccruals"
    Me.Text = ""
    CType(Me.C1TabControl,System.ComponentModel.ISupportInitialize).EndInit
    Me.C1TabControl.ResumeLayout(false)
    Me.tpSelection.ResumeLayout(false)
    Me.tpSelection.PerformLayout
    Me.pnlDTSelection.ResumeLayout(false)
    Me.pnlDTSelection.PerformLayout
    Me.GroupBox1.ResumeLayout(false)
    Me.GroupBox1.PerformLayout
    Me.GroupBox2.ResumeLayout(false)
    Me.GroupBox2.PerformLayout
    Me.ResumeLayout(false)

End Sub
  Friend WithEvents tpSelection As C1.Win.C1Command.C1DockingTabPage
  Friend WithEvents pnlDTSelection As System.Windows.Forms.Panel
  Friend WithEvents dtAsAt As System.Windows.Forms.DateTimePicker
  Friend WithEvents chkShowAsAtLastTimeSheet As System.Windows.Forms.CheckBox
  Friend WithEvents chkIncludeEstimatedCost As System.Windows.Forms.CheckBox
  Friend WithEvents chkShowTerminatedStaff As System.Windows.Forms.CheckBox
  Friend WithEvents chkShowTransactions As System.Windows.Forms.CheckBox
  Friend WithEvents chkIncludeBookings As System.Windows.Forms.CheckBox
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents rdAccrualsAlongside As System.Windows.Forms.RadioButton
  Friend WithEvents rdAcrrualsUnder As System.Windows.Forms.RadioButton
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
  Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
End Class
End Namespace

Namespace WelroDex
Partial Public Class frmRGExcessiveLeave
    Inherits WelroDex.frmRGBaseReport

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tpDefinition = New C1.Win.C1Command.C1DockingTabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkShowShifts = New System.Windows.Forms.CheckBox
        Me.rdPaidSplits = New System.Windows.Forms.RadioButton
        Me.rdRoster = New System.Windows.Forms.RadioButton
        Me.rdBookedLeave = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkLeaveCodes = New System.Windows.Forms.CheckedListBox
        Me.tpDefs2 = New C1.Win.C1Command.C1DockingTabPage
        Me.Label7 = New System.Windows.Forms.Label
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.rdYear = New System.Windows.Forms.RadioButton
        Me.rdMonth = New System.Windows.Forms.RadioButton
        Me.WeekButton = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtOccurance = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.tpDisplay = New C1.Win.C1Command.C1DockingTabPage
        Me.chkIncludePayrollStaff = New System.Windows.Forms.CheckBox
        Me.chkNonPayrollStaff = New System.Windows.Forms.CheckBox
        Me.chknonterminated = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton
        Me.chkShowTerminated = New System.Windows.Forms.CheckBox
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpDefinition.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tpDefs2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.txtOccurance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDisplay.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpDefinition)
        Me.C1TabControl.Controls.Add(Me.tpDefs2)
        Me.C1TabControl.Controls.Add(Me.tpDisplay)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(875, 364)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpDisplay, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpDefs2, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpDefinition, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(875, 340)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(875, 50)
        '
        'tpDefinition
        '
        Me.tpDefinition.Controls.Add(Me.GroupBox2)
        Me.tpDefinition.Controls.Add(Me.Label3)
        Me.tpDefinition.Controls.Add(Me.chkLeaveCodes)
        Me.tpDefinition.Location = New System.Drawing.Point(0, 24)
        Me.tpDefinition.Name = "tpDefinition"
        Me.tpDefinition.Size = New System.Drawing.Size(875, 340)
        Me.tpDefinition.TabIndex = 2
        Me.tpDefinition.Text = "Definition"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkShowShifts)
        Me.GroupBox2.Controls.Add(Me.rdPaidSplits)
        Me.GroupBox2.Controls.Add(Me.rdRoster)
        Me.GroupBox2.Controls.Add(Me.rdBookedLeave)
        Me.GroupBox2.Location = New System.Drawing.Point(273, 26)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 116)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Criteria"
        '
        'chkShowShifts
        '
        Me.chkShowShifts.AutoSize = True
        Me.chkShowShifts.Location = New System.Drawing.Point(21, 93)
        Me.chkShowShifts.Name = "chkShowShifts"
        Me.chkShowShifts.Size = New System.Drawing.Size(90, 19)
        Me.chkShowShifts.TabIndex = 3
        Me.chkShowShifts.Text = "Show TTP"
        Me.chkShowShifts.UseVisualStyleBackColor = True
        '
        'rdPaidSplits
        '
        Me.rdPaidSplits.AutoSize = True
        Me.rdPaidSplits.Checked = True
        Me.rdPaidSplits.Location = New System.Drawing.Point(21, 70)
        Me.rdPaidSplits.Name = "rdPaidSplits"
        Me.rdPaidSplits.Size = New System.Drawing.Size(146, 19)
        Me.rdPaidSplits.TabIndex = 2
        Me.rdPaidSplits.TabStop = True
        Me.rdPaidSplits.Text = "Paid Splits"
        Me.rdPaidSplits.UseVisualStyleBackColor = True
        '
        'rdRoster
        '
        Me.rdRoster.AutoSize = True
        Me.rdRoster.Location = New System.Drawing.Point(21, 45)
        Me.rdRoster.Name = "rdRoster"
        Me.rdRoster.Size = New System.Drawing.Size(116, 19)
        Me.rdRoster.TabIndex = 1
        Me.rdRoster.Text = "Finish At Rostered"
        Me.rdRoster.UseVisualStyleBackColor = True
        '
        'rdBookedLeave
        '
        Me.rdBookedLeave.AutoSize = True
        Me.rdBookedLeave.Location = New System.Drawing.Point(21, 20)
        Me.rdBookedLeave.Name = "rdBookedLeave"
        Me.rdBookedLeave.Size = New System.Drawing.Size(103, 19)
        Me.rdBookedLeave.TabIndex = 0
        Me.rdBookedLeave.Text = "Booked Leave"
        Me.rdBookedLeave.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(202, 15)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "OR"
        '
        'chkLeaveCodes
        '
        Me.chkLeaveCodes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkLeaveCodes.CheckOnClick = True
        Me.chkLeaveCodes.FormattingEnabled = True
        Me.chkLeaveCodes.Location = New System.Drawing.Point(27, 45)
        Me.chkLeaveCodes.Name = "chkLeaveCodes"
        Me.chkLeaveCodes.Size = New System.Drawing.Size(199, 274)
        Me.chkLeaveCodes.TabIndex = 0
        '
        'tpDefs2
        '
        Me.tpDefs2.Controls.Add(Me.Label7)
        Me.tpDefs2.Controls.Add(Me.dtpEndDate)
        Me.tpDefs2.Controls.Add(Me.dtpStartDate)
        Me.tpDefs2.Controls.Add(Me.Label6)
        Me.tpDefs2.Controls.Add(Me.Panel2)
        Me.tpDefs2.Controls.Add(Me.Label5)
        Me.tpDefs2.Controls.Add(Me.txtOccurance)
        Me.tpDefs2.Controls.Add(Me.Label4)
        Me.tpDefs2.Location = New System.Drawing.Point(0, 24)
        Me.tpDefs2.Name = "tpDefs2"
        Me.tpDefs2.Size = New System.Drawing.Size(875, 340)
        Me.tpDefs2.TabIndex = 3
        Me.tpDefs2.Text = "Definition2"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(320, 130)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 15)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "to"
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(343, 130)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpEndDate.TabIndex = 31
        '
        'dtpStartDate
        '
        Me.dtpStartDate.Location = New System.Drawing.Point(114, 130)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpStartDate.TabIndex = 30
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 130)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 15)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Payment Date"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rdYear)
        Me.Panel2.Controls.Add(Me.rdMonth)
        Me.Panel2.Controls.Add(Me.WeekButton)
        Me.Panel2.Location = New System.Drawing.Point(367, 24)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(200, 81)
        Me.Panel2.TabIndex = 28
        '
        'rdYear
        '
        Me.rdYear.AutoSize = True
        Me.rdYear.Location = New System.Drawing.Point(4, 55)
        Me.rdYear.Name = "rdYear"
        Me.rdYear.Size = New System.Drawing.Size(119, 19)
        Me.rdYear.TabIndex = 2
        Me.rdYear.Text = "RadioButton1"
        Me.rdYear.UseVisualStyleBackColor = True
        '
        'rdMonth
        '
        Me.rdMonth.AutoSize = True
        Me.rdMonth.Checked = True
        Me.rdMonth.Location = New System.Drawing.Point(4, 30)
        Me.rdMonth.Name = "rdMonth"
        Me.rdMonth.Size = New System.Drawing.Size(129, 19)
        Me.rdMonth.TabIndex = 1
        Me.rdMonth.TabStop = True
        Me.rdMonth.Text = "Month"
        Me.rdMonth.UseVisualStyleBackColor = True
        '
        'WeekButton
        '
        Me.WeekButton.AutoSize = True
        Me.WeekButton.Location = New System.Drawing.Point(4, 5)
        Me.WeekButton.Name = "rdWeek"
        Me.WeekButton.Size = New System.Drawing.Size(125, 19)
        Me.WeekButton.TabIndex = 0
        Me.WeekButton.Text = "RadioButton1"
        Me.WeekButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(321, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 15)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "End Date"
        '
        'txtOccurance
        '
        Me.txtOccurance.Location = New System.Drawing.Point(273, 53)
        Me.txtOccurance.Name = "txtOccurance"
        Me.txtOccurance.Size = New System.Drawing.Size(41, 20)
        Me.txtOccurance.TabIndex = 26
        Me.txtOccurance.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(252, 15)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Only include these Leaveplans to the report :"
        '
        'tpDisplay
        '
        Me.tpDisplay.Controls.Add(Me.chkIncludePayrollStaff)
        Me.tpDisplay.Controls.Add(Me.chkNonPayrollStaff)
        Me.tpDisplay.Controls.Add(Me.chknonterminated)
        Me.tpDisplay.Controls.Add(Me.GroupBox1)
        Me.tpDisplay.Controls.Add(Me.chkShowTerminated)
        Me.tpDisplay.Location = New System.Drawing.Point(0, 24)
        Me.tpDisplay.Name = "tpDisplay"
        Me.tpDisplay.Size = New System.Drawing.Size(875, 340)
        Me.tpDisplay.TabIndex = 4
        Me.tpDisplay.Text = "Display"
        '
        'chkIncludePayrollStaff
        '
        Me.chkIncludePayrollStaff.AutoSize = True
        Me.chkIncludePayrollStaff.Checked = True
        Me.chkIncludePayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludePayrollStaff.Location = New System.Drawing.Point(16, 56)
        Me.chkIncludePayrollStaff.Name = "chkIncludePayrollStaff"
        Me.chkIncludePayrollStaff.Size = New System.Drawing.Size(122, 19)
        Me.chkIncludePayrollStaff.TabIndex = 29
        Me.chkIncludePayrollStaff.Text = "Include non-Payroll Staff"
        Me.chkIncludePayrollStaff.UseVisualStyleBackColor = True
        '
        'chkNonPayrollStaff
        '
        Me.chkNonPayrollStaff.AutoSize = True
        Me.chkNonPayrollStaff.Checked = True
        Me.chkNonPayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNonPayrollStaff.Location = New System.Drawing.Point(209, 56)
        Me.chkNonPayrollStaff.Name = "chkNonPayrollStaff"
        Me.chkNonPayrollStaff.Size = New System.Drawing.Size(148, 19)
        Me.chkNonPayrollStaff.TabIndex = 28
        Me.chkNonPayrollStaff.Text = "Incl non-Payroll Staff"
        Me.chkNonPayrollStaff.UseVisualStyleBackColor = True
        '
        'chknonterminated
        '
        Me.chknonterminated.AutoSize = True
        Me.chknonterminated.Checked = True
        Me.chknonterminated.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chknonterminated.Location = New System.Drawing.Point(16, 22)
        Me.chknonterminated.Name = "chknonterminated"
        Me.chknonterminated.Size = New System.Drawing.Size(178, 19)
        Me.chknonterminated.TabIndex = 27
        Me.chknonterminated.Text = "Do Not Include Terminated"
        Me.chknonterminated.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox1.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 100)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 78)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Exclude from report any Employees on these Leaveplans :"
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(137, 19)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = "Surname First Name"
        Me.rdSurnameFirstName.UseVisualStyleBackColor = True
        '
        'rdFirstSurname
        '
        Me.rdFirstSurname.AutoSize = True
        Me.rdFirstSurname.Checked = True
        Me.rdFirstSurname.Location = New System.Drawing.Point(7, 20)
        Me.rdFirstSurname.Name = "rdFirstSurname"
        Me.rdFirstSurname.Size = New System.Drawing.Size(134, 19)
        Me.rdFirstSurname.TabIndex = 0
        Me.rdFirstSurname.TabStop = True
        Me.rdFirstSurname.Text = "First Name Surname"
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'chkShowTerminated
        '
        Me.chkShowTerminated.AutoSize = True
        Me.chkShowTerminated.Location = New System.Drawing.Point(209, 22)
        Me.chkShowTerminated.Name = "chkShowTerminated"
        Me.chkShowTerminated.Size = New System.Drawing.Size(148, 19)
        Me.chkShowTerminated.TabIndex = 25
        Me.chkShowTerminated.Text = "Show Accrual"
        Me.chkShowTerminated.UseVisualStyleBackColor = True
        '
        'frmRGExcessiveLeave
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(875, 498)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmRGExcessiveLeave"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpDefinition.ResumeLayout(False)
        Me.tpDefinition.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tpDefs2.ResumeLayout(False)
        Me.tpDefs2.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.txtOccurance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDisplay.ResumeLayout(False)
        Me.tpDisplay.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace

Namespace WelroDex
Partial Class frmRGLeaveReport
    Inherits WelroDex.frmRGBaseReport

    Friend WithEvents tpFilters As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdPaidSplits As System.Windows.Forms.RadioButton
    Friend WithEvents rdRoster As System.Windows.Forms.RadioButton
    Friend WithEvents rdBookedLeave As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowShifts As System.Windows.Forms.CheckBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tpFilters = New C1.Win.C1Command.C1DockingTabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdDeletedLeaveBooking = New System.Windows.Forms.RadioButton()
        Me.chkGroupConsecutiveDays = New System.Windows.Forms.CheckBox()
        Me.chkShowShifts = New System.Windows.Forms.CheckBox()
        Me.rdPaidSplits = New System.Windows.Forms.RadioButton()
        Me.rdRoster = New System.Windows.Forms.RadioButton()
        Me.rdBookedLeave = New System.Windows.Forms.RadioButton()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpFilters.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpFilters)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(872, 293)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Black
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpFilters, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(872, 269)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(872, 50)
        '
        'tpFilters
        '
        Me.tpFilters.Controls.Add(Me.GroupBox2)
        Me.tpFilters.Controls.Add(Me.GroupBox1)
        Me.tpFilters.Location = New System.Drawing.Point(0, 24)
        Me.tpFilters.Name = CStr(ResolveString(553134))
        Me.tpFilters.Size = New System.Drawing.Size(872, 269)
        Me.tpFilters.TabIndex = 2
        Me.tpFilters.Text = StringResources2.StringTable.GetMessageText(553156)
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox2.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox2.Location = New System.Drawing.Point(480, 15)
        Me.GroupBox2.Name = CStr(ResolveString(355582))
        Me.GroupBox2.Size = New System.Drawing.Size(200, 78)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = CStr(ResolveString(551072))
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = CStr(ResolveString(551102))
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = StringResources2.StringTable.GetMessageText(25480)
        Me.rdSurnameFirstName.UseVisualStyleBackColor = True
        '
        'rdFirstSurname
        '
        Me.rdFirstSurname.AutoSize = True
        Me.rdFirstSurname.Checked = True
        Me.rdFirstSurname.Location = New System.Drawing.Point(7, 20)
        Me.rdFirstSurname.Name = CStr(ResolveString(551142))
        Me.rdFirstSurname.Size = New System.Drawing.Size(115, 17)
        Me.rdFirstSurname.TabIndex = 0
        Me.rdFirstSurname.TabStop = True
        Me.rdFirstSurname.Text = CStr(ResolveString(25584))
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdDeletedLeaveBooking)
        Me.GroupBox1.Controls.Add(Me.chkGroupConsecutiveDays)
        Me.GroupBox1.Controls.Add(Me.chkShowShifts)
        Me.GroupBox1.Controls.Add(Me.rdPaidSplits)
        Me.GroupBox1.Controls.Add(Me.rdRoster)
        Me.GroupBox1.Controls.Add(Me.rdBookedLeave)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 15)
        Me.GroupBox1.Name = StringResources2.StringTable.GetMessageText(36428)
        Me.GroupBox1.Size = New System.Drawing.Size(443, 213)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = CStr(ResolveString(563340))
        '
        'rdDeletedLeaveBooking
        '
        Me.rdDeletedLeaveBooking.AutoSize = True
        Me.rdDeletedLeaveBooking.Location = New System.Drawing.Point(21, 95)
        Me.rdDeletedLeaveBooking.Name = StringResources2.StringTable.GetMessageText(566530)
        Me.rdDeletedLeaveBooking.Size = New System.Drawing.Size(366, 17)
        Me.rdDeletedLeaveBooking.TabIndex = 5
        Me.rdDeletedLeaveBooking.TabStop = True
        Me.rdDeletedLeaveBooking.Text = CStr(ResolveString(566576))
        Me.rdDeletedLeaveBooking.UseVisualStyleBackColor = True
        '
        'chkGroupConsecutiveDays
        '
        Me.chkGroupConsecutiveDays.AutoSize = True
        Me.chkGroupConsecutiveDays.Location = New System.Drawing.Point(21, 160)
        Me.chkGroupConsecutiveDays.Name = CStr(ResolveString(566720))
        Me.chkGroupConsecutiveDays.Size = New System.Drawing.Size(144, 17)
        Me.chkGroupConsecutiveDays.TabIndex = 4
        Me.chkGroupConsecutiveDays.Text = StringResources2.StringTable.GetMessageText(566770)
        Me.chkGroupConsecutiveDays.UseVisualStyleBackColor = True
        '
        'chkShowShifts
        '
        Me.chkShowShifts.AutoSize = True
        Me.chkShowShifts.Location = New System.Drawing.Point(21, 135)
        Me.chkShowShifts.Name = CStr(ResolveString(563382))
        Me.chkShowShifts.Size = New System.Drawing.Size(82, 17)
        Me.chkShowShifts.TabIndex = 3
        Me.chkShowShifts.Text = StringResources2.StringTable.GetMessageText(563412)
        Me.chkShowShifts.UseVisualStyleBackColor = True
        '
        'rdPaidSplits
        '
        Me.rdPaidSplits.AutoSize = True
        Me.rdPaidSplits.Location = New System.Drawing.Point(21, 70)
        Me.rdPaidSplits.Name = CStr(ResolveString(553226))
        Me.rdPaidSplits.Size = New System.Drawing.Size(131, 17)
        Me.rdPaidSplits.TabIndex = 2
        Me.rdPaidSplits.TabStop = True
        Me.rdPaidSplits.Text = StringResources2.StringTable.GetMessageText(563438)
        Me.rdPaidSplits.UseVisualStyleBackColor = True
        '
        'rdRoster
        '
        Me.rdRoster.AutoSize = True
        Me.rdRoster.Location = New System.Drawing.Point(21, 45)
        Me.rdRoster.Name = CStr(ResolveString(553254))
        Me.rdRoster.Size = New System.Drawing.Size(105, 17)
        Me.rdRoster.TabIndex = 1
        Me.rdRoster.TabStop = True
        Me.rdRoster.Text = CStr(ResolveString(563482))
        Me.rdRoster.UseVisualStyleBackColor = True
        '
        'rdBookedLeave
        '
        Me.rdBookedLeave.AutoSize = True
        Me.rdBookedLeave.Location = New System.Drawing.Point(21, 20)
        Me.rdBookedLeave.Name = StringResources2.StringTable.GetMessageText(563518)
        Me.rdBookedLeave.Size = New System.Drawing.Size(95, 17)
        Me.rdBookedLeave.TabIndex = 0
        Me.rdBookedLeave.TabStop = True
        Me.rdBookedLeave.Text = CStr(ResolveString(495292))
        Me.rdBookedLeave.UseVisualStyleBackColor = True
        '
        'frmRGLeaveReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(872, 495)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = CStr(ResolveString(566818))
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpFilters.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace

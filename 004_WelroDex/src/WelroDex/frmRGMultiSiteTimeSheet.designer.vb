Namespace WelroDex
Partial Class frmRGMultiSiteTimeSheet
    Inherits frmRGBaseReport

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tpFilters = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkshowPayGroup = New System.Windows.Forms.CheckBox()
        Me.chkUseSitetimeSheet = New System.Windows.Forms.CheckBox()
        Me.chkShowPayrollCode = New System.Windows.Forms.CheckBox()
        Me.chkIncludePayrollStaff = New System.Windows.Forms.CheckBox()
        Me.chkNonPayrollStaff = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        Me.tpTSDisplay = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkIncludeIncompleteTS = New System.Windows.Forms.CheckBox()
        Me.chkShowClockTimes = New System.Windows.Forms.CheckBox()
        Me.chkShowRosterShifts = New System.Windows.Forms.CheckBox()
        Me.chkUseConfirmedDays = New System.Windows.Forms.CheckBox()
        Me.chkShowallcolumns = New System.Windows.Forms.CheckBox()
        Me.chkMostRecentOnly = New System.Windows.Forms.CheckBox()
        Me.chkShowPaidValues = New System.Windows.Forms.CheckBox()
        Me.chkIncDept = New System.Windows.Forms.CheckBox()
        Me.chkPrintTSNotes = New System.Windows.Forms.CheckBox()
        Me.chkPrintShifts = New System.Windows.Forms.CheckBox()
        Me.chkRemoveBlankColumns = New System.Windows.Forms.CheckBox()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpFilters.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tpTSDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpFilters)
        Me.C1TabControl.Controls.Add(Me.tpTSDisplay)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(847, 319)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpTSDisplay, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpFilters, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(847, 295)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(847, 50)
        '
        'tpFilters
        '
        Me.tpFilters.Controls.Add(Me.chkshowPayGroup)
        Me.tpFilters.Controls.Add(Me.chkUseSitetimeSheet)
        Me.tpFilters.Controls.Add(Me.chkShowPayrollCode)
        Me.tpFilters.Controls.Add(Me.chkIncludePayrollStaff)
        Me.tpFilters.Controls.Add(Me.chkNonPayrollStaff)
        Me.tpFilters.Controls.Add(Me.GroupBox1)
        Me.tpFilters.Location = New System.Drawing.Point(0, 24)
        Me.tpFilters.Name = CStr(GetIndexedValue(553134))
        Me.tpFilters.Size = New System.Drawing.Size(847, 295)
        Me.tpFilters.TabIndex = 2
        Me.tpFilters.Text = CStr(GetIndexedValue(548092))
        '
        'chkshowPayGroup
        '
        Me.chkshowPayGroup.AutoSize = True
        Me.chkshowPayGroup.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkshowPayGroup.Location = New System.Drawing.Point(200, 33)
        Me.chkshowPayGroup.Name = CStr(GetIndexedValue(570202))
        Me.chkshowPayGroup.Size = New System.Drawing.Size(101, 17)
        Me.chkshowPayGroup.TabIndex = 15
        Me.chkshowPayGroup.Text = StringTable.StringTable.GetMessageText(565556)
        Me.chkshowPayGroup.UseVisualStyleBackColor = True
        '
        'chkUseSitetimeSheet
        '
        Me.chkUseSitetimeSheet.AutoSize = True
        Me.chkUseSitetimeSheet.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseSitetimeSheet.Location = New System.Drawing.Point(32, 138)
        Me.chkUseSitetimeSheet.Name = "chkUseSitetimeSheet"
        Me.chkUseSitetimeSheet.Size = New System.Drawing.Size(297, 17)
        Me.chkUseSitetimeSheet.TabIndex = 14
        Me.chkUseSitetimeSheet.Text = "Use Site Time Sheets (CSV file input)"
        Me.chkUseSitetimeSheet.UseVisualStyleBackColor = True
        '
        'chkShowPayrollCode
        '
        Me.chkShowPayrollCode.AutoSize = True
        Me.chkShowPayrollCode.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowPayrollCode.Location = New System.Drawing.Point(32, 33)
        Me.chkShowPayrollCode.Name = CStr(GetIndexedValue(565078))
        Me.chkShowPayrollCode.Size = New System.Drawing.Size(115, 17)
        Me.chkShowPayrollCode.TabIndex = 13
        Me.chkShowPayrollCode.Text = StringTable.StringTable.GetMessageText(565118)
        Me.chkShowPayrollCode.UseVisualStyleBackColor = True
        '
        'chkIncludePayrollStaff
        '
        Me.chkIncludePayrollStaff.AutoSize = True
        Me.chkIncludePayrollStaff.Checked = True
        Me.chkIncludePayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludePayrollStaff.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludePayrollStaff.Location = New System.Drawing.Point(32, 68)
        Me.chkIncludePayrollStaff.Name = "chkIncludePayrollStaff"
        Me.chkIncludePayrollStaff.Size = New System.Drawing.Size(110, 17)
        Me.chkIncludePayrollStaff.TabIndex = 8
        Me.chkIncludePayrollStaff.Text = CStr(GetIndexedValue(564104))
        Me.chkIncludePayrollStaff.UseVisualStyleBackColor = True
        '
        'chkNonPayrollStaff
        '
        Me.chkNonPayrollStaff.AutoSize = True
        Me.chkNonPayrollStaff.Checked = True
        Me.chkNonPayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNonPayrollStaff.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNonPayrollStaff.Location = New System.Drawing.Point(32, 103)
        Me.chkNonPayrollStaff.Name = "chkNonPayrollStaff"
        Me.chkNonPayrollStaff.Size = New System.Drawing.Size(133, 17)
        Me.chkNonPayrollStaff.TabIndex = 7
        Me.chkNonPayrollStaff.Text = StringTable.StringTable.GetMessageText(564144)
        Me.chkNonPayrollStaff.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox1.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(32, 187)
        Me.GroupBox1.Name = CStr(GetIndexedValue(36428))
        Me.GroupBox1.Size = New System.Drawing.Size(283, 100)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = CStr(GetIndexedValue(551072))
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = CStr(GetIndexedValue(551102))
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = CStr(GetIndexedValue(25480))
        Me.rdSurnameFirstName.UseVisualStyleBackColor = True
        '
        'rdFirstSurname
        '
        Me.rdFirstSurname.AutoSize = True
        Me.rdFirstSurname.Checked = True
        Me.rdFirstSurname.Location = New System.Drawing.Point(7, 20)
        Me.rdFirstSurname.Name = CStr(GetIndexedValue(551142))
        Me.rdFirstSurname.Size = New System.Drawing.Size(115, 17)
        Me.rdFirstSurname.TabIndex = 0
        Me.rdFirstSurname.TabStop = True
        Me.rdFirstSurname.Text = CStr(GetIndexedValue(25584))
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'tpTSDisplay
        '
        Me.tpTSDisplay.Controls.Add(Me.chkIncludeIncompleteTS)
        Me.tpTSDisplay.Controls.Add(Me.chkShowClockTimes)
        Me.tpTSDisplay.Controls.Add(Me.chkShowRosterShifts)
        Me.tpTSDisplay.Controls.Add(Me.chkUseConfirmedDays)
        Me.tpTSDisplay.Controls.Add(Me.chkShowallcolumns)
        Me.tpTSDisplay.Controls.Add(Me.chkMostRecentOnly)
        Me.tpTSDisplay.Controls.Add(Me.chkShowPaidValues)
        Me.tpTSDisplay.Controls.Add(Me.chkIncDept)
        Me.tpTSDisplay.Controls.Add(Me.chkPrintTSNotes)
        Me.tpTSDisplay.Controls.Add(Me.chkPrintShifts)
        Me.tpTSDisplay.Controls.Add(Me.chkRemoveBlankColumns)
        Me.tpTSDisplay.Location = New System.Drawing.Point(0, 24)
        Me.tpTSDisplay.Name = CStr(GetIndexedValue(570236))
        Me.tpTSDisplay.Size = New System.Drawing.Size(847, 295)
        Me.tpTSDisplay.TabIndex = 3
        Me.tpTSDisplay.Text = StringTable.StringTable.GetMessageText(570262)
        '
        'chkIncludeIncompleteTS
        '
        Me.chkIncludeIncompleteTS.AutoSize = True
        Me.chkIncludeIncompleteTS.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludeIncompleteTS.Location = New System.Drawing.Point(270, 280)
        Me.chkIncludeIncompleteTS.Name = "chkIncludeIncompleteTS"
        Me.chkIncludeIncompleteTS.Size = New System.Drawing.Size(214, 21)
        Me.chkIncludeIncompleteTS.TabIndex = 31
        Me.chkIncludeIncompleteTS.Text = StringTable.StringTable.GetMessageText(565720)
        Me.chkIncludeIncompleteTS.UseVisualStyleBackColor = True
        '
        'chkShowClockTimes
        '
        Me.chkShowClockTimes.AutoSize = True
        Me.chkShowClockTimes.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowClockTimes.Location = New System.Drawing.Point(476, 240)
        Me.chkShowClockTimes.Name = "chkShowClockTimes"
        Me.chkShowClockTimes.Size = New System.Drawing.Size(136, 21)
        Me.chkShowClockTimes.TabIndex = 26
        Me.chkShowClockTimes.Text = StringTable.StringTable.GetMessageText(570362)
        Me.chkShowClockTimes.UseVisualStyleBackColor = True
        Me.chkShowClockTimes.Visible = False
        '
        'chkShowRosterShifts
        '
        Me.chkShowRosterShifts.AutoSize = True
        Me.chkShowRosterShifts.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowRosterShifts.Location = New System.Drawing.Point(270, 240)
        Me.chkShowRosterShifts.Name = StringTable.StringTable.GetMessageText(570398)
        Me.chkShowRosterShifts.Size = New System.Drawing.Size(144, 21)
        Me.chkShowRosterShifts.TabIndex = 25
        Me.chkShowRosterShifts.Text = CStr(GetIndexedValue(570440))
        Me.chkShowRosterShifts.UseVisualStyleBackColor = True
        Me.chkShowRosterShifts.Visible = False
        '
        'chkUseConfirmedDays
        '
        Me.chkUseConfirmedDays.AutoSize = True
        Me.chkUseConfirmedDays.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseConfirmedDays.Location = New System.Drawing.Point(45, 115)
        Me.chkUseConfirmedDays.Name = CStr(GetIndexedValue(570480))
        Me.chkUseConfirmedDays.Size = New System.Drawing.Size(290, 21)
        Me.chkUseConfirmedDays.TabIndex = 24
        Me.chkUseConfirmedDays.Text = CStr(GetIndexedValue(570522))
        Me.chkUseConfirmedDays.UseVisualStyleBackColor = True
        Me.chkUseConfirmedDays.Visible = False
        '
        'chkShowallcolumns
        '
        Me.chkShowallcolumns.AutoSize = True
        Me.chkShowallcolumns.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowallcolumns.Location = New System.Drawing.Point(299, 35)
        Me.chkShowallcolumns.Name = "chkShowallcolumns"
        Me.chkShowallcolumns.Size = New System.Drawing.Size(212, 21)
        Me.chkShowallcolumns.TabIndex = 23
        Me.chkShowallcolumns.Text = "Show all columns"
        Me.chkShowallcolumns.UseVisualStyleBackColor = True
        '
        'chkMostRecentOnly
        '
        Me.chkMostRecentOnly.AutoSize = True
        Me.chkMostRecentOnly.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMostRecentOnly.Location = New System.Drawing.Point(47, 75)
        Me.chkMostRecentOnly.Name = "chkMostRecentOnly"
        Me.chkMostRecentOnly.Size = New System.Drawing.Size(493, 21)
        Me.chkMostRecentOnly.TabIndex = 22
        Me.chkMostRecentOnly.Text = "Use latest timesheet"
        Me.chkMostRecentOnly.UseVisualStyleBackColor = True
        '
        'chkShowPaidValues
        '
        Me.chkShowPaidValues.AutoSize = True
        Me.chkShowPaidValues.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowPaidValues.Location = New System.Drawing.Point(47, 281)
        Me.chkShowPaidValues.Name = "chkShowPaidValues"
        Me.chkShowPaidValues.Size = New System.Drawing.Size(151, 21)
        Me.chkShowPaidValues.TabIndex = 20
        Me.chkShowPaidValues.Text = "Show Column for Paid Values"
        Me.chkShowPaidValues.UseVisualStyleBackColor = True
        '
        'chkIncDept
        '
        Me.chkIncDept.AutoSize = True
        Me.chkIncDept.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncDept.Location = New System.Drawing.Point(45, 155)
        Me.chkIncDept.Name = CStr(GetIndexedValue(570894))
        Me.chkIncDept.Size = New System.Drawing.Size(230, 21)
        Me.chkIncDept.TabIndex = 19
        Me.chkIncDept.Text = CStr(GetIndexedValue(570918))
        Me.chkIncDept.UseVisualStyleBackColor = True
        '
        'chkPrintTSNotes
        '
        Me.chkPrintTSNotes.AutoSize = True
        Me.chkPrintTSNotes.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPrintTSNotes.Location = New System.Drawing.Point(47, 199)
        Me.chkPrintTSNotes.Name = "chkPrintTSNotes"
        Me.chkPrintTSNotes.Size = New System.Drawing.Size(165, 21)
        Me.chkPrintTSNotes.TabIndex = 17
        Me.chkPrintTSNotes.Text = "Print TS Notes"
        Me.chkPrintTSNotes.UseVisualStyleBackColor = True
        '
        'chkPrintShifts
        '
        Me.chkPrintShifts.AutoSize = True
        Me.chkPrintShifts.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPrintShifts.Location = New System.Drawing.Point(47, 240)
        Me.chkPrintShifts.Name = "chkPrintShifts"
        Me.chkPrintShifts.Size = New System.Drawing.Size(174, 21)
        Me.chkPrintShifts.TabIndex = 18
        Me.chkPrintShifts.Text = "Include shift times"
        Me.chkPrintShifts.UseVisualStyleBackColor = True
        Me.chkPrintShifts.Visible = False
        '
        'chkRemoveBlankColumns
        '
        Me.chkRemoveBlankColumns.AutoSize = True
        Me.chkRemoveBlankColumns.Checked = True
        Me.chkRemoveBlankColumns.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemoveBlankColumns.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRemoveBlankColumns.Location = New System.Drawing.Point(47, 35)
        Me.chkRemoveBlankColumns.Name = "chkRemoveBlankColumns"
        Me.chkRemoveBlankColumns.Size = New System.Drawing.Size(153, 21)
        Me.chkRemoveBlankColumns.TabIndex = 16
        Me.chkRemoveBlankColumns.Text = "Remove blank columns (renumber)"
        Me.chkRemoveBlankColumns.UseVisualStyleBackColor = True
        '
        'frmRGMultiSiteTimeSheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(847, 521)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = CStr(GetIndexedValue(571136))
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpFilters.ResumeLayout(False)
        Me.tpFilters.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tpTSDisplay.ResumeLayout(False)
        Me.tpTSDisplay.PerformLayout()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents tpFilters As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkshowPayGroup As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseSitetimeSheet As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPayrollCode As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludePayrollStaff As System.Windows.Forms.CheckBox
    Friend WithEvents chkNonPayrollStaff As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents tpTSDisplay As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkIncludeIncompleteTS As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowClockTimes As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowRosterShifts As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseConfirmedDays As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowallcolumns As System.Windows.Forms.CheckBox
    Friend WithEvents chkMostRecentOnly As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPaidValues As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncDept As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintTSNotes As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrintShifts As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveBlankColumns As System.Windows.Forms.CheckBox

End Class
End Namespace

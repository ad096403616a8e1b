Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGJobCosting
    Inherits frmRGBaseReport

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tpPreferences = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkUseRoster = New System.Windows.Forms.CheckBox()
        Me.chkRemoveBlankColumns = New System.Windows.Forms.CheckBox()
        Me.chkShowPayrollCode = New System.Windows.Forms.CheckBox()
        Me.chkUseSitetimeSheet = New System.Windows.Forms.CheckBox()
        Me.chkBackfillFromRoster = New System.Windows.Forms.CheckBox()
        Me.chkShowPaidValues = New System.Windows.Forms.CheckBox()
        Me.chkShowPayGroup = New System.Windows.Forms.CheckBox()
        Me.chkShowAllHours = New System.Windows.Forms.CheckBox()
        Me.chkIncludeIncompleteTS = New System.Windows.Forms.CheckBox()
        Me.chkShowShifts = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkRole = New System.Windows.Forms.CheckBox()
        Me.chkDept = New System.Windows.Forms.CheckBox()
        Me.chkShowJobNumber = New System.Windows.Forms.CheckBox()
        Me.chkIncludePayrollStaff = New System.Windows.Forms.CheckBox()
        Me.chkNonPayrollStaff = New System.Windows.Forms.CheckBox()
        Me.chknonterminated = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        Me.chkShowTerminated = New System.Windows.Forms.CheckBox()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpPreferences.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpPreferences)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(864, 336)
        Me.C1TabControl.VisualStyle = CType(0, C1.Win.C1Command.VisualStyle)
        Me.C1TabControl.VisualStyleBase = CType(3, C1.Win.C1Command.VisualStyle)
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpPreferences, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(864, 312)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(864, 50)
        '
        'tpPreferences
        '
        Me.tpPreferences.Controls.Add(Me.chkUseRoster)
        Me.tpPreferences.Controls.Add(Me.chkRemoveBlankColumns)
        Me.tpPreferences.Controls.Add(Me.chkShowPayrollCode)
        Me.tpPreferences.Controls.Add(Me.chkUseSitetimeSheet)
        Me.tpPreferences.Controls.Add(Me.chkBackfillFromRoster)
        Me.tpPreferences.Controls.Add(Me.chkShowPaidValues)
        Me.tpPreferences.Controls.Add(Me.chkShowPayGroup)
        Me.tpPreferences.Controls.Add(Me.chkShowAllHours)
        Me.tpPreferences.Controls.Add(Me.chkIncludeIncompleteTS)
        Me.tpPreferences.Controls.Add(Me.chkShowShifts)
        Me.tpPreferences.Controls.Add(Me.GroupBox2)
        Me.tpPreferences.Controls.Add(Me.chkShowJobNumber)
        Me.tpPreferences.Controls.Add(Me.chkIncludePayrollStaff)
        Me.tpPreferences.Controls.Add(Me.chkNonPayrollStaff)
        Me.tpPreferences.Controls.Add(Me.chknonterminated)
        Me.tpPreferences.Controls.Add(Me.GroupBox1)
        Me.tpPreferences.Controls.Add(Me.chkShowTerminated)
        Me.tpPreferences.Location = New System.Drawing.Point(0, 24)
        Me.tpPreferences.Name = "tpPreferences"
        Me.tpPreferences.Size = New System.Drawing.Size(864, 312)
        Me.tpPreferences.TabIndex = 2
        Me.tpPreferences.Text = "Preferences"
        '
        'chkUseRoster
        '
        Me.chkUseRoster.AutoSize = True
        Me.chkUseRoster.Location = New System.Drawing.Point(32, 88)
        Me.chkUseRoster.Name = "chkUseRoster"
        Me.chkUseRoster.Size = New System.Drawing.Size(105, 17)
        Me.chkUseRoster.TabIndex = 27
        Me.chkUseRoster.Text = "Use Roster"
        Me.chkUseRoster.UseVisualStyleBackColor = True
        '
        'chkRemoveBlankColumns
        '
        Me.chkRemoveBlankColumns.AutoSize = True
        Me.chkRemoveBlankColumns.Checked = True
        Me.chkRemoveBlankColumns.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemoveBlankColumns.Location = New System.Drawing.Point(489, 19)
        Me.chkRemoveBlankColumns.Name = "chkRemoveBlankColumns"
        Me.chkRemoveBlankColumns.Size = New System.Drawing.Size(121, 17)
        Me.chkRemoveBlankColumns.TabIndex = 26
        Me.chkRemoveBlankColumns.Text = "Hide Blank columns"
        Me.chkRemoveBlankColumns.UseVisualStyleBackColor = True
        '
        'chkShowPayrollCode
        '
        Me.chkShowPayrollCode.AutoSize = True
        Me.chkShowPayrollCode.Location = New System.Drawing.Point(307, 134)
        Me.chkShowPayrollCode.Name = "chkShowPayrollCode"
        Me.chkShowPayrollCode.Size = New System.Drawing.Size(115, 17)
        Me.chkShowPayrollCode.TabIndex = 24
        Me.chkShowPayrollCode.Text = "Show Payroll Code"
        Me.chkShowPayrollCode.UseVisualStyleBackColor = True
        '
        'chkUseSitetimeSheet
        '
        Me.chkUseSitetimeSheet.AutoSize = True
        Me.chkUseSitetimeSheet.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseSitetimeSheet.Location = New System.Drawing.Point(33, 42)
        Me.chkUseSitetimeSheet.Name = "chkUseSitetimeSheet"
        Me.chkUseSitetimeSheet.Size = New System.Drawing.Size(297, 17)
        Me.chkUseSitetimeSheet.TabIndex = 23
        Me.chkUseSitetimeSheet.Text = "Use Timesheet"
        Me.chkUseSitetimeSheet.UseVisualStyleBackColor = True
        '
        'chkBackfillFromRoster
        '
        Me.chkBackfillFromRoster.AutoSize = True
        Me.chkBackfillFromRoster.Enabled = False
        Me.chkBackfillFromRoster.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBackfillFromRoster.Location = New System.Drawing.Point(53, 134)
        Me.chkBackfillFromRoster.Name = "chkBackfillFromRoster"
        Me.chkBackfillFromRoster.Size = New System.Drawing.Size(199, 17)
        Me.chkBackfillFromRoster.TabIndex = 22
        Me.chkBackfillFromRoster.Text = "Backfill Timesheet with Roster"
        Me.chkBackfillFromRoster.UseVisualStyleBackColor = True
        '
        'chkShowPaidValues
        '
        Me.chkShowPaidValues.AutoSize = True
        Me.chkShowPaidValues.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowPaidValues.Location = New System.Drawing.Point(32, 157)
        Me.chkShowPaidValues.Name = "chkShowPaidValues"
        Me.chkShowPaidValues.Size = New System.Drawing.Size(120, 17)
        Me.chkShowPaidValues.TabIndex = 21
        Me.chkShowPaidValues.Text = "Show Total Paid Hours"
        Me.chkShowPaidValues.UseVisualStyleBackColor = True
        '
        'chkShowPayGroup
        '
        Me.chkShowPayGroup.AutoSize = True
        Me.chkShowPayGroup.Location = New System.Drawing.Point(307, 111)
        Me.chkShowPayGroup.Name = "chkShowPayGroup"
        Me.chkShowPayGroup.Size = New System.Drawing.Size(101, 17)
        Me.chkShowPayGroup.TabIndex = 15
        Me.chkShowPayGroup.Text = "Show Paygroup"
        Me.chkShowPayGroup.UseVisualStyleBackColor = True
        '
        'chkShowAllHours
        '
        Me.chkShowAllHours.AutoSize = True
        Me.chkShowAllHours.Location = New System.Drawing.Point(306, 157)
        Me.chkShowAllHours.Name = "chkShowAllHours"
        Me.chkShowAllHours.Size = New System.Drawing.Size(145, 17)
        Me.chkShowAllHours.TabIndex = 14
        Me.chkShowAllHours.Text = "Show all Hours"
        Me.chkShowAllHours.UseVisualStyleBackColor = True
        Me.chkShowAllHours.Visible = False
        '
        'chkIncludeIncompleteTS
        '
        Me.chkIncludeIncompleteTS.AutoSize = True
        Me.chkIncludeIncompleteTS.Location = New System.Drawing.Point(33, 111)
        Me.chkIncludeIncompleteTS.Name = "chkIncludeIncompleteTS"
        Me.chkIncludeIncompleteTS.Size = New System.Drawing.Size(168, 17)
        Me.chkIncludeIncompleteTS.TabIndex = 13
        Me.chkIncludeIncompleteTS.Text = "Include Incomplete Timesheets"
        Me.chkIncludeIncompleteTS.UseVisualStyleBackColor = True
        '
        'chkShowShifts
        '
        Me.chkShowShifts.AutoSize = True
        Me.chkShowShifts.Location = New System.Drawing.Point(307, 88)
        Me.chkShowShifts.Name = "chkShowShifts"
        Me.chkShowShifts.Size = New System.Drawing.Size(134, 17)
        Me.chkShowShifts.TabIndex = 12
        Me.chkShowShifts.Text = "Show Detailed Shifts"
        Me.chkShowShifts.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkRole)
        Me.GroupBox2.Controls.Add(Me.chkDept)
        Me.GroupBox2.Location = New System.Drawing.Point(33, 213)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(219, 82)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Show Options"
        '
        'chkRole
        '
        Me.chkRole.AutoSize = True
        Me.chkRole.Location = New System.Drawing.Point(20, 46)
        Me.chkRole.Name = "chkRole"
        Me.chkRole.Size = New System.Drawing.Size(48, 17)
        Me.chkRole.TabIndex = 13
        Me.chkRole.Text = "Role"
        Me.chkRole.UseVisualStyleBackColor = True
        '
        'chkDept
        '
        Me.chkDept.AutoSize = True
        Me.chkDept.Checked = True
        Me.chkDept.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDept.Location = New System.Drawing.Point(20, 21)
        Me.chkDept.Name = "chkDept"
        Me.chkDept.Size = New System.Drawing.Size(81, 17)
        Me.chkDept.TabIndex = 12
        Me.chkDept.Text = "Department"
        Me.chkDept.UseVisualStyleBackColor = True
        '
        'chkShowJobNumber
        '
        Me.chkShowJobNumber.AutoSize = True
        Me.chkShowJobNumber.Checked = True
        Me.chkShowJobNumber.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowJobNumber.Location = New System.Drawing.Point(33, 190)
        Me.chkShowJobNumber.Name = "chkShowJobNumber"
        Me.chkShowJobNumber.Size = New System.Drawing.Size(101, 17)
        Me.chkShowJobNumber.TabIndex = 11
        Me.chkShowJobNumber.Text = "Show Job Number"
        Me.chkShowJobNumber.UseVisualStyleBackColor = True
        '
        'chkIncludePayrollStaff
        '
        Me.chkIncludePayrollStaff.AutoSize = True
        Me.chkIncludePayrollStaff.Checked = True
        Me.chkIncludePayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludePayrollStaff.Location = New System.Drawing.Point(33, 65)
        Me.chkIncludePayrollStaff.Name = "chkIncludePayrollStaff"
        Me.chkIncludePayrollStaff.Size = New System.Drawing.Size(110, 17)
        Me.chkIncludePayrollStaff.TabIndex = 10
        Me.chkIncludePayrollStaff.Text = "Include Payroll Staff"
        Me.chkIncludePayrollStaff.UseVisualStyleBackColor = True
        '
        'chkNonPayrollStaff
        '
        Me.chkNonPayrollStaff.AutoSize = True
        Me.chkNonPayrollStaff.Checked = True
        Me.chkNonPayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNonPayrollStaff.Location = New System.Drawing.Point(308, 65)
        Me.chkNonPayrollStaff.Name = "chkNonPayrollStaff"
        Me.chkNonPayrollStaff.Size = New System.Drawing.Size(133, 17)
        Me.chkNonPayrollStaff.TabIndex = 9
        Me.chkNonPayrollStaff.Text = "Include Non-Payroll Staff"
        Me.chkNonPayrollStaff.UseVisualStyleBackColor = True
        '
        'chknonterminated
        '
        Me.chknonterminated.AutoSize = True
        Me.chknonterminated.Checked = True
        Me.chknonterminated.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chknonterminated.Location = New System.Drawing.Point(33, 19)
        Me.chknonterminated.Name = "chknonterminated"
        Me.chknonterminated.Size = New System.Drawing.Size(135, 17)
        Me.chknonterminated.TabIndex = 8
        Me.chknonterminated.Text = "nonterminated"
        Me.chknonterminated.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox1.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox1.Location = New System.Drawing.Point(307, 213)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 82)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Staff Name Display"
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = "Surname, Firstname"
        Me.rdSurnameFirstName.UseVisualStyleBackColor = True
        '
        'rdFirstSurname
        '
        Me.rdFirstSurname.AutoSize = True
        Me.rdFirstSurname.Checked = True
        Me.rdFirstSurname.Location = New System.Drawing.Point(7, 20)
        Me.rdFirstSurname.Name = "rdFirstSurname"
        Me.rdFirstSurname.Size = New System.Drawing.Size(115, 17)
        Me.rdFirstSurname.TabIndex = 0
        Me.rdFirstSurname.TabStop = True
        Me.rdFirstSurname.Text = "Firstname, Surname"
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'chkShowTerminated
        '
        Me.chkShowTerminated.AutoSize = True
        Me.chkShowTerminated.Location = New System.Drawing.Point(307, 19)
        Me.chkShowTerminated.Name = "chkShowTerminated"
        Me.chkShowTerminated.Size = New System.Drawing.Size(132, 17)
        Me.chkShowTerminated.TabIndex = 6
        Me.chkShowTerminated.Text = "Include Terminated Staff"
        Me.chkShowTerminated.UseVisualStyleBackColor = True
        '
        'frmRGJobCosting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(864, 538)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmRGJobCosting"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpPreferences.ResumeLayout(False)
        Me.tpPreferences.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tpPreferences As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkIncludePayrollStaff As System.Windows.Forms.CheckBox
    Friend WithEvents chkNonPayrollStaff As System.Windows.Forms.CheckBox
    Friend WithEvents chknonterminated As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowTerminated As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowJobNumber As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowShifts As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeIncompleteTS As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowAllHours As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPayGroup As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPaidValues As System.Windows.Forms.CheckBox
    Friend WithEvents chkBackfillFromRoster As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseSitetimeSheet As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPayrollCode As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveBlankColumns As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseRoster As System.Windows.Forms.CheckBox
    Friend WithEvents chkRole As System.Windows.Forms.CheckBox
    Friend WithEvents chkDept As System.Windows.Forms.CheckBox
End Class
End Namespace

Namespace WelroDex
Partial Class frmRGStaffList
    Inherits frmRGBaseReport

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tpSelection = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkShowPayrollcode = New System.Windows.Forms.CheckBox()
        Me.chkPWDOnly = New System.Windows.Forms.CheckBox()
        Me.chkRestrictToMainSite = New System.Windows.Forms.CheckBox()
        Me.chkIncludePayrollStaff = New System.Windows.Forms.CheckBox()
        Me.chkNonPayrollStaff = New System.Windows.Forms.CheckBox()
        Me.chknonterminated = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        Me.chkShowBaseRate = New System.Windows.Forms.CheckBox()
        Me.chkShowTerminated = New System.Windows.Forms.CheckBox()
        Me.tpdatefilters = New C1.Win.C1Command.C1DockingTabPage()
        Me.lblQualExp = New System.Windows.Forms.Label()
        Me._chkQualExpDate = New uctGroupCheck()
        Me.dtExpEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtExpStart = New System.Windows.Forms.DateTimePicker()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me._chktermdate = New uctGroupCheck()
        Me.dtptermdateend = New System.Windows.Forms.DateTimePicker()
        Me.dtptermdatestart = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me._chkStartdate = New uctGroupCheck()
        Me.dtpstartdateend = New System.Windows.Forms.DateTimePicker()
        Me.dtpstartdatestart = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DobGroupCheck = New uctGroupCheck()
        Me.dtpdobend = New System.Windows.Forms.DateTimePicker()
        Me.dtpdobstart = New System.Windows.Forms.DateTimePicker()
        Me.lblenddate = New System.Windows.Forms.Label()
        Me.lblstartdate = New System.Windows.Forms.Label()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpSelection.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tpdatefilters.SuspendLayout()
        Me._chkQualExpDate.SuspendLayout()
        Me._chktermdate.SuspendLayout()
        Me._chkStartdate.SuspendLayout()
        Me.DobGroupCheck.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpSelection)
        Me.C1TabControl.Controls.Add(Me.tpdatefilters)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Margin = New System.Windows.Forms.Padding(3)
        Me.C1TabControl.Size = New System.Drawing.Size(867, 374)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpdatefilters, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpSelection, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(867, 350)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(867, 50)
        '
        'tpSelection
        '
        Me.tpSelection.Controls.Add(Me.chkShowPayrollcode)
        Me.tpSelection.Controls.Add(Me.chkPWDOnly)
        Me.tpSelection.Controls.Add(Me.chkRestrictToMainSite)
        Me.tpSelection.Controls.Add(Me.chkIncludePayrollStaff)
        Me.tpSelection.Controls.Add(Me.chkNonPayrollStaff)
        Me.tpSelection.Controls.Add(Me.chknonterminated)
        Me.tpSelection.Controls.Add(Me.GroupBox1)
        Me.tpSelection.Controls.Add(Me.chkShowBaseRate)
        Me.tpSelection.Controls.Add(Me.chkShowTerminated)
        Me.tpSelection.Location = New System.Drawing.Point(0, 24)
        Me.tpSelection.Name = "tpSelection"
        Me.tpSelection.Size = New System.Drawing.Size(867, 350)
        Me.tpSelection.TabIndex = 2
        Me.tpSelection.Text = "Selection"
        '
        'chkShowPayrollcode
        '
        Me.chkShowPayrollcode.AutoSize = True
        Me.chkShowPayrollcode.BackColor = System.Drawing.Color.Transparent
        Me.chkShowPayrollcode.Location = New System.Drawing.Point(451, 41)
        Me.chkShowPayrollcode.Name = "chkShowPayrollcode"
        Me.chkShowPayrollcode.Size = New System.Drawing.Size(115, 17)
        Me.chkShowPayrollcode.TabIndex = 8
        Me.chkShowPayrollcode.Text = "Show Payroll Code"
        Me.chkShowPayrollcode.UseVisualStyleBackColor = False
        '
        'chkPWDOnly
        '
        Me.chkPWDOnly.AutoSize = True
        Me.chkPWDOnly.BackColor = System.Drawing.Color.Transparent
        Me.chkPWDOnly.Location = New System.Drawing.Point(23, 117)
        Me.chkPWDOnly.Name = "chkPWDOnly"
        Me.chkPWDOnly.Size = New System.Drawing.Size(221, 17)
        Me.chkPWDOnly.TabIndex = 7
        Me.chkPWDOnly.Text = "Only Show people with PWD Awards"
        Me.chkPWDOnly.UseVisualStyleBackColor = False
        '
        'chkRestrictToMainSite
        '
        Me.chkRestrictToMainSite.AutoSize = True
        Me.chkRestrictToMainSite.BackColor = System.Drawing.Color.Transparent
        Me.chkRestrictToMainSite.Checked = True
        Me.chkRestrictToMainSite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRestrictToMainSite.Location = New System.Drawing.Point(23, 156)
        Me.chkRestrictToMainSite.Name = "chkRestrictToMainSite"
        Me.chkRestrictToMainSite.Size = New System.Drawing.Size(204, 17)
        Me.chkRestrictToMainSite.TabIndex = 6
        Me.chkRestrictToMainSite.Text = "Restrict current roster site to main site"
        Me.chkRestrictToMainSite.UseVisualStyleBackColor = False
        '
        'chkIncludePayrollStaff
        '
        Me.chkIncludePayrollStaff.AutoSize = True
        Me.chkIncludePayrollStaff.BackColor = System.Drawing.Color.Transparent
        Me.chkIncludePayrollStaff.Checked = True
        Me.chkIncludePayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludePayrollStaff.Location = New System.Drawing.Point(23, 75)
        Me.chkIncludePayrollStaff.Name = "chkIncludePayrollStaff"
        Me.chkIncludePayrollStaff.Size = New System.Drawing.Size(110, 17)
        Me.chkIncludePayrollStaff.TabIndex = 5
        Me.chkIncludePayrollStaff.Text = "Include Payroll Staff"
        Me.chkIncludePayrollStaff.UseVisualStyleBackColor = False
        '
        'chkNonPayrollStaff
        '
        Me.chkNonPayrollStaff.AutoSize = True
        Me.chkNonPayrollStaff.BackColor = System.Drawing.Color.Transparent
        Me.chkNonPayrollStaff.Checked = True
        Me.chkNonPayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNonPayrollStaff.Location = New System.Drawing.Point(258, 75)
        Me.chkNonPayrollStaff.Name = "chkNonPayrollStaff"
        Me.chkNonPayrollStaff.Size = New System.Drawing.Size(133, 17)
        Me.chkNonPayrollStaff.TabIndex = 4
        Me.chkNonPayrollStaff.Text = "Include Non Payroll"
        Me.chkNonPayrollStaff.UseVisualStyleBackColor = False
        '
        'chknonterminated
        '
        Me.chknonterminated.AutoSize = True
        Me.chknonterminated.BackColor = System.Drawing.Color.Transparent
        Me.chknonterminated.Checked = True
        Me.chknonterminated.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chknonterminated.Location = New System.Drawing.Point(23, 41)
        Me.chknonterminated.Name = "chknonterminated"
        Me.chknonterminated.Size = New System.Drawing.Size(159, 17)
        Me.chknonterminated.TabIndex = 3
        Me.chknonterminated.Text = "Include Non Terminated"
        Me.chknonterminated.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox1.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 241)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 78)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Name Format"
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = "Surname, First Name"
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
        Me.rdFirstSurname.Text = "First Name Surname"
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'chkShowBaseRate
        '
        Me.chkShowBaseRate.AutoSize = True
        Me.chkShowBaseRate.BackColor = System.Drawing.Color.Transparent
        Me.chkShowBaseRate.Location = New System.Drawing.Point(23, 198)
        Me.chkShowBaseRate.Name = "chkShowBaseRate"
        Me.chkShowBaseRate.Size = New System.Drawing.Size(106, 17)
        Me.chkShowBaseRate.TabIndex = 1
        Me.chkShowBaseRate.Text = "Show Base Rate"
        Me.chkShowBaseRate.UseVisualStyleBackColor = False
        '
        'chkShowTerminated
        '
        Me.chkShowTerminated.AutoSize = True
        Me.chkShowTerminated.BackColor = System.Drawing.Color.Transparent
        Me.chkShowTerminated.Location = New System.Drawing.Point(258, 41)
        Me.chkShowTerminated.Name = "chkShowTerminated"
        Me.chkShowTerminated.Size = New System.Drawing.Size(132, 17)
        Me.chkShowTerminated.TabIndex = 0
        Me.chkShowTerminated.Text = "Show Terminated"
        Me.chkShowTerminated.UseVisualStyleBackColor = False
        '
        'tpdatefilters
        '
        Me.tpdatefilters.Controls.Add(Me.lblQualExp)
        Me.tpdatefilters.Controls.Add(Me._chkQualExpDate)
        Me.tpdatefilters.Controls.Add(Me.Label9)
        Me.tpdatefilters.Controls.Add(Me.Label8)
        Me.tpdatefilters.Controls.Add(Me.Label7)
        Me.tpdatefilters.Controls.Add(Me._chktermdate)
        Me.tpdatefilters.Controls.Add(Me._chkStartdate)
        Me.tpdatefilters.Controls.Add(Me.DobGroupCheck)
        Me.tpdatefilters.Location = New System.Drawing.Point(0, 24)
        Me.tpdatefilters.Name = "tpdatefilters"
        Me.tpdatefilters.Size = New System.Drawing.Size(867, 350)
        Me.tpdatefilters.TabIndex = 3
        Me.tpdatefilters.Text = "Advanced Selection"
        '
        'lblQualExp
        '
        Me.lblQualExp.BackColor = System.Drawing.Color.Transparent
        Me.lblQualExp.Location = New System.Drawing.Point(16, 462)
        Me.lblQualExp.MinimumSize = New System.Drawing.Size(0, 105)
        Me.lblQualExp.Name = "lblQualExp"
        Me.lblQualExp.Size = New System.Drawing.Size(218, 105)
        Me.lblQualExp.TabIndex = 11
        Me.lblQualExp.Text = "Filter by qualification expiry date"
        '
        '_chkQualExpDate
        '
        Me._chkQualExpDate.BackColor = System.Drawing.Color.Transparent
        Me._chkQualExpDate.Controls.Add(Me.dtExpEnd)
        Me._chkQualExpDate.Controls.Add(Me.dtExpStart)
        Me._chkQualExpDate.Controls.Add(Me.Label11)
        Me._chkQualExpDate.Controls.Add(Me.Label12)
        Me._chkQualExpDate.HideContainer = False
        Me._chkQualExpDate.Location = New System.Drawing.Point(240, 462)
        Me._chkQualExpDate.Margin = New System.Windows.Forms.Padding(4)
        Me._chkQualExpDate.MinimumSize = New System.Drawing.Size(0, 105)
        Me._chkQualExpDate.Name = "_chkQualExpDate"
        Me._chkQualExpDate.Size = New System.Drawing.Size(832, 134)
        Me._chkQualExpDate.TabIndex = 10
        Me._chkQualExpDate.Text = "Qualification Expiry Date"
        '
        'dtExpEnd
        '
        Me.dtExpEnd.Location = New System.Drawing.Point(336, 50)
        Me.dtExpEnd.Name = "dtExpEnd"
        Me.dtExpEnd.Size = New System.Drawing.Size(272, 20)
        Me.dtExpEnd.TabIndex = 10
        '
        'dtExpStart
        '
        Me.dtExpStart.Location = New System.Drawing.Point(10, 50)
        Me.dtExpStart.Name = "dtExpStart"
        Me.dtExpStart.Size = New System.Drawing.Size(271, 20)
        Me.dtExpStart.TabIndex = 9
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(333, 30)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "To"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(7, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 13)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "From"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(16, 320)
        Me.Label9.MinimumSize = New System.Drawing.Size(0, 105)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(218, 105)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Filter by termination date"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(16, 178)
        Me.Label8.MinimumSize = New System.Drawing.Size(0, 105)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(218, 105)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Filter by start date"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(16, 36)
        Me.Label7.MinimumSize = New System.Drawing.Size(0, 105)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(218, 105)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Filter by date of birth"
        '
        '_chktermdate
        '
        Me._chktermdate.BackColor = System.Drawing.Color.Transparent
        Me._chktermdate.Controls.Add(Me.dtptermdateend)
        Me._chktermdate.Controls.Add(Me.dtptermdatestart)
        Me._chktermdate.Controls.Add(Me.Label5)
        Me._chktermdate.Controls.Add(Me.Label6)
        Me._chktermdate.Enabled = False
        Me._chktermdate.HideContainer = False
        Me._chktermdate.Location = New System.Drawing.Point(240, 320)
        Me._chktermdate.Margin = New System.Windows.Forms.Padding(4)
        Me._chktermdate.MinimumSize = New System.Drawing.Size(0, 105)
        Me._chktermdate.Name = "_chktermdate"
        Me._chktermdate.Size = New System.Drawing.Size(832, 134)
        Me._chktermdate.TabIndex = 6
        Me._chktermdate.Text = "Termination Date"
        '
        'dtptermdateend
        '
        Me.dtptermdateend.Location = New System.Drawing.Point(336, 47)
        Me.dtptermdateend.Name = "dtptermdateend"
        Me.dtptermdateend.Size = New System.Drawing.Size(272, 20)
        Me.dtptermdateend.TabIndex = 10
        '
        'dtptermdatestart
        '
        Me.dtptermdatestart.Location = New System.Drawing.Point(10, 47)
        Me.dtptermdatestart.Name = "dtptermdatestart"
        Me.dtptermdatestart.Size = New System.Drawing.Size(271, 20)
        Me.dtptermdatestart.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(333, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "To"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 27)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "From"
        '
        '_chkStartdate
        '
        Me._chkStartdate.BackColor = System.Drawing.Color.Transparent
        Me._chkStartdate.Controls.Add(Me.dtpstartdateend)
        Me._chkStartdate.Controls.Add(Me.dtpstartdatestart)
        Me._chkStartdate.Controls.Add(Me.Label3)
        Me._chkStartdate.Controls.Add(Me.Label4)
        Me._chkStartdate.HideContainer = False
        Me._chkStartdate.Location = New System.Drawing.Point(240, 178)
        Me._chkStartdate.Margin = New System.Windows.Forms.Padding(4)
        Me._chkStartdate.MinimumSize = New System.Drawing.Size(0, 105)
        Me._chkStartdate.Name = "_chkStartdate"
        Me._chkStartdate.Size = New System.Drawing.Size(832, 134)
        Me._chkStartdate.TabIndex = 5
        Me._chkStartdate.Text = "Start Date"
        '
        'dtpstartdateend
        '
        Me.dtpstartdateend.Location = New System.Drawing.Point(336, 47)
        Me.dtpstartdateend.Name = "dtpstartdateend"
        Me.dtpstartdateend.Size = New System.Drawing.Size(272, 20)
        Me.dtpstartdateend.TabIndex = 10
        '
        'dtpstartdatestart
        '
        Me.dtpstartdatestart.Location = New System.Drawing.Point(10, 47)
        Me.dtpstartdatestart.Name = "dtpstartdatestart"
        Me.dtpstartdatestart.Size = New System.Drawing.Size(271, 20)
        Me.dtpstartdatestart.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(333, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "To"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "From"
        '
        'DobGroupCheck
        '
        Me.DobGroupCheck.BackColor = System.Drawing.Color.Transparent
        Me.DobGroupCheck.Controls.Add(Me.dtpdobend)
        Me.DobGroupCheck.Controls.Add(Me.dtpdobstart)
        Me.DobGroupCheck.Controls.Add(Me.lblenddate)
        Me.DobGroupCheck.Controls.Add(Me.lblstartdate)
        Me.DobGroupCheck.HideContainer = False
        Me.DobGroupCheck.Location = New System.Drawing.Point(240, 36)
        Me.DobGroupCheck.Margin = New System.Windows.Forms.Padding(4)
        Me.DobGroupCheck.MinimumSize = New System.Drawing.Size(0, 105)
        Me.DobGroupCheck.Name = "DobGroupCheck"
        Me.DobGroupCheck.Size = New System.Drawing.Size(832, 134)
        Me.DobGroupCheck.TabIndex = 4
        Me.DobGroupCheck.Text = "Date of Birth"
        '
        'dtpdobend
        '
        Me.dtpdobend.Location = New System.Drawing.Point(336, 45)
        Me.dtpdobend.Name = "dtpdobend"
        Me.dtpdobend.Size = New System.Drawing.Size(272, 20)
        Me.dtpdobend.TabIndex = 10
        '
        'dtpdobstart
        '
        Me.dtpdobstart.Location = New System.Drawing.Point(10, 47)
        Me.dtpdobstart.Name = "dtpdobstart"
        Me.dtpdobstart.Size = New System.Drawing.Size(271, 20)
        Me.dtpdobstart.TabIndex = 9
        '
        'lblenddate
        '
        Me.lblenddate.AutoSize = True
        Me.lblenddate.Location = New System.Drawing.Point(333, 26)
        Me.lblenddate.Name = "lblenddate"
        Me.lblenddate.Size = New System.Drawing.Size(80, 13)
        Me.lblenddate.TabIndex = 8
        Me.lblenddate.Text = "To"
        '
        'lblstartdate
        '
        Me.lblstartdate.AutoSize = True
        Me.lblstartdate.Location = New System.Drawing.Point(7, 26)
        Me.lblstartdate.Name = "lblstartdate"
        Me.lblstartdate.Size = New System.Drawing.Size(83, 13)
        Me.lblstartdate.TabIndex = 7
        Me.lblstartdate.Text = "From"
        '
        'frmRGStaffList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0F, 13.0F)
        Me.ClientSize = New System.Drawing.Size(867, 576)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Margin = New System.Windows.Forms.Padding(3)
        Me.Name = "frmRGStaffList"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpSelection.ResumeLayout(False)
        Me.tpSelection.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tpdatefilters.ResumeLayout(False)
        Me._chkQualExpDate.ResumeLayout(False)
        Me._chkQualExpDate.PerformLayout()
        Me._chktermdate.ResumeLayout(False)
        Me._chktermdate.PerformLayout()
        Me._chkStartdate.ResumeLayout(False)
        Me._chkStartdate.PerformLayout()
        Me.DobGroupCheck.ResumeLayout(False)
        Me.DobGroupCheck.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

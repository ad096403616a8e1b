Namespace WelroDex
Partial Class frmRGTimeSheetHoursByDate
    Inherits WelroDex.frmRGBaseReport

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tpSelectectionPreferences = New C1.Win.C1Command.C1DockingTabPage()
        Me.gbReportLayout = New System.Windows.Forms.GroupBox()
        Me.rdStandard = New System.Windows.Forms.RadioButton()
        Me.rdSpreadsheet = New System.Windows.Forms.RadioButton()
        Me.txtTBCCsv = New System.Windows.Forms.TextBox()
        Me.txtTPCCsv = New System.Windows.Forms.TextBox()
        Me.txtSLCodesCSV = New System.Windows.Forms.TextBox()
        Me.txtAnnualLeaveCodesCsv = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        Me.lbToilBanked = New System.Windows.Forms.ListView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbToilPaidRoles = New System.Windows.Forms.ListView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkUseSitetimeSheet = New System.Windows.Forms.CheckBox()
        Me.chkIncludePayrollStaff = New System.Windows.Forms.CheckBox()
        Me.chkNonPayrollStaff = New System.Windows.Forms.CheckBox()
        Me.chknonterminated = New System.Windows.Forms.CheckBox()
        Me.chkShowTerminated = New System.Windows.Forms.CheckBox()
        Me.gbTSorRoster = New System.Windows.Forms.GroupBox()
        Me.rdRoster = New System.Windows.Forms.RadioButton()
        Me.rdTimeSheet = New System.Windows.Forms.RadioButton()
        Me.lbSickLeaveCodes = New System.Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbAnnualLeaveCodes = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpSelectectionPreferences.SuspendLayout()
        Me.gbReportLayout.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbTSorRoster.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpSelectectionPreferences)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.SelectedIndex = 1
        Me.C1TabControl.Size = New System.Drawing.Size(1067, 331)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyle = CType(3, C1.Win.C1Command.VisualStyle)
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpSelectectionPreferences, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(1067, 307)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(1067, 50)
        '
        'tpSelectectionPreferences
        '
        Me.tpSelectectionPreferences.Controls.Add(Me.gbReportLayout)
        Me.tpSelectectionPreferences.Controls.Add(Me.txtTBCCsv)
        Me.tpSelectectionPreferences.Controls.Add(Me.txtTPCCsv)
        Me.tpSelectectionPreferences.Controls.Add(Me.txtSLCodesCSV)
        Me.tpSelectectionPreferences.Controls.Add(Me.txtAnnualLeaveCodesCsv)
        Me.tpSelectectionPreferences.Controls.Add(Me.GroupBox1)
        Me.tpSelectectionPreferences.Controls.Add(Me.lbToilBanked)
        Me.tpSelectectionPreferences.Controls.Add(Me.Label4)
        Me.tpSelectectionPreferences.Controls.Add(Me.lbToilPaidRoles)
        Me.tpSelectectionPreferences.Controls.Add(Me.Label3)
        Me.tpSelectectionPreferences.Controls.Add(Me.chkUseSitetimeSheet)
        Me.tpSelectectionPreferences.Controls.Add(Me.chkIncludePayrollStaff)
        Me.tpSelectectionPreferences.Controls.Add(Me.chkNonPayrollStaff)
        Me.tpSelectectionPreferences.Controls.Add(Me.chknonterminated)
        Me.tpSelectectionPreferences.Controls.Add(Me.chkShowTerminated)
        Me.tpSelectectionPreferences.Controls.Add(Me.gbTSorRoster)
        Me.tpSelectectionPreferences.Controls.Add(Me.lbSickLeaveCodes)
        Me.tpSelectectionPreferences.Controls.Add(Me.Label2)
        Me.tpSelectectionPreferences.Controls.Add(Me.lbAnnualLeaveCodes)
        Me.tpSelectectionPreferences.Controls.Add(Me.Label1)
        Me.tpSelectectionPreferences.Location = New System.Drawing.Point(0, 24)
        Me.tpSelectectionPreferences.Name = "tpSelectectionPreferences"
        Me.tpSelectectionPreferences.Size = New System.Drawing.Size(1067, 307)
        Me.tpSelectectionPreferences.TabIndex = 2
        Me.tpSelectectionPreferences.Text = "Report Preferences"
        '
        'gbReportLayout
        '
        Me.gbReportLayout.Controls.Add(Me.rdStandard)
        Me.gbReportLayout.Controls.Add(Me.rdSpreadsheet)
        Me.gbReportLayout.Location = New System.Drawing.Point(603, 127)
        Me.gbReportLayout.Name = "gbReportLayout"
        Me.gbReportLayout.Size = New System.Drawing.Size(200, 78)
        Me.gbReportLayout.TabIndex = 34
        Me.gbReportLayout.TabStop = False
        Me.gbReportLayout.Text = "Report Layout"
        '
        'rdStandard
        '
        Me.rdStandard.AutoSize = True
        Me.rdStandard.Location = New System.Drawing.Point(6, 45)
        Me.rdStandard.Name = "rdStandard"
        Me.rdStandard.Size = New System.Drawing.Size(103, 17)
        Me.rdStandard.TabIndex = 1
        Me.rdStandard.Text = "Employee Summary"
        Me.rdStandard.UseVisualStyleBackColor = True
        '
        'rdSpreadsheet
        '
        Me.rdSpreadsheet.AutoSize = True
        Me.rdSpreadsheet.Checked = True
        Me.rdSpreadsheet.Location = New System.Drawing.Point(7, 20)
        Me.rdSpreadsheet.Name = "rdSpreadSheet"
        Me.rdSpreadsheet.Size = New System.Drawing.Size(118, 17)
        Me.rdSpreadsheet.TabIndex = 0
        Me.rdSpreadsheet.TabStop = True
        Me.rdSpreadsheet.Text = "Spreadsheet "
        Me.rdSpreadsheet.UseVisualStyleBackColor = True
        '
        'txtTBCCsv
        '
        Me.txtTBCCsv.Location = New System.Drawing.Point(712, 266)
        Me.txtTBCCsv.Name = "txtTBCCsv"
        Me.txtTBCCsv.Size = New System.Drawing.Size(100, 20)
        Me.txtTBCCsv.TabIndex = 33
        Me.txtTBCCsv.Visible = False
        '
        'txtTPCCsv
        '
        Me.txtTPCCsv.Location = New System.Drawing.Point(712, 240)
        Me.txtTPCCsv.Name = "txtTPCCsv"
        Me.txtTPCCsv.Size = New System.Drawing.Size(100, 20)
        Me.txtTPCCsv.TabIndex = 32
        Me.txtTPCCsv.Visible = False
        '
        'txtSLCodesCSV
        '
        Me.txtSLCodesCSV.Location = New System.Drawing.Point(33, 289)
        Me.txtSLCodesCSV.Name = "txtSLCodesCSV"
        Me.txtSLCodesCSV.Size = New System.Drawing.Size(297, 20)
        Me.txtSLCodesCSV.TabIndex = 31
        Me.txtSLCodesCSV.Visible = False
        '
        'txtAnnualLeaveCodesCsv
        '
        Me.txtAnnualLeaveCodesCsv.Location = New System.Drawing.Point(33, 271)
        Me.txtAnnualLeaveCodesCsv.Name = "txtAnnualLeaveCodesCsv"
        Me.txtAnnualLeaveCodesCsv.Size = New System.Drawing.Size(297, 20)
        Me.txtAnnualLeaveCodesCsv.TabIndex = 30
        Me.txtAnnualLeaveCodesCsv.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox1.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox1.Location = New System.Drawing.Point(603, 33)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 78)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Name Display Format"
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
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
        Me.rdFirstSurname.Size = New System.Drawing.Size(115, 17)
        Me.rdFirstSurname.TabIndex = 0
        Me.rdFirstSurname.TabStop = True
        Me.rdFirstSurname.Text = "First Name Surname"
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'lbToilBanked
        '
        Me.lbToilBanked.CheckBoxes = True
        Me.lbToilBanked.HideSelection = False
        Me.lbToilBanked.Location = New System.Drawing.Point(550, 240)
        Me.lbToilBanked.Name = "lbToilBanked"
        Me.lbToilBanked.ShowGroups = False
        Me.lbToilBanked.Size = New System.Drawing.Size(150, 56)
        Me.lbToilBanked.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lbToilBanked.TabIndex = 28
        Me.lbToilBanked.UseCompatibleStateImageBehavior = False
        Me.lbToilBanked.View = System.Windows.Forms.View.Details
        Me.lbToilBanked.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(547, 224)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(137, 13)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = ""
        Me.Label4.Visible = False
        '
        'lbToilPaidRoles
        '
        Me.lbToilPaidRoles.CheckBoxes = True
        Me.lbToilPaidRoles.HideSelection = False
        Me.lbToilPaidRoles.Location = New System.Drawing.Point(386, 240)
        Me.lbToilPaidRoles.Name = "lbToilPaidRoles"
        Me.lbToilPaidRoles.ShowGroups = False
        Me.lbToilPaidRoles.Size = New System.Drawing.Size(146, 60)
        Me.lbToilPaidRoles.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lbToilPaidRoles.TabIndex = 26
        Me.lbToilPaidRoles.UseCompatibleStateImageBehavior = False
        Me.lbToilPaidRoles.View = System.Windows.Forms.View.Details
        Me.lbToilPaidRoles.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(383, 224)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(121, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Filter"
        Me.Label3.Visible = False
        '
        'chkUseSitetimeSheet
        '
        Me.chkUseSitetimeSheet.AutoSize = True
        Me.chkUseSitetimeSheet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseSitetimeSheet.Location = New System.Drawing.Point(33, 247)
        Me.chkUseSitetimeSheet.Name = "chkUseSitetimeSheet"
        Me.chkUseSitetimeSheet.Size = New System.Drawing.Size(297, 17)
        Me.chkUseSitetimeSheet.TabIndex = 24
        Me.chkUseSitetimeSheet.Text = "Use Site Supervisor Sign Off"
        Me.chkUseSitetimeSheet.UseVisualStyleBackColor = True
        '
        'chkIncludePayrollStaff
        '
        Me.chkIncludePayrollStaff.AutoSize = True
        Me.chkIncludePayrollStaff.Checked = True
        Me.chkIncludePayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludePayrollStaff.Location = New System.Drawing.Point(33, 224)
        Me.chkIncludePayrollStaff.Name = "chkIncludePayrollStaff"
        Me.chkIncludePayrollStaff.Size = New System.Drawing.Size(110, 17)
        Me.chkIncludePayrollStaff.TabIndex = 14
        Me.chkIncludePayrollStaff.Text = "Combine Inactive Employees"
        Me.chkIncludePayrollStaff.UseVisualStyleBackColor = True
        '
        'chkNonPayrollStaff
        '
        Me.chkNonPayrollStaff.AutoSize = True
        Me.chkNonPayrollStaff.Checked = True
        Me.chkNonPayrollStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNonPayrollStaff.Location = New System.Drawing.Point(216, 224)
        Me.chkNonPayrollStaff.Name = "chkNonPayrollStaff"
        Me.chkNonPayrollStaff.Size = New System.Drawing.Size(133, 17)
        Me.chkNonPayrollStaff.TabIndex = 13
        Me.chkNonPayrollStaff.Text = "Non Payroll Employees"
        Me.chkNonPayrollStaff.UseVisualStyleBackColor = True
        '
        'chknonterminated
        '
        Me.chknonterminated.AutoSize = True
        Me.chknonterminated.Checked = True
        Me.chknonterminated.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chknonterminated.Location = New System.Drawing.Point(33, 201)
        Me.chknonterminated.Name = "chknonterminated"
        Me.chknonterminated.Size = New System.Drawing.Size(159, 17)
        Me.chknonterminated.TabIndex = 12
        Me.chknonterminated.Text = "Display Non Terminated Staff"
        Me.chknonterminated.UseVisualStyleBackColor = True
        '
        'chkShowTerminated
        '
        Me.chkShowTerminated.AutoSize = True
        Me.chkShowTerminated.Location = New System.Drawing.Point(217, 201)
        Me.chkShowTerminated.Name = "chkShowTerminated"
        Me.chkShowTerminated.Size = New System.Drawing.Size(132, 17)
        Me.chkShowTerminated.TabIndex = 11
        Me.chkShowTerminated.Text = "Terminated Employees Only"
        Me.chkShowTerminated.UseVisualStyleBackColor = True
        '
        'gbTSorRoster
        '
        Me.gbTSorRoster.Controls.Add(Me.rdRoster)
        Me.gbTSorRoster.Controls.Add(Me.rdTimeSheet)
        Me.gbTSorRoster.Location = New System.Drawing.Point(317, 33)
        Me.gbTSorRoster.Name = "gbTSorRoster"
        Me.gbTSorRoster.Size = New System.Drawing.Size(265, 110)
        Me.gbTSorRoster.TabIndex = 4
        Me.gbTSorRoster.TabStop = False
        Me.gbTSorRoster.Text = ""
        '
        'rdRoster
        '
        Me.rdRoster.AutoSize = True
        Me.rdRoster.Location = New System.Drawing.Point(17, 54)
        Me.rdRoster.Name = "rdRoster"
        Me.rdRoster.Size = New System.Drawing.Size(129, 17)
        Me.rdRoster.TabIndex = 1
        Me.rdRoster.Text = "Employee Time Sheet"
        Me.rdRoster.UseVisualStyleBackColor = True
        '
        'rdTimeSheet
        '
        Me.rdTimeSheet.AutoSize = True
        Me.rdTimeSheet.Checked = True
        Me.rdTimeSheet.Location = New System.Drawing.Point(17, 31)
        Me.rdTimeSheet.Name = "rdTimeSheet"
        Me.rdTimeSheet.Size = New System.Drawing.Size(107, 17)
        Me.rdTimeSheet.TabIndex = 0
        Me.rdTimeSheet.TabStop = True
        Me.rdTimeSheet.Text = "Employee Copy"
        Me.rdTimeSheet.UseVisualStyleBackColor = True
        '
        'lbSickLeaveCodes
        '
        Me.lbSickLeaveCodes.CheckBoxes = True
        Me.lbSickLeaveCodes.HideSelection = False
        Me.lbSickLeaveCodes.Location = New System.Drawing.Point(181, 31)
        Me.lbSickLeaveCodes.Name = "lbSickLeaveCodes"
        Me.lbSickLeaveCodes.ShowGroups = False
        Me.lbSickLeaveCodes.Size = New System.Drawing.Size(129, 154)
        Me.lbSickLeaveCodes.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lbSickLeaveCodes.TabIndex = 3
        Me.lbSickLeaveCodes.UseCompatibleStateImageBehavior = False
        Me.lbSickLeaveCodes.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(178, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Sick Leave Type"
        '
        'lbAnnualLeaveCodes
        '
        Me.lbAnnualLeaveCodes.CheckBoxes = True
        Me.lbAnnualLeaveCodes.HideSelection = False
        Me.lbAnnualLeaveCodes.Location = New System.Drawing.Point(33, 31)
        Me.lbAnnualLeaveCodes.Name = "lbAnnualLeaveCodes"
        Me.lbAnnualLeaveCodes.ShowGroups = False
        Me.lbAnnualLeaveCodes.Size = New System.Drawing.Size(129, 154)
        Me.lbAnnualLeaveCodes.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lbAnnualLeaveCodes.TabIndex = 1
        Me.lbAnnualLeaveCodes.UseCompatibleStateImageBehavior = False
        Me.lbAnnualLeaveCodes.View = System.Windows.Forms.View.Details
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Annual Leave Type"
        '
        'frmRGTimeSheetHoursByDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1067, 533)
        Me.Name = "frmRGTimeSheetHoursByDate"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpSelectectionPreferences.ResumeLayout(False)
        Me.tpSelectectionPreferences.PerformLayout()
        Me.gbReportLayout.ResumeLayout(False)
        Me.gbReportLayout.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbTSorRoster.ResumeLayout(False)
        Me.gbTSorRoster.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents tpSelectectionPreferences As C1.Win.C1Command.C1DockingTabPage
    Private WithEvents gbReportLayout As System.Windows.Forms.GroupBox
    Private WithEvents rdTimeSheet As System.Windows.Forms.RadioButton
    Private WithEvents rdSpreadsheet As System.Windows.Forms.RadioButton
    Private WithEvents rdRoster As System.Windows.Forms.RadioButton
    Private WithEvents chkNonPayrollStaff As System.Windows.Forms.CheckBox
    Private WithEvents chkIncludePayrollStaff As System.Windows.Forms.CheckBox
    Private WithEvents rdStandard As System.Windows.Forms.RadioButton
    Friend WithEvents gbTSorRoster As System.Windows.Forms.GroupBox
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Private WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents lbAnnualLeaveCodes As System.Windows.Forms.ListView
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents lbSickLeaveCodes As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents lbToilPaidRoles As System.Windows.Forms.ListView
    Private WithEvents lbToilBanked As System.Windows.Forms.ListView
    Private WithEvents txtTBCCsv As System.Windows.Forms.TextBox
    Private WithEvents txtTPCCsv As System.Windows.Forms.TextBox
    Private WithEvents txtAnnualLeaveCodesCsv As System.Windows.Forms.TextBox
    Private WithEvents txtSLCodesCSV As System.Windows.Forms.TextBox
    Private WithEvents chkShowTerminated As System.Windows.Forms.CheckBox
    Private WithEvents chknonterminated As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseSitetimeSheet As System.Windows.Forms.CheckBox
End Class
End Namespace

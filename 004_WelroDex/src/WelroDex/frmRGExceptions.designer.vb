Namespace WelroDex
Partial Class frmRGExceptions
    Inherits frmRGBaseReport

    Private Sub InitializeComponent()
        Me.tpCompare = New C1.Win.C1Command.C1DockingTabPage
        Me.chkIncludeDollars = New System.Windows.Forms.CheckBox
        Me.chkDetailed = New uctGroupCheck
        Me.chkShowRoles = New System.Windows.Forms.CheckBox
        Me.chkShowDepts = New System.Windows.Forms.CheckBox
        Me.gbShow = New System.Windows.Forms.GroupBox
        Me.chkIgnoreLeave = New System.Windows.Forms.CheckBox
        Me.chkUseSitetimeSheets = New System.Windows.Forms.CheckBox
        Me.rdall = New System.Windows.Forms.RadioButton
        Me.chkGroupByPeriod = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtthreshold = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.rdRosterVClock = New System.Windows.Forms.RadioButton
        Me.rdClockVPaid = New System.Windows.Forms.RadioButton
        Me.rdRosterVPaid = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpCompare.SuspendLayout()
        Me.chkDetailed.SuspendLayout()
        Me.gbShow.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpCompare)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(935, 368)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Black
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpCompare, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(935, 344)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(935, 50)
        '
        'tpCompare
        '
        Me.tpCompare.Controls.Add(Me.chkIncludeDollars)
        Me.tpCompare.Controls.Add(Me.chkDetailed)
        Me.tpCompare.Controls.Add(Me.gbShow)
        Me.tpCompare.Controls.Add(Me.GroupBox1)
        Me.tpCompare.Location = New System.Drawing.Point(0, 24)
        Me.tpCompare.Name = CStr(LookupString(560594))
        Me.tpCompare.Size = New System.Drawing.Size(935, 344)
        Me.tpCompare.TabIndex = 2
        Me.tpCompare.Text = CStr(LookupString(560616))
        '
        'chkIncludeDollars
        '
        Me.chkIncludeDollars.AutoSize = True
        Me.chkIncludeDollars.Location = New System.Drawing.Point(401, 134)
        Me.chkIncludeDollars.Name = "chkIncludeDollars"
        Me.chkIncludeDollars.Size = New System.Drawing.Size(214, 17)
        Me.chkIncludeDollars.TabIndex = 6
        Me.chkIncludeDollars.Text = "Include Dollars (Employees with Access)"
        Me.chkIncludeDollars.UseVisualStyleBackColor = True
        '
        'chkDetailed
        '
        Me.chkDetailed.Controls.Add(Me.chkShowRoles)
        Me.chkDetailed.Controls.Add(Me.chkShowDepts)
        Me.chkDetailed.HideContainer = False
        Me.chkDetailed.Location = New System.Drawing.Point(398, 176)
        Me.chkDetailed.Name = "chkDetailed"
        Me.chkDetailed.Size = New System.Drawing.Size(305, 87)
        Me.chkDetailed.TabIndex = 5
        Me.chkDetailed.Text = "Detailed"
        '
        'chkShowRoles
        '
        Me.chkShowRoles.AutoSize = True
        Me.chkShowRoles.Location = New System.Drawing.Point(28, 55)
        Me.chkShowRoles.Name = "chkShowRoles"
        Me.chkShowRoles.Size = New System.Drawing.Size(83, 17)
        Me.chkShowRoles.TabIndex = 8
        Me.chkShowRoles.Text = "Show Job Titles"
        Me.chkShowRoles.UseVisualStyleBackColor = True
        '
        'chkShowDepts
        '
        Me.chkShowDepts.AutoSize = True
        Me.chkShowDepts.Location = New System.Drawing.Point(28, 32)
        Me.chkShowDepts.Name = "chkShowDepts"
        Me.chkShowDepts.Size = New System.Drawing.Size(116, 17)
        Me.chkShowDepts.TabIndex = 7
        Me.chkShowDepts.Text = "Show Departments"
        Me.chkShowDepts.UseVisualStyleBackColor = True
        '
        'gbShow
        '
        Me.gbShow.Controls.Add(Me.chkIgnoreLeave)
        Me.gbShow.Controls.Add(Me.chkUseSitetimeSheets)
        Me.gbShow.Controls.Add(Me.rdall)
        Me.gbShow.Controls.Add(Me.chkGroupByPeriod)
        Me.gbShow.Controls.Add(Me.Label5)
        Me.gbShow.Controls.Add(Me.txtthreshold)
        Me.gbShow.Controls.Add(Me.Label4)
        Me.gbShow.Controls.Add(Me.rdRosterVClock)
        Me.gbShow.Controls.Add(Me.rdClockVPaid)
        Me.gbShow.Controls.Add(Me.rdRosterVPaid)
        Me.gbShow.Location = New System.Drawing.Point(33, 38)
        Me.gbShow.Name = "gbShow"
        Me.gbShow.Size = New System.Drawing.Size(305, 274)
        Me.gbShow.TabIndex = 4
        Me.gbShow.TabStop = False
        Me.gbShow.Text = CStr(LookupString(560946))
        '
        'chkIgnoreLeave
        '
        Me.chkIgnoreLeave.AutoSize = True
        Me.chkIgnoreLeave.Location = New System.Drawing.Point(41, 138)
        Me.chkIgnoreLeave.Name = "chkIgnoreLeave"
        Me.chkIgnoreLeave.Size = New System.Drawing.Size(97, 17)
        Me.chkIgnoreLeave.TabIndex = 17
        Me.chkIgnoreLeave.Text = "Ignore Leave"
        Me.chkIgnoreLeave.UseVisualStyleBackColor = True
        '
        'chkUseSitetimeSheets
        '
        Me.chkUseSitetimeSheets.AutoSize = True
        Me.chkUseSitetimeSheets.Location = New System.Drawing.Point(38, 240)
        Me.chkUseSitetimeSheets.Name = "chkUseSitetimeSheets"
        Me.chkUseSitetimeSheets.Size = New System.Drawing.Size(182, 17)
        Me.chkUseSitetimeSheets.TabIndex = 16
        Me.chkUseSitetimeSheets.Text = "Use Site Timesheets"
        Me.chkUseSitetimeSheets.UseVisualStyleBackColor = True
        '
        'rdall
        '
        Me.rdall.AutoSize = True
        Me.rdall.Location = New System.Drawing.Point(41, 99)
        Me.rdall.Name = CStr(LookupString(561194))
        Me.rdall.Size = New System.Drawing.Size(89, 17)
        Me.rdall.TabIndex = 15
        Me.rdall.TabStop = True
        Me.rdall.Text = CStr(LookupString(561208))
        Me.rdall.UseVisualStyleBackColor = True
        '
        'chkGroupByPeriod
        '
        Me.chkGroupByPeriod.AutoSize = True
        Me.chkGroupByPeriod.Location = New System.Drawing.Point(38, 207)
        Me.chkGroupByPeriod.Name = "chkGroupByPeriod"
        Me.chkGroupByPeriod.Size = New System.Drawing.Size(207, 17)
        Me.chkGroupByPeriod.TabIndex = 14
        Me.chkGroupByPeriod.Text = "Group By Pay Period (For Date Range)"
        Me.chkGroupByPeriod.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(155, 175)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(28, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Title:"
        '
        'txtthreshold
        '
        Me.txtthreshold.Location = New System.Drawing.Point(120, 174)
        Me.txtthreshold.Name = "txtthreshold"
        Me.txtthreshold.Size = New System.Drawing.Size(34, 20)
        Me.txtthreshold.TabIndex = 12
        Me.txtthreshold.Text = "5.0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(37, 175)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Threshold >"
        '
        'rdRosterVClock
        '
        Me.rdRosterVClock.AutoSize = True
        Me.rdRosterVClock.Location = New System.Drawing.Point(42, 74)
        Me.rdRosterVClock.Name = "rdRosterVClock"
        Me.rdRosterVClock.Size = New System.Drawing.Size(158, 17)
        Me.rdRosterVClock.TabIndex = 2
        Me.rdRosterVClock.TabStop = True
        Me.rdRosterVClock.Text = "Exceptions Vs Clockings"
        Me.rdRosterVClock.UseVisualStyleBackColor = True
        '
        'rdClockVPaid
        '
        Me.rdClockVPaid.AutoSize = True
        Me.rdClockVPaid.Location = New System.Drawing.Point(42, 51)
        Me.rdClockVPaid.Name = CStr(LookupString(561436))
        Me.rdClockVPaid.Size = New System.Drawing.Size(148, 17)
        Me.rdClockVPaid.TabIndex = 1
        Me.rdClockVPaid.TabStop = True
        Me.rdClockVPaid.Text = StringResources2.StringTable.GetMessageText(561464)
        Me.rdClockVPaid.UseVisualStyleBackColor = True
        '
        'rdRosterVPaid
        '
        Me.rdRosterVPaid.AutoSize = True
        Me.rdRosterVPaid.Location = New System.Drawing.Point(42, 30)
        Me.rdRosterVPaid.Name = "rdRosterVPaid"
        Me.rdRosterVPaid.Size = New System.Drawing.Size(168, 17)
        Me.rdRosterVPaid.TabIndex = 0
        Me.rdRosterVPaid.TabStop = True
        Me.rdRosterVPaid.Text = "Excpetions Vs Paid Awards"
        Me.rdRosterVPaid.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox1.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox1.Location = New System.Drawing.Point(401, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 78)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Exclude"
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = "SN"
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
        Me.rdFirstSurname.Text = "First - Surname"
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'frmRGExceptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(935, 570)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = ""
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpCompare.ResumeLayout(False)
        Me.tpCompare.PerformLayout()
        Me.chkDetailed.ResumeLayout(False)
        Me.chkDetailed.PerformLayout()
        Me.gbShow.ResumeLayout(False)
        Me.gbShow.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rdRosterVPaid As System.Windows.Forms.RadioButton
    Friend WithEvents chkUseSitetimeSheets As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtthreshold As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rdRosterVClock As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowDepts As System.Windows.Forms.CheckBox
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowRoles As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeDollars As System.Windows.Forms.CheckBox
    Friend WithEvents chkDetailed As uctGroupCheck
    Friend WithEvents chkGroupByPeriod As System.Windows.Forms.CheckBox
    Friend WithEvents chkIgnoreLeave As System.Windows.Forms.CheckBox
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents tpCompare As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents gbShow As System.Windows.Forms.GroupBox
    Friend WithEvents rdall As System.Windows.Forms.RadioButton
    Friend WithEvents rdClockVPaid As System.Windows.Forms.RadioButton
End Class
End Namespace

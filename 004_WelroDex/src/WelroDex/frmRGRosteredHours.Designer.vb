Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGRosteredHours
    Inherits WelroDex.frmRGBaseReport

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.tpShowNames = New C1.Win.C1Command.C1DockingTabPage()
        Me.GBStaffCounts = New System.Windows.Forms.GroupBox()
        Me.rdStaffCounts = New System.Windows.Forms.RadioButton()
        Me.rdStaffHours = New System.Windows.Forms.RadioButton()
        Me.chkExcludeLeave = New System.Windows.Forms.CheckBox()
        Me.chkshowbyDept = New System.Windows.Forms.CheckBox()
        Me.gb = New System.Windows.Forms.GroupBox()
        Me.chkShowSplitDept = New System.Windows.Forms.CheckBox()
        Me.rdTimes = New System.Windows.Forms.RadioButton()
        Me.rdHours = New System.Windows.Forms.RadioButton()
        Me.gbname = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpShowNames.SuspendLayout()
        Me.GBStaffCounts.SuspendLayout()
        Me.gb.SuspendLayout()
        Me.gbname.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpShowNames)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(862, 283)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Black
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpShowNames, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(862, 259)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(862, 50)
        '
        'tpShowNames
        '
        Me.tpShowNames.Controls.Add(Me.GBStaffCounts)
        Me.tpShowNames.Controls.Add(Me.chkExcludeLeave)
        Me.tpShowNames.Controls.Add(Me.chkshowbyDept)
        Me.tpShowNames.Controls.Add(Me.gb)
        Me.tpShowNames.Controls.Add(Me.gbname)
        Me.tpShowNames.Location = New System.Drawing.Point(0, 24)
        Me.tpShowNames.Name = "tpShowNames"
        Me.tpShowNames.Size = New System.Drawing.Size(862, 259)
        Me.tpShowNames.TabIndex = 2
        Me.tpShowNames.Text = ""
        '
        'GBStaffCounts
        '
        Me.GBStaffCounts.Controls.Add(Me.rdStaffCounts)
        Me.GBStaffCounts.Controls.Add(Me.rdStaffHours)
        Me.GBStaffCounts.Location = New System.Drawing.Point(295, 142)
        Me.GBStaffCounts.Name = "GBStaffCounts"
        Me.GBStaffCounts.Size = New System.Drawing.Size(200, 78)
        Me.GBStaffCounts.TabIndex = 14
        Me.GBStaffCounts.TabStop = False
        Me.GBStaffCounts.Text = ""
        Me.GBStaffCounts.Visible = False
        '
        'rdStaffCounts
        '
        Me.rdStaffCounts.AutoSize = True
        Me.rdStaffCounts.Location = New System.Drawing.Point(6, 45)
        Me.rdStaffCounts.Name = "rdStaffCounts"
        Me.rdStaffCounts.Size = New System.Drawing.Size(192, 17)
        Me.rdStaffCounts.TabIndex = 1
        Me.rdStaffCounts.Text = ""
        Me.rdStaffCounts.UseVisualStyleBackColor = True
        '
        'rdStaffHours
        '
        Me.rdStaffHours.AutoSize = True
        Me.rdStaffHours.Checked = True
        Me.rdStaffHours.Location = New System.Drawing.Point(7, 20)
        Me.rdStaffHours.Name = "rdStaffHours"
        Me.rdStaffHours.Size = New System.Drawing.Size(150, 17)
        Me.rdStaffHours.TabIndex = 0
        Me.rdStaffHours.TabStop = True
        Me.rdStaffHours.Text = ""
        Me.rdStaffHours.UseVisualStyleBackColor = True
        '
        'chkExcludeLeave
        '
        Me.chkExcludeLeave.AutoSize = True
        Me.chkExcludeLeave.Location = New System.Drawing.Point(169, 18)
        Me.chkExcludeLeave.Name = "chkExcludeLeave"
        Me.chkExcludeLeave.Size = New System.Drawing.Size(97, 17)
        Me.chkExcludeLeave.TabIndex = 13
        Me.chkExcludeLeave.Text = ""
        Me.chkExcludeLeave.UseVisualStyleBackColor = True
        Me.chkExcludeLeave.Visible = False
        '
        'chkshowbyDept
        '
        Me.chkshowbyDept.AutoSize = True
        Me.chkshowbyDept.Location = New System.Drawing.Point(9, 18)
        Me.chkshowbyDept.Name = "chkshowbyDept"
        Me.chkshowbyDept.Size = New System.Drawing.Size(125, 17)
        Me.chkshowbyDept.TabIndex = 12
        Me.chkshowbyDept.Text = ""
        Me.chkshowbyDept.UseVisualStyleBackColor = True
        Me.chkshowbyDept.Visible = False
        '
        'gb
        '
        Me.gb.Controls.Add(Me.chkShowSplitDept)
        Me.gb.Controls.Add(Me.rdTimes)
        Me.gb.Controls.Add(Me.rdHours)
        Me.gb.Location = New System.Drawing.Point(9, 41)
        Me.gb.Name = "gb"
        Me.gb.Size = New System.Drawing.Size(278, 179)
        Me.gb.TabIndex = 11
        Me.gb.TabStop = False
        Me.gb.Text = ""
        '
        'chkShowSplitDept
        '
        Me.chkShowSplitDept.AutoSize = True
        Me.chkShowSplitDept.Location = New System.Drawing.Point(14, 115)
        Me.chkShowSplitDept.Name = "chkShowSplitDept"
        Me.chkShowSplitDept.Size = New System.Drawing.Size(158, 17)
        Me.chkShowSplitDept.TabIndex = 2
        Me.chkShowSplitDept.Text = ""
        Me.chkShowSplitDept.UseVisualStyleBackColor = True
        '
        'rdTimes
        '
        Me.rdTimes.AutoSize = True
        Me.rdTimes.Location = New System.Drawing.Point(14, 56)
        Me.rdTimes.Name = "rdTimes"
        Me.rdTimes.Size = New System.Drawing.Size(79, 17)
        Me.rdTimes.TabIndex = 1
        Me.rdTimes.Text = ""
        Me.rdTimes.UseVisualStyleBackColor = True
        '
        'rdHours
        '
        Me.rdHours.AutoSize = True
        Me.rdHours.Checked = True
        Me.rdHours.Location = New System.Drawing.Point(15, 31)
        Me.rdHours.Name = "rdHours"
        Me.rdHours.Size = New System.Drawing.Size(79, 17)
        Me.rdHours.TabIndex = 0
        Me.rdHours.TabStop = True
        Me.rdHours.Text = ""
        Me.rdHours.UseVisualStyleBackColor = True
        '
        'gbname
        '
        Me.gbname.Controls.Add(Me.rdSurnameFirstName)
        Me.gbname.Controls.Add(Me.rdFirstSurname)
        Me.gbname.Location = New System.Drawing.Point(293, 41)
        Me.gbname.Name = "gbname"
        Me.gbname.Size = New System.Drawing.Size(200, 78)
        Me.gbname.TabIndex = 10
        Me.gbname.TabStop = False
        Me.gbname.Text = ""
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = ""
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
        Me.rdFirstSurname.Text = ""
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'frmRGRosteredHours
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(862, 485)
        Me.Margin = New System.Windows.Forms.Padding(3)
        Me.Name = "frmRGRosteredHours"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpShowNames.ResumeLayout(False)
        Me.tpShowNames.PerformLayout()
        Me.GBStaffCounts.ResumeLayout(False)
        Me.GBStaffCounts.PerformLayout()
        Me.gb.ResumeLayout(False)
        Me.gb.PerformLayout()
        Me.gbname.ResumeLayout(False)
        Me.gbname.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tpShowNames As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents gbname As System.Windows.Forms.GroupBox
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents gb As System.Windows.Forms.GroupBox
    Friend WithEvents rdTimes As System.Windows.Forms.RadioButton
    Friend WithEvents rdHours As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowSplitDept As System.Windows.Forms.CheckBox
    Friend WithEvents chkshowbyDept As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcludeLeave As System.Windows.Forms.CheckBox
    Friend WithEvents GBStaffCounts As System.Windows.Forms.GroupBox
    Friend WithEvents rdStaffCounts As System.Windows.Forms.RadioButton
    Friend WithEvents rdStaffHours As System.Windows.Forms.RadioButton
End Class
End Namespace

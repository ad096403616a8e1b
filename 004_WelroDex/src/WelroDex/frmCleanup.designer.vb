Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCleanup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.chkCheckOnly = New System.Windows.Forms.CheckBox()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.txtThreadCount = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grdSites = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkSelAll = New System.Windows.Forms.CheckBox()
        Me.grdProcessing = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.chkDeptsMissingInStaff = New System.Windows.Forms.CheckBox()
        Me.chkTrimQualifications = New System.Windows.Forms.CheckBox()
        Me.chkTrimRosters = New System.Windows.Forms.CheckBox()
        Me.chkTrimTimesheets = New System.Windows.Forms.CheckBox()
        Me.chkTrimPayGroups = New System.Windows.Forms.CheckBox()
        Me.chkTrimClockTimes = New System.Windows.Forms.CheckBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.grdSites, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.grdProcessing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grdProcessing)
        Me.SplitContainer1.Size = New System.Drawing.Size(800, 450)
        Me.SplitContainer1.SplitterDistance = 264
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkTrimClockTimes)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkTrimPayGroups)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkTrimTimesheets)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkTrimRosters)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkTrimQualifications)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkDeptsMissingInStaff)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkCheckOnly)
        Me.SplitContainer2.Panel1.Controls.Add(Me.btnStop)
        Me.SplitContainer2.Panel1.Controls.Add(Me.btnGo)
        Me.SplitContainer2.Panel1.Controls.Add(Me.txtThreadCount)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.grdSites)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer2.Size = New System.Drawing.Size(264, 450)
        Me.SplitContainer2.SplitterDistance = 275
        Me.SplitContainer2.TabIndex = 0
        '
        'chkCheckOnly
        '
        Me.chkCheckOnly.AutoSize = True
        Me.chkCheckOnly.Checked = True
        Me.chkCheckOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCheckOnly.Location = New System.Drawing.Point(13, 61)
        Me.chkCheckOnly.Name = "chkCheckOnly"
        Me.chkCheckOnly.Size = New System.Drawing.Size(81, 17)
        Me.chkCheckOnly.TabIndex = 4
        Me.chkCheckOnly.Text = "Selected"
        Me.chkCheckOnly.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(95, 226)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(75, 23)
        Me.btnStop.TabIndex = 3
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(10, 226)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(75, 23)
        Me.btnGo.TabIndex = 2
        Me.btnGo.Text = "Go"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'txtThreadCount
        '
        Me.txtThreadCount.Location = New System.Drawing.Point(12, 22)
        Me.txtThreadCount.Name = "txtThreadCount"
        Me.txtThreadCount.Size = New System.Drawing.Size(100, 20)
        Me.txtThreadCount.TabIndex = 1
        Me.txtThreadCount.Text = "2"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Threads"
        '
        'grdSites
        '
        Me.grdSites.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.grdSites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSites.Location = New System.Drawing.Point(0, 31)
        Me.grdSites.Name = "grdSites"
        Me.grdSites.Rows.DefaultSize = 19
        Me.grdSites.Size = New System.Drawing.Size(264, 140)
        Me.grdSites.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkSelAll)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(264, 31)
        Me.Panel1.TabIndex = 0
        '
        'chkSelAll
        '
        Me.chkSelAll.AutoSize = True
        Me.chkSelAll.Checked = True
        Me.chkSelAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelAll.Location = New System.Drawing.Point(9, 7)
        Me.chkSelAll.Name = "chkSelAll"
        Me.chkSelAll.Size = New System.Drawing.Size(70, 17)
        Me.chkSelAll.TabIndex = 5
        Me.chkSelAll.Text = "Select All"
        Me.chkSelAll.UseVisualStyleBackColor = True
        '
        'grdProcessing
        '
        Me.grdProcessing.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.grdProcessing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdProcessing.Location = New System.Drawing.Point(0, 0)
        Me.grdProcessing.Name = "grdProcessing"
        Me.grdProcessing.Rows.DefaultSize = 19
        Me.grdProcessing.Size = New System.Drawing.Size(532, 450)
        Me.grdProcessing.TabIndex = 2
        '
        'chkDeptsMissingInStaff
        '
        Me.chkDeptsMissingInStaff.AutoSize = True
        Me.chkDeptsMissingInStaff.Checked = True
        Me.chkDeptsMissingInStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDeptsMissingInStaff.Location = New System.Drawing.Point(13, 84)
        Me.chkDeptsMissingInStaff.Name = "chkDeptsMissingInStaff"
        Me.chkDeptsMissingInStaff.Size = New System.Drawing.Size(179, 17)
        Me.chkDeptsMissingInStaff.TabIndex = 5
        Me.chkDeptsMissingInStaff.Text = "Depts Missing from Records"
        Me.chkDeptsMissingInStaff.UseVisualStyleBackColor = True
        '
        'chkTrimQualifications
        '
        Me.chkTrimQualifications.AutoSize = True
        Me.chkTrimQualifications.Checked = True
        Me.chkTrimQualifications.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTrimQualifications.Location = New System.Drawing.Point(13, 134)
        Me.chkTrimQualifications.Name = "chkTrimQualifications"
        Me.chkTrimQualifications.Size = New System.Drawing.Size(112, 17)
        Me.chkTrimQualifications.TabIndex = 6
        Me.chkTrimQualifications.Text = "Trim Qualifications"
        Me.chkTrimQualifications.UseVisualStyleBackColor = True
        '
        'chkTrimRosters
        '
        Me.chkTrimRosters.AutoSize = True
        Me.chkTrimRosters.Checked = True
        Me.chkTrimRosters.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTrimRosters.Location = New System.Drawing.Point(13, 157)
        Me.chkTrimRosters.Name = "chkTrimRosters"
        Me.chkTrimRosters.Size = New System.Drawing.Size(139, 17)
        Me.chkTrimRosters.TabIndex = 7
        Me.chkTrimRosters.Text = "Trim Rosters"
        Me.chkTrimRosters.UseVisualStyleBackColor = True
        '
        'chkTrimTimesheets
        '
        Me.chkTrimTimesheets.AutoSize = True
        Me.chkTrimTimesheets.Checked = True
        Me.chkTrimTimesheets.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTrimTimesheets.Location = New System.Drawing.Point(13, 180)
        Me.chkTrimTimesheets.Name = "chkTrimTimesheets"
        Me.chkTrimTimesheets.Size = New System.Drawing.Size(157, 17)
        Me.chkTrimTimesheets.TabIndex = 8
        Me.chkTrimTimesheets.Text = "Trim Timesheets"
        Me.chkTrimTimesheets.UseVisualStyleBackColor = True
        '
        'chkTrimPayGroups
        '
        Me.chkTrimPayGroups.AutoSize = True
        Me.chkTrimPayGroups.Checked = True
        Me.chkTrimPayGroups.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTrimPayGroups.Location = New System.Drawing.Point(13, 203)
        Me.chkTrimPayGroups.Name = "chkTrimPayGroups"
        Me.chkTrimPayGroups.Size = New System.Drawing.Size(138, 17)
        Me.chkTrimPayGroups.TabIndex = 9
        Me.chkTrimPayGroups.Text = "Trim Pay groups"
        Me.chkTrimPayGroups.UseVisualStyleBackColor = True
        '
        'chkTrimClockTimes
        '
        Me.chkTrimClockTimes.AutoSize = True
        Me.chkTrimClockTimes.Checked = True
        Me.chkTrimClockTimes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTrimClockTimes.Location = New System.Drawing.Point(13, 107)
        Me.chkTrimClockTimes.Name = "chkTrimClockTimes"
        Me.chkTrimClockTimes.Size = New System.Drawing.Size(104, 17)
        Me.chkTrimClockTimes.TabIndex = 10
        Me.chkTrimClockTimes.Text = "Trim Clocktimes"
        Me.chkTrimClockTimes.UseVisualStyleBackColor = True
        '
        'frmCleanup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "frmCleanup"
        Me.Text = "frmCleanup"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.grdSites, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.grdProcessing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents txtThreadCount As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkCheckOnly As System.Windows.Forms.CheckBox
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents grdSites As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkSelAll As System.Windows.Forms.CheckBox
    Friend WithEvents grdProcessing As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents chkTrimPayGroups As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrimTimesheets As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrimRosters As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrimQualifications As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeptsMissingInStaff As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrimClockTimes As System.Windows.Forms.CheckBox
End Class
End Namespace

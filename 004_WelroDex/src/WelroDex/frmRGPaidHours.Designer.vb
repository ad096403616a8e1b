Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGPaidHours
    Inherits frmRGBaseReport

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
        Me.tppreferences = New C1.Win.C1Command.C1DockingTabPage
        Me.chkHidePaidValue = New System.Windows.Forms.CheckBox
        Me.chkGroupByDept = New System.Windows.Forms.CheckBox
        Me.gbHoursTimes = New System.Windows.Forms.GroupBox
        Me.rdTimes = New System.Windows.Forms.RadioButton
        Me.rdHours = New System.Windows.Forms.RadioButton
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tppreferences.SuspendLayout()
        Me.gbHoursTimes.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tppreferences)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(873, 294)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tppreferences, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(873, 270)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(873, 50)
        '
        'tppreferences
        '
        Me.tppreferences.Controls.Add(Me.chkHidePaidValue)
        Me.tppreferences.Controls.Add(Me.chkGroupByDept)
        Me.tppreferences.Controls.Add(Me.gbHoursTimes)
        Me.tppreferences.Location = New System.Drawing.Point(0, 24)
        Me.tppreferences.Name = "tppreferences"
        Me.tppreferences.Size = New System.Drawing.Size(873, 270)
        Me.tppreferences.TabIndex = 2
        Me.tppreferences.Text = "Preferences"
        '
        'chkHidePaidValue
        '
        Me.chkHidePaidValue.AutoSize = True
        Me.chkHidePaidValue.BackColor = System.Drawing.Color.Transparent
        Me.chkHidePaidValue.Location = New System.Drawing.Point(16, 146)
        Me.chkHidePaidValue.Name = "chkHidePaidValue"
        Me.chkHidePaidValue.Size = New System.Drawing.Size(109, 17)
        Me.chkHidePaidValue.TabIndex = 13
        Me.chkHidePaidValue.Text = "Hide Paid $ Value"
        Me.chkHidePaidValue.UseVisualStyleBackColor = False
        Me.chkHidePaidValue.Visible = False
        '
        'chkGroupByDept
        '
        Me.chkGroupByDept.AutoSize = True
        Me.chkGroupByDept.BackColor = System.Drawing.Color.Transparent
        Me.chkGroupByDept.Location = New System.Drawing.Point(16, 108)
        Me.chkGroupByDept.Name = "chkGroupByDept"
        Me.chkGroupByDept.Size = New System.Drawing.Size(128, 17)
        Me.chkGroupByDept.TabIndex = 5
        Me.chkGroupByDept.Text = "Group by Department"
        Me.chkGroupByDept.UseVisualStyleBackColor = False
        '
        'gbHoursTimes
        '
        Me.gbHoursTimes.Controls.Add(Me.rdTimes)
        Me.gbHoursTimes.Controls.Add(Me.rdHours)
        Me.gbHoursTimes.Location = New System.Drawing.Point(16, 15)
        Me.gbHoursTimes.Name = "gbHoursTimes"
        Me.gbHoursTimes.Size = New System.Drawing.Size(200, 78)
        Me.gbHoursTimes.TabIndex = 12
        Me.gbHoursTimes.TabStop = False
        Me.gbHoursTimes.Text = "Display amounts as"
        '
        'rdTimes
        '
        Me.rdTimes.AutoSize = True
        Me.rdTimes.Location = New System.Drawing.Point(6, 45)
        Me.rdTimes.Name = "rdTimes"
        Me.rdTimes.Size = New System.Drawing.Size(79, 17)
        Me.rdTimes.TabIndex = 1
        Me.rdTimes.Text = "Time(hr:min)"
        Me.rdTimes.UseVisualStyleBackColor = True
        '
        'rdHours
        '
        Me.rdHours.AutoSize = True
        Me.rdHours.Checked = True
        Me.rdHours.Location = New System.Drawing.Point(7, 20)
        Me.rdHours.Name = "rdHours"
        Me.rdHours.Size = New System.Drawing.Size(79, 17)
        Me.rdHours.TabIndex = 0
        Me.rdHours.TabStop = True
        Me.rdHours.Text = "Time(Hours)"
        Me.rdHours.UseVisualStyleBackColor = True
        '
        'frmRGPaidHours
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(873, 496)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmRGPaidHours"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tppreferences.ResumeLayout(False)
        Me.tppreferences.PerformLayout()
        Me.gbHoursTimes.ResumeLayout(False)
        Me.gbHoursTimes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tppreferences As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents gbHoursTimes As System.Windows.Forms.GroupBox
    Friend WithEvents rdTimes As System.Windows.Forms.RadioButton
    Friend WithEvents rdHours As System.Windows.Forms.RadioButton
    Friend WithEvents chkGroupByDept As System.Windows.Forms.CheckBox
    Friend WithEvents chkHidePaidValue As System.Windows.Forms.CheckBox
End Class
End Namespace

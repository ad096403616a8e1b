Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGSales
    Inherits frmRGBaseReport

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents tpDisplayPref As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents rdWeekly As System.Windows.Forms.RadioButton
    Friend WithEvents RdDaily As System.Windows.Forms.RadioButton

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tpDisplayPref = New C1.Win.C1Command.C1DockingTabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdMonthly = New System.Windows.Forms.RadioButton()
        Me.rdWeekly = New System.Windows.Forms.RadioButton()
        Me.RdDaily = New System.Windows.Forms.RadioButton()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpDisplayPref.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpDisplayPref)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(867, 288)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpDisplayPref, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(867, 264)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(867, 50)
        '
        'tpDisplayPref
        '
        Me.tpDisplayPref.Controls.Add(Me.GroupBox1)
        Me.tpDisplayPref.Location = New System.Drawing.Point(0, 24)
        Me.tpDisplayPref.Name = StringTable.StringTable.GetMessageText(579008)
        Me.tpDisplayPref.Size = New System.Drawing.Size(867, 264)
        Me.tpDisplayPref.TabIndex = 2
        Me.tpDisplayPref.Text = StringTable.StringTable.GetMessageText(548092)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdMonthly)
        Me.GroupBox1.Controls.Add(Me.rdWeekly)
        Me.GroupBox1.Controls.Add(Me.RdDaily)
        Me.GroupBox1.Location = New System.Drawing.Point(29, 29)
        Me.GroupBox1.Name = StringTable.StringTable.GetMessageText(36428)
        Me.GroupBox1.Size = New System.Drawing.Size(353, 205)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = StringTable.StringTable.GetMessageText(579038)
        '
        'rdMonthly
        '
        Me.rdMonthly.AutoSize = True
        Me.rdMonthly.Location = New System.Drawing.Point(18, 82)
        Me.rdMonthly.Name = StringTable.StringTable.GetMessageText(579092)
        Me.rdMonthly.Size = New System.Drawing.Size(136, 17)
        Me.rdMonthly.TabIndex = 2
        Me.rdMonthly.Text = StringTable.StringTable.GetMessageText(579114)
        Me.rdMonthly.UseVisualStyleBackColor = True
        '
        'rdWeekly
        '
        Me.rdWeekly.AutoSize = True
        Me.rdWeekly.Location = New System.Drawing.Point(18, 57)
        Me.rdWeekly.Name = StringTable.StringTable.GetMessageText(579162)
        Me.rdWeekly.Size = New System.Drawing.Size(134, 17)
        Me.rdWeekly.TabIndex = 1
        Me.rdWeekly.Text = StringTable.StringTable.GetMessageText(579182)
        Me.rdWeekly.UseVisualStyleBackColor = True
        '
        'RdDaily
        '
        Me.RdDaily.AutoSize = True
        Me.RdDaily.Checked = True
        Me.RdDaily.Location = New System.Drawing.Point(18, 32)
        Me.RdDaily.Name = StringTable.StringTable.GetMessageText(579226)
        Me.RdDaily.Size = New System.Drawing.Size(48, 17)
        Me.RdDaily.TabIndex = 0
        Me.RdDaily.TabStop = True
        Me.RdDaily.Text = StringTable.StringTable.GetMessageText(579244)
        Me.RdDaily.UseVisualStyleBackColor = True
        '
        'frmRGSales
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(867, 490)
        Me.Name = StringTable.StringTable.GetMessageText(579258)
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpDisplayPref.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

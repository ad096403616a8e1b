Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGRosterBudgetReport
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

    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkGroupByDept As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkGroupByDept = New System.Windows.Forms.CheckBox()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.C1DockingTabPage1)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.SelectedIndex = 1
        Me.C1TabControl.Size = New System.Drawing.Size(1518, 589)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.C1DockingTabPage1, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(1518, 565)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(1518, 50)
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.chkGroupByDept)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(0, 24)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(1518, 565)
        Me.C1DockingTabPage1.TabIndex = 2
        Me.C1DockingTabPage1.Text = "Budgets By Wk"
        '
        'chkGroupByDept
        '
        Me.chkGroupByDept.AutoSize = True
        Me.chkGroupByDept.BackColor = System.Drawing.Color.Transparent
        Me.chkGroupByDept.Location = New System.Drawing.Point(34, 37)
        Me.chkGroupByDept.Name = "chkGroupByDept"
        Me.chkGroupByDept.Size = New System.Drawing.Size(128, 17)
        Me.chkGroupByDept.TabIndex = 5
        Me.chkGroupByDept.Text = "Group By Department"
        Me.chkGroupByDept.UseVisualStyleBackColor = False
        '
        'frmRGRosterBudgetReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1518, 791)
        Me.Name = "frmRGRosterBudgetReport"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.C1DockingTabPage1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace

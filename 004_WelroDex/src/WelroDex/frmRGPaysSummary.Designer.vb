Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGPaysSummary
#Region "Windows Form Designer generated code "
	<Global.System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents tppreferences As C1.Win.C1Command.C1DockingTabPage
	Friend WithEvents chkGroupByDept As System.Windows.Forms.CheckBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.tppreferences = New C1.Win.C1Command.C1DockingTabPage()
    Me.chkGroupByDept = New System.Windows.Forms.CheckBox()
    CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.C1TabControl.SuspendLayout()
    Me.tppreferences.SuspendLayout()
    Me.SuspendLayout()
    '
    'C1TabControl
    '
    Me.C1TabControl.Controls.Add(Me.tppreferences)
    Me.C1TabControl.ForeColor = System.Drawing.Color.Black
    Me.C1TabControl.Size = New System.Drawing.Size(1520, 659)
    Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
    Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
    Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
    Me.C1TabControl.Controls.SetChildIndex(Me.tppreferences, 0)
    '
    'ReportTab
    '
    Me.ReportTab.Size = New System.Drawing.Size(1520, 635)
    '
    '_pnltotals
    '
    Me._pnltotals.Size = New System.Drawing.Size(1520, 50)
    '
    'tppreferences
    '
    Me.tppreferences.Controls.Add(Me.chkGroupByDept)
    Me.tppreferences.Location = New System.Drawing.Point(0, 24)
    Me.tppreferences.Name = "tppreferences"
    Me.tppreferences.Size = New System.Drawing.Size(1520, 635)
    Me.tppreferences.TabIndex = 2
    Me.tppreferences.Text = "Preferences"
    '
    'chkGroupByDept
    '
    Me.chkGroupByDept.AutoSize = True
    Me.chkGroupByDept.BackColor = System.Drawing.Color.Transparent
    Me.chkGroupByDept.Location = New System.Drawing.Point(23, 41)
    Me.chkGroupByDept.Name = "chkGroupByDept"
    Me.chkGroupByDept.Size = New System.Drawing.Size(144, 19)
    Me.chkGroupByDept.TabIndex = 4
    Me.chkGroupByDept.Text = "Grp"
    Me.chkGroupByDept.UseVisualStyleBackColor = False
    '
    'frmRGPaysSummary
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.ClientSize = New System.Drawing.Size(1520, 793)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Name = "frmRGPaysSummary"
    Me.Text = "frmRGPaysSummary"
    CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
    Me.C1TabControl.ResumeLayout(False)
    Me.tppreferences.ResumeLayout(False)
    Me.tppreferences.PerformLayout()
    Me.ResumeLayout(False)

End Sub
#End Region
End Class
End Namespace

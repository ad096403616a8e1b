Namespace EndOfDayView
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EndOfDayTimesheetForm
    Inherits WelroDex.frmEndOfDay_API_Faster

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	Friend WithEvents pnlNewLook As System.Windows.Forms.Panel

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.pnlNewLook = New System.Windows.Forms.Panel
		Me.pnlNoDoubleClick.SuspendLayout()
		Me.pnlStaffAccruals.SuspendLayout()
		Me.grpStaffAccruals.SuspendLayout()
		Me.pnlTimes.SuspendLayout()
		Me.grpShow.SuspendLayout()
		Me.pnlHeadings.SuspendLayout()
		Me.grpNotes.SuspendLayout()
		Me.pnlNavigate.SuspendLayout()
		Me.pnlBottom.SuspendLayout()
		Me.pnlhidelabels.SuspendLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.pbnotepad, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'pnlNoDoubleClick
		'
		Me.pnlNoDoubleClick.Location = New System.Drawing.Point(100, 100)
		Me.pnlNoDoubleClick.Size = New System.Drawing.Size(173, 0)
		Me.pnlNoDoubleClick.Visible = False
		'
		'_pnlTimes
		'
		Me.pnlTimes.Dock = System.Windows.Forms.DockStyle.None
		Me.pnlTimes.Location = New System.Drawing.Point(100, 100)
		Me.pnlTimes.Size = New System.Drawing.Size(10, 10)
		Me.pnlTimes.Visible = False
		'
		'vscMain
		'
		Me.vscMain.Location = New System.Drawing.Point(-7, 0)
		Me.vscMain.Size = New System.Drawing.Size(17, 10)
		'
		'btnReloadSales
		'
		Me.btnReloadSales.Location = New System.Drawing.Point(771, -48)
		'
		'pnlHeadings
		'
		Me.pnlHeadings.Dock = System.Windows.Forms.DockStyle.None
		Me.pnlHeadings.Location = New System.Drawing.Point(100, 100)
		Me.pnlHeadings.Size = New System.Drawing.Size(10, 10)
		Me.pnlHeadings.Visible = False
		'
		'pnlNavigate
		'
		Me.pnlNavigate.Dock = System.Windows.Forms.DockStyle.None
		Me.pnlNavigate.Location = New System.Drawing.Point(100, 100)
		Me.pnlNavigate.Size = New System.Drawing.Size(10, 10)
		Me.pnlNavigate.Visible = False
		'
		'chkHideRoleDept
		'
		Me.chkHideRoleDept.Location = New System.Drawing.Point(421, -12)
		'
		'btnLockDay
		'
		Me.btnLockDay.Location = New System.Drawing.Point(-383, -36)
		'
		'chkFlipTimes
		'
		Me.chkFlipTimes.Location = New System.Drawing.Point(421, -29)
		'
		'btnPrintPeriod
		'
		Me.btnPrintPeriod.Location = New System.Drawing.Point(216, -37)
		'
		'btnPrintDay
		'
		Me.btnPrintDay.Location = New System.Drawing.Point(110, -37)
		'
		'btnReset
		'
		Me.btnReset.Location = New System.Drawing.Point(4, -37)
		'
		'btnCancel
		'
		Me.btnCancel.Location = New System.Drawing.Point(-140, -36)
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(-221, -36)
		'
		'pnlBottom
		'
		Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.None
		Me.pnlBottom.Location = New System.Drawing.Point(100, 100)
		Me.pnlBottom.Size = New System.Drawing.Size(10, 10)
		Me.pnlBottom.Visible = False
		'
		'lblInstruct
		'
		Me.lblInstruct.Dock = System.Windows.Forms.DockStyle.None
		Me.lblInstruct.Location = New System.Drawing.Point(100, 100)
		Me.lblInstruct.Size = New System.Drawing.Size(10, 10)
		Me.lblInstruct.Visible = False
		'
		'btnNextDay
		'
		Me.btnNextDay.Location = New System.Drawing.Point(79, 3)
		'
		'btnPreviousDay
		'
		Me.btnPreviousDay.Location = New System.Drawing.Point(-206, 3)
		'
		'ComboBox1
		'
		Me.ComboBox1.Location = New System.Drawing.Point(-307, 4)
		'
		'btnSaveAsIncomplete
		'
		Me.btnSaveAsIncomplete.Location = New System.Drawing.Point(-302, -36)
		'
		'pnlNewLook
		'
		Me.pnlNewLook.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pnlNewLook.Location = New System.Drawing.Point(0, 0)
		Me.pnlNewLook.Name = "pnlNewLook"
		Me.pnlNewLook.Size = New System.Drawing.Size(963, 238)
		Me.pnlNewLook.TabIndex = 69
		'
		'Timesheet_frmEndOfDay_Faster
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.ClientSize = New System.Drawing.Size(963, 238)
		Me.Controls.Add(Me.pnlNewLook)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.MaximumSize = New System.Drawing.Size(963, 238)
		Me.MinimumSize = New System.Drawing.Size(800, 238)
		Me.Name = "Timesheet_frmEndOfDay_Faster"
		Me.Text = "Timesheet_frmEndOfDay_Faster"
		Me.Controls.SetChildIndex(Me.pnlNavigate, 0)
		Me.Controls.SetChildIndex(Me.lblInstruct, 0)
		Me.Controls.SetChildIndex(Me.pnlBottom, 0)
		Me.Controls.SetChildIndex(Me.pnlHeadings, 0)
		Me.Controls.SetChildIndex(Me.pnlTimes, 0)
		Me.Controls.SetChildIndex(Me.pnlNoDoubleClick, 0)
		Me.Controls.SetChildIndex(Me.pnlNewLook, 0)
		Me.pnlNoDoubleClick.ResumeLayout(False)
		Me.pnlStaffAccruals.ResumeLayout(False)
		Me.pnlStaffAccruals.PerformLayout()
		Me.grpStaffAccruals.ResumeLayout(False)
		Me.pnlTimes.ResumeLayout(False)
		Me.grpShow.ResumeLayout(False)
		Me.grpShow.PerformLayout()
		Me.pnlHeadings.ResumeLayout(False)
		Me.pnlHeadings.PerformLayout()
		Me.grpNotes.ResumeLayout(False)
		Me.grpNotes.PerformLayout()
		Me.pnlNavigate.ResumeLayout(False)
		Me.pnlNavigate.PerformLayout()
		Me.pnlBottom.ResumeLayout(False)
		Me.pnlhidelabels.ResumeLayout(False)
		Me.pnlhidelabels.PerformLayout()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.pbnotepad, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
End Class
End Namespace

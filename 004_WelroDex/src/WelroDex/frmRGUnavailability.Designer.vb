Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmRGUnavailability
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
		Me.tpSelection = New C1.Win.C1Command.C1DockingTabPage()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
		Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
		Me.gbPortalstatus = New System.Windows.Forms.GroupBox()
		Me.chkPending = New System.Windows.Forms.CheckBox()
		Me.chkApproved = New System.Windows.Forms.CheckBox()
		Me.chkDeclined = New System.Windows.Forms.CheckBox()
		CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.C1TabControl.SuspendLayout()
		Me.tpSelection.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.gbPortalstatus.SuspendLayout()
		Me.SuspendLayout()
		'
		'C1TabControl
		'
		Me.C1TabControl.Controls.Add(Me.tpSelection)
		Me.C1TabControl.ForeColor = System.Drawing.Color.Black
		Me.C1TabControl.Size = New System.Drawing.Size(875, 364)
		Me.C1TabControl.VisualStyle = CType(3, C1.Win.C1Command.VisualStyle)
		Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
		Me.C1TabControl.Controls.SetChildIndex(Me.tpSelection, 0)
		'
		'ReportTab
		'
		Me.ReportTab.Size = New System.Drawing.Size(875, 340)
		'
		'_pnltotals
		'
		Me._pnltotals.Size = New System.Drawing.Size(875, 50)
		'
		'tpSelection
		'
		Me.tpSelection.Controls.Add(Me.gbPortalstatus)
		Me.tpSelection.Controls.Add(Me.GroupBox2)
		Me.tpSelection.Location = New System.Drawing.Point(0, 24)
		Me.tpSelection.Name = "tpSelection"
		Me.tpSelection.Size = New System.Drawing.Size(875, 340)
		Me.tpSelection.TabIndex = 2
		Me.tpSelection.Text = "Choose Options"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.rdSurnameFirstName)
		Me.GroupBox2.Controls.Add(Me.rdFirstSurname)
		Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(200, 78)
		Me.GroupBox2.TabIndex = 15
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Staff Name Format:"
		'
		'rdSurnameFirstName
		'
		Me.rdSurnameFirstName.AutoSize = True
		Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
		Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
		Me.rdSurnameFirstName.Size = New System.Drawing.Size(137, 19)
		Me.rdSurnameFirstName.TabIndex = 1
		Me.rdSurnameFirstName.Text = "Last Name"
		Me.rdSurnameFirstName.UseVisualStyleBackColor = True
		'
		'rdFirstSurname
		'
		Me.rdFirstSurname.AutoSize = True
		Me.rdFirstSurname.Checked = True
		Me.rdFirstSurname.Location = New System.Drawing.Point(7, 20)
		Me.rdFirstSurname.Name = "rdFirstSurname"
		Me.rdFirstSurname.Size = New System.Drawing.Size(134, 19)
		Me.rdFirstSurname.TabIndex = 0
		Me.rdFirstSurname.TabStop = True
		Me.rdFirstSurname.Text = "First name Surname"
		Me.rdFirstSurname.UseVisualStyleBackColor = True
		'
		'gbPortalstatus
		'
		Me.gbPortalstatus.Controls.Add(Me.chkDeclined)
		Me.gbPortalstatus.Controls.Add(Me.chkApproved)
		Me.gbPortalstatus.Controls.Add(Me.chkPending)
		Me.gbPortalstatus.Location = New System.Drawing.Point(13, 113)
		Me.gbPortalstatus.Name = "gbPortalstatus"
		Me.gbPortalstatus.Size = New System.Drawing.Size(344, 130)
		Me.gbPortalstatus.TabIndex = 16
		Me.gbPortalstatus.TabStop = False
		Me.gbPortalstatus.Text = "Portal Statuses"
		'
		'chkPending
		'
		Me.chkPending.AutoSize = True
		Me.chkPending.Location = New System.Drawing.Point(7, 20)
		Me.chkPending.Name = "chkPending"
		Me.chkPending.Size = New System.Drawing.Size(122, 19)
		Me.chkPending.TabIndex = 0
		Me.chkPending.Text = "Pending"
		Me.chkPending.UseVisualStyleBackColor = True
		'
		'chkApproved
		'
		Me.chkApproved.AutoSize = True
		Me.chkApproved.Location = New System.Drawing.Point(7, 45)
		Me.chkApproved.Name = "chkApproved"
		Me.chkApproved.Size = New System.Drawing.Size(77, 19)
		Me.chkApproved.TabIndex = 1
		Me.chkApproved.Text = "Approved"
		Me.chkApproved.UseVisualStyleBackColor = True
		'
		'chkDeclined
		'
		Me.chkDeclined.AutoSize = True
		Me.chkDeclined.Location = New System.Drawing.Point(7, 70)
		Me.chkDeclined.Name = "chkDeclined"
		Me.chkDeclined.Size = New System.Drawing.Size(75, 19)
		Me.chkDeclined.TabIndex = 2
		Me.chkDeclined.Text = "Declined"
		Me.chkDeclined.UseVisualStyleBackColor = True
		'
		'frmRGUnavailability
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.ClientSize = New System.Drawing.Size(875, 498)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Name = "frmRGUnavailability"
		Me.Text = ""
		CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
		Me.C1TabControl.ResumeLayout(False)
		Me.tpSelection.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.gbPortalstatus.ResumeLayout(False)
		Me.gbPortalstatus.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents tpSelection As C1.Win.C1Command.C1DockingTabPage
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
	Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
	Friend WithEvents gbPortalstatus As System.Windows.Forms.GroupBox
	Friend WithEvents chkDeclined As System.Windows.Forms.CheckBox
	Friend WithEvents chkApproved As System.Windows.Forms.CheckBox
	Friend WithEvents chkPending As System.Windows.Forms.CheckBox
End Class
End Namespace

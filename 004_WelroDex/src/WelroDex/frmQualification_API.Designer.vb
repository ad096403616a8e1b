Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQualification_API
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing Then
				If components IsNot Nothing Then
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmQualification_API))
		Me.cboSite = New System.Windows.Forms.ComboBox()
		Me.chkCentralControl = New System.Windows.Forms.CheckBox()
		Me.btnShowAll = New System.Windows.Forms.Button()
		Me.btnDelete = New System.Windows.Forms.Button()
		Me.btnCreateQualification = New System.Windows.Forms.Button()
		Me.btnEdit = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.grdQualifications = New WelroDex.uctGrid()
		Me.grdEmployee = New WelroDex.uctGrid()
		Me.SuspendLayout()
		'
		'cboSite
		'
		Me.cboSite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboSite.FormattingEnabled = True
		Me.cboSite.Location = New System.Drawing.Point(12, 218)
		Me.cboSite.Name = "cboSite"
		Me.cboSite.Size = New System.Drawing.Size(237, 21)
		Me.cboSite.TabIndex = 85
		Me.cboSite.Visible = False
		'
		'chkCentralControl
		'
		Me.chkCentralControl.AutoSize = True
		Me.chkCentralControl.Location = New System.Drawing.Point(18, 12)
		Me.chkCentralControl.Name = "chkCentralControl"
		Me.chkCentralControl.Size = New System.Drawing.Size(170, 17)
		Me.chkCentralControl.TabIndex = 84
		Me.chkCentralControl.Text = "Central Control"
		Me.chkCentralControl.UseVisualStyleBackColor = True
		'
		'btnShowAll
		'
		Me.btnShowAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.btnShowAll.Location = New System.Drawing.Point(18, 520)
		Me.btnShowAll.Name = "btnShowAll"
		Me.btnShowAll.Size = New System.Drawing.Size(75, 23)
		Me.btnShowAll.TabIndex = 83
		Me.btnShowAll.Text = "Show All"
		Me.btnShowAll.UseVisualStyleBackColor = True
		'
		'btnDelete
		'
		Me.btnDelete.Enabled = False
		Me.btnDelete.Location = New System.Drawing.Point(93, 189)
		Me.btnDelete.Name = "btnDelete"
		Me.btnDelete.Size = New System.Drawing.Size(75, 23)
		Me.btnDelete.TabIndex = 81
		Me.btnDelete.Text = "Delete"
		Me.btnDelete.UseVisualStyleBackColor = True
		'
		'btnCreateQualification
		'
		Me.btnCreateQualification.Location = New System.Drawing.Point(12, 189)
		Me.btnCreateQualification.Name = "btnCreateQualification"
		Me.btnCreateQualification.Size = New System.Drawing.Size(75, 23)
		Me.btnCreateQualification.TabIndex = 80
		Me.btnCreateQualification.Text = "Create"
		Me.btnCreateQualification.UseVisualStyleBackColor = True
		'
		'btnEdit
		'
		Me.btnEdit.Enabled = False
		Me.btnEdit.Location = New System.Drawing.Point(174, 189)
		Me.btnEdit.Name = "btnEdit"
		Me.btnEdit.Size = New System.Drawing.Size(75, 23)
		Me.btnEdit.TabIndex = 82
		Me.btnEdit.Text = "Edit"
		Me.btnEdit.UseVisualStyleBackColor = True
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.Location = New System.Drawing.Point(645, 520)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(87, 23)
		Me.btnCancel.TabIndex = 79
		Me.btnCancel.Text = "Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'btnOK
		'
		Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnOK.Location = New System.Drawing.Point(553, 520)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(86, 23)
		Me.btnOK.TabIndex = 78
		Me.btnOK.Text = "Ok"
		Me.btnOK.UseVisualStyleBackColor = True
		'
		'grdQualifications
		'
		Me.grdQualifications.AutoResizeColumns = False
		Me.grdQualifications.AutoSize = True
		Me.grdQualifications.Name = "grdQualifications"
		Me.grdQualifications.Location = New System.Drawing.Point(7, 38)
		Me.grdQualifications.Size = New System.Drawing.Size(549, 145)
		Me.grdQualifications.TabIndex = 77
		Me.grdQualifications.Tag = ""
		Me.grdQualifications.usrAllowColumnSort = False
		Me.grdQualifications.usrAllowMultiSelect = False
		Me.grdQualifications.usrAllowRowDrag = False
		Me.grdQualifications.usrColHeaderHeight = 20
		Me.grdQualifications.usrColWidthIsPercentage = False
		Me.grdQualifications.usrFrozenColumnCount = 1
		Me.grdQualifications.usrIncludeCommasInNumericValues = False
		Me.grdQualifications.usrRowHeaderWidth = 0
		Me.grdQualifications.usrRowHeight = 22
		Me.grdQualifications.usrScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.grdQualifications.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		'
		'grdEmployee
		'
		Me.grdEmployee.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.grdEmployee.AutoResizeColumns = False
		Me.grdEmployee.AutoSize = True
		Me.grdEmployee.Name = "grdEmployee"
		Me.grdEmployee.Location = New System.Drawing.Point(7, 247)
		Me.grdEmployee.Size = New System.Drawing.Size(725, 267)
		Me.grdEmployee.TabIndex = 76
		Me.grdEmployee.Tag = ""
		Me.grdEmployee.usrAllowColumnSort = False
		Me.grdEmployee.usrAllowMultiSelect = False
		Me.grdEmployee.usrAllowRowDrag = False
		Me.grdEmployee.usrColHeaderHeight = 20
		Me.grdEmployee.usrColWidthIsPercentage = False
		Me.grdEmployee.usrFrozenColumnCount = 1
		Me.grdEmployee.usrIncludeCommasInNumericValues = False
		Me.grdEmployee.usrRowHeaderWidth = 0
		Me.grdEmployee.usrRowHeight = 22
		Me.grdEmployee.usrScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.grdEmployee.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		'
		'frmQualification_API
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(738, 555)
		Me.Controls.Add(Me.cboSite)
		Me.Controls.Add(Me.chkCentralControl)
		Me.Controls.Add(Me.btnShowAll)
		Me.Controls.Add(Me.btnDelete)
		Me.Controls.Add(Me.btnCreateQualification)
		Me.Controls.Add(Me.btnEdit)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.grdQualifications)
		Me.Controls.Add(Me.grdEmployee)
		Me.MinimizeBox = False
		Me.Name = "frmQualification_API"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Qualifications"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents cboSite As System.Windows.Forms.ComboBox
	Public WithEvents chkCentralControl As System.Windows.Forms.CheckBox
	Public WithEvents btnShowAll As System.Windows.Forms.Button
	Public WithEvents btnDelete As System.Windows.Forms.Button
	Public WithEvents btnCreateQualification As System.Windows.Forms.Button
	Public WithEvents btnEdit As System.Windows.Forms.Button
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Public WithEvents btnOK As System.Windows.Forms.Button
	Public WithEvents grdQualifications As WelroDex.uctGrid
	Public WithEvents grdEmployee As WelroDex.uctGrid

	Private _staffList As ObsaTo.Core.StaffList
	Private _userSettings As ObsaTo.Core.UserSettings
	Private _currentUserSettings As ObsaTo.Core.UserSettings
	Private _payDetails As ObsaTo.Core.PayDetails
	Private _payDetails2 As ObsaTo.Core.PayDetails
	Private _isInitialized As Boolean
	Private _previousSiteIndex As Integer
	Private Shared _activeInstance As frmQualification_API

End Class
End Namespace

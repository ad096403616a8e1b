Namespace DaySelection2
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DaySelectionForm
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Friend WithEvents DayCheck0 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck1 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck3 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck4 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck5 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck6 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck13 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck12 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck11 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck10 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck9 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck8 As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck7 As System.Windows.Forms.CheckBox
    Friend WithEvents grpDays As System.Windows.Forms.GroupBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectNone As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.DayCheck0 = New System.Windows.Forms.CheckBox()
		Me.DayCheck1 = New System.Windows.Forms.CheckBox()
		Me.DayCheck2 = New System.Windows.Forms.CheckBox()
		Me.DayCheck3 = New System.Windows.Forms.CheckBox()
		Me.DayCheck4 = New System.Windows.Forms.CheckBox()
		Me.DayCheck5 = New System.Windows.Forms.CheckBox()
		Me.DayCheck6 = New System.Windows.Forms.CheckBox()
		Me.DayCheck13 = New System.Windows.Forms.CheckBox()
		Me.DayCheck12 = New System.Windows.Forms.CheckBox()
		Me.DayCheck11 = New System.Windows.Forms.CheckBox()
		Me.DayCheck10 = New System.Windows.Forms.CheckBox()
		Me.DayCheck9 = New System.Windows.Forms.CheckBox()
		Me.DayCheck8 = New System.Windows.Forms.CheckBox()
		Me.DayCheck7 = New System.Windows.Forms.CheckBox()
		Me.grpDays = New System.Windows.Forms.GroupBox()
		Me.btnSelectAll = New System.Windows.Forms.Button()
		Me.btnSelectNone = New System.Windows.Forms.Button()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.grpDays.SuspendLayout()
		Me.SuspendLayout()
		'
		'DayCheck0
		'
		Me.DayCheck0.AutoSize = True
		Me.DayCheck0.Checked = True
		Me.DayCheck0.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck0.Location = New System.Drawing.Point(15, 25)
		Me.DayCheck0.Name = "chkDay_0"
		Me.DayCheck0.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck0.TabIndex = 0
		Me.DayCheck0.Text = ""
		Me.DayCheck0.UseVisualStyleBackColor = True
		'
		'DayCheck1
		'
		Me.DayCheck1.AutoSize = True
		Me.DayCheck1.Checked = True
		Me.DayCheck1.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck1.Location = New System.Drawing.Point(15, 48)
		Me.DayCheck1.Name = "chkDay_1"
		Me.DayCheck1.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck1.TabIndex = 1
		Me.DayCheck1.Text = ""
		Me.DayCheck1.UseVisualStyleBackColor = True
		'
		'DayCheck2
		'
		Me.DayCheck2.AutoSize = True
		Me.DayCheck2.Checked = True
		Me.DayCheck2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck2.Location = New System.Drawing.Point(15, 71)
		Me.DayCheck2.Name = "chkDay_2"
		Me.DayCheck2.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck2.TabIndex = 2
		Me.DayCheck2.Text = ""
		Me.DayCheck2.UseVisualStyleBackColor = True
		'
		'DayCheck3
		'
		Me.DayCheck3.AutoSize = True
		Me.DayCheck3.Checked = True
		Me.DayCheck3.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck3.Location = New System.Drawing.Point(15, 94)
		Me.DayCheck3.Name = "chkDay_3"
		Me.DayCheck3.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck3.TabIndex = 3
		Me.DayCheck3.Text = ""
		Me.DayCheck3.UseVisualStyleBackColor = True
		'
		'DayCheck4
		'
		Me.DayCheck4.AutoSize = True
		Me.DayCheck4.Checked = True
		Me.DayCheck4.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck4.Location = New System.Drawing.Point(15, 117)
		Me.DayCheck4.Name = "chkDay_4"
		Me.DayCheck4.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck4.TabIndex = 4
		Me.DayCheck4.Text = ""
		Me.DayCheck4.UseVisualStyleBackColor = True
		'
		'DayCheck5
		'
		Me.DayCheck5.AutoSize = True
		Me.DayCheck5.Checked = True
		Me.DayCheck5.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck5.Location = New System.Drawing.Point(15, 140)
		Me.DayCheck5.Name = "chkDay_5"
		Me.DayCheck5.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck5.TabIndex = 5
		Me.DayCheck5.Text = ""
		Me.DayCheck5.UseVisualStyleBackColor = True
		'
		'DayCheck6
		'
		Me.DayCheck6.AutoSize = True
		Me.DayCheck6.Checked = True
		Me.DayCheck6.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck6.Location = New System.Drawing.Point(15, 163)
		Me.DayCheck6.Name = "chkDay_6"
		Me.DayCheck6.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck6.TabIndex = 6
		Me.DayCheck6.Text = ""
		Me.DayCheck6.UseVisualStyleBackColor = True
		'
		'DayCheck13
		'
		Me.DayCheck13.AutoSize = True
		Me.DayCheck13.Checked = True
		Me.DayCheck13.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck13.Location = New System.Drawing.Point(123, 163)
		Me.DayCheck13.Name = "chkDay_13"
		Me.DayCheck13.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck13.TabIndex = 13
		Me.DayCheck13.Text = ""
		Me.DayCheck13.UseVisualStyleBackColor = True
		'
		'DayCheck12
		'
		Me.DayCheck12.AutoSize = True
		Me.DayCheck12.Checked = True
		Me.DayCheck12.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck12.Location = New System.Drawing.Point(123, 140)
		Me.DayCheck12.Name = "chkDay_12"
		Me.DayCheck12.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck12.TabIndex = 12
		Me.DayCheck12.Text = ""
		Me.DayCheck12.UseVisualStyleBackColor = True
		'
		'DayCheck11
		'
		Me.DayCheck11.AutoSize = True
		Me.DayCheck11.Checked = True
		Me.DayCheck11.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck11.Location = New System.Drawing.Point(123, 117)
		Me.DayCheck11.Name = "chkDay_11"
		Me.DayCheck11.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck11.TabIndex = 11
		Me.DayCheck11.Text = ""
		Me.DayCheck11.UseVisualStyleBackColor = True
		'
		'DayCheck10
		'
		Me.DayCheck10.AutoSize = True
		Me.DayCheck10.Checked = True
		Me.DayCheck10.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck10.Location = New System.Drawing.Point(123, 94)
		Me.DayCheck10.Name = "chkDay_10"
		Me.DayCheck10.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck10.TabIndex = 10
		Me.DayCheck10.Text = ""
		Me.DayCheck10.UseVisualStyleBackColor = True
		'
		'DayCheck9
		'
		Me.DayCheck9.AutoSize = True
		Me.DayCheck9.Checked = True
		Me.DayCheck9.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck9.Location = New System.Drawing.Point(123, 71)
		Me.DayCheck9.Name = "chkDay_9"
		Me.DayCheck9.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck9.TabIndex = 9
		Me.DayCheck9.Text = ""
		Me.DayCheck9.UseVisualStyleBackColor = True
		'
		'DayCheck8
		'
		Me.DayCheck8.AutoSize = True
		Me.DayCheck8.Checked = True
		Me.DayCheck8.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck8.Location = New System.Drawing.Point(123, 48)
		Me.DayCheck8.Name = "chkDay_8"
		Me.DayCheck8.Size = New System.Drawing.Size(64, 17)
		Me.DayCheck8.TabIndex = 8
		Me.DayCheck8.Text = ""
		Me.DayCheck8.UseVisualStyleBackColor = True
		'
		'DayCheck7
		'
		Me.DayCheck7.AutoSize = True
		Me.DayCheck7.Checked = True
		Me.DayCheck7.CheckState = System.Windows.Forms.CheckState.Checked
		Me.DayCheck7.Location = New System.Drawing.Point(123, 25)
		Me.DayCheck7.Name = "chkDay_7"
		Me.DayCheck7.Size = New System.Drawing.Size(102, 17)
		Me.DayCheck7.TabIndex = 7
		Me.DayCheck7.Text = ""
		Me.DayCheck7.UseVisualStyleBackColor = True
		'
		'grpDays
		'
		Me.grpDays.Controls.Add(Me.btnSelectAll)
		Me.grpDays.Controls.Add(Me.btnSelectNone)
		Me.grpDays.Controls.Add(Me.DayCheck0)
		Me.grpDays.Controls.Add(Me.DayCheck13)
		Me.grpDays.Controls.Add(Me.DayCheck1)
		Me.grpDays.Controls.Add(Me.DayCheck12)
		Me.grpDays.Controls.Add(Me.DayCheck2)
		Me.grpDays.Controls.Add(Me.DayCheck11)
		Me.grpDays.Controls.Add(Me.DayCheck3)
		Me.grpDays.Controls.Add(Me.DayCheck10)
		Me.grpDays.Controls.Add(Me.DayCheck4)
		Me.grpDays.Controls.Add(Me.DayCheck9)
		Me.grpDays.Controls.Add(Me.DayCheck5)
		Me.grpDays.Controls.Add(Me.DayCheck8)
		Me.grpDays.Controls.Add(Me.DayCheck6)
		Me.grpDays.Controls.Add(Me.DayCheck7)
		Me.grpDays.Location = New System.Drawing.Point(12, 12)
		Me.grpDays.Name = "grpDays"
		Me.grpDays.Size = New System.Drawing.Size(274, 233)
		Me.grpDays.TabIndex = 0
		Me.grpDays.TabStop = False
		Me.grpDays.Text = ""
		'
		'btnSelectAll
		'
		Me.btnSelectAll.Location = New System.Drawing.Point(87, 195)
		Me.btnSelectAll.Name = "btnSelectAll"
		Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
		Me.btnSelectAll.TabIndex = 15
		Me.btnSelectAll.Text = "Select All"
		Me.btnSelectAll.UseVisualStyleBackColor = True
		'
		'btnSelectNone
		'
		Me.btnSelectNone.Location = New System.Drawing.Point(6, 195)
		Me.btnSelectNone.Name = "btnSelectNone"
		Me.btnSelectNone.Size = New System.Drawing.Size(75, 23)
		Me.btnSelectNone.TabIndex = 14
		Me.btnSelectNone.Text = "Select None"
		Me.btnSelectNone.UseVisualStyleBackColor = True
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(127, 251)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(75, 23)
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "OK"
		Me.btnOK.UseVisualStyleBackColor = True
		'
		'btnCancel
		'
		Me.btnCancel.Location = New System.Drawing.Point(208, 251)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'DaySelectionForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(299, 288)
		Me.ControlBox = False
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.grpDays)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DaySelectionForm"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = ""
		Me.grpDays.ResumeLayout(False)
		Me.grpDays.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
End Namespace

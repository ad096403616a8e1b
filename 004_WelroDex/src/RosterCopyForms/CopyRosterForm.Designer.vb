Namespace RosterCopyForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class CopyRosterForm
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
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
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnCopyDifferent As System.Windows.Forms.Button
	Friend WithEvents btnCopyThis As System.Windows.Forms.Button
	Friend WithEvents btnCopyRotating As System.Windows.Forms.Button
	Friend WithEvents btnCopyTemplate As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCopyDifferent = New System.Windows.Forms.Button()
        Me.btnCopyThis = New System.Windows.Forms.Button()
        Me.btnCopyRotating = New System.Windows.Forms.Button()
        Me.btnCopyTemplate = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCopyWeek1Week2 = New System.Windows.Forms.Button()
        Me.btnCopyWeek2Week1 = New System.Windows.Forms.Button()
        Me.btnSwap = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(24, 240)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(204, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnCopyDifferent
        '
        Me.btnCopyDifferent.Location = New System.Drawing.Point(24, 66)
        Me.btnCopyDifferent.Name = "btnCopyDifferent"
        Me.btnCopyDifferent.Size = New System.Drawing.Size(204, 23)
        Me.btnCopyDifferent.TabIndex = 1
        Me.btnCopyDifferent.Text = "Copy different Week ..."
        Me.btnCopyDifferent.UseVisualStyleBackColor = True
        '
        'btnCopyThis
        '
        Me.btnCopyThis.Location = New System.Drawing.Point(24, 37)
        Me.btnCopyThis.Name = "btnCopyThis"
        Me.btnCopyThis.Size = New System.Drawing.Size(204, 23)
        Me.btnCopyThis.TabIndex = 0
        Me.btnCopyThis.Text = "Copy this Week"
        Me.btnCopyThis.UseVisualStyleBackColor = True
        '
        'btnCopyRotating
        '
        Me.btnCopyRotating.Location = New System.Drawing.Point(24, 124)
        Me.btnCopyRotating.Name = "btnCopyRotating"
        Me.btnCopyRotating.Size = New System.Drawing.Size(204, 23)
        Me.btnCopyRotating.TabIndex = 3
        Me.btnCopyRotating.Text = "Copy to Rotating Rosters ..."
        Me.btnCopyRotating.UseVisualStyleBackColor = True
        '
        'btnCopyTemplate
        '
        Me.btnCopyTemplate.Location = New System.Drawing.Point(24, 95)
        Me.btnCopyTemplate.Name = "btnCopyTemplate"
        Me.btnCopyTemplate.Size = New System.Drawing.Size(204, 23)
        Me.btnCopyTemplate.TabIndex = 2
        Me.btnCopyTemplate.Text = "Copy this Week to Template"
        Me.btnCopyTemplate.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "I want to ..."
        '
        'btnCopyWeek1Week2
        '
        Me.btnCopyWeek1Week2.Location = New System.Drawing.Point(24, 153)
        Me.btnCopyWeek1Week2.Name = "btnCopyWeek1Week2"
        Me.btnCopyWeek1Week2.Size = New System.Drawing.Size(204, 23)
        Me.btnCopyWeek1Week2.TabIndex = 4
        Me.btnCopyWeek1Week2.Text = "Copy this Week to Week 2"
        Me.btnCopyWeek1Week2.UseVisualStyleBackColor = True
        '
        'btnCopyWeek2Week1
        '
        Me.btnCopyWeek2Week1.Location = New System.Drawing.Point(24, 182)
        Me.btnCopyWeek2Week1.Name = "btnCopyWeek2Week1"
        Me.btnCopyWeek2Week1.Size = New System.Drawing.Size(204, 23)
        Me.btnCopyWeek2Week1.TabIndex = 5
        Me.btnCopyWeek2Week1.Text = "Copy Week 2 to Week 1"
        Me.btnCopyWeek2Week1.UseVisualStyleBackColor = True
        '
        'btnSwap
        '
        Me.btnSwap.Location = New System.Drawing.Point(24, 211)
        Me.btnSwap.Name = "btnSwap"
        Me.btnSwap.Size = New System.Drawing.Size(204, 23)
        Me.btnSwap.TabIndex = 7
        Me.btnSwap.Text = "Swap Weeks"
        Me.btnSwap.UseVisualStyleBackColor = True
        '
        'frmDutyRosterCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(253, 281)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnSwap)
        Me.Controls.Add(Me.btnCopyWeek2Week1)
        Me.Controls.Add(Me.btnCopyWeek1Week2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCopyTemplate)
        Me.Controls.Add(Me.btnCopyRotating)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnCopyDifferent)
        Me.Controls.Add(Me.btnCopyThis)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDutyRosterCopy"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Copy ..."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCopyWeek1Week2 As System.Windows.Forms.Button
    Friend WithEvents btnCopyWeek2Week1 As System.Windows.Forms.Button
    Friend WithEvents btnSwap As System.Windows.Forms.Button
#End Region
End Class
End Namespace

Namespace DaySelection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DaySelectionForm
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents grpDays As System.Windows.Forms.GroupBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents Day5CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Day4CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Day3CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Day2CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Day1CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Day0CheckBox As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.grpDays = New System.Windows.Forms.GroupBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnSelect = New System.Windows.Forms.Button
        Me.Day5CheckBox = New System.Windows.Forms.CheckBox
        Me.Day4CheckBox = New System.Windows.Forms.CheckBox
        Me.Day3CheckBox = New System.Windows.Forms.CheckBox
        Me.Day2CheckBox = New System.Windows.Forms.CheckBox
        Me.Day1CheckBox = New System.Windows.Forms.CheckBox
        Me.Day0CheckBox = New System.Windows.Forms.CheckBox
        Me.grpDays.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(247, 120)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 34
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(166, 120)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 33
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpDays
        '
        Me.grpDays.Controls.Add(Me.btnClear)
        Me.grpDays.Controls.Add(Me.btnSelect)
        Me.grpDays.Controls.Add(Me.Day5CheckBox)
        Me.grpDays.Controls.Add(Me.Day4CheckBox)
        Me.grpDays.Controls.Add(Me.Day3CheckBox)
        Me.grpDays.Controls.Add(Me.Day2CheckBox)
        Me.grpDays.Controls.Add(Me.Day1CheckBox)
        Me.grpDays.Controls.Add(Me.Day0CheckBox)
        Me.grpDays.Location = New System.Drawing.Point(12, 12)
        Me.grpDays.Name = "grpDays"
        Me.grpDays.Size = New System.Drawing.Size(310, 100)
        Me.grpDays.TabIndex = 32
        Me.grpDays.TabStop = False
        Me.grpDays.Text = "Weekdays"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(183, 65)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 30
        Me.btnClear.Text = "Clear All"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(73, 65)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnSelect.TabIndex = 29
        Me.btnSelect.Text = "Select All"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'Day5CheckBox
        '
        Me.Day5CheckBox.AutoSize = True
        Me.Day5CheckBox.Checked = True
        Me.Day5CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Day5CheckBox.Location = New System.Drawing.Point(216, 42)
        Me.Day5CheckBox.Name = "chkDay_5"
        Me.Day5CheckBox.Size = New System.Drawing.Size(88, 17)
        Me.Day5CheckBox.TabIndex = 14
        Me.Day5CheckBox.Text = "Monday"
        Me.Day5CheckBox.UseVisualStyleBackColor = True
        '
        'Day4CheckBox
        '
        Me.Day4CheckBox.AutoSize = True
        Me.Day4CheckBox.Checked = True
        Me.Day4CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Day4CheckBox.Location = New System.Drawing.Point(115, 42)
        Me.Day4CheckBox.Name = "chkDay_4"
        Me.Day4CheckBox.Size = New System.Drawing.Size(88, 17)
        Me.Day4CheckBox.TabIndex = 13
        Me.Day4CheckBox.Text = "Monday"
        Me.Day4CheckBox.UseVisualStyleBackColor = True
        '
        'Day3CheckBox
        '
        Me.Day3CheckBox.AutoSize = True
        Me.Day3CheckBox.Checked = True
        Me.Day3CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Day3CheckBox.Location = New System.Drawing.Point(14, 42)
        Me.Day3CheckBox.Name = "chkDay_3"
        Me.Day3CheckBox.Size = New System.Drawing.Size(88, 17)
        Me.Day3CheckBox.TabIndex = 12
        Me.Day3CheckBox.Text = "Monday"
        Me.Day3CheckBox.UseVisualStyleBackColor = True
        '
        'Day2CheckBox
        '
        Me.Day2CheckBox.AutoSize = True
        Me.Day2CheckBox.Checked = True
        Me.Day2CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Day2CheckBox.Location = New System.Drawing.Point(216, 19)
        Me.Day2CheckBox.Name = "chkDay_2"
        Me.Day2CheckBox.Size = New System.Drawing.Size(88, 17)
        Me.Day2CheckBox.TabIndex = 11
        Me.Day2CheckBox.Text = "Monday"
        Me.Day2CheckBox.UseVisualStyleBackColor = True
        '
        'Day1CheckBox
        '
        Me.Day1CheckBox.AutoSize = True
        Me.Day1CheckBox.Checked = True
        Me.Day1CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Day1CheckBox.Location = New System.Drawing.Point(115, 19)
        Me.Day1CheckBox.Name = "chkDay_1"
        Me.Day1CheckBox.Size = New System.Drawing.Size(88, 17)
        Me.Day1CheckBox.TabIndex = 10
        Me.Day1CheckBox.Text = "Monday"
        Me.Day1CheckBox.UseVisualStyleBackColor = True
        '
        'Day0CheckBox
        '
        Me.Day0CheckBox.AutoSize = True
        Me.Day0CheckBox.Checked = True
        Me.Day0CheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Day0CheckBox.Location = New System.Drawing.Point(14, 19)
        Me.Day0CheckBox.Name = "chkDay_0"
        Me.Day0CheckBox.Size = New System.Drawing.Size(88, 17)
        Me.Day0CheckBox.TabIndex = 9
        Me.Day0CheckBox.Text = "Monday"
        Me.Day0CheckBox.UseVisualStyleBackColor = True
        '
        'DaySelectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(336, 156)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpDays)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Weekdays"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Weekdays"
        Me.grpDays.ResumeLayout(False)
        Me.grpDays.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

Namespace RosterDayPicker
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class DayPickerForm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FirstDayRadio = New System.Windows.Forms.RadioButton()
        Me.SecondDayRadio = New System.Windows.Forms.RadioButton()
        Me.ThirdDayRadio = New System.Windows.Forms.RadioButton()
        Me.FourthDayRadio = New System.Windows.Forms.RadioButton()
        Me.FifthDayRadio = New System.Windows.Forms.RadioButton()
        Me.SixthDayRadio = New System.Windows.Forms.RadioButton()
        Me.chkStaff = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.ThirteenthDayRadio = New System.Windows.Forms.RadioButton()
        Me.TwelfthDayRadio = New System.Windows.Forms.RadioButton()
        Me.EleventhDayRadio = New System.Windows.Forms.RadioButton()
        Me.TenthDayRadio = New System.Windows.Forms.RadioButton()
        Me.NinthDayRadio = New System.Windows.Forms.RadioButton()
        Me.EighthDayRadio = New System.Windows.Forms.RadioButton()
        Me.FourteenthDayRadio = New System.Windows.Forms.RadioButton()
        Me.SeventhDayRadio = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(170, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Copy From Day"
        '
        'FirstDayRadio
        '
        Me.FirstDayRadio.AutoSize = True
        Me.FirstDayRadio.Location = New System.Drawing.Point(16, 47)
        Me.FirstDayRadio.Name = "radDay_0"
        Me.FirstDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.FirstDayRadio.TabIndex = 1
        Me.FirstDayRadio.TabStop = True
        Me.FirstDayRadio.Text = "Day"
        Me.FirstDayRadio.UseVisualStyleBackColor = True
        '
        'SecondDayRadio
        '
        Me.SecondDayRadio.AutoSize = True
        Me.SecondDayRadio.Location = New System.Drawing.Point(16, 70)
        Me.SecondDayRadio.Name = "radDay_1"
        Me.SecondDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.SecondDayRadio.TabIndex = 2
        Me.SecondDayRadio.TabStop = True
        Me.SecondDayRadio.Text = "Day"
        Me.SecondDayRadio.UseVisualStyleBackColor = True
        '
        'ThirdDayRadio
        '
        Me.ThirdDayRadio.AutoSize = True
        Me.ThirdDayRadio.Location = New System.Drawing.Point(16, 93)
        Me.ThirdDayRadio.Name = "radDay_2"
        Me.ThirdDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.ThirdDayRadio.TabIndex = 3
        Me.ThirdDayRadio.TabStop = True
        Me.ThirdDayRadio.Text = "Day"
        Me.ThirdDayRadio.UseVisualStyleBackColor = True
        '
        'FourthDayRadio
        '
        Me.FourthDayRadio.AutoSize = True
        Me.FourthDayRadio.Location = New System.Drawing.Point(16, 116)
        Me.FourthDayRadio.Name = "radDay_3"
        Me.FourthDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.FourthDayRadio.TabIndex = 4
        Me.FourthDayRadio.TabStop = True
        Me.FourthDayRadio.Text = "Day"
        Me.FourthDayRadio.UseVisualStyleBackColor = True
        '
        'FifthDayRadio
        '
        Me.FifthDayRadio.AutoSize = True
        Me.FifthDayRadio.Location = New System.Drawing.Point(16, 139)
        Me.FifthDayRadio.Name = "radDay_4"
        Me.FifthDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.FifthDayRadio.TabIndex = 5
        Me.FifthDayRadio.TabStop = True
        Me.FifthDayRadio.Text = "Day"
        Me.FifthDayRadio.UseVisualStyleBackColor = True
        '
        'SixthDayRadio
        '
        Me.SixthDayRadio.AutoSize = True
        Me.SixthDayRadio.Location = New System.Drawing.Point(16, 162)
        Me.SixthDayRadio.Name = "radDay_5"
        Me.SixthDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.SixthDayRadio.TabIndex = 6
        Me.SixthDayRadio.TabStop = True
        Me.SixthDayRadio.Text = "Day"
        Me.SixthDayRadio.UseVisualStyleBackColor = True
        '
        'chkStaff
        '
        Me.chkStaff.AutoSize = True
        Me.chkStaff.Checked = True
        Me.chkStaff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStaff.Location = New System.Drawing.Point(53, 217)
        Me.chkStaff.Name = "chkStaff"
        Me.chkStaff.Size = New System.Drawing.Size(142, 17)
        Me.chkStaff.TabIndex = 7
        Me.chkStaff.Text = "Staff Name               Role"
        Me.chkStaff.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(181, 257)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 24
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(100, 257)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 23
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'ThirteenthDayRadio
        '
        Me.ThirteenthDayRadio.AutoSize = True
        Me.ThirteenthDayRadio.Location = New System.Drawing.Point(132, 162)
        Me.ThirteenthDayRadio.Name = "radDay_12"
        Me.ThirteenthDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.ThirteenthDayRadio.TabIndex = 12
        Me.ThirteenthDayRadio.TabStop = True
        Me.ThirteenthDayRadio.Text = "Day"
        Me.ThirteenthDayRadio.UseVisualStyleBackColor = True
        '
        'TwelfthDayRadio
        '
        Me.TwelfthDayRadio.AutoSize = True
        Me.TwelfthDayRadio.Location = New System.Drawing.Point(132, 139)
        Me.TwelfthDayRadio.Name = "radDay_11"
        Me.TwelfthDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.TwelfthDayRadio.TabIndex = 11
        Me.TwelfthDayRadio.TabStop = True
        Me.TwelfthDayRadio.Text = "Day"
        Me.TwelfthDayRadio.UseVisualStyleBackColor = True
        '
        'EleventhDayRadio
        '
        Me.EleventhDayRadio.AutoSize = True
        Me.EleventhDayRadio.Location = New System.Drawing.Point(132, 116)
        Me.EleventhDayRadio.Name = "radDay_10"
        Me.EleventhDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.EleventhDayRadio.TabIndex = 10
        Me.EleventhDayRadio.TabStop = True
        Me.EleventhDayRadio.Text = "Day"
        Me.EleventhDayRadio.UseVisualStyleBackColor = True
        '
        'TenthDayRadio
        '
        Me.TenthDayRadio.AutoSize = True
        Me.TenthDayRadio.Location = New System.Drawing.Point(132, 93)
        Me.TenthDayRadio.Name = "radDay_9"
        Me.TenthDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.TenthDayRadio.TabIndex = 9
        Me.TenthDayRadio.TabStop = True
        Me.TenthDayRadio.Text = "Day"
        Me.TenthDayRadio.UseVisualStyleBackColor = True
        '
        'NinthDayRadio
        '
        Me.NinthDayRadio.AutoSize = True
        Me.NinthDayRadio.Location = New System.Drawing.Point(132, 70)
        Me.NinthDayRadio.Name = "radDay_8"
        Me.NinthDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.NinthDayRadio.TabIndex = 8
        Me.NinthDayRadio.TabStop = True
        Me.NinthDayRadio.Text = "Day"
        Me.NinthDayRadio.UseVisualStyleBackColor = True
        '
        'EighthDayRadio
        '
        Me.EighthDayRadio.AutoSize = True
        Me.EighthDayRadio.Location = New System.Drawing.Point(132, 47)
        Me.EighthDayRadio.Name = "radDay_7"
        Me.EighthDayRadio.Size = New System.Drawing.Size(101, 17)
        Me.EighthDayRadio.TabIndex = 7
        Me.EighthDayRadio.TabStop = True
        Me.EighthDayRadio.Text = "Day Next Week"
        Me.EighthDayRadio.UseVisualStyleBackColor = True
        '
        'FourteenthDayRadio
        '
        Me.FourteenthDayRadio.AutoSize = True
        Me.FourteenthDayRadio.Location = New System.Drawing.Point(132, 185)
        Me.FourteenthDayRadio.Name = "radDay_13"
        Me.FourteenthDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.FourteenthDayRadio.TabIndex = 13
        Me.FourteenthDayRadio.TabStop = True
        Me.FourteenthDayRadio.Text = "Day"
        Me.FourteenthDayRadio.UseVisualStyleBackColor = True
        '
        'SeventhDayRadio
        '
        Me.SeventhDayRadio.AutoSize = True
        Me.SeventhDayRadio.Location = New System.Drawing.Point(16, 185)
        Me.SeventhDayRadio.Name = "radDay_6"
        Me.SeventhDayRadio.Size = New System.Drawing.Size(63, 17)
        Me.SeventhDayRadio.TabIndex = 25
        Me.SeventhDayRadio.TabStop = True
        Me.SeventhDayRadio.Text = "Day"
        Me.SeventhDayRadio.UseVisualStyleBackColor = True
        '
        'DayPickerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(268, 292)
        Me.ControlBox = False
        Me.Controls.Add(Me.SeventhDayRadio)
        Me.Controls.Add(Me.FourteenthDayRadio)
        Me.Controls.Add(Me.FirstDayRadio)
        Me.Controls.Add(Me.ThirteenthDayRadio)
        Me.Controls.Add(Me.SecondDayRadio)
        Me.Controls.Add(Me.TwelfthDayRadio)
        Me.Controls.Add(Me.EleventhDayRadio)
        Me.Controls.Add(Me.ThirdDayRadio)
        Me.Controls.Add(Me.TenthDayRadio)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.NinthDayRadio)
        Me.Controls.Add(Me.FourthDayRadio)
        Me.Controls.Add(Me.EighthDayRadio)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.FifthDayRadio)
        Me.Controls.Add(Me.chkStaff)
        Me.Controls.Add(Me.SixthDayRadio)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DayPickerForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DayPickerForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FirstDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SecondDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ThirdDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FourthDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FifthDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SixthDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents chkStaff As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ThirteenthDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TwelfthDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents EleventhDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TenthDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NinthDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents EighthDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents FourteenthDayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SeventhDayRadio As System.Windows.Forms.RadioButton
End Class
End Namespace

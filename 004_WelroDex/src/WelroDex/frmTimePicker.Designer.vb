Namespace WelroDex
Partial Class frmTimePicker
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkNextDay3 = New System.Windows.Forms.CheckBox()
        Me.chkNextDay2 = New System.Windows.Forms.CheckBox()
        Me.chkNextDay1 = New System.Windows.Forms.CheckBox()
        Me.lblNextDay = New System.Windows.Forms.Label()
        Me.lblNameAndDate = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblEndTime = New System.Windows.Forms.Label()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.dtpEndTime3 = New System.Windows.Forms.DateTimePicker()
        Me.dtpStartTime3 = New System.Windows.Forms.DateTimePicker()
        Me.dtpEndTime2 = New System.Windows.Forms.DateTimePicker()
        Me.dtpStartTime2 = New System.Windows.Forms.DateTimePicker()
        Me.dtpEndTime1 = New System.Windows.Forms.DateTimePicker()
        Me.dtpStartTime1 = New System.Windows.Forms.DateTimePicker()
        Me.chkNextDay4 = New System.Windows.Forms.CheckBox()
        Me.dtpEndTime4 = New System.Windows.Forms.DateTimePicker()
        Me.dtpStartTime4 = New System.Windows.Forms.DateTimePicker()
        Me.chkNextDay5 = New System.Windows.Forms.CheckBox()
        Me.dtpEndTime5 = New System.Windows.Forms.DateTimePicker()
        Me.dtpStartTime5 = New System.Windows.Forms.DateTimePicker()
        Me.SuspendLayout()
        '
        'chkNextDay3
        '
        Me.chkNextDay3.AutoSize = True
        Me.chkNextDay3.Location = New System.Drawing.Point(227, 119)
        Me.chkNextDay3.Name = StringTable.StringTable.GetMessageText(229672)
        Me.chkNextDay3.Size = New System.Drawing.Size(15, 14)
        Me.chkNextDay3.TabIndex = 44
        Me.chkNextDay3.UseVisualStyleBackColor = True
        Me.chkNextDay3.Visible = False
        '
        'chkNextDay2
        '
        Me.chkNextDay2.AutoSize = True
        Me.chkNextDay2.Location = New System.Drawing.Point(227, 92)
        Me.chkNextDay2.Name = CStr(GetBoxedInt(229698))
        Me.chkNextDay2.Size = New System.Drawing.Size(15, 14)
        Me.chkNextDay2.TabIndex = 43
        Me.chkNextDay2.UseVisualStyleBackColor = True
        Me.chkNextDay2.Visible = False
        '
        'chkNextDay1
        '
        Me.chkNextDay1.AutoSize = True
        Me.chkNextDay1.Location = New System.Drawing.Point(227, 66)
        Me.chkNextDay1.Name = CStr(GetBoxedInt(229724))
        Me.chkNextDay1.Size = New System.Drawing.Size(15, 14)
        Me.chkNextDay1.TabIndex = 42
        Me.chkNextDay1.UseVisualStyleBackColor = True
        Me.chkNextDay1.Visible = False
        '
        'lblNextDay
        '
        Me.lblNextDay.AutoSize = True
        Me.lblNextDay.ForeColor = System.Drawing.Color.Black
        Me.lblNextDay.Location = New System.Drawing.Point(212, 44)
        Me.lblNextDay.Name = StringTable.StringTable.GetMessageText(229750)
        Me.lblNextDay.Size = New System.Drawing.Size(51, 13)
        Me.lblNextDay.TabIndex = 41
        Me.lblNextDay.Text = CStr(GetBoxedInt(229774))
        Me.lblNextDay.Visible = False
        '
        'lblNameAndDate
        '
        Me.lblNameAndDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNameAndDate.Font = New System.Drawing.Font(CStr(GetBoxedInt(213860)), 10.0!)
        Me.lblNameAndDate.ForeColor = System.Drawing.Color.Black
        Me.lblNameAndDate.Location = New System.Drawing.Point(1, 1)
        Me.lblNameAndDate.Name = CStr(GetBoxedInt(229794))
        Me.lblNameAndDate.Size = New System.Drawing.Size(223, 39)
        Me.lblNameAndDate.TabIndex = 40
        Me.lblNameAndDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCancel
        '
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
        Me.btnCancel.Location = New System.Drawing.Point(137, 200)
        Me.btnCancel.Name = StringTable.StringTable.GetMessageText(210870)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 39
        Me.btnCancel.Text = StringTable.StringTable.GetMessageText(35228)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.ForeColor = System.Drawing.Color.Black
        Me.btnOK.Location = New System.Drawing.Point(56, 200)
        Me.btnOK.Name = CStr(GetBoxedInt(212892))
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 38
        Me.btnOK.Text = CStr(GetBoxedInt(16086))
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblEndTime
        '
        Me.lblEndTime.AutoSize = True
        Me.lblEndTime.ForeColor = System.Drawing.Color.Black
        Me.lblEndTime.Location = New System.Drawing.Point(117, 44)
        Me.lblEndTime.Name = CStr(GetBoxedInt(229826))
        Me.lblEndTime.Size = New System.Drawing.Size(52, 13)
        Me.lblEndTime.TabIndex = 37
        Me.lblEndTime.Text = CStr(GetBoxedInt(131680))
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.ForeColor = System.Drawing.Color.Black
        Me.lblStartTime.Location = New System.Drawing.Point(14, 44)
        Me.lblStartTime.Name = CStr(GetBoxedInt(229850))
        Me.lblStartTime.Size = New System.Drawing.Size(55, 13)
        Me.lblStartTime.TabIndex = 36
        Me.lblStartTime.Text = CStr(GetBoxedInt(131636))
        '
        'dtpEndTime3
        '
        Me.dtpEndTime3.CustomFormat = CStr(GetBoxedInt(222032))
        Me.dtpEndTime3.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEndTime3.Location = New System.Drawing.Point(120, 115)
        Me.dtpEndTime3.Name = CStr(GetBoxedInt(229878))
        Me.dtpEndTime3.ShowUpDown = True
        Me.dtpEndTime3.Size = New System.Drawing.Size(80, 20)
        Me.dtpEndTime3.TabIndex = 35
        '
        'dtpStartTime3
        '
        Me.dtpStartTime3.CustomFormat = CStr(GetBoxedInt(222032))
        Me.dtpStartTime3.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartTime3.Location = New System.Drawing.Point(17, 115)
        Me.dtpStartTime3.Name = CStr(GetBoxedInt(229904))
        Me.dtpStartTime3.ShowUpDown = True
        Me.dtpStartTime3.Size = New System.Drawing.Size(80, 20)
        Me.dtpStartTime3.TabIndex = 34
        '
        'dtpEndTime2
        '
        Me.dtpEndTime2.CustomFormat = CStr(GetBoxedInt(222032))
        Me.dtpEndTime2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEndTime2.Location = New System.Drawing.Point(120, 89)
        Me.dtpEndTime2.Name = StringTable.StringTable.GetMessageText(229934)
        Me.dtpEndTime2.ShowUpDown = True
        Me.dtpEndTime2.Size = New System.Drawing.Size(80, 20)
        Me.dtpEndTime2.TabIndex = 33
        '
        'dtpStartTime2
        '
        Me.dtpStartTime2.CustomFormat = StringTable.StringTable.GetMessageText(222032)
        Me.dtpStartTime2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartTime2.Location = New System.Drawing.Point(17, 89)
        Me.dtpStartTime2.Name = CStr(GetBoxedInt(229960))
        Me.dtpStartTime2.ShowUpDown = True
        Me.dtpStartTime2.Size = New System.Drawing.Size(80, 20)
        Me.dtpStartTime2.TabIndex = 32
        '
        'dtpEndTime1
        '
        Me.dtpEndTime1.CustomFormat = CStr(GetBoxedInt(222032))
        Me.dtpEndTime1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEndTime1.Location = New System.Drawing.Point(120, 63)
        Me.dtpEndTime1.Name = CStr(GetBoxedInt(229990))
        Me.dtpEndTime1.ShowUpDown = True
        Me.dtpEndTime1.Size = New System.Drawing.Size(80, 20)
        Me.dtpEndTime1.TabIndex = 31
        '
        'dtpStartTime1
        '
        Me.dtpStartTime1.CustomFormat = CStr(GetBoxedInt(222032))
        Me.dtpStartTime1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartTime1.Location = New System.Drawing.Point(17, 63)
        Me.dtpStartTime1.Name = CStr(GetBoxedInt(230016))
        Me.dtpStartTime1.ShowUpDown = True
        Me.dtpStartTime1.Size = New System.Drawing.Size(80, 20)
        Me.dtpStartTime1.TabIndex = 30
        '
        'chkNextDay4
        '
        Me.chkNextDay4.AutoSize = True
        Me.chkNextDay4.Location = New System.Drawing.Point(227, 145)
        Me.chkNextDay4.Name = CStr(GetBoxedInt(230046))
        Me.chkNextDay4.Size = New System.Drawing.Size(15, 14)
        Me.chkNextDay4.TabIndex = 47
        Me.chkNextDay4.UseVisualStyleBackColor = True
        Me.chkNextDay4.Visible = False
        '
        'dtpEndTime4
        '
        Me.dtpEndTime4.CustomFormat = CStr(GetBoxedInt(222032))
        Me.dtpEndTime4.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEndTime4.Location = New System.Drawing.Point(120, 141)
        Me.dtpEndTime4.Name = StringTable.StringTable.GetMessageText(230072)
        Me.dtpEndTime4.ShowUpDown = True
        Me.dtpEndTime4.Size = New System.Drawing.Size(80, 20)
        Me.dtpEndTime4.TabIndex = 46
        '
        'dtpStartTime4
        '
        Me.dtpStartTime4.CustomFormat = CStr(GetBoxedInt(222032))
        Me.dtpStartTime4.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartTime4.Location = New System.Drawing.Point(17, 141)
        Me.dtpStartTime4.Name = CStr(GetBoxedInt(230098))
        Me.dtpStartTime4.ShowUpDown = True
        Me.dtpStartTime4.Size = New System.Drawing.Size(80, 20)
        Me.dtpStartTime4.TabIndex = 45
        '
        'chkNextDay5
        '
        Me.chkNextDay5.AutoSize = True
        Me.chkNextDay5.Location = New System.Drawing.Point(227, 171)
        Me.chkNextDay5.Name = StringTable.StringTable.GetMessageText(230128)
        Me.chkNextDay5.Size = New System.Drawing.Size(15, 14)
        Me.chkNextDay5.TabIndex = 50
        Me.chkNextDay5.UseVisualStyleBackColor = True
        Me.chkNextDay5.Visible = False
        '
        'dtpEndTime5
        '
        Me.dtpEndTime5.CustomFormat = StringTable.StringTable.GetMessageText(222032)
        Me.dtpEndTime5.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEndTime5.Location = New System.Drawing.Point(120, 167)
        Me.dtpEndTime5.Name = CStr(GetBoxedInt(230154))
        Me.dtpEndTime5.ShowUpDown = True
        Me.dtpEndTime5.Size = New System.Drawing.Size(80, 20)
        Me.dtpEndTime5.TabIndex = 49
        '
        'dtpStartTime5
        '
        Me.dtpStartTime5.CustomFormat = StringTable.StringTable.GetMessageText(222032)
        Me.dtpStartTime5.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartTime5.Location = New System.Drawing.Point(17, 167)
        Me.dtpStartTime5.Name = CStr(GetBoxedInt(230180))
        Me.dtpStartTime5.ShowUpDown = True
        Me.dtpStartTime5.Size = New System.Drawing.Size(80, 20)
        Me.dtpStartTime5.TabIndex = 48
        '
        'frmTimePicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.IndianRed
        Me.ClientSize = New System.Drawing.Size(224, 235)
        Me.Controls.Add(Me.chkNextDay5)
        Me.Controls.Add(Me.dtpEndTime5)
        Me.Controls.Add(Me.dtpStartTime5)
        Me.Controls.Add(Me.chkNextDay4)
        Me.Controls.Add(Me.dtpEndTime4)
        Me.Controls.Add(Me.dtpStartTime4)
        Me.Controls.Add(Me.chkNextDay3)
        Me.Controls.Add(Me.chkNextDay2)
        Me.Controls.Add(Me.chkNextDay1)
        Me.Controls.Add(Me.lblNextDay)
        Me.Controls.Add(Me.lblNameAndDate)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblEndTime)
        Me.Controls.Add(Me.lblStartTime)
        Me.Controls.Add(Me.dtpEndTime3)
        Me.Controls.Add(Me.dtpStartTime3)
        Me.Controls.Add(Me.dtpEndTime2)
        Me.Controls.Add(Me.dtpStartTime2)
        Me.Controls.Add(Me.dtpEndTime1)
        Me.Controls.Add(Me.dtpStartTime1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmTimePicker"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = CStr(GetBoxedInt(230240))
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace

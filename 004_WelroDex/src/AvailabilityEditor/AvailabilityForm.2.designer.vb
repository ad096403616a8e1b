Namespace AvailabilityEditor
Partial Class AvailabilityForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._lblAvail_6 = New System.Windows.Forms.Label()
        Me._lblAvail_5 = New System.Windows.Forms.Label()
        Me._lblAvail_4 = New System.Windows.Forms.Label()
        Me._lblAvail_3 = New System.Windows.Forms.Label()
        Me._lblAvail_2 = New System.Windows.Forms.Label()
        Me._lblAvail_1 = New System.Windows.Forms.Label()
        Me._lblAvail_0 = New System.Windows.Forms.Label()
        Me.tbcDays = New System.Windows.Forms.TabControl()
        Me.DayTab0 = New System.Windows.Forms.TabPage()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.grpDay = New System.Windows.Forms.GroupBox()
        Me._radAnyTime = New System.Windows.Forms.RadioButton()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.lblAnd = New System.Windows.Forms.Label()
        Me.tmeEndTime = New System.Windows.Forms.DateTimePicker()
        Me.tmeStartTime = New System.Windows.Forms.DateTimePicker()
        Me._radOnly = New System.Windows.Forms.RadioButton()
        Me._radNotAtAll = New System.Windows.Forms.RadioButton()
        Me.DayTab1 = New System.Windows.Forms.TabPage()
        Me.DayTab2 = New System.Windows.Forms.TabPage()
        Me.DayTab3 = New System.Windows.Forms.TabPage()
        Me.DayTab4 = New System.Windows.Forms.TabPage()
        Me.DayTab5 = New System.Windows.Forms.TabPage()
        Me.DayTab6 = New System.Windows.Forms.TabPage()
        Me.grpStaff = New System.Windows.Forms.GroupBox()
        Me.cboStaff = New WelroDex.uctSortedCombo()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dteEnd = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dteStart = New System.Windows.Forms.DateTimePicker()
        Me.tbcDays.SuspendLayout()
        Me.DayTab0.SuspendLayout()
        Me.grpDay.SuspendLayout()
        Me.grpStaff.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_lblAvail_6
        '
        Me._lblAvail_6.BackColor = System.Drawing.Color.Lime
        Me._lblAvail_6.ForeColor = System.Drawing.Color.White
        Me._lblAvail_6.Location = New System.Drawing.Point(571, 94)
        Me._lblAvail_6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblAvail_6.Name = "_lblAvail_6"
        Me._lblAvail_6.Size = New System.Drawing.Size(85, 21)
        Me._lblAvail_6.TabIndex = 51
        Me._lblAvail_6.Text = "Available"
        Me._lblAvail_6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_lblAvail_5
        '
        Me._lblAvail_5.BackColor = System.Drawing.Color.Lime
        Me._lblAvail_5.ForeColor = System.Drawing.Color.White
        Me._lblAvail_5.Location = New System.Drawing.Point(480, 94)
        Me._lblAvail_5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblAvail_5.Name = "_lblAvail_5"
        Me._lblAvail_5.Size = New System.Drawing.Size(85, 21)
        Me._lblAvail_5.TabIndex = 50
        Me._lblAvail_5.Text = "Available"
        Me._lblAvail_5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_lblAvail_4
        '
        Me._lblAvail_4.BackColor = System.Drawing.Color.Lime
        Me._lblAvail_4.ForeColor = System.Drawing.Color.White
        Me._lblAvail_4.Location = New System.Drawing.Point(389, 94)
        Me._lblAvail_4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblAvail_4.Name = "_lblAvail_4"
        Me._lblAvail_4.Size = New System.Drawing.Size(85, 21)
        Me._lblAvail_4.TabIndex = 49
        Me._lblAvail_4.Text = "Available"
        Me._lblAvail_4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_lblAvail_3
        '
        Me._lblAvail_3.BackColor = System.Drawing.Color.Lime
        Me._lblAvail_3.ForeColor = System.Drawing.Color.White
        Me._lblAvail_3.Location = New System.Drawing.Point(299, 94)
        Me._lblAvail_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblAvail_3.Name = "_lblAvail_3"
        Me._lblAvail_3.Size = New System.Drawing.Size(85, 21)
        Me._lblAvail_3.TabIndex = 48
        Me._lblAvail_3.Text = "Available"
        Me._lblAvail_3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_lblAvail_2
        '
        Me._lblAvail_2.BackColor = System.Drawing.Color.Lime
        Me._lblAvail_2.ForeColor = System.Drawing.Color.White
        Me._lblAvail_2.Location = New System.Drawing.Point(208, 94)
        Me._lblAvail_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblAvail_2.Name = "_lblAvail_2"
        Me._lblAvail_2.Size = New System.Drawing.Size(85, 21)
        Me._lblAvail_2.TabIndex = 47
        Me._lblAvail_2.Text = "Available"
        Me._lblAvail_2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_lblAvail_1
        '
        Me._lblAvail_1.BackColor = System.Drawing.Color.Lime
        Me._lblAvail_1.ForeColor = System.Drawing.Color.White
        Me._lblAvail_1.Location = New System.Drawing.Point(117, 94)
        Me._lblAvail_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblAvail_1.Name = "_lblAvail_1"
        Me._lblAvail_1.Size = New System.Drawing.Size(85, 21)
        Me._lblAvail_1.TabIndex = 46
        Me._lblAvail_1.Text = "Available"
        Me._lblAvail_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '_lblAvail_0
        '
        Me._lblAvail_0.BackColor = System.Drawing.Color.Lime
        Me._lblAvail_0.ForeColor = System.Drawing.Color.White
        Me._lblAvail_0.Location = New System.Drawing.Point(27, 94)
        Me._lblAvail_0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblAvail_0.Name = "_lblAvail_0"
        Me._lblAvail_0.Size = New System.Drawing.Size(85, 21)
        Me._lblAvail_0.TabIndex = 45
        Me._lblAvail_0.Text = "Available"
        Me._lblAvail_0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbcDays
        '
        Me.tbcDays.Controls.Add(Me.DayTab0)
        Me.tbcDays.Controls.Add(Me.DayTab1)
        Me.tbcDays.Controls.Add(Me.DayTab2)
        Me.tbcDays.Controls.Add(Me.DayTab3)
        Me.tbcDays.Controls.Add(Me.DayTab4)
        Me.tbcDays.Controls.Add(Me.DayTab5)
        Me.tbcDays.Controls.Add(Me.DayTab6)
        Me.tbcDays.ItemSize = New System.Drawing.Size(68, 18)
        Me.tbcDays.Location = New System.Drawing.Point(21, 118)
        Me.tbcDays.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbcDays.Name = "tbcDays"
        Me.tbcDays.SelectedIndex = 0
        Me.tbcDays.Size = New System.Drawing.Size(653, 203)
        Me.tbcDays.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tbcDays.TabIndex = 44
        '
        'DayTab0
        '
        Me.DayTab0.BackColor = System.Drawing.Color.Transparent
        Me.DayTab0.Controls.Add(Me.btnCopy)
        Me.DayTab0.Controls.Add(Me.grpDay)
        Me.DayTab0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DayTab0.Location = New System.Drawing.Point(4, 22)
        Me.DayTab0.Margin = New System.Windows.Forms.Padding(0)
        Me.DayTab0.Name = "tabDay_0"
        Me.DayTab0.Size = New System.Drawing.Size(645, 177)
        Me.DayTab0.TabIndex = 0
        Me.DayTab0.Text = "SAT"
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(20, 130)
        Me.btnCopy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(173, 28)
        Me.btnCopy.TabIndex = 30
        Me.btnCopy.Text = "Copy to other days"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'grpDay
        '
        Me.grpDay.Controls.Add(Me._radAnyTime)
        Me.grpDay.Controls.Add(Me.cboType)
        Me.grpDay.Controls.Add(Me.lblAnd)
        Me.grpDay.Controls.Add(Me.tmeEndTime)
        Me.grpDay.Controls.Add(Me.tmeStartTime)
        Me.grpDay.Controls.Add(Me._radOnly)
        Me.grpDay.Controls.Add(Me._radNotAtAll)
        Me.grpDay.Location = New System.Drawing.Point(8, 7)
        Me.grpDay.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpDay.Name = "grpDay"
        Me.grpDay.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpDay.Size = New System.Drawing.Size(631, 116)
        Me.grpDay.TabIndex = 27
        Me.grpDay.TabStop = False
        '
        '_radAnyTime
        '
        Me._radAnyTime.AutoSize = True
        Me._radAnyTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me._radAnyTime.Location = New System.Drawing.Point(25, 80)
        Me._radAnyTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._radAnyTime.Name = "_radAnyTime"
        Me._radAnyTime.Size = New System.Drawing.Size(144, 21)
        Me._radAnyTime.TabIndex = 31
        Me._radAnyTime.TabStop = True
        Me._radAnyTime.Text = "at ANY time on:"
        Me._radAnyTime.UseVisualStyleBackColor = True
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.FormattingEnabled = True
        Me.cboType.Items.AddRange(New Object() {"Regular", "On Call", "Extra", "Uncertified"})
        Me.cboType.Location = New System.Drawing.Point(188, 50)
        Me.cboType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(171, 24)
        Me.cboType.TabIndex = 30
        '
        'lblAnd
        '
        Me.lblAnd.AutoSize = True
        Me.lblAnd.Location = New System.Drawing.Point(480, 54)
        Me.lblAnd.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAnd.Name = "lblAnd"
        Me.lblAnd.Size = New System.Drawing.Size(32, 17)
        Me.lblAnd.TabIndex = 29
        Me.lblAnd.Text = "AND"
        '
        'tmeEndTime
        '
        Me.tmeEndTime.CustomFormat = "hh:mm tt"
        Me.tmeEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.tmeEndTime.Location = New System.Drawing.Point(521, 49)
        Me.tmeEndTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tmeEndTime.Name = "tmeEndTime"
        Me.tmeEndTime.ShowUpDown = True
        Me.tmeEndTime.Size = New System.Drawing.Size(103, 22)
        Me.tmeEndTime.TabIndex = 28
        Me.tmeEndTime.Value = New Date(2006, 2, 14, 12, 0, 0, 0)
        '
        'tmeStartTime
        '
        Me.tmeStartTime.CustomFormat = "hh:mm tt"
        Me.tmeStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.tmeStartTime.Location = New System.Drawing.Point(368, 49)
        Me.tmeStartTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tmeStartTime.Name = "tmeStartTime"
        Me.tmeStartTime.ShowUpDown = True
        Me.tmeStartTime.Size = New System.Drawing.Size(103, 22)
        Me.tmeStartTime.TabIndex = 27
        Me.tmeStartTime.Value = New Date(2006, 2, 16, 12, 0, 0, 0)
        '
        '_radOnly
        '
        Me._radOnly.AutoSize = True
        Me._radOnly.ForeColor = System.Drawing.SystemColors.ControlText
        Me._radOnly.Location = New System.Drawing.Point(25, 52)
        Me._radOnly.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._radOnly.Name = "_radOnly"
        Me._radOnly.Size = New System.Drawing.Size(117, 21)
        Me._radOnly.TabIndex = 26
        Me._radOnly.TabStop = True
        Me._radOnly.Text = "from 5am, only"
        Me._radOnly.UseVisualStyleBackColor = True
        '
        '_radNotAtAll
        '
        Me._radNotAtAll.AutoSize = True
        Me._radNotAtAll.BackColor = System.Drawing.Color.Transparent
        Me._radNotAtAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me._radNotAtAll.Location = New System.Drawing.Point(25, 23)
        Me._radNotAtAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._radNotAtAll.Name = "_radNotAtAll"
        Me._radNotAtAll.Size = New System.Drawing.Size(141, 21)
        Me._radNotAtAll.TabIndex = 25
        Me._radNotAtAll.TabStop = True
        Me._radNotAtAll.Text = "did NOT work this day AT ALL"
        Me._radNotAtAll.UseVisualStyleBackColor = False
        '
        'DayTab1
        '
        Me.DayTab1.Location = New System.Drawing.Point(4, 22)
        Me.DayTab1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DayTab1.Name = "tabDay_1"
        Me.DayTab1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DayTab1.Size = New System.Drawing.Size(645, 177)
        Me.DayTab1.TabIndex = 1
        Me.DayTab1.Text = "SUN"
        Me.DayTab1.UseVisualStyleBackColor = True
        '
        'DayTab2
        '
        Me.DayTab2.Location = New System.Drawing.Point(4, 22)
        Me.DayTab2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DayTab2.Name = "tabDay_2"
        Me.DayTab2.Size = New System.Drawing.Size(645, 177)
        Me.DayTab2.TabIndex = 2
        Me.DayTab2.Text = "TUE"
        Me.DayTab2.UseVisualStyleBackColor = True
        '
        'DayTab3
        '
        Me.DayTab3.Location = New System.Drawing.Point(4, 22)
        Me.DayTab3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DayTab3.Name = "tabDay_3"
        Me.DayTab3.Size = New System.Drawing.Size(645, 177)
        Me.DayTab3.TabIndex = 3
        Me.DayTab3.Text = "MON"
        Me.DayTab3.UseVisualStyleBackColor = True
        '
        'DayTab4
        '
        Me.DayTab4.Location = New System.Drawing.Point(4, 22)
        Me.DayTab4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DayTab4.Name = "tabDay_4"
        Me.DayTab4.Size = New System.Drawing.Size(645, 177)
        Me.DayTab4.TabIndex = 4
        Me.DayTab4.Text = "WED"
        Me.DayTab4.UseVisualStyleBackColor = True
        '
        'DayTab5
        '
        Me.DayTab5.Location = New System.Drawing.Point(4, 22)
        Me.DayTab5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DayTab5.Name = "tabDay_5"
        Me.DayTab5.Size = New System.Drawing.Size(645, 177)
        Me.DayTab5.TabIndex = 5
        Me.DayTab5.Text = "THU"
        Me.DayTab5.UseVisualStyleBackColor = True
        '
        'DayTab6
        '
        Me.DayTab6.Location = New System.Drawing.Point(4, 22)
        Me.DayTab6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DayTab6.Name = "tabDay_6"
        Me.DayTab6.Size = New System.Drawing.Size(645, 177)
        Me.DayTab6.TabIndex = 6
        Me.DayTab6.Text = "FRI"
        Me.DayTab6.UseVisualStyleBackColor = True
        '
        'grpStaff
        '
        Me.grpStaff.Controls.Add(Me.cboStaff)
        Me.grpStaff.Location = New System.Drawing.Point(21, 15)
        Me.grpStaff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpStaff.Name = "grpStaff"
        Me.grpStaff.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpStaff.Size = New System.Drawing.Size(311, 63)
        Me.grpStaff.TabIndex = 43
        Me.grpStaff.TabStop = False
        Me.grpStaff.Text = "Staff"
        '
        'cboStaff
        '
        Me.cboStaff.Location = New System.Drawing.Point(25, 22)
        Me.cboStaff.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.cboStaff.MaximumSize = New System.Drawing.Size(667, 26)
        Me.cboStaff.MinimumSize = New System.Drawing.Size(27, 26)
        Me.cboStaff.Name = "cboStaff"
        Me.cboStaff.Size = New System.Drawing.Size(260, 26)
        Me.cboStaff.SortReverse = False
        Me.cboStaff.SortType = WelroDex.uctSortedCombo.SortTypes.STRING_SORT
        Me.cboStaff.TabIndex = 23
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(572, 350)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.TabIndex = 42
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(464, 350)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 28)
        Me.btnOK.TabIndex = 41
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dteEnd)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.dteStart)
        Me.GroupBox1.Location = New System.Drawing.Point(340, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(335, 63)
        Me.GroupBox1.TabIndex = 40
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dates"
        '
        'dteEnd
        '
        Me.dteEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dteEnd.Location = New System.Drawing.Point(193, 23)
        Me.dteEnd.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dteEnd.Name = "dteEnd"
        Me.dteEnd.Size = New System.Drawing.Size(117, 22)
        Me.dteEnd.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(152, 28)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "AND"
        '
        'dteStart
        '
        Me.dteStart.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dteStart.Location = New System.Drawing.Point(25, 23)
        Me.dteStart.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dteStart.Name = "dteStart"
        Me.dteStart.Size = New System.Drawing.Size(117, 22)
        Me.dteStart.TabIndex = 17
        '
        'calForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(691, 393)
        Me.ControlBox = False
        Me.Controls.Add(Me._lblAvail_6)
        Me.Controls.Add(Me._lblAvail_5)
        Me.Controls.Add(Me._lblAvail_4)
        Me.Controls.Add(Me._lblAvail_3)
        Me.Controls.Add(Me._lblAvail_2)
        Me.Controls.Add(Me._lblAvail_1)
        Me.Controls.Add(Me._lblAvail_0)
        Me.Controls.Add(Me.tbcDays)
        Me.Controls.Add(Me.grpStaff)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "calForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Day Resolution Form"
        Me.tbcDays.ResumeLayout(False)
        Me.DayTab0.ResumeLayout(False)
        Me.grpDay.ResumeLayout(False)
        Me.grpDay.PerformLayout()
        Me.grpStaff.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

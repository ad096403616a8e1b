Namespace ReportLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DayRosterForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpDays = New System.Windows.Forms.GroupBox()
        Me.chkDay_13 = New System.Windows.Forms.CheckBox()
        Me.chkDay_12 = New System.Windows.Forms.CheckBox()
        Me.chkDay_11 = New System.Windows.Forms.CheckBox()
        Me.chkDay_10 = New System.Windows.Forms.CheckBox()
        Me.chkDay_9 = New System.Windows.Forms.CheckBox()
        Me.chkDay_8 = New System.Windows.Forms.CheckBox()
        Me.chkDay_7 = New System.Windows.Forms.CheckBox()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.lblDept = New System.Windows.Forms.Label()
        Me.chkDay_6 = New System.Windows.Forms.CheckBox()
        Me.chkDay_5 = New System.Windows.Forms.CheckBox()
        Me.chkDay_4 = New System.Windows.Forms.CheckBox()
        Me.chkDay_3 = New System.Windows.Forms.CheckBox()
        Me.chkDay_2 = New System.Windows.Forms.CheckBox()
        Me.chkDay_1 = New System.Windows.Forms.CheckBox()
        Me.chkDay_0 = New System.Windows.Forms.CheckBox()
        Me.grpList = New System.Windows.Forms.GroupBox()
        Me.chkCopyNames = New System.Windows.Forms.CheckBox()
        Me.lstRosters = New System.Windows.Forms.ListBox()
        Me.cboDept = New WelroDex.uctComboboxChecklist()
        Me.grpDays.SuspendLayout()
        Me.grpList.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(429, 281)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 28
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(348, 281)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 27
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpDays
        '
        Me.grpDays.Controls.Add(Me.cboDept)
        Me.grpDays.Controls.Add(Me.chkDay_13)
        Me.grpDays.Controls.Add(Me.chkDay_12)
        Me.grpDays.Controls.Add(Me.chkDay_11)
        Me.grpDays.Controls.Add(Me.chkDay_10)
        Me.grpDays.Controls.Add(Me.chkDay_9)
        Me.grpDays.Controls.Add(Me.chkDay_8)
        Me.grpDays.Controls.Add(Me.chkDay_7)
        Me.grpDays.Controls.Add(Me.btnClearAll)
        Me.grpDays.Controls.Add(Me.btnSelectAll)
        Me.grpDays.Controls.Add(Me.lblDept)
        Me.grpDays.Controls.Add(Me.chkDay_6)
        Me.grpDays.Controls.Add(Me.chkDay_5)
        Me.grpDays.Controls.Add(Me.chkDay_4)
        Me.grpDays.Controls.Add(Me.chkDay_3)
        Me.grpDays.Controls.Add(Me.chkDay_2)
        Me.grpDays.Controls.Add(Me.chkDay_1)
        Me.grpDays.Controls.Add(Me.chkDay_0)
        Me.grpDays.Location = New System.Drawing.Point(226, 12)
        Me.grpDays.Name = "grpDays"
        Me.grpDays.Size = New System.Drawing.Size(243, 238)
        Me.grpDays.TabIndex = 26
        Me.grpDays.TabStop = False
        Me.grpDays.Text = "Copy To Days"
        '
        'chkDay_13
        '
        Me.chkDay_13.AutoSize = True
        Me.chkDay_13.Checked = True
        Me.chkDay_13.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_13.Location = New System.Drawing.Point(118, 184)
        Me.chkDay_13.Name = "chkDay_13"
        Me.chkDay_13.Size = New System.Drawing.Size(100, 17)
        Me.chkDay_13.TabIndex = 17
        Me.chkDay_13.Text = "Last Week"
        Me.chkDay_13.UseVisualStyleBackColor = True
        '
        'chkDay_12
        '
        Me.chkDay_12.AutoSize = True
        Me.chkDay_12.Checked = True
        Me.chkDay_12.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_12.Location = New System.Drawing.Point(118, 161)
        Me.chkDay_12.Name = "chkDay_12"
        Me.chkDay_12.Size = New System.Drawing.Size(106, 17)
        Me.chkDay_12.TabIndex = 16
        Me.chkDay_12.Text = "Next Week"
        Me.chkDay_12.UseVisualStyleBackColor = True
        '
        'chkDay_11
        '
        Me.chkDay_11.AutoSize = True
        Me.chkDay_11.Checked = True
        Me.chkDay_11.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_11.Location = New System.Drawing.Point(118, 138)
        Me.chkDay_11.Name = "chkDay_11"
        Me.chkDay_11.Size = New System.Drawing.Size(92, 17)
        Me.chkDay_11.TabIndex = 15
        Me.chkDay_11.Text = "Week + 3"
        Me.chkDay_11.UseVisualStyleBackColor = True
        '
        'chkDay_10
        '
        Me.chkDay_10.AutoSize = True
        Me.chkDay_10.Checked = True
        Me.chkDay_10.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_10.Location = New System.Drawing.Point(118, 115)
        Me.chkDay_10.Name = "chkDay_10"
        Me.chkDay_10.Size = New System.Drawing.Size(108, 17)
        Me.chkDay_10.TabIndex = 14
        Me.chkDay_10.Text = "Week + 2"
        Me.chkDay_10.UseVisualStyleBackColor = True
        '
        'chkDay_9
        '
        Me.chkDay_9.AutoSize = True
        Me.chkDay_9.Checked = True
        Me.chkDay_9.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_9.Location = New System.Drawing.Point(118, 92)
        Me.chkDay_9.Name = "chkDay_9"
        Me.chkDay_9.Size = New System.Drawing.Size(121, 17)
        Me.chkDay_9.TabIndex = 13
        Me.chkDay_9.Text = "Week + 1"
        Me.chkDay_9.UseVisualStyleBackColor = True
        '
        'chkDay_8
        '
        Me.chkDay_8.AutoSize = True
        Me.chkDay_8.Checked = True
        Me.chkDay_8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_8.Location = New System.Drawing.Point(118, 69)
        Me.chkDay_8.Name = "chkDay_8"
        Me.chkDay_8.Size = New System.Drawing.Size(105, 17)
        Me.chkDay_8.TabIndex = 12
        Me.chkDay_8.Text = "This Week"
        Me.chkDay_8.UseVisualStyleBackColor = True
        '
        'chkDay_7
        '
        Me.chkDay_7.AutoSize = True
        Me.chkDay_7.Checked = True
        Me.chkDay_7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_7.Location = New System.Drawing.Point(118, 46)
        Me.chkDay_7.Name = "chkDay_7"
        Me.chkDay_7.Size = New System.Drawing.Size(102, 17)
        Me.chkDay_7.TabIndex = 11
        Me.chkDay_7.Text = "Week - 1"
        Me.chkDay_7.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Location = New System.Drawing.Point(101, 208)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(75, 23)
        Me.btnClearAll.TabIndex = 10
        Me.btnClearAll.Text = "Clear All"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(20, 208)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 9
        Me.btnSelectAll.Text = "Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'lblDept
        '
        Me.lblDept.AutoSize = True
        Me.lblDept.Location = New System.Drawing.Point(20, 22)
        Me.lblDept.Name = "lblDept"
        Me.lblDept.Size = New System.Drawing.Size(65, 13)
        Me.lblDept.TabIndex = 8
        Me.lblDept.Text = "Label24"
        '
        'chkDay_6
        '
        Me.chkDay_6.AutoSize = True
        Me.chkDay_6.Checked = True
        Me.chkDay_6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_6.Location = New System.Drawing.Point(26, 184)
        Me.chkDay_6.Name = "chkDay_6"
        Me.chkDay_6.Size = New System.Drawing.Size(62, 17)
        Me.chkDay_6.TabIndex = 6
        Me.chkDay_6.Text = "Sunday"
        Me.chkDay_6.UseVisualStyleBackColor = True
        '
        'chkDay_5
        '
        Me.chkDay_5.AutoSize = True
        Me.chkDay_5.Checked = True
        Me.chkDay_5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_5.Location = New System.Drawing.Point(26, 161)
        Me.chkDay_5.Name = "chkDay_5"
        Me.chkDay_5.Size = New System.Drawing.Size(68, 17)
        Me.chkDay_5.TabIndex = 5
        Me.chkDay_5.Text = "Friday"
        Me.chkDay_5.UseVisualStyleBackColor = True
        '
        'chkDay_4
        '
        Me.chkDay_4.AutoSize = True
        Me.chkDay_4.Checked = True
        Me.chkDay_4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_4.Location = New System.Drawing.Point(26, 138)
        Me.chkDay_4.Name = "chkDay_4"
        Me.chkDay_4.Size = New System.Drawing.Size(54, 17)
        Me.chkDay_4.TabIndex = 4
        Me.chkDay_4.Text = "Saturday"
        Me.chkDay_4.UseVisualStyleBackColor = True
        '
        'chkDay_3
        '
        Me.chkDay_3.AutoSize = True
        Me.chkDay_3.Checked = True
        Me.chkDay_3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_3.Location = New System.Drawing.Point(26, 115)
        Me.chkDay_3.Name = "chkDay_3"
        Me.chkDay_3.Size = New System.Drawing.Size(70, 17)
        Me.chkDay_3.TabIndex = 3
        Me.chkDay_3.Text = "Monday"
        Me.chkDay_3.UseVisualStyleBackColor = True
        '
        'chkDay_2
        '
        Me.chkDay_2.AutoSize = True
        Me.chkDay_2.Checked = True
        Me.chkDay_2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_2.Location = New System.Drawing.Point(26, 92)
        Me.chkDay_2.Name = "chkDay_2"
        Me.chkDay_2.Size = New System.Drawing.Size(83, 17)
        Me.chkDay_2.TabIndex = 2
        Me.chkDay_2.Text = "Thursday"
        Me.chkDay_2.UseVisualStyleBackColor = True
        '
        'chkDay_1
        '
        Me.chkDay_1.AutoSize = True
        Me.chkDay_1.Checked = True
        Me.chkDay_1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_1.Location = New System.Drawing.Point(26, 69)
        Me.chkDay_1.Name = "chkDay_1"
        Me.chkDay_1.Size = New System.Drawing.Size(67, 17)
        Me.chkDay_1.TabIndex = 1
        Me.chkDay_1.Text = "Wednesday"
        Me.chkDay_1.UseVisualStyleBackColor = True
        '
        'chkDay_0
        '
        Me.chkDay_0.AutoSize = True
        Me.chkDay_0.Checked = True
        Me.chkDay_0.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDay_0.Location = New System.Drawing.Point(26, 46)
        Me.chkDay_0.Name = "chkDay_0"
        Me.chkDay_0.Size = New System.Drawing.Size(64, 17)
        Me.chkDay_0.TabIndex = 0
        Me.chkDay_0.Text = "Tuesday"
        Me.chkDay_0.UseVisualStyleBackColor = True
        '
        'grpList
        '
        Me.grpList.Controls.Add(Me.chkCopyNames)
        Me.grpList.Controls.Add(Me.lstRosters)
        Me.grpList.Location = New System.Drawing.Point(12, 12)
        Me.grpList.Name = "grpList"
        Me.grpList.Size = New System.Drawing.Size(208, 238)
        Me.grpList.TabIndex = 25
        Me.grpList.TabStop = False
        Me.grpList.Text = "Select Roster"
        '
        'chkCopyNames
        '
        Me.chkCopyNames.AutoSize = True
        Me.chkCopyNames.Checked = True
        Me.chkCopyNames.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCopyNames.ForeColor = System.Drawing.SystemColors.Highlight
        Me.chkCopyNames.Location = New System.Drawing.Point(11, 208)
        Me.chkCopyNames.Name = "chkCopyNames"
        Me.chkCopyNames.Size = New System.Drawing.Size(142, 17)
        Me.chkCopyNames.TabIndex = 5
        Me.chkCopyNames.Text = "Copy Names"
        Me.chkCopyNames.UseVisualStyleBackColor = True
        '
        'lstRosters
        '
        Me.lstRosters.FormattingEnabled = True
        Me.lstRosters.Location = New System.Drawing.Point(11, 19)
        Me.lstRosters.Name = "lstRosters"
        Me.lstRosters.Size = New System.Drawing.Size(142, 186)
        Me.lstRosters.TabIndex = 4
        '
        'cboDept
        '
        Me.cboDept.CheckOnClick = True
        Me.cboDept.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cboDept.DropDownHeight = 1
        Me.cboDept.FormattingEnabled = True
        Me.cboDept.IntegralHeight = False
        Me.cboDept.Location = New System.Drawing.Point(91, 19)
        Me.cboDept.Name = "cboDept"
        Me.cboDept.Size = New System.Drawing.Size(121, 21)
        Me.cboDept.TabIndex = 18
        Me.cboDept.ValueSeparator = ""
        '
        'DayRosterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(516, 316)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpDays)
        Me.Controls.Add(Me.grpList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DayRosterForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.grpDays.ResumeLayout(False)
        Me.grpDays.PerformLayout()
        Me.grpList.ResumeLayout(False)
        Me.grpList.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents grpDays As System.Windows.Forms.GroupBox
    Protected WithEvents btnClearAll As System.Windows.Forms.Button
    Protected WithEvents btnSelectAll As System.Windows.Forms.Button
    Protected WithEvents lblDept As System.Windows.Forms.Label
    Protected WithEvents chkDay_6 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_5 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_4 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_3 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_2 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_1 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_0 As System.Windows.Forms.CheckBox
    Protected WithEvents grpList As System.Windows.Forms.GroupBox
    Protected WithEvents chkCopyNames As System.Windows.Forms.CheckBox
    Protected WithEvents lstRosters As System.Windows.Forms.ListBox
    Protected WithEvents chkDay_13 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_12 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_11 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_10 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_9 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_8 As System.Windows.Forms.CheckBox
    Protected WithEvents chkDay_7 As System.Windows.Forms.CheckBox
    Protected WithEvents cboDept As WelroDex.uctComboboxChecklist
End Class
End Namespace

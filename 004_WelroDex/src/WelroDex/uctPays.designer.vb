Namespace WelroDex
Partial Class uctPays
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.grpCommands = New System.Windows.Forms.GroupBox()
        Me.lblDailyCost = New System.Windows.Forms.Label()
        Me.chkCostPerShift = New System.Windows.Forms.CheckBox()
        Me.lblDoubleClickNote = New System.Windows.Forms.Label()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.chkIncludeWorkedHoursOnly = New System.Windows.Forms.CheckBox()
        Me.radTimes = New System.Windows.Forms.RadioButton()
        Me.radHours = New System.Windows.Forms.RadioButton()
        Me.lblDailyHours = New System.Windows.Forms.Label()
        Me._lblDailyHoursHeading = New System.Windows.Forms.Label()
        Me._grpDay = New System.Windows.Forms.Panel()
        Me.tipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbcPays = New WelroDex.DraggableTabControl.DraggableTabControl()
        Me.tabHours = New System.Windows.Forms.TabPage()
        Me.lvwSummary = New System.Windows.Forms.ListView()
        Me.colStaffName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colMonday = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTuesday = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colWednesday = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colThursday = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colFriday = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colSaturday = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colSunday = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.grpCommands.SuspendLayout()
        Me.tbcPays.SuspendLayout()
        Me.tabHours.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCommands
        '
        Me.grpCommands.Controls.Add(Me.lblDailyCost)
        Me.grpCommands.Controls.Add(Me.chkCostPerShift)
        Me.grpCommands.Controls.Add(Me.lblDoubleClickNote)
        Me.grpCommands.Controls.Add(Me.txtNotes)
        Me.grpCommands.Controls.Add(Me.chkIncludeWorkedHoursOnly)
        Me.grpCommands.Controls.Add(Me.radTimes)
        Me.grpCommands.Controls.Add(Me.radHours)
        Me.grpCommands.Controls.Add(Me.lblDailyHours)
        Me.grpCommands.Controls.Add(Me._lblDailyHoursHeading)
        Me.grpCommands.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpCommands.Location = New System.Drawing.Point(0, 449)
        Me.grpCommands.Margin = New System.Windows.Forms.Padding(0)
        Me.grpCommands.Name = "grpCommands"
        Me.grpCommands.Size = New System.Drawing.Size(786, 72)
        Me.grpCommands.TabIndex = 260
        Me.grpCommands.TabStop = False
        '
        'lblDailyCost
        '
        Me.lblDailyCost.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDailyCost.AutoSize = True
        Me.lblDailyCost.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblDailyCost.Font = New System.Drawing.Font("Arial Black", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDailyCost.ForeColor = System.Drawing.Color.White
        Me.lblDailyCost.Location = New System.Drawing.Point(780, 42)
        Me.lblDailyCost.Name = "lblDailyCost"
        Me.lblDailyCost.Size = New System.Drawing.Size(0, 20)
        Me.lblDailyCost.TabIndex = 279
        Me.lblDailyCost.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkCostPerShift
        '
        Me.chkCostPerShift.AutoSize = True
        Me.chkCostPerShift.Location = New System.Drawing.Point(159, 16)
        Me.chkCostPerShift.Name = "chkCostPerShift"
        Me.chkCostPerShift.Size = New System.Drawing.Size(116, 17)
        Me.chkCostPerShift.TabIndex = 277
        Me.chkCostPerShift.Text = "Show Cost Per Shift"
        Me.chkCostPerShift.UseVisualStyleBackColor = True
        '
        'lblDoubleClickNote
        '
        Me.lblDoubleClickNote.AutoSize = True
        Me.lblDoubleClickNote.Location = New System.Drawing.Point(9, 56)
        Me.lblDoubleClickNote.Name = "lblDoubleClickNote"
        Me.lblDoubleClickNote.Size = New System.Drawing.Size(130, 13)
        Me.lblDoubleClickNote.TabIndex = 276
        Me.lblDoubleClickNote.Text = "Double click a cell in the hour summary table to open its cost breakdown screen."
        '
        'txtNotes
        '
        Me.txtNotes.Location = New System.Drawing.Point(6, 17)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ReadOnly = True
        Me.txtNotes.Size = New System.Drawing.Size(143, 37)
        Me.txtNotes.TabIndex = 275
        '
        'chkIncludeWorkedHoursOnly
        '
        Me.chkIncludeWorkedHoursOnly.Checked = True
        Me.chkIncludeWorkedHoursOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeWorkedHoursOnly.Location = New System.Drawing.Point(159, 34)
        Me.chkIncludeWorkedHoursOnly.Name = "chkIncludeWorkedHoursOnly"
        Me.chkIncludeWorkedHoursOnly.Size = New System.Drawing.Size(124, 34)
        Me.chkIncludeWorkedHoursOnly.TabIndex = 274
        Me.chkIncludeWorkedHoursOnly.Text = "Include Worked Hours Only"
        Me.chkIncludeWorkedHoursOnly.UseVisualStyleBackColor = True
        Me.chkIncludeWorkedHoursOnly.Visible = False
        '
        'radTimes
        '
        Me.radTimes.AutoSize = True
        Me.radTimes.Location = New System.Drawing.Point(298, 42)
        Me.radTimes.Name = "radTimes"
        Me.radTimes.Size = New System.Drawing.Size(79, 17)
        Me.radTimes.TabIndex = 273
        Me.radTimes.Text = "Show Times"
        Me.radTimes.UseVisualStyleBackColor = True
        Me.radTimes.Visible = False
        '
        'radHours
        '
        Me.radHours.AutoSize = True
        Me.radHours.Checked = True
        Me.radHours.Location = New System.Drawing.Point(298, 16)
        Me.radHours.Name = "radHours"
        Me.radHours.Size = New System.Drawing.Size(81, 17)
        Me.radHours.TabIndex = 272
        Me.radHours.TabStop = True
        Me.radHours.Text = "Show Hours"
        Me.radHours.UseVisualStyleBackColor = True
        Me.radHours.Visible = False
        '
        'lblDailyHours
        '
        Me.lblDailyHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDailyHours.AutoSize = True
        Me.lblDailyHours.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblDailyHours.Font = New System.Drawing.Font("Arial Black", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDailyHours.ForeColor = System.Drawing.Color.White
        Me.lblDailyHours.Location = New System.Drawing.Point(780, 17)
        Me.lblDailyHours.Name = "lblDailyHours"
        Me.lblDailyHours.Size = New System.Drawing.Size(0, 20)
        Me.lblDailyHours.TabIndex = 258
        Me.lblDailyHours.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_lblDailyHoursHeading
        '
        Me._lblDailyHoursHeading.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblDailyHoursHeading.BackColor = System.Drawing.SystemColors.Control
        Me._lblDailyHoursHeading.Font = New System.Drawing.Font("Arial Black", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDailyHoursHeading.ForeColor = System.Drawing.SystemColors.Highlight
        Me._lblDailyHoursHeading.Location = New System.Drawing.Point(383, 17)
        Me._lblDailyHoursHeading.Name = "_lblDailyHoursHeading"
        Me._lblDailyHoursHeading.Size = New System.Drawing.Size(391, 23)
        Me._lblDailyHoursHeading.TabIndex = 257
        Me._lblDailyHoursHeading.Text = ""
        Me._lblDailyHoursHeading.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_grpDay
        '
        Me._grpDay.BackColor = System.Drawing.SystemColors.Window
        Me._grpDay.Dock = System.Windows.Forms.DockStyle.Fill
        Me._grpDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me._grpDay.Location = New System.Drawing.Point(0, 0)
        Me._grpDay.Margin = New System.Windows.Forms.Padding(0)
        Me._grpDay.Name = "_grpDay"
        Me._grpDay.Size = New System.Drawing.Size(786, 449)
        Me._grpDay.TabIndex = 261
        '
        'tbcPays
        '
        Me.tbcPays.Controls.Add(Me.tabHours)
        Me.tbcPays.Controls.Add(Me.TabPage1)
        Me.tbcPays.Cursor = System.Windows.Forms.Cursors.Default
        Me.tbcPays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcPays.Location = New System.Drawing.Point(0, 0)
        Me.tbcPays.Name = "tbcPays"
        Me.tbcPays.SelectedIndex = 0
        Me.tbcPays.Size = New System.Drawing.Size(786, 449)
        Me.tbcPays.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tbcPays.TabIndex = 259
        '
        'tabHours
        '
        Me.tabHours.Controls.Add(Me.lvwSummary)
        Me.tabHours.Location = New System.Drawing.Point(4, 22)
        Me.tabHours.Name = "tabHours"
        Me.tabHours.Size = New System.Drawing.Size(778, 423)
        Me.tabHours.TabIndex = 0
        Me.tabHours.Text = "Hours"
        Me.tabHours.UseVisualStyleBackColor = True
        '
        'lvwSummary
        '
        Me.lvwSummary.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwSummary.BackColor = System.Drawing.SystemColors.Window
        Me.lvwSummary.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colStaffName, Me.colMonday, Me.colTuesday, Me.colWednesday, Me.colThursday, Me.colFriday, Me.colSaturday, Me.colSunday})
        Me.lvwSummary.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwSummary.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvwSummary.FullRowSelect = True
        Me.lvwSummary.GridLines = True
        Me.lvwSummary.HideSelection = False
        Me.lvwSummary.Location = New System.Drawing.Point(8, 7)
        Me.lvwSummary.MultiSelect = False
        Me.lvwSummary.Name = "lvwSummary"
        Me.lvwSummary.Size = New System.Drawing.Size(762, 403)
        Me.lvwSummary.TabIndex = 259
        Me.lvwSummary.UseCompatibleStateImageBehavior = False
        Me.lvwSummary.View = System.Windows.Forms.View.Details
        '
        'colStaffName
        '
        Me.colStaffName.Text = "Staff name"
        Me.colStaffName.Width = 128
        '
        'colMonday
        '
        Me.colMonday.Text = "Monday"
        Me.colMonday.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colMonday.Width = 82
        '
        'colTuesday
        '
        Me.colTuesday.Text = "Tuesday"
        Me.colTuesday.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colTuesday.Width = 82
        '
        'colWednesday
        '
        Me.colWednesday.Text = "Wednesday"
        Me.colWednesday.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colWednesday.Width = 82
        '
        'colThursday
        '
        Me.colThursday.Text = "Thursday"
        Me.colThursday.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colThursday.Width = 82
        '
        'colFriday
        '
        Me.colFriday.Text = "Friday"
        Me.colFriday.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colFriday.Width = 82
        '
        'colSaturday
        '
        Me.colSaturday.Text = "Saturday"
        Me.colSaturday.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colSaturday.Width = 82
        '
        'colSunday
        '
        Me.colSunday.Text = "Sunday"
        Me.colSunday.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colSunday.Width = 82
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(778, 423)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Monday"
        '
        'uctPays
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tbcPays)
        Me.Controls.Add(Me._grpDay)
        Me.Controls.Add(Me.grpCommands)
        Me.Name = "uctPays"
        Me.Size = New System.Drawing.Size(786, 521)
        Me.grpCommands.ResumeLayout(False)
        Me.grpCommands.PerformLayout()
        Me.tbcPays.ResumeLayout(False)
        Me.tabHours.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

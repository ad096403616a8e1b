Imports WelroDex.DraggableTabControl

Namespace WelroDex
Partial Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.grpCommands = New System.Windows.Forms.GroupBox()
        Me.lblChildCount = New System.Windows.Forms.Label()
        Me.updChildrenPerDay = New System.Windows.Forms.NumericUpDown()
        Me.lblDailyCost = New System.Windows.Forms.Label()
        Me.chkCostPerShift = New System.Windows.Forms.CheckBox()
        Me.radTimes = New System.Windows.Forms.RadioButton()
        Me.radHours = New System.Windows.Forms.RadioButton()
        Me.txtDailyNotes = New System.Windows.Forms.TextBox()
        Me.lblDailyNotes = New System.Windows.Forms.Label()
        Me.btnCopyFrom = New System.Windows.Forms.Button()
        Me.btnClearDay = New System.Windows.Forms.Button()
        Me.lblDailyHours = New System.Windows.Forms.Label()
        Me._lblDailyHoursHeading = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpDay = New System.Windows.Forms.GroupBox()
        Me.tmrHidePanel = New System.Windows.Forms.Timer(Me.components)
        Me.tbcRoster = New WelroDex.DraggableTabControl.DraggableTabControl()
        Me.tabMonday = New System.Windows.Forms.TabPage()
        Me.tabHours = New System.Windows.Forms.TabPage()
        Me.lvwSummary = New System.Windows.Forms.ListView()
        Me.colStaffName = New System.Windows.Forms.ColumnHeader()
        Me.colMonday = New System.Windows.Forms.ColumnHeader()
        Me.colTuesday = New System.Windows.Forms.ColumnHeader()
        Me.colWednesday = New System.Windows.Forms.ColumnHeader()
        Me.colThursday = New System.Windows.Forms.ColumnHeader()
        Me.colFriday = New System.Windows.Forms.ColumnHeader()
        Me.colSaturday = New System.Windows.Forms.ColumnHeader()
        Me.colSunday = New System.Windows.Forms.ColumnHeader()
        Me.grpCommands.SuspendLayout()
        CType(Me.updChildrenPerDay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcRoster.SuspendLayout()
        Me.tabHours.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCommands
        '
        Me.grpCommands.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCommands.Controls.Add(Me.lblChildCount)
        Me.grpCommands.Controls.Add(Me.updChildrenPerDay)
        Me.grpCommands.Controls.Add(Me.lblDailyCost)
        Me.grpCommands.Controls.Add(Me.chkCostPerShift)
        Me.grpCommands.Controls.Add(Me.radTimes)
        Me.grpCommands.Controls.Add(Me.radHours)
        Me.grpCommands.Controls.Add(Me.txtDailyNotes)
        Me.grpCommands.Controls.Add(Me.lblDailyNotes)
        Me.grpCommands.Controls.Add(Me.btnCopyFrom)
        Me.grpCommands.Controls.Add(Me.btnClearDay)
        Me.grpCommands.Controls.Add(Me.lblDailyHours)
        Me.grpCommands.Controls.Add(Me._lblDailyHoursHeading)
        Me.grpCommands.Location = New System.Drawing.Point(6, 442)
        Me.grpCommands.Name = "grpCommands"
        Me.grpCommands.Size = New System.Drawing.Size(658, 72)
        Me.grpCommands.TabIndex = 257
        Me.grpCommands.TabStop = False
        '
        'lblChildCount
        '
        Me.lblChildCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblChildCount.AutoSize = True
        Me.lblChildCount.Location = New System.Drawing.Point(393, 50)
        Me.lblChildCount.Name = "lblChildCount"
        Me.lblChildCount.Size = New System.Drawing.Size(85, 13)
        Me.lblChildCount.TabIndex = 277
        Me.lblChildCount.Text = "children enrolled:"
        '
        'updChildrenPerDay
        '
        Me.updChildrenPerDay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.updChildrenPerDay.Location = New System.Drawing.Point(328, 47)
        Me.updChildrenPerDay.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.updChildrenPerDay.Name = "updChildrenPerDay"
        Me.updChildrenPerDay.Size = New System.Drawing.Size(61, 20)
        Me.updChildrenPerDay.TabIndex = 276
        '
        'lblDailyCost
        '
        Me.lblDailyCost.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDailyCost.AutoSize = True
        Me.lblDailyCost.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblDailyCost.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDailyCost.ForeColor = System.Drawing.Color.White
        Me.lblDailyCost.Location = New System.Drawing.Point(652, 35)
        Me.lblDailyCost.Name = "lblDailyCost"
        Me.lblDailyCost.Size = New System.Drawing.Size(0, 15)
        Me.lblDailyCost.TabIndex = 273
        Me.lblDailyCost.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkCostPerShift
        '
        Me.chkCostPerShift.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCostPerShift.AutoSize = True
        Me.chkCostPerShift.Location = New System.Drawing.Point(530, 49)
        Me.chkCostPerShift.Name = "chkCostPerShift"
        Me.chkCostPerShift.Size = New System.Drawing.Size(116, 17)
        Me.chkCostPerShift.TabIndex = 272
        Me.chkCostPerShift.Text = "whole shift cost"
        Me.chkCostPerShift.UseVisualStyleBackColor = True
        '
        'radTimes
        '
        Me.radTimes.AutoSize = True
        Me.radTimes.Location = New System.Drawing.Point(112, 41)
        Me.radTimes.Name = "radTimes"
        Me.radTimes.Size = New System.Drawing.Size(79, 17)
        Me.radTimes.TabIndex = 271
        Me.radTimes.Text = "set times"
        Me.radTimes.UseVisualStyleBackColor = True
        Me.radTimes.Visible = False
        '
        'radHours
        '
        Me.radHours.AutoSize = True
        Me.radHours.Checked = True
        Me.radHours.Location = New System.Drawing.Point(113, 18)
        Me.radHours.Name = "radHours"
        Me.radHours.Size = New System.Drawing.Size(81, 17)
        Me.radHours.TabIndex = 270
        Me.radHours.TabStop = True
        Me.radHours.Text = "set hours"
        Me.radHours.UseVisualStyleBackColor = True
        Me.radHours.Visible = False
        '
        'txtDailyNotes
        '
        Me.txtDailyNotes.Location = New System.Drawing.Point(162, 8)
        Me.txtDailyNotes.Multiline = True
        Me.txtDailyNotes.Name = "txtDailyNotes"
        Me.txtDailyNotes.Size = New System.Drawing.Size(162, 62)
        Me.txtDailyNotes.TabIndex = 0
        '
        'lblDailyNotes
        '
        Me.lblDailyNotes.Location = New System.Drawing.Point(122, 11)
        Me.lblDailyNotes.Name = "lblDailyNotes"
        Me.lblDailyNotes.Size = New System.Drawing.Size(37, 32)
        Me.lblDailyNotes.TabIndex = 263
        Me.lblDailyNotes.Text = "Notes:"
        '
        'btnCopyFrom
        '
        Me.btnCopyFrom.Location = New System.Drawing.Point(6, 13)
        Me.btnCopyFrom.Name = "btnCopyFrom"
        Me.btnCopyFrom.Size = New System.Drawing.Size(113, 23)
        Me.btnCopyFrom.TabIndex = 261
        Me.btnCopyFrom.Text = "Copy staff from another day..."
        Me.btnCopyFrom.UseVisualStyleBackColor = True
        '
        'btnClearDay
        '
        Me.btnClearDay.Location = New System.Drawing.Point(6, 42)
        Me.btnClearDay.Name = "btnClearDay"
        Me.btnClearDay.Size = New System.Drawing.Size(113, 23)
        Me.btnClearDay.TabIndex = 259
        Me.btnClearDay.Text = "Clear day"
        Me.btnClearDay.UseVisualStyleBackColor = True
        '
        'lblDailyHours
        '
        Me.lblDailyHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDailyHours.AutoSize = True
        Me.lblDailyHours.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblDailyHours.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDailyHours.ForeColor = System.Drawing.Color.White
        Me.lblDailyHours.Location = New System.Drawing.Point(652, 25)
        Me.lblDailyHours.Name = "lblDailyHours"
        Me.lblDailyHours.Size = New System.Drawing.Size(0, 20)
        Me.lblDailyHours.TabIndex = 258
        Me.lblDailyHours.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_lblDailyHoursHeading
        '
        Me._lblDailyHoursHeading.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblDailyHoursHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDailyHoursHeading.ForeColor = System.Drawing.SystemColors.Highlight
        Me._lblDailyHoursHeading.Location = New System.Drawing.Point(216, 25)
        Me._lblDailyHoursHeading.Name = "_lblDailyHoursHeading"
        Me._lblDailyHoursHeading.Size = New System.Drawing.Size(430, 23)
        Me._lblDailyHoursHeading.TabIndex = 257
        Me._lblDailyHoursHeading.Text = "Hours: {6 / R12: 1.25}"
        Me._lblDailyHoursHeading.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpDay
        '
        Me.grpDay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpDay.Location = New System.Drawing.Point(0, 0)
        Me.grpDay.Name = "grpDay"
        Me.grpDay.Size = New System.Drawing.Size(670, 521)
        Me.grpDay.TabIndex = 258
        Me.grpDay.TabStop = False
        '
        'tmrHidePanel
        '
        Me.tmrHidePanel.Interval = 200
        '
        'tbcRoster
        '
        Me.tbcRoster.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbcRoster.Controls.Add(Me.tabMonday)
        Me.tbcRoster.Controls.Add(Me.tabHours)
        Me.tbcRoster.Cursor = System.Windows.Forms.Cursors.Default
        Me.tbcRoster.Location = New System.Drawing.Point(0, 0)
        Me.tbcRoster.Name = "tbcRoster"
        Me.tbcRoster.SelectedIndex = 0
        Me.tbcRoster.Size = New System.Drawing.Size(664, 443)
        Me.tbcRoster.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tbcRoster.TabIndex = 0
        '
        'tabMonday
        '
        Me.tabMonday.Location = New System.Drawing.Point(4, 22)
        Me.tabMonday.Name = "tabMonday"
        Me.tabMonday.Size = New System.Drawing.Size(656, 417)
        Me.tabMonday.TabIndex = 0
        Me.tabMonday.Text = "Monday"
        Me.tabMonday.UseVisualStyleBackColor = True
        '
        'tabHours
        '
        Me.tabHours.Controls.Add(Me.lvwSummary)
        Me.tabHours.Location = New System.Drawing.Point(4, 22)
        Me.tabHours.Name = "tabHours"
        Me.tabHours.Size = New System.Drawing.Size(656, 417)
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
        Me.lvwSummary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwSummary.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvwSummary.FullRowSelect = True
        Me.lvwSummary.GridLines = True
        Me.lvwSummary.HideSelection = False
        Me.lvwSummary.Location = New System.Drawing.Point(8, 7)
        Me.lvwSummary.MultiSelect = False
        Me.lvwSummary.Name = "lvwSummary"
        Me.lvwSummary.Size = New System.Drawing.Size(615, 403)
        Me.lvwSummary.TabIndex = 259
        Me.lvwSummary.UseCompatibleStateImageBehavior = False
        Me.lvwSummary.View = System.Windows.Forms.View.Details
        '
        'colStaffName
        '
        Me.colStaffName.Text = "Staff Name"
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
        'uctRosterAPIv2_0
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tbcRoster)
        Me.Controls.Add(Me.grpCommands)
        Me.Controls.Add(Me.grpDay)
        Me.Name = "uctRosterAPIv2_0"
        Me.Size = New System.Drawing.Size(670, 521)
        Me.grpCommands.ResumeLayout(False)
        Me.grpCommands.PerformLayout()
        CType(Me.updChildrenPerDay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcRoster.ResumeLayout(False)
        Me.tabHours.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tabMonday As System.Windows.Forms.TabPage
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHours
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
        Me.lvwSummary = New System.Windows.Forms.ListView
        Me.colStaffName = New System.Windows.Forms.ColumnHeader
        Me.colMonday = New System.Windows.Forms.ColumnHeader
        Me.colTuesday = New System.Windows.Forms.ColumnHeader
        Me.colWednesday = New System.Windows.Forms.ColumnHeader
        Me.colThursday = New System.Windows.Forms.ColumnHeader
        Me.colFriday = New System.Windows.Forms.ColumnHeader
        Me.colSaturday = New System.Windows.Forms.ColumnHeader
        Me.colSunday = New System.Windows.Forms.ColumnHeader
        Me.radTimes = New System.Windows.Forms.RadioButton
        Me.radHours = New System.Windows.Forms.RadioButton
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me._lblDailyHoursHeading = New System.Windows.Forms.Label
        Me.lblDailyCost = New System.Windows.Forms.Label
        Me.lblDailyHours = New System.Windows.Forms.Label
        Me.chkIncludeWorkedHoursOnly = New System.Windows.Forms.CheckBox
        Me.btnDock = New System.Windows.Forms.Button
        Me.SuspendLayout()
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
        Me.lvwSummary.Location = New System.Drawing.Point(3, 3)
        Me.lvwSummary.MultiSelect = False
        Me.lvwSummary.Name = "lvwSummary"
        Me.lvwSummary.Size = New System.Drawing.Size(479, 508)
        Me.lvwSummary.TabIndex = 260
        Me.lvwSummary.UseCompatibleStateImageBehavior = False
        Me.lvwSummary.View = System.Windows.Forms.View.Details
        '
        'colStaffName
        '
        Me.colStaffName.Text = "Staff Member"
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
        'radTimes
        '
        Me.radTimes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radTimes.AutoSize = True
        Me.radTimes.Location = New System.Drawing.Point(97, 564)
        Me.radTimes.Name = "radTimes"
        Me.radTimes.Size = New System.Drawing.Size(79, 17)
        Me.radTimes.TabIndex = 273
        Me.radTimes.Text = "View Times"
        Me.radTimes.UseVisualStyleBackColor = True
        '
        'radHours
        '
        Me.radHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radHours.AutoSize = True
        Me.radHours.Checked = True
        Me.radHours.Location = New System.Drawing.Point(97, 540)
        Me.radHours.Name = "radHours"
        Me.radHours.Size = New System.Drawing.Size(81, 17)
        Me.radHours.TabIndex = 272
        Me.radHours.TabStop = True
        Me.radHours.Text = "Show Totals"
        Me.radHours.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(398, 561)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 274
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(317, 561)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 275
        Me.btnPrint.Text = "&Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        '_lblDailyHoursHeading
        '
        Me._lblDailyHoursHeading.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lblDailyHoursHeading.Font = New System.Drawing.Font("Trebuchet MS", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblDailyHoursHeading.ForeColor = System.Drawing.SystemColors.Highlight
        Me._lblDailyHoursHeading.Location = New System.Drawing.Point(12, 514)
        Me._lblDailyHoursHeading.Name = "_lblDailyHoursHeading"
        Me._lblDailyHoursHeading.Size = New System.Drawing.Size(387, 23)
        Me._lblDailyHoursHeading.TabIndex = 276
        Me._lblDailyHoursHeading.Text = "Daily Hours and Cost"
        Me._lblDailyHoursHeading.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDailyCost
        '
        Me.lblDailyCost.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDailyCost.AutoSize = True
        Me.lblDailyCost.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblDailyCost.Font = New System.Drawing.Font("Trebuchet MS", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDailyCost.ForeColor = System.Drawing.Color.White
        Me.lblDailyCost.Location = New System.Drawing.Point(411, 527)
        Me.lblDailyCost.Name = "lblDailyCost"
        Me.lblDailyCost.Size = New System.Drawing.Size(0, 15)
        Me.lblDailyCost.TabIndex = 278
        Me.lblDailyCost.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDailyHours
        '
        Me.lblDailyHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDailyHours.AutoSize = True
        Me.lblDailyHours.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblDailyHours.Font = New System.Drawing.Font("Trebuchet MS", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDailyHours.ForeColor = System.Drawing.Color.White
        Me.lblDailyHours.Location = New System.Drawing.Point(405, 517)
        Me.lblDailyHours.Name = "lblDailyHours"
        Me.lblDailyHours.Size = New System.Drawing.Size(0, 20)
        Me.lblDailyHours.TabIndex = 277
        Me.lblDailyHours.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkIncludeWorkedHoursOnly
        '
        Me.chkIncludeWorkedHoursOnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeWorkedHoursOnly.Checked = True
        Me.chkIncludeWorkedHoursOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeWorkedHoursOnly.Location = New System.Drawing.Point(182, 556)
        Me.chkIncludeWorkedHoursOnly.Name = "chkIncludeWorkedHoursOnly"
        Me.chkIncludeWorkedHoursOnly.Size = New System.Drawing.Size(114, 34)
        Me.chkIncludeWorkedHoursOnly.TabIndex = 279
        Me.chkIncludeWorkedHoursOnly.Text = "Don't Count Unworked Hours"
        Me.chkIncludeWorkedHoursOnly.UseVisualStyleBackColor = True
        Me.chkIncludeWorkedHoursOnly.Visible = False
        '
        'btnDock
        '
        Me.btnDock.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDock.Location = New System.Drawing.Point(3, 561)
        Me.btnDock.Name = "btnDock"
        Me.btnDock.Size = New System.Drawing.Size(88, 23)
        Me.btnDock.TabIndex = 280
        Me.btnDock.Text = "Maximise"
        Me.btnDock.UseVisualStyleBackColor = True
        '
        'frmHours
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 596)
        Me.Controls.Add(Me.lblDailyCost)
        Me.Controls.Add(Me.lblDailyHours)
        Me.Controls.Add(Me._lblDailyHoursHeading)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnDock)
        Me.Controls.Add(Me.chkIncludeWorkedHoursOnly)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.radTimes)
        Me.Controls.Add(Me.radHours)
        Me.Controls.Add(Me.lvwSummary)
        Me.MinimumSize = New System.Drawing.Size(500, 300)
        Me.Name = "frmHours"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Hours"
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Protected WithEvents lvwSummary As System.Windows.Forms.ListView
    Protected WithEvents colStaffName As System.Windows.Forms.ColumnHeader
	Protected WithEvents colMonday As System.Windows.Forms.ColumnHeader
	Protected WithEvents colTuesday As System.Windows.Forms.ColumnHeader
	Protected WithEvents colWednesday As System.Windows.Forms.ColumnHeader
	Protected WithEvents colThursday As System.Windows.Forms.ColumnHeader
	Protected WithEvents colFriday As System.Windows.Forms.ColumnHeader
	Protected WithEvents colSaturday As System.Windows.Forms.ColumnHeader
	Protected WithEvents colSunday As System.Windows.Forms.ColumnHeader
	Protected WithEvents radTimes As System.Windows.Forms.RadioButton
	Protected WithEvents radHours As System.Windows.Forms.RadioButton
	Protected WithEvents btnClose As System.Windows.Forms.Button
	Protected WithEvents btnPrint As System.Windows.Forms.Button
	Protected WithEvents _lblDailyHoursHeading As System.Windows.Forms.Label
    Protected WithEvents lblDailyCost As System.Windows.Forms.Label
    Protected WithEvents lblDailyHours As System.Windows.Forms.Label
    Protected WithEvents chkIncludeWorkedHoursOnly As System.Windows.Forms.CheckBox
    Protected WithEvents btnDock As System.Windows.Forms.Button
End Class
End Namespace

Namespace WelroDex
Partial Class uctBudget
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpWagesCommands = New System.Windows.Forms.GroupBox
        Me.chkShowSubtotal = New System.Windows.Forms.CheckBox
        Me.lblDollar = New System.Windows.Forms.Label
        Me.updMaxBudget = New System.Windows.Forms.NumericUpDown
        Me.lblMaxBudget = New System.Windows.Forms.Label
        Me.radTimesheet = New System.Windows.Forms.RadioButton
        Me.radDollars = New System.Windows.Forms.RadioButton
        Me.lblCostPerHour = New System.Windows.Forms.Label
        Me.lblCostHeading = New System.Windows.Forms.Label
        Me.lblWeeklyTotal = New System.Windows.Forms.Label
        Me.lblWeeklyTotalHeading = New System.Windows.Forms.Label
        Me.pnlCalc = New System.Windows.Forms.Panel
        Me.lblCalc = New System.Windows.Forms.Label
        Me.pbrCalc = New System.Windows.Forms.ProgressBar
        Me.pnlBudget = New System.Windows.Forms.Panel
        Me.dgMaximumBudget = New System.Windows.Forms.DataGridView
        Me.grpWagesCommands.SuspendLayout()
        CType(Me.updMaxBudget, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCalc.SuspendLayout()
        Me.pnlBudget.SuspendLayout()
        CType(Me.dgMaximumBudget, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpWagesCommands
        '
        Me.grpWagesCommands.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpWagesCommands.Controls.Add(Me.chkShowSubtotal)
        Me.grpWagesCommands.Controls.Add(Me.lblDollar)
        Me.grpWagesCommands.Controls.Add(Me.updMaxBudget)
        Me.grpWagesCommands.Controls.Add(Me.lblMaxBudget)
        Me.grpWagesCommands.Controls.Add(Me.radTimesheet)
        Me.grpWagesCommands.Controls.Add(Me.radDollars)
        Me.grpWagesCommands.Controls.Add(Me.lblCostPerHour)
        Me.grpWagesCommands.Controls.Add(Me.lblCostHeading)
        Me.grpWagesCommands.Controls.Add(Me.lblWeeklyTotal)
        Me.grpWagesCommands.Controls.Add(Me.lblWeeklyTotalHeading)
        Me.grpWagesCommands.Location = New System.Drawing.Point(6, 437)
        Me.grpWagesCommands.Name = "grpWagesCommands"
        Me.grpWagesCommands.Size = New System.Drawing.Size(658, 72)
        Me.grpWagesCommands.TabIndex = 266
        Me.grpWagesCommands.TabStop = False
        '
        'chkShowSubtotal
        '
        Me.chkShowSubtotal.AutoSize = True
        Me.chkShowSubtotal.Location = New System.Drawing.Point(6, 49)
        Me.chkShowSubtotal.Name = "chkShowSubtotal"
        Me.chkShowSubtotal.Size = New System.Drawing.Size(162, 17)
        Me.chkShowSubtotal.TabIndex = 274
        Me.chkShowSubtotal.Text = "Show subtotal"
        Me.chkShowSubtotal.UseVisualStyleBackColor = True
        '
        'lblDollar
        '
        Me.lblDollar.AutoSize = True
        Me.lblDollar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblDollar.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblDollar.Location = New System.Drawing.Point(189, 42)
        Me.lblDollar.Name = "lblDollar"
        Me.lblDollar.Size = New System.Drawing.Size(16, 16)
        Me.lblDollar.TabIndex = 273
        Me.lblDollar.Text = "$"
        Me.lblDollar.Visible = False
        '
        'updMaxBudget
        '
        Me.updMaxBudget.DecimalPlaces = 2
        Me.updMaxBudget.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.updMaxBudget.Location = New System.Drawing.Point(206, 39)
        Me.updMaxBudget.Maximum = New Decimal(New Integer() {276447231, 23283, 0, 0})
        Me.updMaxBudget.Name = "updMaxBudget"
        Me.updMaxBudget.Size = New System.Drawing.Size(105, 22)
        Me.updMaxBudget.TabIndex = 272
        Me.updMaxBudget.ThousandsSeparator = True
        Me.updMaxBudget.Visible = False
        '
        'lblMaxBudget
        '
        Me.lblMaxBudget.AutoSize = True
        Me.lblMaxBudget.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMaxBudget.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblMaxBudget.Location = New System.Drawing.Point(146, 16)
        Me.lblMaxBudget.Name = "lblMaxBudget"
        Me.lblMaxBudget.Size = New System.Drawing.Size(168, 16)
        Me.lblMaxBudget.TabIndex = 271
        Me.lblMaxBudget.Text = "Maximum Weekly"
        Me.lblMaxBudget.Visible = False
        '
        'radTimesheet
        '
        Me.radTimesheet.AutoSize = True
        Me.radTimesheet.Location = New System.Drawing.Point(6, 29)
        Me.radTimesheet.Name = "radTimesheet"
        Me.radTimesheet.Size = New System.Drawing.Size(100, 17)
        Me.radTimesheet.TabIndex = 269
        Me.radTimesheet.Text = "Weekly"
        Me.radTimesheet.UseVisualStyleBackColor = True
        '
        'radDollars
        '
        Me.radDollars.AutoSize = True
        Me.radDollars.Checked = True
        Me.radDollars.Location = New System.Drawing.Point(6, 10)
        Me.radDollars.Name = "radDollars"
        Me.radDollars.Size = New System.Drawing.Size(114, 17)
        Me.radDollars.TabIndex = 268
        Me.radDollars.TabStop = True
        Me.radDollars.Text = "Dollars"
        Me.radDollars.UseVisualStyleBackColor = True
        '
        'lblCostPerHour
        '
        Me.lblCostPerHour.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCostPerHour.AutoSize = True
        Me.lblCostPerHour.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblCostPerHour.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCostPerHour.ForeColor = System.Drawing.Color.White
        Me.lblCostPerHour.Location = New System.Drawing.Point(625, 41)
        Me.lblCostPerHour.Name = "lblCostPerHour"
        Me.lblCostPerHour.Size = New System.Drawing.Size(0, 20)
        Me.lblCostPerHour.TabIndex = 267
        Me.lblCostPerHour.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCostHeading
        '
        Me.lblCostHeading.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCostHeading.AutoSize = True
        Me.lblCostHeading.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCostHeading.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblCostHeading.Location = New System.Drawing.Point(515, 41)
        Me.lblCostHeading.Name = "lblCostHeading"
        Me.lblCostHeading.Size = New System.Drawing.Size(104, 16)
        Me.lblCostHeading.TabIndex = 266
        Me.lblCostHeading.Text = "Cost Per Hour"
        Me.lblCostHeading.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWeeklyTotal
        '
        Me.lblWeeklyTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWeeklyTotal.AutoSize = True
        Me.lblWeeklyTotal.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblWeeklyTotal.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWeeklyTotal.ForeColor = System.Drawing.Color.White
        Me.lblWeeklyTotal.Location = New System.Drawing.Point(625, 13)
        Me.lblWeeklyTotal.Name = "lblWeeklyTotal"
        Me.lblWeeklyTotal.Size = New System.Drawing.Size(0, 20)
        Me.lblWeeklyTotal.TabIndex = 265
        Me.lblWeeklyTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWeeklyTotalHeading
        '
        Me.lblWeeklyTotalHeading.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWeeklyTotalHeading.BackColor = System.Drawing.SystemColors.Control
        Me.lblWeeklyTotalHeading.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWeeklyTotalHeading.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblWeeklyTotalHeading.Location = New System.Drawing.Point(310, 13)
        Me.lblWeeklyTotalHeading.Name = "lblWeeklyTotalHeading"
        Me.lblWeeklyTotalHeading.Size = New System.Drawing.Size(309, 23)
        Me.lblWeeklyTotalHeading.TabIndex = 264
        Me.lblWeeklyTotalHeading.Text = "Weekly Total (Each Staff)"
        Me.lblWeeklyTotalHeading.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlCalc
        '
        Me.pnlCalc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCalc.Controls.Add(Me.lblCalc)
        Me.pnlCalc.Controls.Add(Me.pbrCalc)
        Me.pnlCalc.Location = New System.Drawing.Point(3, 3)
        Me.pnlCalc.Name = "pnlCalc"
        Me.pnlCalc.Size = New System.Drawing.Size(664, 430)
        Me.pnlCalc.TabIndex = 268
        '
        'lblCalc
        '
        Me.lblCalc.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblCalc.AutoSize = True
        Me.lblCalc.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalc.Location = New System.Drawing.Point(257, 174)
        Me.lblCalc.Name = "lblCalc"
        Me.lblCalc.Size = New System.Drawing.Size(151, 25)
        Me.lblCalc.TabIndex = 1
        '
        'pbrCalc
        '
        Me.pbrCalc.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pbrCalc.Location = New System.Drawing.Point(213, 208)
        Me.pbrCalc.Name = "pbrCalc"
        Me.pbrCalc.Size = New System.Drawing.Size(238, 23)
        Me.pbrCalc.TabIndex = 0
        '
        'pnlBudget
        '
        Me.pnlBudget.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBudget.Controls.Add(Me.dgMaximumBudget)
        Me.pnlBudget.Location = New System.Drawing.Point(3, 3)
        Me.pnlBudget.Name = "pnlBudget"
        Me.pnlBudget.Size = New System.Drawing.Size(664, 430)
        Me.pnlBudget.TabIndex = 270
        '
        'dgMaximumBudget
        '
        Me.dgMaximumBudget.AllowUserToAddRows = False
        Me.dgMaximumBudget.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgMaximumBudget.Location = New System.Drawing.Point(6, 445)
        Me.dgMaximumBudget.Name = "dgMaximumBudget"
        Me.dgMaximumBudget.Size = New System.Drawing.Size(649, 50)
        Me.dgMaximumBudget.TabIndex = 0
        Me.dgMaximumBudget.Visible = False
        '
        'uctBudget
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpWagesCommands)
        Me.Controls.Add(Me.pnlBudget)
        Me.Controls.Add(Me.pnlCalc)
        Me.Name = "uctBudget"
        Me.Size = New System.Drawing.Size(670, 521)
        Me.grpWagesCommands.ResumeLayout(False)
        Me.grpWagesCommands.PerformLayout()
        CType(Me.updMaxBudget, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCalc.ResumeLayout(False)
        Me.pnlCalc.PerformLayout()
        Me.pnlBudget.ResumeLayout(False)
        CType(Me.dgMaximumBudget, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpWagesCommands As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowSubtotal As System.Windows.Forms.CheckBox
    Private WithEvents lblDollar As System.Windows.Forms.Label
    Friend WithEvents updMaxBudget As System.Windows.Forms.NumericUpDown
    Private WithEvents lblMaxBudget As System.Windows.Forms.Label
    Friend WithEvents radTimesheet As System.Windows.Forms.RadioButton
    Friend WithEvents radDollars As System.Windows.Forms.RadioButton
    Friend WithEvents lblCostPerHour As System.Windows.Forms.Label
    Friend WithEvents lblCostHeading As System.Windows.Forms.Label
    Friend WithEvents lblWeeklyTotal As System.Windows.Forms.Label
    Friend WithEvents lblWeeklyTotalHeading As System.Windows.Forms.Label
    Friend WithEvents pnlCalc As System.Windows.Forms.Panel
    Friend WithEvents lblCalc As System.Windows.Forms.Label
    Friend WithEvents pbrCalc As System.Windows.Forms.ProgressBar
    Friend WithEvents pnlBudget As System.Windows.Forms.Panel
    Private WithEvents dgMaximumBudget As System.Windows.Forms.DataGridView

End Class
End Namespace

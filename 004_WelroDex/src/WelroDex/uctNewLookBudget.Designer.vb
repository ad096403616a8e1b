Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctNewLookBudget
    Inherits WelroDex.uctBudget

    'UserControl overrides dispose to clean up the component list.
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
        Dim CellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim CellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim CellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim CellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim CellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.nldgMaxBudget = New NewDataGridView
        Me.nlblMaxBudget = New System.Windows.Forms.Label
        Me.nlbAlert = New System.Windows.Forms.Label
        Me.nupdMaxBudget = New NewNumericUpDown
        Me.pnlNewLookBudget = New System.Windows.Forms.Panel
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlBelowTop = New System.Windows.Forms.Panel
        Me.nlchkSubtotalByPayGroup = New NewCheckBox
        Me.nlradShowTimesheet = New NewRadioButton
        Me.nlradShowDollars = New NewRadioButton
        Me.cboDepartments = New NewCombo
        Me.nbtPrint = New NewButton
        Me.lblNewLookWeeklyCost = New System.Windows.Forms.Label
        Me.lblNewLookCostPerHour = New System.Windows.Forms.Label
        Me.nlblCostHeading = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.grpWagesCommands.SuspendLayout()
        Me.pnlCalc.SuspendLayout()
        CType(Me.updMaxBudget, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.nldgMaxBudget, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupdMaxBudget, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        Me.pnlBelowTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpWagesCommands
        '
        Me.grpWagesCommands.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpWagesCommands.Size = New System.Drawing.Size(5, 5)
        Me.grpWagesCommands.Visible = False
        '
        'lblWeeklyTotal
        '
        Me.lblWeeklyTotal.Location = New System.Drawing.Point(-27, -40)
        Me.lblWeeklyTotal.Visible = False
        '
        'lblWeeklyTotalHeading
        '
        Me.lblWeeklyTotalHeading.Location = New System.Drawing.Point(-342, -40)
        Me.lblWeeklyTotalHeading.Visible = False
        '
        'lblCostPerHour
        '
        Me.lblCostPerHour.Location = New System.Drawing.Point(-27, -12)
        Me.lblCostPerHour.Visible = False
        '
        'lblCostHeading
        '
        Me.lblCostHeading.Location = New System.Drawing.Point(-137, -12)
        Me.lblCostHeading.Visible = False
        '
        'pnlCalc
        '
        Me.pnlCalc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlCalc.Size = New System.Drawing.Size(5, 5)
        Me.pnlCalc.Visible = False
        '
        'lblCalc
        '
        Me.lblCalc.Location = New System.Drawing.Point(-73, -39)
        Me.lblCalc.Visible = False
        '
        'pbrCalc
        '
        Me.pbrCalc.Location = New System.Drawing.Point(-117, -5)
        Me.pbrCalc.Visible = False
        '
        'radTimesheet
        '
        Me.radTimesheet.Visible = False
        '
        'radDollars
        '
        Me.radDollars.Visible = False
        '
        'pnlBudget
        '
        Me.pnlBudget.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlBudget.Size = New System.Drawing.Size(5, 5)
        Me.pnlBudget.Visible = False
        '
        'chkShowSubtotal
        '
        Me.chkShowSubtotal.Visible = False
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.nldgMaxBudget)
        Me.pnlMain.Controls.Add(Me.nlblMaxBudget)
        Me.pnlMain.Controls.Add(Me.nlbAlert)
        Me.pnlMain.Controls.Add(Me.nupdMaxBudget)
        Me.pnlMain.Controls.Add(Me.pnlNewLookBudget)
        Me.pnlMain.Controls.Add(Me.pnlTop)
        Me.pnlMain.Location = New System.Drawing.Point(14, 16)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(991, 569)
        Me.pnlMain.TabIndex = 271
        '
        'nldgMaxBudget
        '
        Me.nldgMaxBudget.AllowUserToAddRows = False
        Me.nldgMaxBudget.AllowUserToDeleteRows = False
        Me.nldgMaxBudget.AllowUserToResizeRows = False
        CellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(251, Byte), Integer))
        CellStyle2.ForeColor = System.Drawing.Color.Black
        Me.nldgMaxBudget.AlternatingRowsDefaultCellStyle = CellStyle2
        Me.nldgMaxBudget.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.nldgMaxBudget.BackgroundColor = System.Drawing.Color.White
        Me.nldgMaxBudget.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nldgMaxBudget.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.nldgMaxBudget.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        CellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        CellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        CellStyle3.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        CellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        CellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        CellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        CellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.nldgMaxBudget.ColumnHeadersDefaultCellStyle = CellStyle3
        Me.nldgMaxBudget.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        CellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        CellStyle4.BackColor = System.Drawing.Color.White
        CellStyle4.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        CellStyle4.ForeColor = System.Drawing.Color.Black
        CellStyle4.SelectionBackColor = System.Drawing.Color.LightBlue
        CellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        CellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.nldgMaxBudget.DefaultCellStyle = CellStyle4
        Me.nldgMaxBudget.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.nldgMaxBudget.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.nldgMaxBudget.EnableHeadersVisualStyles = False
        Me.nldgMaxBudget.FontForDisplay = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nldgMaxBudget.GridColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.nldgMaxBudget.Location = New System.Drawing.Point(0, 488)
        Me.nldgMaxBudget.Name = "nldgMaxBudget"
        Me.nldgMaxBudget.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        CellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        CellStyle6.BackColor = System.Drawing.Color.White
        CellStyle6.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        CellStyle6.ForeColor = System.Drawing.Color.Black
        CellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        CellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        CellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.nldgMaxBudget.RowHeadersDefaultCellStyle = CellStyle6
        Me.nldgMaxBudget.RowHeadersVisible = False
        Me.nldgMaxBudget.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        CellStyle1.BackColor = System.Drawing.Color.White
        CellStyle1.ForeColor = System.Drawing.Color.Black
        CellStyle1.SelectionBackColor = System.Drawing.Color.LightBlue
        Me.nldgMaxBudget.RowsDefaultCellStyle = CellStyle1
        Me.nldgMaxBudget.RowTemplate.Height = 35
        Me.nldgMaxBudget.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.nldgMaxBudget.ShowCellErrors = False
        Me.nldgMaxBudget.ShowCellToolTips = False
        Me.nldgMaxBudget.ShowEditingIcon = False
        Me.nldgMaxBudget.ShowRowErrors = False
        Me.nldgMaxBudget.Size = New System.Drawing.Size(991, 81)
        Me.nldgMaxBudget.TabIndex = 12
        Me.nldgMaxBudget.Visible = False
        '
        'nlblMaxBudget
        '
        Me.nlblMaxBudget.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlblMaxBudget.AutoSize = True
        Me.nlblMaxBudget.BackColor = System.Drawing.Color.Transparent
        Me.nlblMaxBudget.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblMaxBudget.ForeColor = System.Drawing.SystemColors.ControlText
        Me.nlblMaxBudget.Location = New System.Drawing.Point(3, 471)
        Me.nlblMaxBudget.Name = "nlblMaxBudget"
        Me.nlblMaxBudget.Size = New System.Drawing.Size(128, 16)
        Me.nlblMaxBudget.TabIndex = 6
        Me.nlblMaxBudget.Text = "Maximum Budget:"
        Me.nlblMaxBudget.Visible = False
        '
        'nlbAlert
        '
        Me.nlbAlert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbAlert.AutoSize = True
        Me.nlbAlert.BackColor = System.Drawing.Color.Transparent
        Me.nlbAlert.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbAlert.ForeColor = System.Drawing.Color.Maroon
        Me.nlbAlert.Location = New System.Drawing.Point(12, 550)
        Me.nlbAlert.Name = "nlbAlert"
        Me.nlbAlert.Size = New System.Drawing.Size(390, 16)
        Me.nlbAlert.TabIndex = 11
        Me.nlbAlert.Text = ""
        Me.nlbAlert.Visible = False
        '
        'nupdMaxBudget
        '
        Me.nupdMaxBudget.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nupdMaxBudget.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nupdMaxBudget.DecimalPlaces = 2
        Me.nupdMaxBudget.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nupdMaxBudget.Location = New System.Drawing.Point(12, 511)
        Me.nupdMaxBudget.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nupdMaxBudget.Maximum = New Decimal(New Integer() {276447231, 23283, 0, 0})
        Me.nupdMaxBudget.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nupdMaxBudget.Name = "nupdMaxBudget"
        Me.nupdMaxBudget.Size = New System.Drawing.Size(119, 33)
        Me.nupdMaxBudget.TabIndex = 10
        '
        'pnlNewLookBudget
        '
        Me.pnlNewLookBudget.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlNewLookBudget.AutoScrollMargin = New System.Drawing.Size(0, 5)
        Me.pnlNewLookBudget.BackColor = System.Drawing.Color.White
        Me.pnlNewLookBudget.Location = New System.Drawing.Point(3, 127)
        Me.pnlNewLookBudget.Name = "pnlNewLookBudget"
        Me.pnlNewLookBudget.Padding = New System.Windows.Forms.Padding(2)
        Me.pnlNewLookBudget.Size = New System.Drawing.Size(985, 340)
        Me.pnlNewLookBudget.TabIndex = 7
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.pnlBelowTop)
        Me.pnlTop.Controls.Add(Me.lblNewLookWeeklyCost)
        Me.pnlTop.Controls.Add(Me.lblNewLookCostPerHour)
        Me.pnlTop.Controls.Add(Me.nlblCostHeading)
        Me.pnlTop.Controls.Add(Me.Label3)
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(991, 124)
        Me.pnlTop.TabIndex = 6
        '
        'pnlBelowTop
        '
        Me.pnlBelowTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBelowTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.pnlBelowTop.Controls.Add(Me.nlchkSubtotalByPayGroup)
        Me.pnlBelowTop.Controls.Add(Me.nlradShowTimesheet)
        Me.pnlBelowTop.Controls.Add(Me.nlradShowDollars)
        Me.pnlBelowTop.Controls.Add(Me.cboDepartments)
        Me.pnlBelowTop.Controls.Add(Me.nbtPrint)
        Me.pnlBelowTop.Location = New System.Drawing.Point(2, 70)
        Me.pnlBelowTop.Name = "pnlBelowTop"
        Me.pnlBelowTop.Size = New System.Drawing.Size(988, 51)
        Me.pnlBelowTop.TabIndex = 0
        '
        'nlchkSubtotalByPayGroup
        '
        Me.nlchkSubtotalByPayGroup.AutoSize = True
        Me.nlchkSubtotalByPayGroup.BackColor = System.Drawing.Color.Transparent
        Me.nlchkSubtotalByPayGroup.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkSubtotalByPayGroup.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkSubtotalByPayGroup.Highlight = False
        Me.nlchkSubtotalByPayGroup.Location = New System.Drawing.Point(636, 10)
        Me.nlchkSubtotalByPayGroup.Name = "nlchkSubtotalByPayGroup"
        Me.nlchkSubtotalByPayGroup.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkSubtotalByPayGroup.Size = New System.Drawing.Size(251, 33)
        Me.nlchkSubtotalByPayGroup.TabIndex = 10
        Me.nlchkSubtotalByPayGroup.Text = " Subtotal By Pay Group"
        Me.nlchkSubtotalByPayGroup.UseVisualStyleBackColor = False
        '
        'nlradShowTimesheet
        '
        Me.nlradShowTimesheet.AutoSize = True
        Me.nlradShowTimesheet.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradShowTimesheet.Highlight = False
        Me.nlradShowTimesheet.Location = New System.Drawing.Point(457, 9)
        Me.nlradShowTimesheet.Name = "nlradShowTimesheet"
        Me.nlradShowTimesheet.Size = New System.Drawing.Size(173, 33)
        Me.nlradShowTimesheet.TabIndex = 9
        Me.nlradShowTimesheet.Text = "Show Timesheet"
        Me.nlradShowTimesheet.UseVisualStyleBackColor = False
        '
        'nlradShowDollars
        '
        Me.nlradShowDollars.AutoSize = True
        Me.nlradShowDollars.Checked = True
        Me.nlradShowDollars.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlradShowDollars.Highlight = False
        Me.nlradShowDollars.Location = New System.Drawing.Point(234, 9)
        Me.nlradShowDollars.Name = "nlradShowDollars"
        Me.nlradShowDollars.Size = New System.Drawing.Size(217, 33)
        Me.nlradShowDollars.TabIndex = 8
        Me.nlradShowDollars.TabStop = True
        Me.nlradShowDollars.Text = "Show In Dollars"
        Me.nlradShowDollars.UseVisualStyleBackColor = False
        '
        'cboDepartments
        '
        Me.cboDepartments.CheckBoxes = True
        Me.cboDepartments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDepartments.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboDepartments.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboDepartments.ForceAtLeastOneCheck = False
        Me.cboDepartments.ForceRounded = False
        Me.cboDepartments.FormattingEnabled = True
        Me.cboDepartments.Highlight = False
        Me.cboDepartments.InvertBorder = False
        Me.cboDepartments.Location = New System.Drawing.Point(13, 7)
        Me.cboDepartments.Name = "cboDepartments"
        Me.cboDepartments.PopupThreshold = 0
        Me.cboDepartments.Size = New System.Drawing.Size(215, 33)
        Me.cboDepartments.Style = NewCombo.NewComboStyle.NORMAL
        Me.cboDepartments.TabIndex = 7
        Me.cboDepartments.Text = ""
        Me.cboDepartments.TextDisplayPrefix = ""
        '
        'nbtPrint
        '
        Me.nbtPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtPrint.FlatAppearance.BorderSize = 0
        Me.nbtPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPrint.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPrint.Highlight = False
        Me.nbtPrint.InvertBorder = False
        Me.nbtPrint.Location = New System.Drawing.Point(917, 5)
        Me.nbtPrint.Name = "nbtPrint"
        Me.nbtPrint.OverrideButtonColours = False
        Me.nbtPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPrint.Size = New System.Drawing.Size(40, 40)
        Me.nbtPrint.Style = NewButton.NewButtonStyle.PRINT
        Me.nbtPrint.TabIndex = 11
        Me.nbtPrint.UseVisualStyleBackColor = False
        Me.nbtPrint.VeryRound = False
        '
        'lblNewLookWeeklyCost
        '
        Me.lblNewLookWeeklyCost.BackColor = System.Drawing.Color.Transparent
        Me.lblNewLookWeeklyCost.Font = New System.Drawing.Font("Arial", 27.0!, System.Drawing.FontStyle.Bold)
        Me.lblNewLookWeeklyCost.ForeColor = System.Drawing.Color.White
        Me.lblNewLookWeeklyCost.Location = New System.Drawing.Point(19, 13)
        Me.lblNewLookWeeklyCost.Name = "lblNewLookWeeklyCost"
        Me.lblNewLookWeeklyCost.Size = New System.Drawing.Size(241, 40)
        Me.lblNewLookWeeklyCost.TabIndex = 2
        Me.lblNewLookWeeklyCost.Text = "$10,000.00"
        Me.lblNewLookWeeklyCost.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblNewLookCostPerHour
        '
        Me.lblNewLookCostPerHour.BackColor = System.Drawing.Color.Transparent
        Me.lblNewLookCostPerHour.Font = New System.Drawing.Font("Arial", 27.0!, System.Drawing.FontStyle.Bold)
        Me.lblNewLookCostPerHour.ForeColor = System.Drawing.Color.White
        Me.lblNewLookCostPerHour.Location = New System.Drawing.Point(483, 13)
        Me.lblNewLookCostPerHour.Name = "lblNewLookCostPerHour"
        Me.lblNewLookCostPerHour.Size = New System.Drawing.Size(167, 40)
        Me.lblNewLookCostPerHour.TabIndex = 3
        Me.lblNewLookCostPerHour.Text = "$10,000.00"
        Me.lblNewLookCostPerHour.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nlblCostHeading
        '
        Me.nlblCostHeading.AutoSize = True
        Me.nlblCostHeading.BackColor = System.Drawing.Color.Transparent
        Me.nlblCostHeading.Font = New System.Drawing.Font("Arial", 13.5!)
        Me.nlblCostHeading.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.nlblCostHeading.Location = New System.Drawing.Point(659, 14)
        Me.nlblCostHeading.Name = "nlblCostHeading"
        Me.nlblCostHeading.Size = New System.Drawing.Size(78, 44)
        Me.nlblCostHeading.TabIndex = 5
        Me.nlblCostHeading.Text = "Total" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Arial", 13.5!)
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(266, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(187, 44)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Cost Heading"
        '
        'uctNewLookBudget
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.Controls.Add(Me.pnlMain)
        Me.MinimumSize = New System.Drawing.Size(1018, 594)
        Me.Name = "uctNewLookBudget"
        Me.Size = New System.Drawing.Size(1018, 600)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.Controls.SetChildIndex(Me.pnlCalc, 0)
        Me.Controls.SetChildIndex(Me.pnlBudget, 0)
        Me.Controls.SetChildIndex(Me.grpWagesCommands, 0)
        Me.grpWagesCommands.ResumeLayout(False)
        Me.grpWagesCommands.PerformLayout()
        Me.pnlCalc.ResumeLayout(False)
        Me.pnlCalc.PerformLayout()
        CType(Me.updMaxBudget, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.nldgMaxBudget, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupdMaxBudget, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlBelowTop.ResumeLayout(False)
        Me.pnlBelowTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBelowTop As System.Windows.Forms.Panel
    Friend WithEvents lblNewLookWeeklyCost As System.Windows.Forms.Label
    Friend WithEvents lblNewLookCostPerHour As System.Windows.Forms.Label
    Friend WithEvents nlblCostHeading As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlNewLookBudget As System.Windows.Forms.Panel
    Friend WithEvents nlradShowTimesheet As NewRadioButton
    Friend WithEvents nlradShowDollars As NewRadioButton
    Friend WithEvents nlchkSubtotalByPayGroup As NewCheckBox
    Public WithEvents cboDepartments As NewCombo
    Friend WithEvents nupdMaxBudget As NewNumericUpDown
    Friend WithEvents nlblMaxBudget As System.Windows.Forms.Label
    Friend WithEvents nlbAlert As System.Windows.Forms.Label
    Friend WithEvents nldgMaxBudget As NewDataGridView
    Friend WithEvents nbtPrint As NewButton
End Class
End Namespace

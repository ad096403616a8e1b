Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctNewLookSales
    Inherits uctSales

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uctNewLookSales))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlNewLookSales = New System.Windows.Forms.Panel()
        Me.ngrSales = New NewFlexGrid()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.btnClose = New NewButton()
        Me.btnSave = New NewButton()
        Me.pnlBelowTop = New System.Windows.Forms.Panel()
        Me.cboDepartments = New NewCombo()
        Me.nupdTotalBudgetWages = New NewNumericUpDown()
        Me.nbtnSpreadEvenlyAccross = New NewButton()
        Me.nbtReloadSalesData = New NewButton()
        Me.picPrint = New System.Windows.Forms.PictureBox()
        Me.lblNewLookWeeklyCost = New System.Windows.Forms.Label()
        Me.lblNewLookCostPerHour = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblNLPSalesWording = New System.Windows.Forms.Label()
        Me.pnlCalc.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlNewLookSales.SuspendLayout()
        CType(Me.ngrSales, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        Me.pnlBelowTop.SuspendLayout()
        CType(Me.nupdTotalBudgetWages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlCalc
        '
        Me.pnlCalc.Visible = False
        '
        'lblCalc
        '
        Me.lblCalc.Visible = False
        '
        'pbrCalc
        '
        Me.pbrCalc.Visible = False
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.pnlNewLookSales)
        Me.pnlMain.Controls.Add(Me.pnlTop)
        Me.pnlMain.Location = New System.Drawing.Point(14, 16)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(1084, 669)
        Me.pnlMain.TabIndex = 272
        '
        'pnlNewLookSales
        '
        Me.pnlNewLookSales.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlNewLookSales.AutoScrollMargin = New System.Drawing.Size(0, 5)
        Me.pnlNewLookSales.BackColor = System.Drawing.Color.White
        Me.pnlNewLookSales.Controls.Add(Me.ngrSales)
        Me.pnlNewLookSales.Location = New System.Drawing.Point(3, 130)
        Me.pnlNewLookSales.Name = "pnlNewLookSales"
        Me.pnlNewLookSales.Size = New System.Drawing.Size(1078, 536)
        Me.pnlNewLookSales.TabIndex = 7
        '
        'ngrSales
        '
        Me.ngrSales.BackColor = System.Drawing.Color.White
        Me.ngrSales.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.ngrSales.ColumnInfo = ""
        Me.ngrSales.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ngrSales.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrSales.Location = New System.Drawing.Point(0, 0)
        Me.ngrSales.Name = "ngrSales"
        Me.ngrSales.Rows.DefaultSize = 22
        Me.ngrSales.Rows.MinSize = 35
        Me.ngrSales.Size = New System.Drawing.Size(1078, 536)
        Me.ngrSales.StyleInfo = resources.GetString("ngrSales.StyleInfo")
        Me.ngrSales.TabIndex = 0
        Me.ngrSales.Tree.LineColor = System.Drawing.Color.Empty
        Me.ngrSales.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.btnClose)
        Me.pnlTop.Controls.Add(Me.btnSave)
        Me.pnlTop.Controls.Add(Me.pnlBelowTop)
        Me.pnlTop.Controls.Add(Me.lblNewLookWeeklyCost)
        Me.pnlTop.Controls.Add(Me.lblNewLookCostPerHour)
        Me.pnlTop.Controls.Add(Me.Label4)
        Me.pnlTop.Controls.Add(Me.lblNLPSalesWording)
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(1084, 124)
        Me.pnlTop.TabIndex = 6
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Highlight = True
        Me.btnClose.InvertBorder = False
        Me.btnClose.Location = New System.Drawing.Point(945, 20)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.OverrideButtonColours = False
        Me.btnClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnClose.Size = New System.Drawing.Size(115, 33)
        Me.btnClose.Style = NewButton.NewButtonStyle.NORMAL
        Me.btnClose.TabIndex = 28
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.VeryRound = False
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnSave.Highlight = True
        Me.btnSave.InvertBorder = False
        Me.btnSave.Location = New System.Drawing.Point(794, 20)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.OverrideButtonColours = False
        Me.btnSave.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnSave.Size = New System.Drawing.Size(115, 33)
        Me.btnSave.Style = NewButton.NewButtonStyle.SAVE
        Me.btnSave.TabIndex = 8
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = False
        Me.btnSave.VeryRound = False
        '
        'pnlBelowTop
        '
        Me.pnlBelowTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBelowTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.pnlBelowTop.Controls.Add(Me.cboDepartments)
        Me.pnlBelowTop.Controls.Add(Me.nupdTotalBudgetWages)
        Me.pnlBelowTop.Controls.Add(Me.nbtnSpreadEvenlyAccross)
        Me.pnlBelowTop.Controls.Add(Me.nbtReloadSalesData)
        Me.pnlBelowTop.Controls.Add(Me.picPrint)
        Me.pnlBelowTop.Location = New System.Drawing.Point(2, 70)
        Me.pnlBelowTop.Name = "pnlBelowTop"
        Me.pnlBelowTop.Size = New System.Drawing.Size(1081, 51)
        Me.pnlBelowTop.TabIndex = 0
        '
        'cboDepartments
        '
        Me.cboDepartments.CheckBoxes = True
        Me.cboDepartments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDepartments.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboDepartments.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboDepartments.ForceAtLeastOneCheck = False
        Me.cboDepartments.ForceRounded = False
        Me.cboDepartments.FormattingEnabled = True
        Me.cboDepartments.Highlight = False
        Me.cboDepartments.InvertBorder = False
        Me.cboDepartments.Location = New System.Drawing.Point(14, 9)
        Me.cboDepartments.Name = "cboDepartments"
        Me.cboDepartments.PopupThreshold = 0
        Me.cboDepartments.Size = New System.Drawing.Size(215, 30)
        Me.cboDepartments.Style = NewCombo.NewComboStyle.NORMAL
        Me.cboDepartments.TabIndex = 10
        Me.cboDepartments.Text = ""
        Me.cboDepartments.TextDisplayPrefix = ""
        '
        'nupdTotalBudgetWages
        '
        Me.nupdTotalBudgetWages.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nupdTotalBudgetWages.DecimalPlaces = 2
        Me.nupdTotalBudgetWages.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nupdTotalBudgetWages.Location = New System.Drawing.Point(255, 9)
        Me.nupdTotalBudgetWages.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nupdTotalBudgetWages.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nupdTotalBudgetWages.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nupdTotalBudgetWages.Name = "nupdTotalBudgetWages"
        Me.nupdTotalBudgetWages.Size = New System.Drawing.Size(127, 33)
        Me.nupdTotalBudgetWages.TabIndex = 9
        '
        'nbtnSpreadEvenlyAccross
        '
        Me.nbtnSpreadEvenlyAccross.FlatAppearance.BorderSize = 0
        Me.nbtnSpreadEvenlyAccross.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnSpreadEvenlyAccross.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnSpreadEvenlyAccross.Highlight = False
        Me.nbtnSpreadEvenlyAccross.InvertBorder = True
        Me.nbtnSpreadEvenlyAccross.Location = New System.Drawing.Point(389, 9)
        Me.nbtnSpreadEvenlyAccross.Name = "nbtnSpreadEvenlyAccross"
        Me.nbtnSpreadEvenlyAccross.OverrideButtonColours = False
        Me.nbtnSpreadEvenlyAccross.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnSpreadEvenlyAccross.Size = New System.Drawing.Size(127, 33)
        Me.nbtnSpreadEvenlyAccross.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtnSpreadEvenlyAccross.TabIndex = 8
        Me.nbtnSpreadEvenlyAccross.Text = "Spread Evenly Across"
        Me.nbtnSpreadEvenlyAccross.UseVisualStyleBackColor = False
        Me.nbtnSpreadEvenlyAccross.VeryRound = False
        '
        'nbtReloadSalesData
        '
        Me.nbtReloadSalesData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtReloadSalesData.FlatAppearance.BorderSize = 0
        Me.nbtReloadSalesData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtReloadSalesData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtReloadSalesData.Highlight = False
        Me.nbtReloadSalesData.InvertBorder = True
        Me.nbtReloadSalesData.Location = New System.Drawing.Point(871, 9)
        Me.nbtReloadSalesData.Name = "nbtReloadSalesData"
        Me.nbtReloadSalesData.OverrideButtonColours = False
        Me.nbtReloadSalesData.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtReloadSalesData.Size = New System.Drawing.Size(127, 33)
        Me.nbtReloadSalesData.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtReloadSalesData.TabIndex = 7
        Me.nbtReloadSalesData.Text = "Reload Data"
        Me.nbtReloadSalesData.UseVisualStyleBackColor = False
        Me.nbtReloadSalesData.VeryRound = False
        '
        'picPrint
        '
        Me.picPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picPrint.Image = CType(resources.GetObject("picPrint.Image"), System.Drawing.Image)
        Me.picPrint.Location = New System.Drawing.Point(1022, 9)
        Me.picPrint.Name = "picPrint"
        Me.picPrint.Size = New System.Drawing.Size(36, 36)
        Me.picPrint.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPrint.TabIndex = 2
        Me.picPrint.TabStop = False
        '
        'lblNewLookWeeklyCost
        '
        Me.lblNewLookWeeklyCost.BackColor = System.Drawing.Color.Transparent
        Me.lblNewLookWeeklyCost.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.0!, System.Drawing.FontStyle.Bold)
        Me.lblNewLookWeeklyCost.ForeColor = System.Drawing.Color.White
        Me.lblNewLookWeeklyCost.Location = New System.Drawing.Point(19, 13)
        Me.lblNewLookWeeklyCost.Name = "lblNewLookWeeklyCost"
        Me.lblNewLookWeeklyCost.Size = New System.Drawing.Size(241, 40)
        Me.lblNewLookWeeklyCost.TabIndex = 2
        Me.lblNewLookWeeklyCost.Text = ""
        Me.lblNewLookWeeklyCost.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblNewLookCostPerHour
        '
        Me.lblNewLookCostPerHour.BackColor = System.Drawing.Color.Transparent
        Me.lblNewLookCostPerHour.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.0!, System.Drawing.FontStyle.Bold)
        Me.lblNewLookCostPerHour.ForeColor = System.Drawing.Color.White
        Me.lblNewLookCostPerHour.Location = New System.Drawing.Point(483, 13)
        Me.lblNewLookCostPerHour.Name = "lblNewLookCostPerHour"
        Me.lblNewLookCostPerHour.Size = New System.Drawing.Size(167, 40)
        Me.lblNewLookCostPerHour.TabIndex = 3
        Me.lblNewLookCostPerHour.Text = ""
        Me.lblNewLookCostPerHour.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.5!)
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(659, 14)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 44)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Projected" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Cost Per Hour"
        '
        'lblNLPSalesWording
        '
        Me.lblNLPSalesWording.AutoSize = True
        Me.lblNLPSalesWording.BackColor = System.Drawing.Color.Transparent
        Me.lblNLPSalesWording.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.5!)
        Me.lblNLPSalesWording.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.lblNLPSalesWording.Location = New System.Drawing.Point(266, 14)
        Me.lblNLPSalesWording.Name = "lblNLPSalesWording"
        Me.lblNLPSalesWording.Size = New System.Drawing.Size(187, 44)
        Me.lblNLPSalesWording.TabIndex = 4
        Me.lblNLPSalesWording.Text = "Projected Wages"
        '
        'uctNewLookSales
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.Controls.Add(Me.pnlMain)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "uctNewLookSales"
        Me.Size = New System.Drawing.Size(1111, 700)
        Me.Controls.SetChildIndex(Me.pnlCalc, 0)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.pnlCalc.ResumeLayout(False)
        Me.pnlCalc.PerformLayout()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlNewLookSales.ResumeLayout(False)
        CType(Me.ngrSales, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlBelowTop.ResumeLayout(False)
        CType(Me.nupdTotalBudgetWages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlNewLookSales As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBelowTop As System.Windows.Forms.Panel
    Friend WithEvents picPrint As System.Windows.Forms.PictureBox
    Friend WithEvents lblNewLookWeeklyCost As System.Windows.Forms.Label
    Friend WithEvents lblNewLookCostPerHour As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblNLPSalesWording As System.Windows.Forms.Label
    Friend WithEvents ngrSales As NewFlexGrid
    Friend WithEvents btnSave As NewButton
    Friend WithEvents btnClose As NewButton
    Friend WithEvents nbtReloadSalesData As NewButton
    Friend WithEvents nbtnSpreadEvenlyAccross As NewButton
    Friend WithEvents nupdTotalBudgetWages As NewNumericUpDown
    Public WithEvents cboDepartments As NewCombo

End Class
End Namespace

Namespace WelroDex
Partial Class frmViewTimesheet
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblInstruct = New System.Windows.Forms.Label()
        Me.pnlNavigate = New System.Windows.Forms.Panel()
        Me.pnlDetail = New System.Windows.Forms.Panel()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.lblCountHeading = New System.Windows.Forms.Label()
        Me.btnUntickAll = New System.Windows.Forms.Button()
        Me.btnTickAll = New System.Windows.Forms.Button()
        Me.btnPrintSummary = New System.Windows.Forms.Button()
        Me.btnPrintTimesheet = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.tbcHold = New System.Windows.Forms.TabControl()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSendToTester = New System.Windows.Forms.Button()
        Me.lstSort = New System.Windows.Forms.ListBox()
        Me.pnlStep1 = New System.Windows.Forms.Panel()
        Me.optDateRange = New WelroDex.uctGroupOption()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtpTo = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker()
        Me.optPayPeriod = New WelroDex.uctGroupOption()
        Me.lvwWeeks = New System.Windows.Forms.ListView()
        Me.pnlStep2 = New System.Windows.Forms.Panel()
        Me.lvwNames = New System.Windows.Forms.ListView()
        Me.pnlStep3 = New System.Windows.Forms.Panel()
        Me.tbc2Weeks = New System.Windows.Forms.TabControl()
        Me.tabWeek1 = New System.Windows.Forms.TabPage()
        Me.tabWeek2 = New System.Windows.Forms.TabPage()
        Me.tabBreakdown = New System.Windows.Forms.TabPage()
        Me.grd2Weeks = New System.Windows.Forms.DataGridView()
        Me.OneWeekTabs = New System.Windows.Forms.TabControl()
        Me.tabWeek1Only = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.OneWeekGrid = New System.Windows.Forms.DataGridView()
        Me.pnlStep0 = New System.Windows.Forms.Panel()
        Me.lvwStores = New System.Windows.Forms.ListView()
        Me.btnAwardCompare = New System.Windows.Forms.Button()
        Me.pnlNavigate.SuspendLayout()
        Me.pnlDetail.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.optDateRange.SuspendLayout()
        Me.optPayPeriod.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        Me.tbc2Weeks.SuspendLayout()
        Me.tabBreakdown.SuspendLayout()
        CType(Me.grd2Weeks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OneWeekTabs.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.OneWeekGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep0.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInstruct
        '
        Me.lblInstruct.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblInstruct.BackColor = System.Drawing.Color.White
        Me.lblInstruct.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.Location = New System.Drawing.Point(0, 0)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.Size = New System.Drawing.Size(749, 51)
        Me.lblInstruct.TabIndex = 17
        Me.lblInstruct.Text = StringResources2.StringTable.GetMessageText(235260)
        '
        'pnlNavigate
        '
        Me.pnlNavigate.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.pnlNavigate.Controls.Add(Me.btnAwardCompare)
        Me.pnlNavigate.Controls.Add(Me.pnlDetail)
        Me.pnlNavigate.Controls.Add(Me.btnPrintSummary)
        Me.pnlNavigate.Controls.Add(Me.btnPrintTimesheet)
        Me.pnlNavigate.Controls.Add(Me.btnPrint)
        Me.pnlNavigate.Controls.Add(Me.tbcHold)
        Me.pnlNavigate.Controls.Add(Me.btnNext)
        Me.pnlNavigate.Controls.Add(Me.btnPrev)
        Me.pnlNavigate.Controls.Add(Me.btnCancel)
        Me.pnlNavigate.Controls.Add(Me.btnSendToTester)
        Me.pnlNavigate.Location = New System.Drawing.Point(4, 494)
        Me.pnlNavigate.Name = "pnlNavigate"
        Me.pnlNavigate.Size = New System.Drawing.Size(737, 67)
        Me.pnlNavigate.TabIndex = 18
        '
        'pnlDetail
        '
        Me.pnlDetail.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.pnlDetail.Controls.Add(Me.lblCount)
        Me.pnlDetail.Controls.Add(Me.lblCountHeading)
        Me.pnlDetail.Controls.Add(Me.btnUntickAll)
        Me.pnlDetail.Controls.Add(Me.btnTickAll)
        Me.pnlDetail.Location = New System.Drawing.Point(23, 3)
        Me.pnlDetail.Name = "pnlDetail"
        Me.pnlDetail.Size = New System.Drawing.Size(257, 25)
        Me.pnlDetail.TabIndex = 23
        Me.pnlDetail.Visible = False
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(210, 5)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(0, 13)
        Me.lblCount.TabIndex = 22
        '
        'lblCountHeading
        '
        Me.lblCountHeading.AutoSize = True
        Me.lblCountHeading.Location = New System.Drawing.Point(166, 5)
        Me.lblCountHeading.Name = "lblCountHeading"
        Me.lblCountHeading.Size = New System.Drawing.Size(38, 13)
        Me.lblCountHeading.TabIndex = 21
        Me.lblCountHeading.Text = StringResources2.StringTable.GetMessageText(235402)
        '
        'btnUntickAll
        '
        Me.btnUntickAll.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnUntickAll.Location = New System.Drawing.Point(85, 0)
        Me.btnUntickAll.Name = "btnUntickAll"
        Me.btnUntickAll.Size = New System.Drawing.Size(75, 23)
        Me.btnUntickAll.TabIndex = 20
        Me.btnUntickAll.Text = StringResources2.StringTable.GetMessageText(235418)
        Me.btnUntickAll.UseVisualStyleBackColor = True
        '
        'btnTickAll
        '
        Me.btnTickAll.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnTickAll.Location = New System.Drawing.Point(4, 0)
        Me.btnTickAll.Name = "btnTickAll"
        Me.btnTickAll.Size = New System.Drawing.Size(75, 23)
        Me.btnTickAll.TabIndex = 19
        Me.btnTickAll.Text = StringResources2.StringTable.GetMessageText(223560)
        Me.btnTickAll.UseVisualStyleBackColor = True
        '
        'btnPrintSummary
        '
        Me.btnPrintSummary.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnPrintSummary.Location = New System.Drawing.Point(131, 34)
        Me.btnPrintSummary.Name = "btnPrintSummary"
        Me.btnPrintSummary.Size = New System.Drawing.Size(115, 23)
        Me.btnPrintSummary.TabIndex = 18
        Me.btnPrintSummary.Text = StringResources2.StringTable.GetMessageText(235474)
        Me.btnPrintSummary.UseVisualStyleBackColor = True
        Me.btnPrintSummary.Visible = False
        '
        'btnPrintTimesheet
        '
        Me.btnPrintTimesheet.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnPrintTimesheet.Location = New System.Drawing.Point(252, 34)
        Me.btnPrintTimesheet.Name = "btnPrintTimesheet"
        Me.btnPrintTimesheet.Size = New System.Drawing.Size(115, 23)
        Me.btnPrintTimesheet.TabIndex = 17
        Me.btnPrintTimesheet.Text = StringResources2.StringTable.GetMessageText(225710)
        Me.btnPrintTimesheet.UseVisualStyleBackColor = True
        Me.btnPrintTimesheet.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnPrint.Location = New System.Drawing.Point(370, 34)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(115, 23)
        Me.btnPrint.TabIndex = 16
        Me.btnPrint.Text = StringResources2.StringTable.GetMessageText(218632)
        Me.btnPrint.UseVisualStyleBackColor = True
        Me.btnPrint.Visible = False
        '
        'tbcHold
        '
        Me.tbcHold.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tbcHold.Location = New System.Drawing.Point(3, 3)
        Me.tbcHold.Name = "tbcHold"
        Me.tbcHold.SelectedIndex = 0
        Me.tbcHold.Size = New System.Drawing.Size(16, 29)
        Me.tbcHold.TabIndex = 14
        Me.tbcHold.Visible = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnNext.Location = New System.Drawing.Point(571, 34)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 13
        Me.btnNext.Text = StringResources2.StringTable.GetMessageText(228192)
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnPrev
        '
        Me.btnPrev.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnPrev.Enabled = False
        Me.btnPrev.Location = New System.Drawing.Point(490, 34)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(75, 23)
        Me.btnPrev.TabIndex = 12
        Me.btnPrev.Text = StringResources2.StringTable.GetMessageText(228818)
        Me.btnPrev.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnCancel.Location = New System.Drawing.Point(652, 34)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = StringResources2.StringTable.GetMessageText(35228)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSendToTester
        '
        Me.btnSendToTester.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnSendToTester.Location = New System.Drawing.Point(1, 34)
        Me.btnSendToTester.Name = "btnSendToTester"
        Me.btnSendToTester.Size = New System.Drawing.Size(124, 23)
        Me.btnSendToTester.TabIndex = 15
        Me.btnSendToTester.Text = StringResources2.StringTable.GetMessageText(235594)
        Me.btnSendToTester.UseVisualStyleBackColor = True
        '
        'lstSort
        '
        Me.lstSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSort.FormattingEnabled = True
        Me.lstSort.ItemHeight = 16
        Me.lstSort.Location = New System.Drawing.Point(622, 394)
        Me.lstSort.Name = "lstSort"
        Me.lstSort.Size = New System.Drawing.Size(96, 84)
        Me.lstSort.Sorted = True
        Me.lstSort.TabIndex = 21
        Me.lstSort.Visible = False
        '
        'pnlStep1
        '
        Me.pnlStep1.Controls.Add(Me.optDateRange)
        Me.pnlStep1.Controls.Add(Me.optPayPeriod)
        Me.pnlStep1.Controls.Add(Me.lstSort)
        Me.pnlStep1.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(748, 564)
        Me.pnlStep1.TabIndex = 23
        '
        'optDateRange
        '
        Me.optDateRange.Checked = False
        Me.optDateRange.Controls.Add(Me.Label2)
        Me.optDateRange.Controls.Add(Me.dtpTo)
        Me.optDateRange.Controls.Add(Me.Label1)
        Me.optDateRange.Controls.Add(Me.dtpFrom)
        Me.optDateRange.HideContainer = False
        Me.optDateRange.Location = New System.Drawing.Point(80, 290)
        Me.optDateRange.Name = "optDateRange"
        Me.optDateRange.Size = New System.Drawing.Size(496, 199)
        Me.optDateRange.TabIndex = 24
        Me.optDateRange.Text = StringResources2.StringTable.GetMessageText(235666)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(30, 122)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 18)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = StringResources2.StringTable.GetMessageText(217328)
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(67, 118)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(200, 20)
        Me.dtpTo.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(18, 73)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 18)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = StringResources2.StringTable.GetMessageText(217352)
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(67, 69)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(200, 20)
        Me.dtpFrom.TabIndex = 5
        '
        'optPayPeriod
        '
        Me.optPayPeriod.Checked = True
        Me.optPayPeriod.Controls.Add(Me.lvwWeeks)
        Me.optPayPeriod.HideContainer = False
        Me.optPayPeriod.Location = New System.Drawing.Point(80, 60)
        Me.optPayPeriod.Name = "optPayPeriod"
        Me.optPayPeriod.Size = New System.Drawing.Size(496, 222)
        Me.optPayPeriod.TabIndex = 23
        Me.optPayPeriod.Text = "Option 1: Select pay period"
        '
        'lvwWeeks
        '
        Me.lvwWeeks.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwWeeks.HideSelection = False
        Me.lvwWeeks.Location = New System.Drawing.Point(10, 34)
        Me.lvwWeeks.MultiSelect = False
        Me.lvwWeeks.Name = "lvwWeeks"
        Me.lvwWeeks.Size = New System.Drawing.Size(470, 177)
        Me.lvwWeeks.TabIndex = 22
        Me.lvwWeeks.UseCompatibleStateImageBehavior = False
        Me.lvwWeeks.View = System.Windows.Forms.View.List
        '
        'pnlStep2
        '
        Me.pnlStep2.Controls.Add(Me.lvwNames)
        Me.pnlStep2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep2.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(748, 564)
        Me.pnlStep2.TabIndex = 23
        '
        'lvwNames
        '
        Me.lvwNames.CheckBoxes = True
        Me.lvwNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwNames.HideSelection = False
        Me.lvwNames.Location = New System.Drawing.Point(62, 77)
        Me.lvwNames.MultiSelect = False
        Me.lvwNames.Name = "lvwNames"
        Me.lvwNames.Size = New System.Drawing.Size(604, 351)
        Me.lvwNames.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwNames.TabIndex = 24
        Me.lvwNames.UseCompatibleStateImageBehavior = False
        Me.lvwNames.View = System.Windows.Forms.View.List
        '
        'pnlStep3
        '
        Me.pnlStep3.Controls.Add(Me.tbc2Weeks)
        Me.pnlStep3.Controls.Add(Me.OneWeekTabs)
        Me.pnlStep3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep3.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep3.Name = "pnlStep3"
        Me.pnlStep3.Size = New System.Drawing.Size(748, 564)
        Me.pnlStep3.TabIndex = 24
        '
        'tbc2Weeks
        '
        Me.tbc2Weeks.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tbc2Weeks.Controls.Add(Me.tabWeek1)
        Me.tbc2Weeks.Controls.Add(Me.tabWeek2)
        Me.tbc2Weeks.Controls.Add(Me.tabBreakdown)
        Me.tbc2Weeks.Location = New System.Drawing.Point(4, 54)
        Me.tbc2Weeks.Name = "tbc2Weeks"
        Me.tbc2Weeks.SelectedIndex = 0
        Me.tbc2Weeks.Size = New System.Drawing.Size(741, 424)
        Me.tbc2Weeks.TabIndex = 0
        '
        'tabWeek1
        '
        Me.tabWeek1.BackColor = System.Drawing.Color.White
        Me.tabWeek1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tabWeek1.Location = New System.Drawing.Point(4, 22)
        Me.tabWeek1.Name = "tabWeek1"
        Me.tabWeek1.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWeek1.Size = New System.Drawing.Size(733, 398)
        Me.tabWeek1.TabIndex = 0
        Me.tabWeek1.Tag = StringResources2.StringTable.GetMessageText(235826)
        Me.tabWeek1.Text = StringResources2.StringTable.GetMessageText(235826)
        '
        'tabWeek2
        '
        Me.tabWeek2.BackColor = System.Drawing.Color.White
        Me.tabWeek2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tabWeek2.Location = New System.Drawing.Point(4, 22)
        Me.tabWeek2.Name = "tabWeek2"
        Me.tabWeek2.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWeek2.Size = New System.Drawing.Size(733, 398)
        Me.tabWeek2.TabIndex = 1
        Me.tabWeek2.Tag = StringResources2.StringTable.GetMessageText(235862)
        Me.tabWeek2.Text = StringResources2.StringTable.GetMessageText(235862)
        '
        'tabBreakdown
        '
        Me.tabBreakdown.BackColor = System.Drawing.Color.White
        Me.tabBreakdown.Controls.Add(Me.grd2Weeks)
        Me.tabBreakdown.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tabBreakdown.Location = New System.Drawing.Point(4, 22)
        Me.tabBreakdown.Name = "tabBreakdown"
        Me.tabBreakdown.Size = New System.Drawing.Size(733, 398)
        Me.tabBreakdown.TabIndex = 2
        Me.tabBreakdown.Tag = "Sort by branch"
        Me.tabBreakdown.Text = "Sort by branch"
        '
        'grd2Weeks
        '
        Me.grd2Weeks.AllowUserToAddRows = False
        Me.grd2Weeks.AllowUserToDeleteRows = False
        Me.grd2Weeks.AllowUserToResizeRows = False
        Me.grd2Weeks.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd2Weeks.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.grd2Weeks.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.Format = StringResources2.StringTable.GetMessageText(235930)
        DataGridViewCellStyle2.NullValue = Nothing
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grd2Weeks.DefaultCellStyle = DataGridViewCellStyle2
        Me.grd2Weeks.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grd2Weeks.Location = New System.Drawing.Point(3, 3)
        Me.grd2Weeks.MultiSelect = False
        Me.grd2Weeks.Name = "grd2Weeks"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grd2Weeks.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.grd2Weeks.RowHeadersWidth = 150
        Me.grd2Weeks.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grd2Weeks.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grd2Weeks.ShowEditingIcon = False
        Me.grd2Weeks.Size = New System.Drawing.Size(722, 395)
        Me.grd2Weeks.TabIndex = 22
        '
        'OneWeekTabs
        '
        Me.OneWeekTabs.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.OneWeekTabs.Controls.Add(Me.tabWeek1Only)
        Me.OneWeekTabs.Controls.Add(Me.TabPage3)
        Me.OneWeekTabs.Location = New System.Drawing.Point(4, 54)
        Me.OneWeekTabs.Name = "OneWeekTabs"
        Me.OneWeekTabs.SelectedIndex = 0
        Me.OneWeekTabs.Size = New System.Drawing.Size(732, 424)
        Me.OneWeekTabs.TabIndex = 24
        '
        'tabWeek1Only
        '
        Me.tabWeek1Only.BackColor = System.Drawing.Color.White
        Me.tabWeek1Only.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tabWeek1Only.Location = New System.Drawing.Point(4, 22)
        Me.tabWeek1Only.Name = "tabWeek1Only"
        Me.tabWeek1Only.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWeek1Only.Size = New System.Drawing.Size(724, 398)
        Me.tabWeek1Only.TabIndex = 0
        Me.tabWeek1Only.Tag = StringResources2.StringTable.GetMessageText(235826)
        Me.tabWeek1Only.Text = StringResources2.StringTable.GetMessageText(235826)
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.OneWeekGrid)
        Me.TabPage3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(724, 398)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Tag = "Sort by branch"
        Me.TabPage3.Text = "Sort by branch"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'OneWeekGrid
        '
        Me.OneWeekGrid.AllowUserToAddRows = False
        Me.OneWeekGrid.AllowUserToDeleteRows = False
        Me.OneWeekGrid.AllowUserToResizeRows = False
        Me.OneWeekGrid.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OneWeekGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.OneWeekGrid.ColumnHeadersHeight = 40
        Me.OneWeekGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.Format = StringResources2.StringTable.GetMessageText(235930)
        DataGridViewCellStyle5.NullValue = Nothing
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.OneWeekGrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.OneWeekGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.OneWeekGrid.Location = New System.Drawing.Point(1, 3)
        Me.OneWeekGrid.MultiSelect = False
        Me.OneWeekGrid.Name = "OneWeekGrid"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.OneWeekGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.OneWeekGrid.RowHeadersWidth = 150
        Me.OneWeekGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.OneWeekGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.OneWeekGrid.ShowEditingIcon = False
        Me.OneWeekGrid.Size = New System.Drawing.Size(722, 402)
        Me.OneWeekGrid.TabIndex = 22
        '
        'pnlStep0
        '
        Me.pnlStep0.Controls.Add(Me.lvwStores)
        Me.pnlStep0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep0.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep0.Name = "pnlStep0"
        Me.pnlStep0.Size = New System.Drawing.Size(748, 564)
        Me.pnlStep0.TabIndex = 24
        '
        'lvwStores
        '
        Me.lvwStores.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwStores.HideSelection = False
        Me.lvwStores.Location = New System.Drawing.Point(47, 63)
        Me.lvwStores.MultiSelect = False
        Me.lvwStores.Name = "lvwStores"
        Me.lvwStores.Size = New System.Drawing.Size(659, 349)
        Me.lvwStores.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwStores.TabIndex = 22
        Me.lvwStores.UseCompatibleStateImageBehavior = False
        Me.lvwStores.View = System.Windows.Forms.View.List
        '
        'btnAwardCompare
        '
        Me.btnAwardCompare.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btnAwardCompare.Location = New System.Drawing.Point(571, 8)
        Me.btnAwardCompare.Name = "btnAwardCompare"
        Me.btnAwardCompare.Size = New System.Drawing.Size(156, 23)
        Me.btnAwardCompare.TabIndex = 24
        Me.btnAwardCompare.Text = StringResources2.StringTable.GetMessageText(236112)
        Me.btnAwardCompare.UseVisualStyleBackColor = True
        Me.btnAwardCompare.Visible = False
        '
        'frmViewTimesheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(748, 564)
        Me.Controls.Add(Me.lblInstruct)
        Me.Controls.Add(Me.pnlNavigate)
        Me.Controls.Add(Me.pnlStep3)
        Me.Controls.Add(Me.pnlStep2)
        Me.Controls.Add(Me.pnlStep0)
        Me.Controls.Add(Me.pnlStep1)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(764, 603)
        Me.Name = "frmViewTimesheet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "  "
        Me.pnlNavigate.ResumeLayout(False)
        Me.pnlDetail.ResumeLayout(False)
        Me.pnlDetail.PerformLayout()
        Me.pnlStep1.ResumeLayout(False)
        Me.optDateRange.ResumeLayout(False)
        Me.optDateRange.PerformLayout()
        Me.optPayPeriod.ResumeLayout(False)
        Me.optPayPeriod.PerformLayout()
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep3.ResumeLayout(False)
        Me.tbc2Weeks.ResumeLayout(False)
        Me.tabBreakdown.ResumeLayout(False)
        CType(Me.grd2Weeks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OneWeekTabs.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        CType(Me.OneWeekGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep0.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

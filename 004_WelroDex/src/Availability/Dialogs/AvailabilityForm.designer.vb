Namespace Availability.Dialogs
Partial Class AvailabilityForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.grpDay = New System.Windows.Forms.GroupBox()
        Me._radAnyTime = New System.Windows.Forms.RadioButton()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.lblAnd = New System.Windows.Forms.Label()
        Me.tmeEndTime = New System.Windows.Forms.DateTimePicker()
        Me.tmeStartTime = New System.Windows.Forms.DateTimePicker()
        Me._radOnly = New System.Windows.Forms.RadioButton()
        Me._radNotAtAll = New System.Windows.Forms.RadioButton()
        Me.grpStaff = New System.Windows.Forms.GroupBox()
        Me.cboStaff = New WelroDex.uctSortedCombo()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dteEnd = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dteStart = New System.Windows.Forms.DateTimePicker()
        Me._tbDays = New C1.Win.C1Command.C1DockingTab()
        Me.c1tbcdays = New C1.Win.C1Command.C1DockingTabPage()
        Me.TopPanel2 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rdWeekly = New System.Windows.Forms.RadioButton()
        Me.rdFortnight = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rdShowRosterOrder = New System.Windows.Forms.RadioButton()
        Me.rdShowDateOrder = New System.Windows.Forms.RadioButton()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.pnltabs = New System.Windows.Forms.Panel()
        Me.grdCopyToDays = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlSharedEditCtls = New System.Windows.Forms.SplitContainer()
        Me.pnlcopytoTop = New System.Windows.Forms.Panel()
        Me.btnCopyCancel = New System.Windows.Forms.Button()
        Me.btnCopyDone = New System.Windows.Forms.Button()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.tt = New System.Windows.Forms.ToolTip(Me._components)
        Me.grpDay.SuspendLayout()
        Me.grpStaff.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me._tbDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._tbDays.SuspendLayout()
        Me.TopPanel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnltabs.SuspendLayout()
        CType(Me.grdCopyToDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlSharedEditCtls, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSharedEditCtls.Panel1.SuspendLayout()
        Me.pnlSharedEditCtls.Panel2.SuspendLayout()
        Me.pnlSharedEditCtls.SuspendLayout()
        Me.pnlcopytoTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(8, 123)
        Me.btnCopy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCopy.Name = CStr(DecodeString(609820))
        Me.btnCopy.Size = New System.Drawing.Size(173, 28)
        Me.btnCopy.TabIndex = 30
        Me.btnCopy.Text = CStr(DecodeString(676514))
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
        Me.grpDay.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpDay.Location = New System.Drawing.Point(0, 0)
        Me.grpDay.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpDay.Name = CStr(DecodeString(676564))
        Me.grpDay.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpDay.Size = New System.Drawing.Size(502, 116)
        Me.grpDay.TabIndex = 27
        Me.grpDay.TabStop = False
        '
        '_radAnyTime
        '
        Me._radAnyTime.AutoSize = True
        Me._radAnyTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me._radAnyTime.Location = New System.Drawing.Point(25, 80)
        Me._radAnyTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._radAnyTime.Name = CStr(DecodeString(676580))
        Me._radAnyTime.Size = New System.Drawing.Size(144, 21)
        Me._radAnyTime.TabIndex = 31
        Me._radAnyTime.TabStop = True
        Me._radAnyTime.Text = CStr(DecodeString(676606))
        Me._radAnyTime.UseVisualStyleBackColor = True
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.FormattingEnabled = True
        Me.cboType.Items.AddRange(New Object() {StringTable.StringTable.GetMessageText(676644), DecodeString(676660), StringTable.StringTable.GetMessageText(676674), DecodeString(676718)})
        Me.cboType.Location = New System.Drawing.Point(188, 50)
        Me.cboType.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboType.Name = CStr(DecodeString(676762))
        Me.cboType.Size = New System.Drawing.Size(203, 24)
        Me.cboType.TabIndex = 30
        '
        'lblAnd
        '
        Me.lblAnd.AutoSize = True
        Me.lblAnd.Location = New System.Drawing.Point(512, 54)
        Me.lblAnd.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAnd.Name = CStr(DecodeString(373852))
        Me.lblAnd.Size = New System.Drawing.Size(32, 17)
        Me.lblAnd.TabIndex = 29
        Me.lblAnd.Text = CStr(DecodeString(373868))
        '
        'tmeEndTime
        '
        Me.tmeEndTime.CustomFormat = CStr(DecodeString(222032))
        Me.tmeEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.tmeEndTime.Location = New System.Drawing.Point(553, 49)
        Me.tmeEndTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tmeEndTime.Name = CStr(DecodeString(676780))
        Me.tmeEndTime.ShowUpDown = True
        Me.tmeEndTime.Size = New System.Drawing.Size(103, 22)
        Me.tmeEndTime.TabIndex = 28
        Me.tmeEndTime.Value = New Date(2006, 2, 14, 12, 0, 0, 0)
        '
        'tmeStartTime
        '
        Me.tmeStartTime.CustomFormat = StringTable.StringTable.GetMessageText(222032)
        Me.tmeStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.tmeStartTime.Location = New System.Drawing.Point(400, 49)
        Me.tmeStartTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tmeStartTime.Name = CStr(DecodeString(676804))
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
        Me._radOnly.Name = StringTable.StringTable.GetMessageText(676832)
        Me._radOnly.Size = New System.Drawing.Size(117, 21)
        Me._radOnly.TabIndex = 26
        Me._radOnly.TabStop = True
        Me._radOnly.Text = StringTable.StringTable.GetMessageText(676852)
        Me._radOnly.UseVisualStyleBackColor = True
        '
        '_radNotAtAll
        '
        Me._radNotAtAll.AutoSize = True
        Me._radNotAtAll.BackColor = System.Drawing.Color.Transparent
        Me._radNotAtAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me._radNotAtAll.Location = New System.Drawing.Point(25, 23)
        Me._radNotAtAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._radNotAtAll.Name = CStr(DecodeString(676882))
        Me._radNotAtAll.Size = New System.Drawing.Size(141, 21)
        Me._radNotAtAll.TabIndex = 25
        Me._radNotAtAll.TabStop = True
        Me._radNotAtAll.Text = CStr(DecodeString(676910))
        Me._radNotAtAll.UseVisualStyleBackColor = False
        '
        'grpStaff
        '
        Me.grpStaff.Controls.Add(Me.cboStaff)
        Me.grpStaff.Location = New System.Drawing.Point(16, 15)
        Me.grpStaff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpStaff.Name = CStr(DecodeString(676950))
        Me.grpStaff.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpStaff.Size = New System.Drawing.Size(311, 63)
        Me.grpStaff.TabIndex = 43
        Me.grpStaff.TabStop = False
        Me.grpStaff.Text = StringTable.StringTable.GetMessageText(257916)
        '
        'cboStaff
        '
        Me.cboStaff.Location = New System.Drawing.Point(25, 22)
        Me.cboStaff.Margin = New System.Windows.Forms.Padding(5, 5, 5, 5)
        Me.cboStaff.MaximumSize = New System.Drawing.Size(667, 26)
        Me.cboStaff.MinimumSize = New System.Drawing.Size(27, 26)
        Me.cboStaff.Name = StringTable.StringTable.GetMessageText(217208)
        Me.cboStaff.Size = New System.Drawing.Size(260, 26)
        Me.cboStaff.SortReverse = False
        Me.cboStaff.SortType = WelroDex.uctSortedCombo.SortTypes.STRING_SORT
        Me.cboStaff.TabIndex = 23
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(1081, 18)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = StringTable.StringTable.GetMessageText(210870)
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.TabIndex = 42
        Me.btnCancel.Text = CStr(DecodeString(35228))
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(973, 18)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnOK.Name = StringTable.StringTable.GetMessageText(212892)
        Me.btnOK.Size = New System.Drawing.Size(100, 28)
        Me.btnOK.TabIndex = 41
        Me.btnOK.Text = StringTable.StringTable.GetMessageText(16086)
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dteEnd)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.dteStart)
        Me.GroupBox1.Location = New System.Drawing.Point(371, 15)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Name = StringTable.StringTable.GetMessageText(36428)
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(335, 63)
        Me.GroupBox1.TabIndex = 40
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = CStr(DecodeString(676970))
        '
        'dteEnd
        '
        Me.dteEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dteEnd.Location = New System.Drawing.Point(193, 23)
        Me.dteEnd.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dteEnd.Name = CStr(DecodeString(676988))
        Me.dteEnd.Size = New System.Drawing.Size(117, 22)
        Me.dteEnd.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(152, 28)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = CStr(DecodeString(210688))
        Me.Label2.Size = New System.Drawing.Size(32, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = CStr(DecodeString(373868))
        '
        'dteStart
        '
        Me.dteStart.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dteStart.Location = New System.Drawing.Point(25, 23)
        Me.dteStart.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.dteStart.Name = StringTable.StringTable.GetMessageText(408412)
        Me.dteStart.Size = New System.Drawing.Size(117, 22)
        Me.dteStart.TabIndex = 17
        '
        '_tbDays
        '
        Me._tbDays.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._tbDays.Controls.Add(Me.c1tbcdays)
        Me._tbDays.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tbDays.Location = New System.Drawing.Point(0, 0)
        Me._tbDays.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me._tbDays.Name = StringTable.StringTable.GetMessageText(677004)
        Me._tbDays.SelectedTabBold = True
        Me._tbDays.ShowTabList = True
        Me._tbDays.Size = New System.Drawing.Size(620, 146)
        Me._tbDays.TabIndex = 52
        Me._tbDays.TabLook = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me._tbDays.TabsSpacing = 5
        Me._tbDays.TabStyle = CType(7, C1.Win.C1Command.TabStyleEnum)
        Me._tbDays.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Blue
        Me._tbDays.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
        '
        'c1tbcdays
        '
        Me.c1tbcdays.Image = AppResources.ImageResources.Deleteicon16
        Me.c1tbcdays.Location = New System.Drawing.Point(0, 26)
        Me.c1tbcdays.Name = CStr(DecodeString(677022))
        Me.c1tbcdays.Size = New System.Drawing.Size(620, 120)
        Me.c1tbcdays.TabIndex = 0
        Me.c1tbcdays.Text = StringTable.StringTable.GetMessageText(50742)
        '
        'TopPanel2
        '
        Me.TopPanel2.Controls.Add(Me.GroupBox2)
        Me.TopPanel2.Controls.Add(Me.Panel2)
        Me.TopPanel2.Controls.Add(Me.Panel1)
        Me.TopPanel2.Controls.Add(Me.grpStaff)
        Me.TopPanel2.Controls.Add(Me.GroupBox1)
        Me.TopPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TopPanel2.Name = StringTable.StringTable.GetMessageText(529142)
        Me.TopPanel2.Size = New System.Drawing.Size(1203, 222)
        Me.TopPanel2.TabIndex = 53
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 129)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = CStr(DecodeString(355582))
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(575, 70)
        Me.GroupBox2.TabIndex = 61
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = CStr(DecodeString(677044))
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Image = GetCheckIcon()
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(8, 26)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = CStr(DecodeString(35168))
        Me.Label1.Size = New System.Drawing.Size(107, 28)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = CStr(DecodeString(677060))
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Image = GetDeleteIcon()
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Location = New System.Drawing.Point(123, 26)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = CStr(DecodeString(216786))
        Me.Label3.Size = New System.Drawing.Size(148, 28)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = CStr(DecodeString(677082))
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font(CStr(DecodeString(213860)), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Image = AppResources.ImageResources.ExclamationTransparentSmall
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label4.Location = New System.Drawing.Point(279, 26)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = CStr(DecodeString(222130))
        Me.Label4.Size = New System.Drawing.Size(189, 28)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = StringTable.StringTable.GetMessageText(677112)
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rdWeekly)
        Me.Panel2.Controls.Add(Me.rdFortnight)
        Me.Panel2.Location = New System.Drawing.Point(16, 82)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel2.Name = CStr(DecodeString(307684))
        Me.Panel2.Size = New System.Drawing.Size(267, 39)
        Me.Panel2.TabIndex = 60
        '
        'rdWeekly
        '
        Me.rdWeekly.AutoSize = True
        Me.rdWeekly.Checked = True
        Me.rdWeekly.Location = New System.Drawing.Point(20, 10)
        Me.rdWeekly.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdWeekly.Name = CStr(DecodeString(579162))
        Me.rdWeekly.Size = New System.Drawing.Size(75, 21)
        Me.rdWeekly.TabIndex = 44
        Me.rdWeekly.TabStop = True
        Me.rdWeekly.Text = CStr(DecodeString(158660))
        Me.rdWeekly.UseVisualStyleBackColor = True
        '
        'rdFortnight
        '
        Me.rdFortnight.AutoSize = True
        Me.rdFortnight.Location = New System.Drawing.Point(132, 10)
        Me.rdFortnight.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdFortnight.Name = CStr(DecodeString(677154))
        Me.rdFortnight.Size = New System.Drawing.Size(95, 21)
        Me.rdFortnight.TabIndex = 45
        Me.rdFortnight.Text = StringTable.StringTable.GetMessageText(299088)
        Me.rdFortnight.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.rdShowRosterOrder)
        Me.Panel1.Controls.Add(Me.rdShowDateOrder)
        Me.Panel1.Location = New System.Drawing.Point(649, 92)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = StringTable.StringTable.GetMessageText(305958)
        Me.Panel1.Size = New System.Drawing.Size(432, 107)
        Me.Panel1.TabIndex = 59
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 75)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = CStr(DecodeString(309778))
        Me.Label5.Size = New System.Drawing.Size(352, 17)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = CStr(DecodeString(677180))
        '
        'rdShowRosterOrder
        '
        Me.rdShowRosterOrder.AutoSize = True
        Me.rdShowRosterOrder.Location = New System.Drawing.Point(4, 37)
        Me.rdShowRosterOrder.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdShowRosterOrder.Name = CStr(DecodeString(677294))
        Me.rdShowRosterOrder.Size = New System.Drawing.Size(194, 21)
        Me.rdShowRosterOrder.TabIndex = 2
        Me.rdShowRosterOrder.Text = CStr(DecodeString(677332))
        Me.rdShowRosterOrder.UseVisualStyleBackColor = True
        '
        'rdShowDateOrder
        '
        Me.rdShowDateOrder.AutoSize = True
        Me.rdShowDateOrder.Checked = True
        Me.rdShowDateOrder.Location = New System.Drawing.Point(4, 9)
        Me.rdShowDateOrder.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdShowDateOrder.Name = CStr(DecodeString(677384))
        Me.rdShowDateOrder.Size = New System.Drawing.Size(153, 21)
        Me.rdShowDateOrder.TabIndex = 1
        Me.rdShowDateOrder.TabStop = True
        Me.rdShowDateOrder.Text = CStr(DecodeString(677418))
        Me.rdShowDateOrder.UseVisualStyleBackColor = True
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnOK)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 612)
        Me.pnlButtons.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlButtons.Name = StringTable.StringTable.GetMessageText(315406)
        Me.pnlButtons.Size = New System.Drawing.Size(1203, 62)
        Me.pnlButtons.TabIndex = 54
        '
        'pnltabs
        '
        Me.pnltabs.Controls.Add(Me._tbDays)
        Me.pnltabs.Location = New System.Drawing.Point(16, 208)
        Me.pnltabs.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnltabs.Name = CStr(DecodeString(677458))
        Me.pnltabs.Size = New System.Drawing.Size(620, 146)
        Me.pnltabs.TabIndex = 55
        '
        'grdCopyToDays
        '
        Me.grdCopyToDays.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdCopyToDays.ColumnInfo = StringTable.StringTable.GetMessageText(311984)
        Me.grdCopyToDays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdCopyToDays.Location = New System.Drawing.Point(0, 38)
        Me.grdCopyToDays.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grdCopyToDays.Name = StringTable.StringTable.GetMessageText(677476)
        Me.grdCopyToDays.Rows.DefaultSize = 19
        Me.grdCopyToDays.Size = New System.Drawing.Size(660, 179)
        Me.grdCopyToDays.TabIndex = 0
        Me.grdCopyToDays.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlSharedEditCtls
        '
        Me.pnlSharedEditCtls.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.pnlSharedEditCtls.Location = New System.Drawing.Point(20, 361)
        Me.pnlSharedEditCtls.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlSharedEditCtls.Name = CStr(DecodeString(677506))
        '
        'pnlSharedEditCtls.Panel1
        '
        Me.pnlSharedEditCtls.Panel1.Controls.Add(Me.btnCopy)
        Me.pnlSharedEditCtls.Panel1.Controls.Add(Me.grpDay)
        '
        'pnlSharedEditCtls.Panel2
        '
        Me.pnlSharedEditCtls.Panel2.Controls.Add(Me.grdCopyToDays)
        Me.pnlSharedEditCtls.Panel2.Controls.Add(Me.pnlcopytoTop)
        Me.pnlSharedEditCtls.Size = New System.Drawing.Size(1167, 217)
        Me.pnlSharedEditCtls.SplitterDistance = 502
        Me.pnlSharedEditCtls.SplitterWidth = 5
        Me.pnlSharedEditCtls.TabIndex = 57
        '
        'pnlcopytoTop
        '
        Me.pnlcopytoTop.Controls.Add(Me.btnCopyCancel)
        Me.pnlcopytoTop.Controls.Add(Me.btnCopyDone)
        Me.pnlcopytoTop.Controls.Add(Me.chkSelectAll)
        Me.pnlcopytoTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlcopytoTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlcopytoTop.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pnlcopytoTop.Name = StringTable.StringTable.GetMessageText(677544)
        Me.pnlcopytoTop.Size = New System.Drawing.Size(660, 38)
        Me.pnlcopytoTop.TabIndex = 1
        '
        'btnCopyCancel
        '
        Me.btnCopyCancel.Location = New System.Drawing.Point(229, 5)
        Me.btnCopyCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCopyCancel.Name = CStr(DecodeString(677572))
        Me.btnCopyCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCopyCancel.TabIndex = 2
        Me.btnCopyCancel.Text = StringTable.StringTable.GetMessageText(35228)
        Me.btnCopyCancel.UseVisualStyleBackColor = True
        '
        'btnCopyDone
        '
        Me.btnCopyDone.Location = New System.Drawing.Point(121, 5)
        Me.btnCopyDone.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCopyDone.Name = CStr(DecodeString(677602))
        Me.btnCopyDone.Size = New System.Drawing.Size(100, 28)
        Me.btnCopyDone.TabIndex = 1
        Me.btnCopyDone.Text = CStr(DecodeString(310180))
        Me.btnCopyDone.UseVisualStyleBackColor = True
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(4, 10)
        Me.chkSelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkSelectAll.Name = StringTable.StringTable.GetMessageText(224312)
        Me.chkSelectAll.Size = New System.Drawing.Size(88, 21)
        Me.chkSelectAll.TabIndex = 0
        Me.chkSelectAll.Text = CStr(DecodeString(319990))
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'AvailabilityForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1203, 674)
        Me.Controls.Add(Me.pnlSharedEditCtls)
        Me.Controls.Add(Me.pnltabs)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.TopPanel2)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MinimumSize = New System.Drawing.Size(1061, 481)
        Me.Name = CStr(DecodeString(677628))
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = CStr(DecodeString(677672))
        Me.grpDay.ResumeLayout(False)
        Me.grpDay.PerformLayout()
        Me.grpStaff.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me._tbDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me._tbDays.ResumeLayout(False)
        Me.TopPanel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnltabs.ResumeLayout(False)
        CType(Me.grdCopyToDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSharedEditCtls.Panel1.ResumeLayout(False)
        Me.pnlSharedEditCtls.Panel2.ResumeLayout(False)
        CType(Me.pnlSharedEditCtls, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSharedEditCtls.ResumeLayout(False)
        Me.pnlcopytoTop.ResumeLayout(False)
        Me.pnlcopytoTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

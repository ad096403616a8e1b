Namespace WelroDex
Partial Class frmNewLookBulkImport_API
    Inherits frmBulkImport_API

    'New Window Title Bar

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookBulkImport_API))
        Me.nbtDone = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.NewTitleBar1 = New NewTitleBar()
        Me.nlvDelete = New NewListView()
        Me.ColumnHeader22 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader23 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader24 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader25 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader26 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader27 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader28 = New System.Windows.Forms.ColumnHeader()
        Me.nlvUpdate = New NewListView()
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader17 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader18 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader19 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader20 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader21 = New System.Windows.Forms.ColumnHeader()
        Me.nlvCreate = New NewListView()
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader()
        Me.nckSelectDeselectDelete = New NewCheckBox()
        Me.nckSelectDeselectUpdate = New NewCheckBox()
        Me.nckSelectDeselectCreate = New NewCheckBox()
        Me.nckSelectDeselectAll = New NewCheckBox()
        Me.nssMain = New ClientControls.ButtonListPanel()
        Me.nlvInvalid = New NewListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader()
        Me.nllblEmployees = New NewLabel()
        Me.nllblStores = New NewLabel()
        Me.nlpbStores = New NewProgressBar()
        Me.nlpbEmployees = New NewProgressBar()
        Me.SuspendLayout()
        '
        'lblStaff
        '
        Me.lblStaff.Location = New System.Drawing.Point(100, 100)
        '
        'lblSites
        '
        Me.lblSites.Location = New System.Drawing.Point(100, 100)
        '
        'lblStores
        '
        Me.lblStores.Location = New System.Drawing.Point(100, 100)
        '
        'pbStores
        '
        Me.pbStores.Location = New System.Drawing.Point(100, 100)
        Me.pbStores.Size = New System.Drawing.Size(0, 0)
        '
        'pbEmployees
        '
        Me.pbEmployees.Location = New System.Drawing.Point(100, 100)
        Me.pbEmployees.Size = New System.Drawing.Size(0, 0)
        '
        'btnSelectRed
        '
        Me.btnSelectRed.Location = New System.Drawing.Point(100, 100)
        Me.btnSelectRed.Size = New System.Drawing.Size(0, 0)
        Me.btnSelectRed.Visible = False
        '
        'btnSelectOrange
        '
        Me.btnSelectOrange.Location = New System.Drawing.Point(100, 100)
        Me.btnSelectOrange.Size = New System.Drawing.Size(0, 0)
        Me.btnSelectOrange.Visible = False
        '
        'btnSelectGreen
        '
        Me.btnSelectGreen.Location = New System.Drawing.Point(100, 100)
        Me.btnSelectGreen.Size = New System.Drawing.Size(0, 0)
        Me.btnSelectGreen.Visible = False
        '
        'btnSelectBlue
        '
        Me.btnSelectBlue.Location = New System.Drawing.Point(100, 100)
        Me.btnSelectBlue.Size = New System.Drawing.Size(0, 0)
        Me.btnSelectBlue.Visible = False
        '
        'btnUntick
        '
        Me.btnUntick.Location = New System.Drawing.Point(100, 100)
        Me.btnUntick.Size = New System.Drawing.Size(0, 0)
        Me.btnUntick.Visible = False
        '
        'btnTick
        '
        Me.btnTick.Location = New System.Drawing.Point(100, 100)
        Me.btnTick.Size = New System.Drawing.Size(0, 0)
        Me.btnTick.Visible = False
        '
        'lblInvalid
        '
        Me.lblInvalid.Location = New System.Drawing.Point(100, 100)
        Me.lblInvalid.Visible = False
        '
        'lblDelete
        '
        Me.lblDelete.Location = New System.Drawing.Point(100, 100)
        Me.lblDelete.Visible = False
        '
        'lblUpdate
        '
        Me.lblUpdate.Location = New System.Drawing.Point(100, 100)
        Me.lblUpdate.Visible = False
        '
        'lblCreate
        '
        Me.lblCreate.Location = New System.Drawing.Point(100, 100)
        Me.lblCreate.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(100, 100)
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(100, 100)
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(100, 100)
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(0, 0)
        Me.btnOK.Visible = False
        '
        'lvwStaff
        '
        Me.lvwStaff.Location = New System.Drawing.Point(100, 100)
        Me.lvwStaff.Size = New System.Drawing.Size(0, 0)
        Me.lvwStaff.Visible = False
        '
        'lblStaffCount
        '
        Me.lblStaffCount.Location = New System.Drawing.Point(100, 100)
        '
        'lblSiteCount
        '
        Me.lblSiteCount.Location = New System.Drawing.Point(100, 100)
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999F, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = False
        Me.nbtDone.Location = New System.Drawing.Point(940, 594)
        Me.nbtDone.Name = CStr(GetIndexedValue(634210))
        Me.nbtDone.OverrideButtonColours = False
        SetButtonInactiveTextColour(Me.nbtDone, System.Drawing.Color.Transparent)
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        SetButtonStyle(Me.nbtDone, NewButton.NewButtonStyle.NORMAL)
        Me.nbtDone.TabIndex = 74
        Me.nbtDone.Text = CStr(GetIndexedValue(228930))
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999F, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(819, 594)
        Me.nbtCancel.Name = CStr(GetIndexedValue(634660))
        Me.nbtCancel.OverrideButtonColours = False
        SetButtonInactiveTextColour(Me.nbtCancel, System.Drawing.Color.Transparent)
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        SetButtonStyle(Me.nbtCancel, NewButton.NewButtonStyle.CANCEL)
        Me.nbtCancel.TabIndex = 83
        Me.nbtCancel.Text = CStr(GetIndexedValue(35348))
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        SetTitleBarButtonHoverBackground(Me.NewTitleBar1, System.Drawing.Color.FromArgb(63, 63, 65))
        SetTitleBarControlBoxImageColor(Me.NewTitleBar1, System.Drawing.Color.White)
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        SetTitleBarHighlightColor(Me.NewTitleBar1, System.Drawing.Color.FromArgb(1, 122, 204))
        SetTitleBarHighlightOnClick(Me.NewTitleBar1, True)
        SetTitleBarIcon(Me.NewTitleBar1, CType(resources.GetObject(CStr(GetIndexedValue(443266))), System.Drawing.Image))
        SetTitleBarIconStyle(Me.NewTitleBar1, NewTitleBar.ICON_STYLE.FarLeft)
        SetTitleBarIconVisible(Me.NewTitleBar1, NewTitleBar.ICON_VISIBLE.No)
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = CStr(GetIndexedValue(443304))
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1078, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = CStr(GetIndexedValue(320548))
        SetTitleBarTextStyle(Me.NewTitleBar1, NewTitleBar.TEXT_STYLE.LeftCorner)
        SetTitleBarTitleVisible(Me.NewTitleBar1, True)
        '
        'nlvDelete
        '
        Me.nlvDelete.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvDelete.AutoSizeColumns = False
        Me.nlvDelete.BackColor = System.Drawing.Color.White
        Me.nlvDelete.BackgroundImage = CType(resources.GetObject(CStr(GetIndexedValue(856112))), System.Drawing.Image)
        Me.nlvDelete.BackgroundImageTiled = True
        Me.nlvDelete.BorderColor = Nothing
        Me.nlvDelete.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvDelete.CheckBoxes = True
        Me.nlvDelete.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader22, Me.ColumnHeader23, Me.ColumnHeader24, Me.ColumnHeader25, Me.ColumnHeader26, Me.ColumnHeader27, Me.ColumnHeader28})
        Me.nlvDelete.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999F, System.Drawing.FontStyle.Bold)
        SetListViewFontPaddingPoints(Me.nlvDelete, 8.0F)
        Me.nlvDelete.ForceLeftAlign = False
        SetListViewHideHeaders(Me.nlvDelete, False)
        Me.nlvDelete.HideSelection = False
        Me.nlvDelete.Location = New System.Drawing.Point(12, 174)
        Me.nlvDelete.MultiSelect = False
        Me.nlvDelete.Name = CStr(GetIndexedValue(856166))
        SetListViewRoundedBase(Me.nlvDelete, NewListView.RoundedBaseOptions.NONE)
        Me.nlvDelete.Size = New System.Drawing.Size(1059, 393)
        Me.nlvDelete.TabIndex = 119
        Me.nlvDelete.TopBorderColor = Nothing
        Me.nlvDelete.UseCompatibleStateImageBehavior = False
        Me.nlvDelete.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvDelete.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'ColumnHeader22
        '
        Me.ColumnHeader22.Text = StringResources2.StringTable.GetMessageText(17910)
        Me.ColumnHeader22.Width = 139
        '
        'ColumnHeader23
        '
        Me.ColumnHeader23.Text = StringResources2.StringTable.GetMessageText(245602)
        Me.ColumnHeader23.Width = 139
        '
        'ColumnHeader24
        '
        Me.ColumnHeader24.Text = StringResources2.StringTable.GetMessageText(25432)
        Me.ColumnHeader24.Width = 139
        '
        'ColumnHeader25
        '
        Me.ColumnHeader25.Text = StringResources2.StringTable.GetMessageText(245464)
        Me.ColumnHeader25.Width = 139
        '
        'ColumnHeader26
        '
        Me.ColumnHeader26.Text = CStr(GetIndexedValue(319360))
        Me.ColumnHeader26.Width = 139
        '
        'ColumnHeader27
        '
        Me.ColumnHeader27.Text = CStr(GetIndexedValue(257972))
        Me.ColumnHeader27.Width = 139
        '
        'ColumnHeader28
        '
        Me.ColumnHeader28.Text = CStr(GetIndexedValue(319848))
        Me.ColumnHeader28.Width = 142
        '
        'nlvUpdate
        '
        Me.nlvUpdate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvUpdate.AutoSizeColumns = False
        Me.nlvUpdate.BackColor = System.Drawing.Color.White
        Me.nlvUpdate.BackgroundImage = CType(resources.GetObject(CStr(GetIndexedValue(856188))), System.Drawing.Image)
        Me.nlvUpdate.BackgroundImageTiled = True
        Me.nlvUpdate.BorderColor = Nothing
        Me.nlvUpdate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvUpdate.CheckBoxes = True
        Me.nlvUpdate.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader15, Me.ColumnHeader16, Me.ColumnHeader17, Me.ColumnHeader18, Me.ColumnHeader19, Me.ColumnHeader20, Me.ColumnHeader21})
        Me.nlvUpdate.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999F, System.Drawing.FontStyle.Bold)
        SetListViewFontPaddingPoints(Me.nlvUpdate, 8.0F)
        Me.nlvUpdate.ForceLeftAlign = False
        SetListViewHideHeaders(Me.nlvUpdate, False)
        Me.nlvUpdate.HideSelection = False
        Me.nlvUpdate.Location = New System.Drawing.Point(12, 174)
        Me.nlvUpdate.MultiSelect = False
        Me.nlvUpdate.Name = CStr(GetIndexedValue(856242))
        SetListViewRoundedBase(Me.nlvUpdate, NewListView.RoundedBaseOptions.NONE)
        Me.nlvUpdate.Size = New System.Drawing.Size(1059, 393)
        Me.nlvUpdate.TabIndex = 118
        Me.nlvUpdate.TopBorderColor = Nothing
        Me.nlvUpdate.UseCompatibleStateImageBehavior = False
        Me.nlvUpdate.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvUpdate.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = CStr(GetIndexedValue(17910))
        Me.ColumnHeader15.Width = 139
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = CStr(GetIndexedValue(245602))
        Me.ColumnHeader16.Width = 139
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = StringResources2.StringTable.GetMessageText(25432)
        Me.ColumnHeader17.Width = 139
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Text = CStr(GetIndexedValue(245464))
        Me.ColumnHeader18.Width = 139
        '
        'ColumnHeader19
        '
        Me.ColumnHeader19.Text = CStr(GetIndexedValue(319360))
        Me.ColumnHeader19.Width = 139
        '
        'ColumnHeader20
        '
        Me.ColumnHeader20.Text = CStr(GetIndexedValue(257972))
        Me.ColumnHeader20.Width = 139
        '
        'ColumnHeader21
        '
        Me.ColumnHeader21.Text = CStr(GetIndexedValue(319848))
        Me.ColumnHeader21.Width = 142
        '
        'nlvCreate
        '
        Me.nlvCreate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvCreate.AutoSizeColumns = False
        Me.nlvCreate.BackColor = System.Drawing.Color.White
        Me.nlvCreate.BackgroundImage = CType(resources.GetObject(StringResources2.StringTable.GetMessageText(856264)), System.Drawing.Image)
        Me.nlvCreate.BackgroundImageTiled = True
        Me.nlvCreate.BorderColor = Nothing
        Me.nlvCreate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvCreate.CheckBoxes = True
        Me.nlvCreate.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14})
        Me.nlvCreate.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999F, System.Drawing.FontStyle.Bold)
        SetListViewFontPaddingPoints(Me.nlvCreate, 8.0F)
        Me.nlvCreate.ForceLeftAlign = False
        SetListViewHideHeaders(Me.nlvCreate, False)
        Me.nlvCreate.HideSelection = False
        Me.nlvCreate.Location = New System.Drawing.Point(12, 174)
        Me.nlvCreate.MultiSelect = False
        Me.nlvCreate.Name = CStr(GetIndexedValue(856318))
        SetListViewRoundedBase(Me.nlvCreate, NewListView.RoundedBaseOptions.NONE)
        Me.nlvCreate.Size = New System.Drawing.Size(1059, 393)
        Me.nlvCreate.TabIndex = 117
        Me.nlvCreate.TopBorderColor = Nothing
        Me.nlvCreate.UseCompatibleStateImageBehavior = False
        Me.nlvCreate.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvCreate.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = StringResources2.StringTable.GetMessageText(17910)
        Me.ColumnHeader8.Width = 139
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = StringResources2.StringTable.GetMessageText(245602)
        Me.ColumnHeader9.Width = 139
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = CStr(GetIndexedValue(25432))
        Me.ColumnHeader10.Width = 139
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = StringResources2.StringTable.GetMessageText(245464)
        Me.ColumnHeader11.Width = 139
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = CStr(GetIndexedValue(319360))
        Me.ColumnHeader12.Width = 139
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = CStr(GetIndexedValue(257972))
        Me.ColumnHeader13.Width = 139
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = CStr(GetIndexedValue(319848))
        Me.ColumnHeader14.Width = 142
        '
        'nckSelectDeselectDelete
        '
        Me.nckSelectDeselectDelete.AutoSize = True
        Me.nckSelectDeselectDelete.BackColor = System.Drawing.Color.Transparent
        Me.nckSelectDeselectDelete.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999F, System.Drawing.FontStyle.Bold)
        Me.nckSelectDeselectDelete.ForeColor = System.Drawing.Color.Transparent
        SetHighlight(Me.nckSelectDeselectDelete, False)
        Me.nckSelectDeselectDelete.Location = New System.Drawing.Point(649, 124)
        Me.nckSelectDeselectDelete.Name = StringResources2.StringTable.GetMessageText(856340)
        Me.nckSelectDeselectDelete.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckSelectDeselectDelete.Size = New System.Drawing.Size(211, 33)
        Me.nckSelectDeselectDelete.TabIndex = 116
        Me.nckSelectDeselectDelete.Text = CStr(GetIndexedValue(856390))
        Me.nckSelectDeselectDelete.UseVisualStyleBackColor = False
        '
        'nckSelectDeselectUpdate
        '
        Me.nckSelectDeselectUpdate.AutoSize = True
        Me.nckSelectDeselectUpdate.BackColor = System.Drawing.Color.Transparent
        Me.nckSelectDeselectUpdate.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999F, System.Drawing.FontStyle.Bold)
        Me.nckSelectDeselectUpdate.ForeColor = System.Drawing.Color.Transparent
        SetHighlight(Me.nckSelectDeselectUpdate, False)
        Me.nckSelectDeselectUpdate.Location = New System.Drawing.Point(427, 124)
        Me.nckSelectDeselectUpdate.Name = StringResources2.StringTable.GetMessageText(856442)
        Me.nckSelectDeselectUpdate.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckSelectDeselectUpdate.Size = New System.Drawing.Size(216, 33)
        Me.nckSelectDeselectUpdate.TabIndex = 115
        Me.nckSelectDeselectUpdate.Text = StringResources2.StringTable.GetMessageText(856492)
        Me.nckSelectDeselectUpdate.UseVisualStyleBackColor = False
        '
        'nckSelectDeselectCreate
        '
        Me.nckSelectDeselectCreate.AutoSize = True
        Me.nckSelectDeselectCreate.BackColor = System.Drawing.Color.Transparent
        Me.nckSelectDeselectCreate.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999F, System.Drawing.FontStyle.Bold)
        Me.nckSelectDeselectCreate.ForeColor = System.Drawing.Color.Transparent
        SetHighlight(Me.nckSelectDeselectCreate, False)
        Me.nckSelectDeselectCreate.Location = New System.Drawing.Point(210, 124)
        Me.nckSelectDeselectCreate.Name = StringResources2.StringTable.GetMessageText(856544)
        Me.nckSelectDeselectCreate.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckSelectDeselectCreate.Size = New System.Drawing.Size(211, 33)
        Me.nckSelectDeselectCreate.TabIndex = 114
        Me.nckSelectDeselectCreate.Text = StringResources2.StringTable.GetMessageText(856594)
        Me.nckSelectDeselectCreate.UseVisualStyleBackColor = False
        '
        'nckSelectDeselectAll
        '
        Me.nckSelectDeselectAll.AutoSize = True
        Me.nckSelectDeselectAll.BackColor = System.Drawing.Color.Transparent
        Me.nckSelectDeselectAll.Checked = True
        Me.nckSelectDeselectAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nckSelectDeselectAll.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999F, System.Drawing.FontStyle.Bold)
        Me.nckSelectDeselectAll.ForeColor = System.Drawing.Color.Transparent
        SetHighlight(Me.nckSelectDeselectAll, False)
        Me.nckSelectDeselectAll.Location = New System.Drawing.Point(21, 124)
        Me.nckSelectDeselectAll.Name = CStr(GetIndexedValue(856646))
        Me.nckSelectDeselectAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckSelectDeselectAll.Size = New System.Drawing.Size(183, 33)
        Me.nckSelectDeselectAll.TabIndex = 113
        Me.nckSelectDeselectAll.Text = StringResources2.StringTable.GetMessageText(419118)
        Me.nckSelectDeselectAll.UseVisualStyleBackColor = False
        '
        'nssMain
        '
        SetRosterViewEnabled(Me.nssMain, False)
        Me.nssMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nssMain.BackColor = System.Drawing.Color.White
        SetRosterViewIndex(Me.nssMain, 3)
        SetRosterViewCount(Me.nssMain, 115)
        Me.nssMain.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        SetRosterViewTitle(Me.nssMain, Nothing)
        Me.nssMain.Items = CType(resources.GetObject(StringResources2.StringTable.GetMessageText(856690)), System.Collections.Generic.List(Of String))
        Me.nssMain.Location = New System.Drawing.Point(12, 77)
        Me.nssMain.Margin = New System.Windows.Forms.Padding(4)
        Me.nssMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.nssMain.Name = CStr(GetIndexedValue(856720))
        SetRosterViewScale(Me.nssMain, 9.749999F)
        SetRosterViewOffset(Me.nssMain, 115)
        Me.nssMain.SelectedIndex = 0
        Me.nssMain.Size = New System.Drawing.Size(860, 40)
        Me.nssMain.TabIndex = 108
        '
        'nlvInvalid
        '
        Me.nlvInvalid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvInvalid.AutoSizeColumns = False
        Me.nlvInvalid.BackColor = System.Drawing.Color.White
        Me.nlvInvalid.BackgroundImage = CType(resources.GetObject(CStr(GetIndexedValue(856738))), System.Drawing.Image)
        Me.nlvInvalid.BackgroundImageTiled = True
        Me.nlvInvalid.BorderColor = Nothing
        Me.nlvInvalid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvInvalid.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.nlvInvalid.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999F, System.Drawing.FontStyle.Bold)
        SetListViewFontPaddingPoints(Me.nlvInvalid, 8.0F)
        Me.nlvInvalid.ForceLeftAlign = False
        SetListViewHideHeaders(Me.nlvInvalid, False)
        Me.nlvInvalid.HideSelection = False
        Me.nlvInvalid.Location = New System.Drawing.Point(12, 174)
        Me.nlvInvalid.MultiSelect = False
        Me.nlvInvalid.Name = StringResources2.StringTable.GetMessageText(856794)
        SetListViewRoundedBase(Me.nlvInvalid, NewListView.RoundedBaseOptions.NONE)
        Me.nlvInvalid.Size = New System.Drawing.Size(1059, 393)
        Me.nlvInvalid.TabIndex = 107
        Me.nlvInvalid.TopBorderColor = Nothing
        Me.nlvInvalid.UseCompatibleStateImageBehavior = False
        Me.nlvInvalid.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvInvalid.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = StringResources2.StringTable.GetMessageText(17910)
        Me.ColumnHeader1.Width = 139
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = CStr(GetIndexedValue(245602))
        Me.ColumnHeader2.Width = 139
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = CStr(GetIndexedValue(25432))
        Me.ColumnHeader3.Width = 0
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = StringResources2.StringTable.GetMessageText(245464)
        Me.ColumnHeader4.Width = 139
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = CStr(GetIndexedValue(319360))
        Me.ColumnHeader5.Width = 139
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = CStr(GetIndexedValue(257972))
        Me.ColumnHeader6.Width = 139
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = StringResources2.StringTable.GetMessageText(319848)
        Me.ColumnHeader7.Width = 142
        '
        'nllblEmployees
        '
        Me.nllblEmployees.AutoSize = True
        Me.nllblEmployees.Font = New System.Drawing.Font(CStr(GetIndexedValue(35298)), 9.749999F, System.Drawing.FontStyle.Bold)
        Me.nllblEmployees.Location = New System.Drawing.Point(357, 579)
        Me.nllblEmployees.Name = CStr(GetIndexedValue(856818))
        Me.nllblEmployees.Size = New System.Drawing.Size(0, 18)
        Me.nllblEmployees.TabIndex = 112
        Me.nllblEmployees.Visible = False
        '
        'nllblStores
        '
        Me.nllblStores.AutoSize = True
        Me.nllblStores.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(35298), 9.749999F, System.Drawing.FontStyle.Bold)
        Me.nllblStores.Location = New System.Drawing.Point(28, 579)
        Me.nllblStores.Name = CStr(GetIndexedValue(856850))
        Me.nllblStores.Size = New System.Drawing.Size(0, 18)
        Me.nllblStores.TabIndex = 111
        Me.nllblStores.Visible = False
        '
        'nlpbStores
        '
        Me.nlpbStores.Location = New System.Drawing.Point(21, 600)
        Me.nlpbStores.Name = StringResources2.StringTable.GetMessageText(856876)
        Me.nlpbStores.Size = New System.Drawing.Size(313, 33)
        Me.nlpbStores.TabIndex = 110
        Me.nlpbStores.Visible = False
        '
        'nlpbEmployees
        '
        Me.nlpbEmployees.Location = New System.Drawing.Point(351, 600)
        Me.nlpbEmployees.Name = CStr(GetIndexedValue(856900))
        Me.nlpbEmployees.Size = New System.Drawing.Size(313, 33)
        Me.nlpbEmployees.TabIndex = 109
        Me.nlpbEmployees.Visible = False
        '
        'frmNewLookBulkImport_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0F, 13.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1084, 651)
        Me.Controls.Add(Me.nlvDelete)
        Me.Controls.Add(Me.nlvUpdate)
        Me.Controls.Add(Me.nlvCreate)
        Me.Controls.Add(Me.nckSelectDeselectDelete)
        Me.Controls.Add(Me.nckSelectDeselectUpdate)
        Me.Controls.Add(Me.nckSelectDeselectCreate)
        Me.Controls.Add(Me.nckSelectDeselectAll)
        Me.Controls.Add(Me.nssMain)
        Me.Controls.Add(Me.nlvInvalid)
        Me.Controls.Add(Me.nllblEmployees)
        Me.Controls.Add(Me.nllblStores)
        Me.Controls.Add(Me.nlpbStores)
        Me.Controls.Add(Me.nlpbEmployees)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtDone)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookBulkImport_API"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = CStr(GetIndexedValue(856930))
        Me.Controls.SetChildIndex(Me.lvwStaff, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.lblCreate, 0)
        Me.Controls.SetChildIndex(Me.lblUpdate, 0)
        Me.Controls.SetChildIndex(Me.lblDelete, 0)
        Me.Controls.SetChildIndex(Me.lblInvalid, 0)
        Me.Controls.SetChildIndex(Me.btnTick, 0)
        Me.Controls.SetChildIndex(Me.btnUntick, 0)
        Me.Controls.SetChildIndex(Me.btnSelectBlue, 0)
        Me.Controls.SetChildIndex(Me.btnSelectGreen, 0)
        Me.Controls.SetChildIndex(Me.btnSelectOrange, 0)
        Me.Controls.SetChildIndex(Me.btnSelectRed, 0)
        Me.Controls.SetChildIndex(Me.pbEmployees, 0)
        Me.Controls.SetChildIndex(Me.pbStores, 0)
        Me.Controls.SetChildIndex(Me.lblStores, 0)
        Me.Controls.SetChildIndex(Me.lblSites, 0)
        Me.Controls.SetChildIndex(Me.lblStaff, 0)
        Me.Controls.SetChildIndex(Me.lblSiteCount, 0)
        Me.Controls.SetChildIndex(Me.lblStaffCount, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nlpbEmployees, 0)
        Me.Controls.SetChildIndex(Me.nlpbStores, 0)
        Me.Controls.SetChildIndex(Me.nllblStores, 0)
        Me.Controls.SetChildIndex(Me.nllblEmployees, 0)
        Me.Controls.SetChildIndex(Me.nlvInvalid, 0)
        Me.Controls.SetChildIndex(Me.nssMain, 0)
        Me.Controls.SetChildIndex(Me.nckSelectDeselectAll, 0)
        Me.Controls.SetChildIndex(Me.nckSelectDeselectCreate, 0)
        Me.Controls.SetChildIndex(Me.nckSelectDeselectUpdate, 0)
        Me.Controls.SetChildIndex(Me.nckSelectDeselectDelete, 0)
        Me.Controls.SetChildIndex(Me.nlvCreate, 0)
        Me.Controls.SetChildIndex(Me.nlvUpdate, 0)
        Me.Controls.SetChildIndex(Me.nlvDelete, 0)
        Me.Controls.SetChildIndex(Me.lblEmployees, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace

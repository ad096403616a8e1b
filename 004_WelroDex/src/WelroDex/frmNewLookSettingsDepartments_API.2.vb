' Builds the control layout for a departments settings form that puts its own list, grid, buttons
' and checkboxes in place of the visible controls it inherits from frmDepartments_API.
' InitializeControls first creates every new control. It then suspends layout and opens batch
' initialization on the inherited and new containers and grids, so the many property assignments
' that follow do not set off repeated layout passes. The inherited OK and Cancel buttons, roster
' checkbox and grid are moved, shrunk to 10 by 10 pixels and hidden. The new controls are then
' sized, placed, added to the form and brought forward one by one, and every suspension and
' BeginInit is closed again at the end.
Namespace WelroDex
Partial Class frmNewLookSettingsDepartments_API
    Inherits frmDepartments_API

    ''' <summary>
    ''' Marks the method so the debugger steps over it instead of entering it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeControls()
        ' The resource manager is keyed to this form's type, so the icon, background image and
        ' grid style entries read below come from this form's own resource file.
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsDepartments_API))
        ' Every new control is created before any property is set, because the later blocks refer
        ' to each other's controls: the image panel adds the label, buttons and picture box as
        ' children, and the form adds all of them to Controls.
        Me.NewTitleBar1 = New NewTitleBar()
        Me.nlvDepartments = New NewListView()
        Me.nbtDelete = New NewButton()
        Me.nbtCreate = New NewButton()
        Me.nbtEdit = New NewButton()
        Me.ndgMain = New NewFlexGrid()
        Me.nckPromptDeptAtClockOn = New NewCheckBox()
        Me.nbtDone = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.nckShowClockedInRegardless = New NewCheckBox()
        Me.nckShowDeptFilter = New NewGroupCheck()
        Me.nckLinkDeptsRoles = New NewCheckBox()
        Me.nbtUp = New NewButton()
        Me.nbtDown = New NewButton()
        Me.btnLink = New NewButton()
        Me.nlbtnShowImages = New NewButton()
        ' A plain WinForms panel holds the image label, buttons and picture box; it is set to
        ' start hidden further down.
        Me.nlpnlImage = New System.Windows.Forms.Panel()
        Me.NewLabel1 = New NewLabel()
        Me.nlbtnRemoveImage = New NewButton()
        Me.nlbtnAddImage = New NewButton()
        Me.nlpbDept = New System.Windows.Forms.PictureBox()
        Me.nchkDeptRequiredAtClockin = New NewCheckBox()
        Me.nlbtImport = New NewButton()
        ' Layout is suspended and BeginInit called on each container and grid, inherited and new,
        ' before any property changes; each call here is paired with a ResumeLayout or EndInit
        ' near the end of the method, and dropping one half of a pair would leave that control's
        ' layout or initialization state unbalanced.
        Me.chkRosterByDept.SuspendLayout()
        CType(Me.fgMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbDept, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImage.SuspendLayout()
        CType(Me.ndgMain, System.ComponentModel.ISupportInitialize).BeginInit()
        ' The group check and the image panel are suspended because child controls are added to
        ' them below.
        Me.nckShowDeptFilter.SuspendLayout()
        Me.nlpnlImage.SuspendLayout()
        CType(Me.nlpbDept, System.ComponentModel.ISupportInitialize).BeginInit()
        ' The form itself is suspended last, so its own layout resumes only after every child has
        ' been set up.
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(17, 105)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(17, 105)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'chkRosterByDept
        '
        Me.chkRosterByDept.Location = New System.Drawing.Point(17, 105)
        Me.chkRosterByDept.Size = New System.Drawing.Size(10, 10)
        Me.chkRosterByDept.Visible = False
        ' Each SetChildIndex call with index 0 moves that child to the front of the z-order, so
        ' after these six calls btnMoveDeptDown is frontmost and btnDepartmentEdit is furthest
        ' back of the six.
        Me.chkRosterByDept.Controls.SetChildIndex(Me.btnDepartmentEdit, 0)
        Me.chkRosterByDept.Controls.SetChildIndex(Me.btnDepartmentCreate, 0)
        Me.chkRosterByDept.Controls.SetChildIndex(Me.btnDepartmentDelete, 0)
        Me.chkRosterByDept.Controls.SetChildIndex(Me.lvwDepartments, 0)
        Me.chkRosterByDept.Controls.SetChildIndex(Me.btnMoveDeptUp, 0)
        Me.chkRosterByDept.Controls.SetChildIndex(Me.btnMoveDeptDown, 0)
        '
        'fgMain
        '
        Me.fgMain.Location = New System.Drawing.Point(17, 105)
        ' Setting both the row count and the fixed row count to zero leaves the hidden inherited
        ' grid with no header or data rows.
        Me.fgMain.Rows.Count = 0
        Me.fgMain.Rows.DefaultSize = 19
        Me.fgMain.Rows.Fixed = 0
        Me.fgMain.Size = New System.Drawing.Size(10, 10)
        Me.fgMain.Visible = False
        '
        'btnRemoveImage
        '
        Me.btnRemoveImage.Location = New System.Drawing.Point(196, 46)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        ' Docked to the top inside the form's 3 pixel padding, the bar spans 1024 minus 3 on each
        ' side, which is the 1018 width set below; its 96 pixel height ends at y 99, just above
        ' the list at y 105.
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1018, 96)
        Me.NewTitleBar1.TabIndex = 66
        Me.NewTitleBar1.Text = "Departments"
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.Visible = True
        '
        'nlvDepartments
        '
        Me.nlvDepartments.AutoSizeColumns = True
        Me.nlvDepartments.BackColor = System.Drawing.Color.White
        Me.nlvDepartments.BackgroundImage = CType(resources.GetObject("nlvDepartments.BackgroundImage"), System.Drawing.Image)
        Me.nlvDepartments.BackgroundImageTiled = True
        Me.nlvDepartments.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        ' The ! suffix makes the size a Single literal, the type the Font constructor takes for
        ' its em size.
        Me.nlvDepartments.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvDepartments.FontPaddingPoints = 8.0!
        Me.nlvDepartments.ForceLeftAlign = False
        Me.nlvDepartments.HideHeaders = False
        ' HideSelection False keeps the selected department highlighted when focus moves to a
        ' button, and MultiSelect False below limits the list to one selected department at a
        ' time.
        Me.nlvDepartments.HideSelection = False
        Me.nlvDepartments.Location = New System.Drawing.Point(17, 105)
        Me.nlvDepartments.MultiSelect = False
        Me.nlvDepartments.Name = "nlvDepartments"
        Me.nlvDepartments.Size = New System.Drawing.Size(357, 197)
        Me.nlvDepartments.TabIndex = 157
        Me.nlvDepartments.UseCompatibleStateImageBehavior = False
        Me.nlvDepartments.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvDepartments.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nbtDelete
        '
        Me.nbtDelete.FlatAppearance.BorderSize = 0
        Me.nbtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDelete.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDelete.Highlight = False
        Me.nbtDelete.InvertBorder = True
        ' The three list buttons are 115 wide with 6 pixel gaps: Delete at 17, Edit at 17 plus 121
        ' is 138, Add at 138 plus 121 is 259, whose right edge at 374 lines up with the list's
        ' right edge.
        Me.nbtDelete.Location = New System.Drawing.Point(17, 308)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.OverrideButtonColours = False
        Me.nbtDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtDelete.Style = NewButton.NewButtonStyle.DELETE
        ' Tab indexes 160, 161 and 162 give Delete, Edit and Add a left to right tab order
        ' matching their positions.
        Me.nbtDelete.TabIndex = 160
        ' The ampersand marks the next letter as the keyboard mnemonic, so Alt+D activates this
        ' button.
        Me.nbtDelete.Text = "&Delete"
        Me.nbtDelete.UseVisualStyleBackColor = False
        Me.nbtDelete.VeryRound = False
        '
        'nbtCreate
        '
        Me.nbtCreate.FlatAppearance.BorderSize = 0
        Me.nbtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreate.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreate.Highlight = False
        Me.nbtCreate.InvertBorder = False
        Me.nbtCreate.Location = New System.Drawing.Point(259, 308)
        Me.nbtCreate.Name = "nbtCreate"
        Me.nbtCreate.OverrideButtonColours = False
        Me.nbtCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreate.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreate.Style = NewButton.NewButtonStyle.ADD
        Me.nbtCreate.TabIndex = 162
        Me.nbtCreate.Text = "&Add"
        Me.nbtCreate.UseVisualStyleBackColor = False
        Me.nbtCreate.VeryRound = False
        '
        'nbtEdit
        '
        Me.nbtEdit.FlatAppearance.BorderSize = 0
        Me.nbtEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtEdit.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtEdit.Highlight = True
        Me.nbtEdit.InvertBorder = False
        Me.nbtEdit.Location = New System.Drawing.Point(138, 308)
        Me.nbtEdit.Name = "nbtEdit"
        Me.nbtEdit.OverrideButtonColours = False
        Me.nbtEdit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtEdit.Size = New System.Drawing.Size(115, 33)
        Me.nbtEdit.Style = NewButton.NewButtonStyle.EDIT
        Me.nbtEdit.TabIndex = 161
        Me.nbtEdit.Text = "&Edit"
        Me.nbtEdit.UseVisualStyleBackColor = False
        Me.nbtEdit.VeryRound = False
        '
        'ndgMain
        '
        Me.ndgMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ndgMain.BackColor = System.Drawing.Color.White
        Me.ndgMain.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        ' The column layout is a serialized string in the grid library's own format, ended with a
        ' carriage return and line feed built from ChrW(13) and ChrW(10).
        Me.ndgMain.ColumnInfo = "10,1,0,0,0,105,Columns:0{Width:71;}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.ndgMain.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ndgMain.Location = New System.Drawing.Point(17, 367)
        Me.ndgMain.Name = "ndgMain"
        Me.ndgMain.Rows.DefaultSize = 22
        Me.ndgMain.Size = New System.Drawing.Size(990, 291)
        ' Cell styles are read as one string from the form's resources rather than set in code, so
        ' style changes belong in that resource entry.
        Me.ndgMain.StyleInfo = resources.GetString("ndgMain.StyleInfo")
        Me.ndgMain.TabIndex = 163
        Me.ndgMain.Tree.LineColor = System.Drawing.Color.Empty
        Me.ndgMain.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'nckPromptDeptAtClockOn
        '
        Me.nckPromptDeptAtClockOn.AutoSize = True
        Me.nckPromptDeptAtClockOn.BackColor = System.Drawing.Color.Transparent
        Me.nckPromptDeptAtClockOn.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckPromptDeptAtClockOn.ForeColor = System.Drawing.Color.Transparent
        Me.nckPromptDeptAtClockOn.Highlight = False
        Me.nckPromptDeptAtClockOn.Location = New System.Drawing.Point(463, 105)
        Me.nckPromptDeptAtClockOn.Name = "nckPromptDeptAtClockOn"
        ' The 15 pixel left padding insets the box and text from the control's left edge; the
        ' other new checkboxes use the same padding so their boxes line up.
        Me.nckPromptDeptAtClockOn.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckPromptDeptAtClockOn.Size = New System.Drawing.Size(438, 33)
        Me.nckPromptDeptAtClockOn.TabIndex = 164
        Me.nckPromptDeptAtClockOn.Text = "Prompt User to Select a Department at User Clock On"
        Me.nckPromptDeptAtClockOn.UseVisualStyleBackColor = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(892, 675)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 166
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        ' Cancel ends 15 pixels left of Done, since 762 plus 115 is 877 and Done starts at 892;
        ' both share the same anchors, so the gap holds when the form resizes.
        Me.nbtCancel.Location = New System.Drawing.Point(762, 675)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 165
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nckShowClockedInRegardless
        '
        Me.nckShowClockedInRegardless.AutoSize = True
        Me.nckShowClockedInRegardless.BackColor = System.Drawing.Color.Transparent
        Me.nckShowClockedInRegardless.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckShowClockedInRegardless.ForeColor = System.Drawing.Color.Transparent
        Me.nckShowClockedInRegardless.Highlight = False
        ' This location is relative to the nckShowDeptFilter group, because the checkbox is added
        ' to that group's Controls below and never to the form's.
        Me.nckShowClockedInRegardless.Location = New System.Drawing.Point(35, 35)
        Me.nckShowClockedInRegardless.Name = "nckShowClockedInRegardless"
        Me.nckShowClockedInRegardless.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckShowClockedInRegardless.Size = New System.Drawing.Size(391, 33)
        Me.nckShowClockedInRegardless.TabIndex = 167
        Me.nckShowClockedInRegardless.Text = "Show Staff X Clocked In Regardless of Selected Department"
        Me.nckShowClockedInRegardless.UseVisualStyleBackColor = False
        '
        'nckShowDeptFilter
        '
        Me.nckShowDeptFilter.Controls.Add(Me.nckShowClockedInRegardless)
        Me.nckShowDeptFilter.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckShowDeptFilter.HideContainer = False
        Me.nckShowDeptFilter.Location = New System.Drawing.Point(463, 184)
        Me.nckShowDeptFilter.Margin = New System.Windows.Forms.Padding(4)
        Me.nckShowDeptFilter.Name = "nckShowDeptFilter"
        Me.nckShowDeptFilter.Size = New System.Drawing.Size(458, 78)
        Me.nckShowDeptFilter.TabIndex = 168
        Me.nckShowDeptFilter.Text = "Show Department Filter on Rosters"
        '
        'nckLinkDeptsRoles
        '
        Me.nckLinkDeptsRoles.AutoSize = True
        Me.nckLinkDeptsRoles.BackColor = System.Drawing.Color.Transparent
        Me.nckLinkDeptsRoles.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckLinkDeptsRoles.ForeColor = System.Drawing.Color.Transparent
        Me.nckLinkDeptsRoles.Highlight = False
        Me.nckLinkDeptsRoles.Location = New System.Drawing.Point(463, 258)
        Me.nckLinkDeptsRoles.Name = "nckLinkDeptsRoles"
        Me.nckLinkDeptsRoles.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckLinkDeptsRoles.Size = New System.Drawing.Size(299, 33)
        Me.nckLinkDeptsRoles.TabIndex = 169
        ' A doubled ampersand shows one literal ampersand in the text instead of marking a
        ' mnemonic.
        Me.nckLinkDeptsRoles.Text = "Link Departments to Roles && Group incoming Employees by these Departments"
        Me.nckLinkDeptsRoles.UseVisualStyleBackColor = False
        '
        'nbtUp
        '
        Me.nbtUp.FlatAppearance.BorderSize = 0
        Me.nbtUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtUp.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtUp.Highlight = False
        Me.nbtUp.InvertBorder = True
        ' Up and Down sit 6 pixels right of the list's edge (374 plus 6 is 380) and 50 pixels
        ' apart vertically; they are 33 pixel squares with no Text, only the UP and DOWN styles.
        Me.nbtUp.Location = New System.Drawing.Point(380, 165)
        Me.nbtUp.Name = "nbtUp"
        Me.nbtUp.OverrideButtonColours = False
        Me.nbtUp.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtUp.Size = New System.Drawing.Size(33, 33)
        Me.nbtUp.Style = NewButton.NewButtonStyle.UP
        Me.nbtUp.TabIndex = 170
        Me.nbtUp.UseVisualStyleBackColor = False
        Me.nbtUp.VeryRound = False
        '
        'nbtDown
        '
        Me.nbtDown.FlatAppearance.BorderSize = 0
        Me.nbtDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDown.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDown.Highlight = False
        Me.nbtDown.InvertBorder = True
        Me.nbtDown.Location = New System.Drawing.Point(380, 215)
        Me.nbtDown.Name = "nbtDown"
        Me.nbtDown.OverrideButtonColours = False
        Me.nbtDown.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDown.Size = New System.Drawing.Size(33, 33)
        Me.nbtDown.Style = NewButton.NewButtonStyle.DOWN
        Me.nbtDown.TabIndex = 171
        Me.nbtDown.UseVisualStyleBackColor = False
        Me.nbtDown.VeryRound = False
        '
        'btnLink
        '
        Me.btnLink.FlatAppearance.BorderSize = 0
        Me.btnLink.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLink.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnLink.Highlight = False
        Me.btnLink.InvertBorder = False
        ' Placed on the same row as the link checkbox at y 258, to its right.
        Me.btnLink.Location = New System.Drawing.Point(786, 258)
        Me.btnLink.Name = "btnLink"
        Me.btnLink.OverrideButtonColours = False
        Me.btnLink.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnLink.Size = New System.Drawing.Size(115, 33)
        Me.btnLink.Style = NewButton.NewButtonStyle.ADD
        Me.btnLink.TabIndex = 172
        Me.btnLink.Text = "&Link"
        Me.btnLink.UseVisualStyleBackColor = False
        Me.btnLink.VeryRound = False
        '
        'nlbtnShowImages
        '
        Me.nlbtnShowImages.FlatAppearance.BorderSize = 0
        Me.nlbtnShowImages.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnShowImages.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnShowImages.Highlight = False
        Me.nlbtnShowImages.InvertBorder = False
        ' Show Images sits on the button row at y 308, 20 pixels right of the list's edge at 374;
        ' its mnemonic is Alt+H.
        Me.nlbtnShowImages.Location = New System.Drawing.Point(394, 308)
        Me.nlbtnShowImages.Name = "nlbtnShowImages"
        Me.nlbtnShowImages.OverrideButtonColours = False
        Me.nlbtnShowImages.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnShowImages.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnShowImages.Style = NewButton.NewButtonStyle.ADD
        Me.nlbtnShowImages.TabIndex = 173
        Me.nlbtnShowImages.Text = "S&how Images"
        Me.nlbtnShowImages.UseVisualStyleBackColor = False
        Me.nlbtnShowImages.VeryRound = False
        '
        'nlpnlImage
        '
        Me.nlpnlImage.Controls.Add(Me.NewLabel1)
        Me.nlpnlImage.Controls.Add(Me.nlbtnRemoveImage)
        Me.nlpnlImage.Controls.Add(Me.nlbtnAddImage)
        Me.nlpnlImage.Controls.Add(Me.nlpbDept)
        ' The image panel starts hidden at x 971 and is 533 pixels wide; its children use
        ' coordinates relative to the panel, not to the form.
        Me.nlpnlImage.Location = New System.Drawing.Point(971, 101)
        Me.nlpnlImage.Name = "nlpnlImage"
        Me.nlpnlImage.Size = New System.Drawing.Size(533, 201)
        Me.nlpnlImage.TabIndex = 174
        Me.nlpnlImage.Visible = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(4, 4)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(395, 36)
        Me.NewLabel1.TabIndex = 165
        Me.NewLabel1.Text = "Display this Department"
        '
        'nlbtnRemoveImage
        '
        Me.nlbtnRemoveImage.FlatAppearance.BorderSize = 0
        Me.nlbtnRemoveImage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnRemoveImage.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnRemoveImage.Highlight = False
        Me.nlbtnRemoveImage.InvertBorder = False
        ' Add Image and Erase Image stack in a column at x 219, at y 47 and 103, to the right of
        ' the picture box, which ends at x 174 (3 plus 171).
        Me.nlbtnRemoveImage.Location = New System.Drawing.Point(219, 103)
        Me.nlbtnRemoveImage.Name = "nlbtnRemoveImage"
        Me.nlbtnRemoveImage.OverrideButtonColours = False
        Me.nlbtnRemoveImage.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnRemoveImage.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnRemoveImage.Style = NewButton.NewButtonStyle.DELETE
        Me.nlbtnRemoveImage.TabIndex = 164
        Me.nlbtnRemoveImage.Text = "&Erase Image"
        Me.nlbtnRemoveImage.UseVisualStyleBackColor = False
        Me.nlbtnRemoveImage.VeryRound = False
        '
        'nlbtnAddImage
        '
        Me.nlbtnAddImage.FlatAppearance.BorderSize = 0
        Me.nlbtnAddImage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnAddImage.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnAddImage.Highlight = False
        Me.nlbtnAddImage.InvertBorder = False
        Me.nlbtnAddImage.Location = New System.Drawing.Point(219, 47)
        Me.nlbtnAddImage.Name = "nlbtnAddImage"
        Me.nlbtnAddImage.OverrideButtonColours = False
        Me.nlbtnAddImage.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnAddImage.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnAddImage.Style = NewButton.NewButtonStyle.ADD
        Me.nlbtnAddImage.TabIndex = 163
        Me.nlbtnAddImage.Text = "&Add Image"
        Me.nlbtnAddImage.UseVisualStyleBackColor = False
        Me.nlbtnAddImage.VeryRound = False
        '
        'nlpbDept
        '
        Me.nlpbDept.Location = New System.Drawing.Point(3, 47)
        Me.nlpbDept.Name = "nlpbDept"
        Me.nlpbDept.Size = New System.Drawing.Size(171, 143)
        ' Zoom scales the department image to fit 171 by 143 while keeping its aspect ratio; a 342
        ' by 143 image, for example, is halved to 171 by about 72 and centered vertically with
        ' empty bands above and below.
        Me.nlpbDept.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.nlpbDept.TabIndex = 0
        ' TabStop False leaves the picture box out of the tab order, so tabbing skips it.
        Me.nlpbDept.TabStop = False
        '
        'nchkDeptRequiredAtClockin
        '
        Me.nchkDeptRequiredAtClockin.AutoSize = True
        Me.nchkDeptRequiredAtClockin.BackColor = System.Drawing.Color.Transparent
        Me.nchkDeptRequiredAtClockin.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkDeptRequiredAtClockin.ForeColor = System.Drawing.Color.Transparent
        Me.nchkDeptRequiredAtClockin.Highlight = False
        ' This checkbox starts 35 pixels further right than the prompt checkbox (498 against 463)
        ' and sits just below it at y 135, so it appears as an indented line under that prompt.
        Me.nchkDeptRequiredAtClockin.Location = New System.Drawing.Point(498, 135)
        Me.nchkDeptRequiredAtClockin.Name = "nchkDeptRequiredAtClockin"
        Me.nchkDeptRequiredAtClockin.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkDeptRequiredAtClockin.Size = New System.Drawing.Size(279, 33)
        Me.nchkDeptRequiredAtClockin.TabIndex = 175
        Me.nchkDeptRequiredAtClockin.Text = "Department Required at Clock In"
        Me.nchkDeptRequiredAtClockin.UseVisualStyleBackColor = False
        '
        'nlbtImport
        '
        Me.nlbtImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtImport.FlatAppearance.BorderSize = 0
        Me.nlbtImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtImport.Font = New System.Drawing.Font("Arimo", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtImport.Highlight = True
        Me.nlbtImport.InvertBorder = True
        Me.nlbtImport.Location = New System.Drawing.Point(17, 675)
        Me.nlbtImport.Name = "nlbtImport"
        Me.nlbtImport.OverrideButtonColours = False
        Me.nlbtImport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtImport.Size = New System.Drawing.Size(115, 33)
        Me.nlbtImport.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtImport.TabIndex = 176
        Me.nlbtImport.Text = "Import"
        Me.nlbtImport.UseVisualStyleBackColor = False
        Me.nlbtImport.VeryRound = False
        Me.nlbtImport.Visible = False
        '
        'frmNewLookSettingsDepartments_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        ' The client size equals MinimumSize, and with FormBorderStyle None there is no border or
        ' caption, so the form cannot shrink below this designed layout and grows to at most 1920
        ' by 1040.
        Me.ClientSize = New System.Drawing.Size(1024, 728)
        Me.ControlBox = True
        ' Controls are added in reverse of their intended stacking, and the SetChildIndex calls
        ' below then set the final z-order explicitly.
        Me.Controls.Add(Me.nlbtImport)
        Me.Controls.Add(Me.nchkDeptRequiredAtClockin)
        Me.Controls.Add(Me.nlpnlImage)
        Me.Controls.Add(Me.nlbtnShowImages)
        Me.Controls.Add(Me.btnLink)
        Me.Controls.Add(Me.nbtDown)
        Me.Controls.Add(Me.nbtUp)
        Me.Controls.Add(Me.nckLinkDeptsRoles)
        Me.Controls.Add(Me.nckShowDeptFilter)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nckPromptDeptAtClockOn)
        Me.Controls.Add(Me.ndgMain)
        Me.Controls.Add(Me.nbtCreate)
        Me.Controls.Add(Me.nbtEdit)
        Me.Controls.Add(Me.nbtDelete)
        Me.Controls.Add(Me.nlvDepartments)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(1024, 728)
        Me.Name = "frmNewLookSettingsDepartments_API"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        ' CenterParent places the form over its owner when it is shown as a dialog with an owner.
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookSettingsDepartments_API"
        ' Each SetChildIndex with index 0 brings a control to the front, so the last call wins:
        ' nlbtImport ends frontmost and the inherited pnlImage, moved first, ends behind every
        ' other control in this list; reordering these lines changes which control draws on top
        ' where two overlap.
        Me.Controls.SetChildIndex(Me.pnlImage, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nlvDepartments, 0)
        Me.Controls.SetChildIndex(Me.nbtDelete, 0)
        Me.Controls.SetChildIndex(Me.nbtEdit, 0)
        Me.Controls.SetChildIndex(Me.nbtCreate, 0)
        Me.Controls.SetChildIndex(Me.ndgMain, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.chkRosterByDept, 0)
        Me.Controls.SetChildIndex(Me.fgMain, 0)
        Me.Controls.SetChildIndex(Me.nckPromptDeptAtClockOn, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nckShowDeptFilter, 0)
        Me.Controls.SetChildIndex(Me.nckLinkDeptsRoles, 0)
        Me.Controls.SetChildIndex(Me.nbtUp, 0)
        Me.Controls.SetChildIndex(Me.nbtDown, 0)
        Me.Controls.SetChildIndex(Me.btnLink, 0)
        Me.Controls.SetChildIndex(Me.nlbtnShowImages, 0)
        Me.Controls.SetChildIndex(Me.nlpnlImage, 0)
        Me.Controls.SetChildIndex(Me.nchkDeptRequiredAtClockin, 0)
        Me.Controls.SetChildIndex(Me.nlbtImport, 0)
        ' Suspended layouts are resumed with False so no layout runs yet, then PerformLayout
        ' forces one pass for that container; children are finished before the form so the form's
        ' final pass sees their settled sizes.
        Me.chkRosterByDept.ResumeLayout(False)
        Me.chkRosterByDept.PerformLayout()
        ' Each EndInit closes a BeginInit from the start of the method, letting the grid or
        ' picture box apply its batched property changes.
        CType(Me.fgMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbDept, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImage.ResumeLayout(False)
        CType(Me.ndgMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nckShowDeptFilter.ResumeLayout(False)
        Me.nckShowDeptFilter.PerformLayout()
        Me.nlpnlImage.ResumeLayout(False)
        Me.nlpnlImage.PerformLayout()
        CType(Me.nlpbDept, System.ComponentModel.ISupportInitialize).EndInit()
        ' The form's own layout resumes last, mirroring its SuspendLayout being the last
        ' suspension at the start, and PerformLayout then runs the single layout pass for the
        ' finished form.
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace

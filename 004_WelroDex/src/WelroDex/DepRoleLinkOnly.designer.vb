Namespace WelroDex
Partial Class DepRoleLinkOnly
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DepRoleLinkOnly))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem6 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim ListViewItem7 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"", "", "", ""}, -1)
        Me.tcdept = New System.Windows.Forms.TabControl()
        Me.tpDepRoleLink = New System.Windows.Forms.TabPage()
        Me.pnlLink = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DepartmentTree2 = New System.Windows.Forms.TreeView()
        Me.TreeviewContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.AddTo = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveFrom = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me._components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ViewByCombo = New System.Windows.Forms.ComboBox()
        Me.chkShowFirst = New System.Windows.Forms.CheckBox()
        Me.chkShowAll = New System.Windows.Forms.CheckBox()
        Me.butRemove = New System.Windows.Forms.Button()
        Me.RoleListView = New System.Windows.Forms.ListView()
        Me.ListViewContextMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.lvadd = New System.Windows.Forms.ToolStripMenuItem()
        Me.lvremove = New System.Windows.Forms.ToolStripMenuItem()
        Me.butAddRole = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.butExit = New System.Windows.Forms.Button()
        Me.tcdept.SuspendLayout()
        Me.tpDepRoleLink.SuspendLayout()
        Me.pnlLink.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TreeviewContextMenu.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ListViewContextMenu.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcdept
        '
        Me.tcdept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcdept.Controls.Add(Me.tpDepRoleLink)
        Me.tcdept.HotTrack = True
        Me.tcdept.Location = New System.Drawing.Point(9, 9)
        Me.tcdept.Margin = New System.Windows.Forms.Padding(0)
        Me.tcdept.Name = CStr(LoadResourceObject(306642))
        Me.tcdept.Padding = New System.Drawing.Point(6, 6)
        Me.tcdept.SelectedIndex = 0
        Me.tcdept.Size = New System.Drawing.Size(715, 450)
        Me.tcdept.TabIndex = 0
        '
        'tpDepRoleLink
        '
        Me.tpDepRoleLink.Controls.Add(Me.pnlLink)
        Me.tpDepRoleLink.Location = New System.Drawing.Point(4, 28)
        Me.tpDepRoleLink.Margin = New System.Windows.Forms.Padding(0)
        Me.tpDepRoleLink.Name = CStr(LoadResourceObject(306658))
        Me.tpDepRoleLink.Size = New System.Drawing.Size(707, 418)
        Me.tpDepRoleLink.TabIndex = 2
        Me.tpDepRoleLink.Text = CStr(LoadResourceObject(306688))
        Me.tpDepRoleLink.UseVisualStyleBackColor = True
        '
        'pnlLink
        '
        Me.pnlLink.Controls.Add(Me.SplitContainer1)
        Me.pnlLink.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLink.Location = New System.Drawing.Point(0, 0)
        Me.pnlLink.Name = StringResources2.StringTable.GetMessageText(306740)
        Me.pnlLink.Size = New System.Drawing.Size(707, 418)
        Me.pnlLink.TabIndex = 3
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = StringResources2.StringTable.GetMessageText(306758)
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DepartmentTree2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.butRemove)
        Me.SplitContainer1.Panel2.Controls.Add(Me.RoleListView)
        Me.SplitContainer1.Panel2.Controls.Add(Me.butAddRole)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(707, 418)
        Me.SplitContainer1.SplitterDistance = 216
        Me.SplitContainer1.TabIndex = 2
        '
        'DepartmentTree2
        '
        Me.DepartmentTree2.ContextMenuStrip = Me.TreeviewContextMenu
        Me.DepartmentTree2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DepartmentTree2.ImageIndex = 0
        Me.DepartmentTree2.ImageList = Me.ImageList1
        Me.DepartmentTree2.Location = New System.Drawing.Point(0, 73)
        Me.DepartmentTree2.Name = StringResources2.StringTable.GetMessageText(306792)
        Me.DepartmentTree2.SelectedImageIndex = 0
        Me.DepartmentTree2.Size = New System.Drawing.Size(216, 345)
        Me.DepartmentTree2.TabIndex = 1
        '
        'TreeviewContextMenu
        '
        Me.TreeviewContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddTo, Me.RemoveFrom})
        Me.TreeviewContextMenu.Name = StringResources2.StringTable.GetMessageText(306800)
        Me.TreeviewContextMenu.Size = New System.Drawing.Size(284, 48)
        '
        'AddTo
        '
        Me.AddTo.Name = CStr(LoadResourceObject(306842))
        Me.AddTo.Size = New System.Drawing.Size(283, 22)
        Me.AddTo.Text = CStr(LoadResourceObject(306856))
        Me.AddTo.Visible = False
        '
        'RemoveFrom
        '
        Me.RemoveFrom.Name = CStr(LoadResourceObject(306918))
        Me.RemoveFrom.Size = New System.Drawing.Size(283, 22)
        Me.RemoveFrom.Text = CStr(LoadResourceObject(306942))
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject(CStr(LoadResourceObject(307018))), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, CStr(LoadResourceObject(307080)))
        Me.ImageList1.Images.SetKeyName(1, CStr(LoadResourceObject(304676)))
        Me.ImageList1.Images.SetKeyName(2, CStr(LoadResourceObject(307102)))
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ViewByCombo)
        Me.Panel1.Controls.Add(Me.chkShowFirst)
        Me.Panel1.Controls.Add(Me.chkShowAll)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = CStr(LoadResourceObject(305958))
        Me.Panel1.Size = New System.Drawing.Size(216, 73)
        Me.Panel1.TabIndex = 0
        '
        'ViewByCombo
        '
        Me.ViewByCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewByCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ViewByCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewByCombo.FormattingEnabled = True
        Me.ViewByCombo.Items.AddRange(New Object() {LoadResourceObject(307114), LoadResourceObject(307154)})
        Me.ViewByCombo.Location = New System.Drawing.Point(3, 47)
        Me.ViewByCombo.Name = CStr(LoadResourceObject(307182))
        Me.ViewByCombo.Size = New System.Drawing.Size(210, 21)
        Me.ViewByCombo.TabIndex = 2
        '
        'chkShowFirst
        '
        Me.chkShowFirst.AutoSize = True
        Me.chkShowFirst.Location = New System.Drawing.Point(6, 26)
        Me.chkShowFirst.Name = CStr(LoadResourceObject(307206))
        Me.chkShowFirst.Size = New System.Drawing.Size(104, 17)
        Me.chkShowFirst.TabIndex = 1
        Me.chkShowFirst.Text = CStr(LoadResourceObject(307234))
        Me.chkShowFirst.UseVisualStyleBackColor = True
        '
        'chkShowAll
        '
        Me.chkShowAll.AutoSize = True
        Me.chkShowAll.Checked = True
        Me.chkShowAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowAll.Location = New System.Drawing.Point(7, 3)
        Me.chkShowAll.Name = StringResources2.StringTable.GetMessageText(307270)
        Me.chkShowAll.Size = New System.Drawing.Size(95, 17)
        Me.chkShowAll.TabIndex = 0
        Me.chkShowAll.Text = StringResources2.StringTable.GetMessageText(307294)
        Me.chkShowAll.UseVisualStyleBackColor = True
        '
        'butRemove
        '
        Me.butRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butRemove.Location = New System.Drawing.Point(344, 108)
        Me.butRemove.Name = CStr(LoadResourceObject(307326))
        Me.butRemove.Size = New System.Drawing.Size(128, 23)
        Me.butRemove.TabIndex = 3
        Me.butRemove.Text = StringResources2.StringTable.GetMessageText(307348)
        Me.butRemove.UseVisualStyleBackColor = True
        '
        'RoleListView
        '
        Me.RoleListView.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.RoleListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RoleListView.BackColor = System.Drawing.SystemColors.Window
        Me.RoleListView.CheckBoxes = True
        Me.RoleListView.ContextMenuStrip = Me.ListViewContextMenu
        Me.RoleListView.HideSelection = False
        Me.RoleListView.HotTracking = True
        Me.RoleListView.HoverSelection = True
        ListViewItem1.StateImageIndex = 0
        ListViewItem2.StateImageIndex = 0
        ListViewItem3.StateImageIndex = 0
        ListViewItem4.StateImageIndex = 0
        ListViewItem5.StateImageIndex = 0
        ListViewItem6.StateImageIndex = 0
        ListViewItem7.StateImageIndex = 0
        Me.RoleListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5, ListViewItem6, ListViewItem7})
        Me.RoleListView.LargeImageList = Me.ImageList1
        Me.RoleListView.Location = New System.Drawing.Point(0, 73)
        Me.RoleListView.Name = CStr(LoadResourceObject(250042))
        Me.RoleListView.Size = New System.Drawing.Size(338, 342)
        Me.RoleListView.SmallImageList = Me.ImageList1
        Me.RoleListView.TabIndex = 2
        Me.RoleListView.UseCompatibleStateImageBehavior = False
        Me.RoleListView.View = System.Windows.Forms.View.SmallIcon
        '
        'ListViewContextMenu
        '
        Me.ListViewContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lvadd, Me.lvremove})
        Me.ListViewContextMenu.Name = CStr(LoadResourceObject(307394))
        Me.ListViewContextMenu.Size = New System.Drawing.Size(281, 48)
        '
        'lvadd
        '
        Me.lvadd.Name = CStr(LoadResourceObject(307436))
        Me.lvadd.Size = New System.Drawing.Size(280, 22)
        Me.lvadd.Text = CStr(LoadResourceObject(307458))
        '
        'lvremove
        '
        Me.lvremove.Name = StringResources2.StringTable.GetMessageText(307524)
        Me.lvremove.Size = New System.Drawing.Size(280, 22)
        Me.lvremove.Text = CStr(LoadResourceObject(307544))
        Me.lvremove.Visible = False
        '
        'butAddRole
        '
        Me.butAddRole.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAddRole.Location = New System.Drawing.Point(342, 79)
        Me.butAddRole.Name = StringResources2.StringTable.GetMessageText(307620)
        Me.butAddRole.Size = New System.Drawing.Size(130, 23)
        Me.butAddRole.TabIndex = 2
        Me.butAddRole.Text = StringResources2.StringTable.GetMessageText(307644)
        Me.butAddRole.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblDesc)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = CStr(LoadResourceObject(307684))
        Me.Panel2.Size = New System.Drawing.Size(487, 73)
        Me.Panel2.TabIndex = 1
        '
        'lblDesc
        '
        Me.lblDesc.AutoSize = True
        Me.lblDesc.Font = New System.Drawing.Font(CStr(LoadResourceObject(213860)), 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.Location = New System.Drawing.Point(4, 29)
        Me.lblDesc.Name = CStr(LoadResourceObject(307700))
        Me.lblDesc.Size = New System.Drawing.Size(0, 25)
        Me.lblDesc.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(13, 466)
        Me.Button1.Name = CStr(LoadResourceObject(307718))
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = StringResources2.StringTable.GetMessageText(307718)
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.Location = New System.Drawing.Point(575, 466)
        Me.OkButton.Name = CStr(LoadResourceObject(36368))
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = StringResources2.StringTable.GetMessageText(210676)
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'butExit
        '
        Me.butExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butExit.Location = New System.Drawing.Point(661, 466)
        Me.butExit.Name = StringResources2.StringTable.GetMessageText(307736)
        Me.butExit.Size = New System.Drawing.Size(75, 23)
        Me.butExit.TabIndex = 4
        Me.butExit.Text = CStr(LoadResourceObject(29676))
        Me.butExit.UseVisualStyleBackColor = True
        '
        'DepRoleLinkOnly
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(748, 501)
        Me.Controls.Add(Me.butExit)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.tcdept)
        Me.Name = CStr(LoadResourceObject(307754))
        Me.Text = StringResources2.StringTable.GetMessageText(307788)
        Me.tcdept.ResumeLayout(False)
        Me.tpDepRoleLink.ResumeLayout(False)
        Me.pnlLink.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TreeviewContextMenu.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ListViewContextMenu.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

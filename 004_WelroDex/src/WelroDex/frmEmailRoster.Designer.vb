Namespace WelroDex
Partial Class frmEmailRoster
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEmailRoster))
        Me.lblInstruct = New System.Windows.Forms.Label
        Me.btnSelNone = New System.Windows.Forms.Button
        Me.btnSelAll = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlRoster = New System.Windows.Forms.Panel
        Me.cmbDeptList = New ucChkcombo
        Me.chkSendNoShiftToOtherStaff = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCC = New System.Windows.Forms.TextBox
        Me.lbldept = New System.Windows.Forms.Label
        Me.chkBCC = New System.Windows.Forms.CheckBox
        Me.chkWeekByWeek = New System.Windows.Forms.CheckBox
        Me.chkReadReceipt = New System.Windows.Forms.CheckBox
        Me.txtFromEmail = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSelect = New System.Windows.Forms.Label
        Me.cboRoster = New System.Windows.Forms.ComboBox
        Me.pnlattach = New System.Windows.Forms.Panel
        Me.pnlAttachments = New System.Windows.Forms.Panel
        Me.btnAddAttachment = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.grdMain = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.chkMessage = New uctGroupCheck
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.pnlRoster.SuspendLayout()
        Me.pnlattach.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.chkMessage.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInstruct
        '
        Me.lblInstruct.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblInstruct.Location = New System.Drawing.Point(7, 20)
        Me.lblInstruct.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.Size = New System.Drawing.Size(762, 18)
        Me.lblInstruct.TabIndex = 17
        Me.lblInstruct.Text = "Enter an e-mail to send an e-mail to all employees with a roster. (Attachments ca" & _
            "nnot be added to the email. All attachments will be sent individually.)"
        '
        'btnSelNone
        '
        Me.btnSelNone.Location = New System.Drawing.Point(162, 42)
        Me.btnSelNone.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelNone.Name = "btnSelNone"
        Me.btnSelNone.Size = New System.Drawing.Size(129, 30)
        Me.btnSelNone.TabIndex = 16
        Me.btnSelNone.Text = "Select None"
        Me.btnSelNone.UseVisualStyleBackColor = True
        '
        'btnSelAll
        '
        Me.btnSelAll.Location = New System.Drawing.Point(25, 42)
        Me.btnSelAll.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(129, 30)
        Me.btnSelAll.TabIndex = 15
        Me.btnSelAll.Text = "Select All"
        Me.btnSelAll.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(735, 42)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 30)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(627, 42)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 30)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "Send E-mail"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlRoster
        '
        Me.pnlRoster.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRoster.Controls.Add(Me.cmbDeptList)
        Me.pnlRoster.Controls.Add(Me.chkSendNoShiftToOtherStaff)
        Me.pnlRoster.Controls.Add(Me.Label1)
        Me.pnlRoster.Controls.Add(Me.txtCC)
        Me.pnlRoster.Controls.Add(Me.lbldept)
        Me.pnlRoster.Controls.Add(Me.chkBCC)
        Me.pnlRoster.Controls.Add(Me.chkWeekByWeek)
        Me.pnlRoster.Controls.Add(Me.chkReadReceipt)
        Me.pnlRoster.Controls.Add(Me.txtFromEmail)
        Me.pnlRoster.Controls.Add(Me.Label2)
        Me.pnlRoster.Controls.Add(Me.lblSelect)
        Me.pnlRoster.Controls.Add(Me.cboRoster)
        Me.pnlRoster.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRoster.Location = New System.Drawing.Point(0, 0)
        Me.pnlRoster.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlRoster.Name = "pnlRoster"
        Me.pnlRoster.Size = New System.Drawing.Size(865, 176)
        Me.pnlRoster.TabIndex = 13
        '
        'cmbDeptList
        '
        Me.cmbDeptList._AllowResizing = True
        Me.cmbDeptList._CheckOnClick = True
        Me.cmbDeptList._CollapsedHeight = 22
        Me.cmbDeptList._DelaySelectedIndexChangeUntilCollapse = False
        Me.cmbDeptList._EmptylistText = ""
        Me.cmbDeptList._ForceBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cmbDeptList._InitialDropDownItemsCount = 10
        Me.cmbDeptList._MimicDropDownSingleSelect = False
        Me.cmbDeptList._SelectedIndex = -1
        Me.cmbDeptList._SelectedItem = Nothing
        Me.cmbDeptList._ShowSelectAll = True
        Me.cmbDeptList._SortedList = True
        Me.cmbDeptList.DataSource = Nothing
        Me.cmbDeptList.DisplayMember = ""
        Me.cmbDeptList.LoadingData = False
        Me.cmbDeptList.Location = New System.Drawing.Point(144, 128)
        Me.cmbDeptList.Margin = New System.Windows.Forms.Padding(5)
        Me.cmbDeptList.Name = "cmbDeptList"
        Me.cmbDeptList.Size = New System.Drawing.Size(483, 25)
        Me.cmbDeptList.TabIndex = 32
        Me.cmbDeptList.ValueMember = ""
        '
        'chkSendNoShift
        '
        Me.chkSendNoShiftToOtherStaff.Location = New System.Drawing.Point(669, 122)
        Me.chkSendNoShiftToOtherStaff.Name = "chkSendNoShift"
        Me.chkSendNoShiftToOtherStaff.Size = New System.Drawing.Size(177, 44)
        Me.chkSendNoShiftToOtherStaff.TabIndex = 35
        Me.chkSendNoShiftToOtherStaff.Text = ""
        Me.chkSendNoShiftToOtherStaff.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(16, 97)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 15)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = ""
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCC
        '
        Me.txtCC.Location = New System.Drawing.Point(144, 95)
        Me.txtCC.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCC.Name = "txtCC"
        Me.txtCC.Size = New System.Drawing.Size(466, 20)
        Me.txtCC.TabIndex = 33
        '
        'lbldept
        '
        Me.lbldept.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbldept.Location = New System.Drawing.Point(16, 134)
        Me.lbldept.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbldept.Name = "lbldept"
        Me.lbldept.Size = New System.Drawing.Size(113, 23)
        Me.lbldept.TabIndex = 30
        Me.lbldept.Text = "Select Department:"
        Me.lbldept.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkBCC
        '
        Me.chkBCC.AutoSize = True
        Me.chkBCC.Location = New System.Drawing.Point(618, 47)
        Me.chkBCC.Margin = New System.Windows.Forms.Padding(4)
        Me.chkBCC.Name = "chkBCC"
        Me.chkBCC.Size = New System.Drawing.Size(197, 19)
        Me.chkBCC.TabIndex = 28
        Me.chkBCC.Text = ""
        Me.chkBCC.UseVisualStyleBackColor = True
        '
        'chkWeekByWeek
        '
        Me.chkWeekByWeek.AutoSize = True
        Me.chkWeekByWeek.Location = New System.Drawing.Point(556, 12)
        Me.chkWeekByWeek.Margin = New System.Windows.Forms.Padding(4)
        Me.chkWeekByWeek.Name = "chkWeekByWeek"
        Me.chkWeekByWeek.Size = New System.Drawing.Size(104, 19)
        Me.chkWeekByWeek.TabIndex = 27
        Me.chkWeekByWeek.Text = "Week by Week"
        Me.chkWeekByWeek.UseVisualStyleBackColor = True
        Me.chkWeekByWeek.Visible = False
        '
        'chkReadReceipt
        '
        Me.chkReadReceipt.AutoSize = True
        Me.chkReadReceipt.Location = New System.Drawing.Point(669, 93)
        Me.chkReadReceipt.Margin = New System.Windows.Forms.Padding(4)
        Me.chkReadReceipt.Name = "chkReadReceipt"
        Me.chkReadReceipt.Size = New System.Drawing.Size(150, 19)
        Me.chkReadReceipt.TabIndex = 26
        Me.chkReadReceipt.Text = ""
        Me.chkReadReceipt.UseVisualStyleBackColor = True
        '
        'txtFromEmail
        '
        Me.txtFromEmail.Location = New System.Drawing.Point(339, 44)
        Me.txtFromEmail.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFromEmail.Name = "txtFromEmail"
        Me.txtFromEmail.Size = New System.Drawing.Size(271, 20)
        Me.txtFromEmail.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(16, 47)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(256, 15)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = ""
        '
        'lblSelect
        '
        Me.lblSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSelect.Location = New System.Drawing.Point(33, 13)
        Me.lblSelect.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(297, 17)
        Me.lblSelect.TabIndex = 4
        Me.lblSelect.Text = "Select Rosters:"
        Me.lblSelect.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboRoster
        '
        Me.cboRoster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRoster.FormattingEnabled = True
        Me.cboRoster.Location = New System.Drawing.Point(339, 7)
        Me.cboRoster.Margin = New System.Windows.Forms.Padding(4)
        Me.cboRoster.Name = "cboRoster"
        Me.cboRoster.Size = New System.Drawing.Size(208, 21)
        Me.cboRoster.TabIndex = 3
        '
        'pnlattach
        '
        Me.pnlattach.Controls.Add(Me.pnlAttachments)
        Me.pnlattach.Controls.Add(Me.btnAddAttachment)
        Me.pnlattach.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlattach.Location = New System.Drawing.Point(0, 11)
        Me.pnlattach.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlattach.Name = "pnlattach"
        Me.pnlattach.Size = New System.Drawing.Size(263, 323)
        Me.pnlattach.TabIndex = 19
        '
        'pnlAttachments
        '
        Me.pnlAttachments.AutoScroll = True
        Me.pnlAttachments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAttachments.Location = New System.Drawing.Point(0, 30)
        Me.pnlAttachments.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlAttachments.Name = "pnlAttachments"
        Me.pnlAttachments.Size = New System.Drawing.Size(263, 293)
        Me.pnlAttachments.TabIndex = 35
        '
        'btnAddAttachment
        '
        Me.btnAddAttachment.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnAddAttachment.Location = New System.Drawing.Point(0, 0)
        Me.btnAddAttachment.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAddAttachment.Name = "btnAddAttachment"
        Me.btnAddAttachment.Size = New System.Drawing.Size(263, 30)
        Me.btnAddAttachment.TabIndex = 36
        Me.btnAddAttachment.Text = "Add Attachment"
        Me.btnAddAttachment.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Controls.Add(Me.btnSelAll)
        Me.Panel2.Controls.Add(Me.lblInstruct)
        Me.Panel2.Controls.Add(Me.btnSelNone)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 510)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(865, 86)
        Me.Panel2.TabIndex = 20
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 176)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdMain)
        Me.SplitContainer1.Panel1.Padding = New System.Windows.Forms.Padding(10, 11, 0, 0)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(865, 334)
        Me.SplitContainer1.SplitterDistance = 286
        Me.SplitContainer1.TabIndex = 21
        '
        'grdMain
        '
        Me.grdMain.ColumnInfo = "4,0,0,0,0,95,Columns:"
        Me.grdMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.3!)
        Me.grdMain.Location = New System.Drawing.Point(10, 11)
        Me.grdMain.Name = "grdMain"
        Me.grdMain.Rows.DefaultSize = 19
        Me.grdMain.Size = New System.Drawing.Size(276, 323)
        Me.grdMain.StyleInfo = resources.GetString("grdMain.StyleInfo")
        Me.grdMain.TabIndex = 13
        Me.grdMain.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkMessage)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.pnlattach)
        Me.SplitContainer2.Panel2.Padding = New System.Windows.Forms.Padding(0, 11, 0, 0)
        Me.SplitContainer2.Size = New System.Drawing.Size(575, 334)
        Me.SplitContainer2.SplitterDistance = 308
        Me.SplitContainer2.TabIndex = 0
        '
        'chkMessage
        '
        Me.chkMessage.Controls.Add(Me.txtMessage)
        Me.chkMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkMessage.HideContainer = False
        Me.chkMessage.Location = New System.Drawing.Point(0, 0)
        Me.chkMessage.Margin = New System.Windows.Forms.Padding(5)
        Me.chkMessage.Name = "chkMessage"
        Me.chkMessage.Size = New System.Drawing.Size(308, 334)
        Me.chkMessage.TabIndex = 18
        Me.chkMessage.Text = ""
        '
        'txtMessage
        '
        Me.txtMessage.Location = New System.Drawing.Point(10, 24)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Size = New System.Drawing.Size(278, 276)
        Me.txtMessage.TabIndex = 8
        '
        'frmEmailRoster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(865, 596)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnlRoster)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.3!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(881, 635)
        Me.Name = "frmEmailRoster"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ""
        Me.pnlRoster.ResumeLayout(False)
        Me.pnlRoster.PerformLayout()
        Me.pnlattach.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.chkMessage.ResumeLayout(False)
        Me.chkMessage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace

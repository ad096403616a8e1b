Namespace WelroDex
Partial Class frmSMSSend
    Inherits System.Windows.Forms.Form

    Dim _components As ComponentModel.Container

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.btnSelNone = New System.Windows.Forms.Button()
        Me.lblNoMessages = New System.Windows.Forms.Label()
        Me.lblLeft = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.lblInstruct = New System.Windows.Forms.Label()
        Me.pnlMessage = New System.Windows.Forms.Panel()
        Me.pnlRoster = New System.Windows.Forms.Panel()
        Me.lblPublishDate = New System.Windows.Forms.Label()
        Me.cboPublishDate = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboRoster = New System.Windows.Forms.ComboBox()
        Me.colMsgText = New System.Windows.Forms.ColumnHeader()
        Me.colMember = New System.Windows.Forms.ColumnHeader()
        Me.btnSelAll = New System.Windows.Forms.Button()
        Me.lvwMain = New System.Windows.Forms.ListView()
        Me.colSMSCount = New System.Windows.Forms.ColumnHeader()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlDepts = New System.Windows.Forms.Panel()
        Me.lblfilter = New System.Windows.Forms.Label()
        Me.cmbChkDepts = New WelroDex.ucChkcombo()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me._components)
        Me.pnlMessage.SuspendLayout()
        Me.pnlRoster.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlDepts.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSelNone
        '
        Me.btnSelNone.Location = New System.Drawing.Point(95, 413)
        Me.btnSelNone.Name = "btnSelNone"
        Me.btnSelNone.Size = New System.Drawing.Size(75, 23)
        Me.btnSelNone.TabIndex = 17
        Me.btnSelNone.Text = "Select &None"
        Me.btnSelNone.UseVisualStyleBackColor = True
        '
        'lblNoMessages
        '
        Me.lblNoMessages.AutoSize = True
        Me.lblNoMessages.Location = New System.Drawing.Point(433, 34)
        Me.lblNoMessages.Name = "lblNoMessages"
        Me.lblNoMessages.Size = New System.Drawing.Size(58, 13)
        Me.lblNoMessages.TabIndex = 3
        Me.lblNoMessages.Text = "of 120 left"
        '
        'lblLeft
        '
        Me.lblLeft.AutoSize = True
        Me.lblLeft.Location = New System.Drawing.Point(433, 58)
        Me.lblLeft.Name = "lblLeft"
        Me.lblLeft.Size = New System.Drawing.Size(42, 13)
        Me.lblLeft.TabIndex = 2
        Me.lblLeft.Text = "120 left"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Select Location/Dept."
        '
        'txtMessage
        '
        Me.txtMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMessage.Location = New System.Drawing.Point(136, 6)
        Me.txtMessage.MaxLength = 304
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.Size = New System.Drawing.Size(291, 65)
        Me.txtMessage.TabIndex = 0
        '
        'lblInstruct
        '
        Me.lblInstruct.AutoSize = True
        Me.lblInstruct.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblInstruct.Location = New System.Drawing.Point(11, 395)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.Size = New System.Drawing.Size(413, 13)
        Me.lblInstruct.TabIndex = 18
        Me.lblInstruct.Text = "* Note: A maximum of 304 characters are allowed in each message, single byte and " & _
            "double byte characters"
        '
        'pnlMessage
        '
        Me.pnlMessage.Controls.Add(Me.lblNoMessages)
        Me.pnlMessage.Controls.Add(Me.lblLeft)
        Me.pnlMessage.Controls.Add(Me.Label2)
        Me.pnlMessage.Controls.Add(Me.txtMessage)
        Me.pnlMessage.Location = New System.Drawing.Point(12, 11)
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Size = New System.Drawing.Size(558, 78)
        Me.pnlMessage.TabIndex = 15
        '
        'pnlRoster
        '
        Me.pnlRoster.Controls.Add(Me.lblPublishDate)
        Me.pnlRoster.Controls.Add(Me.cboPublishDate)
        Me.pnlRoster.Controls.Add(Me.Label1)
        Me.pnlRoster.Controls.Add(Me.cboRoster)
        Me.pnlRoster.Location = New System.Drawing.Point(14, 11)
        Me.pnlRoster.Name = "pnlRoster"
        Me.pnlRoster.Size = New System.Drawing.Size(520, 78)
        Me.pnlRoster.TabIndex = 14
        '
        'lblPublishDate
        '
        Me.lblPublishDate.AutoSize = True
        Me.lblPublishDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPublishDate.Location = New System.Drawing.Point(77, 46)
        Me.lblPublishDate.Name = "lblPublishDate"
        Me.lblPublishDate.Size = New System.Drawing.Size(112, 13)
        Me.lblPublishDate.TabIndex = 6
        Me.lblPublishDate.Text = "Select Publish Date"
        '
        'cboPublishDate
        '
        Me.cboPublishDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPublishDate.FormattingEnabled = True
        Me.cboPublishDate.Location = New System.Drawing.Point(238, 43)
        Me.cboPublishDate.Name = "cboPublishDate"
        Me.cboPublishDate.Size = New System.Drawing.Size(157, 21)
        Me.cboPublishDate.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(14, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(175, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Select Publish Date"
        '
        'cboRoster
        '
        Me.cboRoster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRoster.FormattingEnabled = True
        Me.cboRoster.Location = New System.Drawing.Point(238, 16)
        Me.cboRoster.Name = "cboRoster"
        Me.cboRoster.Size = New System.Drawing.Size(157, 21)
        Me.cboRoster.TabIndex = 3
        '
        'colMsgText
        '
        Me.colMsgText.Text = "Message"
        Me.colMsgText.Width = 300
        '
        'colMember
        '
        Me.colMember.Text = "Member"
        Me.colMember.Width = 154
        '
        'btnSelAll
        '
        Me.btnSelAll.Location = New System.Drawing.Point(14, 413)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelAll.TabIndex = 16
        Me.btnSelAll.Text = "Select &All"
        Me.btnSelAll.UseVisualStyleBackColor = True
        '
        'lvwMain
        '
        Me.lvwMain.CheckBoxes = True
        Me.lvwMain.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colMember, Me.colMsgText, Me.colSMSCount})
        Me.lvwMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwMain.FullRowSelect = True
        Me.lvwMain.HideSelection = False
        Me.lvwMain.Location = New System.Drawing.Point(0, 60)
        Me.lvwMain.MultiSelect = False
        Me.lvwMain.Name = "lvwMain"
        Me.lvwMain.ShowItemToolTips = True
        Me.lvwMain.Size = New System.Drawing.Size(555, 227)
        Me.lvwMain.TabIndex = 13
        Me.lvwMain.UseCompatibleStateImageBehavior = False
        Me.lvwMain.View = System.Windows.Forms.View.Details
        '
        'colSMSCount
        '
        Me.colSMSCount.Text = "SMS"
        Me.colSMSCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colSMSCount.Width = 69
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(495, 412)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(414, 412)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lvwMain)
        Me.Panel1.Controls.Add(Me.pnlDepts)
        Me.Panel1.Location = New System.Drawing.Point(14, 95)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(555, 287)
        Me.Panel1.TabIndex = 19
        '
        'pnlDepts
        '
        Me.pnlDepts.Controls.Add(Me.lblfilter)
        Me.pnlDepts.Controls.Add(Me.cmbChkDepts)
        Me.pnlDepts.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDepts.Location = New System.Drawing.Point(0, 0)
        Me.pnlDepts.Name = "pnlDepts"
        Me.pnlDepts.Size = New System.Drawing.Size(555, 60)
        Me.pnlDepts.TabIndex = 0
        '
        'lblfilter
        '
        Me.lblfilter.AutoSize = True
        Me.lblfilter.Location = New System.Drawing.Point(13, 4)
        Me.lblfilter.Name = "lblfilter"
        Me.lblfilter.Size = New System.Drawing.Size(141, 13)
        Me.lblfilter.TabIndex = 1
        Me.lblfilter.Text = "Select Location/Dept."
        '
        'cmbChkDepts
        '
        Me.cmbChkDepts._AllowResizing = True
        Me.cmbChkDepts._CheckOnClick = True
        Me.cmbChkDepts._CollapsedHeight = 22
        Me.cmbChkDepts._DelaySelectedIndexChangeUntilCollapse = False
        Me.cmbChkDepts._EmptylistText = ""
        Me.cmbChkDepts._ForceBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.cmbChkDepts._InitialDropDownItemsCount = 10
        Me.cmbChkDepts._MimicDropDownSingleSelect = False
        Me.cmbChkDepts._SelectedIndex = -1
        Me.cmbChkDepts._SelectedItem = Nothing
        Me.cmbChkDepts._ShowSelectAll = True
        Me.cmbChkDepts._SortedList = True
        Me.cmbChkDepts.DataSource = Nothing
        Me.cmbChkDepts.DisplayMember = ""
        Me.cmbChkDepts.LoadingData = False
        Me.cmbChkDepts.Location = New System.Drawing.Point(16, 20)
        Me.cmbChkDepts.Name = "cmbChkDepts"
        Me.cmbChkDepts.Size = New System.Drawing.Size(366, 25)
        Me.cmbChkDepts.TabIndex = 0
        Me.cmbChkDepts.ValueMember = ""
        '
        'HelpToolTip
        '
        Me.HelpToolTip.IsBalloon = True
        '
        'frmSMSSend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(597, 447)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnSelNone)
        Me.Controls.Add(Me.lblInstruct)
        Me.Controls.Add(Me.btnSelAll)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlRoster)
        Me.Controls.Add(Me.pnlMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSMSSend"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SMS Messages"
        Me.pnlMessage.ResumeLayout(False)
        Me.pnlMessage.PerformLayout()
        Me.pnlRoster.ResumeLayout(False)
        Me.pnlRoster.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.pnlDepts.ResumeLayout(False)
        Me.pnlDepts.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace

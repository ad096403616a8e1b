Namespace PayrollMapping
Partial Friend Class AccrualMappingForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.btndelprofile = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnMapFile = New System.Windows.Forms.Button
        Me.btncleargenericlist = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.pnlbatches = New System.Windows.Forms.Panel
        Me.chkUnsetBatches = New System.Windows.Forms.CheckBox
        Me.pnlcopy = New System.Windows.Forms.Panel
        Me.btnviewSitesCopyTo = New System.Windows.Forms.Button
        Me.chkCopyToUndefinedBatches = New System.Windows.Forms.CheckBox
        Me.cmbCopyTo = New System.Windows.Forms.ComboBox
        Me.butCopyMapping = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnviewsites = New System.Windows.Forms.Button
        Me.cmbBatches = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlpayrollGroup = New System.Windows.Forms.Panel
        Me.lstPayGroups = New System.Windows.Forms.ListBox
        Me.pnlMapp = New System.Windows.Forms.Panel
        Me.fgrdAccmap = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblIsNew = New System.Windows.Forms.Label
        Me.lblCopy = New System.Windows.Forms.Label
        Me.cmbPayrollFormat = New System.Windows.Forms.ComboBox
        Me.pnlButtons.SuspendLayout()
        Me.pnlbatches.SuspendLayout()
        Me.pnlcopy.SuspendLayout()
        Me.pnlpayrollGroup.SuspendLayout()
        Me.pnlMapp.SuspendLayout()
        CType(Me.fgrdAccmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 9)
        Me.Label1.Name = GetResourceText(35168)
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = StringTable.StringTable.GetMessageText(315366)
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btndelprofile)
        Me.pnlButtons.Controls.Add(Me.Button1)
        Me.pnlButtons.Controls.Add(Me.btnMapFile)
        Me.pnlButtons.Controls.Add(Me.btncleargenericlist)
        Me.pnlButtons.Controls.Add(Me.btnOk)
        Me.pnlButtons.Controls.Add(Me.btnClose)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 389)
        Me.pnlButtons.Name = StringTable.StringTable.GetMessageText(315406)
        Me.pnlButtons.Size = New System.Drawing.Size(815, 43)
        Me.pnlButtons.TabIndex = 2
        '
        'btndelprofile
        '
        Me.btndelprofile.Location = New System.Drawing.Point(125, 8)
        Me.btndelprofile.Name = CStr(GetResourceText(315430))
        Me.btndelprofile.Size = New System.Drawing.Size(96, 23)
        Me.btndelprofile.TabIndex = 5
        Me.btndelprofile.Text = GetResourceText(315460)
        Me.btndelprofile.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(406, 8)
        Me.Button1.Name = GetResourceText(307718)
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = StringTable.StringTable.GetMessageText(307718)
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnMapFile
        '
        Me.btnMapFile.Location = New System.Drawing.Point(244, 8)
        Me.btnMapFile.Name = GetResourceText(315492)
        Me.btnMapFile.Size = New System.Drawing.Size(156, 23)
        Me.btnMapFile.TabIndex = 3
        Me.btnMapFile.Text = GetResourceText(315516)
        Me.btnMapFile.UseVisualStyleBackColor = True
        '
        'btncleargenericlist
        '
        Me.btncleargenericlist.Location = New System.Drawing.Point(16, 8)
        Me.btncleargenericlist.Name = StringTable.StringTable.GetMessageText(315556)
        Me.btncleargenericlist.Size = New System.Drawing.Size(103, 23)
        Me.btncleargenericlist.TabIndex = 2
        Me.btncleargenericlist.Text = GetResourceText(315598)
        Me.btncleargenericlist.UseVisualStyleBackColor = True
        Me.btncleargenericlist.Visible = False
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(625, 8)
        Me.btnOk.Name = StringTable.StringTable.GetMessageText(35244)
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = StringTable.StringTable.GetMessageText(210676)
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(720, 8)
        Me.btnClose.Name = GetResourceText(210638)
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = GetResourceText(36414)
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'pnlbatches
        '
        Me.pnlbatches.Controls.Add(Me.chkUnsetBatches)
        Me.pnlbatches.Controls.Add(Me.pnlcopy)
        Me.pnlbatches.Controls.Add(Me.btnviewsites)
        Me.pnlbatches.Controls.Add(Me.cmbBatches)
        Me.pnlbatches.Controls.Add(Me.Label2)
        Me.pnlbatches.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlbatches.Location = New System.Drawing.Point(0, 0)
        Me.pnlbatches.Name = StringTable.StringTable.GetMessageText(315638)
        Me.pnlbatches.Size = New System.Drawing.Size(815, 71)
        Me.pnlbatches.TabIndex = 4
        '
        'chkUnsetBatches
        '
        Me.chkUnsetBatches.AutoSize = True
        Me.chkUnsetBatches.Location = New System.Drawing.Point(16, 51)
        Me.chkUnsetBatches.Name = CStr(GetResourceText(315662))
        Me.chkUnsetBatches.Size = New System.Drawing.Size(146, 17)
        Me.chkUnsetBatches.TabIndex = 9
        Me.chkUnsetBatches.Text = GetResourceText(315696)
        Me.chkUnsetBatches.UseVisualStyleBackColor = True
        '
        'pnlcopy
        '
        Me.pnlcopy.Controls.Add(Me.btnviewSitesCopyTo)
        Me.pnlcopy.Controls.Add(Me.chkCopyToUndefinedBatches)
        Me.pnlcopy.Controls.Add(Me.cmbCopyTo)
        Me.pnlcopy.Controls.Add(Me.butCopyMapping)
        Me.pnlcopy.Controls.Add(Me.Label4)
        Me.pnlcopy.Location = New System.Drawing.Point(321, 0)
        Me.pnlcopy.Name = StringTable.StringTable.GetMessageText(315746)
        Me.pnlcopy.Size = New System.Drawing.Size(487, 71)
        Me.pnlcopy.TabIndex = 8
        '
        'btnviewSitesCopyTo
        '
        Me.btnviewSitesCopyTo.Location = New System.Drawing.Point(379, 29)
        Me.btnviewSitesCopyTo.Name = StringTable.StringTable.GetMessageText(315764)
        Me.btnviewSitesCopyTo.Size = New System.Drawing.Size(75, 23)
        Me.btnviewSitesCopyTo.TabIndex = 11
        Me.btnviewSitesCopyTo.Text = CStr(GetResourceText(315804))
        Me.btnviewSitesCopyTo.UseVisualStyleBackColor = True
        '
        'chkCopyToUndefinedBatches
        '
        Me.chkCopyToUndefinedBatches.AutoSize = True
        Me.chkCopyToUndefinedBatches.Checked = True
        Me.chkCopyToUndefinedBatches.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCopyToUndefinedBatches.Location = New System.Drawing.Point(14, 12)
        Me.chkCopyToUndefinedBatches.Name = GetResourceText(315828)
        Me.chkCopyToUndefinedBatches.Size = New System.Drawing.Size(146, 17)
        Me.chkCopyToUndefinedBatches.TabIndex = 10
        Me.chkCopyToUndefinedBatches.Text = CStr(GetResourceText(315696))
        Me.chkCopyToUndefinedBatches.UseVisualStyleBackColor = True
        '
        'cmbCopyTo
        '
        Me.cmbCopyTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCopyTo.FormattingEnabled = True
        Me.cmbCopyTo.Location = New System.Drawing.Point(174, 31)
        Me.cmbCopyTo.Name = StringTable.StringTable.GetMessageText(315882)
        Me.cmbCopyTo.Size = New System.Drawing.Size(181, 21)
        Me.cmbCopyTo.TabIndex = 6
        '
        'butCopyMapping
        '
        Me.butCopyMapping.Location = New System.Drawing.Point(12, 31)
        Me.butCopyMapping.Name = GetResourceText(315904)
        Me.butCopyMapping.Size = New System.Drawing.Size(156, 23)
        Me.butCopyMapping.TabIndex = 7
        Me.butCopyMapping.Text = GetResourceText(315936)
        Me.butCopyMapping.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(171, 15)
        Me.Label4.Name = GetResourceText(222130)
        Me.Label4.Size = New System.Drawing.Size(139, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = CStr(GetResourceText(315970))
        '
        'btnviewsites
        '
        Me.btnviewsites.Location = New System.Drawing.Point(185, 31)
        Me.btnviewsites.Name = StringTable.StringTable.GetMessageText(316026)
        Me.btnviewsites.Size = New System.Drawing.Size(75, 23)
        Me.btnviewsites.TabIndex = 4
        Me.btnviewsites.Text = StringTable.StringTable.GetMessageText(315804)
        Me.btnviewsites.UseVisualStyleBackColor = True
        '
        'cmbBatches
        '
        Me.cmbBatches.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBatches.FormattingEnabled = True
        Me.cmbBatches.Location = New System.Drawing.Point(16, 31)
        Me.cmbBatches.Name = GetResourceText(316054)
        Me.cmbBatches.Size = New System.Drawing.Size(163, 21)
        Me.cmbBatches.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 19)
        Me.Label2.Name = StringTable.StringTable.GetMessageText(210688)
        Me.Label2.Size = New System.Drawing.Size(139, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = StringTable.StringTable.GetMessageText(315970)
        '
        'pnlpayrollGroup
        '
        Me.pnlpayrollGroup.Controls.Add(Me.lstPayGroups)
        Me.pnlpayrollGroup.Controls.Add(Me.Label1)
        Me.pnlpayrollGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlpayrollGroup.Location = New System.Drawing.Point(0, 71)
        Me.pnlpayrollGroup.Name = GetResourceText(316078)
        Me.pnlpayrollGroup.Size = New System.Drawing.Size(815, 97)
        Me.pnlpayrollGroup.TabIndex = 5
        '
        'lstPayGroups
        '
        Me.lstPayGroups.FormattingEnabled = True
        Me.lstPayGroups.Location = New System.Drawing.Point(16, 28)
        Me.lstPayGroups.MultiColumn = True
        Me.lstPayGroups.Name = StringTable.StringTable.GetMessageText(316112)
        Me.lstPayGroups.Size = New System.Drawing.Size(630, 56)
        Me.lstPayGroups.TabIndex = 2
        '
        'pnlMapp
        '
        Me.pnlMapp.Controls.Add(Me.fgrdAccmap)
        Me.pnlMapp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMapp.Location = New System.Drawing.Point(0, 232)
        Me.pnlMapp.Name = GetResourceText(316140)
        Me.pnlMapp.Padding = New System.Windows.Forms.Padding(16, 0, 16, 0)
        Me.pnlMapp.Size = New System.Drawing.Size(815, 157)
        Me.pnlMapp.TabIndex = 6
        '
        'fgrdAccmap
        '
        Me.fgrdAccmap.ColumnInfo = StringTable.StringTable.GetMessageText(311984)
        Me.fgrdAccmap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fgrdAccmap.Location = New System.Drawing.Point(16, 0)
        Me.fgrdAccmap.Name = CStr(GetResourceText(316158))
        Me.fgrdAccmap.Rows.DefaultSize = 19
        Me.fgrdAccmap.Size = New System.Drawing.Size(783, 157)
        Me.fgrdAccmap.TabIndex = 3
        Me.fgrdAccmap.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblIsNew)
        Me.Panel1.Controls.Add(Me.lblCopy)
        Me.Panel1.Controls.Add(Me.cmbPayrollFormat)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 168)
        Me.Panel1.Name = StringTable.StringTable.GetMessageText(305958)
        Me.Panel1.Size = New System.Drawing.Size(815, 64)
        Me.Panel1.TabIndex = 7
        '
        'lblIsNew
        '
        Me.lblIsNew.AutoSize = True
        Me.lblIsNew.Font = New System.Drawing.Font(CStr(GetResourceText(213860)), 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsNew.Location = New System.Drawing.Point(329, 28)
        Me.lblIsNew.Name = GetResourceText(316182)
        Me.lblIsNew.Size = New System.Drawing.Size(97, 20)
        Me.lblIsNew.TabIndex = 2
        Me.lblIsNew.Text = StringTable.StringTable.GetMessageText(316202)
        '
        'lblCopy
        '
        Me.lblCopy.AutoSize = True
        Me.lblCopy.Location = New System.Drawing.Point(13, 9)
        Me.lblCopy.Name = GetResourceText(216786)
        Me.lblCopy.Size = New System.Drawing.Size(106, 13)
        Me.lblCopy.TabIndex = 0
        Me.lblCopy.Text = GetResourceText(316226)
        '
        'cmbPayrollFormat
        '
        Me.cmbPayrollFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPayrollFormat.FormattingEnabled = True
        Me.cmbPayrollFormat.Location = New System.Drawing.Point(16, 26)
        Me.cmbPayrollFormat.Name = CStr(GetResourceText(316272))
        Me.cmbPayrollFormat.Size = New System.Drawing.Size(295, 21)
        Me.cmbPayrollFormat.TabIndex = 1
        '
        'AccrualMappingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(815, 432)
        Me.Controls.Add(Me.pnlMapp)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlpayrollGroup)
        Me.Controls.Add(Me.pnlbatches)
        Me.Controls.Add(Me.pnlButtons)
        Me.Name = CStr(GetResourceText(316308))
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = GetResourceText(316348)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlbatches.ResumeLayout(False)
        Me.pnlbatches.PerformLayout()
        Me.pnlcopy.ResumeLayout(False)
        Me.pnlcopy.PerformLayout()
        Me.pnlpayrollGroup.ResumeLayout(False)
        Me.pnlpayrollGroup.PerformLayout()
        Me.pnlMapp.ResumeLayout(False)
        CType(Me.fgrdAccmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents pnlbatches As System.Windows.Forms.Panel
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents pnlcopy As System.Windows.Forms.Panel
    Private WithEvents chkCopyToUndefinedBatches As System.Windows.Forms.CheckBox
    Private WithEvents pnlButtons As System.Windows.Forms.Panel
    Private WithEvents btnviewSitesCopyTo As System.Windows.Forms.Button
    Private WithEvents Button1 As System.Windows.Forms.Button
    Private WithEvents cmbPayrollFormat As System.Windows.Forms.ComboBox
    Private WithEvents cmbBatches As System.Windows.Forms.ComboBox
    Private WithEvents lstPayGroups As System.Windows.Forms.ListBox
    Private WithEvents cmbCopyTo As System.Windows.Forms.ComboBox
    Friend WithEvents lblCopy As System.Windows.Forms.Label

End Class
End Namespace

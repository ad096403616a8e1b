Namespace WelroDex
Partial Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLeaveSpecific))
        Me.btnOK = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.vscMain = New System.Windows.Forms.VScrollBar
        Me.tipMain = New System.Windows.Forms.ToolTip(Me._components)
        Me.lblDailyHours = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.butCancel = New System.Windows.Forms.Button
        Me.pnlleave = New System.Windows.Forms.Panel
        Me.lblDepts = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblLastPay = New System.Windows.Forms.Label
        Me.grdLeaveInfo = New C1.Win.C1FlexGrid.C1FlexGrid
        Me._lblwarning = New System.Windows.Forms.Label
        Me.butClearWeekends = New System.Windows.Forms.Button
        Me.butClearPHols = New System.Windows.Forms.Button
        Me.btnClearAll = New System.Windows.Forms.Button
        Me.btnAddFromTemplate = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cboDepts = New uctSortedCombo
        Me.cboStaff = New uctSortedCombo
        Me.pnlleave.SuspendLayout()
        CType(Me.grdLeaveInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(822, 45)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(175, 13)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "Staff:"
        '
        'vscMain
        '
        Me.vscMain.LargeChange = 2
        Me.vscMain.Location = New System.Drawing.Point(636, 16)
        Me.vscMain.Maximum = 1
        Me.vscMain.Name = "vscMain"
        Me.vscMain.Size = New System.Drawing.Size(16, 137)
        Me.vscMain.TabIndex = 54
        Me.vscMain.Visible = False
        '
        'lblDailyHours
        '
        Me.lblDailyHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDailyHours.AutoSize = True
        Me.lblDailyHours.BackColor = System.Drawing.Color.MidnightBlue
        Me.lblDailyHours.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDailyHours.ForeColor = System.Drawing.Color.White
        Me.lblDailyHours.Location = New System.Drawing.Point(962, 7)
        Me.lblDailyHours.Name = "lblDailyHours"
        Me.lblDailyHours.Size = New System.Drawing.Size(0, 20)
        Me.lblDailyHours.TabIndex = 276
        Me.lblDailyHours.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(922, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 277
        Me.Label1.Text = "Total:"
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.Location = New System.Drawing.Point(925, 45)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 278
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'pnlleave
        '
        Me.pnlleave.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlleave.Controls.Add(Me.vscMain)
        Me.pnlleave.Location = New System.Drawing.Point(15, 181)
        Me.pnlleave.Name = "pnlleave"
        Me.pnlleave.Size = New System.Drawing.Size(964, 153)
        Me.pnlleave.TabIndex = 279
        '
        'lblDepts
        '
        Me.lblDepts.Location = New System.Drawing.Point(12, 7)
        Me.lblDepts.Name = "lblDepts"
        Me.lblDepts.Size = New System.Drawing.Size(175, 15)
        Me.lblDepts.TabIndex = 283
        Me.lblDepts.Text = "Department:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(313, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 13)
        Me.Label4.TabIndex = 285
        Me.Label4.Text = "Last to be paid in previous pay :"
        '
        'lblLastPay
        '
        Me.lblLastPay.AutoSize = True
        Me.lblLastPay.Location = New System.Drawing.Point(406, 12)
        Me.lblLastPay.Name = "lblLastPay"
        Me.lblLastPay.Size = New System.Drawing.Size(0, 13)
        Me.lblLastPay.TabIndex = 286
        '
        'grdLeaveInfo
        '
        Me.grdLeaveInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdLeaveInfo.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.grdLeaveInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grdLeaveInfo.Location = New System.Drawing.Point(557, 12)
        Me.grdLeaveInfo.Name = "grdLeaveInfo"
        Me.grdLeaveInfo.Rows.DefaultSize = 19
        Me.grdLeaveInfo.Size = New System.Drawing.Size(422, 106)
        Me.grdLeaveInfo.StyleInfo = resources.GetString("grdLeaveInfo.StyleInfo")
        Me.grdLeaveInfo.TabIndex = 288
        Me.grdLeaveInfo.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        '_lblwarning
        '
        Me._lblwarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblwarning.ForeColor = System.Drawing.Color.Black
        Me._lblwarning.Location = New System.Drawing.Point(12, 121)
        Me._lblwarning.Name = "_lblwarning"
        Me._lblwarning.Size = New System.Drawing.Size(720, 27)
        Me._lblwarning.TabIndex = 289
        Me._lblwarning.Text = "Warning"
        Me._lblwarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'butClearWeekends
        '
        Me.butClearWeekends.Location = New System.Drawing.Point(15, 152)
        Me.butClearWeekends.Name = "butClearWeekends"
        Me.butClearWeekends.Size = New System.Drawing.Size(108, 23)
        Me.butClearWeekends.TabIndex = 290
        Me.butClearWeekends.Text = "Clear Weekends"
        Me.butClearWeekends.UseVisualStyleBackColor = True
        '
        'butClearPHols
        '
        Me.butClearPHols.Location = New System.Drawing.Point(148, 152)
        Me.butClearPHols.Name = "butClearPHols"
        Me.butClearPHols.Size = New System.Drawing.Size(108, 23)
        Me.butClearPHols.TabIndex = 291
        Me.butClearPHols.Text = "Clear Public Holdidays"
        Me.butClearPHols.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Location = New System.Drawing.Point(279, 152)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(108, 23)
        Me.btnClearAll.TabIndex = 292
        Me.btnClearAll.Text = "Clear All"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnAddFromTemplate
        '
        Me.btnAddFromTemplate.Location = New System.Drawing.Point(409, 151)
        Me.btnAddFromTemplate.Name = "btnAddFromTemplate"
        Me.btnAddFromTemplate.Size = New System.Drawing.Size(182, 23)
        Me.btnAddFromTemplate.TabIndex = 293
        Me.btnAddFromTemplate.Text = "Add From Template"
        Me.btnAddFromTemplate.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblDailyHours)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Controls.Add(Me.butCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 340)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1015, 80)
        Me.Panel1.TabIndex = 294
        '
        'cboDepts
        '
        Me.cboDepts.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDepts.Location = New System.Drawing.Point(15, 23)
        Me.cboDepts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboDepts.MaximumSize = New System.Drawing.Size(500, 50)
        Me.cboDepts.MinimumSize = New System.Drawing.Size(20, 21)
        Me.cboDepts.Name = "cboDepts"
        Me.cboDepts.Size = New System.Drawing.Size(253, 21)
        Me.cboDepts.SortReverse = False
        Me.cboDepts.SortType = uctSortedCombo.SortTypes.STRING_SORT
        Me.cboDepts.TabIndex = 1
        '
        'cboStaff
        '
        Me.cboStaff.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboStaff.Location = New System.Drawing.Point(15, 74)
        Me.cboStaff.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboStaff.MaximumSize = New System.Drawing.Size(500, 50)
        Me.cboStaff.MinimumSize = New System.Drawing.Size(20, 21)
        Me.cboStaff.Name = "cboStaff"
        Me.cboStaff.Size = New System.Drawing.Size(443, 21)
        Me.cboStaff.SortReverse = False
        Me.cboStaff.SortType = uctSortedCombo.SortTypes.STRING_SORT
        Me.cboStaff.TabIndex = 0
        '
        'frmLeaveSpecific
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1015, 420)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnAddFromTemplate)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.butClearPHols)
        Me.Controls.Add(Me.butClearWeekends)
        Me.Controls.Add(Me._lblwarning)
        Me.Controls.Add(Me.grdLeaveInfo)
        Me.Controls.Add(Me.lblLastPay)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblDepts)
        Me.Controls.Add(Me.cboDepts)
        Me.Controls.Add(Me.pnlleave)
        Me.Controls.Add(Me.cboStaff)
        Me.Controls.Add(Me.Label3)
        Me.Name = "frmLeaveSpecific"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Leave Holidays"
        Me.pnlleave.ResumeLayout(False)
        CType(Me.grdLeaveInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace

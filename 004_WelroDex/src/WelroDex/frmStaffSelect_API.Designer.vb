Namespace WelroDex
Partial Class frmStaffSelect_API
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container
        Me.lvwStaff = New System.Windows.Forms.ListView
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.colPayGroup = New System.Windows.Forms.ColumnHeader
        Me.colPayLevel = New System.Windows.Forms.ColumnHeader
        Me.colCostDifference = New System.Windows.Forms.ColumnHeader
        Me.colAvail = New System.Windows.Forms.ColumnHeader
        Me.colSite = New System.Windows.Forms.ColumnHeader
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me._lblNotAvailable = New System.Windows.Forms.Label
        Me.grpKey = New System.Windows.Forms.GroupBox
        Me._lblAlreadyRostered = New System.Windows.Forms.Label
        Me._lblPartiallyAvailable = New System.Windows.Forms.Label
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.UctComboboxChecklist1 = New uctComboboxChecklist
        Me.btnCalcCosts = New System.Windows.Forms.Button
        Me.grpKey.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwStaff
        '
        Me.lvwStaff.Alignment = System.Windows.Forms.ListViewAlignment.SnapToGrid
        Me.lvwStaff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwStaff.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colPayGroup, Me.colPayLevel, Me.colCostDifference, Me.colAvail, Me.colSite})
        Me.lvwStaff.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwStaff.FullRowSelect = True
        Me.lvwStaff.HideSelection = False
        Me.lvwStaff.Location = New System.Drawing.Point(2, 35)
        Me.lvwStaff.MultiSelect = False
        Me.lvwStaff.Name = ""
        Me.lvwStaff.Size = New System.Drawing.Size(774, 441)
        Me.lvwStaff.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwStaff.TabIndex = 13
        Me.lvwStaff.UseCompatibleStateImageBehavior = False
        Me.lvwStaff.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = ""
        Me.colName.Width = 173
        '
        'colPayGroup
        '
        Me.colPayGroup.Text = ""
        Me.colPayGroup.Width = 119
        '
        'colPayLevel
        '
        Me.colPayLevel.Text = ""
        Me.colPayLevel.Width = 100
        '
        'colCostDifference
        '
        Me.colCostDifference.Text = ""
        Me.colCostDifference.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colCostDifference.Width = 127
        '
        'colAvail
        '
        Me.colAvail.Text = ""
        Me.colAvail.Width = 120
        '
        'colSite
        '
        Me.colSite.Text = ""
        Me.colSite.Width = 150
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(696, 501)
        Me.btnCancel.Name = ""
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = ""
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(615, 501)
        Me.btnOK.Name = ""
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 14
        Me.btnOK.Text = ""
        Me.btnOK.UseVisualStyleBackColor = True
        '
        '_lblNotAvailable
        '
        Me._lblNotAvailable.AutoSize = True
        Me._lblNotAvailable.BackColor = System.Drawing.Color.Red
        Me._lblNotAvailable.ForeColor = System.Drawing.Color.White
        Me._lblNotAvailable.Location = New System.Drawing.Point(17, 19)
        Me._lblNotAvailable.Margin = New System.Windows.Forms.Padding(3, 0, 6, 0)
        Me._lblNotAvailable.Name = ""
        Me._lblNotAvailable.Size = New System.Drawing.Size(70, 13)
        Me._lblNotAvailable.TabIndex = 9
        Me._lblNotAvailable.Text = ""
        '
        'grpKey
        '
        Me.grpKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpKey.Controls.Add(Me._lblAlreadyRostered)
        Me.grpKey.Controls.Add(Me._lblPartiallyAvailable)
        Me.grpKey.Controls.Add(Me._lblNotAvailable)
        Me.grpKey.Location = New System.Drawing.Point(2, 482)
        Me.grpKey.Name = ""
        Me.grpKey.Size = New System.Drawing.Size(301, 42)
        Me.grpKey.TabIndex = 16
        Me.grpKey.TabStop = False
        Me.grpKey.Text = ""
        '
        '_lblAlreadyRostered
        '
        Me._lblAlreadyRostered.AutoSize = True
        Me._lblAlreadyRostered.BackColor = System.Drawing.Color.White
        Me._lblAlreadyRostered.ForeColor = System.Drawing.Color.Red
        Me._lblAlreadyRostered.Location = New System.Drawing.Point(198, 19)
        Me._lblAlreadyRostered.Name = ""
        Me._lblAlreadyRostered.Size = New System.Drawing.Size(88, 13)
        Me._lblAlreadyRostered.TabIndex = 11
        Me._lblAlreadyRostered.Text = ""
        '
        '_lblPartiallyAvailable
        '
        Me._lblPartiallyAvailable.AutoSize = True
        Me._lblPartiallyAvailable.BackColor = System.Drawing.Color.Orange
        Me._lblPartiallyAvailable.ForeColor = System.Drawing.Color.Black
        Me._lblPartiallyAvailable.Location = New System.Drawing.Point(95, 19)
        Me._lblPartiallyAvailable.Name = ""
        Me._lblPartiallyAvailable.Size = New System.Drawing.Size(92, 13)
        Me._lblPartiallyAvailable.TabIndex = 10
        Me._lblPartiallyAvailable.Text = ""
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelectAll.Location = New System.Drawing.Point(12, 12)
        Me.chkSelectAll.Name = ""
        Me.chkSelectAll.Size = New System.Drawing.Size(126, 20)
        Me.chkSelectAll.TabIndex = 17
        Me.chkSelectAll.Text = ""
        Me.chkSelectAll.UseVisualStyleBackColor = True
        Me.chkSelectAll.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Calibri", 9.75!)
        Me.Label1.Location = New System.Drawing.Point(154, 13)
        Me.Label1.Name = ""
        Me.Label1.Size = New System.Drawing.Size(119, 16)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = ""
        '
        'UctComboboxChecklist1
        '
        Me.UctComboboxChecklist1.CheckOnClick = False
        Me.UctComboboxChecklist1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.UctComboboxChecklist1.DropDownHeight = 1
        Me.UctComboboxChecklist1.Enabled = True
        Me.UctComboboxChecklist1.FormattingEnabled = True
        Me.UctComboboxChecklist1.IntegralHeight = False
        Me.UctComboboxChecklist1.Location = New System.Drawing.Point(279, 10)
        Me.UctComboboxChecklist1.Name = ""
        Me.UctComboboxChecklist1.Size = New System.Drawing.Size(139, 21)
        Me.UctComboboxChecklist1.TabIndex = 18
        Me.UctComboboxChecklist1.Text = ""
        '
        'btnCalcCosts
        '
        Me.btnCalcCosts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCalcCosts.Location = New System.Drawing.Point(618, 6)
        Me.btnCalcCosts.Name = ""
        Me.btnCalcCosts.Size = New System.Drawing.Size(154, 23)
        Me.btnCalcCosts.TabIndex = 20
        Me.btnCalcCosts.Text = ""
        Me.btnCalcCosts.UseVisualStyleBackColor = True
        '
        'frmStaffSelect_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 549)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCalcCosts)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.UctComboboxChecklist1)
        Me.Controls.Add(Me.lvwStaff)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpKey)
        Me.Controls.Add(Me.chkSelectAll)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(782, 565)
        Me.Name = ""
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.grpKey.ResumeLayout(False)
        Me.grpKey.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace

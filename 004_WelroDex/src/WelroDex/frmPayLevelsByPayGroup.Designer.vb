Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPayLevelsByPayGroup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCreate = New System.Windows.Forms.Button
        Me.lvwLevel = New System.Windows.Forms.ListView
        Me.colPayLevel = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboPayGroup = New System.Windows.Forms.ComboBox
        Me.btnEdit = New System.Windows.Forms.Button
        Me.gbOptions = New System.Windows.Forms.GroupBox
        Me.optStartThisPay = New System.Windows.Forms.RadioButton
        Me.optStartNextPay = New System.Windows.Forms.RadioButton
        Me.optActualDate = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnMoveLevelDown = New System.Windows.Forms.Button
        Me.btnMoveLevelUp = New System.Windows.Forms.Button
        Me.btnAutoPayLevel = New System.Windows.Forms.Button
        Me.gbOptions.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(467, 300)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(102, 23)
        Me.btnClose.TabIndex = 60
        Me.btnClose.Text = "&Close Window"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(180, 264)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 58
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(18, 264)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 57
        Me.btnCreate.Text = "&Add New"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'lvwLevel
        '
        Me.lvwLevel.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colPayLevel})
        Me.lvwLevel.FullRowSelect = True
        Me.lvwLevel.HideSelection = False
        Me.lvwLevel.Location = New System.Drawing.Point(18, 62)
        Me.lvwLevel.MultiSelect = False
        Me.lvwLevel.Name = "lvwLevel"
        Me.lvwLevel.Size = New System.Drawing.Size(209, 196)
        Me.lvwLevel.TabIndex = 56
        Me.lvwLevel.UseCompatibleStateImageBehavior = False
        Me.lvwLevel.View = System.Windows.Forms.View.Details
        '
        'colPayLevel
        '
        Me.colPayLevel.Text = "Pay Level"
        Me.colPayLevel.Width = 180
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 64
        Me.Label1.Text = "Pay Group"
        '
        'cboPayGroup
        '
        Me.cboPayGroup.BackColor = System.Drawing.SystemColors.Window
        Me.cboPayGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboPayGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPayGroup.Font = New System.Drawing.Font("", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPayGroup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboPayGroup.Location = New System.Drawing.Point(79, 19)
        Me.cboPayGroup.Name = "cboPayGroup"
        Me.cboPayGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboPayGroup.Size = New System.Drawing.Size(148, 22)
        Me.cboPayGroup.Sorted = True
        Me.cboPayGroup.TabIndex = 65
        '
        'btnEdit
        '
        Me.btnEdit.Enabled = False
        Me.btnEdit.Location = New System.Drawing.Point(99, 264)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnEdit.TabIndex = 66
        Me.btnEdit.Text = "&Edit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'gbOptions
        '
        Me.gbOptions.Controls.Add(Me.optStartThisPay)
        Me.gbOptions.Controls.Add(Me.optStartNextPay)
        Me.gbOptions.Controls.Add(Me.optActualDate)
        Me.gbOptions.Location = New System.Drawing.Point(292, 12)
        Me.gbOptions.Name = "gbOptions"
        Me.gbOptions.Size = New System.Drawing.Size(276, 100)
        Me.gbOptions.TabIndex = 67
        Me.gbOptions.TabStop = False
        Me.gbOptions.Text = "Pay Level Change from Actual Date"
        Me.gbOptions.Visible = False
        '
        'optStartThisPay
        '
        Me.optStartThisPay.AutoSize = True
        Me.optStartThisPay.Location = New System.Drawing.Point(16, 65)
        Me.optStartThisPay.Name = "optStartThisPay"
        Me.optStartThisPay.Size = New System.Drawing.Size(204, 17)
        Me.optStartThisPay.TabIndex = 2
        Me.optStartThisPay.Text = "Start of this Pay Period"
        Me.optStartThisPay.UseVisualStyleBackColor = True
        '
        'optStartNextPay
        '
        Me.optStartNextPay.AutoSize = True
        Me.optStartNextPay.Location = New System.Drawing.Point(16, 42)
        Me.optStartNextPay.Name = "optStartNextPay"
        Me.optStartNextPay.Size = New System.Drawing.Size(191, 17)
        Me.optStartNextPay.TabIndex = 1
        Me.optStartNextPay.Text = "Start of next Pay Period"
        Me.optStartNextPay.UseVisualStyleBackColor = True
        '
        'optActualDate
        '
        Me.optActualDate.AutoSize = True
        Me.optActualDate.Checked = True
        Me.optActualDate.Location = New System.Drawing.Point(16, 19)
        Me.optActualDate.Name = "optActualDate"
        Me.optActualDate.Size = New System.Drawing.Size(228, 17)
        Me.optActualDate.TabIndex = 0
        Me.optActualDate.TabStop = True
        Me.optActualDate.Text = "Actual Date"
        Me.optActualDate.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnMoveLevelDown)
        Me.GroupBox2.Controls.Add(Me.cboPayGroup)
        Me.GroupBox2.Controls.Add(Me.btnMoveLevelUp)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.btnEdit)
        Me.GroupBox2.Controls.Add(Me.lvwLevel)
        Me.GroupBox2.Controls.Add(Me.btnDelete)
        Me.GroupBox2.Controls.Add(Me.btnCreate)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(274, 308)
        Me.GroupBox2.TabIndex = 68
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Pay Levels"
        '
        'btnMoveLevelDown
        '
        Me.btnMoveLevelDown.Location = New System.Drawing.Point(233, 150)
        Me.btnMoveLevelDown.Name = "btnMoveLevelDown"
        Me.btnMoveLevelDown.Size = New System.Drawing.Size(25, 27)
        Me.btnMoveLevelDown.TabIndex = 97
        Me.btnMoveLevelDown.Text = "v"
        Me.btnMoveLevelDown.UseVisualStyleBackColor = True
        '
        'btnMoveLevelUp
        '
        Me.btnMoveLevelUp.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMoveLevelUp.Location = New System.Drawing.Point(233, 119)
        Me.btnMoveLevelUp.Name = "btnMoveLevelUp"
        Me.btnMoveLevelUp.Size = New System.Drawing.Size(25, 25)
        Me.btnMoveLevelUp.TabIndex = 96
        Me.btnMoveLevelUp.Text = "^"
        Me.btnMoveLevelUp.UseVisualStyleBackColor = True
        '
        'btnAutoPayLevel
        '
        Me.btnAutoPayLevel.Location = New System.Drawing.Point(308, 118)
        Me.btnAutoPayLevel.Name = "btnAutoPayLevel"
        Me.btnAutoPayLevel.Size = New System.Drawing.Size(191, 25)
        Me.btnAutoPayLevel.TabIndex = 69
        Me.btnAutoPayLevel.Text = "Auto Determine Pay Level"
        Me.btnAutoPayLevel.UseVisualStyleBackColor = True
        '
        'frmPayLevelsByPayGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 335)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnAutoPayLevel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.gbOptions)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmPayLevelsByPayGroup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pay Levels"
        Me.gbOptions.ResumeLayout(False)
        Me.gbOptions.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents btnDelete As System.Windows.Forms.Button
    Public WithEvents btnCreate As System.Windows.Forms.Button
    Public WithEvents lvwLevel As System.Windows.Forms.ListView
    Public WithEvents colPayLevel As System.Windows.Forms.ColumnHeader
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cboPayGroup As System.Windows.Forms.ComboBox
    Public WithEvents btnEdit As System.Windows.Forms.Button
    Public WithEvents gbOptions As System.Windows.Forms.GroupBox
    Public WithEvents optStartThisPay As System.Windows.Forms.RadioButton
    Public WithEvents optStartNextPay As System.Windows.Forms.RadioButton
    Public WithEvents optActualDate As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents btnAutoPayLevel As System.Windows.Forms.Button
    Public WithEvents btnMoveLevelDown As System.Windows.Forms.Button
    Public WithEvents btnMoveLevelUp As System.Windows.Forms.Button
End Class
End Namespace

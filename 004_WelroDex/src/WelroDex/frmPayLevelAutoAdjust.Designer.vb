Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPayLevelAutoAdjust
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnEditQualification = New System.Windows.Forms.Button()
        Me.btnDeleteQualification = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.lvwQualificationNames = New System.Windows.Forms.ListView()
        Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPayLevel = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.lvwQualifications = New System.Windows.Forms.ListView()
        Me.colSetTo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colChangeDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnAddEntry = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnEditQualification)
        Me.GroupBox2.Controls.Add(Me.btnDeleteQualification)
        Me.GroupBox2.Controls.Add(Me.btnCreate)
        Me.GroupBox2.Controls.Add(Me.lvwQualificationNames)
        Me.GroupBox2.Controls.Add(Me.btnEdit)
        Me.GroupBox2.Controls.Add(Me.lvwQualifications)
        Me.GroupBox2.Controls.Add(Me.btnDelete)
        Me.GroupBox2.Controls.Add(Me.btnAddEntry)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(499, 519)
        Me.GroupBox2.TabIndex = 71
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Qualification Details"
        '
        'btnEditQualification
        '
        Me.btnEditQualification.Enabled = False
        Me.btnEditQualification.Location = New System.Drawing.Point(93, 126)
        Me.btnEditQualification.Name = "btnEditQualification"
        Me.btnEditQualification.Size = New System.Drawing.Size(75, 23)
        Me.btnEditQualification.TabIndex = 70
        Me.btnEditQualification.Text = "Edit"
        Me.btnEditQualification.UseVisualStyleBackColor = True
        '
        'btnDeleteQualification
        '
        Me.btnDeleteQualification.Enabled = False
        Me.btnDeleteQualification.Location = New System.Drawing.Point(174, 126)
        Me.btnDeleteQualification.Name = "btnDeleteQualification"
        Me.btnDeleteQualification.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteQualification.TabIndex = 69
        Me.btnDeleteQualification.Text = "Delete"
        Me.btnDeleteQualification.UseVisualStyleBackColor = True
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(12, 126)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 68
        Me.btnCreate.Text = "New"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'lvwQualificationNames
        '
        Me.lvwQualificationNames.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colPayLevel})
        Me.lvwQualificationNames.FullRowSelect = True
        Me.lvwQualificationNames.HideSelection = False
        Me.lvwQualificationNames.Location = New System.Drawing.Point(12, 19)
        Me.lvwQualificationNames.MultiSelect = False
        Me.lvwQualificationNames.Name = "lvwQualificationNames"
        Me.lvwQualificationNames.Size = New System.Drawing.Size(317, 101)
        Me.lvwQualificationNames.TabIndex = 67
        Me.lvwQualificationNames.UseCompatibleStateImageBehavior = False
        Me.lvwQualificationNames.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 173
        '
        'colPayLevel
        '
        Me.colPayLevel.Text = "Pay Level"
        Me.colPayLevel.Width = 126
        '
        'btnEdit
        '
        Me.btnEdit.Enabled = False
        Me.btnEdit.Location = New System.Drawing.Point(93, 487)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnEdit.TabIndex = 66
        Me.btnEdit.Text = "Edit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'lvwQualifications
        '
        Me.lvwQualifications.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSetTo, Me.colChangeDate})
        Me.lvwQualifications.Enabled = False
        Me.lvwQualifications.FullRowSelect = True
        Me.lvwQualifications.HideSelection = False
        Me.lvwQualifications.Location = New System.Drawing.Point(12, 164)
        Me.lvwQualifications.MultiSelect = False
        Me.lvwQualifications.Name = "lvwQualifications"
        Me.lvwQualifications.Size = New System.Drawing.Size(476, 317)
        Me.lvwQualifications.TabIndex = 56
        Me.lvwQualifications.UseCompatibleStateImageBehavior = False
        Me.lvwQualifications.View = System.Windows.Forms.View.Details
        '
        'colSetTo
        '
        Me.colSetTo.Text = "Set To"
        Me.colSetTo.Width = 168
        '
        'colChangeDate
        '
        Me.colChangeDate.Text = "Months Worked"
        Me.colChangeDate.Width = 200
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(174, 487)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 58
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAddEntry
        '
        Me.btnAddEntry.Enabled = False
        Me.btnAddEntry.Location = New System.Drawing.Point(12, 487)
        Me.btnAddEntry.Name = "btnAddEntry"
        Me.btnAddEntry.Size = New System.Drawing.Size(75, 23)
        Me.btnAddEntry.TabIndex = 57
        Me.btnAddEntry.Text = "New Entry"
        Me.btnAddEntry.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(407, 536)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(102, 23)
        Me.btnClose.TabIndex = 69
        Me.btnClose.Text = "Cancel"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmPayLevelAutoAdjust
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(521, 571)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPayLevelAutoAdjust"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Auto Pay Level Increases"
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents btnEdit As System.Windows.Forms.Button
    Public WithEvents lvwQualifications As System.Windows.Forms.ListView
    Public WithEvents colSetTo As System.Windows.Forms.ColumnHeader
    Public WithEvents colChangeDate As System.Windows.Forms.ColumnHeader
    Public WithEvents btnDelete As System.Windows.Forms.Button
    Public WithEvents btnAddEntry As System.Windows.Forms.Button
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents btnDeleteQualification As System.Windows.Forms.Button
    Public WithEvents btnCreate As System.Windows.Forms.Button
    Public WithEvents lvwQualificationNames As System.Windows.Forms.ListView
    Public WithEvents colName As System.Windows.Forms.ColumnHeader
    Public WithEvents colPayLevel As System.Windows.Forms.ColumnHeader
    Public WithEvents btnEditQualification As System.Windows.Forms.Button
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmployeeSelect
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkSelDeSelAll = New System.Windows.Forms.CheckBox()
        Me.chkStaffList = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.Location = New System.Drawing.Point(398, 589)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 34
        Me.btnNext.Text = ""
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(317, 589)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 35
        Me.btnCancel.Text = ""
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkSelDeSelAll
        '
        Me.chkSelDeSelAll.AutoSize = True
        Me.chkSelDeSelAll.Location = New System.Drawing.Point(16, 15)
        Me.chkSelDeSelAll.Name = "chkSelDeSelAll"
        Me.chkSelDeSelAll.Size = New System.Drawing.Size(137, 17)
        Me.chkSelDeSelAll.TabIndex = 36
        Me.chkSelDeSelAll.Text = ""
        Me.chkSelDeSelAll.UseVisualStyleBackColor = True
        '
        'chkStaffList
        '
        Me.chkStaffList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkStaffList.CheckBoxes = True
        Me.chkStaffList.Location = New System.Drawing.Point(16, 38)
        Me.chkStaffList.Name = "chkStaffList"
        Me.chkStaffList.Size = New System.Drawing.Size(457, 516)
        Me.chkStaffList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.chkStaffList.TabIndex = 37
        Me.chkStaffList.UseCompatibleStateImageBehavior = False
        Me.chkStaffList.View = System.Windows.Forms.View.List
        '
        'frmEmployeeSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 624)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkStaffList)
        Me.Controls.Add(Me.chkSelDeSelAll)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEmployeeSelect"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ""
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkSelDeSelAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkStaffList As System.Windows.Forms.ListView
End Class
End Namespace

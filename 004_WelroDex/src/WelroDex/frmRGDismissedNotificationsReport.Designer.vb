Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGDismissedNotificationsReport
    Inherits WelroDex.frmRGBaseReport

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tbPreference = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkToggle = New System.Windows.Forms.CheckBox()
        Me.lvOptions = New System.Windows.Forms.ListView()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tbPreference.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tbPreference)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Black
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tbPreference, 0)
        '
        'tbPreference
        '
        Me.tbPreference.Controls.Add(Me.chkToggle)
        Me.tbPreference.Controls.Add(Me.lvOptions)
        Me.tbPreference.Location = New System.Drawing.Point(0, 24)
        Me.tbPreference.Name = "tbPreference"
        Me.tbPreference.Size = New System.Drawing.Size(901, 340)
        Me.tbPreference.TabIndex = 2
        Me.tbPreference.Text = ""
        '
        'chkToggle
        '
        Me.chkToggle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkToggle.AutoSize = True
        Me.chkToggle.Checked = True
        Me.chkToggle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkToggle.Location = New System.Drawing.Point(25, 14)
        Me.chkToggle.Name = "chkToggle"
        Me.chkToggle.Size = New System.Drawing.Size(118, 19)
        Me.chkToggle.TabIndex = 46
        Me.chkToggle.Text = ""
        Me.chkToggle.UseVisualStyleBackColor = True
        '
        'lvOptions
        '
        Me.lvOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvOptions.BackColor = System.Drawing.SystemColors.Window
        Me.lvOptions.CheckBoxes = True
        Me.lvOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvOptions.ForeColor = System.Drawing.Color.Black
        Me.lvOptions.FullRowSelect = True
        Me.lvOptions.Location = New System.Drawing.Point(25, 39)
        Me.lvOptions.MultiSelect = False
        Me.lvOptions.Name = "lvOptions"
        Me.lvOptions.Size = New System.Drawing.Size(180, 295)
        Me.lvOptions.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvOptions.TabIndex = 45
        Me.lvOptions.UseCompatibleStateImageBehavior = False
        Me.lvOptions.View = System.Windows.Forms.View.List
        '
        'frmRGDismissedNotificationsReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(901, 498)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmRGDismissedNotificationsReport"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tbPreference.ResumeLayout(False)
        Me.tbPreference.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tbPreference As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkToggle As System.Windows.Forms.CheckBox
    Friend WithEvents lvOptions As System.Windows.Forms.ListView
End Class
End Namespace

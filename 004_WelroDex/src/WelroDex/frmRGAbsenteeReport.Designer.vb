Namespace WelroDex
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class frmRGAbsenteeReport
        Inherits frmRGBaseReport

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
            Me.tpPreferences = New C1.Win.C1Command.C1DockingTabPage()
            Me.pnlDepts = New System.Windows.Forms.Panel()
            Me.chkExcludeWeekends = New System.Windows.Forms.CheckBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.chkSelUserRoles = New uctGroupCheck()
            Me.grdUserRoles = New System.Windows.Forms.ListView()
            Me.colSelect = New System.Windows.Forms.ColumnHeader()
            Me.colRoleName = New System.Windows.Forms.ColumnHeader()
            Me.Panel2 = New System.Windows.Forms.Panel()
            Me.chkSelectAll = New System.Windows.Forms.CheckBox()
            CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.C1TabControl.SuspendLayout()
            Me.tpPreferences.SuspendLayout()
            Me.pnlDepts.SuspendLayout()
            Me.chkSelUserRoles.SuspendLayout()
            Me.Panel2.SuspendLayout()
            Me.SuspendLayout()
            '
            'C1TabControl
            '
            Me.C1TabControl.Controls.Add(Me.tpPreferences)
            Me.C1TabControl.ForeColor = System.Drawing.Color.Black
            Me.C1TabControl.Size = New System.Drawing.Size(790, 238)
            Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
            Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
            Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
            Me.C1TabControl.Controls.SetChildIndex(Me.tpPreferences, 0)
            '
            'ReportTab
            '
            Me.ReportTab.Size = New System.Drawing.Size(790, 214)
            '
            '_pnltotals
            '
            Me._pnltotals.Size = New System.Drawing.Size(790, 50)
            '
            'tpPreferences
            '
            Me.tpPreferences.Controls.Add(Me.pnlDepts)
            Me.tpPreferences.Location = New System.Drawing.Point(0, 24)
            Me.tpPreferences.Name = "tpPreferences"
            Me.tpPreferences.Size = New System.Drawing.Size(790, 214)
            Me.tpPreferences.TabIndex = 3
            Me.tpPreferences.Text = "Selection"
            '
            'pnlDepts
            '
            Me.pnlDepts.Controls.Add(Me.chkExcludeWeekends)
            Me.pnlDepts.Controls.Add(Me.Label1)
            Me.pnlDepts.Controls.Add(Me.chkSelUserRoles)
            Me.pnlDepts.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlDepts.Location = New System.Drawing.Point(0, 0)
            Me.pnlDepts.Name = "pnlDepts"
            Me.pnlDepts.Padding = New System.Windows.Forms.Padding(5)
            Me.pnlDepts.Size = New System.Drawing.Size(790, 214)
            Me.pnlDepts.TabIndex = 4
            '
            'chkExcludeWeekends
            '
            Me.chkExcludeWeekends.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.chkExcludeWeekends.AutoSize = True
            Me.chkExcludeWeekends.Checked = True
            Me.chkExcludeWeekends.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkExcludeWeekends.Location = New System.Drawing.Point(16, 11)
            Me.chkExcludeWeekends.Name = "chkExcludeWeekends"
            Me.chkExcludeWeekends.Size = New System.Drawing.Size(119, 17)
            Me.chkExcludeWeekends.TabIndex = 6
            Me.chkExcludeWeekends.Text = "Exclude Weekends"
            Me.chkExcludeWeekends.UseVisualStyleBackColor = True
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(13, 35)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(583, 13)
            Me.Label1.TabIndex = 5
            Me.Label1.Text = "Departments"
            '
            'chkSelUserRoles
            '
            Me.chkSelUserRoles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.chkSelUserRoles.Controls.Add(Me.grdUserRoles)
            Me.chkSelUserRoles.Controls.Add(Me.Panel2)
            Me.chkSelUserRoles.HideContainer = False
            Me.chkSelUserRoles.Location = New System.Drawing.Point(6, 54)
            Me.chkSelUserRoles.Name = "chkSelUserRoles"
            Me.chkSelUserRoles.Size = New System.Drawing.Size(780, 152)
            Me.chkSelUserRoles.TabIndex = 4
            Me.chkSelUserRoles.Text = "Select Roles"
            '
            'grdUserRoles
            '
            Me.grdUserRoles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.grdUserRoles.CheckBoxes = True
            Me.grdUserRoles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSelect, Me.colRoleName})
            Me.grdUserRoles.ForeColor = System.Drawing.Color.Black
            Me.grdUserRoles.FullRowSelect = True
            Me.grdUserRoles.HideSelection = False
            Me.grdUserRoles.Location = New System.Drawing.Point(3, 55)
            Me.grdUserRoles.MultiSelect = False
            Me.grdUserRoles.Name = "grdUserRoles"
            Me.grdUserRoles.Size = New System.Drawing.Size(348, 94)
            Me.grdUserRoles.Sorting = System.Windows.Forms.SortOrder.Ascending
            Me.grdUserRoles.TabIndex = 44
            Me.grdUserRoles.UseCompatibleStateImageBehavior = False
            Me.grdUserRoles.View = System.Windows.Forms.View.Details
            '
            'colSelect
            '
            Me.colSelect.Text = ""
            Me.colSelect.Width = 96
            '
            'colRoleName
            '
            Me.colRoleName.Text = "Role"
            Me.colRoleName.Width = 241
            '
            'Panel2
            '
            Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Panel2.Controls.Add(Me.chkSelectAll)
            Me.Panel2.Location = New System.Drawing.Point(3, 23)
            Me.Panel2.Name = "Panel2"
            Me.Panel2.Size = New System.Drawing.Size(770, 26)
            Me.Panel2.TabIndex = 8
            '
            'chkSelectAll
            '
            Me.chkSelectAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.chkSelectAll.AutoSize = True
            Me.chkSelectAll.Checked = True
            Me.chkSelectAll.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkSelectAll.Location = New System.Drawing.Point(9, 3)
            Me.chkSelectAll.Name = "chkSelectAll"
            Me.chkSelectAll.Size = New System.Drawing.Size(106, 17)
            Me.chkSelectAll.TabIndex = 1
            Me.chkSelectAll.Text = "Select All"
            Me.chkSelectAll.UseVisualStyleBackColor = True
            '
            'frmRGAbsenteeReport
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(790, 440)
            Me.Name = "frmRGAbsenteeReport"
            Me.Text = "frmRGAbsenteeReport"
            CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
            Me.C1TabControl.ResumeLayout(False)
            Me.tpPreferences.ResumeLayout(False)
            Me.pnlDepts.ResumeLayout(False)
            Me.pnlDepts.PerformLayout()
            Me.chkSelUserRoles.ResumeLayout(False)
            Me.chkSelUserRoles.PerformLayout()
            Me.Panel2.ResumeLayout(False)
            Me.Panel2.PerformLayout()
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents tpPreferences As C1.Win.C1Command.C1DockingTabPage
        Friend WithEvents pnlDepts As System.Windows.Forms.Panel
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents chkSelUserRoles As uctGroupCheck
        Friend WithEvents Panel2 As System.Windows.Forms.Panel
        Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
        Friend WithEvents grdUserRoles As System.Windows.Forms.ListView
        Friend WithEvents colSelect As System.Windows.Forms.ColumnHeader
        Friend WithEvents colRoleName As System.Windows.Forms.ColumnHeader
        Friend WithEvents chkExcludeWeekends As System.Windows.Forms.CheckBox
    End Class
End Namespace

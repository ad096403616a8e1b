Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAccess_API_Departments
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccess_API_Departments))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkRestrict = New uctGroupCheck()
        Me.grdDepts = New uctGrid()
        Me.chkRestrict.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(209, 276)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(290, 276)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkRestrict
        '
        Me.chkRestrict.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRestrict.Controls.Add(Me.grdDepts)
        Me.chkRestrict.HideContainer = False
        Me.chkRestrict.Location = New System.Drawing.Point(12, 12)
        Me.chkRestrict.Name = "chkRestrict"
        Me.chkRestrict.Size = New System.Drawing.Size(353, 258)
        Me.chkRestrict.TabIndex = 2
        Me.chkRestrict.Text = "Grant this API Key rights on a department-by-department basis"
        '
        'grdDepts
        '
        Me.grdDepts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdDepts.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grdDepts.Location = New System.Drawing.Point(10, 24)
        Me.grdDepts.Margin = New System.Windows.Forms.Padding(4)
        Me.grdDepts.Name = "grdDepts"
        Me.grdDepts.Size = New System.Drawing.Size(331, 216)
        Me.grdDepts.TabIndex = 66
        Me.grdDepts.usrAdvanced = resources.GetString("grdDepts.usrAdvanced")
        Me.grdDepts.usrAllowColumnSort = False
        Me.grdDepts.usrAllowMultiSelect = False
        Me.grdDepts.usrAllowRowDrag = False
        Me.grdDepts.usrColHeaderHeight = 30
        Me.grdDepts.usrColWidthIsPercentage = False
        Me.grdDepts.usrFrozenColumnCount = 1
        Me.grdDepts.usrIncludeCommasInNumericValues = False
        Me.grdDepts.usrRowHeaderWidth = 0
        Me.grdDepts.usrRowHeight = 22
        Me.grdDepts.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.grdDepts.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'frmAccess_API_Departments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(377, 311)
        Me.Controls.Add(Me.chkRestrict)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.MinimizeBox = False
        Me.Name = "frmAccess_API_Departments"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Departments"
        Me.chkRestrict.ResumeLayout(False)
        Me.chkRestrict.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkRestrict As uctGroupCheck
    Protected WithEvents grdDepts As uctGrid
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdmin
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ButRefreshSportal = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.btnMaintainStaffEmail = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnReviewPortalLeaveEmails = New System.Windows.Forms.Button()
        Me.btnFixDepts = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button1.Location = New System.Drawing.Point(3, 41)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(217, 32)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Rebalance FARNs"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(162, 355)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(85, 25)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'ButRefreshSportal
        '
        Me.ButRefreshSportal.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButRefreshSportal.Location = New System.Drawing.Point(3, 79)
        Me.ButRefreshSportal.Name = "ButRefreshSportal"
        Me.ButRefreshSportal.Size = New System.Drawing.Size(217, 32)
        Me.ButRefreshSportal.TabIndex = 2
        Me.ButRefreshSportal.Text = "Bulk refresh on Sportal"
        Me.ButRefreshSportal.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button2.Location = New System.Drawing.Point(3, 117)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(217, 32)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "MSE Import"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button3.Location = New System.Drawing.Point(3, 155)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(217, 32)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "Sales Reports"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'btnMaintainStaffEmail
        '
        Me.btnMaintainStaffEmail.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnMaintainStaffEmail.Location = New System.Drawing.Point(3, 3)
        Me.btnMaintainStaffEmail.Name = "btnMaintainStaffEmail"
        Me.btnMaintainStaffEmail.Size = New System.Drawing.Size(217, 32)
        Me.btnMaintainStaffEmail.TabIndex = 5
        Me.btnMaintainStaffEmail.Text = "Maintenance"
        Me.btnMaintainStaffEmail.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.btnMaintainStaffEmail)
        Me.FlowLayoutPanel1.Controls.Add(Me.Button1)
        Me.FlowLayoutPanel1.Controls.Add(Me.ButRefreshSportal)
        Me.FlowLayoutPanel1.Controls.Add(Me.Button2)
        Me.FlowLayoutPanel1.Controls.Add(Me.Button3)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnReviewPortalLeaveEmails)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnFixDepts)
        Me.FlowLayoutPanel1.Controls.Add(Me.Button4)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(12, 12)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(224, 337)
        Me.FlowLayoutPanel1.TabIndex = 7
        '
        'btnReviewPortalLeaveEmails
        '
        Me.btnReviewPortalLeaveEmails.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnReviewPortalLeaveEmails.Location = New System.Drawing.Point(3, 193)
        Me.btnReviewPortalLeaveEmails.Name = "btnReviewPortalLeaveEmails"
        Me.btnReviewPortalLeaveEmails.Size = New System.Drawing.Size(217, 32)
        Me.btnReviewPortalLeaveEmails.TabIndex = 7
        Me.btnReviewPortalLeaveEmails.Text = "Portal Leave Emails"
        Me.btnReviewPortalLeaveEmails.UseVisualStyleBackColor = True
        '
        'btnFixDepts
        '
        Me.btnFixDepts.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnFixDepts.Location = New System.Drawing.Point(3, 231)
        Me.btnFixDepts.Name = "btnFixDepts"
        Me.btnFixDepts.Size = New System.Drawing.Size(217, 32)
        Me.btnFixDepts.TabIndex = 8
        Me.btnFixDepts.Text = "Cleanup FD/Dept/TT"
        Me.btnFixDepts.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Button4.Location = New System.Drawing.Point(3, 269)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(217, 32)
        Me.Button4.TabIndex = 9
        Me.Button4.Text = "Sales Reports"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'frmAdmin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(250, 382)
        Me.ControlBox = False
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmAdmin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Admin"
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents ButRefreshSportal As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents btnMaintainStaffEmail As System.Windows.Forms.Button
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnReviewPortalLeaveEmails As System.Windows.Forms.Button
    Friend WithEvents btnFixDepts As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
End Class
End Namespace

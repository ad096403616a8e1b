Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendEmail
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
        Me.components = New System.ComponentModel.Container()
        Me.pbrCloudProgress = New System.Windows.Forms.ProgressBar()
        Me.btnCloudCancel = New System.Windows.Forms.Button()
        Me.tmrProcess = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'pbrCloudProgress
        '
        Me.pbrCloudProgress.Location = New System.Drawing.Point(12, 12)
        Me.pbrCloudProgress.Name = "pbrCloudProgress"
        Me.pbrCloudProgress.Size = New System.Drawing.Size(318, 28)
        Me.pbrCloudProgress.TabIndex = 3
        '
        'btnCloudCancel
        '
        Me.btnCloudCancel.Location = New System.Drawing.Point(252, 54)
        Me.btnCloudCancel.Name = "btnCloudCancel"
        Me.btnCloudCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCloudCancel.TabIndex = 4
        Me.btnCloudCancel.Text = "Cancel"
        Me.btnCloudCancel.UseVisualStyleBackColor = True
        '
        'tmrProcess
        '
        Me.tmrProcess.Enabled = True
        Me.tmrProcess.Interval = 10
        '
        'frmSendEmail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(339, 83)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCloudCancel)
        Me.Controls.Add(Me.pbrCloudProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSendEmail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sending Email..."
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbrCloudProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCloudCancel As System.Windows.Forms.Button
    Friend WithEvents tmrProcess As System.Windows.Forms.Timer
End Class
End Namespace

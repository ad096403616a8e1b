Namespace WelroDex
Partial Class ProgressDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Pbar As System.Windows.Forms.ProgressBar
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents tmrUI As System.Windows.Forms.Timer
    Friend WithEvents chkPlay As System.Windows.Forms.CheckBox
    Public WithEvents lblReportDesc As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Pbar = New System.Windows.Forms.ProgressBar
        Me.butCancel = New System.Windows.Forms.Button
        Me.tmrUI = New System.Windows.Forms.Timer(Me.components)
        Me.chkPlay = New System.Windows.Forms.CheckBox
        Me.lblReportDesc = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Pbar
        '
        Me.Pbar.ForeColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Pbar.Location = New System.Drawing.Point(14, 72)
        Me.Pbar.MarqueeAnimationSpeed = 3000
        Me.Pbar.Name = "Pbar"
        Me.Pbar.Size = New System.Drawing.Size(262, 20)
        Me.Pbar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.Pbar.TabIndex = 0
        '
        'butCancel
        '
        Me.butCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCancel.Location = New System.Drawing.Point(215, 110)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(67, 26)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "Cancel"
        '
        'chkPlay
        '
        Me.chkPlay.BackColor = System.Drawing.Color.Transparent
        Me.chkPlay.Location = New System.Drawing.Point(48, 88)
        Me.chkPlay.Name = "chkPlay"
        Me.chkPlay.Size = New System.Drawing.Size(115, 20)
        Me.chkPlay.TabIndex = 3
        Me.chkPlay.UseVisualStyleBackColor = False
        Me.chkPlay.Visible = False
        '
        'lblReportDesc
        '
        Me.lblReportDesc.AutoSize = True
        Me.lblReportDesc.BackColor = System.Drawing.Color.Transparent
        Me.lblReportDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportDesc.ForeColor = System.Drawing.Color.Navy
        Me.lblReportDesc.Location = New System.Drawing.Point(11, 11)
        Me.lblReportDesc.Name = "lblReportDesc"
        Me.lblReportDesc.Size = New System.Drawing.Size(90, 18)
        Me.lblReportDesc.TabIndex = 1
        Me.lblReportDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressDlg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(12, 33)
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(301, 150)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblReportDesc)
        Me.Controls.Add(Me.Pbar)
        Me.Controls.Add(Me.chkPlay)
        Me.Controls.Add(Me.butCancel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProgressDlg"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Loading ..."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace

Namespace PrintLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits MessagingLibrary.SplashForm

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

    Friend WithEvents npbCloudProgress As WelroDex.NewProgressBar

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.npbCloudProgress = New WelroDex.NewProgressBar()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'Version
        '
        Me.Version.Location = New System.Drawing.Point(14, 588)
        Me.Version.Margin = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.Version.Size = New System.Drawing.Size(732, 73)
        Me.Version.Text = "<%= VERSION%>"
        '
        'Copyright
        '
        Me.Copyright.Location = New System.Drawing.Point(76, 98)
        Me.Copyright.Margin = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.Copyright.Size = New System.Drawing.Size(728, 73)
        Me.Copyright.Text = "CSS.PUSHING TIME SHEET STARTED DATA."
        Me.Copyright.Visible = False
        '
        'pnlMain
        '
        Me.pnlMain.BackgroundImage = Nothing
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlMain.Margin = New System.Windows.Forms.Padding(12, 12, 12, 12)
        Me.pnlMain.Size = New System.Drawing.Size(18, 17)
        Me.pnlMain.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(298, 521)
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.lblStatus.Visible = False
        '
        'npbCloudProgress
        '
        Me.npbCloudProgress.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.npbCloudProgress.ForeColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.npbCloudProgress.Location = New System.Drawing.Point(24, 590)
        Me.npbCloudProgress.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.npbCloudProgress.Name = "npbCloudProgress"
        Me.npbCloudProgress.Size = New System.Drawing.Size(200, 21)
        Me.npbCloudProgress.TabIndex = 8
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Global.AppResources.ImageResources.REBRAND
        Me.ClientSize = New System.Drawing.Size(1200, 635)
        Me.Controls.Add(Me.npbCloudProgress)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(12, 12, 12, 12)
        Me.Name = "XXXBankRalratorPaymentProcessorProgress"
        Me.Text = "Push Time Sheets"
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.Controls.SetChildIndex(Me.npbCloudProgress, 0)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucsizerpanel
    Inherits System.Windows.Forms.UserControl

    'ucsizerpanel overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucsizerpanel))
        Me.FooterPanel = New System.Windows.Forms.Panel()
        Me.Grip = New System.Windows.Forms.PictureBox()
        Me._rtnr = New System.Windows.Forms.Timer(Me.components)
        Me.FooterPanel.SuspendLayout()
        CType(Me.Grip, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FooterPanel
        '
        Me.FooterPanel.Controls.Add(Me.Grip)
        Me.FooterPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterPanel.Location = New System.Drawing.Point(0, -1)
        Me.FooterPanel.Name = "_pnlfoot"
        Me.FooterPanel.Size = New System.Drawing.Size(541, 24)
        Me.FooterPanel.TabIndex = 1
        '
        'Grip
        '
        Me.Grip.Dock = System.Windows.Forms.DockStyle.Right
        Me.Grip.Image = CType(resources.GetObject("Grip.Image"), System.Drawing.Image)
        Me.Grip.Location = New System.Drawing.Point(517, 0)
        Me.Grip.Name = "Grip"
        Me.Grip.Size = New System.Drawing.Size(24, 24)
        Me.Grip.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Grip.TabIndex = 0
        Me.Grip.TabStop = False
        '
        '_rtnr
        '
        Me._rtnr.Interval = 1
        '
        'ucsizerpanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FooterPanel)
        Me.Name = "ucsizerpanel"
        Me.Size = New System.Drawing.Size(541, 23)
        Me.FooterPanel.ResumeLayout(False)
        Me.FooterPanel.PerformLayout()
        CType(Me.Grip, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FooterPanel As System.Windows.Forms.Panel
    Friend WithEvents Grip As System.Windows.Forms.PictureBox
    Friend WithEvents _rtnr As System.Windows.Forms.Timer

End Class
End Namespace

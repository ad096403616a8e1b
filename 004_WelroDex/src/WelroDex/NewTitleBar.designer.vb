Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewTitleBar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.picClose = New System.Windows.Forms.PictureBox()
        Me.picMaximize = New System.Windows.Forms.PictureBox()
        Me.picMinimize = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.nlbTitle = New WelroDex.NewLabel()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMaximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMinimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(1, 0)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(37, 37)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIcon.TabIndex = 19
        Me.picIcon.TabStop = False
        '
        'picClose
        '
        Me.picClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picClose.Location = New System.Drawing.Point(592, 4)
        Me.picClose.Name = "picClose"
        Me.picClose.Size = New System.Drawing.Size(33, 33)
        Me.picClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picClose.TabIndex = 17
        Me.picClose.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picClose, StringTable.GetMessageText(36414))
        '
        'picMaximize
        '
        Me.picMaximize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picMaximize.Location = New System.Drawing.Point(553, 4)
        Me.picMaximize.Name = "picMaximize"
        Me.picMaximize.Size = New System.Drawing.Size(33, 33)
        Me.picMaximize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picMaximize.TabIndex = 16
        Me.picMaximize.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picMaximize, "Maximize")
        '
        'picMinimize
        '
        Me.picMinimize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picMinimize.Location = New System.Drawing.Point(514, 4)
        Me.picMinimize.Name = "picMinimize"
        Me.picMinimize.Size = New System.Drawing.Size(33, 33)
        Me.picMinimize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picMinimize.TabIndex = 15
        Me.picMinimize.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picMinimize, "Minimize")
        '
        'nlbTitle
        '
        Me.nlbTitle.AutoSize = True
        Me.nlbTitle.Font = New System.Drawing.Font("Segoe UI", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nlbTitle.Location = New System.Drawing.Point(64, 27)
        Me.nlbTitle.Name = "nlbTitle"
        Me.nlbTitle.Size = New System.Drawing.Size(133, 27)
        Me.nlbTitle.TabIndex = 20
        Me.nlbTitle.Text = StringTable.GetMessageText(100628)
        '
        'NewTitleBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.picIcon)
        Me.Controls.Add(Me.picClose)
        Me.Controls.Add(Me.picMaximize)
        Me.Controls.Add(Me.picMinimize)
        Me.Controls.Add(Me.nlbTitle)
        Me.DoubleBuffered = True
        Me.Name = "NewTitleBar"
        Me.Size = New System.Drawing.Size(628, 96)
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMaximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMinimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picIcon As PictureBox
    Friend WithEvents picClose As PictureBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents picMaximize As PictureBox
    Friend WithEvents picMinimize As PictureBox
    Friend WithEvents nlbTitle As NewLabel
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVideoAssist
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVideoAssist))
        Me.pnlVideo = New System.Windows.Forms.Panel()
        Me.broMain = New System.Windows.Forms.WebBrowser()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnRestart = New System.Windows.Forms.Button()
        Me.tvwHelp = New System.Windows.Forms.TreeView()
        Me.pnlSelect = New System.Windows.Forms.Panel()
        Me.btnRemoteSupport = New System.Windows.Forms.Button()
        Me.btnUserManual = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlVideo.SuspendLayout()
        Me.pnlSelect.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlVideo
        '
        Me.pnlVideo.Controls.Add(Me.broMain)
        Me.pnlVideo.Controls.Add(Me.btnOK)
        Me.pnlVideo.Controls.Add(Me.btnRestart)
        Me.pnlVideo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlVideo.Location = New System.Drawing.Point(0, 0)
        Me.pnlVideo.Name = "pnlVideo"
        Me.pnlVideo.Size = New System.Drawing.Size(746, 549)
        Me.pnlVideo.TabIndex = 3
        Me.pnlVideo.Visible = False
        '
        'broMain
        '
        Me.broMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.broMain.IsWebBrowserContextMenuEnabled = False
        Me.broMain.Location = New System.Drawing.Point(12, 12)
        Me.broMain.MinimumSize = New System.Drawing.Size(20, 20)
        Me.broMain.Name = "broMain"
        Me.broMain.ScrollBarsEnabled = False
        Me.broMain.Size = New System.Drawing.Size(720, 484)
        Me.broMain.TabIndex = 4
        Me.broMain.WebBrowserShortcutsEnabled = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(657, 512)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnRestart
        '
        Me.btnRestart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRestart.Location = New System.Drawing.Point(576, 512)
        Me.btnRestart.Name = "btnRestart"
        Me.btnRestart.Size = New System.Drawing.Size(75, 23)
        Me.btnRestart.TabIndex = 2
        Me.btnRestart.Text = "&Restart"
        Me.btnRestart.UseVisualStyleBackColor = True
        '
        'tvwHelp
        '
        Me.tvwHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwHelp.Location = New System.Drawing.Point(56, 161)
        Me.tvwHelp.Name = "tvwHelp"
        Me.tvwHelp.Size = New System.Drawing.Size(478, 319)
        Me.tvwHelp.TabIndex = 1
        '
        'pnlSelect
        '
        Me.pnlSelect.Controls.Add(Me.btnRemoteSupport)
        Me.pnlSelect.Controls.Add(Me.btnUserManual)
        Me.pnlSelect.Controls.Add(Me.Label2)
        Me.pnlSelect.Controls.Add(Me.PictureBox1)
        Me.pnlSelect.Controls.Add(Me.btnExit)
        Me.pnlSelect.Controls.Add(Me.Label1)
        Me.pnlSelect.Controls.Add(Me.tvwHelp)
        Me.pnlSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSelect.Location = New System.Drawing.Point(0, 0)
        Me.pnlSelect.Name = "pnlSelect"
        Me.pnlSelect.Size = New System.Drawing.Size(746, 549)
        Me.pnlSelect.TabIndex = 4
        '
        'btnRemoteSupport
        '
        Me.btnRemoteSupport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoteSupport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoteSupport.Location = New System.Drawing.Point(400, 493)
        Me.btnRemoteSupport.Name = "btnRemoteSupport"
        Me.btnRemoteSupport.Size = New System.Drawing.Size(134, 44)
        Me.btnRemoteSupport.TabIndex = 7
        Me.btnRemoteSupport.Text = "Links to the Remote Support Videos"
        Me.btnRemoteSupport.UseVisualStyleBackColor = True
        '
        'btnUserManual
        '
        Me.btnUserManual.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUserManual.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUserManual.Location = New System.Drawing.Point(56, 493)
        Me.btnUserManual.Name = "btnUserManual"
        Me.btnUserManual.Size = New System.Drawing.Size(281, 44)
        Me.btnUserManual.TabIndex = 6
        Me.btnUserManual.Text = "Links to the User Manual"
        Me.btnUserManual.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(44, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(414, 75)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Video Assist"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(594, 28)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(120, 66)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(657, 512)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(75, 23)
        Me.btnExit.TabIndex = 3
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(51, 114)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(314, 31)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Please Select a Video Topic:"
        '
        'frmVideoAssist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(746, 549)
        Me.Controls.Add(Me.pnlSelect)
        Me.Controls.Add(Me.pnlVideo)
        Me.MinimumSize = New System.Drawing.Size(762, 587)
        Me.Name = "frmVideoAssist"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Video Assist"
        Me.pnlVideo.ResumeLayout(False)
        Me.pnlSelect.ResumeLayout(False)
        Me.pnlSelect.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlVideo As Panel
    Friend WithEvents btnOK As Button
    Friend WithEvents btnRestart As Button
    Friend WithEvents tvwHelp As TreeView
    Friend WithEvents pnlSelect As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents btnExit As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents broMain As WebBrowser
    Friend WithEvents btnUserManual As Button
    Friend WithEvents btnRemoteSupport As Button
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookAlerts
    Inherits frmAlerts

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookAlerts))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar
        Me.nbtDone = New WelroDex.NewButton
        Me.nlvAlerts = New WelroDex.NewListView
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(100, 100)
        Me.btnPrint.Size = New System.Drawing.Size(10, 10)
        Me.btnPrint.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(100, 100)
        Me.btnClose.Size = New System.Drawing.Size(10, 10)
        Me.btnClose.Visible = False
        '
        'lvwAlerts
        '
        Me.lvwAlerts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwAlerts.Location = New System.Drawing.Point(100, 100)
        Me.lvwAlerts.Size = New System.Drawing.Size(10, 10)
        Me.lvwAlerts.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1018, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Alert Review"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(886, 675)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nlvAlerts
        '
        Me.nlvAlerts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvAlerts.BackColor = System.Drawing.Color.White
        Me.nlvAlerts.BackgroundImage = CType(resources.GetObject("nlvAlerts.BackgroundImage"), System.Drawing.Image)
        Me.nlvAlerts.BackgroundImageTiled = True
        Me.nlvAlerts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvAlerts.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvAlerts.HideHeaders = False
        Me.nlvAlerts.HideSelection = False
        Me.nlvAlerts.Location = New System.Drawing.Point(21, 105)
        Me.nlvAlerts.MultiSelect = False
        Me.nlvAlerts.Name = "nlvAlerts"
        Me.nlvAlerts.Size = New System.Drawing.Size(980, 550)
        Me.nlvAlerts.TabIndex = 79
        Me.nlvAlerts.UseCompatibleStateImageBehavior = False
        '
        'frmNewLookAlerts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1024, 728)
        Me.Controls.Add(Me.nlvAlerts)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(1024, 728)
        Me.Name = "frmNewLookAlerts"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = "frmNewLookAlerts"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nlvAlerts, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.lvwAlerts, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nlvAlerts As WelroDex.NewListView
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookCheckAccruals
    Inherits frmCheckAccruals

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookCheckAccruals))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nlvAccrial = New WelroDex.NewListView()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.nbtPrint = New WelroDex.NewButton()
        Me.SuspendLayout()
        '
        'lvwAccruals
        '
        Me.lvwAccruals.Location = New System.Drawing.Point(100, 100)
        Me.lvwAccruals.Size = New System.Drawing.Size(0, 0)
        Me.lvwAccruals.Visible = False
        '
        'btnPrintAccruals
        '
        Me.btnPrintAccruals.Location = New System.Drawing.Point(100, 100)
        Me.btnPrintAccruals.Size = New System.Drawing.Size(0, 0)
        Me.btnPrintAccruals.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(100, 100)
        Me.btnClose.Size = New System.Drawing.Size(0, 0)
        Me.btnClose.Visible = False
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(670, 71)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "BridaTo Cloud Roster"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(538, 440)
        Me.nbtDone.Name = "NewButton1"
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nlvAccrial
        '
        Me.nlvAccrial.AutoSizeColumns = True
        Me.nlvAccrial.BackColor = System.Drawing.Color.White
        Me.nlvAccrial.BackgroundImage = CType(resources.GetObject("nlvAccrial.BackgroundImage"), System.Drawing.Image)
        Me.nlvAccrial.BackgroundImageTiled = True
        Me.nlvAccrial.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvAccrial.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.nlvAccrial.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvAccrial.FontPaddingPoints = 8.0!
        Me.nlvAccrial.ForceLeftAlign = False
        Me.nlvAccrial.HideHeaders = False
        Me.nlvAccrial.HideSelection = False
        Me.nlvAccrial.Location = New System.Drawing.Point(23, 80)
        Me.nlvAccrial.MultiSelect = False
        Me.nlvAccrial.Name = "NewListView1"
        Me.nlvAccrial.Size = New System.Drawing.Size(630, 354)
        Me.nlvAccrial.TabIndex = 79
        Me.nlvAccrial.UseCompatibleStateImageBehavior = False
        Me.nlvAccrial.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvAccrial.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = ""
        Me.ColumnHeader4.Width = 210
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = ""
        Me.ColumnHeader5.Width = 210
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = ""
        Me.ColumnHeader6.Width = 210
        '
        'nbtPrint
        '
        Me.nbtPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtPrint.FlatAppearance.BorderSize = 0
        Me.nbtPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPrint.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPrint.Highlight = False
        Me.nbtPrint.InvertBorder = True
        Me.nbtPrint.Location = New System.Drawing.Point(417, 440)
        Me.nbtPrint.Name = "NewButton2"
        Me.nbtPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPrint.Size = New System.Drawing.Size(115, 33)
        Me.nbtPrint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nbtPrint.TabIndex = 80
        Me.nbtPrint.Text = "Print"
        Me.nbtPrint.UseVisualStyleBackColor = False
        Me.nbtPrint.VeryRound = False
        '
        'frmNewLookCheckAccruals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(676, 493)
        Me.Controls.Add(Me.nbtPrint)
        Me.Controls.Add(Me.nlvAccrial)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(200, 100)
        Me.Name = "frmNewLookCheckAccruals"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmNewLookCheckAccruals"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.lvwAccruals, 0)
        Me.Controls.SetChildIndex(Me.btnPrintAccruals, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.nlvAccrial, 0)
        Me.Controls.SetChildIndex(Me.nbtPrint, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nlvAccrial As WelroDex.NewListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents nbtPrint As WelroDex.NewButton
End Class
End Namespace

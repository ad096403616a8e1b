Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookEditTravelLogBook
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookEditTravelLogBook))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.nbtClose = New WelroDex.NewButton()
        Me.nbtSave = New WelroDex.NewButton()
        Me.pnlGrid = New System.Windows.Forms.Panel()
        Me.grdLogBook = New WelroDex.NewFlexGrid()
        Me.pnlButtons.SuspendLayout()
        Me.pnlGrid.SuspendLayout()
        CType(Me.grdLogBook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 96)
        Me.NewTitleBar1.TabIndex = 0
        Me.NewTitleBar1.Text = "Staff Logbook main screen"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.nbtClose)
        Me.pnlButtons.Controls.Add(Me.nbtSave)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(3, 395)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(794, 52)
        Me.pnlButtons.TabIndex = 1
        '
        'nbtClose
        '
        Me.nbtClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtClose.FlatAppearance.BorderSize = 0
        Me.nbtClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtClose.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtClose.Highlight = False
        Me.nbtClose.InvertBorder = True
        Me.nbtClose.Location = New System.Drawing.Point(514, 10)
        Me.nbtClose.Name = "nbtClose"
        Me.nbtClose.OverrideButtonColours = False
        Me.nbtClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtClose.Size = New System.Drawing.Size(115, 33)
        Me.nbtClose.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtClose.TabIndex = 273
        Me.nbtClose.Text = "Close"
        Me.nbtClose.UseVisualStyleBackColor = False
        Me.nbtClose.VeryRound = False
        '
        'nbtSave
        '
        Me.nbtSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtSave.FlatAppearance.BorderSize = 0
        Me.nbtSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtSave.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtSave.Highlight = False
        Me.nbtSave.InvertBorder = True
        Me.nbtSave.Location = New System.Drawing.Point(658, 10)
        Me.nbtSave.Name = "nbtSave"
        Me.nbtSave.OverrideButtonColours = False
        Me.nbtSave.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtSave.Size = New System.Drawing.Size(115, 33)
        Me.nbtSave.Style = WelroDex.NewButton.NewButtonStyle.[SAVE]
        Me.nbtSave.TabIndex = 272
        Me.nbtSave.Text = "Save"
        Me.nbtSave.UseVisualStyleBackColor = False
        Me.nbtSave.VeryRound = False
        '
        'pnlGrid
        '
        Me.pnlGrid.Controls.Add(Me.grdLogBook)
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGrid.Location = New System.Drawing.Point(3, 99)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(794, 296)
        Me.pnlGrid.TabIndex = 2
        '
        'grdLogBook
        '
        Me.grdLogBook.BackColor = System.Drawing.Color.White
        Me.grdLogBook.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdLogBook.ColumnInfo = ""
        Me.grdLogBook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdLogBook.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdLogBook.Location = New System.Drawing.Point(0, 0)
        Me.grdLogBook.Name = "grdLogBook"
        Me.grdLogBook.Rows.DefaultSize = 22
        Me.grdLogBook.Rows.MinSize = 35
        Me.grdLogBook.Size = New System.Drawing.Size(794, 296)
        Me.grdLogBook.StyleInfo = resources.GetString("grdLogBook.StyleInfo")
        Me.grdLogBook.TabIndex = 0
        Me.grdLogBook.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdLogBook.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'frmNewLookEditTravelLogBook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.pnlGrid)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1366, 728)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookEditTravelLogBook"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = "frmNewLookEditTravelLogBook"
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlGrid.ResumeLayout(False)
        CType(Me.grdLogBook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlGrid As System.Windows.Forms.Panel
    Friend WithEvents grdLogBook As WelroDex.NewFlexGrid
    Friend WithEvents nbtClose As WelroDex.NewButton
    Friend WithEvents nbtSave As WelroDex.NewButton
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookBatchMobileClockin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookBatchMobileClockin))
        Me.pnlFilters = New System.Windows.Forms.Panel()
        Me.nlcmbProcess = New WelroDex.NewCombo()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nlchktoggle = New WelroDex.NewCheckBox()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.nlbtnEnable = New WelroDex.NewButton()
        Me.nlbtndisable = New WelroDex.NewButton()
        Me.nlbtnCancel = New WelroDex.NewButton()
        Me.nlfgrdStaff = New WelroDex.NewFlexGrid()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.pnlgrid = New System.Windows.Forms.Panel()
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlFilters.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        CType(Me.nlfgrdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlgrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFilters
        '
        Me.pnlFilters.Controls.Add(Me.nlcmbProcess)
        Me.pnlFilters.Controls.Add(Me.NewLabel1)
        Me.pnlFilters.Controls.Add(Me.nlchktoggle)
        Me.pnlFilters.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFilters.Location = New System.Drawing.Point(3, 121)
        Me.pnlFilters.Name = "pnlFilters"
        Me.pnlFilters.Size = New System.Drawing.Size(1058, 122)
        Me.pnlFilters.TabIndex = 1
        '
        'nlcmbProcess
        '
        Me.nlcmbProcess.CheckBoxes = False
        Me.nlcmbProcess.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcmbProcess.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcmbProcess.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcmbProcess.ForceRounded = False
        Me.nlcmbProcess.FormattingEnabled = True
        Me.nlcmbProcess.Highlight = False
        Me.nlcmbProcess.InvertBorder = False
        Me.nlcmbProcess.Items.AddRange(New Object() {"All Emails", "No Emails"})
        Me.nlcmbProcess.Location = New System.Drawing.Point(210, 9)
        Me.nlcmbProcess.Name = "nlcmbProcess"
        Me.nlcmbProcess.Size = New System.Drawing.Size(282, 37)
        Me.nlcmbProcess.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcmbProcess.TabIndex = 4
        Me.nlcmbProcess.TextDisplayPrefix = ""
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(19, 17)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(185, 24)
        Me.NewLabel1.TabIndex = 3
        Me.NewLabel1.Text = "Mobile Staff Setups"
        '
        'nlchktoggle
        '
        Me.nlchktoggle.AutoSize = True
        Me.nlchktoggle.BackColor = System.Drawing.Color.Transparent
        Me.nlchktoggle.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchktoggle.ForeColor = System.Drawing.Color.Transparent
        Me.nlchktoggle.Highlight = False
        Me.nlchktoggle.Location = New System.Drawing.Point(10, 78)
        Me.nlchktoggle.Name = "nlchktoggle"
        Me.nlchktoggle.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchktoggle.Size = New System.Drawing.Size(213, 38)
        Me.nlchktoggle.TabIndex = 2
        Me.nlchktoggle.Text = "Show Disabled Mobile Staff"
        Me.nlchktoggle.UseVisualStyleBackColor = False
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.nlbtnEnable)
        Me.pnlButtons.Controls.Add(Me.nlbtndisable)
        Me.pnlButtons.Controls.Add(Me.nlbtnCancel)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(3, 683)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(1058, 82)
        Me.pnlButtons.TabIndex = 2
        '
        'nlbtnEnable
        '
        Me.nlbtnEnable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbtnEnable.AutoSize = True
        Me.nlbtnEnable.FlatAppearance.BorderSize = 0
        Me.nlbtnEnable.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnEnable.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnEnable.Highlight = False
        Me.nlbtnEnable.InvertBorder = False
        Me.nlbtnEnable.Location = New System.Drawing.Point(3, 28)
        Me.nlbtnEnable.Name = "nlbtnEnable"
        Me.nlbtnEnable.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnEnable.Size = New System.Drawing.Size(243, 34)
        Me.nlbtnEnable.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nlbtnEnable.TabIndex = 3
        Me.nlbtnEnable.Text = "Enable Webtimer App"
        Me.nlbtnEnable.UseVisualStyleBackColor = False
        Me.nlbtnEnable.VeryRound = False
        '
        'nlbtndisable
        '
        Me.nlbtndisable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbtndisable.FlatAppearance.BorderSize = 0
        Me.nlbtndisable.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtndisable.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtndisable.Highlight = False
        Me.nlbtndisable.InvertBorder = False
        Me.nlbtndisable.Location = New System.Drawing.Point(286, 29)
        Me.nlbtndisable.Name = "nlbtndisable"
        Me.nlbtndisable.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtndisable.Size = New System.Drawing.Size(302, 33)
        Me.nlbtndisable.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nlbtndisable.TabIndex = 2
        Me.nlbtndisable.Text = "Disable Webtimer App"
        Me.nlbtndisable.UseVisualStyleBackColor = False
        Me.nlbtndisable.VeryRound = False
        '
        'nlbtnCancel
        '
        Me.nlbtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnCancel.FlatAppearance.BorderSize = 0
        Me.nlbtnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnCancel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnCancel.Highlight = True
        Me.nlbtnCancel.InvertBorder = False
        Me.nlbtnCancel.Location = New System.Drawing.Point(903, 29)
        Me.nlbtnCancel.Name = "nlbtnCancel"
        Me.nlbtnCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnCancel.Size = New System.Drawing.Size(135, 33)
        Me.nlbtnCancel.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnCancel.TabIndex = 1
        Me.nlbtnCancel.Text = "Cancel"
        Me.nlbtnCancel.UseVisualStyleBackColor = False
        Me.nlbtnCancel.VeryRound = False
        '
        'nlfgrdStaff
        '
        Me.nlfgrdStaff.BackColor = System.Drawing.Color.White
        Me.nlfgrdStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.nlfgrdStaff.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.nlfgrdStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlfgrdStaff.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlfgrdStaff.Location = New System.Drawing.Point(10, 0)
        Me.nlfgrdStaff.Name = "nlfgrdStaff"
        Me.nlfgrdStaff.Rows.DefaultSize = 25
        Me.nlfgrdStaff.Rows.MinSize = 35
        Me.nlfgrdStaff.Size = New System.Drawing.Size(1048, 440)
        Me.nlfgrdStaff.StyleInfo = resources.GetString("nlfgrdStaff.StyleInfo")
        Me.nlfgrdStaff.TabIndex = 3
        Me.nlfgrdStaff.Tree.LineColor = System.Drawing.Color.Empty
        Me.nlfgrdStaff.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.Empty
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1058, 118)
        Me.NewTitleBar1.TabIndex = 0
        Me.NewTitleBar1.Text = "Mobile Clockin"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'pnlgrid
        '
        Me.pnlgrid.Controls.Add(Me.nlfgrdStaff)
        Me.pnlgrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlgrid.Location = New System.Drawing.Point(3, 243)
        Me.pnlgrid.Name = "pnlgrid"
        Me.pnlgrid.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.pnlgrid.Size = New System.Drawing.Size(1058, 440)
        Me.pnlgrid.TabIndex = 4
        '
        'frmNewLookBatchMobileClockin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1064, 768)
        Me.Controls.Add(Me.pnlgrid)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlFilters)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2400, 1300)
        Me.MinimumSize = New System.Drawing.Size(1024, 768)
        Me.Name = "frmNewLookBatchMobileClockin"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Batch Mobile Clockin"
        Me.pnlFilters.ResumeLayout(False)
        Me.pnlFilters.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        CType(Me.nlfgrdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlgrid.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents pnlFilters As Panel
    Friend WithEvents pnlButtons As Panel
    Friend WithEvents nlbtnCancel As NewButton
    Friend WithEvents nlfgrdStaff As NewFlexGrid
    Friend WithEvents nlbtnEnable As NewButton
    Friend WithEvents nlbtndisable As NewButton
    Friend WithEvents nlchktoggle As NewCheckBox
    Friend WithEvents pnlgrid As Panel
    Friend WithEvents nlcmbProcess As NewCombo
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents tt As ToolTip
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookStaffSearch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookStaffSearch))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.pnlbut = New System.Windows.Forms.Panel()
        Me.btnClose = New WelroDex.NewButton()
        Me.pnlgrd = New System.Windows.Forms.Panel()
        Me.grdStaff = New WelroDex.NewFlexGrid()
        Me.pnltop = New System.Windows.Forms.Panel()
        Me.nlchkSoundex = New WelroDex.NewCheckBox()
        Me.nlchkSurname = New WelroDex.NewCheckBox()
        Me.nlchkFirstname = New WelroDex.NewCheckBox()
        Me.txtname = New WelroDex.NewTextBox()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nbtSearch = New WelroDex.NewButton()
        Me.chkTerminated = New WelroDex.NewCheckBox()
        Me.chkDisplayName = New WelroDex.NewCheckBox()
        Me.pnlbut.SuspendLayout()
        Me.pnlgrd.SuspendLayout()
        Me.pnltop.SuspendLayout()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(917, 96)
        Me.NewTitleBar1.TabIndex = 63
        Me.NewTitleBar1.Text = "Search"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'pnlbut
        '
        Me.pnlbut.Controls.Add(Me.btnClose)
        Me.pnlbut.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlbut.Location = New System.Drawing.Point(3, 551)
        Me.pnlbut.Name = "pnlbut"
        Me.pnlbut.Size = New System.Drawing.Size(917, 42)
        Me.pnlbut.TabIndex = 64
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Highlight = False
        Me.btnClose.InvertBorder = False
        Me.btnClose.Location = New System.Drawing.Point(799, 6)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.OverrideButtonColours = False
        Me.btnClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnClose.Size = New System.Drawing.Size(115, 33)
        Me.btnClose.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "&Cancel"
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.VeryRound = False
        '
        'pnlgrd
        '
        Me.pnlgrd.Controls.Add(Me.grdStaff)
        Me.pnlgrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlgrd.Location = New System.Drawing.Point(3, 235)
        Me.pnlgrd.Name = "pnlgrd"
        Me.pnlgrd.Size = New System.Drawing.Size(917, 316)
        Me.pnlgrd.TabIndex = 65
        '
        'grdStaff
        '
        Me.grdStaff.AllowFiltering = True
        Me.grdStaff.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
        Me.grdStaff.BackColor = System.Drawing.Color.White
        Me.grdStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdStaff.ColumnInfo = "2,1,0,0,0,105,Columns:"
        Me.grdStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdStaff.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdStaff.Location = New System.Drawing.Point(0, 0)
        Me.grdStaff.Name = "grdStaff"
        Me.grdStaff.Rows.DefaultSize = 22
        Me.grdStaff.Rows.MinSize = 35
        Me.grdStaff.Size = New System.Drawing.Size(917, 316)
        Me.grdStaff.StyleInfo = resources.GetString("grdStaff.StyleInfo")
        Me.grdStaff.TabIndex = 0
        Me.grdStaff.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdStaff.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'pnltop
        '
        Me.pnltop.Controls.Add(Me.chkDisplayName)
        Me.pnltop.Controls.Add(Me.chkTerminated)
        Me.pnltop.Controls.Add(Me.nbtSearch)
        Me.pnltop.Controls.Add(Me.nlchkSoundex)
        Me.pnltop.Controls.Add(Me.nlchkSurname)
        Me.pnltop.Controls.Add(Me.nlchkFirstname)
        Me.pnltop.Controls.Add(Me.txtname)
        Me.pnltop.Controls.Add(Me.NewLabel1)
        Me.pnltop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnltop.Location = New System.Drawing.Point(3, 99)
        Me.pnltop.Name = "pnltop"
        Me.pnltop.Size = New System.Drawing.Size(917, 136)
        Me.pnltop.TabIndex = 66
        '
        'nlchkSoundex
        '
        Me.nlchkSoundex.AutoSize = True
        Me.nlchkSoundex.BackColor = System.Drawing.Color.Transparent
        Me.nlchkSoundex.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkSoundex.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkSoundex.Highlight = False
        Me.nlchkSoundex.Location = New System.Drawing.Point(432, 22)
        Me.nlchkSoundex.Name = "nlchkSoundex"
        Me.nlchkSoundex.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkSoundex.Size = New System.Drawing.Size(200, 33)
        Me.nlchkSoundex.TabIndex = 4
        Me.nlchkSoundex.Text = "Sounds like"
        Me.nlchkSoundex.UseVisualStyleBackColor = False
        '
        'nlchkSurname
        '
        Me.nlchkSurname.AutoSize = True
        Me.nlchkSurname.BackColor = System.Drawing.Color.Transparent
        Me.nlchkSurname.Checked = True
        Me.nlchkSurname.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkSurname.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkSurname.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkSurname.Highlight = False
        Me.nlchkSurname.Location = New System.Drawing.Point(236, 23)
        Me.nlchkSurname.Name = "nlchkSurname"
        Me.nlchkSurname.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkSurname.Size = New System.Drawing.Size(155, 33)
        Me.nlchkSurname.TabIndex = 3
        Me.nlchkSurname.Text = "Search by surname"
        Me.nlchkSurname.UseVisualStyleBackColor = False
        '
        'nlchkFirstname
        '
        Me.nlchkFirstname.AutoSize = True
        Me.nlchkFirstname.BackColor = System.Drawing.Color.Transparent
        Me.nlchkFirstname.Checked = True
        Me.nlchkFirstname.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkFirstname.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkFirstname.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkFirstname.Highlight = False
        Me.nlchkFirstname.Location = New System.Drawing.Point(236, 62)
        Me.nlchkFirstname.Name = "nlchkFirstname"
        Me.nlchkFirstname.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkFirstname.Size = New System.Drawing.Size(168, 33)
        Me.nlchkFirstname.TabIndex = 2
        Me.nlchkFirstname.Text = "Search by first name"
        Me.nlchkFirstname.UseVisualStyleBackColor = False
        '
        'txtname
        '
        Me.txtname.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtname.EditMaskActual = Nothing
        Me.txtname.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.txtname.HintText = ""
        Me.txtname.Location = New System.Drawing.Point(7, 28)
        Me.txtname.Multiline = True
        Me.txtname.MultilineNewLook = False
        Me.txtname.Name = "txtname"
        Me.txtname.ReadOnly = True
        Me.txtname.ReadOnlyNewLook = False
        Me.txtname.Size = New System.Drawing.Size(158, 33)
        Me.txtname.TabIndex = 1
        Me.txtname.TabStop = False
        Me.txtname.UsePasswordChar = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(4, 7)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(218, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = "Search for"
        '
        'nbtSearch
        '
        Me.nbtSearch.FlatAppearance.BorderSize = 0
        Me.nbtSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtSearch.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtSearch.Highlight = True
        Me.nbtSearch.InvertBorder = True
        Me.nbtSearch.Location = New System.Drawing.Point(737, 28)
        Me.nbtSearch.Name = "nbtSearch"
        Me.nbtSearch.OverrideButtonColours = False
        Me.nbtSearch.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtSearch.Size = New System.Drawing.Size(115, 33)
        Me.nbtSearch.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtSearch.TabIndex = 29
        Me.nbtSearch.Text = "Search"
        Me.nbtSearch.UseVisualStyleBackColor = False
        Me.nbtSearch.VeryRound = False
        '
        'chkTerminated
        '
        Me.chkTerminated.AutoSize = True
        Me.chkTerminated.BackColor = System.Drawing.Color.Transparent
        Me.chkTerminated.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkTerminated.ForeColor = System.Drawing.Color.Transparent
        Me.chkTerminated.Highlight = False
        Me.chkTerminated.Location = New System.Drawing.Point(432, 61)
        Me.chkTerminated.Name = "chkTerminated"
        Me.chkTerminated.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkTerminated.Size = New System.Drawing.Size(218, 33)
        Me.chkTerminated.TabIndex = 30
        Me.chkTerminated.Text = "Show terminated staff"
        Me.chkTerminated.UseVisualStyleBackColor = False
        '
        'chkDisplayName
        '
        Me.chkDisplayName.AutoSize = True
        Me.chkDisplayName.BackColor = System.Drawing.Color.Transparent
        Me.chkDisplayName.Checked = True
        Me.chkDisplayName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDisplayName.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkDisplayName.ForeColor = System.Drawing.Color.Transparent
        Me.chkDisplayName.Highlight = False
        Me.chkDisplayName.Location = New System.Drawing.Point(236, 97)
        Me.chkDisplayName.Name = "chkDisplayName"
        Me.chkDisplayName.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkDisplayName.Size = New System.Drawing.Size(189, 33)
        Me.chkDisplayName.TabIndex = 31
        Me.chkDisplayName.Text = "Display Name"
        Me.chkDisplayName.UseVisualStyleBackColor = False
        '
        'frmNewLookStaffSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(923, 596)
        Me.Controls.Add(Me.pnlgrd)
        Me.Controls.Add(Me.pnltop)
        Me.Controls.Add(Me.pnlbut)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookStaffSearch"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Search"
        Me.pnlbut.ResumeLayout(False)
        Me.pnlgrd.ResumeLayout(False)
        Me.pnltop.ResumeLayout(False)
        Me.pnltop.PerformLayout()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents pnlbut As System.Windows.Forms.Panel
    Friend WithEvents btnClose As WelroDex.NewButton
    Friend WithEvents pnlgrd As System.Windows.Forms.Panel
    Friend WithEvents grdStaff As WelroDex.NewFlexGrid
    Friend WithEvents pnltop As System.Windows.Forms.Panel
    Friend WithEvents nlchkSoundex As WelroDex.NewCheckBox
    Friend WithEvents nlchkSurname As WelroDex.NewCheckBox
    Friend WithEvents nlchkFirstname As WelroDex.NewCheckBox
    Friend WithEvents txtname As WelroDex.NewTextBox
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nbtSearch As WelroDex.NewButton
    Friend WithEvents chkTerminated As WelroDex.NewCheckBox
    Friend WithEvents chkDisplayName As WelroDex.NewCheckBox
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookDeptRoleLinking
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookDeptRoleLinking))
        Me.ScMain = New System.Windows.Forms.SplitContainer
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.lvDepts = New WelroDex.NewListView
        Me.NewLabel1 = New WelroDex.NewLabel
        Me.grdRoles = New WelroDex.NewFlexGrid
        Me.NewLabel2 = New WelroDex.NewLabel
        Me.nlForceLinkingAtClockon = New WelroDex.NewCheckBox
        Me.btnReset = New WelroDex.NewButton
        Me.nbtDone = New WelroDex.NewButton
        Me.nbtCancel = New WelroDex.NewButton
        Me.NewTitleBar1 = New WelroDex.NewTitleBar
        CType(Me.ScMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ScMain.Panel1.SuspendLayout()
        Me.ScMain.Panel2.SuspendLayout()
        Me.ScMain.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        CType(Me.grdRoles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ScMain
        '
        Me.ScMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScMain.Location = New System.Drawing.Point(3, 99)
        Me.ScMain.Name = "ScMain"
        '
        'ScMain.Panel1
        '
        Me.ScMain.Panel1.Controls.Add(Me.lvDepts)
        Me.ScMain.Panel1.Controls.Add(Me.Panel1)
        '
        'ScMain.Panel2
        '
        Me.ScMain.Panel2.Controls.Add(Me.grdRoles)
        Me.ScMain.Panel2.Controls.Add(Me.Panel2)
        Me.ScMain.Size = New System.Drawing.Size(794, 282)
        Me.ScMain.SplitterDistance = 264
        Me.ScMain.TabIndex = 67
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.NewLabel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(264, 40)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.NewLabel2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(526, 40)
        Me.Panel2.TabIndex = 1
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.nlForceLinkingAtClockon)
        Me.pnlButtons.Controls.Add(Me.btnReset)
        Me.pnlButtons.Controls.Add(Me.nbtDone)
        Me.pnlButtons.Controls.Add(Me.nbtCancel)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(3, 381)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(794, 66)
        Me.pnlButtons.TabIndex = 68
        '
        'lvDepts
        '
        Me.lvDepts.AutoSizeColumns = True
        Me.lvDepts.BackColor = System.Drawing.Color.White
        Me.lvDepts.BackgroundImage = CType(resources.GetObject("lvDepts.BackgroundImage"), System.Drawing.Image)
        Me.lvDepts.BackgroundImageTiled = True
        Me.lvDepts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvDepts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvDepts.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lvDepts.FontPaddingPoints = 8.0!
        Me.lvDepts.ForceLeftAlign = False
        Me.lvDepts.HideHeaders = False
        Me.lvDepts.HideSelection = False
        Me.lvDepts.Location = New System.Drawing.Point(0, 40)
        Me.lvDepts.MultiSelect = False
        Me.lvDepts.Name = "lvDepts"
        Me.lvDepts.Size = New System.Drawing.Size(264, 242)
        Me.lvDepts.TabIndex = 1
        Me.lvDepts.UseCompatibleStateImageBehavior = False
        Me.lvDepts.UseLast2CharsOfSubItemAsImageIndex = False
        Me.lvDepts.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(5, 10)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(248, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = "Department"
        '
        'grdRoles
        '
        Me.grdRoles.BackColor = System.Drawing.Color.White
        Me.grdRoles.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdRoles.ColumnInfo = "9,1,0,0,0,105,Columns:"
        Me.grdRoles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdRoles.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdRoles.Location = New System.Drawing.Point(0, 40)
        Me.grdRoles.Name = "grdRoles"
        Me.grdRoles.Rows.DefaultSize = 22
        Me.grdRoles.Rows.MinSize = 35
        Me.grdRoles.Size = New System.Drawing.Size(526, 242)
        Me.grdRoles.StyleInfo = resources.GetString("grdRoles.StyleInfo")
        Me.grdRoles.TabIndex = 2
        Me.grdRoles.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdRoles.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(5, 10)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(258, 18)
        Me.NewLabel2.TabIndex = 0
        Me.NewLabel2.Text = "Available Roles"
        '
        'nlForceLinkingAtClockon
        '
        Me.nlForceLinkingAtClockon.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlForceLinkingAtClockon.AutoSize = True
        Me.nlForceLinkingAtClockon.BackColor = System.Drawing.Color.Transparent
        Me.nlForceLinkingAtClockon.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlForceLinkingAtClockon.ForeColor = System.Drawing.Color.Transparent
        Me.nlForceLinkingAtClockon.Highlight = False
        Me.nlForceLinkingAtClockon.Location = New System.Drawing.Point(189, 18)
        Me.nlForceLinkingAtClockon.Name = "nlForceLinkingAtClockon"
        Me.nlForceLinkingAtClockon.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlForceLinkingAtClockon.Size = New System.Drawing.Size(235, 33)
        Me.nlForceLinkingAtClockon.TabIndex = 170
        Me.nlForceLinkingAtClockon.Text = ""
        Me.nlForceLinkingAtClockon.UseVisualStyleBackColor = False
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReset.FlatAppearance.BorderSize = 0
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReset.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnReset.Highlight = False
        Me.btnReset.InvertBorder = True
        Me.btnReset.Location = New System.Drawing.Point(8, 18)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.OverrideButtonColours = False
        Me.btnReset.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnReset.Size = New System.Drawing.Size(115, 33)
        Me.btnReset.Style = WelroDex.NewButton.NewButtonStyle.UNDO
        Me.btnReset.TabIndex = 169
        Me.btnReset.Text = "Reset"
        Me.btnReset.UseVisualStyleBackColor = False
        Me.btnReset.VeryRound = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(666, 18)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 168
        Me.nbtDone.Text = ""
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(536, 18)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 167
        Me.nbtCancel.Text = ""
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 96)
        Me.NewTitleBar1.TabIndex = 66
        Me.NewTitleBar1.Text = "Department Role Linking"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'frmNewLookDeptRoleLinking
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.ScMain)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookDeptRoleLinking"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmNewLookDeptRoleLinking"
        Me.ScMain.Panel1.ResumeLayout(False)
        Me.ScMain.Panel2.ResumeLayout(False)
        CType(Me.ScMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ScMain.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        CType(Me.grdRoles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents ScMain As System.Windows.Forms.SplitContainer
    Friend WithEvents lvDepts As WelroDex.NewListView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents grdRoles As WelroDex.NewFlexGrid
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents btnReset As WelroDex.NewButton
    Friend WithEvents nlForceLinkingAtClockon As WelroDex.NewCheckBox
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookClockRoleSelect
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookClockRoleSelect))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnNoLunch = New WelroDex.NewButton()
        Me.sclists = New System.Windows.Forms.SplitContainer()
        Me.nlLVDEpartments = New WelroDex.NewListView()
        Me.nlLvRoles = New WelroDex.NewListView()
        Me.NewButton1 = New WelroDex.NewButton()
        Me.nlBtnShrink = New WelroDex.NewButton()
        Me.nlbutCancel = New WelroDex.NewButton()
        Me.nlbutOk = New WelroDex.NewButton()
        Me.nlLabel2 = New WelroDex.NewLabel()
        Me.nlLabel1 = New WelroDex.NewLabel()
        Me.NewTitleBar2 = New NewTitleBar()
        Me.Panel1.SuspendLayout()
        CType(Me.sclists, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sclists.Panel1.SuspendLayout()
        Me.sclists.Panel2.SuspendLayout()
        Me.sclists.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.btnNoLunch)
        Me.Panel1.Controls.Add(Me.sclists)
        Me.Panel1.Controls.Add(Me.NewButton1)
        Me.Panel1.Controls.Add(Me.nlBtnShrink)
        Me.Panel1.Controls.Add(Me.nlbutCancel)
        Me.Panel1.Controls.Add(Me.nlbutOk)
        Me.Panel1.Controls.Add(Me.nlLabel2)
        Me.Panel1.Controls.Add(Me.nlLabel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 99)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(592, 562)
        Me.Panel1.TabIndex = 5
        '
        'btnNoLunch
        '
        Me.btnNoLunch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNoLunch.FlatAppearance.BorderSize = 0
        Me.btnNoLunch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNoLunch.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnNoLunch.Highlight = True
        Me.btnNoLunch.InvertBorder = False
        Me.btnNoLunch.Location = New System.Drawing.Point(392, 35)
        Me.btnNoLunch.Name = "btnNoLunch"
        Me.btnNoLunch.OverrideButtonColours = False
        Me.btnNoLunch.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnNoLunch.Size = New System.Drawing.Size(166, 33)
        Me.btnNoLunch.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.btnNoLunch.TabIndex = 9
        Me.btnNoLunch.Text = "No lunch"
        Me.btnNoLunch.UseVisualStyleBackColor = False
        Me.btnNoLunch.VeryRound = False
        '
        'sclists
        '
        Me.sclists.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sclists.Location = New System.Drawing.Point(27, 72)
        Me.sclists.Name = "sclists"
        '
        'sclists.Panel1
        '
        Me.sclists.Panel1.Controls.Add(Me.nlLVDEpartments)
        '
        'sclists.Panel2
        '
        Me.sclists.Panel2.Controls.Add(Me.nlLvRoles)
        Me.sclists.Size = New System.Drawing.Size(531, 396)
        Me.sclists.SplitterDistance = 249
        Me.sclists.TabIndex = 8
        '
        'nlLVDEpartments
        '
        Me.nlLVDEpartments.AutoSizeColumns = True
        Me.nlLVDEpartments.BackColor = System.Drawing.Color.White
        Me.nlLVDEpartments.BackgroundImage = CType(resources.GetObject("nlLVDEpartments.BackgroundImage"), System.Drawing.Image)
        Me.nlLVDEpartments.BackgroundImageTiled = True
        Me.nlLVDEpartments.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlLVDEpartments.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlLVDEpartments.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlLVDEpartments.FontPaddingPoints = 8.0!
        Me.nlLVDEpartments.ForceLeftAlign = False
        Me.nlLVDEpartments.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlLVDEpartments.HideHeaders = True
        Me.nlLVDEpartments.HideSelection = False
        Me.nlLVDEpartments.Location = New System.Drawing.Point(0, 0)
        Me.nlLVDEpartments.MultiSelect = False
        Me.nlLVDEpartments.Name = "nlLVDEpartments"
        Me.nlLVDEpartments.Size = New System.Drawing.Size(249, 396)
        Me.nlLVDEpartments.TabIndex = 2
        Me.nlLVDEpartments.UseCompatibleStateImageBehavior = False
        Me.nlLVDEpartments.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlLVDEpartments.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nlLvRoles
        '
        Me.nlLvRoles.AutoSizeColumns = True
        Me.nlLvRoles.BackColor = System.Drawing.Color.White
        Me.nlLvRoles.BackgroundImage = CType(resources.GetObject("nlLvRoles.BackgroundImage"), System.Drawing.Image)
        Me.nlLvRoles.BackgroundImageTiled = True
        Me.nlLvRoles.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlLvRoles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlLvRoles.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlLvRoles.FontPaddingPoints = 8.0!
        Me.nlLvRoles.ForceLeftAlign = False
        Me.nlLvRoles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlLvRoles.HideHeaders = True
        Me.nlLvRoles.HideSelection = False
        Me.nlLvRoles.Location = New System.Drawing.Point(0, 0)
        Me.nlLvRoles.MultiSelect = False
        Me.nlLvRoles.Name = "nlLvRoles"
        Me.nlLvRoles.Size = New System.Drawing.Size(278, 396)
        Me.nlLvRoles.TabIndex = 7
        Me.nlLvRoles.UseCompatibleStateImageBehavior = False
        Me.nlLvRoles.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlLvRoles.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'NewButton1
        '
        Me.NewButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NewButton1.FlatAppearance.BorderSize = 0
        Me.NewButton1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.NewButton1.Font = New System.Drawing.Font("Segoe UI", 20.0!, System.Drawing.FontStyle.Bold)
        Me.NewButton1.Highlight = False
        Me.NewButton1.InvertBorder = False
        Me.NewButton1.Location = New System.Drawing.Point(119, 504)
        Me.NewButton1.Name = "NewButton1"
        Me.NewButton1.OverrideButtonColours = False
        Me.NewButton1.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.NewButton1.Size = New System.Drawing.Size(53, 33)
        Me.NewButton1.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.NewButton1.TabIndex = 6
        Me.NewButton1.Text = "+"
        Me.NewButton1.UseVisualStyleBackColor = False
        Me.NewButton1.VeryRound = False
        '
        'nlBtnShrink
        '
        Me.nlBtnShrink.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlBtnShrink.FlatAppearance.BorderSize = 0
        Me.nlBtnShrink.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlBtnShrink.Font = New System.Drawing.Font("Segoe UI", 40.0!, System.Drawing.FontStyle.Bold)
        Me.nlBtnShrink.Highlight = False
        Me.nlBtnShrink.InvertBorder = False
        Me.nlBtnShrink.Location = New System.Drawing.Point(27, 504)
        Me.nlBtnShrink.Name = "nlBtnShrink"
        Me.nlBtnShrink.OverrideButtonColours = False
        Me.nlBtnShrink.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlBtnShrink.Size = New System.Drawing.Size(53, 33)
        Me.nlBtnShrink.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlBtnShrink.TabIndex = 5
        Me.nlBtnShrink.Text = "-"
        Me.nlBtnShrink.UseVisualStyleBackColor = False
        Me.nlBtnShrink.VeryRound = False
        '
        'nlbutCancel
        '
        Me.nlbutCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbutCancel.FlatAppearance.BorderSize = 0
        Me.nlbutCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbutCancel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbutCancel.Highlight = False
        Me.nlbutCancel.InvertBorder = False
        Me.nlbutCancel.Location = New System.Drawing.Point(309, 514)
        Me.nlbutCancel.Name = "nlbutCancel"
        Me.nlbutCancel.OverrideButtonColours = False
        Me.nlbutCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbutCancel.Size = New System.Drawing.Size(115, 33)
        Me.nlbutCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlbutCancel.TabIndex = 4
        Me.nlbutCancel.Text = "Cancel"
        Me.nlbutCancel.UseVisualStyleBackColor = False
        Me.nlbutCancel.VeryRound = False
        '
        'nlbutOk
        '
        Me.nlbutOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbutOk.FlatAppearance.BorderSize = 0
        Me.nlbutOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbutOk.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbutOk.Highlight = True
        Me.nlbutOk.InvertBorder = False
        Me.nlbutOk.Location = New System.Drawing.Point(459, 514)
        Me.nlbutOk.Name = "nlbutOk"
        Me.nlbutOk.OverrideButtonColours = False
        Me.nlbutOk.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbutOk.Size = New System.Drawing.Size(115, 33)
        Me.nlbutOk.Style = WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nlbutOk.TabIndex = 3
        Me.nlbutOk.Text = "OK"
        Me.nlbutOk.UseVisualStyleBackColor = False
        Me.nlbutOk.VeryRound = False
        '
        'nlLabel2
        '
        Me.nlLabel2.AutoSize = True
        Me.nlLabel2.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlLabel2.ForeColor = System.Drawing.Color.Red
        Me.nlLabel2.Location = New System.Drawing.Point(23, 50)
        Me.nlLabel2.Name = "nlLabel2"
        Me.nlLabel2.Size = New System.Drawing.Size(248, 18)
        Me.nlLabel2.TabIndex = 1
        Me.nlLabel2.Text = ""
        '
        'nlLabel1
        '
        Me.nlLabel1.AutoSize = True
        Me.nlLabel1.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlLabel1.Location = New System.Drawing.Point(23, 14)
        Me.nlLabel1.Name = "nlLabel1"
        Me.nlLabel1.Size = New System.Drawing.Size(251, 18)
        Me.nlLabel1.TabIndex = 0
        Me.nlLabel1.Text = "Select"
        '
        'NewTitleBar2
        '
        Me.NewTitleBar2.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar2.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar2.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar2.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar2.HighlightOnClick = True
        Me.NewTitleBar2.Icon = CType(resources.GetObject("NewTitleBar2.Icon"), System.Drawing.Image)
        Me.NewTitleBar2.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar2.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar2.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar2.Margin = New System.Windows.Forms.Padding(4)
        Me.NewTitleBar2.Name = "NewTitleBar2"
        Me.NewTitleBar2.Resizable = True
        Me.NewTitleBar2.RoundedCorners = True
        Me.NewTitleBar2.Size = New System.Drawing.Size(592, 96)
        Me.NewTitleBar2.TabIndex = 73
        Me.NewTitleBar2.Text = "Select"
        Me.NewTitleBar2.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar2.TitleVisible = True
        '
        'frmNewLookClockRoleSelect
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(598, 664)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.NewTitleBar2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 168)
        Me.Name = "frmNewLookClockRoleSelect"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.sclists.Panel1.ResumeLayout(False)
        Me.sclists.Panel2.ResumeLayout(False)
        CType(Me.sclists, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sclists.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents nlLabel1 As WelroDex.NewLabel
    Friend WithEvents nlbutCancel As WelroDex.NewButton
    Friend WithEvents nlbutOk As WelroDex.NewButton
    Friend WithEvents nlLVDEpartments As WelroDex.NewListView
    Friend WithEvents nlLabel2 As WelroDex.NewLabel
    Friend WithEvents NewButton1 As WelroDex.NewButton
    Friend WithEvents nlBtnShrink As WelroDex.NewButton
    Friend WithEvents nlLvRoles As WelroDex.NewListView
    Friend WithEvents sclists As System.Windows.Forms.SplitContainer
    Friend WithEvents btnNoLunch As WelroDex.NewButton
    Friend WithEvents NewTitleBar2 As NewTitleBar
End Class
End Namespace

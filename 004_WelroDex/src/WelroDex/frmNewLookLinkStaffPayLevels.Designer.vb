Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookLinkStaffPayLevels
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookLinkStaffPayLevels))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtClose = New WelroDex.NewButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.cboSite = New WelroDex.NewCombo()
        Me.nchkCollapse = New WelroDex.NewCheckBox()
        Me.nlblPayLevelName = New WelroDex.NewLabel()
        Me.chkSelall = New WelroDex.NewCheckBox()
        Me.ngrdStaff = New WelroDex.NewFlexGrid()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.ngrdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Set Pay Levels for Staff"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.nbtDone)
        Me.Panel1.Controls.Add(Me.nbtClose)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 519)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(794, 52)
        Me.Panel1.TabIndex = 73
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = False
        Me.nbtDone.InvertBorder = False
        Me.nbtDone.Location = New System.Drawing.Point(691, 10)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(83, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 1
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtClose
        '
        Me.nbtClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtClose.FlatAppearance.BorderSize = 0
        Me.nbtClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtClose.Highlight = False
        Me.nbtClose.InvertBorder = False
        Me.nbtClose.Location = New System.Drawing.Point(584, 10)
        Me.nbtClose.Name = "nbtClose"
        Me.nbtClose.OverrideButtonColours = False
        Me.nbtClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtClose.Size = New System.Drawing.Size(83, 33)
        Me.nbtClose.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtClose.TabIndex = 0
        Me.nbtClose.Text = "Close"
        Me.nbtClose.UseVisualStyleBackColor = False
        Me.nbtClose.VeryRound = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ngrdStaff)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 99)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(794, 420)
        Me.Panel2.TabIndex = 74
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.NewLabel1)
        Me.Panel3.Controls.Add(Me.cboSite)
        Me.Panel3.Controls.Add(Me.nchkCollapse)
        Me.Panel3.Controls.Add(Me.nlblPayLevelName)
        Me.Panel3.Controls.Add(Me.chkSelall)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(794, 163)
        Me.Panel3.TabIndex = 77
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(14, 4)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(92, 18)
        Me.NewLabel1.TabIndex = 79
        Me.NewLabel1.Text = "Filter by Site:"
        '
        'cboSite
        '
        Me.cboSite.CheckBoxes = True
        Me.cboSite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboSite.ForceAtLeastOneCheck = False
        Me.cboSite.ForceRounded = False
        Me.cboSite.FormattingEnabled = True
        Me.cboSite.Highlight = False
        Me.cboSite.InvertBorder = False
        Me.cboSite.Location = New System.Drawing.Point(14, 26)
        Me.cboSite.Name = "cboSite"
        Me.cboSite.PopupThreshold = -1
        Me.cboSite.Size = New System.Drawing.Size(254, 30)
        Me.cboSite.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.cboSite.TabIndex = 78
        Me.cboSite.TextDisplayPrefix = ""
        '
        'nchkCollapse
        '
        Me.nchkCollapse.AutoSize = True
        Me.nchkCollapse.BackColor = System.Drawing.Color.Transparent
        Me.nchkCollapse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkCollapse.ForeColor = System.Drawing.Color.Transparent
        Me.nchkCollapse.Highlight = False
        Me.nchkCollapse.Location = New System.Drawing.Point(213, 94)
        Me.nchkCollapse.Name = "nchkCollapse"
        Me.nchkCollapse.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkCollapse.Size = New System.Drawing.Size(181, 33)
        Me.nchkCollapse.TabIndex = 77
        Me.nchkCollapse.Text = "Collapse / Expand All"
        Me.nchkCollapse.UseVisualStyleBackColor = False
        '
        'nlblPayLevelName
        '
        Me.nlblPayLevelName.AutoSize = True
        Me.nlblPayLevelName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblPayLevelName.Location = New System.Drawing.Point(16, 73)
        Me.nlblPayLevelName.Name = "nlblPayLevelName"
        Me.nlblPayLevelName.Size = New System.Drawing.Size(47, 18)
        Me.nlblPayLevelName.TabIndex = 75
        Me.nlblPayLevelName.Text = "Sites:"
        '
        'chkSelall
        '
        Me.chkSelall.AutoSize = True
        Me.chkSelall.BackColor = System.Drawing.Color.Transparent
        Me.chkSelall.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkSelall.ForeColor = System.Drawing.Color.Transparent
        Me.chkSelall.Highlight = False
        Me.chkSelall.Location = New System.Drawing.Point(6, 94)
        Me.chkSelall.Name = "chkSelall"
        Me.chkSelall.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkSelall.Size = New System.Drawing.Size(175, 33)
        Me.chkSelall.TabIndex = 76
        Me.chkSelall.Text = "Select / Deselect All"
        Me.chkSelall.UseVisualStyleBackColor = False
        '
        'ngrdStaff
        '
        Me.ngrdStaff.BackColor = System.Drawing.Color.White
        Me.ngrdStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.ngrdStaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ngrdStaff.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrdStaff.Location = New System.Drawing.Point(0, 163)
        Me.ngrdStaff.Name = "ngrdStaff"
        Me.ngrdStaff.Rows.DefaultSize = 22
        Me.ngrdStaff.Rows.MinSize = 35
        Me.ngrdStaff.Size = New System.Drawing.Size(794, 257)
        Me.ngrdStaff.StyleInfo = resources.GetString("ngrdStaff.StyleInfo")
        Me.ngrdStaff.TabIndex = 0
        Me.ngrdStaff.Tree.LineColor = System.Drawing.Color.Empty
        Me.ngrdStaff.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'frmNewLookLinkStaffPayLevels
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 574)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1366, 728)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookLinkStaffPayLevels"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookLinkStaffPayLevels"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.ngrdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtClose As WelroDex.NewButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ngrdStaff As WelroDex.NewFlexGrid
    Friend WithEvents nlblPayLevelName As WelroDex.NewLabel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents chkSelall As WelroDex.NewCheckBox
    Friend WithEvents nchkCollapse As WelroDex.NewCheckBox
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents cboSite As WelroDex.NewCombo
End Class
End Namespace

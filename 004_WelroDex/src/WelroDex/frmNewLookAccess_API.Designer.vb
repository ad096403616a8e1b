Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookAccess_API
    Inherits WelroDex.frmAccess_API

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookAccess_API))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtChangeEmail = New WelroDex.NewButton()
        Me.ngrSites = New WelroDex.NewuctGrid()
        Me.nbtClose = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nbtSave = New WelroDex.NewButton()
        Me.nbtDelete = New WelroDex.NewButton()
        Me.ncoUser = New WelroDex.NewCombo()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.nlbtnSelectDeselectAll = New WelroDex.NewButton()
        Me.nlblSites = New WelroDex.NewLabel()
        Me.ncoSite = New WelroDex.NewCombo()
        Me.nckMFA = New WelroDex.NewCheckBox()
        Me.nbtMFA = New WelroDex.NewButton()
        Me.SuspendLayout
        '
        'grdSites
        '
        Me.grdSites.Location = New System.Drawing.Point(100, 76)
        Me.grdSites.Size = New System.Drawing.Size(49, 105)
        Me.grdSites.Visible = false
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(139, 195)
        Me.btnClose.Size = New System.Drawing.Size(10, 10)
        Me.btnClose.Visible = false
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(139, 195)
        Me.btnSave.Size = New System.Drawing.Size(10, 10)
        Me.btnSave.Visible = false
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(100, 100)
        Me.Label2.Visible = false
        '
        'cboUsers
        '
        Me.cboUsers.Location = New System.Drawing.Point(100, 100)
        Me.cboUsers.Size = New System.Drawing.Size(10, 21)
        Me.cboUsers.Visible = false
        '
        'btnChangeEmail
        '
        Me.btnChangeEmail.Location = New System.Drawing.Point(100, 100)
        Me.btnChangeEmail.Size = New System.Drawing.Size(10, 10)
        Me.btnChangeEmail.Visible = false
        '
        'btnDeleteUser
        '
        Me.btnDeleteUser.Location = New System.Drawing.Point(100, 100)
        Me.btnDeleteUser.Size = New System.Drawing.Size(10, 10)
        Me.btnDeleteUser.Visible = false
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = false
        '
        'lblSites
        '
        Me.lblSites.Location = New System.Drawing.Point(100, 100)
        Me.lblSites.Visible = false
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63,Byte),Integer), CType(CType(63,Byte),Integer), CType(CType(65,Byte),Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = true
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"),System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = true
        Me.NewTitleBar1.RoundedCorners = true
        Me.NewTitleBar1.Size = New System.Drawing.Size(833, 96)
        Me.NewTitleBar1.TabIndex = 80
        Me.NewTitleBar1.Text = "Access"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = true
        '
        'nbtChangeEmail
        '
        Me.nbtChangeEmail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.nbtChangeEmail.FlatAppearance.BorderSize = 0
        Me.nbtChangeEmail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtChangeEmail.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtChangeEmail.Highlight = false
        Me.nbtChangeEmail.InvertBorder = false
        Me.nbtChangeEmail.Location = New System.Drawing.Point(452, 172)
        Me.nbtChangeEmail.Name = "nbtChangeEmail"
        Me.nbtChangeEmail.OverrideButtonColours = false
        Me.nbtChangeEmail.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtChangeEmail.Size = New System.Drawing.Size(159, 33)
        Me.nbtChangeEmail.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtChangeEmail.TabIndex = 168
        Me.nbtChangeEmail.Text = "Auto Login"
        Me.nbtChangeEmail.UseVisualStyleBackColor = false
        Me.nbtChangeEmail.VeryRound = false
        '
        'ngrSites
        '
        Me.ngrSites.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ngrSites.AutoResizeColumns = false
        Me.ngrSites.BackColor = System.Drawing.Color.White
        Me.ngrSites.FontForDisplay = New System.Drawing.Font("Century Gothic", 10!, System.Drawing.FontStyle.Bold)
        Me.ngrSites.ForeColor = System.Drawing.Color.Black
        Me.ngrSites.Location = New System.Drawing.Point(35, 254)
        Me.ngrSites.Name = "ngrSites"
        Me.ngrSites.Size = New System.Drawing.Size(769, 363)
        Me.ngrSites.TabIndex = 0
        Me.ngrSites.usrAdvanced = ""
        Me.ngrSites.usrAllowColumnSort = false
        Me.ngrSites.usrAllowMultiSelect = false
        Me.ngrSites.usrAllowRowDrag = false
        Me.ngrSites.usrColHeaderHeight = 35
        Me.ngrSites.usrColWidthIsPercentage = true
        Me.ngrSites.usrFrozenColumnCount = 1
        Me.ngrSites.usrIncludeCommasInNumericValues = false
        Me.ngrSites.usrRowHeaderWidth = 20
        Me.ngrSites.usrRowHeight = 35
        Me.ngrSites.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ngrSites.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nbtClose
        '
        Me.nbtClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.nbtClose.FlatAppearance.BorderSize = 0
        Me.nbtClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtClose.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtClose.Highlight = true
        Me.nbtClose.InvertBorder = true
        Me.nbtClose.Location = New System.Drawing.Point(703, 643)
        Me.nbtClose.Name = "nbtClose"
        Me.nbtClose.OverrideButtonColours = false
        Me.nbtClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtClose.Size = New System.Drawing.Size(115, 33)
        Me.nbtClose.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtClose.TabIndex = 83
        Me.nbtClose.Text = "Close"
        Me.nbtClose.UseVisualStyleBackColor = false
        Me.nbtClose.VeryRound = false
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = false
        Me.nbtCancel.InvertBorder = true
        Me.nbtCancel.Location = New System.Drawing.Point(573, 643)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = false
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 82
        Me.nbtCancel.Text = "Clear"
        Me.nbtCancel.UseVisualStyleBackColor = false
        Me.nbtCancel.VeryRound = false
        '
        'nbtSave
        '
        Me.nbtSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.nbtSave.FlatAppearance.BorderSize = 0
        Me.nbtSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtSave.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtSave.Highlight = false
        Me.nbtSave.InvertBorder = true
        Me.nbtSave.Location = New System.Drawing.Point(452, 643)
        Me.nbtSave.Name = "nbtSave"
        Me.nbtSave.OverrideButtonColours = false
        Me.nbtSave.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtSave.Size = New System.Drawing.Size(115, 33)
        Me.nbtSave.Style = WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nbtSave.TabIndex = 84
        Me.nbtSave.Text = "Save"
        Me.nbtSave.UseVisualStyleBackColor = false
        Me.nbtSave.VeryRound = false
        '
        'nbtDelete
        '
        Me.nbtDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.nbtDelete.FlatAppearance.BorderSize = 0
        Me.nbtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDelete.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDelete.Highlight = false
        Me.nbtDelete.InvertBorder = true
        Me.nbtDelete.Location = New System.Drawing.Point(617, 172)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.OverrideButtonColours = false
        Me.nbtDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDelete.TabIndex = 166
        Me.nbtDelete.Text = "Delete User"
        Me.nbtDelete.UseVisualStyleBackColor = false
        Me.nbtDelete.VeryRound = false
        '
        'ncoUser
        '
        Me.ncoUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ncoUser.CheckBoxes = false
        Me.ncoUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoUser.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoUser.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoUser.ForceAtLeastOneCheck = false
        Me.ncoUser.ForceRounded = false
        Me.ncoUser.FormattingEnabled = true
        Me.ncoUser.Highlight = false
        Me.ncoUser.InvertBorder = false
        Me.ncoUser.Location = New System.Drawing.Point(35, 175)
        Me.ncoUser.Name = "ncoUser"
        Me.ncoUser.PopupThreshold = 10
        Me.ncoUser.Size = New System.Drawing.Size(411, 30)
        Me.ncoUser.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoUser.TabIndex = 169
        Me.ncoUser.TextDisplayPrefix = ""
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = true
        Me.NewLabel2.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(32, 154)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(39, 18)
        Me.NewLabel2.TabIndex = 170
        Me.NewLabel2.Text = "Users"
        '
        'nlbtnSelectDeselectAll
        '
        Me.nlbtnSelectDeselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.nlbtnSelectDeselectAll.FlatAppearance.BorderSize = 0
        Me.nlbtnSelectDeselectAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnSelectDeselectAll.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnSelectDeselectAll.Highlight = false
        Me.nlbtnSelectDeselectAll.InvertBorder = false
        Me.nlbtnSelectDeselectAll.Location = New System.Drawing.Point(35, 216)
        Me.nlbtnSelectDeselectAll.Name = "nlbtnSelectDeselectAll"
        Me.nlbtnSelectDeselectAll.OverrideButtonColours = false
        Me.nlbtnSelectDeselectAll.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnSelectDeselectAll.Size = New System.Drawing.Size(178, 33)
        Me.nlbtnSelectDeselectAll.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnSelectDeselectAll.TabIndex = 171
        Me.nlbtnSelectDeselectAll.Text = "Select All"
        Me.nlbtnSelectDeselectAll.UseVisualStyleBackColor = false
        Me.nlbtnSelectDeselectAll.VeryRound = false
        '
        'nlblSites
        '
        Me.nlblSites.AutoSize = true
        Me.nlblSites.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblSites.Location = New System.Drawing.Point(32, 95)
        Me.nlblSites.Name = "nlblSites"
        Me.nlblSites.Size = New System.Drawing.Size(41, 18)
        Me.nlblSites.TabIndex = 173
        Me.nlblSites.Text = "Sites"
        '
        'ncoSite
        '
        Me.ncoSite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.ncoSite.CheckBoxes = false
        Me.ncoSite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoSite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoSite.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoSite.ForceAtLeastOneCheck = false
        Me.ncoSite.ForceRounded = false
        Me.ncoSite.FormattingEnabled = true
        Me.ncoSite.Highlight = false
        Me.ncoSite.InvertBorder = false
        Me.ncoSite.Location = New System.Drawing.Point(35, 116)
        Me.ncoSite.Name = "ncoSite"
        Me.ncoSite.PopupThreshold = 10
        Me.ncoSite.Size = New System.Drawing.Size(291, 30)
        Me.ncoSite.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoSite.TabIndex = 172
        Me.ncoSite.TextDisplayPrefix = ""
        '
        'nckMFA
        '
        Me.nckMFA.Anchor = CType((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.nckMFA.AutoSize = true
        Me.nckMFA.BackColor = System.Drawing.Color.Transparent
        Me.nckMFA.Enabled = false
        Me.nckMFA.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckMFA.ForeColor = System.Drawing.Color.Transparent
        Me.nckMFA.Highlight = false
        Me.nckMFA.Location = New System.Drawing.Point(625, 214)
        Me.nckMFA.Name = "nckMFA"
        Me.nckMFA.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckMFA.Size = New System.Drawing.Size(179, 33)
        Me.nckMFA.TabIndex = 174
        Me.nckMFA.Text = "MFA  On"
        Me.nckMFA.UseVisualStyleBackColor = false
        Me.nckMFA.Visible = false
        '
        'nbtMFA
        '
        Me.nbtMFA.Anchor = CType((System.Windows.Forms.AnchorStyles.Top  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.nbtMFA.FlatAppearance.BorderSize = 0
        Me.nbtMFA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtMFA.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtMFA.Highlight = false
        Me.nbtMFA.InvertBorder = false
        Me.nbtMFA.Location = New System.Drawing.Point(452, 216)
        Me.nbtMFA.Name = "nbtMFA"
        Me.nbtMFA.OverrideButtonColours = false
        Me.nbtMFA.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtMFA.Size = New System.Drawing.Size(159, 33)
        Me.nbtMFA.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtMFA.TabIndex = 175
        Me.nbtMFA.Text = ""
        Me.nbtMFA.UseVisualStyleBackColor = false
        Me.nbtMFA.VeryRound = false
        Me.nbtMFA.Visible = false
        '
        'frmNewLookAccess_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(839, 695)
        Me.Controls.Add(Me.nbtMFA)
        Me.Controls.Add(Me.nckMFA)
        Me.Controls.Add(Me.nlblSites)
        Me.Controls.Add(Me.ncoSite)
        Me.Controls.Add(Me.nlbtnSelectDeselectAll)
        Me.Controls.Add(Me.ngrSites)
        Me.Controls.Add(Me.NewLabel2)
        Me.Controls.Add(Me.ncoUser)
        Me.Controls.Add(Me.nbtSave)
        Me.Controls.Add(Me.nbtChangeEmail)
        Me.Controls.Add(Me.nbtClose)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtDelete)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmNewLookAccess_API"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = false
        Me.Text = "frmNewLookAccess_API"
        Me.Controls.SetChildIndex(Me.lblSites, 0)
        Me.Controls.SetChildIndex(Me.cboSites, 0)
        Me.Controls.SetChildIndex(Me.btnSelectDeselectAll, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.cboUsers, 0)
        Me.Controls.SetChildIndex(Me.btnChangeEmail, 0)
        Me.Controls.SetChildIndex(Me.btnDeleteUser, 0)
        Me.Controls.SetChildIndex(Me.btnSave, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.grdSites, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtDelete, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtClose, 0)
        Me.Controls.SetChildIndex(Me.nbtChangeEmail, 0)
        Me.Controls.SetChildIndex(Me.nbtSave, 0)
        Me.Controls.SetChildIndex(Me.ncoUser, 0)
        Me.Controls.SetChildIndex(Me.NewLabel2, 0)
        Me.Controls.SetChildIndex(Me.ngrSites, 0)
        Me.Controls.SetChildIndex(Me.nlbtnSelectDeselectAll, 0)
        Me.Controls.SetChildIndex(Me.ncoSite, 0)
        Me.Controls.SetChildIndex(Me.nlblSites, 0)
        Me.Controls.SetChildIndex(Me.nckMFA, 0)
        Me.Controls.SetChildIndex(Me.nbtMFA, 0)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtChangeEmail As WelroDex.NewButton
    Friend WithEvents ngrSites As WelroDex.NewuctGrid
    Friend WithEvents nbtClose As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nbtSave As WelroDex.NewButton
    Friend WithEvents nbtDelete As WelroDex.NewButton
    Friend WithEvents ncoUser As WelroDex.NewCombo
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents nlbtnSelectDeselectAll As WelroDex.NewButton
    Friend WithEvents nlblSites As WelroDex.NewLabel
    Friend WithEvents ncoSite As WelroDex.NewCombo
    Friend WithEvents nckMFA As WelroDex.NewCheckBox
    Friend WithEvents nbtMFA As WelroDex.NewButton
End Class
End Namespace

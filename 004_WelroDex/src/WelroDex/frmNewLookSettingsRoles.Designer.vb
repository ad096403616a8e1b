Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSettingsRoles
    Inherits WelroDex.frmRoles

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsRoles))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nckPromptRoleAtClockOn = New WelroDex.NewCheckBox()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.ngrRoles = New WelroDex.NewuctGrid()
        Me.nbtCreate = New WelroDex.NewButton()
        Me.nbtDelete = New WelroDex.NewButton()
        Me.nchkRoleSelectionRequired = New WelroDex.NewCheckBox()
        Me.nchkShowInactive = New WelroDex.NewCheckBox()
        Me.nbtOptAllow = New WelroDex.NewButton()
        Me.nlbtImport = New WelroDex.NewButton()
        Me.gbroles.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbroles
        '
        Me.gbroles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbroles.Location = New System.Drawing.Point(115, 116)
        Me.gbroles.Margin = New System.Windows.Forms.Padding(4)
        Me.gbroles.Padding = New System.Windows.Forms.Padding(4)
        Me.gbroles.Size = New System.Drawing.Size(10, 10)
        '
        'btnRoleCreate
        '
        Me.btnRoleCreate.Location = New System.Drawing.Point(-74, 19)
        Me.btnRoleCreate.Margin = New System.Windows.Forms.Padding(4)
        '
        'btnRoleDelete
        '
        Me.btnRoleDelete.Location = New System.Drawing.Point(-74, 48)
        Me.btnRoleDelete.Margin = New System.Windows.Forms.Padding(4)
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(115, 116)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(110, 116)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        '
        'grdRoles
        '
        Me.grdRoles.Margin = New System.Windows.Forms.Padding(5)
        Me.grdRoles.Size = New System.Drawing.Size(0, 0)
        Me.grdRoles.usrAdvanced = ""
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
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 96)
        Me.NewTitleBar1.TabIndex = 66
        Me.NewTitleBar1.Text = "Roles"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nckPromptRoleAtClockOn
        '
        Me.nckPromptRoleAtClockOn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nckPromptRoleAtClockOn.AutoSize = True
        Me.nckPromptRoleAtClockOn.BackColor = System.Drawing.Color.Transparent
        Me.nckPromptRoleAtClockOn.Font = New System.Drawing.Font("PMingLiU", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckPromptRoleAtClockOn.ForeColor = System.Drawing.Color.Transparent
        Me.nckPromptRoleAtClockOn.Highlight = False
        Me.nckPromptRoleAtClockOn.Location = New System.Drawing.Point(46, 464)
        Me.nckPromptRoleAtClockOn.Name = "nckPromptRoleAtClockOn"
        Me.nckPromptRoleAtClockOn.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckPromptRoleAtClockOn.Size = New System.Drawing.Size(380, 33)
        Me.nckPromptRoleAtClockOn.TabIndex = 165
        Me.nckPromptRoleAtClockOn.Text = "Prompt User for Role at Clock On"
        Me.nckPromptRoleAtClockOn.UseVisualStyleBackColor = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("PMingLiU", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(660, 544)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 168
        Me.nbtDone.Text = "&Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("PMingLiU", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(530, 544)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 167
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'ngrRoles
        '
        Me.ngrRoles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrRoles.AutoResizeColumns = False
        Me.ngrRoles.BackColor = System.Drawing.Color.White
        Me.ngrRoles.FontForDisplay = New System.Drawing.Font("PMingLiU", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrRoles.ForeColor = System.Drawing.Color.Black
        Me.ngrRoles.Location = New System.Drawing.Point(16, 141)
        Me.ngrRoles.Margin = New System.Windows.Forms.Padding(4)
        Me.ngrRoles.Name = "ngrRoles"
        Me.ngrRoles.Size = New System.Drawing.Size(759, 277)
        Me.ngrRoles.TabIndex = 169
        Me.ngrRoles.usrAdvanced = ""
        Me.ngrRoles.usrAllowColumnSort = False
        Me.ngrRoles.usrAllowMultiSelect = False
        Me.ngrRoles.usrAllowRowDrag = False
        Me.ngrRoles.usrColHeaderHeight = 35
        Me.ngrRoles.usrColWidthIsPercentage = True
        Me.ngrRoles.usrFrozenColumnCount = 0
        Me.ngrRoles.usrIncludeCommasInNumericValues = False
        Me.ngrRoles.usrRowHeaderWidth = 20
        Me.ngrRoles.usrRowHeight = 35
        Me.ngrRoles.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ngrRoles.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nbtCreate
        '
        Me.nbtCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCreate.FlatAppearance.BorderSize = 0
        Me.nbtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreate.Font = New System.Drawing.Font("PMingLiU", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreate.Highlight = False
        Me.nbtCreate.InvertBorder = False
        Me.nbtCreate.Location = New System.Drawing.Point(660, 425)
        Me.nbtCreate.Name = "nbtCreate"
        Me.nbtCreate.OverrideButtonColours = False
        Me.nbtCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreate.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreate.TabIndex = 171
        Me.nbtCreate.Text = "Create"
        Me.nbtCreate.UseVisualStyleBackColor = False
        Me.nbtCreate.VeryRound = False
        '
        'nbtDelete
        '
        Me.nbtDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDelete.FlatAppearance.BorderSize = 0
        Me.nbtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDelete.Font = New System.Drawing.Font("PMingLiU", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDelete.Highlight = False
        Me.nbtDelete.InvertBorder = True
        Me.nbtDelete.Location = New System.Drawing.Point(539, 425)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.OverrideButtonColours = False
        Me.nbtDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDelete.TabIndex = 170
        Me.nbtDelete.Text = "Delete"
        Me.nbtDelete.UseVisualStyleBackColor = False
        Me.nbtDelete.VeryRound = False
        '
        'nchkRoleSelectionRequired
        '
        Me.nchkRoleSelectionRequired.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nchkRoleSelectionRequired.AutoSize = True
        Me.nchkRoleSelectionRequired.BackColor = System.Drawing.Color.Transparent
        Me.nchkRoleSelectionRequired.Font = New System.Drawing.Font("PMingLiU", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkRoleSelectionRequired.ForeColor = System.Drawing.Color.Transparent
        Me.nchkRoleSelectionRequired.Highlight = False
        Me.nchkRoleSelectionRequired.Location = New System.Drawing.Point(76, 504)
        Me.nchkRoleSelectionRequired.Name = "nchkRoleSelectionRequired"
        Me.nchkRoleSelectionRequired.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkRoleSelectionRequired.Size = New System.Drawing.Size(224, 33)
        Me.nchkRoleSelectionRequired.TabIndex = 172
        Me.nchkRoleSelectionRequired.Text = "Role Selection mandatory"
        Me.nchkRoleSelectionRequired.UseVisualStyleBackColor = False
        '
        'nchkShowInactive
        '
        Me.nchkShowInactive.AutoSize = True
        Me.nchkShowInactive.BackColor = System.Drawing.Color.Transparent
        Me.nchkShowInactive.Font = New System.Drawing.Font("PMingLiU", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkShowInactive.ForeColor = System.Drawing.Color.Transparent
        Me.nchkShowInactive.Highlight = False
        Me.nchkShowInactive.Location = New System.Drawing.Point(16, 97)
        Me.nchkShowInactive.Name = "nchkShowInactive"
        Me.nchkShowInactive.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkShowInactive.Size = New System.Drawing.Size(184, 33)
        Me.nchkShowInactive.TabIndex = 173
        Me.nchkShowInactive.Text = "Show Inactive"
        Me.nchkShowInactive.UseVisualStyleBackColor = False
        '
        'nbtOptAllow
        '
        Me.nbtOptAllow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtOptAllow.FlatAppearance.BorderSize = 0
        Me.nbtOptAllow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtOptAllow.Font = New System.Drawing.Font("PMingLiU", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtOptAllow.Highlight = True
        Me.nbtOptAllow.InvertBorder = True
        Me.nbtOptAllow.Location = New System.Drawing.Point(46, 544)
        Me.nbtOptAllow.Name = "nbtOptAllow"
        Me.nbtOptAllow.OverrideButtonColours = False
        Me.nbtOptAllow.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtOptAllow.Size = New System.Drawing.Size(173, 33)
        Me.nbtOptAllow.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtOptAllow.TabIndex = 173
        Me.nbtOptAllow.Text = "Optional Allocation"
        Me.nbtOptAllow.UseVisualStyleBackColor = False
        Me.nbtOptAllow.VeryRound = False
        Me.nbtOptAllow.Visible = False
        '
        'nlbtImport
        '
        Me.nlbtImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtImport.FlatAppearance.BorderSize = 0
        Me.nlbtImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtImport.Font = New System.Drawing.Font("PMingLiU", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtImport.Highlight = True
        Me.nlbtImport.InvertBorder = True
        Me.nlbtImport.Location = New System.Drawing.Point(10, 425)
        Me.nlbtImport.Name = "nlbtImport"
        Me.nlbtImport.OverrideButtonColours = False
        Me.nlbtImport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtImport.Size = New System.Drawing.Size(115, 33)
        Me.nlbtImport.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtImport.TabIndex = 176
        Me.nlbtImport.Text = "Import"
        Me.nlbtImport.UseVisualStyleBackColor = False
        Me.nlbtImport.VeryRound = False
        Me.nlbtImport.Visible = False
        '
        'frmNewLookSettingsRoles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.nlbtImport)
        Me.Controls.Add(Me.nbtOptAllow)
        Me.Controls.Add(Me.nchkShowInactive)
        Me.Controls.Add(Me.nchkRoleSelectionRequired)
        Me.Controls.Add(Me.nbtCreate)
        Me.Controls.Add(Me.nbtDelete)
        Me.Controls.Add(Me.ngrRoles)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nckPromptRoleAtClockOn)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmNewLookSettingsRoles"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmNewLookSettingsRoles"
        Me.Controls.SetChildIndex(Me.gbroles, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nckPromptRoleAtClockOn, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.ngrRoles, 0)
        Me.Controls.SetChildIndex(Me.nbtDelete, 0)
        Me.Controls.SetChildIndex(Me.nbtCreate, 0)
        Me.Controls.SetChildIndex(Me.nchkRoleSelectionRequired, 0)
        Me.Controls.SetChildIndex(Me.nchkShowInactive, 0)
        Me.Controls.SetChildIndex(Me.nbtOptAllow, 0)
        Me.Controls.SetChildIndex(Me.nlbtImport, 0)
        Me.gbroles.ResumeLayout(False)
        Me.gbroles.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nckPromptRoleAtClockOn As WelroDex.NewCheckBox
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents ngrRoles As WelroDex.NewuctGrid
    Friend WithEvents nbtCreate As WelroDex.NewButton
    Friend WithEvents nbtDelete As WelroDex.NewButton
    Friend WithEvents nchkRoleSelectionRequired As WelroDex.NewCheckBox
    Friend WithEvents nchkShowInactive As WelroDex.NewCheckBox
    Friend WithEvents nbtOptAllow As WelroDex.NewButton
    Friend WithEvents nlbtImport As WelroDex.NewButton
End Class
End Namespace

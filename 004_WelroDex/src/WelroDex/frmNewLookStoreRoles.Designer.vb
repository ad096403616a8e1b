Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookStoreRoles
    Inherits frmStoreRoles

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookStoreRoles))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nckControlFromHere = New WelroDex.NewGroupCheck()
        Me.nlbtImport = New WelroDex.NewButton()
        Me.nchkShowInactive = New WelroDex.NewCheckBox()
        Me.ngrMain = New WelroDex.NewuctGrid()
        Me.nbtCreate = New WelroDex.NewButton()
        Me.nbtDelete = New WelroDex.NewButton()
        Me.chkControl.SuspendLayout()
        Me.nckControlFromHere.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdRoles
        '
        Me.grdRoles.Size = New System.Drawing.Size(0, 0)
        Me.grdRoles.usrAdvanced = ""
        '
        'btnRoleCreate
        '
        Me.btnRoleCreate.Location = New System.Drawing.Point(-78, 48)
        '
        'btnRoleDelete
        '
        Me.btnRoleDelete.Location = New System.Drawing.Point(-78, 77)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(-160, 100)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(-160, 100)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'chkControl
        '
        Me.chkControl.Location = New System.Drawing.Point(100, 100)
        Me.chkControl.Size = New System.Drawing.Size(0, 10)
        Me.chkControl.Visible = False
        Me.chkControl.Controls.SetChildIndex(Me.grdRoles, 0)
        Me.chkControl.Controls.SetChildIndex(Me.btnRoleDelete, 0)
        Me.chkControl.Controls.SetChildIndex(Me.btnRoleCreate, 0)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(534, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Store Departments And Roles"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("PT Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(402, 547)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("PT Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(272, 547)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nckControlFromHere
        '
        Me.nckControlFromHere.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nckControlFromHere.Controls.Add(Me.nlbtImport)
        Me.nckControlFromHere.Controls.Add(Me.nchkShowInactive)
        Me.nckControlFromHere.Controls.Add(Me.ngrMain)
        Me.nckControlFromHere.Controls.Add(Me.nbtCreate)
        Me.nckControlFromHere.Controls.Add(Me.nbtDelete)
        Me.nckControlFromHere.Font = New System.Drawing.Font("PT Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckControlFromHere.HideContainer = False
        Me.nckControlFromHere.Location = New System.Drawing.Point(23, 92)
        Me.nckControlFromHere.Margin = New System.Windows.Forms.Padding(4)
        Me.nckControlFromHere.Name = "nckControlFromHere"
        Me.nckControlFromHere.Size = New System.Drawing.Size(494, 448)
        Me.nckControlFromHere.TabIndex = 100
        Me.nckControlFromHere.Text = "Ignore pay for Public Holidays"
        '
        'nlbtImport
        '
        Me.nlbtImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtImport.FlatAppearance.BorderSize = 0
        Me.nlbtImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtImport.Font = New System.Drawing.Font("PT Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtImport.Highlight = True
        Me.nlbtImport.InvertBorder = True
        Me.nlbtImport.Location = New System.Drawing.Point(44, 412)
        Me.nlbtImport.Name = "nlbtImport"
        Me.nlbtImport.OverrideButtonColours = False
        Me.nlbtImport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtImport.Size = New System.Drawing.Size(115, 33)
        Me.nlbtImport.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtImport.TabIndex = 177
        Me.nlbtImport.Text = "Import From MYOB"
        Me.nlbtImport.UseVisualStyleBackColor = False
        Me.nlbtImport.VeryRound = False
        Me.nlbtImport.Visible = False
        '
        'nchkShowInactive
        '
        Me.nchkShowInactive.AutoSize = True
        Me.nchkShowInactive.BackColor = System.Drawing.Color.Transparent
        Me.nchkShowInactive.Font = New System.Drawing.Font("PT Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nchkShowInactive.ForeColor = System.Drawing.Color.Transparent
        Me.nchkShowInactive.Highlight = False
        Me.nchkShowInactive.Location = New System.Drawing.Point(44, 40)
        Me.nchkShowInactive.Name = "nchkShowInactive"
        Me.nchkShowInactive.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nchkShowInactive.Size = New System.Drawing.Size(184, 33)
        Me.nchkShowInactive.TabIndex = 174
        Me.nchkShowInactive.Text = "Inactives"
        Me.nchkShowInactive.UseVisualStyleBackColor = False
        '
        'ngrMain
        '
        Me.ngrMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrMain.AutoResizeColumns = False
        Me.ngrMain.BackColor = System.Drawing.Color.White
        Me.ngrMain.FontForDisplay = New System.Drawing.Font("PT Sans", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrMain.ForeColor = System.Drawing.Color.Black
        Me.ngrMain.Location = New System.Drawing.Point(44, 77)
        Me.ngrMain.Margin = New System.Windows.Forms.Padding(6)
        Me.ngrMain.Name = "ngrMain"
        Me.ngrMain.Size = New System.Drawing.Size(419, 326)
        Me.ngrMain.TabIndex = 166
        Me.ngrMain.usrAdvanced = ""
        Me.ngrMain.usrAllowColumnSort = False
        Me.ngrMain.usrAllowMultiSelect = False
        Me.ngrMain.usrAllowRowDrag = False
        Me.ngrMain.usrColHeaderHeight = 35
        Me.ngrMain.usrColWidthIsPercentage = True
        Me.ngrMain.usrFrozenColumnCount = 0
        Me.ngrMain.usrIncludeCommasInNumericValues = False
        Me.ngrMain.usrRowHeaderWidth = 20
        Me.ngrMain.usrRowHeight = 35
        Me.ngrMain.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ngrMain.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nbtCreate
        '
        Me.nbtCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCreate.FlatAppearance.BorderSize = 0
        Me.nbtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreate.Font = New System.Drawing.Font("PT Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreate.Highlight = False
        Me.nbtCreate.InvertBorder = False
        Me.nbtCreate.Location = New System.Drawing.Point(348, 412)
        Me.nbtCreate.Name = "nbtCreate"
        Me.nbtCreate.OverrideButtonColours = False
        Me.nbtCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreate.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreate.TabIndex = 165
        Me.nbtCreate.Text = "Create"
        Me.nbtCreate.UseVisualStyleBackColor = False
        Me.nbtCreate.VeryRound = False
        '
        'nbtDelete
        '
        Me.nbtDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDelete.FlatAppearance.BorderSize = 0
        Me.nbtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDelete.Font = New System.Drawing.Font("PT Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDelete.Highlight = False
        Me.nbtDelete.InvertBorder = True
        Me.nbtDelete.Location = New System.Drawing.Point(227, 412)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.OverrideButtonColours = False
        Me.nbtDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDelete.TabIndex = 163
        Me.nbtDelete.Text = "Delete"
        Me.nbtDelete.UseVisualStyleBackColor = False
        Me.nbtDelete.VeryRound = False
        '
        'frmNewLookStoreRoles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(540, 600)
        Me.Controls.Add(Me.nckControlFromHere)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(540, 600)
        Me.Name = "frmNewLookStoreRoles"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookStoreRoles"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.chkControl, 0)
        Me.Controls.SetChildIndex(Me.nckControlFromHere, 0)
        Me.chkControl.ResumeLayout(False)
        Me.chkControl.PerformLayout()
        Me.nckControlFromHere.ResumeLayout(False)
        Me.nckControlFromHere.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nckControlFromHere As NewGroupCheck
    Friend WithEvents nbtCreate As NewButton
    Friend WithEvents nbtDelete As NewButton
    Friend WithEvents ngrMain As NewuctGrid
    Friend WithEvents nchkShowInactive As NewCheckBox
    Friend WithEvents nlbtImport As NewButton

End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSortStaffMemberOrder
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSortStaffMemberOrder))
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtDown = New WelroDex.NewButton()
        Me.nbtUp = New WelroDex.NewButton()
        Me.nlvStaffs = New WelroDex.NewListView()
        Me.nlbtClear = New WelroDex.NewButton()
        Me.SuspendLayout()
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(141, 458)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 178
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(1, 122, 204)
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(382, 96)
        Me.NewTitleBar1.TabIndex = 177
        Me.NewTitleBar1.Text = "Sort Staff Member Order"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(262, 458)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 176
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtDown
        '
        Me.nbtDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDown.FlatAppearance.BorderSize = 0
        Me.nbtDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDown.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDown.Highlight = False
        Me.nbtDown.InvertBorder = True
        Me.nbtDown.Location = New System.Drawing.Point(327, 266)
        Me.nbtDown.Name = "nbtDown"
        Me.nbtDown.OverrideButtonColours = False
        Me.nbtDown.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDown.Size = New System.Drawing.Size(33, 33)
        Me.nbtDown.Style = WelroDex.NewButton.NewButtonStyle.DOWN
        Me.nbtDown.TabIndex = 174
        Me.nbtDown.UseVisualStyleBackColor = False
        Me.nbtDown.VeryRound = False
        '
        'nbtUp
        '
        Me.nbtUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtUp.FlatAppearance.BorderSize = 0
        Me.nbtUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtUp.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtUp.Highlight = False
        Me.nbtUp.InvertBorder = True
        Me.nbtUp.Location = New System.Drawing.Point(327, 216)
        Me.nbtUp.Name = "nbtUp"
        Me.nbtUp.OverrideButtonColours = False
        Me.nbtUp.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtUp.Size = New System.Drawing.Size(33, 33)
        Me.nbtUp.Style = WelroDex.NewButton.NewButtonStyle.UP
        Me.nbtUp.TabIndex = 173
        Me.nbtUp.UseVisualStyleBackColor = False
        Me.nbtUp.VeryRound = False
        '
        'nlvStaffs
        '
        Me.nlvStaffs.AllowDrop = True
        Me.nlvStaffs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvStaffs.AutoSizeColumns = True
        Me.nlvStaffs.BackColor = System.Drawing.Color.White
        Me.nlvStaffs.BackgroundImage = CType(resources.GetObject("nlvStaffs.BackgroundImage"), System.Drawing.Image)
        Me.nlvStaffs.BackgroundImageTiled = True
        Me.nlvStaffs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvStaffs.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvStaffs.FontPaddingPoints = 8.0!
        Me.nlvStaffs.ForceLeftAlign = True
        Me.nlvStaffs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlvStaffs.HideHeaders = True
        Me.nlvStaffs.HideSelection = False
        Me.nlvStaffs.Location = New System.Drawing.Point(24, 105)
        Me.nlvStaffs.MultiSelect = False
        Me.nlvStaffs.Name = "nlvStaffs"
        Me.nlvStaffs.Size = New System.Drawing.Size(297, 335)
        Me.nlvStaffs.TabIndex = 172
        Me.nlvStaffs.UseCompatibleStateImageBehavior = False
        Me.nlvStaffs.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvStaffs.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nlbtClear
        '
        Me.nlbtClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtClear.FlatAppearance.BorderSize = 0
        Me.nlbtClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtClear.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtClear.Highlight = True
        Me.nlbtClear.InvertBorder = True
        Me.nlbtClear.Location = New System.Drawing.Point(20, 458)
        Me.nlbtClear.Name = "nlbtClear"
        Me.nlbtClear.OverrideButtonColours = False
        Me.nlbtClear.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtClear.Size = New System.Drawing.Size(115, 33)
        Me.nlbtClear.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtClear.TabIndex = 179
        Me.nlbtClear.Text = "Clear"
        Me.nlbtClear.UseVisualStyleBackColor = False
        Me.nlbtClear.VeryRound = False
        '
        'frmNewLookSortStaffMemberOrder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(388, 506)
        Me.ControlBox = False
        Me.Controls.Add(Me.nlbtClear)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtDown)
        Me.Controls.Add(Me.nbtUp)
        Me.Controls.Add(Me.nlvStaffs)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookSortStaffMemberOrder"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookSortStaffMemberOrder"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents nbtDown As WelroDex.NewButton
    Friend WithEvents nbtUp As WelroDex.NewButton
    Friend WithEvents nlvStaffs As WelroDex.NewListView
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nlbtClear As WelroDex.NewButton
End Class
End Namespace

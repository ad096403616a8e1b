Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookStaffLocations_API
    Inherits WelroDex.frmStaffLoc_API

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookStaffLocations_API))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nlchkRestrict = New WelroDex.NewGroupCheck()
        Me.nlchkAbbreviatedNames = New WelroDex.NewGroupCheck()
        Me.nlgrdAbbeiviatedNames = New WelroDex.NewuctGrid()
        Me.nlgrdLocations = New WelroDex.NewuctGrid()
        Me.nlchkAllowClock = New WelroDex.NewCheckBox()
        Me.chkRestrict.SuspendLayout()
        Me.chkAbbrev.SuspendLayout()
        Me.nlchkRestrict.SuspendLayout()
        Me.nlchkAbbreviatedNames.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkRestrict
        '
        Me.chkRestrict.Location = New System.Drawing.Point(100, 100)
        Me.chkRestrict.Size = New System.Drawing.Size(95, 13)
        Me.chkRestrict.Visible = False
        Me.chkRestrict.Controls.SetChildIndex(Me.grdLocations, 0)
        Me.chkRestrict.Controls.SetChildIndex(Me.chkAbbrev, 0)
        Me.chkRestrict.Controls.SetChildIndex(Me.chkAllowInterSiteClocks, 0)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(195, 113)
        Me.btnOK.Size = New System.Drawing.Size(0, 0)
        Me.btnOK.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(195, 113)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'grdLocations
        '
        Me.grdLocations.Size = New System.Drawing.Size(76, 0)
        Me.grdLocations.usrAdvanced = ""
        '
        'chkAbbrev
        '
        Me.chkAbbrev.Location = New System.Drawing.Point(10, -132)
        Me.chkAbbrev.Controls.SetChildIndex(Me.grdAbbrev, 0)
        '
        'grdAbbrev
        '
        Me.grdAbbrev.usrAdvanced = ""
        '
        'chkAllowInterSiteClocks
        '
        Me.chkAllowInterSiteClocks.Location = New System.Drawing.Point(-757, 59)
        Me.chkAllowInterSiteClocks.Visible = False
        '
        'NewTitleBar1
        '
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(889, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Location Security"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Quicksand", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(757, 560)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Save and exit"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Quicksand", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(627, 560)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Discard changes"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nlchkRestrict
        '
        Me.nlchkRestrict.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlchkRestrict.Controls.Add(Me.nlchkAbbreviatedNames)
        Me.nlchkRestrict.Controls.Add(Me.nlgrdLocations)
        Me.nlchkRestrict.Controls.Add(Me.nlchkAllowClock)
        Me.nlchkRestrict.Font = New System.Drawing.Font("Quicksand", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkRestrict.HideContainer = False
        Me.nlchkRestrict.Location = New System.Drawing.Point(8, 107)
        Me.nlchkRestrict.Margin = New System.Windows.Forms.Padding(4)
        Me.nlchkRestrict.Name = "nlchkRestrict"
        Me.nlchkRestrict.Size = New System.Drawing.Size(881, 432)
        Me.nlchkRestrict.TabIndex = 79
        Me.nlchkRestrict.Text = ""
        '
        'nlchkAbbreviatedNames
        '
        Me.nlchkAbbreviatedNames.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlchkAbbreviatedNames.Controls.Add(Me.nlgrdAbbeiviatedNames)
        Me.nlchkAbbreviatedNames.Font = New System.Drawing.Font("Quicksand", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkAbbreviatedNames.HideContainer = False
        Me.nlchkAbbreviatedNames.Location = New System.Drawing.Point(4, 244)
        Me.nlchkAbbreviatedNames.Margin = New System.Windows.Forms.Padding(4)
        Me.nlchkAbbreviatedNames.Name = "nlchkAbbreviatedNames"
        Me.nlchkAbbreviatedNames.Size = New System.Drawing.Size(432, 188)
        Me.nlchkAbbreviatedNames.TabIndex = 8
        Me.nlchkAbbreviatedNames.Text = ""
        '
        'nlgrdAbbeiviatedNames
        '
        Me.nlgrdAbbeiviatedNames.FontForDisplay = New System.Drawing.Font("Quicksand", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlgrdAbbeiviatedNames.Location = New System.Drawing.Point(22, 61)
        Me.nlgrdAbbeiviatedNames.Margin = New System.Windows.Forms.Padding(48, 29, 48, 29)
        Me.nlgrdAbbeiviatedNames.Name = "nlgrdAbbeiviatedNames"
        Me.nlgrdAbbeiviatedNames.Size = New System.Drawing.Size(396, 116)
        Me.nlgrdAbbeiviatedNames.TabIndex = 10
        Me.nlgrdAbbeiviatedNames.usrAdvanced = ""
        Me.nlgrdAbbeiviatedNames.usrAllowColumnSort = False
        Me.nlgrdAbbeiviatedNames.usrAllowMultiSelect = False
        Me.nlgrdAbbeiviatedNames.usrAllowRowDrag = False
        Me.nlgrdAbbeiviatedNames.usrColHeaderHeight = 35
        Me.nlgrdAbbeiviatedNames.usrColWidthIsPercentage = True
        Me.nlgrdAbbeiviatedNames.usrFrozenColumnCount = 0
        Me.nlgrdAbbeiviatedNames.usrIncludeCommasInNumericValues = False
        Me.nlgrdAbbeiviatedNames.usrRowHeaderWidth = 20
        Me.nlgrdAbbeiviatedNames.usrRowHeight = 35
        Me.nlgrdAbbeiviatedNames.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.nlgrdAbbeiviatedNames.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nlgrdLocations
        '
        Me.nlgrdLocations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlgrdLocations.FontForDisplay = New System.Drawing.Font("Quicksand", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlgrdLocations.Location = New System.Drawing.Point(30, 47)
        Me.nlgrdLocations.Margin = New System.Windows.Forms.Padding(32, 21, 32, 21)
        Me.nlgrdLocations.Name = "nlgrdLocations"
        Me.nlgrdLocations.Size = New System.Drawing.Size(834, 197)
        Me.nlgrdLocations.TabIndex = 9
        Me.nlgrdLocations.usrAdvanced = ""
        Me.nlgrdLocations.usrAllowColumnSort = False
        Me.nlgrdLocations.usrAllowMultiSelect = False
        Me.nlgrdLocations.usrAllowRowDrag = False
        Me.nlgrdLocations.usrColHeaderHeight = 35
        Me.nlgrdLocations.usrColWidthIsPercentage = True
        Me.nlgrdLocations.usrFrozenColumnCount = 0
        Me.nlgrdLocations.usrIncludeCommasInNumericValues = False
        Me.nlgrdLocations.usrRowHeaderWidth = 20
        Me.nlgrdLocations.usrRowHeight = 35
        Me.nlgrdLocations.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.nlgrdLocations.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nlchkAllowClock
        '
        Me.nlchkAllowClock.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlchkAllowClock.AutoSize = True
        Me.nlchkAllowClock.BackColor = System.Drawing.Color.Transparent
        Me.nlchkAllowClock.Font = New System.Drawing.Font("Quicksand", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkAllowClock.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkAllowClock.Highlight = False
        Me.nlchkAllowClock.Location = New System.Drawing.Point(439, 389)
        Me.nlchkAllowClock.Name = "nlchkAllowClock"
        Me.nlchkAllowClock.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkAllowClock.Size = New System.Drawing.Size(439, 33)
        Me.nlchkAllowClock.TabIndex = 10
        Me.nlchkAllowClock.Text = "Allow Access to Clock Module"
        Me.nlchkAllowClock.UseVisualStyleBackColor = False
        '
        'frmNewLookStaffLocations_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(895, 613)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlchkRestrict)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmNewLookStaffLocations_API"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "Location Security"
        Me.Controls.SetChildIndex(Me.nlchkRestrict, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.chkRestrict, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.chkRestrict.ResumeLayout(False)
        Me.chkRestrict.PerformLayout()
        Me.chkAbbrev.ResumeLayout(False)
        Me.chkAbbrev.PerformLayout()
        Me.nlchkRestrict.ResumeLayout(False)
        Me.nlchkRestrict.PerformLayout()
        Me.nlchkAbbreviatedNames.ResumeLayout(False)
        Me.nlchkAbbreviatedNames.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nlchkRestrict As WelroDex.NewGroupCheck
    Friend WithEvents nlchkAbbreviatedNames As WelroDex.NewGroupCheck
    Friend WithEvents nlgrdLocations As WelroDex.NewuctGrid
    Friend WithEvents nlgrdAbbeiviatedNames As WelroDex.NewuctGrid
    Friend WithEvents nlchkAllowClock As WelroDex.NewCheckBox
End Class
End Namespace

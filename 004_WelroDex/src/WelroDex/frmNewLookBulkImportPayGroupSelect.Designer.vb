Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookBulkImportPayGroupSelect
    Inherits WelroDex.frmBulkImportPayGroupSelect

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookBulkImportPayGroupSelect))
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.ngrdStaff = New WelroDex.NewFlexGrid()
        Me.nlblPayGroup = New WelroDex.NewLabel()
        Me.nlcbPayGroup = New WelroDex.NewCombo()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ngrdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdStaff
        '
        Me.grdStaff.Location = New System.Drawing.Point(100, 100)
        Me.grdStaff.Rows.DefaultSize = 19
        Me.grdStaff.Size = New System.Drawing.Size(0, 0)
        Me.grdStaff.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(0, 0)
        Me.btnOK.Visible = False
        '
        'cbPayGroups
        '
        Me.cbPayGroups.Location = New System.Drawing.Point(100, 100)
        Me.cbPayGroups.Size = New System.Drawing.Size(0, 21)
        Me.cbPayGroups.Visible = False
        '
        'lblPayGroup
        '
        Me.lblPayGroup.Location = New System.Drawing.Point(100, 100)
        Me.lblPayGroup.Visible = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font(Global.My.Resources.Resources.DefaultFontNormal, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = False
        Me.nbtDone.Location = New System.Drawing.Point(891, 733)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 74
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(Global.My.Resources.Resources.DefaultFontNormal, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(770, 733)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 83
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1029, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = "Pay Group"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'ngrdStaff
        '
        Me.ngrdStaff.BackColor = System.Drawing.Color.White
        Me.ngrdStaff.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.ngrdStaff.ColumnInfo = resources.GetString("ngrdStaff.ColumnInfo")
        Me.ngrdStaff.Font = New System.Drawing.Font(Global.My.Resources.Resources.DefaultFontNormal, 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrdStaff.Location = New System.Drawing.Point(21, 128)
        Me.ngrdStaff.Name = "ngrdStaff"
        Me.ngrdStaff.Rows.DefaultSize = 23
        Me.ngrdStaff.Rows.MinSize = 35
        Me.ngrdStaff.Size = New System.Drawing.Size(997, 588)
        Me.ngrdStaff.StyleInfo = resources.GetString("ngrdStaff.StyleInfo")
        Me.ngrdStaff.TabIndex = 85
        Me.ngrdStaff.Tree.LineColor = System.Drawing.Color.Empty
        Me.ngrdStaff.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'nlblPayGroup
        '
        Me.nlblPayGroup.AutoSize = True
        Me.nlblPayGroup.Font = New System.Drawing.Font(Global.My.Resources.Resources.DefaultFontNormal, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblPayGroup.Location = New System.Drawing.Point(49, 85)
        Me.nlblPayGroup.Name = "nlblPayGroup"
        Me.nlblPayGroup.Size = New System.Drawing.Size(185, 18)
        Me.nlblPayGroup.TabIndex = 86
        Me.nlblPayGroup.Text = "Select Staff To Bulk Import"
        '
        'nlcbPayGroup
        '
        Me.nlcbPayGroup.CheckBoxes = False
        Me.nlcbPayGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcbPayGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcbPayGroup.Font = New System.Drawing.Font(Global.My.Resources.Resources.DefaultFontNormal, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcbPayGroup.ForceAtLeastOneCheck = False
        Me.nlcbPayGroup.ForceRounded = False
        Me.nlcbPayGroup.FormattingEnabled = True
        Me.nlcbPayGroup.Highlight = False
        Me.nlcbPayGroup.InvertBorder = False
        Me.nlcbPayGroup.Location = New System.Drawing.Point(252, 76)
        Me.nlcbPayGroup.Name = "nlcbPayGroup"
        Me.nlcbPayGroup.PopupThreshold = 0
        Me.nlcbPayGroup.Size = New System.Drawing.Size(217, 33)
        Me.nlcbPayGroup.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcbPayGroup.TabIndex = 87
        Me.nlcbPayGroup.TextDisplayPrefix = "Select Pay Group:"
        '
        'frmNewLookBulkImportPayGroupSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1035, 790)
        Me.Controls.Add(Me.nlcbPayGroup)
        Me.Controls.Add(Me.nlblPayGroup)
        Me.Controls.Add(Me.ngrdStaff)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtDone)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookBulkImportPayGroupSelect"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookBulkImportPayGroupSelect"
        Me.Controls.SetChildIndex(Me.grdStaff, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.cbPayGroups, 0)
        Me.Controls.SetChildIndex(Me.lblPayGroup, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.ngrdStaff, 0)
        Me.Controls.SetChildIndex(Me.nlblPayGroup, 0)
        Me.Controls.SetChildIndex(Me.nlcbPayGroup, 0)
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ngrdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents ngrdStaff As WelroDex.NewFlexGrid
    Friend WithEvents nlblPayGroup As WelroDex.NewLabel
    Friend WithEvents nlcbPayGroup As WelroDex.NewCombo
End Class
End Namespace

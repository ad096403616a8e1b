Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookImportOptAllow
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookImportOptAllow))
        Me.nbtDone = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.NewTitleBar1 = New NewTitleBar()
        Me.nlchkCheckUncheckAll = New NewCheckBox()
        Me.uctGridImport = New WelroDex.NewuctGrid()
        Me.SuspendLayout()
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = False
        Me.nbtDone.Location = New System.Drawing.Point(658, 578)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = NewButton.NewButtonStyle.NORMAL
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
        Me.nbtCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(537, 578)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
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
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(796, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = "Optional Allowances Setup"
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlchkCheckUncheckAll
        '
        Me.nlchkCheckUncheckAll.AutoSize = True
        Me.nlchkCheckUncheckAll.BackColor = System.Drawing.Color.Transparent
        Me.nlchkCheckUncheckAll.Checked = True
        Me.nlchkCheckUncheckAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkCheckUncheckAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkCheckUncheckAll.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkCheckUncheckAll.Highlight = False
        Me.nlchkCheckUncheckAll.Location = New System.Drawing.Point(20, 76)
        Me.nlchkCheckUncheckAll.Name = "nlchkCheckUncheckAll"
        Me.nlchkCheckUncheckAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkCheckUncheckAll.Size = New System.Drawing.Size(207, 33)
        Me.nlchkCheckUncheckAll.TabIndex = 86
        Me.nlchkCheckUncheckAll.Text = "Select Or Unselect All"
        Me.nlchkCheckUncheckAll.UseVisualStyleBackColor = False
        '
        'uctGridImport
        '
        Me.uctGridImport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uctGridImport.AutoResizeColumns = False
        Me.uctGridImport.BackColor = System.Drawing.Color.White
        Me.uctGridImport.FontForDisplay = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.uctGridImport.ForeColor = System.Drawing.Color.Black
        Me.uctGridImport.Location = New System.Drawing.Point(17, 115)
        Me.uctGridImport.Name = "uctGridImport"
        Me.uctGridImport.Size = New System.Drawing.Size(769, 446)
        Me.uctGridImport.TabIndex = 85
        Me.uctGridImport.usrAdvanced = StringTable.StringTable.GetMessageText(871932)
        Me.uctGridImport.usrAllowColumnSort = False
        Me.uctGridImport.usrAllowMultiSelect = False
        Me.uctGridImport.usrAllowRowDrag = False
        Me.uctGridImport.usrColHeaderHeight = 35
        Me.uctGridImport.usrColWidthIsPercentage = True
        Me.uctGridImport.usrFrozenColumnCount = 0
        Me.uctGridImport.usrIncludeCommasInNumericValues = False
        Me.uctGridImport.usrRowHeaderWidth = 0
        Me.uctGridImport.usrRowHeight = 35
        Me.uctGridImport.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.uctGridImport.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'frmNewLookImportOptAllow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(802, 635)
        Me.Controls.Add(Me.nlchkCheckUncheckAll)
        Me.Controls.Add(Me.uctGridImport)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtDone)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookImportOptAllow"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookImportOptAllow"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nlchkCheckUncheckAll As NewCheckBox
    Friend WithEvents uctGridImport As NewuctGrid
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookExportForPayroll
    Inherits frmStaffSelectExport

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookExportForPayroll))
        Me.nbtExport = New WelroDex.NewButton()
        Me.nbtClose = New WelroDex.NewButton()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nlvStaff = New WelroDex.NewListView()
        Me.nckCheckUncheckAll = New WelroDex.NewCheckBox()
        Me.nckExportToFile = New WelroDex.NewCheckBox()
        Me.SuspendLayout()
        '
        'lvwStaff
        '
        Me.lvwStaff.Location = New System.Drawing.Point(100, 100)
        Me.lvwStaff.Size = New System.Drawing.Size(0, 0)
        Me.lvwStaff.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(100, 100)
        Me.btnClose.Size = New System.Drawing.Size(0, 0)
        Me.btnClose.Visible = False
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(100, 100)
        Me.btnExport.Size = New System.Drawing.Size(0, 0)
        Me.btnExport.Visible = False
        '
        'chkSelectUnselectAll
        '
        Me.chkSelectUnselectAll.Location = New System.Drawing.Point(100, 100)
        Me.chkSelectUnselectAll.Visible = False
        '
        'chkExportToFile
        '
        Me.chkExportToFile.Location = New System.Drawing.Point(100, 100)
        Me.chkExportToFile.Visible = False
        '
        'nbtExport
        '
        Me.nbtExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtExport.FlatAppearance.BorderSize = 0
        Me.nbtExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtExport.Highlight = True
        Me.nbtExport.InvertBorder = False
        Me.nbtExport.Location = New System.Drawing.Point(656, 543)
        Me.nbtExport.Name = "nbtExport"
        Me.nbtExport.OverrideButtonColours = False
        Me.nbtExport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtExport.Size = New System.Drawing.Size(115, 33)
        Me.nbtExport.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtExport.TabIndex = 74
        Me.nbtExport.Text = "&Export"
        Me.nbtExport.UseVisualStyleBackColor = False
        Me.nbtExport.VeryRound = False
        '
        'nbtClose
        '
        Me.nbtClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtClose.FlatAppearance.BorderSize = 0
        Me.nbtClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtClose.Highlight = False
        Me.nbtClose.InvertBorder = True
        Me.nbtClose.Location = New System.Drawing.Point(535, 543)
        Me.nbtClose.Name = "nbtClose"
        Me.nbtClose.OverrideButtonColours = False
        Me.nbtClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtClose.Size = New System.Drawing.Size(115, 33)
        Me.nbtClose.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtClose.TabIndex = 83
        Me.nbtClose.Text = "C&lose"
        Me.nbtClose.UseVisualStyleBackColor = False
        Me.nbtClose.VeryRound = False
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
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = "Select Export Options"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlvStaff
        '
        Me.nlvStaff.AutoSizeColumns = True
        Me.nlvStaff.BackColor = System.Drawing.Color.White
        Me.nlvStaff.BackgroundImage = CType(resources.GetObject("nlvStaff.BackgroundImage"), System.Drawing.Image)
        Me.nlvStaff.BackgroundImageTiled = True
        Me.nlvStaff.BorderColor = Nothing
        Me.nlvStaff.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvStaff.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvStaff.FontPaddingPoints = 8.0!
        Me.nlvStaff.ForceLeftAlign = False
        Me.nlvStaff.HideHeaders = False
        Me.nlvStaff.HideSelection = False
        Me.nlvStaff.Location = New System.Drawing.Point(6, 115)
        Me.nlvStaff.MultiSelect = False
        Me.nlvStaff.Name = "nlvStaff"
        Me.nlvStaff.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.nlvStaff.Size = New System.Drawing.Size(788, 422)
        Me.nlvStaff.TabIndex = 85
        Me.nlvStaff.TopBorderColor = Nothing
        Me.nlvStaff.UseCompatibleStateImageBehavior = False
        Me.nlvStaff.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvStaff.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nckCheckUncheckAll
        '
        Me.nckCheckUncheckAll.AutoSize = True
        Me.nckCheckUncheckAll.BackColor = System.Drawing.Color.Transparent
        Me.nckCheckUncheckAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckCheckUncheckAll.ForeColor = System.Drawing.Color.Transparent
        Me.nckCheckUncheckAll.Highlight = False
        Me.nckCheckUncheckAll.Location = New System.Drawing.Point(17, 76)
        Me.nckCheckUncheckAll.Name = "nckCheckUncheckAll"
        Me.nckCheckUncheckAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckCheckUncheckAll.Size = New System.Drawing.Size(183, 33)
        Me.nckCheckUncheckAll.TabIndex = 86
        Me.nckCheckUncheckAll.Text = "Check /Uncheck All"
        Me.nckCheckUncheckAll.UseVisualStyleBackColor = False
        '
        'nckExportToFile
        '
        Me.nckExportToFile.AutoSize = True
        Me.nckExportToFile.BackColor = System.Drawing.Color.Transparent
        Me.nckExportToFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckExportToFile.ForeColor = System.Drawing.Color.Transparent
        Me.nckExportToFile.Highlight = False
        Me.nckExportToFile.Location = New System.Drawing.Point(631, 76)
        Me.nckExportToFile.Name = "nckExportToFile"
        Me.nckExportToFile.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckExportToFile.Size = New System.Drawing.Size(140, 33)
        Me.nckExportToFile.TabIndex = 87
        Me.nckExportToFile.Text = "Export to File"
        Me.nckExportToFile.UseVisualStyleBackColor = False
        '
        'frmNewLookExportForPayroll
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.nckExportToFile)
        Me.Controls.Add(Me.nckCheckUncheckAll)
        Me.Controls.Add(Me.nlvStaff)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtClose)
        Me.Controls.Add(Me.nbtExport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookExportForPayroll"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Controls.SetChildIndex(Me.nbtExport, 0)
        Me.Controls.SetChildIndex(Me.nbtClose, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nlvStaff, 0)
        Me.Controls.SetChildIndex(Me.nckCheckUncheckAll, 0)
        Me.Controls.SetChildIndex(Me.nckExportToFile, 0)
        Me.Controls.SetChildIndex(Me.lvwStaff, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.btnExport, 0)
        Me.Controls.SetChildIndex(Me.chkSelectUnselectAll, 0)
        Me.Controls.SetChildIndex(Me.chkExportToFile, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nbtExport As NewButton
    Friend WithEvents nbtClose As NewButton
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nlvStaff As WelroDex.NewListView
    Friend WithEvents nckCheckUncheckAll As WelroDex.NewCheckBox
    Friend WithEvents nckExportToFile As WelroDex.NewCheckBox
End Class
End Namespace

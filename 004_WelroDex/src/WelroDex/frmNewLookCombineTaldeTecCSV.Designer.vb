Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookCombineTaldeTecCSV
    Inherits WelroDex.frmCombineTaldeTecCSV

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookCombineTaldeTecCSV))
        Me.pnlNLWrapper = New System.Windows.Forms.Panel()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.nlgrdFiles = New WelroDex.NewFlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.nllblFolder = New WelroDex.NewLabel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nlbtnClose = New WelroDex.NewButton()
        Me.nlbtnMerge = New WelroDex.NewButton()
        Me.nltxtResult = New WelroDex.NewTextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.nllblNewfile = New WelroDex.NewLabel()
        Me.NewTitleBar2 = New WelroDex.NewTitleBar()
        Me.nlchkShowAllfiles = New WelroDex.NewCheckBox()
        Me.pnlWrapper.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFolderName.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlNLWrapper.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.nlgrdFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlWrapper
        '
        Me.pnlWrapper.Location = New System.Drawing.Point(13, 388)
        Me.pnlWrapper.Size = New System.Drawing.Size(882, 135)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Size = New System.Drawing.Size(882, 135)
        Me.SplitContainer1.SplitterDistance = 449
        '
        'btnMerge
        '
        Me.btnMerge.Location = New System.Drawing.Point(347, 109)
        '
        'grdFiles
        '
        Me.grdFiles.Rows.DefaultSize = 19
        Me.grdFiles.Size = New System.Drawing.Size(449, 78)
        '
        'pnlFolderName
        '
        Me.pnlFolderName.Size = New System.Drawing.Size(449, 57)
        '
        'pnlButtons
        '
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlButtons.Location = New System.Drawing.Point(0, 529)
        Me.pnlButtons.Size = New System.Drawing.Size(907, 49)
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(1208, 14)
        '
        'txtResult
        '
        Me.txtResult.Size = New System.Drawing.Size(416, 35)
        '
        'pnlNLWrapper
        '
        Me.pnlNLWrapper.Controls.Add(Me.SplitContainer2)
        Me.pnlNLWrapper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNLWrapper.Location = New System.Drawing.Point(3, 99)
        Me.pnlNLWrapper.Name = "pnlNLWrapper"
        Me.pnlNLWrapper.Size = New System.Drawing.Size(901, 476)
        Me.pnlNLWrapper.TabIndex = 2
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.nlgrdFiles)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.nlbtnClose)
        Me.SplitContainer2.Panel2.Controls.Add(Me.nlbtnMerge)
        Me.SplitContainer2.Panel2.Controls.Add(Me.nltxtResult)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer2.Size = New System.Drawing.Size(901, 476)
        Me.SplitContainer2.SplitterDistance = 458
        Me.SplitContainer2.TabIndex = 0
        '
        'nlgrdFiles
        '
        Me.nlgrdFiles.BackColor = System.Drawing.Color.White
        Me.nlgrdFiles.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.nlgrdFiles.ColumnInfo = StringTable.StringTable.GetMessageText(443526)
        Me.nlgrdFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlgrdFiles.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlgrdFiles.Location = New System.Drawing.Point(0, 89)
        Me.nlgrdFiles.Name = "nlgrdFiles"
        Me.nlgrdFiles.Rows.DefaultSize = 22
        Me.nlgrdFiles.Rows.MinSize = 35
        Me.nlgrdFiles.Size = New System.Drawing.Size(458, 387)
        Me.nlgrdFiles.StyleInfo = resources.GetString("nlgrdFiles.StyleInfo")
        Me.nlgrdFiles.TabIndex = 1
        Me.nlgrdFiles.Tree.LineColor = System.Drawing.Color.Empty
        Me.nlgrdFiles.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.nlchkShowAllfiles)
        Me.Panel1.Controls.Add(Me.nllblFolder)
        Me.Panel1.Controls.Add(Me.NewLabel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(458, 89)
        Me.Panel1.TabIndex = 0
        '
        'nllblFolder
        '
        Me.nllblFolder.AutoSize = True
        Me.nllblFolder.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblFolder.Location = New System.Drawing.Point(7, 26)
        Me.nllblFolder.Name = "nllblFolder"
        Me.nllblFolder.Size = New System.Drawing.Size(24, 18)
        Me.nllblFolder.TabIndex = 1
        Me.nllblFolder.Text = StringTable.StringTable.GetMessageText(325100)
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(4, 4)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(52, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = StringTable.StringTable.GetMessageText(325110)
        '
        'nlbtnClose
        '
        Me.nlbtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnClose.FlatAppearance.BorderSize = 0
        Me.nlbtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnClose.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnClose.Highlight = False
        Me.nlbtnClose.InvertBorder = False
        Me.nlbtnClose.Location = New System.Drawing.Point(337, 434)
        Me.nlbtnClose.Name = "nlbtnClose"
        Me.nlbtnClose.OverrideButtonColours = False
        Me.nlbtnClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnClose.Size = New System.Drawing.Size(90, 33)
        Me.nlbtnClose.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlbtnClose.TabIndex = 4
        Me.nlbtnClose.Text = StringTable.StringTable.GetMessageText(36414)
        Me.nlbtnClose.UseVisualStyleBackColor = False
        Me.nlbtnClose.VeryRound = False
        '
        'nlbtnMerge
        '
        Me.nlbtnMerge.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbtnMerge.FlatAppearance.BorderSize = 0
        Me.nlbtnMerge.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnMerge.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnMerge.Highlight = False
        Me.nlbtnMerge.InvertBorder = False
        Me.nlbtnMerge.Location = New System.Drawing.Point(6, 434)
        Me.nlbtnMerge.Name = "nlbtnMerge"
        Me.nlbtnMerge.OverrideButtonColours = False
        Me.nlbtnMerge.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnMerge.Size = New System.Drawing.Size(101, 33)
        Me.nlbtnMerge.Style = WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nlbtnMerge.TabIndex = 3
        Me.nlbtnMerge.Text = StringTable.StringTable.GetMessageText(325146)
        Me.nlbtnMerge.UseVisualStyleBackColor = False
        Me.nlbtnMerge.VeryRound = False
        '
        'nltxtResult
        '
        Me.nltxtResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nltxtResult.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtResult.EditMaskActual = Nothing
        Me.nltxtResult.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtResult.HintText = ""
        Me.nltxtResult.Location = New System.Drawing.Point(6, 95)
        Me.nltxtResult.Multiline = True
        Me.nltxtResult.MultilineNewLook = True
        Me.nltxtResult.Name = "nltxtResult"
        Me.nltxtResult.ReadOnly = True
        Me.nltxtResult.ReadOnlyNewLook = False
        Me.nltxtResult.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.nltxtResult.Size = New System.Drawing.Size(414, 333)
        Me.nltxtResult.TabIndex = 2
        Me.nltxtResult.TabStop = False
        Me.nltxtResult.UsePasswordChar = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.nllblNewfile)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(439, 89)
        Me.Panel2.TabIndex = 1
        '
        'nllblNewfile
        '
        Me.nllblNewfile.AutoSize = True
        Me.nllblNewfile.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblNewfile.Location = New System.Drawing.Point(0, 3)
        Me.nllblNewfile.Name = "nllblNewfile"
        Me.nllblNewfile.Size = New System.Drawing.Size(64, 18)
        Me.nllblNewfile.TabIndex = 0
        Me.nllblNewfile.Text = StringTable.StringTable.GetMessageText(443748)
        '
        'NewTitleBar2
        '
        Me.NewTitleBar2.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar2.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar2.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar2.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar2.HighlightOnClick = True
        Me.NewTitleBar2.Icon = CType(resources.GetObject("NewTitleBar2.Icon"), System.Drawing.Image)
        Me.NewTitleBar2.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar2.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar2.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar2.Name = "NewTitleBar2"
        Me.NewTitleBar2.Resizable = True
        Me.NewTitleBar2.RoundedCorners = True
        Me.NewTitleBar2.Size = New System.Drawing.Size(901, 96)
        Me.NewTitleBar2.TabIndex = 73
        Me.NewTitleBar2.Text = StringTable.StringTable.GetMessageText(443834)
        Me.NewTitleBar2.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar2.TitleVisible = True
        '
        'nlchkShowAllfiles
        '
        Me.nlchkShowAllfiles.AutoSize = True
        Me.nlchkShowAllfiles.BackColor = System.Drawing.Color.Transparent
        Me.nlchkShowAllfiles.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkShowAllfiles.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkShowAllfiles.Highlight = False
        Me.nlchkShowAllfiles.Location = New System.Drawing.Point(0, 47)
        Me.nlchkShowAllfiles.Name = "nlchkShowAllfiles"
        Me.nlchkShowAllfiles.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkShowAllfiles.Size = New System.Drawing.Size(135, 33)
        Me.nlchkShowAllfiles.TabIndex = 2
        Me.nlchkShowAllfiles.Text = StringTable.StringTable.GetMessageText(443930)
        Me.nlchkShowAllfiles.UseVisualStyleBackColor = False
        '
        'frmNewLookCombineTaldeTecCSV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(907, 578)
        Me.Controls.Add(Me.pnlNLWrapper)
        Me.Controls.Add(Me.NewTitleBar2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookCombineTaldeTecCSV"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = "frmNewLookCombineTaldeTecCSV"
        Me.Controls.SetChildIndex(Me.NewTitleBar2, 0)
        Me.Controls.SetChildIndex(Me.pnlWrapper, 0)
        Me.Controls.SetChildIndex(Me.pnlButtons, 0)
        Me.Controls.SetChildIndex(Me.pnlNLWrapper, 0)
        Me.pnlWrapper.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.grdFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFolderName.ResumeLayout(False)
        Me.pnlFolderName.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlNLWrapper.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.nlgrdFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlNLWrapper As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents nlgrdFiles As NewFlexGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents nllblFolder As NewLabel
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents nlbtnClose As NewButton
    Friend WithEvents nlbtnMerge As NewButton
    Friend WithEvents nltxtResult As NewTextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents nllblNewfile As NewLabel
    Friend WithEvents NewTitleBar2 As NewTitleBar
    Friend WithEvents nlchkShowAllfiles As NewCheckBox
End Class
End Namespace

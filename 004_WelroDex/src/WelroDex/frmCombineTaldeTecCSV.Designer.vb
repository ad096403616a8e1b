Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCombineTaldeTecCSV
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
        Me.pnlWrapper = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.grdFiles = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlFolderName = New System.Windows.Forms.Panel()
        Me.lblFolder = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnMerge = New System.Windows.Forms.Button()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.lblNewFile = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.chkShowallFiles = New System.Windows.Forms.CheckBox()
        Me.pnlWrapper.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.grdFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFolderName.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlWrapper
        '
        Me.pnlWrapper.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlWrapper.Controls.Add(Me.SplitContainer1)
        Me.pnlWrapper.Location = New System.Drawing.Point(13, 47)
        Me.pnlWrapper.Name = "pnlWrapper"
        Me.pnlWrapper.Size = New System.Drawing.Size(491, 366)
        Me.pnlWrapper.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.grdFiles)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlFolderName)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnMerge)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtResult)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblNewFile)
        Me.SplitContainer1.Size = New System.Drawing.Size(491, 366)
        Me.SplitContainer1.SplitterDistance = 240
        Me.SplitContainer1.TabIndex = 0
        '
        'grdFiles
        '
        Me.grdFiles.ColumnInfo = "10,1,0,0,0,105,Columns:"
        Me.grdFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdFiles.Location = New System.Drawing.Point(0, 83)
        Me.grdFiles.Name = "grdFiles"
        Me.grdFiles.Rows.DefaultSize = 19
        Me.grdFiles.Size = New System.Drawing.Size(240, 283)
        Me.grdFiles.TabIndex = 0
        Me.grdFiles.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlFolderName
        '
        Me.pnlFolderName.Controls.Add(Me.chkShowallFiles)
        Me.pnlFolderName.Controls.Add(Me.lblFolder)
        Me.pnlFolderName.Controls.Add(Me.Label1)
        Me.pnlFolderName.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFolderName.Location = New System.Drawing.Point(0, 0)
        Me.pnlFolderName.Name = "pnlFolderName"
        Me.pnlFolderName.Size = New System.Drawing.Size(240, 83)
        Me.pnlFolderName.TabIndex = 1
        '
        'lblFolder
        '
        Me.lblFolder.AutoSize = True
        Me.lblFolder.Location = New System.Drawing.Point(4, 27)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(21, 13)
        Me.lblFolder.TabIndex = 1
        Me.lblFolder.Text = "path"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Folder:"
        '
        'btnMerge
        '
        Me.btnMerge.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMerge.Location = New System.Drawing.Point(169, 340)
        Me.btnMerge.Name = "btnMerge"
        Me.btnMerge.Size = New System.Drawing.Size(75, 23)
        Me.btnMerge.TabIndex = 0
        Me.btnMerge.Text = "Merge"
        Me.btnMerge.UseVisualStyleBackColor = True
        '
        'txtResult
        '
        Me.txtResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtResult.Location = New System.Drawing.Point(6, 57)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ReadOnly = True
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtResult.Size = New System.Drawing.Size(238, 266)
        Me.txtResult.TabIndex = 1
        '
        'lblNewFile
        '
        Me.lblNewFile.AutoSize = True
        Me.lblNewFile.Location = New System.Drawing.Point(3, 4)
        Me.lblNewFile.Name = "lblNewFile"
        Me.lblNewFile.Size = New System.Drawing.Size(44, 13)
        Me.lblNewFile.TabIndex = 0
        Me.lblNewFile.Text = "Label2:"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnClose)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 419)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(516, 49)
        Me.pnlButtons.TabIndex = 1
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(429, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Exit"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'chkShowallFiles
        '
        Me.chkShowallFiles.AutoSize = True
        Me.chkShowallFiles.Location = New System.Drawing.Point(7, 57)
        Me.chkShowallFiles.Name = "chkShowallFiles"
        Me.chkShowallFiles.Size = New System.Drawing.Size(88, 17)
        Me.chkShowallFiles.TabIndex = 2
        Me.chkShowallFiles.Text = "Show all files"
        Me.chkShowallFiles.UseVisualStyleBackColor = True
        '
        'frmCombineTaldeTecCSV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(516, 468)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlWrapper)
        Me.Name = "frmCombineTaldeTecCSV"
        Me.Text = "frmCombineTaldeTecCSV"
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
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents pnlWrapper As System.Windows.Forms.Panel
    Public WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Public WithEvents btnMerge As System.Windows.Forms.Button
    Public WithEvents grdFiles As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents pnlFolderName As System.Windows.Forms.Panel
    Public WithEvents lblFolder As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblNewFile As System.Windows.Forms.Label
    Public WithEvents pnlButtons As System.Windows.Forms.Panel
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents chkShowallFiles As System.Windows.Forms.CheckBox
End Class
End Namespace

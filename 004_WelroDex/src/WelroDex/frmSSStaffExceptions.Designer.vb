Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSSStaffExceptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSSStaffExceptions))
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.btnPrint = New WelroDex.NewButton()
        Me.btnCancel = New WelroDex.NewButton()
        Me.btnDone = New WelroDex.NewButton()
        Me.pnlGrid = New System.Windows.Forms.Panel()
        Me.grdExceptions = New WelroDex.NewFlexGrid()
        Me.TitleBar = New WelroDex.NewTitleBar()
        Me.pnlButtons.SuspendLayout()
        Me.pnlGrid.SuspendLayout()
        CType(Me.grdExceptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.Color.White
        Me.pnlButtons.Controls.Add(Me.NewLabel1)
        Me.pnlButtons.Controls.Add(Me.btnPrint)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnDone)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(3, 534)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(894, 63)
        Me.pnlButtons.TabIndex = 1
        '
        'NewLabel1
        '
        Me.NewLabel1.Font = New System.Drawing.Font("FONT_NAME", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(12, 15)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(462, 40)
        Me.NewLabel1.TabIndex = 3
        Me.NewLabel1.Text = "The following staff have not been linked or added." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please resolve these issues by linking or addi" & _
            "ng the staff or by changing their Silk Site."
        Me.NewLabel1.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.FlatAppearance.BorderSize = 0
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrint.Font = New System.Drawing.Font("FONT_NAME", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnPrint.Highlight = False
        Me.btnPrint.InvertBorder = False
        Me.btnPrint.Location = New System.Drawing.Point(500, 15)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.OverrideButtonColours = False
        Me.btnPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnPrint.Size = New System.Drawing.Size(115, 33)
        Me.btnPrint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.btnPrint.TabIndex = 2
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = False
        Me.btnPrint.VeryRound = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("FONT_NAME", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Highlight = False
        Me.btnCancel.InvertBorder = False
        Me.btnCancel.Location = New System.Drawing.Point(643, 15)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.OverrideButtonColours = False
        Me.btnCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnCancel.Size = New System.Drawing.Size(115, 33)
        Me.btnCancel.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.VeryRound = False
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.FlatAppearance.BorderSize = 0
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDone.Font = New System.Drawing.Font("FONT_NAME", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnDone.Highlight = False
        Me.btnDone.InvertBorder = False
        Me.btnDone.Location = New System.Drawing.Point(764, 15)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.OverrideButtonColours = False
        Me.btnDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnDone.Size = New System.Drawing.Size(115, 33)
        Me.btnDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.btnDone.TabIndex = 0
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = False
        Me.btnDone.VeryRound = False
        '
        'pnlGrid
        '
        Me.pnlGrid.Controls.Add(Me.grdExceptions)
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGrid.Location = New System.Drawing.Point(3, 99)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(894, 435)
        Me.pnlGrid.TabIndex = 2
        '
        'grdExceptions
        '
        Me.grdExceptions.BackColor = System.Drawing.Color.White
        Me.grdExceptions.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.grdExceptions.ColumnInfo = "5,1,0,0,0,85,Columns:"
        Me.grdExceptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdExceptions.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdExceptions.Location = New System.Drawing.Point(0, 0)
        Me.grdExceptions.Name = "grdExceptions"
        Me.grdExceptions.Rows.DefaultSize = 22
        Me.grdExceptions.Rows.MinSize = 35
        Me.grdExceptions.Size = New System.Drawing.Size(894, 435)
        Me.grdExceptions.StyleInfo = resources.GetString("grdExceptions.StyleInfo")
        Me.grdExceptions.TabIndex = 0
        Me.grdExceptions.Tree.LineColor = System.Drawing.Color.Empty
        Me.grdExceptions.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'TitleBar
        '
        Me.TitleBar.BackColor = System.Drawing.Color.White
        Me.TitleBar.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.TitleBar.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.TitleBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleBar.HighlightColor = System.Drawing.Color.DarkGray
        Me.TitleBar.HighlightOnClick = True
        Me.TitleBar.Icon = CType(resources.GetObject("TitleBar.Icon"), System.Drawing.Image)
        Me.TitleBar.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.TitleBar.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.TitleBar.Location = New System.Drawing.Point(3, 3)
        Me.TitleBar.Name = "TitleBar"
        Me.TitleBar.Resizable = True
        Me.TitleBar.RoundedCorners = True
        Me.TitleBar.Size = New System.Drawing.Size(894, 96)
        Me.TitleBar.TabIndex = 3
        Me.TitleBar.Text = "Staff Exceptions"
        Me.TitleBar.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.TitleBar.TitleVisible = True
        '
        'frmSSStaffExceptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.pnlGrid)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.TitleBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmSSStaffExceptions"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Staff Exceptions"
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlGrid.ResumeLayout(False)
        CType(Me.grdExceptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlGrid As System.Windows.Forms.Panel
    Friend WithEvents grdExceptions As NewFlexGrid
    Friend WithEvents btnPrint As NewButton
    Friend WithEvents btnCancel As NewButton
    Friend WithEvents btnDone As NewButton
    Friend WithEvents TitleBar As NewTitleBar
    Friend WithEvents NewLabel1 As NewLabel
End Class
End Namespace

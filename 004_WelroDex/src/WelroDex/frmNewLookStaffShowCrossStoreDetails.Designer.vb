Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookStaffShowCrossStoreDetails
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookStaffShowCrossStoreDetails))
        Me.grdMain = New NewuctGrid()
        Me.nbtClose = New NewButton()
        Me.NewTitleBar1 = New NewTitleBar()
        Me.SuspendLayout()
        '
        'grdMain
        '
        Me.grdMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdMain.AutoResizeColumns = False
        Me.grdMain.FontForDisplay = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grdMain.Location = New System.Drawing.Point(21, 77)
        Me.grdMain.Name = "grdMain"
        Me.grdMain.Size = New System.Drawing.Size(694, 427)
        Me.grdMain.TabIndex = 85
        Me.grdMain.usrAdvanced = ""
        Me.grdMain.usrAllowColumnSort = False
        Me.grdMain.usrAllowMultiSelect = False
        Me.grdMain.usrAllowRowDrag = False
        Me.grdMain.usrColHeaderHeight = 35
        Me.grdMain.usrColWidthIsPercentage = True
        Me.grdMain.usrFrozenColumnCount = 1
        Me.grdMain.usrIncludeCommasInNumericValues = False
        Me.grdMain.usrRowHeaderWidth = 0
        Me.grdMain.usrRowHeight = 35
        Me.grdMain.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.grdMain.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nbtClose
        '
        Me.nbtClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtClose.FlatAppearance.BorderSize = 0
        Me.nbtClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtClose.Highlight = True
        Me.nbtClose.InvertBorder = True
        Me.nbtClose.Location = New System.Drawing.Point(600, 510)
        Me.nbtClose.Name = "nbtClose"
        Me.nbtClose.OverrideButtonColours = False
        Me.nbtClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtClose.Size = New System.Drawing.Size(115, 33)
        Me.nbtClose.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtClose.TabIndex = 84
        Me.nbtClose.Text = "Close"
        Me.nbtClose.UseVisualStyleBackColor = False
        Me.nbtClose.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(728, 96)
        Me.NewTitleBar1.TabIndex = 67
        Me.NewTitleBar1.Text = "Show All Cross-Store Details"
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'frmNewLookStaffShowCrossStoreDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(734, 559)
        Me.Controls.Add(Me.grdMain)
        Me.Controls.Add(Me.nbtClose)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookStaffShowCrossStoreDetails"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = "frmNewLookStaffShowCrossStoreDetails"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nbtClose As NewButton
    Friend WithEvents grdMain As NewuctGrid
End Class
End Namespace

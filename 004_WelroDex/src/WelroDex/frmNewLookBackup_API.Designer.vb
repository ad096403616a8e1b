Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookBackup_API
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookBackup_API))
        Me.pbrMain = New WelroDex.NewProgressBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.lvwMain = New WelroDex.NewListView()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'pbrMain
        '
        Me.pbrMain.Location = New System.Drawing.Point(34, 362)
        Me.pbrMain.Name = "pbrMain"
        Me.pbrMain.Size = New System.Drawing.Size(339, 23)
        Me.pbrMain.TabIndex = 85
        Me.pbrMain.Visible = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(269, 419)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 84
        Me.nbtDone.Text = ""
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(139, 419)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 83
        Me.nbtCancel.Text = ""
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'lvwMain
        '
        Me.lvwMain.AutoSizeColumns = True
        Me.lvwMain.BackColor = System.Drawing.Color.White
        Me.lvwMain.BackgroundImage = CType(resources.GetObject("lvwMain.BackgroundImage"), System.Drawing.Image)
        Me.lvwMain.BackgroundImageTiled = True
        Me.lvwMain.BorderColor = Nothing
        Me.lvwMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvwMain.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvwMain.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lvwMain.FontPaddingPoints = 8.0!
        Me.lvwMain.ForceLeftAlign = False
        Me.lvwMain.HideHeaders = False
        Me.lvwMain.HideSelection = False
        Me.lvwMain.Location = New System.Drawing.Point(34, 104)
        Me.lvwMain.MultiSelect = False
        Me.lvwMain.Name = "lvwMain"
        Me.lvwMain.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.lvwMain.Size = New System.Drawing.Size(339, 236)
        Me.lvwMain.TabIndex = 82
        Me.lvwMain.TopBorderColor = Nothing
        Me.lvwMain.UseCompatibleStateImageBehavior = False
        Me.lvwMain.UseLast2CharsOfSubItemAsImageIndex = False
        Me.lvwMain.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(31, 83)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(128, 18)
        Me.NewLabel1.TabIndex = 81
        Me.NewLabel1.Text = "Select Date to Choose"
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(399, 77)
        Me.NewTitleBar1.TabIndex = 73
        Me.NewTitleBar1.Text = "Restore Which Data ?"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Date"
        Me.ColumnHeader1.Width = 309
        '
        'frmNewLookBackup_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(405, 471)
        Me.ControlBox = False
        Me.Controls.Add(Me.pbrMain)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.lvwMain)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 127)
        Me.Name = "frmNewLookBackup_API"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "APIBackup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents lvwMain As NewListView
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents pbrMain As NewProgressBar
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookAuditSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookAuditSelection))
        Me.NewTitleBar1 = New NewTitleBar()
        Me.nbtDone = New NewButton()
        Me.nllvDates = New NewListView()
        Me.rDates = New System.Windows.Forms.ColumnHeader()
        Me.nbtSelect = New NewButton()
        Me.SuspendLayout()
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(364, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Audit Roster"
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(232, 436)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nllvDates
        '
        Me.nllvDates.AutoSizeColumns = True
        Me.nllvDates.BackColor = System.Drawing.Color.White
        Me.nllvDates.BackgroundImage = CType(resources.GetObject("nllvDates.BackgroundImage"), System.Drawing.Image)
        Me.nllvDates.BackgroundImageTiled = True
        Me.nllvDates.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nllvDates.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.rDates})
        Me.nllvDates.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllvDates.FontPaddingPoints = 8.0!
        Me.nllvDates.ForceLeftAlign = False
        Me.nllvDates.HideHeaders = False
        Me.nllvDates.HideSelection = False
        Me.nllvDates.Location = New System.Drawing.Point(27, 105)
        Me.nllvDates.MultiSelect = False
        Me.nllvDates.Name = "nllvDates"
        Me.nllvDates.Size = New System.Drawing.Size(320, 325)
        Me.nllvDates.TabIndex = 79
        Me.nllvDates.UseCompatibleStateImageBehavior = False
        Me.nllvDates.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nllvDates.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'rDates
        '
        Me.rDates.Text = "Text"
        Me.rDates.Width = 320
        '
        'nbtSelect
        '
        Me.nbtSelect.FlatAppearance.BorderSize = 0
        Me.nbtSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtSelect.Highlight = False
        Me.nbtSelect.InvertBorder = False
        Me.nbtSelect.Location = New System.Drawing.Point(40, 436)
        Me.nbtSelect.Name = "nbtSelect"
        Me.nbtSelect.OverrideButtonColours = False
        Me.nbtSelect.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtSelect.Size = New System.Drawing.Size(115, 33)
        Me.nbtSelect.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtSelect.TabIndex = 80
        Me.nbtSelect.Text = "Select"
        Me.nbtSelect.UseVisualStyleBackColor = False
        Me.nbtSelect.VeryRound = False
        '
        'frmNewLookAuditSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(370, 489)
        Me.ControlBox = False
        Me.Controls.Add(Me.nbtSelect)
        Me.Controls.Add(Me.nllvDates)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookAuditSelection"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nllvDates As NewListView
    Friend WithEvents rDates As System.Windows.Forms.ColumnHeader
    Friend WithEvents nbtSelect As NewButton
End Class
End Namespace

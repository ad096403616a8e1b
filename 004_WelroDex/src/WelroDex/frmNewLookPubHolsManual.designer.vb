Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookPubHolsManual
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookPubHolsManual))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nckDay_0 = New WelroDex.NewCheckBox()
        Me.nckDay_1 = New WelroDex.NewCheckBox()
        Me.nckDay_2 = New WelroDex.NewCheckBox()
        Me.nckDay_3 = New WelroDex.NewCheckBox()
        Me.nckDay_4 = New WelroDex.NewCheckBox()
        Me.nckDay_5 = New WelroDex.NewCheckBox()
        Me.nckDay_6 = New WelroDex.NewCheckBox()
        Me.nckDay_13 = New WelroDex.NewCheckBox()
        Me.nckDay_12 = New WelroDex.NewCheckBox()
        Me.nckDay_11 = New WelroDex.NewCheckBox()
        Me.nckDay_10 = New WelroDex.NewCheckBox()
        Me.nckDay_9 = New WelroDex.NewCheckBox()
        Me.nckDay_8 = New WelroDex.NewCheckBox()
        Me.nckDay_7 = New WelroDex.NewCheckBox()
        Me.SuspendLayout()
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(490, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Public Holidays"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(358, 420)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = ""
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(228, 420)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = ""
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nckDay_0
        '
        Me.nckDay_0.AutoSize = True
        Me.nckDay_0.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_0.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_0.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_0.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_0.Highlight = False
        Me.nckDay_0.Location = New System.Drawing.Point(61, 105)
        Me.nckDay_0.Name = "nckDay_0"
        Me.nckDay_0.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_0.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_0.TabIndex = 93
        Me.nckDay_0.Text = ""
        Me.nckDay_0.UseVisualStyleBackColor = False
        '
        'nckDay_1
        '
        Me.nckDay_1.AutoSize = True
        Me.nckDay_1.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_1.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_1.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_1.Highlight = False
        Me.nckDay_1.Location = New System.Drawing.Point(61, 144)
        Me.nckDay_1.Name = "nckDay_1"
        Me.nckDay_1.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_1.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_1.TabIndex = 94
        Me.nckDay_1.Text = ""
        Me.nckDay_1.UseVisualStyleBackColor = False
        '
        'nckDay_2
        '
        Me.nckDay_2.AutoSize = True
        Me.nckDay_2.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_2.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_2.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_2.Highlight = False
        Me.nckDay_2.Location = New System.Drawing.Point(61, 183)
        Me.nckDay_2.Name = "nckDay_2"
        Me.nckDay_2.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_2.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_2.TabIndex = 95
        Me.nckDay_2.Text = ""
        Me.nckDay_2.UseVisualStyleBackColor = False
        '
        'nckDay_3
        '
        Me.nckDay_3.AutoSize = True
        Me.nckDay_3.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_3.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_3.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_3.Highlight = False
        Me.nckDay_3.Location = New System.Drawing.Point(61, 222)
        Me.nckDay_3.Name = "nckDay_3"
        Me.nckDay_3.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_3.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_3.TabIndex = 96
        Me.nckDay_3.Text = ""
        Me.nckDay_3.UseVisualStyleBackColor = False
        '
        'nckDay_4
        '
        Me.nckDay_4.AutoSize = True
        Me.nckDay_4.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_4.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_4.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_4.Highlight = False
        Me.nckDay_4.Location = New System.Drawing.Point(61, 261)
        Me.nckDay_4.Name = "nckDay_4"
        Me.nckDay_4.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_4.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_4.TabIndex = 97
        Me.nckDay_4.Text = ""
        Me.nckDay_4.UseVisualStyleBackColor = False
        '
        'nckDay_5
        '
        Me.nckDay_5.AutoSize = True
        Me.nckDay_5.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_5.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_5.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_5.Highlight = False
        Me.nckDay_5.Location = New System.Drawing.Point(61, 300)
        Me.nckDay_5.Name = "nckDay_5"
        Me.nckDay_5.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_5.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_5.TabIndex = 98
        Me.nckDay_5.Text = ""
        Me.nckDay_5.UseVisualStyleBackColor = False
        '
        'nckDay_6
        '
        Me.nckDay_6.AutoSize = True
        Me.nckDay_6.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_6.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_6.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_6.Highlight = False
        Me.nckDay_6.Location = New System.Drawing.Point(61, 339)
        Me.nckDay_6.Name = "nckDay_6"
        Me.nckDay_6.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_6.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_6.TabIndex = 99
        Me.nckDay_6.Text = ""
        Me.nckDay_6.UseVisualStyleBackColor = False
        '
        'nckDay_13
        '
        Me.nckDay_13.AutoSize = True
        Me.nckDay_13.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_13.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_13.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_13.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_13.Highlight = False
        Me.nckDay_13.Location = New System.Drawing.Point(270, 339)
        Me.nckDay_13.Name = "nckDay_13"
        Me.nckDay_13.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_13.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_13.TabIndex = 106
        Me.nckDay_13.Text = ""
        Me.nckDay_13.UseVisualStyleBackColor = False
        '
        'nckDay_12
        '
        Me.nckDay_12.AutoSize = True
        Me.nckDay_12.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_12.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_12.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_12.Highlight = False
        Me.nckDay_12.Location = New System.Drawing.Point(270, 300)
        Me.nckDay_12.Name = "nckDay_12"
        Me.nckDay_12.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_12.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_12.TabIndex = 105
        Me.nckDay_12.Text = ""
        Me.nckDay_12.UseVisualStyleBackColor = False
        '
        'nckDay_11
        '
        Me.nckDay_11.AutoSize = True
        Me.nckDay_11.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_11.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_11.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_11.Highlight = False
        Me.nckDay_11.Location = New System.Drawing.Point(270, 261)
        Me.nckDay_11.Name = "nckDay_11"
        Me.nckDay_11.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_11.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_11.TabIndex = 104
        Me.nckDay_11.Text = ""
        Me.nckDay_11.UseVisualStyleBackColor = False
        '
        'nckDay_10
        '
        Me.nckDay_10.AutoSize = True
        Me.nckDay_10.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_10.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_10.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_10.Highlight = False
        Me.nckDay_10.Location = New System.Drawing.Point(270, 222)
        Me.nckDay_10.Name = "nckDay_10"
        Me.nckDay_10.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_10.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_10.TabIndex = 103
        Me.nckDay_10.Text = ""
        Me.nckDay_10.UseVisualStyleBackColor = False
        '
        'nckDay_9
        '
        Me.nckDay_9.AutoSize = True
        Me.nckDay_9.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_9.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_9.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_9.Highlight = False
        Me.nckDay_9.Location = New System.Drawing.Point(270, 183)
        Me.nckDay_9.Name = "nckDay_9"
        Me.nckDay_9.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_9.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_9.TabIndex = 102
        Me.nckDay_9.Text = ""
        Me.nckDay_9.UseVisualStyleBackColor = False
        '
        'nckDay_8
        '
        Me.nckDay_8.AutoSize = True
        Me.nckDay_8.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_8.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_8.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_8.Highlight = False
        Me.nckDay_8.Location = New System.Drawing.Point(270, 144)
        Me.nckDay_8.Name = "nckDay_8"
        Me.nckDay_8.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_8.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_8.TabIndex = 101
        Me.nckDay_8.Text = ""
        Me.nckDay_8.UseVisualStyleBackColor = False
        '
        'nckDay_7
        '
        Me.nckDay_7.AutoSize = True
        Me.nckDay_7.BackColor = System.Drawing.Color.Transparent
        Me.nckDay_7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckDay_7.Font = New System.Drawing.Font("Open Sans", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckDay_7.ForeColor = System.Drawing.Color.Transparent
        Me.nckDay_7.Highlight = False
        Me.nckDay_7.Location = New System.Drawing.Point(270, 105)
        Me.nckDay_7.Name = "nckDay_7"
        Me.nckDay_7.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckDay_7.Size = New System.Drawing.Size(169, 33)
        Me.nckDay_7.TabIndex = 100
        Me.nckDay_7.Text = ""
        Me.nckDay_7.UseVisualStyleBackColor = False
        '
        'frmNewLookPubHolsManual
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(496, 473)
        Me.Controls.Add(Me.nckDay_13)
        Me.Controls.Add(Me.nckDay_12)
        Me.Controls.Add(Me.nckDay_11)
        Me.Controls.Add(Me.nckDay_10)
        Me.Controls.Add(Me.nckDay_9)
        Me.Controls.Add(Me.nckDay_8)
        Me.Controls.Add(Me.nckDay_7)
        Me.Controls.Add(Me.nckDay_6)
        Me.Controls.Add(Me.nckDay_5)
        Me.Controls.Add(Me.nckDay_4)
        Me.Controls.Add(Me.nckDay_3)
        Me.Controls.Add(Me.nckDay_2)
        Me.Controls.Add(Me.nckDay_1)
        Me.Controls.Add(Me.nckDay_0)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(100, 100)
        Me.Name = "frmNewLookPubHolsManual"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manage Public Holidays"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nckDay_0 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_1 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_2 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_3 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_4 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_5 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_6 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_13 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_12 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_11 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_10 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_9 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_8 As WelroDex.NewCheckBox
    Friend WithEvents nckDay_7 As WelroDex.NewCheckBox
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookPayLevelsCreate
    Inherits WelroDex.frmPayLevelsCreate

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookPayLevelsCreate))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.ntbPayLevel = New WelroDex.NewTextBox()
        Me.nckAgeBased = New WelroDex.NewCheckBox()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.SuspendLayout()
        '
        'chkAgeBased
        '
        Me.chkAgeBased.Location = New System.Drawing.Point(100, 100)
        Me.chkAgeBased.Visible = False
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(100, 100)
        Me.txtName.Size = New System.Drawing.Size(10, 20)
        Me.txtName.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(-300, -220)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(-300, -220)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(394, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Add Pay Level"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(262, 227)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Add"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(132, 227)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'ntbPayLevel
        '
        Me.ntbPayLevel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbPayLevel.EditMaskActual = Nothing
        Me.ntbPayLevel.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbPayLevel.HintText = ""
        Me.ntbPayLevel.Location = New System.Drawing.Point(60, 126)
        Me.ntbPayLevel.Multiline = True
        Me.ntbPayLevel.MultilineNewLook = False
        Me.ntbPayLevel.Name = "ntbPayLevel"
        Me.ntbPayLevel.ReadOnly = True
        Me.ntbPayLevel.Size = New System.Drawing.Size(158, 33)
        Me.ntbPayLevel.TabIndex = 79
        Me.ntbPayLevel.TabStop = False
        Me.ntbPayLevel.UsePasswordChar = False
        '
        'nckAgeBased
        '
        Me.nckAgeBased.AutoSize = True
        Me.nckAgeBased.BackColor = System.Drawing.Color.Transparent
        Me.nckAgeBased.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckAgeBased.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckAgeBased.ForeColor = System.Drawing.Color.Transparent
        Me.nckAgeBased.Highlight = False
        Me.nckAgeBased.Location = New System.Drawing.Point(50, 165)
        Me.nckAgeBased.Name = "nckAgeBased"
        Me.nckAgeBased.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckAgeBased.Size = New System.Drawing.Size(306, 33)
        Me.nckAgeBased.TabIndex = 80
        Me.nckAgeBased.Text = "Age-based"
        Me.nckAgeBased.UseVisualStyleBackColor = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(57, 105)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(74, 18)
        Me.NewLabel1.TabIndex = 81
        Me.NewLabel1.Text = "Pay Level"
        '
        'frmNewLookPayLevelsCreate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(400, 280)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nckAgeBased)
        Me.Controls.Add(Me.ntbPayLevel)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(400, 280)
        Me.Name = "frmNewLookPayLevelsCreate"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookPayLevelsCreate"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.chkAgeBased, 0)
        Me.Controls.SetChildIndex(Me.txtName, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.ntbPayLevel, 0)
        Me.Controls.SetChildIndex(Me.nckAgeBased, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents ntbPayLevel As WelroDex.NewTextBox
    Friend WithEvents nckAgeBased As WelroDex.NewCheckBox
    Friend WithEvents NewLabel1 As WelroDex.NewLabel

End Class
End Namespace

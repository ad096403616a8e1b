Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookLeaveTemplateSelect
    Inherits frmLeaveTemplateSelect

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookLeaveTemplateSelect))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.nlbClose = New WelroDex.NewButton()
        Me.OkButton2 = New WelroDex.NewButton()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nlcmbleave = New WelroDex.NewCombo()
        Me.nllblinfo = New WelroDex.NewLabel()
        Me.nllblwarning = New WelroDex.NewLabel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(38, 229)
        '
        'lblWarning
        '
        Me.lblWarning.Location = New System.Drawing.Point(39, 150)
        '
        'cmbLeaveType
        '
        Me.cmbLeaveType.Location = New System.Drawing.Point(42, 258)
        Me.cmbLeaveType.Size = New System.Drawing.Size(291, 24)
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(-278, 407)
        '
        'bClose
        '
        Me.bClose.Location = New System.Drawing.Point(-383, 407)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(39, 324)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(729, 118)
        Me.NewTitleBar1.TabIndex = 6
        Me.NewTitleBar1.Text = "New Leave"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.nlbClose)
        Me.Panel1.Controls.Add(Me.OkButton2)
        Me.Panel1.Controls.Add(Me.NewLabel1)
        Me.Panel1.Controls.Add(Me.nlcmbleave)
        Me.Panel1.Controls.Add(Me.nllblinfo)
        Me.Panel1.Controls.Add(Me.nllblwarning)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 121)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(729, 347)
        Me.Panel1.TabIndex = 7
        '
        'nlbClose
        '
        Me.nlbClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbClose.FlatAppearance.BorderSize = 0
        Me.nlbClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbClose.Highlight = False
        Me.nlbClose.InvertBorder = False
        Me.nlbClose.Location = New System.Drawing.Point(427, 302)
        Me.nlbClose.Name = "nlbClose"
        Me.nlbClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbClose.Size = New System.Drawing.Size(135, 33)
        Me.nlbClose.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nlbClose.TabIndex = 5
        Me.nlbClose.Text = "Close"
        Me.nlbClose.UseVisualStyleBackColor = False
        Me.nlbClose.VeryRound = False
        '
        'OkButton2
        '
        Me.OkButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton2.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton2.FlatAppearance.BorderSize = 0
        Me.OkButton2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OkButton2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.OkButton2.Highlight = True
        Me.OkButton2.InvertBorder = False
        Me.OkButton2.Location = New System.Drawing.Point(594, 302)
        Me.OkButton2.Name = "nlbOk"
        Me.OkButton2.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.OkButton2.Size = New System.Drawing.Size(115, 33)
        Me.OkButton2.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.OkButton2.TabIndex = 4
        Me.OkButton2.Text = "OK"
        Me.OkButton2.UseVisualStyleBackColor = False
        Me.OkButton2.VeryRound = False
        '
        'NewLabel1
        '
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(22, 189)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(447, 61)
        Me.NewLabel1.TabIndex = 3
        Me.NewLabel1.Text = "Select a Leave Policy:"
        '
        'nlcmbleave
        '
        Me.nlcmbleave.CheckBoxes = False
        Me.nlcmbleave.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcmbleave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcmbleave.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcmbleave.ForceRounded = False
        Me.nlcmbleave.FormattingEnabled = True
        Me.nlcmbleave.Highlight = False
        Me.nlcmbleave.InvertBorder = False
        Me.nlcmbleave.Location = New System.Drawing.Point(26, 133)
        Me.nlcmbleave.Name = "nlcmbleave"
        Me.nlcmbleave.Size = New System.Drawing.Size(333, 37)
        Me.nlcmbleave.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcmbleave.TabIndex = 2
        Me.nlcmbleave.TextDisplayPrefix = ""
        '
        'nllblinfo
        '
        Me.nllblinfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblinfo.Location = New System.Drawing.Point(22, 76)
        Me.nllblinfo.Name = "nllblinfo"
        Me.nllblinfo.Size = New System.Drawing.Size(630, 53)
        Me.nllblinfo.TabIndex = 1
        Me.nllblinfo.Text = ""
        '
        'nllblwarning
        '
        Me.nllblwarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblwarning.Location = New System.Drawing.Point(22, 15)
        Me.nllblwarning.Name = "nllblwarning"
        Me.nllblwarning.Size = New System.Drawing.Size(656, 61)
        Me.nllblwarning.TabIndex = 0
        Me.nllblwarning.Text = ""
        '
        'frmNewLookLeaveTemplateSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(735, 471)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2400, 1300)
        Me.MinimumSize = New System.Drawing.Size(200, 168)
        Me.Name = "frmNewLookLeaveTemplateSelect"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Controls.SetChildIndex(Me.lblInfo, 0)
        Me.Controls.SetChildIndex(Me.lblWarning, 0)
        Me.Controls.SetChildIndex(Me.cmbLeaveType, 0)
        Me.Controls.SetChildIndex(Me.OkButton, 0)
        Me.Controls.SetChildIndex(Me.bClose, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents nlbClose As NewButton
    Friend WithEvents OkButton2 As NewButton
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents nlcmbleave As NewCombo
    Friend WithEvents nllblinfo As NewLabel
    Friend WithEvents nllblwarning As NewLabel
End Class
End Namespace

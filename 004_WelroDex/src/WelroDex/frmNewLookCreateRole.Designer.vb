Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookCreateRole
    Inherits frmCreateRole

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookCreateRole))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nbtBackground = New WelroDex.NewButton()
        Me.nbtText = New WelroDex.NewButton()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.ntbName = New WelroDex.NewTextBox()
        Me.nlbTitle = New WelroDex.NewLabel()
        Me.ncoMYOBJob = New WelroDex.NewCombo()
        Me.ntbMYOBJob = New WelroDex.NewTextBox()
        Me.nlbTitleParallel = New WelroDex.NewLabel()
        Me.ncoParallelMYOBJob = New WelroDex.NewCombo()
        Me.ntbParallelMYOBJob = New WelroDex.NewTextBox()
        Me.SuspendLayout()
        '
        '_btnBGColour
        '
        Me._btnBGColour.Location = New System.Drawing.Point(-175, -164)
        Me._btnBGColour.Size = New System.Drawing.Size(10, 10)
        Me._btnBGColour.Visible = False
        '
        'btnTextColour
        '
        Me.btnTextColour.Location = New System.Drawing.Point(-175, -164)
        Me.btnTextColour.Size = New System.Drawing.Size(10, 10)
        Me.btnTextColour.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(-175, -164)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(-175, -164)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Size = New System.Drawing.Size(10, 10)
        Me.Label1.Visible = False
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(100, 100)
        Me.txtName.Size = New System.Drawing.Size(10, 20)
        Me.txtName.Visible = False
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(100, 100)
        Me.lblTitle.Size = New System.Drawing.Size(10, 20)
        Me.lblTitle.Visible = False
        '
        'cboXeroTrack
        '
        Me.cboXeroTrack.Location = New System.Drawing.Point(100, 100)
        Me.cboXeroTrack.Size = New System.Drawing.Size(10, 21)
        '
        'txtMYOBJob
        '
        Me.txtMYOBJob.Location = New System.Drawing.Point(100, 100)
        Me.txtMYOBJob.Size = New System.Drawing.Size(10, 20)
        Me.txtMYOBJob.Visible = False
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(519, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Create Role..."
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(387, 283)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(257, 283)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nbtBackground
        '
        Me.nbtBackground.FlatAppearance.BorderSize = 0
        Me.nbtBackground.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtBackground.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtBackground.Highlight = False
        Me.nbtBackground.InvertBorder = True
        Me.nbtBackground.Location = New System.Drawing.Point(66, 226)
        Me.nbtBackground.Name = "nbtBackground"
        Me.nbtBackground.OverrideButtonColours = False
        Me.nbtBackground.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtBackground.Size = New System.Drawing.Size(200, 33)
        Me.nbtBackground.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtBackground.TabIndex = 79
        Me.nbtBackground.Text = ""
        Me.nbtBackground.UseVisualStyleBackColor = False
        Me.nbtBackground.VeryRound = False
        '
        'nbtText
        '
        Me.nbtText.FlatAppearance.BorderSize = 0
        Me.nbtText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtText.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtText.Highlight = False
        Me.nbtText.InvertBorder = False
        Me.nbtText.Location = New System.Drawing.Point(272, 226)
        Me.nbtText.Name = "nbtText"
        Me.nbtText.OverrideButtonColours = False
        Me.nbtText.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtText.Size = New System.Drawing.Size(200, 33)
        Me.nbtText.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtText.TabIndex = 80
        Me.nbtText.Text = "Name (Rand)"
        Me.nbtText.UseVisualStyleBackColor = False
        Me.nbtText.VeryRound = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(61, 95)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(49, 18)
        Me.NewLabel1.TabIndex = 81
        Me.NewLabel1.Text = "Role Type"
        '
        'ntbName
        '
        Me.ntbName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbName.EditMaskActual = Nothing
        Me.ntbName.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbName.HintText = ""
        Me.ntbName.Location = New System.Drawing.Point(64, 116)
        Me.ntbName.MaxLength = 14
        Me.ntbName.Multiline = True
        Me.ntbName.MultilineNewLook = False
        Me.ntbName.Name = "ntbName"
        Me.ntbName.ReadOnly = True
        Me.ntbName.ReadOnlyNewLook = False
        Me.ntbName.Size = New System.Drawing.Size(175, 33)
        Me.ntbName.TabIndex = 82
        Me.ntbName.TabStop = False
        Me.ntbName.UsePasswordChar = False
        '
        'nlbTitle
        '
        Me.nlbTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbTitle.AutoSize = True
        Me.nlbTitle.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbTitle.Location = New System.Drawing.Point(254, 95)
        Me.nlbTitle.Name = "nlbTitle"
        Me.nlbTitle.Size = New System.Drawing.Size(79, 18)
        Me.nlbTitle.TabIndex = 157
        Me.nlbTitle.Text = "Name"
        '
        'ncoMYOBJob
        '
        Me.ncoMYOBJob.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ncoMYOBJob.CheckBoxes = False
        Me.ncoMYOBJob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoMYOBJob.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoMYOBJob.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoMYOBJob.ForceAtLeastOneCheck = False
        Me.ncoMYOBJob.ForceRounded = False
        Me.ncoMYOBJob.FormattingEnabled = True
        Me.ncoMYOBJob.Highlight = False
        Me.ncoMYOBJob.InvertBorder = False
        Me.ncoMYOBJob.Location = New System.Drawing.Point(257, 116)
        Me.ncoMYOBJob.Name = "ncoMYOBJob"
        Me.ncoMYOBJob.PopupThreshold = 0
        Me.ncoMYOBJob.Size = New System.Drawing.Size(215, 33)
        Me.ncoMYOBJob.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoMYOBJob.TabIndex = 158
        Me.ncoMYOBJob.TextDisplayPrefix = ""
        Me.ncoMYOBJob.Visible = False
        '
        'ntbMYOBJob
        '
        Me.ntbMYOBJob.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ntbMYOBJob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbMYOBJob.EditMaskActual = Nothing
        Me.ntbMYOBJob.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbMYOBJob.HintText = ""
        Me.ntbMYOBJob.Location = New System.Drawing.Point(257, 116)
        Me.ntbMYOBJob.Multiline = True
        Me.ntbMYOBJob.MultilineNewLook = False
        Me.ntbMYOBJob.Name = "ntbMYOBJob"
        Me.ntbMYOBJob.ReadOnly = True
        Me.ntbMYOBJob.ReadOnlyNewLook = False
        Me.ntbMYOBJob.Size = New System.Drawing.Size(215, 33)
        Me.ntbMYOBJob.TabIndex = 159
        Me.ntbMYOBJob.TabStop = False
        Me.ntbMYOBJob.UsePasswordChar = False
        '
        'nlbTitleParallel
        '
        Me.nlbTitleParallel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbTitleParallel.AutoSize = True
        Me.nlbTitleParallel.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbTitleParallel.Location = New System.Drawing.Point(254, 157)
        Me.nlbTitleParallel.Name = "nlbTitleParallel"
        Me.nlbTitleParallel.Size = New System.Drawing.Size(79, 18)
        Me.nlbTitleParallel.TabIndex = 160
        Me.nlbTitleParallel.Text = "Name"
        '
        'ncoParallelMYOBJob
        '
        Me.ncoParallelMYOBJob.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ncoParallelMYOBJob.CheckBoxes = False
        Me.ncoParallelMYOBJob.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoParallelMYOBJob.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoParallelMYOBJob.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoParallelMYOBJob.ForceAtLeastOneCheck = False
        Me.ncoParallelMYOBJob.ForceRounded = False
        Me.ncoParallelMYOBJob.FormattingEnabled = True
        Me.ncoParallelMYOBJob.Highlight = False
        Me.ncoParallelMYOBJob.InvertBorder = False
        Me.ncoParallelMYOBJob.Location = New System.Drawing.Point(257, 178)
        Me.ncoParallelMYOBJob.Name = "ncoParallelMYOBJob"
        Me.ncoParallelMYOBJob.PopupThreshold = 0
        Me.ncoParallelMYOBJob.Size = New System.Drawing.Size(215, 33)
        Me.ncoParallelMYOBJob.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoParallelMYOBJob.TabIndex = 161
        Me.ncoParallelMYOBJob.TextDisplayPrefix = ""
        Me.ncoParallelMYOBJob.Visible = False
        '
        'ntbParallelMYOBJob
        '
        Me.ntbParallelMYOBJob.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ntbParallelMYOBJob.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbParallelMYOBJob.EditMaskActual = Nothing
        Me.ntbParallelMYOBJob.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbParallelMYOBJob.HintText = ""
        Me.ntbParallelMYOBJob.Location = New System.Drawing.Point(257, 178)
        Me.ntbParallelMYOBJob.Multiline = True
        Me.ntbParallelMYOBJob.MultilineNewLook = False
        Me.ntbParallelMYOBJob.Name = "ntbParallelMYOBJob"
        Me.ntbParallelMYOBJob.ReadOnly = True
        Me.ntbParallelMYOBJob.ReadOnlyNewLook = False
        Me.ntbParallelMYOBJob.Size = New System.Drawing.Size(215, 33)
        Me.ntbParallelMYOBJob.TabIndex = 162
        Me.ntbParallelMYOBJob.TabStop = False
        Me.ntbParallelMYOBJob.UsePasswordChar = False
        '
        'frmNewLookCreateRole
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(525, 336)
        Me.Controls.Add(Me.nlbTitleParallel)
        Me.Controls.Add(Me.ncoParallelMYOBJob)
        Me.Controls.Add(Me.ntbParallelMYOBJob)
        Me.Controls.Add(Me.nlbTitle)
        Me.Controls.Add(Me.ncoMYOBJob)
        Me.Controls.Add(Me.ntbMYOBJob)
        Me.Controls.Add(Me.ntbName)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nbtText)
        Me.Controls.Add(Me.nbtBackground)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(100, 100)
        Me.Name = "frmNewLookCreateRole"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookCreateRole"
        Me.Controls.SetChildIndex(Me.txtMYOBJob, 0)
        Me.Controls.SetChildIndex(Me.cboXeroTrack, 0)
        Me.Controls.SetChildIndex(Me.lblTitle, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.txtName, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnTextColour, 0)
        Me.Controls.SetChildIndex(Me._btnBGColour, 0)
        Me.Controls.SetChildIndex(Me.nbtBackground, 0)
        Me.Controls.SetChildIndex(Me.nbtText, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.ntbName, 0)
        Me.Controls.SetChildIndex(Me.ntbMYOBJob, 0)
        Me.Controls.SetChildIndex(Me.ncoMYOBJob, 0)
        Me.Controls.SetChildIndex(Me.nlbTitle, 0)
        Me.Controls.SetChildIndex(Me.ntbParallelMYOBJob, 0)
        Me.Controls.SetChildIndex(Me.ncoParallelMYOBJob, 0)
        Me.Controls.SetChildIndex(Me.nlbTitleParallel, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nbtBackground As NewButton
    Friend WithEvents nbtText As NewButton
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents ntbName As NewTextBox
    Friend WithEvents nlbTitle As NewLabel
    Friend WithEvents ncoMYOBJob As NewCombo
    Friend WithEvents ntbMYOBJob As NewTextBox
    Friend WithEvents nlbTitleParallel As NewLabel
    Friend WithEvents ncoParallelMYOBJob As NewCombo
    Friend WithEvents ntbParallelMYOBJob As NewTextBox

End Class
End Namespace

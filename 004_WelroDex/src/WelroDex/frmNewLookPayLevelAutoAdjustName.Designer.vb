Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookPayLevelAutoAdjustName
    Inherits WelroDex.frmPayLevelAutoAdjustName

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookPayLevelAutoAdjustName))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.ncoPayLevel = New WelroDex.NewCombo()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.ntbName = New WelroDex.NewTextBox()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(100, 100)
        Me.lblName.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'cboPayLevel
        '
        Me.cboPayLevel.Location = New System.Drawing.Point(100, 100)
        Me.cboPayLevel.Size = New System.Drawing.Size(10, 21)
        Me.cboPayLevel.Visible = False
        '
        'txtQualificationName
        '
        Me.txtQualificationName.Location = New System.Drawing.Point(100, 100)
        Me.txtQualificationName.Size = New System.Drawing.Size(10, 20)
        Me.txtQualificationName.Visible = False
        '
        'lblPayLevel
        '
        Me.lblPayLevel.Location = New System.Drawing.Point(100, 100)
        Me.lblPayLevel.Visible = False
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(369, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Add Level"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(237, 297)
        Me.nbtDone.Name = "nbtDone"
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
        Me.nbtCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(107, 297)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'ncoPayLevel
        '
        Me.ncoPayLevel.CheckBoxes = False
        Me.ncoPayLevel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ncoPayLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoPayLevel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoPayLevel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoPayLevel.ForceRounded = False
        Me.ncoPayLevel.FormattingEnabled = True
        Me.ncoPayLevel.Highlight = False
        Me.ncoPayLevel.InvertBorder = False
        Me.ncoPayLevel.Location = New System.Drawing.Point(63, 212)
        Me.ncoPayLevel.Name = "ncoPayLevel"
        Me.ncoPayLevel.Size = New System.Drawing.Size(187, 33)
        Me.ncoPayLevel.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoPayLevel.TabIndex = 85
        Me.ncoPayLevel.TextDisplayPrefix = ""
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(60, 191)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(117, 18)
        Me.NewLabel1.TabIndex = 83
        Me.NewLabel1.Text = "Pay Level"
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(60, 113)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(49, 18)
        Me.NewLabel2.TabIndex = 86
        Me.NewLabel2.Text = "Name"
        '
        'ntbName
        '
        Me.ntbName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbName.EditMaskActual = Nothing
        Me.ntbName.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbName.HintText = ""
        Me.ntbName.Location = New System.Drawing.Point(63, 134)
        Me.ntbName.Multiline = True
        Me.ntbName.MultilineNewLook = False
        Me.ntbName.Name = "ntbName"
        Me.ntbName.ReadOnly = True
        Me.ntbName.Size = New System.Drawing.Size(171, 33)
        Me.ntbName.TabIndex = 87
        Me.ntbName.TabStop = False
        Me.ntbName.UsePasswordChar = False
        '
        'frmNewLookPayLevelAutoAdjustName
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(375, 350)
        Me.Controls.Add(Me.ntbName)
        Me.Controls.Add(Me.NewLabel2)
        Me.Controls.Add(Me.ncoPayLevel)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(375, 350)
        Me.Name = "frmNewLookPayLevelAutoAdjustName"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.Text = "frmNewLookPayLevelAutoAdjustName"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.lblName, 0)
        Me.Controls.SetChildIndex(Me.txtQualificationName, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.cboPayLevel, 0)
        Me.Controls.SetChildIndex(Me.lblPayLevel, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.ncoPayLevel, 0)
        Me.Controls.SetChildIndex(Me.NewLabel2, 0)
        Me.Controls.SetChildIndex(Me.ntbName, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents ncoPayLevel As NewCombo
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents ntbName As NewTextBox
End Class
End Namespace

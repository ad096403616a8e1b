Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookPayLevelAutoAdjustCreate
    Inherits frmPayLevelAutoAdjustCreate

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookPayLevelAutoAdjustCreate))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.ncoPayLevel = New WelroDex.NewCombo()
        Me.nudMonths = New WelroDex.NewNumericUpDown()
        CType(Me.updMonthsTillChange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMonths, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(-325, -150)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(-325, -150)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'cbSetTo
        '
        Me.cbSetTo.Location = New System.Drawing.Point(100, 100)
        Me.cbSetTo.Size = New System.Drawing.Size(10, 21)
        Me.cbSetTo.Visible = False
        '
        'lblSetTo
        '
        Me.lblSetTo.Location = New System.Drawing.Point(100, 100)
        Me.lblSetTo.Visible = False
        '
        'updMonthsTillChange
        '
        Me.updMonthsTillChange.Location = New System.Drawing.Point(100, 100)
        Me.updMonthsTillChange.Size = New System.Drawing.Size(10, 20)
        Me.updMonthsTillChange.Visible = False
        '
        'lblMonthsTillChange
        '
        Me.lblMonthsTillChange.Location = New System.Drawing.Point(100, 100)
        Me.lblMonthsTillChange.Visible = False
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
        Me.NewTitleBar1.Text = "Create Pay Level Auto Adjustment"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(237, 297)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Okay"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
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
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(60, 113)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(150, 18)
        Me.NewLabel1.TabIndex = 79
        Me.NewLabel1.Text = "Subject Pay Level"
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(60, 191)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(259, 18)
        Me.NewLabel2.TabIndex = 80
        Me.NewLabel2.Text = "Months until change takes effect"
        '
        'ncoPayLevel
        '
        Me.ncoPayLevel.CheckBoxes = False
        Me.ncoPayLevel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ncoPayLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoPayLevel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoPayLevel.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoPayLevel.ForceRounded = False
        Me.ncoPayLevel.FormattingEnabled = True
        Me.ncoPayLevel.Highlight = False
        Me.ncoPayLevel.InvertBorder = False
        Me.ncoPayLevel.Location = New System.Drawing.Point(63, 134)
        Me.ncoPayLevel.Name = "ncoPayLevel"
        Me.ncoPayLevel.Size = New System.Drawing.Size(187, 33)
        Me.ncoPayLevel.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoPayLevel.TabIndex = 81
        Me.ncoPayLevel.TextDisplayPrefix = ""
        '
        'nudMonths
        '
        Me.nudMonths.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudMonths.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudMonths.Location = New System.Drawing.Point(63, 214)
        Me.nudMonths.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudMonths.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudMonths.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudMonths.Name = "nudMonths"
        Me.nudMonths.Size = New System.Drawing.Size(86, 33)
        Me.nudMonths.TabIndex = 82
        '
        'frmNewLookPayLevelAutoAdjustCreate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(375, 350)
        Me.Controls.Add(Me.nudMonths)
        Me.Controls.Add(Me.ncoPayLevel)
        Me.Controls.Add(Me.NewLabel2)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(375, 350)
        Me.Name = "frmNewLookPayLevelAutoAdjustCreate"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.Text = "frmNewLookPayLevelAutoAdjustCreate"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.cbSetTo, 0)
        Me.Controls.SetChildIndex(Me.lblSetTo, 0)
        Me.Controls.SetChildIndex(Me.updMonthsTillChange, 0)
        Me.Controls.SetChildIndex(Me.lblMonthsTillChange, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.NewLabel2, 0)
        Me.Controls.SetChildIndex(Me.ncoPayLevel, 0)
        Me.Controls.SetChildIndex(Me.nudMonths, 0)
        CType(Me.updMonthsTillChange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMonths, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents ncoPayLevel As NewCombo
    Friend WithEvents nudMonths As NewNumericUpDown
End Class
End Namespace

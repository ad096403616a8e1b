Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookPayLevelAutoAdjust
    Inherits WelroDex.frmPayLevelAutoAdjust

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookPayLevelAutoAdjust))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nlvAdjustments = New WelroDex.NewListView()
        Me.nlvAutoAdjust = New WelroDex.NewListView()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nbtCreateAuto = New WelroDex.NewButton()
        Me.nbtEditAuto = New WelroDex.NewButton()
        Me.nbtDeleteAuto = New WelroDex.NewButton()
        Me.nbtCreateAdjust = New WelroDex.NewButton()
        Me.nbtEditAdjust = New WelroDex.NewButton()
        Me.nbtDeleteAdjust = New WelroDex.NewButton()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(100, 100)
        Me.GroupBox2.Size = New System.Drawing.Size(10, 10)
        Me.GroupBox2.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(-100, 228)
        Me.btnClose.Size = New System.Drawing.Size(10, 10)
        Me.btnClose.Visible = False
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(594, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "NewTitleBar1"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Palatino Linotype", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(462, 675)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nlvAdjustments
        '
        Me.nlvAdjustments.BackColor = System.Drawing.Color.White
        Me.nlvAdjustments.BackgroundImage = CType(resources.GetObject("nlvAdjustments.BackgroundImage"), System.Drawing.Image)
        Me.nlvAdjustments.BackgroundImageTiled = True
        Me.nlvAdjustments.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvAdjustments.Font = New System.Drawing.Font("Palatino Linotype", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvAdjustments.HideSelection = False
        Me.nlvAdjustments.Location = New System.Drawing.Point(55, 338)
        Me.nlvAdjustments.MultiSelect = False
        Me.nlvAdjustments.Name = "nlvAdjustments"
        Me.nlvAdjustments.Size = New System.Drawing.Size(490, 259)
        Me.nlvAdjustments.TabIndex = 79
        Me.nlvAdjustments.UseCompatibleStateImageBehavior = False
        '
        'nlvAutoAdjust
        '
        Me.nlvAutoAdjust.BackColor = System.Drawing.Color.White
        Me.nlvAutoAdjust.BackgroundImage = CType(resources.GetObject("nlvAutoAdjust.BackgroundImage"), System.Drawing.Image)
        Me.nlvAutoAdjust.BackgroundImageTiled = True
        Me.nlvAutoAdjust.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvAutoAdjust.Font = New System.Drawing.Font("Palatino Linotype", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvAutoAdjust.HideSelection = False
        Me.nlvAutoAdjust.Location = New System.Drawing.Point(55, 123)
        Me.nlvAutoAdjust.MultiSelect = False
        Me.nlvAutoAdjust.Name = "nlvAutoAdjust"
        Me.nlvAutoAdjust.Size = New System.Drawing.Size(490, 147)
        Me.nlvAutoAdjust.TabIndex = 80
        Me.nlvAutoAdjust.UseCompatibleStateImageBehavior = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Palatino Linotype", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(52, 102)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(135, 18)
        Me.NewLabel1.TabIndex = 81
        Me.NewLabel1.Text = "Automatic Adjustment"
        '
        'nbtCreateAuto
        '
        Me.nbtCreateAuto.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtCreateAuto.FlatAppearance.BorderSize = 0
        Me.nbtCreateAuto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreateAuto.Font = New System.Drawing.Font("Palatino Linotype", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreateAuto.Highlight = False
        Me.nbtCreateAuto.InvertBorder = False
        Me.nbtCreateAuto.Location = New System.Drawing.Point(297, 276)
        Me.nbtCreateAuto.Name = "nbtCreateAuto"
        Me.nbtCreateAuto.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreateAuto.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreateAuto.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreateAuto.TabIndex = 165
        Me.nbtCreateAuto.Text = "Create"
        Me.nbtCreateAuto.UseVisualStyleBackColor = False
        Me.nbtCreateAuto.VeryRound = False
        '
        'nbtEditAuto
        '
        Me.nbtEditAuto.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtEditAuto.FlatAppearance.BorderSize = 0
        Me.nbtEditAuto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtEditAuto.Font = New System.Drawing.Font("Palatino Linotype", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtEditAuto.Highlight = True
        Me.nbtEditAuto.InvertBorder = False
        Me.nbtEditAuto.Location = New System.Drawing.Point(176, 276)
        Me.nbtEditAuto.Name = "nbtEditAuto"
        Me.nbtEditAuto.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtEditAuto.Size = New System.Drawing.Size(115, 33)
        Me.nbtEditAuto.Style = WelroDex.NewButton.NewButtonStyle.EDIT
        Me.nbtEditAuto.TabIndex = 164
        Me.nbtEditAuto.Text = "Edit"
        Me.nbtEditAuto.UseVisualStyleBackColor = False
        Me.nbtEditAuto.VeryRound = False
        '
        'nbtDeleteAuto
        '
        Me.nbtDeleteAuto.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtDeleteAuto.FlatAppearance.BorderSize = 0
        Me.nbtDeleteAuto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDeleteAuto.Font = New System.Drawing.Font("Palatino Linotype", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDeleteAuto.Highlight = False
        Me.nbtDeleteAuto.InvertBorder = True
        Me.nbtDeleteAuto.Location = New System.Drawing.Point(55, 276)
        Me.nbtDeleteAuto.Name = "nbtDeleteAuto"
        Me.nbtDeleteAuto.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDeleteAuto.Size = New System.Drawing.Size(115, 33)
        Me.nbtDeleteAuto.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDeleteAuto.TabIndex = 163
        Me.nbtDeleteAuto.Text = "Delete"
        Me.nbtDeleteAuto.UseVisualStyleBackColor = False
        Me.nbtDeleteAuto.VeryRound = False
        '
        'nbtCreateAdjust
        '
        Me.nbtCreateAdjust.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtCreateAdjust.FlatAppearance.BorderSize = 0
        Me.nbtCreateAdjust.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreateAdjust.Font = New System.Drawing.Font("Palatino Linotype", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreateAdjust.Highlight = False
        Me.nbtCreateAdjust.InvertBorder = False
        Me.nbtCreateAdjust.Location = New System.Drawing.Point(297, 603)
        Me.nbtCreateAdjust.Name = "nbtCreateAdjust"
        Me.nbtCreateAdjust.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreateAdjust.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreateAdjust.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreateAdjust.TabIndex = 168
        Me.nbtCreateAdjust.Text = "Create"
        Me.nbtCreateAdjust.UseVisualStyleBackColor = False
        Me.nbtCreateAdjust.VeryRound = False
        '
        'nbtEditAdjust
        '
        Me.nbtEditAdjust.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtEditAdjust.FlatAppearance.BorderSize = 0
        Me.nbtEditAdjust.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtEditAdjust.Font = New System.Drawing.Font("Palatino Linotype", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtEditAdjust.Highlight = True
        Me.nbtEditAdjust.InvertBorder = False
        Me.nbtEditAdjust.Location = New System.Drawing.Point(176, 603)
        Me.nbtEditAdjust.Name = "nbtEditAdjust"
        Me.nbtEditAdjust.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtEditAdjust.Size = New System.Drawing.Size(115, 33)
        Me.nbtEditAdjust.Style = WelroDex.NewButton.NewButtonStyle.EDIT
        Me.nbtEditAdjust.TabIndex = 167
        Me.nbtEditAdjust.Text = "Edit"
        Me.nbtEditAdjust.UseVisualStyleBackColor = False
        Me.nbtEditAdjust.VeryRound = False
        '
        'nbtDeleteAdjust
        '
        Me.nbtDeleteAdjust.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtDeleteAdjust.FlatAppearance.BorderSize = 0
        Me.nbtDeleteAdjust.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDeleteAdjust.Font = New System.Drawing.Font("Palatino Linotype", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDeleteAdjust.Highlight = False
        Me.nbtDeleteAdjust.InvertBorder = True
        Me.nbtDeleteAdjust.Location = New System.Drawing.Point(55, 603)
        Me.nbtDeleteAdjust.Name = "nbtDeleteAdjust"
        Me.nbtDeleteAdjust.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDeleteAdjust.Size = New System.Drawing.Size(115, 33)
        Me.nbtDeleteAdjust.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDeleteAdjust.TabIndex = 166
        Me.nbtDeleteAdjust.Text = "Delete"
        Me.nbtDeleteAdjust.UseVisualStyleBackColor = False
        Me.nbtDeleteAdjust.VeryRound = False
        '
        'frmNewLookPayLevelAutoAdjust
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(600, 728)
        Me.Controls.Add(Me.nbtCreateAdjust)
        Me.Controls.Add(Me.nbtEditAdjust)
        Me.Controls.Add(Me.nbtDeleteAdjust)
        Me.Controls.Add(Me.nbtCreateAuto)
        Me.Controls.Add(Me.nbtEditAuto)
        Me.Controls.Add(Me.nbtDeleteAuto)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nlvAutoAdjust)
        Me.Controls.Add(Me.nlvAdjustments)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(600, 728)
        Me.Name = "frmNewLookPayLevelAutoAdjust"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.Text = "Automatic Pay Level Adjustments"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.Controls.SetChildIndex(Me.nlvAdjustments, 0)
        Me.Controls.SetChildIndex(Me.nlvAutoAdjust, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.nbtDeleteAuto, 0)
        Me.Controls.SetChildIndex(Me.nbtEditAuto, 0)
        Me.Controls.SetChildIndex(Me.nbtCreateAuto, 0)
        Me.Controls.SetChildIndex(Me.nbtDeleteAdjust, 0)
        Me.Controls.SetChildIndex(Me.nbtEditAdjust, 0)
        Me.Controls.SetChildIndex(Me.nbtCreateAdjust, 0)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nlvAdjustments As WelroDex.NewListView
    Friend WithEvents nlvAutoAdjust As WelroDex.NewListView
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nbtCreateAuto As WelroDex.NewButton
    Friend WithEvents nbtEditAuto As WelroDex.NewButton
    Friend WithEvents nbtDeleteAuto As WelroDex.NewButton
    Friend WithEvents nbtCreateAdjust As WelroDex.NewButton
    Friend WithEvents nbtEditAdjust As WelroDex.NewButton
    Friend WithEvents nbtDeleteAdjust As WelroDex.NewButton
End Class
End Namespace

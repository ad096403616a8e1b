Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookQualificationCreate
    Inherits WelroDex.frmQualificationCreate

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookQualificationCreate))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nudNotification = New WelroDex.NewNumericUpDown()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.ntbName = New WelroDex.NewTextBox()
        Me.nckRequireRenewal = New WelroDex.NewCheckBox()
        Me.nbtText = New WelroDex.NewButton()
        Me.nbtBackground = New WelroDex.NewButton()
        Me.nlbCompactOnly = New WelroDex.NewLabel()
        Me.nckNotification = New WelroDex.NewGroupCheck()
        CType(Me.updNotificationMonths, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNotification, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nckNotification.SuspendLayout()
        Me.SuspendLayout()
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
        'lblQualification
        '
        Me.lblQualification.Location = New System.Drawing.Point(100, 100)
        Me.lblQualification.Size = New System.Drawing.Size(76, 13)
        Me.lblQualification.Visible = False
        '
        'txtQualification
        '
        Me.txtQualification.Location = New System.Drawing.Point(100, 100)
        Me.txtQualification.Size = New System.Drawing.Size(10, 22)
        Me.txtQualification.Visible = False
        '
        'chkRequireRenewal
        '
        Me.chkRequireRenewal.Location = New System.Drawing.Point(100, 100)
        Me.chkRequireRenewal.Size = New System.Drawing.Size(113, 17)
        Me.chkRequireRenewal.Visible = False
        '
        'updNotificationMonths
        '
        Me.updNotificationMonths.Location = New System.Drawing.Point(100, 100)
        Me.updNotificationMonths.Size = New System.Drawing.Size(10, 22)
        Me.updNotificationMonths.Visible = False
        '
        'btnBGColour
        '
        Me.btnBGColour.Location = New System.Drawing.Point(100, 100)
        Me.btnBGColour.Size = New System.Drawing.Size(10, 10)
        Me.btnBGColour.Visible = False
        '
        'btnTextColour
        '
        Me.btnTextColour.Location = New System.Drawing.Point(100, 100)
        Me.btnTextColour.Size = New System.Drawing.Size(10, 10)
        Me.btnTextColour.Visible = False
        '
        'lblColoursOnlyShownMessage
        '
        Me.lblColoursOnlyShownMessage.Location = New System.Drawing.Point(100, 100)
        Me.lblColoursOnlyShownMessage.Size = New System.Drawing.Size(252, 13)
        Me.lblColoursOnlyShownMessage.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.SystemColors.Window
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("resource"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(634, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "New Qualification"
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
        Me.nbtDone.Location = New System.Drawing.Point(502, 372)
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
        Me.nbtCancel.Location = New System.Drawing.Point(372, 372)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nudNotification
        '
        Me.nudNotification.BackColor = System.Drawing.SystemColors.Window
        Me.nudNotification.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nudNotification.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nudNotification.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nudNotification.Location = New System.Drawing.Point(178, 0)
        Me.nudNotification.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nudNotification.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudNotification.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudNotification.Name = "nudNotification"
        Me.nudNotification.Size = New System.Drawing.Size(84, 33)
        Me.nudNotification.TabIndex = 80
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.BackColor = System.Drawing.SystemColors.Window
        Me.NewLabel1.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NewLabel1.Location = New System.Drawing.Point(44, 90)
        Me.NewLabel1.Name = "resource1"
        Me.NewLabel1.Size = New System.Drawing.Size(49, 18)
        Me.NewLabel1.TabIndex = 80
        Me.NewLabel1.Text = "Can be shown in BridaTo Cloud Roster Compact:"
        '
        'ntbName
        '
        Me.ntbName.BackColor = System.Drawing.SystemColors.Window
        Me.ntbName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbName.EditMaskActual = Nothing
        Me.ntbName.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ntbName.HintText = ""
        Me.ntbName.Location = New System.Drawing.Point(47, 111)
        Me.ntbName.Multiline = True
        Me.ntbName.MultilineNewLook = False
        Me.ntbName.Name = "AccountMask"
        Me.ntbName.ReadOnly = True
        Me.ntbName.Size = New System.Drawing.Size(223, 33)
        Me.ntbName.TabIndex = 81
        Me.ntbName.TabStop = False
        Me.ntbName.UsePasswordChar = False
        '
        'nckRequireRenewal
        '
        Me.nckRequireRenewal.AutoSize = True
        Me.nckRequireRenewal.BackColor = System.Drawing.SystemColors.Window
        Me.nckRequireRenewal.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nckRequireRenewal.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckRequireRenewal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nckRequireRenewal.Highlight = False
        Me.nckRequireRenewal.Location = New System.Drawing.Point(47, 150)
        Me.nckRequireRenewal.Name = "nckRequireRenewal"
        Me.nckRequireRenewal.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckRequireRenewal.Size = New System.Drawing.Size(166, 33)
        Me.nckRequireRenewal.TabIndex = 82
        Me.nckRequireRenewal.Text = StringResources2.StringTable.GetMessageText(915882)
        Me.nckRequireRenewal.UseVisualStyleBackColor = False
        '
        'nbtText
        '
        Me.nbtText.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtText.FlatAppearance.BorderSize = 0
        Me.nbtText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtText.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtText.Highlight = False
        Me.nbtText.InvertBorder = False
        Me.nbtText.Location = New System.Drawing.Point(238, 254)
        Me.nbtText.Name = "nbtText"
        Me.nbtText.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtText.Size = New System.Drawing.Size(200, 33)
        Me.nbtText.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtText.TabIndex = 162
        Me.nbtText.Text = "Text"
        Me.nbtText.UseVisualStyleBackColor = False
        Me.nbtText.VeryRound = False
        '
        'nbtBackground
        '
        Me.nbtBackground.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nbtBackground.FlatAppearance.BorderSize = 0
        Me.nbtBackground.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtBackground.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtBackground.Highlight = False
        Me.nbtBackground.InvertBorder = True
        Me.nbtBackground.Location = New System.Drawing.Point(32, 254)
        Me.nbtBackground.Name = "nbtBackground"
        Me.nbtBackground.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtBackground.Size = New System.Drawing.Size(200, 33)
        Me.nbtBackground.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtBackground.TabIndex = 161
        Me.nbtBackground.Text = "Background"
        Me.nbtBackground.UseVisualStyleBackColor = False
        Me.nbtBackground.VeryRound = False
        '
        'nlbCompactOnly
        '
        Me.nlbCompactOnly.AutoSize = True
        Me.nlbCompactOnly.BackColor = System.Drawing.SystemColors.Window
        Me.nlbCompactOnly.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbCompactOnly.ForeColor = System.Drawing.SystemColors.WindowText
        Me.nlbCompactOnly.Location = New System.Drawing.Point(44, 309)
        Me.nlbCompactOnly.Name = "nlbCompactOnly"
        Me.nlbCompactOnly.Size = New System.Drawing.Size(406, 18)
        Me.nlbCompactOnly.TabIndex = 163
        Me.nlbCompactOnly.Text = "The only thing that will be shown in BridaTo Cloud Roster Compact is the colour."
        '
        'nckNotification
        '
        Me.nckNotification.Controls.Add(Me.nudNotification)
        Me.nckNotification.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckNotification.HideContainer = False
        Me.nckNotification.Location = New System.Drawing.Point(47, 193)
        Me.nckNotification.Margin = New System.Windows.Forms.Padding(4)
        Me.nckNotification.Name = "nckNotification"
        Me.nckNotification.Size = New System.Drawing.Size(553, 33)
        Me.nckNotification.TabIndex = 164
        Me.nckNotification.Text = "Set Expiry Notification"
        '
        'frmNewLookQualificationCreate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(640, 425)
        Me.Controls.Add(Me.nckNotification)
        Me.Controls.Add(Me.nlbCompactOnly)
        Me.Controls.Add(Me.nbtText)
        Me.Controls.Add(Me.nbtBackground)
        Me.Controls.Add(Me.nckRequireRenewal)
        Me.Controls.Add(Me.ntbName)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(28060), 8.25!)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2568, 1441)
        Me.MinimumSize = New System.Drawing.Size(640, 425)
        Me.Name = "frmNewLookQualificationCreate"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = "frmNewLookQualificationCreate"
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.lblQualification, 0)
        Me.Controls.SetChildIndex(Me.txtQualification, 0)
        Me.Controls.SetChildIndex(Me.chkRequireRenewal, 0)
        Me.Controls.SetChildIndex(Me.btnBGColour, 0)
        Me.Controls.SetChildIndex(Me.btnTextColour, 0)
        Me.Controls.SetChildIndex(Me.lblColoursOnlyShownMessage, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.ntbName, 0)
        Me.Controls.SetChildIndex(Me.nckRequireRenewal, 0)
        Me.Controls.SetChildIndex(Me.nbtBackground, 0)
        Me.Controls.SetChildIndex(Me.nbtText, 0)
        Me.Controls.SetChildIndex(Me.nlbCompactOnly, 0)
        Me.Controls.SetChildIndex(Me.nckNotification, 0)
        CType(Me.updNotificationMonths, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNotification, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nckNotification.ResumeLayout(False)
        Me.nckNotification.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nudNotification As NewNumericUpDown
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents ntbName As NewTextBox
    Friend WithEvents nckRequireRenewal As NewCheckBox
    Friend WithEvents nbtText As NewButton
    Friend WithEvents nbtBackground As NewButton
    Friend WithEvents nlbCompactOnly As NewLabel
    Friend WithEvents nckNotification As NewGroupCheck
End Class
End Namespace

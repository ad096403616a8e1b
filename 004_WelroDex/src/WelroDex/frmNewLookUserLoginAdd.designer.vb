Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookUserLoginAdd
    Inherits WelroDex.frmUserLoginAdd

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookUserLoginAdd))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nlbDisplayName = New WelroDex.NewLabel()
        Me.nlbEmailAddress = New WelroDex.NewLabel()
        Me.ntbDisplay = New WelroDex.NewTextBox()
        Me.ntbEmail = New WelroDex.NewTextBox()
        Me.nllAtBridaTo = New WelroDex.NewLabel()
        Me.ntbPassword = New WelroDex.NewTextBox()
        Me.nlbPassword = New WelroDex.NewLabel()
        Me.SuspendLayout()
        '
        'lblEmailAddress
        '
        Me.lblEmailAddress.Location = New System.Drawing.Point(100, 100)
        Me.lblEmailAddress.Size = New System.Drawing.Size(10, 10)
        Me.lblEmailAddress.Visible = False
        '
        'lblDisplayName
        '
        Me.lblDisplayName.Location = New System.Drawing.Point(100, 100)
        Me.lblDisplayName.Size = New System.Drawing.Size(10, 10)
        Me.lblDisplayName.Visible = False
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(100, 100)
        Me.txtEmail.Size = New System.Drawing.Size(10, 20)
        Me.txtEmail.Visible = False
        '
        'txtDisplay
        '
        Me.txtDisplay.Location = New System.Drawing.Point(100, 100)
        Me.txtDisplay.Size = New System.Drawing.Size(10, 20)
        Me.txtDisplay.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(-335, -125)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(-335, -125)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(359, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Create/Edit User"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(227, 322)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Save"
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
        Me.nbtCancel.Location = New System.Drawing.Point(97, 322)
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
        'nlbDisplayName
        '
        Me.nlbDisplayName.AutoSize = True
        Me.nlbDisplayName.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbDisplayName.Location = New System.Drawing.Point(56, 100)
        Me.nlbDisplayName.Name = "nlbDisplayName"
        Me.nlbDisplayName.Size = New System.Drawing.Size(104, 18)
        Me.nlbDisplayName.TabIndex = 79
        Me.nlbDisplayName.Text = "Display Name"
        '
        'nlbEmailAddress
        '
        Me.nlbEmailAddress.AutoSize = True
        Me.nlbEmailAddress.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbEmailAddress.Location = New System.Drawing.Point(56, 174)
        Me.nlbEmailAddress.Name = "nlbEmailAddress"
        Me.nlbEmailAddress.Size = New System.Drawing.Size(107, 18)
        Me.nlbEmailAddress.TabIndex = 80
        Me.nlbEmailAddress.Text = "Email Address"
        '
        'ntbDisplay
        '
        Me.ntbDisplay.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbDisplay.EditMaskActual = Nothing
        Me.ntbDisplay.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbDisplay.HintText = ""
        Me.ntbDisplay.Location = New System.Drawing.Point(59, 121)
        Me.ntbDisplay.Multiline = True
        Me.ntbDisplay.MultilineNewLook = False
        Me.ntbDisplay.Name = "ntbDisplay"
        Me.ntbDisplay.ReadOnly = True
        Me.ntbDisplay.ReadOnlyNewLook = False
        Me.ntbDisplay.Size = New System.Drawing.Size(249, 33)
        Me.ntbDisplay.TabIndex = 81
        Me.ntbDisplay.TabStop = False
        Me.ntbDisplay.UsePasswordChar = False
        '
        'ntbEmail
        '
        Me.ntbEmail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbEmail.EditMaskActual = Nothing
        Me.ntbEmail.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbEmail.HintText = ""
        Me.ntbEmail.Location = New System.Drawing.Point(59, 195)
        Me.ntbEmail.Multiline = True
        Me.ntbEmail.MultilineNewLook = False
        Me.ntbEmail.Name = "ntbEmail"
        Me.ntbEmail.ReadOnly = True
        Me.ntbEmail.ReadOnlyNewLook = False
        Me.ntbEmail.Size = New System.Drawing.Size(249, 33)
        Me.ntbEmail.TabIndex = 82
        Me.ntbEmail.TabStop = False
        Me.ntbEmail.UsePasswordChar = False
        '
        'nllAtBridaTo
        '
        Me.nllAtBridaTo.AutoSize = True
        Me.nllAtBridaTo.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllAtBridaTo.Location = New System.Drawing.Point(195, 128)
        Me.nllAtBridaTo.Name = "nllAtBridaTo"
        Me.nllAtBridaTo.Size = New System.Drawing.Size(142, 18)
        Me.nllAtBridaTo.TabIndex = 83
        Me.nllAtBridaTo.Text = "@bridato.com.au"
        Me.nllAtBridaTo.Visible = False
        '
        'ntbPassword
        '
        Me.ntbPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbPassword.EditMaskActual = Nothing
        Me.ntbPassword.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbPassword.HintText = ""
        Me.ntbPassword.Location = New System.Drawing.Point(59, 269)
        Me.ntbPassword.Multiline = True
        Me.ntbPassword.MultilineNewLook = False
        Me.ntbPassword.Name = "ntbPassword"
        Me.ntbPassword.ReadOnly = True
        Me.ntbPassword.ReadOnlyNewLook = False
        Me.ntbPassword.Size = New System.Drawing.Size(249, 33)
        Me.ntbPassword.TabIndex = 85
        Me.ntbPassword.TabStop = False
        Me.ntbPassword.UsePasswordChar = True
        Me.ntbPassword.Visible = False
        '
        'nlbPassword
        '
        Me.nlbPassword.AutoSize = True
        Me.nlbPassword.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbPassword.Location = New System.Drawing.Point(56, 248)
        Me.nlbPassword.Name = "nlbPassword"
        Me.nlbPassword.Size = New System.Drawing.Size(137, 18)
        Me.nlbPassword.TabIndex = 84
        Me.nlbPassword.Text = "Password"
        Me.nlbPassword.Visible = False
        '
        'frmNewLookUserLoginAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(365, 375)
        Me.Controls.Add(Me.ntbPassword)
        Me.Controls.Add(Me.nlbPassword)
        Me.Controls.Add(Me.nllAtBridaTo)
        Me.Controls.Add(Me.ntbEmail)
        Me.Controls.Add(Me.ntbDisplay)
        Me.Controls.Add(Me.nlbEmailAddress)
        Me.Controls.Add(Me.nlbDisplayName)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(365, 320)
        Me.Name = "frmNewLookUserLoginAdd"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookUserLoginAdd"
        Me.Controls.SetChildIndex(Me.lblPassword, 0)
        Me.Controls.SetChildIndex(Me.txtPassword, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.lblEmailAddress, 0)
        Me.Controls.SetChildIndex(Me.lblDisplayName, 0)
        Me.Controls.SetChildIndex(Me.txtEmail, 0)
        Me.Controls.SetChildIndex(Me.txtDisplay, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.nlbDisplayName, 0)
        Me.Controls.SetChildIndex(Me.nlbEmailAddress, 0)
        Me.Controls.SetChildIndex(Me.ntbDisplay, 0)
        Me.Controls.SetChildIndex(Me.ntbEmail, 0)
        Me.Controls.SetChildIndex(Me.nllAtBridaTo, 0)
        Me.Controls.SetChildIndex(Me.nlbPassword, 0)
        Me.Controls.SetChildIndex(Me.ntbPassword, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nlbDisplayName As WelroDex.NewLabel
    Friend WithEvents nlbEmailAddress As WelroDex.NewLabel
    Friend WithEvents ntbDisplay As WelroDex.NewTextBox
    Friend WithEvents ntbEmail As WelroDex.NewTextBox
    Friend WithEvents nllAtBridaTo As WelroDex.NewLabel
    Friend WithEvents ntbPassword As WelroDex.NewTextBox
    Friend WithEvents nlbPassword As WelroDex.NewLabel

End Class
End Namespace

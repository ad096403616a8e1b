Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookManualAddressInput
    Inherits WelroDex.frmManualAddressInput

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookManualAddressInput))
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nllblAddress = New WelroDex.NewLabel()
        Me.nllblPostcode = New WelroDex.NewLabel()
        Me.nltxtLatLong = New WelroDex.NewTextBox()
        Me.nltxtAddress = New WelroDex.NewTextBox()
        Me.SuspendLayout()
        '
        'lblAddress
        '
        Me.lblAddress.Location = New System.Drawing.Point(100, 100)
        Me.lblAddress.Size = New System.Drawing.Size(90, 13)
        Me.lblAddress.Visible = False
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(100, 100)
        Me.txtAddress.Size = New System.Drawing.Size(0, 22)
        Me.txtAddress.Visible = False
        '
        'txtLatLong
        '
        Me.txtLatLong.Location = New System.Drawing.Point(100, 100)
        Me.txtLatLong.Size = New System.Drawing.Size(0, 22)
        Me.txtLatLong.Visible = False
        '
        'lblLatLong
        '
        Me.lblLatLong.Location = New System.Drawing.Point(100, 100)
        Me.lblLatLong.Size = New System.Drawing.Size(158, 13)
        Me.lblLatLong.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(0, 0)
        Me.btnOK.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = False
        Me.nbtDone.Location = New System.Drawing.Point(484, 186)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 74
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(363, 186)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 83
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.ForeColor = System.Drawing.Color.Black
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(622, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = "Confirm Address"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nllblAddress
        '
        Me.nllblAddress.AutoSize = True
        Me.nllblAddress.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblAddress.ForeColor = System.Drawing.Color.Black
        Me.nllblAddress.Location = New System.Drawing.Point(115, 82)
        Me.nllblAddress.Name = "nllblAddress"
        Me.nllblAddress.Size = New System.Drawing.Size(121, 18)
        Me.nllblAddress.TabIndex = 94
        Me.nllblAddress.Text = ""
        '
        'nllblPostcode
        '
        Me.nllblPostcode.AutoSize = True
        Me.nllblPostcode.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblPostcode.ForeColor = System.Drawing.Color.Black
        Me.nllblPostcode.Location = New System.Drawing.Point(25, 130)
        Me.nllblPostcode.Name = "nllblPostcode"
        Me.nllblPostcode.Size = New System.Drawing.Size(211, 18)
        Me.nllblPostcode.TabIndex = 95
        Me.nllblPostcode.Text = ""
        '
        'nltxtLatLong
        '
        Me.nltxtLatLong.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtLatLong.EditMaskActual = Nothing
        Me.nltxtLatLong.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtLatLong.HintText = ""
        Me.nltxtLatLong.Location = New System.Drawing.Point(242, 123)
        Me.nltxtLatLong.Multiline = True
        Me.nltxtLatLong.MultilineNewLook = False
        Me.nltxtLatLong.Name = "nltxtLatLong"
        Me.nltxtLatLong.ReadOnly = True
        Me.nltxtLatLong.ReadOnlyNewLook = False
        Me.nltxtLatLong.Size = New System.Drawing.Size(234, 33)
        Me.nltxtLatLong.TabIndex = 97
        Me.nltxtLatLong.TabStop = False
        Me.nltxtLatLong.UsePasswordChar = False
        '
        'nltxtAddress
        '
        Me.nltxtAddress.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtAddress.EditMaskActual = Nothing
        Me.nltxtAddress.Font = New System.Drawing.Font("Century Gothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtAddress.HintText = ""
        Me.nltxtAddress.Location = New System.Drawing.Point(242, 76)
        Me.nltxtAddress.Multiline = True
        Me.nltxtAddress.MultilineNewLook = False
        Me.nltxtAddress.Name = "nltxtAddress"
        Me.nltxtAddress.ReadOnly = True
        Me.nltxtAddress.ReadOnlyNewLook = False
        Me.nltxtAddress.Size = New System.Drawing.Size(362, 33)
        Me.nltxtAddress.TabIndex = 96
        Me.nltxtAddress.TabStop = False
        Me.nltxtAddress.UsePasswordChar = False
        '
        'frmNewLookManualAddressInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(628, 243)
        Me.Controls.Add(Me.nllblAddress)
        Me.Controls.Add(Me.nllblPostcode)
        Me.Controls.Add(Me.nltxtLatLong)
        Me.Controls.Add(Me.nltxtAddress)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtDone)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookManualAddressInput"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = "frmNewLookManualAddressInput"
        Me.Controls.SetChildIndex(Me.lblAddress, 0)
        Me.Controls.SetChildIndex(Me.txtAddress, 0)
        Me.Controls.SetChildIndex(Me.lblLatLong, 0)
        Me.Controls.SetChildIndex(Me.txtLatLong, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nltxtAddress, 0)
        Me.Controls.SetChildIndex(Me.nltxtLatLong, 0)
        Me.Controls.SetChildIndex(Me.nllblPostcode, 0)
        Me.Controls.SetChildIndex(Me.nllblAddress, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nllblAddress As WelroDex.NewLabel
    Friend WithEvents nllblPostcode As WelroDex.NewLabel
    Friend WithEvents nltxtLatLong As WelroDex.NewTextBox
    Friend WithEvents nltxtAddress As WelroDex.NewTextBox
End Class
End Namespace

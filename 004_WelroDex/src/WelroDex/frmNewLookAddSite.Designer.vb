Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookAddSite
    Inherits WelroDex.frmAddSite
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookAddSite))
        Me.nbtDone = New WelroDex.NewButton
        Me.NewLabel1 = New WelroDex.NewLabel
        Me.ntbDisplay = New WelroDex.NewTextBox
        Me.ntbUsername = New WelroDex.NewTextBox
        Me.nlbInstallCode = New WelroDex.NewLabel
        Me.nlbUsername = New WelroDex.NewLabel
        Me.ntbInstallCode = New WelroDex.NewTextBox
        Me.ntbOriginal = New WelroDex.NewTextBox
        Me.NewLabel2 = New WelroDex.NewLabel
        Me.nbtCancel = New WelroDex.NewButton
        Me.NewTitleBar1 = New WelroDex.NewTitleBar
        Me.SuspendLayout()
        '
        'mtbUsername
        '
        Me.mtbUsername.Location = New System.Drawing.Point(100, 100)
        Me.mtbUsername.Size = New System.Drawing.Size(10, 20)
        Me.mtbUsername.Visible = False
        '
        'mtbCode
        '
        Me.mtbCode.Location = New System.Drawing.Point(100, 100)
        Me.mtbCode.Size = New System.Drawing.Size(10, 20)
        Me.mtbCode.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Visible = False
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(100, 100)
        Me.Label19.Visible = False
        '
        'cboServer
        '
        Me.cboServer.Location = New System.Drawing.Point(100, 100)
        Me.cboServer.Size = New System.Drawing.Size(10, 21)
        Me.cboServer.Visible = False
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(100, 100)
        Me.Label18.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(100, 100)
        Me.Label2.Visible = False
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Location = New System.Drawing.Point(100, 100)
        Me.txtDisplayName.Size = New System.Drawing.Size(10, 20)
        Me.txtDisplayName.Visible = False
        '
        'txtOldInsCode
        '
        Me.txtOldInsCode.Location = New System.Drawing.Point(100, 100)
        Me.txtOldInsCode.Size = New System.Drawing.Size(10, 20)
        Me.txtOldInsCode.Visible = False
        '
        'lblold
        '
        Me.lblold.Location = New System.Drawing.Point(100, 100)
        Me.lblold.Visible = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font(Global.My.Resources.Resources.FONT_NAME, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = False
        Me.nbtDone.Location = New System.Drawing.Point(328, 353)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 74
        Me.nbtDone.Text = "Save"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font(Global.My.Resources.Resources.FONT_NAME, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(97, 103)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(104, 18)
        Me.NewLabel1.TabIndex = 75
        Me.NewLabel1.Text = "Client Display Name:"
        '
        'ntbDisplay
        '
        Me.ntbDisplay.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbDisplay.EditMaskActual = Nothing
        Me.ntbDisplay.Font = New System.Drawing.Font(Global.My.Resources.Resources.FONT_NAME, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbDisplay.HintText = ""
        Me.ntbDisplay.Location = New System.Drawing.Point(207, 94)
        Me.ntbDisplay.Multiline = True
        Me.ntbDisplay.MultilineNewLook = False
        Me.ntbDisplay.Name = "ntbDisplay"
        Me.ntbDisplay.ReadOnly = True
        Me.ntbDisplay.ReadOnlyNewLook = False
        Me.ntbDisplay.Size = New System.Drawing.Size(193, 33)
        Me.ntbDisplay.TabIndex = 76
        Me.ntbDisplay.TabStop = False
        Me.ntbDisplay.UsePasswordChar = False
        '
        'ntbUsername
        '
        Me.ntbUsername.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbUsername.EditMaskActual = Nothing
        Me.ntbUsername.Font = New System.Drawing.Font(Global.My.Resources.Resources.FONT_NAME, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbUsername.HintText = ""
        Me.ntbUsername.Location = New System.Drawing.Point(207, 144)
        Me.ntbUsername.MaxLength = 8
        Me.ntbUsername.Multiline = True
        Me.ntbUsername.MultilineNewLook = False
        Me.ntbUsername.Name = "ntbUsername"
        Me.ntbUsername.ReadOnly = True
        Me.ntbUsername.ReadOnlyNewLook = False
        Me.ntbUsername.Size = New System.Drawing.Size(193, 33)
        Me.ntbUsername.TabIndex = 79
        Me.ntbUsername.TabStop = False
        Me.ntbUsername.UsePasswordChar = False
        '
        'nlbInstallCode
        '
        Me.nlbInstallCode.AutoSize = True
        Me.nlbInstallCode.Font = New System.Drawing.Font(Global.My.Resources.Resources.FONT_NAME, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbInstallCode.Location = New System.Drawing.Point(111, 204)
        Me.nlbInstallCode.Name = "nlbInstallCode"
        Me.nlbInstallCode.Size = New System.Drawing.Size(90, 18)
        Me.nlbInstallCode.TabIndex = 78
        Me.nlbInstallCode.Text = "Install Code:"
        '
        'nlbUsername
        '
        Me.nlbUsername.AutoSize = True
        Me.nlbUsername.Font = New System.Drawing.Font(Global.My.Resources.Resources.FONT_NAME, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbUsername.Location = New System.Drawing.Point(123, 153)
        Me.nlbUsername.Name = "nlbUsername"
        Me.nlbUsername.Size = New System.Drawing.Size(78, 18)
        Me.nlbUsername.TabIndex = 77
        Me.nlbUsername.Text = "AppAccess:"
        '
        'ntbInstallCode
        '
        Me.ntbInstallCode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbInstallCode.EditMaskActual = "INSTALL_CODE_MASK"
        Me.ntbInstallCode.Font = New System.Drawing.Font(Global.My.Resources.Resources.FONT_NAME, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbInstallCode.HintText = ""
        Me.ntbInstallCode.Location = New System.Drawing.Point(207, 195)
        Me.ntbInstallCode.MaxLength = 8
        Me.ntbInstallCode.Multiline = True
        Me.ntbInstallCode.MultilineNewLook = False
        Me.ntbInstallCode.Name = "ntbInstallCode"
        Me.ntbInstallCode.ReadOnly = True
        Me.ntbInstallCode.ReadOnlyNewLook = False
        Me.ntbInstallCode.Size = New System.Drawing.Size(193, 33)
        Me.ntbInstallCode.TabIndex = 80
        Me.ntbInstallCode.TabStop = False
        Me.ntbInstallCode.Text = "INSTALL_CODE_TEXT"
        Me.ntbInstallCode.UsePasswordChar = False
        '
        'ntbOriginal
        '
        Me.ntbOriginal.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbOriginal.EditMaskActual = "INSTALL_CODE_MASK"
        Me.ntbOriginal.Font = New System.Drawing.Font(Global.My.Resources.Resources.FONT_NAME, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbOriginal.HintText = ""
        Me.ntbOriginal.Location = New System.Drawing.Point(207, 264)
        Me.ntbOriginal.MaxLength = 8
        Me.ntbOriginal.Multiline = True
        Me.ntbOriginal.MultilineNewLook = False
        Me.ntbOriginal.Name = "ntbOriginal"
        Me.ntbOriginal.ReadOnly = True
        Me.ntbOriginal.ReadOnlyNewLook = True
        Me.ntbOriginal.Size = New System.Drawing.Size(193, 33)
        Me.ntbOriginal.TabIndex = 81
        Me.ntbOriginal.TabStop = False
        Me.ntbOriginal.Text = "INSTALL_CODE_TEXT"
        Me.ntbOriginal.UsePasswordChar = False
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font(Global.My.Resources.Resources.FONT_NAME, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(18, 273)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(183, 18)
        Me.NewLabel2.TabIndex = 82
        Me.NewLabel2.Text = "SpeakUp Password (Default):"
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(Global.My.Resources.Resources.FONT_NAME, 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(207, 353)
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
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(466, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = "SITE MANAGEMENT"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'frmNewLookAddSite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(472, 410)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewLabel2)
        Me.Controls.Add(Me.ntbOriginal)
        Me.Controls.Add(Me.ntbUsername)
        Me.Controls.Add(Me.nlbInstallCode)
        Me.Controls.Add(Me.nlbUsername)
        Me.Controls.Add(Me.ntbInstallCode)
        Me.Controls.Add(Me.ntbDisplay)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nbtDone)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookAddSite"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookAddSite"
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.ntbDisplay, 0)
        Me.Controls.SetChildIndex(Me.ntbInstallCode, 0)
        Me.Controls.SetChildIndex(Me.nlbUsername, 0)
        Me.Controls.SetChildIndex(Me.nlbInstallCode, 0)
        Me.Controls.SetChildIndex(Me.ntbUsername, 0)
        Me.Controls.SetChildIndex(Me.ntbOriginal, 0)
        Me.Controls.SetChildIndex(Me.NewLabel2, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.Label18, 0)
        Me.Controls.SetChildIndex(Me.cboServer, 0)
        Me.Controls.SetChildIndex(Me.Label19, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.mtbCode, 0)
        Me.Controls.SetChildIndex(Me.mtbUsername, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.txtDisplayName, 0)
        Me.Controls.SetChildIndex(Me.lblold, 0)
        Me.Controls.SetChildIndex(Me.txtOldInsCode, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents ntbDisplay As WelroDex.NewTextBox
    Friend WithEvents ntbUsername As WelroDex.NewTextBox
    Friend WithEvents nlbInstallCode As WelroDex.NewLabel
    Friend WithEvents nlbUsername As WelroDex.NewLabel
    Friend WithEvents ntbInstallCode As WelroDex.NewTextBox
    Friend WithEvents ntbOriginal As WelroDex.NewTextBox
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
End Class
End Namespace

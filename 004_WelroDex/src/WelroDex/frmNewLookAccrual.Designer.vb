Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookAccrual
    Inherits WelroDex.frmAccrual

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlOverLay As System.Windows.Forms.Panel
    Friend WithEvents ngrMain As WelroDex.NewuctGrid
    Friend WithEvents ndteAccrueAsAt As WelroDex.NewuctDate
    Friend WithEvents nlblBal As WelroDex.NewLabel
    Friend WithEvents lblAsAt As WelroDex.NewLabel
    Friend WithEvents nTBAccrual As WelroDex.NewTitleBar
    Friend WithEvents btnNewLookDone As WelroDex.NewButton
    Friend WithEvents btnNewLookCancel As WelroDex.NewButton
    Friend WithEvents btnNewLookCreate As WelroDex.NewButton
    Friend WithEvents btnNewLookDelete As WelroDex.NewButton
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlbtnprint As WelroDex.NewButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookAccrual))
        Me.pnlOverLay = New System.Windows.Forms.Panel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.btnNewLookCreate = New WelroDex.NewButton()
        Me.btnNewLookDelete = New WelroDex.NewButton()
        Me.btnNewLookDone = New WelroDex.NewButton()
        Me.btnNewLookCancel = New WelroDex.NewButton()
        Me.ndteAccrueAsAt = New WelroDex.NewuctDate()
        Me.nlblBal = New WelroDex.NewLabel()
        Me.lblAsAt = New WelroDex.NewLabel()
        Me.ngrMain = New WelroDex.NewuctGrid()
        Me.nTBAccrual = New WelroDex.NewTitleBar()
        Me.nlbtnprint = New WelroDex.NewButton()
        Me.pnlOverLay.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlOverLay
        '
        Me.pnlOverLay.Controls.Add(Me.nlbtnprint)
        Me.pnlOverLay.Controls.Add(Me.NewLabel1)
        Me.pnlOverLay.Controls.Add(Me.btnNewLookCreate)
        Me.pnlOverLay.Controls.Add(Me.btnNewLookDelete)
        Me.pnlOverLay.Controls.Add(Me.btnNewLookDone)
        Me.pnlOverLay.Controls.Add(Me.btnNewLookCancel)
        Me.pnlOverLay.Controls.Add(Me.ndteAccrueAsAt)
        Me.pnlOverLay.Controls.Add(Me.nlblBal)
        Me.pnlOverLay.Controls.Add(Me.lblAsAt)
        Me.pnlOverLay.Controls.Add(Me.ngrMain)
        Me.pnlOverLay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlOverLay.Location = New System.Drawing.Point(3, 99)
        Me.pnlOverLay.Name = "pnlOverLay"
        Me.pnlOverLay.Size = New System.Drawing.Size(632, 426)
        Me.pnlOverLay.TabIndex = 39
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(107, 346)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(26, 18)
        Me.NewLabel1.TabIndex = 33
        Me.NewLabel1.Text = ""
        '
        'btnNewLookCreate
        '
        Me.btnNewLookCreate.FlatAppearance.BorderSize = 0
        Me.btnNewLookCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNewLookCreate.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnNewLookCreate.Highlight = False
        Me.btnNewLookCreate.InvertBorder = False
        Me.btnNewLookCreate.Location = New System.Drawing.Point(441, 304)
        Me.btnNewLookCreate.Name = "btnNewLookCreate"
        Me.btnNewLookCreate.OverrideButtonColours = False
        Me.btnNewLookCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnNewLookCreate.Size = New System.Drawing.Size(115, 33)
        Me.btnNewLookCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.btnNewLookCreate.TabIndex = 32
        Me.btnNewLookCreate.Text = ""
        Me.btnNewLookCreate.UseVisualStyleBackColor = False
        Me.btnNewLookCreate.VeryRound = False
        '
        'btnNewLookDelete
        '
        Me.btnNewLookDelete.FlatAppearance.BorderSize = 0
        Me.btnNewLookDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNewLookDelete.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnNewLookDelete.Highlight = True
        Me.btnNewLookDelete.InvertBorder = False
        Me.btnNewLookDelete.Location = New System.Drawing.Point(320, 304)
        Me.btnNewLookDelete.Name = "btnNewLookDelete"
        Me.btnNewLookDelete.OverrideButtonColours = False
        Me.btnNewLookDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnNewLookDelete.Size = New System.Drawing.Size(115, 33)
        Me.btnNewLookDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.btnNewLookDelete.TabIndex = 31
        Me.btnNewLookDelete.Text = ""
        Me.btnNewLookDelete.UseVisualStyleBackColor = False
        Me.btnNewLookDelete.VeryRound = False
        '
        'btnNewLookDone
        '
        Me.btnNewLookDone.FlatAppearance.BorderSize = 0
        Me.btnNewLookDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNewLookDone.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnNewLookDone.Highlight = True
        Me.btnNewLookDone.InvertBorder = True
        Me.btnNewLookDone.Location = New System.Drawing.Point(503, 380)
        Me.btnNewLookDone.Name = "btnNewLookDone"
        Me.btnNewLookDone.OverrideButtonColours = False
        Me.btnNewLookDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnNewLookDone.Size = New System.Drawing.Size(115, 33)
        Me.btnNewLookDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.btnNewLookDone.TabIndex = 30
        Me.btnNewLookDone.Text = ""
        Me.btnNewLookDone.UseVisualStyleBackColor = False
        Me.btnNewLookDone.VeryRound = False
        '
        'btnNewLookCancel
        '
        Me.btnNewLookCancel.FlatAppearance.BorderSize = 0
        Me.btnNewLookCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNewLookCancel.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnNewLookCancel.Highlight = False
        Me.btnNewLookCancel.InvertBorder = True
        Me.btnNewLookCancel.Location = New System.Drawing.Point(382, 380)
        Me.btnNewLookCancel.Name = "btnNewLookCancel"
        Me.btnNewLookCancel.OverrideButtonColours = False
        Me.btnNewLookCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnNewLookCancel.Size = New System.Drawing.Size(115, 33)
        Me.btnNewLookCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.btnNewLookCancel.TabIndex = 29
        Me.btnNewLookCancel.Text = ""
        Me.btnNewLookCancel.UseVisualStyleBackColor = False
        Me.btnNewLookCancel.VeryRound = False
        '
        'ndteAccrueAsAt
        '
        Me.ndteAccrueAsAt.AutoSize = True
        Me.ndteAccrueAsAt.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ndteAccrueAsAt.Location = New System.Drawing.Point(161, 306)
        Me.ndteAccrueAsAt.Margin = New System.Windows.Forms.Padding(0)
        Me.ndteAccrueAsAt.Name = "ndteAccrueAsAt"
        Me.ndteAccrueAsAt.Size = New System.Drawing.Size(139, 30)
        Me.ndteAccrueAsAt.TabIndex = 3
        Me.ndteAccrueAsAt.Value = ""
        '
        'nlblBal
        '
        Me.nlblBal.AutoSize = True
        Me.nlblBal.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlblBal.Location = New System.Drawing.Point(158, 346)
        Me.nlblBal.Name = "nlblBal"
        Me.nlblBal.Size = New System.Drawing.Size(61, 18)
        Me.nlblBal.TabIndex = 2
        Me.nlblBal.Text = ""
        '
        'lblAsAt
        '
        Me.lblAsAt.AutoSize = True
        Me.lblAsAt.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblAsAt.Location = New System.Drawing.Point(4, 311)
        Me.lblAsAt.Name = "lblAsAt"
        Me.lblAsAt.Size = New System.Drawing.Size(151, 18)
        Me.lblAsAt.TabIndex = 1
        Me.lblAsAt.Text = ""
        '
        'ngrMain
        '
        Me.ngrMain.FontForDisplay = New System.Drawing.Font("", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrMain.Location = New System.Drawing.Point(4, 4)
        Me.ngrMain.Name = "ngrMain"
        Me.ngrMain.Size = New System.Drawing.Size(614, 294)
        Me.ngrMain.TabIndex = 0
        Me.ngrMain.usrAllowColumnSort = False
        Me.ngrMain.usrAllowMultiSelect = False
        Me.ngrMain.usrAllowRowDrag = False
        Me.ngrMain.usrColHeaderHeight = 35
        Me.ngrMain.usrColWidthIsPercentage = True
        Me.ngrMain.usrFrozenColumnCount = 0
        Me.ngrMain.usrIncludeCommasInNumericValues = False
        Me.ngrMain.usrRowHeaderWidth = 20
        Me.ngrMain.usrRowHeight = 35
        Me.ngrMain.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ngrMain.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nTBAccrual
        '
        Me.nTBAccrual.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.nTBAccrual.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.nTBAccrual.Dock = System.Windows.Forms.DockStyle.Top
        Me.nTBAccrual.HighlightColor = System.Drawing.Color.DarkGray
        Me.nTBAccrual.HighlightOnClick = True
        Me.nTBAccrual.Icon = CType(resources.GetObject(""), System.Drawing.Image)
        Me.nTBAccrual.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.nTBAccrual.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.nTBAccrual.Location = New System.Drawing.Point(3, 3)
        Me.nTBAccrual.Name = "nTBAccrual"
        Me.nTBAccrual.Resizable = False
        Me.nTBAccrual.RoundedCorners = True
        Me.nTBAccrual.Size = New System.Drawing.Size(632, 96)
        Me.nTBAccrual.TabIndex = 63
        Me.nTBAccrual.Text = ""
        Me.nTBAccrual.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.nTBAccrual.TitleVisible = True
        '
        'nlbtnprint
        '
        Me.nlbtnprint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbtnprint.FlatAppearance.BorderSize = 0
        Me.nlbtnprint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnprint.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnprint.Highlight = True
        Me.nlbtnprint.InvertBorder = True
        Me.nlbtnprint.Location = New System.Drawing.Point(7, 380)
        Me.nlbtnprint.Name = "nlbtnprint"
        Me.nlbtnprint.OverrideButtonColours = False
        Me.nlbtnprint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnprint.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnprint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nlbtnprint.TabIndex = 34
        Me.nlbtnprint.Text = ""
        Me.nlbtnprint.UseVisualStyleBackColor = False
        Me.nlbtnprint.VeryRound = False
        '
        'frmNewLookAccrual
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(638, 528)
        Me.ControlBox = True
        Me.Controls.Add(Me.pnlOverLay)
        Me.Controls.Add(Me.nTBAccrual)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookAccrual"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Controls.SetChildIndex(Me._grdMain, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.lblBal, 0)
        Me.Controls.SetChildIndex(Me.btnCreate, 0)
        Me.Controls.SetChildIndex(Me.btnDelete, 0)
        Me.Controls.SetChildIndex(Me.dteAccrueAsAt, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.nTBAccrual, 0)
        Me.Controls.SetChildIndex(Me.pnlOverLay, 0)
        Me.pnlOverLay.ResumeLayout(False)
        Me.pnlOverLay.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace

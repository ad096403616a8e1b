Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookStoreMapEdit
    Inherits WelroDex.frmStoreMapEdit

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookStoreMapEdit))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nlbMain = New WelroDex.NewLabel()
        Me.ntbMeridian = New WelroDex.NewTextBox()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.ncoStore = New WelroDex.NewCombo()
        Me.ntbPrefix = New WelroDex.NewTextBox()
        Me.nlbSub = New WelroDex.NewLabel()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Visible = False
        '
        'lblMain
        '
        Me.lblMain.Location = New System.Drawing.Point(100, 100)
        Me.lblMain.Size = New System.Drawing.Size(10, 10)
        Me.lblMain.Visible = False
        '
        'txtMeridian
        '
        Me.txtMeridian.Location = New System.Drawing.Point(100, 100)
        Me.txtMeridian.Size = New System.Drawing.Size(10, 20)
        Me.txtMeridian.Visible = False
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
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(100, 100)
        Me.txtPrefix.Size = New System.Drawing.Size(10, 20)
        Me.txtPrefix.Visible = False
        '
        'lblSub
        '
        Me.lblSub.Location = New System.Drawing.Point(100, 100)
        Me.lblSub.Size = New System.Drawing.Size(10, 10)
        Me.lblSub.Visible = False
        '
        'cboStore
        '
        Me.cboStore.Location = New System.Drawing.Point(100, 100)
        Me.cboStore.Size = New System.Drawing.Size(20, 21)
        Me.cboStore.Visible = False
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(422, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Modify the existing Store Prefix mapping"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(290, 386)
        Me.nbtDone.Name = "nbtDone"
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
        Me.nbtCancel.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(160, 386)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nlbMain
        '
        Me.nlbMain.AutoSize = True
        Me.nlbMain.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbMain.Location = New System.Drawing.Point(54, 102)
        Me.nlbMain.Name = "nlbMain"
        Me.nlbMain.Size = New System.Drawing.Size(133, 18)
        Me.nlbMain.TabIndex = 79
        Me.nlbMain.Text = "Store Name:"
        '
        'ntbMeridian
        '
        Me.ntbMeridian.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbMeridian.EditMaskActual = Nothing
        Me.ntbMeridian.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbMeridian.HintText = ""
        Me.ntbMeridian.Location = New System.Drawing.Point(57, 123)
        Me.ntbMeridian.Multiline = True
        Me.ntbMeridian.MultilineNewLook = False
        Me.ntbMeridian.Name = "ntbMeridian"
        Me.ntbMeridian.ReadOnly = True
        Me.ntbMeridian.Size = New System.Drawing.Size(215, 33)
        Me.ntbMeridian.TabIndex = 80
        Me.ntbMeridian.TabStop = False
        Me.ntbMeridian.UsePasswordChar = False
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(54, 190)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(104, 18)
        Me.NewLabel2.TabIndex = 81
        Me.NewLabel2.Text = "Store:"
        '
        'ncoStore
        '
        Me.ncoStore.CheckBoxes = False
        Me.ncoStore.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoStore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoStore.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoStore.ForceRounded = False
        Me.ncoStore.FormattingEnabled = True
        Me.ncoStore.Highlight = False
        Me.ncoStore.InvertBorder = False
        Me.ncoStore.Location = New System.Drawing.Point(57, 211)
        Me.ncoStore.Name = "ncoStore"
        Me.ncoStore.Size = New System.Drawing.Size(309, 33)
        Me.ncoStore.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoStore.TabIndex = 82
        Me.ncoStore.TextDisplayPrefix = ""
        '
        'ntbPrefix
        '
        Me.ntbPrefix.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbPrefix.EditMaskActual = Nothing
        Me.ntbPrefix.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbPrefix.HintText = ""
        Me.ntbPrefix.Location = New System.Drawing.Point(57, 299)
        Me.ntbPrefix.Multiline = True
        Me.ntbPrefix.MultilineNewLook = False
        Me.ntbPrefix.Name = "ntbPrefix"
        Me.ntbPrefix.ReadOnly = True
        Me.ntbPrefix.Size = New System.Drawing.Size(215, 33)
        Me.ntbPrefix.TabIndex = 84
        Me.ntbPrefix.TabStop = False
        Me.ntbPrefix.UsePasswordChar = False
        '
        'nlbSub
        '
        Me.nlbSub.AutoSize = True
        Me.nlbSub.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbSub.Location = New System.Drawing.Point(54, 278)
        Me.nlbSub.Name = "nlbSub"
        Me.nlbSub.Size = New System.Drawing.Size(50, 18)
        Me.nlbSub.TabIndex = 83
        Me.nlbSub.Text = "Prefix:"
        '
        'frmNewLookStoreMapEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(428, 439)
        Me.Controls.Add(Me.nlbMain)
        Me.Controls.Add(Me.ntbPrefix)
        Me.Controls.Add(Me.nlbSub)
        Me.Controls.Add(Me.ncoStore)
        Me.Controls.Add(Me.NewLabel2)
        Me.Controls.Add(Me.ntbMeridian)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = Global.System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(100, 100)
        Me.Name = "frmNewLookStoreMapEdit"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookStoreMapEdit"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.ntbMeridian, 0)
        Me.Controls.SetChildIndex(Me.NewLabel2, 0)
        Me.Controls.SetChildIndex(Me.ncoStore, 0)
        Me.Controls.SetChildIndex(Me.nlbSub, 0)
        Me.Controls.SetChildIndex(Me.ntbPrefix, 0)
        Me.Controls.SetChildIndex(Me.cboStore, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.lblMain, 0)
        Me.Controls.SetChildIndex(Me.txtMeridian, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.lblSub, 0)
        Me.Controls.SetChildIndex(Me.txtPrefix, 0)
        Me.Controls.SetChildIndex(Me.nlbMain, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nlbMain As WelroDex.NewLabel
    Friend WithEvents ntbMeridian As WelroDex.NewTextBox
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents ncoStore As WelroDex.NewCombo
    Friend WithEvents ntbPrefix As WelroDex.NewTextBox
    Friend WithEvents nlbSub As WelroDex.NewLabel
End Class
End Namespace

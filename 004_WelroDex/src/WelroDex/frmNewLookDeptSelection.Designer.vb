Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookDeptSelection
    Inherits WelroDex.frmDeptSelection

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookDeptSelection))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.nlchkSelall = New WelroDex.NewCheckBox()
        Me.nlbtnOk = New WelroDex.NewButton()
        Me.nlbtnCancel = New WelroDex.NewButton()
        Me.nlvDepts = New WelroDex.NewListView()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.nlchkSelall)
        Me.Panel1.Controls.Add(Me.nlbtnOk)
        Me.Panel1.Controls.Add(Me.nlbtnCancel)
        Me.Panel1.Controls.Add(Me.nlvDepts)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 76)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(374, 314)
        Me.Panel1.TabIndex = 5
        '
        'nlchkSelall
        '
        Me.nlchkSelall.AutoSize = True
        Me.nlchkSelall.BackColor = System.Drawing.Color.Transparent
        Me.nlchkSelall.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkSelall.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkSelall.Highlight = False
        Me.nlchkSelall.Location = New System.Drawing.Point(10, 227)
        Me.nlchkSelall.Name = "nlchkSelall"
        Me.nlchkSelall.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkSelall.Size = New System.Drawing.Size(181, 33)
        Me.nlchkSelall.TabIndex = 3
        Me.nlchkSelall.Text = ""
        Me.nlchkSelall.UseVisualStyleBackColor = False
        '
        'nlbtnOk
        '
        Me.nlbtnOk.FlatAppearance.BorderSize = 0
        Me.nlbtnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnOk.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnOk.Highlight = False
        Me.nlbtnOk.InvertBorder = False
        Me.nlbtnOk.Location = New System.Drawing.Point(256, 266)
        Me.nlbtnOk.Name = "nlbtnOk"
        Me.nlbtnOk.OverrideButtonColours = False
        Me.nlbtnOk.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnOk.Size = New System.Drawing.Size(100, 33)
        Me.nlbtnOk.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnOk.TabIndex = 2
        Me.nlbtnOk.Text = ""
        Me.nlbtnOk.UseVisualStyleBackColor = False
        Me.nlbtnOk.VeryRound = False
        '
        'nlbtnCancel
        '
        Me.nlbtnCancel.FlatAppearance.BorderSize = 0
        Me.nlbtnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnCancel.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnCancel.Highlight = False
        Me.nlbtnCancel.InvertBorder = False
        Me.nlbtnCancel.Location = New System.Drawing.Point(148, 266)
        Me.nlbtnCancel.Name = "nlbtnCancel"
        Me.nlbtnCancel.OverrideButtonColours = False
        Me.nlbtnCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnCancel.Size = New System.Drawing.Size(100, 33)
        Me.nlbtnCancel.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nlbtnCancel.TabIndex = 1
        Me.nlbtnCancel.Text = ""
        Me.nlbtnCancel.UseVisualStyleBackColor = False
        Me.nlbtnCancel.VeryRound = False
        '
        'nlvDepts
        '
        Me.nlvDepts.AutoSizeColumns = True
        Me.nlvDepts.BackColor = System.Drawing.Color.White
        Me.nlvDepts.BackgroundImage = CType(resources.GetObject("nlvDepts.BackgroundImage"), System.Drawing.Image)
        Me.nlvDepts.BackgroundImageTiled = True
        Me.nlvDepts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvDepts.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvDepts.FontPaddingPoints = 8.0!
        Me.nlvDepts.ForceLeftAlign = False
        Me.nlvDepts.HideHeaders = False
        Me.nlvDepts.HideSelection = False
        Me.nlvDepts.Location = New System.Drawing.Point(13, 7)
        Me.nlvDepts.MultiSelect = False
        Me.nlvDepts.Name = "nlvDepts"
        Me.nlvDepts.Size = New System.Drawing.Size(346, 214)
        Me.nlvDepts.TabIndex = 0
        Me.nlvDepts.UseCompatibleStateImageBehavior = False
        Me.nlvDepts.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvDepts.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(1, 122, 204)
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(374, 73)
        Me.NewTitleBar1.TabIndex = 6
        Me.NewTitleBar1.Text = ""
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'frmNewLookDeptSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(380, 393)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookDeptSelection"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Controls.SetChildIndex(Me.lvDepts, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.chkSelall, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlbtnOk As WelroDex.NewButton
    Friend WithEvents nlbtnCancel As WelroDex.NewButton
    Friend WithEvents nlvDepts As WelroDex.NewListView
    Friend WithEvents nlchkSelall As WelroDex.NewCheckBox

End Class
End Namespace

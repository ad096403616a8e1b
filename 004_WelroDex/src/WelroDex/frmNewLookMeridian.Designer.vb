Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookMeridian
    Inherits WelroDex.frmMeridian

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
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
#Region " VISUAL STUDIO "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookMeridian))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.nbtnOK = New WelroDex.NewButton()
        Me.nbtnCancel = New WelroDex.NewButton()
        Me.nbtnMoveDown = New WelroDex.NewButton()
        Me.nbtnMoveUp = New WelroDex.NewButton()
        Me.nbtnDelete = New WelroDex.NewButton()
        Me.nbtnAdd = New WelroDex.NewButton()
        Me.ngrd = New WelroDex.NewuctGrid()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'NewTitleBar1
        '
        '
        '
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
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
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(838, 96)
        Me.NewTitleBar1.TabIndex = 70
        Me.NewTitleBar1.Text = "Language Name Static Scrollable"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.ngrd)
        Me.Panel1.Controls.Add(Me.nbtnOK)
        Me.Panel1.Controls.Add(Me.nbtnCancel)
        Me.Panel1.Controls.Add(Me.nbtnMoveDown)
        Me.Panel1.Controls.Add(Me.nbtnMoveUp)
        Me.Panel1.Controls.Add(Me.nbtnDelete)
        Me.Panel1.Controls.Add(Me.nbtnAdd)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 99)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(838, 435)
        Me.Panel1.TabIndex = 71
        '
        'nbtnOK
        '
        Me.nbtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnOK.FlatAppearance.BorderSize = 0
        Me.nbtnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnOK.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnOK.Highlight = False
        Me.nbtnOK.InvertBorder = False
        Me.nbtnOK.Location = New System.Drawing.Point(595, 387)
        Me.nbtnOK.Name = "nbtnOK"
        Me.nbtnOK.OverrideButtonColours = False
        Me.nbtnOK.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnOK.Size = New System.Drawing.Size(115, 33)
        Me.nbtnOK.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnOK.TabIndex = 5
        Me.nbtnOK.Text = "OK"
        Me.nbtnOK.UseVisualStyleBackColor = False
        Me.nbtnOK.VeryRound = False
        '
        'nbtnCancel
        '
        Me.nbtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnCancel.FlatAppearance.BorderSize = 0
        Me.nbtnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnCancel.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnCancel.Highlight = False
        Me.nbtnCancel.InvertBorder = False
        Me.nbtnCancel.Location = New System.Drawing.Point(716, 387)
        Me.nbtnCancel.Name = "nbtnCancel"
        Me.nbtnCancel.OverrideButtonColours = False
        Me.nbtnCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtnCancel.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnCancel.TabIndex = 4
        Me.nbtnCancel.Text = "Cancel"
        Me.nbtnCancel.UseVisualStyleBackColor = False
        Me.nbtnCancel.VeryRound = False
        '
        'nbtnMoveDown
        '
        Me.nbtnMoveDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnMoveDown.FlatAppearance.BorderSize = 0
        Me.nbtnMoveDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnMoveDown.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnMoveDown.Highlight = False
        Me.nbtnMoveDown.InvertBorder = False
        Me.nbtnMoveDown.Location = New System.Drawing.Point(421, 387)
        Me.nbtnMoveDown.Name = "nbtnMoveDown"
        Me.nbtnMoveDown.OverrideButtonColours = False
        Me.nbtnMoveDown.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnMoveDown.Size = New System.Drawing.Size(115, 33)
        Me.nbtnMoveDown.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnMoveDown.TabIndex = 3
        Me.nbtnMoveDown.Text = "Move Down"
        Me.nbtnMoveDown.UseVisualStyleBackColor = False
        Me.nbtnMoveDown.VeryRound = False
        '
        'nbtnMoveUp
        '
        Me.nbtnMoveUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnMoveUp.FlatAppearance.BorderSize = 0
        Me.nbtnMoveUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnMoveUp.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnMoveUp.Highlight = False
        Me.nbtnMoveUp.InvertBorder = False
        Me.nbtnMoveUp.Location = New System.Drawing.Point(300, 387)
        Me.nbtnMoveUp.Name = "nbtnMoveUp"
        Me.nbtnMoveUp.OverrideButtonColours = False
        Me.nbtnMoveUp.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnMoveUp.Size = New System.Drawing.Size(115, 33)
        Me.nbtnMoveUp.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnMoveUp.TabIndex = 2
        Me.nbtnMoveUp.Text = "Move Up"
        Me.nbtnMoveUp.UseVisualStyleBackColor = False
        Me.nbtnMoveUp.VeryRound = False
        '
        'nbtnDelete
        '
        Me.nbtnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtnDelete.FlatAppearance.BorderSize = 0
        Me.nbtnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnDelete.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnDelete.Highlight = False
        Me.nbtnDelete.InvertBorder = False
        Me.nbtnDelete.Location = New System.Drawing.Point(130, 387)
        Me.nbtnDelete.Name = "nbtnDelete"
        Me.nbtnDelete.OverrideButtonColours = False
        Me.nbtnDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtnDelete.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnDelete.TabIndex = 1
        Me.nbtnDelete.Text = "Delete"
        Me.nbtnDelete.UseVisualStyleBackColor = False
        Me.nbtnDelete.VeryRound = False
        '
        'nbtnAdd
        '
        Me.nbtnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtnAdd.FlatAppearance.BorderSize = 0
        Me.nbtnAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnAdd.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnAdd.Highlight = False
        Me.nbtnAdd.InvertBorder = False
        Me.nbtnAdd.Location = New System.Drawing.Point(9, 387)
        Me.nbtnAdd.Name = "nbtnAdd"
        Me.nbtnAdd.OverrideButtonColours = False
        Me.nbtnAdd.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnAdd.Size = New System.Drawing.Size(115, 33)
        Me.nbtnAdd.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnAdd.TabIndex = 0
        Me.nbtnAdd.Text = "Add"
        Me.nbtnAdd.UseVisualStyleBackColor = False
        Me.nbtnAdd.VeryRound = False
        '
        'ngrd
        '
        Me.ngrd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrd.AutoResizeColumns = False
        Me.ngrd.FontForDisplay = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrd.Location = New System.Drawing.Point(9, 6)
        Me.ngrd.Name = "ngrd"
        Me.ngrd.Size = New System.Drawing.Size(822, 365)
        Me.ngrd.TabIndex = 6
        Me.ngrd.usrAdvanced = ""
        Me.ngrd.usrAllowColumnSort = False
        Me.ngrd.usrAllowMultiSelect = False
        Me.ngrd.usrAllowRowDrag = False
        Me.ngrd.usrColHeaderHeight = 35
        Me.ngrd.usrColWidthIsPercentage = True
        Me.ngrd.usrFrozenColumnCount = 0
        Me.ngrd.usrIncludeCommasInNumericValues = False
        Me.ngrd.usrRowHeaderWidth = 20
        Me.ngrd.usrRowHeight = 35
        Me.ngrd.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ngrd.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'frmNewLookMeridian
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(844, 537)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookMeridian"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents nbtnOK As NewButton
    Friend WithEvents nbtnCancel As NewButton
    Friend WithEvents nbtnMoveDown As NewButton
    Friend WithEvents nbtnMoveUp As NewButton
    Friend WithEvents nbtnDelete As NewButton
    Friend WithEvents nbtnAdd As NewButton
    Friend WithEvents ngrd As NewuctGrid

#End Region

End Class
End Namespace

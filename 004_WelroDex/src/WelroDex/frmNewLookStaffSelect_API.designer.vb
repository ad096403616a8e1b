Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookStaffSelect_API
    Inherits frmStaffSelect_API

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookStaffSelect_API))
        Me.NewTitleBar1 = New NewTitleBar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ntbFilterEmployee = New NewTextBox()
        Me.NewLabel1 = New NewLabel()
        Me.nbtCalcCosts = New NewButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.nlbFilter = New NewLabel()
        Me.ncoFilter = New NewCombo()
        Me.pnlSelectAll = New System.Windows.Forms.Panel()
        Me.ncbSelectAll = New NewCheckBox()
        Me.nbtOK = New NewButton()
        Me.nlvMain = New NewListView()
        Me.nbtCancel = New NewButton()
        Me.grpKey.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlSelectAll.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwStaff
        '
        Me.lvwStaff.Location = New System.Drawing.Point(100, 100)
        Me.lvwStaff.Size = New System.Drawing.Size(10, 10)
        Me.lvwStaff.Visible = False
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
        'grpKey
        '
        Me.grpKey.Location = New System.Drawing.Point(100, 100)
        Me.grpKey.Size = New System.Drawing.Size(10, 10)
        Me.grpKey.Visible = False
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Location = New System.Drawing.Point(100, 100)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Visible = False
        '
        'UctComboboxChecklist1
        '
        Me.UctComboboxChecklist1.Location = New System.Drawing.Point(100, 100)
        Me.UctComboboxChecklist1.Size = New System.Drawing.Size(10, 21)
        Me.UctComboboxChecklist1.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1018, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Select Staff"
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.ntbFilterEmployee)
        Me.Panel1.Controls.Add(Me.NewLabel1)
        Me.Panel1.Controls.Add(Me.nbtCalcCosts)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.nbtOK)
        Me.Panel1.Controls.Add(Me.nlvMain)
        Me.Panel1.Controls.Add(Me.nbtCancel)
        Me.Panel1.Location = New System.Drawing.Point(3, 97)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1018, 625)
        Me.Panel1.TabIndex = 73
        '
        'ntbFilterEmployee
        '
        Me.ntbFilterEmployee.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbFilterEmployee.EditMaskActual = Nothing
        Me.ntbFilterEmployee.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbFilterEmployee.HintText = ""
        Me.ntbFilterEmployee.Location = New System.Drawing.Point(135, 46)
        Me.ntbFilterEmployee.Multiline = True
        Me.ntbFilterEmployee.MultilineNewLook = False
        Me.ntbFilterEmployee.Name = "ntbFilterEmployee"
        Me.ntbFilterEmployee.ReadOnly = True
        Me.ntbFilterEmployee.ReadOnlyNewLook = False
        Me.ntbFilterEmployee.Size = New System.Drawing.Size(158, 33)
        Me.ntbFilterEmployee.TabIndex = 71
        Me.ntbFilterEmployee.TabStop = False
        Me.ntbFilterEmployee.UsePasswordChar = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.ForeColor = System.Drawing.Color.Black
        Me.NewLabel1.Location = New System.Drawing.Point(11, 52)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(118, 18)
        Me.NewLabel1.TabIndex = 70
        Me.NewLabel1.Text = "Filter Employee:"
        '
        'nbtCalcCosts
        '
        Me.nbtCalcCosts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCalcCosts.FlatAppearance.BorderSize = 0
        Me.nbtCalcCosts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCalcCosts.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCalcCosts.Highlight = False
        Me.nbtCalcCosts.InvertBorder = False
        Me.nbtCalcCosts.Location = New System.Drawing.Point(779, 7)
        Me.nbtCalcCosts.Name = "nbtCalcCosts"
        Me.nbtCalcCosts.OverrideButtonColours = False
        Me.nbtCalcCosts.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCalcCosts.Size = New System.Drawing.Size(221, 33)
        Me.nbtCalcCosts.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtCalcCosts.TabIndex = 69
        Me.nbtCalcCosts.Text = "Calculate Costs"
        Me.nbtCalcCosts.UseVisualStyleBackColor = False
        Me.nbtCalcCosts.VeryRound = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Controls.Add(Me.pnlSelectAll)
        Me.Panel3.Location = New System.Drawing.Point(9, 7)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(549, 33)
        Me.Panel3.TabIndex = 68
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.nlbFilter)
        Me.Panel4.Controls.Add(Me.ncoFilter)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(189, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(330, 33)
        Me.Panel4.TabIndex = 69
        '
        'nlbFilter
        '
        Me.nlbFilter.AutoSize = True
        Me.nlbFilter.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbFilter.ForeColor = System.Drawing.Color.Black
        Me.nlbFilter.Location = New System.Drawing.Point(3, 9)
        Me.nlbFilter.Name = "nlbFilter"
        Me.nlbFilter.Size = New System.Drawing.Size(143, 18)
        Me.nlbFilter.TabIndex = 65
        Me.nlbFilter.Text = "Pay Group Filter:"
        '
        'ncoFilter
        '
        Me.ncoFilter.CheckBoxes = True
        Me.ncoFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoFilter.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoFilter.ForceAtLeastOneCheck = False
        Me.ncoFilter.ForceRounded = True
        Me.ncoFilter.FormattingEnabled = True
        Me.ncoFilter.Highlight = False
        Me.ncoFilter.InvertBorder = False
        Me.ncoFilter.Location = New System.Drawing.Point(152, 0)
        Me.ncoFilter.Name = "ncoFilter"
        Me.ncoFilter.PopupThreshold = 0
        Me.ncoFilter.Size = New System.Drawing.Size(170, 33)
        Me.ncoFilter.Style = NewCombo.NewComboStyle.NORMAL
        Me.ncoFilter.TabIndex = 66
        Me.ncoFilter.Text = "All Pay Groups"
        Me.ncoFilter.TextDisplayPrefix = ""
        '
        'pnlSelectAll
        '
        Me.pnlSelectAll.Controls.Add(Me.ncbSelectAll)
        Me.pnlSelectAll.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSelectAll.Location = New System.Drawing.Point(0, 0)
        Me.pnlSelectAll.Name = "pnlSelectAll"
        Me.pnlSelectAll.Size = New System.Drawing.Size(189, 33)
        Me.pnlSelectAll.TabIndex = 69
        '
        'ncbSelectAll
        '
        Me.ncbSelectAll.AutoSize = True
        Me.ncbSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.ncbSelectAll.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncbSelectAll.ForeColor = System.Drawing.Color.Transparent
        Me.ncbSelectAll.Highlight = False
        Me.ncbSelectAll.Location = New System.Drawing.Point(0, 0)
        Me.ncbSelectAll.Name = "ncbSelectAll"
        Me.ncbSelectAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.ncbSelectAll.Size = New System.Drawing.Size(151, 33)
        Me.ncbSelectAll.TabIndex = 30
        Me.ncbSelectAll.Text = "Select All"
        Me.ncbSelectAll.UseVisualStyleBackColor = False
        Me.ncbSelectAll.Visible = False
        '
        'nbtOK
        '
        Me.nbtOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtOK.FlatAppearance.BorderSize = 0
        Me.nbtOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtOK.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtOK.Highlight = True
        Me.nbtOK.InvertBorder = True
        Me.nbtOK.Location = New System.Drawing.Point(885, 584)
        Me.nbtOK.Name = "nbtOK"
        Me.nbtOK.OverrideButtonColours = False
        Me.nbtOK.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtOK.Size = New System.Drawing.Size(115, 33)
        Me.nbtOK.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtOK.TabIndex = 29
        Me.nbtOK.Text = "OK"
        Me.nbtOK.UseVisualStyleBackColor = False
        Me.nbtOK.VeryRound = False
        '
        'nlvMain
        '
        Me.nlvMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvMain.AutoSizeColumns = True
        Me.nlvMain.BackColor = System.Drawing.Color.White
        Me.nlvMain.BackgroundImage = CType(resources.GetObject("nlvMain.BackgroundImage"), System.Drawing.Image)
        Me.nlvMain.BackgroundImageTiled = True
        Me.nlvMain.BorderColor = Nothing
        Me.nlvMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvMain.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvMain.FontPaddingPoints = 8.0!
        Me.nlvMain.ForceLeftAlign = False
        Me.nlvMain.FullRowSelect = True
        Me.nlvMain.HideHeaders = False
        Me.nlvMain.HideSelection = False
        Me.nlvMain.Location = New System.Drawing.Point(22, 91)
        Me.nlvMain.MultiSelect = False
        Me.nlvMain.Name = "nlvMain"
        Me.nlvMain.RoundedBase = NewListView.RoundedBaseOptions.NONE
        Me.nlvMain.Size = New System.Drawing.Size(978, 481)
        Me.nlvMain.TabIndex = 28
        Me.nlvMain.TopBorderColor = Nothing
        Me.nlvMain.UseCompatibleStateImageBehavior = False
        Me.nlvMain.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvMain.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(764, 584)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 27
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'frmNewLookStaffSelect_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1024, 728)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(1024, 728)
        Me.Name = "frmNewLookStaffSelect_API"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookStaffSelect_API"
        Me.Controls.SetChildIndex(Me.chkSelectAll, 0)
        Me.Controls.SetChildIndex(Me.grpKey, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.lvwStaff, 0)
        Me.Controls.SetChildIndex(Me.UctComboboxChecklist1, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.grpKey.ResumeLayout(False)
        Me.grpKey.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlSelectAll.ResumeLayout(False)
        Me.pnlSelectAll.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents nlbFilter As NewLabel
    Friend WithEvents ncoFilter As NewCombo
    Friend WithEvents pnlSelectAll As System.Windows.Forms.Panel
    Friend WithEvents ncbSelectAll As NewCheckBox
    Friend WithEvents nbtOK As NewButton
    Friend WithEvents nlvMain As NewListView
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nbtCalcCosts As NewButton
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents ntbFilterEmployee As NewTextBox
End Class
End Namespace

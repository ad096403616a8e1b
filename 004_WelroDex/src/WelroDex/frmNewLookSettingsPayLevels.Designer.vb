Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSettingsPayLevels
    Inherits WelroDex.frmPayLevelsByPayGroup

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsPayLevels))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nlvLevel = New WelroDex.NewListView()
        Me.nbtDone = New WelroDex.NewButton()
        Me.ncoPayGroup = New WelroDex.NewCombo()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nbtCreate = New WelroDex.NewButton()
        Me.nbtEdit = New WelroDex.NewButton()
        Me.nbtDelete = New WelroDex.NewButton()
        Me.nbtDown = New WelroDex.NewButton()
        Me.nbtUp = New WelroDex.NewButton()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.nraActualDate = New WelroDex.NewRadioButton()
        Me.nraStartNextPeriod = New WelroDex.NewRadioButton()
        Me.nraStartCurrentPeriod = New WelroDex.NewRadioButton()
        Me.nbtAutoPayLevel = New WelroDex.NewButton()
        Me.nbtnStaff = New WelroDex.NewButton()
        Me.gbOptions.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(-124, 22)
        Me.btnClose.Size = New System.Drawing.Size(10, 10)
        Me.btnClose.Visible = False
        '
        'gbOptions
        '
        Me.gbOptions.Location = New System.Drawing.Point(50, 150)
        Me.gbOptions.Size = New System.Drawing.Size(10, 10)
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(50, 150)
        Me.GroupBox2.Size = New System.Drawing.Size(10, 10)
        Me.GroupBox2.Visible = False
        '
        'btnAutoPayLevel
        '
        Me.btnAutoPayLevel.Location = New System.Drawing.Point(50, 150)
        Me.btnAutoPayLevel.Size = New System.Drawing.Size(10, 10)
        Me.btnAutoPayLevel.Visible = False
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
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(844, 96)
        Me.NewTitleBar1.TabIndex = 66
        Me.NewTitleBar1.Text = "Pay Levels"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlvLevel
        '
        Me.nlvLevel.AutoSizeColumns = True
        Me.nlvLevel.BackColor = System.Drawing.Color.White
        Me.nlvLevel.BackgroundImage = CType(resources.GetObject("nlvLevel.BackgroundImage"), System.Drawing.Image)
        Me.nlvLevel.BackgroundImageTiled = True
        Me.nlvLevel.BorderColor = Nothing
        Me.nlvLevel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvLevel.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvLevel.FontPaddingPoints = 8.0!
        Me.nlvLevel.ForceLeftAlign = False
        Me.nlvLevel.HideHeaders = False
        Me.nlvLevel.HideSelection = False
        Me.nlvLevel.Location = New System.Drawing.Point(29, 188)
        Me.nlvLevel.MultiSelect = False
        Me.nlvLevel.Name = "nlvLevel"
        Me.nlvLevel.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.nlvLevel.Size = New System.Drawing.Size(357, 267)
        Me.nlvLevel.TabIndex = 70
        Me.nlvLevel.TopBorderColor = Nothing
        Me.nlvLevel.UseCompatibleStateImageBehavior = False
        Me.nlvLevel.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvLevel.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(714, 547)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 82
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'ncoPayGroup
        '
        Me.ncoPayGroup.CheckBoxes = False
        Me.ncoPayGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoPayGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoPayGroup.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoPayGroup.ForceAtLeastOneCheck = False
        Me.ncoPayGroup.ForceRounded = False
        Me.ncoPayGroup.FormattingEnabled = True
        Me.ncoPayGroup.Highlight = False
        Me.ncoPayGroup.InvertBorder = False
        Me.ncoPayGroup.Location = New System.Drawing.Point(29, 127)
        Me.ncoPayGroup.Name = "ncoPayGroup"
        Me.ncoPayGroup.PopupThreshold = 0
        Me.ncoPayGroup.Size = New System.Drawing.Size(182, 30)
        Me.ncoPayGroup.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoPayGroup.TabIndex = 83
        Me.ncoPayGroup.TextDisplayPrefix = ""
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(26, 106)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(155, 18)
        Me.NewLabel1.TabIndex = 84
        Me.NewLabel1.Text = "Pay Group :"
        '
        'nbtCreate
        '
        Me.nbtCreate.FlatAppearance.BorderSize = 0
        Me.nbtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreate.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreate.Highlight = False
        Me.nbtCreate.InvertBorder = False
        Me.nbtCreate.Location = New System.Drawing.Point(271, 461)
        Me.nbtCreate.Name = "nbtCreate"
        Me.nbtCreate.OverrideButtonColours = False
        Me.nbtCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreate.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreate.TabIndex = 165
        Me.nbtCreate.Text = "Create"
        Me.nbtCreate.UseVisualStyleBackColor = False
        Me.nbtCreate.VeryRound = False
        '
        'nbtEdit
        '
        Me.nbtEdit.FlatAppearance.BorderSize = 0
        Me.nbtEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtEdit.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtEdit.Highlight = True
        Me.nbtEdit.InvertBorder = False
        Me.nbtEdit.Location = New System.Drawing.Point(150, 461)
        Me.nbtEdit.Name = "nbtEdit"
        Me.nbtEdit.OverrideButtonColours = False
        Me.nbtEdit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtEdit.Size = New System.Drawing.Size(115, 33)
        Me.nbtEdit.Style = WelroDex.NewButton.NewButtonStyle.EDIT
        Me.nbtEdit.TabIndex = 164
        Me.nbtEdit.Text = "Edit"
        Me.nbtEdit.UseVisualStyleBackColor = False
        Me.nbtEdit.VeryRound = False
        '
        'nbtDelete
        '
        Me.nbtDelete.FlatAppearance.BorderSize = 0
        Me.nbtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDelete.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDelete.Highlight = False
        Me.nbtDelete.InvertBorder = True
        Me.nbtDelete.Location = New System.Drawing.Point(29, 461)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.OverrideButtonColours = False
        Me.nbtDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDelete.TabIndex = 163
        Me.nbtDelete.Text = "Delete"
        Me.nbtDelete.UseVisualStyleBackColor = False
        Me.nbtDelete.VeryRound = False
        '
        'nbtDown
        '
        Me.nbtDown.FlatAppearance.BorderSize = 0
        Me.nbtDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDown.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDown.Highlight = False
        Me.nbtDown.InvertBorder = True
        Me.nbtDown.Location = New System.Drawing.Point(392, 329)
        Me.nbtDown.Name = "nbtDown"
        Me.nbtDown.OverrideButtonColours = False
        Me.nbtDown.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDown.Size = New System.Drawing.Size(33, 33)
        Me.nbtDown.Style = WelroDex.NewButton.NewButtonStyle.DOWN
        Me.nbtDown.TabIndex = 173
        Me.nbtDown.UseVisualStyleBackColor = False
        Me.nbtDown.VeryRound = False
        '
        'nbtUp
        '
        Me.nbtUp.FlatAppearance.BorderSize = 0
        Me.nbtUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtUp.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtUp.Highlight = False
        Me.nbtUp.InvertBorder = True
        Me.nbtUp.Location = New System.Drawing.Point(392, 279)
        Me.nbtUp.Name = "nbtUp"
        Me.nbtUp.OverrideButtonColours = False
        Me.nbtUp.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtUp.Size = New System.Drawing.Size(33, 33)
        Me.nbtUp.Style = WelroDex.NewButton.NewButtonStyle.UP
        Me.nbtUp.TabIndex = 172
        Me.nbtUp.UseVisualStyleBackColor = False
        Me.nbtUp.VeryRound = False
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(450, 106)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(162, 18)
        Me.NewLabel2.TabIndex = 174
        Me.NewLabel2.Text = "Periods Active :"
        '
        'nraActualDate
        '
        Me.nraActualDate.AutoSize = True
        Me.nraActualDate.Checked = True
        Me.nraActualDate.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraActualDate.Highlight = False
        Me.nraActualDate.Location = New System.Drawing.Point(469, 129)
        Me.nraActualDate.Name = "nraActualDate"
        Me.nraActualDate.Size = New System.Drawing.Size(352, 33)
        Me.nraActualDate.TabIndex = 175
        Me.nraActualDate.TabStop = True
        Me.nraActualDate.Text = "Actual date entered above in the Actual Date and Time section"
        Me.nraActualDate.UseVisualStyleBackColor = False
        '
        'nraStartNextPeriod
        '
        Me.nraStartNextPeriod.AutoSize = True
        Me.nraStartNextPeriod.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraStartNextPeriod.Highlight = False
        Me.nraStartNextPeriod.Location = New System.Drawing.Point(469, 168)
        Me.nraStartNextPeriod.Name = "nraStartNextPeriod"
        Me.nraStartNextPeriod.Size = New System.Drawing.Size(300, 33)
        Me.nraStartNextPeriod.TabIndex = 176
        Me.nraStartNextPeriod.Text = "Start next Pay Period added above in the Pay Period Information section"
        Me.nraStartNextPeriod.UseVisualStyleBackColor = False
        '
        'nraStartCurrentPeriod
        '
        Me.nraStartCurrentPeriod.AutoSize = True
        Me.nraStartCurrentPeriod.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraStartCurrentPeriod.Highlight = False
        Me.nraStartCurrentPeriod.Location = New System.Drawing.Point(469, 207)
        Me.nraStartCurrentPeriod.Name = "nraStartCurrentPeriod"
        Me.nraStartCurrentPeriod.Size = New System.Drawing.Size(321, 33)
        Me.nraStartCurrentPeriod.TabIndex = 177
        Me.nraStartCurrentPeriod.Text = "Start this Pay Period added with the Auto Create Button"
        Me.nraStartCurrentPeriod.UseVisualStyleBackColor = False
        '
        'nbtAutoPayLevel
        '
        Me.nbtAutoPayLevel.FlatAppearance.BorderSize = 0
        Me.nbtAutoPayLevel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtAutoPayLevel.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtAutoPayLevel.Highlight = False
        Me.nbtAutoPayLevel.InvertBorder = False
        Me.nbtAutoPayLevel.Location = New System.Drawing.Point(29, 529)
        Me.nbtAutoPayLevel.Name = "nbtAutoPayLevel"
        Me.nbtAutoPayLevel.OverrideButtonColours = False
        Me.nbtAutoPayLevel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtAutoPayLevel.Size = New System.Drawing.Size(137, 51)
        Me.nbtAutoPayLevel.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtAutoPayLevel.TabIndex = 178
        Me.nbtAutoPayLevel.Text = "Auto Create Levels"
        Me.nbtAutoPayLevel.UseVisualStyleBackColor = False
        Me.nbtAutoPayLevel.VeryRound = False
        '
        'nbtnStaff
        '
        Me.nbtnStaff.FlatAppearance.BorderSize = 0
        Me.nbtnStaff.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnStaff.Font = New System.Drawing.Font("Verdana", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnStaff.Highlight = False
        Me.nbtnStaff.InvertBorder = False
        Me.nbtnStaff.Location = New System.Drawing.Point(403, 461)
        Me.nbtnStaff.Name = "nbtnStaff"
        Me.nbtnStaff.OverrideButtonColours = False
        Me.nbtnStaff.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnStaff.Size = New System.Drawing.Size(115, 33)
        Me.nbtnStaff.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtnStaff.TabIndex = 179
        Me.nbtnStaff.Text = "Assign Staff"
        Me.nbtnStaff.UseVisualStyleBackColor = False
        Me.nbtnStaff.VeryRound = False
        '
        'frmNewLookSettingsPayLevels
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(850, 600)
        Me.Controls.Add(Me.nbtnStaff)
        Me.Controls.Add(Me.nbtAutoPayLevel)
        Me.Controls.Add(Me.nraStartCurrentPeriod)
        Me.Controls.Add(Me.nraStartNextPeriod)
        Me.Controls.Add(Me.nraActualDate)
        Me.Controls.Add(Me.NewLabel2)
        Me.Controls.Add(Me.nbtDown)
        Me.Controls.Add(Me.nbtUp)
        Me.Controls.Add(Me.nbtCreate)
        Me.Controls.Add(Me.nbtEdit)
        Me.Controls.Add(Me.nbtDelete)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.ncoPayGroup)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nlvLevel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(850, 600)
        Me.Name = "frmNewLookSettingsPayLevels"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookSettingsPayLevels"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.gbOptions, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.Controls.SetChildIndex(Me.btnAutoPayLevel, 0)
        Me.Controls.SetChildIndex(Me.nlvLevel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.ncoPayGroup, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.nbtDelete, 0)
        Me.Controls.SetChildIndex(Me.nbtEdit, 0)
        Me.Controls.SetChildIndex(Me.nbtCreate, 0)
        Me.Controls.SetChildIndex(Me.nbtUp, 0)
        Me.Controls.SetChildIndex(Me.nbtDown, 0)
        Me.Controls.SetChildIndex(Me.NewLabel2, 0)
        Me.Controls.SetChildIndex(Me.nraActualDate, 0)
        Me.Controls.SetChildIndex(Me.nraStartNextPeriod, 0)
        Me.Controls.SetChildIndex(Me.nraStartCurrentPeriod, 0)
        Me.Controls.SetChildIndex(Me.nbtAutoPayLevel, 0)
        Me.Controls.SetChildIndex(Me.nbtnStaff, 0)
        Me.gbOptions.ResumeLayout(False)
        Me.gbOptions.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As Global.WelroDex.NewTitleBar
    Friend WithEvents nlvLevel As Global.WelroDex.NewListView
    Friend WithEvents nbtDone As Global.WelroDex.NewButton
    Friend WithEvents ncoPayGroup As Global.WelroDex.NewCombo
    Friend WithEvents NewLabel1 As Global.WelroDex.NewLabel
    Friend WithEvents nbtCreate As Global.WelroDex.NewButton
    Friend WithEvents nbtEdit As Global.WelroDex.NewButton
    Friend WithEvents nbtDelete As Global.WelroDex.NewButton
    Friend WithEvents nbtDown As Global.WelroDex.NewButton
    Friend WithEvents nbtUp As Global.WelroDex.NewButton
    Friend WithEvents NewLabel2 As Global.WelroDex.NewLabel
    Friend WithEvents nraActualDate As Global.WelroDex.NewRadioButton
    Friend WithEvents nraStartNextPeriod As Global.WelroDex.NewRadioButton
    Friend WithEvents nraStartCurrentPeriod As Global.WelroDex.NewRadioButton
    Friend WithEvents nbtAutoPayLevel As Global.WelroDex.NewButton
    Friend WithEvents nbtnStaff As Global.WelroDex.NewButton
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSettingsQualifications_API
    Inherits WelroDex.frmQualification_API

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsQualifications_API))
        Me.nbtShowAll = New WelroDex.NewButton
        Me.nbtDone = New WelroDex.NewButton
        Me.nbtCancel = New WelroDex.NewButton
        Me.nbtCreate = New WelroDex.NewButton
        Me.nbtEdit = New WelroDex.NewButton
        Me.nbtDelete = New WelroDex.NewButton
        Me.ngrEmployees = New WelroDex.NewuctGrid
        Me.ngrQuals = New WelroDex.NewuctGrid
        Me.NewTitleBar1 = New WelroDex.NewTitleBar
        Me.nlchkCentralControl = New WelroDex.NewCheckBox
        Me.nlcboSite = New WelroDex.NewCombo
        Me.SuspendLayout()
        '
        'cboSite
        '
        Me.cboSite.Location = New System.Drawing.Point(100, 100)
        Me.cboSite.Size = New System.Drawing.Size(10, 21)
        Me.cboSite.Visible = False
        '
        'chkCentralControl
        '
        Me.chkCentralControl.Location = New System.Drawing.Point(100, 100)
        Me.chkCentralControl.Visible = False
        '
        'btnShowAll
        '
        Me.btnShowAll.Location = New System.Drawing.Point(100, 100)
        Me.btnShowAll.Size = New System.Drawing.Size(10, 10)
        Me.btnShowAll.Visible = False
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(100, 100)
        Me.btnDelete.Size = New System.Drawing.Size(10, 10)
        Me.btnDelete.Visible = False
        '
        'btnCreateQualification
        '
        Me.btnCreateQualification.Location = New System.Drawing.Point(100, 100)
        Me.btnCreateQualification.Size = New System.Drawing.Size(10, 10)
        Me.btnCreateQualification.Visible = False
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(100, 100)
        Me.btnEdit.Size = New System.Drawing.Size(10, 10)
        Me.btnEdit.Visible = False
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
        'grdQualifications
        '
        Me.grdQualifications.Location = New System.Drawing.Point(100, 100)
        Me.grdQualifications.Size = New System.Drawing.Size(10, 10)
        Me.grdQualifications.usrAdvanced = ""
        Me.grdQualifications.Visible = False
        '
        'grdEmployee
        '
        Me.grdEmployee.Location = New System.Drawing.Point(100, 100)
        Me.grdEmployee.Size = New System.Drawing.Size(10, 10)
        Me.grdEmployee.usrAdvanced = ""
        Me.grdEmployee.Visible = False
        '
        'nbtShowAll
        '
        Me.nbtShowAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtShowAll.FlatAppearance.BorderSize = 0
        Me.nbtShowAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtShowAll.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nbtShowAll.Highlight = False
        Me.nbtShowAll.InvertBorder = False
        Me.nbtShowAll.Location = New System.Drawing.Point(40, 682)
        Me.nbtShowAll.Name = "nbtShowAll"
        Me.nbtShowAll.OverrideButtonColours = False
        Me.nbtShowAll.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtShowAll.Size = New System.Drawing.Size(115, 33)
        Me.nbtShowAll.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtShowAll.TabIndex = 180
        Me.nbtShowAll.Text = "Show All"
        Me.nbtShowAll.UseVisualStyleBackColor = False
        Me.nbtShowAll.VeryRound = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(887, 682)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 179
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(757, 682)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 178
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nbtCreate
        '
        Me.nbtCreate.FlatAppearance.BorderSize = 0
        Me.nbtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreate.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nbtCreate.Highlight = False
        Me.nbtCreate.InvertBorder = False
        Me.nbtCreate.Location = New System.Drawing.Point(868, 338)
        Me.nbtCreate.Name = "nbtCreate"
        Me.nbtCreate.OverrideButtonColours = False
        Me.nbtCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreate.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreate.TabIndex = 177
        Me.nbtCreate.Text = "Add New"
        Me.nbtCreate.UseVisualStyleBackColor = False
        Me.nbtCreate.VeryRound = False
        '
        'nbtEdit
        '
        Me.nbtEdit.FlatAppearance.BorderSize = 0
        Me.nbtEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtEdit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nbtEdit.Highlight = True
        Me.nbtEdit.InvertBorder = False
        Me.nbtEdit.Location = New System.Drawing.Point(747, 338)
        Me.nbtEdit.Name = "nbtEdit"
        Me.nbtEdit.OverrideButtonColours = False
        Me.nbtEdit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtEdit.Size = New System.Drawing.Size(115, 33)
        Me.nbtEdit.Style = WelroDex.NewButton.NewButtonStyle.EDIT
        Me.nbtEdit.TabIndex = 176
        Me.nbtEdit.Text = "Edit"
        Me.nbtEdit.UseVisualStyleBackColor = False
        Me.nbtEdit.VeryRound = False
        '
        'nbtDelete
        '
        Me.nbtDelete.FlatAppearance.BorderSize = 0
        Me.nbtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDelete.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nbtDelete.Highlight = False
        Me.nbtDelete.InvertBorder = True
        Me.nbtDelete.Location = New System.Drawing.Point(626, 338)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.OverrideButtonColours = False
        Me.nbtDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDelete.TabIndex = 175
        Me.nbtDelete.Text = "Remove"
        Me.nbtDelete.UseVisualStyleBackColor = False
        Me.nbtDelete.VeryRound = False
        '
        'ngrEmployees
        '
        Me.ngrEmployees.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrEmployees.AutoResizeColumns = False
        Me.ngrEmployees.BackColor = System.Drawing.Color.White
        Me.ngrEmployees.FontForDisplay = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrEmployees.ForeColor = System.Drawing.Color.Black
        Me.ngrEmployees.Location = New System.Drawing.Point(40, 377)
        Me.ngrEmployees.Name = "ngrEmployees"
        Me.ngrEmployees.Size = New System.Drawing.Size(943, 285)
        Me.ngrEmployees.TabIndex = 174
        Me.ngrEmployees.usrAdvanced = ""
        Me.ngrEmployees.usrAllowColumnSort = False
        Me.ngrEmployees.usrAllowMultiSelect = False
        Me.ngrEmployees.usrAllowRowDrag = False
        Me.ngrEmployees.usrColHeaderHeight = 35
        Me.ngrEmployees.usrColWidthIsPercentage = True
        Me.ngrEmployees.usrFrozenColumnCount = 1
        Me.ngrEmployees.usrIncludeCommasInNumericValues = False
        Me.ngrEmployees.usrRowHeaderWidth = 20
        Me.ngrEmployees.usrRowHeight = 35
        Me.ngrEmployees.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ngrEmployees.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'ngrQuals
        '
        Me.ngrQuals.AutoResizeColumns = False
        Me.ngrQuals.BackColor = System.Drawing.Color.White
        Me.ngrQuals.FontForDisplay = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrQuals.ForeColor = System.Drawing.Color.Black
        Me.ngrQuals.Location = New System.Drawing.Point(40, 145)
        Me.ngrQuals.Name = "ngrQuals"
        Me.ngrQuals.Size = New System.Drawing.Size(943, 187)
        Me.ngrQuals.TabIndex = 173
        Me.ngrQuals.usrAdvanced = ""
        Me.ngrQuals.usrAllowColumnSort = False
        Me.ngrQuals.usrAllowMultiSelect = False
        Me.ngrQuals.usrAllowRowDrag = False
        Me.ngrQuals.usrColHeaderHeight = 35
        Me.ngrQuals.usrColWidthIsPercentage = True
        Me.ngrQuals.usrFrozenColumnCount = 0
        Me.ngrQuals.usrIncludeCommasInNumericValues = False
        Me.ngrQuals.usrRowHeaderWidth = 20
        Me.ngrQuals.usrRowHeight = 35
        Me.ngrQuals.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ngrQuals.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(1018, 96)
        Me.NewTitleBar1.TabIndex = 172
        Me.NewTitleBar1.Text = "Qualifications"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlchkCentralControl
        '
        Me.nlchkCentralControl.AutoSize = True
        Me.nlchkCentralControl.BackColor = System.Drawing.Color.Transparent
        Me.nlchkCentralControl.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nlchkCentralControl.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkCentralControl.Highlight = False
        Me.nlchkCentralControl.Location = New System.Drawing.Point(52, 106)
        Me.nlchkCentralControl.Name = "nlchkCentralControl"
        Me.nlchkCentralControl.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkCentralControl.Size = New System.Drawing.Size(275, 33)
        Me.nlchkCentralControl.TabIndex = 181
        Me.nlchkCentralControl.Text = "Qualifications relevant to all locations"
        Me.nlchkCentralControl.UseVisualStyleBackColor = False
        '
        'nlcboSite
        '
        Me.nlcboSite.CheckBoxes = False
        Me.nlcboSite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcboSite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcboSite.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.nlcboSite.ForceAtLeastOneCheck = False
        Me.nlcboSite.ForceRounded = False
        Me.nlcboSite.FormattingEnabled = True
        Me.nlcboSite.Highlight = False
        Me.nlcboSite.InvertBorder = False
        Me.nlcboSite.Location = New System.Drawing.Point(52, 338)
        Me.nlcboSite.Name = "nlcboSite"
        Me.nlcboSite.PopupThreshold = 0
        Me.nlcboSite.Size = New System.Drawing.Size(354, 33)
        Me.nlcboSite.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcboSite.TabIndex = 182
        Me.nlcboSite.TextDisplayPrefix = ""
        Me.nlcboSite.Visible = False
        '
        'frmNewLookSettingsQualifications_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1024, 728)
        Me.Controls.Add(Me.nlchkCentralControl)
        Me.Controls.Add(Me.nlcboSite)
        Me.Controls.Add(Me.nbtShowAll)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtCreate)
        Me.Controls.Add(Me.nbtEdit)
        Me.Controls.Add(Me.nbtDelete)
        Me.Controls.Add(Me.ngrEmployees)
        Me.Controls.Add(Me.ngrQuals)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookSettingsQualifications_API"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = "frmNewLookSettingsQualifications_API"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.ngrQuals, 0)
        Me.Controls.SetChildIndex(Me.ngrEmployees, 0)
        Me.Controls.SetChildIndex(Me.nbtDelete, 0)
        Me.Controls.SetChildIndex(Me.nbtEdit, 0)
        Me.Controls.SetChildIndex(Me.nbtCreate, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nbtShowAll, 0)
        Me.Controls.SetChildIndex(Me.nlcboSite, 0)
        Me.Controls.SetChildIndex(Me.grdEmployee, 0)
        Me.Controls.SetChildIndex(Me.grdQualifications, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnEdit, 0)
        Me.Controls.SetChildIndex(Me.btnCreateQualification, 0)
        Me.Controls.SetChildIndex(Me.btnDelete, 0)
        Me.Controls.SetChildIndex(Me.btnShowAll, 0)
        Me.Controls.SetChildIndex(Me.chkCentralControl, 0)
        Me.Controls.SetChildIndex(Me.cboSite, 0)
        Me.Controls.SetChildIndex(Me.nlchkCentralControl, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nbtShowAll As WelroDex.NewButton
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nbtCreate As WelroDex.NewButton
    Friend WithEvents nbtEdit As WelroDex.NewButton
    Friend WithEvents nbtDelete As WelroDex.NewButton
    Friend WithEvents ngrEmployees As WelroDex.NewuctGrid
    Friend WithEvents ngrQuals As WelroDex.NewuctGrid
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlchkCentralControl As WelroDex.NewCheckBox
    Friend WithEvents nlcboSite As WelroDex.NewCombo
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSettingsDBMap
    Inherits WelroDex.frmSettingsDBMap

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
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents ncoPayGroup As NewCombo
    Friend WithEvents ngrMain As NewuctGrid
    Friend WithEvents ngrAccruals As NewuctGrid
    Friend WithEvents ncoDefaultTrack As NewCombo
    Friend WithEvents nlbDefaultTrack As NewLabel
    Friend WithEvents nbtShowPayDetails As NewButton
    Friend WithEvents nbtnEmployeeMappings As NewButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsDBMap))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.ncoPayGroup = New WelroDex.NewCombo()
        Me.ngrMain = New WelroDex.NewuctGrid()
        Me.ngrAccruals = New WelroDex.NewuctGrid()
        Me.ncoDefaultTrack = New WelroDex.NewCombo()
        Me.nlbDefaultTrack = New WelroDex.NewLabel()
        Me.nbtShowPayDetails = New WelroDex.NewButton()
        Me.nbtnEmployeeMappings = New WelroDex.NewButton()
        Me.SuspendLayout()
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
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Visible = False
        '
        'cboPayGroup
        '
        Me.cboPayGroup.Location = New System.Drawing.Point(100, 100)
        Me.cboPayGroup.Size = New System.Drawing.Size(10, 21)
        Me.cboPayGroup.Visible = False
        '
        'grdMain
        '
        Me.grdMain.Location = New System.Drawing.Point(100, 100)
        Me.grdMain.Size = New System.Drawing.Size(10, 10)
        Me.grdMain.usrAdvanced = ""
        Me.grdMain.Visible = False
        '
        'lblDefaultTrack
        '
        Me.lblDefaultTrack.Location = New System.Drawing.Point(100, 100)
        '
        'cboDefaultTrack
        '
        Me.cboDefaultTrack.Location = New System.Drawing.Point(100, 100)
        Me.cboDefaultTrack.Size = New System.Drawing.Size(10, 21)
        '
        'grdAccruals
        '
        Me.grdAccruals.Location = New System.Drawing.Point(100, 100)
        Me.grdAccruals.Size = New System.Drawing.Size(10, 10)
        Me.grdAccruals.usrAdvanced = ""
        Me.grdAccruals.Visible = False
        '
        'btnShowPayDetails
        '
        Me.btnShowPayDetails.Location = New System.Drawing.Point(100, 100)
        Me.btnShowPayDetails.Size = New System.Drawing.Size(0, 0)
        '
        'btnEmployeeMappings
        '
        Me.btnEmployeeMappings.Location = New System.Drawing.Point(100, 100)
        Me.btnEmployeeMappings.Size = New System.Drawing.Size(10, 21)
        Me.btnEmployeeMappings.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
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
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "NewTitleBar1"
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
        Me.nbtDone.Location = New System.Drawing.Point(886, 675)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "&Save"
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
        Me.nbtCancel.Location = New System.Drawing.Point(756, 675)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "&Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(47, 102)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(154, 18)
        Me.NewLabel1.TabIndex = 79
        Me.NewLabel1.Text = "Nominate Pay Duck Pay Group:"
        '
        'ncoPayGroup
        '
        Me.ncoPayGroup.CheckBoxes = False
        Me.ncoPayGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoPayGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoPayGroup.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoPayGroup.ForceAtLeastOneCheck = False
        Me.ncoPayGroup.ForceRounded = False
        Me.ncoPayGroup.FormattingEnabled = True
        Me.ncoPayGroup.Highlight = False
        Me.ncoPayGroup.InvertBorder = False
        Me.ncoPayGroup.Location = New System.Drawing.Point(50, 123)
        Me.ncoPayGroup.Name = "ncoPayGroup"
        Me.ncoPayGroup.PopupThreshold = 0
        Me.ncoPayGroup.Size = New System.Drawing.Size(275, 33)
        Me.ncoPayGroup.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoPayGroup.TabIndex = 80
        Me.ncoPayGroup.TextDisplayPrefix = ""
        '
        'ngrMain
        '
        Me.ngrMain.AutoResizeColumns = False
        Me.ngrMain.BackColor = System.Drawing.Color.White
        Me.ngrMain.FontForDisplay = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrMain.ForeColor = System.Drawing.Color.Black
        Me.ngrMain.Location = New System.Drawing.Point(50, 176)
        Me.ngrMain.Name = "ngrMain"
        Me.ngrMain.Size = New System.Drawing.Size(540, 479)
        Me.ngrMain.TabIndex = 81
        Me.ngrMain.usrAdvanced = ""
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
        'ngrAccruals
        '
        Me.ngrAccruals.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrAccruals.AutoResizeColumns = False
        Me.ngrAccruals.BackColor = System.Drawing.Color.White
        Me.ngrAccruals.FontForDisplay = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrAccruals.ForeColor = System.Drawing.Color.Black
        Me.ngrAccruals.Location = New System.Drawing.Point(659, 176)
        Me.ngrAccruals.Name = "ngrAccruals"
        Me.ngrAccruals.Size = New System.Drawing.Size(317, 277)
        Me.ngrAccruals.TabIndex = 82
        Me.ngrAccruals.usrAdvanced = ""
        Me.ngrAccruals.usrAllowColumnSort = False
        Me.ngrAccruals.usrAllowMultiSelect = False
        Me.ngrAccruals.usrAllowRowDrag = False
        Me.ngrAccruals.usrColHeaderHeight = 35
        Me.ngrAccruals.usrColWidthIsPercentage = True
        Me.ngrAccruals.usrFrozenColumnCount = 0
        Me.ngrAccruals.usrIncludeCommasInNumericValues = False
        Me.ngrAccruals.usrRowHeaderWidth = 20
        Me.ngrAccruals.usrRowHeight = 35
        Me.ngrAccruals.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ngrAccruals.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'ncoDefaultTrack
        '
        Me.ncoDefaultTrack.CheckBoxes = False
        Me.ncoDefaultTrack.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoDefaultTrack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoDefaultTrack.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoDefaultTrack.ForceAtLeastOneCheck = False
        Me.ncoDefaultTrack.ForceRounded = False
        Me.ncoDefaultTrack.FormattingEnabled = True
        Me.ncoDefaultTrack.Highlight = False
        Me.ncoDefaultTrack.InvertBorder = False
        Me.ncoDefaultTrack.Location = New System.Drawing.Point(370, 122)
        Me.ncoDefaultTrack.Name = "ncoDefaultTrack"
        Me.ncoDefaultTrack.PopupThreshold = 0
        Me.ncoDefaultTrack.Size = New System.Drawing.Size(275, 33)
        Me.ncoDefaultTrack.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoDefaultTrack.TabIndex = 83
        Me.ncoDefaultTrack.TextDisplayPrefix = ""
        Me.ncoDefaultTrack.Visible = False
        '
        'nlbDefaultTrack
        '
        Me.nlbDefaultTrack.AutoSize = True
        Me.nlbDefaultTrack.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbDefaultTrack.Location = New System.Drawing.Point(367, 102)
        Me.nlbDefaultTrack.Name = "nlbDefaultTrack"
        Me.nlbDefaultTrack.Size = New System.Drawing.Size(193, 18)
        Me.nlbDefaultTrack.TabIndex = 84
        Me.nlbDefaultTrack.Text = "Nominate Pay Duck Payslip:"
        Me.nlbDefaultTrack.Visible = False
        '
        'nbtShowPayDetails
        '
        Me.nbtShowPayDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtShowPayDetails.FlatAppearance.BorderSize = 0
        Me.nbtShowPayDetails.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtShowPayDetails.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtShowPayDetails.Highlight = True
        Me.nbtShowPayDetails.InvertBorder = True
        Me.nbtShowPayDetails.Location = New System.Drawing.Point(50, 675)
        Me.nbtShowPayDetails.Name = "nbtShowPayDetails"
        Me.nbtShowPayDetails.OverrideButtonColours = False
        Me.nbtShowPayDetails.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtShowPayDetails.Size = New System.Drawing.Size(155, 33)
        Me.nbtShowPayDetails.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtShowPayDetails.TabIndex = 147
        Me.nbtShowPayDetails.Text = "Show Pay Details"
        Me.nbtShowPayDetails.UseVisualStyleBackColor = False
        Me.nbtShowPayDetails.VeryRound = False
        Me.nbtShowPayDetails.Visible = False
        '
        'nbtnEmployeeMappings
        '
        Me.nbtnEmployeeMappings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnEmployeeMappings.FlatAppearance.BorderSize = 0
        Me.nbtnEmployeeMappings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnEmployeeMappings.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnEmployeeMappings.Highlight = True
        Me.nbtnEmployeeMappings.InvertBorder = True
        Me.nbtnEmployeeMappings.Location = New System.Drawing.Point(672, 473)
        Me.nbtnEmployeeMappings.Name = "nbtnEmployeeMappings"
        Me.nbtnEmployeeMappings.OverrideButtonColours = False
        Me.nbtnEmployeeMappings.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnEmployeeMappings.Size = New System.Drawing.Size(155, 33)
        Me.nbtnEmployeeMappings.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtnEmployeeMappings.TabIndex = 149
        Me.nbtnEmployeeMappings.Text = "Employee Mappings"
        Me.nbtnEmployeeMappings.UseVisualStyleBackColor = False
        Me.nbtnEmployeeMappings.VeryRound = False
        Me.nbtnEmployeeMappings.Visible = False
        '
        'frmNewLookSettingsDBMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1024, 728)
        Me.Controls.Add(Me.nbtnEmployeeMappings)
        Me.Controls.Add(Me.nbtShowPayDetails)
        Me.Controls.Add(Me.ncoPayGroup)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlbDefaultTrack)
        Me.Controls.Add(Me.ncoDefaultTrack)
        Me.Controls.Add(Me.ngrAccruals)
        Me.Controls.Add(Me.ngrMain)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "frmNewLookSettingsDBMap"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookSettingsDBMap"
        Me.Controls.SetChildIndex(Me.btnEmployeeMappings, 0)
        Me.Controls.SetChildIndex(Me.btnShowPayDetails, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.ngrMain, 0)
        Me.Controls.SetChildIndex(Me.ngrAccruals, 0)
        Me.Controls.SetChildIndex(Me.ncoDefaultTrack, 0)
        Me.Controls.SetChildIndex(Me.nlbDefaultTrack, 0)
        Me.Controls.SetChildIndex(Me.grdMain, 0)
        Me.Controls.SetChildIndex(Me.cboPayGroup, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.lblDefaultTrack, 0)
        Me.Controls.SetChildIndex(Me.cboDefaultTrack, 0)
        Me.Controls.SetChildIndex(Me.grdAccruals, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.ncoPayGroup, 0)
        Me.Controls.SetChildIndex(Me.nbtShowPayDetails, 0)
        Me.Controls.SetChildIndex(Me.nbtnEmployeeMappings, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace

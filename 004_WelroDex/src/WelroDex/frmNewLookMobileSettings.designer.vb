Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookMobileSettings
    Inherits WelroDex.frmMobileClockSettings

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookMobileSettings))
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nllblAlert = New WelroDex.NewLabel()
        Me.nlnudProximityAmount = New WelroDex.NewNumericUpDown()
        Me.nluctgrpProximityToSite = New WelroDex.NewGroupOption()
        Me.nlbtnClear = New WelroDex.NewButton()
        Me.nlbtnLookupAddress = New WelroDex.NewButton()
        Me.nllblAddress = New WelroDex.NewLabel()
        Me.nltbAddress = New WelroDex.NewTextBox()
        Me.nluctgrpProximityByDepartment = New WelroDex.NewGroupOption()
        Me.nluctDept = New WelroDex.NewuctGrid()
        Me.nluctgrpProximityByRole = New WelroDex.NewGroupOption()
        Me.nluctRole = New WelroDex.NewuctGrid()
        Me.pnlMain.SuspendLayout()
        Me.uctgrpProximityToSite.SuspendLayout()
        Me.uctgrpProximityByRole.SuspendLayout()
        Me.uctgrpProximityByDepartment.SuspendLayout()
        CType(Me.updProximityMeters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nlnudProximityAmount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nluctgrpProximityToSite.SuspendLayout()
        Me.nluctgrpProximityByDepartment.SuspendLayout()
        Me.nluctgrpProximityByRole.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Location = New System.Drawing.Point(100, 100)
        Me.pnlMain.Size = New System.Drawing.Size(0, 0)
        '
        'uctgrpProximityToSite
        '
        Me.uctgrpProximityToSite.Location = New System.Drawing.Point(100, 100)
        Me.uctgrpProximityToSite.Size = New System.Drawing.Size(0, 0)
        Me.uctgrpProximityToSite.Controls.SetChildIndex(Me.txtAddress, 0)
        Me.uctgrpProximityToSite.Controls.SetChildIndex(Me.lblAddress, 0)
        Me.uctgrpProximityToSite.Controls.SetChildIndex(Me.btnLookupAddress, 0)
        Me.uctgrpProximityToSite.Controls.SetChildIndex(Me.btnClear, 0)
        '
        'uctgrpProximityByRole
        '
        Me.uctgrpProximityByRole.Location = New System.Drawing.Point(100, 100)
        Me.uctgrpProximityByRole.Size = New System.Drawing.Size(0, 0)
        Me.uctgrpProximityByRole.Controls.SetChildIndex(Me.uctRole, 0)
        '
        'uctgrpProximityByDepartment
        '
        Me.uctgrpProximityByDepartment.Location = New System.Drawing.Point(100, 100)
        Me.uctgrpProximityByDepartment.Size = New System.Drawing.Size(0, 0)
        Me.uctgrpProximityByDepartment.Controls.SetChildIndex(Me.uctDept, 0)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(0, 0)
        '
        'lblAddress
        '
        Me.lblAddress.Location = New System.Drawing.Point(100, 100)
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(100, 100)
        Me.txtAddress.Size = New System.Drawing.Size(0, 20)
        '
        'btnLookupAddress
        '
        Me.btnLookupAddress.Location = New System.Drawing.Point(100, 100)
        Me.btnLookupAddress.Size = New System.Drawing.Size(0, 0)
        '
        'uctRole
        '
        Me.uctRole.Location = New System.Drawing.Point(100, 100)
        Me.uctRole.Size = New System.Drawing.Size(0, 0)
        Me.uctRole.usrAdvanced = "SELECT_DESCRIPTIONS_WITH_NO_HEIRARCHY=T;"
        '
        'uctDept
        '
        Me.uctDept.Location = New System.Drawing.Point(100, 100)
        Me.uctDept.Size = New System.Drawing.Size(0, 0)
        Me.uctDept.usrAdvanced = "SELECT_DESCRIPTIONS_WITH_NO_HEIRARCHY=T;"
        '
        'lblDistanceMeters
        '
        Me.lblDistanceMeters.Location = New System.Drawing.Point(100, 100)
        '
        'updProximityMeters
        '
        Me.updProximityMeters.Location = New System.Drawing.Point(100, 100)
        Me.updProximityMeters.Size = New System.Drawing.Size(0, 20)
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(100, 100)
        Me.btnClear.Size = New System.Drawing.Size(0, 0)
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = False
        Me.nbtDone.Location = New System.Drawing.Point(776, 765)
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
        Me.nbtCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(643, 765)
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(945, 83)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = "Mobile Clock Settings"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nllblAlert
        '
        Me.nllblAlert.AutoSize = True
        Me.nllblAlert.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblAlert.Location = New System.Drawing.Point(44, 106)
        Me.nllblAlert.Name = "nllblAlert"
        Me.nllblAlert.Size = New System.Drawing.Size(402, 18)
        Me.nllblAlert.TabIndex = 85
        Me.nllblAlert.Text = "Select directly below to use location capture with clock in or clock out"
        '
        'nlnudProximityAmount
        '
        Me.nlnudProximityAmount.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nlnudProximityAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlnudProximityAmount.Location = New System.Drawing.Point(273, 94)
        Me.nlnudProximityAmount.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.nlnudProximityAmount.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.nlnudProximityAmount.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nlnudProximityAmount.Name = "nlnudProximityAmount"
        Me.nlnudProximityAmount.Size = New System.Drawing.Size(86, 33)
        Me.nlnudProximityAmount.TabIndex = 86
        Me.nlnudProximityAmount.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'nluctgrpProximityToSite
        '
        Me.nluctgrpProximityToSite.Checked = True
        Me.nluctgrpProximityToSite.Controls.Add(Me.nlbtnClear)
        Me.nluctgrpProximityToSite.Controls.Add(Me.nlbtnLookupAddress)
        Me.nluctgrpProximityToSite.Controls.Add(Me.nllblAddress)
        Me.nluctgrpProximityToSite.Controls.Add(Me.nltbAddress)
        Me.nluctgrpProximityToSite.HideContainer = False
        Me.nluctgrpProximityToSite.Location = New System.Drawing.Point(37, 145)
        Me.nluctgrpProximityToSite.Name = "nluctgrpProximityToSite"
        Me.nluctgrpProximityToSite.Size = New System.Drawing.Size(854, 118)
        Me.nluctgrpProximityToSite.TabIndex = 90
        Me.nluctgrpProximityToSite.Text = "Proximity to site"
        '
        'nlbtnClear
        '
        Me.nlbtnClear.FlatAppearance.BorderSize = 0
        Me.nlbtnClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnClear.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnClear.Highlight = False
        Me.nlbtnClear.InvertBorder = False
        Me.nlbtnClear.Location = New System.Drawing.Point(649, 45)
        Me.nlbtnClear.Name = "nlbtnClear"
        Me.nlbtnClear.OverrideButtonColours = False
        Me.nlbtnClear.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnClear.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnClear.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnClear.TabIndex = 8
        Me.nlbtnClear.Text = "Clear"
        Me.nlbtnClear.UseVisualStyleBackColor = False
        Me.nlbtnClear.VeryRound = False
        '
        'nlbtnLookupAddress
        '
        Me.nlbtnLookupAddress.FlatAppearance.BorderSize = 0
        Me.nlbtnLookupAddress.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnLookupAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnLookupAddress.Highlight = False
        Me.nlbtnLookupAddress.InvertBorder = False
        Me.nlbtnLookupAddress.Location = New System.Drawing.Point(493, 45)
        Me.nlbtnLookupAddress.Name = "nlbtnLookupAddress"
        Me.nlbtnLookupAddress.OverrideButtonColours = False
        Me.nlbtnLookupAddress.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnLookupAddress.Size = New System.Drawing.Size(144, 33)
        Me.nlbtnLookupAddress.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnLookupAddress.TabIndex = 7
        Me.nlbtnLookupAddress.Text = "Lookup Address Coordinates"
        Me.nlbtnLookupAddress.UseVisualStyleBackColor = False
        Me.nlbtnLookupAddress.VeryRound = False
        '
        'nllblAddress
        '
        Me.nllblAddress.AutoSize = True
        Me.nllblAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblAddress.Location = New System.Drawing.Point(51, 54)
        Me.nllblAddress.Name = "nllblAddress"
        Me.nllblAddress.Size = New System.Drawing.Size(108, 18)
        Me.nllblAddress.TabIndex = 6
        Me.nllblAddress.Text = "Site Address"
        '
        'nltbAddress
        '
        Me.nltbAddress.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltbAddress.EditMaskActual = Nothing
        Me.nltbAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltbAddress.HintText = ""
        Me.nltbAddress.Location = New System.Drawing.Point(170, 45)
        Me.nltbAddress.Multiline = True
        Me.nltbAddress.MultilineNewLook = False
        Me.nltbAddress.Name = "nltbAddress"
        Me.nltbAddress.ReadOnly = True
        Me.nltbAddress.ReadOnlyNewLook = False
        Me.nltbAddress.Size = New System.Drawing.Size(295, 33)
        Me.nltbAddress.TabIndex = 5
        Me.nltbAddress.TabStop = False
        Me.nltbAddress.UsePasswordChar = False
        '
        'nluctgrpProximityByDepartment
        '
        Me.nluctgrpProximityByDepartment.Checked = False
        Me.nluctgrpProximityByDepartment.Controls.Add(Me.nluctDept)
        Me.nluctgrpProximityByDepartment.HideContainer = False
        Me.nluctgrpProximityByDepartment.Location = New System.Drawing.Point(37, 269)
        Me.nluctgrpProximityByDepartment.Name = "nluctgrpProximityByDepartment"
        Me.nluctgrpProximityByDepartment.Size = New System.Drawing.Size(854, 231)
        Me.nluctgrpProximityByDepartment.TabIndex = 91
        Me.nluctgrpProximityByDepartment.Text = "Departments that can clock in and out"
        '
        'nluctDept
        '
        Me.nluctDept.AutoResizeColumns = False
        Me.nluctDept.FontForDisplay = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nluctDept.Location = New System.Drawing.Point(36, 39)
        Me.nluctDept.Name = "nluctDept"
        Me.nluctDept.Size = New System.Drawing.Size(795, 178)
        Me.nluctDept.TabIndex = 5
        Me.nluctDept.usrAdvanced = ""
        Me.nluctDept.usrAllowColumnSort = False
        Me.nluctDept.usrAllowMultiSelect = False
        Me.nluctDept.usrAllowRowDrag = False
        Me.nluctDept.usrColHeaderHeight = 35
        Me.nluctDept.usrColWidthIsPercentage = True
        Me.nluctDept.usrFrozenColumnCount = 0
        Me.nluctDept.usrIncludeCommasInNumericValues = False
        Me.nluctDept.usrRowHeaderWidth = 20
        Me.nluctDept.usrRowHeight = 35
        Me.nluctDept.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.nluctDept.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nluctgrpProximityByRole
        '
        Me.nluctgrpProximityByRole.Checked = False
        Me.nluctgrpProximityByRole.Controls.Add(Me.nluctRole)
        Me.nluctgrpProximityByRole.HideContainer = False
        Me.nluctgrpProximityByRole.Location = New System.Drawing.Point(37, 506)
        Me.nluctgrpProximityByRole.Name = "nluctgrpProximityByRole"
        Me.nluctgrpProximityByRole.Size = New System.Drawing.Size(854, 231)
        Me.nluctgrpProximityByRole.TabIndex = 92
        Me.nluctgrpProximityByRole.Text = "Designations that can clock in and out"
        '
        'nluctRole
        '
        Me.nluctRole.AutoResizeColumns = False
        Me.nluctRole.FontForDisplay = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.nluctRole.Location = New System.Drawing.Point(36, 39)
        Me.nluctRole.Name = "nluctRole"
        Me.nluctRole.Size = New System.Drawing.Size(795, 178)
        Me.nluctRole.TabIndex = 6
        Me.nluctRole.usrAdvanced = ""
        Me.nluctRole.usrAllowColumnSort = False
        Me.nluctRole.usrAllowMultiSelect = False
        Me.nluctRole.usrAllowRowDrag = False
        Me.nluctRole.usrColHeaderHeight = 35
        Me.nluctRole.usrColWidthIsPercentage = True
        Me.nluctRole.usrFrozenColumnCount = 0
        Me.nluctRole.usrIncludeCommasInNumericValues = False
        Me.nluctRole.usrRowHeaderWidth = 20
        Me.nluctRole.usrRowHeight = 35
        Me.nluctRole.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.nluctRole.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'frmNewLookMobileSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(951, 819)
        Me.Controls.Add(Me.nluctgrpProximityByRole)
        Me.Controls.Add(Me.nluctgrpProximityByDepartment)
        Me.Controls.Add(Me.nluctgrpProximityToSite)
        Me.Controls.Add(Me.nlnudProximityAmount)
        Me.Controls.Add(Me.nllblAlert)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtDone)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookMobileSettings"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookMobileSettings"
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nllblAlert, 0)
        Me.Controls.SetChildIndex(Me.nlnudProximityAmount, 0)
        Me.Controls.SetChildIndex(Me.nluctgrpProximityToSite, 0)
        Me.Controls.SetChildIndex(Me.nluctgrpProximityByDepartment, 0)
        Me.Controls.SetChildIndex(Me.nluctgrpProximityByRole, 0)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.uctgrpProximityToSite.ResumeLayout(False)
        Me.uctgrpProximityToSite.PerformLayout()
        Me.uctgrpProximityByRole.ResumeLayout(False)
        Me.uctgrpProximityByRole.PerformLayout()
        Me.uctgrpProximityByDepartment.ResumeLayout(False)
        Me.uctgrpProximityByDepartment.PerformLayout()
        CType(Me.updProximityMeters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nlnudProximityAmount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nluctgrpProximityToSite.ResumeLayout(False)
        Me.nluctgrpProximityToSite.PerformLayout()
        Me.nluctgrpProximityByDepartment.ResumeLayout(False)
        Me.nluctgrpProximityByDepartment.PerformLayout()
        Me.nluctgrpProximityByRole.ResumeLayout(False)
        Me.nluctgrpProximityByRole.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nllblAlert As NewLabel
    Friend WithEvents nlnudProximityAmount As NewNumericUpDown
    Friend WithEvents nluctgrpProximityToSite As NewGroupOption
    Friend WithEvents nlbtnClear As NewButton
    Friend WithEvents nlbtnLookupAddress As NewButton
    Friend WithEvents nllblAddress As NewLabel
    Friend WithEvents nltbAddress As NewTextBox
    Friend WithEvents nluctgrpProximityByDepartment As NewGroupOption
    Friend WithEvents nluctDept As NewuctGrid
    Friend WithEvents nluctgrpProximityByRole As NewGroupOption
    Friend WithEvents nluctRole As NewuctGrid
End Class
End Namespace

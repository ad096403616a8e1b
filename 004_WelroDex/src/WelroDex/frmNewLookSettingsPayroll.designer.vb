Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSettingsPayroll
    Inherits frmOptions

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsPayroll))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nckPayrollCodeOrder = New WelroDex.NewCheckBox()
        Me.nckPrintEmptyColumns = New WelroDex.NewCheckBox()
        Me.nckShowDollarsOnTS = New WelroDex.NewCheckBox()
        Me.nckShowHoursAndCodesOnTS = New WelroDex.NewCheckBox()
        Me.nckSortByFirstName = New WelroDex.NewGroupCheck()
        Me.nckAlsoOnTS = New WelroDex.NewCheckBox()
        Me.nckJobCostByRole = New WelroDex.NewCheckBox()
        Me.nckLegacyLook = New WelroDex.NewCheckBox()
        Me.nckEnableOnboarding = New WelroDex.NewCheckBox()
        Me.nckShowPayGroupsOnTSSummary = New WelroDex.NewCheckBox()
        Me.nckShowMinHours = New WelroDex.NewCheckBox()
        Me.gchkSortFirst.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.nckSortByFirstName.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(405, 61)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(437, 61)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'gchkSortFirst
        '
        Me.gchkSortFirst.Controls.SetChildIndex(Me.chkTimeSort, 0)
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(361, 48)
        Me.Panel1.Size = New System.Drawing.Size(10, 10)
        Me.Panel1.Visible = False
        '
        'btnUpdateStaffPortal
        '
        Me.btnUpdateStaffPortal.Location = New System.Drawing.Point(265, 48)
        Me.btnUpdateStaffPortal.Size = New System.Drawing.Size(10, 10)
        Me.btnUpdateStaffPortal.Visible = False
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(594, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = ""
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
        Me.nbtDone.Location = New System.Drawing.Point(462, 507)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = ""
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
        Me.nbtCancel.Location = New System.Drawing.Point(332, 507)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = ""
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nckPayrollCodeOrder
        '
        Me.nckPayrollCodeOrder.AutoSize = True
        Me.nckPayrollCodeOrder.BackColor = System.Drawing.Color.Transparent
        Me.nckPayrollCodeOrder.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckPayrollCodeOrder.ForeColor = System.Drawing.Color.Transparent
        Me.nckPayrollCodeOrder.Highlight = False
        Me.nckPayrollCodeOrder.Location = New System.Drawing.Point(48, 144)
        Me.nckPayrollCodeOrder.Name = "nckPayrollCodeOrder"
        Me.nckPayrollCodeOrder.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckPayrollCodeOrder.Size = New System.Drawing.Size(227, 33)
        Me.nckPayrollCodeOrder.TabIndex = 172
        Me.nckPayrollCodeOrder.Text = ""
        Me.nckPayrollCodeOrder.UseVisualStyleBackColor = False
        '
        'nckPrintEmptyColumns
        '
        Me.nckPrintEmptyColumns.AutoSize = True
        Me.nckPrintEmptyColumns.BackColor = System.Drawing.Color.Transparent
        Me.nckPrintEmptyColumns.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckPrintEmptyColumns.ForeColor = System.Drawing.Color.Transparent
        Me.nckPrintEmptyColumns.Highlight = False
        Me.nckPrintEmptyColumns.Location = New System.Drawing.Point(48, 183)
        Me.nckPrintEmptyColumns.Name = "nckPrintEmptyColumns"
        Me.nckPrintEmptyColumns.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckPrintEmptyColumns.Size = New System.Drawing.Size(500, 33)
        Me.nckPrintEmptyColumns.TabIndex = 173
        Me.nckPrintEmptyColumns.Text = ""
        Me.nckPrintEmptyColumns.UseVisualStyleBackColor = False
        '
        'nckShowDollarsOnTS
        '
        Me.nckShowDollarsOnTS.AutoSize = True
        Me.nckShowDollarsOnTS.BackColor = System.Drawing.Color.Transparent
        Me.nckShowDollarsOnTS.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckShowDollarsOnTS.ForeColor = System.Drawing.Color.Transparent
        Me.nckShowDollarsOnTS.Highlight = False
        Me.nckShowDollarsOnTS.Location = New System.Drawing.Point(48, 222)
        Me.nckShowDollarsOnTS.Name = "nckShowDollarsOnTS"
        Me.nckShowDollarsOnTS.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckShowDollarsOnTS.Size = New System.Drawing.Size(321, 33)
        Me.nckShowDollarsOnTS.TabIndex = 174
        Me.nckShowDollarsOnTS.Text = ""
        Me.nckShowDollarsOnTS.UseVisualStyleBackColor = False
        '
        'nckShowHoursAndCodesOnTS
        '
        Me.nckShowHoursAndCodesOnTS.AutoSize = True
        Me.nckShowHoursAndCodesOnTS.BackColor = System.Drawing.Color.Transparent
        Me.nckShowHoursAndCodesOnTS.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckShowHoursAndCodesOnTS.ForeColor = System.Drawing.Color.Transparent
        Me.nckShowHoursAndCodesOnTS.Highlight = False
        Me.nckShowHoursAndCodesOnTS.Location = New System.Drawing.Point(48, 261)
        Me.nckShowHoursAndCodesOnTS.Name = "nckShowHoursAndCodesOnTS"
        Me.nckShowHoursAndCodesOnTS.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckShowHoursAndCodesOnTS.Size = New System.Drawing.Size(458, 33)
        Me.nckShowHoursAndCodesOnTS.TabIndex = 175
        Me.nckShowHoursAndCodesOnTS.Text = ""
        Me.nckShowHoursAndCodesOnTS.UseVisualStyleBackColor = False
        '
        'nckSortByFirstName
        '
        Me.nckSortByFirstName.Controls.Add(Me.nckAlsoOnTS)
        Me.nckSortByFirstName.Font = New System.Drawing.Font("", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckSortByFirstName.HideContainer = False
        Me.nckSortByFirstName.Location = New System.Drawing.Point(48, 379)
        Me.nckSortByFirstName.Margin = New System.Windows.Forms.Padding(4)
        Me.nckSortByFirstName.Name = "nckSortByFirstName"
        Me.nckSortByFirstName.Size = New System.Drawing.Size(348, 83)
        Me.nckSortByFirstName.TabIndex = 176
        Me.nckSortByFirstName.Text = ""
        '
        'nckAlsoOnTS
        '
        Me.nckAlsoOnTS.AutoSize = True
        Me.nckAlsoOnTS.BackColor = System.Drawing.Color.Transparent
        Me.nckAlsoOnTS.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckAlsoOnTS.ForeColor = System.Drawing.Color.Transparent
        Me.nckAlsoOnTS.Highlight = False
        Me.nckAlsoOnTS.Location = New System.Drawing.Point(25, 40)
        Me.nckAlsoOnTS.Name = "nckAlsoOnTS"
        Me.nckAlsoOnTS.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckAlsoOnTS.Size = New System.Drawing.Size(178, 33)
        Me.nckAlsoOnTS.TabIndex = 8
        Me.nckAlsoOnTS.Text = ""
        Me.nckAlsoOnTS.UseVisualStyleBackColor = False
        '
        'nckJobCostByRole
        '
        Me.nckJobCostByRole.AutoSize = True
        Me.nckJobCostByRole.BackColor = System.Drawing.Color.Transparent
        Me.nckJobCostByRole.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckJobCostByRole.ForeColor = System.Drawing.Color.Transparent
        Me.nckJobCostByRole.Highlight = False
        Me.nckJobCostByRole.Location = New System.Drawing.Point(48, 469)
        Me.nckJobCostByRole.Name = "nckJobCostByRole"
        Me.nckJobCostByRole.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckJobCostByRole.Size = New System.Drawing.Size(213, 33)
        Me.nckJobCostByRole.TabIndex = 173
        Me.nckJobCostByRole.Text = ""
        Me.nckJobCostByRole.UseVisualStyleBackColor = False
        '
        'nckLegacyLook
        '
        Me.nckLegacyLook.AutoSize = True
        Me.nckLegacyLook.BackColor = System.Drawing.Color.Transparent
        Me.nckLegacyLook.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckLegacyLook.ForeColor = System.Drawing.Color.Transparent
        Me.nckLegacyLook.Highlight = False
        Me.nckLegacyLook.Location = New System.Drawing.Point(424, 105)
        Me.nckLegacyLook.Name = "nckLegacyLook"
        Me.nckLegacyLook.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckLegacyLook.Size = New System.Drawing.Size(153, 33)
        Me.nckLegacyLook.TabIndex = 191
        Me.nckLegacyLook.Text = ""
        Me.nckLegacyLook.UseVisualStyleBackColor = False
        '
        'nckEnableOnboarding
        '
        Me.nckEnableOnboarding.AutoSize = True
        Me.nckEnableOnboarding.BackColor = System.Drawing.Color.Transparent
        Me.nckEnableOnboarding.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckEnableOnboarding.ForeColor = System.Drawing.Color.Transparent
        Me.nckEnableOnboarding.Highlight = False
        Me.nckEnableOnboarding.Location = New System.Drawing.Point(48, 105)
        Me.nckEnableOnboarding.Name = "nckEnableOnboarding"
        Me.nckEnableOnboarding.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckEnableOnboarding.Size = New System.Drawing.Size(177, 33)
        Me.nckEnableOnboarding.TabIndex = 192
        Me.nckEnableOnboarding.Text = ""
        Me.nckEnableOnboarding.UseVisualStyleBackColor = False
        Me.nckEnableOnboarding.Visible = False
        '
        'nckShowPayGroupsOnTSSummary
        '
        Me.nckShowPayGroupsOnTSSummary.AutoSize = True
        Me.nckShowPayGroupsOnTSSummary.BackColor = System.Drawing.Color.Transparent
        Me.nckShowPayGroupsOnTSSummary.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckShowPayGroupsOnTSSummary.ForeColor = System.Drawing.Color.Transparent
        Me.nckShowPayGroupsOnTSSummary.Highlight = False
        Me.nckShowPayGroupsOnTSSummary.Location = New System.Drawing.Point(48, 300)
        Me.nckShowPayGroupsOnTSSummary.Name = "nckShowPayGroupsOnTSSummary"
        Me.nckShowPayGroupsOnTSSummary.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckShowPayGroupsOnTSSummary.Size = New System.Drawing.Size(334, 33)
        Me.nckShowPayGroupsOnTSSummary.TabIndex = 193
        Me.nckShowPayGroupsOnTSSummary.Text = ""
        Me.nckShowPayGroupsOnTSSummary.UseVisualStyleBackColor = False
        '
        'nckShowMinHours
        '
        Me.nckShowMinHours.AutoSize = True
        Me.nckShowMinHours.BackColor = System.Drawing.Color.Transparent
        Me.nckShowMinHours.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckShowMinHours.ForeColor = System.Drawing.Color.Transparent
        Me.nckShowMinHours.Highlight = False
        Me.nckShowMinHours.Location = New System.Drawing.Point(48, 339)
        Me.nckShowMinHours.Name = "nckShowMinHours"
        Me.nckShowMinHours.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckShowMinHours.Size = New System.Drawing.Size(325, 33)
        Me.nckShowMinHours.TabIndex = 194
        Me.nckShowMinHours.Text = ""
        Me.nckShowMinHours.UseVisualStyleBackColor = False
        '
        'frmNewLookSettingsPayroll
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(600, 560)
        Me.Controls.Add(Me.nckShowMinHours)
        Me.Controls.Add(Me.nckShowPayGroupsOnTSSummary)
        Me.Controls.Add(Me.nckEnableOnboarding)
        Me.Controls.Add(Me.nckLegacyLook)
        Me.Controls.Add(Me.nckJobCostByRole)
        Me.Controls.Add(Me.nckSortByFirstName)
        Me.Controls.Add(Me.nckShowHoursAndCodesOnTS)
        Me.Controls.Add(Me.nckShowDollarsOnTS)
        Me.Controls.Add(Me.nckPrintEmptyColumns)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nckPayrollCodeOrder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(600, 480)
        Me.Name = "frmNewLookSettingsPayroll"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = ""
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.btnUpdateStaffPortal, 0)
        Me.Controls.SetChildIndex(Me.nckPayrollCodeOrder, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nckPrintEmptyColumns, 0)
        Me.Controls.SetChildIndex(Me.nckShowDollarsOnTS, 0)
        Me.Controls.SetChildIndex(Me.nckShowHoursAndCodesOnTS, 0)
        Me.Controls.SetChildIndex(Me.nckSortByFirstName, 0)
        Me.Controls.SetChildIndex(Me.nckJobCostByRole, 0)
        Me.Controls.SetChildIndex(Me.nckLegacyLook, 0)
        Me.Controls.SetChildIndex(Me.nckEnableOnboarding, 0)
        Me.Controls.SetChildIndex(Me.nckShowPayGroupsOnTSSummary, 0)
        Me.Controls.SetChildIndex(Me.nckShowMinHours, 0)
        Me.gchkSortFirst.ResumeLayout(False)
        Me.gchkSortFirst.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.nckSortByFirstName.ResumeLayout(False)
        Me.nckSortByFirstName.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nckPayrollCodeOrder As NewCheckBox
    Friend WithEvents nckPrintEmptyColumns As NewCheckBox
    Friend WithEvents nckShowDollarsOnTS As NewCheckBox
    Friend WithEvents nckShowHoursAndCodesOnTS As WelroDex.NewCheckBox
    Friend WithEvents nckSortByFirstName As WelroDex.NewGroupCheck
    Friend WithEvents nckAlsoOnTS As WelroDex.NewCheckBox
    Friend WithEvents nckJobCostByRole As WelroDex.NewCheckBox
    Friend WithEvents nckLegacyLook As WelroDex.NewCheckBox
    Friend WithEvents nckEnableOnboarding As WelroDex.NewCheckBox
    Friend WithEvents nckShowPayGroupsOnTSSummary As WelroDex.NewCheckBox
    Friend WithEvents nckShowMinHours As WelroDex.NewCheckBox
End Class
End Namespace

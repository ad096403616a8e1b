Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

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
        Me.chkByStaffCode = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.chkHideEmptyTSCols = New System.Windows.Forms.CheckBox()
        Me.chkDollarsOnTSSummary = New System.Windows.Forms.CheckBox()
        Me.chkHrsAndCodesOnSummary = New System.Windows.Forms.CheckBox()
        Me.gchkSortFirst = New WelroDex.uctGroupCheck()
        Me.chkTimeSort = New System.Windows.Forms.CheckBox()
        Me.chkJobCostByRole = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkMinHoursOnTS = New System.Windows.Forms.CheckBox()
        Me.chkShowPayGroupsOnTSSummary = New System.Windows.Forms.CheckBox()
        Me.chkEnableOnboarding = New System.Windows.Forms.CheckBox()
        Me.btnUpdateStaffPortal = New System.Windows.Forms.Button()
        Me.gchkSortFirst.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkByStaffCode
        '
        Me.chkByStaffCode.AutoSize = True
        Me.chkByStaffCode.Location = New System.Drawing.Point(18, 41)
        Me.chkByStaffCode.Name = "chkByStaffCode"
        Me.chkByStaffCode.Size = New System.Drawing.Size(121, 17)
        Me.chkByStaffCode.TabIndex = 1
        Me.chkByStaffCode.Text = "Print by Payroll Code"
        Me.chkByStaffCode.UseVisualStyleBackColor = True
        Me.chkByStaffCode.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(298, 308)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 137
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(217, 308)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 136
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'chkHideEmptyTSCols
        '
        Me.chkHideEmptyTSCols.Location = New System.Drawing.Point(18, 64)
        Me.chkHideEmptyTSCols.Name = "chkHideEmptyTSCols"
        Me.chkHideEmptyTSCols.Size = New System.Drawing.Size(331, 42)
        Me.chkHideEmptyTSCols.TabIndex = 2
        Me.chkHideEmptyTSCols.Text = "Hide Empty Timesheet Columns (Identified componants and Job/Activity/Branch etc. /" &
    " Cost allocations if used)"
        Me.chkHideEmptyTSCols.UseVisualStyleBackColor = True
        '
        'chkDollarsOnTSSummary
        '
        Me.chkDollarsOnTSSummary.AutoSize = True
        Me.chkDollarsOnTSSummary.Location = New System.Drawing.Point(18, 112)
        Me.chkDollarsOnTSSummary.Name = "chkDollarsOnTSSummary"
        Me.chkDollarsOnTSSummary.Size = New System.Drawing.Size(163, 17)
        Me.chkDollarsOnTSSummary.TabIndex = 3
        Me.chkDollarsOnTSSummary.Text = "Show Dollars on TS Summary"
        Me.chkDollarsOnTSSummary.UseVisualStyleBackColor = True
        '
        'chkHrsAndCodesOnSummary
        '
        Me.chkHrsAndCodesOnSummary.AutoSize = True
        Me.chkHrsAndCodesOnSummary.Location = New System.Drawing.Point(18, 135)
        Me.chkHrsAndCodesOnSummary.Name = "chkHrsAndCodesOnSummary"
        Me.chkHrsAndCodesOnSummary.Size = New System.Drawing.Size(298, 17)
        Me.chkHrsAndCodesOnSummary.TabIndex = 4
        Me.chkHrsAndCodesOnSummary.Text = "Show Number of Hours and Codes on Timesheets Summary and Roster"
        Me.chkHrsAndCodesOnSummary.UseVisualStyleBackColor = True
        '
        'gchkSortFirst
        '
        Me.gchkSortFirst.Controls.Add(Me.chkTimeSort)
        Me.gchkSortFirst.HideContainer = False
        Me.gchkSortFirst.Location = New System.Drawing.Point(8, 204)
        Me.gchkSortFirst.Name = "gchkSortFirst"
        Me.gchkSortFirst.Size = New System.Drawing.Size(298, 52)
        Me.gchkSortFirst.TabIndex = 5
        Me.gchkSortFirst.Text = ""
        '
        'chkTimeSort
        '
        Me.chkTimeSort.AutoSize = True
        Me.chkTimeSort.Location = New System.Drawing.Point(25, 23)
        Me.chkTimeSort.Name = "chkTimeSort"
        Me.chkTimeSort.Size = New System.Drawing.Size(178, 17)
        Me.chkTimeSort.TabIndex = 6
        Me.chkTimeSort.Text = "Sort Timesheets by Shortest First"
        Me.chkTimeSort.UseVisualStyleBackColor = True
        '
        'chkJobCostByRole
        '
        Me.chkJobCostByRole.AutoSize = True
        Me.chkJobCostByRole.Location = New System.Drawing.Point(18, 262)
        Me.chkJobCostByRole.Name = "chkJobCostByRole"
        Me.chkJobCostByRole.Size = New System.Drawing.Size(139, 17)
        Me.chkJobCostByRole.TabIndex = 138
        Me.chkJobCostByRole.Text = "Job Cost by Role ?"
        Me.chkJobCostByRole.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkMinHoursOnTS)
        Me.Panel1.Controls.Add(Me.chkShowPayGroupsOnTSSummary)
        Me.Panel1.Controls.Add(Me.chkEnableOnboarding)
        Me.Panel1.Controls.Add(Me.chkByStaffCode)
        Me.Panel1.Controls.Add(Me.chkJobCostByRole)
        Me.Panel1.Controls.Add(Me.chkHideEmptyTSCols)
        Me.Panel1.Controls.Add(Me.gchkSortFirst)
        Me.Panel1.Controls.Add(Me.chkDollarsOnTSSummary)
        Me.Panel1.Controls.Add(Me.chkHrsAndCodesOnSummary)
        Me.Panel1.Location = New System.Drawing.Point(12, 11)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(360, 291)
        Me.Panel1.TabIndex = 139
        '
        'chkMinHoursOnTS
        '
        Me.chkMinHoursOnTS.AutoSize = True
        Me.chkMinHoursOnTS.Location = New System.Drawing.Point(18, 181)
        Me.chkMinHoursOnTS.Name = "chkMinHoursOnTS"
        Me.chkMinHoursOnTS.Size = New System.Drawing.Size(232, 17)
        Me.chkMinHoursOnTS.TabIndex = 141
        Me.chkMinHoursOnTS.Text = "Show Minimum Hours on Timesheet Rows"
        Me.chkMinHoursOnTS.UseVisualStyleBackColor = True
        '
        'chkShowPayGroupsOnTSSummary
        '
        Me.chkShowPayGroupsOnTSSummary.AutoSize = True
        Me.chkShowPayGroupsOnTSSummary.Location = New System.Drawing.Point(18, 158)
        Me.chkShowPayGroupsOnTSSummary.Name = "chkShowPayGroupsOnTSSummary"
        Me.chkShowPayGroupsOnTSSummary.Size = New System.Drawing.Size(218, 17)
        Me.chkShowPayGroupsOnTSSummary.TabIndex = 140
        Me.chkShowPayGroupsOnTSSummary.Text = "Show Pay Groups (in Contract Order) to Left of Week/Day Name"
        Me.chkShowPayGroupsOnTSSummary.UseVisualStyleBackColor = True
        '
        'chkEnableOnboarding
        '
        Me.chkEnableOnboarding.AutoSize = True
        Me.chkEnableOnboarding.Location = New System.Drawing.Point(18, 18)
        Me.chkEnableOnboarding.Name = "chkEnableOnboarding"
        Me.chkEnableOnboarding.Size = New System.Drawing.Size(115, 17)
        Me.chkEnableOnboarding.TabIndex = 139
        Me.chkEnableOnboarding.Text = "Enable Onboarding?"
        Me.chkEnableOnboarding.UseVisualStyleBackColor = True
        Me.chkEnableOnboarding.Visible = False
        '
        'btnUpdateStaffPortal
        '
        Me.btnUpdateStaffPortal.Location = New System.Drawing.Point(20, 308)
        Me.btnUpdateStaffPortal.Name = "btnUpdateStaffPortal"
        Me.btnUpdateStaffPortal.Size = New System.Drawing.Size(162, 23)
        Me.btnUpdateStaffPortal.TabIndex = 139
        Me.btnUpdateStaffPortal.Text = "Update Staff Portal"
        Me.btnUpdateStaffPortal.UseVisualStyleBackColor = True
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 343)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnUpdateStaffPortal)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.gchkSortFirst.ResumeLayout(False)
        Me.gchkSortFirst.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents chkByStaffCode As System.Windows.Forms.CheckBox
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents chkHideEmptyTSCols As System.Windows.Forms.CheckBox
    Protected WithEvents chkDollarsOnTSSummary As System.Windows.Forms.CheckBox
    Protected WithEvents chkHrsAndCodesOnSummary As CheckBox
    Protected WithEvents gchkSortFirst As uctGroupCheck
    Protected WithEvents chkTimeSort As CheckBox
    Protected WithEvents chkJobCostByRole As CheckBox
    Protected WithEvents Panel1 As Panel
    Protected WithEvents btnUpdateStaffPortal As Button
    Protected WithEvents chkEnableOnboarding As CheckBox
    Protected WithEvents chkShowPayGroupsOnTSSummary As CheckBox
    Protected WithEvents chkMinHoursOnTS As CheckBox
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettingsDBMap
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettingsDBMap))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboPayGroup = New System.Windows.Forms.ComboBox()
        Me.grdMain = New WelroDex.uctGrid()
        Me.lblDefaultTrack = New System.Windows.Forms.Label()
        Me.cboDefaultTrack = New System.Windows.Forms.ComboBox()
        Me.grdAccruals = New WelroDex.uctGrid()
        Me.btnShowPayDetails = New System.Windows.Forms.Button()
        Me.btnEmployeeMappings = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(703, 437)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(622, 437)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Select pay category to:"
        '
        'cboPayGroup
        '
        Me.cboPayGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPayGroup.FormattingEnabled = True
        Me.cboPayGroup.Location = New System.Drawing.Point(148, 11)
        Me.cboPayGroup.Name = "cboPayGroup"
        Me.cboPayGroup.Size = New System.Drawing.Size(165, 21)
        Me.cboPayGroup.TabIndex = 11
        '
        'grdMain
        '
        Me.grdMain.AutoResizeColumns = False
        Me.grdMain.Location = New System.Drawing.Point(15, 48)
        Me.grdMain.Name = "grdMain"
        Me.grdMain.Size = New System.Drawing.Size(454, 382)
        Me.grdMain.TabIndex = 16
        Me.grdMain.usrAdvanced = "Mapping"
        Me.grdMain.usrAllowColumnSort = False
        Me.grdMain.usrAllowMultiSelect = False
        Me.grdMain.usrAllowRowDrag = False
        Me.grdMain.usrColHeaderHeight = 20
        Me.grdMain.usrColWidthIsPercentage = True
        Me.grdMain.usrFrozenColumnCount = 0
        Me.grdMain.usrIncludeCommasInNumericValues = False
        Me.grdMain.usrRowHeaderWidth = 0
        Me.grdMain.usrRowHeight = 22
        Me.grdMain.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.grdMain.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'lblDefaultTrack
        '
        Me.lblDefaultTrack.AutoSize = True
        Me.lblDefaultTrack.Location = New System.Drawing.Point(12, 442)
        Me.lblDefaultTrack.Name = "lblDefaultTrack"
        Me.lblDefaultTrack.Size = New System.Drawing.Size(129, 13)
        Me.lblDefaultTrack.TabIndex = 144
        Me.lblDefaultTrack.Text = "Default MYOB Pay Track:"
        Me.lblDefaultTrack.Visible = False
        '
        'cboDefaultTrack
        '
        Me.cboDefaultTrack.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDefaultTrack.FormattingEnabled = True
        Me.cboDefaultTrack.Location = New System.Drawing.Point(167, 439)
        Me.cboDefaultTrack.Name = "cboDefaultTrack"
        Me.cboDefaultTrack.Size = New System.Drawing.Size(131, 21)
        Me.cboDefaultTrack.TabIndex = 145
        Me.cboDefaultTrack.Visible = False
        '
        'grdAccruals
        '
        Me.grdAccruals.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdAccruals.AutoResizeColumns = False
        Me.grdAccruals.Location = New System.Drawing.Point(486, 48)
        Me.grdAccruals.Name = "grdAccruals"
        Me.grdAccruals.Size = New System.Drawing.Size(291, 198)
        Me.grdAccruals.TabIndex = 146
        Me.grdAccruals.usrAdvanced = "Mapping"
        Me.grdAccruals.usrAllowColumnSort = False
        Me.grdAccruals.usrAllowMultiSelect = False
        Me.grdAccruals.usrAllowRowDrag = False
        Me.grdAccruals.usrColHeaderHeight = 20
        Me.grdAccruals.usrColWidthIsPercentage = True
        Me.grdAccruals.usrFrozenColumnCount = 0
        Me.grdAccruals.usrIncludeCommasInNumericValues = False
        Me.grdAccruals.usrRowHeaderWidth = 0
        Me.grdAccruals.usrRowHeight = 22
        Me.grdAccruals.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.grdAccruals.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'btnShowPayDetails
        '
        Me.btnShowPayDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShowPayDetails.Location = New System.Drawing.Point(314, 437)
        Me.btnShowPayDetails.Name = "btnShowPayDetails"
        Me.btnShowPayDetails.Size = New System.Drawing.Size(102, 23)
        Me.btnShowPayDetails.TabIndex = 147
        Me.btnShowPayDetails.Text = "Show Pay Details"
        Me.btnShowPayDetails.UseVisualStyleBackColor = True
        Me.btnShowPayDetails.Visible = False
        '
        'btnEmployeeMappings
        '
        Me.btnEmployeeMappings.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEmployeeMappings.Location = New System.Drawing.Point(500, 252)
        Me.btnEmployeeMappings.Name = "btnEmployeeMappings"
        Me.btnEmployeeMappings.Size = New System.Drawing.Size(146, 23)
        Me.btnEmployeeMappings.TabIndex = 148
        Me.btnEmployeeMappings.Text = "Employee Mappings"
        Me.btnEmployeeMappings.UseVisualStyleBackColor = True
        '
        'frmSettingsDBMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(790, 472)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnEmployeeMappings)
        Me.Controls.Add(Me.btnShowPayDetails)
        Me.Controls.Add(Me.grdAccruals)
        Me.Controls.Add(Me.cboDefaultTrack)
        Me.Controls.Add(Me.lblDefaultTrack)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboPayGroup)
        Me.Controls.Add(Me.grdMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettingsDBMap"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Payroll Mapping - DB"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cboPayGroup As System.Windows.Forms.ComboBox
    Public WithEvents grdMain As WelroDex.uctGrid
    Public WithEvents lblDefaultTrack As System.Windows.Forms.Label
    Public WithEvents cboDefaultTrack As System.Windows.Forms.ComboBox
    Public WithEvents grdAccruals As WelroDex.uctGrid
    Public WithEvents btnShowPayDetails As System.Windows.Forms.Button
    Public WithEvents btnEmployeeMappings As System.Windows.Forms.Button
End Class
End Namespace

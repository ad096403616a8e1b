Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmQualificationCreate
    Inherits System.Windows.Forms.Form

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblQualification = New System.Windows.Forms.Label()
        Me.txtQualification = New System.Windows.Forms.TextBox()
        Me.chkRequireRenewal = New System.Windows.Forms.CheckBox()
        Me.updNotificationMonths = New System.Windows.Forms.NumericUpDown()
        Me.btnBGColour = New System.Windows.Forms.Button()
        Me.clrPick = New System.Windows.Forms.ColorDialog()
        Me.btnTextColour = New System.Windows.Forms.Button()
        Me.lblColoursOnlyShownMessage = New System.Windows.Forms.Label()
        Me.chkShowNotification = New WelroDex.uctGroupCheck()
        CType(Me.updNotificationMonths, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.chkShowNotification.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(256, 171)
        Me.btnOK.Name = ""
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = ""
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(337, 171)
        Me.btnCancel.Name = ""
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = ""
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblQualification
        '
        Me.lblQualification.AutoSize = True
        Me.lblQualification.Location = New System.Drawing.Point(31, 15)
        Me.lblQualification.Name = ""
        Me.lblQualification.Size = New System.Drawing.Size(68, 13)
        Me.lblQualification.TabIndex = 2
        Me.lblQualification.Text = ""
        '
        'txtQualification
        '
        Me.txtQualification.Location = New System.Drawing.Point(143, 12)
        Me.txtQualification.Name = ""
        Me.txtQualification.Size = New System.Drawing.Size(222, 20)
        Me.txtQualification.TabIndex = 3
        '
        'chkRequireRenewal
        '
        Me.chkRequireRenewal.AutoSize = True
        Me.chkRequireRenewal.Location = New System.Drawing.Point(143, 41)
        Me.chkRequireRenewal.Name = ""
        Me.chkRequireRenewal.Size = New System.Drawing.Size(108, 17)
        Me.chkRequireRenewal.TabIndex = 4
        Me.chkRequireRenewal.Text = ""
        Me.chkRequireRenewal.UseVisualStyleBackColor = True
        '
        'updNotificationMonths
        '
        Me.updNotificationMonths.Location = New System.Drawing.Point(120, 0)
        Me.updNotificationMonths.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.updNotificationMonths.Name = ""
        Me.updNotificationMonths.Size = New System.Drawing.Size(78, 20)
        Me.updNotificationMonths.TabIndex = 5
        '
        'btnBGColour
        '
        Me.btnBGColour.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBGColour.Location = New System.Drawing.Point(174, 116)
        Me.btnBGColour.Name = ""
        Me.btnBGColour.Size = New System.Drawing.Size(116, 23)
        Me.btnBGColour.TabIndex = 12
        Me.btnBGColour.Text = ""
        Me.btnBGColour.UseVisualStyleBackColor = True
        '
        'btnTextColour
        '
        Me.btnTextColour.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTextColour.Location = New System.Drawing.Point(296, 116)
        Me.btnTextColour.Name = ""
        Me.btnTextColour.Size = New System.Drawing.Size(116, 23)
        Me.btnTextColour.TabIndex = 13
        Me.btnTextColour.Text = ""
        Me.btnTextColour.UseVisualStyleBackColor = True
        '
        'lblColoursOnlyShownMessage
        '
        Me.lblColoursOnlyShownMessage.AutoSize = True
        Me.lblColoursOnlyShownMessage.Location = New System.Drawing.Point(171, 142)
        Me.lblColoursOnlyShownMessage.Name = ""
        Me.lblColoursOnlyShownMessage.Size = New System.Drawing.Size(224, 13)
        Me.lblColoursOnlyShownMessage.TabIndex = 14
        Me.lblColoursOnlyShownMessage.Text = ""
        '
        'chkShowNotification
        '
        Me.chkShowNotification.Controls.Add(Me.updNotificationMonths)
        Me.chkShowNotification.HideContainer = True
        Me.chkShowNotification.Location = New System.Drawing.Point(24, 64)
        Me.chkShowNotification.Name = ""
        Me.chkShowNotification.Size = New System.Drawing.Size(386, 26)
        Me.chkShowNotification.TabIndex = 15
        Me.chkShowNotification.Text = ""
        '
        'frmQualificationCreate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(429, 203)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkShowNotification)
        Me.Controls.Add(Me.lblColoursOnlyShownMessage)
        Me.Controls.Add(Me.btnTextColour)
        Me.Controls.Add(Me.btnBGColour)
        Me.Controls.Add(Me.chkRequireRenewal)
        Me.Controls.Add(Me.txtQualification)
        Me.Controls.Add(Me.lblQualification)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ""
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ""
        CType(Me.updNotificationMonths, System.ComponentModel.ISupportInitialize).EndInit()
        Me.chkShowNotification.ResumeLayout(False)
        Me.chkShowNotification.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents lblQualification As System.Windows.Forms.Label
    Public WithEvents txtQualification As System.Windows.Forms.TextBox
    Public WithEvents chkRequireRenewal As System.Windows.Forms.CheckBox
    Public WithEvents updNotificationMonths As System.Windows.Forms.NumericUpDown
    Public WithEvents btnBGColour As System.Windows.Forms.Button
    Public WithEvents clrPick As System.Windows.Forms.ColorDialog
    Public WithEvents btnTextColour As System.Windows.Forms.Button
    Public WithEvents lblColoursOnlyShownMessage As System.Windows.Forms.Label
    Friend WithEvents chkShowNotification As WelroDex.uctGroupCheck

End Class
End Namespace

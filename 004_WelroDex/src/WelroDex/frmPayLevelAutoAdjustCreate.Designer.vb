Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPayLevelAutoAdjustCreate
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.cbSetTo = New System.Windows.Forms.ComboBox
        Me.lblSetTo = New System.Windows.Forms.Label
        Me.updMonthsTillChange = New System.Windows.Forms.NumericUpDown
        Me.lblMonthsTillChange = New System.Windows.Forms.Label
        CType(Me.updMonthsTillChange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(188, 78)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 49
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(107, 78)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 48
        Me.btnOK.Text = "Ok"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'cbSetTo
        '
        Me.cbSetTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSetTo.FormattingEnabled = True
        Me.cbSetTo.Location = New System.Drawing.Point(129, 12)
        Me.cbSetTo.Name = "cbSetTo"
        Me.cbSetTo.Size = New System.Drawing.Size(127, 21)
        Me.cbSetTo.TabIndex = 51
        '
        'lblSetTo
        '
        Me.lblSetTo.AutoSize = True
        Me.lblSetTo.Location = New System.Drawing.Point(71, 15)
        Me.lblSetTo.Name = "lblSetTo"
        Me.lblSetTo.Size = New System.Drawing.Size(38, 13)
        Me.lblSetTo.TabIndex = 52
        Me.lblSetTo.Text = "Set To"
        '
        'updMonthsTillChange
        '
        Me.updMonthsTillChange.Location = New System.Drawing.Point(162, 39)
        Me.updMonthsTillChange.Name = "updMonthsTillChange"
        Me.updMonthsTillChange.Size = New System.Drawing.Size(94, 20)
        Me.updMonthsTillChange.TabIndex = 55
        Me.updMonthsTillChange.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'lblMonthsTillChange
        '
        Me.lblMonthsTillChange.AutoSize = True
        Me.lblMonthsTillChange.Location = New System.Drawing.Point(12, 41)
        Me.lblMonthsTillChange.Name = "lblMonthsTillChange"
        Me.lblMonthsTillChange.Size = New System.Drawing.Size(128, 13)
        Me.lblMonthsTillChange.TabIndex = 56
        Me.lblMonthsTillChange.Text = "Months Until Adjustment"
        '
        'frmPayLevelAutoAdjustCreate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(275, 113)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblMonthsTillChange)
        Me.Controls.Add(Me.updMonthsTillChange)
        Me.Controls.Add(Me.lblSetTo)
        Me.Controls.Add(Me.cbSetTo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPayLevelAutoAdjustCreate"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create New Community Qualification Rate Adjusment Entry"
        CType(Me.updMonthsTillChange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents cbSetTo As System.Windows.Forms.ComboBox
    Public WithEvents lblSetTo As System.Windows.Forms.Label
    Public WithEvents updMonthsTillChange As System.Windows.Forms.NumericUpDown
    Public WithEvents lblMonthsTillChange As System.Windows.Forms.Label
End Class
End Namespace

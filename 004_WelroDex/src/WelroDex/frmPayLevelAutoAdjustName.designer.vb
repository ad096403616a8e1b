Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPayLevelAutoAdjustName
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.lblName = New System.Windows.Forms.Label()
		Me.txtQualificationName = New System.Windows.Forms.TextBox()
		Me.btnOK = New System.Windows.Forms.Button()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.cboPayLevel = New System.Windows.Forms.ComboBox()
		Me.lblPayLevel = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'lblName
		'
		Me.lblName.AutoSize = True
		Me.lblName.Location = New System.Drawing.Point(73, 21)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(38, 13)
		Me.lblName.TabIndex = 0
		Me.lblName.Text = "Name:"
		'
		'txtQualificationName
		'
		Me.txtQualificationName.Location = New System.Drawing.Point(131, 18)
		Me.txtQualificationName.Name = "txtQualificationName"
		Me.txtQualificationName.Size = New System.Drawing.Size(141, 20)
		Me.txtQualificationName.TabIndex = 1
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(114, 79)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(75, 23)
		Me.btnOK.TabIndex = 2
		Me.btnOK.Text = "OK"
		Me.btnOK.UseVisualStyleBackColor = True
		'
		'btnCancel
		'
		Me.btnCancel.Location = New System.Drawing.Point(197, 79)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 3
		Me.btnCancel.Text = "Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'cboPayLevel
		'
		Me.cboPayLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboPayLevel.FormattingEnabled = True
		Me.cboPayLevel.Location = New System.Drawing.Point(131, 44)
		Me.cboPayLevel.Name = "cboPayLevel"
		Me.cboPayLevel.Size = New System.Drawing.Size(141, 21)
		Me.cboPayLevel.TabIndex = 4
		'
		'lblPayLevel
		'
		Me.lblPayLevel.AutoSize = True
		Me.lblPayLevel.Location = New System.Drawing.Point(20, 47)
		Me.lblPayLevel.Name = "lblPayLevel"
		Me.lblPayLevel.Size = New System.Drawing.Size(91, 13)
		Me.lblPayLevel.TabIndex = 5
		Me.lblPayLevel.Text = "Pay Range(s):"
		'
		'frmPayLevelAutoAdjustName
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(284, 114)
		Me.ControlBox = False
		Me.Controls.Add(Me.lblPayLevel)
		Me.Controls.Add(Me.cboPayLevel)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.txtQualificationName)
		Me.Controls.Add(Me.lblName)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmPayLevelAutoAdjustName"
		Me.ShowIcon = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "New Name"
		Me.ResumeLayout(False)
		Me.PerformLayout()

End Sub
	Public WithEvents lblName As Label
	Public WithEvents txtQualificationName As TextBox
	Public WithEvents btnOK As Button
	Public WithEvents btnCancel As Button
	Public WithEvents cboPayLevel As ComboBox
	Public WithEvents lblPayLevel As Label
End Class
End Namespace

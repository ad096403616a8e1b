Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManualAddressInput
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
        Me.lblAddress = New System.Windows.Forms.Label
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.txtLatLong = New System.Windows.Forms.TextBox
        Me.lblLatLong = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(90, 16)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(87, 13)
        Me.lblAddress.TabIndex = 0
        Me.lblAddress.Text = "Address:"
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(195, 16)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(249, 20)
        Me.txtAddress.TabIndex = 1
        '
        'txtLatLong
        '
        Me.txtLatLong.Location = New System.Drawing.Point(195, 42)
        Me.txtLatLong.Name = "txtLatLong"
        Me.txtLatLong.Size = New System.Drawing.Size(178, 20)
        Me.txtLatLong.TabIndex = 3
        '
        'lblLatLong
        '
        Me.lblLatLong.AutoSize = True
        Me.lblLatLong.Location = New System.Drawing.Point(29, 45)
        Me.lblLatLong.Name = "lblLatLong"
        Me.lblLatLong.Size = New System.Drawing.Size(148, 13)
        Me.lblLatLong.TabIndex = 2
        Me.lblLatLong.Text = "Longitude, Latitude (in dec.):"
        '
        'btnOK
        '
        Me.btnOK.UseVisualStyleBackColor = True
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Location = New System.Drawing.Point(310, 90)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"

        '
        'btnCancel
        '
        Me.btnCancel.UseVisualStyleBackColor = True
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Location = New System.Drawing.Point(391, 90)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"

        '
        'frmManualAddressInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(478, 125)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtLatLong)
        Me.Controls.Add(Me.lblLatLong)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.lblAddress)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmManualAddressInput"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Adding a job location manually"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents lblAddress As System.Windows.Forms.Label
    Protected WithEvents txtAddress As System.Windows.Forms.TextBox
    Protected WithEvents txtLatLong As System.Windows.Forms.TextBox
    Protected WithEvents lblLatLong As System.Windows.Forms.Label
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace

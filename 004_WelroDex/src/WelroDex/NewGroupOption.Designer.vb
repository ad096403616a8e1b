Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewGroupOption
	Inherits uctGroupOption

	'UserControl overrides dispose to clean up the component list.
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
        Me.pnlNewLook = New System.Windows.Forms.Panel
        Me.nraMain = New WelroDex.NewRadioButton
        Me.pnlNewLook.SuspendLayout()
        Me.SuspendLayout()
        '
        'radMain
        '
        Me.radMain.Visible = False
        '
        'grpMain
        '
        Me.grpMain.Visible = False
        '
        'pnlNewLook
        '
        Me.pnlNewLook.Controls.Add(Me.nraMain)
        Me.pnlNewLook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNewLook.Location = New System.Drawing.Point(0, 0)
        Me.pnlNewLook.Name = "pnlNewLook"
        Me.pnlNewLook.Size = New System.Drawing.Size(310, 158)
        Me.pnlNewLook.TabIndex = 0
        '
        'nraMain
        '
        Me.nraMain.AutoSize = True
        Me.nraMain.Cursor = System.Windows.Forms.Cursors.Hand
        Me.nraMain.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraMain.Highlight = False
        Me.nraMain.Location = New System.Drawing.Point(0, 0)
        Me.nraMain.Name = "nraMain"
        Me.nraMain.Size = New System.Drawing.Size(170, 33)
        Me.nraMain.TabIndex = 6
        Me.nraMain.TabStop = True
        Me.nraMain.Text = "©jicn"
        Me.nraMain.UseVisualStyleBackColor = False
        '
        'NewGroupOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlNewLook)
        Me.Name = "NewGroupOption"
        Me.Controls.SetChildIndex(Me.grpMain, 0)
        Me.Controls.SetChildIndex(Me.radMain, 0)
        Me.Controls.SetChildIndex(Me.pnlNewLook, 0)
        Me.pnlNewLook.ResumeLayout(False)
        Me.pnlNewLook.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlNewLook As System.Windows.Forms.Panel
    Friend WithEvents nraMain As WelroDex.NewRadioButton

End Class
End Namespace

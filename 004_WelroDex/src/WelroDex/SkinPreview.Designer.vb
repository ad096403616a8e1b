Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SkinPreview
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
        Me._lvColors = New System.Windows.Forms.ListView
        Me.butOk = New System.Windows.Forms.Button
        Me.butClose = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.radNewLook = New System.Windows.Forms.RadioButton
        Me.rdAndroid = New System.Windows.Forms.RadioButton
        Me.rdMetro = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_lvColors
        '
        Me._lvColors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lvColors.HideSelection = False
        Me._lvColors.Location = New System.Drawing.Point(12, 12)
        Me._lvColors.Name = "_lvColors"
        Me._lvColors.Size = New System.Drawing.Size(696, 369)
        Me._lvColors.TabIndex = 1
        Me._lvColors.UseCompatibleStateImageBehavior = False
        '
        'butOk
        '
        Me.butOk.Location = New System.Drawing.Point(555, 437)
        Me.butOk.Name = "butOk"
        Me.butOk.Size = New System.Drawing.Size(75, 23)
        Me.butOk.TabIndex = 2
        Me.butOk.Text = ""
        Me.butOk.UseVisualStyleBackColor = True
        '
        'butClose
        '
        Me.butClose.Location = New System.Drawing.Point(636, 437)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 23)
        Me.butClose.TabIndex = 3
        Me.butClose.Text = ""
        Me.butClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radNewLook)
        Me.GroupBox1.Controls.Add(Me.rdAndroid)
        Me.GroupBox1.Controls.Add(Me.rdMetro)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 388)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(356, 72)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = ""
        '
        'radNewLook
        '
        Me.radNewLook.AutoSize = True
        Me.radNewLook.Location = New System.Drawing.Point(255, 31)
        Me.radNewLook.Name = "radNewLook"
        Me.radNewLook.Size = New System.Drawing.Size(99, 17)
        Me.radNewLook.TabIndex = 2
        Me.radNewLook.TabStop = True
        Me.radNewLook.Text = "New Look"
        Me.radNewLook.UseVisualStyleBackColor = True
        '
        'rdAndroid
        '
        Me.rdAndroid.AutoSize = True
        Me.rdAndroid.Location = New System.Drawing.Point(130, 31)
        Me.rdAndroid.Name = "rdAndroid"
        Me.rdAndroid.Size = New System.Drawing.Size(95, 17)
        Me.rdAndroid.TabIndex = 1
        Me.rdAndroid.TabStop = True
        Me.rdAndroid.Text = "Material Plugin"
        Me.rdAndroid.UseVisualStyleBackColor = True
        '
        'rdMetro
        '
        Me.rdMetro.AutoSize = True
        Me.rdMetro.Location = New System.Drawing.Point(7, 31)
        Me.rdMetro.Name = "rdMetro"
        Me.rdMetro.Size = New System.Drawing.Size(99, 17)
        Me.rdMetro.TabIndex = 0
        Me.rdMetro.TabStop = True
        Me.rdMetro.Text = "Metro Plugin"
        Me.rdMetro.UseVisualStyleBackColor = True
        '
        'SkinPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(724, 481)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.butOk)
        Me.Controls.Add(Me._lvColors)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SkinPreview"
        Me.Text = "Preview Colors"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _lvColors As System.Windows.Forms.ListView
    Friend WithEvents butOk As System.Windows.Forms.Button
    Friend WithEvents butClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdAndroid As System.Windows.Forms.RadioButton
    Friend WithEvents rdMetro As System.Windows.Forms.RadioButton
    Friend WithEvents radNewLook As System.Windows.Forms.RadioButton
End Class
End Namespace

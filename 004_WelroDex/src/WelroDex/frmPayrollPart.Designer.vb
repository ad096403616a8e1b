Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPayrollPart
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chk_1_0 = New System.Windows.Forms.CheckBox()
        Me.chk_1_1 = New System.Windows.Forms.CheckBox()
        Me.chk_1_2 = New System.Windows.Forms.CheckBox()
        Me.chk_1_3 = New System.Windows.Forms.CheckBox()
        Me.chk_1_4 = New System.Windows.Forms.CheckBox()
        Me.chk_1_5 = New System.Windows.Forms.CheckBox()
        Me.chk_1_6 = New System.Windows.Forms.CheckBox()
        Me.chk_2_0 = New System.Windows.Forms.CheckBox()
        Me.chk_2_1 = New System.Windows.Forms.CheckBox()
        Me.chk_2_2 = New System.Windows.Forms.CheckBox()
        Me.chk_2_3 = New System.Windows.Forms.CheckBox()
        Me.chk_2_4 = New System.Windows.Forms.CheckBox()
        Me.chk_2_5 = New System.Windows.Forms.CheckBox()
        Me.chk_2_6 = New System.Windows.Forms.CheckBox()
        Me.lblResubmit = New System.Windows.Forms.Label()
        Me.btnTickAll = New System.Windows.Forms.Button()
        Me.btnUntickAll = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(201, 250)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(282, 250)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chk_1_0
        '
        Me.chk_1_0.AutoSize = True
        Me.chk_1_0.Location = New System.Drawing.Point(28, 51)
        Me.chk_1_0.Name = "chk_1_0"
        Me.chk_1_0.Size = New System.Drawing.Size(102, 17)
        Me.chk_1_0.TabIndex = 8
        Me.chk_1_0.Text = ""
        Me.chk_1_0.UseVisualStyleBackColor = True
        '
        'chk_1_1
        '
        Me.chk_1_1.AutoSize = True
        Me.chk_1_1.Location = New System.Drawing.Point(28, 74)
        Me.chk_1_1.Name = "chk_1_1"
        Me.chk_1_1.Size = New System.Drawing.Size(102, 17)
        Me.chk_1_1.TabIndex = 9
        Me.chk_1_1.Text = ""
        Me.chk_1_1.UseVisualStyleBackColor = True
        '
        'chk_1_2
        '
        Me.chk_1_2.AutoSize = True
        Me.chk_1_2.Location = New System.Drawing.Point(28, 97)
        Me.chk_1_2.Name = "chk_1_2"
        Me.chk_1_2.Size = New System.Drawing.Size(102, 17)
        Me.chk_1_2.TabIndex = 10
        Me.chk_1_2.Text = ""
        Me.chk_1_2.UseVisualStyleBackColor = True
        '
        'chk_1_3
        '
        Me.chk_1_3.AutoSize = True
        Me.chk_1_3.Location = New System.Drawing.Point(28, 120)
        Me.chk_1_3.Name = "chk_1_3"
        Me.chk_1_3.Size = New System.Drawing.Size(102, 17)
        Me.chk_1_3.TabIndex = 11
        Me.chk_1_3.Text = ""
        Me.chk_1_3.UseVisualStyleBackColor = True
        '
        'chk_1_4
        '
        Me.chk_1_4.AutoSize = True
        Me.chk_1_4.Location = New System.Drawing.Point(28, 143)
        Me.chk_1_4.Name = "chk_1_4"
        Me.chk_1_4.Size = New System.Drawing.Size(102, 17)
        Me.chk_1_4.TabIndex = 12
        Me.chk_1_4.Text = ""
        Me.chk_1_4.UseVisualStyleBackColor = True
        '
        'chk_1_5
        '
        Me.chk_1_5.AutoSize = True
        Me.chk_1_5.Location = New System.Drawing.Point(28, 166)
        Me.chk_1_5.Name = "chk_1_5"
        Me.chk_1_5.Size = New System.Drawing.Size(102, 17)
        Me.chk_1_5.TabIndex = 13
        Me.chk_1_5.Text = ""
        Me.chk_1_5.UseVisualStyleBackColor = True
        '
        'chk_1_6
        '
        Me.chk_1_6.AutoSize = True
        Me.chk_1_6.Location = New System.Drawing.Point(28, 189)
        Me.chk_1_6.Name = "chk_1_6"
        Me.chk_1_6.Size = New System.Drawing.Size(102, 17)
        Me.chk_1_6.TabIndex = 14
        Me.chk_1_6.Text = ""
        Me.chk_1_6.UseVisualStyleBackColor = True
        '
        'chk_2_0
        '
        Me.chk_2_0.AutoSize = True
        Me.chk_2_0.Location = New System.Drawing.Point(212, 51)
        Me.chk_2_0.Name = "chk_2_0"
        Me.chk_2_0.Size = New System.Drawing.Size(102, 17)
        Me.chk_2_0.TabIndex = 15
        Me.chk_2_0.Text = ""
        Me.chk_2_0.UseVisualStyleBackColor = True
        Me.chk_2_0.Visible = False
        '
        'chk_2_1
        '
        Me.chk_2_1.AutoSize = True
        Me.chk_2_1.Location = New System.Drawing.Point(212, 74)
        Me.chk_2_1.Name = "chk_2_1"
        Me.chk_2_1.Size = New System.Drawing.Size(102, 17)
        Me.chk_2_1.TabIndex = 16
        Me.chk_2_1.Text = ""
        Me.chk_2_1.UseVisualStyleBackColor = True
        Me.chk_2_1.Visible = False
        '
        'chk_2_2
        '
        Me.chk_2_2.AutoSize = True
        Me.chk_2_2.Location = New System.Drawing.Point(212, 97)
        Me.chk_2_2.Name = "chk_2_2"
        Me.chk_2_2.Size = New System.Drawing.Size(102, 17)
        Me.chk_2_2.TabIndex = 17
        Me.chk_2_2.Text = ""
        Me.chk_2_2.UseVisualStyleBackColor = True
        Me.chk_2_2.Visible = False
        '
        'chk_2_3
        '
        Me.chk_2_3.AutoSize = True
        Me.chk_2_3.Location = New System.Drawing.Point(212, 120)
        Me.chk_2_3.Name = "chk_2_3"
        Me.chk_2_3.Size = New System.Drawing.Size(102, 17)
        Me.chk_2_3.TabIndex = 18
        Me.chk_2_3.Text = ""
        Me.chk_2_3.UseVisualStyleBackColor = True
        Me.chk_2_3.Visible = False
        '
        'chk_2_4
        '
        Me.chk_2_4.AutoSize = True
        Me.chk_2_4.Location = New System.Drawing.Point(212, 143)
        Me.chk_2_4.Name = "chk_2_4"
        Me.chk_2_4.Size = New System.Drawing.Size(102, 17)
        Me.chk_2_4.TabIndex = 19
        Me.chk_2_4.Text = ""
        Me.chk_2_4.UseVisualStyleBackColor = True
        Me.chk_2_4.Visible = False
        '
        'chk_2_5
        '
        Me.chk_2_5.AutoSize = True
        Me.chk_2_5.Location = New System.Drawing.Point(212, 166)
        Me.chk_2_5.Name = "chk_2_5"
        Me.chk_2_5.Size = New System.Drawing.Size(102, 17)
        Me.chk_2_5.TabIndex = 20
        Me.chk_2_5.Text = ""
        Me.chk_2_5.UseVisualStyleBackColor = True
        Me.chk_2_5.Visible = False
        '
        'chk_2_6
        '
        Me.chk_2_6.AutoSize = True
        Me.chk_2_6.Location = New System.Drawing.Point(212, 189)
        Me.chk_2_6.Name = "chk_2_6"
        Me.chk_2_6.Size = New System.Drawing.Size(102, 17)
        Me.chk_2_6.TabIndex = 21
        Me.chk_2_6.Text = ""
        Me.chk_2_6.UseVisualStyleBackColor = True
        Me.chk_2_6.Visible = False
        '
        'lblResubmit
        '
        Me.lblResubmit.BackColor = System.Drawing.Color.White
        Me.lblResubmit.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblResubmit.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResubmit.Location = New System.Drawing.Point(0, 0)
        Me.lblResubmit.Name = "lblResubmit"
        Me.lblResubmit.Size = New System.Drawing.Size(369, 37)
        Me.lblResubmit.TabIndex = 22
        Me.lblResubmit.Text = "Select the days to process"
        '
        'btnTickAll
        '
        Me.btnTickAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTickAll.Location = New System.Drawing.Point(12, 221)
        Me.btnTickAll.Name = "btnTickAll"
        Me.btnTickAll.Size = New System.Drawing.Size(75, 23)
        Me.btnTickAll.TabIndex = 23
        Me.btnTickAll.Text = "Tick All"
        Me.btnTickAll.UseVisualStyleBackColor = True
        '
        'btnUntickAll
        '
        Me.btnUntickAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUntickAll.Location = New System.Drawing.Point(12, 250)
        Me.btnUntickAll.Name = "btnUntickAll"
        Me.btnUntickAll.Size = New System.Drawing.Size(75, 23)
        Me.btnUntickAll.TabIndex = 24
        Me.btnUntickAll.Text = "Untick All"
        Me.btnUntickAll.UseVisualStyleBackColor = True
        '
        'frmPayrollPart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(369, 285)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnUntickAll)
        Me.Controls.Add(Me.btnTickAll)
        Me.Controls.Add(Me.lblResubmit)
        Me.Controls.Add(Me.chk_2_6)
        Me.Controls.Add(Me.chk_2_5)
        Me.Controls.Add(Me.chk_2_4)
        Me.Controls.Add(Me.chk_2_3)
        Me.Controls.Add(Me.chk_2_2)
        Me.Controls.Add(Me.chk_2_1)
        Me.Controls.Add(Me.chk_2_0)
        Me.Controls.Add(Me.chk_1_6)
        Me.Controls.Add(Me.chk_1_5)
        Me.Controls.Add(Me.chk_1_4)
        Me.Controls.Add(Me.chk_1_3)
        Me.Controls.Add(Me.chk_1_2)
        Me.Controls.Add(Me.chk_1_1)
        Me.Controls.Add(Me.chk_1_0)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPayrollPart"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Days"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents chk_1_0 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_1_1 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_1_2 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_1_3 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_1_4 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_1_5 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_1_6 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_2_0 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_2_1 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_2_2 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_2_3 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_2_4 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_2_5 As System.Windows.Forms.CheckBox
    Protected WithEvents chk_2_6 As System.Windows.Forms.CheckBox
    Protected WithEvents lblResubmit As System.Windows.Forms.Label
    Protected WithEvents btnTickAll As System.Windows.Forms.Button
    Protected WithEvents btnUntickAll As System.Windows.Forms.Button
End Class
End Namespace

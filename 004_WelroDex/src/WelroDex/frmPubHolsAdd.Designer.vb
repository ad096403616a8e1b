Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPubHolsAdd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpPubHol = New System.Windows.Forms.DateTimePicker()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.dtpTimeFrom = New System.Windows.Forms.DateTimePicker()
        Me.chkPartDay = New WelroDex.uctGroupCheck()
        Me.radAfter = New System.Windows.Forms.RadioButton()
        Me.radBefore = New System.Windows.Forms.RadioButton()
        Me.radBetween = New System.Windows.Forms.RadioButton()
        Me.dtpTimeTo = New System.Windows.Forms.DateTimePicker()
        Me.lblAnd = New System.Windows.Forms.Label()
        Me.chkPartDay.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Holiday"
        '
        'dtpPubHol
        '
        Me.dtpPubHol.Location = New System.Drawing.Point(62, 22)
        Me.dtpPubHol.Name = "dtpPubHol"
        Me.dtpPubHol.Size = New System.Drawing.Size(200, 20)
        Me.dtpPubHol.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(251, 187)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(332, 187)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dtpTimeFrom
        '
        Me.dtpTimeFrom.CustomFormat = "HH:mm"
        Me.dtpTimeFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpTimeFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTimeFrom.Location = New System.Drawing.Point(148, 43)
        Me.dtpTimeFrom.Name = "dtpTimeFrom"
        Me.dtpTimeFrom.ShowUpDown = True
        Me.dtpTimeFrom.Size = New System.Drawing.Size(87, 20)
        Me.dtpTimeFrom.TabIndex = 4
        Me.dtpTimeFrom.Value = New Date(2015, 4, 14, 19, 0, 0, 0)
        '
        'chkPartDay
        '
        Me.chkPartDay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPartDay.Controls.Add(Me.lblAnd)
        Me.chkPartDay.Controls.Add(Me.dtpTimeTo)
        Me.chkPartDay.Controls.Add(Me.radBetween)
        Me.chkPartDay.Controls.Add(Me.radAfter)
        Me.chkPartDay.Controls.Add(Me.radBefore)
        Me.chkPartDay.Controls.Add(Me.dtpTimeFrom)
        Me.chkPartDay.HideContainer = False
        Me.chkPartDay.Location = New System.Drawing.Point(16, 62)
        Me.chkPartDay.Name = "chkPartDay"
        Me.chkPartDay.Size = New System.Drawing.Size(391, 119)
        Me.chkPartDay.TabIndex = 5
        Me.chkPartDay.Text = "Part Day"
        '
        'radAfter
        '
        Me.radAfter.AutoSize = True
        Me.radAfter.Checked = True
        Me.radAfter.Location = New System.Drawing.Point(29, 23)
        Me.radAfter.Name = "radAfter"
        Me.radAfter.Size = New System.Drawing.Size(69, 17)
        Me.radAfter.TabIndex = 9
        Me.radAfter.TabStop = True
        Me.radAfter.Text = ">="
        Me.radAfter.UseVisualStyleBackColor = True
        '
        'radBefore
        '
        Me.radBefore.AutoSize = True
        Me.radBefore.Location = New System.Drawing.Point(29, 46)
        Me.radBefore.Name = "radBefore"
        Me.radBefore.Size = New System.Drawing.Size(78, 17)
        Me.radBefore.TabIndex = 8
        Me.radBefore.Text = "Before"
        Me.radBefore.UseVisualStyleBackColor = True
        '
        'radBetween
        '
        Me.radBetween.AutoSize = True
        Me.radBetween.Location = New System.Drawing.Point(29, 69)
        Me.radBetween.Name = "radBetween"
        Me.radBetween.Size = New System.Drawing.Size(94, 17)
        Me.radBetween.TabIndex = 10
        Me.radBetween.Text = "Between"
        Me.radBetween.UseVisualStyleBackColor = True
        '
        'dtpTimeTo
        '
        Me.dtpTimeTo.CustomFormat = "HH:mm"
        Me.dtpTimeTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpTimeTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTimeTo.Location = New System.Drawing.Point(287, 42)
        Me.dtpTimeTo.Name = "dtpTimeTo"
        Me.dtpTimeTo.ShowUpDown = True
        Me.dtpTimeTo.Size = New System.Drawing.Size(87, 20)
        Me.dtpTimeTo.TabIndex = 11
        Me.dtpTimeTo.Value = New Date(2015, 4, 14, 19, 0, 0, 0)
        Me.dtpTimeTo.Visible = False
        '
        'lblAnd
        '
        Me.lblAnd.AutoSize = True
        Me.lblAnd.Location = New System.Drawing.Point(249, 48)
        Me.lblAnd.Name = "lblAnd"
        Me.lblAnd.Size = New System.Drawing.Size(25, 13)
        Me.lblAnd.TabIndex = 12
        Me.lblAnd.Text = "And"
        Me.lblAnd.Visible = False
        '
        'frmPubHolsAdd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(419, 222)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkPartDay)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.dtpPubHol)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPubHolsAdd"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Public holidays"
        Me.chkPartDay.ResumeLayout(False)
        Me.chkPartDay.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents dtpPubHol As System.Windows.Forms.DateTimePicker
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents dtpTimeFrom As System.Windows.Forms.DateTimePicker
    Public WithEvents chkPartDay As WelroDex.uctGroupCheck
    Public WithEvents radAfter As System.Windows.Forms.RadioButton
    Public WithEvents radBefore As System.Windows.Forms.RadioButton
    Public WithEvents dtpTimeTo As System.Windows.Forms.DateTimePicker
    Public WithEvents radBetween As System.Windows.Forms.RadioButton
    Friend WithEvents lblAnd As System.Windows.Forms.Label
End Class
End Namespace

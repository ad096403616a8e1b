Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompareClockTimesReport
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
        Me.optAll = New System.Windows.Forms.CheckBox
        Me.optBetween = New System.Windows.Forms.CheckBox
        Me.chkShowPaid = New System.Windows.Forms.CheckBox
        Me.cboStaff = New System.Windows.Forms.ComboBox
        Me.cboStff = New System.Windows.Forms.Label
        Me.dtpFrom = New System.Windows.Forms.DateTimePicker
        Me.dtpTo = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkAdjustStart = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'optAll
        '
        Me.optAll.AutoSize = True
        Me.optAll.Location = New System.Drawing.Point(12, 12)
        Me.optAll.Name = "optAll"
        Me.optAll.Size = New System.Drawing.Size(52, 17)
        Me.optAll.TabIndex = 0
        Me.optAll.Text = "optAll"
        Me.optAll.UseVisualStyleBackColor = True
        '
        'optBetween
        '
        Me.optBetween.AutoSize = True
        Me.optBetween.Location = New System.Drawing.Point(12, 35)
        Me.optBetween.Name = "optBetween"
        Me.optBetween.Size = New System.Drawing.Size(83, 17)
        Me.optBetween.TabIndex = 1
        Me.optBetween.Text = "optBetween"
        Me.optBetween.UseVisualStyleBackColor = True
        '
        'chkShowPaid
        '
        Me.chkShowPaid.AutoSize = True
        Me.chkShowPaid.Location = New System.Drawing.Point(173, 35)
        Me.chkShowPaid.Name = "chkShowPaid"
        Me.chkShowPaid.Size = New System.Drawing.Size(93, 17)
        Me.chkShowPaid.TabIndex = 2
        Me.chkShowPaid.Text = "Show Paid OT"
        Me.chkShowPaid.UseVisualStyleBackColor = True
        '
        'cboStaff
        '
        Me.cboStaff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStaff.FormattingEnabled = True
        Me.cboStaff.Location = New System.Drawing.Point(92, 75)
        Me.cboStaff.Name = "cboStaff"
        Me.cboStaff.Size = New System.Drawing.Size(212, 21)
        Me.cboStaff.TabIndex = 3
        '
        'cboStff
        '
        Me.cboStff.AutoSize = True
        Me.cboStff.Location = New System.Drawing.Point(19, 78)
        Me.cboStff.Name = "cboStff"
        Me.cboStff.Size = New System.Drawing.Size(56, 13)
        Me.cboStff.TabIndex = 4
        Me.cboStff.Text = "Staff Filter"
        '
        'dtpFrom
        '
        Me.dtpFrom.Location = New System.Drawing.Point(92, 111)
        Me.dtpFrom.Name = "dtpFrom"
        Me.dtpFrom.Size = New System.Drawing.Size(212, 20)
        Me.dtpFrom.TabIndex = 5
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(92, 147)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(212, 20)
        Me.dtpTo.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(45, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "From"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(55, 153)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "To"
        '
        'chkAdjustStart
        '
        Me.chkAdjustStart.AutoSize = True
        Me.chkAdjustStart.Location = New System.Drawing.Point(173, 12)
        Me.chkAdjustStart.Name = "chkAdjustStart"
        Me.chkAdjustStart.Size = New System.Drawing.Size(95, 17)
        Me.chkAdjustStart.TabIndex = 9
        Me.chkAdjustStart.Text = "chkAdjustStart"
        Me.chkAdjustStart.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(238, 187)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmCompareClockTimesReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(322, 224)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkAdjustStart)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpTo)
        Me.Controls.Add(Me.dtpFrom)
        Me.Controls.Add(Me.cboStff)
        Me.Controls.Add(Me.cboStaff)
        Me.Controls.Add(Me.chkShowPaid)
        Me.Controls.Add(Me.optBetween)
        Me.Controls.Add(Me.optAll)
        Me.Name = "frmCompareClockTimesReport"
        Me.Text = "frmCompareClockTimesReport"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optAll As System.Windows.Forms.CheckBox
    Friend WithEvents optBetween As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowPaid As System.Windows.Forms.CheckBox
    Friend WithEvents cboStaff As System.Windows.Forms.ComboBox
    Friend WithEvents cboStff As System.Windows.Forms.Label
    Friend WithEvents dtpFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkAdjustStart As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
End Namespace

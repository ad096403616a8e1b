Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGDateRangeCollector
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
        Me.btnDateCancel = New System.Windows.Forms.Button()
        Me.btnDateOk = New System.Windows.Forms.Button()
        Me.dtpStart = New System.Windows.Forms.DateTimePicker()
        Me.lblstartdate = New System.Windows.Forms.Label()
        Me.lblenddate = New System.Windows.Forms.Label()
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDateCancel
        '
        Me.btnDateCancel.Location = New System.Drawing.Point(144, 14)
        Me.btnDateCancel.Name = "btnDateCancel"
        Me.btnDateCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnDateCancel.TabIndex = 5
        Me.btnDateCancel.Text = "Close"
        Me.btnDateCancel.UseVisualStyleBackColor = True
        '
        'btnDateOk
        '
        Me.btnDateOk.Location = New System.Drawing.Point(63, 14)
        Me.btnDateOk.Name = "btnDateOk"
        Me.btnDateOk.Size = New System.Drawing.Size(75, 23)
        Me.btnDateOk.TabIndex = 4
        Me.btnDateOk.Text = "Ok"
        Me.btnDateOk.UseVisualStyleBackColor = True
        '
        'dtpStart
        '
        Me.dtpStart.Location = New System.Drawing.Point(16, 30)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(200, 20)
        Me.dtpStart.TabIndex = 2
        '
        'lblstartdate
        '
        Me.lblstartdate.AutoSize = True
        Me.lblstartdate.Location = New System.Drawing.Point(13, 13)
        Me.lblstartdate.Name = "lblstartdate"
        Me.lblstartdate.Size = New System.Drawing.Size(83, 13)
        Me.lblstartdate.TabIndex = 0
        Me.lblstartdate.Text = "Start Date"
        '
        'lblenddate
        '
        Me.lblenddate.AutoSize = True
        Me.lblenddate.Location = New System.Drawing.Point(16, 72)
        Me.lblenddate.Name = "lblenddate"
        Me.lblenddate.Size = New System.Drawing.Size(80, 13)
        Me.lblenddate.TabIndex = 1
        Me.lblenddate.Text = "Enter End Date"
        '
        'dtpEnd
        '
        Me.dtpEnd.Location = New System.Drawing.Point(19, 88)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(200, 20)
        Me.dtpEnd.TabIndex = 3
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnDateCancel)
        Me.pnlButtons.Controls.Add(Me.btnDateOk)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 130)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(250, 49)
        Me.pnlButtons.TabIndex = 6
        '
        'frmRGDateRangeCollector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(250, 179)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.dtpEnd)
        Me.Controls.Add(Me.dtpStart)
        Me.Controls.Add(Me.lblenddate)
        Me.Controls.Add(Me.lblstartdate)
        Me.Name = "frmRGDateRangeCollector"
        Me.Text = "frmRGDateRangeCollector"
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblstartdate As System.Windows.Forms.Label
    Friend WithEvents lblenddate As System.Windows.Forms.Label
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnDateOk As System.Windows.Forms.Button
    Friend WithEvents btnDateCancel As System.Windows.Forms.Button
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
End Class
End Namespace

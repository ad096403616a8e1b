Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportVcal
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtFrom = New System.Windows.Forms.DateTimePicker()
        Me.dtTo = New System.Windows.Forms.DateTimePicker()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlothersites = New System.Windows.Forms.Panel()
        Me.chksites = New System.Windows.Forms.CheckedListBox()
        Me.chkCombine = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        Me.pnlothersites.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Date range from:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Date range to:"
        '
        'dtFrom
        '
        Me.dtFrom.CustomFormat = ""
        Me.dtFrom.Location = New System.Drawing.Point(15, 26)
        Me.dtFrom.Name = "dtFrom"
        Me.dtFrom.Size = New System.Drawing.Size(200, 20)
        Me.dtFrom.TabIndex = 2
        '
        'dtTo
        '
        Me.dtTo.CustomFormat = ""
        Me.dtTo.Location = New System.Drawing.Point(15, 77)
        Me.dtTo.Name = "dtTo"
        Me.dtTo.Size = New System.Drawing.Size(200, 20)
        Me.dtTo.TabIndex = 3
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(218, 247)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(119, 247)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 5
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.dtFrom)
        Me.Panel1.Controls.Add(Me.dtTo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(312, 119)
        Me.Panel1.TabIndex = 6
        '
        'pnlothersites
        '
        Me.pnlothersites.Controls.Add(Me.chksites)
        Me.pnlothersites.Controls.Add(Me.chkCombine)
        Me.pnlothersites.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlothersites.Location = New System.Drawing.Point(0, 119)
        Me.pnlothersites.Name = "pnlothersites"
        Me.pnlothersites.Size = New System.Drawing.Size(312, 100)
        Me.pnlothersites.TabIndex = 7
        '
        'chksites
        '
        Me.chksites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chksites.FormattingEnabled = True
        Me.chksites.Location = New System.Drawing.Point(0, 17)
        Me.chksites.MultiColumn = True
        Me.chksites.Name = "chksites"
        Me.chksites.Size = New System.Drawing.Size(312, 83)
        Me.chksites.TabIndex = 0
        Me.chksites.Visible = False
        '
        'chkCombine
        '
        Me.chkCombine.AutoSize = True
        Me.chkCombine.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkCombine.Location = New System.Drawing.Point(0, 0)
        Me.chkCombine.Name = "chkCombine"
        Me.chkCombine.Size = New System.Drawing.Size(312, 17)
        Me.chkCombine.TabIndex = 1
        Me.chkCombine.Text = "Combine all selected sites into one calendar"
        Me.chkCombine.UseVisualStyleBackColor = True
        Me.chkCombine.Visible = False
        '
        'frmExportVcal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(312, 280)
        Me.Controls.Add(Me.pnlothersites)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmExportVcal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export Calendar"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlothersites.ResumeLayout(False)
        Me.pnlothersites.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlothersites As System.Windows.Forms.Panel
    Friend WithEvents chksites As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkCombine As System.Windows.Forms.CheckBox
End Class
End Namespace

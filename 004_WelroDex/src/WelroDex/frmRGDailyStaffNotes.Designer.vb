Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGDailyStaffNotes
    Inherits WelroDex.frmRGBaseReport

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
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
        Me.tpSelection = New C1.Win.C1Command.C1DockingTabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rdSurnameFirstName = New System.Windows.Forms.RadioButton()
        Me.rdFirstSurname = New System.Windows.Forms.RadioButton()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpSelection.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpSelection)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.SelectedIndex = 1
        Me.C1TabControl.Size = New System.Drawing.Size(870, 291)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpSelection, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(870, 267)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(870, 50)
        '
        'tpSelection
        '
        Me.tpSelection.Controls.Add(Me.GroupBox2)
        Me.tpSelection.Location = New System.Drawing.Point(0, 24)
        Me.tpSelection.Name = "tpSelection"
        Me.tpSelection.Size = New System.Drawing.Size(870, 267)
        Me.tpSelection.TabIndex = 2
        Me.tpSelection.Text = "Staff Notes"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdSurnameFirstName)
        Me.GroupBox2.Controls.Add(Me.rdFirstSurname)
        Me.GroupBox2.Location = New System.Drawing.Point(37, 20)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 78)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Name Format"
        '
        'rdSurnameFirstName
        '
        Me.rdSurnameFirstName.AutoSize = True
        Me.rdSurnameFirstName.Location = New System.Drawing.Point(6, 45)
        Me.rdSurnameFirstName.Name = "rdSurnameFirstName"
        Me.rdSurnameFirstName.Size = New System.Drawing.Size(118, 17)
        Me.rdSurnameFirstName.TabIndex = 1
        Me.rdSurnameFirstName.Text = "Surname First Name"
        Me.rdSurnameFirstName.UseVisualStyleBackColor = True
        '
        'rdFirstSurname
        '
        Me.rdFirstSurname.AutoSize = True
        Me.rdFirstSurname.Checked = True
        Me.rdFirstSurname.Location = New System.Drawing.Point(7, 20)
        Me.rdFirstSurname.Name = "rdFirstSurname"
        Me.rdFirstSurname.Size = New System.Drawing.Size(115, 17)
        Me.rdFirstSurname.TabIndex = 0
        Me.rdFirstSurname.TabStop = True
        Me.rdFirstSurname.Text = "First Name Surname"
        Me.rdFirstSurname.UseVisualStyleBackColor = True
        '
        'frmRGDailyStaffNotes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(870, 493)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmRGDailyStaffNotes"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpSelection.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tpSelection As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
End Class
End Namespace

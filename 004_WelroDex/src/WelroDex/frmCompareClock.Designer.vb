Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompareClock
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
        Me.lblInstruct = New System.Windows.Forms.Label
        Me.pnlStep0 = New System.Windows.Forms.Panel
        Me.chkNoClock = New System.Windows.Forms.CheckBox
        Me.updTolerance = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlNavigate = New System.Windows.Forms.Panel
        Me.pbrMain = New System.Windows.Forms.ProgressBar
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lvwWeeks = New System.Windows.Forms.ListView
        Me.pnlStep0.SuspendLayout()
        CType(Me.updTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlNavigate.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInstruct
        '
        Me.lblInstruct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInstruct.BackColor = System.Drawing.Color.White
        Me.lblInstruct.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.Location = New System.Drawing.Point(0, 0)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.Size = New System.Drawing.Size(434, 51)
        Me.lblInstruct.TabIndex = 26
        Me.lblInstruct.Text = ""
        '
        'pnlStep0
        '
        Me.pnlStep0.Controls.Add(Me.chkNoClock)
        Me.pnlStep0.Controls.Add(Me.updTolerance)
        Me.pnlStep0.Controls.Add(Me.Label2)
        Me.pnlStep0.Controls.Add(Me.Label1)
        Me.pnlStep0.Controls.Add(Me.pnlNavigate)
        Me.pnlStep0.Controls.Add(Me.lvwWeeks)
        Me.pnlStep0.Controls.Add(Me.lblInstruct)
        Me.pnlStep0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep0.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep0.Name = "pnlStep0"
        Me.pnlStep0.Size = New System.Drawing.Size(433, 413)
        Me.pnlStep0.TabIndex = 25
        '
        'chkNoClock
        '
        Me.chkNoClock.AutoSize = True
        Me.chkNoClock.Location = New System.Drawing.Point(88, 301)
        Me.chkNoClock.Name = "chkNoClock"
        Me.chkNoClock.Size = New System.Drawing.Size(234, 17)
        Me.chkNoClock.TabIndex = 33
        Me.chkNoClock.Text = "Show times even if no clock times are available"
        Me.chkNoClock.UseVisualStyleBackColor = True
        '
        'updTolerance
        '
        Me.updTolerance.Location = New System.Drawing.Point(194, 321)
        Me.updTolerance.Name = "updTolerance"
        Me.updTolerance.Size = New System.Drawing.Size(56, 20)
        Me.updTolerance.TabIndex = 32
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(256, 323)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "minutes."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(85, 323)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Show clock entries if they are more or less than"
        '
        'pnlNavigate
        '
        Me.pnlNavigate.Controls.Add(Me.pbrMain)
        Me.pnlNavigate.Controls.Add(Me.btnPrint)
        Me.pnlNavigate.Controls.Add(Me.btnCancel)
        Me.pnlNavigate.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNavigate.Location = New System.Drawing.Point(0, 359)
        Me.pnlNavigate.Name = "pnlNavigate"
        Me.pnlNavigate.Size = New System.Drawing.Size(433, 54)
        Me.pnlNavigate.TabIndex = 29
        '
        'pbrMain
        '
        Me.pbrMain.Location = New System.Drawing.Point(10, 14)
        Me.pbrMain.Name = "pbrMain"
        Me.pbrMain.Size = New System.Drawing.Size(187, 23)
        Me.pbrMain.TabIndex = 17
        Me.pbrMain.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(231, 14)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(107, 23)
        Me.btnPrint.TabIndex = 16
        Me.btnPrint.Text = "Continue"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(344, 14)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lvwWeeks
        '
        Me.lvwWeeks.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwWeeks.HideSelection = False
        Me.lvwWeeks.Location = New System.Drawing.Point(74, 83)
        Me.lvwWeeks.MultiSelect = False
        Me.lvwWeeks.Name = "lvwWeeks"
        Me.lvwWeeks.Size = New System.Drawing.Size(276, 212)
        Me.lvwWeeks.TabIndex = 28
        Me.lvwWeeks.UseCompatibleStateImageBehavior = False
        Me.lvwWeeks.View = System.Windows.Forms.View.List
        '
        'frmCompareClock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(433, 413)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlStep0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCompareClock"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Print Timesheets Missing Clock Times"
        Me.pnlStep0.ResumeLayout(False)
        Me.pnlStep0.PerformLayout()
        CType(Me.updTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlNavigate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblInstruct As System.Windows.Forms.Label
    Friend WithEvents pnlStep0 As System.Windows.Forms.Panel
    Friend WithEvents pnlNavigate As System.Windows.Forms.Panel
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lvwWeeks As System.Windows.Forms.ListView
    Friend WithEvents updTolerance As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkNoClock As System.Windows.Forms.CheckBox
    Friend WithEvents pbrMain As System.Windows.Forms.ProgressBar
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uct_SimpleSalonRosterTypeToRoleMapping
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.cboAction = New NewCombo()
        Me.NewLabel4 = New NewLabel()
        Me.lblRosterTypeName = New NewLabel()
        Me.chkCreateIfmissing = New NewCheckBox()
        Me.SuspendLayout()
        '
        'cboAction
        '
        Me.cboAction.CheckBoxes = False
        Me.cboAction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAction.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboAction.Font = New System.Drawing.Font("Trebuchet MS", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboAction.ForceAtLeastOneCheck = False
        Me.cboAction.ForceRounded = False
        Me.cboAction.FormattingEnabled = True
        Me.cboAction.Highlight = False
        Me.cboAction.InvertBorder = False
        Me.cboAction.Location = New System.Drawing.Point(18, 63)
        Me.cboAction.Name = "cboAction"
        Me.cboAction.PopupThreshold = 0
        Me.cboAction.Size = New System.Drawing.Size(236, 30)
        Me.cboAction.Style = NewCombo.NewComboStyle.NORMAL
        Me.cboAction.TabIndex = 12
        Me.cboAction.TextDisplayPrefix = ""
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font("Trebuchet MS", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(15, 41)
        Me.NewLabel4.Name = "NewLabel4"
        Me.NewLabel4.Size = New System.Drawing.Size(239, 18)
        Me.NewLabel4.TabIndex = 11
        Me.NewLabel4.Text = "NewLabel4"
        '
        'lblRosterTypeName
        '
        Me.lblRosterTypeName.AutoSize = True
        Me.lblRosterTypeName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblRosterTypeName.Font = New System.Drawing.Font("Trebuchet MS", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblRosterTypeName.Location = New System.Drawing.Point(0, 0)
        Me.lblRosterTypeName.Name = "lblRosterTypeName"
        Me.lblRosterTypeName.Size = New System.Drawing.Size(0, 22)
        Me.lblRosterTypeName.TabIndex = 2
        '
        'chkCreateIfmissing
        '
        Me.chkCreateIfmissing.AutoSize = True
        Me.chkCreateIfmissing.BackColor = System.Drawing.Color.Transparent
        Me.chkCreateIfmissing.Font = New System.Drawing.Font("Trebuchet MS", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkCreateIfmissing.ForeColor = System.Drawing.Color.Transparent
        Me.chkCreateIfmissing.Highlight = False
        Me.chkCreateIfmissing.Location = New System.Drawing.Point(8, 100)
        Me.chkCreateIfmissing.Name = "chkCreateIfmissing"
        Me.chkCreateIfmissing.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.chkCreateIfmissing.Size = New System.Drawing.Size(263, 33)
        Me.chkCreateIfmissing.TabIndex = 13
        Me.chkCreateIfmissing.Text = "Create as Allowance"
        Me.chkCreateIfmissing.UseVisualStyleBackColor = False
        '
        'uct_SimpleSalonRosterTypeToRoleMapping
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.chkCreateIfmissing)
        Me.Controls.Add(Me.cboAction)
        Me.Controls.Add(Me.NewLabel4)
        Me.Controls.Add(Me.lblRosterTypeName)
        Me.Name = "uct_SimpleSalonRosterTypeToRoleMapping"
        Me.Size = New System.Drawing.Size(282, 140)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblRosterTypeName As NewLabel
    Friend WithEvents NewLabel4 As NewLabel
    Friend WithEvents cboAction As NewCombo
    Friend WithEvents chkCreateIfmissing As NewCheckBox

End Class
End Namespace

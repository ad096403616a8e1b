Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewGroupCheck
    Inherits uctGroupCheck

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
        Me.pnlNewLook = New System.Windows.Forms.Panel()
        Me.ncbMain = New NewCheckBox()
        Me.pnlNewLook.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpMain
        '
        Me.grpMain.Margin = New System.Windows.Forms.Padding(4)
        Me.grpMain.Padding = New System.Windows.Forms.Padding(4)
        Me.grpMain.Size = New System.Drawing.Size(486, 232)
        Me.grpMain.Visible = False
        '
        'chkMain
        '
        Me.chkMain.Location = New System.Drawing.Point(15, 0)
        Me.chkMain.Margin = New System.Windows.Forms.Padding(4)
        Me.chkMain.Size = New System.Drawing.Size(132, 20)
        Me.chkMain.Visible = False
        '
        'pnlNewLook
        '
        Me.pnlNewLook.Controls.Add(Me.ncbMain)
        Me.pnlNewLook.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNewLook.Location = New System.Drawing.Point(0, 0)
        Me.pnlNewLook.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlNewLook.Name = "pnlNewLook"
        Me.pnlNewLook.Size = New System.Drawing.Size(486, 233)
        Me.pnlNewLook.TabIndex = 7
        '
        'ncbMain
        '
        Me.ncbMain.AutoSize = True
        Me.ncbMain.BackColor = System.Drawing.Color.Transparent
        Me.ncbMain.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncbMain.ForeColor = System.Drawing.Color.Transparent
        Me.ncbMain.Highlight = False
        Me.ncbMain.Location = New System.Drawing.Point(0, 0)
        Me.ncbMain.Margin = New System.Windows.Forms.Padding(4)
        Me.ncbMain.Name = "ncbMain"
        Me.ncbMain.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.ncbMain.Size = New System.Drawing.Size(152, 33)
        Me.ncbMain.TabIndex = 0
        Me.ncbMain.Text = "Checkbox Main"
        Me.ncbMain.UseVisualStyleBackColor = False
        '
        'NewGroupCheck
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.pnlNewLook)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "NewGroupCheck"
        Me.Size = New System.Drawing.Size(486, 233)
        Me.Controls.SetChildIndex(Me.grpMain, 0)
        Me.Controls.SetChildIndex(Me.chkMain, 0)
        Me.Controls.SetChildIndex(Me.pnlNewLook, 0)
        Me.pnlNewLook.ResumeLayout(False)
        Me.pnlNewLook.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ncbMain As NewCheckBox
    Friend WithEvents pnlNewLook As System.Windows.Forms.Panel
End Class
End Namespace

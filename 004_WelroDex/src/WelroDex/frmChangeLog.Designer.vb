Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeLog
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
        btnClose = New Button
        tlsMain = New uctTreeList
        _narrowColumn = New uctTreeList.ListViewColumn
        _wideColumn = New uctTreeList.ListViewColumn
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(517, 400)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'tlsMain
        '
        Me.tlsMain.Columns.Add(Me._narrowColumn)
        Me.tlsMain.Columns.Add(Me._wideColumn)
        Me.tlsMain.GridLines = True
        Me.tlsMain.Location = New System.Drawing.Point(12, 12)
        Me.tlsMain.Name = "tlsMain"
        Me.tlsMain.Size = New System.Drawing.Size(572, 382)
        Me.tlsMain.TabIndex = 3
        '
        '_wideColumn
        '
        Me._wideColumn.Text = "Item"
        Me._wideColumn.Width = 1000
        '
        '_narrowColumn
        '
        Me._narrowColumn.Text = "Version"
        Me._narrowColumn.Width = 70
        '
        'frmChangeLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(605, 435)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlsMain)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangeLog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Change Log"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tlsMain As uctTreeList
    Friend _narrowColumn As uctTreeList.ListViewColumn
    Friend _wideColumn As uctTreeList.ListViewColumn
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDebugAPI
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
        Me.lvwMain = New System.Windows.Forms.ListView()
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.btnShowResp = New System.Windows.Forms.Button()
        Me.btnCopyResp = New System.Windows.Forms.Button()
        Me.btnCopyContent = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lvwMain
        '
        Me.lvwMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwMain.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvwMain.FullRowSelect = True
        Me.lvwMain.HideSelection = False
        Me.lvwMain.Location = New System.Drawing.Point(3, 3)
        Me.lvwMain.Name = "lvwMain"
        Me.lvwMain.Size = New System.Drawing.Size(652, 404)
        Me.lvwMain.TabIndex = 0
        Me.lvwMain.UseCompatibleStateImageBehavior = False
        Me.lvwMain.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = ""
        Me.ColumnHeader8.Width = 50
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = ""
        Me.ColumnHeader3.Width = 250
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = ""
        Me.ColumnHeader4.Width = 320
        '
        'btnShowResp
        '
        Me.btnShowResp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnShowResp.Location = New System.Drawing.Point(6, 413)
        Me.btnShowResp.Name = "btnShowResp"
        Me.btnShowResp.Size = New System.Drawing.Size(90, 43)
        Me.btnShowResp.TabIndex = 1
        Me.btnShowResp.Text = ""
        Me.btnShowResp.UseVisualStyleBackColor = True
        '
        'btnCopyResp
        '
        Me.btnCopyResp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopyResp.Location = New System.Drawing.Point(102, 413)
        Me.btnCopyResp.Name = "btnCopyResp"
        Me.btnCopyResp.Size = New System.Drawing.Size(90, 43)
        Me.btnCopyResp.TabIndex = 2
        Me.btnCopyResp.Text = ""
        Me.btnCopyResp.UseVisualStyleBackColor = True
        '
        'btnCopyContent
        '
        Me.btnCopyContent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopyContent.Location = New System.Drawing.Point(198, 413)
        Me.btnCopyContent.Name = "btnCopyContent"
        Me.btnCopyContent.Size = New System.Drawing.Size(90, 43)
        Me.btnCopyContent.TabIndex = 3
        Me.btnCopyContent.Text = ""
        Me.btnCopyContent.UseVisualStyleBackColor = True
        '
        'frmDebugAPI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(658, 462)
        Me.Controls.Add(Me.btnCopyContent)
        Me.Controls.Add(Me.btnCopyResp)
        Me.Controls.Add(Me.btnShowResp)
        Me.Controls.Add(Me.lvwMain)
        Me.Name = "frmDebugAPI"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = ""
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lvwMain As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnShowResp As System.Windows.Forms.Button
    Friend WithEvents btnCopyResp As System.Windows.Forms.Button
    Friend WithEvents btnCopyContent As System.Windows.Forms.Button
End Class
End Namespace

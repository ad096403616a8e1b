Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAuditLog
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
        Me.btnClose = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me._tlsMain = New WelroDex.uctTreeList()
        Me.ColumnLabel = New WelroDex.uctTreeList.ListViewColumn()
        Me.ColumnUser = New WelroDex.uctTreeList.ListViewColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.UctTreeList1 = New WelroDex.uctTreeList()
        Me.ColumnEvent = New WelroDex.uctTreeList.ListViewColumn()
        Me.ColumnDetails = New WelroDex.uctTreeList.ListViewColumn()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.UctTreeList2 = New WelroDex.uctTreeList()
        Me.ColumnAction = New WelroDex.uctTreeList.ListViewColumn()
        Me.ColumnNotes = New WelroDex.uctTreeList.ListViewColumn()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(408, 454)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(3, 12)
        Me.TabControl1.MinimumSize = New System.Drawing.Size(480, 436)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(480, 436)
        Me.TabControl1.TabIndex = 6
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me._tlsMain)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(472, 410)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = ""
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        '_tlsMain
        '
        Me._tlsMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._tlsMain.Columns.Add(Me.ColumnLabel)
        Me._tlsMain.Columns.Add(Me.ColumnUser)
        Me._tlsMain.GridLines = True
        Me._tlsMain.Location = New System.Drawing.Point(3, 3)
        Me._tlsMain.Name = "_tlsMain"
        Me._tlsMain.Size = New System.Drawing.Size(466, 404)
        Me._tlsMain.TabIndex = 4
        '
        'ColumnLabel
        '
        Me.ColumnLabel.Text = "Local User"
        Me.ColumnLabel.Width = 150
        '
        'ColumnUser
        '
        Me.ColumnUser.Text = "Local Time"
        Me.ColumnUser.Width = 300
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.UctTreeList1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(472, 410)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Syncing"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'UctTreeList1
        '
        Me.UctTreeList1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UctTreeList1.Columns.Add(Me.ColumnEvent)
        Me.UctTreeList1.Columns.Add(Me.ColumnDetails)
        Me.UctTreeList1.GridLines = True
        Me.UctTreeList1.Location = New System.Drawing.Point(3, 3)
        Me.UctTreeList1.Name = "UctTreeList1"
        Me.UctTreeList1.Size = New System.Drawing.Size(466, 404)
        Me.UctTreeList1.TabIndex = 5
        '
        'ColumnEvent
        '
        Me.ColumnEvent.Text = "Local User"
        Me.ColumnEvent.Width = 150
        '
        'ColumnDetails
        '
        Me.ColumnDetails.Text = "Local Time"
        Me.ColumnDetails.Width = 300
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.UctTreeList2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(472, 410)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = ""
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'UctTreeList2
        '
        Me.UctTreeList2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UctTreeList2.Columns.Add(Me.ColumnAction)
        Me.UctTreeList2.Columns.Add(Me.ColumnNotes)
        Me.UctTreeList2.GridLines = True
        Me.UctTreeList2.Location = New System.Drawing.Point(0, 0)
        Me.UctTreeList2.Name = "UctTreeList2"
        Me.UctTreeList2.Size = New System.Drawing.Size(472, 410)
        Me.UctTreeList2.TabIndex = 6
        '
        'ColumnAction
        '
        Me.ColumnAction.Text = "Local User"
        Me.ColumnAction.Width = 150
        '
        'ColumnNotes
        '
        Me.ColumnNotes.Text = "Local Time"
        Me.ColumnNotes.Width = 300
        '
        'frmAuditLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(495, 512)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnClose)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(511, 528)
        Me.Name = "frmAuditLog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Audit Log"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _tlsMain As WelroDex.uctTreeList
    Friend ColumnLabel As WelroDex.uctTreeList.ListViewColumn
    Friend ColumnUser As WelroDex.uctTreeList.ListViewColumn
    Friend ColumnEvent As WelroDex.uctTreeList.ListViewColumn
    Friend ColumnDetails As WelroDex.uctTreeList.ListViewColumn
    Friend ColumnAction As WelroDex.uctTreeList.ListViewColumn
    Friend ColumnNotes As WelroDex.uctTreeList.ListViewColumn
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents UctTreeList1 As WelroDex.uctTreeList
    Friend WithEvents UctTreeList2 As WelroDex.uctTreeList
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSMS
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
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.dgvNumbers = New System.Windows.Forms.DataGridView
    Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
    Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
    Me.btnSendRoster = New System.Windows.Forms.Button
    Me.btnSendMessage = New System.Windows.Forms.Button
    Me.btnCancel = New System.Windows.Forms.Button
    Me.btnCheckReplies = New System.Windows.Forms.Button
    Me.chkUseProxy = New System.Windows.Forms.CheckBox
    Me.btnHistory = New System.Windows.Forms.Button
    Me.GroupBox1.SuspendLayout()
    CType(Me.dgvNumbers, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.dgvNumbers)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(386, 339)
    Me.GroupBox1.TabIndex = 0
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Staff Contacts"
    '
    'dgvNumbers
    '
    Me.dgvNumbers.AllowUserToAddRows = False
    Me.dgvNumbers.AllowUserToDeleteRows = False
    Me.dgvNumbers.AllowUserToResizeRows = False
    DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.InactiveCaptionText
    Me.dgvNumbers.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
    Me.dgvNumbers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgvNumbers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4})
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dgvNumbers.DefaultCellStyle = DataGridViewCellStyle2
    Me.dgvNumbers.Location = New System.Drawing.Point(13, 19)
    Me.dgvNumbers.MultiSelect = False
    Me.dgvNumbers.Name = "dgvNumbers"
    Me.dgvNumbers.RowHeadersVisible = False
    Me.dgvNumbers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dgvNumbers.Size = New System.Drawing.Size(367, 314)
    Me.dgvNumbers.TabIndex = 0
    Me.dgvNumbers.EditMode = DataGridViewEditMode.EditOnEnter
    '
    'DataGridViewTextBoxColumn3
    '
    DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.ButtonFace
    Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle3
    Me.DataGridViewTextBoxColumn3.Frozen = True
    Me.DataGridViewTextBoxColumn3.HeaderText = "Name"
    Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
    Me.DataGridViewTextBoxColumn3.ReadOnly = True
    Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    Me.DataGridViewTextBoxColumn3.Width = 180
    '
    'DataGridViewTextBoxColumn4
    '
    Me.DataGridViewTextBoxColumn4.HeaderText = "Contact Number"
    Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
    Me.DataGridViewTextBoxColumn4.Width = 120
    '
    'btnSendRoster
    '
    Me.btnSendRoster.Location = New System.Drawing.Point(113, 357)
    Me.btnSendRoster.Name = "btnSendRoster"
    Me.btnSendRoster.Size = New System.Drawing.Size(95, 43)
    Me.btnSendRoster.TabIndex = 2
    Me.btnSendRoster.Text = "Send Roster"
    Me.btnSendRoster.UseVisualStyleBackColor = True
    '
    'btnSendMessage
    '
    Me.btnSendMessage.Location = New System.Drawing.Point(214, 357)
    Me.btnSendMessage.Name = "btnSendMessage"
    Me.btnSendMessage.Size = New System.Drawing.Size(95, 43)
    Me.btnSendMessage.TabIndex = 3
    Me.btnSendMessage.Text = "Send Custom SMS"
    Me.btnSendMessage.UseVisualStyleBackColor = True
    '
    'btnCancel
    '
    Me.btnCancel.Location = New System.Drawing.Point(315, 357)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(95, 43)
    Me.btnCancel.TabIndex = 4
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'btnCheckReplies
    '
    Me.btnCheckReplies.Location = New System.Drawing.Point(12, 357)
    Me.btnCheckReplies.Name = "btnCheckReplies"
    Me.btnCheckReplies.Size = New System.Drawing.Size(95, 43)
    Me.btnCheckReplies.TabIndex = 1
    Me.btnCheckReplies.Text = "Check Replies"
    Me.btnCheckReplies.UseVisualStyleBackColor = True
    '
    'chkUseProxy
    '
    Me.chkUseProxy.AutoSize = True
    Me.chkUseProxy.Location = New System.Drawing.Point(12, 455)
    Me.chkUseProxy.Name = "chkUseProxy"
    Me.chkUseProxy.Size = New System.Drawing.Size(280, 17)
    Me.chkUseProxy.TabIndex = 5
    Me.chkUseProxy.Text = "Utiliser le serveur proxy"
    Me.chkUseProxy.UseVisualStyleBackColor = True
    '
    'btnHistory
    '
    Me.btnHistory.Location = New System.Drawing.Point(214, 406)
    Me.btnHistory.Name = "btnHistory"
    Me.btnHistory.Size = New System.Drawing.Size(95, 43)
    Me.btnHistory.TabIndex = 7
    Me.btnHistory.Text = "History"
    Me.btnHistory.UseVisualStyleBackColor = True
    '
    'frmSMS
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(424, 486)
    Me.Controls.Add(Me.btnHistory)
    Me.Controls.Add(Me.chkUseProxy)
    Me.Controls.Add(Me.btnCheckReplies)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnSendMessage)
    Me.Controls.Add(Me.btnSendRoster)
    Me.Controls.Add(Me.GroupBox1)
    Me.ControlBox = False
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmSMS"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "SMS Culminator"
    Me.GroupBox1.ResumeLayout(False)
    CType(Me.dgvNumbers, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents dgvNumbers As System.Windows.Forms.DataGridView
  Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents btnSendRoster As System.Windows.Forms.Button
  Friend WithEvents btnSendMessage As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents btnCheckReplies As System.Windows.Forms.Button
  Friend WithEvents chkUseProxy As System.Windows.Forms.CheckBox
  Friend WithEvents btnHistory As System.Windows.Forms.Button
End Class
End Namespace

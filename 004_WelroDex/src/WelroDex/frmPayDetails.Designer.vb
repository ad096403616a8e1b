Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPayDetails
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
        Me.lvwPayCats = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.radFilterID = New System.Windows.Forms.RadioButton()
        Me.radFilterName = New System.Windows.Forms.RadioButton()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lvwPayCats
        '
        Me.lvwPayCats.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwPayCats.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvwPayCats.FullRowSelect = True
        Me.lvwPayCats.HideSelection = False
        Me.lvwPayCats.Location = New System.Drawing.Point(12, 83)
        Me.lvwPayCats.MultiSelect = False
        Me.lvwPayCats.Name = StringTable.StringTable.GetMessageText(353762)
        Me.lvwPayCats.Size = New System.Drawing.Size(481, 353)
        Me.lvwPayCats.TabIndex = 0
        Me.lvwPayCats.UseCompatibleStateImageBehavior = False
        Me.lvwPayCats.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Category"
        Me.ColumnHeader1.Width = 273
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        Me.ColumnHeader2.Width = 198
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(418, 442)
        Me.btnClose.Name = StringTable.StringTable.GetMessageText(210638)
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(36, 42)
        Me.txtFilter.Name = StringTable.StringTable.GetMessageText(353834)
        Me.txtFilter.Size = New System.Drawing.Size(248, 20)
        Me.txtFilter.TabIndex = 2
        '
        'radFilterID
        '
        Me.radFilterID.AutoSize = True
        Me.radFilterID.Checked = True
        Me.radFilterID.Location = New System.Drawing.Point(36, 19)
        Me.radFilterID.Name = StringTable.StringTable.GetMessageText(353856)
        Me.radFilterID.Size = New System.Drawing.Size(86, 17)
        Me.radFilterID.TabIndex = 4
        Me.radFilterID.TabStop = True
        Me.radFilterID.Text = "ID"
        Me.radFilterID.UseVisualStyleBackColor = True
        '
        'radFilterName
        '
        Me.radFilterName.AutoSize = True
        Me.radFilterName.Location = New System.Drawing.Point(161, 19)
        Me.radFilterName.Name = StringTable.StringTable.GetMessageText(353914)
        Me.radFilterName.Size = New System.Drawing.Size(123, 17)
        Me.radFilterName.TabIndex = 5
        Me.radFilterName.Text = "Category"
        Me.radFilterName.UseVisualStyleBackColor = True
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.lblNote.Location = New System.Drawing.Point(33, 65)
        Me.lblNote.Name = StringTable.StringTable.GetMessageText(353988)
        Me.lblNote.Size = New System.Drawing.Size(230, 13)
        Me.lblNote.TabIndex = 6
        Me.lblNote.Text = "Double click on Pay Category to copy to clipboard"
        '
        'frmPayDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(505, 477)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.radFilterName)
        Me.Controls.Add(Me.radFilterID)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.lvwPayCats)
        Me.Controls.Add(Me.btnClose)
        Me.Name = StringTable.StringTable.GetMessageText(354108)
        Me.Text = "Pay Cats"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lvwPayCats As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents radFilterID As System.Windows.Forms.RadioButton
    Friend WithEvents radFilterName As System.Windows.Forms.RadioButton
    Friend WithEvents lblNote As System.Windows.Forms.Label

End Class
End Namespace

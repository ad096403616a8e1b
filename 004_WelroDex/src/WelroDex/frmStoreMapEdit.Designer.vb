Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStoreMapEdit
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
        Me.lblMain = New System.Windows.Forms.Label()
        Me.txtMeridian = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtPrefix = New System.Windows.Forms.TextBox()
        Me.lblSub = New System.Windows.Forms.Label()
        Me.cboStore = New uctSortedCombo()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(59, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Payroll Office:"
        '
        'lblMain
        '
        Me.lblMain.Location = New System.Drawing.Point(12, 29)
        Me.lblMain.Name = "lblMain"
        Me.lblMain.Size = New System.Drawing.Size(121, 17)
        Me.lblMain.TabIndex = 2
        Me.lblMain.Text = "lblMain"
        Me.lblMain.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtMeridian
        '
        Me.txtMeridian.Location = New System.Drawing.Point(149, 26)
        Me.txtMeridian.Name = "txtMeridian"
        Me.txtMeridian.Size = New System.Drawing.Size(100, 20)
        Me.txtMeridian.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(244, 118)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(163, 118)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(149, 79)
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(100, 20)
        Me.txtPrefix.TabIndex = 2
        '
        'lblSub
        '
        Me.lblSub.Location = New System.Drawing.Point(15, 82)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(118, 17)
        Me.lblSub.TabIndex = 5
        Me.lblSub.Text = "Perform prefix removal"
        Me.lblSub.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboStore
        '
        Me.cboStore.Location = New System.Drawing.Point(149, 52)
        Me.cboStore.MaximumSize = New System.Drawing.Size(500, 21)
        Me.cboStore.MinimumSize = New System.Drawing.Size(20, 21)
        Me.cboStore.Name = "cboStore"
        Me.cboStore.Size = New System.Drawing.Size(169, 21)
        Me.cboStore.SortReverse = False
        Me.cboStore.SortType = uctSortedCombo.SortTypes.STRING_SORT
        Me.cboStore.TabIndex = 6
        '
        'frmStoreMapEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(349, 156)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtPrefix)
        Me.Controls.Add(Me.lblSub)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtMeridian)
        Me.Controls.Add(Me.lblMain)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboStore)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStoreMapEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Mapping"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents lblMain As System.Windows.Forms.Label
    Protected WithEvents txtMeridian As System.Windows.Forms.TextBox
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents txtPrefix As System.Windows.Forms.TextBox
    Protected WithEvents lblSub As System.Windows.Forms.Label
    Protected WithEvents cboStore As WelroDex.uctSortedCombo
End Class
End Namespace

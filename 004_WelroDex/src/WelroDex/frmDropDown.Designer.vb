Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDropDown
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents chkShowTerm As System.Windows.Forms.CheckBox
    Friend WithEvents lblSite As Windows.Forms.Label
    Friend WithEvents btnOK As Windows.Forms.Button
    Friend WithEvents btnCancel As Windows.Forms.Button
    Friend WithEvents lblStore As Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents cboStore As WelroDex.uctSortedCombo
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpTo As WelroDex.uctDate
    Friend WithEvents cboStaff As WelroDex.uctSortedCombo

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Note: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkShowTerm = New System.Windows.Forms.CheckBox
        Me.lblSite = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblStore = New System.Windows.Forms.Label
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboStore = New WelroDex.uctSortedCombo
        Me.cboStaff = New WelroDex.uctSortedCombo
        Me.dtpTo = New WelroDex.uctDate
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkShowTerm
        '
        Me.chkShowTerm.AutoSize = True
        Me.chkShowTerm.Location = New System.Drawing.Point(80, 158)
        Me.chkShowTerm.Name = "chkShowTerm"
        Me.chkShowTerm.Size = New System.Drawing.Size(134, 17)
        Me.chkShowTerm.TabIndex = 0
        Me.chkShowTerm.Text = "Show Terminated Staff"
        Me.chkShowTerm.UseVisualStyleBackColor = True
        '
        'lblSite
        '
        Me.lblSite.AutoSize = True
        Me.lblSite.Location = New System.Drawing.Point(27, 15)
        Me.lblSite.Name = "lblSite"
        Me.lblSite.Size = New System.Drawing.Size(35, 13)
        Me.lblSite.TabIndex = 2
        Me.lblSite.Text = "Store:"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(164, 181)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 33)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(245, 181)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 33)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblStore
        '
        Me.lblStore.AutoSize = True
        Me.lblStore.Location = New System.Drawing.Point(6, 14)
        Me.lblStore.Name = "lblStore"
        Me.lblStore.Size = New System.Drawing.Size(56, 13)
        Me.lblStore.TabIndex = 6
        Me.lblStore.Text = "Location:"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 12)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.cboStore)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSite)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.cboStaff)
        Me.SplitContainer1.Panel2.Controls.Add(Me.dtpTo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblStore)
        Me.SplitContainer1.Size = New System.Drawing.Size(296, 140)
        Me.SplitContainer1.SplitterDistance = 40
        Me.SplitContainer1.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 61)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Date To:"
        '
        'cboStore
        '
        Me.cboStore.Location = New System.Drawing.Point(68, 12)
        Me.cboStore.MaximumSize = New System.Drawing.Size(583, 21)
        Me.cboStore.MinimumSize = New System.Drawing.Size(23, 18)
        Me.cboStore.Name = "cboStore"
        Me.cboStore.Size = New System.Drawing.Size(220, 21)
        Me.cboStore.SortReverse = False
        Me.cboStore.SortType = WelroDex.uctSortedCombo.SortTypes.STRING_SORT
        Me.cboStore.TabIndex = 23
        '
        'cboStaff
        '
        Me.cboStaff.Location = New System.Drawing.Point(68, 11)
        Me.cboStaff.MaximumSize = New System.Drawing.Size(583, 21)
        Me.cboStaff.MinimumSize = New System.Drawing.Size(23, 18)
        Me.cboStaff.Name = "cboStaff"
        Me.cboStaff.Size = New System.Drawing.Size(220, 21)
        Me.cboStaff.SortReverse = False
        Me.cboStaff.SortType = WelroDex.uctSortedCombo.SortTypes.STRING_SORT
        Me.cboStaff.TabIndex = 39
        '
        'dtpTo
        '
        Me.dtpTo.Location = New System.Drawing.Point(68, 54)
        Me.dtpTo.MaximumSize = New System.Drawing.Size(0, 20)
        Me.dtpTo.MinimumSize = New System.Drawing.Size(94, 20)
        Me.dtpTo.Name = "dtpTo"
        Me.dtpTo.Size = New System.Drawing.Size(94, 20)
        Me.dtpTo.TabIndex = 38
        Me.dtpTo.Value = ""
        '
        'frmDropDown
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(327, 223)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkShowTerm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDropDown"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Roster"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
End Namespace

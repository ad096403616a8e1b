Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewSortedCombo
    Inherits WelroDex.uctSortedCombo

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ncoMain = New WelroDex.NewCombo()
        Me.SuspendLayout()
        '
        'ncoMain
        '
        Me.ncoMain.CheckBoxes = False
        Me.ncoMain.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ncoMain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoMain.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoMain.ForceRounded = False
        Me.ncoMain.FormattingEnabled = True
        Me.ncoMain.Highlight = False
        Me.ncoMain.InvertBorder = False
        Me.ncoMain.Location = New System.Drawing.Point(0, 0)
        Me.ncoMain.Name = "ncoMain"
        Me.ncoMain.Size = New System.Drawing.Size(115, 33)
        Me.ncoMain.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoMain.TabIndex = 2
        Me.ncoMain.TextDisplayPrefix = ""
        '
        'NewSortedCombo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ncoMain)
        Me.MaximumSize = New System.Drawing.Size(500, 33)
        Me.MinimumSize = New System.Drawing.Size(115, 33)
        Me.Name = "NewSortedCombo"
        Me.Size = New System.Drawing.Size(115, 33)
        Me.Controls.SetChildIndex(Me.ncoMain, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ncoMain As WelroDex.NewCombo
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGTimeSheetColumns
    Inherits WelroDex.frmRGBaseReport

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Me.components IsNot Nothing Then
            Me.components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tptimeSheetColumns = New C1.Win.C1Command.C1DockingTabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkSelAllTSColumns = New System.Windows.Forms.CheckBox()
        Me.lvTsColumns = New System.Windows.Forms.ListView()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tptimeSheetColumns.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tptimeSheetColumns)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tptimeSheetColumns, 0)
        '
        'tptimeSheetColumns
        '
        Me.tptimeSheetColumns.Controls.Add(Me.lvTsColumns)
        Me.tptimeSheetColumns.Controls.Add(Me.chkSelAllTSColumns)
        Me.tptimeSheetColumns.Controls.Add(Me.Label3)
        Me.tptimeSheetColumns.Location = New System.Drawing.Point(0, 24)
        Me.tptimeSheetColumns.Name = StringTable.StringTable.GetMessageText(587172)
        Me.tptimeSheetColumns.Size = New System.Drawing.Size(875, 340)
        Me.tptimeSheetColumns.TabIndex = 2
        Me.tptimeSheetColumns.Text = StringTable.StringTable.GetMessageText(587134)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(36, 22)
        Me.Label3.Name = StringTable.StringTable.GetMessageText(216786)
        Me.Label3.Size = New System.Drawing.Size(341, 15)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = StringTable.StringTable.GetMessageText(587212)
        '
        'chkSelAllTSColumns
        '
        Me.chkSelAllTSColumns.AutoSize = True
        Me.chkSelAllTSColumns.Location = New System.Drawing.Point(39, 41)
        Me.chkSelAllTSColumns.Name = StringTable.StringTable.GetMessageText(587330)
        Me.chkSelAllTSColumns.Size = New System.Drawing.Size(127, 19)
        Me.chkSelAllTSColumns.TabIndex = 1
        Me.chkSelAllTSColumns.Text = StringTable.StringTable.GetMessageText(587370)
        Me.chkSelAllTSColumns.UseVisualStyleBackColor = True
        '
        'lvTsColumns
        '
        Me.lvTsColumns.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvTsColumns.CheckBoxes = True
        Me.lvTsColumns.ForeColor = System.Drawing.Color.Black
        Me.lvTsColumns.FullRowSelect = True
        Me.lvTsColumns.Location = New System.Drawing.Point(39, 73)
        Me.lvTsColumns.MultiSelect = False
        Me.lvTsColumns.Name = StringTable.StringTable.GetMessageText(587412)
        Me.lvTsColumns.Size = New System.Drawing.Size(824, 261)
        Me.lvTsColumns.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvTsColumns.TabIndex = 43
        Me.lvTsColumns.UseCompatibleStateImageBehavior = False
        Me.lvTsColumns.View = System.Windows.Forms.View.List
        '
        'frmRGTimeSheetColumns
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(875, 498)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = StringTable.StringTable.GetMessageText(587438)
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tptimeSheetColumns.ResumeLayout(False)
        Me.tptimeSheetColumns.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tptimeSheetColumns As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkSelAllTSColumns As System.Windows.Forms.CheckBox
    Friend WithEvents lvTsColumns As System.Windows.Forms.ListView

End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGTimesheetNotes
    Inherits frmRGBaseReport

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.tpTsDisplay = New C1.Win.C1Command.C1DockingTabPage()
        Me.chkIncludeIncompleteTS = New System.Windows.Forms.CheckBox()
        Me.chkMostRecentOnly = New System.Windows.Forms.CheckBox()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpTsDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpTsDisplay)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.Size = New System.Drawing.Size(864, 285)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Silver
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpTsDisplay, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(864, 261)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(864, 50)
        '
        'tpTsDisplay
        '
        Me.tpTsDisplay.Controls.Add(Me.chkIncludeIncompleteTS)
        Me.tpTsDisplay.Controls.Add(Me.chkMostRecentOnly)
        Me.tpTsDisplay.Location = New System.Drawing.Point(0, 24)
        Me.tpTsDisplay.Name = "tpTsDisplay"
        Me.tpTsDisplay.Size = New System.Drawing.Size(864, 261)
        Me.tpTsDisplay.TabIndex = 2
        Me.tpTsDisplay.Text = "Submitted Notes"
        '
        'chkIncludeIncompleteTS
        '
        Me.chkIncludeIncompleteTS.AutoSize = True
        Me.chkIncludeIncompleteTS.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludeIncompleteTS.Location = New System.Drawing.Point(41, 102)
        Me.chkIncludeIncompleteTS.Name = "chkIncludeIncompleteTS"
        Me.chkIncludeIncompleteTS.Size = New System.Drawing.Size(214, 21)
        Me.chkIncludeIncompleteTS.TabIndex = 30
        Me.chkIncludeIncompleteTS.Text = "Include incomplete timesheets"
        Me.chkIncludeIncompleteTS.UseVisualStyleBackColor = True
        '
        'chkMostRecentOnly
        '
        Me.chkMostRecentOnly.AutoSize = True
        Me.chkMostRecentOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMostRecentOnly.Location = New System.Drawing.Point(41, 61)
        Me.chkMostRecentOnly.Name = "chkMostRecentOnly"
        Me.chkMostRecentOnly.Size = New System.Drawing.Size(493, 21)
        Me.chkMostRecentOnly.TabIndex = 28
        Me.chkMostRecentOnly.Text = "Include only the most recent timesheet (if more than 1 submitted timesheet)"
        Me.chkMostRecentOnly.UseVisualStyleBackColor = True
        '
        'frmRGTimesheetNotes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(864, 487)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "frmRGTimesheetNotes"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpTsDisplay.ResumeLayout(False)
        Me.tpTsDisplay.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tpTsDisplay As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkMostRecentOnly As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeIncompleteTS As System.Windows.Forms.CheckBox

End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
       Partial Class frmRGManagementReport
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkIncludeIncompleteTS As System.Windows.Forms.CheckBox
    Friend WithEvents tpDisplayReferences As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents chkIncludeIncompleteTimeS As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents chkShowShiftCost As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage
        Me.chkIncludeIncompleteTS = New System.Windows.Forms.CheckBox
        Me.tpDisplayReferences = New C1.Win.C1Command.C1DockingTabPage
        Me.chkShowShiftCost = New System.Windows.Forms.CheckBox
        Me.chkIncludeIncompleteTimeS = New System.Windows.Forms.CheckBox
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpDisplayReferences.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpDisplayReferences)
        Me.C1TabControl.ForeColor = System.Drawing.Color.Black
        Me.C1TabControl.SelectedIndex = 1
        Me.C1TabControl.Size = New System.Drawing.Size(1515, 586)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = CType(3, C1.Win.C1Command.VisualStyle)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpDisplayReferences, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(1515, 562)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(1515, 50)
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(0, 0)
        Me.C1DockingTabPage1.TabIndex = 0
        '
        'chkIncludeIncompleteTS
        '
        Me.chkIncludeIncompleteTS.Location = New System.Drawing.Point(0, 0)
        Me.chkIncludeIncompleteTS.Name = "chkIncludeIncompleteTS"
        Me.chkIncludeIncompleteTS.Size = New System.Drawing.Size(104, 24)
        Me.chkIncludeIncompleteTS.TabIndex = 0
        '
        'tpDisplayReferences
        '
        Me.tpDisplayReferences.Controls.Add(Me.chkShowShiftCost)
        Me.tpDisplayReferences.Controls.Add(Me.chkIncludeIncompleteTimeS)
        Me.tpDisplayReferences.Location = New System.Drawing.Point(0, 24)
        Me.tpDisplayReferences.Name = "tpDisplayReferences"
        Me.tpDisplayReferences.Size = New System.Drawing.Size(1515, 562)
        Me.tpDisplayReferences.TabIndex = 2
        Me.tpDisplayReferences.Text = "Display References"
        '
        'chkShowShiftCost
        '
        Me.chkShowShiftCost.AutoSize = True
        Me.chkShowShiftCost.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowShiftCost.Location = New System.Drawing.Point(33, 74)
        Me.chkShowShiftCost.Name = "chkShowShiftCost"
        Me.chkShowShiftCost.Size = New System.Drawing.Size(125, 21)
        Me.chkShowShiftCost.TabIndex = 32
        Me.chkShowShiftCost.Text = "Show Cost"
        Me.chkShowShiftCost.UseVisualStyleBackColor = True
        '
        'chkIncludeIncompleteTimeS
        '
        Me.chkIncludeIncompleteTimeS.AutoSize = True
        Me.chkIncludeIncompleteTimeS.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncludeIncompleteTimeS.Location = New System.Drawing.Point(33, 38)
        Me.chkIncludeIncompleteTimeS.Name = "chkIncludeIncompleteTimeS"
        Me.chkIncludeIncompleteTimeS.Size = New System.Drawing.Size(214, 21)
        Me.chkIncludeIncompleteTimeS.TabIndex = 31
        Me.chkIncludeIncompleteTimeS.Text = "Include Incomplete Timesheets"
        Me.chkIncludeIncompleteTimeS.UseVisualStyleBackColor = True
        '
        'frmRGManagementReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1515, 788)
        Me.Name = "frmRGManagementReport"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpDisplayReferences.ResumeLayout(False)
        Me.tpDisplayReferences.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCoverage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCoverage))
        Me.grdCoverage = New WelroDex.uctGrid()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.chkShowRatio = New WelroDex.uctGroupCheck()
        Me.radMin = New System.Windows.Forms.RadioButton()
        Me.radMax = New System.Windows.Forms.RadioButton()
        Me.radAvg = New System.Windows.Forms.RadioButton()
        Me.chkShowRatio.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdCoverage
        '
        Me.grdCoverage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdCoverage.Location = New System.Drawing.Point(12, 12)
        Me.grdCoverage.Name = "grdCoverage"
        Me.grdCoverage.Size = New System.Drawing.Size(804, 306)
        Me.grdCoverage.TabIndex = 66
        Me.grdCoverage.usrAdvanced = ""
        Me.grdCoverage.usrAllowColumnSort = False
        Me.grdCoverage.usrAllowRowDrag = False
        Me.grdCoverage.usrColHeaderHeight = 40
        Me.grdCoverage.usrColWidthIsPercentage = True
        Me.grdCoverage.usrFrozenColumnCount = 0
        Me.grdCoverage.usrRowHeaderWidth = 0
        Me.grdCoverage.usrRowHeight = 22
        Me.grdCoverage.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(741, 329)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 29)
        Me.btnOK.TabIndex = 67
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(12, 329)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 29)
        Me.btnPrint.TabIndex = 68
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'chkShowRatio
        '
        Me.chkShowRatio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowRatio.Controls.Add(Me.radMin)
        Me.chkShowRatio.Controls.Add(Me.radMax)
        Me.chkShowRatio.Controls.Add(Me.radAvg)
        Me.chkShowRatio.HideContainer = False
        Me.chkShowRatio.Location = New System.Drawing.Point(95, 325)
        Me.chkShowRatio.Name = "chkShowRatio"
        Me.chkShowRatio.Size = New System.Drawing.Size(389, 40)
        Me.chkShowRatio.TabIndex = 70
        Me.chkShowRatio.Text = "Show Ratio"
        Me.chkShowRatio.Visible = False
        '
        'radMin
        '
        Me.radMin.AutoSize = True
        Me.radMin.Location = New System.Drawing.Point(265, 16)
        Me.radMin.Name = "radMin"
        Me.radMin.Size = New System.Drawing.Size(107, 17)
        Me.radMin.TabIndex = 9
        Me.radMin.Text = "Specific Minimum"
        Me.radMin.UseVisualStyleBackColor = True
        '
        'radMax
        '
        Me.radMax.AutoSize = True
        Me.radMax.Location = New System.Drawing.Point(134, 16)
        Me.radMax.Name = "radMax"
        Me.radMax.Size = New System.Drawing.Size(110, 17)
        Me.radMax.TabIndex = 8
        Me.radMax.Text = "Specific Maximum"
        Me.radMax.UseVisualStyleBackColor = True
        '
        'radAvg
        '
        Me.radAvg.AutoSize = True
        Me.radAvg.Checked = True
        Me.radAvg.Location = New System.Drawing.Point(18, 16)
        Me.radAvg.Name = "radAvg"
        Me.radAvg.Size = New System.Drawing.Size(95, 17)
        Me.radAvg.TabIndex = 7
        Me.radAvg.TabStop = True
        Me.radAvg.Text = "Average Ratio"
        Me.radAvg.UseVisualStyleBackColor = True
        '
        'frmCoverage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(828, 370)
        Me.Controls.Add(Me.chkShowRatio)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grdCoverage)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 350)
        Me.Name = "frmCoverage"
        Me.Text = "Roster Coverage"
        Me.chkShowRatio.ResumeLayout(False)
        Me.chkShowRatio.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdCoverage As WelroDex.uctGrid
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents chkShowRatio As WelroDex.uctGroupCheck
    Friend WithEvents radAvg As System.Windows.Forms.RadioButton
    Friend WithEvents radMin As System.Windows.Forms.RadioButton
    Friend WithEvents radMax As System.Windows.Forms.RadioButton
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProcessPayrollSiteSelection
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
        Me.Button1 = New System.Windows.Forms.Button
        Me.lvwStores = New System.Windows.Forms.ListView
        Me.chkCheckAll = New System.Windows.Forms.CheckBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.dtpEndingOn = New System.Windows.Forms.DateTimePicker
        Me.lblWeekFN = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(251, 366)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Okay"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'lvwStores
        '
        Me.lvwStores.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwStores.CheckBoxes = True
        Me.lvwStores.FullRowSelect = True
        Me.lvwStores.Location = New System.Drawing.Point(12, 32)
        Me.lvwStores.MultiSelect = False
        Me.lvwStores.Name = "lvwStores"
        Me.lvwStores.Size = New System.Drawing.Size(395, 328)
        Me.lvwStores.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwStores.TabIndex = 41
        Me.lvwStores.UseCompatibleStateImageBehavior = False
        Me.lvwStores.View = System.Windows.Forms.View.List
        '
        'chkCheckAll
        '
        Me.chkCheckAll.AutoSize = True
        Me.chkCheckAll.Location = New System.Drawing.Point(12, 8)
        Me.chkCheckAll.Name = "chkCheckAll"
        Me.chkCheckAll.Size = New System.Drawing.Size(120, 17)
        Me.chkCheckAll.TabIndex = 42
        Me.chkCheckAll.Text = "Check/uncheck all"
        Me.chkCheckAll.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(332, 366)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 43
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'dtpEndingOn
        '
        Me.dtpEndingOn.Location = New System.Drawing.Point(215, 6)
        Me.dtpEndingOn.Name = "dtpEndingOn"
        Me.dtpEndingOn.Size = New System.Drawing.Size(192, 20)
        Me.dtpEndingOn.TabIndex = 48
        '
        'lblWeekFN
        '
        Me.lblWeekFN.Location = New System.Drawing.Point(170, 9)
        Me.lblWeekFN.Name = "lblWeekFN"
        Me.lblWeekFN.Size = New System.Drawing.Size(39, 13)
        Me.lblWeekFN.TabIndex = 47
        Me.lblWeekFN.Text = "Week"
        Me.lblWeekFN.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmProcessPayrollSiteSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(419, 401)
        Me.ControlBox = False
        Me.Controls.Add(Me.dtpEndingOn)
        Me.Controls.Add(Me.lblWeekFN)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.chkCheckAll)
        Me.Controls.Add(Me.lvwStores)
        Me.Controls.Add(Me.Button1)
        Me.Name = "frmProcessPayrollSiteSelection"
        Me.Text = "Process Payroll - Sites"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lvwStores As System.Windows.Forms.ListView
    Friend WithEvents chkCheckAll As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents dtpEndingOn As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblWeekFN As System.Windows.Forms.Label
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRGTimeSheetSiteInPayPeriod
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
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me._lvwStores = New System.Windows.Forms.ListView()
        Me._chkSelectUnSubmitted = New System.Windows.Forms.CheckBox()
        Me._chkSelectSubmitted = New System.Windows.Forms.CheckBox()
        Me._chkSelectProcessed = New System.Windows.Forms.CheckBox()
        Me._chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.dtpEndingOn = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me._lvwStores)
        Me.Panel2.Controls.Add(Me._chkSelectUnSubmitted)
        Me.Panel2.Controls.Add(Me._chkSelectSubmitted)
        Me.Panel2.Controls.Add(Me._chkSelectProcessed)
        Me.Panel2.Controls.Add(Me._chkSelectAll)
        Me.Panel2.Location = New System.Drawing.Point(13, 73)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(898, 274)
        Me.Panel2.TabIndex = 5
        '
        '_lvwStores
        '
        Me._lvwStores.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lvwStores.CheckBoxes = True
        Me._lvwStores.ForeColor = System.Drawing.Color.Black
        Me._lvwStores.FullRowSelect = True
        Me._lvwStores.Location = New System.Drawing.Point(3, 28)
        Me._lvwStores.MultiSelect = False
        Me._lvwStores.Name = "_lvwStores"
        Me._lvwStores.Size = New System.Drawing.Size(692, 243)
        Me._lvwStores.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me._lvwStores.TabIndex = 42
        Me._lvwStores.UseCompatibleStateImageBehavior = False
        Me._lvwStores.View = System.Windows.Forms.View.List
        '
        '_chkSelectUnSubmitted
        '
        Me._chkSelectUnSubmitted.AutoSize = True
        Me._chkSelectUnSubmitted.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me._chkSelectUnSubmitted.ForeColor = System.Drawing.Color.Black
        Me._chkSelectUnSubmitted.Location = New System.Drawing.Point(515, 3)
        Me._chkSelectUnSubmitted.Name = "_chkSelectUnSubmitted"
        Me._chkSelectUnSubmitted.Size = New System.Drawing.Size(165, 17)
        Me._chkSelectUnSubmitted.TabIndex = 3
        Me._chkSelectUnSubmitted.Text = "Select UnSubmitted Sites"
        Me._chkSelectUnSubmitted.UseVisualStyleBackColor = False
        '
        '_chkSelectSubmitted
        '
        Me._chkSelectSubmitted.AutoSize = True
        Me._chkSelectSubmitted.BackColor = System.Drawing.Color.SpringGreen
        Me._chkSelectSubmitted.ForeColor = System.Drawing.Color.Black
        Me._chkSelectSubmitted.Location = New System.Drawing.Point(339, 3)
        Me._chkSelectSubmitted.Name = "_chkSelectSubmitted"
        Me._chkSelectSubmitted.Size = New System.Drawing.Size(153, 17)
        Me._chkSelectSubmitted.TabIndex = 2
        Me._chkSelectSubmitted.Text = "Select Submitted Sites"
        Me._chkSelectSubmitted.UseVisualStyleBackColor = False
        '
        '_chkSelectProcessed
        '
        Me._chkSelectProcessed.AutoSize = True
        Me._chkSelectProcessed.BackColor = System.Drawing.Color.LightSteelBlue
        Me._chkSelectProcessed.ForeColor = System.Drawing.Color.Black
        Me._chkSelectProcessed.Location = New System.Drawing.Point(150, 3)
        Me._chkSelectProcessed.Name = "_chkSelectProcessed"
        Me._chkSelectProcessed.Size = New System.Drawing.Size(156, 17)
        Me._chkSelectProcessed.TabIndex = 1
        Me._chkSelectProcessed.Text = "Select Processed Only Site"
        Me._chkSelectProcessed.UseVisualStyleBackColor = False
        '
        '_chkSelectAll
        '
        Me._chkSelectAll.AutoSize = True
        Me._chkSelectAll.Location = New System.Drawing.Point(3, 3)
        Me._chkSelectAll.Name = "_chkSelectAll"
        Me._chkSelectAll.Size = New System.Drawing.Size(117, 17)
        Me._chkSelectAll.TabIndex = 0
        Me._chkSelectAll.Text = "Select / Deselect All"
        Me._chkSelectAll.UseVisualStyleBackColor = True
        '
        'dtpEndingOn
        '
        Me.dtpEndingOn.Location = New System.Drawing.Point(15, 47)
        Me.dtpEndingOn.Name = "dtpEndingOn"
        Me.dtpEndingOn.Size = New System.Drawing.Size(200, 20)
        Me.dtpEndingOn.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(178, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Please select the required End Date"
        '
        'frmRGTimeSheetSiteInPayPeriod
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 388)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.dtpEndingOn)
        Me.Controls.Add(Me.Label3)
        Me.Name = "frmRGTimeSheetSiteInPayPeriod"
        Me.Text = "frmRGTimeSheetSiteInPayPeriod"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents _lvwStores As System.Windows.Forms.ListView
    Friend WithEvents _chkSelectUnSubmitted As System.Windows.Forms.CheckBox
    Friend WithEvents _chkSelectSubmitted As System.Windows.Forms.CheckBox
    Friend WithEvents _chkSelectProcessed As System.Windows.Forms.CheckBox
    Friend WithEvents _chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents dtpEndingOn As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace

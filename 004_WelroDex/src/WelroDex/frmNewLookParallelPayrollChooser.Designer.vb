Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookParallelPayrollChooser
    Inherits WelroDex.frmParallelSettingsDBSelector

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

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nbtMYOBSettings As NewButton
    Friend WithEvents nbtParalleMYOBSettings As NewButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookParallelPayrollChooser))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nbtMYOBSettings = New WelroDex.NewButton()
        Me.nbtParalleMYOBSettings = New WelroDex.NewButton()
        Me.SuspendLayout()
        '
        'btnMYOBSettings
        '
        Me.btnMYOBSettings.Location = New System.Drawing.Point(111, 100)
        Me.btnMYOBSettings.Size = New System.Drawing.Size(0, 0)
        Me.btnMYOBSettings.Visible = False
        '
        'btnParallelMYOBSettings
        '
        Me.btnParallelMYOBSettings.Location = New System.Drawing.Point(111, 100)
        Me.btnParallelMYOBSettings.Size = New System.Drawing.Size(0, 0)
        Me.btnParallelMYOBSettings.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(-430, -258)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(325, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = "CalveTo"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(193, 196)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 83
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nbtMYOBSettings
        '
        Me.nbtMYOBSettings.FlatAppearance.BorderSize = 0
        Me.nbtMYOBSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtMYOBSettings.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtMYOBSettings.Highlight = False
        Me.nbtMYOBSettings.InvertBorder = False
        Me.nbtMYOBSettings.Location = New System.Drawing.Point(59, 76)
        Me.nbtMYOBSettings.Name = "nbtMYOBSettings"
        Me.nbtMYOBSettings.OverrideButtonColours = False
        Me.nbtMYOBSettings.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtMYOBSettings.Size = New System.Drawing.Size(205, 33)
        Me.nbtMYOBSettings.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtMYOBSettings.TabIndex = 136
        Me.nbtMYOBSettings.Text = "Payroll Format MYOB"
        Me.nbtMYOBSettings.UseVisualStyleBackColor = False
        Me.nbtMYOBSettings.VeryRound = False
        '
        'nbtParalleMYOBSettings
        '
        Me.nbtParalleMYOBSettings.FlatAppearance.BorderSize = 0
        Me.nbtParalleMYOBSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtParalleMYOBSettings.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtParalleMYOBSettings.Highlight = False
        Me.nbtParalleMYOBSettings.InvertBorder = False
        Me.nbtParalleMYOBSettings.Location = New System.Drawing.Point(59, 128)
        Me.nbtParalleMYOBSettings.Name = "nbtParalleMYOBSettings"
        Me.nbtParalleMYOBSettings.OverrideButtonColours = False
        Me.nbtParalleMYOBSettings.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtParalleMYOBSettings.Size = New System.Drawing.Size(205, 33)
        Me.nbtParalleMYOBSettings.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtParalleMYOBSettings.TabIndex = 137
        Me.nbtParalleMYOBSettings.Text = "Parallel Run"
        Me.nbtParalleMYOBSettings.UseVisualStyleBackColor = False
        Me.nbtParalleMYOBSettings.VeryRound = False
        '
        'frmNewLookParallelPayrollChooser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(331, 255)
        Me.Controls.Add(Me.nbtParalleMYOBSettings)
        Me.Controls.Add(Me.nbtMYOBSettings)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookParallelPayrollChooser"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = "frmNewLookParallelPayrollChooser"
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.btnMYOBSettings, 0)
        Me.Controls.SetChildIndex(Me.btnParallelMYOBSettings, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtMYOBSettings, 0)
        Me.Controls.SetChildIndex(Me.nbtParalleMYOBSettings, 0)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctCalendar
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uctCalendar))
        Me._btnUpLarge = New System.Windows.Forms.Button()
        Me._btnDownLarge = New System.Windows.Forms.Button()
        Me._btnDownSmall = New System.Windows.Forms.Button()
        Me._btnUpSmall = New System.Windows.Forms.Button()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.ttcal = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        '_btnUpLarge
        '
        Me._btnUpLarge.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._btnUpLarge.Image = CType(resources.GetObject("btnUpLarge.Image"), System.Drawing.Image)
        Me._btnUpLarge.Location = New System.Drawing.Point(519, 90)
        Me._btnUpLarge.Name = "btnUpLarge"
        Me._btnUpLarge.Size = New System.Drawing.Size(32, 49)
        Me._btnUpLarge.TabIndex = 10
        Me._btnUpLarge.UseVisualStyleBackColor = True
        '
        '_btnDownLarge
        '
        Me._btnDownLarge.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._btnDownLarge.Image = CType(resources.GetObject("btnDownLarge.Image"), System.Drawing.Image)
        Me._btnDownLarge.Location = New System.Drawing.Point(519, 213)
        Me._btnDownLarge.Name = "btnDownLarge"
        Me._btnDownLarge.Size = New System.Drawing.Size(32, 49)
        Me._btnDownLarge.TabIndex = 9
        Me._btnDownLarge.UseVisualStyleBackColor = True
        '
        '_btnDownSmall
        '
        Me._btnDownSmall.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._btnDownSmall.Image = CType(resources.GetObject("btnDownSmall.Image"), System.Drawing.Image)
        Me._btnDownSmall.Location = New System.Drawing.Point(519, 179)
        Me._btnDownSmall.Name = "btnDownSmall"
        Me._btnDownSmall.Size = New System.Drawing.Size(32, 28)
        Me._btnDownSmall.TabIndex = 8
        Me._btnDownSmall.UseVisualStyleBackColor = True
        '
        '_btnUpSmall
        '
        Me._btnUpSmall.Anchor = System.Windows.Forms.AnchorStyles.None
        Me._btnUpSmall.Image = CType(resources.GetObject("btnUpSmall.Image"), System.Drawing.Image)
        Me._btnUpSmall.Location = New System.Drawing.Point(519, 145)
        Me._btnUpSmall.Name = "btnUpSmall"
        Me._btnUpSmall.Size = New System.Drawing.Size(32, 28)
        Me._btnUpSmall.TabIndex = 7
        Me._btnUpSmall.UseVisualStyleBackColor = True
        '
        'lblYear
        '
        Me.lblYear.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblYear.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblYear.Location = New System.Drawing.Point(0, 0)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(569, 23)
        Me.lblYear.TabIndex = 11
        Me.lblYear.Text = StringTable.StringTable.GetMessageText(305754)
        Me.lblYear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'uctCalendar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblYear)
        Me.Controls.Add(Me._btnUpLarge)
        Me.Controls.Add(Me._btnDownLarge)
        Me.Controls.Add(Me._btnDownSmall)
        Me.Controls.Add(Me._btnUpSmall)
        Me.DoubleBuffered = True
        Me.Name = "uctCalendar"
        Me.Size = New System.Drawing.Size(569, 353)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _btnUpLarge As System.Windows.Forms.Button
    Friend WithEvents _btnDownLarge As System.Windows.Forms.Button
    Friend WithEvents _btnDownSmall As System.Windows.Forms.Button
    Friend WithEvents _btnUpSmall As System.Windows.Forms.Button
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents ttcal As System.Windows.Forms.ToolTip

End Class
End Namespace

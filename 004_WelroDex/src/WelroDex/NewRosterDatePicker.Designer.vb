Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewRosterDatePicker
    Inherits System.Windows.Forms.UserControl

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

    Friend WithEvents pnlImage As System.Windows.Forms.Panel
    Friend WithEvents nlbStartDate As WelroDex.NewLabel
    Friend WithEvents nlbEndDate As WelroDex.NewLabel
    Friend WithEvents nlbDetail As WelroDex.NewLabel
    Friend WithEvents nlbView As WelroDex.NewLabel
    Friend WithEvents pbLocked As System.Windows.Forms.PictureBox
    Friend WithEvents pbPublished As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlImage = New System.Windows.Forms.Panel()
        Me.pbLocked = New System.Windows.Forms.PictureBox()
        Me.pbPublished = New System.Windows.Forms.PictureBox()
        Me.nlbDetail = New WelroDex.NewLabel()
        Me.nlbStartDate = New WelroDex.NewLabel()
        Me.nlbEndDate = New WelroDex.NewLabel()
        Me.nlbView = New WelroDex.NewLabel()
        CType(Me.pbLocked, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbPublished, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlImage
        '
        Me.pnlImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlImage.Location = New System.Drawing.Point(927, 10)
        Me.pnlImage.Name = Global.StringTable.StringTable.GetMessageText(328114)
        Me.pnlImage.Size = New System.Drawing.Size(20, 20)
        Me.pnlImage.TabIndex = 13
        '
        'pbLocked
        '
        Me.pbLocked.Image = Global.AppResources.ImageResources.Lock_Black
        Me.pbLocked.Location = New System.Drawing.Point(630, 9)
        Me.pbLocked.Name = "pbLocked"
        Me.pbLocked.Size = New System.Drawing.Size(20, 20)
        Me.pbLocked.TabIndex = 20
        Me.pbLocked.TabStop = False
        Me.pbLocked.Visible = False
        '
        'pbPublished
        '
        Me.pbPublished.Image = Global.AppResources.ImageResources.Lock_Black
        Me.pbPublished.Location = New System.Drawing.Point(742, 9)
        Me.pbPublished.Name = "pbPublished"
        Me.pbPublished.Size = New System.Drawing.Size(20, 20)
        Me.pbPublished.TabIndex = 21
        Me.pbPublished.TabStop = False
        Me.pbPublished.Visible = False
        '
        'nlbDetail
        '
        Me.nlbDetail.AutoSize = True
        Me.nlbDetail.Font = New System.Drawing.Font("Calibri", 9.74444!, System.Drawing.FontStyle.Italic)
        Me.nlbDetail.Location = New System.Drawing.Point(429, 12)
        Me.nlbDetail.Name = "nlbDetail"
        Me.nlbDetail.Size = New System.Drawing.Size(0, 18)
        Me.nlbDetail.TabIndex = 17
        '
        'nlbStartDate
        '
        Me.nlbStartDate.AutoSize = True
        Me.nlbStartDate.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.nlbStartDate.Location = New System.Drawing.Point(30, 9)
        Me.nlbStartDate.Name = "nlbStartDate"
        Me.nlbStartDate.Size = New System.Drawing.Size(73, 22)
        Me.nlbStartDate.TabIndex = 15
        Me.nlbStartDate.Text = "00/00/0000"
        Me.nlbStartDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'nlbEndDate
        '
        Me.nlbEndDate.AutoSize = True
        Me.nlbEndDate.Font = New System.Drawing.Font("Calibri", 12.0!)
        Me.nlbEndDate.Location = New System.Drawing.Point(230, 9)
        Me.nlbEndDate.Name = "nlbEndDate"
        Me.nlbEndDate.Size = New System.Drawing.Size(71, 22)
        Me.nlbEndDate.TabIndex = 16
        Me.nlbEndDate.Text = "00/00/0000"
        Me.nlbEndDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'nlbView
        '
        Me.nlbView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbView.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nlbView.ForeColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.nlbView.Location = New System.Drawing.Point(851, 3)
        Me.nlbView.Name = "nlbView"
        Me.nlbView.Size = New System.Drawing.Size(105, 34)
        Me.nlbView.TabIndex = 18
        Me.nlbView.Text = "View"
        Me.nlbView.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NewRosterDatePicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pbPublished)
        Me.Controls.Add(Me.pbLocked)
        Me.Controls.Add(Me.nlbDetail)
        Me.Controls.Add(Me.pnlImage)
        Me.Controls.Add(Me.nlbStartDate)
        Me.Controls.Add(Me.nlbEndDate)
        Me.Controls.Add(Me.nlbView)
        Me.Name = "NewRosterDatePicker"
        Me.Size = New System.Drawing.Size(961, 40)
        CType(Me.pbLocked, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbPublished, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace

Namespace WelroDex

    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class uctTreeList
        Inherits System.Windows.Forms.UserControl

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

            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uctTreeList))
            Me.lvwMain = New System.Windows.Forms.ListView()
            Me.imlMain = New System.Windows.Forms.ImageList(Me.components)
            Me.SuspendLayout()
            '
            'lvwMain
            '
            Me.lvwMain.BackColor = System.Drawing.SystemColors.Window
            Me.lvwMain.CheckBoxes = True
            Me.lvwMain.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lvwMain.FullRowSelect = True
            Me.lvwMain.GridLines = True
            Me.lvwMain.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.lvwMain.LabelWrap = False
            Me.lvwMain.Location = New System.Drawing.Point(0, 0)
            Me.lvwMain.Name = "lvwMain"
            Me.lvwMain.OwnerDraw = True
            Me.lvwMain.Size = New System.Drawing.Size(476, 304)
            Me.lvwMain.TabIndex = 0
            Me.lvwMain.UseCompatibleStateImageBehavior = False
            Me.lvwMain.View = System.Windows.Forms.View.Details
            '
            'imlMain
            '
            Me.imlMain.ImageStream = CType(resources.GetObject("imlMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.imlMain.TransparentColor = System.Drawing.Color.Transparent
            Me.imlMain.Images.SetKeyName(0, "")
            Me.imlMain.Images.SetKeyName(1, "")
            Me.imlMain.Images.SetKeyName(2, "")
            Me.imlMain.Images.SetKeyName(3, "")
            Me.imlMain.Images.SetKeyName(4, "")
            '
            'uctTreeList
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.lvwMain)
            Me.Name = "uctTreeList"
            Me.Size = New System.Drawing.Size(476, 304)
            Me.ResumeLayout(False)

        End Sub

        Private WithEvents lvwMain As System.Windows.Forms.ListView
        Private WithEvents imlMain As System.Windows.Forms.ImageList

    End Class

End Namespace

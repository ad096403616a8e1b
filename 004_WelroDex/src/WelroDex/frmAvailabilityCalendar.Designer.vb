Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAvailabilityCalendar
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
        Me._calMain = New WelroDex.uctCalendar()
        Me.butToday = New System.Windows.Forms.Button()
        Me.butClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        '_calMain
        '
        Me._calMain._DaysAcross = 14
        Me._calMain._DaysDown = 10
        Me._calMain._StartDate = New Date(2015, 11, 30, 12, 42, 19, 508)
        Me._calMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._calMain.DateFormat = "dd-MMM-yyyy"
        Me._calMain.Location = New System.Drawing.Point(13, 33)
        Me._calMain.Name = "_calMain"
        Me._calMain.Size = New System.Drawing.Size(697, 483)
        Me._calMain.TabIndex = 0
        '
        'butToday
        '
        Me.butToday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butToday.Location = New System.Drawing.Point(559, 21)
        Me.butToday.Name = "butToday"
        Me.butToday.Size = New System.Drawing.Size(111, 23)
        Me.butToday.TabIndex = 4
        Me.butToday.Text = "Jump to Today"
        Me.butToday.UseVisualStyleBackColor = True
        '
        'butClose
        '
        Me.butClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butClose.Location = New System.Drawing.Point(683, 522)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 23)
        Me.butClose.TabIndex = 5
        Me.butClose.Text = ""
        Me.butClose.UseVisualStyleBackColor = True
        '
        'frmAvailabilityCalendar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(770, 557)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.butToday)
        Me.Controls.Add(Me._calMain)
        Me.Name = "frmAvailabilityCalendar"
        Me.Text = "frmAvailabilityCalendar"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _calMain As uctCalendar
    Friend WithEvents butToday As System.Windows.Forms.Button
    Friend WithEvents butClose As System.Windows.Forms.Button
End Class
End Namespace

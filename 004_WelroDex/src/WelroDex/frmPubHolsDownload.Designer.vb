Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPubHolsDownload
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblResubmit = New System.Windows.Forms.Label()
        Me.btnACT = New System.Windows.Forms.Button()
        Me.btnWAPHWeekday = New System.Windows.Forms.Button()
        Me.btnWAPHWeekend = New System.Windows.Forms.Button()
        Me.btnVic = New System.Windows.Forms.Button()
        Me.btnTasExclRegatta = New System.Windows.Forms.Button()
        Me.btnTasInclRegatta = New System.Windows.Forms.Button()
        Me.btnSA = New System.Windows.Forms.Button()
        Me.btnQLDExclShow = New System.Windows.Forms.Button()
        Me.btnQLDInclShow = New System.Windows.Forms.Button()
        Me.btnNTTennant = New System.Windows.Forms.Button()
        Me.btnNTAlice = New System.Windows.Forms.Button()
        Me.btnNSW = New System.Windows.Forms.Button()
        Me.btnNZ = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(418, 495)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblResubmit
        '
        Me.lblResubmit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblResubmit.BackColor = System.Drawing.Color.White
        Me.lblResubmit.Font = New System.Drawing.Font("", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResubmit.Location = New System.Drawing.Point(-3, 1)
        Me.lblResubmit.Name = "lblResubmit"
        Me.lblResubmit.Size = New System.Drawing.Size(527, 36)
        Me.lblResubmit.TabIndex = 18
        Me.lblResubmit.Text = ""
        '
        'btnACT
        '
        Me.btnACT.Location = New System.Drawing.Point(16, 40)
        Me.btnACT.Name = "btnACT"
        Me.btnACT.Size = New System.Drawing.Size(469, 29)
        Me.btnACT.TabIndex = 31
        Me.btnACT.Tag = ""
        Me.btnACT.Text = "ACT Public Holidays"
        Me.btnACT.UseVisualStyleBackColor = True
        '
        'btnWAPHWeekday
        '
        Me.btnWAPHWeekday.Location = New System.Drawing.Point(16, 425)
        Me.btnWAPHWeekday.Name = "btnWAPHWeekday"
        Me.btnWAPHWeekday.Size = New System.Drawing.Size(469, 29)
        Me.btnWAPHWeekday.TabIndex = 30
        Me.btnWAPHWeekday.Tag = ""
        Me.btnWAPHWeekday.Text = "WAPH Weekday"
        Me.btnWAPHWeekday.UseVisualStyleBackColor = True
        '
        'btnWAPHWeekend
        '
        Me.btnWAPHWeekend.Location = New System.Drawing.Point(16, 390)
        Me.btnWAPHWeekend.Name = "btnWAPHWeekend"
        Me.btnWAPHWeekend.Size = New System.Drawing.Size(469, 29)
        Me.btnWAPHWeekend.TabIndex = 29
        Me.btnWAPHWeekend.Tag = ""
        Me.btnWAPHWeekend.Text = "WAPH Weekend"
        Me.btnWAPHWeekend.UseVisualStyleBackColor = True
        '
        'btnVic
        '
        Me.btnVic.Location = New System.Drawing.Point(16, 355)
        Me.btnVic.Name = "btnVic"
        Me.btnVic.Size = New System.Drawing.Size(469, 29)
        Me.btnVic.TabIndex = 28
        Me.btnVic.Tag = ""
        Me.btnVic.Text = "VIC Public Holidays"
        Me.btnVic.UseVisualStyleBackColor = True
        '
        'btnTasExclRegatta
        '
        Me.btnTasExclRegatta.Location = New System.Drawing.Point(16, 320)
        Me.btnTasExclRegatta.Name = "btnTasExclRegatta"
        Me.btnTasExclRegatta.Size = New System.Drawing.Size(469, 29)
        Me.btnTasExclRegatta.TabIndex = 27
        Me.btnTasExclRegatta.Tag = ""
        Me.btnTasExclRegatta.Text = "Tas - Excl Regatta and Show Days"
        Me.btnTasExclRegatta.UseVisualStyleBackColor = True
        '
        'btnTasInclRegatta
        '
        Me.btnTasInclRegatta.Location = New System.Drawing.Point(16, 285)
        Me.btnTasInclRegatta.Name = "btnTasInclRegatta"
        Me.btnTasInclRegatta.Size = New System.Drawing.Size(469, 29)
        Me.btnTasInclRegatta.TabIndex = 26
        Me.btnTasInclRegatta.Tag = ""
        Me.btnTasInclRegatta.Text = "Tas - Incl Regatta and Show Days"
        Me.btnTasInclRegatta.UseVisualStyleBackColor = True
        '
        'btnSA
        '
        Me.btnSA.Location = New System.Drawing.Point(16, 250)
        Me.btnSA.Name = "btnSA"
        Me.btnSA.Size = New System.Drawing.Size(469, 29)
        Me.btnSA.TabIndex = 25
        Me.btnSA.Tag = ""
        Me.btnSA.Text = "SA Public Holidays"
        Me.btnSA.UseVisualStyleBackColor = True
        '
        'btnQLDExclShow
        '
        Me.btnQLDExclShow.Location = New System.Drawing.Point(16, 215)
        Me.btnQLDExclShow.Name = "btnQLDExclShow"
        Me.btnQLDExclShow.Size = New System.Drawing.Size(469, 29)
        Me.btnQLDExclShow.TabIndex = 24
        Me.btnQLDExclShow.Tag = ""
        Me.btnQLDExclShow.Text = "Qld except Gold Coast and Show Days"
        Me.btnQLDExclShow.UseVisualStyleBackColor = True
        '
        'btnQLDInclShow
        '
        Me.btnQLDInclShow.Location = New System.Drawing.Point(16, 180)
        Me.btnQLDInclShow.Name = "btnQLDInclShow"
        Me.btnQLDInclShow.Size = New System.Drawing.Size(469, 29)
        Me.btnQLDInclShow.TabIndex = 23
        Me.btnQLDInclShow.Tag = ""
        Me.btnQLDInclShow.Text = "Qld Inc Gold Coast and Show Days"
        Me.btnQLDInclShow.UseVisualStyleBackColor = True
        '
        'btnNTTennant
        '
        Me.btnNTTennant.Location = New System.Drawing.Point(16, 145)
        Me.btnNTTennant.Name = "btnNTTennant"
        Me.btnNTTennant.Size = New System.Drawing.Size(469, 29)
        Me.btnNTTennant.TabIndex = 22
        Me.btnNTTennant.Tag = ""
        Me.btnNTTennant.Text = "NT Tennant Creek and Elliott"
        Me.btnNTTennant.UseVisualStyleBackColor = True
        '
        'btnNTAlice
        '
        Me.btnNTAlice.Location = New System.Drawing.Point(16, 110)
        Me.btnNTAlice.Name = "btnNTAlice"
        Me.btnNTAlice.Size = New System.Drawing.Size(469, 29)
        Me.btnNTAlice.TabIndex = 21
        Me.btnNTAlice.Tag = ""
        Me.btnNTAlice.Text = "NT Alice Springs"
        Me.btnNTAlice.UseVisualStyleBackColor = True
        '
        'btnNSW
        '
        Me.btnNSW.Location = New System.Drawing.Point(16, 75)
        Me.btnNSW.Name = "btnNSW"
        Me.btnNSW.Size = New System.Drawing.Size(469, 29)
        Me.btnNSW.TabIndex = 20
        Me.btnNSW.Tag = ""
        Me.btnNSW.Text = "NSW Fixed Public Holidays"
        Me.btnNSW.UseVisualStyleBackColor = True
        '
        'btnNZ
        '
        Me.btnNZ.Location = New System.Drawing.Point(16, 460)
        Me.btnNZ.Name = "btnNZ"
        Me.btnNZ.Size = New System.Drawing.Size(469, 29)
        Me.btnNZ.TabIndex = 32
        Me.btnNZ.Tag = ""
        Me.btnNZ.Text = "NZ Public Holidays"
        Me.btnNZ.UseVisualStyleBackColor = True
        '
        'frmPubHolsDownload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(505, 524)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnNZ)
        Me.Controls.Add(Me.btnACT)
        Me.Controls.Add(Me.btnWAPHWeekday)
        Me.Controls.Add(Me.btnWAPHWeekend)
        Me.Controls.Add(Me.btnVic)
        Me.Controls.Add(Me.btnTasExclRegatta)
        Me.Controls.Add(Me.btnTasInclRegatta)
        Me.Controls.Add(Me.btnSA)
        Me.Controls.Add(Me.btnQLDExclShow)
        Me.Controls.Add(Me.btnQLDInclShow)
        Me.Controls.Add(Me.btnNTTennant)
        Me.Controls.Add(Me.btnNTAlice)
        Me.Controls.Add(Me.btnNSW)
        Me.Controls.Add(Me.lblResubmit)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPubHolsDownload"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Download Public Holidays"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents lblResubmit As System.Windows.Forms.Label
    Public WithEvents btnACT As System.Windows.Forms.Button
    Public WithEvents btnWAPHWeekday As System.Windows.Forms.Button
    Public WithEvents btnWAPHWeekend As System.Windows.Forms.Button
    Public WithEvents btnVic As System.Windows.Forms.Button
    Public WithEvents btnTasExclRegatta As System.Windows.Forms.Button
    Public WithEvents btnTasInclRegatta As System.Windows.Forms.Button
    Public WithEvents btnSA As System.Windows.Forms.Button
    Public WithEvents btnQLDExclShow As System.Windows.Forms.Button
    Public WithEvents btnQLDInclShow As System.Windows.Forms.Button
    Public WithEvents btnNTTennant As System.Windows.Forms.Button
    Public WithEvents btnNTAlice As System.Windows.Forms.Button
    Public WithEvents btnNSW As System.Windows.Forms.Button
    Public WithEvents btnNZ As System.Windows.Forms.Button

End Class
End Namespace

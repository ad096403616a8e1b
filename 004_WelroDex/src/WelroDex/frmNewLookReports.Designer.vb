Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookReports : Inherits WelroDex.frmConsolidatedReports2

    'Required by the Windows Form Designer
    Private Components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Components IsNot Nothing Then
                    Components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents pnlMain As Panel
    Friend WithEvents pnlTop As Panel
    Friend WithEvents pnlBelowTop As Panel
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nlpReports As Panel
    Friend WithEvents nbtReport_0 As WelroDex.NewButton
    Friend WithEvents nbtReport_19 As WelroDex.NewButton
    Friend WithEvents nbtReport_17 As WelroDex.NewButton
    Friend WithEvents nbtReport_15 As WelroDex.NewButton
    Friend WithEvents nbtReport_13 As WelroDex.NewButton
    Friend WithEvents nbtReport_11 As WelroDex.NewButton
    Friend WithEvents nbtReport_9 As WelroDex.NewButton
    Friend WithEvents nbtReport_7 As WelroDex.NewButton
    Friend WithEvents nbtReport_5 As WelroDex.NewButton
    Friend WithEvents nbtReport_3 As WelroDex.NewButton
    Friend WithEvents nbtReport_1 As WelroDex.NewButton
    Friend WithEvents nbtReport_18 As WelroDex.NewButton
    Friend WithEvents nbtReport_16 As WelroDex.NewButton
    Friend WithEvents nbtReport_14 As WelroDex.NewButton
    Friend WithEvents nbtReport_12 As WelroDex.NewButton
    Friend WithEvents nbtReport_10 As WelroDex.NewButton
    Friend WithEvents nbtReport_8 As WelroDex.NewButton
    Friend WithEvents nbtReport_6 As WelroDex.NewButton
    Friend WithEvents nbtReport_4 As WelroDex.NewButton
    Friend WithEvents nbtReport_2 As WelroDex.NewButton
    Friend WithEvents NewButton1 As WelroDex.NewButton
    Friend WithEvents ntbSearch As WelroDex.NewTextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub BuildLayout()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.pnlBelowTop = New System.Windows.Forms.Panel()
        Me.nssMain = New ClientControls.ButtonListPanel()
        Me.nlpReports = New System.Windows.Forms.Panel()
        Me.nbtReport_0 = New WelroDex.NewButton()
        Me.nbtReport_1 = New WelroDex.NewButton()
        Me.nbtReport_2 = New WelroDex.NewButton()
        Me.nbtReport_3 = New WelroDex.NewButton()
        Me.nbtReport_4 = New WelroDex.NewButton()
        Me.nbtReport_5 = New WelroDex.NewButton()
        Me.nbtReport_6 = New WelroDex.NewButton()
        Me.nbtReport_7 = New WelroDex.NewButton()
        Me.nbtReport_8 = New WelroDex.NewButton()
        Me.nbtReport_9 = New WelroDex.NewButton()
        Me.nbtReport_10 = New WelroDex.NewButton()
        Me.nbtReport_11 = New WelroDex.NewButton()
        Me.nbtReport_12 = New WelroDex.NewButton()
        Me.nbtReport_13 = New WelroDex.NewButton()
        Me.nbtReport_14 = New WelroDex.NewButton()
        Me.nbtReport_15 = New WelroDex.NewButton()
        Me.nbtReport_16 = New WelroDex.NewButton()
        Me.nbtReport_17 = New WelroDex.NewButton()
        Me.nbtReport_18 = New WelroDex.NewButton()
        Me.nbtReport_19 = New WelroDex.NewButton()
        Me.NewButton1 = New WelroDex.NewButton()
        Me.ntbSearch = New WelroDex.NewTextBox()
        Me.pnlMain.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.nlpReports.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.nlpReports)
        Me.pnlMain.Controls.Add(Me.pnlBelowTop)
        Me.pnlMain.Controls.Add(Me.pnlTop)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(10)
        Me.pnlMain.Size = New System.Drawing.Size(1000, 700)
        Me.pnlMain.TabIndex = 0
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.nssMain)
        Me.pnlTop.Controls.Add(Me.ntbSearch)
        Me.pnlTop.Controls.Add(Me.NewButton1)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(10, 10)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(980, 50)
        Me.pnlTop.TabIndex = 0
        '
        'nssMain
        '
        Me.nssMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nssMain.BackColor = System.Drawing.Color.White
        Me.nssMain.Location = New System.Drawing.Point(5, 5)
        Me.nssMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.nssMain.Name = "nssMain"
        Me.nssMain.Size = New System.Drawing.Size(680, 40)
        Me.nssMain.TabIndex = 0
        '
        'ntbSearch
        '
        Me.ntbSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ntbSearch.Location = New System.Drawing.Point(695, 10)
        Me.ntbSearch.Name = "ntbSearch"
        Me.ntbSearch.Size = New System.Drawing.Size(200, 30)
        Me.ntbSearch.TabIndex = 1
        '
        'NewButton1
        '
        Me.NewButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewButton1.Location = New System.Drawing.Point(900, 10)
        Me.NewButton1.Name = "NewButton1"
        Me.NewButton1.Size = New System.Drawing.Size(75, 30)
        Me.NewButton1.TabIndex = 2
        '
        'pnlBelowTop
        '
        Me.pnlBelowTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBelowTop.Location = New System.Drawing.Point(10, 60)
        Me.pnlBelowTop.Name = "pnlBelowTop"
        Me.pnlBelowTop.Size = New System.Drawing.Size(980, 10)
        Me.pnlBelowTop.TabIndex = 1
        '
        'nlpReports
        '
        Me.nlpReports.Controls.Add(Me.nbtReport_0)
        Me.nlpReports.Controls.Add(Me.nbtReport_1)
        Me.nlpReports.Controls.Add(Me.nbtReport_2)
        Me.nlpReports.Controls.Add(Me.nbtReport_3)
        Me.nlpReports.Controls.Add(Me.nbtReport_4)
        Me.nlpReports.Controls.Add(Me.nbtReport_5)
        Me.nlpReports.Controls.Add(Me.nbtReport_6)
        Me.nlpReports.Controls.Add(Me.nbtReport_7)
        Me.nlpReports.Controls.Add(Me.nbtReport_8)
        Me.nlpReports.Controls.Add(Me.nbtReport_9)
        Me.nlpReports.Controls.Add(Me.nbtReport_10)
        Me.nlpReports.Controls.Add(Me.nbtReport_11)
        Me.nlpReports.Controls.Add(Me.nbtReport_12)
        Me.nlpReports.Controls.Add(Me.nbtReport_13)
        Me.nlpReports.Controls.Add(Me.nbtReport_14)
        Me.nlpReports.Controls.Add(Me.nbtReport_15)
        Me.nlpReports.Controls.Add(Me.nbtReport_16)
        Me.nlpReports.Controls.Add(Me.nbtReport_17)
        Me.nlpReports.Controls.Add(Me.nbtReport_18)
        Me.nlpReports.Controls.Add(Me.nbtReport_19)
        Me.nlpReports.AutoScroll = True
        Me.nlpReports.BackColor = System.Drawing.Color.White
        Me.nlpReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpReports.Location = New System.Drawing.Point(10, 70)
        Me.nlpReports.Name = "nlpReports"
        Me.nlpReports.Size = New System.Drawing.Size(980, 620)
        Me.nlpReports.TabIndex = 2
        '
        'nbtReport_0
        '
        Me.nbtReport_0.Location = New System.Drawing.Point(20, 20)
        Me.nbtReport_0.Name = "nbtReport_0"
        Me.nbtReport_0.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_0.TabIndex = 0
        Me.nbtReport_0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_0.Visible = False
        '
        'nbtReport_1
        '
        Me.nbtReport_1.Location = New System.Drawing.Point(500, 20)
        Me.nbtReport_1.Name = "nbtReport_1"
        Me.nbtReport_1.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_1.TabIndex = 1
        Me.nbtReport_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_1.Visible = False
        '
        'nbtReport_2
        '
        Me.nbtReport_2.Location = New System.Drawing.Point(20, 70)
        Me.nbtReport_2.Name = "nbtReport_2"
        Me.nbtReport_2.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_2.TabIndex = 2
        Me.nbtReport_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_2.Visible = False
        '
        'nbtReport_3
        '
        Me.nbtReport_3.Location = New System.Drawing.Point(500, 70)
        Me.nbtReport_3.Name = "nbtReport_3"
        Me.nbtReport_3.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_3.TabIndex = 3
        Me.nbtReport_3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_3.Visible = False
        '
        'nbtReport_4
        '
        Me.nbtReport_4.Location = New System.Drawing.Point(20, 120)
        Me.nbtReport_4.Name = "nbtReport_4"
        Me.nbtReport_4.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_4.TabIndex = 4
        Me.nbtReport_4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_4.Visible = False
        '
        'nbtReport_5
        '
        Me.nbtReport_5.Location = New System.Drawing.Point(500, 120)
        Me.nbtReport_5.Name = "nbtReport_5"
        Me.nbtReport_5.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_5.TabIndex = 5
        Me.nbtReport_5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_5.Visible = False
        '
        'nbtReport_6
        '
        Me.nbtReport_6.Location = New System.Drawing.Point(20, 170)
        Me.nbtReport_6.Name = "nbtReport_6"
        Me.nbtReport_6.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_6.TabIndex = 6
        Me.nbtReport_6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_6.Visible = False
        '
        'nbtReport_7
        '
        Me.nbtReport_7.Location = New System.Drawing.Point(500, 170)
        Me.nbtReport_7.Name = "nbtReport_7"
        Me.nbtReport_7.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_7.TabIndex = 7
        Me.nbtReport_7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_7.Visible = False
        '
        'nbtReport_8
        '
        Me.nbtReport_8.Location = New System.Drawing.Point(20, 220)
        Me.nbtReport_8.Name = "nbtReport_8"
        Me.nbtReport_8.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_8.TabIndex = 8
        Me.nbtReport_8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_8.Visible = False
        '
        'nbtReport_9
        '
        Me.nbtReport_9.Location = New System.Drawing.Point(500, 220)
        Me.nbtReport_9.Name = "nbtReport_9"
        Me.nbtReport_9.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_9.TabIndex = 9
        Me.nbtReport_9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_9.Visible = False
        '
        'nbtReport_10
        '
        Me.nbtReport_10.Location = New System.Drawing.Point(20, 270)
        Me.nbtReport_10.Name = "nbtReport_10"
        Me.nbtReport_10.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_10.TabIndex = 10
        Me.nbtReport_10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_10.Visible = False
        '
        'nbtReport_11
        '
        Me.nbtReport_11.Location = New System.Drawing.Point(500, 270)
        Me.nbtReport_11.Name = "nbtReport_11"
        Me.nbtReport_11.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_11.TabIndex = 11
        Me.nbtReport_11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_11.Visible = False
        '
        'nbtReport_12
        '
        Me.nbtReport_12.Location = New System.Drawing.Point(20, 320)
        Me.nbtReport_12.Name = "nbtReport_12"
        Me.nbtReport_12.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_12.TabIndex = 12
        Me.nbtReport_12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_12.Visible = False
        '
        'nbtReport_13
        '
        Me.nbtReport_13.Location = New System.Drawing.Point(500, 320)
        Me.nbtReport_13.Name = "nbtReport_13"
        Me.nbtReport_13.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_13.TabIndex = 13
        Me.nbtReport_13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_13.Visible = False
        '
        'nbtReport_14
        '
        Me.nbtReport_14.Location = New System.Drawing.Point(20, 370)
        Me.nbtReport_14.Name = "nbtReport_14"
        Me.nbtReport_14.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_14.TabIndex = 14
        Me.nbtReport_14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_14.Visible = False
        '
        'nbtReport_15
        '
        Me.nbtReport_15.Location = New System.Drawing.Point(500, 370)
        Me.nbtReport_15.Name = "nbtReport_15"
        Me.nbtReport_15.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_15.TabIndex = 15
        Me.nbtReport_15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_15.Visible = False
        '
        'nbtReport_16
        '
        Me.nbtReport_16.Location = New System.Drawing.Point(20, 420)
        Me.nbtReport_16.Name = "nbtReport_16"
        Me.nbtReport_16.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_16.TabIndex = 16
        Me.nbtReport_16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_16.Visible = False
        '
        'nbtReport_17
        '
        Me.nbtReport_17.Location = New System.Drawing.Point(500, 420)
        Me.nbtReport_17.Name = "nbtReport_17"
        Me.nbtReport_17.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_17.TabIndex = 17
        Me.nbtReport_17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_17.Visible = False
        '
        'nbtReport_18
        '
        Me.nbtReport_18.Location = New System.Drawing.Point(20, 470)
        Me.nbtReport_18.Name = "nbtReport_18"
        Me.nbtReport_18.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_18.TabIndex = 18
        Me.nbtReport_18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_18.Visible = False
        '
        'nbtReport_19
        '
        Me.nbtReport_19.Location = New System.Drawing.Point(500, 470)
        Me.nbtReport_19.Name = "nbtReport_19"
        Me.nbtReport_19.Size = New System.Drawing.Size(460, 40)
        Me.nbtReport_19.TabIndex = 19
        Me.nbtReport_19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.nbtReport_19.Visible = False
        '
        'frmNewLookReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.pnlMain)
        Me.Name = "frmNewLookReports"
        Me.nlpReports.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace

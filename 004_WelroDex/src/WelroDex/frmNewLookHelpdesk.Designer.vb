Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookHelpdesk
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookHelpdesk))
        Me.pnlNumbers = New System.Windows.Forms.Panel()
        Me.lblPubHols = New System.Windows.Forms.Label()
        Me.lblno2 = New WelroDex.NewLabel()
        Me.lblno1 = New WelroDex.NewLabel()
        Me.lblClosedAlert = New WelroDex.NewLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.nllblhdstatus = New WelroDex.NewLabel()
        Me.lblopenclose = New WelroDex.NewLabel()
        Me.tmrHD = New System.Windows.Forms.Timer(Me.components)
        Me.lblAppTitle = New WelroDex.NewLabel()
        Me.btnClose = New WelroDex.NewButton()
        Me.nlbtnEmailHelpdesk = New WelroDex.NewButton()
        Me.nlbtnRemoteAssistance = New WelroDex.NewButton()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.lblcurrentTime = New WelroDex.NewLabel()
        Me.nllblOpen = New WelroDex.NewLabel()
        Me.lblLocationName = New WelroDex.NewLabel()
        Me.nlbtnUnattendedAccess = New WelroDex.NewButton()
        Me.btnOpenWiki = New WelroDex.NewButton()
        Me.pnlNumbers.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlNumbers
        '
        Me.pnlNumbers.Controls.Add(Me.lblPubHols)
        Me.pnlNumbers.Controls.Add(Me.lblno2)
        Me.pnlNumbers.Controls.Add(Me.lblno1)
        Me.pnlNumbers.Controls.Add(Me.lblClosedAlert)
        Me.pnlNumbers.Location = New System.Drawing.Point(15, 365)
        Me.pnlNumbers.Name = "pnlNumbers"
        Me.pnlNumbers.Padding = New System.Windows.Forms.Padding(10, 20, 0, 0)
        Me.pnlNumbers.Size = New System.Drawing.Size(659, 154)
        Me.pnlNumbers.TabIndex = 4
        '
        'lblPubHols
        '
        Me.lblPubHols.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPubHols.Font = New System.Drawing.Font("Segoe UI Semibold", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblPubHols.ForeColor = System.Drawing.Color.Red
        Me.lblPubHols.Location = New System.Drawing.Point(10, 154)
        Me.lblPubHols.Name = "lblPubHols"
        Me.lblPubHols.Size = New System.Drawing.Size(649, 45)
        Me.lblPubHols.TabIndex = 144
        Me.lblPubHols.Text = StringTable.StringTable.GetMessageText(38896)
        Me.lblPubHols.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblno2
        '
        Me.lblno2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblno2.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblno2.Location = New System.Drawing.Point(10, 119)
        Me.lblno2.Margin = New System.Windows.Forms.Padding(3, 20, 3, 0)
        Me.lblno2.Name = "lblno2"
        Me.lblno2.Size = New System.Drawing.Size(649, 35)
        Me.lblno2.TabIndex = 5
        Me.lblno2.Tag = ""
        Me.lblno2.Text = StringTable.StringTable.GetMessageText(866330)
        '
        'lblno1
        '
        Me.lblno1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblno1.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblno1.Location = New System.Drawing.Point(10, 83)
        Me.lblno1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 20)
        Me.lblno1.Name = "lblno1"
        Me.lblno1.Size = New System.Drawing.Size(649, 36)
        Me.lblno1.TabIndex = 4
        Me.lblno1.Tag = ""
        Me.lblno1.Text = StringTable.StringTable.GetMessageText(866350)
        '
        'lblClosedAlert
        '
        Me.lblClosedAlert.AutoSize = True
        Me.lblClosedAlert.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblClosedAlert.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblClosedAlert.Location = New System.Drawing.Point(10, 20)
        Me.lblClosedAlert.Margin = New System.Windows.Forms.Padding(3, 0, 3, 20)
        Me.lblClosedAlert.Name = "lblClosedAlert"
        Me.lblClosedAlert.Size = New System.Drawing.Size(575, 63)
        Me.lblClosedAlert.TabIndex = 6
        Me.lblClosedAlert.Tag = ""
        Me.lblClosedAlert.Text = StringTable.StringTable.GetMessageText(866402)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.nllblhdstatus)
        Me.Panel1.Controls.Add(Me.lblopenclose)
        Me.Panel1.Location = New System.Drawing.Point(18, 256)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(659, 42)
        Me.Panel1.TabIndex = 145
        '
        'nllblhdstatus
        '
        Me.nllblhdstatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nllblhdstatus.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold)
        Me.nllblhdstatus.Location = New System.Drawing.Point(241, 0)
        Me.nllblhdstatus.Name = "nllblhdstatus"
        Me.nllblhdstatus.Size = New System.Drawing.Size(418, 42)
        Me.nllblhdstatus.TabIndex = 4
        Me.nllblhdstatus.Tag = "Closed"
        Me.nllblhdstatus.Text = StringTable.StringTable.GetMessageText(866772)
        Me.nllblhdstatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblopenclose
        '
        Me.lblopenclose.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblopenclose.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblopenclose.Location = New System.Drawing.Point(0, 0)
        Me.lblopenclose.Name = "lblopenclose"
        Me.lblopenclose.Size = New System.Drawing.Size(241, 42)
        Me.lblopenclose.TabIndex = 3
        Me.lblopenclose.Tag = "Closed"
        Me.lblopenclose.Text = StringTable.StringTable.GetMessageText(866826)
        Me.lblopenclose.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tmrHD
        '
        Me.tmrHD.Interval = 10000
        '
        'lblAppTitle
        '
        Me.lblAppTitle.AutoSize = True
        Me.lblAppTitle.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblAppTitle.Location = New System.Drawing.Point(18, 564)
        Me.lblAppTitle.Name = "lblAppTitle"
        Me.lblAppTitle.Size = New System.Drawing.Size(81, 18)
        Me.lblAppTitle.TabIndex = 147
        Me.lblAppTitle.Text = StringTable.StringTable.GetMessageText(35434)
        '
        'btnClose
        '
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Highlight = False
        Me.btnClose.InvertBorder = False
        Me.btnClose.Location = New System.Drawing.Point(562, 535)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.OverrideButtonColours = False
        Me.btnClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnClose.Size = New System.Drawing.Size(115, 33)
        Me.btnClose.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.btnClose.TabIndex = 146
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.VeryRound = False
        '
        'nlbtnEmailHelpdesk
        '
        Me.nlbtnEmailHelpdesk.FlatAppearance.BorderSize = 0
        Me.nlbtnEmailHelpdesk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnEmailHelpdesk.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnEmailHelpdesk.Highlight = False
        Me.nlbtnEmailHelpdesk.InvertBorder = False
        Me.nlbtnEmailHelpdesk.Location = New System.Drawing.Point(18, 157)
        Me.nlbtnEmailHelpdesk.Name = "nlbtnEmailHelpdesk"
        Me.nlbtnEmailHelpdesk.OverrideButtonColours = False
        Me.nlbtnEmailHelpdesk.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnEmailHelpdesk.Size = New System.Drawing.Size(202, 33)
        Me.nlbtnEmailHelpdesk.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnEmailHelpdesk.TabIndex = 2
        Me.nlbtnEmailHelpdesk.Text = "Request Assistance"
        Me.nlbtnEmailHelpdesk.UseVisualStyleBackColor = False
        Me.nlbtnEmailHelpdesk.VeryRound = False
        '
        'nlbtnRemoteAssistance
        '
        Me.nlbtnRemoteAssistance.FlatAppearance.BorderSize = 0
        Me.nlbtnRemoteAssistance.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnRemoteAssistance.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnRemoteAssistance.Highlight = False
        Me.nlbtnRemoteAssistance.InvertBorder = False
        Me.nlbtnRemoteAssistance.Location = New System.Drawing.Point(18, 107)
        Me.nlbtnRemoteAssistance.Name = "nlbtnRemoteAssistance"
        Me.nlbtnRemoteAssistance.OverrideButtonColours = False
        Me.nlbtnRemoteAssistance.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnRemoteAssistance.Size = New System.Drawing.Size(202, 33)
        Me.nlbtnRemoteAssistance.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnRemoteAssistance.TabIndex = 1
        Me.nlbtnRemoteAssistance.Text = "Remote Assistance"
        Me.nlbtnRemoteAssistance.UseVisualStyleBackColor = False
        Me.nlbtnRemoteAssistance.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(693, 96)
        Me.NewTitleBar1.TabIndex = 0
        Me.NewTitleBar1.Text = "Helpdesk"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'lblcurrentTime
        '
        Me.lblcurrentTime.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblcurrentTime.Location = New System.Drawing.Point(18, 324)
        Me.lblcurrentTime.Name = "lblcurrentTime"
        Me.lblcurrentTime.Size = New System.Drawing.Size(615, 26)
        Me.lblcurrentTime.TabIndex = 148
        Me.lblcurrentTime.Tag = ""
        Me.lblcurrentTime.Text = StringTable.StringTable.GetMessageText(867118)
        Me.lblcurrentTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nllblOpen
        '
        Me.nllblOpen.AutoSize = True
        Me.nllblOpen.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblOpen.Location = New System.Drawing.Point(18, 301)
        Me.nllblOpen.Name = "nllblOpen"
        Me.nllblOpen.Size = New System.Drawing.Size(81, 18)
        Me.nllblOpen.TabIndex = 149
        Me.nllblOpen.Text = StringTable.StringTable.GetMessageText(35434)
        '
        'lblLocationName
        '
        Me.lblLocationName.AutoSize = True
        Me.lblLocationName.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.lblLocationName.Location = New System.Drawing.Point(18, 537)
        Me.lblLocationName.Name = "lblLocationName"
        Me.lblLocationName.Size = New System.Drawing.Size(81, 18)
        Me.lblLocationName.TabIndex = 150
        Me.lblLocationName.Text = StringTable.StringTable.GetMessageText(35434)
        '
        'nlbtnUnattendedAccess
        '
        Me.nlbtnUnattendedAccess.FlatAppearance.BorderSize = 0
        Me.nlbtnUnattendedAccess.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnUnattendedAccess.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnUnattendedAccess.Highlight = False
        Me.nlbtnUnattendedAccess.InvertBorder = False
        Me.nlbtnUnattendedAccess.Location = New System.Drawing.Point(18, 107)
        Me.nlbtnUnattendedAccess.Name = "nlbtnUnattendedAccess"
        Me.nlbtnUnattendedAccess.OverrideButtonColours = False
        Me.nlbtnUnattendedAccess.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnUnattendedAccess.Size = New System.Drawing.Size(202, 33)
        Me.nlbtnUnattendedAccess.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnUnattendedAccess.TabIndex = 151
        Me.nlbtnUnattendedAccess.Text = "Unattended Access"
        Me.nlbtnUnattendedAccess.UseVisualStyleBackColor = False
        Me.nlbtnUnattendedAccess.VeryRound = False
        Me.nlbtnUnattendedAccess.Visible = False
        '
        'btnOpenWiki
        '
        Me.btnOpenWiki.FlatAppearance.BorderSize = 0
        Me.btnOpenWiki.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpenWiki.Font = New System.Drawing.Font("Tahoma", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.btnOpenWiki.Highlight = False
        Me.btnOpenWiki.InvertBorder = False
        Me.btnOpenWiki.Location = New System.Drawing.Point(18, 205)
        Me.btnOpenWiki.Name = "btnOpenWiki"
        Me.btnOpenWiki.OverrideButtonColours = False
        Me.btnOpenWiki.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.btnOpenWiki.Size = New System.Drawing.Size(202, 33)
        Me.btnOpenWiki.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.btnOpenWiki.TabIndex = 152
        Me.btnOpenWiki.Text = "How To"
        Me.btnOpenWiki.UseVisualStyleBackColor = False
        Me.btnOpenWiki.VeryRound = False
        '
        'frmNewLookHelpdesk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(699, 604)
        Me.Controls.Add(Me.btnOpenWiki)
        Me.Controls.Add(Me.lblLocationName)
        Me.Controls.Add(Me.nllblOpen)
        Me.Controls.Add(Me.lblcurrentTime)
        Me.Controls.Add(Me.lblAppTitle)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlNumbers)
        Me.Controls.Add(Me.nlbtnEmailHelpdesk)
        Me.Controls.Add(Me.nlbtnRemoteAssistance)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlbtnUnattendedAccess)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookHelpdesk"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Helpdesk"
        Me.pnlNumbers.ResumeLayout(False)
        Me.pnlNumbers.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlbtnRemoteAssistance As WelroDex.NewButton
    Friend WithEvents nlbtnEmailHelpdesk As WelroDex.NewButton
    Friend WithEvents lblopenclose As WelroDex.NewLabel
    Friend WithEvents pnlNumbers As System.Windows.Forms.Panel
    Friend WithEvents lblno1 As WelroDex.NewLabel
    Friend WithEvents lblno2 As WelroDex.NewLabel
    Friend WithEvents lblPubHols As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents nllblhdstatus As WelroDex.NewLabel
    Friend WithEvents btnClose As WelroDex.NewButton
    Friend WithEvents tmrHD As System.Windows.Forms.Timer
    Friend WithEvents lblClosedAlert As WelroDex.NewLabel
    Friend WithEvents lblAppTitle As WelroDex.NewLabel
    Friend WithEvents lblcurrentTime As WelroDex.NewLabel
    Friend WithEvents nllblOpen As WelroDex.NewLabel
    Friend WithEvents lblLocationName As WelroDex.NewLabel
    Friend WithEvents nlbtnUnattendedAccess As WelroDex.NewButton
    Friend WithEvents btnOpenWiki As WelroDex.NewButton
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSMSSend
    Inherits frmSMSSend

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSMSSend))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nlPnlMessage = New System.Windows.Forms.Panel()
        Me.nllblLeft = New WelroDex.NewLabel()
        Me.nllblNoMessages = New WelroDex.NewLabel()
        Me.nltxtMessage = New WelroDex.NewTextBox()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nlpnlbuttons = New System.Windows.Forms.Panel()
        Me.chkSelAll = New WelroDex.NewCheckBox()
        Me.nllblInstruct = New System.Windows.Forms.Label()
        Me.nlpnlstaff = New System.Windows.Forms.Panel()
        Me.nllvwmain = New WelroDex.NewListView()
        Me.nlpnldepts = New System.Windows.Forms.Panel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.cboDepartments = New WelroDex.NewCombo()
        Me.pnlDates = New System.Windows.Forms.Panel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.nlCBORoster = New WelroDex.NewCombo()
        Me.NewLabel4 = New WelroDex.NewLabel()
        Me.nlCBOPublishDate = New WelroDex.NewCombo()
        Me.pnlMessage.SuspendLayout()
        Me.pnlRoster.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlDepts.SuspendLayout()
        Me.nlPnlMessage.SuspendLayout()
        Me.nlpnlbuttons.SuspendLayout()
        Me.nlpnlstaff.SuspendLayout()
        Me.nlpnldepts.SuspendLayout()
        Me.pnlDates.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSelNone
        '
        Me.btnSelNone.Location = New System.Drawing.Point(100, 100)
        Me.btnSelNone.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelNone.Size = New System.Drawing.Size(0, 0)
        Me.btnSelNone.Visible = False
        '
        'txtMessage
        '
        Me.txtMessage.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMessage.Size = New System.Drawing.Size(291, 79)
        '
        'lblInstruct
        '
        Me.lblInstruct.AutoSize = False
        Me.lblInstruct.Location = New System.Drawing.Point(-10, -10)
        Me.lblInstruct.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblInstruct.Size = New System.Drawing.Size(10, 10)
        Me.lblInstruct.Visible = False
        '
        'pnlMessage
        '
        Me.pnlMessage.Location = New System.Drawing.Point(-100, -100)
        Me.pnlMessage.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlMessage.Size = New System.Drawing.Size(10, 10)
        Me.pnlMessage.Visible = False
        '
        'pnlRoster
        '
        Me.pnlRoster.Location = New System.Drawing.Point(100, 100)
        Me.pnlRoster.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlRoster.Size = New System.Drawing.Size(0, 0)
        Me.pnlRoster.Visible = False
        '
        'cboRoster
        '
        Me.cboRoster.Margin = New System.Windows.Forms.Padding(2)
        '
        'btnSelAll
        '
        Me.btnSelAll.Location = New System.Drawing.Point(100, 100)
        Me.btnSelAll.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSelAll.Size = New System.Drawing.Size(0, 0)
        Me.btnSelAll.Visible = False
        '
        'lvwMain
        '
        Me.lvwMain.Margin = New System.Windows.Forms.Padding(4)
        Me.lvwMain.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOK.Size = New System.Drawing.Size(0, 0)
        Me.btnOK.Visible = False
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
        Me.NewTitleBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "NewTitleBar1"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(668, 19)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "nbtDone"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(537, 19)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "nbtCancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nlPnlMessage
        '
        Me.nlPnlMessage.Controls.Add(Me.nllblLeft)
        Me.nlPnlMessage.Controls.Add(Me.nllblNoMessages)
        Me.nlPnlMessage.Controls.Add(Me.nltxtMessage)
        Me.nlPnlMessage.Controls.Add(Me.NewLabel1)
        Me.nlPnlMessage.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlPnlMessage.Location = New System.Drawing.Point(3, 134)
        Me.nlPnlMessage.Margin = New System.Windows.Forms.Padding(2)
        Me.nlPnlMessage.Name = "nlPnlMessage"
        Me.nlPnlMessage.Size = New System.Drawing.Size(794, 140)
        Me.nlPnlMessage.TabIndex = 79
        '
        'nllblLeft
        '
        Me.nllblLeft.AutoSize = True
        Me.nllblLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblLeft.Location = New System.Drawing.Point(434, 98)
        Me.nllblLeft.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.nllblLeft.Name = "nllblLeft"
        Me.nllblLeft.Size = New System.Drawing.Size(57, 18)
        Me.nllblLeft.TabIndex = 3
        Me.nllblLeft.Text = "nllblLeft"
        '
        'nllblNoMessages
        '
        Me.nllblNoMessages.AutoSize = True
        Me.nllblNoMessages.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblNoMessages.Location = New System.Drawing.Point(434, 35)
        Me.nllblNoMessages.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.nllblNoMessages.Name = "nllblNoMessages"
        Me.nllblNoMessages.Size = New System.Drawing.Size(78, 18)
        Me.nllblNoMessages.TabIndex = 2
        Me.nllblNoMessages.Text = "nllblNoMessages"
        '
        'nltxtMessage
        '
        Me.nltxtMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtMessage.EditMaskActual = Nothing
        Me.nltxtMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtMessage.HintText = ""
        Me.nltxtMessage.Location = New System.Drawing.Point(21, 35)
        Me.nltxtMessage.Margin = New System.Windows.Forms.Padding(2)
        Me.nltxtMessage.Multiline = True
        Me.nltxtMessage.MultilineNewLook = False
        Me.nltxtMessage.Name = "nltxtMessage"
        Me.nltxtMessage.ReadOnly = True
        Me.nltxtMessage.ReadOnlyNewLook = False
        Me.nltxtMessage.Size = New System.Drawing.Size(392, 83)
        Me.nltxtMessage.TabIndex = 1
        Me.nltxtMessage.TabStop = False
        Me.nltxtMessage.UsePasswordChar = False
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(18, 10)
        Me.NewLabel1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(160, 18)
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = "NewLabel1"
        '
        'nlpnlbuttons
        '
        Me.nlpnlbuttons.Controls.Add(Me.chkSelAll)
        Me.nlpnlbuttons.Controls.Add(Me.nllblInstruct)
        Me.nlpnlbuttons.Controls.Add(Me.nbtCancel)
        Me.nlpnlbuttons.Controls.Add(Me.nbtDone)
        Me.nlpnlbuttons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.nlpnlbuttons.Location = New System.Drawing.Point(3, 526)
        Me.nlpnlbuttons.Margin = New System.Windows.Forms.Padding(2)
        Me.nlpnlbuttons.Name = "nlpnlbuttons"
        Me.nlpnlbuttons.Size = New System.Drawing.Size(794, 71)
        Me.nlpnlbuttons.TabIndex = 80
        '
        'chkSelAll
        '
        Me.chkSelAll.AutoSize = True
        Me.chkSelAll.BackColor = System.Drawing.Color.Transparent
        Me.chkSelAll.Checked = True
        Me.chkSelAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkSelAll.ForeColor = System.Drawing.Color.Transparent
        Me.chkSelAll.Highlight = False
        Me.chkSelAll.Location = New System.Drawing.Point(4, 28)
        Me.chkSelAll.Margin = New System.Windows.Forms.Padding(2)
        Me.chkSelAll.Name = "chkSelAll"
        Me.chkSelAll.Padding = New System.Windows.Forms.Padding(11, 0, 0, 0)
        Me.chkSelAll.Size = New System.Drawing.Size(175, 33)
        Me.chkSelAll.TabIndex = 80
        Me.chkSelAll.Text = "chkSelAll"
        Me.chkSelAll.UseVisualStyleBackColor = False
        '
        'nllblInstruct
        '
        Me.nllblInstruct.AutoSize = True
        Me.nllblInstruct.ForeColor = System.Drawing.SystemColors.Highlight
        Me.nllblInstruct.Location = New System.Drawing.Point(10, 11)
        Me.nllblInstruct.Name = "nllblInstruct"
        Me.nllblInstruct.Size = New System.Drawing.Size(413, 13)
        Me.nllblInstruct.TabIndex = 79
        Me.nllblInstruct.Text = "nllblInstruct"
        '
        'nlpnlstaff
        '
        Me.nlpnlstaff.Controls.Add(Me.nllvwmain)
        Me.nlpnlstaff.Controls.Add(Me.nlpnldepts)
        Me.nlpnlstaff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpnlstaff.Location = New System.Drawing.Point(3, 274)
        Me.nlpnlstaff.Margin = New System.Windows.Forms.Padding(2)
        Me.nlpnlstaff.Name = "nlpnlstaff"
        Me.nlpnlstaff.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.nlpnlstaff.Size = New System.Drawing.Size(794, 252)
        Me.nlpnlstaff.TabIndex = 81
        '
        'nllvwmain
        '
        Me.nllvwmain.AutoSizeColumns = True
        Me.nllvwmain.BackColor = System.Drawing.Color.White
        Me.nllvwmain.BackgroundImage = CType(resources.GetObject("nllvwmain.BackgroundImage"), System.Drawing.Image)
        Me.nllvwmain.BackgroundImageTiled = True
        Me.nllvwmain.BorderColor = Nothing
        Me.nllvwmain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nllvwmain.CheckBoxes = True
        Me.nllvwmain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nllvwmain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllvwmain.FontPaddingPoints = 8.0!
        Me.nllvwmain.ForceLeftAlign = False
        Me.nllvwmain.HideHeaders = False
        Me.nllvwmain.HideSelection = False
        Me.nllvwmain.Location = New System.Drawing.Point(4, 67)
        Me.nllvwmain.Margin = New System.Windows.Forms.Padding(2)
        Me.nllvwmain.MultiSelect = False
        Me.nllvwmain.Name = "nllvwmain"
        Me.nllvwmain.RoundedBase = WelroDex.NewListView.RoundedBaseOptions.NONE
        Me.nllvwmain.Size = New System.Drawing.Size(790, 185)
        Me.nllvwmain.TabIndex = 0
        Me.nllvwmain.TopBorderColor = Nothing
        Me.nllvwmain.UseCompatibleStateImageBehavior = False
        Me.nllvwmain.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nllvwmain.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nlpnldepts
        '
        Me.nlpnldepts.Controls.Add(Me.NewLabel2)
        Me.nlpnldepts.Controls.Add(Me.cboDepartments)
        Me.nlpnldepts.Dock = System.Windows.Forms.DockStyle.Top
        Me.nlpnldepts.Location = New System.Drawing.Point(4, 0)
        Me.nlpnldepts.Name = "nlpnldepts"
        Me.nlpnldepts.Size = New System.Drawing.Size(790, 67)
        Me.nlpnldepts.TabIndex = 1
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(6, 0)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(205, 18)
        Me.NewLabel2.TabIndex = 10
        Me.NewLabel2.Text = "NewLabel2"
        '
        'cboDepartments
        '
        Me.cboDepartments.CheckBoxes = True
        Me.cboDepartments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDepartments.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboDepartments.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.cboDepartments.ForceAtLeastOneCheck = False
        Me.cboDepartments.ForceRounded = False
        Me.cboDepartments.FormattingEnabled = True
        Me.cboDepartments.Highlight = False
        Me.cboDepartments.InvertBorder = False
        Me.cboDepartments.Location = New System.Drawing.Point(4, 22)
        Me.cboDepartments.Name = "cboDepartments"
        Me.cboDepartments.PopupThreshold = 0
        Me.cboDepartments.Size = New System.Drawing.Size(304, 33)
        Me.cboDepartments.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.cboDepartments.TabIndex = 9
        Me.cboDepartments.Text = "- NONE SELECTED - "
        Me.cboDepartments.TextDisplayPrefix = ""
        '
        'pnlDates
        '
        Me.pnlDates.Controls.Add(Me.nlCBOPublishDate)
        Me.pnlDates.Controls.Add(Me.NewLabel4)
        Me.pnlDates.Controls.Add(Me.NewLabel3)
        Me.pnlDates.Controls.Add(Me.nlCBORoster)
        Me.pnlDates.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDates.Location = New System.Drawing.Point(3, 99)
        Me.pnlDates.Name = "pnlDates"
        Me.pnlDates.Size = New System.Drawing.Size(794, 35)
        Me.pnlDates.TabIndex = 82
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(6, 10)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(218, 18)
        Me.NewLabel3.TabIndex = 1
        Me.NewLabel3.Text = "NewLabel3"
        '
        'nlCBORoster
        '
        Me.nlCBORoster.CheckBoxes = False
        Me.nlCBORoster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlCBORoster.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlCBORoster.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlCBORoster.ForceAtLeastOneCheck = False
        Me.nlCBORoster.ForceRounded = False
        Me.nlCBORoster.FormattingEnabled = True
        Me.nlCBORoster.Highlight = False
        Me.nlCBORoster.InvertBorder = False
        Me.nlCBORoster.Location = New System.Drawing.Point(238, 3)
        Me.nlCBORoster.Name = "nlCBORoster"
        Me.nlCBORoster.PopupThreshold = 0
        Me.nlCBORoster.Size = New System.Drawing.Size(134, 33)
        Me.nlCBORoster.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlCBORoster.TabIndex = 0
        Me.nlCBORoster.TextDisplayPrefix = ""
        '
        'NewLabel4
        '
        Me.NewLabel4.AutoSize = True
        Me.NewLabel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel4.Location = New System.Drawing.Point(434, 10)
        Me.NewLabel4.Name = "NewLabel4"
        Me.NewLabel4.Size = New System.Drawing.Size(162, 18)
        Me.NewLabel4.TabIndex = 2
        Me.NewLabel4.Text = "NewLabel4"
        '
        'nlCBOPublishDate
        '
        Me.nlCBOPublishDate.CheckBoxes = False
        Me.nlCBOPublishDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlCBOPublishDate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlCBOPublishDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlCBOPublishDate.ForceAtLeastOneCheck = False
        Me.nlCBOPublishDate.ForceRounded = False
        Me.nlCBOPublishDate.FormattingEnabled = True
        Me.nlCBOPublishDate.Highlight = False
        Me.nlCBOPublishDate.InvertBorder = False
        Me.nlCBOPublishDate.Location = New System.Drawing.Point(602, 3)
        Me.nlCBOPublishDate.Name = "nlCBOPublishDate"
        Me.nlCBOPublishDate.PopupThreshold = 0
        Me.nlCBOPublishDate.Size = New System.Drawing.Size(134, 33)
        Me.nlCBOPublishDate.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlCBOPublishDate.TabIndex = 3
        Me.nlCBOPublishDate.TextDisplayPrefix = ""
        '
        'frmNewLookSMSSend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.nlpnlstaff)
        Me.Controls.Add(Me.nlPnlMessage)
        Me.Controls.Add(Me.nlpnlbuttons)
        Me.Controls.Add(Me.pnlDates)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmNewLookSMSSend"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookSMSSend"
        Me.Controls.SetChildIndex(Me.lblInstruct, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.pnlDates, 0)
        Me.Controls.SetChildIndex(Me.nlpnlbuttons, 0)
        Me.Controls.SetChildIndex(Me.nlPnlMessage, 0)
        Me.Controls.SetChildIndex(Me.nlpnlstaff, 0)
        Me.Controls.SetChildIndex(Me.btnSelNone, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnSelAll, 0)
        Me.Controls.SetChildIndex(Me.pnlRoster, 0)
        Me.Controls.SetChildIndex(Me.pnlMessage, 0)
        Me.pnlMessage.ResumeLayout(False)
        Me.pnlMessage.PerformLayout()
        Me.pnlRoster.ResumeLayout(False)
        Me.pnlRoster.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.pnlDepts.ResumeLayout(False)
        Me.pnlDepts.PerformLayout()
        Me.nlPnlMessage.ResumeLayout(False)
        Me.nlPnlMessage.PerformLayout()
        Me.nlpnlbuttons.ResumeLayout(False)
        Me.nlpnlbuttons.PerformLayout()
        Me.nlpnlstaff.ResumeLayout(False)
        Me.nlpnldepts.ResumeLayout(False)
        Me.nlpnldepts.PerformLayout()
        Me.pnlDates.ResumeLayout(False)
        Me.pnlDates.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nlPnlMessage As System.Windows.Forms.Panel
    Friend WithEvents nlpnlbuttons As System.Windows.Forms.Panel
    Friend WithEvents nlpnlstaff As System.Windows.Forms.Panel
    Friend WithEvents nllvwmain As NewListView
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents nltxtMessage As NewTextBox
    Friend WithEvents nllblNoMessages As NewLabel
    Friend WithEvents nllblLeft As NewLabel
    Friend WithEvents chkSelAll As NewCheckBox
    Protected WithEvents nllblInstruct As System.Windows.Forms.Label
    Friend WithEvents nlpnldepts As System.Windows.Forms.Panel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents cboDepartments As NewCombo
    Friend WithEvents pnlDates As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents nlCBORoster As NewCombo
    Friend WithEvents nlCBOPublishDate As NewCombo
    Friend WithEvents NewLabel4 As NewLabel
End Class
End Namespace

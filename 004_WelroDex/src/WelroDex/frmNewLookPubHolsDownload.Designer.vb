Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookPubHolsDownload
    Inherits WelroDex.frmPubHolsDownload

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookPubHolsDownload))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nbtACT = New WelroDex.NewButton()
        Me.nbtNSW = New WelroDex.NewButton()
        Me.nbtNTAliceSprings = New WelroDex.NewButton()
        Me.nbtNTTennantCreek = New WelroDex.NewButton()
        Me.nbtQLDincShow = New WelroDex.NewButton()
        Me.nbtQLDexcShow = New WelroDex.NewButton()
        Me.nbtSA = New WelroDex.NewButton()
        Me.nbtTASincRegatta = New WelroDex.NewButton()
        Me.nbtTASExcRegatta = New WelroDex.NewButton()
        Me.nbtVIC = New WelroDex.NewButton()
        Me.nbtWAPHWeekday = New WelroDex.NewButton()
        Me.nbtWAPHWeekend = New WelroDex.NewButton()
        Me.nbtNZ = New WelroDex.NewButton()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'lblResubmit
        '
        Me.lblResubmit.Location = New System.Drawing.Point(100, 100)
        Me.lblResubmit.Size = New System.Drawing.Size(10, 10)
        Me.lblResubmit.Visible = False
        '
        'btnACT
        '
        Me.btnACT.Location = New System.Drawing.Point(100, 100)
        Me.btnACT.Size = New System.Drawing.Size(10, 10)
        Me.btnACT.Visible = False
        '
        'btnWAPHWeekday
        '
        Me.btnWAPHWeekday.Location = New System.Drawing.Point(100, 100)
        Me.btnWAPHWeekday.Size = New System.Drawing.Size(10, 10)
        Me.btnWAPHWeekday.Visible = False
        '
        'btnWAPHWeekend
        '
        Me.btnWAPHWeekend.Location = New System.Drawing.Point(100, 100)
        Me.btnWAPHWeekend.Size = New System.Drawing.Size(10, 10)
        Me.btnWAPHWeekend.Visible = False
        '
        'btnVic
        '
        Me.btnVic.Location = New System.Drawing.Point(100, 100)
        Me.btnVic.Size = New System.Drawing.Size(10, 10)
        Me.btnVic.Visible = False
        '
        'btnTasExclRegatta
        '
        Me.btnTasExclRegatta.Location = New System.Drawing.Point(100, 100)
        Me.btnTasExclRegatta.Size = New System.Drawing.Size(10, 10)
        Me.btnTasExclRegatta.Visible = False
        '
        'btnTasInclRegatta
        '
        Me.btnTasInclRegatta.Location = New System.Drawing.Point(100, 100)
        Me.btnTasInclRegatta.Size = New System.Drawing.Size(10, 10)
        Me.btnTasInclRegatta.Visible = False
        '
        'btnSA
        '
        Me.btnSA.Location = New System.Drawing.Point(100, 100)
        Me.btnSA.Size = New System.Drawing.Size(10, 10)
        Me.btnSA.Visible = False
        '
        'btnQLDExclShow
        '
        Me.btnQLDExclShow.Location = New System.Drawing.Point(100, 100)
        Me.btnQLDExclShow.Size = New System.Drawing.Size(10, 10)
        Me.btnQLDExclShow.Visible = False
        '
        'btnQLDInclShow
        '
        Me.btnQLDInclShow.Location = New System.Drawing.Point(100, 100)
        Me.btnQLDInclShow.Size = New System.Drawing.Size(10, 10)
        Me.btnQLDInclShow.Visible = False
        '
        'btnNTTennant
        '
        Me.btnNTTennant.Location = New System.Drawing.Point(100, 100)
        Me.btnNTTennant.Size = New System.Drawing.Size(10, 10)
        Me.btnNTTennant.Visible = False
        '
        'btnNTAlice
        '
        Me.btnNTAlice.Location = New System.Drawing.Point(100, 100)
        Me.btnNTAlice.Size = New System.Drawing.Size(10, 10)
        Me.btnNTAlice.Visible = False
        '
        'btnNSW
        '
        Me.btnNSW.Location = New System.Drawing.Point(100, 100)
        Me.btnNSW.Size = New System.Drawing.Size(10, 10)
        Me.btnNSW.Visible = False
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
        Me.NewTitleBar1.RoundedCorners = CType(True, Boolean)
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Public Holiday Download"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(671, 616)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "CANCEL"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nbtACT
        '
        Me.nbtACT.FlatAppearance.BorderSize = 0
        Me.nbtACT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtACT.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtACT.Highlight = False
        Me.nbtACT.InvertBorder = False
        Me.nbtACT.Location = New System.Drawing.Point(49, 105)
        Me.nbtACT.Name = "nbtACT"
        Me.nbtACT.OverrideButtonColours = False
        Me.nbtACT.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtACT.Size = New System.Drawing.Size(702, 33)
        Me.nbtACT.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtACT.TabIndex = 79
        Me.nbtACT.Tag = "75"
        Me.nbtACT.Text = "ACT"
        Me.nbtACT.UseVisualStyleBackColor = False
        Me.nbtACT.VeryRound = False
        '
        'nbtNSW
        '
        Me.nbtNSW.FlatAppearance.BorderSize = 0
        Me.nbtNSW.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtNSW.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtNSW.Highlight = False
        Me.nbtNSW.InvertBorder = False
        Me.nbtNSW.Location = New System.Drawing.Point(49, 144)
        Me.nbtNSW.Name = "nbtNSW"
        Me.nbtNSW.OverrideButtonColours = False
        Me.nbtNSW.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtNSW.Size = New System.Drawing.Size(702, 33)
        Me.nbtNSW.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtNSW.TabIndex = 80
        Me.nbtNSW.Tag = "82"
        Me.nbtNSW.Text = "NSW"
        Me.nbtNSW.UseVisualStyleBackColor = False
        Me.nbtNSW.VeryRound = False
        '
        'nbtNTAliceSprings
        '
        Me.nbtNTAliceSprings.FlatAppearance.BorderSize = 0
        Me.nbtNTAliceSprings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtNTAliceSprings.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtNTAliceSprings.Highlight = False
        Me.nbtNTAliceSprings.InvertBorder = False
        Me.nbtNTAliceSprings.Location = New System.Drawing.Point(49, 183)
        Me.nbtNTAliceSprings.Name = "nbtNTAliceSprings"
        Me.nbtNTAliceSprings.OverrideButtonColours = False
        Me.nbtNTAliceSprings.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtNTAliceSprings.Size = New System.Drawing.Size(702, 33)
        Me.nbtNTAliceSprings.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtNTAliceSprings.TabIndex = 81
        Me.nbtNTAliceSprings.Tag = "81"
        Me.nbtNTAliceSprings.Text = "NT AliceSprings (Alice Springs)"
        Me.nbtNTAliceSprings.UseVisualStyleBackColor = False
        Me.nbtNTAliceSprings.VeryRound = False
        '
        'nbtNTTennantCreek
        '
        Me.nbtNTTennantCreek.FlatAppearance.BorderSize = 0
        Me.nbtNTTennantCreek.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtNTTennantCreek.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtNTTennantCreek.Highlight = False
        Me.nbtNTTennantCreek.InvertBorder = False
        Me.nbtNTTennantCreek.Location = New System.Drawing.Point(49, 222)
        Me.nbtNTTennantCreek.Name = "nbtNTTennantCreek"
        Me.nbtNTTennantCreek.OverrideButtonColours = False
        Me.nbtNTTennantCreek.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtNTTennantCreek.Size = New System.Drawing.Size(702, 33)
        Me.nbtNTTennantCreek.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtNTTennantCreek.TabIndex = 82
        Me.nbtNTTennantCreek.Tag = "82"
        Me.nbtNTTennantCreek.Text = "NT TennantCreek"
        Me.nbtNTTennantCreek.UseVisualStyleBackColor = False
        Me.nbtNTTennantCreek.VeryRound = False
        '
        'nbtQLDincShow
        '
        Me.nbtQLDincShow.FlatAppearance.BorderSize = 0
        Me.nbtQLDincShow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtQLDincShow.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtQLDincShow.Highlight = False
        Me.nbtQLDincShow.InvertBorder = False
        Me.nbtQLDincShow.Location = New System.Drawing.Point(49, 261)
        Me.nbtQLDincShow.Name = "nbtQLDincShow"
        Me.nbtQLDincShow.OverrideButtonColours = False
        Me.nbtQLDincShow.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtQLDincShow.Size = New System.Drawing.Size(702, 33)
        Me.nbtQLDincShow.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtQLDincShow.TabIndex = 83
        Me.nbtQLDincShow.Tag = "84"
        Me.nbtQLDincShow.Text = "QLD (incl show)"
        Me.nbtQLDincShow.UseVisualStyleBackColor = False
        Me.nbtQLDincShow.VeryRound = False
        '
        'nbtQLDexcShow
        '
        Me.nbtQLDexcShow.FlatAppearance.BorderSize = 0
        Me.nbtQLDexcShow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtQLDexcShow.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtQLDexcShow.Highlight = False
        Me.nbtQLDexcShow.InvertBorder = False
        Me.nbtQLDexcShow.Location = New System.Drawing.Point(49, 300)
        Me.nbtQLDexcShow.Name = "nbtQLDexcShow"
        Me.nbtQLDexcShow.OverrideButtonColours = False
        Me.nbtQLDexcShow.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtQLDexcShow.Size = New System.Drawing.Size(702, 33)
        Me.nbtQLDexcShow.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtQLDexcShow.TabIndex = 84
        Me.nbtQLDexcShow.Tag = "84"
        Me.nbtQLDexcShow.Text = "QLD (excl show)"
        Me.nbtQLDexcShow.UseVisualStyleBackColor = False
        Me.nbtQLDexcShow.VeryRound = False
        '
        'nbtSA
        '
        Me.nbtSA.FlatAppearance.BorderSize = 0
        Me.nbtSA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtSA.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtSA.Highlight = False
        Me.nbtSA.InvertBorder = False
        Me.nbtSA.Location = New System.Drawing.Point(49, 339)
        Me.nbtSA.Name = "nbtSA"
        Me.nbtSA.OverrideButtonColours = False
        Me.nbtSA.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtSA.Size = New System.Drawing.Size(702, 33)
        Me.nbtSA.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtSA.TabIndex = 85
        Me.nbtSA.Tag = "85"
        Me.nbtSA.Text = "SA"
        Me.nbtSA.UseVisualStyleBackColor = False
        Me.nbtSA.VeryRound = False
        '
        'nbtTASincRegatta
        '
        Me.nbtTASincRegatta.FlatAppearance.BorderSize = 0
        Me.nbtTASincRegatta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtTASincRegatta.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtTASincRegatta.Highlight = False
        Me.nbtTASincRegatta.InvertBorder = False
        Me.nbtTASincRegatta.Location = New System.Drawing.Point(49, 378)
        Me.nbtTASincRegatta.Name = "nbtTASincRegatta"
        Me.nbtTASincRegatta.OverrideButtonColours = False
        Me.nbtTASincRegatta.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtTASincRegatta.Size = New System.Drawing.Size(702, 33)
        Me.nbtTASincRegatta.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtTASincRegatta.TabIndex = 86
        Me.nbtTASincRegatta.Tag = "86"
        Me.nbtTASincRegatta.Text = "TAS (incl Regatta)"
        Me.nbtTASincRegatta.UseVisualStyleBackColor = False
        Me.nbtTASincRegatta.VeryRound = False
        '
        'nbtTASExcRegatta
        '
        Me.nbtTASExcRegatta.FlatAppearance.BorderSize = 0
        Me.nbtTASExcRegatta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtTASExcRegatta.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtTASExcRegatta.Highlight = False
        Me.nbtTASExcRegatta.InvertBorder = False
        Me.nbtTASExcRegatta.Location = New System.Drawing.Point(49, 417)
        Me.nbtTASExcRegatta.Name = "nbtTASExcRegatta"
        Me.nbtTASExcRegatta.OverrideButtonColours = False
        Me.nbtTASExcRegatta.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtTASExcRegatta.Size = New System.Drawing.Size(702, 33)
        Me.nbtTASExcRegatta.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtTASExcRegatta.TabIndex = 87
        Me.nbtTASExcRegatta.Tag = "87"
        Me.nbtTASExcRegatta.Text = "TAS (excl Regatta)"
        Me.nbtTASExcRegatta.UseVisualStyleBackColor = False
        Me.nbtTASExcRegatta.VeryRound = False
        '
        'nbtVIC
        '
        Me.nbtVIC.FlatAppearance.BorderSize = 0
        Me.nbtVIC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtVIC.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtVIC.Highlight = False
        Me.nbtVIC.InvertBorder = False
        Me.nbtVIC.Location = New System.Drawing.Point(49, 456)
        Me.nbtVIC.Name = "nbtVIC"
        Me.nbtVIC.OverrideButtonColours = False
        Me.nbtVIC.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtVIC.Size = New System.Drawing.Size(702, 33)
        Me.nbtVIC.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtVIC.TabIndex = 88
        Me.nbtVIC.Tag = "88"
        Me.nbtVIC.Text = "VIC"
        Me.nbtVIC.UseVisualStyleBackColor = False
        Me.nbtVIC.VeryRound = False
        '
        'nbtWAPHWeekday
        '
        Me.nbtWAPHWeekday.FlatAppearance.BorderSize = 0
        Me.nbtWAPHWeekday.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtWAPHWeekday.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtWAPHWeekday.Highlight = False
        Me.nbtWAPHWeekday.InvertBorder = False
        Me.nbtWAPHWeekday.Location = New System.Drawing.Point(49, 534)
        Me.nbtWAPHWeekday.Name = "nbtWAPHWeekday"
        Me.nbtWAPHWeekday.OverrideButtonColours = False
        Me.nbtWAPHWeekday.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtWAPHWeekday.Size = New System.Drawing.Size(702, 33)
        Me.nbtWAPHWeekday.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtWAPHWeekday.TabIndex = 89
        Me.nbtWAPHWeekday.Tag = "89"
        Me.nbtWAPHWeekday.Text = "WA (PH Weekdays)"
        Me.nbtWAPHWeekday.UseVisualStyleBackColor = False
        Me.nbtWAPHWeekday.VeryRound = False
        '
        'nbtWAPHWeekend
        '
        Me.nbtWAPHWeekend.FlatAppearance.BorderSize = 0
        Me.nbtWAPHWeekend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtWAPHWeekend.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtWAPHWeekend.Highlight = False
        Me.nbtWAPHWeekend.InvertBorder = False
        Me.nbtWAPHWeekend.Location = New System.Drawing.Point(49, 573)
        Me.nbtWAPHWeekend.Name = "nbtWAPHWeekend"
        Me.nbtWAPHWeekend.OverrideButtonColours = False
        Me.nbtWAPHWeekend.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtWAPHWeekend.Size = New System.Drawing.Size(702, 33)
        Me.nbtWAPHWeekend.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtWAPHWeekend.TabIndex = 90
        Me.nbtWAPHWeekend.Tag = "90"
        Me.nbtWAPHWeekend.Text = "WA (PH Weekends)"
        Me.nbtWAPHWeekend.UseVisualStyleBackColor = False
        Me.nbtWAPHWeekend.VeryRound = False
        '
        'nbtNZ
        '
        Me.nbtNZ.FlatAppearance.BorderSize = 0
        Me.nbtNZ.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtNZ.Font = New System.Drawing.Font("MS PGothic", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtNZ.Highlight = False
        Me.nbtNZ.InvertBorder = False
        Me.nbtNZ.Location = New System.Drawing.Point(49, 495)
        Me.nbtNZ.Name = "nbtNZ"
        Me.nbtNZ.OverrideButtonColours = False
        Me.nbtNZ.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtNZ.Size = New System.Drawing.Size(702, 33)
        Me.nbtNZ.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtNZ.TabIndex = 91
        Me.nbtNZ.Tag = "91"
        Me.nbtNZ.Text = "NZ"
        Me.nbtNZ.UseVisualStyleBackColor = False
        Me.nbtNZ.VeryRound = False
        '
        'frmNewLookPubHolsDownload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 660)
        Me.Controls.Add(Me.nbtNZ)
        Me.Controls.Add(Me.nbtWAPHWeekend)
        Me.Controls.Add(Me.nbtWAPHWeekday)
        Me.Controls.Add(Me.nbtVIC)
        Me.Controls.Add(Me.nbtTASExcRegatta)
        Me.Controls.Add(Me.nbtTASincRegatta)
        Me.Controls.Add(Me.nbtSA)
        Me.Controls.Add(Me.nbtQLDexcShow)
        Me.Controls.Add(Me.nbtQLDincShow)
        Me.Controls.Add(Me.nbtNTTennantCreek)
        Me.Controls.Add(Me.nbtNTAliceSprings)
        Me.Controls.Add(Me.nbtNSW)
        Me.Controls.Add(Me.nbtACT)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(800, 650)
        Me.Name = "frmNewLookPubHolsDownload"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = "frmNewLookPubHolsDownload"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.lblResubmit, 0)
        Me.Controls.SetChildIndex(Me.btnNSW, 0)
        Me.Controls.SetChildIndex(Me.btnNTAlice, 0)
        Me.Controls.SetChildIndex(Me.btnNTTennant, 0)
        Me.Controls.SetChildIndex(Me.btnQLDInclShow, 0)
        Me.Controls.SetChildIndex(Me.btnQLDExclShow, 0)
        Me.Controls.SetChildIndex(Me.btnSA, 0)
        Me.Controls.SetChildIndex(Me.btnTasInclRegatta, 0)
        Me.Controls.SetChildIndex(Me.btnTasExclRegatta, 0)
        Me.Controls.SetChildIndex(Me.btnVic, 0)
        Me.Controls.SetChildIndex(Me.btnWAPHWeekend, 0)
        Me.Controls.SetChildIndex(Me.btnWAPHWeekday, 0)
        Me.Controls.SetChildIndex(Me.btnACT, 0)
        Me.Controls.SetChildIndex(Me.nbtACT, 0)
        Me.Controls.SetChildIndex(Me.nbtNSW, 0)
        Me.Controls.SetChildIndex(Me.nbtNTAliceSprings, 0)
        Me.Controls.SetChildIndex(Me.nbtNTTennantCreek, 0)
        Me.Controls.SetChildIndex(Me.nbtQLDincShow, 0)
        Me.Controls.SetChildIndex(Me.nbtQLDexcShow, 0)
        Me.Controls.SetChildIndex(Me.nbtSA, 0)
        Me.Controls.SetChildIndex(Me.nbtTASincRegatta, 0)
        Me.Controls.SetChildIndex(Me.nbtTASExcRegatta, 0)
        Me.Controls.SetChildIndex(Me.nbtVIC, 0)
        Me.Controls.SetChildIndex(Me.nbtWAPHWeekday, 0)
        Me.Controls.SetChildIndex(Me.nbtWAPHWeekend, 0)
        Me.Controls.SetChildIndex(Me.nbtNZ, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nbtACT As WelroDex.NewButton
    Friend WithEvents nbtNSW As WelroDex.NewButton
    Friend WithEvents nbtNTAliceSprings As WelroDex.NewButton
    Friend WithEvents nbtNTTennantCreek As WelroDex.NewButton
    Friend WithEvents nbtQLDincShow As WelroDex.NewButton
    Friend WithEvents nbtQLDexcShow As WelroDex.NewButton
    Friend WithEvents nbtSA As WelroDex.NewButton
    Friend WithEvents nbtTASincRegatta As WelroDex.NewButton
    Friend WithEvents nbtTASExcRegatta As WelroDex.NewButton
    Friend WithEvents nbtVIC As WelroDex.NewButton
    Friend WithEvents nbtWAPHWeekday As WelroDex.NewButton
    Friend WithEvents nbtWAPHWeekend As WelroDex.NewButton
    Friend WithEvents nbtNZ As WelroDex.NewButton
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookHours
    Inherits WelroDex.frmHours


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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookHours))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nlvMain = New WelroDex.NewListView()
        Me.nraShowHours = New WelroDex.NewRadioButton()
        Me.nraShowTimes = New WelroDex.NewRadioButton()
        Me.nckWorkedOnly = New WelroDex.NewCheckBox()
        Me.nbtPrint = New WelroDex.NewButton()
        Me.SuspendLayout()
        '
        'lvwSummary
        '
        Me.lvwSummary.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwSummary.Location = New System.Drawing.Point(100, 100)
        Me.lvwSummary.Size = New System.Drawing.Size(10, 10)
        Me.lvwSummary.Visible = False
        '
        'radTimes
        '
        Me.radTimes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radTimes.Location = New System.Drawing.Point(100, 100)
        Me.radTimes.Visible = False
        '
        'radHours
        '
        Me.radHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radHours.Location = New System.Drawing.Point(100, 100)
        Me.radHours.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(100, 100)
        Me.btnClose.Size = New System.Drawing.Size(10, 10)
        Me.btnClose.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(100, 100)
        Me.btnPrint.Size = New System.Drawing.Size(10, 10)
        Me.btnPrint.Visible = False
        '
        '_lblDailyHoursHeading
        '
        Me._lblDailyHoursHeading.Location = New System.Drawing.Point(100, 100)
        Me._lblDailyHoursHeading.Size = New System.Drawing.Size(10, 10)
        Me._lblDailyHoursHeading.Visible = False
        '
        'lblDailyCost
        '
        Me.lblDailyCost.Location = New System.Drawing.Point(100, 100)
        Me.lblDailyCost.Visible = False
        '
        'lblDailyHours
        '
        Me.lblDailyHours.Location = New System.Drawing.Point(100, 100)
        Me.lblDailyHours.Visible = False
        '
        'chkIncludeWorkedHoursOnly
        '
        Me.chkIncludeWorkedHoursOnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeWorkedHoursOnly.Location = New System.Drawing.Point(100, 100)
        Me.chkIncludeWorkedHoursOnly.Size = New System.Drawing.Size(10, 10)
        '
        'btnDock
        '
        Me.btnDock.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDock.Location = New System.Drawing.Point(100, 100)
        Me.btnDock.Size = New System.Drawing.Size(10, 10)
        Me.btnDock.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(794, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Hours"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(662, 547)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "Done"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nlvMain
        '
        Me.nlvMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvMain.AutoSizeColumns = True
        Me.nlvMain.BackColor = System.Drawing.Color.White
        Me.nlvMain.BackgroundImage = CType(resources.GetObject("nlvMain.BackgroundImage"), System.Drawing.Image)
        Me.nlvMain.BackgroundImageTiled = True
        Me.nlvMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvMain.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvMain.FontPaddingPoints = 8.0!
        Me.nlvMain.ForceLeftAlign = False
        Me.nlvMain.HideHeaders = False
        Me.nlvMain.HideSelection = False
        Me.nlvMain.Location = New System.Drawing.Point(19, 105)
        Me.nlvMain.MultiSelect = False
        Me.nlvMain.Name = "nlvMain"
        Me.nlvMain.Size = New System.Drawing.Size(761, 386)
        Me.nlvMain.TabIndex = 79
        Me.nlvMain.UseCompatibleStateImageBehavior = False
        Me.nlvMain.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvMain.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nraShowHours
        '
        Me.nraShowHours.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nraShowHours.AutoSize = True
        Me.nraShowHours.Checked = True
        Me.nraShowHours.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraShowHours.Highlight = False
        Me.nraShowHours.Location = New System.Drawing.Point(19, 497)
        Me.nraShowHours.Name = "nraShowHours"
        Me.nraShowHours.Size = New System.Drawing.Size(126, 33)
        Me.nraShowHours.TabIndex = 80
        Me.nraShowHours.TabStop = True
        Me.nraShowHours.Text = "Show Hours"
        Me.nraShowHours.UseVisualStyleBackColor = False
        '
        'nraShowTimes
        '
        Me.nraShowTimes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nraShowTimes.AutoSize = True
        Me.nraShowTimes.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraShowTimes.Highlight = False
        Me.nraShowTimes.Location = New System.Drawing.Point(151, 497)
        Me.nraShowTimes.Name = "nraShowTimes"
        Me.nraShowTimes.Size = New System.Drawing.Size(126, 33)
        Me.nraShowTimes.TabIndex = 81
        Me.nraShowTimes.Text = "Show Times"
        Me.nraShowTimes.UseVisualStyleBackColor = False
        '
        'nckWorkedOnly
        '
        Me.nckWorkedOnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nckWorkedOnly.AutoSize = True
        Me.nckWorkedOnly.BackColor = System.Drawing.Color.Transparent
        Me.nckWorkedOnly.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckWorkedOnly.ForeColor = System.Drawing.Color.Transparent
        Me.nckWorkedOnly.Highlight = False
        Me.nckWorkedOnly.Location = New System.Drawing.Point(301, 497)
        Me.nckWorkedOnly.Name = "nckWorkedOnly"
        Me.nckWorkedOnly.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckWorkedOnly.Size = New System.Drawing.Size(233, 33)
        Me.nckWorkedOnly.TabIndex = 82
        Me.nckWorkedOnly.Text = "Include Worked Hours Only"
        Me.nckWorkedOnly.UseVisualStyleBackColor = False
        '
        'nbtPrint
        '
        Me.nbtPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtPrint.FlatAppearance.BorderSize = 0
        Me.nbtPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPrint.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPrint.Highlight = False
        Me.nbtPrint.InvertBorder = False
        Me.nbtPrint.Location = New System.Drawing.Point(726, 59)
        Me.nbtPrint.Name = "nbtPrint"
        Me.nbtPrint.OverrideButtonColours = False
        Me.nbtPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPrint.Size = New System.Drawing.Size(40, 40)
        Me.nbtPrint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nbtPrint.TabIndex = 281
        Me.nbtPrint.UseVisualStyleBackColor = False
        Me.nbtPrint.VeryRound = False
        '
        'frmNewLookHours
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.nbtPrint)
        Me.Controls.Add(Me.nckWorkedOnly)
        Me.Controls.Add(Me.nraShowTimes)
        Me.Controls.Add(Me.nraShowHours)
        Me.Controls.Add(Me.nlvMain)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmNewLookHours"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookHours"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nlvMain, 0)
        Me.Controls.SetChildIndex(Me.nraShowHours, 0)
        Me.Controls.SetChildIndex(Me.nraShowTimes, 0)
        Me.Controls.SetChildIndex(Me.nckWorkedOnly, 0)
        Me.Controls.SetChildIndex(Me.lvwSummary, 0)
        Me.Controls.SetChildIndex(Me.radHours, 0)
        Me.Controls.SetChildIndex(Me.radTimes, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.chkIncludeWorkedHoursOnly, 0)
        Me.Controls.SetChildIndex(Me.btnDock, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me._lblDailyHoursHeading, 0)
        Me.Controls.SetChildIndex(Me.lblDailyHours, 0)
        Me.Controls.SetChildIndex(Me.lblDailyCost, 0)
        Me.Controls.SetChildIndex(Me.nbtPrint, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nlvMain As WelroDex.NewListView
    Friend WithEvents nraShowHours As WelroDex.NewRadioButton
    Friend WithEvents nraShowTimes As WelroDex.NewRadioButton
    Friend WithEvents nckWorkedOnly As WelroDex.NewCheckBox
    Friend WithEvents nbtPrint As WelroDex.NewButton
End Class
End Namespace

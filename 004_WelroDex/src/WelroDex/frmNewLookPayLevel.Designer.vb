Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookPayLevel
    Inherits WelroDex.frmPayLevel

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookPayLevel))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nlvOverride = New WelroDex.NewListView()
        Me.nlbOverride = New WelroDex.NewLabel()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.ngrRates = New WelroDex.NewuctGrid()
        Me.grpCurrent.SuspendLayout()
        Me._grdCurrent.SuspendLayout()
        Me.chkFuture.SuspendLayout()
        Me.grpOverride.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCurrent
        '
        Me.grpCurrent.Size = New System.Drawing.Size(19, 0)
        '
        '_grdCurrent
        '
        Me._grdCurrent.Size = New System.Drawing.Size(5, 0)
        Me._grdCurrent.usrAdvanced = StringTable.StringTable.GetMessageText(354366)
        Me._grdCurrent.Controls.SetChildIndex(Me.chkFuture, 0)
        '
        'chkFuture
        '
        Me.chkFuture.Controls.SetChildIndex(Me.dtpChangeDate, 0)
        Me.chkFuture.Controls.SetChildIndex(Me.grdFuture, 0)
        '
        'grdFuture
        '
        Me.grdFuture.usrAdvanced = StringTable.StringTable.GetMessageText(354366)
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.Location = New System.Drawing.Point(-32, 11)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.Location = New System.Drawing.Point(-32, 11)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'grpOverride
        '
        Me.grpOverride.Size = New System.Drawing.Size(8, 0)
        '
        'lvwOverride
        '
        Me.lvwOverride.Size = New System.Drawing.Size(0, 0)
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnPrint.Location = New System.Drawing.Point(-32, 11)
        Me.btnPrint.Size = New System.Drawing.Size(10, 10)
        Me.btnPrint.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SplitContainer1.Location = New System.Drawing.Point(-32, 11)
        Me.SplitContainer1.Size = New System.Drawing.Size(54, 10)
        Me.SplitContainer1.SplitterDistance = 25
        Me.SplitContainer1.Visible = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(StringTable.StringTable.GetMessageText(443266)), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = StringTable.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(754, 96)
        Me.NewTitleBar1.TabIndex = 71
        Me.NewTitleBar1.Text = StringTable.StringTable.GetMessageText(320756)
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlvOverride
        '
        Me.nlvOverride.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvOverride.AutoSizeColumns = True
        Me.nlvOverride.BackColor = System.Drawing.Color.White
        Me.nlvOverride.BackgroundImage = CType(resources.GetObject(StringTable.StringTable.GetMessageText(904828)), System.Drawing.Image)
        Me.nlvOverride.BackgroundImageTiled = True
        Me.nlvOverride.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvOverride.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvOverride.FontPaddingPoints = 8.0!
        Me.nlvOverride.ForceLeftAlign = False
        Me.nlvOverride.HideHeaders = False
        Me.nlvOverride.HideSelection = False
        Me.nlvOverride.Location = New System.Drawing.Point(497, 105)
        Me.nlvOverride.MultiSelect = False
        Me.nlvOverride.Name = StringTable.StringTable.GetMessageText(904886)
        Me.nlvOverride.Size = New System.Drawing.Size(221, 365)
        Me.nlvOverride.TabIndex = 73
        Me.nlvOverride.UseCompatibleStateImageBehavior = False
        Me.nlvOverride.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvOverride.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nlbOverride
        '
        Me.nlbOverride.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbOverride.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbOverride.Location = New System.Drawing.Point(494, 63)
        Me.nlbOverride.Name = StringTable.StringTable.GetMessageText(904912)
        Me.nlbOverride.Size = New System.Drawing.Size(219, 39)
        Me.nlbOverride.TabIndex = 74
        Me.nlbOverride.Text = StringTable.StringTable.GetMessageText(354548)
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(617, 491)
        Me.nbtDone.Name = StringTable.StringTable.GetMessageText(634210)
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 76
        Me.nbtDone.Text = StringTable.StringTable.GetMessageText(228930)
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(487, 491)
        Me.nbtCancel.Name = StringTable.StringTable.GetMessageText(634660)
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 75
        Me.nbtCancel.Text = StringTable.StringTable.GetMessageText(35348)
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'ngrRates
        '
        Me.ngrRates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrRates.AutoResizeColumns = False
        Me.ngrRates.FontForDisplay = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrRates.Location = New System.Drawing.Point(43, 105)
        Me.ngrRates.Name = StringTable.StringTable.GetMessageText(904938)
        Me.ngrRates.Size = New System.Drawing.Size(418, 365)
        Me.ngrRates.TabIndex = 77
        Me.ngrRates.usrAdvanced = ""
        Me.ngrRates.usrAllowColumnSort = False
        Me.ngrRates.usrAllowMultiSelect = False
        Me.ngrRates.usrAllowRowDrag = False
        Me.ngrRates.usrColHeaderHeight = 35
        Me.ngrRates.usrColWidthIsPercentage = True
        Me.ngrRates.usrFrozenColumnCount = 0
        Me.ngrRates.usrIncludeCommasInNumericValues = False
        Me.ngrRates.usrRowHeaderWidth = 20
        Me.ngrRates.usrRowHeight = 35
        Me.ngrRates.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ngrRates.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'frmNewLookPayLevel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(760, 550)
        Me.ControlBox = True
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nlbOverride)
        Me.Controls.Add(Me.nlvOverride)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.ngrRates)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(760, 550)
        Me.Name = StringTable.StringTable.GetMessageText(904958)
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = StringTable.StringTable.GetMessageText(904958)
        Me.Controls.SetChildIndex(Me.ngrRates, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.SplitContainer1, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nlvOverride, 0)
        Me.Controls.SetChildIndex(Me.nlbOverride, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.grpCurrent.ResumeLayout(False)
        Me._grdCurrent.ResumeLayout(False)
        Me._grdCurrent.PerformLayout()
        Me.chkFuture.ResumeLayout(False)
        Me.chkFuture.PerformLayout()
        Me.grpOverride.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlvOverride As WelroDex.NewListView
    Friend WithEvents nlbOverride As WelroDex.NewLabel
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents ngrRates As WelroDex.NewuctGrid
End Class
End Namespace

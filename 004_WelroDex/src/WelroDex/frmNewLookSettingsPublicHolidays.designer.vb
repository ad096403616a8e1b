Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSettingsPublicHolidays
    Inherits WelroDex.frmPubHols

    ''' <summary>
    ''' The holidays of an area (all holidays for ""), in the new look: the base form takes the area
    ''' and builds its controls, the new-look ones laid over them are swapped in, and the caption the
    ''' base form gave is put back after this form's own layout set its name.
    ''' </summary>
    Public Sub New(ByVal AreaName As String)
        MyBase.New(AreaName)
        Dim caption As String = Me.Text
        InitializeComponent()
        AppSettings.ControlHelpers.CopyListViewSettings(lvwPubHols, nlvPubHols, True)
        AppSettings.ControlHelpers.ReplaceControl(btnAdd, nbtCreate)
        AppSettings.ControlHelpers.ReplaceControl(btnDelete, nbtDelete)
        AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(btnDownload, nbtDownload)
        AppSettings.ControlHelpers.ReplaceControl(chkHideAll, nckLocal)
        Me.Text = caption
    End Sub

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

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlvPubHols As WelroDex.NewListView
    Friend WithEvents nbtCreate As WelroDex.NewButton
    Friend WithEvents nbtDelete As WelroDex.NewButton
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nbtDownload As WelroDex.NewButton
    Friend WithEvents nckLocal As WelroDex.NewCheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSettingsPublicHolidays))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nlvPubHols = New WelroDex.NewListView()
        Me.nbtCreate = New WelroDex.NewButton()
        Me.nbtDelete = New WelroDex.NewButton()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.nbtDownload = New WelroDex.NewButton()
        Me.nckLocal = New WelroDex.NewCheckBox()
        Me.grpKey.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwPubHols
        '
        Me.lvwPubHols.Location = New System.Drawing.Point(100, 100)
        Me.lvwPubHols.Size = New System.Drawing.Size(10, 10)
        Me.lvwPubHols.Visible = False
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(100, 100)
        Me.btnAdd.Size = New System.Drawing.Size(10, 10)
        Me.btnAdd.Visible = False
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(100, 100)
        Me.btnDelete.Size = New System.Drawing.Size(10, 10)
        Me.btnDelete.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(100, 100)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'btnDownload
        '
        Me.btnDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDownload.Location = New System.Drawing.Point(100, 100)
        Me.btnDownload.Size = New System.Drawing.Size(10, 10)
        Me.btnDownload.Visible = False
        '
        'chkHideAll
        '
        Me.chkHideAll.Location = New System.Drawing.Point(100, 100)
        '
        'grpKey
        '
        Me.grpKey.Location = New System.Drawing.Point(100, 100)
        Me.grpKey.Size = New System.Drawing.Size(10, 10)
        '
        'NewTitleBar1
        '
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(444, 96)
        Me.NewTitleBar1.TabIndex = 66
        Me.NewTitleBar1.Text = ""
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlvPubHols
        '
        Me.nlvPubHols.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvPubHols.AutoSizeColumns = True
        Me.nlvPubHols.BackColor = System.Drawing.Color.White
        Me.nlvPubHols.BackgroundImage = CType(resources.GetObject("nlvPubHols.BackgroundImage"), System.Drawing.Image)
        Me.nlvPubHols.BackgroundImageTiled = True
        Me.nlvPubHols.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvPubHols.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvPubHols.FontPaddingPoints = 8.0!
        Me.nlvPubHols.ForceLeftAlign = False
        Me.nlvPubHols.HideHeaders = False
        Me.nlvPubHols.HideSelection = False
        Me.nlvPubHols.Location = New System.Drawing.Point(36, 123)
        Me.nlvPubHols.MultiSelect = False
        Me.nlvPubHols.Name = "nlvPubHols"
        Me.nlvPubHols.Size = New System.Drawing.Size(376, 345)
        Me.nlvPubHols.TabIndex = 67
        Me.nlvPubHols.UseCompatibleStateImageBehavior = False
        Me.nlvPubHols.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvPubHols.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nbtCreate
        '
        Me.nbtCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCreate.FlatAppearance.BorderSize = 0
        Me.nbtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreate.Highlight = False
        Me.nbtCreate.InvertBorder = False
        Me.nbtCreate.Location = New System.Drawing.Point(297, 474)
        Me.nbtCreate.Name = "nbtCreate"
        Me.nbtCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreate.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreate.TabIndex = 164
        Me.nbtCreate.Text = ""
        Me.nbtCreate.UseVisualStyleBackColor = False
        Me.nbtCreate.VeryRound = False
        '
        'nbtDelete
        '
        Me.nbtDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDelete.FlatAppearance.BorderSize = 0
        Me.nbtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDelete.Highlight = False
        Me.nbtDelete.InvertBorder = True
        Me.nbtDelete.Location = New System.Drawing.Point(176, 474)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDelete.TabIndex = 163
        Me.nbtDelete.Text = ""
        Me.nbtDelete.UseVisualStyleBackColor = False
        Me.nbtDelete.VeryRound = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = True
        Me.nbtDone.Location = New System.Drawing.Point(311, 541)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 168
        Me.nbtDone.Text = "OK"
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
        Me.nbtCancel.Location = New System.Drawing.Point(181, 541)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 167
        Me.nbtCancel.Text = "NewButton2"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nbtDownload
        '
        Me.nbtDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtDownload.FlatAppearance.BorderSize = 0
        Me.nbtDownload.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDownload.Highlight = False
        Me.nbtDownload.InvertBorder = False
        Me.nbtDownload.Location = New System.Drawing.Point(21, 533)
        Me.nbtDownload.Name = "nbtDownload"
        Me.nbtDownload.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDownload.Size = New System.Drawing.Size(122, 49)
        Me.nbtDownload.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDownload.TabIndex = 169
        Me.nbtDownload.Text = "Download"
        Me.nbtDownload.UseVisualStyleBackColor = False
        Me.nbtDownload.VeryRound = False
        '
        'nckLocal
        '
        Me.nckLocal.AutoSize = True
        Me.nckLocal.BackColor = System.Drawing.Color.Transparent
        Me.nckLocal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckLocal.ForeColor = System.Drawing.Color.Transparent
        Me.nckLocal.Highlight = False
        Me.nckLocal.Location = New System.Drawing.Point(27, 84)
        Me.nckLocal.Name = "nckLocal"
        Me.nckLocal.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckLocal.Size = New System.Drawing.Size(264, 33)
        Me.nckLocal.TabIndex = 170
        Me.nckLocal.Text = "Local Public Holidays Only"
        Me.nckLocal.UseVisualStyleBackColor = False
        Me.nckLocal.Visible = False
        '
        'frmNewLookSettingsPublicHolidays
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(450, 600)
        Me.Controls.Add(Me.nckLocal)
        Me.Controls.Add(Me.nbtDownload)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtCreate)
        Me.Controls.Add(Me.nbtDelete)
        Me.Controls.Add(Me.nlvPubHols)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(450, 600)
        Me.Name = "frmNewLookSettingsPublicHolidays"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookSettingsPublicHolidays"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.lvwPubHols, 0)
        Me.Controls.SetChildIndex(Me.btnAdd, 0)
        Me.Controls.SetChildIndex(Me.btnDelete, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnDownload, 0)
        Me.Controls.SetChildIndex(Me.chkHideAll, 0)
        Me.Controls.SetChildIndex(Me.grpKey, 0)
        Me.Controls.SetChildIndex(Me.nlvPubHols, 0)
        Me.Controls.SetChildIndex(Me.nbtDelete, 0)
        Me.Controls.SetChildIndex(Me.nbtCreate, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nbtDownload, 0)
        Me.Controls.SetChildIndex(Me.nckLocal, 0)
        Me.grpKey.ResumeLayout(False)
        Me.grpKey.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace

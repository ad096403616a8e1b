Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookClockTimesEdit
    Inherits frmAdminClockEdit

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookClockTimesEdit))
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nbtDone = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.ncoStaff = New WelroDex.NewCombo()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nlvTimes = New WelroDex.NewListView()
        Me.nbtCreate = New WelroDex.NewButton()
        Me.nbtEdit = New WelroDex.NewButton()
        Me.nbtDelete = New WelroDex.NewButton()
        Me.SuspendLayout()
        '
        'lvwTimes
        '
        Me.lvwTimes.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lvwTimes.Location = New System.Drawing.Point(-70, 100)
        Me.lvwTimes.Size = New System.Drawing.Size(10, 10)
        Me.lvwTimes.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.Location = New System.Drawing.Point(-70, 100)
        Me.btnCancel.Size = New System.Drawing.Size(10, 10)
        Me.btnCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.Location = New System.Drawing.Point(-70, 100)
        Me.btnOK.Size = New System.Drawing.Size(10, 10)
        Me.btnOK.Visible = False
        '
        'lblStaff
        '
        Me.lblStaff.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblStaff.Location = New System.Drawing.Point(-70, 100)
        Me.lblStaff.Visible = False
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnEdit.Location = New System.Drawing.Point(-70, 100)
        Me.btnEdit.Size = New System.Drawing.Size(10, 10)
        Me.btnEdit.Visible = False
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnDelete.Location = New System.Drawing.Point(-70, 100)
        Me.btnDelete.Size = New System.Drawing.Size(10, 10)
        Me.btnDelete.Visible = False
        '
        'btnCreate
        '
        Me.btnCreate.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCreate.Location = New System.Drawing.Point(-70, 100)
        Me.btnCreate.Size = New System.Drawing.Size(10, 10)
        Me.btnCreate.Visible = False
        '
        'cboStaff
        '
        Me.cboStaff.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cboStaff.Location = New System.Drawing.Point(-70, 100)
        Me.cboStaff.Size = New System.Drawing.Size(20, 21)
        Me.cboStaff.Visible = False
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
        Me.NewTitleBar1.Size = New System.Drawing.Size(454, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = "Clock Times"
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
        Me.nbtDone.Location = New System.Drawing.Point(322, 547)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 78
        Me.nbtDone.Text = "OK"
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(192, 547)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 77
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'ncoStaff
        '
        Me.ncoStaff.CheckBoxes = False
        Me.ncoStaff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoStaff.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoStaff.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoStaff.ForceRounded = False
        Me.ncoStaff.FormattingEnabled = True
        Me.ncoStaff.Highlight = False
        Me.ncoStaff.InvertBorder = False
        Me.ncoStaff.Location = New System.Drawing.Point(39, 123)
        Me.ncoStaff.Name = "ncoStaff"
        Me.ncoStaff.PopupThreshold = -1
        Me.ncoStaff.Size = New System.Drawing.Size(247, 33)
        Me.ncoStaff.Sorted = True
        Me.ncoStaff.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.ncoStaff.TabIndex = 79
        Me.ncoStaff.TextDisplayPrefix = ""
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(36, 102)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(103, 18)
        Me.NewLabel1.TabIndex = 80
        Me.NewLabel1.Text = "Select Staff Member:"
        '
        'nlvTimes
        '
        Me.nlvTimes.AutoSizeColumns = True
        Me.nlvTimes.BackColor = System.Drawing.Color.White
        Me.nlvTimes.BackgroundImage = CType(resources.GetObject("nlvTimes.BackgroundImage"), System.Drawing.Image)
        Me.nlvTimes.BackgroundImageTiled = True
        Me.nlvTimes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvTimes.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvTimes.FontPaddingPoints = 8.0!
        Me.nlvTimes.ForceLeftAlign = False
        Me.nlvTimes.FullRowSelect = True
        Me.nlvTimes.HideHeaders = False
        Me.nlvTimes.HideSelection = False
        Me.nlvTimes.Location = New System.Drawing.Point(39, 178)
        Me.nlvTimes.MultiSelect = False
        Me.nlvTimes.Name = "nlvTimes"
        Me.nlvTimes.Size = New System.Drawing.Size(374, 316)
        Me.nlvTimes.TabIndex = 81
        Me.nlvTimes.UseCompatibleStateImageBehavior = False
        Me.nlvTimes.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvTimes.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nbtCreate
        '
        Me.nbtCreate.FlatAppearance.BorderSize = 0
        Me.nbtCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCreate.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCreate.Highlight = False
        Me.nbtCreate.InvertBorder = False
        Me.nbtCreate.Location = New System.Drawing.Point(281, 500)
        Me.nbtCreate.Name = "nbtCreate"
        Me.nbtCreate.OverrideButtonColours = False
        Me.nbtCreate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCreate.Size = New System.Drawing.Size(115, 33)
        Me.nbtCreate.Style = WelroDex.NewButton.NewButtonStyle.ADD
        Me.nbtCreate.TabIndex = 90
        Me.nbtCreate.Text = "Add"
        Me.nbtCreate.UseVisualStyleBackColor = False
        Me.nbtCreate.VeryRound = False
        '
        'nbtEdit
        '
        Me.nbtEdit.FlatAppearance.BorderSize = 0
        Me.nbtEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtEdit.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtEdit.Highlight = True
        Me.nbtEdit.InvertBorder = False
        Me.nbtEdit.Location = New System.Drawing.Point(160, 500)
        Me.nbtEdit.Name = "nbtEdit"
        Me.nbtEdit.OverrideButtonColours = False
        Me.nbtEdit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtEdit.Size = New System.Drawing.Size(115, 33)
        Me.nbtEdit.Style = WelroDex.NewButton.NewButtonStyle.EDIT
        Me.nbtEdit.TabIndex = 89
        Me.nbtEdit.Text = "Edit"
        Me.nbtEdit.UseVisualStyleBackColor = False
        Me.nbtEdit.VeryRound = False
        '
        'nbtDelete
        '
        Me.nbtDelete.FlatAppearance.BorderSize = 0
        Me.nbtDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDelete.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDelete.Highlight = False
        Me.nbtDelete.InvertBorder = True
        Me.nbtDelete.Location = New System.Drawing.Point(39, 500)
        Me.nbtDelete.Name = "nbtDelete"
        Me.nbtDelete.OverrideButtonColours = False
        Me.nbtDelete.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDelete.Size = New System.Drawing.Size(115, 33)
        Me.nbtDelete.Style = WelroDex.NewButton.NewButtonStyle.DELETE
        Me.nbtDelete.TabIndex = 88
        Me.nbtDelete.Text = "Delete"
        Me.nbtDelete.UseVisualStyleBackColor = False
        Me.nbtDelete.VeryRound = False
        '
        'frmNewLookClockTimesEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(460, 600)
        Me.Controls.Add(Me.nbtCreate)
        Me.Controls.Add(Me.nbtEdit)
        Me.Controls.Add(Me.nbtDelete)
        Me.Controls.Add(Me.nlvTimes)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.ncoStaff)
        Me.Controls.Add(Me.nbtDone)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(2560, 1400)
        Me.MinimumSize = New System.Drawing.Size(460, 600)
        Me.Name = "frmNewLookClockTimesEdit"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmNewLookClockTimesEdit"
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.cboStaff, 0)
        Me.Controls.SetChildIndex(Me.lvwTimes, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.lblStaff, 0)
        Me.Controls.SetChildIndex(Me.btnCreate, 0)
        Me.Controls.SetChildIndex(Me.btnDelete, 0)
        Me.Controls.SetChildIndex(Me.btnEdit, 0)
        Me.Controls.SetChildIndex(Me.ncoStaff, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.nlvTimes, 0)
        Me.Controls.SetChildIndex(Me.nbtDelete, 0)
        Me.Controls.SetChildIndex(Me.nbtEdit, 0)
        Me.Controls.SetChildIndex(Me.nbtCreate, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents ncoStaff As WelroDex.NewCombo
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlvTimes As WelroDex.NewListView
    Friend WithEvents nbtCreate As WelroDex.NewButton
    Friend WithEvents nbtEdit As WelroDex.NewButton
    Friend WithEvents nbtDelete As WelroDex.NewButton
End Class
End Namespace

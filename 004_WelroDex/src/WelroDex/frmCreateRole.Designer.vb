Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateRole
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
        Me._btnBGColour = New System.Windows.Forms.Button()
        Me.btnTextColour = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.clrPick = New System.Windows.Forms.ColorDialog()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.cboXeroTrack = New System.Windows.Forms.ComboBox()
        Me.txtMYOBJob = New System.Windows.Forms.TextBox()
        Me.lblTitleParallel = New System.Windows.Forms.Label()
        Me.cboXeroTrackParallel = New System.Windows.Forms.ComboBox()
        Me.txtParallelMYOBJob = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        '_btnBGColour
        '
        Me._btnBGColour.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._btnBGColour.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnBGColour.ForeColor = System.Drawing.Color.Black
        Me._btnBGColour.Location = New System.Drawing.Point(120, 115)
        Me._btnBGColour.Name = "_btnBGColour"
        Me._btnBGColour.Size = New System.Drawing.Size(116, 23)
        Me._btnBGColour.TabIndex = 19
        Me._btnBGColour.Text = "Background Colour"
        Me._btnBGColour.UseVisualStyleBackColor = True
        '
        'btnTextColour
        '
        Me.btnTextColour.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTextColour.Location = New System.Drawing.Point(253, 115)
        Me.btnTextColour.Name = "btnTextColour"
        Me.btnTextColour.Size = New System.Drawing.Size(116, 23)
        Me.btnTextColour.TabIndex = 18
        Me.btnTextColour.Text = "Text Colour"
        Me.btnTextColour.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(304, 144)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(223, 144)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 14
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(29, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Role Name*"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(154, 20)
        Me.txtName.MaxLength = 14
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(167, 20)
        Me.txtName.TabIndex = 12
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(-2, 50)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(149, 17)
        Me.lblTitle.TabIndex = 148
        Me.lblTitle.Text = ""
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboXeroTrack
        '
        Me.cboXeroTrack.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXeroTrack.FormattingEnabled = True
        Me.cboXeroTrack.Location = New System.Drawing.Point(154, 46)
        Me.cboXeroTrack.Name = "cboXeroTrack"
        Me.cboXeroTrack.Size = New System.Drawing.Size(170, 21)
        Me.cboXeroTrack.TabIndex = 149
        Me.cboXeroTrack.Visible = False
        '
        'txtMYOBJob
        '
        Me.txtMYOBJob.Location = New System.Drawing.Point(152, 48)
        Me.txtMYOBJob.MaxLength = 0
        Me.txtMYOBJob.Name = "txtMYOBJob"
        Me.txtMYOBJob.Size = New System.Drawing.Size(169, 20)
        Me.txtMYOBJob.TabIndex = 147
        '
        'lblTitleParallel
        '
        Me.lblTitleParallel.Location = New System.Drawing.Point(-2, 77)
        Me.lblTitleParallel.Name = "lblTitleParallel"
        Me.lblTitleParallel.Size = New System.Drawing.Size(149, 17)
        Me.lblTitleParallel.TabIndex = 151
        Me.lblTitleParallel.Text = ""
        Me.lblTitleParallel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cboXeroTrackParallel
        '
        Me.cboXeroTrackParallel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXeroTrackParallel.FormattingEnabled = True
        Me.cboXeroTrackParallel.Location = New System.Drawing.Point(154, 75)
        Me.cboXeroTrackParallel.Name = "cboXeroTrackParallel"
        Me.cboXeroTrackParallel.Size = New System.Drawing.Size(170, 21)
        Me.cboXeroTrackParallel.TabIndex = 152
        Me.cboXeroTrackParallel.Visible = False
        '
        'txtParallelMYOBJob
        '
        Me.txtParallelMYOBJob.Location = New System.Drawing.Point(152, 75)
        Me.txtParallelMYOBJob.MaxLength = 0
        Me.txtParallelMYOBJob.Name = "txtParallelMYOBJob"
        Me.txtParallelMYOBJob.Size = New System.Drawing.Size(169, 20)
        Me.txtParallelMYOBJob.TabIndex = 150
        '
        'frmCreateRole
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(391, 179)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTitleParallel)
        Me.Controls.Add(Me.cboXeroTrackParallel)
        Me.Controls.Add(Me.txtParallelMYOBJob)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.cboXeroTrack)
        Me.Controls.Add(Me.txtMYOBJob)
        Me.Controls.Add(Me._btnBGColour)
        Me.Controls.Add(Me.btnTextColour)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateRole"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create New Role"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents _btnBGColour As System.Windows.Forms.Button
    Public WithEvents btnTextColour As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents clrPick As System.Windows.Forms.ColorDialog
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents cboXeroTrack As System.Windows.Forms.ComboBox
    Public WithEvents txtMYOBJob As System.Windows.Forms.TextBox
    Public WithEvents lblTitleParallel As System.Windows.Forms.Label
    Public WithEvents cboXeroTrackParallel As System.Windows.Forms.ComboBox
    Public WithEvents txtParallelMYOBJob As System.Windows.Forms.TextBox
End Class
End Namespace

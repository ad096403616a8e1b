Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInternetRosterPortal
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
        Me.btnPublish = New System.Windows.Forms.Button()
        Me.btnUnpublish = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lvwUnpublished = New System.Windows.Forms.ListView()
        Me.colQualification = New System.Windows.Forms.ColumnHeader()
        Me.lvwPublished = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.chkShowWeekly = New System.Windows.Forms.CheckBox()
        Me.lblURL = New System.Windows.Forms.Label()
        Me.lblLoginInfo = New System.Windows.Forms.Label()
        Me.linkURL = New System.Windows.Forms.LinkLabel()
        Me.lblAllDepts = New System.Windows.Forms.Label()
        Me.btRePublish = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnPublish
        '
        Me.btnPublish.Location = New System.Drawing.Point(272, 112)
        Me.btnPublish.Name = "btnPublish"
        Me.btnPublish.Size = New System.Drawing.Size(75, 23)
        Me.btnPublish.TabIndex = 4
        Me.btnPublish.Text = "&Publish"
        Me.btnPublish.UseVisualStyleBackColor = True
        '
        'btnUnpublish
        '
        Me.btnUnpublish.Location = New System.Drawing.Point(272, 160)
        Me.btnUnpublish.Name = "btnUnpublish"
        Me.btnUnpublish.Size = New System.Drawing.Size(75, 23)
        Me.btnUnpublish.TabIndex = 5
        Me.btnUnpublish.Text = "&Unpublish"
        Me.btnUnpublish.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(533, 290)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "Cl&ose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lvwUnpublished
        '
        Me.lvwUnpublished.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colQualification})
        Me.lvwUnpublished.FullRowSelect = True
        Me.lvwUnpublished.HideSelection = False
        Me.lvwUnpublished.Location = New System.Drawing.Point(12, 12)
        Me.lvwUnpublished.MultiSelect = False
        Me.lvwUnpublished.Name = "lvwUnpublished"
        Me.lvwUnpublished.Size = New System.Drawing.Size(254, 272)
        Me.lvwUnpublished.TabIndex = 68
        Me.lvwUnpublished.UseCompatibleStateImageBehavior = False
        Me.lvwUnpublished.View = System.Windows.Forms.View.Details
        '
        'colQualification
        '
        Me.colQualification.Text = "Unpublished"
        Me.colQualification.Width = 222
        '
        'lvwPublished
        '
        Me.lvwPublished.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvwPublished.FullRowSelect = True
        Me.lvwPublished.HideSelection = False
        Me.lvwPublished.Location = New System.Drawing.Point(353, 12)
        Me.lvwPublished.MultiSelect = False
        Me.lvwPublished.Name = "lvwPublished"
        Me.lvwPublished.Size = New System.Drawing.Size(254, 272)
        Me.lvwPublished.TabIndex = 69
        Me.lvwPublished.UseCompatibleStateImageBehavior = False
        Me.lvwPublished.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Published"
        Me.ColumnHeader1.Width = 222
        '
        'chkShowWeekly
        '
        Me.chkShowWeekly.AutoSize = True
        Me.chkShowWeekly.Location = New System.Drawing.Point(12, 294)
        Me.chkShowWeekly.Name = "chkShowWeekly"
        Me.chkShowWeekly.Size = New System.Drawing.Size(92, 17)
        Me.chkShowWeekly.TabIndex = 70
        Me.chkShowWeekly.Text = "Show weekly"
        Me.chkShowWeekly.UseVisualStyleBackColor = True
        Me.chkShowWeekly.Visible = False
        '
        'lblURL
        '
        Me.lblURL.AutoSize = True
        Me.lblURL.Location = New System.Drawing.Point(201, 294)
        Me.lblURL.Name = "lblURL"
        Me.lblURL.Size = New System.Drawing.Size(35, 13)
        Me.lblURL.TabIndex = 71
        Me.lblURL.Text = "Portal"
        '
        'lblLoginInfo
        '
        Me.lblLoginInfo.AutoSize = True
        Me.lblLoginInfo.Location = New System.Drawing.Point(151, 320)
        Me.lblLoginInfo.Name = "lblLoginInfo"
        Me.lblLoginInfo.Size = New System.Drawing.Size(0, 13)
        Me.lblLoginInfo.TabIndex = 72
        '
        'linkURL
        '
        Me.linkURL.AutoSize = True
        Me.linkURL.Location = New System.Drawing.Point(234, 294)
        Me.linkURL.Name = "linkURL"
        Me.linkURL.Size = New System.Drawing.Size(0, 13)
        Me.linkURL.TabIndex = 73
        '
        'lblAllDepts
        '
        Me.lblAllDepts.AutoSize = True
        Me.lblAllDepts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAllDepts.Location = New System.Drawing.Point(13, 320)
        Me.lblAllDepts.Name = "lblAllDepts"
        Me.lblAllDepts.Size = New System.Drawing.Size(303, 13)
        Me.lblAllDepts.TabIndex = 74
        Me.lblAllDepts.Text = "Only selected department(s) to be published when Loch Publish is run"
        Me.lblAllDepts.Visible = False
        '
        'btRePublish
        '
        Me.btRePublish.Location = New System.Drawing.Point(456, 322)
        Me.btRePublish.Name = "btRePublish"
        Me.btRePublish.Size = New System.Drawing.Size(151, 23)
        Me.btRePublish.TabIndex = 75
        Me.btRePublish.Text = "Republish selected"
        Me.btRePublish.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Yellow
        Me.Label1.Location = New System.Drawing.Point(257, 348)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(351, 33)
        Me.Label1.TabIndex = 76
        Me.Label1.Text = "Email address and password same as for Loch Scheduler"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmInternetRosterPortal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 390)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btRePublish)
        Me.Controls.Add(Me.lblAllDepts)
        Me.Controls.Add(Me.linkURL)
        Me.Controls.Add(Me.lblLoginInfo)
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.chkShowWeekly)
        Me.Controls.Add(Me.lvwPublished)
        Me.Controls.Add(Me.lvwUnpublished)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUnpublish)
        Me.Controls.Add(Me.btnPublish)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInternetRosterPortal"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmInternetRosterPortal"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPublish As System.Windows.Forms.Button
    Friend WithEvents btnUnpublish As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lvwUnpublished As System.Windows.Forms.ListView
    Friend WithEvents colQualification As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwPublished As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkShowWeekly As System.Windows.Forms.CheckBox
    Friend WithEvents lblURL As System.Windows.Forms.Label
    Friend WithEvents lblLoginInfo As System.Windows.Forms.Label
    Friend WithEvents linkURL As System.Windows.Forms.LinkLabel
    Friend WithEvents lblAllDepts As System.Windows.Forms.Label
    Friend WithEvents btRePublish As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPubHols
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvwPubHols = New System.Windows.Forms.ListView()
        Me.colDate = New System.Windows.Forms.ColumnHeader()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnDownload = New System.Windows.Forms.Button()
        Me.chkHideAll = New System.Windows.Forms.CheckBox()
        Me._lblLocalPubHols = New System.Windows.Forms.Label()
        Me._lblGlobalPubHols = New System.Windows.Forms.Label()
        Me.grpKey = New System.Windows.Forms.GroupBox()
        Me.grpKey.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwPubHols
        '
        Me.lvwPubHols.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDate})
        Me.lvwPubHols.FullRowSelect = True
        Me.lvwPubHols.HideSelection = False
        Me.lvwPubHols.Location = New System.Drawing.Point(12, 35)
        Me.lvwPubHols.Name = "lvwPubHols"
        Me.lvwPubHols.Size = New System.Drawing.Size(280, 270)
        Me.lvwPubHols.TabIndex = 1
        Me.lvwPubHols.UseCompatibleStateImageBehavior = False
        Me.lvwPubHols.View = System.Windows.Forms.View.Details
        '
        'colDate
        '
        Me.colDate.Text = "Date"
        Me.colDate.Width = 253
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(298, 74)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(298, 103)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(297, 360)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(216, 360)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnDownload
        '
        Me.btnDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDownload.Location = New System.Drawing.Point(12, 360)
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.Size = New System.Drawing.Size(138, 23)
        Me.btnDownload.TabIndex = 7
        Me.btnDownload.Text = "&Download from CASL..."
        Me.btnDownload.UseVisualStyleBackColor = True
        '
        'chkHideAll
        '
        Me.chkHideAll.AutoSize = True
        Me.chkHideAll.Location = New System.Drawing.Point(20, 12)
        Me.chkHideAll.Name = "chkHideAll"
        Me.chkHideAll.Size = New System.Drawing.Size(175, 17)
        Me.chkHideAll.TabIndex = 8
        Me.chkHideAll.Text = "Hide All"
        Me.chkHideAll.UseVisualStyleBackColor = True
        Me.chkHideAll.Visible = False
        '
        '_lblLocalPubHols
        '
        Me._lblLocalPubHols.AutoSize = True
        Me._lblLocalPubHols.BackColor = System.Drawing.Color.White
        Me._lblLocalPubHols.ForeColor = System.Drawing.Color.Black
        Me._lblLocalPubHols.Location = New System.Drawing.Point(6, 19)
        Me._lblLocalPubHols.Name = "_lblLocalPubHols"
        Me._lblLocalPubHols.Size = New System.Drawing.Size(108, 13)
        Me._lblLocalPubHols.TabIndex = 9
        Me._lblLocalPubHols.Text = "Local Holidays:"
        '
        '_lblGlobalPubHols
        '
        Me._lblGlobalPubHols.AutoSize = True
        Me._lblGlobalPubHols.BackColor = System.Drawing.Color.Gray
        Me._lblGlobalPubHols.ForeColor = System.Drawing.Color.White
        Me._lblGlobalPubHols.Location = New System.Drawing.Point(129, 19)
        Me._lblGlobalPubHols.Name = "_lblGlobalPubHols"
        Me._lblGlobalPubHols.Size = New System.Drawing.Size(112, 13)
        Me._lblGlobalPubHols.TabIndex = 10
        Me._lblGlobalPubHols.Text = "Location Holidays:"
        '
        'grpKey
        '
        Me.grpKey.Controls.Add(Me._lblGlobalPubHols)
        Me.grpKey.Controls.Add(Me._lblLocalPubHols)
        Me.grpKey.Location = New System.Drawing.Point(20, 311)
        Me.grpKey.Name = "grpKey"
        Me.grpKey.Size = New System.Drawing.Size(271, 43)
        Me.grpKey.TabIndex = 11
        Me.grpKey.TabStop = False
        Me.grpKey.Text = "Key"
        Me.grpKey.Visible = False
        '
        'frmPubHols
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 389)
        Me.ControlBox = False
        Me.Controls.Add(Me.grpKey)
        Me.Controls.Add(Me.chkHideAll)
        Me.Controls.Add(Me.btnDownload)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lvwPubHols)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPubHols"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Holidays"
        Me.grpKey.ResumeLayout(False)
        Me.grpKey.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents lvwPubHols As System.Windows.Forms.ListView
    Public WithEvents colDate As System.Windows.Forms.ColumnHeader
    Public WithEvents btnAdd As System.Windows.Forms.Button
    Public WithEvents btnDelete As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents btnDownload As System.Windows.Forms.Button
    Public WithEvents chkHideAll As System.Windows.Forms.CheckBox
    Public WithEvents _lblLocalPubHols As System.Windows.Forms.Label
    Public WithEvents _lblGlobalPubHols As System.Windows.Forms.Label
    Public WithEvents grpKey As System.Windows.Forms.GroupBox
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdminClock
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.lvwClock = New System.Windows.Forms.ListView
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.colIn_0 = New System.Windows.Forms.ColumnHeader
        Me.colOut_0 = New System.Windows.Forms.ColumnHeader
        Me.dtpDate = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnPrevDay = New System.Windows.Forms.Button
        Me.btnNextDay = New System.Windows.Forms.Button
        Me.btnToday = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnCreate = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.ofdImport = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'lvwClock
        '
        Me.lvwClock.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwClock.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colIn_0, Me.colOut_0})
        Me.lvwClock.FullRowSelect = True
        Me.lvwClock.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwClock.HideSelection = False
        Me.lvwClock.Location = New System.Drawing.Point(12, 38)
        Me.lvwClock.MultiSelect = False
        Me.lvwClock.Name = "lvwClock"
        Me.lvwClock.Size = New System.Drawing.Size(668, 349)
        Me.lvwClock.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwClock.TabIndex = 1
        Me.lvwClock.UseCompatibleStateImageBehavior = False
        Me.lvwClock.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 152
        '
        'colIn_0
        '
        Me.colIn_0.Text = "In"
        Me.colIn_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colIn_0.Width = 80
        '
        'colOut_0
        '
        Me.colOut_0.Text = "Out"
        Me.colOut_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colOut_0.Width = 80
        '
        'dtpDate
        '
        Me.dtpDate.Location = New System.Drawing.Point(51, 12)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(222, 20)
        Me.dtpDate.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Week"
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnClose.Location = New System.Drawing.Point(605, 393)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnPrevDay
        '
        Me.btnPrevDay.Location = New System.Drawing.Point(279, 10)
        Me.btnPrevDay.Name = "btnPrevDay"
        Me.btnPrevDay.Size = New System.Drawing.Size(91, 22)
        Me.btnPrevDay.TabIndex = 4
        Me.btnPrevDay.Text = "Prev Week"
        Me.btnPrevDay.UseVisualStyleBackColor = True
        '
        'btnNextDay
        '
        Me.btnNextDay.Location = New System.Drawing.Point(376, 10)
        Me.btnNextDay.Name = "btnNextDay"
        Me.btnNextDay.Size = New System.Drawing.Size(91, 22)
        Me.btnNextDay.TabIndex = 5
        Me.btnNextDay.Text = "Next Week"
        Me.btnNextDay.UseVisualStyleBackColor = True
        '
        'btnToday
        '
        Me.btnToday.Location = New System.Drawing.Point(473, 10)
        Me.btnToday.Name = "btnToday"
        Me.btnToday.Size = New System.Drawing.Size(91, 22)
        Me.btnToday.TabIndex = 6
        Me.btnToday.Text = "This Week"
        Me.btnToday.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnEdit.Enabled = False
        Me.btnEdit.Location = New System.Drawing.Point(390, 393)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnEdit.TabIndex = 9
        Me.btnEdit.Text = "&Edit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(309, 393)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnCreate
        '
        Me.btnCreate.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCreate.Location = New System.Drawing.Point(228, 393)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 7
        Me.btnCreate.Text = "Add"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnPrint.Location = New System.Drawing.Point(12, 393)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 10
        Me.btnPrint.Text = "&Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnImport.Location = New System.Drawing.Point(147, 393)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 23)
        Me.btnImport.TabIndex = 11
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        Me.btnImport.Visible = False
        '
        'ofdImport
        '
        Me.ofdImport.FileName = ""
        '
        'frmAdminClock
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(692, 435)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.btnToday)
        Me.Controls.Add(Me.btnNextDay)
        Me.Controls.Add(Me.btnPrevDay)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.lvwClock)
        Me.KeyPreview = True
        Me.Name = "frmAdminClock"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Clocking History"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents lvwClock As System.Windows.Forms.ListView
    Public WithEvents colName As System.Windows.Forms.ColumnHeader
    Public WithEvents colIn_0 As System.Windows.Forms.ColumnHeader
    Public WithEvents colOut_0 As System.Windows.Forms.ColumnHeader
    Public WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents btnPrevDay As System.Windows.Forms.Button
    Public WithEvents btnNextDay As System.Windows.Forms.Button
    Public WithEvents btnToday As System.Windows.Forms.Button
    Public WithEvents btnEdit As System.Windows.Forms.Button
    Public WithEvents btnDelete As System.Windows.Forms.Button
    Public WithEvents btnCreate As System.Windows.Forms.Button
    Public WithEvents btnPrint As System.Windows.Forms.Button
    Public WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents ofdImport As System.Windows.Forms.OpenFileDialog
End Class
End Namespace

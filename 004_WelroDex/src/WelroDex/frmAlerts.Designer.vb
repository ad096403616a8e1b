Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAlerts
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
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lvwAlerts = New System.Windows.Forms.ListView()
        Me.colStaffName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colSites = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colMessage = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colDates = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.Location = New System.Drawing.Point(12, 526)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 1
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(697, 526)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lvwAlerts
        '
        Me.lvwAlerts.AllowColumnReorder = True
        Me.lvwAlerts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwAlerts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colStaffName, Me.colType, Me.colSites, Me.colMessage, Me.colDates})
        Me.lvwAlerts.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwAlerts.FullRowSelect = True
        Me.lvwAlerts.GridLines = True
        Me.lvwAlerts.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwAlerts.Location = New System.Drawing.Point(12, 4)
        Me.lvwAlerts.Name = "lvwAlerts"
        Me.lvwAlerts.Size = New System.Drawing.Size(760, 514)
        Me.lvwAlerts.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwAlerts.TabIndex = 3
        Me.lvwAlerts.UseCompatibleStateImageBehavior = False
        Me.lvwAlerts.View = System.Windows.Forms.View.Details
        '
        'colStaffName
        '
        Me.colStaffName.Text = StringTable.StringTable.GetMessageText(272256)
        Me.colStaffName.Width = 178
        '
        'colType
        '
        Me.colType.Text = "Type"
        Me.colType.Width = 114
        '
        'colSites
        '
        Me.colSites.Text = "Site"
        Me.colSites.Width = 113
        '
        'colMessage
        '
        Me.colMessage.Text = StringTable.StringTable.GetMessageText(2286)
        Me.colMessage.Width = 236
        '
        'colDates
        '
        Me.colDates.Text = "Dates"
        Me.colDates.Width = 115
        '
        'frmAlerts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.lvwAlerts)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPrint)
        Me.MinimizeBox = False
        Me.Name = "frmAlerts"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Alerts"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents btnPrint As System.Windows.Forms.Button
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents lvwAlerts As System.Windows.Forms.ListView
    Public WithEvents colStaffName As System.Windows.Forms.ColumnHeader
    Public WithEvents colMessage As System.Windows.Forms.ColumnHeader
    Public WithEvents colDates As System.Windows.Forms.ColumnHeader
    Public WithEvents colType As System.Windows.Forms.ColumnHeader
    Public WithEvents colSites As System.Windows.Forms.ColumnHeader
End Class
End Namespace

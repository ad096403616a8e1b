Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportExtraDetail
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
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblInstruct As System.Windows.Forms.Label
    Friend WithEvents grdRates As uctGrid
    Friend WithEvents updHours As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblHours As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportExtraDetail))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblInstruct = New System.Windows.Forms.Label
        Me.grdRates = New uctGrid
        Me.updHours = New System.Windows.Forms.NumericUpDown
        Me.lblHours = New System.Windows.Forms.Label
        CType(Me.updHours, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(306, 287)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(387, 287)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblInstruct
        '
        Me.lblInstruct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInstruct.BackColor = System.Drawing.Color.White
        Me.lblInstruct.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.Location = New System.Drawing.Point(0, 0)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.Size = New System.Drawing.Size(489, 51)
        Me.lblInstruct.TabIndex = 18
        Me.lblInstruct.Text = "There are extra details required for the following rates"
        '
        'grdRates
        '
        Me.grdRates.Location = New System.Drawing.Point(131, 114)
        Me.grdRates.Name = "grdRates"
        Me.grdRates.Size = New System.Drawing.Size(217, 130)
        Me.grdRates.TabIndex = 65
        Me.grdRates.usrAdvanced = "disallowGridSwapping,allowResizeColumnWidths,disallowResizeRowHeights"
        Me.grdRates.usrAllowColumnSort = False
        Me.grdRates.usrAllowRowDrag = False
        Me.grdRates.usrColHeaderHeight = 25
        Me.grdRates.usrColWidthIsPercentage = True
        Me.grdRates.usrFrozenColumnCount = 0
        Me.grdRates.usrRowHeaderWidth = 0
        Me.grdRates.usrRowHeight = 22
        Me.grdRates.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        '
        'updHours
        '
        Me.updHours.DecimalPlaces = 2
        Me.updHours.Location = New System.Drawing.Point(256, 74)
        Me.updHours.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.updHours.Name = "updHours"
        Me.updHours.Size = New System.Drawing.Size(70, 20)
        Me.updHours.TabIndex = 66
        '
        'lblHours
        '
        Me.lblHours.Location = New System.Drawing.Point(153, 76)
        Me.lblHours.Name = "lblHours"
        Me.lblHours.Size = New System.Drawing.Size(97, 14)
        Me.lblHours.TabIndex = 67
        Me.lblHours.Text = "Fixed Hours"
        Me.lblHours.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmImportExtraDetail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 322)
        Me.ControlBox = False
        Me.Controls.Add(Me.updHours)
        Me.Controls.Add(Me.lblHours)
        Me.Controls.Add(Me.grdRates)
        Me.Controls.Add(Me.lblInstruct)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportExtraDetail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Provide Rate Details"
        CType(Me.updHours, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace

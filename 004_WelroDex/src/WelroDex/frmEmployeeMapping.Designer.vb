Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmployeeMapping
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEmployeeMapping))
        Me.grdMain = New WelroDex.uctGrid()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'grdMain
        '
        Me.grdMain.AutoResizeColumns = False
        Me.grdMain.Location = New System.Drawing.Point(12, 41)
        Me.grdMain.Name = "grdMain"
        Me.grdMain.Size = New System.Drawing.Size(454, 382)
        Me.grdMain.TabIndex = 17
        Me.grdMain.usrAdvanced = ""
        Me.grdMain.usrAllowColumnSort = False
        Me.grdMain.usrAllowMultiSelect = False
        Me.grdMain.usrAllowRowDrag = False
        Me.grdMain.usrColHeaderHeight = 20
        Me.grdMain.usrColWidthIsPercentage = True
        Me.grdMain.usrFrozenColumnCount = 0
        Me.grdMain.usrIncludeCommasInNumericValues = False
        Me.grdMain.usrRowHeaderWidth = 0
        Me.grdMain.usrRowHeight = 22
        Me.grdMain.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.grdMain.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(392, 443)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(311, 443)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 18
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmEmployeeMapping
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(479, 478)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grdMain)
        Me.Name = "frmEmployeeMapping"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Employee Mapping"
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents grdMain As WelroDex.uctGrid
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAccrual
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccrual))
        Me._grdMain = New WelroDex.uctGrid()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblBal = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.dteAccrueAsAt = New WelroDex.uctDate()
        Me.SuspendLayout()
        '
        '_grdMain
        '
        Me._grdMain.ForeColor = System.Drawing.SystemColors.WindowText
        Me._grdMain.Location = New System.Drawing.Point(12, 12)
        Me._grdMain.Name = "_grdMain"
        Me._grdMain.Size = New System.Drawing.Size(534, 294)
        Me._grdMain.TabIndex = 28
        Me._grdMain.usrAdvanced = resources.GetString("_grdMain.usrAdvanced")
        Me._grdMain.usrAllowColumnSort = True
        Me._grdMain.usrAllowMultiSelect = False
        Me._grdMain.usrAllowRowDrag = False
        Me._grdMain.usrColHeaderHeight = 35
        Me._grdMain.usrColWidthIsPercentage = True
        Me._grdMain.usrFrozenColumnCount = 0
        Me._grdMain.usrIncludeCommasInNumericValues = False
        Me._grdMain.usrRowHeaderWidth = 0
        Me._grdMain.usrRowHeight = 22
        Me._grdMain.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me._grdMain.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(546, 323)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 30
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(465, 323)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 29
        Me.btnOK.Text = "Save"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 314)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(108, 13)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Accrue leave as at:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(102, 340)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 13)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = ""
        '
        'lblBal
        '
        Me.lblBal.AutoSize = True
        Me.lblBal.Location = New System.Drawing.Point(125, 340)
        Me.lblBal.Name = "lblBal"
        Me.lblBal.Size = New System.Drawing.Size(42, 13)
        Me.lblBal.TabIndex = 34
        Me.lblBal.Text = "Balance"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(552, 159)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 36
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(552, 130)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 35
        Me.btnCreate.Text = "Add"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(316, 323)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(75, 23)
        Me.btnPrint.TabIndex = 38
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'dteAccrueAsAt
        '
        Me.dteAccrueAsAt.Location = New System.Drawing.Point(125, 311)
        Me.dteAccrueAsAt.MaximumSize = New System.Drawing.Size(0, 20)
        Me.dteAccrueAsAt.MinimumSize = New System.Drawing.Size(94, 20)
        Me.dteAccrueAsAt.Name = "dteAccrueAsAt"
        Me.dteAccrueAsAt.Size = New System.Drawing.Size(94, 20)
        Me.dteAccrueAsAt.TabIndex = 37
        Me.dteAccrueAsAt.Value = ""
        '
        'frmAccrual
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(637, 360)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.dteAccrueAsAt)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.lblBal)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me._grdMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmAccrual"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Accrue Leave"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents _grdMain As WelroDex.uctGrid
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents Label5 As System.Windows.Forms.Label
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents lblBal As System.Windows.Forms.Label
    Protected WithEvents btnDelete As System.Windows.Forms.Button
    Protected WithEvents btnCreate As System.Windows.Forms.Button
    Protected WithEvents dteAccrueAsAt As WelroDex.uctDate
    Protected WithEvents btnPrint As System.Windows.Forms.Button
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddSite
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
        Me.mtbUsername = New System.Windows.Forms.MaskedTextBox()
        Me.mtbCode = New System.Windows.Forms.MaskedTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cboServer = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDisplayName = New System.Windows.Forms.TextBox()
        Me.txtOldInsCode = New System.Windows.Forms.MaskedTextBox()
        Me.lblold = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'mtbUsername
        '
        Me.mtbUsername.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mtbUsername.Location = New System.Drawing.Point(130, 85)
        Me.mtbUsername.Mask = ""
        Me.mtbUsername.Name = "mtbUsername"
        Me.mtbUsername.Size = New System.Drawing.Size(100, 20)
        Me.mtbUsername.TabIndex = 2
        '
        'mtbCode
        '
        Me.mtbCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mtbCode.Location = New System.Drawing.Point(130, 111)
        Me.mtbCode.Mask = "00-0000.000-00"
        Me.mtbCode.Name = "mtbCode"
        Me.mtbCode.Size = New System.Drawing.Size(157, 20)
        Me.mtbCode.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(83, 61)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 139
        Me.Label1.Text = "Server:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(37, 114)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(87, 13)
        Me.Label19.TabIndex = 137
        Me.Label19.Text = "Install Code"
        '
        'cboServer
        '
        Me.cboServer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServer.FormattingEnabled = True
        Me.cboServer.Items.AddRange(New Object() {"comodojo", "vui_one", "vui_two", "vui_three", "val", "avery", "mdkgateway", "ngthsbro", "unallocated", "nygrammar", "std_paul", "std_martin", "std_philip", "std_casimir", "std_mary", "std_raphael", "std_catherine", "std_leonard", "sci_rose", "sci_columba", "sci_agnes", "sci_lucy", "sci_thomas", "sci_cecilia", "sci_gabriel", "sci_benedict", "rdg_marydell", "rdg_seabury", "rdg_newman", "sia_mcvinney", "rps_thexharding"})
        Me.cboServer.Location = New System.Drawing.Point(130, 58)
        Me.cboServer.Name = "cboServer"
        Me.cboServer.Size = New System.Drawing.Size(121, 21)
        Me.cboServer.TabIndex = 1
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(66, 88)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(58, 13)
        Me.Label18.TabIndex = 135
        Me.Label18.Text = "Username:"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(238, 197)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(157, 197)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(51, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 142
        Me.Label2.Text = "Display Name"
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Location = New System.Drawing.Point(130, 30)
        Me.txtDisplayName.Name = "txtDisplayName"
        Me.txtDisplayName.Size = New System.Drawing.Size(100, 20)
        Me.txtDisplayName.TabIndex = 0
        '
        'txtOldInsCode
        '
        Me.txtOldInsCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOldInsCode.Location = New System.Drawing.Point(130, 153)
        Me.txtOldInsCode.Mask = "00-0000.000-00"
        Me.txtOldInsCode.Name = "txtOldInsCode"
        Me.txtOldInsCode.ReadOnly = True
        Me.txtOldInsCode.Size = New System.Drawing.Size(157, 20)
        Me.txtOldInsCode.TabIndex = 143
        '
        'lblold
        '
        Me.lblold.AutoSize = True
        Me.lblold.Location = New System.Drawing.Point(0, 153)
        Me.lblold.Name = "lblold"
        Me.lblold.Size = New System.Drawing.Size(125, 13)
        Me.lblold.TabIndex = 144
        Me.lblold.Text = "Delete this Install Code:"
        '
        'frmAddSite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(339, 247)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtOldInsCode)
        Me.Controls.Add(Me.lblold)
        Me.Controls.Add(Me.txtDisplayName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.mtbUsername)
        Me.Controls.Add(Me.mtbCode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.cboServer)
        Me.Controls.Add(Me.Label18)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddSite"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Site"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents mtbUsername As System.Windows.Forms.MaskedTextBox
    Protected WithEvents mtbCode As System.Windows.Forms.MaskedTextBox
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents Label19 As System.Windows.Forms.Label
    Protected WithEvents cboServer As System.Windows.Forms.ComboBox
    Protected WithEvents Label18 As System.Windows.Forms.Label
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Protected WithEvents txtOldInsCode As System.Windows.Forms.MaskedTextBox
    Protected WithEvents lblold As System.Windows.Forms.Label
End Class


End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddrLookup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddrLookup))
        Me.splitterMain = New System.Windows.Forms.SplitContainer()
        Me.btnManualInput = New System.Windows.Forms.Button()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.lblInformation = New System.Windows.Forms.Label()
        Me._lblRequired = New System.Windows.Forms.Label()
        Me.btnFindGPS = New System.Windows.Forms.Button()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.txtCountry = New System.Windows.Forms.TextBox()
        Me.lblState = New System.Windows.Forms.Label()
        Me.txtState = New System.Windows.Forms.TextBox()
        Me.lblPostcode = New System.Windows.Forms.Label()
        Me.txtPostcode = New System.Windows.Forms.TextBox()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.lblGPSy = New System.Windows.Forms.Label()
        Me.lblGPSx = New System.Windows.Forms.Label()
        Me.lblOutputAddress = New System.Windows.Forms.Label()
        Me.wb = New System.Windows.Forms.WebBrowser()
        Me.txturl = New System.Windows.Forms.TextBox()
        Me.txtradd = New System.Windows.Forms.TextBox()
        Me.btnDone = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.splitterMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitterMain.Panel1.SuspendLayout()
        Me.splitterMain.Panel2.SuspendLayout()
        Me.splitterMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitterMain
        '
        Me.splitterMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splitterMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitterMain.Location = New System.Drawing.Point(0, 0)
        Me.splitterMain.Name = "splitterMain"
        Me.splitterMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitterMain.Panel1
        '
        Me.splitterMain.Panel1.Controls.Add(Me.btnManualInput)
        Me.splitterMain.Panel1.Controls.Add(Me.lblInstructions)
        Me.splitterMain.Panel1.Controls.Add(Me.lblInformation)
        Me.splitterMain.Panel1.Controls.Add(Me._lblRequired)
        Me.splitterMain.Panel1.Controls.Add(Me.btnFindGPS)
        Me.splitterMain.Panel1.Controls.Add(Me.lblCountry)
        Me.splitterMain.Panel1.Controls.Add(Me.txtCountry)
        Me.splitterMain.Panel1.Controls.Add(Me.lblState)
        Me.splitterMain.Panel1.Controls.Add(Me.txtState)
        Me.splitterMain.Panel1.Controls.Add(Me.lblPostcode)
        Me.splitterMain.Panel1.Controls.Add(Me.txtPostcode)
        Me.splitterMain.Panel1.Controls.Add(Me.lblAddress)
        Me.splitterMain.Panel1.Controls.Add(Me.txtAddress)
        '
        'splitterMain.Panel2
        '
        Me.splitterMain.Panel2.Controls.Add(Me.lblGPSy)
        Me.splitterMain.Panel2.Controls.Add(Me.lblGPSx)
        Me.splitterMain.Panel2.Controls.Add(Me.lblOutputAddress)
        Me.splitterMain.Panel2.Controls.Add(Me.wb)
        Me.splitterMain.Panel2.Controls.Add(Me.txturl)
        Me.splitterMain.Panel2.Controls.Add(Me.txtradd)
        Me.splitterMain.Size = New System.Drawing.Size(855, 536)
        Me.splitterMain.SplitterDistance = 180
        Me.splitterMain.TabIndex = 0
        '
        'btnManualInput
        '
        Me.btnManualInput.Location = New System.Drawing.Point(170, 145)
        Me.btnManualInput.Name = "btnManualInput"
        Me.btnManualInput.Size = New System.Drawing.Size(115, 23)
        Me.btnManualInput.TabIndex = 6
        Me.btnManualInput.Text = "Manual Input"
        Me.btnManualInput.UseVisualStyleBackColor = True
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.Location = New System.Drawing.Point(517, 24)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(326, 130)
        Me.lblInstructions.TabIndex = 5
        Me.lblInstructions.Text = resources.GetString("lblInstructions.Text")
        '
        'lblInformation
        '
        Me.lblInformation.AutoSize = True
        Me.lblInformation.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInformation.Location = New System.Drawing.Point(46, 9)
        Me.lblInformation.Name = "lblInformation"
        Me.lblInformation.Size = New System.Drawing.Size(446, 16)
        Me.lblInformation.TabIndex = 4
        Me.lblInformation.Text = "lblInformation"
        '
        '_lblRequired
        '
        Me._lblRequired.AutoSize = True
        Me._lblRequired.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._lblRequired.ForeColor = System.Drawing.Color.Red
        Me._lblRequired.Location = New System.Drawing.Point(494, 36)
        Me._lblRequired.Name = "_lblRequired"
        Me._lblRequired.Size = New System.Drawing.Size(17, 24)
        Me._lblRequired.TabIndex = 3
        Me._lblRequired.Text = "*"
        '
        'btnFindGPS
        '
        Me.btnFindGPS.Location = New System.Drawing.Point(49, 145)
        Me.btnFindGPS.Name = "btnFindGPS"
        Me.btnFindGPS.Size = New System.Drawing.Size(115, 23)
        Me.btnFindGPS.TabIndex = 4
        Me.btnFindGPS.Text = "&Google Lookup"
        Me.btnFindGPS.UseVisualStyleBackColor = True
        '
        'lblCountry
        '
        Me.lblCountry.AutoSize = True
        Me.lblCountry.Location = New System.Drawing.Point(46, 116)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(46, 13)
        Me.lblCountry.TabIndex = 1
        Me.lblCountry.Text = "Country"
        '
        'txtCountry
        '
        Me.txtCountry.Location = New System.Drawing.Point(147, 113)
        Me.txtCountry.Name = "txtCountry"
        Me.txtCountry.Size = New System.Drawing.Size(134, 20)
        Me.txtCountry.TabIndex = 3
        Me.txtCountry.Text = StringTable.StringTable.GetMessageText(214240)
        '
        'lblState
        '
        Me.lblState.AutoSize = True
        Me.lblState.Location = New System.Drawing.Point(46, 90)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(35, 13)
        Me.lblState.TabIndex = 1
        Me.lblState.Text = "State"
        '
        'txtState
        '
        Me.txtState.Location = New System.Drawing.Point(147, 87)
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(134, 20)
        Me.txtState.TabIndex = 2
        '
        'lblPostcode
        '
        Me.lblPostcode.AutoSize = True
        Me.lblPostcode.Location = New System.Drawing.Point(46, 64)
        Me.lblPostcode.Name = "lblPostcode"
        Me.lblPostcode.Size = New System.Drawing.Size(55, 13)
        Me.lblPostcode.TabIndex = 1
        Me.lblPostcode.Text = "Postcode"
        '
        'txtPostcode
        '
        Me.txtPostcode.Location = New System.Drawing.Point(147, 61)
        Me.txtPostcode.Name = "txtPostcode"
        Me.txtPostcode.Size = New System.Drawing.Size(99, 20)
        Me.txtPostcode.TabIndex = 1
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(46, 38)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(48, 13)
        Me.lblAddress.TabIndex = 1
        Me.lblAddress.Text = "Address"
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(147, 35)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(341, 20)
        Me.txtAddress.TabIndex = 0
        '
        'lblGPSy
        '
        Me.lblGPSy.AutoSize = True
        Me.lblGPSy.Location = New System.Drawing.Point(691, 34)
        Me.lblGPSy.Name = "lblGPSy"
        Me.lblGPSy.Size = New System.Drawing.Size(49, 13)
        Me.lblGPSy.TabIndex = 23
        Me.lblGPSy.Text = "label3"
        '
        'lblGPSx
        '
        Me.lblGPSx.AutoSize = True
        Me.lblGPSx.Location = New System.Drawing.Point(531, 34)
        Me.lblGPSx.Name = "lblGPSx"
        Me.lblGPSx.Size = New System.Drawing.Size(49, 13)
        Me.lblGPSx.TabIndex = 22
        Me.lblGPSx.Text = "label2"
        '
        'lblOutputAddress
        '
        Me.lblOutputAddress.AutoSize = True
        Me.lblOutputAddress.Location = New System.Drawing.Point(32, 34)
        Me.lblOutputAddress.Name = "lblOutputAddress"
        Me.lblOutputAddress.Size = New System.Drawing.Size(83, 13)
        Me.lblOutputAddress.TabIndex = 21
        Me.lblOutputAddress.Text = "label1"
        '
        'wb
        '
        Me.wb.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wb.IsWebBrowserContextMenuEnabled = False
        Me.wb.Location = New System.Drawing.Point(0, 59)
        Me.wb.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wb.Name = "wb"
        Me.wb.Size = New System.Drawing.Size(855, 293)
        Me.wb.TabIndex = 0
        '
        'txturl
        '
        Me.txturl.Location = New System.Drawing.Point(22, 4)
        Me.txturl.Name = "txturl"
        Me.txturl.ReadOnly = True
        Me.txturl.Size = New System.Drawing.Size(821, 20)
        Me.txturl.TabIndex = 15
        '
        'txtradd
        '
        Me.txtradd.Location = New System.Drawing.Point(147, 31)
        Me.txtradd.Multiline = True
        Me.txtradd.Name = "txtradd"
        Me.txtradd.ReadOnly = True
        Me.txtradd.Size = New System.Drawing.Size(361, 23)
        Me.txtradd.TabIndex = 17
        '
        'btnDone
        '
        Me.btnDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDone.Location = New System.Drawing.Point(765, 553)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(75, 23)
        Me.btnDone.TabIndex = 1
        Me.btnDone.Text = "Use"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(665, 553)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmAddrLookup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(855, 588)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDone)
        Me.Controls.Add(Me.splitterMain)
        Me.Name = "frmAddrLookup"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmAddress Lookup"
        Me.splitterMain.Panel1.ResumeLayout(False)
        Me.splitterMain.Panel1.PerformLayout()
        Me.splitterMain.Panel2.ResumeLayout(False)
        Me.splitterMain.Panel2.PerformLayout()
        CType(Me.splitterMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitterMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents splitterMain As System.Windows.Forms.SplitContainer
    Protected WithEvents wb As System.Windows.Forms.WebBrowser
    Protected WithEvents btnDone As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents txturl As System.Windows.Forms.TextBox
    Protected WithEvents txtradd As System.Windows.Forms.TextBox
    Protected WithEvents lblOutputAddress As System.Windows.Forms.Label
    Protected WithEvents lblGPSy As System.Windows.Forms.Label
    Protected WithEvents lblGPSx As System.Windows.Forms.Label
    Protected WithEvents btnFindGPS As System.Windows.Forms.Button
    Protected WithEvents lblCountry As System.Windows.Forms.Label
    Protected WithEvents txtCountry As System.Windows.Forms.TextBox
    Protected WithEvents lblState As System.Windows.Forms.Label
    Protected WithEvents txtState As System.Windows.Forms.TextBox
    Protected WithEvents lblPostcode As System.Windows.Forms.Label
    Protected WithEvents txtPostcode As System.Windows.Forms.TextBox
    Protected WithEvents lblAddress As System.Windows.Forms.Label
    Protected WithEvents txtAddress As System.Windows.Forms.TextBox
    Protected WithEvents _lblRequired As System.Windows.Forms.Label
    Protected WithEvents lblInformation As System.Windows.Forms.Label
    Protected WithEvents lblInstructions As System.Windows.Forms.Label
    Protected WithEvents btnManualInput As System.Windows.Forms.Button

End Class
End Namespace

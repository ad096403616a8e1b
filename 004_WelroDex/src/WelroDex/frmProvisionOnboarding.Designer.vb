Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProvisionOnboarding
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
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.txtCompanyName = New System.Windows.Forms.TextBox()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.lblABN = New System.Windows.Forms.Label()
        Me.txtABN = New System.Windows.Forms.TextBox()
        Me.lblAddressLine1 = New System.Windows.Forms.Label()
        Me.txtAddressLine1 = New System.Windows.Forms.TextBox()
        Me.lblAddressLine2 = New System.Windows.Forms.Label()
        Me.txtAddressLine2 = New System.Windows.Forms.TextBox()
        Me.lblCity = New System.Windows.Forms.Label()
        Me.txtCity = New System.Windows.Forms.TextBox()
        Me.lblState = New System.Windows.Forms.Label()
        Me.lblPostCode = New System.Windows.Forms.Label()
        Me.txtPostcode = New System.Windows.Forms.TextBox()
        Me.lblPhoneNumber = New System.Windows.Forms.Label()
        Me.txtPhoneNumber = New System.Windows.Forms.TextBox()
        Me.lblSuperFunds = New System.Windows.Forms.Label()
        Me.btnProvision = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cbState = New System.Windows.Forms.ComboBox()
        Me.txtSuperFundFilter = New System.Windows.Forms.TextBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.lvwSuperFunds = New System.Windows.Forms.ListView()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colABN = New System.Windows.Forms.ColumnHeader()
        Me.colUSI = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'lblCompanyName
        '
        Me.lblCompanyName.AutoSize = True
        Me.lblCompanyName.Location = New System.Drawing.Point(12, 54)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(82, 13)
        Me.lblCompanyName.TabIndex = 6
        Me.lblCompanyName.Text = "Company Name"
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(12, 70)
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(222, 20)
        Me.txtCompanyName.TabIndex = 7
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.Location = New System.Drawing.Point(12, 15)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(57, 13)
        Me.lblFirstName.TabIndex = 0
        Me.lblFirstName.Text = "First Name"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(12, 31)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(222, 20)
        Me.txtFirstName.TabIndex = 1
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.Location = New System.Drawing.Point(242, 15)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(58, 13)
        Me.lblLastName.TabIndex = 2
        Me.lblLastName.Text = "Last Name"
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(245, 31)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(222, 20)
        Me.txtLastName.TabIndex = 3
        '
        'lblABN
        '
        Me.lblABN.AutoSize = True
        Me.lblABN.Location = New System.Drawing.Point(15, 93)
        Me.lblABN.Name = "lblABN"
        Me.lblABN.Size = New System.Drawing.Size(66, 13)
        Me.lblABN.TabIndex = 10
        Me.lblABN.Text = "ABN"
        '
        'txtABN
        '
        Me.txtABN.Location = New System.Drawing.Point(12, 109)
        Me.txtABN.Name = "txtABN"
        Me.txtABN.Size = New System.Drawing.Size(455, 20)
        Me.txtABN.TabIndex = 11
        '
        'lblAddressLine1
        '
        Me.lblAddressLine1.AutoSize = True
        Me.lblAddressLine1.Location = New System.Drawing.Point(12, 132)
        Me.lblAddressLine1.Name = "lblAddressLine1"
        Me.lblAddressLine1.Size = New System.Drawing.Size(77, 13)
        Me.lblAddressLine1.TabIndex = 12
        Me.lblAddressLine1.Text = "Address Line 1"
        '
        'txtAddressLine1
        '
        Me.txtAddressLine1.Location = New System.Drawing.Point(12, 148)
        Me.txtAddressLine1.Name = "txtAddressLine1"
        Me.txtAddressLine1.Size = New System.Drawing.Size(455, 20)
        Me.txtAddressLine1.TabIndex = 13
        '
        'lblAddressLine2
        '
        Me.lblAddressLine2.AutoSize = True
        Me.lblAddressLine2.Location = New System.Drawing.Point(9, 171)
        Me.lblAddressLine2.Name = "lblAddressLine2"
        Me.lblAddressLine2.Size = New System.Drawing.Size(77, 13)
        Me.lblAddressLine2.TabIndex = 14
        Me.lblAddressLine2.Text = "Address Line 2"
        '
        'txtAddressLine2
        '
        Me.txtAddressLine2.Location = New System.Drawing.Point(12, 187)
        Me.txtAddressLine2.Name = "txtAddressLine2"
        Me.txtAddressLine2.Size = New System.Drawing.Size(455, 20)
        Me.txtAddressLine2.TabIndex = 15
        '
        'lblCity
        '
        Me.lblCity.AutoSize = True
        Me.lblCity.Location = New System.Drawing.Point(9, 210)
        Me.lblCity.Name = "lblCity"
        Me.lblCity.Size = New System.Drawing.Size(24, 13)
        Me.lblCity.TabIndex = 16
        Me.lblCity.Text = "City"
        '
        'txtCity
        '
        Me.txtCity.Location = New System.Drawing.Point(12, 226)
        Me.txtCity.Name = "txtCity"
        Me.txtCity.Size = New System.Drawing.Size(145, 20)
        Me.txtCity.TabIndex = 17
        '
        'lblState
        '
        Me.lblState.AutoSize = True
        Me.lblState.Location = New System.Drawing.Point(161, 210)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(32, 13)
        Me.lblState.TabIndex = 18
        Me.lblState.Text = "State"
        '
        'lblPostCode
        '
        Me.lblPostCode.AutoSize = True
        Me.lblPostCode.Location = New System.Drawing.Point(319, 210)
        Me.lblPostCode.Name = "lblPostCode"
        Me.lblPostCode.Size = New System.Drawing.Size(52, 13)
        Me.lblPostCode.TabIndex = 20
        Me.lblPostCode.Text = "Postcode"
        '
        'txtPostcode
        '
        Me.txtPostcode.Location = New System.Drawing.Point(322, 226)
        Me.txtPostcode.Name = "txtPostcode"
        Me.txtPostcode.Size = New System.Drawing.Size(145, 20)
        Me.txtPostcode.TabIndex = 21
        '
        'lblPhoneNumber
        '
        Me.lblPhoneNumber.AutoSize = True
        Me.lblPhoneNumber.Location = New System.Drawing.Point(242, 54)
        Me.lblPhoneNumber.Name = "lblPhoneNumber"
        Me.lblPhoneNumber.Size = New System.Drawing.Size(78, 13)
        Me.lblPhoneNumber.TabIndex = 8
        Me.lblPhoneNumber.Text = "Phone Number"
        '
        'txtPhoneNumber
        '
        Me.txtPhoneNumber.Location = New System.Drawing.Point(245, 70)
        Me.txtPhoneNumber.Name = "txtPhoneNumber"
        Me.txtPhoneNumber.Size = New System.Drawing.Size(222, 20)
        Me.txtPhoneNumber.TabIndex = 9
        '
        'lblSuperFunds
        '
        Me.lblSuperFunds.AutoSize = True
        Me.lblSuperFunds.Location = New System.Drawing.Point(12, 269)
        Me.lblSuperFunds.Name = "lblSuperFunds"
        Me.lblSuperFunds.Size = New System.Drawing.Size(99, 13)
        Me.lblSuperFunds.TabIndex = 22
        Me.lblSuperFunds.Text = "Superannuation Fund"
        '
        'btnProvision
        '
        Me.btnProvision.Location = New System.Drawing.Point(307, 499)
        Me.btnProvision.Name = "btnProvision"
        Me.btnProvision.Size = New System.Drawing.Size(75, 23)
        Me.btnProvision.TabIndex = 24
        Me.btnProvision.Text = "Provision"
        Me.btnProvision.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(388, 499)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 25
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cbState
        '
        Me.cbState.FormattingEnabled = True
        Me.cbState.Items.AddRange(New Object() {"NSW", "VIC", "QLD", "TAS", "NT", "WA", "SA", "ACT"})
        Me.cbState.Location = New System.Drawing.Point(164, 226)
        Me.cbState.Name = "cbState"
        Me.cbState.Size = New System.Drawing.Size(145, 21)
        Me.cbState.TabIndex = 19
        '
        'txtSuperFundFilter
        '
        Me.txtSuperFundFilter.Location = New System.Drawing.Point(50, 285)
        Me.txtSuperFundFilter.Name = "txtSuperFundFilter"
        Me.txtSuperFundFilter.Size = New System.Drawing.Size(208, 20)
        Me.txtSuperFundFilter.TabIndex = 26
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(15, 288)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(29, 13)
        Me.lblFilter.TabIndex = 27
        Me.lblFilter.Text = "Filter"
        '
        'lvwSuperFunds
        '
        Me.lvwSuperFunds.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colABN, Me.colUSI})
        Me.lvwSuperFunds.FullRowSelect = True
        Me.lvwSuperFunds.GridLines = True
        Me.lvwSuperFunds.HideSelection = False
        Me.lvwSuperFunds.Location = New System.Drawing.Point(12, 311)
        Me.lvwSuperFunds.Name = "lvwSuperFunds"
        Me.lvwSuperFunds.Size = New System.Drawing.Size(455, 182)
        Me.lvwSuperFunds.TabIndex = 28
        Me.lvwSuperFunds.UseCompatibleStateImageBehavior = False
        Me.lvwSuperFunds.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 200
        '
        'colABN
        '
        Me.colABN.Text = "ABN"
        Me.colABN.Width = 200
        '
        'colUSI
        '
        Me.colUSI.Text = "USI"
        Me.colUSI.Width = 180
        '
        'frmProvisionOnboarding
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(479, 534)
        Me.ControlBox = False
        Me.Controls.Add(Me.lvwSuperFunds)
        Me.Controls.Add(Me.lblFilter)
        Me.Controls.Add(Me.txtSuperFundFilter)
        Me.Controls.Add(Me.cbState)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnProvision)
        Me.Controls.Add(Me.lblSuperFunds)
        Me.Controls.Add(Me.lblPhoneNumber)
        Me.Controls.Add(Me.txtPhoneNumber)
        Me.Controls.Add(Me.lblPostCode)
        Me.Controls.Add(Me.txtPostcode)
        Me.Controls.Add(Me.lblState)
        Me.Controls.Add(Me.lblCity)
        Me.Controls.Add(Me.txtCity)
        Me.Controls.Add(Me.lblAddressLine2)
        Me.Controls.Add(Me.txtAddressLine2)
        Me.Controls.Add(Me.lblAddressLine1)
        Me.Controls.Add(Me.txtAddressLine1)
        Me.Controls.Add(Me.lblABN)
        Me.Controls.Add(Me.txtABN)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.lblCompanyName)
        Me.Controls.Add(Me.txtCompanyName)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProvisionOnboarding"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Staff Member"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected WithEvents lblCompanyName As System.Windows.Forms.Label
    Protected WithEvents txtCompanyName As System.Windows.Forms.TextBox
    Protected WithEvents lblFirstName As System.Windows.Forms.Label
    Protected WithEvents txtFirstName As System.Windows.Forms.TextBox
    Protected WithEvents lblLastName As System.Windows.Forms.Label
    Protected WithEvents txtLastName As System.Windows.Forms.TextBox
    Protected WithEvents lblABN As System.Windows.Forms.Label
    Protected WithEvents txtABN As System.Windows.Forms.TextBox
    Protected WithEvents lblAddressLine1 As System.Windows.Forms.Label
    Protected WithEvents txtAddressLine1 As System.Windows.Forms.TextBox
    Protected WithEvents lblAddressLine2 As System.Windows.Forms.Label
    Protected WithEvents txtAddressLine2 As System.Windows.Forms.TextBox
    Protected WithEvents lblCity As System.Windows.Forms.Label
    Protected WithEvents txtCity As System.Windows.Forms.TextBox
    Protected WithEvents lblState As System.Windows.Forms.Label
    Protected WithEvents lblPostCode As System.Windows.Forms.Label
    Protected WithEvents txtPostcode As System.Windows.Forms.TextBox
    Protected WithEvents lblPhoneNumber As System.Windows.Forms.Label
    Protected WithEvents txtPhoneNumber As System.Windows.Forms.TextBox
    Protected WithEvents lblSuperFunds As System.Windows.Forms.Label
    Protected WithEvents btnProvision As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents cbState As System.Windows.Forms.ComboBox
    Protected WithEvents txtSuperFundFilter As System.Windows.Forms.TextBox
    Protected WithEvents lblFilter As System.Windows.Forms.Label
    Protected WithEvents lvwSuperFunds As System.Windows.Forms.ListView
    Protected WithEvents colName As System.Windows.Forms.ColumnHeader
    Protected WithEvents colABN As System.Windows.Forms.ColumnHeader
    Protected WithEvents colUSI As System.Windows.Forms.ColumnHeader
End Class
End Namespace

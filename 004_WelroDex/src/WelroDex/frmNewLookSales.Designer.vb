Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookSales
    Inherits WelroDex.frmSales

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components) Is Nothing Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookSales))
        Dim DateGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DateGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DateGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DateGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DateGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.nbtGo = New WelroDex.NewButton()
        Me.nbtCancel = New WelroDex.NewButton()
        Me.NewTitleBar1 = New WelroDex.NewTitleBar()
        Me.nlchkFullSalesData = New WelroDex.NewCheckBox()
        Me.NewDataGridView1 = New WelroDex.NewDataGridView()
        Me.nldteFromDate = New WelroDex.NewDateTimePicker()
        Me.nldteToDate = New WelroDex.NewDateTimePicker()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.nlbtnExport = New WelroDex.NewButton()
        CType(Me.NewDataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(100, 100)
        Me.btnGo.Size = New System.Drawing.Size(0, 0)
        Me.btnGo.Visible = False
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Location = New System.Drawing.Point(100, 100)
        Me.DateTimePicker1.Size = New System.Drawing.Size(0, 20)
        Me.DateTimePicker1.Visible = False
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(100, 100)
        Me.btnExport.Size = New System.Drawing.Size(0, 0)
        Me.btnExport.Visible = False
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.Location = New System.Drawing.Point(100, 100)
        Me.DateTimePicker2.Size = New System.Drawing.Size(0, 20)
        Me.DateTimePicker2.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 100)
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(100, 100)
        Me.Label2.Visible = False
        '
        'chkFullSalesData
        '
        Me.chkFullSalesData.Location = New System.Drawing.Point(100, 100)
        '
        'nbtGo
        '
        Me.nbtGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtGo.FlatAppearance.BorderSize = 0
        Me.nbtGo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtGo.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtGo.Highlight = True
        Me.nbtGo.InvertBorder = False
        Me.nbtGo.Location = New System.Drawing.Point(844, 595)
        Me.nbtGo.Name = "nbtGo"
        Me.nbtGo.OverrideButtonColours = False
        Me.nbtGo.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtGo.Size = New System.Drawing.Size(115, 33)
        Me.nbtGo.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtGo.TabIndex = 74
        Me.nbtGo.Text = "Go"
        Me.nbtGo.UseVisualStyleBackColor = False
        Me.nbtGo.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(723, 595)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 83
        Me.nbtCancel.Text = "Cancel"
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = WelroDex.NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = WelroDex.NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = True
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(982, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = "New Look Sales"
        Me.NewTitleBar1.TextStyle = WelroDex.NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nlchkFullSalesData
        '
        Me.nlchkFullSalesData.AutoSize = True
        Me.nlchkFullSalesData.BackColor = System.Drawing.Color.Transparent
        Me.nlchkFullSalesData.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkFullSalesData.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkFullSalesData.Highlight = False
        Me.nlchkFullSalesData.Location = New System.Drawing.Point(28, 76)
        Me.nlchkFullSalesData.Name = "nlchkFullSalesData"
        Me.nlchkFullSalesData.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkFullSalesData.Size = New System.Drawing.Size(143, 33)
        Me.nlchkFullSalesData.TabIndex = 85
        Me.nlchkFullSalesData.Text = "Show Full Sales Data"
        Me.nlchkFullSalesData.UseVisualStyleBackColor = False
        '
        'NewDataGridView1
        '
        Me.NewDataGridView1.AllowUserToAddRows = False
        Me.NewDataGridView1.AllowUserToDeleteRows = False
        Me.NewDataGridView1.AllowUserToResizeRows = False
        DateGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(240, Byte), Integer))
        DateGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        Me.NewDataGridView1.AlternatingRowsDefaultCellStyle = DateGridViewCellStyle1
        Me.NewDataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewDataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.NewDataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NewDataGridView1.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.NewDataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DateGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DateGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DateGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        DateGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DateGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DateGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DateGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NewDataGridView1.ColumnHeadersDefaultCellStyle = DateGridViewCellStyle2
        Me.NewDataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DateGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DateGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DateGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        DateGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DateGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(97, Byte), Integer))
        DateGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DateGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.NewDataGridView1.DefaultCellStyle = DateGridViewCellStyle3
        Me.NewDataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.NewDataGridView1.EnableHeadersVisualStyles = False
        Me.NewDataGridView1.FontForDisplay = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.NewDataGridView1.GridColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.NewDataGridView1.Location = New System.Drawing.Point(12, 115)
        Me.NewDataGridView1.Name = "NewDataGridView1"
        Me.NewDataGridView1.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DateGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DateGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DateGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        DateGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DateGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DateGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DateGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.NewDataGridView1.RowHeadersDefaultCellStyle = DateGridViewCellStyle4
        Me.NewDataGridView1.RowHeadersVisible = False
        Me.NewDataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DateGridViewCellStyle5.BackColor = System.Drawing.Color.White
        DateGridViewCellStyle5.ForeColor = System.Drawing.Color.Black
        DateGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(97, Byte), Integer))
        DateGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black
        Me.NewDataGridView1.RowsDefaultCellStyle = DateGridViewCellStyle5
        Me.NewDataGridView1.RowTemplate.Height = 35
        Me.NewDataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.NewDataGridView1.ShowCellErrors = False
        Me.NewDataGridView1.ShowCellToolTips = False
        Me.NewDataGridView1.ShowEditingIcon = False
        Me.NewDataGridView1.ShowRowErrors = False
        Me.NewDataGridView1.Size = New System.Drawing.Size(947, 462)
        Me.NewDataGridView1.TabIndex = 86
        '
        'nldteFromDate
        '
        Me.nldteFromDate.AllowBlank = False
        Me.nldteFromDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nldteFromDate.AutoSize = True
        Me.nldteFromDate.FirstDayOfWeek = 7
        Me.nldteFromDate.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nldteFromDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.nldteFromDate.Location = New System.Drawing.Point(123, 595)
        Me.nldteFromDate.MaximumSize = New System.Drawing.Size(145, 33)
        Me.nldteFromDate.MinimumSize = New System.Drawing.Size(145, 33)
        Me.nldteFromDate.Name = "nldteFromDate"
        Me.nldteFromDate.SetWidth = 130
        Me.nldteFromDate.Size = New System.Drawing.Size(145, 33)
        Me.nldteFromDate.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.nldteFromDate.TabIndex = 87
        Me.nldteFromDate.TabStop = False
        Me.nldteFromDate.UseExtendedDateFormat = False
        '
        'nldteToDate
        '
        Me.nldteToDate.AllowBlank = False
        Me.nldteToDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nldteToDate.AutoSize = True
        Me.nldteToDate.FirstDayOfWeek = 7
        Me.nldteToDate.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nldteToDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.nldteToDate.Location = New System.Drawing.Point(417, 595)
        Me.nldteToDate.MaximumSize = New System.Drawing.Size(145, 33)
        Me.nldteToDate.MinimumSize = New System.Drawing.Size(145, 33)
        Me.nldteToDate.Name = "nldteToDate"
        Me.nldteToDate.SetWidth = 130
        Me.nldteToDate.Size = New System.Drawing.Size(145, 33)
        Me.nldteToDate.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.nldteToDate.TabIndex = 88
        Me.nldteToDate.TabStop = False
        Me.nldteToDate.UseExtendedDateFormat = False
        '
        'NewLabel1
        '
        Me.NewLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.Location = New System.Drawing.Point(35, 602)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(82, 18)
        Me.NewLabel1.TabIndex = 89
        Me.NewLabel1.Text = "From Date :"
        '
        'NewLabel2
        '
        Me.NewLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.Location = New System.Drawing.Point(339, 602)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(61, 18)
        Me.NewLabel2.TabIndex = 90
        Me.NewLabel2.Text = "To Date :"
        '
        'nlbtnExport
        '
        Me.nlbtnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlbtnExport.FlatAppearance.BorderSize = 0
        Me.nlbtnExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnExport.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnExport.Highlight = False
        Me.nlbtnExport.InvertBorder = False
        Me.nlbtnExport.Location = New System.Drawing.Point(602, 595)
        Me.nlbtnExport.Name = "nlbtnExport"
        Me.nlbtnExport.OverrideButtonColours = False
        Me.nlbtnExport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnExport.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnExport.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnExport.TabIndex = 91
        Me.nlbtnExport.Text = "Export"
        Me.nlbtnExport.UseVisualStyleBackColor = False
        Me.nlbtnExport.VeryRound = False
        '
        'frmNewLookSales
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(988, 652)
        Me.Controls.Add(Me.nlbtnExport)
        Me.Controls.Add(Me.NewLabel2)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.nldteToDate)
        Me.Controls.Add(Me.nldteFromDate)
        Me.Controls.Add(Me.NewDataGridView1)
        Me.Controls.Add(Me.nlchkFullSalesData)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtGo)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookSales"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = "frmNewLookSales"
        Me.Controls.SetChildIndex(Me.nbtGo, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.btnGo, 0)
        Me.Controls.SetChildIndex(Me.DateTimePicker1, 0)
        Me.Controls.SetChildIndex(Me.btnExport, 0)
        Me.Controls.SetChildIndex(Me.DateTimePicker2, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.chkFullSalesData, 0)
        Me.Controls.SetChildIndex(Me.nlchkFullSalesData, 0)
        Me.Controls.SetChildIndex(Me.NewDataGridView1, 0)
        Me.Controls.SetChildIndex(Me.nldteFromDate, 0)
        Me.Controls.SetChildIndex(Me.nldteToDate, 0)
        Me.Controls.SetChildIndex(Me.NewLabel1, 0)
        Me.Controls.SetChildIndex(Me.NewLabel2, 0)
        Me.Controls.SetChildIndex(Me.nlbtnExport, 0)
        CType(Me.NewDataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents nbtGo As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nlchkFullSalesData As NewCheckBox
    Friend WithEvents NewDataGridView1 As NewDataGridView
    Friend WithEvents nldteFromDate As NewDateTimePicker
    Friend WithEvents nldteToDate As NewDateTimePicker
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents nlbtnExport As NewButton
End Class
End Namespace

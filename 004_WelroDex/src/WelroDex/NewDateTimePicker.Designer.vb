Namespace WelroDex
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class NewDateTimePicker
        Inherits System.Windows.Forms.DateTimePicker

        'Control overrides dispose to clean up the component list.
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
            Me.pnlMain = New System.Windows.Forms.Panel()
            Me.C1TextBox1 = New C1.Win.C1Input.C1TextBox()
            Me.C1DateEdit1 = New C1.Win.C1Input.C1DateEdit()
            Me.MonthCalendar1 = New System.Windows.Forms.MonthCalendar()
            Me.pnlMain.SuspendLayout()
            CType(Me.C1TextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.C1DateEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'pnlMain
            '
            Me.pnlMain.Controls.Add(Me.C1TextBox1)
            Me.pnlMain.Controls.Add(Me.C1DateEdit1)
            Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlMain.Location = New System.Drawing.Point(0, 0)
            Me.pnlMain.Name = StringTable.StringTable.GetMessageText(350978)
            Me.pnlMain.Size = New System.Drawing.Size(111, 19)
            Me.pnlMain.TabIndex = 0
            '
            'C1TextBox1
            '
            Me.C1TextBox1.AutoSize = False
            Me.C1TextBox1.BorderColor = System.Drawing.Color.LightGray
            Me.C1TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.C1TextBox1.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.C1TextBox1.Location = New System.Drawing.Point(0, 0)
            Me.C1TextBox1.Name = StringTable.StringTable.GetMessageText(444324)
            Me.C1TextBox1.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
            Me.C1TextBox1.Size = New System.Drawing.Size(72, 32)
            Me.C1TextBox1.TabIndex = 1
            Me.C1TextBox1.Tag = Nothing
            Me.C1TextBox1.Value = ""
            Me.C1TextBox1.VerticalAlign = C1.Win.C1Input.VerticalAlignEnum.Middle
            '
            'C1DateEdit1
            '
            Me.C1DateEdit1.AllowSpinLoop = False
            Me.C1DateEdit1.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.C1DateEdit1.Calendar.CurrentCulture = New System.Globalization.CultureInfo(StringTable.StringTable.GetMessageText(444348))
            Me.C1DateEdit1.Calendar.DayNameLength = 1
            Me.C1DateEdit1.CustomFormat = StringTable.StringTable.GetMessageText(222032)
            Me.C1DateEdit1.FormatType = C1.Win.C1Input.FormatTypeEnum.CustomFormat
            Me.C1DateEdit1.ImagePadding = New System.Windows.Forms.Padding(0)
            Me.C1DateEdit1.Location = New System.Drawing.Point(663, 491)
            Me.C1DateEdit1.Name = StringTable.StringTable.GetMessageText(444362)
            Me.C1DateEdit1.Size = New System.Drawing.Size(138, 16)
            Me.C1DateEdit1.TabIndex = 39
            Me.C1DateEdit1.Tag = Nothing
            Me.C1DateEdit1.VerticalAlign = C1.Win.C1Input.VerticalAlignEnum.Middle
            Me.C1DateEdit1.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.UpDown
            '
            'MonthCalendar1
            '
            Me.MonthCalendar1.Location = New System.Drawing.Point(28, 273)
            Me.MonthCalendar1.MaxSelectionCount = 1
            Me.MonthCalendar1.Name = StringTable.StringTable.GetMessageText(444388)
            Me.MonthCalendar1.TabIndex = 14
            '
            'NewDateTimePicker
            '
            Me.Controls.Add(Me.MonthCalendar1)
            Me.Controls.Add(Me.pnlMain)
            Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Format = System.Windows.Forms.DateTimePickerFormat.Short
            Me.Size = New System.Drawing.Size(115, 23)
            Me.TabStop = False
            Me.pnlMain.ResumeLayout(False)
            CType(Me.C1TextBox1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.C1DateEdit1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents pnlMain As System.Windows.Forms.Panel
        Friend WithEvents C1TextBox1 As C1.Win.C1Input.C1TextBox
        Friend WithEvents MonthCalendar1 As System.Windows.Forms.MonthCalendar
        Friend WithEvents C1DateEdit1 As C1.Win.C1Input.C1DateEdit

    End Class
End Namespace

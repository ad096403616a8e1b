Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookAddressLookup
    Inherits frmAddrLookup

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookAddressLookup))
        Me.nbtDone = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.NewTitleBar1 = New NewTitleBar()
        Me.nllblAddress = New NewLabel()
        Me.nllblPostcode = New NewLabel()
        Me.nllblState = New NewLabel()
        Me.nllblCountry = New NewLabel()
        Me.nllblInformation = New NewLabel()
        Me.nlbtnLookupAddress = New NewButton()
        Me.nlbtnManualInput = New NewButton()
        Me.nltxtAddress = New NewTextBox()
        Me.nltxtPostcode = New NewTextBox()
        Me.nltxtState = New NewTextBox()
        Me.nltxtCountry = New NewTextBox()
        Me.nlbtnRequired = New NewLabel()
        Me.nlWB = New System.Windows.Forms.WebBrowser()
        Me.nlSplitterMain = New System.Windows.Forms.SplitContainer()
        Me.nllblInstructions = New NewLabel()
        Me.nllblGPSy = New NewLabel()
        Me.nllblGPSx = New NewLabel()
        Me.nllblOutputAddress = New NewLabel()
        Me.nltxtOutputAddress = New NewTextBox()
        Me.nltxtURL = New NewTextBox()
        CType(Me.splitterMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitterMain.Panel1.SuspendLayout()
        Me.splitterMain.Panel2.SuspendLayout()
        Me.splitterMain.SuspendLayout()
        CType(Me.nlSplitterMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlSplitterMain.Panel1.SuspendLayout()
        Me.nlSplitterMain.Panel2.SuspendLayout()
        Me.nlSplitterMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitterMain
        '
        Me.splitterMain.Location = New System.Drawing.Point(100, 100)
        Me.splitterMain.Size = New System.Drawing.Size(0, 54)
        Me.splitterMain.Visible = False
        '
        'btnDone
        '
        Me.btnDone.Location = New System.Drawing.Point(100, 100)
        Me.btnDone.Size = New System.Drawing.Size(0, 0)
        Me.btnDone.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(100, 100)
        Me.btnCancel.Size = New System.Drawing.Size(0, 0)
        Me.btnCancel.Visible = False
        '
        'txturl
        '
        Me.txturl.Location = New System.Drawing.Point(100, 100)
        Me.txturl.Size = New System.Drawing.Size(0, 20)
        Me.txturl.Text = ""
        Me.txturl.Visible = False
        '
        'txtradd
        '
        Me.txtradd.Location = New System.Drawing.Point(100, 100)
        Me.txtradd.Size = New System.Drawing.Size(0, 0)
        Me.txtradd.Visible = False
        '
        'lblOutputAddress
        '
        Me.lblOutputAddress.Location = New System.Drawing.Point(100, 100)
        Me.lblOutputAddress.Visible = False
        '
        'lblGPSy
        '
        Me.lblGPSy.Location = New System.Drawing.Point(100, 100)
        Me.lblGPSy.Visible = False
        '
        'lblGPSx
        '
        Me.lblGPSx.Location = New System.Drawing.Point(100, 100)
        Me.lblGPSx.Visible = False
        '
        'btnFindGPS
        '
        Me.btnFindGPS.Location = New System.Drawing.Point(100, 100)
        Me.btnFindGPS.Size = New System.Drawing.Size(0, 0)
        Me.btnFindGPS.Visible = False
        '
        'lblCountry
        '
        Me.lblCountry.Location = New System.Drawing.Point(100, 100)
        Me.lblCountry.Visible = False
        '
        'txtCountry
        '
        Me.txtCountry.Location = New System.Drawing.Point(100, 100)
        Me.txtCountry.Size = New System.Drawing.Size(0, 20)
        Me.txtCountry.Visible = False
        '
        'lblState
        '
        Me.lblState.Location = New System.Drawing.Point(100, 100)
        Me.lblState.Visible = False
        '
        'txtState
        '
        Me.txtState.Location = New System.Drawing.Point(100, 100)
        Me.txtState.Size = New System.Drawing.Size(0, 20)
        Me.txtState.Visible = False
        '
        'lblPostcode
        '
        Me.lblPostcode.Location = New System.Drawing.Point(100, 100)
        Me.lblPostcode.Visible = False
        '
        'txtPostcode
        '
        Me.txtPostcode.Location = New System.Drawing.Point(100, 100)
        Me.txtPostcode.Size = New System.Drawing.Size(0, 20)
        Me.txtPostcode.Visible = False
        '
        'lblAddress
        '
        Me.lblAddress.Location = New System.Drawing.Point(100, 100)
        Me.lblAddress.Visible = False
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(100, 100)
        Me.txtAddress.Size = New System.Drawing.Size(0, 20)
        Me.txtAddress.Visible = False
        '
        '_lblRequired
        '
        Me._lblRequired.Location = New System.Drawing.Point(100, 100)
        Me._lblRequired.Visible = False
        '
        'lblInformation
        '
        Me.lblInformation.Location = New System.Drawing.Point(100, 100)
        Me.lblInformation.Visible = False
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(100, 100)
        Me.lblInstructions.Visible = False
        '
        'btnManualInput
        '
        Me.btnManualInput.Location = New System.Drawing.Point(100, 100)
        Me.btnManualInput.Size = New System.Drawing.Size(0, 0)
        Me.btnManualInput.Visible = False
        '
        'nbtDone
        '
        Me.nbtDone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtDone.FlatAppearance.BorderSize = 0
        Me.nbtDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtDone.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtDone.Highlight = True
        Me.nbtDone.InvertBorder = False
        Me.nbtDone.Location = New System.Drawing.Point(876, 711)
        Me.nbtDone.Name = "nbtDone"
        Me.nbtDone.OverrideButtonColours = False
        Me.nbtDone.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtDone.Size = New System.Drawing.Size(115, 33)
        Me.nbtDone.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtDone.TabIndex = 74
        Me.nbtDone.Text = ""
        Me.nbtDone.UseVisualStyleBackColor = False
        Me.nbtDone.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(755, 711)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 83
        Me.nbtCancel.Text = ""
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.White
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.FromArgb(1, 122, 204)
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject("NewTitleBar1.Icon"), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = "NewTitleBar1"
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1014, 67)
        Me.NewTitleBar1.TabIndex = 84
        Me.NewTitleBar1.Text = ""
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nllblAddress
        '
        Me.nllblAddress.AutoSize = True
        Me.nllblAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblAddress.Location = New System.Drawing.Point(35, 53)
        Me.nllblAddress.Name = "nllblAddress"
        Me.nllblAddress.Size = New System.Drawing.Size(67, 18)
        Me.nllblAddress.TabIndex = 85
        Me.nllblAddress.Text = "Address *"
        '
        'nllblPostcode
        '
        Me.nllblPostcode.AutoSize = True
        Me.nllblPostcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblPostcode.Location = New System.Drawing.Point(25, 97)
        Me.nllblPostcode.Name = "nllblPostcode"
        Me.nllblPostcode.Size = New System.Drawing.Size(77, 18)
        Me.nllblPostcode.TabIndex = 86
        Me.nllblPostcode.Text = "Postcode"
        '
        'nllblState
        '
        Me.nllblState.AutoSize = True
        Me.nllblState.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblState.Location = New System.Drawing.Point(55, 139)
        Me.nllblState.Name = "nllblState"
        Me.nllblState.Size = New System.Drawing.Size(47, 18)
        Me.nllblState.TabIndex = 87
        Me.nllblState.Text = "State"
        '
        'nllblCountry
        '
        Me.nllblCountry.AutoSize = True
        Me.nllblCountry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblCountry.Location = New System.Drawing.Point(34, 179)
        Me.nllblCountry.Name = "nllblCountry"
        Me.nllblCountry.Size = New System.Drawing.Size(68, 18)
        Me.nllblCountry.TabIndex = 88
        Me.nllblCountry.Text = "Country *"
        '
        'nllblInformation
        '
        Me.nllblInformation.AutoSize = True
        Me.nllblInformation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblInformation.Location = New System.Drawing.Point(31, 13)
        Me.nllblInformation.Name = "nllblInformation"
        Me.nllblInformation.Size = New System.Drawing.Size(520, 18)
        Me.nllblInformation.TabIndex = 89
        Me.nllblInformation.Text = ""
        '
        'nlbtnLookupAddress
        '
        Me.nlbtnLookupAddress.FlatAppearance.BorderSize = 0
        Me.nlbtnLookupAddress.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnLookupAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnLookupAddress.Highlight = False
        Me.nlbtnLookupAddress.InvertBorder = False
        Me.nlbtnLookupAddress.Location = New System.Drawing.Point(95, 224)
        Me.nlbtnLookupAddress.Name = "nlbtnLookupAddress"
        Me.nlbtnLookupAddress.OverrideButtonColours = False
        Me.nlbtnLookupAddress.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnLookupAddress.Size = New System.Drawing.Size(149, 33)
        Me.nlbtnLookupAddress.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnLookupAddress.TabIndex = 90
        Me.nlbtnLookupAddress.Text = "Lookup Address"
        Me.nlbtnLookupAddress.UseVisualStyleBackColor = False
        Me.nlbtnLookupAddress.VeryRound = False
        '
        'nlbtnManualInput
        '
        Me.nlbtnManualInput.FlatAppearance.BorderSize = 0
        Me.nlbtnManualInput.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnManualInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnManualInput.Highlight = False
        Me.nlbtnManualInput.InvertBorder = False
        Me.nlbtnManualInput.Location = New System.Drawing.Point(250, 224)
        Me.nlbtnManualInput.Name = "nlbtnManualInput"
        Me.nlbtnManualInput.OverrideButtonColours = False
        Me.nlbtnManualInput.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnManualInput.Size = New System.Drawing.Size(149, 33)
        Me.nlbtnManualInput.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnManualInput.TabIndex = 91
        Me.nlbtnManualInput.Text = "Manual Input"
        Me.nlbtnManualInput.UseVisualStyleBackColor = False
        Me.nlbtnManualInput.VeryRound = False
        '
        'nltxtAddress
        '
        Me.nltxtAddress.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtAddress.EditMaskActual = Nothing
        Me.nltxtAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtAddress.HintText = ""
        Me.nltxtAddress.Location = New System.Drawing.Point(114, 45)
        Me.nltxtAddress.Multiline = True
        Me.nltxtAddress.MultilineNewLook = False
        Me.nltxtAddress.Name = "nltxtAddress"
        Me.nltxtAddress.ReadOnly = True
        Me.nltxtAddress.ReadOnlyNewLook = False
        Me.nltxtAddress.Size = New System.Drawing.Size(362, 33)
        Me.nltxtAddress.TabIndex = 92
        Me.nltxtAddress.TabStop = False
        Me.nltxtAddress.UsePasswordChar = False
        '
        'nltxtPostcode
        '
        Me.nltxtPostcode.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtPostcode.EditMaskActual = Nothing
        Me.nltxtPostcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtPostcode.HintText = ""
        Me.nltxtPostcode.Location = New System.Drawing.Point(114, 89)
        Me.nltxtPostcode.Multiline = True
        Me.nltxtPostcode.MultilineNewLook = False
        Me.nltxtPostcode.Name = "nltxtPostcode"
        Me.nltxtPostcode.ReadOnly = True
        Me.nltxtPostcode.ReadOnlyNewLook = False
        Me.nltxtPostcode.Size = New System.Drawing.Size(139, 33)
        Me.nltxtPostcode.TabIndex = 93
        Me.nltxtPostcode.TabStop = False
        Me.nltxtPostcode.UsePasswordChar = False
        '
        'nltxtState
        '
        Me.nltxtState.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtState.EditMaskActual = Nothing
        Me.nltxtState.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtState.HintText = ""
        Me.nltxtState.Location = New System.Drawing.Point(114, 131)
        Me.nltxtState.Multiline = True
        Me.nltxtState.MultilineNewLook = False
        Me.nltxtState.Name = "nltxtState"
        Me.nltxtState.ReadOnly = True
        Me.nltxtState.ReadOnlyNewLook = False
        Me.nltxtState.Size = New System.Drawing.Size(246, 33)
        Me.nltxtState.TabIndex = 94
        Me.nltxtState.TabStop = False
        Me.nltxtState.UsePasswordChar = False
        '
        'nltxtCountry
        '
        Me.nltxtCountry.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtCountry.EditMaskActual = Nothing
        Me.nltxtCountry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtCountry.HintText = ""
        Me.nltxtCountry.Location = New System.Drawing.Point(114, 174)
        Me.nltxtCountry.Multiline = True
        Me.nltxtCountry.MultilineNewLook = False
        Me.nltxtCountry.Name = "nltxtCountry"
        Me.nltxtCountry.ReadOnly = True
        Me.nltxtCountry.ReadOnlyNewLook = False
        Me.nltxtCountry.Size = New System.Drawing.Size(246, 33)
        Me.nltxtCountry.TabIndex = 95
        Me.nltxtCountry.TabStop = False
        Me.nltxtCountry.Text = "Australia"
        Me.nltxtCountry.UsePasswordChar = False
        '
        'nlbtnRequired
        '
        Me.nlbtnRequired.AutoSize = True
        Me.nlbtnRequired.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnRequired.ForeColor = System.Drawing.Color.Red
        Me.nlbtnRequired.Location = New System.Drawing.Point(482, 53)
        Me.nlbtnRequired.Name = "nlbtnRequired"
        Me.nlbtnRequired.Size = New System.Drawing.Size(14, 18)
        Me.nlbtnRequired.TabIndex = 96
        Me.nlbtnRequired.Text = ""
        '
        'nlWB
        '
        Me.nlWB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlWB.Location = New System.Drawing.Point(3, 84)
        Me.nlWB.MinimumSize = New System.Drawing.Size(20, 20)
        Me.nlWB.Name = "nlWB"
        Me.nlWB.Size = New System.Drawing.Size(1002, 268)
        Me.nlWB.TabIndex = 97
        '
        'nlSplitterMain
        '
        Me.nlSplitterMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlSplitterMain.Location = New System.Drawing.Point(6, 76)
        Me.nlSplitterMain.Name = "nlSplitterMain"
        Me.nlSplitterMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'nlSplitterMain.Panel1
        '
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nllblInstructions)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nllblAddress)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nllblPostcode)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nlbtnRequired)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nllblState)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nltxtCountry)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nllblCountry)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nltxtState)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nllblInformation)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nltxtPostcode)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nlbtnLookupAddress)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nltxtAddress)
        Me.nlSplitterMain.Panel1.Controls.Add(Me.nlbtnManualInput)
        '
        'nlSplitterMain.Panel2
        '
        Me.nlSplitterMain.Panel2.Controls.Add(Me.nllblGPSy)
        Me.nlSplitterMain.Panel2.Controls.Add(Me.nllblGPSx)
        Me.nlSplitterMain.Panel2.Controls.Add(Me.nllblOutputAddress)
        Me.nlSplitterMain.Panel2.Controls.Add(Me.nltxtOutputAddress)
        Me.nlSplitterMain.Panel2.Controls.Add(Me.nltxtURL)
        Me.nlSplitterMain.Panel2.Controls.Add(Me.nlWB)
        Me.nlSplitterMain.Size = New System.Drawing.Size(1008, 629)
        Me.nlSplitterMain.SplitterDistance = 270
        Me.nlSplitterMain.TabIndex = 98
        '
        'nllblInstructions
        '
        Me.nllblInstructions.AutoSize = True
        Me.nllblInstructions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblInstructions.Location = New System.Drawing.Point(505, 53)
        Me.nllblInstructions.Name = "nllblInstructions"
        Me.nllblInstructions.Size = New System.Drawing.Size(480, 180)
        Me.nllblInstructions.TabIndex = 97
        Me.nllblInstructions.Text = resources.GetString("nllblInstructions.Text")
        '
        'nllblGPSy
        '
        Me.nllblGPSy.AutoSize = True
        Me.nllblGPSy.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblGPSy.Location = New System.Drawing.Point(819, 53)
        Me.nllblGPSy.Name = "nllblGPSy"
        Me.nllblGPSy.Size = New System.Drawing.Size(64, 18)
        Me.nllblGPSy.TabIndex = 102
        Me.nllblGPSy.Text = "GPS Y"
        '
        'nllblGPSx
        '
        Me.nllblGPSx.AutoSize = True
        Me.nllblGPSx.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblGPSx.Location = New System.Drawing.Point(616, 53)
        Me.nllblGPSx.Name = "nllblGPSx"
        Me.nllblGPSx.Size = New System.Drawing.Size(64, 18)
        Me.nllblGPSx.TabIndex = 101
        Me.nllblGPSx.Text = "GPS X"
        '
        'nllblOutputAddress
        '
        Me.nllblOutputAddress.AutoSize = True
        Me.nllblOutputAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblOutputAddress.Location = New System.Drawing.Point(25, 53)
        Me.nllblOutputAddress.Name = "nllblOutputAddress"
        Me.nllblOutputAddress.Size = New System.Drawing.Size(121, 18)
        Me.nllblOutputAddress.TabIndex = 100
        Me.nllblOutputAddress.Text = "Address"
        '
        'nltxtOutputAddress
        '
        Me.nltxtOutputAddress.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtOutputAddress.EditMaskActual = Nothing
        Me.nltxtOutputAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtOutputAddress.HintText = ""
        Me.nltxtOutputAddress.Location = New System.Drawing.Point(160, 45)
        Me.nltxtOutputAddress.Multiline = True
        Me.nltxtOutputAddress.MultilineNewLook = False
        Me.nltxtOutputAddress.Name = "nltxtOutputAddress"
        Me.nltxtOutputAddress.ReadOnly = True
        Me.nltxtOutputAddress.ReadOnlyNewLook = False
        Me.nltxtOutputAddress.Size = New System.Drawing.Size(433, 33)
        Me.nltxtOutputAddress.TabIndex = 99
        Me.nltxtOutputAddress.TabStop = False
        Me.nltxtOutputAddress.UsePasswordChar = False
        '
        'nltxtURL
        '
        Me.nltxtURL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtURL.EditMaskActual = Nothing
        Me.nltxtURL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtURL.HintText = ""
        Me.nltxtURL.Location = New System.Drawing.Point(19, 6)
        Me.nltxtURL.Multiline = True
        Me.nltxtURL.MultilineNewLook = False
        Me.nltxtURL.Name = "nltxtURL"
        Me.nltxtURL.ReadOnly = True
        Me.nltxtURL.ReadOnlyNewLook = False
        Me.nltxtURL.Size = New System.Drawing.Size(966, 33)
        Me.nltxtURL.TabIndex = 98
        Me.nltxtURL.TabStop = False
        Me.nltxtURL.UsePasswordChar = False
        '
        'frmNewLookAddressLookup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1020, 768)
        Me.Controls.Add(Me.nlSplitterMain)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nbtDone)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = New System.Drawing.Point(0, 0)
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = "frmNewLookAddressLookup"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Text = "frmNewLookAddressLookup"
        Me.Controls.SetChildIndex(Me.nbtDone, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nlSplitterMain, 0)
        Me.Controls.SetChildIndex(Me.splitterMain, 0)
        Me.Controls.SetChildIndex(Me.btnDone, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.splitterMain.Panel1.ResumeLayout(False)
        Me.splitterMain.Panel1.PerformLayout()
        Me.splitterMain.Panel2.ResumeLayout(False)
        Me.splitterMain.Panel2.PerformLayout()
        CType(Me.splitterMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitterMain.ResumeLayout(False)
        Me.nlSplitterMain.Panel1.ResumeLayout(False)
        Me.nlSplitterMain.Panel1.PerformLayout()
        Me.nlSplitterMain.Panel2.ResumeLayout(False)
        Me.nlSplitterMain.Panel2.PerformLayout()
        CType(Me.nlSplitterMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlSplitterMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nllblAddress As NewLabel
    Friend WithEvents nllblPostcode As NewLabel
    Friend WithEvents nllblState As NewLabel
    Friend WithEvents nllblCountry As NewLabel
    Friend WithEvents nllblInformation As NewLabel
    Friend WithEvents nlbtnLookupAddress As NewButton
    Friend WithEvents nlbtnManualInput As NewButton
    Friend WithEvents nltxtAddress As NewTextBox
    Friend WithEvents nltxtPostcode As NewTextBox
    Friend WithEvents nltxtState As NewTextBox
    Friend WithEvents nltxtCountry As NewTextBox
    Friend WithEvents nlbtnRequired As NewLabel
    Friend WithEvents nlWB As WebBrowser
    Friend WithEvents nlSplitterMain As System.Windows.Forms.SplitContainer
    Friend WithEvents nllblInstructions As NewLabel
    Friend WithEvents nltxtURL As NewTextBox
    Friend WithEvents nllblGPSy As NewLabel
    Friend WithEvents nllblGPSx As NewLabel
    Friend WithEvents nllblOutputAddress As NewLabel
    Friend WithEvents nltxtOutputAddress As NewTextBox
End Class
End Namespace

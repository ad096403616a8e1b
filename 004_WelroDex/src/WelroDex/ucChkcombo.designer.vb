Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucChkcombo
    Inherits System.Windows.Forms.UserControl

#Region "Events"

    Public Shadows Event SelectedIndexChanged As SelectedIndexChangedEventHandler

#End Region

#Region "Private members"
    Private _isExpanded As Boolean
    Private _initialDropDownItems As Integer
    Private _isDropped As Boolean
    Private _isStructureUpdated As Boolean
    ' Repeats the _ShowSelectAll property of ucChkcombo.2.vb (line 153), the copy that is built.
#If False Then
    Private _showSelectAll As Boolean
#End If
    Private _isLayoutLocked As Boolean
    Private _totalHeight As Integer
    Private _originalWidth As Integer
    ' Repeats the _AllowResizing property of ucChkcombo.2.vb (line 143), the copy that is built.
#If False Then
    Private _allowResizing As Boolean
#End If
    Private _comboHeight As Integer
    Private _checkedItems As New List(Of Object)
    Private _displayText As String
    Private _hasPendingChange As Boolean
    ' Repeats the _CollapsedHeight property of ucChkcombo.2.vb (line 67), the copy that is built.
#If False Then
    Private _collapsedHeight As Integer
#End If
    Private _bottomPanelHeight As Integer
    Private _dataSource As Object
    Private _dropDownOwner As Object
    Private _dropdownLocation As System.Drawing.Point
    ' Repeats the _CheckOnClick property of ucChkcombo.2.vb (line 37), the copy that is built.
#If False Then
    Private _checkOnClick As Boolean
#End If
    Private _borderStyle As System.Windows.Forms.BorderStyle
    Private _isBulkUpdating As Boolean
    Private _autoSize As Boolean
    Private _isFocused As Boolean
    Private _keepOpen As Boolean
    Private _delaySelectedIndexChange As Boolean
    Private _contentPadding As System.Windows.Forms.Padding
#End Region

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        Try
            If disposing Then
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        _components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucChkcombo))
        Me._pnlwrapper = New System.Windows.Forms.Panel()
        Me._pnlcontent = New System.Windows.Forms.Panel()
        Me._ChkListBox = New System.Windows.Forms.CheckedListBox()
        Me._chkToggleAll = New System.Windows.Forms.CheckBox()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.lblselcnt = New System.Windows.Forms.Label()
        Me._pnlCombo = New System.Windows.Forms.Panel()
        Me._txtSelitemsDisplay = New System.Windows.Forms.Label()
        Me._btnDropdown = New System.Windows.Forms.PictureBox()
        Me.HintToolTip = New System.Windows.Forms.ToolTip(Me._components)
        Me._pnlwrapper.SuspendLayout()
        Me._pnlcontent.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me._pnlCombo.SuspendLayout()
        CType(Me._btnDropdown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_pnlwrapper
        '
        Me._pnlwrapper.AutoSize = True
        Me._pnlwrapper.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me._pnlwrapper.Controls.Add(Me._pnlcontent)
        Me._pnlwrapper.Controls.Add(Me._pnlCombo)
        Me._pnlwrapper.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pnlwrapper.Location = New System.Drawing.Point(0, 0)
        Me._pnlwrapper.Margin = New System.Windows.Forms.Padding(0)
        Me._pnlwrapper.Name = "_pnlwrapper"
        Me._pnlwrapper.Size = New System.Drawing.Size(488, 350)
        Me._pnlwrapper.TabIndex = 1
        '
        '_pnlcontent
        '
        Me._pnlcontent.Controls.Add(Me._ChkListBox)
        Me._pnlcontent.Controls.Add(Me._chkToggleAll)
        Me._pnlcontent.Controls.Add(Me.BottomPanel)
        Me._pnlcontent.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pnlcontent.Location = New System.Drawing.Point(0, 32)
        Me._pnlcontent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._pnlcontent.Name = "_pnlcontent"
        Me._pnlcontent.Padding = New System.Windows.Forms.Padding(7, 6, 0, 0)
        Me._pnlcontent.Size = New System.Drawing.Size(488, 318)
        Me._pnlcontent.TabIndex = 4
        '
        '_ChkListBox
        '
        Me._ChkListBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._ChkListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ChkListBox.FormattingEnabled = True
        Me._ChkListBox.Location = New System.Drawing.Point(7, 27)
        Me._ChkListBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._ChkListBox.Name = "_ChkListBox"
        Me._ChkListBox.Size = New System.Drawing.Size(481, 273)
        Me._ChkListBox.TabIndex = 1
        '
        '_chkToggleAll
        '
        Me._chkToggleAll.AutoSize = True
        Me._chkToggleAll.BackColor = System.Drawing.SystemColors.Control
        Me._chkToggleAll.Dock = System.Windows.Forms.DockStyle.Top
        Me._chkToggleAll.Location = New System.Drawing.Point(7, 6)
        Me._chkToggleAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._chkToggleAll.Name = "_chkToggleAll"
        Me._chkToggleAll.Size = New System.Drawing.Size(481, 21)
        Me._chkToggleAll.TabIndex = 2
        Me._chkToggleAll.Text = "Check All"
        Me._chkToggleAll.UseVisualStyleBackColor = False
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.lblselcnt)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(7, 300)
        Me.BottomPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BottomPanel.MaximumSize = New System.Drawing.Size(0, 21)
        Me.BottomPanel.Name = "_pnlbottom"
        Me.BottomPanel.Size = New System.Drawing.Size(481, 18)
        Me.BottomPanel.TabIndex = 3
        '
        'lblselcnt
        '
        Me.lblselcnt.AutoSize = True
        Me.lblselcnt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblselcnt.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(213860), 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblselcnt.Location = New System.Drawing.Point(0, 0)
        Me.lblselcnt.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblselcnt.Name = "lblselcnt"
        Me.lblselcnt.Size = New System.Drawing.Size(45, 15)
        Me.lblselcnt.TabIndex = 0
        Me.lblselcnt.Text = "0"
        '
        '_pnlCombo
        '
        Me._pnlCombo.BackColor = System.Drawing.Color.Transparent
        Me._pnlCombo.Controls.Add(Me._txtSelitemsDisplay)
        Me._pnlCombo.Controls.Add(Me._btnDropdown)
        Me._pnlCombo.Dock = System.Windows.Forms.DockStyle.Top
        Me._pnlCombo.Location = New System.Drawing.Point(0, 0)
        Me._pnlCombo.Margin = New System.Windows.Forms.Padding(0)
        Me._pnlCombo.Name = "_pnlCombo"
        Me._pnlCombo.Size = New System.Drawing.Size(488, 32)
        Me._pnlCombo.TabIndex = 0
        '
        '_txtSelitemsDisplay
        '
        Me._txtSelitemsDisplay.AutoEllipsis = True
        Me._txtSelitemsDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me._txtSelitemsDisplay.Location = New System.Drawing.Point(0, 0)
        Me._txtSelitemsDisplay.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._txtSelitemsDisplay.Name = "_txtSelitemsDisplay"
        Me._txtSelitemsDisplay.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._txtSelitemsDisplay.Size = New System.Drawing.Size(459, 32)
        Me._txtSelitemsDisplay.TabIndex = 2
        '
        '_btnDropdown
        '
        Me._btnDropdown.Dock = System.Windows.Forms.DockStyle.Right
        Me._btnDropdown.Font = New System.Drawing.Font(StringResources2.StringTable.GetMessageText(305242), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me._btnDropdown.Image = CType(resources.GetObject("_btnDropdown.Image"), System.Drawing.Image)
        Me._btnDropdown.Location = New System.Drawing.Point(459, 0)
        Me._btnDropdown.Margin = New System.Windows.Forms.Padding(0)
        Me._btnDropdown.Name = "_btnDropdown"
        Me._btnDropdown.Size = New System.Drawing.Size(29, 32)
        Me._btnDropdown.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me._btnDropdown.TabIndex = 1
        Me._btnDropdown.TabStop = False
        Me._btnDropdown.Text = ""
        '
        'ucChkcombo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._pnlwrapper)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "ucChkcombo"
        Me.Size = New System.Drawing.Size(488, 350)
        Me._pnlwrapper.ResumeLayout(False)
        Me._pnlcontent.ResumeLayout(False)
        Me._pnlcontent.PerformLayout()
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me._pnlCombo.ResumeLayout(False)
        CType(Me._btnDropdown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents _pnlwrapper As System.Windows.Forms.Panel
    Protected WithEvents _ChkListBox As System.Windows.Forms.CheckedListBox
    Protected WithEvents _btnDropdown As System.Windows.Forms.PictureBox
    Protected WithEvents _chkToggleAll As System.Windows.Forms.CheckBox
    Protected WithEvents BottomPanel As System.Windows.Forms.Panel
    Protected WithEvents lblselcnt As System.Windows.Forms.Label
    Protected WithEvents _pnlcontent As System.Windows.Forms.Panel
    Protected WithEvents _txtSelitemsDisplay As System.Windows.Forms.Label
    Protected WithEvents _pnlCombo As System.Windows.Forms.Panel
    Friend WithEvents HintToolTip As System.Windows.Forms.ToolTip

End Class
End Namespace

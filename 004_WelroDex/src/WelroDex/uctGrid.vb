' Declares a Windows Forms user control that holds a MyDataGridView, exposes six grid events, and
' keeps its display, sort, drag and colour options in private fields. The constructor sets those
' fields to defaults before InitializeComponent adds a hidden multiline text box to the control.
' Dispose releases the designer's component container and then lets the base class clean up.
Imports System.ComponentModel
Imports System.ComponentModel.Design

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), DefaultEvent("usrCellValueChanged"), Designer("System.Windows.Forms.Design.ParentControlDesigner,System.Design", GetType(IDesigner))> Partial Public Class uctGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' DefaultEvent on the class makes usrCellValueChanged the event the designer opens by default.
    ''' </summary>
    Public Event usrCellValueChanged As usrCellValueChangedEventHandler
    Public Event usrDataError As usrDataErrorEventHandler
    Public Event usrDoubleClick As usrDoubleClickEventHandler
    Public Event usrRowEnter As usrRowEnterEventHandler
    Public Event usrRowLeaving As usrRowLeavingEventHandler
    Public Event usrRowOrderChanging As usrRowOrderChangingEventHandler

    Private mFont As Font
    Protected WithEvents mGrid As MyDataGridView
    ''' <summary>
    ''' A value of -1 means no column is sorted; it pairs with mSortOrder starting at None.
    ''' </summary>
    Private miSortedColIndex As Integer
    Private mSortOrder As SortOrder
    Private msCellValue As String
    Private mbAllowColumnSort As Boolean
    Private mbColWidthIsPercentage As Boolean
    Private miRowHeaderWidth As Integer
    Private mbAllowRowDrag As Boolean
    Private miColHeaderHeight As Integer
    Private miRowHeight As Integer

    Private miColHold, miRowHold As Integer
    Private miFrozenColumnCount As Integer
    Private mbIgnoreEdit As Boolean
    Private mbIncludeCommasInNumerics As Boolean
    Private mbIgnoreNextRowEnter As Boolean
    Private mbAllowMultiSelect As Boolean
    Private mSelectionMode As DataGridViewSelectionMode
    Private mclrReadOnlyBG As System.Drawing.Color

    Private mclrNormalBG As System.Drawing.Color
    Private mclrAltRowBG As System.Drawing.Color
    Private miLastRowEnterIndex As Integer

    Private mrecDragBox As Rectangle
    Private miRowToMove As Integer

    Private mDragRow As CellContext

    Public Sub New()

        ' Only the family name is taken from the base font, so the size is always 8.25 points,
        ' whatever the inherited font size is.
        mFont = New Font(MyBase.Font.Name, 8.25)
        mGrid = New MyDataGridView

        miSortedColIndex = -1
        mSortOrder = SortOrder.None
        mbAllowColumnSort = False
        mbColWidthIsPercentage = True
        miRowHeaderWidth = 20
        mbAllowRowDrag = False
        miColHeaderHeight = 40
        miRowHeight = 22
        mbIgnoreEdit = False
        mbIncludeCommasInNumerics = False
        mbIgnoreNextRowEnter = False
        mbAllowMultiSelect = False
        mSelectionMode = DataGridViewSelectionMode.FullRowSelect
        mclrReadOnlyBG = SystemColors.GrayText
        ' The normal and alternate row colours start the same, so rows show no alternating shade
        ' until one of them is changed.
        mclrNormalBG = System.Drawing.SystemColors.ControlLightLight()
        mclrAltRowBG = System.Drawing.SystemColors.ControlLightLight()
        ' -1 lies outside every valid row index.
        miLastRowEnterIndex = -1
        mDragRow = Nothing

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure MyBase.Dispose runs even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only when disposing is True, meaning Dispose was called
            ' from code rather than from the finalizer.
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
    Friend WithEvents txtEdit As TextBox
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtEdit = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txtEdit
        '
        Me.txtEdit.Location = New System.Drawing.Point(152, 114)
        Me.txtEdit.Multiline = True
        Me.txtEdit.Name = "txtEdit"
        Me.txtEdit.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtEdit.Size = New System.Drawing.Size(114, 49)
        Me.txtEdit.TabIndex = 272
        Me.txtEdit.Visible = False
        '
        'uctGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtEdit)
        Me.Name = "uctGrid"
        Me.Size = New System.Drawing.Size(418, 277)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

End Namespace

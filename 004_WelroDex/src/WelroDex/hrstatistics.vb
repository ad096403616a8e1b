Imports C1.Win.C1FlexGrid

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class hrstatistics
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private _staffTable As DataTable
    Private _isInitialized As Boolean
    Private _utils As Utils

    Private _displayMode As Integer

    Private _detailGrid As C1FlexGrid

    Public Slist As SortedList

    ''' <summary>
    ''' Fields are set before InitializeComponent, so any handler raised while the designer code
    ''' runs finds them already created.
    ''' </summary>
    Sub New()
        _staffTable = New DataTable()
        _isInitialized = False
        _utils = New Utils
        _displayMode = 1

        _detailGrid = New C1FlexGrid

        Slist = New SortedList

        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose; during finalization they may
            ' already have been finalized themselves, so touching them there is avoided.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' The Finally makes the base form release its handle and controls even when disposing
            ' the component list throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' Texts the statistics form uses; the prompt and date format are the ones its sibling
    ' reports use for the same purpose.
    Private Const cEXCEL As String = "Excel"
    ' The query grid's tab (see LoadStaffList), the one tab that holds no chart.
    Private Const WorkHourGraphCaption As String = "Roster"

    ''' <summary>Asks whether to open the workbook just saved.</summary>
    Private Shared ReadOnly Property mess186 As String
        Get
            Return StringTable.StringTable.GetMessageText(497204)
        End Get
    End Property

    Private Shared ReadOnly Property cnShortDateFormat As String
        Get
            Return StringResources2.StringTable.GetMessageText(67538)
        End Get
    End Property

    Friend Shared Function GetGraphPanel(ByVal graph As frmgraph) As Object
        Return graph.Panel1
    End Function
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private RestrictionsActive As Boolean = False
    ''' <summary>
    ''' Field initializers run once per instance before the constructor body, so both helper calls
    ''' happen before any control exists.
    ''' </summary>
    Private NormalBackColor As Drawing.Color = OrangeHighlight()
    Private HighlightColor As Drawing.Color = LightGreenHighlight()
    Private WarningColor As Drawing.Color = Drawing.Color.PaleVioletRed
    Private _pendingChanges As Boolean = False
    Private _restrictionsLoaded As Boolean = False
    Private _showDeptLimits As Boolean = False
    Private _useMaxStaff As Boolean = False
    ''' <summary>
    ''' Protected rather than Private, so derived forms can read and set it.
    ''' </summary>
    Protected SiteUsingLeave As Boolean = False
    Private gbTestScheduleHistoryAppWide As Boolean = False
    Private LeaveCountsChanged As Boolean = False
    Private DateRestrictionChanged As Boolean = False
    Private EmailAddressChanged As Boolean = False
    Private AccrualChanged As Boolean = False
    ''' <summary>
    ''' Both lists are created with the form, so code that uses them never finds Nothing, only an
    ''' empty list.
    ''' </summary>
    Private _allowedColumnValues As List(Of String) = New List(Of String)
    Private _allowedRowValues As List(Of String) = New List(Of String)

    Private DataUtils As Utils = New Utils
    ''' <summary>
    ''' Shared, so there is one field for the whole application, not one per open copy of the form.
    ''' </summary>
    Private Shared Instance As frmSportalLeaveRequestRestrictions

    ''' <summary>
    ''' InitializeComponent must run before any member touches a control, because it creates every
    ''' control field declared above.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False, this call comes from finalization, so only the base class
        ' cleanup runs and the component container is left alone.
        Try
            If disposing Then
                ' The check covers the case where no container was ever created.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' This sits in Finally so the base form still releases its handle and controls even if
            ' disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace

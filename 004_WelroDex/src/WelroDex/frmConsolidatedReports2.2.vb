' Prepares the form's shared lists on load, then shows or hides menu entries by user permission
' and debugger state. It ends by adding site-specific reports, the recently used list and custom
' reports, in that order, after the lists exist.
Imports C1.Win.C1Report
Imports System.Drawing.Printing
Imports System.Data.SqlClient

Namespace WelroDex
Partial Public Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes the lists the menus, panels and search work on, once per form; the form is the
    ''' current reports form.
    ''' </summary>
    Private Sub InitializeApplication()
        ' The null checks let a repeat call keep lists that are already filled.
        If _utilities Is Nothing Then _utilities = New ebutils
        If _groupVisibility Is Nothing Then _groupVisibility = New SortedList(Of String, Boolean)
        If _linkLabels Is Nothing Then _linkLabels = New List(Of LinkLabel)
        If _menuItems Is Nothing Then _menuItems = New List(Of ToolStripItem)
        If ReportPanels Is Nothing Then ReportPanels = New List(Of ImageCardControl)
        If _reportsByGroup Is Nothing Then _reportsByGroup = New SortedList(Of String, List(Of String))
        _formInstance = Me
    End Sub

    Private Sub ReportsFormLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        ' In the designer the load stops here, so no permission checks or report loading run.
        If Me.DesignMode Then Exit Sub
        ' Controls can then be touched from other threads without raising the cross-thread
        ' exception.
        CheckForIllegalCrossThreadCalls = False
        InitializeApplication()

        ' Without this permission, all three sales and wages entries are hidden. Otherwise their
        ' visibility is left unchanged.
        If _comodFiles.Access.Allowed(enumUserPerm.SHOW_SALES_PERCENTAGE) = False Then
            SalesWagesToolStripMenuItem.Visible = False
            GetSalesAndWagesSecondaryMenuItem(Me).Visible = False
            SalesAndWagesGraphsToolStripMenuItem.Visible = False
        End If

        ' This entry appears only while a debugger is attached.
        MenuTreeToCBToolStripMenuItem.Visible = Debugger.IsAttached
        GetPrintRostersMenuItem(Me).Visible = False

        BridaToOnlyLeaveEnquiryToolStripMenuItem.Visible = _comodFiles.Access.IsSystemEngineer

        AddSiteSpecificReports()
        ShowRecentlyUsed()

        AddCustomReports()
    End Sub
End Class
End Namespace

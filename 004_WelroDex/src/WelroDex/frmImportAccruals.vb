' Designer half of a form that releases its designer component container on disposal and declares
' the staff, accrual, settings and per-site balance fields shared by the form's other code.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit dispose, not during finalization.
            If disposing Then
                If Not (Me._components Is Nothing) Then
                    Me._components.Dispose()
                End If
            End If
        Finally
            ' The Finally block runs the base disposal even if releasing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Protected mpayUse As clGroups.clPayGroup

    Private _staffList As clStaff
    Private goAccruals As clAccruals
    Private _siteAccrualBalances As ObsaTo.Core.SiteAccrualBalances
    Private _adjustedBalances As ObsaTo.Core.SiteAccrualBalances
    Private _accrualDate As Date
    Private _garviDexSettings As clGarviDexSettings
    Private _globalSettings As clGlobalSettings

    Protected SiteListForMultipleSites As List(Of frmSelectSite.clSite)

    ''' <summary>
    ''' Entries stay ordered by their string key, and each key can appear once.
    ''' </summary>
    Private _multiSiteImports As SortedList(Of String, clImportAccruals.clMultiSiteAccImport)

    ''' <summary>
    ''' Shadows hides the base ParentForm property, so ParentForm inside this class refers to this
    ''' field.
    ''' </summary>
    Private Shadows ParentForm As System.Windows.Forms.Form

End Class
End Namespace

' Holds the designer-side part of a department settings form, adding component cleanup and shared
' helpers that take untyped Object arguments, cast them to their concrete types and forward them
' to other modules. Callers must pass objects of the expected types.
Imports ObsaTo

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookSettingsDepartments_API
    Inherits frmDepartments_API

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit dispose, and the Finally block still
            ' runs the base dispose if this throws.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents UpButton As NewButton

#Region "Variables"

    Private _importAllowed As Boolean

    ''' <summary>
    ''' Shared, so one reference serves all instances of the form.
    ''' </summary>
    Private Shared _currentInstance As frmNewLookSettingsDepartments_API

#End Region

    Friend Shared Sub CloseForm4(ByVal form As Object)
        Global.Availability.Dialogs.AvailabilityForm.CloseForm(form)
    End Sub

    Friend Shared Sub AutoSizeListColumns(ByVal list As Object)
        ' DirectCast throws InvalidCastException unless list is a NewListView.
        DirectCast(list, NewListView).AutoSizeCols()
    End Sub

    Friend Shared Function ConvertToParallelSettings(ByVal settings As Object) As Object
        Return ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(DirectCast(settings, clGlobalSettings))
    End Function

    Friend Shared Sub RaiseFormShown(ByVal form As Object)
        ' Calls the reload handler with the form as sender and empty arguments, as if the event
        ' had fired.
        DirectCast(form, frmNewLookSettingsDepartments_API).ReloadDepartmentRows(form, EventArgs.Empty)
    End Sub

    Friend Shared Sub SendSiteSettingsToPortal(ByVal siteCode As Object, ByVal settings As Object)
        ' CStr converts the site code before it is sent along with the cast settings.
        modSportal.SendSiteSettings(CStr(siteCode), DirectCast(settings, clSiteSettings))
    End Sub
End Class
End Namespace

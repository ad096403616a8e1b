Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPortalSetup
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Fields without initializers start as Nothing. _userSettings must be assigned before any
    ''' member is read from it.
    ''' </summary>
    Private _userSettings As UserSettings

    ''' <summary>
    ''' _globalUserSettings has the same type as _userSettings, but it is a separate field.
    ''' Assigning one does not set the other.
    ''' </summary>
    Private _globalUserSettings As UserSettings
    Private _selectedStaffName As String

    ''' <summary>
    ''' Booleans start False, so _isLoaded stays False until code sets it explicitly.
    ''' </summary>
    Private _isLoaded As Boolean

    Private _okeyValue As String
    Private _keyValue As String

    ''' <summary>
    ''' akey is Public, unlike the Friend controls and Private fields. Code outside this assembly
    ''' can read and overwrite it.
    ''' </summary>
    Public akey As String

    ''' <summary>
    ''' Both tab lists start as Nothing. Each must be created with New before Add or any loop over
    ''' it runs.
    ''' </summary>
    Private _staffTabs As List(Of TabPage)
    Private _adminTabs As List(Of TabPage)

    Private _nameFormatter As Utils
    Private _ebUtils As ebutils
    Private _customerSitesList As cls_WlCustomerSitesList

    ''' <summary>
    ''' _isSetupComplete starts False and only changes when code sets it.
    ''' </summary>
    Private _isSetupComplete As Boolean

    Private _emailApprovalPeople As frmPortalSetup.clEmailApprovalPeople

    ''' <summary>
    ''' _activeTab starts as Nothing, so code comparing against it has to handle the unset case.
    ''' </summary>
    Private _activeTab As TabPage

End Class
End Namespace

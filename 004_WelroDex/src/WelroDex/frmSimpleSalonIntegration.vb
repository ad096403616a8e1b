' Declares the controls of a Windows Forms configuration window as WithEvents fields: a tab
' control whose pages hold grids, combo boxes, check boxes, buttons and a progress bar. It also
' provides designer-style disposal and two shared helpers. One helper forwards an integer id to a
' string-table lookup. The other casts a site object and saves it through its own doWrite method.
' A shared Instance field lets code outside a given form object reach one form through the class
' itself.
Imports WelroDex.ExternalInterfaces
Imports WelroDex.ExtIntegrationMatching

Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private Components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is declared WithEvents, so any handler bound with a Handles clause is detached
    ''' from the old object and attached to the new one whenever the field is assigned. They are
    ''' Friend so other code in the same assembly can read and set them.
    ''' </summary>
    Friend WithEvents TitleBar2 As NewTitleBar
    Friend WithEvents ConfigTabs As System.Windows.Forms.TabControl
    Friend WithEvents SiteMappingTab As System.Windows.Forms.TabPage
    Friend WithEvents EmployeeMappingsTab As System.Windows.Forms.TabPage
    Friend WithEvents SiteMappingsGrid As NewFlexGrid
    Friend WithEvents ConfigButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents BridaToStaffGrid As NewFlexGrid
    Friend WithEvents SitePanel As System.Windows.Forms.Panel
    Friend WithEvents SiteLabel As NewLabel
    Friend WithEvents SaveConfigButton As NewButton
    Friend WithEvents ValidateButton As NewButton
    Friend WithEvents DomeUsernameTextBox As NewTextBox
    Friend WithEvents UsernameLabel As NewLabel
    Friend WithEvents UseDomeCredentialsCheck As NewGroupCheck
    Friend WithEvents DomeIdTextBox As NewTextBox
    Friend WithEvents DomeIdLabel As NewLabel
    Friend WithEvents SiteMappingLabel As NewLabel
    Friend WithEvents SiteMappingSiteCombo As NewCombo
    Friend WithEvents SiteMappingHintLabel As NewLabel
    Friend WithEvents StaffMappingSiteCombo As NewCombo
    Friend WithEvents LoadStaffGridsButton As NewButton
    Friend WithEvents MatchingSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents MatchingLeftPanel As System.Windows.Forms.Panel
    Friend WithEvents StaffLabel As NewLabel
    Friend WithEvents MatchingRightPanel As System.Windows.Forms.Panel
    Friend WithEvents StaffSearchLabel As NewLabel
    Friend WithEvents ExternalStaffGrid As NewFlexGrid
    Friend WithEvents MatchButton As NewButton
    Friend WithEvents HideMatchedCheck As NewCheckBox
    Friend WithEvents SaveMatchesButton As NewButton
    Friend WithEvents StaffSearchTextBox As NewTextBox
    Friend WithEvents RosterPreviewTab As System.Windows.Forms.TabPage
    Friend WithEvents RosterPreviewPanel As System.Windows.Forms.Panel
    Friend WithEvents RosterSiteLabel As NewLabel
    Friend WithEvents RosterSiteCombo As NewCombo
    Friend WithEvents RosterEnableLabel As NewLabel
    Friend WithEvents EnableRosterCheck As NewCheckBox
    Friend WithEvents RosterSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents LoadRosterListButton As NewButton
    Friend WithEvents ExternalRosterGrid As NewFlexGrid
    Friend WithEvents RosterListPanel As System.Windows.Forms.Panel
    Friend WithEvents RosterStartDateLabel As NewLabel
    Friend WithEvents RosterStartDatePicker As NewDateTimePicker
    Friend WithEvents ListsTab As System.Windows.Forms.TabPage
    Friend WithEvents ListsGrid As NewFlexGrid
    Friend WithEvents ListsPanel As System.Windows.Forms.Panel
    Friend WithEvents LoadListsButton As NewButton
    Friend WithEvents ListTypesCombo As NewCombo
    Friend WithEvents ListTypeLabel As NewLabel
    Friend WithEvents ListsSiteCombo As NewCombo
    Friend WithEvents ListsSiteLabel As NewLabel
    Friend WithEvents RosterTypeToRoleTab As System.Windows.Forms.TabPage
    Friend WithEvents RosterTypePanel As System.Windows.Forms.Panel
    Friend WithEvents LoadRosterTypesButton As NewButton
    Friend WithEvents RosterTypeSitesCombo As NewCombo
    Friend WithEvents RosterTypeSitesLabel As NewLabel
    Friend WithEvents RosterTypeLabel As NewLabel
    Friend WithEvents RosterTypesFlowPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents SaveRosterTypeMappingButton As NewButton
    Friend WithEvents LoadRosterButton As NewButton
    Friend WithEvents RosterLabel As NewLabel
    Friend WithEvents ConfigPanel As System.Windows.Forms.Panel
    Friend WithEvents ConfigSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents ConfigOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents KeepExistingShiftsCheck As NewCheckBox
    Friend WithEvents CreateUnassignedShiftCheck As NewCheckBox
    Friend WithEvents ConfigLabel As NewLabel
    Friend WithEvents RefreshSiteMappingButton As NewButton
    Friend WithEvents SiteMappingBottomPanel As System.Windows.Forms.Panel
    Friend WithEvents ProgressLabel As NewLabel
    Friend WithEvents LoadProgressBar As NewProgressBar
    Friend WithEvents CloseButton As NewButton
    Friend WithEvents BridaToSearchLabel As NewLabel
    Friend WithEvents BridaToSearchTextBox As NewTextBox
    Friend WithEvents MatchPartialCheck As NewCheckBox
    Friend WithEvents ManualMatchCheck As NewCheckBox
    Friend WithEvents MatchSelectedButton As NewButton
    Friend WithEvents ClearMatchesButton As NewButton
    Friend WithEvents IgnoreBlankNamesCheck As NewCheckBox
    Friend WithEvents DomePasswordTextBox As NewTextBox

    ''' <summary>
    ''' A class-level Dim is Private. Each form object keeps its own value, unlike the shared
    ''' Instance field below, and it is Nothing until code assigns it.
    ''' </summary>
    Dim _externalStaffSearch As StaffSearch
    ''' <summary>
    ''' A single slot shared by every form of this class; it holds Nothing until assigned, and
    ''' whichever assignment runs last replaces any earlier reference.
    ''' </summary>
    Friend Shared Instance As frmSimpleSalonIntegration

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from finalization, so managed objects such as
            ' the component container are left alone. Components is Nothing if nothing was ever
            ' added to it, and the check avoids a null call.
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form still releases its window and controls even if
            ' disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' The result is typed Object, so callers receive whatever GetMessageText returns and any use
    ''' of it as text is late-bound or needs a cast. Nothing here caches the value, so each call
    ''' performs a fresh lookup.
    ''' </summary>
    Friend Shared Function GetIndexedValue(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Adds the site to the portal's site list as every other site record is saved (doWrite). The
    ''' record holds no field for the user who adds it, so the user name is not stored.
    ''' </summary>
    Friend Shared Function AddSimpleSalonSiteToDB(ByVal siteInfo As Object, ByVal username As String) As Boolean
        ' DirectCast needs siteInfo to be a SimpleSalonSiteInfo or a subclass, otherwise it throws
        ' InvalidCastException. Nothing passes the cast, but then calling doWrite throws
        ' NullReferenceException. The Boolean returned is exactly doWrite's result, and username
        ' is never read.
        Return DirectCast(siteInfo, SimpleSalonAPI.SimpleSalonSiteInfo).doWrite()
    End Function
End Class
End Namespace

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctWelcome
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents WelcomeButton1 As System.Windows.Forms.Button
    Friend WithEvents WelcomeButton2 As System.Windows.Forms.Button
    Friend WithEvents WelcomeButton3 As System.Windows.Forms.Button
    Friend WithEvents WelcomeButton4 As System.Windows.Forms.Button

    'Central constant ensuring all button tops are the same for all controls on the Welcome Screen
    Private Const WELCOME_SCREEN_BUTTONS_TOP As Integer = 40

    'Central value ensuring all button lefts are the same for all controls on the Welcome Screen
    Private WELCOME_SCREEN_BUTTONS_LEFT As Integer

    'Central constant ensuring all button widths and the width of the groupbox are the same for all controls on the Welcome Screen
    Private Const WELCOME_SCREEN_BUTTONS_WIDTH As Integer = 160

    'Central constant ensuring all button heights and the width of the groupbox are the same for all controls on the Welcome Screen
    Private Const WELCOME_SCREEN_BUTTONS_HEIGHT As Integer = 45

    'Class-Level constant to keep the width of the exit button always the same as the rest of the two Various buttons
    Private Const EXIT_BUTTON_WIDTH As Integer = 100

    'Total maximum number of templates the person can have.  Anything above this amount will be truncated.
    Private Const TEMPLATE_COUNT As Integer = 16

    'Control Declarations
    Private vsbMain As System.Windows.Forms.VScrollBar

    'Class-Level Events
    Public Event NewRoster_Clicked As NewRosterClickedHandler
    ''' <summary>
    ''' Each event uses its own handler delegate type, so subscribers must match that signature
    ''' rather than a shared EventHandler.
    ''' </summary>
    Public Event OpenRoster_Clicked As OpenRosterClickedHandler
    Public Event RotatingRoster_Clicked As RotatingRosterClickedHandler
    Public Event Template_Clicked As TemplateClickedHandler
    Public Event Setup_Clicked As SetupClickedHandler
    Public Event Exit_Clicked As ExitClickedHandler

    Public Event ChangeLog_Clicked As ChangeLogClickedHandler
    Public Event Availability_Clicked As AvailabilityClickedHandler
    Public Event Leave_Clicked As LeaveClickedHandler

    Public Event SwitchSites_Clicked As SwitchSitesClickedHandler
    Public Event ChangeTheme_Clicked As ChangeThemeClickedHandler
    Public Event NewLookTheme_Clicked As NewLookThemeClickedHandler

    Public Event Admin_Clicked As AdminClickedHandler
    Public Event Alert_Clicked As AlertClickedHandler
    Public Event AuditLog_Clicked As AuditLogClickedHandler

    ''' <summary>
    ''' Until assigned, this holds DateTime.MinValue, so any elapsed-time check against it starts
    ''' from that date.
    ''' </summary>
    Private LastSportalCheck As DateTime
    ''' <summary>
    ''' Defaults to 0 until set.
    ''' </summary>
    Private MinutesDelay As Integer
    ''' <summary>
    ''' LeaveButton, AvailabilityButton and btnAlerts are not declared WithEvents. Handles clauses
    ''' cannot bind to them, so their Click events must be attached with AddHandler.
    ''' </summary>
    Private LeaveButton As System.Windows.Forms.Button
    Private AvailabilityButton As System.Windows.Forms.Button
    Private btnAlerts As System.Windows.Forms.Button
    ''' <summary>
    ''' Public, so code outside this control can read or replace the button this field refers to.
    ''' </summary>
    Public ThisRosterButton As System.Windows.Forms.Button

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base UserControl is still disposed even if disposing the
        ' component container throws.
        Try
            ' Components are only disposed on an explicit Dispose call. When disposing is False,
            ' other managed objects may already be finalized, so they must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetAllowAvailability(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).AllowAvailability
    End Function

    Friend Shared Function GetLeaveBookingEnabled(ByVal target As Object) As Object
        Return DirectCast(target, cls_WlCustomerSitesList).LeaveBookingEnabled
    End Function

    Friend Shared Function GetRotateGroup(ByVal target As Object) As Object
        Return DirectCast(target, uctWelcome).grpRotate
    End Function

    Friend Shared Function GetSportalTimerCheck(ByVal target As Object) As Object
        Return DirectCast(target, uctWelcome).SportalTimerCheck
    End Function

    Friend Shared Function GetTemplateName(ByVal target As Object) As Object
        Return DirectCast(target, ObsaTo.Core.TemplateListItem).TemplateName
    End Function

    Friend Shared Sub SetTimerEnabled(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, Timer).Enabled = value
    End Sub

    Friend Shared Function GetRosterStartDate(ByVal target As Object) As Date
        Return DirectCast(target, ObsaTo.Core.RosterListItem).StartDate
    End Function

    Friend Shared Function GetSiteCodeForSportal() As String
        Return Global.WelroDex.modSportal.SiteCodeForSportal()
    End Function

    Friend Shared Function IsAdministrator(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsAdmin()
    End Function

    Friend Shared Function IsUserPermitted(ByVal access As Object, ByVal action As Global.WelroDex.enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, action)
    End Function

    ' Helpers for the welcome screen's own code.

    ''' <summary>The colour theme chosen for this session.</summary>
    Private Shared Function GetCurrentThemeColors() As clsSkin2.ethemeColors
        Return Helpers2.SkinModule.ResolveColorScheme()
    End Function

    ''' <summary>The theme colour that follows LastPanelColor, so each panel gets its own range.</summary>
    Private Shared Function GetNextPanelColor(ByVal skin As clsSkin2, ByVal lastPanelColor As Integer) As clsSkin2.ethemeColors
        Return skin.NextPanelColor(lastPanelColor)
    End Function

    ''' <summary>The designer's background picture, whose image backs the screen.</summary>
    Friend Shared Function GetBackgroundPicture(ByVal target As Object) As Object
        Return DirectCast(target, uctWelcome).picBG
    End Function

    ''' <summary>Lays the screen out once its controls have been rebuilt.</summary>
    Private Shared Sub ApplyPendingLayout(ByVal target As Control)
        target.ResumeLayout(True)
    End Sub

    Private Shared Function IsLeaveBookingEnabled() As Boolean
        Return _comodMain.gLeaveBookingEnabled()
    End Function

    Private Shared Function IsSitePortalLive(ByVal siteCode As String) As Boolean
        Return modSportal.SitePortalIsLive(siteCode)
    End Function

    ''' <summary>Buttons are flattened across the whole welcome screen.</summary>
    Private Shared Function GetFlattenTarget(ByVal target As uctWelcome) As Object
        Return target
    End Function

    Private Shared Function HasFinalisedRosterDate(ByVal finalised As clFinalisedRosters, ByVal rosterStart As Date) As Boolean
        Return finalised.ContainsDate(rosterStart)
    End Function

    Private Shared Function HasFinalisedTemplate(ByVal finalised As clFinalisedRosters, ByVal templateName As String) As Boolean
        Return finalised.ContainsTemplate(templateName)
    End Function

    ''' <summary>
    ''' Opens a form from the welcome screen: as a child window when its form is an MDI container,
    ''' otherwise as a dialog over that form.
    ''' </summary>
    Private Shared Sub ShowMDIChild(ByVal child As Form, ByVal host As Control)
        Dim owner As Form = If(host Is Nothing, Nothing, host.FindForm())
        If owner IsNot Nothing AndAlso owner.IsMdiContainer Then
            child.MdiParent = owner
            child.Show()
        Else
            child.ShowDialog(owner)
        End If
    End Sub
End Class
End Namespace

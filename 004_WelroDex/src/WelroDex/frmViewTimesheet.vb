' Holds the state and controls of a stepped form for viewing a staff member's timesheet over a pay
' period or fortnight: step panels, navigation buttons, a breakdown tab, and fields for the
' current step, staff member, site, dates and detail row. The shared functions do not touch form
' state. Most of them take an Object, cast it to this form and return one of its panels, buttons
' or tabs, so callers can reach those controls without a typed reference. The rest forward their
' arguments to printing, roster, staff, site and access helpers. Dispose releases the component
' container before handing off to the base form.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmViewTimesheet
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose; on the finalizer path (disposing
        ' False) they are left alone, because managed objects may already have been collected.
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' Runs whether or not disposing is True, so the base form always gets to release its
        ' window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer
    Friend WithEvents lblInstruct As System.Windows.Forms.Label
    Friend WithEvents pnlNavigate As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents pnlStep2 As System.Windows.Forms.Panel
    Friend WithEvents pnlStep3 As System.Windows.Forms.Panel
    Friend WithEvents tabBreakdown As System.Windows.Forms.TabPage
    Friend WithEvents tbcHold As System.Windows.Forms.TabControl
    Friend WithEvents pnlStep0 As System.Windows.Forms.Panel

    'Current step the user is working on
    Protected miCurrentStep As Integer

    'Starting date for the currently selected pay period or fortnight
    Protected mtStartDate As Date
    Private _mtEndDate As Date

    'Key of current staff member in collection
    Protected msStaffCode As String

    'Current staff member (at page 2; relates to dropdown)
    Protected miStaffIndex As Integer

    'Last detail row selected
    Protected miRowIndex As Integer

    'Indicates staff member is being viewed/printed singly by staff member or from elswhere)

    Protected msubUse As clSubmitted

    Private _siteTitleSuffix As String

    Protected msSiteName As String        'current site (local site or centrally-viewed site)
    Protected msFullSiteName As String 'current full site descriptor
    Protected mbShowSurnameLast As Boolean

    Protected mStaff As clStaff

    Protected mpayUse As clGroups.clPayGroup

    Private RoleNames() As String
    Private RoleTextColours() As Color
    Private RoleFillColours() As Color

    Protected tbcUse As TabControl
    Protected grdUse As DataGridView

    Protected mbStaffIndex As Integer

    Protected frmBounds As Size

    Protected Const PRINT_CLOCK_TIMES As String = "Print Clock Times"
    Protected Const PRINT_BREAKDOWN As String = "Print Breakdown"

    ''' <summary>
    ''' A single shared slot for every instance of the form, so whichever instance assigned it last
    ''' is the one callers get.
    ''' </summary>
    Friend Shared Instance As frmViewTimesheet

    ''' <summary>
    ''' Returns the message text looked up by id in the string table, as an Object, rather than a
    ''' boxed integer.
    ''' </summary>
    Friend Shared Function BoxInt(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Passes settings through unchanged, so its result is whatever the roster helper returns.
    ''' </summary>
    Friend Shared Function ConvertDepartmentsForPrinting(ByVal settings As Object) As Object
        Return Global.App.RosterHelpers.ConvertDepartmentsForPrinting(settings)
    End Function

    Friend Shared Sub InitialiseSubmittedColumns(ByVal submitted As Object, ByVal group As Object)
        Global.RosterPrinting2.RosterPrintHelper.InitialiseSubmittedColumns(submitted, group)
    End Sub

    ''' <summary>
    ''' Each accessor below uses DirectCast: a target of another type throws InvalidCastException,
    ''' and a Nothing target throws NullReferenceException when the control is read.
    ''' </summary>
    Friend Shared Function GetAwardCompareButton(ByVal target As Object) As Object
        Return DirectCast(target, frmViewTimesheet).btnAwardCompare
    End Function

    Friend Shared Function GetDetailPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmViewTimesheet).pnlDetail
    End Function

    Friend Shared Function GetPayPeriodOption(ByVal target As Object) As Object
        Return DirectCast(target, frmViewTimesheet).optPayPeriod
    End Function

    Friend Shared Function GetPrintButton(ByVal target As Object) As Object
        Return DirectCast(target, frmViewTimesheet).btnPrint
    End Function

    Friend Shared Function GetPrintTimesheetButton(ByVal target As Object) As Object
        Return DirectCast(target, frmViewTimesheet).btnPrintTimesheet
    End Function

    Friend Shared Function GetStep0Panel(ByVal target As Object) As Object
        Return DirectCast(target, frmViewTimesheet).pnlStep0
    End Function

    Friend Shared Function GetStep1Panel(ByVal target As Object) As Object
        Return DirectCast(target, frmViewTimesheet).pnlStep1
    End Function

    Friend Shared Function GetStep2Panel(ByVal target As Object) As Object
        Return DirectCast(target, frmViewTimesheet).pnlStep2
    End Function

    Friend Shared Function GetStep3Panel(ByVal target As Object) As Object
        Return DirectCast(target, frmViewTimesheet).pnlStep3
    End Function

    Friend Shared Function GetWeek2Tab(ByVal target As Object) As Object
        Return DirectCast(target, frmViewTimesheet).tabWeek2
    End Function

    ''' <summary>
    ''' IncludeTerminated is forwarded as is, so whether terminated staff can match is decided by
    ''' the printing helper.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    ''' <summary>
    ''' Reads the time from the roster helper instead of the system clock, so every caller of this
    ''' method sees the same time source.
    ''' </summary>
    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    ''' <summary>
    ''' Throws InvalidCastException unless staffList really is a StaffList.
    ''' </summary>
    Friend Shared Function ConvertStaffListForPrinting(ByVal staffList As Object) As Object
        Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(DirectCast(staffList, ObsaTo.Core.StaffList))
    End Function

    ''' <summary>
    ''' siteName goes through CStr before the lookup, and the result is whatever the site list's
    ''' IndexOf returns for a missing name.
    ''' </summary>
    Friend Shared Function FindSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    Friend Shared Function IsLoggedInAsSystemEngineer(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    ''' <summary>
    ''' The week reads pass ReEnableControlsOnSuccess False, so the form's controls stay locked
    ''' until this re-enables them once the list is filled.
    ''' </summary>
    Private Sub RunStartupSequence()
        ' Me is passed so that only this form instance's controls are re-enabled.
        _comodLockForm.ForceReEnableControls(Me)
    End Sub
End Class
End Namespace

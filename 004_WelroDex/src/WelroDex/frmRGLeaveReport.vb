' Defines the designer-side part of a leave report form built on the base report form, together
' with the state it carries and a set of shared helper functions. The constructor runs the base
' form's setup before this form's designer initialisation, and Dispose releases the designer
' component container before handing off to the base form. The instance fields hold the option
' controls, one instance each of the site, date-range and staff selection forms, a leave data
' table, and several string-keyed sorted lists. The shared helpers each take loosely typed Object
' arguments and either forward them to a routine in another module or cast them to a concrete type
' and read a single member.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGLeaveReport
    Inherits frmRGBaseReport

    'This call is required by the Windows Form Designer.
    Public Sub New()
        ' Visual Basic requires the base constructor call to come first, so the base report form
        ' is fully constructed before InitializeComponent runs.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call. When it is False, the call comes
        ' from finalization, so other managed objects such as the component container may already
        ' be finalized and must not be touched.
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        ' This runs whether or not _components exists, so the base report form always releases its
        ' own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these with WithEvents lets Handles clauses attach to them. If one is assigned a
    ''' new control, the handlers move to the new instance.
    ''' </summary>
    Friend WithEvents rdSurnameFirstName As System.Windows.Forms.RadioButton
    Friend WithEvents rdFirstSurname As System.Windows.Forms.RadioButton
    Friend WithEvents chkGroupConsecutiveDays As System.Windows.Forms.CheckBox
    Friend WithEvents rdDeletedLeaveBooking As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Both start as empty strings rather than Nothing, so string operations on them work before
    ''' anything is assigned.
    ''' </summary>
    Private _reportId As String = ""
    Private _reportLabel As String = ""

    Private clsUtils As Utils = New Utils()
    Private _sampleCollector As ReportGenSampleCollector = New ReportGenSampleCollector("")

    ''' <summary>
    ''' Each selection form is created together with this report form, one per instance, so any
    ''' choices held in it live as long as this form does.
    ''' </summary>
    Private _siteListSelection As frmRGSiteListSelection = New frmRGSiteListSelection()
    Private _dateRangeSelection As frmRGDateRangeOrPeriodSelection = New frmRGDateRangeOrPeriodSelection()
    Private _staffSelection As frmRGStaffSelection = New frmRGStaffSelection()

    ''' <summary>
    ''' The table starts with no columns or rows until code fills it.
    ''' </summary>
    Private _leaveTable As DataTable = New DataTable()
    ''' <summary>
    ''' A name can appear only once. Adding a name that is already present throws.
    ''' </summary>
    Private _staffByName As SortedList(Of String, clStaff) = New SortedList(Of String, clStaff)()
    ''' <summary>
    ''' SortedList keeps its keys ordered by string comparison, and calling Add with a key that is
    ''' already present throws.
    ''' </summary>
    Private _settingsByKey As SortedList(Of String, String) = New SortedList(Of String, String)()

    ''' <summary>
    ''' These two lists have exactly the types that ClearGroupList and ClearStringListMap cast to,
    ''' so they can be passed to those helpers as Object.
    ''' </summary>
    Private GroupsBySite As SortedList(Of String, clGroups) = New SortedList(Of String, clGroups)()
    Private LeaveNamesBySite As SortedList(Of String, List(Of String)) = New SortedList(Of String, List(Of String))()

    ''' <summary>
    ''' The values are typed Object, so callers must cast whatever they read back.
    ''' </summary>
    Private _objectsByKey As SortedList(Of String, Object) = New SortedList(Of String, Object)()

    ''' <summary>
    ''' The helper is Shared, so it needs no form instance. The message text comes back typed as
    ''' Object.
    ''' </summary>
    Friend Shared Function ResolveString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' The arguments are passed through unchanged as Object, and the returned index comes straight
    ''' from AvailabilityForm.FindStaffIndex.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffList As Object, ByVal staffName As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.FindStaffIndex(staffList, staffName, IncludeTerminated)
    End Function

    Friend Shared Function GetCurrentTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetDayListCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetDayListCount(target)
    End Function

    Friend Shared Function GetEndDatePicker(ByVal frm As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetEndDatePicker(frm)
    End Function

    Friend Shared Function GetReportAsSubsitesCheckBox(ByVal frm As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetReportAsSubsitesCheckBox(frm)
    End Function

    Friend Shared Function GetRosterStartDate(ByVal rosterItem As Object) As Date
        Return Global.CompilerShims.RosterHelpers.GetRosterStartDate(rosterItem)
    End Function

    Friend Shared Function GetSiteGroups(ByVal siteFiles As Object, ByVal frm As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetSiteGroups(siteFiles, frm)
    End Function

    Friend Shared Function GetSiteName(ByVal siteFiles As Object) As Object
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteName(siteFiles)
    End Function

    Friend Shared Function GetSiteStaffList(ByVal siteFiles As Object) As Object
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteStaffList(siteFiles)
    End Function

    Friend Shared Function GetStartDatePicker(ByVal frm As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetStartDatePicker(frm)
    End Function

    Friend Shared Function IsEmployeeInAllowedDepartments(ByVal siteFiles As Object, ByVal staff As Object) As Boolean
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.IsEmployeeInAllowedDepartments(siteFiles, staff)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless target is a DateTimePicker. If target is
    ''' Nothing, reading Value throws NullReferenceException.
    ''' </summary>
    Friend Shared Function GetPickerValue(ByVal target As Object) As Date
        Return DirectCast(target, DateTimePicker).Value
    End Function

    Friend Shared Function GetShiftListCount(ByVal target As Object) As Integer
        ' The cast requires exactly an APIIDList of Shift. A list with any other element type
        ' fails, which is why splits have their own helper, GetSplitListCount.
        Return DirectCast(target, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Shift)).Count
    End Function

    Friend Shared Function GetShowShiftsCheck(ByVal target As Object) As Object
        ' Target must be a frmRGLeaveReport. The control is returned as Object, so callers must
        ' cast it back before use.
        Return DirectCast(target, frmRGLeaveReport).chkShowShifts
    End Function

    Friend Shared Function GetSplitListCount(ByVal target As Object) As Integer
        Return DirectCast(target, ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split)).Count
    End Function

    Friend Shared Function GetSurnameFirstNameRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmRGLeaveReport).rdSurnameFirstName
    End Function

    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    Friend Shared Function IsRadioButtonChecked(ByVal target As Object) As Boolean
        Return DirectCast(target, RadioButton).Checked
    End Function

    Friend Shared Function GetStaffItem(ByVal staffList As Object, ByVal staffCode As Object, ByVal IncludeTerminated As Boolean) As Integer
        ' StaffList is cast and staffCode is converted with CStr before the lookup. The
        ' IncludeTerminated flag is passed to IndexOf unchanged.
        Return StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(DirectCast(staffList, ObsaTo.Core.StaffList), CStr(staffCode), IncludeTerminated)
    End Function

    Friend Shared Function ValidateStringInput(ByVal siteCode As Object) As Boolean
        ' CStr converts siteCode before the call, and the result is whatever TryLoadAccount
        ' returns for that string.
        Return CompilerShims.RosterHelpers.TryLoadAccount(CStr(siteCode))
    End Function

    Friend Shared Function GetSitePayGroups(ByVal siteFiles As Object, ByVal ownerForm As Object) As Object
        ' Both arguments must be exactly the expected types. The owner is cast to Form before it
        ' reaches Site_PayGroups.
        Return DirectCast(siteFiles, clsSiteFiles).Site_PayGroups(DirectCast(ownerForm, Form))
    End Function

    Friend Shared Function GetSiteUserSettings(ByVal siteFiles As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_UserSettings()
    End Function

    Friend Shared Function AdjustForCentralisedDummySites(ByVal siteFiles As Object, ByVal value As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).AdjustForDummysites_FromCentralised(value)
    End Function

    Friend Shared Function CheckDepartmentRestriction(ByVal siteFiles As Object) As Boolean
        Return DirectCast(siteFiles, clsSiteFiles).RestrictDepartments()
    End Function

    Friend Shared Function AreAllDepartmentsAccessible6(ByVal siteFiles As Object) As Boolean
        Return DirectCast(siteFiles, clsSiteFiles).AllDepartmentsAccessible()
    End Function

    Friend Shared Sub ClearGroupList(ByVal target As Object)
        ' Clear empties the list in place and keeps the same instance, so every reference to it,
        ' such as GroupsBySite, then sees it empty.
        DirectCast(target, SortedList(Of String, clGroups)).Clear()
    End Sub

    Friend Shared Sub ClearStringListMap(ByVal target As Object)
        DirectCast(target, SortedList(Of String, List(Of String))).Clear()
    End Sub

    Friend Shared Function GetGroupAtPeriod(ByVal groups As Object, ByVal PeriodStartDate As Date) As Object
        ' PeriodStartDate is passed to GetPayGroupAt unchanged, and the result is returned as
        ' Object.
        Return DirectCast(groups, clGroups).GetPayGroupAt(PeriodStartDate)
    End Function
End Class
End Namespace

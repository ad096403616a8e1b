' Holds the state of a leave and unavailability form and a set of shared helpers that the rest of
' the program calls. The fields keep per-day counts and staff names, department, leave-code and
' attachment lookups, loaded leave and availability data, and flags for filtering and refresh.
' Nearly every helper takes Object arguments and casts them with DirectCast to one concrete type,
' so a wrong type throws InvalidCastException rather than returning a default. The remaining
' helpers pass their arguments straight on to shared methods of other modules.
Imports ObsaTo
Imports ObsaTo.Core
Imports ObsaTo.Model
Imports ObsaTo.ServiceWrapper
Imports C1.Win.C1FlexGrid
Imports WelroDex.Cloud

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Global.Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

#Region "Declarations"

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents, so any Handles clauses bound to it are rewired whenever the field is
    ''' assigned a new instance.
    ''' </summary>
    Friend WithEvents c1tt As C1.Win.C1SuperTooltip.C1SuperTooltip

    ''' <summary>
    ''' Evaluated once, when the form instance is constructed, so it holds the clock time of
    ''' construction and not of showing.
    ''' </summary>
    Private SelectedDate As DateTime = Now
    ''' <summary>
    ''' The bound 139 gives 140 slots, indexed 0 to 139, and every slot starts at zero.
    ''' </summary>
    Private DayCounts(139) As Integer
    ''' <summary>
    ''' The 140 slots start as Nothing, so each list must be created before names are added to it.
    ''' </summary>
    Private StaffNamesByDay(139) As List(Of String)
    Private HasRequestedLeaves As Boolean = True
    Private IsSiteDisabled As Boolean = False
    Private _stateFlag As Boolean = False
    Private AvailabilityOff As Boolean = False
    Private _roleNames As New List(Of String)
    ''' <summary>
    ''' A SortedList keeps its keys in string comparer order, and adding a key that is already
    ''' present throws ArgumentException; the other SortedList fields below follow the same rules.
    ''' </summary>
    Private _departmentStaffLists As New SortedList(Of String, List(Of String))
    ''' <summary>
    ''' Public, so code outside the form can read or fill it directly.
    ''' </summary>
    Public AllowedDepartments As New List(Of String)
    Private DepartmentLookup As New Dictionary(Of String, String)
    Private _leaveCodeGroups As New SortedList(Of String, List(Of String))
    Private dictUnavailDesc As New SortedList(Of String, List(Of String))
    Private SelectedStaff As New List(Of String)
    ''' <summary>
    ''' Starts as a fixed early date, so any real refresh time compares as later than it.
    ''' </summary>
    Private _lastRefreshTime As DateTime = New DateTime(2000, 1, 1)
    Private _leaveRequestTotal As Integer = 0
    Private _unavailabilityRequestTotal As Integer = 0
    Private _utils As New ebutils()
    ''' <summary>
    ''' Read from the session when the form is constructed; later changes to the session user do not
    ''' reach this copy.
    ''' </summary>
    Private _captionText As String = WelroDex.Cloud.Session.modSession.Username
    Public mStaff As clStaff
    Private _staffItem As StaffListItem
    Private _compareStaffItem As StaffListItem
    Private _leaveDates As clsLeaveDates
    Private _secondaryLeaveDates As clsLeaveDates
    Private _availabilityList2 As AvailabilityList
    Private _availabilityList As AvailabilityList
    Private _deptFilterRefreshing As Boolean = False
    Private _isFiltering As Boolean = False
    Private _excludedStatus As String = ""
    Private _leaveTable As DataTable
    Private _unavailabilityTable As DataTable
    Private _leaveCodes As New SortedList(Of String, clsSportalLeavecodes)
    Private _calendarDirty As Boolean = False
    Private _filtersApplied As Boolean = False
    Private _gridsReady As Boolean = False
    ''' <summary>
    ''' Keyed by string, so the keys sort as text; several grid rows can share one key through the
    ''' list.
    ''' </summary>
    Private _rowsByDate As New SortedList(Of String, List(Of C1.Win.C1FlexGrid.Row))
    ''' <summary>
    ''' Taken thirteen months back from the moment of construction, not from the selected date.
    ''' </summary>
    Private _earliestLeaveDate As DateTime = Now.AddMonths(-13)
    Private _attachments As New SortedList(Of String, ListOfLeaveRequestAttachments)
    Private _printBitmap As Bitmap

#End Region

#Region "Form"

    ' This form now shows both a calendar view, that includes
    ' allocated leave and unavailability, and also a list view of requests
    ' and approvals...

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' When disposing is False the call comes from finalisation, so managed components are
            ' left alone.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns the text as Object, so callers convert it themselves.
    ''' </summary>
    Friend Shared Function LookupString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function AddAvailabilityEntry(ByVal availability As Object, ByVal entry As Object) As Object
        Return Global.WelroDex.clsSiteFiles.AddAvailabilityEntry(availability, entry)
    End Function

    Friend Shared Function CompareDates(ByVal first As Date, ByVal second As Date) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CompareDates(first, second)
    End Function

    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function GetColumnByName(ByVal columns As Object, ByVal name As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetColumnByName(columns, name)
    End Function

    Friend Shared Function GetGridColumns(ByVal grid As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetGridColumns(grid)
    End Function

    Friend Shared Function GetObjectListCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetObjectListCount(target)
    End Function

    Friend Shared Function GetStringListCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetStringListCount(target)
    End Function

    Friend Shared Function IntToString(ByVal value As Integer) As Object
        Return Global.WelroDex.Xero.modXero.IntToString(value)
    End Function

    Friend Shared Function IsEntryTerminated(ByVal entry As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsEntryTerminated(entry)
    End Function

    Friend Shared Sub ProcessPendingEvents()
        Global.Availability.Dialogs.AvailabilityForm.ProcessPendingEvents()
    End Sub

    Friend Shared Sub SetLabelText(ByVal target As Object, ByVal value As Object)
        Global.WelroDex.frmLorvoNoConfig.SetLabelText(target, value)
    End Sub

    ''' <summary>
    ''' DirectCast succeeds only when the object is this exact generic list or derives from it, so a
    ''' list of another item type throws.
    ''' </summary>
    Friend Shared Function GetAvailabilityItemCount(ByVal target As Object) As Integer
        Return DirectCast(target, APIIDList(Of AvailabilityItem)).Count
    End Function

    Friend Shared Function GetAvailabilityListCount(ByVal target As Object) As Integer
        Return DirectCast(target, APICustomMongoList(Of AvailabilityListItem)).Count
    End Function

    ''' <summary>
    ''' Shared accessors such as this one take the form as Object and read its control fields, so
    ''' the caller needs only an instance reference.
    ''' </summary>
    Friend Shared Function GetCalMain(ByVal target As Object) As Object
        Return DirectCast(target, frmCombinedLeaveUnavailability)._calMain
    End Function

    Friend Shared Function GetChkExcludeLeaveBooking(ByVal target As Object) As Object
        Return DirectCast(target, frmCombinedLeaveUnavailability).chkExcludeLeaveBooking
    End Function

    Friend Shared Function GetChkExcludeUnavailability(ByVal target As Object) As Object
        Return DirectCast(target, frmCombinedLeaveUnavailability).chkExcludeUnAvailability
    End Function

    Friend Shared Function GetCmbDeptFilter(ByVal target As Object) As Object
        Return DirectCast(target, frmCombinedLeaveUnavailability).cmbDeptFilter
    End Function

    ''' <summary>
    ''' Font.Size is measured in the font's own Unit, which is points only for fonts created in
    ''' points.
    ''' </summary>
    Friend Shared Function GetFontSize(ByVal target As Object) As Single
        Return DirectCast(target, Font).Size
    End Function

    ''' <summary>
    ''' The get and set helpers for Redraw work as a pair: painting stays suspended while Redraw is
    ''' False, so each False must be followed by True, or the grid stays unpainted.
    ''' </summary>
    Friend Shared Function GetGridRedraw(ByVal target As Object) As Boolean
        Return DirectCast(target, C1FlexGridBase).Redraw
    End Function

    Friend Shared Function GetLabelText(ByVal target As Object) As Object
        Return DirectCast(target, Label).Text
    End Function

    Friend Shared Function GetLblLeaveCount(ByVal target As Object) As Object
        Return DirectCast(target, frmCombinedLeaveUnavailability).lblLeaveCount
    End Function

    Friend Shared Function GetLblUnavailabilityCount(ByVal target As Object) As Object
        Return DirectCast(target, frmCombinedLeaveUnavailability).lblUnavailabilityCount
    End Function

    Friend Shared Function GetLeaveRequestCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of LeaveRequestAttInfo)).Count
    End Function

    Friend Shared Function GetLeaveShiftStruct(ByVal target As Object) As Object
        Return DirectCast(target, clsLeaveDates.clsLeaveDate).getLeaveShiftStruct
    End Function

    Friend Shared Function GetPnlDepts(ByVal target As Object) As Object
        Return DirectCast(target, frmCombinedLeaveUnavailability).pnlDepts
    End Function

    Friend Shared Function GetPnlRequests(ByVal target As Object) As Object
        Return DirectCast(target, frmCombinedLeaveUnavailability).pnlRequests
    End Function

    Friend Shared Function GetTpStaffBooked(ByVal target As Object) As Object
        Return DirectCast(target, frmCombinedLeaveUnavailability).tpStaffBooked
    End Function

    Friend Shared Function IsAccessSystemEngineer(ByVal target As Object) As Boolean
        Return DirectCast(target, clAccess).IsSystemEngineer
    End Function

    Friend Shared Sub SetGridRedraw(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, C1FlexGridBase).Redraw = value
    End Sub

    ''' <summary>
    ''' The setting belongs to the CellStyle, so it changes every cell that uses that style.
    ''' </summary>
    Friend Shared Sub SetWordWrap(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, CellStyle).WordWrap = value
    End Sub

    Friend Shared Function GetColumnWidth(ByVal target As Object) As Integer
        Return Global.WelroDex.frmAccrualImportLayout.GetColumnWidth(target)
    End Function

    ''' <summary>
    ''' IncludeTerminated is passed through unchanged, so the delegate alone decides how terminated
    ''' staff are matched.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    Friend Shared Function IsChecked(ByVal target As Object) As Boolean
        Return DirectCast(target, CheckBox).Checked
    End Function

    ''' <summary>
    ''' The cast needs a C1FlexGrid Column, and the new width takes effect on that column at once.
    ''' </summary>
    Friend Shared Sub SetColumnWidth(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, Column).Width = value
    End Sub

    Friend Shared Function GetCurrentDateTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Function GetSportalSiteCode() As String
        Return Global.WelroDex.modSportal.SiteCodeForSportal()
    End Function

    Friend Shared Function ShowMessage(ByVal owner As Object, ByVal text As Object, Optional ByVal caption As Object = Nothing, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        ' With no caption the short overload is used, so any buttons, icon or default button given
        ' are ignored and the box shows its defaults.
        If caption Is Nothing Then Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text))
        ' An owner that is Nothing passes DirectCast unchanged; a non-Nothing owner that is not an
        ' IWin32Window throws.
        Return Global.WelroDex.MessageBox.modMessageBox.Show(DirectCast(owner, IWin32Window), CStr(text), CStr(caption), buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' The non-generic ICollection cast accepts any List(Of T) or array. This helper and the list
    ''' count below do the same thing.
    ''' </summary>
    Friend Shared Function GetEntryCount(ByVal list As Object) As Integer
        Return DirectCast(list, ICollection).Count
    End Function

    Friend Shared Function GetLeaveDate(ByVal leaveDate As Object) As Date
        Return DirectCast(leaveDate, Global.WelroDex.clsLeaveDates.clsLeaveDate).getDateOfLeave
    End Function

    Friend Shared Function GetListItemCount(ByVal list As Object) As Integer
        Return DirectCast(list, ICollection).Count
    End Function

    ' The back colour of partly available days and of requests that lie inside a later one.
    Friend Shared Function GetHighlightColor() As Color
        Return Color.Orange
    End Function

    ' The back colour the pending requests get again after a refresh.
    Friend Shared Function GetPendingHighlightColor() As Color
        Return Color.Yellow
    End Function

    ' A date as the public-holiday checks read it back with CDate.
    Friend Shared Function DateToString(ByVal value As Date) As String
        ' The short date form drops the time of day, so a value read back with CDate comes back at
        ' midnight. Both conversions follow the current culture, so the text reads back correctly
        ' only under the same culture settings.
        Return value.ToShortDateString()
    End Function

    ' A split's times as "start to end".
    Friend Shared Function FormatPeriod(ByVal span As clPeriod) As String
        Return span.ToString()
    End Function

    ''' <summary>
    ''' Returns the form's tooltip component, so code outside the form can set tips on its controls.
    ''' </summary>
    Friend Function GetSuperTooltip() As C1.Win.C1SuperTooltip.C1SuperTooltip
        Return SuperTooltip
    End Function
End Class
End Namespace

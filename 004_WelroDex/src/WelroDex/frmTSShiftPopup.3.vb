' Popup form that shows one staff member's roster and paid shifts for a single date. The
' constructor stores both split sets and the clock entries derived from the paid splits, and
' builds the title from the staff name and date. It then sets flags for which sections have data,
' narrowing clock visibility by looking up the staff record by code. On load, HidePanels collapses
' splitter panels from those flags, both before and after LoadData.
Namespace WelroDex
Partial Public Class frmTSShiftPopup
    Inherits System.Windows.Forms.Form

    Private _hasRosterShift As Boolean = True
    Private _hasPaidShift As Boolean = True
    Private _hasPaidSplits As Boolean = True
    Private _isClockVisible As Boolean = False
    Private ShowMobileLocation As Boolean = False
    Private _allowanceEnabled As Boolean = False
    Private OptAllowVisible As Boolean = False
    Private InputStaffCode As String = ""

    ''' <summary>
    ''' Scans _staffList in order, comparing each item's code as a string with InputStaffCode, and
    ''' returns the first match; returns Nothing for an empty list or no match.
    ''' </summary>
    Public Function getStaffRec() As ObsaTo.Core.StaffListItem
        Dim i As Integer, ED As Integer
        ED = _staffList.Items.Count - 1

        For i = 0 To ED
            If CStr(GetStaffCode(_staffList.Items(i))) = InputStaffCode Then
                Return _staffList.Items(i)
            End If
        Next

        Return Nothing
    End Function

    Public Sub New(StaffCode As String,
                   StaffList As ObsaTo.Core.StaffList,
                   StaffName As String,
                   ForDate As Date,
                   RosterSplits As RosterStripAPIv2_0,
                   PaidSplits As RosterStripAPIv2_0,
                   useGroups As clGroups)

        ' This call is required by the designer.
        InitializeComponent()

        _popupTitle = StaffName
        _forDate = ForDate
        _rosterSplits = RosterSplits
        _paidSplits = PaidSplits
        _clockEntries = GetClockMarkInfo(PaidSplits)

        NewTitleBar1.Text = StringResources2.StringTable.GetMessageText(814448)
        NewTitleBar1.Text &= Trim(StaffName)
        NewTitleBar1.Text &= CStr(GetLocalizedString(56154)) & Format(ForDate, CStr(GetLocalizedString(69968)))

        InputStaffCode = StaffCode
        _staffList = StaffList
        _groups = useGroups

        ' A flag is False when its split object is Nothing or has no ShiftRef.
        _hasRosterShift = If(RosterSplits IsNot Nothing, (RosterSplits.ShiftRef IsNot Nothing), False)
        _hasPaidShift = (PaidSplits IsNot Nothing) AndAlso (PaidSplits.ShiftRef IsNot Nothing)
        ' Depends on what GetClockMarkInfo returned, not on PaidSplits directly.
        _hasPaidSplits = _clockEntries IsNot Nothing

        _isClockVisible = _comodFiles.Groups.Current.UsesTravelLog AndAlso _comodFiles.Groups.Current.LogBookTSCol <> ""
        ShowMobileLocation = If(_comodFiles.GarviDex.EnableMobileApp, True, True)
        _allowanceEnabled = ClockOn.Rules.ClockOnHelpers.IsDeptPromptEnabled() OrElse ClockOn.Rules.ClockOnHelpers.IsRolePromptEnabled()
        OptAllowVisible = _comodFiles.GarviDex.Custom.UsesOptAllow

        ' getStaffRec needs InputStaffCode and _staffList, which are assigned above. An unmatched
        ' staff code hides the clock section.
        If _isClockVisible Then
            Dim WLST As ObsaTo.Core.StaffListItem

            WLST = getStaffRec()

            _isClockVisible = WLST IsNot Nothing AndAlso WLST.UseLogBook
        End If
    End Sub

    Private Sub OnFormLoad(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        SuspendControlLayout(Me)
        HidePanels()
        LoadData()
        HidePanels()
        ResumeControlLayout(Me, True)
    End Sub

    Public Sub HidePanels()
        ' The top panel collapses only when neither shift exists. SPC2.Panel1 is always collapsed.
        ' With no paid splits but a visible clock, SPC2.Panel2 stays open and only its clock side
        ' shows.
        SPC1.Panel1Collapsed = Not _hasRosterShift AndAlso Not _hasPaidShift
        spcMain.Panel1Collapsed = Not _hasPaidShift
        spcMain.Panel2Collapsed = Not _hasRosterShift
        SPC2.Panel1Collapsed = True
        SPC2.Panel2Collapsed = Not _hasPaidSplits AndAlso Not _isClockVisible
        scClockAndTravel.Panel1Collapsed = Not _hasPaidSplits
        scClockAndTravel.Panel2Collapsed = Not _isClockVisible
    End Sub
End Class
End Namespace

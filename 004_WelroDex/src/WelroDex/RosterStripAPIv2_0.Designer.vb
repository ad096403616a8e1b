Namespace WelroDex
Partial Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

    Sub New(ByVal IsAltRow As Boolean, _
            ByVal ShiftType As Type, _
            ByVal DateTime As Date, _
            ByVal Span As clPeriod, _
            ByVal MaxSplits As Integer, _
            ByVal BlockMinutes As Integer, _
            ByVal MinimumSplitMins As Integer, _
            ByVal MinimumMinutesBetweenSplits As Integer, _
            ByVal ActionText As String, _
            ByVal DefaultSplitMins As Integer, _
            ByVal NormalTextColour As Color, _
            ByVal NormalFillColour As Color, _
            ByVal InvalidTextColour As Color, _
            ByVal InvalidFillColour As Color, _
            ByVal ShowUntilCloseAndRequired As Boolean, _
            ByVal ShowInsertRow As Boolean, _
            ByVal ShowCopyAcross As Boolean, _
            ByVal ShowAction As Boolean, _
            ByVal cbReadLastInsertIntoMinutes As Func(Of Integer), _
            ByVal cbSaveLastInsertIntoMinutes As Action(Of Integer), _
            ByVal ReadOnlySplit As Boolean, _
            Optional ByVal ReadOnlySplitText As String = "", _
            Optional ByVal ShowShiftsInFilteredDepartmentOnly As Boolean = False, _
            Optional ByVal RosterByEmployeeView As Boolean = False)


        ' This call is required by the designer.
        InitializeComponent()
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Me.Font = New Font(Me.Font.FontFamily, 10.5)
        End If
        InitializeMnuRightClick(ShowInsertRow, ShowCopyAcross, ShowUntilCloseAndRequired)
        ' Add any initialization after the InitializeComponent() call.
        mbIsAltRow = IsAltRow
        mShiftType = ShiftType
        Me.ReadOnlySplit = ReadOnlySplit
        Me.ReadOnlySplitText = ReadOnlySplitText
        mbRosterByEmployeeView = RosterByEmployeeView

        mcbReadLastInsertIntoMinutes = cbReadLastInsertIntoMinutes
        mcbSaveLastInsertIntoMinutes = cbSaveLastInsertIntoMinutes
        mInit.IsPublished = ShowAction
        mInit.Index = DefaultSplitMins
        mInit.IsActive = ShowUntilCloseAndRequired
        Me.ShowShiftsInFilteredDepartmentOnly = ShowShiftsInFilteredDepartmentOnly

        Initialise(DateTime,
                   Span,
                   BlockMinutes,
                   MinimumSplitMins,
                   MinimumMinutesBetweenSplits,
                   NormalTextColour,
                   NormalFillColour,
                   InvalidTextColour,
                   InvalidFillColour)

        msActionText = ActionText

    End Sub

    Sub New(ByVal IsAltRow As Boolean, _
            ByVal ShiftType As Type, _
            ByVal DateTime As Date, _
            ByVal Span As clPeriod, _
            ByVal MaxSplits As Integer, _
            ByVal BlockMinutes As Integer, _
            ByVal MinimumSplitMins As Integer, _
            ByVal MinimumMinutesBetweenSplits As Integer, _
            ByVal Roles As List(Of RoleInfo), _
            ByVal RoleTextColours As List(Of Color), _
            ByVal RoleFillColours As List(Of Color), _
            ByVal Depts() As String, _
            ByVal DeptTextColours() As Color, _
            ByVal DeptFillColours() As Color, _
            ByVal ActionText As String, _
            ByVal DefaultSplitMins As Integer, _
            ByVal NormalTextColour As Color, _
            ByVal NormalFillColour As Color, _
            ByVal InvalidTextColour As Color, _
            ByVal InvalidFillColour As Color, _
            ByVal ShowUntilCloseAndRequired As Boolean, _
            ByVal ShowInsertRow As Boolean, _
            ByVal ShowCopyAcross As Boolean, _
            ByVal ShowAction As Boolean, _
            ByVal cbReadLastInsertIntoMinutes As Func(Of Integer), _
            ByVal cbSaveLastInsertIntoMinutes As Action(Of Integer), _
            ByVal ReadOnlySplit As Boolean, _
            Optional ByVal ReadOnlySplitText As String = "", _
            Optional ByVal ShowShiftsInFilteredDepartmentOnly As Boolean = False, _
            Optional ByVal RosterByEmployeeView As Boolean = False, _
            Optional ByVal ShowMobileClockInfo As Boolean = True)


        ' This call is required by the designer.
        InitializeComponent()
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Me.Font = New Font(Me.Font.FontFamily, 10.5)
        End If
        InitializeMnuRightClick(ShowInsertRow, ShowCopyAcross, ShowUntilCloseAndRequired)
        ' Add any initialization after the InitializeComponent() call.
        mbIsAltRow = IsAltRow
        mShiftType = ShiftType
        Me.ReadOnlySplit = ReadOnlySplit
        Me.ReadOnlySplitText = ReadOnlySplitText
        mbRosterByEmployeeView = RosterByEmployeeView
        Me.ShowMobileClockInfo = ShowMobileClockInfo

        mcbReadLastInsertIntoMinutes = cbReadLastInsertIntoMinutes
        mcbSaveLastInsertIntoMinutes = cbSaveLastInsertIntoMinutes
        mInit.IsPublished = ShowAction
        mInit.Index = DefaultSplitMins
        mInit.IsActive = ShowUntilCloseAndRequired
        Me.ShowShiftsInFilteredDepartmentOnly = ShowShiftsInFilteredDepartmentOnly

        Initialise(DateTime, _
                   Span, _
                   BlockMinutes, _
                   MinimumSplitMins, _
                   MinimumMinutesBetweenSplits, _
                   NormalTextColour, _
                   NormalFillColour, _
                   InvalidTextColour, _
                   InvalidFillColour, _
                   Roles, _
                   RoleTextColours, _
                   RoleFillColours, _
                   Depts, _
                   DeptTextColours, _
                   DeptFillColours, _
                   False)

        msActionText = ActionText

        SetupLinkDeptRole()

    End Sub

    Public Sub Initialise(ByVal DateTime As Date)
        mInit.Date = DateTime
    End Sub

    Public Sub SetupLinkDeptRole()
        DeptRoleLink.Clear()
        RoleDeptLink.Clear()

        If _comodFiles.SiteSettings.UseLinkedRoles = False Then Exit Sub 'no such thing

        For Each dept As clGarviDexSettings.clDepartment In _comodFiles.GarviDex.Departments
            'Add the name of the dept as a role in the dropdown for the user to 
            If DeptRoleLink.Contains(dept.Name) = False Then
                DeptRoleLink.Add(dept, dept.Name)
            End If

            If dept.LinkedRoles Is Nothing Then Continue For

            For Each strRole As String In dept.LinkedRoles
                If RoleDeptLink.Contains(strRole) = False Then
                    RoleDeptLink.Add(strRole, strRole)
                End If
            Next
        Next

    End Sub

    Public Sub ClearIndicators()
        mIndicators = New List(Of Indicator)
    End Sub

    Public Sub AddIndicator(ByVal Spans As List(Of ObsaTo.Core.Timesheet.Column.Span), ByVal Colour As Color)
        Dim ind As New Indicator
        ind.Spans.AddRange(Spans)
        ind.Tint = Colour
        mIndicators.Add(ind)
    End Sub

    Public ReadOnly Property SplitCount As Integer
        Get
            Return CInt(CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get))
        End Get
    End Property

    Public Property ForceRoleSelect As Boolean
        Get
            Return mbForceRoleSelect
        End Get
        Set(ByVal value As Boolean)
            mbForceRoleSelect = value
            For i As Integer = 0 To mnuRightClick.Items.Count - 1
                If TypeOf mnuRightClick.Items(i) Is ToolStripMenuItem Then
                    If mnuRightClick.Items(i).Name = StringTable.StringTable.GetMessageText(302528) Then
                        mnuRightClick.Items(i).Visible = Not value
                    End If
                End If
            Next
        End Set
    End Property

    Public Property Invalid(ByVal Index As Integer) As String
        Get
            If Index < CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) Then
                Return IsInvalid(Index)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            If Index < CallByName(CallByName(ShiftRef, CStr(LookupResourceObject(304364)), CallType.Get), CStr(LookupResourceObject(29330)), CallType.Get) Then
                IsInvalid(Index) = value
                CType(GetToolTipMain(Me), ToolTip).SetToolTip(Me, value)
            Else
                CType(GetToolTipMain(Me), ToolTip).SetToolTip(Me, "")
            End If
            Me.Refresh()
        End Set
    End Property

    Public Sub SetDepartmentForNewSplits(ByVal Department As String)
        msDeptForNewSplits = Department
    End Sub

    Public Function IsLocked(ByVal CheckSplit As ObsaTo.Core.Roster.Split) As Boolean
        Dim bMatch As Boolean = False

        For Each lockedSplit As ObsaTo.Core.Roster.Split In LockedSplits.Splits
            bMatch = False
            bMatch = SafeCheck(lockedSplit.StartTime) = SafeCheck(CheckSplit.StartTime)
            bMatch = bMatch And SafeCheck(lockedSplit.EndTime) = SafeCheck(CheckSplit.EndTime)
            bMatch = bMatch And SafeCheck(lockedSplit.EndShiftType) = SafeCheck(CheckSplit.EndShiftType)
            bMatch = bMatch And SafeCheck(lockedSplit.Role) = SafeCheck(CheckSplit.Role)
            If bMatch Then Return bMatch
        Next

        Return bMatch
    End Function


End Class

End Namespace

' Sets up a roster strip user control and its right-click menu. Both constructors follow the same
' sequence: copy the options into fields, show or hide groups of menu items by flag, and raise
' FIRST_ROLE_MENU_INDEX by the number of items each group makes visible. Then they call Initialise
' and store the action text. Only the constructor that takes roles and departments goes on to
' build the department and role lookup collections. The public setters only store defaults. The
' indicator methods and the default Invalid property work on the indicator list and the Splits
' list.
Imports WelroDex._comodFiles
Imports WelroDex.modEnums

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Starts at 7 and is raised only by the constructors, each time by the number of menu items a
    ''' flag group has just made visible. With all three groups shown it ends at 7 + 4 + 3 + 4 = 18.
    ''' Being an instance field, each control keeps its own value.
    ''' </summary>
    Private FIRST_ROLE_MENU_INDEX As Integer = 7

    ''' <summary>
    ''' Indexed by the default Invalid property. Positions at or past Count read back as an empty
    ''' string, and writes to them are dropped.
    ''' </summary>
    Dim Splits As New List(Of SplitInfo)
    Dim mInit As New GridSettings
    Dim mAction As New ActionState
    Dim msRoleList As New List(Of RoleInfo)
    Dim msDeptList As New List(Of String)

    Private mDayPHParts As New List(Of clPeriod)

    ' Options to set
    Public NoTopBorder As Boolean = False
    Public NoBottomBorder As Boolean = False
    Public NoText As Boolean = False

    Public ClockTimesDeptFilter As String = ""

    Private msDefaultRole As String = ""
    Private msAllowedRoles As New List(Of String)
    Private msAllowedDepts As New List(Of String)

    Private mIndicators As New List(Of RosterIndicator)

    Private mbForceRoleSelect As Boolean = False
    Private mFixedPrevDay As New List(Of clPeriod)
    Private mFixedNextDay As New List(Of clPeriod)

    Private ReadOnlySplit As Boolean = False
    Private ReadOnlySplitText As String = ""

    Public mbIsLastRow As Boolean = False

    Private mClockTimeDisplay As enmClockTimeDisplay = enmClockTimeDisplay.HIDE

    Public ShowMobileClockInfo As Boolean = True

    ''' <summary>
    ''' Microsoft.VisualBasic.Collection compares keys without regard to case, so two department
    ''' names differing only in case share one entry.
    ''' </summary>
    Private DeptRoleLink As New Microsoft.VisualBasic.Collection ' Department keyed by department name
    Private RoleDeptLink As New Microsoft.VisualBasic.Collection ' Linked role names keyed by themselves
    Public PersistRoleOnDeptSelect As Boolean = False

#Region " Constructors and intialisation "
    ''' <summary>
    ''' Used when no roles or departments are supplied. It never calls SetupLinkDeptRole, so both
    ''' link collections stay empty, and ShowMobileClockInfo keeps its field default of True.
    ''' </summary>
    Public Sub New(
                  ByVal IsAltRow As Boolean,
                  ByVal Span As clPeriod, ByVal MaxSplits As Integer, ByVal BlockMinutes As Integer,
                  ByVal MinimumSplitMins As Integer, ByVal MinimumMinutesBetweenSplits As Integer,
                  ByVal ActionText As String, ByVal DefaultSplitMins As Integer,
                  ByVal NormalTextColour As Color, ByVal NormalFillColour As Color,
                  ByVal InvalidTextColour As Color, ByVal InvalidFillColour As Color,
                  ByVal ShowUntilCloseAndRequired As Boolean,
                  ByVal ShowInsertRow As Boolean, ByVal ShowCopyAcross As Boolean, ByVal ShowAction As Boolean, ByVal cbReadLastInsertIntoMinutes As Func(Of Integer), ByVal cbSaveLastInsertIntoMinutes As Action(Of Integer), ByVal ReadOnlySplit As Boolean, Optional ByVal ReadOnlySplitText As String = "", Optional ByVal SkipDeptRoleLinkingStuff As Boolean = False, Optional ByVal RosterByEmployeeView As Boolean = False)

        InitializeComponent()

        ' The larger font is applied straight after InitializeComponent, before any item
        ' visibility or Initialise work runs.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Me.Font = New Font(Me.Font.FontFamily, 10.5F)
        End If

        mbIsAltRow = IsAltRow
        Me.ReadOnlySplit = ReadOnlySplit
        Me.ReadOnlySplitText = ReadOnlySplitText

        mbRosterByEmployeeView = RosterByEmployeeView

        mcbReadLastInsertIntoMinutes = cbReadLastInsertIntoMinutes
        mcbSaveLastInsertIntoMinutes = cbSaveLastInsertIntoMinutes

        tsmiInsertRow.Visible = ShowInsertRow
        tsmiCopyAcross.Visible = ShowCopyAcross

        ' The three values are stored on mInit exactly as passed: IsLocked takes ShowAction,
        ' LastIndex takes DefaultSplitMins and IsSplit takes ShowUntilCloseAndRequired.
        mInit.IsLocked = ShowAction
        mInit.LastIndex = DefaultSplitMins
        mInit.IsSplit = ShowUntilCloseAndRequired

        tssUntil.Visible = ShowUntilCloseAndRequired
        tsmiUntilTime.Visible = ShowUntilCloseAndRequired
        tsmiUntilClose.Visible = ShowUntilCloseAndRequired
        tsmiUntilRequired.Visible = ShowUntilCloseAndRequired
        ' The +4 matches the four items just shown: tssUntil, tsmiUntilTime, tsmiUntilClose and
        ' tsmiUntilRequired.
        If ShowUntilCloseAndRequired Then FIRST_ROLE_MENU_INDEX += 4

        tsmiFromOpen.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.AllowFromOpenExtendedTypes
        tsmiOpenUntilClose.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.AllowFromOpenExtendedTypes
        tsmiOpenUntilRequired.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.AllowFromOpenExtendedTypes
        ' This group counts only when both flags are true. With the until items shown, from-open
        ' allowed and the medical types not allowed, the index is 7 + 4 + 3 = 14.
        If ShowUntilCloseAndRequired AndAlso GarviDex.AllowFromOpenExtendedTypes Then FIRST_ROLE_MENU_INDEX += 3

        tstbCustom.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromFirstPatient.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromPatientUntilClose.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromPatientUntilRequired.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.Custom.AllowMedicalOpenExtendedTypes
        ' The +4 covers tstbCustom plus its three patient items. When ShowUntilCloseAndRequired is
        ' false, no group is shown and the index stays at 7.
        If ShowUntilCloseAndRequired AndAlso GarviDex.Custom.AllowMedicalOpenExtendedTypes Then FIRST_ROLE_MENU_INDEX += 4

        ' Runs after all the menu visibility and index adjustments, so FIRST_ROLE_MENU_INDEX is
        ' already final when Initialise runs.
        Initialise(Span, BlockMinutes, MinimumSplitMins, MinimumMinutesBetweenSplits, NormalTextColour, NormalFillColour, InvalidTextColour, InvalidFillColour)
        msActionText = ActionText
    End Sub


    ''' <summary>
    ''' Same sequence as the first constructor, but it also passes roles, departments and their
    ''' colours to Initialise, sets ShowMobileClockInfo from its argument, and finishes by building
    ''' the department/role links.
    ''' </summary>
    Public Sub New(
                  ByVal IsAltRow As Boolean,
                  ByVal Span As clPeriod, ByVal MaxSplits As Integer, ByVal BlockMinutes As Integer,
                  ByVal MinimumSplitMins As Integer, ByVal MinimumMinutesBetweenSplits As Integer,
                  ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color),
                  ByVal Depts As String(), ByVal DeptTextColours() As Color, ByVal DeptFillColours() As Color,
                  ByVal ActionText As String, ByVal DefaultSplitMins As Integer,
                  ByVal NormalTextColour As Color, ByVal NormalFillColour As Color,
                  ByVal InvalidTextColour As Color, ByVal InvalidFillColour As Color,
                  ByVal ShowUntilCloseAndRequired As Boolean,
                  ByVal ShowInsertRow As Boolean, ByVal ShowCopyAcross As Boolean, ByVal ShowAction As Boolean, ByVal cbReadLastInsertIntoMinutes As Func(Of Integer), ByVal cbSaveLastInsertIntoMinutes As Action(Of Integer), ByVal ReadOnlySplit As Boolean, Optional ByVal ReadOnlySplitText As String = "", Optional ByVal SkipDeptRoleLinkingStuff As Boolean = False, Optional ByVal RosterByEmployeeView As Boolean = False, Optional ByVal ShowMobileClockInfo As Boolean = True)

        InitializeComponent()

        If AppSettings.ControlHelpers.CaptureInProgress Then
            Me.Font = New Font(Me.Font.FontFamily, 10.5F)
        End If

        mbIsAltRow = IsAltRow
        Me.ReadOnlySplit = ReadOnlySplit
        Me.ReadOnlySplitText = ReadOnlySplitText

        mbRosterByEmployeeView = RosterByEmployeeView

        Me.ShowMobileClockInfo = ShowMobileClockInfo

        mcbReadLastInsertIntoMinutes = cbReadLastInsertIntoMinutes
        mcbSaveLastInsertIntoMinutes = cbSaveLastInsertIntoMinutes

        tsmiInsertRow.Visible = ShowInsertRow
        tsmiCopyAcross.Visible = ShowCopyAcross

        mInit.IsLocked = ShowAction
        mInit.LastIndex = DefaultSplitMins
        mInit.IsSplit = ShowUntilCloseAndRequired

        tssUntil.Visible = ShowUntilCloseAndRequired
        tsmiUntilTime.Visible = ShowUntilCloseAndRequired
        tsmiUntilClose.Visible = ShowUntilCloseAndRequired
        tsmiUntilRequired.Visible = ShowUntilCloseAndRequired
        If ShowUntilCloseAndRequired Then FIRST_ROLE_MENU_INDEX += 4

        tsmiFromOpen.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.AllowFromOpenExtendedTypes
        tsmiOpenUntilClose.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.AllowFromOpenExtendedTypes
        tsmiOpenUntilRequired.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.AllowFromOpenExtendedTypes
        If ShowUntilCloseAndRequired AndAlso GarviDex.AllowFromOpenExtendedTypes Then FIRST_ROLE_MENU_INDEX += 3

        tstbCustom.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromFirstPatient.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromPatientUntilClose.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromPatientUntilRequired.Visible = ShowUntilCloseAndRequired AndAlso GarviDex.Custom.AllowMedicalOpenExtendedTypes
        If ShowUntilCloseAndRequired AndAlso GarviDex.Custom.AllowMedicalOpenExtendedTypes Then FIRST_ROLE_MENU_INDEX += 4

        ' SkipDeptRoleLinkingStuff is only handed to Initialise. The SetupLinkDeptRole call below
        ' runs whatever its value.
        Initialise(Span, BlockMinutes, MinimumSplitMins, MinimumMinutesBetweenSplits, NormalTextColour, NormalFillColour, InvalidTextColour, InvalidFillColour, Roles, RoleTextColours, RoleFillColours, Depts, DeptTextColours, DeptFillColours, SkipDeptRoleLinkingStuff)
        msActionText = ActionText

        ' Sets up the infrastructure to determine the Dept-Role links
        SetupLinkDeptRole()

    End Sub

    ''' <summary>
    ''' The method can be called again: both collections are cleared and rebuilt from
    ''' GarviDex.Departments.
    ''' </summary>
    Sub SetupLinkDeptRole()
        ' Blank the record
        DeptRoleLink.Clear()
        RoleDeptLink.Clear()

        For Each Dept As clGarviDexSettings.clDepartment In GarviDex.Departments
            ' Collection.Add raises an error on a duplicate key, so the Contains check is needed.
            ' When several departments share a name, only the first one found is stored.
            If DeptRoleLink.Contains(Dept.Name) Then
                ' Do nothing, department already stored
            Else
                ' No stored department for this department name, so add it to collection
                DeptRoleLink.Add(Dept, Dept.Name, Nothing, Nothing)
            End If

            ' TypeOf on Nothing gives False, so a department whose LinkedRoles is not set is
            ' skipped without error.
            If TypeOf (Dept.LinkedRoles) Is List(Of String) Then
                ' Populate the RoleDeptLink Collection with each linked role name
                For Each LinkedRole In Dept.LinkedRoles
                    Dim RoleDeptKey As String = LinkedRole
                    ' A role linked to several departments is stored once, which makes
                    ' RoleDeptLink act as a set of every linked role name across all departments.
                    If Not RoleDeptLink.Contains(RoleDeptKey) Then
                        RoleDeptLink.Add(RoleDeptKey, RoleDeptKey, Nothing, Nothing)
                    End If
                Next
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Swaps in a fresh empty list rather than clearing the old one.
    ''' </summary>
    Public Sub ClearIndicators()
        mIndicators = New List(Of RosterIndicator)
    End Sub
    ''' <summary>
    ''' Each call adds one indicator, so calling it twice with the same spans adds two entries. The
    ''' periods are copied into the indicator's own list, and passing Nothing for Spans makes
    ''' AddRange throw.
    ''' </summary>
    Public Sub AddIndicator(ByVal Spans As List(Of clPeriod), ByVal Colour As Color)
        Dim Ind = New RosterIndicator
        Ind.Periods.AddRange(Spans)
        Ind.HighlightColor = Colour
        mIndicators.Add(Ind)
    End Sub

    ''' <summary>
    ''' The getter only returns the stored flag. The setter also hides menu entries named
    ''' AvailSubMenu when forcing is on and shows them when it is off.
    ''' </summary>
    Public Property ForceRoleSelect() As Boolean
        Get
            Return mbForceRoleSelect
        End Get
        Set(ByVal value As Boolean)
            mbForceRoleSelect = value

            Dim i As Integer
            For i = 0 To mnuRightClick.Items.Count - 1
                ' Only ToolStripMenuItem entries are checked by name. Separators and text boxes in
                ' the menu are passed over.
                If TypeOf mnuRightClick.Items.Item(i) Is ToolStripMenuItem Then
                    If mnuRightClick.Items.Item(i).Name = "AvailSubMenu" Then
                        mnuRightClick.Items.Item(i).Visible = Not value
                    End If
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' As the class's default property, strip(i) reads or writes the invalid text of split i. For
    ''' example, with three splits strip(5) reads "" and a write to it changes nothing.
    ''' </summary>
    Default Public Property Invalid(ByVal Index As Integer) As String
        Get
            If Index < Splits.Count Then
                Return Splits.Item(Index).Invalid
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            If Not Index >= Splits.Count Then
                Splits.Item(Index).Invalid = Value
            End If
            ' The redraw happens even when the index was out of range and nothing was stored.
            Refresh() ' Redraw now
        End Set
    End Property

    ''' <summary>
    ''' This setter and the three below only store a value. Unlike the Invalid setter, none of them
    ''' triggers a redraw.
    ''' </summary>
    Public Sub SetEndOfShift(ByVal EndType As enmSplitEnds)
        SplitEndType = EndType
    End Sub

    Public Sub SetDepartmentForNewSplits(ByVal Department As String)
        msDeptForNewSplits = Department
    End Sub

    Public Sub SetDefaultRole(ByVal DefRole As String)
        msDefaultRole = DefRole
    End Sub

    Public Sub SetDefaultDepartment(ByVal Department As String)
        msDefaultDepartment = Department
    End Sub

End Class

End Namespace

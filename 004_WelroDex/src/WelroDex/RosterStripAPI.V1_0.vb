' A Windows Forms user control whose two constructors set up one row strip. They store the row
' flags and the caller's callbacks, then show or hide context-menu items according to
' ShowInsertRow, ShowCopyAcross, ShowUntilCloseAndRequired and two GarviDex settings. They also
' move FIRST_ROLE_MENU_INDEX past the optional items that become visible. Both constructors then
' pass the date, span, block and split limits and colours to Initialise. The overload that takes
' roles and departments also passes those lists and afterwards calls SetupLinkDeptRole.
Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' This is an instance field rather than a constant: each new control starts at 7, and its
    ''' constructor adds the number of optional menu items it makes visible, so one instance's
    ''' adjustment never carries into another.
    ''' </summary>
    Dim FIRST_ROLE_MENU_INDEX As Integer = 7

    Public mPersistRoleOnDeptSelect As Boolean = False

    Dim mInit As New RosterContext
    Dim mAction As New RosterAction

    ''' <summary>
    ''' The role, department and invalid-entry lists start empty on every instance.
    ''' </summary>
    Dim msRoleList As New List(Of RoleInfo)
    Dim msDeptList As New List(Of String)
    Dim msInvalid As New List(Of String)

    Private msAllowedRoles As New List(Of String)
    Private msAllowedDepts As New List(Of String)


    Dim mIndicators As New List(Of Indicator)


    ''' <summary>
    ''' This flag starts False, and neither constructor sets it.
    ''' </summary>
    Dim mbForceRoleSelect As Boolean = False

    Dim mFixedPrevDay As New SolriNia.Core.Shift
    Dim mFixedNextDay As New SolriNia.Core.Shift

    Dim mDayPHParts As New List(Of clPeriod)

#Region "enhancement request, these variables were moved into class definition"
    Dim ReadOnlySplit As Boolean = False
    Dim ReadOnlySplitText As String = ""
#End Region
    Public mbIsLastRow As Boolean = False


    Public NoTopBorder As Boolean = False
    Public NoBottomBorder As Boolean = False

    Public NoText As Boolean = False

    ''' <summary>
    ''' These are two separate Collection objects, both empty at construction; only the overload
    ''' that receives roles and departments calls SetupLinkDeptRole.
    ''' </summary>
    Dim DeptRoleLink As New Collection
    Dim RoleDeptLink As New Collection

    Dim LockedSplits As New SolriNia.Core.Shift

    Dim msDefaultRole As String = ""

    ''' <summary>
    ''' NoInlining stops the JIT from inlining this constructor, as in designer-generated code.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.MethodImplAttribute(Global.System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Sub New( _
                        ByVal IsAltRow As Boolean, _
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
                       Optional ByVal RosterByEmployeeView As Boolean = False _
                                                     )

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' During a capture, the font is replaced by a 10.5 point font of the same family before
        ' Initialise runs.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Me.Font = New Drawing.Font(Me.Font.FontFamily, 10.5!)
        End If

        ' Add any initialization after the InitializeComponent() call.
        mbIsAltRow = IsAltRow
        mInit.TeamIndex = DefaultSplitMins
        ' Me is required because the parameters ReadOnlySplit and ReadOnlySplitText shadow the
        ' fields of the same name; without it each parameter would be assigned to itself, and the
        ' fields would keep False and the empty string.
        Me.ReadOnlySplit = ReadOnlySplit
        Me.ReadOnlySplitText = ReadOnlySplitText
        Me.mbRosterByEmployeeView = RosterByEmployeeView
        ' Both callbacks are stored exactly as given; nothing here checks them for Nothing.
        mcbReadLastInsertIntoMinutes = cbReadLastInsertIntoMinutes
        mcbSaveLastInsertIntoMinutes = cbSaveLastInsertIntoMinutes

        tsmiInsertRow.Visible = ShowInsertRow
        tsmiCopyAcross.Visible = ShowCopyAcross

        mInit.IsLocked = ShowAction

        mInit.TeamIndex = DefaultSplitMins

        'if data admin application true then these settings should be hidden
        mInit.IsDirty = ShowUntilCloseAndRequired
        ' These four items are shown or hidden together, and the index grows by exactly four when
        ' they are shown.
        tssUntil.Visible = ShowUntilCloseAndRequired
        tsmiUntilTime.Visible = ShowUntilCloseAndRequired
        tsmiUntilClose.Visible = ShowUntilCloseAndRequired
        tsmiUntilRequired.Visible = ShowUntilCloseAndRequired
        ' Example: with ShowUntilCloseAndRequired True and both GarviDex settings True, the index
        ' becomes 7+4+3+4 = 18. With the flag True and both settings False it becomes 11. With the
        ' flag False it stays 7, whatever the settings are.
        If ShowUntilCloseAndRequired Then FIRST_ROLE_MENU_INDEX += 4

        ' Each extended group needs ShowUntilCloseAndRequired as well as its own GarviDex setting,
        ' so hiding the until items also hides this group. AndAlso skips reading the setting when
        ' the flag is False.
        tsmiFromOpen.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.AllowFromOpenExtendedTypes
        tsmiOpenUntilClose.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.AllowFromOpenExtendedTypes
        tsmiOpenUntilRequired.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.AllowFromOpenExtendedTypes
        ' Three items become visible in this group, so the index grows by three.
        If ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.AllowFromOpenExtendedTypes Then FIRST_ROLE_MENU_INDEX += 3

        ' This group follows the same pattern but uses the Custom medical setting, and its four
        ' items add four to the index.
        tstbCustom.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromFirstPatient.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromPatientUntilClose.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromPatientUntilRequired.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes
        If ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes Then FIRST_ROLE_MENU_INDEX += 4

        ' Initialise runs only after the flags, callbacks, menu visibility and index above are
        ' settled; this overload gives it no role or department lists.
        Initialise(DateTime, Span, BlockMinutes, MinimumSplitMins, MinimumMinutesBetweenSplits, NormalTextColour, NormalFillColour, InvalidTextColour, InvalidFillColour)
        ' The action text is stored after Initialise returns.
        msActionText = ActionText
    End Sub

    <Global.System.Runtime.CompilerServices.MethodImplAttribute(Global.System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Sub New( _
                        ByVal IsAltRow As Boolean, _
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
                       Optional ByVal RosterByEmployeeView As Boolean = False _
                                           )

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Same capture font rule as the other overload, applied before any other setup.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Me.Font = New Drawing.Font(Me.Font.FontFamily, 10.5!)
        End If

        ' Add any initialization after the InitializeComponent() call.
        mbIsAltRow = IsAltRow
        ' Me is required here for the same shadowing reason as in the other overload.
        Me.ReadOnlySplit = ReadOnlySplit
        Me.ReadOnlySplitText = ReadOnlySplitText
        Me.mbRosterByEmployeeView = RosterByEmployeeView
        mcbReadLastInsertIntoMinutes = cbReadLastInsertIntoMinutes
        mcbSaveLastInsertIntoMinutes = cbSaveLastInsertIntoMinutes

        tsmiInsertRow.Visible = ShowInsertRow
        tsmiCopyAcross.Visible = ShowCopyAcross

        mInit.IsLocked = ShowAction

        ' In this overload DefaultSplitMins is stored only once.
        mInit.TeamIndex = DefaultSplitMins

        'if data admin application true then these settings should be hidden
        mInit.IsDirty = ShowUntilCloseAndRequired
        tssUntil.Visible = ShowUntilCloseAndRequired
        tsmiUntilTime.Visible = ShowUntilCloseAndRequired
        tsmiUntilClose.Visible = ShowUntilCloseAndRequired
        tsmiUntilRequired.Visible = ShowUntilCloseAndRequired
        ' The index arithmetic matches the other overload, so both give the same value for the
        ' same flags and settings.
        If ShowUntilCloseAndRequired Then FIRST_ROLE_MENU_INDEX += 4

        tsmiFromOpen.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.AllowFromOpenExtendedTypes
        tsmiOpenUntilClose.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.AllowFromOpenExtendedTypes
        tsmiOpenUntilRequired.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.AllowFromOpenExtendedTypes
        If ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.AllowFromOpenExtendedTypes Then FIRST_ROLE_MENU_INDEX += 3

        tstbCustom.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromFirstPatient.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromPatientUntilClose.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes
        tsmiFromPatientUntilRequired.Visible = ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes
        ' After this line the index is final for this instance: one of 7, 11, 14, 15 or 18.
        If ShowUntilCloseAndRequired AndAlso _comodFiles.GarviDex.Custom.AllowMedicalOpenExtendedTypes Then FIRST_ROLE_MENU_INDEX += 4

        ' This call passes the role list with its text and fill colours as List(Of ...) values,
        ' and the departments with theirs as arrays, followed by a final False argument.
        Initialise(DateTime, Span, BlockMinutes, MinimumSplitMins, MinimumMinutesBetweenSplits, NormalTextColour, NormalFillColour, InvalidTextColour, InvalidFillColour, _
                   Roles, RoleTextColours, RoleFillColours, Depts, DeptTextColours, DeptFillColours, False)
        msActionText = ActionText

        ' Runs only in this overload, and only after Initialise has received the roles and
        ' departments.
        Me.SetupLinkDeptRole()
    End Sub

End Class
End Namespace

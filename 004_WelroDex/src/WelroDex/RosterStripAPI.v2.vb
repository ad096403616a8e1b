Option Explicit On

Imports ObsaTo
Imports ObsaTo.Core.Roster
Imports ObsaTo.Core.Timesheet
Imports ObsaTo.Core.Rules
Imports ObsaTo.Core.Shared
Imports ObsaTo.DB_Access



Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The tooltip and the right-click menu are created inside components, so disposing
        ' components here also disposes them. When disposing is False (finalizer path), other
        ' managed objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ShowAlways lets the balloon tip appear even when the form is not active. The zero delays
    ''' make it show and reshow with no wait.
    ''' </summary>
    Friend WithEvents tipMain As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'tipMain
        '
        Me.tipMain.AutomaticDelay = 0
        Me.tipMain.AutoPopDelay = 10000
        Me.tipMain.InitialDelay = 0
        Me.tipMain.IsBalloon = True
        Me.tipMain.ReshowDelay = 0
        Me.tipMain.ShowAlways = True
        '
        'mnuRightClick
        '
        Me.mnuRightClick.Name = "mnuRightClick"
        Me.mnuRightClick.Size = New System.Drawing.Size(153, 26)
        '
        'RosterStripAPIv2_0
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DoubleBuffered = True
        Me.Name = "RosterStripAPIv2_0"
        Me.Size = New System.Drawing.Size(518, 24)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuRightClick As System.Windows.Forms.ContextMenuStrip

    Private FIRST_ROLE_MENU_INDEX As Integer
    Public PersistRoleOnDeptSelect As Boolean
    Private mInit As RosterSettings2
    Private mBlocks As clBlocks    'Collection of individual blocks
    Private mAction As ActionState
    Private msRoleList As List(Of RoleInfo)   'List of active roles
    Private msDeptList As List(Of String)   'List of active department
    Private msInvalid As List(Of String)   'List of roles no longer active and any role names in schedules but dosen't exist in the current list
    Private mbDeptVisible() As Boolean  'Department visible ?
    Private mbRoleVisible() As Boolean  'Role Visible ?
    Private mcolRoleText() As System.Drawing.Color   'Appropriate Text colour
    Private mcolRoleFill() As System.Drawing.Color   'Background fill colour for an appropriate Role
    Private mcolDeptText() As System.Drawing.Color   'Appropriate Text colour
    Private mcolDeptFill() As System.Drawing.Color   'Background fill colour for an appropriate Dept
    Private mcolNormText As Color   'Normal roster period Text colour
    Private mcolNormFill As Color   'Normal roster period background fill colour
    Private mcolInvalidText As Color   'Invalid roster period Text colour
    Private mcolInvalidFill As Color   'Invalid roster period background fill colour
    Private mClockMarks() As ClockMark  'Clocking marks within current time-frame
    ''' <summary>The clocking marks shown on the strip, as set by SetClockTimes; Nothing when none.</summary>
    Public ReadOnly Property Clocks As ClockMark()
        Get
            Return mClockMarks
        End Get
    End Property
    Private msActionText As String  'Last Action Taken
    Private msDeptForNewSplits As String  'Department assigned default for new splits
    Private msSoleDepartment As String  'The department assigned to this strip regardless of what the overall system has been set at.
    Private msDefaultDepartment As String
    Private msAllowedDepts As List(Of String)   'List of Dept that we are allowed to show on this roster strip. If this is nothing, all Dept are acceptable
    Private mIndicators As List(Of Indicator) 'List of Indicators
    Private mcbReadLastInsertIntoMinutes As Func(Of Integer)
    Private mcbSaveLastInsertIntoMinutes As Action(Of Integer)

    ' Repeats mbForceRoleSelect of RosterStripAPIv2_0.5.vb (line 9), the copy that is built.
#If False Then
    Private mbForceRoleSelect As Boolean
#End If
    Private mFixedPrevDay As Object                           'Always the PrevDay rect
    Private mFixedNextDay As Object                           'Always the NextDay rect
    Private mDayPHParts As List(Of PHPart)
    Private VisibleRolesAndDepartments As List(Of String)
    Private ReadOnlySplit As Boolean
    Private ReadOnlySplitText As String

    Private ShowShiftsInFilteredDepartmentOnly As Boolean

    Private mbIsAltRow As Boolean
    Private mClockTimeDisplay As enmClockTimeDisplay
    Public mbIsLastRow As Boolean
    Public ShowMobileClockInfo As Boolean
    Public NoTopBorder As Boolean
    Public NoBottomBorder As Boolean
    Public NoText As Boolean
    Public ClockTimesDeptFilter As String

    Public Function ClockMarkInfo() As ClockMark()
        ' This returns the field's own array, not a copy. Changes a caller makes to its elements
        ' change the clock marks drawn on this strip.
        Return mClockMarks
    End Function

    Public Property ClockTimeDisplay As enmClockTimeDisplay
        Get
            Return mClockTimeDisplay
        End Get
        Set(ByVal value As enmClockTimeDisplay)
            mClockTimeDisplay = value
            ' Refresh redraws the strip at once, so the new clock time display shows without
            ' waiting for another paint.
            Me.Refresh()
        End Set
    End Property
    Public Property DayPHParts As List(Of PHPart)
        Get
            Return mDayPHParts
        End Get
        Set(ByVal value As List(Of PHPart))
            ' The caller's list is kept by reference, not copied, and no redraw happens here.
            ' Later changes to that list show up at the next paint.
            mDayPHParts = value
        End Set
    End Property


    Private DeptRoleLink As Collection
    Private RoleDeptLink As Collection
    Private LockedSplits As ObsaTo.Core.Roster.Shift
    Private mAllRoles As List(Of RoleInfo)
    Private mAllowedOptAllowRoles As List(Of String)
    Private msDefaultRole As String

    Public Event SelectionChanged As SelectionChangedEventHandler
    Public Event ActionClicked As ActionClickedEventHandler
    Public Event ManualEntry As ManualEntryEventHandler
    Public Event InsertRow As InsertRowEventHandler
    Public Event CopyAcrossRosterClicked As CopyAcrossRosterClickedEventHandler
    Public Event BackupRosterStrip As BackupRosterStripEventHandler
    Public Event Refer_MouseMove As Refer_MouseMoveEventHandler
    Public Event Refer_MouseUp As Refer_MouseUpEventHandler
    Public Event Refer_MouseDown As Refer_MouseDownEventHandler
    Public Event GetNewShiftRef As GetNewShiftRefEventHandler

    Public ForceSmallFont As Boolean
    Public mShiftType As Type
    Public ShiftRef As Object
    Public mbRosterByEmployeeView As Boolean
    Private tsmiCut As ToolStripMenuItem
    Private tsmiCopy As ToolStripMenuItem
    Private tsmiCopyAcross As ToolStripMenuItem
    Private tsmiPaste As ToolStripMenuItem
    Private tsmiInsertIntoShift As ToolStripMenuItem
    Private tsmiInsertRow As ToolStripMenuItem
    Private tsmiClear As ToolStripMenuItem
    Private tssUntil As ToolStripSeparator
    Private tsmiUntilTime As ToolStripMenuItem
    Private tsmiUntilClose As ToolStripMenuItem
    Private tsmiUntilRequired As ToolStripMenuItem
    Private tsmiFromOpen As ToolStripMenuItem
    Private tsmiOpenUntilClose As ToolStripMenuItem
    Private tsmiOpenUntilRequired As ToolStripMenuItem
    Private tsmiFromFirstPatient As ToolStripMenuItem
    Private tsmiFromPatientUntilClose As ToolStripMenuItem
    Private tsmiFromPatientUntilRequired As ToolStripMenuItem
    Private tstbCustom As ToolStripSeparator
    Private tstbSearchSeperator As ToolStripSeparator
    Private tstbSearch As ToolStripTextBox
    Private mDepts() As String
    Private MenuDepts As ToolStripMenuItem
    Private ShowOptAllowance As Boolean


    ''' <summary>
    ''' This is a linear scan over msRoleList, which must be assigned before the call, or the Count
    ''' access throws.
    ''' </summary>
    Private Function RoleListContains(ByVal RoleName As String) As Boolean

        Dim i As Integer
        For i = 0 To msRoleList.Count - 1
            If msRoleList(i).Name = RoleName Then Return True
        Next
        Return False

    End Function

    ''' <summary>
    ''' The parameters have the same names as the fields, so Me. is needed. Without it, each
    ''' parameter would just be assigned to itself and the fields would stay unchanged.
    ''' </summary>
    Public Sub SetReadOnlySplit(ByVal ReadOnlySplit As Boolean, Optional ByVal ReadOnlySplitText As String = "")

        Me.ReadOnlySplit = ReadOnlySplit
        Me.ReadOnlySplitText = ReadOnlySplitText

    End Sub


    Private Function GetRoleListNames() As List(Of String)

        ' A new list is built on every call, in msRoleList order, with duplicates kept. Changing
        ' it does not affect msRoleList.
        Dim Out As New List(Of String)
        Dim i As Integer
        For i = 0 To msRoleList.Count - 1
            Out.Add(msRoleList(i).Name)
        Next
        Return Out

    End Function


    Public Function GetSpan(ByVal SplitIndex As Integer, ByVal InitDateTime As Date) As clPeriod

        ' ShiftRef is declared As Object, so Shift, End and StartLength are resolved at run time.
        ' A wrong member name or type only fails when this line runs. Unlike GetSpans, this does
        ' not check for a Nothing split.
        Return New clPeriod(InitDateTime, ShiftRef.Shift(SplitIndex).[End], ShiftRef.Shift(SplitIndex).StartLength)

    End Function


    Public Function GetSpans(ByVal InitDateTime As Date) As List(Of clPeriod)

        Dim i As Integer
        Dim Out As New List(Of clPeriod)
        ' Each split in ShiftRef.Shift gives one period. If the shift has no splits, the loop does
        ' not run and the list comes back empty.
        For i = 0 To ShiftRef.Shift.Count - 1
            ' Nothing entries are skipped, so a list index here can differ from the split index
            ' that GetSpan takes.
            If Not ShiftRef.Shift(i) Is Nothing Then
                Out.Add(New clPeriod(InitDateTime, ShiftRef.Shift(i).[End], ShiftRef.Shift(i).StartLength))
            End If
        Next

        Return Out

    End Function

    Friend Shared Function GetTypeHandleFromToken(ByVal token As Integer) As RuntimeTypeHandle
        Return Global.Generated.ModuleTokenResolver.GetTypeHandleByToken(token)
    End Function

    Friend Shared Function LookupResourceObject(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function ResolveTypeFromHandle(ByVal handle As RuntimeTypeHandle) As System.Type
        Return Global.Availability.Dialogs.AvailabilityForm.ResolveTypeFromHandle(handle)
    End Function

    Friend Shared Function GetBrandForeColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_FG
    End Function

    Friend Shared Function IsRebrandDarkModeEnabled() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function
End Class
End Namespace

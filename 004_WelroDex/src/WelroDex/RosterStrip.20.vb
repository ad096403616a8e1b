' Declares the data types nested inside the RosterStrip control: role and split records (two of
' them serializable), clock-in and clock-out marks, grid and mouse-action state, and the delegate
' signatures for the control's events. SplitInfoComparer orders SplitInfo records by the start of
' their Span, so splits can be handled left to right with records that have no span kept at the
' end. ActionState pairs a ButtonState with Previous and Next ActionMode values to track a mouse
' action in progress. Several enums give two or three names to the same value, so a comparison
' against any one of those names matches all of them.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.ToolStripItem
Imports System.Math
Imports System.Xml.Serialization
Imports WelroDex.RosterStrip

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

#Region "MEMBERS: Class-Specific Enums, Structures and Classes"

    ''' <summary>
    ''' Groups periods that share one HighlightColor; the list is created with the object, so
    ''' Periods is never Nothing on a new instance.
    ''' </summary>
    Private Class RosterIndicator
        Public Periods As List(Of clPeriod) = New List(Of clPeriod)
        Public HighlightColor As Color
    End Class

    ''' <summary>
    ''' Serializable, like SplitInfo, so instances and their public fields can go through .NET
    ''' serialization.
    ''' </summary>
    <Serializable()> _
    Public Class RoleInfo
        Public Name As String
        Public PHFlag As modEnums.enmPubHolRules
        Public Sub New(ByVal Name As String, ByVal PHFlag As modEnums.enmPubHolRules)
            Me.Name = Name
            Me.PHFlag = PHFlag
        End Sub
    End Class

    ''' <summary>
    ''' A clock event placed at Offset. It records whether it was modified, how it was captured
    ''' (mobile, manual mobile location, GPS coordinates, time difference in minutes) and whether it
    ''' is a clock-in or a clock-out.
    ''' </summary>
    Public Class ClockMark
        Public Offset As Integer
        Public Modified As Boolean
        Public IsMobile As Boolean
        Public IsMobileManual As Boolean
        Public GPSx As Single
        Public GPSy As Single
        Public MobileTimeDiffMins As Integer
        Public Time As clTime
        Public MobileManualLocation As String
        Public Department As String
        Public Role As String
        Public IsClockIn As Boolean

        Public Sub New(ByVal Offset As Integer, ByVal Modified As Boolean, ByVal IsMobile As Boolean, ByVal IsMobileManual As Boolean, ByVal GPSx As Single, ByVal GPSy As Single, ByVal MobileTimeDiffMins As Integer, ByVal Time As clTime, ByVal MobileManualLocation As String, ByVal Department As String, ByVal Role As String, ByVal IsClockIn As Boolean)
            Me.Offset = Offset
            Me.Modified = Modified
            Me.IsMobile = IsMobile
            Me.IsMobileManual = IsMobileManual
            Me.GPSx = GPSx
            Me.GPSy = GPSy
            Me.MobileTimeDiffMins = MobileTimeDiffMins
            Me.Time = Time
            Me.MobileManualLocation = MobileManualLocation
            Me.Department = Department
            Me.Role = Role
            Me.IsClockIn = IsClockIn
        End Sub
    End Class

    ''' <summary>
    ''' Carries the same capture details as ClockMark but has no Offset.
    ''' </summary>
    Public Class clSetTimes
        Public Time As clTime
        Public Modified As Boolean
        Public IsMobile As Boolean
        Public IsMobileManual As Boolean
        Public GPSx As Single
        Public GPSy As Single
        Public MobileTimeDiffMins As Integer
        ''' <summary>
        ''' These empty-string defaults are set before the constructor body runs, and the
        ''' constructor then assigns the passed values, so a Nothing argument still leaves Nothing
        ''' here.
        ''' </summary>
        Public MobileManualLocation As String = ""
        Public Department As String = ""
        Public Role As String = ""
        Public IsClockIn As Boolean

        Public Sub New(ByVal Time As clTime, ByVal Modified As Boolean, ByVal IsMobile As Boolean, ByVal IsMobileManual As Boolean, ByVal GPSx As Single, ByVal GPSy As Single, ByVal MobileTimeDiffMins As Integer, ByVal MobileManualLocation As String, ByVal Department As String, ByVal Role As String, ByVal IsClockIn As Boolean)
            ' Stores a new clTime built from the argument, not the argument instance itself.
            Me.Time = New clTime(Time)
            Me.Modified = Modified
            Me.IsMobile = IsMobile
            Me.IsMobileManual = IsMobileManual
            Me.GPSx = GPSx
            Me.GPSy = GPSy
            Me.MobileTimeDiffMins = MobileTimeDiffMins
            Me.MobileManualLocation = MobileManualLocation
            Me.Department = Department
            Me.Role = Role
            Me.IsClockIn = IsClockIn
        End Sub
    End Class

    <Serializable()> _
    Public Class SplitInfo
        Public Span As clPeriod
        Public RoleIndex As Integer
        Public DeptIndex As Integer
        Public EndShiftType As modEnums.enmSplitEnds
        Public Invalid As String
        ''' <summary>
        ''' New splits start unlocked.
        ''' </summary>
        Public SplitLocked As Boolean = False
    End Class

    Private Class SplitInfoComparer
        Implements IComparer(Of SplitInfo)
        Public Function Compare(ByVal a As SplitInfo, ByVal b As SplitInfo) As Integer Implements System.Collections.Generic.IComparer(Of SplitInfo).Compare
            ' A missing Span ranks after any present one, and two missing spans tie, so records
            ' without a span sort last.
            If (a.Span Is Nothing) Then
                If (b.Span Is Nothing) Then
                    Return 0
                Else
                    Return 1
                End If
            Else
                If (b.Span Is Nothing) Then
                    Return -1
                Else
                    ' Sorts ascending by start; with starts of 540 and 600 minutes the result is
                    ' -60, so a comes first. Equal starts return 0, so the comparer sets no order
                    ' between them.
                    Return a.Span.StartTime.MinutesSinceMidnight - b.Span.StartTime.MinutesSinceMidnight
                End If
            End If
        End Function
    End Class

    ''' <summary>
    ''' HIDE is 0, FLIPPED is 1 and NORMAL is 2, and STANDARD shares 2 with NORMAL.
    ''' </summary>
    Public Enum enmClockTimeDisplay
        HIDE
        FLIPPED
        NORMAL
        ' The upright display, as the clock-mark drawing names it.
        STANDARD = NORMAL
    End Enum

    ''' <summary>
    ''' Describes one grid region: its period, its minute range, its first and last index, and
    ''' whether it is active, split and locked.
    ''' </summary>
    Private Class GridSettings
        Public IsActive As Boolean
        Public Period As clPeriod
        Public StartMinute As Integer
        Public EndMinute As Integer
        Public FirstIndex As Integer
        Public LastIndex As Integer
        Public IsSplit As Boolean
        Public IsLocked As Boolean
    End Class

    Partial Private Class ActionState
        Public State As ButtonState
        Public Index As Integer
        Public StartTime As clTime
        Public Previous As ActionMode
        Public BreakMinutes As Integer
        ''' <summary>
        ''' Starts at -1, which no list index can equal, so nothing counts as selected until a value
        ''' is assigned.
        ''' </summary>
        Public SelectedIndex As Integer = -1
        ''' <summary>
        ''' Bracketed because Next is a Visual Basic keyword.
        ''' </summary>
        Public [Next] As ActionMode

        ''' <summary>
        ''' What the mouse button is doing. None and NULL are no action; BUTTON_DOWN on a new split
        ''' is sizing it.
        ''' </summary>
        Public Enum ButtonState
            ''' <summary>
            ''' None and NULL share 0, and SizeSplit and BUTTON_DOWN share 1, so a stored value
            ''' cannot show which name of each pair was used.
            ''' </summary>
            None = 0
            NULL = 0
            SizeSplit = 1
            BUTTON_DOWN = 1
            MoveSplit = 2
            ResizeSplit = 3
            DivideSplit = 4
            MicroResizeSplit = 5
        End Enum
    End Class

    ''' <summary>
    ''' Which edge moves: the start (moveAtLeft, Create) or the end (moveAtRight, Resize, and a new
    ''' split being sized).
    ''' </summary>
    Private Enum ActionMode
        ''' <summary>
        ''' Only two values exist: every left-edge name is 0 and every right-edge name is 1.
        ''' </summary>
        moveAtLeft = 0
        Create = 0
        moveAtRight = 1
        Resize = 1
        SPLIT_SIZING = 1
    End Enum

#End Region

#Region "MEMBERS: Nested Procedure Variables, Class-Specific Structures and Enums, Winform Events"

    ''' <summary>
    ''' Signatures for the control's events; most pass only the sender.
    ''' </summary>
    Public Delegate Sub ActionClickedEventHandler(ByVal Sender As Object)
    Public Delegate Sub BackupRosterStripEventHandler(ByVal Sender As Object, ByVal e As Object)
    Public Delegate Sub CopyAcrossRosterClickedEventHandler(ByVal Sender As Object)
    Public Delegate Sub InsertRowEventHandler(ByVal Sender As Object)
    Public Delegate Sub ManualEntryEventHandler(ByVal Sender As Object)
    ''' <summary>
    ''' The three Refer_ mouse delegates use the standard mouse event shape and pass the
    ''' MouseEventArgs through.
    ''' </summary>
    Public Delegate Sub Refer_MouseDownEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub Refer_MouseMoveEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub Refer_MouseUpEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub SelectionChangedEventHandler(ByVal Sender As Object)

#End Region


End Class

End Namespace

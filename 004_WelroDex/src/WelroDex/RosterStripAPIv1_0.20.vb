' Declares one part of a Windows Forms roster-strip control: many one-line shared helpers, nested
' data classes, enums and event delegate types. Each helper takes loosely typed Object arguments,
' casts them with DirectCast to a concrete type, and makes one call, property read or operator
' use. A wrong runtime type throws InvalidCastException, and Nothing passed where a member is then
' used throws NullReferenceException. The nested classes hold clock punches, roles, sortable
' roster pieces, strip settings and the state of one mouse drag. The enums give several names to
' one value, so code compares by value, not by name.
Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The result comes from the allowances collection's own IndexOf, searched with the text in b.
    ''' </summary>
    Friend Shared Function IndexOfAllowance(ByVal a As Object, ByVal b As Object) As Integer
        Return DirectCast(a, clSiteSettings.clAllowances).IndexOf(DirectCast(b, String))
    End Function

    ''' <summary>
    ''' CDbl parses with the current culture, so the meaning of text like "1,5" depends on the
    ''' machine's settings; text that is not a number throws InvalidCastException.
    ''' </summary>
    Friend Shared Function ParseDouble(ByVal a As Object) As Double
        Return CDbl(DirectCast(a, String))
    End Function

    ''' <summary>
    ''' Math.Round rounds midpoints to the even digit by default: RoundTo(2.5, 0) gives 2 and
    ''' RoundTo(3.5, 0) gives 4. A b outside 0 to 15 throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Function RoundTo(ByVal a As Double, ByVal b As Integer) As Double
        Return Math.Round(a, b)
    End Function

    Friend Shared Function GetSplitBreakDifferential(ByVal a As Object) As Integer
        Return DirectCast(a, clGarviDexSettings).SplitBreakDifferential
    End Function

    ''' <summary>
    ''' Invalidate only marks the whole control for repainting; the paint happens later, when the
    ''' message loop handles it.
    ''' </summary>
    Friend Shared Sub InvalidateControl(ByVal a As Object)
        DirectCast(a, System.Windows.Forms.Control).Invalidate()
    End Sub

    ''' <summary>
    ''' Invoke runs every attached handler in turn before returning; a Nothing delegate throws, so a
    ''' handler must exist before this is called.
    ''' </summary>
    Friend Shared Sub RaiseBackupRosterStrip(ByVal a As Object, ByVal b As Object, ByVal c As Object)
        DirectCast(a, BackupRosterStripEventHandler).Invoke(b, c)
    End Sub

    Friend Shared Function GetOverlapMinutes(ByVal a As Object, ByVal b As Object) As Integer
        Return DirectCast(a, clPeriod).OverlapMinutes(DirectCast(b, clPeriod))
    End Function

    ''' <summary>
    ''' The comparison uses the &lt;= operator that clTime overloads.
    ''' </summary>
    Friend Shared Function LessThanOrEqual(ByVal a As Object, ByVal b As Object) As Boolean
        Return DirectCast(a, clTime) <= DirectCast(b, clTime)
    End Function

    ''' <summary>
    ''' Adjacent separators give empty entries, so "a,,b" split on a comma gives "a", "", "b".
    ''' Nothing or an empty array splits on white space.
    ''' </summary>
    Friend Shared Function SplitString(ByVal a As Object, ByVal b As Object) As Object
        Return DirectCast(a, String).Split(DirectCast(b, Char()))
    End Function

    ''' <summary>
    ''' CInt rounds fractional text to the even integer, so "2.5" gives 2 and "3.5" gives 4; a value
    ''' outside Integer range throws OverflowException.
    ''' </summary>
    Friend Shared Function ParseInt(ByVal a As Object) As Integer
        Return CInt(DirectCast(a, String))
    End Function

    Friend Shared Sub RaiseSelectionChanged(ByVal a As Object, ByVal b As Object)
        DirectCast(a, SelectionChangedEventHandler).Invoke(b)
    End Sub

    ''' <summary>
    ''' The result comes from clTime's + operator with a minute count and is returned as Object, so
    ''' callers cast it back.
    ''' </summary>
    Friend Shared Function AddMinutesToTime(ByVal a As Object, ByVal Minutes As Integer) As Object
        Return DirectCast(a, clTime) + Minutes
    End Function

    Friend Shared Function SubtractMinutesFromTime(ByVal a As Object, ByVal Minutes As Integer) As Object
        Return DirectCast(a, clTime) - Minutes
    End Function

    ''' <summary>
    ''' A class type can only be compared with = through an overloaded operator, so equality here
    ''' comes from clTime's operator, not from reference identity.
    ''' </summary>
    Friend Shared Function TimeEquals(ByVal a As Object, ByVal b As Object) As Boolean
        Return DirectCast(a, clTime) = DirectCast(b, clTime)
    End Function

    Friend Shared Function GetIntervalWidth(ByVal a As Object) As Integer
        Return DirectCast(a, clBlocks).IntervalWidth
    End Function

    ''' <summary>
    ''' The result is whatever clPeriod.Move returns, handed back as Object.
    ''' </summary>
    Friend Shared Function MovePeriod(ByVal a As Object, ByVal NumMinutes As Integer) As Object
        Return DirectCast(a, clPeriod).Move(NumMinutes)
    End Function

    Friend Shared Function PeriodNotEquals(ByVal a As Object, ByVal b As Object) As Boolean
        Return DirectCast(a, clPeriod) <> DirectCast(b, clPeriod)
    End Function

    ''' <summary>
    ''' Truncation drops the fraction toward zero: 2.7 gives 2 and -2.7 gives -2, unlike Math.Floor,
    ''' which gives -3.
    ''' </summary>
    Friend Shared Function TruncateValue(ByVal a As Double) As Double
        Return Math.Truncate(a)
    End Function

    Friend Shared Function GetBlockRight(ByVal a As Object) As Integer
        Return DirectCast(a, clBlocks).Right
    End Function

    Friend Shared Function GetPeriodMinutes(ByVal a As Object) As Integer
        Return DirectCast(a, clPeriod).Minutes
    End Function

    Friend Shared Sub RaiseActionClicked(ByVal a As Object, ByVal b As Object)
        DirectCast(a, ActionClickedEventHandler).Invoke(b)
    End Sub

    Friend Shared Sub SetBackColor(ByVal a As Object, ByVal b As Color)
        DirectCast(a, System.Windows.Forms.Control).BackColor = b
    End Sub

    Friend Shared Function GetMinutesSinceMidnight(ByVal a As Object) As Integer
        Return DirectCast(a, clTime).MinutesSinceMidnight
    End Function

    ''' <summary>
    ''' Clipboard access needs a single-threaded apartment thread, so this must run on the UI
    ''' thread.
    ''' </summary>
    Friend Shared Sub CopyToClipboard2(ByVal a As Object, ByVal b As Object)
        DirectCast(a, Microsoft.VisualBasic.MyServices.ClipboardProxy).SetText(DirectCast(b, String))
    End Sub

    Friend Shared Sub RaiseInsertRow(ByVal a As Object, ByVal b As Object)
        DirectCast(a, InsertRowEventHandler).Invoke(b)
    End Sub

    Friend Shared Sub RaiseCopyAcrossRosterClicked(ByVal a As Object, ByVal b As Object)
        DirectCast(a, CopyAcrossRosterClickedEventHandler).Invoke(b)
    End Sub

    ''' <summary>
    ''' StartsWith with a single String argument compares using the current culture, not ordinal
    ''' characters.
    ''' </summary>
    Friend Shared Function StartsWithText(ByVal a As Object, ByVal b As Object) As Boolean
        Return DirectCast(a, String).StartsWith(DirectCast(b, String))
    End Function

    ''' <summary>
    ''' IsDropDown is True for a ToolStripDropDown, such as a menu's pop-up list.
    ''' </summary>
    Friend Shared Function IsDropDownToolStrip(ByVal a As Object) As Boolean
        Return DirectCast(a, ToolStrip).IsDropDown
    End Function

    ''' <summary>
    ''' Delta counts wheel notches in steps of 120, positive away from the user: one notch forward
    ''' gives 120 and two notches back give -240.
    ''' </summary>
    Friend Shared Function GetMouseWheelDelta(ByVal a As Object) As Integer
        Return DirectCast(a, MouseEventArgs).Delta
    End Function

    ''' <summary>
    ''' SendWait blocks until the target has processed the keys; in the text, "+", "^" and "%" mean
    ''' Shift, Ctrl and Alt.
    ''' </summary>
    Friend Shared Sub SendKeysWait(ByVal a As Object)
        SendKeys.SendWait(DirectCast(a, String))
    End Sub

#Region "Clock Entry"
    ''' <summary>
    ''' Holds one clock punch. The only constructor sets every field from its arguments, so the
    ''' initial values below are always replaced.
    ''' </summary>
    Public Class ClockMark
        Public Offset As Integer
        Public Modified, IsMobile, IsMobileManual As Boolean
        Public GPSx, GPSy As Single
        Public MobileTimeDiffMins As Integer
        Public Time As clTime = New clTime
        Public MobileManualLocation As String = ""
        Public Department As String = ""
        Public Role As String = ""
        Public IsClockIn As Boolean
        Public Sub New(ByVal Offset As Integer, ByVal Modified As Boolean, ByVal IsMobile As Boolean, IsMobileManual As Boolean, ByVal GPSx As Single, ByVal GPSy As Single, ByVal MobileTimeDiffMins As Integer, ByVal Time As clTime, ByVal MobileManualLocation As String, ByVal Department As String, ByVal Role As String, ByVal IsClockIn As Boolean)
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
    ''' Has the same fields as ClockMark except Offset, and no constructor, so its strings start as
    ''' Nothing rather than "".
    ''' </summary>
    Public Class clSetTimes
        Public Time As clTime
        Public Modified, IsMobile, IsMobileManual As Boolean
        Public GPSx, GPSy As Single
        Public MobileTimeDiffMins As Integer
        Public MobileManualLocation As String
        Public Department As String
        Public Role As String
        Public IsClockIn As Boolean
    End Class

#End Region

    ''' <summary>
    ''' The Serializable attribute lets instances go through the runtime's serialization; both
    ''' fields are serialized with them.
    ''' </summary>
    <Serializable()> Public Class RoleInfo
        Public Name As String
        Public PHFlag As modEnums.enmPubHolRules
        Public Sub New(ByVal Name As String, ByVal PHFlag As modEnums.enmPubHolRules)
            Me.Name = Name
            Me.PHFlag = PHFlag
        End Sub
    End Class

    Private Class RosterEntry
        Public Split As SolriNia.Core.Split
        Public Label As String
        Public Sub New(ByVal InValue As SolriNia.Core.Split, ByVal InLabel As String)
            Me.Split = InValue
            Me.Label = InLabel
        End Sub
        ''' <summary>The piece's invalid-reason text ("" when valid), carried through the sort.</summary>
        Public ReadOnly Property Validity As String
            Get
                Return Label
            End Get
        End Property
        ''' <summary>Orders entries by their piece's start time, the same order as CompareSplits.</summary>
        Public Shared Function Compare(ByVal x As RosterEntry, ByVal y As RosterEntry) As Integer
            Return CompareSplits(x.Split, y.Split)
        End Function
        ''' <summary>
        ''' Date.Compare returns a negative number when x starts first: 08:00 against 09:30 gives a
        ''' negative result, so x sorts first. Equal starts give 0, leaving the order of those
        ''' entries to the sort.
        ''' </summary>
        Public Shared Function CompareSplits(ByVal x As SolriNia.Core.Split, ByVal y As SolriNia.Core.Split) As Integer
            Return Date.Compare(x.StartTime, y.StartTime)
        End Function
    End Class

    ' The strip's code names these fields otherwise. Init and the constructors write only RosterDate,
    ' Span, BlockMinutes, MinimumSplitMins, MinimumMinutesBetweenSplits, DefaultLen, IsInitialised,
    ' ShowUntilCloseAndRequired and ShowAction, matching the fields below by type and order; any other
    ' name is only read, in the place of one of them: ShiftDate = RosterDate (DAY_ZERO, BaseDate, TimeBase,
    ' Init, ... : the InitDateTime GetSpan takes), Period = Span (DisplayStart), StartX = BlockMinutes
    ' (StepMinutes, IntervalMinutes, IntervalTime, DisplayEnd: clBlocks' Interval), EndX =
    ' MinimumSplitMins (MinSplitMinutes, TimeFormat: frmInsertInto's MinSplitLength), RowIndex =
    ' MinimumMinutesBetweenSplits (SplitGapMinutes, MinSplitGap, StepTolerance), TeamIndex = DefaultLen,
    ' IsValid = IsInitialised (IsReady), IsDirty = ShowUntilCloseAndRequired, IsLocked = ShowAction
    ' (CanEnterShift: the action item shown in place of Clear).
    Private Class RosterContext
        ''' <summary>
        ''' Fields not written yet keep their defaults: False, 0, Nothing and DateTime.MinValue.
        ''' </summary>
        Public IsValid As Boolean
        Public ShiftDate As DateTime
        Public Period As clPeriod
        Public StartX, EndX, RowIndex, TeamIndex As Integer
        Public IsDirty, IsLocked As Boolean
    End Class

    ' One drag at a time, under several names: StartIndex = SplitIndex, StartSplit (iSelectedSplit,
    ' MovingSplit, iSpanIdx), TargetIndex = AdjacentSplit (iSpanSplitMbrIdx), Offset = StartX, Origin
    ' (iMouseDownX), Time = BoundaryTime, OriginalTime (tMouseDown), Mode (iDir, ResizeEdge),
    ' PreviousMode = AdjacentMode (iLinkDir), Kind = Status. The names in brackets are never written.
    Partial Private Class RosterAction
        Public Kind As RosterStripAPIv1_0.RosterAction.ActionKind
        Public Offset As Integer
        Public Time As clTime
        Public Mode As RosterStripAPIv1_0.DragMode
        ''' <summary>
        ''' TargetIndex starts at -1, which is not a zero-based index, so a new action does not
        ''' refer to the first item.
        ''' </summary>
        Public StartIndex As Integer, TargetIndex As Integer = -1
        Public PreviousMode As RosterStripAPIv1_0.DragMode

        ''' <summary>
        ''' What the mouse is doing. Several names stand for one state: no action, and sizing a
        ''' new split.
        ''' </summary>
        Public Enum ActionKind
            ''' <summary>
            ''' The three names share 0, as NewSplit and SizeBlock share 1, so they compare equal
            ''' and ToString may return either name. A new member needs a value not already used,
            ''' above 5.
            ''' </summary>
            None = 0
            Idle = 0
            Nothing_Happening = 0
            SizeBlock = 1
            NewSplit = 1
            Move = 2
            Resize = 3
            ResizeLinked = 4
            MicroResize = 5
        End Enum

    End Class

    ''' <summary>Which edge of a split is dragged; a new split is sized at its end.</summary>
    Private Enum DragMode
        ''' <summary>
        ''' The aliases share values, so LeftEdge equals MoveStart, and RightEdge, MoveEnd and
        ''' Sizing all equal 1.
        ''' </summary>
        MoveStart = 0
        LeftEdge = 0
        MoveEnd = 1
        RightEdge = 1
        Sizing = 1
    End Enum

    ''' <summary>Where the split joined to the dragged one lies: Following has its start moved.</summary>
    Private Enum LinkDirection
        ''' <summary>
        ''' The values are taken from DragMode, so converting between the two enums through Integer
        ''' keeps the meaning: Following is 0, like MoveStart.
        ''' </summary>
        Following = DragMode.MoveStart
        Preceding = DragMode.MoveEnd
    End Enum

    Private Class Indicator
        ''' <summary>
        ''' The list is created with each instance, so Periods is empty, not Nothing, until it is
        ''' replaced; Colour starts as Color.Empty.
        ''' </summary>
        Public Periods As List(Of clPeriod) = New List(Of clPeriod)
        Public Colour As Color
    End Class

    Public Delegate Sub ActionClickedEventHandler(ByVal Sender As Object)
    Public Delegate Sub BackupRosterStripEventHandler(ByVal Sender As Object, ByVal e As Object)
    Public Delegate Sub CopyAcrossRosterClickedEventHandler(ByVal Sender As Object)
    ''' <summary>
    ''' Handlers hand a shift back through the ByRef argument; with several handlers attached, each
    ''' sees the previous handler's value and the last write is what the raiser reads.
    ''' </summary>
    Public Delegate Sub GetNewShiftRefEventHandler(ByVal Sender As Object, ByRef ShiftRef As SolriNia.Core.Shift)
    Public Delegate Sub InsertRowEventHandler(ByVal Sender As Object)
    Public Delegate Sub ManualEntryEventHandler(ByVal Sender As Object)
    ''' <summary>
    ''' These three take the same arguments as the standard mouse event handlers, so a
    ''' MouseEventArgs from a control's own mouse events can be passed on unchanged.
    ''' </summary>
    Public Delegate Sub Refer_MouseDownEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub Refer_MouseMoveEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub Refer_MouseUpEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub SelectionChangedEventHandler(ByVal Sender As Object)

End Class
End Namespace

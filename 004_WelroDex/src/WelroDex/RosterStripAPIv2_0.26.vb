' Declares the nested data types, enums, event delegates and comparer of the RosterStripAPIv2_0
' user control. RoleInfo, ClockMark and clSetTimes are plain holders whose constructors set every
' field. ClockMark keeps the caller's clTime object, while clSetTimes copies it. ActionState and
' ClickMode record what a mouse drag is doing and which split edge it affects. SortComparers
' orders roster and timesheet splits by start time, including splits wrapped in SplitSortEntry.
Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
	Inherits System.Windows.Forms.UserControl


#Region "Class : clRoleInfo"

	''' <summary>
	''' Serializable lets instances pass through .NET serialization formatters. The only constructor
	''' takes a value for every field.
	''' </summary>
	<Serializable()> _
	Public Class RoleInfo

		Public Name As String

		Public PHFlag As modEnums.enmPubHolRules
		Public IsJob As Boolean = False

		Public IsOptAllow As Boolean = False

		Public Sub New(ByVal Name As String, ByVal PHFlag As modEnums.enmPubHolRules, ByVal IsJob As Boolean, ByVal isOptAllow As Boolean)
			Me.Name = Name
			Me.PHFlag = PHFlag
			Me.IsJob = IsJob
			Me.IsOptAllow = isOptAllow
		End Sub
	End Class

#End Region


#Region "Class : Indicator"

	Private Class Indicator

		''' <summary>
		''' Created empty with each Indicator, so spans can be added straight away without a null
		''' check.
		''' </summary>
		Public Spans As New List(Of ObsaTo.Core.Timesheet.Column.Span)
		Public Tint As Color

	End Class

#End Region


#Region "Class : ClockMark"

	''' <summary>
	''' Holds one clock event at the position given by Offset. The constructor stores the passed
	''' clTime and Opt list themselves, so changes made through the caller's references also show up
	''' here.
	''' </summary>
	Public Class ClockMark

		Public Offset As Integer
		Public Modified As Boolean

		Public IsMobile As Boolean
		Public IsMobileManual As Boolean
		Public GPSx As Single
		Public GPSy As Single
		Public MobileTimeDiffMins As Integer
		Public MobileManualLocation As String = ""

		Public Department As String = ""
		Public Role As String = ""
		''' <summary>
		''' The constructor replaces this fresh clTime with the caller's object.
		''' </summary>
		Public Time As New clTime

		Public IsClockIn As Boolean

		''' <summary>
		''' Stored as passed. A Nothing argument stays Nothing, as neither this class nor clSetTimes
		''' creates a list.
		''' </summary>
		Public Opt As List(Of ObsaTo.Core.OptAllowance.Input)

		Public Sub New(ByVal Offset As Integer, ByVal Modified As Boolean,
		ByVal IsMobile As Boolean, ByVal IsMobileManual As Boolean, ByVal GPSx As Single, ByVal GPSy As Single, ByVal MobileTimeDiffMins As Integer,
		ByVal Time As clTime, ByVal MobileManualLocation As String,
		ByVal Department As String, ByVal Role As String,
		ByVal IsClockIn As Boolean, ByVal Opt As List(Of ObsaTo.Core.OptAllowance.Input))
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

			Me.Opt = Opt
		End Sub
	End Class

#End Region


#Region "Class : clSetTimes"

	Public Class clSetTimes

		Public Time As clTime
		Public Modified As Boolean

		Public IsMobile As Boolean
		Public IsMobileManual As Boolean
		Public GPSx As Single
		Public GPSy As Single
		Public MobileTimeDiffMins As Integer
		Public MobileManualLocation As String = ""

		Public Department As String = ""
		Public Role As String = ""

		Public IsClockIn As Boolean

		Public Opt As List(Of ObsaTo.Core.OptAllowance.Input)

		Public Sub New(ByVal Time As clTime, ByVal Modified As Boolean,
		ByVal IsMobile As Boolean, ByVal IsMobileManual As Boolean, ByVal GPSx As Single, ByVal GPSy As Single, ByVal MobileTimeDiffMins As Integer,
		ByVal MobileManualLocation As String,
		ByVal Department As String, ByVal Role As String, ByVal IsClockIn As Boolean,
		ByVal Opt As List(Of ObsaTo.Core.OptAllowance.Input))

			' Builds a new clTime from the argument instead of keeping the caller's reference,
			' unlike ClockMark, which assigns Time directly.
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

			Me.Opt = Opt
		End Sub
	End Class

#End Region


#Region "Class : SplitSortEntry"

	''' <summary>
	''' Pairs a split object with a label so roster and timesheet splits can be sorted together by
	''' CompareTagged. Only those two split types yield a real start time.
	''' </summary>
	Private Class SplitSortEntry

		Public Value As Object
		Public Label As String

		Public Sub New(ByVal sortValue As Object, ByVal sortLabel As String)
			Me.Value = sortValue
			Me.Label = sortLabel
		End Sub
	End Class

#End Region


#Region "Class : RosterSettings2"

	''' <summary>
	''' Has no constructor, so every field keeps its type's default (False, 0, Nothing, and 1 Jan
	''' 0001 for Date) until it is set.
	''' </summary>
	Private Class RosterSettings2

		Public IsLocked2 As Boolean
		Public [Date] As DateTime
		Public Period As clPeriod
		Public FirstSlot As Integer
		Public LastSlot As Integer
		Public SlotCount As Integer
		Public Index As Integer
		Public IsActive As Boolean
		Public IsPublished As Boolean

	End Class

#End Region


#Region "Class : ActionState"

	Partial Private Class ActionState

		''' <summary>
		''' Origin starts at 0, which all the no-action names denote, so a new ActionState means no
		''' drag is in progress.
		''' </summary>
		Public Origin As ActionStateValue
		Public OriginIndex As Integer
		Public Time2 As clTime
		Public SourceSlot As ClickMode
		Public FirstMinute As Integer
		Public LastMinute As Integer
		Public TargetSlot As ClickMode

		''' <summary>
		''' What the mouse is doing. None, mmNone, NoState and DONT_MOVE are no action; NewSplit is
		''' sizing a new split.
		''' </summary>
		Public Enum ActionStateValue
			''' <summary>
			''' Aliases share values, so a test against any one name also matches the others.
			''' ToString on such a value may give any of the names.
			''' </summary>
			None = 0
			mmNone = 0
			NoState = 0
			DONT_MOVE = 0
			Size_Split = 1
			NewSplit = 1
			Move_Split = 2
			_2_MoveSplit = 2
			Resize_Split = 3
			_3_ResizeSplit = 3
			_4_MobileClockEvent = 4
			Micro_Resize_Split = 5
		End Enum

	End Class

	''' <summary>
	''' The dragged edge (SourceSlot: 0 the start, 1 the end; a new split is sized at its end) and
	''' the joined split's edge that follows it (TargetSlot: 0 its start, 1 its end).
	''' </summary>
	Private Enum ClickMode
		''' <summary>
		''' Only two distinct values are declared, so a comparison against any name tests for 0 or
		''' 1. For example, SizeSplit = Right is True.
		''' </summary>
		Left = 0
		SplitHandleIsRight = 0
		AcceptSplitAfter = 0
		Right = 1
		SplitHandleIsLeft = 1
		AcceptSplitBefore = 1
		SizeSplit = 1
	End Enum

#End Region


#Region "Delegates"

	Public Delegate Sub ActionClickedEventHandler(ByVal Sender As Object)
	Public Delegate Sub BackupRosterStripEventHandler(ByVal Sender As Object, ByVal e As Object)
	Public Delegate Sub CopyAcrossRosterClickedEventHandler(ByVal Sender As Object)
	''' <summary>
	''' ShiftRef is ByRef so a handler can hand a value back to the code that raised the event.
	''' </summary>
	Public Delegate Sub GetNewShiftRefEventHandler(ByVal Sender As Object, ByRef ShiftRef As Object)
	Public Delegate Sub InsertRowEventHandler(ByVal Sender As Object)
	Public Delegate Sub ManualEntryEventHandler(ByVal Sender As Object)
	''' <summary>
	''' These three delegates match the MouseEventHandler signature, so mouse event arguments can be
	''' passed on unchanged.
	''' </summary>
	Public Delegate Sub Refer_MouseDownEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
	Public Delegate Sub Refer_MouseMoveEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
	Public Delegate Sub Refer_MouseUpEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
	Public Delegate Sub SelectionChangedEventHandler(ByVal Sender As Object)

#End Region


#Region "Enum: enmClockTimeDisplay"

	''' <summary>
	''' HIDE is 0, so an unassigned field of this type hides the clock time line.
	''' </summary>
	Public Enum enmClockTimeDisplay

		''' <summary>The Clock Time Line will not be visible</summary>
		HIDE = 0

		''' <summary>The Orientation of the labels/time scrollbar will be flipped</summary>
		FLIPPED = 1

		''' <summary>The Orientation of the labels/time scrollbar will be normal</summary>
		NORMAL = 2
	End Enum

#End Region

#Region "Class : SortComparers"

	''' <summary>
	''' Orders a shift's pieces by start time. CompareTagged orders the tagged copies the same
	''' way as CompareRosterStarts and CompareTimesheetStarts order the pieces themselves.
	''' </summary>
	Private Class SortComparers

		''' <summary>
		''' Shared instance so the instance methods can be passed to List.Sort as Comparison
		''' delegates, such as AddressOf SortComparers.Default.CompareTagged, without creating a new
		''' object for each sort.
		''' </summary>
		Public Shared ReadOnly [Default] As New SortComparers

		''' <summary>
		''' Anything other than the two split types, Nothing included, returns Date.MinValue and so
		''' sorts before every real split.
		''' </summary>
		Private Shared Function StartOf(ByVal piece As Object) As Date
			If TypeOf piece Is ObsaTo.Core.Roster.Split Then Return DirectCast(piece, ObsaTo.Core.Roster.Split).StartTime
			If TypeOf piece Is ObsaTo.Core.Timesheet.Split Then Return DirectCast(piece, ObsaTo.Core.Timesheet.Split).StartTime
			Return Date.MinValue
		End Function

		''' <summary>
		''' Compares across types by start time alone. A Roster.Split at 09:00 against a
		''' Timesheet.Split at 08:30 returns a positive number, putting the timesheet piece first.
		''' Equal starts return 0, and List.Sort does not keep the original order of ties.
		''' </summary>
		Public Function CompareTagged(ByVal x As SplitSortEntry, ByVal y As SplitSortEntry) As Integer
			Return Date.Compare(StartOf(x.Value), StartOf(y.Value))
		End Function

		Public Function CompareRosterStarts(ByVal x As ObsaTo.Core.Roster.Split, ByVal y As ObsaTo.Core.Roster.Split) As Integer
			Return Date.Compare(x.StartTime, y.StartTime)
		End Function

		Public Function CompareTimesheetStarts(ByVal x As ObsaTo.Core.Timesheet.Split, ByVal y As ObsaTo.Core.Timesheet.Split) As Integer
			Return Date.Compare(x.StartTime, y.StartTime)
		End Function
	End Class

#End Region
End Class
End Namespace

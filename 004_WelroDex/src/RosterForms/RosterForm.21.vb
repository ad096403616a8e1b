' Declares, inside the roster form, the contract for a leave view, plus two small helpers: a class
' that holds a roster, and a comparer that orders files by when they were last written. The host
' calls the interface's methods to load, copy, sort, send and save a roster, and the view reports
' back through its events.
Namespace RosterForms
Partial Friend Class RosterForm
	Inherits System.Windows.Forms.Form

	Public Interface ILeaveView
		Event Changed As ChangedHandler
		Event SetSortAndDateVisibility As SetSortAndDateVisibilityHandler
		Event DateSelected As DateSelectedHandler
		Event TabSelected As RefreshHandler
		Event TextValueChanged As TextValueChangedHandler

		Event NeedsClose As NeedsCloseHandler
		Event UpdateAlerts As UpdateAlertsHandler

		Sub SetBounds(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
		''' <summary>
		''' The three getters return the same roster in three object models, and UpdateAlertsHandler
		''' carries all three at once.
		''' </summary>
		Function GetRoster() As WelroDex.clRoster
		Function GetRosterAPIv1_0() As SolriNia.Core.Roster
		Function GetRosterAPIv2_0() As ObsaTo.Core.Roster
		Function GetDepartmentFilter() As List(Of String)

		Sub populateLeave()
		Sub FixSplitDepartment()
		Property NewDepartmentFilter() As List(Of String)
		Sub ExtSetRosterByEmployee(ByVal p0 As Boolean)

		Sub SetParent(ByVal c As Windows.Forms.Control)
		Property Visible As Boolean
		Property Anchor() As System.Windows.Forms.AnchorStyles
		Property Dock() As System.Windows.Forms.DockStyle
		Sub DoBringToFront()
		Sub InitialiseDepartments()
		ReadOnly Property TextValue As String

		Sub RaiseSetPrintAndSortAndDateVisibilityEvent()
		''' <summary>
		''' The only argument a caller must pass is State; the owner form and department list
		''' default to Nothing and FireAndForget to False.
		''' </summary>
		Sub ExtSend(ByVal State As Boolean, ByVal IncludeCosts As Boolean, Optional ByVal OwnerForm As Windows.Forms.Form = Nothing, Optional ByVal DepartmentFilter As List(Of String) = Nothing, Optional ByVal FireAndForget As Boolean = False)
		Sub ExtSort(p0 As WelroDex.modEnums.enmRosterSort)
		Sub ExtDeleteSplitsForDepartment(p0 As List(Of String))
		Sub SelectTab(ByVal p0 As Integer)
		Sub ExtSwapWeeks()
		Sub ExtCopyWeek1Week2()
		Sub ExtCopyWeek2Week1()
		''' <summary>
		''' The filter defaults differ: DepartmentFilter is a string defaulting to "*", while
		''' Deptfilter2 is a list defaulting to Nothing.
		''' </summary>
		Sub ExtCopyFromDifferent(ByVal ow As Windows.Forms.Form, ByVal PasteAll As Boolean, ByVal TabIndex As Integer, ByVal OnlyBlankShifts As Boolean, Optional ByVal DepartmentFilter As String = "*", Optional Append As Boolean = False, Optional NewDate As Date = Nothing, Optional Daysofweek() As Boolean = Nothing, Optional Deptfilter2 As List(Of String) = Nothing, Optional PasteAcrossWeeks As Boolean = False)
		Sub ExtCopyDay(ByVal p0 as Integer, p1 as Boolean)
		Function SaveRoster() As Boolean
		''' <summary>
		''' Because p0 is ByRef, any string the implementation assigns to it reaches the caller's
		''' variable along with the Boolean result.
		''' </summary>
		Function OverBudget(ByRef p0 As String) As Boolean
		Function IsPublished() As Boolean
		Function IsShiftsChanged() As Boolean
		Sub BlockCallsToRefreshMe()
		Sub UnblockCallsToRefreshMe(ByVal p0 As Boolean)
		Function CheckStaffStartAfter(ByRef p0 As String) As Boolean
		Property ChangedForNewLook() As Boolean
		Sub LoadEightOrFourWeekBaseTS()
		Sub FixOverLapSplitsInRoster()
		Sub UpdateBrandTheme()

		Delegate Sub TextValueChangedHandler(ByVal sender As Object, ByVal e As System.EventArgs)
		Delegate Sub UpdateAlertsHandler(ByVal GlobalAlerts As Boolean, ByVal RosterStartDate As Date, ByVal RosterType As WelroDex.modEnums.enumRosterType, ByVal Roster As WelroDex.clRoster, ByVal Roster_APIv1 As SolriNia.Core.Roster, ByVal Roster_APIv2 As ObsaTo.Core.Roster)
		Delegate Sub SetSortAndDateVisibilityHandler(ByVal Visible As Boolean)
		Delegate Sub DateSelectedHandler(ByVal DayText As String, ByVal DateText As String)
		Delegate Sub RefreshHandler(ByVal TabIndex As Integer)
		Delegate Sub NeedsCloseHandler()
		Delegate Sub ChangedHandler()
	End Interface

	Partial Private Class AutoSaveImageAPI1

		''' <summary>
		''' The parameter has the same name as the member, so Me. is needed; without it the
		''' assignment would target the parameter.
		''' </summary>
		Public Sub New(ByVal Rosterv1_0 As SolriNia.Core.Roster)
			Me.Rosterv1_0 = Rosterv1_0
		End Sub
	End Class

	Public Class FileDateComparer
		Implements IComparer

		Public Function Compare(a As Object, b As Object) As Integer Implements IComparer.Compare
			' Each item is turned into a path with ToString, so a Nothing item throws; a path with
			' no file still gives a FileInfo, whose earliest-possible LastWriteTime sorts it
			' first.
			Dim A1 As New System.IO.FileInfo(a.ToString)
			Dim B1 As New System.IO.FileInfo(b.ToString)
			' If file a was written before file b, the result is negative, so an ascending sort
			' puts the oldest file first; swapping a and b gives newest first.
			Return Date.Compare(A1.LastWriteTime, B1.LastWriteTime)
		End Function
	End Class
End Class
End Namespace

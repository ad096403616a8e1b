' Nests in the form an interface through which an implementer receives a changed availability
' entry, optionally with deleted day indexes.
Namespace AvailabilityEditor
Partial Friend Class AvailabilityForm
	Inherits System.Windows.Forms.Form

	Public Interface DayViewState
		Sub ExtUpdateAvailability(ByVal AvailabilityChanged As WelroDex.clAvailability.Entry, Optional ByVal DeletedDayIndexes As Object = Nothing)
	End Interface

End Class
End Namespace

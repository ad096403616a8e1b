Namespace WelroDex
Partial Public Class clReportInfo

	''' <summary>
	''' A report with no steps yet (AddWizardStep adds them).
	''' </summary>
	Public Sub New()
		Me.WizardSteps = New List(Of clWizardStep)
	End Sub

	''' <summary>
	''' A report with its steps still to add (AddWizardStep). RunRoutine is handed this report info
	''' when the wizard's Finish starts it on its own thread.
	''' </summary>
	Public Sub New(ByVal ReportID As String, ByVal ReportTitle As String, ByVal Landscape As Boolean, ByVal RunRoutine As System.Threading.ParameterizedThreadStart)
		Me.ReportID = ReportID
		Me.ReportTitle = ReportTitle
		Me.Landscape = Landscape
		Me.WizardSteps = New List(Of clWizardStep)
		If RunRoutine IsNot Nothing Then Me.RunRoutine = Sub() RunRoutine(Me)
	End Sub

	Partial Public Class clDataCollector
		''' <summary>
		''' A collector of any type hosted in the given form (a custom collector).
		''' </summary>
		Public Sub New(ByVal WhichCollector As eDatacollectorTypes, ByVal UseCollector As Form)
			CollectorType = WhichCollector
			Me.UseCollector = UseCollector
			Dock = DockStyle.None
		End Sub
	End Class

End Class
End Namespace

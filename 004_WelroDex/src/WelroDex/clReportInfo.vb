' Describes a report: its ID and title, page layout flags, the routine to run, and an ordered list
' of wizard steps. Each step may hold a docking tab page and a list of data collectors, each
' wrapping a form and a dock style. Steps and collectors are appended through Add methods that
' return the new item's index in its list.
Imports System.Threading
Imports WelroDex
Namespace WelroDex
<Serializable()> _
Public Class clReportInfo
	Public ReportID As String
	Public ReportTitle As String
	Public WizardSteps As List(Of clWizardStep)
	Public RunRoutine As ThreadStart '<------THIS IS THE ROUTINE THAT WILL RUN WHEN THE ToolStripMenu is clicked!
	Public Landscape As Boolean
	Public ShrinkToFit As Boolean
	Public ColsToRepeatonOverflow As Integer

	Public Enum eDatacollectorTypes
		DateRange = 0
		DateWindow = 1
		Custom = 999
	End Enum

	<Serializable()> _
	Public Class clDataCollector
		Public CollectorType As eDatacollectorTypes
		Public UseCollector As Form '<-----This window object should be genereated from a QNFWiz.Form...the wizard will call the same event for all datacollectors
		Public Dock As DockStyle
		Public Sub New(ByVal WhichCollector As eDatacollectorTypes)
			CollectorType = WhichCollector
			' Only DateRange passes this constructor; any other value throws, and a DateRange
			' collector starts with UseCollector set to Nothing.
			If WhichCollector <> eDatacollectorTypes.DateRange Then
				Throw New Exception("You can only specify a datacollectortype as provided in the enum. To create a custom datacollector, call the default constructor and set the datacollectortype to eDatacollectorTypes.CUSTOM" & WhichCollector.ToString())
			Else
				UseCollector = Nothing
			End If
		End Sub
		Public Sub New()
			' CollectorType is set to 99, which is not one of the named enum values, until the
			' caller assigns one.
			CollectorType = CType(99, eDatacollectorTypes)
			Dock = DockStyle.None
		End Sub
	End Class

	<Serializable()> _
	Public Class clWizardStep
		Public StepTitle As String
		Public StepIndex As Integer
		Public HelpString As String
		Public TabPage As C1.Win.C1Command.C1DockingTabPage
		Public DataCollectors As List(Of clDataCollector)
		Public Sub New(ByVal StepTitle As String, ByVal UseIndex As Integer, ByVal HelpString As String, Optional ByVal ThisTab As C1.Win.C1Command.C1DockingTabPage = Nothing)
			Me.StepTitle = StepTitle
			Me.StepIndex = UseIndex
			Me.HelpString = HelpString
			Me.TabPage = ThisTab
			Me.DataCollectors = New List(Of clDataCollector)
		End Sub
		Public Sub New()
			Me.StepTitle = ""
			Me.StepIndex = 0
			Me.HelpString = ""
			Me.TabPage = Nothing
			Me.DataCollectors = New List(Of clDataCollector)
		End Sub
		Public Function AddCollector(ThisCollector As clDataCollector, Dock As DockStyle) As Integer
			' The collector is added before UseCollector is touched, so a collector with no form
			' stays in the list even when the next line throws.
			DataCollectors.Add(ThisCollector)
			ThisCollector.UseCollector.FormBorderStyle = Windows.Forms.FormBorderStyle.None
			ThisCollector.Dock = Dock
			' Returns the new item's zero-based position, e.g. 0 for the first collector and 2 for
			' the third.
			Return DataCollectors.Count - 1
		End Function
	End Class


	''' <summary>
	''' WizardSteps is created by the constructors.
	''' </summary>
	Public Function AddWizardStep(ThisStep As clWizardStep) As Integer
		' WizardSteps must already hold a list, or this line throws; the returned index works like
		' AddCollector's.
		WizardSteps.Add(ThisStep)
		Return WizardSteps.Count - 1
	End Function
End Class
End Namespace

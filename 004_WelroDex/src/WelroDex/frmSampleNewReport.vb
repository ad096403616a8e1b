' Builds a report of staff whose date of birth is unknown or passes Utils.DateInrange against two
' date pickers, drawn from the sites ticked in a site grid. On load, LoadSteps registers the
' wizard steps and hooks the date pickers so the title follows the chosen range. GetData reads
' each ticked site's staff and extended staff records into two lists keyed by site name, then
' walks them to fill a DataTable with names, gender, first department, age and termination date.
' It finally sets grid columns so Count is totalled, Age averaged and Site_Name grouped with page
' breaks.
Namespace WelroDex
Public Class frmSampleNewReport

    Private mReportGUID As String = "24F3EBF71BE54E0C85CB7A69CF679FA7"     'guid for No. of Employees Aged 18 to 20
    Private mReportTitle As String = "No. of Employees Aged 18 to 20"
    Private ReportUtils As New Utils

    'REQUIRED BY THE ARFDC
    Private ReportGenSampleCollector3 As New WelroDex.ReportGenSampleCollector("")
    Private ReportGenSampleCollector2 As New WelroDex.ReportGenSampleCollector("")
    Private ReportGenSampleCollector1 As New WelroDex.ReportGenSampleCollector("")
    ''' <summary>
    ''' Rows ticked in column 0 of this grid choose the sites GetData reads; each row's user data
    ''' holds the site object.
    ''' </summary>
    Private SiteList As New WelroDex.frmRGSiteListSelection
    'END REQUIRED BY THE ARFDC

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' ReportTitle is set before LoadSteps because the preview step's description is built from it.
    ''' </summary>
    Private Sub frmSampleNewReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.ReportID = mReportGUID
        'ReportTitle
        Me.ReportTitle = mReportTitle
        LoadSteps()
    End Sub

	Public Overrides Sub LoadSteps()
		Dim MainSiteSelectionStep As Integer = -1

		' AddStep returns the new step's index, which is passed straight to AddCollectorToStep;
		' the same variable is reused for each step.
		MainSiteSelectionStep = AddStep("4. Preview the Report", "" & ReportTitle, -1, Nothing)
		AddCollectorToStep(MainSiteSelectionStep, Me.ReportGenSampleCollector3, DockStyle.None)

		MainSiteSelectionStep = AddStep("2. Select Sites", "Select sites to include in your report Note: We will only display Site info if you are showing a break on site info, else it will kill performance", -1, Nothing)
		AddCollectorToStep(MainSiteSelectionStep, Me.SiteList, DockStyle.Fill)

		MainSiteSelectionStep = AddStep("3. Add Sort or Page Breaks", "Add a sort or page break priority to info here.eg: if you want the totals at the end of each section to specify TOTAL: then you need to sort by Job Title. This only applies to the columns below the black line", -1, Nothing)
		AddCollectorToStep(MainSiteSelectionStep, Me.ReportGenSampleCollector2, DockStyle.Fill)

		' Both pickers share one handler, and it is attached only once LoadSteps runs, so picker
		' changes before then do not touch the title.
		AddHandler Me.ReportGenSampleCollector2.dtpEnd.ValueChanged, AddressOf Me.DOBSeldatesChanged
		AddHandler Me.ReportGenSampleCollector2.dtpStart.ValueChanged, AddressOf Me.DOBSeldatesChanged

	End Sub

	Public Sub DOBSeldatesChanged(Sender As Object, e As EventArgs)
		' The title becomes the base title, a dash, then the two picker dates as current-culture
		' short dates joined by an arrow; DoEvents lets the new title repaint at once.
		Me.ReportTitle = mReportTitle & " - " & ReportGenSampleCollector2.dtpStart.Value.ToShortDateString & " -> " & Me.ReportGenSampleCollector2.dtpEnd.Value.ToShortDateString
		Application.DoEvents()
	End Sub

	''' <summary>
	''' This is the real workhorse of the report. It is this method we use to collect information and
	''' parse out your own datatable.
	''' </summary>
	Public Overrides Function GetData() As System.Data.DataTable
		Dim Table As DataTable = New DataTable
		Dim Staff As clStaff = Nothing
		Dim ServiceList As New SortedList(Of String, clStaff)
		Dim ServiceListExt As New SortedList(Of String, clStaffExt)
		Dim LoginID As String
		Dim StaffExt As clStaffExt
		Dim StaffList1 As ObsaTo.Core.StaffList
		Dim StaffList2 As ObsaTo.Core.StaffList
		Dim SiteObj As clGarviDexSettings.clSite
		Dim SiteStaff As clStaff
		Dim SiteStaffExt As clStaffExt
		Dim WhichSite As Integer
		Dim WhichStaff As Integer
		Dim Entry As clStaff.Entry
		Dim EntryExt As clStaffExt.Entry
		Dim LastSite As Integer 'Tells us how many sites we have
		Dim row As DataRow
		Dim LoopSite As Integer
		Dim i As Integer
		Dim SiteName As String
		Dim RowID As String
		Dim AgeInYears As Integer

		Dim DepartmentName As String
		Dim CountryCode As String = ""
		Dim CountryName As String = ""

		Dim TotalStaff As Long
		Dim CurrentStaff As Long

		Dim StartDate As DateTime
		Dim EndDate As DateTime

		Dim iCounter As Integer

		' ShowTotalsAtTop is a base-form setting.
		ShowTotalsAtTop = True

		' Arguments are read only when at least five are present. Indexes 0, 3 and 4 are used.
		If My.Application.CommandLineArgs.Count > 4 Then
			LoginID = My.Application.CommandLineArgs(0)
			' With fewer than five arguments, CountryCode and CountryName keep their empty
			' defaults.
			CountryCode = My.Application.CommandLineArgs(3)
			CountryName = My.Application.CommandLineArgs(4)
		End If

			Dim SortedSites As New SortedList(Of String, String) 'This is meent to be fullsitename and sitename

			'NOW CYCLE THROUGH THE LIST
			LastSite = Me.SiteList.grdSiteList.Rows.Count - 1
			' Row 0 is skipped. With five grid rows, LastSite is 4 and rows 1 to 4 are checked.
			For LoopSite = 1 To LastSite
				If CBool(Me.SiteList.grdSiteList(LoopSite, 0)) Then
					SiteObj = CType(Me.SiteList.grdSiteList.GetUserData(LoopSite, 0), clGarviDexSettings.clSite)
					SiteName = SiteObj.SiteName
					' SortedList.Add throws if two ticked rows carry the same SiteName.
					SortedSites.Add(SiteName, SiteObj.FullSiteName)
					' These are cleared before each read so values from the previous site are not
					' passed into the next call.
					StaffExt = Nothing
					StaffList1 = Nothing
					StaffList2 = Nothing
					ShowProgress(LoopSite, Me.SiteList.grdSiteList.Rows.Count - 1, "")
					' A site is added only when the read returns True. The Contains check keeps
					' ServiceList and ServiceListExt holding the same keys.
					If _comodSerialise.ReadStaffAcrossSites(Nothing, SiteName, Staff, StaffList1, StaffList2, False, True, StaffExt) Then
						If Not ServiceList.Keys.Contains(SiteName) Then
							ServiceList.Add(SiteName, Staff)
							ServiceListExt.Add(SiteName, StaffExt)
						End If
					End If
				End If
			Next

			' Controls are re-enabled once all site reads are done.
			_comodLockForm.ForceReEnableControls(Nothing)

			'Now build our datatable 
			'Now create the Datatable
			With Table
				.Columns.Add("User_Name")
				.Columns.Add("Gender")
				.Columns.Add("Departments")
				.Columns.Add("DOB", GetType(Date))
				.Columns.Add("Count", GetType(Int32))
				.Columns.Add("Age", GetType(Int32))
				.Columns.Add("TermDate", GetType(Date))
				.Columns.Add("Site_Name")
				.Columns.Add("First_Name")
				.Columns.Add("Last_Name")
			End With

			'BEFORE WE do anything we need to prepare our lists with all the staff.
			TotalStaff = 0
			CurrentStaff = 0
			For i = 0 To ServiceList.Values.Count - 1
				' The sum is the progress bar's total. Sites with 40 and 60 staff give 100, and
				' CurrentStaff counts up to it, one per entry.
				TotalStaff += ServiceList.Values(i).Count
			Next
			ShowProgress(CurrentStaff, TotalStaff, "")

			StartDate = Me.ReportGenSampleCollector2.dtpStart.Value
			EndDate = Me.ReportGenSampleCollector2.dtpEnd.Value

			' SortedList keys come back in sorted order, so rows are added site by site in
			' alphabetical order of site name.
			For WhichSite = 0 To ServiceList.Keys.Count - 1
				RowID = ServiceList.Keys(WhichSite)
				SiteStaff = ServiceList(RowID)
				SiteStaffExt = ServiceListExt(RowID)

				For WhichStaff = 0 To SiteStaff.Count - 1
					CurrentStaff += 1
					ShowProgress(CurrentStaff, TotalStaff, "")
					Entry = SiteStaff(WhichStaff)
					EntryExt = Nothing
					' This is a linear search for the first extended record with the same Code. If
					' none matches, EntryExt stays Nothing and the department is left blank.
					For iCounter = 0 To SiteStaffExt.Items.Count - 1
						If SiteStaffExt.Items(iCounter).Code = Entry.Code Then
							EntryExt = SiteStaffExt.Items(iCounter)
							Exit For
						End If
					Next

					Dim blnisActive As Boolean = False
					' OrElse keeps every entry with an unknown DOB, whatever the picker range.
					blnisActive = Entry.UnknownDOB OrElse Utils.DateInrange(Entry.DOB, StartDate, EndDate)

					If blnisActive = True Then
						'Ok, if Active = true then add to the datatable
						row = Table.NewRow
						row("User_Name") = Entry.FirstName & " " & Entry.Surname
						row("Gender") = Entry.Gender
						row("DOB") = Entry.DOB
						'Work out Age
						AgeInYears = 0
						If IsDate(Entry.DOB.ToString) Then
							' DateDiff with DateInterval.Year counts calendar year boundaries
							' crossed, so one is taken off while this year's birthday is still to come.
							' Someone born in December, run in the January that follows, gets 0.
							AgeInYears = CInt(DateDiff(DateInterval.Year, Entry.DOB, Now))
							If DateAdd(DateInterval.Year, AgeInYears, Entry.DOB).Date > Now.Date Then AgeInYears -= 1
						End If
						' Each row counts as one, so the Count column's total gives the head
						' count.
						row("Count") = 1
						row("Age") = AgeInYears

						If Entry.TermDateSet Then
							' When TermDateSet is False, TermDate stays DBNull.
							row("TermDate") = Entry.TermDate
						End If

						' Rows are keyed by short SiteName, but they show the full site name
						' mapped to it in SortedSites.
						row("Site_Name") = SortedSites(RowID)
						row("First_Name") = Entry.FirstName
						row("Last_Name") = Entry.Surname

						DepartmentName = ""
						If EntryExt IsNot Nothing Then
							' Only the first department listed is shown.
							If EntryExt.Departments.Count > 0 Then
								DepartmentName = EntryExt.Departments(0)
							End If
						End If
						row("Departments") = DepartmentName
						Table.Rows.Add(row)
					End If
				Next
			Next

		' These column settings are made after the table is filled. Count is totalled, Age is
		' averaged with no decimals, and Site_Name is hidden but drives grouping and page breaks.
		Dim CountColumn As clGRidActions.ClColumnProperties = GridActions.addColumn("Count", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
		CountColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
		CountColumn.ColumnFormat = "0"

		Dim AgeColumn As clGRidActions.ClColumnProperties = GridActions.addColumn("Age", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
		AgeColumn.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Average
		AgeColumn.ColumnFormat = "0"

		Dim SiteColumn As clGRidActions.ClColumnProperties = GridActions.addColumn("Site_Name", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
		SiteColumn.PageBreak = True
		SiteColumn.GroupBy = True
		SiteColumn.Visible = False

		GridActions.ShowGrandTotal = True

		Return Table

	End Function


	Private Sub FormToForeground(a As Object, b As EventArgs) Handles MyBase.Shown
		Dim ToCheck As Form

		' The form is moved 10000 pixels up while it is skinned and fitted to the screen, then
		' moved back, so the layout change happens off screen.
		Me.Top = Me.Top - 10000
		ToCheck = Me
		Helpers2.SkinModule.SkinFormAndFitScreen(ToCheck, True)
		Me.Top = Me.Top + 10000
	End Sub

End Class
End Namespace

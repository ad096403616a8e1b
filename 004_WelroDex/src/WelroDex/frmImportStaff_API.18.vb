' Fills a staff import grid from payroll roster entries after working out which MYOB company file
' the current site uses. PopulateGrid resolves the company through the payroll factory and loads
' roster entries with credentials read from Mappings. It then filters the entries by the
' connection's company file URLs and matches each one by name against _staffList, adding rows only
' for new or changed staff. ResolveCompanyFile chooses a company file path in one of three modes
' set by GarvidexSettings, and OnWizardStepChanged moves the wizard back to its first step or
' refreshes the Next button.
Namespace WelroDex
Partial Public Class frmImportStaff_API
	Inherits System.Windows.Forms.Form

	#Region "Variables"

#End Region


#Region "Private Methods"

	''' <summary>
	''' Rebuilds the grid from scratch and stops early, leaving the grid empty, if the company
	''' cannot be resolved or the roster fails to load.
	''' </summary>
	Private Sub PopulateGrid()

		Dim CompanyFile As String
		Dim ResolveMessage As String
		Dim MYOBAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced
		Dim PayrollUserId As String
		Dim PayrollPassword As String
		Dim MyobEmail As String
		Dim MyobPassword As String
		Dim ErrorMessage As String
		Dim RosterEntries As List(Of RosterData.RosterLoader.RosterEntry)
		Dim CompanyFileUrls As List(Of String)
		Dim LastIndex As Integer
		Dim ExternalPayrollCode As String
		Dim Surname As String
		Dim FirstName As String
		Dim EmploymentStatus As String
		Dim Email As String
		Dim MobileNo As String
		Dim StatusText As String
		Dim ExtraInfo As String
		Dim HourlyRate As Single
		Dim PayGroup As String
		Dim StaffIndex As Integer
		Dim st As clStaff.Entry
		Dim ic As Boolean
		Dim ec As ObsaTo.Core.StaffListItem
		Dim im As Boolean
		Dim StaffEmail As String
		Dim mm As Boolean

		' Clearing first keeps repeated calls from stacking duplicate rows.
		CType(GetGridRows(GetConvertedDataGrid(Me)), uctGrid.rowAddInfo).Clear()

		' set up the pay group list of the grid
		CType(GetColumnComboList(GetGridColumn(GetConvertedDataGrid(Me), 10)), uctGrid.clsComboList).Populate(PayGroupNames)

		CompanyFile = ""
		MYOBAdvanced = New clGlobalSettings.MyobSettings.clMYOBAdvanced
		ResolveMessage = ""

		' MYOBAdvanced.URL is read after this call and drives the company file filter below.
		If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _
																	   Mappings, _
																	   GarvidexSettings.Sites(SiteIndex).SiteName, _
																	   CompanyFile, _
																	   ResolveMessage, _
																	   False, _
																	   True, _
																	   MYOBAdvanced) = False Then
			Return
		End If

		PayrollUserId = CStr(GetPayrollUserId(Mappings))
		PayrollPassword = CStr(GetPayrollPassword(Mappings))
		MyobEmail = CStr(GetMyobEmailAddress(Mappings))
		MyobPassword = CStr(GetMyobPassword(Mappings))
		ErrorMessage = ""
		RosterEntries = New List(Of RosterData.RosterLoader.RosterEntry)

		Try
			If RosterData.RosterLoader.LoadRosterEntries(Me, _
														 MyobEmail, _
														 MyobPassword, _
														 PayrollUserId, _
														 PayrollPassword, _
														 RosterEntries, _
														 ErrorMessage) = False Then
				' A load that reports failure shows its own error text, while a thrown exception
				' is shown through the catch below; neither case adds any rows.
				MessageBox.modMessageBox.Show(Me, ErrorMessage, StringTable.StringTable.GetMessageText(349460))
				Return
			End If
		Catch ex As Exception
			ShowMessage(Me, ConcatTwoStrings(GetResourceItem(349558), ConvertToText(ex.Message)))
			Return
		End Try

		' company files that this connection covers
		CompanyFileUrls = New List(Of String)
		' An empty URL leaves the list empty and switches filtering off. A URL containing message
		' text 21468 is split on commas into several entries, and any other URL is kept whole as
		' one entry.
		If CompareStrings(MYOBAdvanced.URL, "", False) <> 0 Then
			If MYOBAdvanced.URL.Contains(StringTable.StringTable.GetMessageText(21468)) Then
				CompanyFileUrls = CType(SplitText(MYOBAdvanced.URL, New Char() {","c}), IEnumerable(Of String)).ToList()
			Else
				CompanyFileUrls.Add(MYOBAdvanced.URL)
			End If
		End If

		LastIndex = RosterEntries.Count - 1

		For k As Integer = 0 To LastIndex

			' Only entries whose upper-cased Column6 equals message text 12138 are considered.
			If RosterEntries(k).Column6.ToUpper() = StringTable.StringTable.GetMessageText(12138) Then

				' With no URL set, every qualifying entry passes. Otherwise Column0 must exactly
				' match one of the listed company file URLs.
				If CompareStrings(MYOBAdvanced.URL, "", False) = 0 OrElse _
				   (CountStrings(CompanyFileUrls) > 0 AndAlso CompanyFileUrls.Contains(RosterEntries(k).Column0)) Then

					ExternalPayrollCode = RosterEntries(k).Column1
					Surname = RosterEntries(k).Column3
					FirstName = RosterEntries(k).Column2

					' Column7 equal to resource 31428, or empty, is stored as a blank employment
					' status.
					If RosterEntries(k).Column7 = CStr(GetResourceItem(31428)) OrElse RosterEntries(k).Column7 = "" Then
						EmploymentStatus = ""
					Else
						EmploymentStatus = RosterEntries(k).Column7
					End If

					Email = RosterEntries(k).Column4
					MobileNo = RosterEntries(k).Column5
					StatusText = RosterEntries(k).Column8

					' Column8 is mapped to one of three display texts, and any value other than
					' the two recognised ones falls through to resource 31058.
					If CompareStrings(StatusText, GetResourceItem(23732), False) = 0 Then
						StatusText = StringTable.StringTable.GetMessageText(275622)
					ElseIf CompareStrings(StatusText, GetResourceItem(32774), False) = 0 Then
						StatusText = CStr(GetResourceItem(275606))
					Else
						StatusText = CStr(GetResourceItem(31058))
					End If

					If CompareStrings(RosterEntries(k).Column9, GetResourceItem(31428), False) = 0 OrElse _
					   CompareStrings(RosterEntries(k).Column9, "", False) = 0 Then
						ExtraInfo = ""
					Else
						ExtraInfo = RosterEntries(k).Column9
					End If

					' These are reset for every entry so that values from the previous staff
					' member never carry over.
					HourlyRate = 0.0F
					PayGroup = ""
					StaffIndex = -1

					' find the staff member
					st = New clStaff.Entry
					st.Surname = Surname
					st.FirstName = FirstName
					' The lookup uses the full name built from the roster surname and first name
					' and returns -1 when no staff member matches.
					StaffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(LookupKey, _
																			_staffList, _
																			st.FullName(False, False, False, False), _
																			False, _
																			False, _
																			False, _
																			False, _
																			LookupKey, _
																			False)

					If StaffIndex <> -1 Then
						PayGroup = _staffList.Items(StaffIndex).PayGroup
					End If

					ic = True

					' For a matched staff member, the stored payroll code replaces the roster's
					' Column1.
					If StaffIndex <> -1 Then
						ec = _staffList.Items(StaffIndex)
						ExternalPayrollCode = ec.ExternalPayrollCode
						im = False
						StaffEmail = ""

						' only compare the email where the staff member belongs to this location
						If _comodFiles.GarviDex.CentralisedPayrollBureau Then
							If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
								StaffEmail = ec.Email
							End If
						Else
							StaffEmail = ec.Email
						End If

						' This is a plain, exact string test, unlike the CompareStrings calls used
						' for the other fields.
						im = (StaffEmail = Email)
						mm = (CompareStrings(ec.MobileNo, MobileNo, False) = 0)

						' HourlyRate was just reset to zero, so a matched staff member always
						' takes their stored base rate.
						If HourlyRate = 0.0F Then
							HourlyRate = ec.BaseHourlyRate
						End If

						' nothing has changed so leave it out
						If Surname = ec.Surname Then
							If CompareStrings(FirstName, ec.FirstName, False) = 0 Then
								If im Then
									If mm Then
										If CompareStrings(PayGroup, ec.PayGroup, False) = 0 Then
											ic = False
										End If
									End If
								End If
							End If
						End If
					End If

					' The final argument marks whether the row updates an existing staff member or
					' adds a new one.
					If ic Then
						CType(GetConvertedDataGrid(Me), uctGrid).usrRows.Add(Nothing, _
																			   True, _
																			   Surname, _
																			   FirstName, _
																			   HourlyRate, _
																			   EmploymentStatus, _
																			   PayGroup, _
																			   "", _
																			   ExternalPayrollCode, _
																			   Email, _
																			   MobileNo, _
																			   StatusText, _
																			   ExtraInfo, _
																			   StaffIndex <> -1)
					End If

				End If

			End If
		Next

	End Sub

	''' <summary>
	''' Returns True with CompanyFilePath set, or shows a message and returns False. It checks
	''' per-site mapping first, then pay group batches, and otherwise falls back to the all-sites
	''' list.
	''' </summary>
	Private Function ResolveCompanyFile(parentForm As System.Windows.Forms.Form, _
										siteName As String, _
										ByRef CompanyFilePath As String) As Boolean

		Dim mb As clGlobalSettings.MyobSettings
		Dim ix As Integer
		Dim sx As Integer
		Dim fx As Integer
		Dim i As Integer
		Dim found As Boolean
		Dim sName As String

		mb = Mappings

		If GarvidexSettings.MYOBBySite Then
			' by site
			ix = mb.IndexOfCompanyFile(siteName)
			' The site has no company file mapping.
			If ix = -1 Then
				ShowMessage(parentForm, GetResourceItem(248370))
				ResolveCompanyFile = False
				Exit Function
			End If

			CompanyFilePath = mb.CompanyFiles(ix).CompanyFile
			' A mapping exists but holds a blank path, so the message names the site.
			If CompareStrings(CompanyFilePath, "", False) = 0 Then
				ShowMessage(parentForm, ConcatThreeStrings(GetResourceItem(127826), GarvidexSettings.GetFullSiteName(mb.CompanyFiles(ix).SiteName), GetResourceItem(17374)))
				ResolveCompanyFile = False
				Exit Function
			End If

		ElseIf GarvidexSettings.UsePayGroupBatches AndAlso GarvidexSettings.MYOBByBatch Then
			' by batch
			sx = GetSiteIndex(_comodFiles.GarviDex.Sites, siteName)
			' The site name is not among the configured sites.
			If sx = -1 Then
				ShowMessage(parentForm, String.Concat(StringTable.StringTable.GetMessageText(143508), siteName, StringTable.StringTable.GetMessageText(32296)))
				ResolveCompanyFile = False
				Exit Function
			End If

			found = False
			sName = GarvidexSettings.Sites(sx).PayGroupBatch

			If CompareStrings(GarvidexSettings.Sites(sx).PayGroupBatch, sName, False) <> 0 Then
				ShowMessage(parentForm, GetResourceItem(336634))
				ResolveCompanyFile = False
				Exit Function
			End If

			fx = mb.IndexOfCompanyFile(siteName)
			CompanyFilePath = mb.CompanyFiles(fx).CompanyFile
			' As in the by-site mode, a blank path is reported with the site's full name.
			If CompanyFilePath = "" Then
				ShowMessage(parentForm, ConcatThreeStrings(GetResourceItem(127826), GarvidexSettings.GetFullSiteName(mb.CompanyFiles(fx).SiteName), GetResourceItem(17374)))
				ResolveCompanyFile = False
				Exit Function
			End If
			found = True

			If found = False Then
				ShowMessage(parentForm, ConcatThreeStrings(GetResourceItem(143574), sName, StringTable.StringTable.GetMessageText(32296)))
				ResolveCompanyFile = False
				Exit Function
			End If

		Else
			' by all sites company file
			If mb.CompanyFiles.Count = 0 Then
				ShowMessage(parentForm, GetResourceItem(143660))
				ResolveCompanyFile = False
				Exit Function
			End If

			If mb.CompanyFiles(0).CompanyFile = "" Then
				ShowMessage(parentForm, String.Concat(StringTable.StringTable.GetMessageText(127826), GarvidexSettings.GetFullSiteName(mb.CompanyFiles(0).SiteName), StringTable.StringTable.GetMessageText(17374)))
				ResolveCompanyFile = False
				Exit Function
			End If

			' A blank site name takes the first company file, while a named site must have its own
			' mapping.
			If CompareStrings(siteName, "", False) = 0 Then
				CompanyFilePath = mb.CompanyFiles(0).CompanyFile
			Else
				i = mb.IndexOfCompanyFile(siteName)
				If i = -1 Then
					MessageBox.modMessageBox.Show(parentForm, CStr(GetResourceItem(5122)), CStr(ConcatTwoStrings(GetResourceItem(248468), siteName)))
					ResolveCompanyFile = False
					Exit Function
				Else
					CompanyFilePath = mb.CompanyFiles(i).CompanyFile
				End If
			End If
		End If

		mb = Nothing
		ResolveCompanyFile = True

	End Function

	''' <summary>
	''' Responds to wizard changes depending on which panel is currently visible.
	''' </summary>
	Private Sub OnWizardStepChanged(sender As Object, e As EventArgs)

		If IsControlVisible(pnlWizardTwo) Then
			ShowFirstStep()
		ElseIf IsControlVisible(pnlWizardThree) Then
			' If the upper-cased data format text is one of the known column headers, the wizard
			' returns to the first step; otherwise only the Next button state is refreshed.
			If _columnHeaders.Contains(CStr(GetComboText(cboDataFormat)).ToUpper()) Then
				ShowFirstStep()
			Else
				UpdateNextStepButton()
			End If
		End If

	End Sub

#End Region

End Class
End Namespace

' Prepares imported staff records for payroll and looks up accrual import settings. The two import
' functions follow the same steps, one for a staff entry and one for a staff list item. Each
' collects the optional pay columns that are unticked by default as not-entitled codes. It also
' collects the alternate-rate columns the employee has no rate for yet, and decides whether fixed
' hours must be asked for. When anything is missing it opens frmImportExtraDetail and writes the
' returned hours and rates back onto the record. FindAltRate de-duplicates rate codes for both
' import functions, and the last two functions read accrual layouts and mappings from
' _comodFiles.GlobalSettings.
Option Strict On
Option Explicit On
Option Infer Off

Imports WelroDex
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace Helpers

	Module ImportHelpers

		''' <summary>
		''' Returns False only when the user cancels the dialog, and True otherwise, including when
		''' no dialog is needed. ImportEntry is changed in place: its rawNotEnt list, FixedHours and
		''' alternate hourly rates.
		''' </summary>
		Public Function ImportStaffAltRates(ByVal CurGroup As clGroups.clPayGroup, ByVal parent As Form, ByRef ImportEntry As clStaff.Entry, ByVal PayrollCode As String) As Boolean

			Dim FHGroups As New List(Of String)
			Dim rawNotEnt As New List(Of String)
			Dim PayGroupName As String
			Dim AltRates As List(Of frmImportExtraDetail.AltRate)
			Dim ShowFixedHours As Boolean
			Dim NewRates As List(Of frmImportExtraDetail.AltRate)
			Dim GroupIdx As Integer
			Dim ColIdx As Integer
			Dim Column As clGroups.clColumn
			Dim NotEntCode As String
			Dim RateCode As String
			Dim RateDesc As String
			Dim NotEntIdx As Integer
			Dim RateIdx As Integer
			Dim fr As frmImportExtraDetail
			Dim RetIdx As Integer
			Dim CurGroupIdx As Integer

			'Groups whose employees use fixed hours
			For GroupIdx = 0 To CurGroup.Groups.Count - 1
				If CurGroup.Groups(GroupIdx).UsesFixedHoursByEmployee() Then
					If Not FHGroups.Contains(CurGroup.Groups(GroupIdx).Name) Then
						FHGroups.Add(CurGroup.Groups(GroupIdx).Name)
					End If
				End If
			Next GroupIdx

			PayGroupName = ImportEntry.PayGroup
			AltRates = New List(Of frmImportExtraDetail.AltRate)
			' When the employee's pay group is not found, IndexOfGroup returns -1 and no columns
			' are scanned. AltRates and rawNotEnt then stay empty, so only fixed hours can make
			' the dialog appear.
			CurGroupIdx = CurGroup.IndexOfGroup(PayGroupName)

			If CurGroupIdx <> -1 Then
				For ColIdx = 0 To CurGroup.Columns.Count - 1
					Column = CurGroup.Columns(ColIdx)
					Column.NameOrAltBaseRate()

					'Optional columns that are not ticked by default
					If Column.IsOpt Then
						If CurGroup.GroupUsesColumn(CurGroup.Groups(CurGroupIdx).Name, Column.Name, True) Then
							If Not Column.DefChecked Then
								NotEntCode = Column.NameOrAltBaseRate()
								If Not rawNotEnt.Contains(NotEntCode) Then
									rawNotEnt.Add(NotEntCode)
								End If
							End If
						End If
					End If

					'Columns paid at an alternate rate
					If Column.UseAltRate Then
						If CurGroup.GroupUsesColumn(CurGroup.Groups(CurGroupIdx).Name, Column.Name, True) Then
							' This excludes optional columns that are unticked by default. Those
							' were already recorded as not entitled above, so a column ends up in
							' at most one of the two lists.
							If Not Column.IsOpt OrElse Column.DefChecked Then
								RateCode = Column.NameOrAltBaseRate()
								RateDesc = Column.NameOrAliasOrAltBaseRate()
								' Several columns can resolve to the same code through a shared
								' alternate base rate. Only the first one is kept, so two such
								' columns give a single AltRate entry.
								If FindAltRate(RateCode, AltRates) = -1 Then
									AltRates.Add(New frmImportExtraDetail.AltRate(RateCode, RateDesc, 0))
								End If
							End If
						End If
					End If

					Column = Nothing
				Next ColIdx
			End If

			'New employees only
			If ImportEntry.Code = "" OrElse ImportEntry.Code = StringTable.StringTable.GetMessageText(5324) Then
				If ImportEntry.rawNotEnt Is Nothing Then
					' The local list is assigned directly when the entry has none. Otherwise only
					' codes not already present are appended, so repeated imports add no
					' duplicates.
					ImportEntry.rawNotEnt = rawNotEnt
				Else
					For NotEntIdx = 0 To rawNotEnt.Count - 1
						If Not ImportEntry.rawNotEnt.Contains(rawNotEnt(NotEntIdx)) Then
							ImportEntry.rawNotEnt.Add(rawNotEnt(NotEntIdx))
						End If
					Next NotEntIdx
				End If
			End If

			' Fixed hours are asked for only when the entry has none (0) and its pay group uses
			' fixed hours by employee.
			ShowFixedHours = ImportEntry.FixedHours = 0 AndAlso FHGroups.Contains(PayGroupName)

			'Only rates the employee does not have yet
			NewRates = New List(Of frmImportExtraDetail.AltRate)
			For RateIdx = 0 To AltRates.Count - 1
				' A looked-up rate of 0 counts as missing. Only those rates are offered in the
				' dialog, so rates the employee already has are left alone.
				If ImportEntry.GetAltHourlyRate(AltRates(RateIdx).Name, Now, True, "", "") = 0 Then
					NewRates.Add(_comodMain.Clone(Of frmImportExtraDetail.AltRate)(AltRates(RateIdx)))
				End If
			Next RateIdx

			If ShowFixedHours OrElse NewRates.Count > 0 Then
				fr = New frmImportExtraDetail(ImportEntry.FullName(False, False, True, False), PayrollCode, ShowFixedHours, NewRates, ImportEntry.PayGroup)
				fr.ShowDialog(parent)

				If fr.retCancelled Then
					Return False
				End If

				' FixedHours is taken from the dialog whenever it was shown, even if
				' ShowFixedHours was False. Each returned rate is then stored by its code.
				ImportEntry.FixedHours = fr.retFixedHours
				For RetIdx = 0 To fr.retAltRates.Count - 1
					ImportEntry.SetAltHourlyRate(fr.retAltRates(RetIdx).Name, fr.retAltRates(RetIdx).Rate)
				Next RetIdx
			End If

			Return True

		End Function

		''' <summary>
		''' Runs the same steps as ImportStaffAltRates for a StaffListItem. Here NotAllowed plays
		''' the role of rawNotEnt, and GROUPNAME is used only to build the name shown in the dialog.
		''' </summary>
		Public Function ImportStaffListAltRates(ByVal GROUPNAME As String, ByVal CurGroup As clGroups.clPayGroup, ByVal parent As Form, ByRef ListItem As ObsaTo.Core.StaffListItem, ByVal PayrollCode As String) As Boolean

			Dim FHGroups As New List(Of String)
			Dim NotAllowed As New List(Of String)
			Dim PayGroupName As String
			Dim AltRates As List(Of frmImportExtraDetail.AltRate)
			Dim GroupIdx As Integer
			Dim ShowFixedHours As Boolean
			Dim NewRates As List(Of frmImportExtraDetail.AltRate)
			Dim GroupIndex As Integer
			Dim ColIdx As Integer
			Dim Column As clGroups.clColumn
			Dim NotAllowedCode As String
			Dim RateCode As String
			Dim RateDesc As String
			Dim NotAllowedIdx As Integer
			Dim RateIdx As Integer
			Dim fr As frmImportExtraDetail
			Dim RetIdx As Integer

			'Groups whose employees use fixed hours
			For GroupIndex = 0 To CurGroup.Groups.Count - 1
				If CurGroup.Groups(GroupIndex).UsesFixedHoursByEmployee() Then
					If Not FHGroups.Contains(CurGroup.Groups(GroupIndex).Name) Then
						FHGroups.Add(CurGroup.Groups(GroupIndex).Name)
					End If
				End If
			Next GroupIndex

			PayGroupName = ListItem.PayGroup
			AltRates = New List(Of frmImportExtraDetail.AltRate)
			GroupIdx = CurGroup.IndexOfGroup(PayGroupName)

			If GroupIdx <> -1 Then
				For ColIdx = 0 To CurGroup.Columns.Count - 1
					Column = CurGroup.Columns(ColIdx)

					'Optional columns that are not ticked by default
					If Column.IsOpt Then
						If CurGroup.GroupUsesColumn(CurGroup.Groups(GroupIdx).Name, Column.Name, True) Then
							If Not Column.DefChecked Then
								NotAllowedCode = Column.NameOrAltBaseRate()
								If Not NotAllowed.Contains(NotAllowedCode) Then
									NotAllowed.Add(NotAllowedCode)
								End If
							End If
						End If
					End If

					'Columns paid at an alternate rate
					If Column.UseAltRate Then
						If CurGroup.GroupUsesColumn(CurGroup.Groups(GroupIdx).Name, Column.Name, True) Then
							If Not Column.IsOpt OrElse Column.DefChecked Then
								' Unlike ImportStaffAltRates, code and description start as the
								' column's Name and Alias. They switch to the alternate-base-rate
								' forms only when AltBaseRate is non-empty.
								RateCode = Column.Name
								RateDesc = Column.Alias
								If Column.AltBaseRate <> "" Then
									RateCode = Column.NameOrAltBaseRate()
									RateDesc = Column.NameOrAliasOrAltBaseRate()
								End If
								If FindAltRate(RateCode, AltRates) = -1 Then
									AltRates.Add(New frmImportExtraDetail.AltRate(RateCode, RateDesc, 0))
								End If
							End If
						End If
					End If

					Column = Nothing
				Next ColIdx
			End If

			'New employees only
			If ListItem.Code = "" OrElse ListItem.Code = StringTable.StringTable.GetMessageText(5324) Then
				If ListItem.NotAllowed Is Nothing Then
					' After this the item always has a list, and codes are merged into it one by
					' one without duplicates.
					ListItem.NotAllowed = New ObsaTo.Core.APIUnorderedUniqueList(Of String)
				End If
				For NotAllowedIdx = 0 To NotAllowed.Count - 1
					If Not ListItem.NotAllowed.Contains(NotAllowed(NotAllowedIdx)) Then
						ListItem.NotAllowed.Add(NotAllowed(NotAllowedIdx))
					End If
				Next NotAllowedIdx
			End If

			ShowFixedHours = ListItem.FixedHours = 0 AndAlso FHGroups.Contains(PayGroupName)

			'Only rates the employee does not have yet
			NewRates = New List(Of frmImportExtraDetail.AltRate)
			For RateIdx = 0 To AltRates.Count - 1
				' The rate lookup goes through modAPIStaffListItem with the global pay levels and
				' auto-adjust settings. A result of 0 again means the rate is missing.
				If modAPIStaffListItem.GetAltHourlyRate(ListItem, AltRates(RateIdx).Name, Now, _comodFiles.PayLevels, _comodFiles.GarviDex, _comodFiles.PayLevelAutoAdjust, True, "") = 0 Then
					NewRates.Add(_comodMain.Clone(Of frmImportExtraDetail.AltRate)(AltRates(RateIdx)))
				End If
			Next RateIdx

			If ShowFixedHours OrElse NewRates.Count > 0 Then
				fr = New frmImportExtraDetail(modAPIStaffListItem.FullName(GROUPNAME, ListItem, False, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), True, False, False, False), PayrollCode, ShowFixedHours, NewRates, ListItem.PayGroup)
				fr.ShowDialog(parent)

				If fr.retCancelled Then
					Return False
				End If

				ListItem.FixedHours = fr.retFixedHours
				For RetIdx = 0 To fr.retAltRates.Count - 1
					modAPIStaffListItem.SetAltHourlyRate(ListItem, fr.retAltRates(RetIdx).Name, fr.retAltRates(RetIdx).Rate)
				Next RetIdx
			End If

			Return True

		End Function

		''' <summary>
		''' Linear search by Name. Returns the index of the first match, or -1 when no rate has that
		''' code.
		''' </summary>
		Private Function FindAltRate(ByVal RateCode As String, ByVal Rates As List(Of frmImportExtraDetail.AltRate)) As Integer

			For i As Integer = 0 To Rates.Count - 1
				If Rates(i).Name = RateCode Then
					Return i
				End If
			Next i

			Return -1

		End Function

		''' <summary>
		''' Returns the first custom accrual layout whose ProfileName equals the enum name and whose
		''' batch matches; an empty batch accepts any layout of that profile. Returns Nothing when
		''' nothing fits.
		''' </summary>
		Public Function LookupAccrualMapping(ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal PayGroupBatch As String) As clsGenericAccrImport.clsFileMapping

			Dim Mapping As clsGenericAccrImport.clsFileMapping = Nothing

			For Each Mapping In _comodFiles.GlobalSettings.ListOF_CustomAccrualImportLayout
				If Mapping.ProfileName = PayrollFormat.ToString() Then
					' With PayGroupBatch empty, the first layout for the format wins regardless of
					' its own batch.
					If Mapping.PayGroupBatch = PayGroupBatch Or PayGroupBatch = "" Then
						Return Mapping
					End If
				End If
			Next

			'Fall back to the mapping without a batch
			If PayrollFormat = modEnums.enmPayrollFormat.TABS Then
				If PayGroupBatch <> "" Then
					Return LookupAccrualMapping(PayrollFormat, "")
				End If
			End If

			Return Nothing

		End Function

		''' <summary>
		''' UseParallel chooses which settings collection is checked. Returns False as soon as any
		''' mapping has a non-empty MYOBAccrual value, and True when all are empty or the collection
		''' has no mappings.
		''' </summary>
		Public Function ValidateAccrualMappings(ByVal UseParallel As Boolean) As Boolean

			Dim MyobIdx As Integer
			Dim ParallelIdx As Integer

			If UseParallel Then
				For ParallelIdx = 0 To _comodFiles.GlobalSettings.Parallel.AccrualMappings.Count - 1
					If _comodFiles.GlobalSettings.Parallel.AccrualMappings(ParallelIdx).MYOBAccrual <> "" Then
						Return False
					End If
				Next ParallelIdx
			Else
				For MyobIdx = 0 To _comodFiles.GlobalSettings.MYOB.AccrualMappings.Count - 1
					If _comodFiles.GlobalSettings.MYOB.AccrualMappings(MyobIdx).MYOBAccrual <> "" Then
						Return False
					End If
				Next MyobIdx
			End If

			Return True

		End Function

	End Module

End Namespace

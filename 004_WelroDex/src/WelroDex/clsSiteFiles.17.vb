' Builds a v2 roster for a date range from a v1 roster, copying each day's shifts and their splits
' with remapped staff codes and start-time-ordered splits, along with the day's published flag and
' department notes and sales.
Imports C1.C1Pdf
Imports C1.C1Report
Imports Renci.SshNet
Imports System.Xml.Serialization
Imports ObsaTo.Core
Imports System.ServiceModel
Imports SolriNia

Namespace WelroDex
Partial Public Class clsSiteFiles


	Function _ConvertV1RostertoV2(v1Roster As SolriNia.Core.Roster, Startdate As Date, EndDate As Date) As Roster

		_ConvertV1RostertoV2 = New Roster(Startdate, EndDate)

		Dim FirstDate As Date = Startdate
		Dim CurDate As Date = Startdate
		' The loop runs once per v1 day, with dates counted from Startdate; if EndDate is
		' Startdate plus 2 and v1 holds 5 days, offsets 3 and 4 are skipped.
		For d As Integer = 0 To v1Roster.Days.Count - 1
			CurDate = FirstDate.AddDays(d)
			If CurDate > EndDate Then Continue For
			For s As Integer = 0 To v1Roster.Days(CurDate).Shifts.Count - 1
				Dim v1shift As SolriNia.Core.Shift = v1Roster.Days(CurDate).Shifts(s)
				Dim shift As New Roster.Shift()
				' Old staff codes are translated to new staff IDs rather than copied.
				shift.StaffCode = GetStaffIDFromOldCode(v1shift.StaffCode)
				For Each split As SolriNia.Core.Split In v1shift.Splits
					Dim newsplit As New Roster.Split()
					newsplit.Department = split.Department
					' The end type is converted by its underlying numeric value, so both enums
					' must share values.
					newsplit.EndShiftType = CType(split.EndShiftType, ShiftEndType)
					newsplit.EndTime = split.EndTime
					newsplit.StartTime = split.StartTime
					newsplit.Role = split.Role
					shift.Splits.Add(newsplit)
				Next
				' Splits are ordered by start time, whatever order v1 held them in.
				shift.Splits.Sort(Function(x, y) x.StartTime.CompareTo(y.StartTime))
				_ConvertV1RostertoV2.Days(CurDate).Shifts.Add(shift)
			Next

			' This is copied once per day, after the shift loop, so a day with no shifts keeps its
			' published flag and department info too.
			_ConvertV1RostertoV2.Days(CurDate).Published = v1Roster.Days(CurDate).Published

			Dim v1SD As SolriNia.Core.APIDictionaryList(Of String, SolriNia.Core.DeptInfo) = v1Roster.Days(CurDate).DepartmentInfo
			Dim v2SD As APIDictionaryList(Of String, ObsaTo.Core.Roster.DeptInfo) = _ConvertV1RostertoV2.Days(CurDate).DepartmentInfo

			' Keys are walked by index, and each key is looked up in the v2 department dictionary.
			For i As Integer = 0 To v1SD.Count - 1
				Dim key = v1SD.Keys(i)

				Dim sd = v1SD(key)
				v2SD(key).Notes = v1SD(key).Notes
				v2SD(key).OverrideActualSales = v1SD(key).OverrideActualSales
				v2SD(key).ProjectedSales = v1SD(key).ProjectedSales
			Next

			_ConvertV1RostertoV2.Days(CurDate).DepartmentInfo = v2SD
		Next

	End Function
End Class
End Namespace

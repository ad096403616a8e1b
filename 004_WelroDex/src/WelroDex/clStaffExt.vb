' Keeps per-staff extension records (departments, password, key tag ID) in the Items list and
' finds each one by scanning for its Code. Lookups on an unknown code return a fallback value.
' Setters and department adders create a new Entry on first use, so records appear only when
' something is stored for that code. When a staff member has no departments, department queries
' fall back to the first GarviDex department, or to the first Depts item in the list overload. The
' class also holds location abbreviations, non-payroll staff, a scanner counter and an audit
' object, which XML serialization writes under its own namespace.
Option Infer On
Imports System.Xml.Serialization

Namespace WelroDex
<Serializable()>
Partial Public Class clStaffExt
	Public Items As List(Of Entry)
	Public NonPayrollStaff As List(Of clNonPayroll)
	Public UseLocations As Boolean
	Public ShowLocAbbrev As Boolean
	Public NoInterSiteClocks As Boolean
	Public LocAbbrevs As List(Of clLocAbbrev)
	Public NextScannerID As Integer
	<XmlElement(Namespace:="AuditNS")>
	Public Audit As clAudit
	''' <summary>
	''' Every list and the audit object are created here, so the scanning members can read Count
	''' without null checks.
	''' </summary>
	Public Sub New()
		Items = New List(Of Entry)
		NonPayrollStaff = New List(Of clNonPayroll)
		LocAbbrevs = New List(Of clLocAbbrev)
		NextScannerID = 0
		Audit = New clAudit
	End Sub

	''' <summary>
	''' Returns the abbreviation of the first entry whose Name matches. An unknown name comes back
	''' unchanged, so a location with no abbreviation shows its full name.
	''' </summary>
	Default ReadOnly Property LocAbbrev(ByVal ForLocName As String) As String
		Get
			Dim i As Integer
			For i = 0 To LocAbbrevs.Count - 1
				If LocAbbrevs(i).Name = ForLocName Then
					Return LocAbbrevs(i).Abbrev
				End If
			Next i
			Return ForLocName
		End Get
	End Property

	''' <summary>
	''' Returns the index of the first entry with this code, or -1 when no entry has it.
	''' </summary>
	Public Function IndexOf(ByVal Code As String) As Integer
		For i As Integer = 0 To Items.Count - 1
			If Items(i).Code = Code Then
				Return i
			End If
		Next i
		Return -1
	End Function

	''' <summary>
	''' Checks every entry with a matching code, not just the first one. An unknown staff code gives
	''' False.
	''' </summary>
	Public Function InQualification(ByVal StaffCode As String, ByVal QualificationCode As String) As Boolean
		InQualification = False
		For i As Integer = 0 To Items.Count - 1
			If Items(i).Code = StaffCode Then
				For j As Integer = 0 To Items(i).EmployeeQualifications.Count - 1
					If Items(i).EmployeeQualifications(j).QualificationCode = QualificationCode Then
						Return True
					End If
				Next j
			End If
		Next i

	End Function

	''' <summary>
	''' Overwrites the departments of the first matching entry. If no entry matches, a new entry is
	''' added with Clone of the given list.
	''' </summary>
	Public Sub SetDepartments(ByVal StaffCode As String, ByVal Departments As List(Of String))
		For i As Integer = 0 To Items.Count - 1
			If Items(i).Code = StaffCode Then
				Items(i).Departments = Clone(Departments)
				Exit Sub
			End If
		Next i
		Dim NewItem As New Entry
		NewItem.Code = StaffCode
		NewItem.Departments = Clone(Departments)
		Items.Add(NewItem)
	End Sub

	''' <summary>
	''' The Contains check keeps one staff member's list free of duplicates. An unknown code gets a
	''' new entry holding only this department.
	''' </summary>
	Public Sub AddDepartment(ByVal StaffCode As String, ByVal Department As String)
		Dim i As Integer
		For i = 0 To Items.Count - 1
			If Items(i).Code = StaffCode Then
				If Not Items(i).Departments.Contains(Department) Then
					Items(i).Departments.Add(Department)
				End If
				Exit Sub
			End If
		Next i
		Dim NewItem As New Entry
		NewItem.Code = StaffCode
		NewItem.Departments.Add(Department)
		Items.Add(NewItem)
	End Sub

	''' <summary>
	''' Walks backwards so that RemoveAt does not shift indexes still to be visited, which removes
	''' every copy of the department. An unknown code changes nothing and creates no entry.
	''' </summary>
	Public Sub RemoveDepartment(ByVal StaffCode As String, ByVal Department As String)
		Dim i As Integer, j As Integer
		For i = 0 To Items.Count - 1
			If Items(i).Code = StaffCode Then
				For j = Items(i).Departments.Count - 1 To 0 Step -1
					If Items(i).Departments(j) = Department Then
						Items(i).Departments.RemoveAt(j)
					End If
				Next j
				Exit Sub
			End If
		Next i
	End Sub

	''' <summary>
	''' Merges without adding duplicates. For an unknown code, the new entry gets Clone of the whole
	''' input, including any duplicates it contains.
	''' </summary>
	Public Sub AddDepartments(ByVal StaffCode As String, ByVal Departments As List(Of String))
		For i As Integer = 0 To Items.Count - 1
			If Items(i).Code = StaffCode Then
				For j As Integer = 0 To Departments.Count - 1
					If Not Items(i).Departments.Contains(Departments(j)) Then
						Items(i).Departments.Add(Departments(j))
					End If
				Next j
				Exit Sub
			End If
		Next i
		Dim NewItem As New Entry
		NewItem.Code = StaffCode
		NewItem.Departments = Clone(Departments)
		Items.Add(NewItem)
	End Sub

	''' <summary>
	''' An unknown code reports True, the same as an entry with an empty list.
	''' </summary>
	Public Function NoDepartmentsAssigned(ByVal StaffCode As String) As Boolean
		NoDepartmentsAssigned = True
		For i As Integer = 0 To Items.Count - 1
			If Items(i).Code = StaffCode Then
				Return Items(i).Departments.Count = 0
			End If
		Next i
	End Function

	Public Function GetDepartments(ByVal StaffCode As String) As List(Of String)
		' Starts empty, so an unknown code returns an empty list unless the fallback below
		' applies.
		GetDepartments = New List(Of String)
		For i As Integer = 0 To Items.Count - 1
			If Items(i).Code = StaffCode Then
				GetDepartments = Clone(Items(i).Departments)
				Exit For
			End If
		Next i
		' Falls back to the first GarviDex department only when DepartmentOption is set. Otherwise
		' an employee with no departments gets an empty list.
		If GetDepartments.Count = 0 Then
			If GarviDex.DepartmentOption Then
				If GarviDex.Departments.Count > 0 Then
					GetDepartments.Add(GarviDex.Departments(0).Name)
				End If
				Exit Function
			End If
		End If
	End Function

	''' <summary>
	''' A staff code that has no entry, or whose entry lists no departments, counts as belonging to
	''' the first GarviDex department.
	''' </summary>
	Public Function IsInDepartment(ByVal StaffCode As String, ByVal Department As String) As Boolean
		Dim i As Integer
		For i = 0 To Items.Count - 1
			If Items(i).Code = StaffCode Then
				If Items(i).Departments.Count = 0 Then
					If GarviDex.Departments.Count > 0 Then
						Return Department = GarviDex.Departments(0).Name
					Else
						Return False
					End If
				Else
					Return Items(i).Departments.Contains(Department)
				End If
			End If
		Next i
		If GarviDex.Departments.Count > 0 Then
			Return Department = GarviDex.Departments(0).Name
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Returns True if any requested department is in the staff member's list. For example, a staff
	''' member in {A,B} queried with {C,B} gives True. The fallback here uses Depts.Items, not
	''' GarviDex.Departments.
	''' </summary>
	Public Function IsInDepartment(ByVal StaffCode As String, ByVal Departments As List(Of String)) As Boolean
		For i As Integer = 0 To Items.Count - 1
			If Items(i).Code = StaffCode Then
				If Items(i).Departments.Count = 0 Then
					If Depts.Items.Count > 0 Then
						Return Departments.Contains(Depts.Items(0).Name)
					Else
						Return False
					End If
				Else
					Dim Fnd As Boolean = False
					For j As Integer = 0 To Departments.Count - 1
						If Items(i).Departments.Contains(Departments(j)) Then
							Fnd = True
							Exit For
						End If
					Next j
					Return Fnd
				End If
			End If
		Next i
		If Depts.Items.Count > 0 Then
			Return Departments.Contains(Depts.Items(0).Name)
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' The first listed department is the default. An empty list or unknown code falls through to
	''' the first GarviDex department, then to "".
	''' </summary>
	Public Function GetDefaultDepartment(ByVal StaffCode As String) As String
		' A matching entry with no departments does not end the loop, so a later entry with the
		' same code can still supply a default.
		For i As Integer = 0 To Items.Count - 1
			If Items(i).Code = StaffCode Then
				If Items(i).Departments.Count > 0 Then
					Return Items(i).Departments(0)
				End If
			End If
		Next i
		If GarviDex.Departments.Count > 0 Then
			Return GarviDex.Departments(0).Name
		End If
		Return ""
	End Function

	''' <summary>
	''' Get returns "" for an unknown code. Set updates the first matching entry or adds a new one.
	''' </summary>
	Public Property Password(ByVal StaffCode As String) As String
		Get
			Dim i As Integer
			For i = 0 To Items.Count - 1
				If Items(i).Code = StaffCode Then
					Return Items(i).Password
				End If
			Next i
			Return ""
		End Get
		Set(ByVal value As String)
			Dim i As Integer
			For i = 0 To Items.Count - 1
				If Items(i).Code = StaffCode Then
					Items(i).Password = value
					Exit Property
				End If
			Next i
			Dim NewEntry As New Entry
			NewEntry.Code = StaffCode
			NewEntry.Password = value
			Items.Add(NewEntry)
		End Set
	End Property

	''' <summary>
	''' Returns the code of the first entry holding this tag, or "" when no entry holds it.
	''' </summary>
	Public Function StaffCodeWithKeyTagID(ByVal KeyTagID As Long) As String
		For i As Integer = 0 To Items.Count - 1
			If Items(i).KeyTagID = KeyTagID Then
				Return Items(i).Code
			End If
		Next i
		Return ""
	End Function

	Public Property KeyTagID(ByVal StaffCode As String) As Long
		Get
			For i As Integer = 0 To Items.Count - 1
				If Items(i).Code = StaffCode Then
					Return Items(i).KeyTagID
				End If
			Next i
			' An unknown code returns 0.
			Return 0
		End Get
		Set(ByVal value As Long)
			' Any other entry already holding the tag is cleared to 0, so each tag points to at
			' most one staff member. For example, if A holds 5, setting B to 5 leaves A at 0 and B
			' at 5. Clearing comes before assignment for each entry, so the target keeps the
			' value.
			Dim i As Integer
			Dim Fnd As Boolean = False
			For i = Items.Count - 1 To 0 Step -1
				If Items(i).KeyTagID = value Then
					Items(i).KeyTagID = 0
				End If
				If Items(i).Code = StaffCode Then
					Items(i).KeyTagID = value
					Fnd = True
				End If
			Next i
			If Not Fnd Then
				Dim NewItem As New Entry
				NewItem.Code = StaffCode
				NewItem.KeyTagID = value
				Items.Add(NewItem)
			End If
		End Set
	End Property
End Class
End Namespace

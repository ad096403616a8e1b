' Orders roster shifts for display through a comparer whose one Compare method switches on the
' module-level SortOrder value. Each sort mode builds a key for both shifts, usually from the
' first or last split or from a staff name produced by modAPIStaffListItem.FullName. When a
' shift's staff code is empty or missing from StaffItems, the key falls back to a fixed
' message-table prefix joined to the raw code. Compare only reads the shared state it depends on:
' SortOrder, StaffItems, SortKeys, Departments, Filter and the IncludeInactive, ShowTerminated and
' GroupByDepartment flags. That state must be set before a sort runs and must stay unchanged
' during it, or the ordering will be inconsistent.
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports ObsaTo.Core


Namespace WelroDex.RosterUtilsv2_0


Partial Module modAPIRosterv2_0

#Region "structure declarations"

#End Region

#Region "enumerations"

#End Region

#Region "constants"

#End Region

#Region "variable declarations"


#End Region

#Region "tests and fixes"

#End Region

#Region "data structure declarations"

#End Region

#Region "data structure functions"

#End Region


#Region "API function declarations"

#End Region
    Partial Private Class RosterShiftComparer
        Implements IComparer(Of Roster.Shift)

        ''' <summary>
        ''' Follows the IComparer contract: a negative result puts a before b, a positive result
        ''' puts b first, and zero means equal. Every Case branch assigns result exactly once. The
        ''' locals are declared once and reused across branches, so a branch must not rely on a
        ''' value left by another branch.
        ''' </summary>
        Public Function Compare(ByVal a As Roster.Shift, ByVal b As Roster.Shift) As Integer Implements System.Collections.Generic.IComparer(Of Roster.Shift).Compare

            Dim result As Integer

            Dim dt1, dt2 As Integer

            Dim payCode1, payCode2 As String
            Dim extPayCode1, extPayCode2 As String

            Dim chk1, chk2 As String

            Dim page1, page2 As String
            Dim role1, role2 As String
            Dim department1, department2 As String

            Dim ssn1, ssn2 As String

            Dim pdName1, pdName2 As String
            Dim rt1, rt2 As String
            Dim st1, st2 As String
            Dim chkFN1, chkFN2 As String

            Dim chkSurname1, chkSurname2 As String

            Dim chkName1, chkName2 As String

            Dim aliasName1, aliasName2 As String

            ' Any SortOrder value without its own Case uses the department-then-name ordering in
            ' Case Else.
            Select Case SortOrder

                Case enmRosterSort.FIRST_NAME_OR_DISPLAY_NAME

                    chk1 = a.StaffCode
                    ' The fallback key is kept when the code is empty or not in StaffItems. Such
                    ' shifts still get a fixed key made of the same prefix plus the staff code, so
                    ' they sort among themselves by code.
                    chkFN1 = StringTable.StringTable.GetMessageText(16318) & chk1

                    If chk1 <> "" AndAlso StaffItems.ContainsKey(chk1) Then

                        ' The first-name and surname modes differ only in the third FullName
                        ' argument: False here, True in SURNAME_OR_DISPLAY_NAME.
                        chkFN1 = modAPIStaffListItem.FullName(Filter, StaffItems(chk1), False, False, IncludeInactive, ShowTerminated, False, False, False, False)

                    End If

                    chk2 = b.StaffCode
                    chkFN2 = StringTable.StringTable.GetMessageText(16318) & chk2

                    If chk2 <> "" AndAlso StaffItems.ContainsKey(chk2) Then

                        chkFN2 = modAPIStaffListItem.FullName(Filter, StaffItems(chk2), False, False, IncludeInactive, ShowTerminated, False, False, False, False)

                    End If

                    ' String.Compare with two arguments uses the current culture, so the name
                    ' order can vary with the culture the process runs under.
                    result = String.Compare(chkFN1, chkFN2)

                Case enmRosterSort.SURNAME_OR_DISPLAY_NAME

                    chkName1 = a.StaffCode
                    chkSurname1 = StringTable.StringTable.GetMessageText(16318) & chkName1

                    If chkName1 <> "" AndAlso StaffItems.ContainsKey(chkName1) Then

                        ' The third argument is True here, unlike the False passed in the
                        ' FIRST_NAME_OR_DISPLAY_NAME branch.
                        chkSurname1 = modAPIStaffListItem.FullName(Filter, StaffItems(chkName1), True, False, IncludeInactive, ShowTerminated, False, False, False, False)

                    End If

                    chkName2 = b.StaffCode
                    chkSurname2 = StringTable.StringTable.GetMessageText(16318) & chkName2

                    If chkName2 <> "" AndAlso StaffItems.ContainsKey(chkName2) Then

                        chkSurname2 = modAPIStaffListItem.FullName(Filter, StaffItems(chkName2), True, False, IncludeInactive, ShowTerminated, False, False, False, False)

                    End If

                    result = String.Compare(chkSurname1, chkSurname2)

                Case enmRosterSort.ROSTER_BY_EMPLOYEE

                    ' A shift's position in the SortKeys list sets its order, and IndexOf returns
                    ' -1 for codes not in the list. Example: if SortKeys holds "B" then "A", B
                    ' gets 0 and A gets 1, so B comes first. A code "C" gets -1 and goes after
                    ' both.
                    dt1 = SortKeys.IndexOf(a.StaffCode)
                    dt2 = SortKeys.IndexOf(b.StaffCode)

                    ' This test comes first, so two codes that are both absent (both -1) count as
                    ' equal rather than being pushed apart by the -1 branches.
                    If dt1 = dt2 Then

                        result = 0

                    ElseIf dt1 = -1 Then

                        result = 1

                    ElseIf dt2 = -1 Then

                        result = -1

                    Else

                        result = dt1.CompareTo(dt2)

                    End If

                Case enmRosterSort.PAYROLL_CODE

                    ' The external payroll codes stay empty when the staff code is not found, so
                    ' ComparePayrollCodes then receives an empty string and the fallback name.
                    extPayCode1 = ""
                    extPayCode2 = ""

                    payCode1 = a.StaffCode
                    chk1 = StringTable.StringTable.GetMessageText(16318) & payCode1

                    If payCode1 <> "" AndAlso StaffItems.ContainsKey(payCode1) Then

                        extPayCode1 = StaffItems(payCode1).ExternalPayrollCode
                        ' Here the third FullName argument is Not GroupByDepartment, so the
                        ' grouping flag decides which name form is compared.
                        chk1 = modAPIStaffListItem.FullName(Filter, StaffItems(payCode1), Not GroupByDepartment, False, IncludeInactive, ShowTerminated, False, False, False, False)

                    End If

                    payCode2 = b.StaffCode
                    chk2 = StringTable.StringTable.GetMessageText(16318) & payCode2

                    If payCode2 <> "" AndAlso StaffItems.ContainsKey(payCode2) Then

                        extPayCode2 = StaffItems(payCode2).ExternalPayrollCode
                        chk2 = modAPIStaffListItem.FullName(Filter, StaffItems(payCode2), Not GroupByDepartment, False, IncludeInactive, ShowTerminated, False, False, False, False)

                    End If

                    ' ComparePayrollCodes receives both names and both external codes and alone
                    ' decides the result for this mode.
                    result = ComparePayrollCodes(chk1, chk2, extPayCode1, extPayCode2)

                Case enmRosterSort.DEPARTMENT_CUSTOM

                    ' A shift's department is taken from its first split only. A shift with no
                    ' splits uses an empty department, which is not in Departments.Items and so
                    ' gets DisplayIndex -1.
                    If a.Splits.Count > 0 Then

                        department1 = a.Splits(0).Department

                    Else

                        department1 = ""

                    End If

                    If b.Splits.Count > 0 Then

                        department2 = b.Splits(0).Department

                    Else

                        department2 = ""

                    End If

                    ' Departments not in Departments.Items get -1, placing them before any
                    ' department whose DisplayIndex is zero or more. Two different unknown
                    ' departments both get -1 and are then ordered by department name.
                    dt1 = -1

                    If Departments.Items.ContainsKey(department1) Then

                        dt1 = Departments.Items(department1).DisplayIndex

                    End If

                    dt2 = -1

                    If Departments.Items.ContainsKey(department2) Then

                        dt2 = Departments.Items(department2).DisplayIndex

                    End If

                    ' Names break ties only when the department strings match exactly. Two
                    ' departments with the same DisplayIndex are ordered by department name.
                    If department1 = department2 Then

                        payCode1 = a.StaffCode
                        chk1 = StringTable.StringTable.GetMessageText(16318) & payCode1

                        If payCode1 <> "" AndAlso StaffItems.ContainsKey(payCode1) Then

                            ' The fourth FullName argument is True in the department and role
                            ' modes, but False in the payroll and name modes.
                            chk1 = modAPIStaffListItem.FullName(Filter, StaffItems(payCode1), Not GroupByDepartment, True, IncludeInactive, ShowTerminated, False, False, False, False)

                        End If

                        payCode2 = b.StaffCode
                        chk2 = StringTable.StringTable.GetMessageText(16318) & payCode2

                        If payCode2 <> "" AndAlso StaffItems.ContainsKey(payCode2) Then

                            chk2 = modAPIStaffListItem.FullName(Filter, StaffItems(payCode2), Not GroupByDepartment, True, IncludeInactive, ShowTerminated, False, False, False, False)

                        End If

                        result = String.Compare(chk1, chk2)

                    Else

                        result = dt1.CompareTo(dt2)

                        ' CompareOrdinal compares character codes, so upper-case letters sort
                        ' before lower-case ones. Example: "Ward" comes before "annex" even though
                        ' a culture-aware compare would reverse them.
                        If result = 0 Then result = String.CompareOrdinal(department1, department2)

                    End If

                Case enmRosterSort.DEPARTMENT_ALPHA

                    If a.Splits.Count > 0 Then

                        department1 = a.Splits(0).Department

                    Else

                        department1 = ""

                    End If

                    If b.Splits.Count > 0 Then

                        department2 = b.Splits(0).Department

                    Else

                        department2 = ""

                    End If

                    ' Alphabetical department mode ignores DisplayIndex. Shifts in the same
                    ' department are ordered by staff name, and different departments by a
                    ' culture-aware compare of the department strings.
                    If department1 = department2 Then

                        payCode1 = a.StaffCode
                        chk1 = StringTable.StringTable.GetMessageText(16318) & payCode1

                        If payCode1 <> "" AndAlso StaffItems.ContainsKey(payCode1) Then

                            chk1 = modAPIStaffListItem.FullName(Filter, StaffItems(payCode1), Not GroupByDepartment, True, IncludeInactive, ShowTerminated, False, False, False, False)

                        End If

                        payCode2 = b.StaffCode
                        chk2 = StringTable.StringTable.GetMessageText(16318) & payCode2

                        If payCode2 <> "" AndAlso StaffItems.ContainsKey(payCode2) Then

                            chk2 = modAPIStaffListItem.FullName(Filter, StaffItems(payCode2), Not GroupByDepartment, True, IncludeInactive, ShowTerminated, False, False, False, False)

                        End If

                        result = String.Compare(chk1, chk2)

                    Else

                        result = department1.CompareTo(department2)

                    End If

                Case enmRosterSort.START_TIME

                    ' Shifts with no splits have no start time, so they are placed after every
                    ' shift that has one. Two such shifts count as equal.
                    If a.Splits.Count = 0 AndAlso b.Splits.Count = 0 Then

                        result = 0

                    ElseIf a.Splits.Count = 0 Then

                        result = 1

                    ElseIf b.Splits.Count = 0 Then

                        result = -1

                    Else

                        result = a.Splits(0).StartTime.CompareTo(b.Splits(0).StartTime)

                    End If

                Case enmRosterSort.END_TIME

                    If a.Splits.Count = 0 AndAlso b.Splits.Count = 0 Then

                        result = 0

                    ElseIf a.Splits.Count = 0 Then

                        result = 1

                    ElseIf b.Splits.Count = 0 Then

                        result = -1

                    Else

                        ' The end time is read from the last split, so a shift with several splits
                        ' sorts by when its final split ends, not its first.
                        result = a.Splits(a.Splits.Count - 1).EndTime.CompareTo(b.Splits(b.Splits.Count - 1).EndTime)

                    End If

                Case enmRosterSort.ROLE

                    Dim sibRec As Integer
                    Dim cpRec As Integer

                    ' The returned value is used as an index into Splits, but only when the shift
                    ' has at least one split. A shift with no splits keeps an empty role and a
                    ' fixed message-table department.
                    sibRec = FindFirstNonEmptyRoleIndex(a)

                    role1 = ""
                    page1 = StringTable.StringTable.GetMessageText(643866)

                    If a.Splits.Count > 0 Then

                        role1 = a.Splits(sibRec).Role
                        page1 = a.Splits(sibRec).Department

                    End If

                    cpRec = FindFirstNonEmptyRoleIndex(b)

                    role2 = ""
                    page2 = StringTable.StringTable.GetMessageText(643866)

                    If b.Splits.Count > 0 Then

                        role2 = b.Splits(cpRec).Role
                        page2 = b.Splits(cpRec).Department

                    End If

                    ' Equal roles, including two empty ones, fall back to one joined string of
                    ' role, department and name with a fixed separator. Ties on role are therefore
                    ' broken by department and then by staff name. Example: two "Nurse" shifts in
                    ' departments "A" and "B" put the "A" shift first.
                    If role1 = role2 Then

                        ssn1 = a.StaffCode
                        pdName1 = StringTable.StringTable.GetMessageText(16318) & ssn1

                        If ssn1 <> "" AndAlso StaffItems.ContainsKey(ssn1) Then

                            pdName1 = modAPIStaffListItem.FullName(Filter, StaffItems(ssn1), Not GroupByDepartment, True, IncludeInactive, ShowTerminated, False, False, False, False)

                        End If

                        ssn2 = b.StaffCode
                        pdName2 = StringTable.StringTable.GetMessageText(16318) & ssn2

                        If ssn2 <> "" AndAlso StaffItems.ContainsKey(ssn2) Then

                            pdName2 = modAPIStaffListItem.FullName(Filter, StaffItems(ssn2), Not GroupByDepartment, True, IncludeInactive, ShowTerminated, False, False, False, False)

                        End If

                        result = String.Compare(role1 & StringTable.StringTable.GetMessageText(1013506) & page1 & StringTable.StringTable.GetMessageText(1013506) & pdName1, _
                                                role2 & StringTable.StringTable.GetMessageText(1013506) & page2 & StringTable.StringTable.GetMessageText(1013506) & pdName2)

                    ElseIf role1 = "" Then

                        result = 1

                    ElseIf role2 = "" Then

                        result = -1

                    Else

                        result = String.Compare(role1, role2)

                    End If

                Case enmRosterSort.START_TIME_ROLE_EMPNAME

                    st1 = ""
                    st2 = ""

                    ' This mode builds one string key per shift: the formatted start time, a
                    ' separator, the role, another separator, then the staff name. A shift with no
                    ' splits (or no shift) uses a fixed message text in place of time and role.
                    If a Is Nothing OrElse a.Splits.Count = 0 Then

                        st1 = StringTable.StringTable.GetMessageText(1013522)

                    Else

                        ' Start times are compared as formatted text, so their order is the text
                        ' order of whatever format the message table supplies.
                        st1 = a.Splits(0).StartTime.ToString(StringTable.StringTable.GetMessageText(67500))
                        ' The role is joined to a fixed message text, and Left keeps only the
                        ' first 20 characters. This holds the role segment to at most 20
                        ' characters before the next separator.
                        st1 = st1 & StringTable.StringTable.GetMessageText(33444) & Left(a.Splits(0).Role & StringTable.StringTable.GetMessageText(1013536), 20)

                    End If

                    If b Is Nothing OrElse b.Splits.Count = 0 Then

                        st2 = StringTable.StringTable.GetMessageText(1013522)

                    Else

                        st2 = b.Splits(0).StartTime.ToString(StringTable.StringTable.GetMessageText(67500))
                        st2 = st2 & StringTable.StringTable.GetMessageText(33444) & Left(b.Splits(0).Role & StringTable.StringTable.GetMessageText(1013536), 20)

                    End If

                    rt1 = a.StaffCode
                    aliasName1 = StringTable.StringTable.GetMessageText(16318) & rt1

                    If b IsNot Nothing AndAlso rt1 <> "" AndAlso StaffItems.ContainsKey(rt1) Then

                        aliasName1 = modAPIStaffListItem.FullName(Filter, StaffItems(rt1), Not GroupByDepartment, True, IncludeInactive, ShowTerminated, False, False, False, False)

                    End If

                    rt2 = b.StaffCode
                    aliasName2 = StringTable.StringTable.GetMessageText(16318) & rt2

                    If a IsNot Nothing AndAlso rt2 <> "" AndAlso StaffItems.ContainsKey(rt2) Then

                        aliasName2 = modAPIStaffListItem.FullName(Filter, StaffItems(rt2), Not GroupByDepartment, True, IncludeInactive, ShowTerminated, False, False, False, False)

                    End If

                    ' Appending the name last means it only decides the order when the time and
                    ' role segments match.
                    st1 = st1 & StringTable.StringTable.GetMessageText(33444) & aliasName1
                    st2 = st2 & StringTable.StringTable.GetMessageText(33444) & aliasName2

                    ' CompareTo on strings is culture-aware, like String.Compare in the other
                    ' branches.
                    result = st1.CompareTo(st2)

                Case Else

                    ' This fallback repeats DEPARTMENT_ALPHA. Both String.Compare and
                    ' String.CompareTo compare culture-aware, so an unlisted SortOrder orders the
                    ' same way as that mode.
                    If a.Splits.Count > 0 Then

                        department1 = a.Splits(0).Department

                    Else

                        department1 = ""

                    End If

                    If b.Splits.Count > 0 Then

                        department2 = b.Splits(0).Department

                    Else

                        department2 = ""

                    End If

                    If department1 = department2 Then

                        payCode1 = a.StaffCode
                        chk1 = StringTable.StringTable.GetMessageText(16318) & payCode1

                        If payCode1 <> "" AndAlso StaffItems.ContainsKey(payCode1) Then

                            chk1 = modAPIStaffListItem.FullName(Filter, StaffItems(payCode1), Not GroupByDepartment, True, IncludeInactive, ShowTerminated, False, False, False, False)

                        End If

                        payCode2 = b.StaffCode
                        chk2 = StringTable.StringTable.GetMessageText(16318) & payCode2

                        If payCode2 <> "" AndAlso StaffItems.ContainsKey(payCode2) Then

                            chk2 = modAPIStaffListItem.FullName(Filter, StaffItems(payCode2), Not GroupByDepartment, True, IncludeInactive, ShowTerminated, False, False, False, False)

                        End If

                        result = String.Compare(chk1, chk2)

                    Else

                        result = String.Compare(department1, department2)

                    End If

            End Select

            ' This is the only exit. Every SortOrder value reaches it with result set by exactly
            ' one branch.
            Return result

        End Function

    End Class
End Module
End Namespace

' Builds a per-staff, per-day table of paid time for a timesheet period and answers minute totals
' from it. Fill merges roster splits with submitted paid splits and appends the result to Rows
' through AddIfNew. Each day comes from the submitted data once it counts as confirmed, and from
' the roster otherwise. Each clRow always holds fourteen clDay slots, but only days 0 to 6 are
' filled unless FortnightlyTimesheet is set. Every total is a plain sum of split Span.Minutes,
' filtered by whether a split has a role, which roles are listed and which department it belongs
' to.
Imports WLP = WelroDex.clPaySpread

Namespace WelroDex
Public Class clPaySpread

    ''' <summary>
    ''' Fill only appends to this collection and never clears it, so a second Fill on the same
    ''' instance adds its splits on top of the first.
    ''' </summary>
    Public Rows As New clRows

    ''' <summary>
    ''' One row per staff code is expected, and lookups by staff code return the first matching row.
    ''' </summary>
    <Serializable> Class clRows : Inherits List(Of clRow)

        Public Function AddIfNew(StaffCode As String) As WLP.clRow

            ' An empty StaffCode skips the search, so every call with an empty code appends a
            ' fresh row instead of reusing one. Under VB string comparison a Nothing code behaves
            ' the same way.
            If StaffCode <> "" Then
                For I As Integer = 0 To Me.Count - 1
                    If Me.Item(I).StaffCode = StaffCode Then Return Me.Item(I)
                Next
            End If
            Dim objRow As New WLP.clRow(StaffCode)
            Me.Add(objRow)
            Return objRow

        End Function

        Public Function IndexOf(StaffCode As String) As Integer

            ' Returns the position of the first row whose StaffCode matches, or -1 when none does.
            ' The properties at the end of the class read -1 as not found.
            IndexOf = -1
            For I As Integer = 0 To Me.Count - 1
                If Me.Item(I).StaffCode = StaffCode Then Return I
            Next

        End Function

    End Class

    <Serializable> Class clRow

        Public StaffCode As String
        Public Days() As WLP.clDay
        Public Sub New(StaffCode As String)

            ' Days is always sized to fourteen entries, indexed 0 to 13, whether the timesheet is
            ' weekly or fortnightly. Each day starts with an empty split list.
            ReDim Days(13)
            For Day As Integer = 0 To 13
                Days(Day) = New WLP.clDay
            Next
            Me.StaffCode = StaffCode

        End Sub

        ''' <summary>
        ''' Result item for GetAllDeptMins: one department and its summed minutes for a single day.
        ''' </summary>
        <Serializable> Class DeptMins
            Public Department As String
            Public Minutes As Integer
        End Class
        ''' <summary>
        ''' Groups one day's splits by Department in order of first appearance and sums their
        ''' minutes, while outTotalMinutes receives the sum across all splits. For splits Kitchen
        ''' 60, Bar 30, Kitchen 15 the list is Kitchen 75, Bar 30 and the total is 105. A DayIndex
        ''' outside 0 to 13 raises an index error.
        ''' </summary>
        Public Function GetAllDeptMins(DayIndex As Integer, ByRef outTotalMinutes As Integer) As List(Of DeptMins)

            GetAllDeptMins = New List(Of DeptMins)
            outTotalMinutes = 0
            For I As Integer = 0 To Me.Days(DayIndex).Splits.Count - 1
                Dim objSplit As clPaySpread.clSplit = Me.Days(DayIndex).Splits.Item(I)
                outTotalMinutes += objSplit.Span.Minutes
                Dim blnFound As Boolean = False
                ' A department is added only when it is not already present, so at most one entry
                ' can match here.
                For J As Integer = 0 To GetAllDeptMins.Count - 1
                    If GetAllDeptMins.Item(J).Department = objSplit.Department Then
                        blnFound = True
                        GetAllDeptMins.Item(J).Minutes += objSplit.Span.Minutes
                    End If
                Next
                If Not blnFound Then
                    Dim objDeptMins As New clPaySpread.clRow.DeptMins
                    objDeptMins.Department = objSplit.Department
                    objDeptMins.Minutes += objSplit.Span.Minutes
                    GetAllDeptMins.Add(objDeptMins)
                End If

                objSplit = Nothing
            Next

        End Function

        ''' <summary>
        ''' Counts days whose total split minutes are above zero. A day holding only zero-minute
        ''' splits is not counted.
        ''' </summary>
        Public Function DaysWorked() As Integer

            Dim intDayIndex As Integer
            DaysWorked = 0
            For intDayIndex = 0 To 13
                If Me.Days(intDayIndex).Minutes > 0 Then DaysWorked += 1
            Next

        End Function

        ''' <summary>
        ''' Counts days with positive minutes in splits that carry a role.
        ''' </summary>
        Public Function DaysInARole() As Integer

            DaysInARole = 0
            For intDayIndex As Integer = 0 To 13
                If Me.Days(intDayIndex).RoleMinutes > 0 Then DaysInARole += 1
            Next

        End Function

        ''' <summary>
        ''' Same count, but splits whose role is listed in ExceptForRoles are ignored.
        ''' </summary>
        Public Function DaysInARole(ExceptForRoles As List(Of String)) As Integer

            DaysInARole = 0
            For intDayIndex As Integer = 0 To 13
                If Me.Days(intDayIndex).RoleMinutes(ExceptForRoles) > 0 Then DaysInARole += 1
            Next

        End Function

        ''' <summary>
        ''' A day counts when its role minutes differ from its total minutes, which happens only
        ''' when its roleless splits sum to something other than zero. For 240 role minutes and 60
        ''' roleless minutes, 240 differs from 300, so the day counts.
        ''' </summary>
        Public Function DaysWithAtLeastOneSplitNotInARole() As Integer

            DaysWithAtLeastOneSplitNotInARole = 0
            For intDayIndex As Integer = 0 To 13
                If Me.Days(intDayIndex).RoleMinutes <> Me.Days(intDayIndex).Minutes Then DaysWithAtLeastOneSplitNotInARole += 1
            Next

        End Function

        ''' <summary>
        ''' Here splits in a listed role are treated like roleless ones, so a day also counts when
        ''' its listed-role minutes are nonzero.
        ''' </summary>
        Public Function DaysWithAtLeastOneSplitNotInARole(ExceptForRoles As List(Of String)) As Integer

            DaysWithAtLeastOneSplitNotInARole = 0
            For intDayIndex As Integer = 0 To 13
                If Me.Days(intDayIndex).RoleMinutes(ExceptForRoles) <> Me.Days(intDayIndex).Minutes Then DaysWithAtLeastOneSplitNotInARole += 1
            Next

        End Function

        ''' <summary>
        ''' Counts days where roleless splits plus splits in a listed role sum above zero. Splits in
        ''' any other role are ignored.
        ''' </summary>
        Public Function DaysWorked(RolesToInclude As List(Of String)) As Integer

            DaysWorked = 0
            For intDayIndex As Integer = 0 To 13
                If Me.Days(intDayIndex).Minutes(RolesToInclude) > 0 Then DaysWorked += 1
            Next

        End Function

        ''' <summary>
        ''' This and the totals below each add the matching clDay method over all fourteen days.
        ''' Days never filled hold no splits and add nothing.
        ''' </summary>
        Public Function Minutes() As Integer

            Minutes = 0
            For intDayIndex As Integer = 0 To 13
                Minutes += Me.Days(intDayIndex).Minutes
            Next

        End Function

        Public Function MinutesInARole() As Integer

            MinutesInARole = 0
            For intDayIndex As Integer = 0 To 13
                MinutesInARole += Me.Days(intDayIndex).MinutesInARole
            Next

        End Function

        Public Function MinutesInARole(RolesToInclude As List(Of String)) As Integer

            MinutesInARole = 0
            For intDayIndex As Integer = 0 To 13
                MinutesInARole += Me.Days(intDayIndex).MinutesInARole(RolesToInclude)
            Next

        End Function

        Public Function MinutesInARoleExcept(ExceptForRoles As List(Of String)) As Integer

            MinutesInARoleExcept = 0
            For intDayIndex As Integer = 0 To 13
                MinutesInARoleExcept += Me.Days(intDayIndex).MinutesInARoleExcept(ExceptForRoles)
            Next

        End Function

        ''' <summary>
        ''' Sums each day's minutes for splits whose role appears in RolesToAddOnTopOfSalary.
        ''' </summary>
        Public Function MinutesOnTopOfSalary(RolesToAddOnTopOfSalary As List(Of String)) As Integer

            MinutesOnTopOfSalary = 0
            For intDayIndex As Integer = 0 To 13
                MinutesOnTopOfSalary += Me.Days(intDayIndex).MinutesOnTopOfSalary(RolesToAddOnTopOfSalary)
            Next

        End Function

        Public Function MinutesNotInARole() As Integer

            MinutesNotInARole = 0
            For intDayIndex As Integer = 0 To 13
                MinutesNotInARole += Me.Days(intDayIndex).MinutesNotInARole
            Next

        End Function

        ''' <summary>
        ''' Sums each day's roleless minutes plus the minutes of splits whose role is listed.
        ''' </summary>
        Public Function MinutesNotInARole(ExceptForRoles As List(Of String)) As Integer

            MinutesNotInARole = 0
            For intDayIndex As Integer = 0 To 13
                MinutesNotInARole += Me.Days(intDayIndex).MinutesNotInARole(ExceptForRoles)
            Next

        End Function

        Public Function RoleMinutes() As Integer

            RoleMinutes = 0
            For intDayIndex As Integer = 0 To 13
                RoleMinutes += Me.Days(intDayIndex).RoleMinutes
            Next

        End Function

        ''' <summary>
        ''' Uses the excluding overload of clDay.RoleMinutes, so it gives the same sum as
        ''' MinutesInARoleExcept.
        ''' </summary>
        Public Function RoleMinutesExcept(ExceptForRoles As List(Of String)) As Integer

            RoleMinutesExcept = 0
            For intDayIndex As Integer = 0 To 13
                RoleMinutesExcept += Me.Days(intDayIndex).RoleMinutes(ExceptForRoles)
            Next

        End Function

        Public Function Minutes(RolesToInclude As List(Of String)) As Integer

            Minutes = 0
            For intDayIndex As Integer = 0 To 13
                Minutes += Me.Days(intDayIndex).Minutes(RolesToInclude)
            Next

        End Function

        ''' <summary>
        ''' Summed over all fourteen days. MinutesForStaffMemberInDepartment uses it for one row,
        ''' and MinutesForDepartment uses it across all rows.
        ''' </summary>
        Public Function Minutes(ForDepartment As String, RolesToInclude As List(Of String)) As Integer

            Minutes = 0
            For intDayIndex As Integer = 0 To 13
                Minutes += Me.Days(intDayIndex).Minutes(ForDepartment, RolesToInclude)
            Next

        End Function

    End Class

    <Serializable> Class clDay

        ''' <summary>
        ''' Created in the constructor, so a new day sums to zero in every method.
        ''' </summary>
        Public Splits As List(Of WLP.clSplit)

        Public Function Minutes() As Integer

            Minutes = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                Minutes += Me.Splits.Item(I).Span.Minutes
            Next

        End Function

        Public Function RoleMinutes() As Integer

            RoleMinutes = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                If Me.Splits.Item(I).RoleType <> "" Then RoleMinutes += Me.Splits.Item(I).Span.Minutes
            Next

        End Function

        ''' <summary>
        ''' ExceptForRoles must not be Nothing when any split has a role, since Contains is called
        ''' on it.
        ''' </summary>
        Public Function RoleMinutes(ExceptForRoles As List(Of String)) As Integer

            RoleMinutes = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                With Me.Splits.Item(I)
                    If .RoleType <> "" Then
                        If Not ExceptForRoles.Contains(.RoleType) Then RoleMinutes += .Span.Minutes
                    End If
                End With
            Next

        End Function

        ''' <summary>
        ''' Computes the same sum as RoleMinutes: minutes of splits whose RoleType is not empty.
        ''' </summary>
        Public Function MinutesInARole() As Integer

            MinutesInARole = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                If Me.Splits.Item(I).RoleType <> "" Then MinutesInARole += Me.Splits.Item(I).Span.Minutes
            Next

        End Function

        Public Function MinutesInARole(RolesToInclude As List(Of String)) As Integer

            MinutesInARole = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                With Me.Splits.Item(I)
                    If .RoleType <> "" Then
                        If RolesToInclude.Contains(.RoleType) Then MinutesInARole += .Span.Minutes
                    End If
                End With
            Next

        End Function

        Public Function MinutesInARoleExcept(ExceptForRoles As List(Of String)) As Integer

            MinutesInARoleExcept = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                With Me.Splits.Item(I)
                    If .RoleType <> "" Then
                        If Not ExceptForRoles.Contains(.RoleType) Then MinutesInARoleExcept += .Span.Minutes
                    End If
                End With
            Next

        End Function

        Public Function MinutesOnTopOfSalary(RolesToAddOnTopOfSalary As List(Of String)) As Integer

            MinutesOnTopOfSalary = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                With Me.Splits.Item(I)
                    ' No separate test for an empty role is made here, unlike the other role
                    ' filters. A roleless split counts only if the list itself holds an empty
                    ' string, and Contains compares strings case-sensitively.
                    If RolesToAddOnTopOfSalary.Contains(.RoleType) Then MinutesOnTopOfSalary += .Span.Minutes
                End With
            Next

        End Function

        Public Function MinutesNotInARole() As Integer

            MinutesNotInARole = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                If Me.Splits.Item(I).RoleType = "" Then MinutesNotInARole += Me.Splits.Item(I).Span.Minutes
            Next

        End Function

        ''' <summary>
        ''' Counts roleless splits plus splits whose role is listed. Splits in any other role are
        ''' left out.
        ''' </summary>
        Public Function MinutesNotInARole(ExceptForRoles As List(Of String)) As Integer

            MinutesNotInARole = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                With Me.Splits.Item(I)
                    ' For the same list, this plus MinutesInARoleExcept equals Minutes(). A split
                    ' with a non-empty role in the list lands here, and one whose role is not
                    ' listed lands there.
                    If .RoleType = "" OrElse ExceptForRoles.Contains(.RoleType) Then MinutesNotInARole += .Span.Minutes
                End With
            Next

        End Function

        ''' <summary>
        ''' Roleless splits plus splits whose role is not listed. With the same list, this and
        ''' MinutesInARole(list) add up to Minutes(). For splits roleless 30, A 60 and B 90 with
        ''' list {A}, this gives 120 and MinutesInARole gives 60.
        ''' </summary>
        Public Function MinutesExcept(ExceptForRoles As List(Of String)) As Integer

            MinutesExcept = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                With Me.Splits.Item(I)
                    If .RoleType = "" OrElse Not ExceptForRoles.Contains(.RoleType) Then MinutesExcept += .Span.Minutes
                End With
            Next

        End Function

        ''' <summary>
        ''' Roleless splits always count, and a split with a role counts only when that role is
        ''' listed. With an empty list this equals MinutesNotInARole().
        ''' </summary>
        Public Function Minutes(RolesToInclude As List(Of String)) As Integer

            Minutes = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                With Me.Splits.Item(I)
                    If .RoleType = "" OrElse RolesToInclude.Contains(.RoleType) Then Minutes += .Span.Minutes
                End With
            Next

        End Function

        ''' <summary>
        ''' Applies the role filter of Minutes(RolesToInclude) first, then keeps only splits in
        ''' ForDepartment. An empty ForDepartment keeps every department.
        ''' </summary>
        Public Function Minutes(ForDepartment As String, RolesToInclude As List(Of String)) As Integer

            Minutes = 0
            For I As Integer = 0 To Me.Splits.Count - 1
                With Me.Splits.Item(I)
                    If .RoleType = "" OrElse RolesToInclude.Contains(.RoleType) Then
                        If ForDepartment = "" OrElse .Department = ForDepartment Then Minutes += .Span.Minutes
                    End If
                End With
            Next

        End Function

        Public Sub New()

            Me.Splits = New List(Of WLP.clSplit)

        End Sub

    End Class

    <Serializable> Class clSplit

        Public RoleType As String
        Public Span As clPeriod
        Public Department As String

        Public Sub New(Span As clPeriod, Optional RoleType As String = "", Optional Department As String = "")

            ' Stores a new clPeriod built from the argument rather than the caller's instance.
            ' RoleType and Department default to empty strings, which the role filters treat as
            ' roleless.
            Me.Span = New clPeriod(Span)
            Me.RoleType = RoleType
            Me.Department = Department

        End Sub

    End Class

    ''' <summary>
    ''' Days in range that are not confirmed take the rostered splits, and confirmed days take the
    ''' submitted paid splits. When Roster is Nothing, every day comes from Submitted. Submitted
    ''' must not be Nothing, since both passes read it.
    ''' </summary>
    Private Sub FillFromRosterAndSubmitted(Roster As clRoster, Submitted As clSubmitted)

        If Roster IsNot Nothing Then

            ' The range is 0 to 13 for a fortnightly timesheet and 0 to 6 otherwise. Later days
            ' stay empty.
            For intDayIndex As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)

                If Not Submitted.DayIsConfirmed(intDayIndex) Then

                    For intRowIndex As Integer = 0 To Roster.Days(intDayIndex).Rows.Count - 1

                        With Roster.Days(intDayIndex).Rows.Item(intRowIndex)
                            ' Roster rows with an empty staff code each get a separate new row
                            ' from AddIfNew.
                            Dim objRow As clRow = Me.Rows.AddIfNew(.StaffCode)
                            For intSplitIndex As Integer = 0 To .Splits.Count - 1
                                objRow.Days(intDayIndex).Splits.Add(New clSplit(.Splits.Item(intSplitIndex).Span, .Splits.Item(intSplitIndex).RoleType, .Splits.Item(intSplitIndex).Department))
                            Next
                        End With

                    Next

                End If

            Next

        End If

        ' This pass runs after the roster pass, so staff first seen in the roster come earlier in
        ' Rows. The two passes fill different days, so no day gets both sources.
        For intSubmittedRowIndex As Integer = 0 To Submitted.Rows.Count - 1

            For intDayIndex As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))

                If Roster Is Nothing OrElse Submitted.DayIsConfirmed(intDayIndex) Then

                    For intPaidSplitIndex As Integer = 0 To Submitted.Rows.Item(intSubmittedRowIndex).Days(intDayIndex).PaidSplits.Count - 1
                        ' Paid splits with zero or negative minutes are skipped. A confirmed day
                        ' with no positive splits therefore ends up empty instead of falling back
                        ' to the roster.
                        If Submitted.Rows.Item(intSubmittedRowIndex).Days(intDayIndex).PaidSplits.Item(intPaidSplitIndex).Span.Minutes > 0 Then
                            Dim objRow As clRow = Me.Rows.AddIfNew(Submitted.Rows.Item(intSubmittedRowIndex).StaffCode)
                            With Submitted.Rows.Item(intSubmittedRowIndex).Days(intDayIndex).PaidSplits.Item(intPaidSplitIndex)
                                objRow.Days(intDayIndex).Splits.Add(New clSplit(.Span, .RoleType, .Department))
                            End With
                        End If
                    Next

                End If

            Next

        Next

    End Sub

    ''' <summary>
    ''' Merges roster and submitted data into Rows in one of three ways, appending rather than
    ''' clearing. With department-level confirmation off, or every day confirmed, it defers to
    ''' FillFromRosterAndSubmitted. With a roster, it decides confirmation per staff member and day
    ''' from their departments. Without a roster, it takes every day from Submitted.
    ''' </summary>
    Public Sub Fill(Roster As clRoster, Submitted As clSubmitted)

        Dim StaffCode As String

        If Not _comodFiles.GarviDex.EndOfDayByDepartment OrElse Submitted.AllDaysConfirmed Then
            FillFromRosterAndSubmitted(Roster, Submitted)
            Exit Sub
        End If

        ' Reached only when some day is unconfirmed and department-level confirmation is on.
        If Roster IsNot Nothing AndAlso Not Submitted.AllDaysConfirmed Then

            ' Holds roster splits by staff code, then by day index. A day's list is set to Nothing
            ' once submitted data replaces it, and only lists still present are copied into Rows
            ' at the end.
            Dim clsPaySplits As New SortedList(Of String, SortedList(Of Integer, List(Of clSplit)))

            If Roster IsNot Nothing Then

                For intDayIndex As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)

                    For intRowIndex As Integer = 0 To Roster.Days(intDayIndex).Rows.Count - 1

                        With Roster.Days(intDayIndex).Rows.Item(intRowIndex)
                            ' Roster rows without a staff code are left out of this path entirely,
                            ' unlike in FillFromRosterAndSubmitted.
                            If .StaffCode IsNot Nothing AndAlso .StaffCode <> "" Then
                                If Not clsPaySplits.ContainsKey(.StaffCode) Then clsPaySplits.Add(.StaffCode, New SortedList(Of Integer, List(Of clSplit)))
                                If Not clsPaySplits.Item(.StaffCode).ContainsKey(intDayIndex) Then clsPaySplits.Item(.StaffCode).Add(intDayIndex, New List(Of clSplit))
                                For intSplitIndex As Integer = 0 To .Splits.Count - 1
                                    clsPaySplits.Item(.StaffCode).Item(intDayIndex).Add(New clSplit(.Splits.Item(intSplitIndex).Span, .Splits.Item(intSplitIndex).RoleType, .Splits.Item(intSplitIndex).Department))
                                Next
                            End If
                        End With

                    Next

                Next

            End If

            For intSubmittedRowIndex As Integer = 0 To Submitted.Rows.Count - 1

                StaffCode = Submitted.Rows.Item(intSubmittedRowIndex).StaffCode
                ' The departments are looked up from the session user and the staff code. If the
                ' list is empty, the loop below leaves blnAllDepartmentsConfirmed True, so every
                ' day for that staff member is taken from Submitted.
                Dim lstDepartments As List(Of String) = RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, StaffCode)

                For objDayIndex As Object = 0 To IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)

                    Dim blnAllDepartmentsConfirmed As Boolean = True
                    For Each strDepartment As String In lstDepartments
                        If Not Submitted.DayIsConfirmedForDepartment(objDayIndex, strDepartment) Then blnAllDepartmentsConfirmed = False
                    Next

                    ' A day is taken from Submitted when it is confirmed as a whole, or confirmed
                    ' for each of the staff member's departments. With departments A and B and
                    ' only A confirmed on day 3, day 3 keeps the rostered splits.
                    If Submitted.DayIsConfirmed(objDayIndex) OrElse blnAllDepartmentsConfirmed Then

                        For intPaidSplitIndex As Integer = 0 To Submitted.Rows.Item(intSubmittedRowIndex).Days(objDayIndex).PaidSplits.Count - 1
                            If Submitted.Rows.Item(intSubmittedRowIndex).Days(objDayIndex).PaidSplits.Item(intPaidSplitIndex).Span.Minutes > 0 Then
                                Dim objRow As clRow = Me.Rows.AddIfNew(Submitted.Rows.Item(intSubmittedRowIndex).StaffCode)
                                With Submitted.Rows.Item(intSubmittedRowIndex).Days(objDayIndex).PaidSplits.Item(intPaidSplitIndex)
                                    objRow.Days(objDayIndex).Splits.Add(New clSplit(.Span, .RoleType, .Department))
                                End With
                            End If
                        Next

                        'The submitted day replaces the rostered day
                        If clsPaySplits.ContainsKey(StaffCode) AndAlso clsPaySplits.Item(StaffCode).ContainsKey(objDayIndex) Then
                            ' Set to Nothing rather than removed, so the key stays but the final
                            ' pass skips it.
                            clsPaySplits.Item(StaffCode).Item(objDayIndex) = Nothing
                        End If

                    End If

                Next

                ' Staff whose every rostered day was replaced are dropped, so the final pass walks
                ' only staff with roster splits still to add.
                If clsPaySplits.ContainsKey(StaffCode) Then
                    Dim blnNoRosteredDaysLeft As Boolean = True
                    For N As Integer = 0 To clsPaySplits.Item(StaffCode).Count - 1
                        Dim intDay As Integer = clsPaySplits.Item(StaffCode).Keys.Item(N)
                        If clsPaySplits.Item(StaffCode).Item(intDay) IsNot Nothing Then
                            blnNoRosteredDaysLeft = False
                            Exit For
                        End If
                    Next
                    If blnNoRosteredDaysLeft Then clsPaySplits.Remove(StaffCode)
                End If

            Next

            If Roster IsNot Nothing Then

                ' Roster days are replaced only for staff who appear in Submitted.Rows, so a
                ' rostered staff member with no submitted row keeps every rostered day, confirmed
                ' or not. Staff codes come out in sorted order, after the submitted rows already
                ' added.
                For Each strStaffCode As String In clsPaySplits.Keys
                    For intDayIndex As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
                        If clsPaySplits.Item(strStaffCode).ContainsKey(intDayIndex) AndAlso clsPaySplits.Item(strStaffCode).Item(intDayIndex) IsNot Nothing Then
                            Dim objRow As clRow = Me.Rows.AddIfNew(strStaffCode)
                            For intSplitIndex As Integer = 0 To clsPaySplits.Item(strStaffCode).Item(intDayIndex).Count - 1
                                ' Adds the clSplit objects built from the roster earlier, not new
                                ' copies.
                                objRow.Days(intDayIndex).Splits.Add(clsPaySplits.Item(strStaffCode).Item(intDayIndex).Item(intSplitIndex))
                            Next
                        End If
                    Next
                Next

            End If

        Else

            ' Given the earlier exit, this branch runs when Roster is Nothing. The condition below
            ' then holds for every day, and all positive paid splits from Submitted are used.
            For intSubmittedRowIndex As Integer = 0 To Submitted.Rows.Count - 1

                For intDayIndex As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))

                    If Roster Is Nothing OrElse Submitted.DayIsConfirmed(intDayIndex) Then

                        For intPaidSplitIndex As Integer = 0 To Submitted.Rows.Item(intSubmittedRowIndex).Days(intDayIndex).PaidSplits.Count - 1
                            If Submitted.Rows.Item(intSubmittedRowIndex).Days(intDayIndex).PaidSplits.Item(intPaidSplitIndex).Span.Minutes > 0 Then
                                Dim objRow As clRow = Me.Rows.AddIfNew(Submitted.Rows.Item(intSubmittedRowIndex).StaffCode)
                                With Submitted.Rows.Item(intSubmittedRowIndex).Days(intDayIndex).PaidSplits.Item(intPaidSplitIndex)
                                    objRow.Days(intDayIndex).Splits.Add(New clSplit(.Span, .RoleType, .Department))
                                End With
                            End If
                        Next

                    End If

                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Default property that sums every row's minutes in Department for roleless and listed-role
    ''' splits, returned as a Long. An empty Department gives the total across all departments.
    ''' </summary>
    Default Public ReadOnly Property MinutesForDepartment(Department As String, RolesToInclude As List(Of String)) As Long

        Get
            MinutesForDepartment = 0
            For I As Integer = 0 To Me.Rows.Count - 1
                MinutesForDepartment += Me.Rows.Item(I).Minutes(Department, RolesToInclude)
            Next
        End Get

    End Property

    Public ReadOnly Property MinutesForStaffMemberInTotal(StaffCode As String, RolesToInclude As List(Of String)) As Long

        Get
            Dim rowIndex As Integer = Me.Rows.IndexOf(StaffCode)
            ' An unknown staff code gives 0 rather than an error, and only the first matching row
            ' is read.
            Return If(rowIndex <> -1, Me.Rows.Item(rowIndex).Minutes(RolesToInclude), 0)
        End Get

    End Property

    Public ReadOnly Property MinutesForStaffMemberInDepartment(StaffCode As String, Department As String, RolesToInclude As List(Of String)) As Long

        Get
            Dim rowIndex As Integer = Me.Rows.IndexOf(StaffCode)
            ' Same lookup as MinutesForStaffMemberInTotal, narrowed to one department. An empty
            ' Department again means all departments.
            Return If(rowIndex <> -1, Me.Rows.Item(rowIndex).Minutes(Department, RolesToInclude), 0)
        End Get

    End Property

End Class

End Namespace

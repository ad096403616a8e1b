' Row-level logic of a submitted timesheet: per-column adjustments kept in a list that grows on
' demand, plus totals worked out from fourteen days of paid splits (Days 0 to 13). Minutes for one
' split and timesheet column come from SplitColumnMinutes(col).rawGetMinutes, and the totals
' filter splits by department, by ReallocatedFrom site, or by role and overtime.
' GetMinutesForTimesheet groups splits into clsTsMinutes buckets for output, while
' FixInvalidDepartments and RemoveInvalidAdjustments change the row's splits and adjustments in
' place. Apart from AccrualValueInHours, every loop reads Days(0 to 13) and their PaidSplits with
' no Nothing check, so all fourteen days must be filled.
Namespace WelroDex
Partial Public Class clSubmitted
    Partial Public Class clRow

        ''' <summary>
        ''' Per-column minute adjustment held in rawAdjustments, which is created on first use; any
        ''' column never set reads as 0.
        ''' </summary>
        Public Property Adjustments(ByVal ColIndex As Integer) As Single
            Get
                If (rawAdjustments Is Nothing) Then
                    rawAdjustments = New List(Of Single)
                End If
                ' Reading past the end returns 0 and does not grow the list.
                If (ColIndex < rawAdjustments.Count) Then
                    Return rawAdjustments(ColIndex)
                End If
                Return 0.0
            End Get
            Set(ByVal value As Single)
                If (rawAdjustments Is Nothing) Then
                    rawAdjustments = New List(Of Single)
                End If
                ' When the index is past the end, zeros are added up to it; for example with Count
                ' 2, setting column 5 adds zeros at 2, 3 and 4, then the value at 5, leaving Count
                ' 6.
                If (ColIndex >= rawAdjustments.Count) Then
                    Do While rawAdjustments.Count < ColIndex
                        rawAdjustments.Add(0)
                    Loop
                    rawAdjustments.Add(value)
                Else
                    rawAdjustments(ColIndex) = value
                End If
            End Set
        End Property

        ''' <summary>True when the row holds an adjustment for the column.</summary>
        Default Public ReadOnly Property Item(ByVal ColIndex As Integer) As Boolean
            Get
                ' A column that was never set, or was set to 0, reads as False.
                Return Adjustments(ColIndex) <> 0
            End Get
        End Property

        ''' <summary>
        ''' The hours of the row's paid splits in this role, the role an accrual is taken through;
        ''' for example a 09:00-16:30 split in the role gives 7.5.
        ''' </summary>
        Public Function AccrualValueInHours(ByVal RoleName As String) As Single
            Dim minutes As Single = 0
            For DayIdx As Integer = 0 To Days.Length - 1
                ' Days that are Nothing or have no PaidSplits are skipped here.
                If Days(DayIdx) Is Nothing OrElse Days(DayIdx).PaidSplits Is Nothing Then Continue For
                For Each sp As clSubmitted.clPaidSplit In Days(DayIdx).PaidSplits
                    If sp.RoleType = RoleName Then minutes += sp.Span.Minutes
                Next
            Next
            ' Minutes are turned into hours by dividing by 60.
            Return minutes / 60
        End Function

        ''' <summary>
        ''' Returns the hours of non-overtime splits that may accrue in PayGroupName, and through
        ''' outTSColMinutesToAdd the minutes in timesheet column AccrualAddTSColIndex across all
        ''' splits.
        ''' </summary>
        Public Function HoursToAccrueOn(ByVal payUse As clGroups.clPayGroup, ByVal PayGroupName As String, ByVal AccrualAddTSColIndex As Integer, ByRef outTSColMinutesToAdd As Single) As Single
            outTSColMinutesToAdd = 0
            Dim TotalHoursToAccrueOn As Single = 0
            For DayIdx As Integer = 0 To 13
                Dim lstAccrualIndex As Integer = Days(DayIdx).PaidSplits.Count - 1
                For SplitIdx As Integer = 0 To lstAccrualIndex
                    Dim sp As clSubmitted.clPaidSplit = Days(DayIdx).PaidSplits(SplitIdx)
                    ' -1 means no column; otherwise minutes from every split, overtime included,
                    ' go into the out value.
                    If (AccrualAddTSColIndex <> -1) Then
                        outTSColMinutesToAdd += CType(sp.SplitColumnMinutes(AccrualAddTSColIndex), clSubmitted.clTSCol).rawGetMinutes
                    End If

                    ' A non-overtime split is counted when its role is blank, when payUse has no
                    ' such role in the group (IndexOfRole gives -1), or when the role is not
                    ' flagged NoHourlyAccrual; for example Span.Minutes of 30 on a blank-role
                    ' split and 15 on a NoHourlyAccrual role give 30 / 60 = 0.5.
                    If (sp.IsOT = False) Then
                        If (sp.RoleType <> "") Then
                            Dim RoleIndex As Integer = payUse.IndexOfRole(sp.RoleType, PayGroupName)
                            If (RoleIndex = -1) Then
                                TotalHoursToAccrueOn += sp.Span.Minutes
                            ElseIf (payUse.Roles(RoleIndex).NoHourlyAccrual) = False Then
                                TotalHoursToAccrueOn += sp.Span.Minutes
                            End If
                        Else
                            TotalHoursToAccrueOn += sp.Span.Minutes
                        End If
                    End If
                    sp = Nothing
                Next
            Next
            Return TotalHoursToAccrueOn / 60
        End Function
        ''' <summary>
        ''' Groups the row's splits into clsTsMinutes buckets keyed by JobSplitType and, when asked,
        ''' by ReallocatedFrom, summing each bucket's minutes per day and column.
        ''' </summary>
        Public Function GetMinutesForTimesheet(ByVal subColumns As List(Of clSubmitted.clColumn), ByVal JobSplitType As _comodMain.enumJobSplitType, ByVal SplitReallocatedHoursSeparately As Boolean, ByRef outTotalDayMinutes() As Single) As List(Of clsTsMinutes)
            ' ReDim replaces whatever array the caller passed with fourteen zeroed entries,
            ' indices 0 to 13.
            ReDim outTotalDayMinutes(13)
            Dim ret As New List(Of clsTsMinutes)
            For dayIndex As Integer = 0 To 13
                For splitIndex As Integer = 0 To Days(dayIndex).PaidSplits.Count - 1
                    Dim foundIndex As Integer = -1
                    ' Linear search for the first bucket with the same key; buckets keep the order
                    ' in which their keys first appear.
                    For retIdx = 0 To ret.Count - 1
                        Dim isSameRole As Boolean = True

                        ' For a JobSplitType other than these three, isSameRole stays True, so
                        ' splits are told apart only by ReallocatedFrom, or not at all.
                        If (JobSplitType = _comodMain.enumJobSplitType.DEPARTMENT) Then
                            isSameRole = (ret(retIdx).Department = Days(dayIndex).PaidSplits(splitIndex).Department)
                        ElseIf (JobSplitType = _comodMain.enumJobSplitType.ROLE) Then
                            isSameRole = (ret(retIdx).Allowance = Days(dayIndex).PaidSplits(splitIndex).AllowanceName)
                        ElseIf (JobSplitType = _comodMain.enumJobSplitType.DEPARTMENTANDROLE) Then
                            isSameRole = (ret(retIdx).Department = Days(dayIndex).PaidSplits(splitIndex).Department)
                            isSameRole = isSameRole And (ret(retIdx).Allowance = Days(dayIndex).PaidSplits(splitIndex).AllowanceName)
                        End If

                        ' When reallocated hours are not split out, every bucket matches on this
                        ' part of the key.
                        Dim isSameReallocFrom As Boolean = If(SplitReallocatedHoursSeparately, (ret(retIdx).ReallocatedFrom = Days(dayIndex).PaidSplits(splitIndex).ReallocatedFrom), True)

                        If (isSameRole) Then
                            If (isSameReallocFrom) Then
                                foundIndex = retIdx
                                Exit For
                            End If
                        End If
                    Next
                    ' A new bucket gets only the key fields its mode uses, and ReallocatedFrom is
                    ' left "" when reallocations are not split out.
                    If (foundIndex = -1) Then
                        Dim msp As New clsTsMinutes
                        If (JobSplitType = _comodMain.enumJobSplitType.DEPARTMENT) Then
                            msp.Department = Days(dayIndex).PaidSplits(splitIndex).Department
                        ElseIf (JobSplitType = _comodMain.enumJobSplitType.ROLE) Then
                            msp.Allowance = Days(dayIndex).PaidSplits(splitIndex).AllowanceName
                        ElseIf (JobSplitType = _comodMain.enumJobSplitType.DEPARTMENTANDROLE) Then
                            msp.Department = Days(dayIndex).PaidSplits(splitIndex).Department
                            msp.Allowance = Days(dayIndex).PaidSplits(splitIndex).AllowanceName
                        End If
                        msp.ReallocatedFrom = If(SplitReallocatedHoursSeparately, Days(dayIndex).PaidSplits(splitIndex).ReallocatedFrom, "")
                        ret.Add(msp)
                        foundIndex = ret.Count - 1
                    End If
                    ' Example in DEPARTMENT mode: day 0 dept A 60 in column 0, day 1 dept A 30 in
                    ' column 0 and dept B 45 in column 1 give two buckets, A with Days(0)(0)=60
                    ' and Days(1)(0)=30, B with Days(1)(1)=45, and day totals 60 and 75; each
                    ' bucket's Days(day) needs an entry for every column index.
                    For TSColIndex As Integer = 0 To subColumns.Count - 1
                        Dim TheseMinutes As Single = Days(dayIndex).PaidSplits(splitIndex).SplitColumnMinutes(TSColIndex).rawGetMinutes
                        outTotalDayMinutes(dayIndex) += TheseMinutes
                        ret(foundIndex).Days(dayIndex)(TSColIndex) += TheseMinutes
                    Next
                Next
            Next
            Return ret
        End Function
        Public Sub FixInvalidDepartments(ByVal stfUse As clStaff)
            Dim AllowedSites As List(Of String)
            ' The payroll bureau of a centralised payroll, and a setup without departments, keep
            ' departments unchanged.
            If (_comodFiles.GarviDex.CentralisedPayrollBureau) Then
                If (_comodFiles.GarviDex.ThisLocationIsPayrollBureau) Then Exit Sub
            End If
            If (_comodFiles.GarviDex.DepartmentOption = enmDeptOptions.NO_DEPARTMENTS) Then Exit Sub
            ' Departments allowed for this staff code, fetched with the session user name.
            AllowedSites = Global.RosterRules2.StaffRosterHelpers.GetStaffDepartments(WelroDex.Cloud.Session.modSession.Username, StaffCode)
            For dayIdx As Integer = 0 To 13
                For SplitIdx As Integer = 0 To Days(dayIdx).PaidSplits.Count - 1
                    ' A split in a department not on the list moves to the first allowed one, or
                    ' to "" if none are allowed; for example with North and South allowed, an East
                    ' split becomes North.
                    If (AllowedSites.Contains(Days(dayIdx).PaidSplits(SplitIdx).Department) = False) Then
                        If (AllowedSites.Count > 0) Then
                            Days(dayIdx).PaidSplits(SplitIdx).Department = AllowedSites(0)
                        Else
                            Days(dayIdx).PaidSplits(SplitIdx).Department = ""
                        End If
                    End If
                Next
            Next
        End Sub
        ''' <summary>
        ''' Resets to 0 any column adjustment that would push that column's fortnight total below
        ''' zero.
        ''' </summary>
        Public Sub RemoveInvalidAdjustments(ByVal subColumns As List(Of clSubmitted.clColumn))
            For TsColIndex As Integer = 0 To subColumns.Count - 1
                Dim totalMins As Single = Me.GetSplitColumnMinutes(TsColIndex)
                Dim rowAdjustments As Single = Me.Adjustments(TsColIndex)
                ' Example: 120 minutes with an adjustment of -150 gives -30, so the adjustment
                ' becomes 0; -120 gives exactly 0 and is kept.
                If (totalMins + rowAdjustments) < 0 Then
                    Me.Adjustments(TsColIndex) = 0
                End If
            Next
        End Sub
        ''' <summary>
        ''' Sum over the fourteen days of each day's TotalMinutes for the given roles.
        ''' </summary>
        Public ReadOnly Property TotalMinutes(ByVal RolesToInclude As List(Of String)) As Integer
            Get
                Dim totalMins As Integer = 0
                For day = 0 To 13
                    totalMins += Days(day).TotalMinutes(RolesToInclude, True)
                Next
                Return totalMins
            End Get
        End Property
        ''' <summary>
        ''' Same as the overload above, with the day totals also limited to the given departments.
        ''' </summary>
        Public ReadOnly Property TotalMinutes(ByVal RolesToInclude As List(Of String), ByVal Departments As List(Of String)) As Integer
            Get
                Dim totalMins As Integer = 0
                For day = 0 To 13
                    totalMins += Days(day).TotalMinutes(RolesToInclude, Departments, True)
                Next
                Return totalMins
            End Get
        End Property
        Public ReadOnly Property TotalMinutesInclRoles() As Integer
            Get
                Dim totalMins As Integer = 0
                For dayIndex As Integer = 0 To 13
                    totalMins += Days(dayIndex).TotalMinutesInclRoles
                Next
                Return totalMins
            End Get
        End Property
        ''' <summary>
        ''' Adds every split's own GetSplitColumnMinutes total to the row adjustments of columns 0
        ''' to subColumns.Count - 1; adjustments stored past that count are left out.
        ''' </summary>
        Public Function GetSplitColumnMinutesAndAdjustments(ByVal subColumns As List(Of clSubmitted.clColumn)) As Single
            Dim SubTotal As Single = 0
            For dayIdx As Integer = 0 To 13
                For SplitIdx As Integer = 0 To Days(dayIdx).PaidSplits.Count - 1
                    SubTotal += Days(dayIdx).PaidSplits(SplitIdx).GetSplitColumnMinutes
                Next
            Next
            For TsColIndex As Integer = 0 To subColumns.Count - 1
                Dim rowAdjustments As Single = Adjustments(TsColIndex)
                SubTotal += rowAdjustments
            Next
            Return SubTotal
        End Function
        ''' <summary>
        ''' An empty Department jumps straight into the matching branch, so every split counts;
        ''' otherwise only splits in that department do, with all of their columns summed.
        ''' </summary>
        Public Function GetSplitColumnMinutes(ByVal Department As String) As Single
            Dim total As Single = 0

            For dayIndex As Integer = 0 To 13
                For PaidSplitIdx As Integer = 0 To Days(dayIndex).PaidSplits.Count - 1
                    If (Department = "") Then GoTo isValid
                    If (Days(dayIndex).PaidSplits(PaidSplitIdx).Department = Department) Then
isValid:
                        For TSColIndex As Integer = 0 To Days(dayIndex).PaidSplits(PaidSplitIdx).SplitColumnMinutesCount - 1
                            total += CType(Days(dayIndex).PaidSplits(PaidSplitIdx).SplitColumnMinutes(TSColIndex), clTSCol).rawGetMinutes
                        Next
                    End If
                Next
            Next
            Return total
        End Function
        ''' <summary>
        ''' One column's minutes summed over all fourteen days, using the single-day overload below.
        ''' </summary>
        Public Function GetSplitColumnMinutes(ByVal ColIndex As Integer) As Single
            Dim total As Single = 0
            For DayIdx As Integer = 0 To 13
                total += GetSplitColumnMinutes(ColIndex, DayIdx)
            Next
            Return total
        End Function
        Public Function GetSplitColumnMinutes(ByVal ColIndex As Integer, ByVal DayIndex As Integer) As Single
            Dim total As Single = 0
            For PaidSplitIdx As Integer = 0 To Days(DayIndex).PaidSplits.Count - 1
                total += CType(Days(DayIndex).PaidSplits(PaidSplitIdx).SplitColumnMinutes(ColIndex), clTSCol).rawGetMinutes()
            Next
            Return total
        End Function
        Public Function GetSplitColumnMinutes(ByVal ColIndex As Integer, ByVal Department As String, ByVal DayIndex As Integer) As Single
            Dim PaidSplitsIdx As Integer
            Dim total As Single = 0
            For PaidSplitsIdx = 0 To Days(DayIndex).PaidSplits.Count - 1
                ' As in the department overload above, an empty Department selects every split on
                ' the day.
                If Department = "" Then GoTo isValid
                If Days(DayIndex).PaidSplits(PaidSplitsIdx).Department = Department Then
isValid:
                    total += CType(Days(DayIndex).PaidSplits(PaidSplitsIdx).SplitColumnMinutes(ColIndex), clTSCol).rawGetMinutes()
                End If
            Next
            Return total
        End Function
        ''' <summary>
        ''' Filters on ReallocatedFrom, not Department, and compares for equality, so an empty Site
        ''' selects splits with an empty ReallocatedFrom rather than all of them.
        ''' </summary>
        Public Function GetSplitColumnMinutesAtSite(ByVal ColIndex As Integer, ByVal Site As String, ByVal DayIndex As Integer) As Single
            Dim total As Single = 0
            For PIdx As Integer = 0 To Days(DayIndex).PaidSplits.Count - 1
                If (Days(DayIndex).PaidSplits(PIdx).ReallocatedFrom = Site) Then
                    total += Days(DayIndex).PaidSplits(PIdx).SplitColumnMinutes(ColIndex).rawGetMinutes
                End If
            Next
            Return total
        End Function
        Public Function GetSplitColumnMinutes(ByVal ColIndex As Integer, ByVal Departments As List(Of String), ByVal DayIndex As Integer) As Single
            Dim total As Single = 0
            For PaidSplitIdx As Integer = 0 To Days(DayIndex).PaidSplits.Count - 1
                ' An empty Departments list counts every split; otherwise only splits whose
                ' department is in the list.
                If (Departments.Count = 0) OrElse (Departments.Contains(Days(DayIndex).PaidSplits(PaidSplitIdx).Department)) Then
                    total += Days(DayIndex).PaidSplits(PaidSplitIdx).SplitColumnMinutes(ColIndex).rawGetMinutes
                End If
            Next
            Return total
        End Function
        Public Function GetSplitColumnMinutes(ByVal ColIndex As Integer, ByVal Department As String) As Single
            Dim total As Single = 0
            For LoopDayIndex As Integer = 0 To 13
                total += GetSplitColumnMinutes(ColIndex, LoopDayIndex, Department)
            Next
            Return total
        End Function
        ''' <summary>
        ''' Fortnight total of one column for the listed departments, where an empty list again
        ''' means all departments.
        ''' </summary>
        Public Function GetSplitColumnMinutes(ByVal ColIndex As Integer, ByVal Departments As List(Of String)) As Single
            Dim total As Single = 0
            For DayIndex As Integer = 0 To 13
                total += GetSplitColumnMinutes(ColIndex, Departments, DayIndex)
            Next
            Return total
        End Function
    End Class
End Class
End Namespace

' Totals a row's paid-split minutes over its fourteen days, for a split column, department, role
' or reallocation source, and clears pay minutes from those splits. Every aggregate walks Days(0)
' to Days(13), or a single day, and each day's PaidSplits list, filtering on Department and
' RoleType. In most department filters an empty department string matches every split. The
' clearing routines can also trim surplus timesheet columns and unmark overtime. A private helper
' combines column values according to an enmCalcColComparison rule.
Namespace WelroDex
Partial Public Class clSubmitted

    Partial Public Class clRow

        ''' <summary>
        ''' Splits that were not reallocated go into entry 0, which has a blank site. Each distinct
        ''' ReallocatedFrom value gets its own entry, added in the order it is first met, with its
        ''' name taken from GetTABSEntity. An empty Department counts every split.
        ''' </summary>
        Public Function GetLocMinutes(ByVal ColIndex As Integer, ByVal Department As String) As List(Of clLocMinutes)
            Dim lst As New List(Of clLocMinutes)
            ' Entry 0 exists even when the row has no splits, so callers can always read lst(0).
            lst.Add(New clLocMinutes("", ""))

            ' The loop is fixed at 0 To 13, so Days must hold at least fourteen entries.
            For intDay As Integer = 0 To 13
                With Days(intDay)
                    For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                        Dim clPS As clPaidSplit = .PaidSplits(intPaidSplit)

                        If clPS.Department = Department Or Department = "" Then
                            If clPS.ReallocatedFrom = "" Then
                                lst(0).Minutes += clPS.SplitColumnMinutes(ColIndex).rawGetMinutes()
                            Else
                                Dim booFound As Boolean = False
                                ' The search starts at 1 so the unallocated bucket in entry 0 is
                                ' never matched by site name.
                                For intLM As Integer = 1 To lst.Count - 1
                                    If lst(intLM).SiteName = clPS.ReallocatedFrom Then
                                        lst(intLM).Minutes += clPS.SplitColumnMinutes(ColIndex).rawGetMinutes()
                                        booFound = True
                                        Exit For
                                    End If
                                Next

                                If Not booFound Then
                                    Dim strLocName As String = ""
                                    ' The name stored with the new entry is whatever strLocName
                                    ' holds after this call. It starts out empty.
                                    _comodFiles.GlobalSettings.GetTABSEntity(clPS.ReallocatedFrom, strLocName)
                                    lst.Add(New clLocMinutes(clPS.ReallocatedFrom, strLocName))
                                    ' The entry is new, so its minutes are assigned rather than
                                    ' added.
                                    lst(lst.Count - 1).Minutes = clPS.SplitColumnMinutes(ColIndex).rawGetMinutes()
                                End If

                            End If
                        End If
                    Next
                End With
            Next

            Return lst
        End Function
        ''' <summary>
        ''' Returns one entry per distinct non-empty RoleType, with overtime and non-overtime
        ''' minutes kept apart. With DayIndex -1 it covers all fourteen days. Otherwise it covers
        ''' days 0 through DayIndex inclusive, so DayIndex 3 sums days 0, 1, 2 and 3 rather than day
        ''' 3 alone.
        ''' </summary>
        Public Function GetRoleMinutes(ByVal ForConfirmedDaysOnly As Boolean, ByVal DayIsConfirmed() As Boolean, Optional ByVal DayIndex As Integer = -1) As List(Of clRoleMinutes)
            Dim lst As New List(Of clRoleMinutes)

            For intDay As Integer = 0 To If(DayIndex = -1, 13, DayIndex)
                ' OrElse short-circuits, so DayIsConfirmed is only indexed when
                ' ForConfirmedDaysOnly is True. Otherwise it may be Nothing.
                If Not ForConfirmedDaysOnly OrElse DayIsConfirmed(intDay) Then
                    With Days(intDay)
                        For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                            Dim clPS As clPaidSplit = .PaidSplits(intPaidSplit)

                            ' Splits with no role type are left out of every entry.
                            If clPS.RoleType <> "" Then
                                Dim intNdx As Integer = -1
                                For intRole As Integer = 0 To lst.Count - 1
                                    If lst(intRole).RoleName = clPS.RoleType Then
                                        intNdx = intRole
                                        Exit For
                                    End If
                                Next

                                ' A role's entry is created on its first split, so the list order
                                ' follows the first appearance of each role.
                                If intNdx = -1 Then
                                    lst.Add(New clRoleMinutes(clPS.RoleType))
                                    intNdx = lst.Count - 1
                                End If

                                ' Each split's span counts toward exactly one of the two totals,
                                ' chosen by IsOT.
                                If clPS.IsOT Then
                                    lst(intNdx).OTMinutes += clPS.Span.Minutes
                                Else
                                    lst(intNdx).NonOTMinutes += clPS.Span.Minutes
                                End If

                            End If
                        Next
                    End With
                End If
            Next

            Return lst
        End Function
        ''' <summary>
        ''' Sums span minutes for one role over all fourteen days, ignoring overtime status.
        ''' Role-less splits are skipped, so an empty RoleName gives 0.
        ''' </summary>
        Public Function GetRoleMinutes(ByVal RoleName As String) As Single
            Dim sglMinutes As Single = 0

            For intDay As Integer = 0 To 13
                With Days(intDay)
                    For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                        Dim clPS As clPaidSplit = .PaidSplits(intPaidSplit)

                        If clPS.RoleType <> "" Then
                            If clPS.RoleType = RoleName Then
                                sglMinutes += clPS.Span.Minutes
                            End If
                        End If
                    Next
                End With
            Next

            Return sglMinutes
        End Function
        ''' <summary>
        ''' This single-day form of the role total follows the same rules as the fourteen-day
        ''' version above.
        ''' </summary>
        Public Function GetRoleMinutes(ByVal RoleName As String, ByVal DayIndex As Integer) As Single
            Dim sglMinutes As Single = 0

            With Days(DayIndex)
                For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                    Dim clPS As clPaidSplit = .PaidSplits(intPaidSplit)

                    If clPS.RoleType <> "" Then
                        If clPS.RoleType = RoleName Then
                            sglMinutes += clPS.Span.Minutes
                        End If
                    End If
                Next
            End With

            Return sglMinutes
        End Function
        ''' <summary>
        ''' Adds column ColIndex's raw minutes across one day's splits, counting every split when
        ''' Department is empty.
        ''' </summary>
        Private Function GetSplitColumnMinutes(ByVal ColIndex As Integer, ByVal DayIndex As Integer, ByVal Department As String) As Single
            Dim sglMinutes As Single = 0

            With Days(DayIndex)
                For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                    If Department = "" OrElse .PaidSplits(intPaidSplit).Department = Department Then
                        sglMinutes += .PaidSplits(intPaidSplit).SplitColumnMinutes(ColIndex).rawGetMinutes()
                    End If
                Next
            End With

            Return sglMinutes
        End Function
        ''' <summary>
        ''' Delegates to each day's own GetSplitColumnMinutes, so no department filter is applied at
        ''' this level.
        ''' </summary>
        Public Function GetSplitColumnMinutesWithNoDepartment(ByVal ColIndex As Integer) As Single
            Dim sglMinutes As Single = 0

            For intDay As Integer = 0 To 13
                sglMinutes += Days(intDay).GetSplitColumnMinutes(ColIndex)
            Next

            Return sglMinutes
        End Function

        ''' <summary>
        ''' Splits without a role always count, while splits with a role count only if it is listed.
        ''' With RolesToInclude {"A"}, a role-less 60-minute split and an "A" 30-minute split give
        ''' 90, and a "B" split adds nothing.
        ''' </summary>
        Public ReadOnly Property TotalDepartmentMinutes(ByVal Day As Integer, ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim lngMinutes As Long = 0

                With Days(Day)
                    For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                        Dim clPS As clPaidSplit = .PaidSplits(intPaidSplit)

                        If Department = "" OrElse clPS.Department = Department Then
                            If clPS.RoleType = "" OrElse RolesToInclude.Contains(clPS.RoleType) Then
                                lngMinutes += .PaidSplits(intPaidSplit).Span.Minutes
                            End If
                        End If
                    Next
                End With

                Return lngMinutes
            End Get
        End Property
        ''' <summary>
        ''' Unlike TotalDepartmentMinutes, role-less splits count here only if RolesToInclude
        ''' contains an empty string. Otherwise only the listed roles are summed.
        ''' </summary>
        Public ReadOnly Property TotalDepartmentRoleMinutes(ByVal Day As Integer, ByVal Department As String, ByVal RolesToInclude As List(Of String)) As Long
            Get
                Dim lngMinutes As Long = 0

                With Days(Day)
                    For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                        Dim clPS As clPaidSplit = .PaidSplits(intPaidSplit)

                        If Department = "" OrElse clPS.Department = Department Then
                            If RolesToInclude.Contains(clPS.RoleType) Then
                                lngMinutes += .PaidSplits(intPaidSplit).Span.Minutes
                            End If
                        End If
                    Next
                End With

                Return lngMinutes
            End Get
        End Property
        ''' <summary>
        ''' Counts every split in the department regardless of role. An empty Department counts the
        ''' whole day.
        ''' </summary>
        Public ReadOnly Property TotalDepartmentPaidSplitMinutes(ByVal Day As Integer, ByVal Department As String) As Long
            Get
                Dim lngMinutes As Long = 0

                With Days(Day)
                    For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                        If Department = "" OrElse .PaidSplits(intPaidSplit).Department = Department Then
                            lngMinutes += .PaidSplits(intPaidSplit).Span.Minutes
                        End If
                    Next
                End With

                Return lngMinutes
            End Get
        End Property
        ''' <summary>
        ''' An empty Departments list counts every split, while a non-empty list matches department
        ''' names exactly.
        ''' </summary>
        Public ReadOnly Property TotalDepartmentsPaidSplitMinutes(ByVal Day As Integer, ByVal Departments As List(Of String)) As Long
            Get
                Dim lngMinutes As Long = 0

                With Days(Day)
                    For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                        If Departments.Count = 0 OrElse Departments.Contains(.PaidSplits(intPaidSplit).Department) Then
                            lngMinutes += .PaidSplits(intPaidSplit).Span.Minutes
                        End If
                    Next
                End With

                Return lngMinutes
            End Get
        End Property

        ''' <summary>
        ''' With DayIndex -1 all fourteen days are processed. Otherwise the loop variable is forced
        ''' to DayIndex on the first pass, and the sub exits after that one day.
        ''' </summary>
        Public Sub ClearPayMinutes(ByVal ColIndex As Integer, Optional ByVal DayIndex As Integer = -1, Optional ByVal AlsoUnmarkOT As Boolean = False, Optional ByVal ClearSpansOnly As Boolean = False, Optional ByVal PGColumnsCnt As Integer = 0)
            For intDay As Integer = 0 To 13
                If DayIndex <> -1 Then
                    intDay = DayIndex
                End If

                With Days(intDay)
                    For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                        ' When PGColumnsCnt is positive, any columns beyond that count are removed
                        ' from the end. Six columns with PGColumnsCnt 4 remove indices 5 and 4,
                        ' leaving four. Removing backwards keeps the remaining indices from
                        ' shifting mid-loop.
                        If PGColumnsCnt > 0 Then
                            If PGColumnsCnt < Days(intDay).PaidSplits(intPaidSplit).rawTSColumns.Count Then
                                Dim intStart As Integer = Days(intDay).PaidSplits(intPaidSplit).rawTSColumns.Count - 1

                                Dim intLast As Integer = PGColumnsCnt

                                For intC As Integer = intStart To intLast Step -1
                                    .PaidSplits(intPaidSplit).rawTSColumns.RemoveAt(intC)
                                Next
                            End If
                        End If

                        ' ClearSpansOnly empties spans, minutes and bonus on every column and
                        ' ignores ColIndex. The other branch hands ColIndex to the split's own
                        ' ClearPayMinutes.
                        If ClearSpansOnly Then
                            Dim intEndCol As Integer = .PaidSplits(intPaidSplit).rawTSColumns.Count - 1
                            For intCol As Integer = 0 To intEndCol
                                .PaidSplits(intPaidSplit).rawTSColumns(intCol).rawSpans = New List(Of clPeriod)
                                .PaidSplits(intPaidSplit).rawTSColumns(intCol).rawMinutes = 0
                                .PaidSplits(intPaidSplit).rawTSColumns(intCol).rawBonus = 0
                            Next
                        Else
                            .PaidSplits(intPaidSplit).ClearPayMinutes(ColIndex)
                        End If

                        ' Overtime marks are reset only on request, after the minutes have been
                        ' cleared.
                        If AlsoUnmarkOT Then
                            .PaidSplits(intPaidSplit).IsOT = False
                        End If
                    Next
                End With

                ' A single-day call stops here so no later day is touched.
                If DayIndex <> -1 Then
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Calls ClearPayMinutes(-1) on every split of every day, with no column trimming and no
        ''' change to overtime marks.
        ''' </summary>
        Public Sub ClearPayMinutes()
            For intDay As Integer = 0 To 13
                With Days(intDay)
                    For intPaidSplit As Integer = 0 To .PaidSplits.Count - 1
                        .PaidSplits(intPaidSplit).ClearPayMinutes(-1)
                    Next
                End With
            Next
        End Sub

        ''' <summary>
        ''' The loop stops at the first day that has any paid split. It returns False only when all
        ''' fourteen days are empty.
        ''' </summary>
        Public Function HasAtLeastOnePaidSplit() As Boolean
            Dim blnHasPS As Boolean = False
            For intDay As Integer = 0 To 13
                If Days(intDay).PaidSplits.Count > 0 Then
                    blnHasPS = True
                    Exit For
                End If
            Next

            Return blnHasPS
        End Function

        ''' <summary>
        ''' Returns the fixed-hours setting of the staff member's pay group for this row's
        ''' StaffCode. When no group is found it returns False.
        ''' </summary>
        Public Function UsesFixedHours(ByVal stfUse As clStaff, ByVal payUse As clGroups.clPayGroup) As Boolean
            Dim booFixed As Boolean

            With stfUse.GetPayGroupInfo(Me.StaffCode, payUse)
                If .Group IsNot Nothing Then
                    booFixed = .Group.UsesFixedHours
                Else
                    booFixed = False
                End If
            End With

            Return booFixed
        End Function
        ''' <summary>
        ''' Combines column minute values under one comparison rule. OtherCompValues is read only by
        ''' SUM_OF_COLUMNS and DIFFERENCE_BETWEEN_COLUMNS, so the other cases never touch it. Any
        ''' unlisted comparison returns 0.
        ''' </summary>
        Private Function PerformColumnCalc(ByVal Comparison As enmCalcColComparison, ByVal ComparisonValue1 As Integer, ByVal ComparisonValue2 As Integer, ByVal ComparisonFigure As Single, ByVal OtherCompValues As List(Of Integer)) As Integer
            Dim intMinutes As Integer = 0

            Select Case Comparison

                Case enmCalcColComparison.GREATEST_COLUMN_VALUE
                    If ComparisonValue1 > ComparisonValue2 Then
                        intMinutes = ComparisonValue1
                    Else
                        intMinutes = ComparisonValue2
                    End If

                ' On a tie either value is returned, since both are equal.
                Case enmCalcColComparison.LEAST_COLUMN_VALUE
                    If ComparisonValue1 < ComparisonValue2 Then
                        intMinutes = ComparisonValue1
                    Else
                        intMinutes = ComparisonValue2
                    End If

                Case enmCalcColComparison.SUM_OF_COLUMNS
                    intMinutes = ComparisonValue1 + ComparisonValue2

                    For intValue As Integer = 0 To OtherCompValues.Count - 1
                        intMinutes += OtherCompValues(intValue)
                    Next

                ' Every extra value is subtracted from the first, so the result can be negative.
                ' With 480, 60 and extras {30}, the result is 390.
                Case enmCalcColComparison.DIFFERENCE_BETWEEN_COLUMNS
                    intMinutes = ComparisonValue1 - ComparisonValue2

                    For intValue As Integer = 0 To OtherCompValues.Count - 1
                        intMinutes -= OtherCompValues(intValue)
                    Next

                ' ComparisonFigure is in hours and is converted to minutes. With 500 minutes
                ' against 7.5 hours, 500 - 450 = 50. A result at or below zero is clamped to 0.
                Case enmCalcColComparison.HOURS_GREATER_THAN_COMPARISON_FIGURE
                    Dim sglValue As Single = ComparisonValue1 - (ComparisonFigure * 60)
                    If sglValue > 0 Then
                        intMinutes = CInt(sglValue)
                    Else
                        intMinutes = 0
                    End If

                Case enmCalcColComparison.EQUALS_COLUMN
                    intMinutes = ComparisonValue1

                ' A fixed figure of 7.5 hours becomes 450 minutes. CInt rounds half values to the
                ' nearest even integer.
                Case enmCalcColComparison.FIXED_RATE
                    intMinutes = CInt(ComparisonFigure * 60)

                Case enmCalcColComparison.FIXED_HOURS_BY_STAFF_MEMBER
                    intMinutes = CInt(ComparisonFigure * 60)

            End Select

            Return intMinutes
        End Function

        ''' <summary>
        ''' Adds up each day's RoleMinutes for the role over all fourteen days. IncludeRolesInOT is
        ''' passed through unchanged to each day's calculation.
        ''' </summary>
        Public ReadOnly Property RoleMinutes(ByVal RoleType As String, ByVal IncludeRolesInOT As Boolean) As Integer
            Get
                Dim intMinutes As Integer = 0

                For intDay As Integer = 0 To 13
                    intMinutes += Days(intDay).RoleMinutes(RoleType, IncludeRolesInOT)
                Next

                Return intMinutes
            End Get
        End Property
    End Class

End Class
End Namespace

Imports ObsaTo

Imports WelroDex.AwardUtilsv2_0

Namespace WelroDex
    Partial Public Class clSubmitted

        Partial Public Class clDay

            Public Function GetColumnWage(ColIndex As Integer, IncludeDespiteHideOnBudget As Boolean, subColumns As List(Of clColumn), siteCustomisedAward As Core.CustomisedAward, Optional Departments As List(Of String) = Nothing) As Single

                ' Nothing and an empty list both mean every department counts.
                If Departments Is Nothing Then Departments = New List(Of String)

                GetColumnWage = 0.0F
                For i = 0 To PaidSplits.Count - 1
                    ' Departments must match exactly, because List.Contains uses default string
                    ' equality.
                    If Departments.Count = 0 OrElse Departments.Contains(PaidSplits(i).Department) Then GetColumnWage += PaidSplits(i).GetColumnWage(ColIndex, IncludeDespiteHideOnBudget, subColumns, siteCustomisedAward)
                Next

            End Function

            Private Class PaidSplitStartComparer
                Implements IComparer(Of clPaidSplit)

                Public Function Compare(x As clPaidSplit, y As clPaidSplit) As Integer Implements IComparer(Of clPaidSplit).Compare
                    ' Orders by start time only; splits with equal starts compare as equal and may
                    ' keep any order after a sort.
                    Return x.Span.StartTime.CompareTo(y.Span.StartTime)
                End Function
            End Class

        End Class

        ''' <summary>
        ''' One paid part of a shift, with its own role, department, overtime and public holiday
        ''' flags and per-column pay.
        ''' </summary>
        <Serializable()> Public Class clPaidSplit

            Public Span As clPeriod ' includes breaks 

            ' to determine role in three parts of days
            Public RoleType As String
            Public IsOT As Boolean
            Public IsPH As Boolean ' 14/9/18 PH affects penalites, etc
            Public Department As String

            Public ReallocatedFrom As String

            Public AllowanceName As String ' 11/11/13 WOrks, but messy
            Public rawTSColumns As List(Of clTSCol) ' 14/9/18 pays within splits, eg late /early penalites, to return to pay

            Public optAllow As List(Of Core.OptAllowance.Input)

            Public Overrides Function ToString() As String
                Dim ad As String
                If AllowanceName = "" Then ad = "" Else ad = "Allow: " & AllowanceName

                Dim rt As String
                If RoleType = "" Then rt = "" Else rt = "; Role: " & RoleType

                Dim DeptStr As String
                If Department = "" Then
                    DeptStr = ""
                Else
                    DeptStr = "; " & Department
                End If

                Dim CombListStr As String
                ' Empty parts are dropped, so a split with no allowance starts with the role text.
                CombListStr = ad & If(ad = "", rt, "; " & rt) & If(ad = "" AndAlso rt = "", DeptStr, "; " & DeptStr)

                Return Span.ToString(True) & If(CombListStr = "", "", "; " & CombListStr) & If(IsPH, "; PH", "") & If(IsOT, "; OT", "")
            End Function

            ' 24/10/14 do not let lunches be part of these splits.

            Public Sub New()
                ' needed so that constructor SubmittedSplit can be used by Submitted.Deserialise
                rawTSColumns = New List(Of clTSCol)
            End Sub

            ' 14/9/18 changed get to get min
            Public ReadOnly Property TotalMinutesInclRoles As Integer
                Get
                    Return Span.Minutes
                End Get
            End Property

            Public Function GetSplitColumnMinutes() As Single
                GetSplitColumnMinutes = 0
                ' Sums every column's minutes, with no subColumns or budget filter.
                For i = 0 To SplitColumnMinutesCount - 1
                    GetSplitColumnMinutes += SplitColumnMinutes(i).rawGetMinutes
                Next
            End Function

            Public Sub New(ByVal Span As clPeriod,
                           ByVal RoleType As String,
                           ByVal Department As String,
                           ByVal AllowanceName As String,
                           ByVal IsOvertime As Boolean,
                           ByVal IsPH As Boolean,
                           ByVal optAllow As List(Of Core.OptAllowance.Input))
                ' remembers that need to use deepcopy for clasess, not just mMinutes = Copy.mMinutes
                Me.rawTSColumns = New List(Of clTSCol)

                ' A new clPeriod is built from the given one, so this split does not hold the
                ' caller's instance.
                Me.Span = New clPeriod(Span)
                Me.RoleType = RoleType
                Me.IsOT = IsOvertime
                Me.Department = Department
                Me.AllowanceName = AllowanceName
                Me.IsPH = IsPH
                ' The list is kept by reference, so later changes to the caller's list show here.
                Me.optAllow = optAllow ' no array addressing problems as an object, held in underlying source
            End Sub

            ''' <summary>
            ''' A split with only its span, role and department (the third argument, as the
            ''' placeholder splits pass their pay name): no allowance, overtime, public holiday or
            ''' optional allowances.
            ''' </summary>
            Public Sub New(ByVal Span As clPeriod, Optional ByVal RoleType As String = "", Optional ByVal Department As String = "")
                Me.New(Span, RoleType, Department, "", False, False, Nothing)
            End Sub


            ' 23/10/14 annualleave lunches
            Public Function GetWage(ByVal IncludeDespiteHideInBudget As Boolean,
                                    subColumns As List(Of clColumn)) As Single

                GetWage = 0.0!

                ' Any exception ends the loop and is raised to the caller.
                Try
                    For pcn = 0 To rawTSColumns.Count - 1
                        ' Columns beyond subColumns have no setting to check, so they add nothing.
                        If pcn < subColumns.Count Then ' 7/11/15 tidying changes
                            If IncludeDespiteHideInBudget OrElse subColumns(pcn).UseInBudgetCalcs Then ' forexample, atw
                                GetWage += rawTSColumns(pcn).rawGetWage
                            End If
                        End If
                    Next
                Catch ex As Exception
                    Throw
                End Try

            End Function


            ' to save minutes columns and redundant WITHOUT a pay
            Public Function GetColumnWage(ColumnIndex As Integer,
                                          IncludeDespiteHideInBudget As Boolean,
                                          subColumns As List(Of clColumn),
                                          siteCustomisedAward As Core.CustomisedAward,
                                          Optional ConsiderLoadingsOnly As Boolean = False) As Single
                ' having a time + pay column does not, of itself, create a pay
                If ColumnIndex < rawTSColumns.Count AndAlso ColumnIndex < subColumns.Count Then
                    If IncludeDespiteHideInBudget OrElse subColumns(ColumnIndex).UseInBudgetCalcs Then
                        If ConsiderLoadingsOnly Then
                            Dim Rate As Single = GetMultiplier(subColumns(ColumnIndex), siteCustomisedAward)

                            ' Gives only the part above base rate: a column wage of 30 with a
                            ' multiplier of 1.5 returns 30 × (1.5 − 1) = 15, and a multiplier of 1
                            ' returns 0.
                            GetColumnWage = rawTSColumns(ColumnIndex).rawGetWage * (Rate - 1) ' erm, this doesn't work does it - eg double time figure, 
                        Else
                            GetColumnWage = rawTSColumns(ColumnIndex).rawGetWage
                        End If
                        Exit Function
                    End If
                End If
                ' Reached for an index outside either list or a column left out of budget, so the
                ' caller gets 0 rather than an exception.
                GetColumnWage = 0.0!
            End Function

            ' dpnlPostSite
            Public Function GetColumnWageExcludingLeave(ColumnIndex As Integer,
                                                        IncludeDespiteHideInBudget As Boolean,
                                                        subColumns As List(Of clColumn),
                                                        siteCustomisedAward As Core.CustomisedAward,
                                                        Optional ConsiderLoadingsOnly As Boolean = False) As Single
                ' having a time + pay column does not, of itself, create a pay
                If ColumnIndex < rawTSColumns.Count AndAlso ColumnIndex < subColumns.Count AndAlso Not subColumns(ColumnIndex).isLeave Then
                    ' Leave columns were already excluded above, so they always give 0 here.
                    If IncludeDespiteHideInBudget OrElse subColumns(ColumnIndex).UseInBudgetCalcs Then
                        If ConsiderLoadingsOnly Then
                            Dim Rate As Single = GetMultiplier(subColumns(ColumnIndex), siteCustomisedAward)

                            GetColumnWageExcludingLeave = rawTSColumns(ColumnIndex).rawGetWage * (Rate - 1) ' erm, this doesn't work does it - eg double time figure, 
                        Else
                            GetColumnWageExcludingLeave = rawTSColumns(ColumnIndex).rawGetWage
                        End If
                        Exit Function
                    End If
                End If
                ' Also covers leave columns, which give 0 whatever the budget flag.
                GetColumnWageExcludingLeave = 0.0!

            End Function

            ' 24/10/14 annualleave lunches
            Public Function GetWageMinusAllowances(PaySplitIndex As Integer,
                                                   IncludeDespiteHideInBudget As Boolean,
                                                   subColumns As List(Of clColumn)) As Single
                ' having a time + pay column does not, of itself, create a pay
                If PaySplitIndex < subColumns.Count Then
                    If IncludeDespiteHideInBudget OrElse subColumns(PaySplitIndex).UseInBudgetCalcs Then
                        ' Reading through SplitColumnMinutes grows rawTSColumns up to
                        ' PaySplitIndex, so asking for a column past the end adds empty columns as
                        ' a side effect.
                        GetWageMinusAllowances = SplitColumnMinutes(PaySplitIndex).rawGetWage
                        Exit Function
                    End If
                End If
                GetWageMinusAllowances = 0.0!
            End Function

            ' to delete pay affecting the row as a whole - ie holidays - ensure that password is fine before calling!
            Public Sub ClearPayMinutes(Optional ColIndex As Integer = -1)
                ' The default of -1 clears every column.
                If ColIndex <> -1 Then
                    ' An index past the end clears nothing and, unlike SplitColumnMinutes, does
                    ' not grow the list. The column is replaced by a new clTSCol, so a reference
                    ' taken earlier keeps its old figures.
                    If ColIndex < rawTSColumns.Count Then rawTSColumns(ColIndex) = New clTSCol Else Exit Sub ' 4/12/14 expand as added minutes columns
                Else
                    For i = 0 To rawTSColumns.Count - 1
                        rawTSColumns(i) = New clTSCol
                    Next
                End If
            End Sub ' ClearPayMinutes

            ' 14/9/18 was always - does not consider department columns.
            Default Public ReadOnly Property TotalWage(IncludeDespiteHideInBudget As Boolean,
                                            subColumns As List(Of clColumn),
                                            siteCustomisedAward As Core.CustomisedAward) As Single ' SetPay
                Get

                    TotalWage = 0.0!
                    ' Runs over rawTSColumns, so columns that have no matching entry in subColumns
                    ' contribute 0.
                    For PaySplitIndex = 0 To rawTSColumns.Count - 1
                        TotalWage += GetColumnWage(PaySplitIndex, IncludeDespiteHideInBudget, subColumns, siteCustomisedAward)
                    Next

                End Get
            End Property

            Public ReadOnly Property TotalWageExcludingLeave(IncludeDespiteHideInBudget As Boolean,
                                            subColumns As List(Of clColumn),
                                            siteCustomisedAward As Core.CustomisedAward) As Single ' SetPay
                Get

                    TotalWageExcludingLeave = 0.0!
                    For PaySplitIndex = 0 To rawTSColumns.Count - 1
                        TotalWageExcludingLeave += GetColumnWageExcludingLeave(PaySplitIndex, IncludeDespiteHideInBudget, subColumns, siteCustomisedAward)
                    Next

                End Get
            End Property

            ReadOnly Property SplitColumnMinutesCount As Integer
                Get
                    ' This can rise when SplitColumnMinutes pads the list.
                    SplitColumnMinutesCount = rawTSColumns.Count
                End Get
            End Property

            ' 11/8/12
            Public Property SplitColumnMinutes(Index As Integer) As clTSCol
                ' ie splitcolunn(column) column returns clTSCol; being pay or minutes; for any input relating to a day's input split portion
                ' can return rate of pay /hour, minutes worked, roles.
                Get
                    ' lazy instantiate
                    Do While rawTSColumns.Count <= Index
                        ' Reading index n pads the list to n + 1 entries; with 2 columns, reading
                        ' index 4 adds 3 empty ones.
                        rawTSColumns.Add(New clTSCol)
                    Loop
                    SplitColumnMinutes = rawTSColumns(Index)
                End Get
                Set(ByVal value As clTSCol)
                    ' Setting past the end pads the list with empty columns first, so the value
                    ' lands at exactly Index.
                    Do While Index >= rawTSColumns.Count
                        rawTSColumns.Add(New clTSCol)
                    Loop
                    rawTSColumns(Index) = value  ' 4/12/14 expand as added minutes columns
                End Set
            End Property

        End Class

        <Serializable()> Partial Public Class clTSCol
            Public rawMinutes As Single = 0.0! '  minutes worked prior to adjustment of pay for loadings with this pay aka earnings; call it "hours worked" - all in the one rate
            Public rawBeforeBonus As Single = 0.0! ' pay before adjustment ; only used as a working set, not actual figures
            Public rawBonus As Single = 0.0! ' extra pay - eg incentive bonus; was pay - negative appears as 'recovery' -- used in awards before loadings formally calculated; see also rawLoadingAdj to save original figure
            Public rawSpans As New List(Of clPeriod)

            ' 21/10/18 move immediately around night shift started
            ' 101k
            Public rawMinsNoSpan As Single = 0.0!

            Public Overrides Function ToString() As String
                Dim rMins As Integer = 0
                If rawSpans IsNot Nothing Then
                    For si = 0 To Me.rawSpans.Count - 1
                        rMins += rawSpans(si).Minutes
                    Next
                End If
                ' Minutes are rawMinsNoSpan plus span minutes; 30 plus spans of 60 and 90 shows
                ' "180min, 2 spans". The dollar figure is rawBeforeBonus + rawBonus, so a negative
                ' bonus lowers it.
                ToString = (rawMinsNoSpan + rMins) & "min" & If(rawSpans.Count > 0, ", " & rawSpans.Count & " spans", "") & ", $" & (rawBeforeBonus + rawBonus).ToString(gc2FigureCurrency)
            End Function

        End Class

    End Class ' clSubmitted
End Namespace

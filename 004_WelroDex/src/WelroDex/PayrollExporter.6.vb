' Helpers of the payroll exporter that read and reshape a submitted timesheet set before export.
' Two lookups walk every row, every day of the week or fortnight, and every paid split, gathering
' distinct department names and allowance job codes in order of first appearance, leaving out
' anything already in a caller-supplied department list. AllocateTimeSplits edits split minutes in
' place. Its first pass absorbs negative per-column row adjustments into the splits' unspanned
' minutes. Its second pass covers days whose column total is negative by moving minutes from other
' days of the same row. A final check reports whether a payroll format is one of ten accepted enum
' members.
Namespace WelroDex
Partial Public Class PayrollExporter

    ''' <summary>
    ''' Empty department names are skipped, and a name already in Departments or already collected
    ''' is left out, so each new name appears once.
    ''' </summary>
    Private Function GetDepartmentNames(ByVal oParent As clSubmitted, ByVal oSettings As clGarviDexSettings, ByVal Departments As List(Of String)) As List(Of String)
        Dim Results As New List(Of String)

        For intLoop As Integer = 0 To oParent.Rows.Count - 1
            ' The day index runs 0 to 13 for a fortnightly timesheet and 0 to 6 otherwise, so each
            ' row's Days must hold at least that many entries.
            For intDayLoop As Integer = 0 To If(oSettings.FortnightlyTimesheet = True, 13, 6)
                For intSplitLoop As Integer = 0 To oParent.Rows(intLoop).Days(intDayLoop).PaidSplits.Count - 1
                    Dim strDepartment As String = oParent.Rows(intLoop).Days(intDayLoop).PaidSplits(intSplitLoop).Department
                    If strDepartment <> "" AndAlso Not Departments.Contains(strDepartment) AndAlso Not Results.Contains(strDepartment) Then
                        Results.Add(strDepartment)
                    End If
                Next
            Next
        Next

        Return Results
    End Function

    ''' <summary>
    ''' Departments is matched against the raw allowance name, before it becomes a job code. A name
    ''' found in neither lookup is kept as it is, so the result can mix job codes and allowance
    ''' names. Duplicates are dropped after mapping, so two allowances sharing one job code yield a
    ''' single entry.
    ''' </summary>
    Private Function GetAllowanceJobCodes(ByVal oParent As clSubmitted, ByVal oSettings As clGarviDexSettings, ByVal Departments As List(Of String), ByVal Allowances As clSiteSettings.clAllowances) As List(Of String)
        Dim Results As New List(Of String)

        For intLoop As Integer = 0 To oParent.Rows.Count - 1
            For intDayLoop As Integer = 0 To If(oSettings.FortnightlyTimesheet = True, 13, 6)
                For intSplitLoop As Integer = 0 To oParent.Rows(intLoop).Days(intDayLoop).PaidSplits.Count - 1
                    Dim strAbsence As String = oParent.Rows(intLoop).Days(intDayLoop).PaidSplits(intSplitLoop).AllowanceName
                    If strAbsence <> "" AndAlso Not Departments.Contains(strAbsence) Then
                        Dim intIndex As Integer = -1
                        ' With central role control, the passed Allowances collection is searched
                        ' by name; otherwise the user's own allowance table is looked up by name
                        ' as a key.
                        If _comodFiles.UserSettings.CentralRoleControl Then
                            intIndex = Allowances.IndexOf(strAbsence)

                            If intIndex <> -1 Then strAbsence = Allowances(intIndex).JobCode
                        Else
                            If _comodFiles.UserSettings.Allowances.ContainsKey(strAbsence) Then
                                strAbsence = _comodFiles.UserSettings.Allowances(strAbsence).JobCode
                            End If
                        End If

                        If Not Results.Contains(strAbsence) Then
                            Results.Add(strAbsence)
                        End If
                    End If
                Next
            Next
        Next

        Return Results
    End Function

    ''' <summary>
    ''' Works in two passes over the same rows, changing Timesheets through its split objects.
    ''' Adjustments are in hours and split figures are in minutes, hence the factor of 60.
    ''' </summary>
    Private Sub AllocateTimeSplits(ByRef Timesheets As clSubmitted)
        For intRowLoop As Integer = 0 To Timesheets.Rows.Count - 1
            If RowHasAdjustments(Timesheets.Rows(intRowLoop)) Then
                For intColumnLoop As Integer = 0 To Timesheets.Columns.Count - 1
                    If Timesheets.Rows(intRowLoop).Adjustments(intColumnLoop) < 0 Then
                        ' Only negative adjustments are absorbed. For example, -1.5 hours gives 90
                        ' minutes to take away from this column's splits.
                        Dim dblLeftMinutes As Double = Math.Abs(Timesheets.Rows(intRowLoop).Adjustments(intColumnLoop) * 60)

                        For intDayLoop As Integer = 0 To Timesheets.Rows(intRowLoop).Days.Count - 1
                            ' Days with nothing in this column are skipped. Splits are drained in
                            ' day order, then split order, until the amount is used up.
                            If Timesheets.Rows(intRowLoop).Days(intDayLoop).SplitColumnMinutes(intColumnLoop) > 0 Then
                                For intSplitLoop As Integer = 0 To Timesheets.Rows(intRowLoop).Days(intDayLoop).PaidSplits.Count - 1
                                    Dim oSplit As clSubmitted.clPaidSplit = Timesheets.Rows(intRowLoop).Days(intDayLoop).PaidSplits(intSplitLoop)

                                    ' With spans, each span caps how much is taken from
                                    ' rawMinsNoSpan at that step. For 90 minutes and spans of 60
                                    ' and 45, the first step takes 60, leaving 30; the second
                                    ' takes 30 and stops. Spans still unvisited once the amount is
                                    ' spent are left alone.
                                    If oSplit.SplitColumnMinutes(intColumnLoop).rawSpans.Count > 0 Then
                                        For intSpanLoop As Integer = 0 To oSplit.SplitColumnMinutes(intColumnLoop).rawSpans.Count - 1
                                            Dim dblMinutes As Double = dblLeftMinutes
                                            Dim dblSpanMinutes As Double = GetPeriodMinutes(oSplit.SplitColumnMinutes(intColumnLoop).rawSpans(intSpanLoop))

                                            If dblMinutes <= dblSpanMinutes Then
                                                oSplit.SplitColumnMinutes(intColumnLoop).rawMinsNoSpan -= dblMinutes
                                                dblLeftMinutes = 0
                                                Exit For
                                            Else
                                                oSplit.SplitColumnMinutes(intColumnLoop).rawMinsNoSpan -= dblSpanMinutes
                                                dblLeftMinutes -= dblSpanMinutes
                                            End If
                                        Next
                                    Else
                                        ' Without spans, the split gives up either all its
                                        ' unspanned minutes or just the amount still owed,
                                        ' whichever is smaller.
                                        If dblLeftMinutes > oSplit.SplitColumnMinutes(intColumnLoop).rawMinsNoSpan Then
                                            dblLeftMinutes -= oSplit.SplitColumnMinutes(intColumnLoop).rawMinsNoSpan
                                            oSplit.SplitColumnMinutes(intColumnLoop).rawMinsNoSpan = 0
                                        Else
                                            oSplit.SplitColumnMinutes(intColumnLoop).rawMinsNoSpan -= dblLeftMinutes
                                            dblLeftMinutes = 0
                                        End If
                                    End If

                                    oSplit = Nothing
                                    ' This exit and the one after the split loop stop the search
                                    ' as soon as nothing remains, so later splits and days keep
                                    ' their minutes.
                                    If dblLeftMinutes = 0 Then Exit For
                                Next

                                If dblLeftMinutes = 0 Then Exit For
                            End If
                        Next

                        ' The part not absorbed, turned back into hours and rounded to two
                        ' decimals, replaces the adjustment. It is 0 when the column's splits
                        ' covered all of it.
                        Timesheets.Rows(intRowLoop).Adjustments(intColumnLoop) = CSng(Math.Round(dblLeftMinutes / 60, 2))
                    End If
                Next
            End If
        Next

        ' For each day whose column total is below zero, minutes are pulled from days of the same
        ' row that have a positive total in that column. The deficit day itself never qualifies as
        ' a source, because its own total is negative.
        For intRowLoop As Integer = 0 To Timesheets.Rows.Count - 1
            For intColumnLoop As Integer = 0 To Timesheets.Columns.Count - 1
                For intDayLoop As Integer = 0 To Timesheets.Rows(intRowLoop).Days.Count - 1
                    If Timesheets.Rows(intRowLoop).Days(intDayLoop).SplitColumnMinutes(intColumnLoop) < 0 Then
                        Dim dblLeftMinutes As Double = Math.Abs(Timesheets.Rows(intRowLoop).Days(intDayLoop).SplitColumnMinutes(intColumnLoop))

                        For intSplitLoop As Integer = 0 To Timesheets.Rows(intRowLoop).Days(intDayLoop).PaidSplits.Count - 1
                            For intSearchDayLoop As Integer = 0 To Timesheets.Rows(intRowLoop).Days.Count - 1
                                For intSearchSplitLoop As Integer = 0 To Timesheets.Rows(intRowLoop).Days(intSearchDayLoop).PaidSplits.Count - 1
                                    If Timesheets.Rows(intRowLoop).Days(intSearchDayLoop).SplitColumnMinutes(intColumnLoop) > 0 Then
                                        ' The amount moved is the smaller of what is still owed
                                        ' and the source day's column total. It is added to the
                                        ' deficit split and taken from the source split, so the
                                        ' row's sum for the column is unchanged. For example, a
                                        ' deficit of 30 and a source total of 50 moves 30 and ends
                                        ' the search.
                                        Dim dblRemaining As Double = dblLeftMinutes
                                        Dim dblAvailable As Double = Timesheets.Rows(intRowLoop).Days(intSearchDayLoop).SplitColumnMinutes(intColumnLoop)

                                        If dblRemaining > dblAvailable Then
                                            Timesheets.Rows(intRowLoop).Days(intDayLoop).PaidSplits(intSplitLoop).SplitColumnMinutes(intColumnLoop).rawMinsNoSpan += dblAvailable
                                            Timesheets.Rows(intRowLoop).Days(intSearchDayLoop).PaidSplits(intSearchSplitLoop).SplitColumnMinutes(intColumnLoop).rawMinsNoSpan -= dblAvailable
                                            dblLeftMinutes -= dblAvailable
                                        Else
                                            Timesheets.Rows(intRowLoop).Days(intDayLoop).PaidSplits(intSplitLoop).SplitColumnMinutes(intColumnLoop).rawMinsNoSpan += dblRemaining
                                            Timesheets.Rows(intRowLoop).Days(intSearchDayLoop).PaidSplits(intSearchSplitLoop).SplitColumnMinutes(intColumnLoop).rawMinsNoSpan -= dblRemaining
                                            dblLeftMinutes = 0
                                            Exit For
                                        End If
                                    End If
                                Next

                                If dblLeftMinutes = 0 Then Exit For
                            Next

                            ' If every source has been tried and some deficit is left, the next
                            ' split of the deficit day repeats the search with that remainder.
                            If dblLeftMinutes = 0 Then Exit For
                        Next
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns True only for the ten enum members listed below; any other value falls to Case Else
    ''' and returns False.
    ''' </summary>
    Private Function IsFormatSupported(ByVal PayrollFormat As enmPayrollFormat) As Boolean
        Select Case PayrollFormat
            Case enmPayrollFormat.SYMPAC
                Return True

            Case enmPayrollFormat.LANDMARK
                Return True

            Case enmPayrollFormat.ATTACHE
                Return True

            Case enmPayrollFormat.PAY_PACK
                Return True

            Case enmPayrollFormat.ACCRIVIA
                Return True

            Case enmPayrollFormat.MICROSOFT_NAV
                Return True

            Case enmPayrollFormat.WAGEEASY
                Return True

            Case enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                Return True

            Case enmPayrollFormat.MICROPAY_DRALATOR
                Return True

            Case enmPayrollFormat.PAYPAC
                Return True

            Case Else
                Return False
        End Select
    End Function

End Class

End Namespace

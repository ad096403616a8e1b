' Formats budget cells in a grid and adds each staff member's daily wages into a day-by-group
' budget matrix. FormatBudgetCell handles cell formatting: it shows zero or empty values as blank
' and formats other values with the global rounding string. AccumulateStaffWage is called once per
' submitted roster row and adds into the caller's data and totals arrays. The caller must size and
' zero those arrays first, because each call only adds to them.
Imports WelroDex
Imports ObsaTo.Core
Imports RosterRules2

Namespace RosterPrinting2
    Partial Module RosterPrintHelper

        Private Sub FormatBudgetCell(sender As Object, e As DataGridViewCellFormattingEventArgs)

            ' A negative column index means a row-header cell, which is left as it is.
            If e.ColumnIndex < 0 Then Exit Sub

            Dim value As Single = 0

            Try

                If TypeOf e.Value Is String Then

                    ' An empty string stays blank and is not converted.
                    If e.Value <> "" Then

                        value = CSng(e.Value)

                        ' A zero parsed from text shows blank, the same as a numeric zero.
                        If value <> 0 Then

                            e.Value = Format(value, _comodFiles.GlobalSettings.System.RoundingString)

                        Else

                            '   show as a NULL value
                            e.Value = ""

                        End If

                    End If

                ElseIf e.Value = 0 Then

                    '   show as a NULL value
                    e.Value = ""

                Else

                    '   default, do straight conversion
                    value = CSng(e.Value)

                    e.Value = Format(value, _comodFiles.GlobalSettings.System.RoundingString)

                End If

            Catch ex As Exception

                ' Any value that fails to convert or format shows blank instead of raising an
                ' error while the grid paints.
                e.Value = ""

            End Try

        End Sub

        ''' <summary>
        ''' data is indexed as (day, group) and totals as (group). Group is the cost centre or
        ''' department position, or 0 when neither split applies.
        ''' </summary>
        Public Sub AccumulateStaffWage(name As String, staffMember As clStaff, row As clSubmitted.clRow, columns As List(Of clSubmitted.clColumn), customisedAward As CustomisedAward, ByRef data(,) As Single, ByRef totals() As Single)

            Dim index As Integer = staffMember.IndexOf(row.StaffCode, True)

            If index = -1 Then Exit Sub 'make sure this staffmember exists in this roster

            ' Rows where CanViewStaffEntry returns True for this name add nothing.
            If StaffRosterHelpers.CanViewStaffEntry(name, staffMember(index), False, False) Then Exit Sub 'match the name we are currently processing

            If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then

                For i1 As Integer = 0 To _comodFiles.GarviDex.CostCentres.Count - 1

                    If InCostCentre(staffMember, row.StaffCode, _comodFiles.GarviDex.CostCentres(i1)) Then

                        ' The day loop runs 0 to 13 for a fortnightly roster and 0 to 6 otherwise,
                        ' so data needs that many day rows.
                        For i As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

                            Dim wage As Single = row.Days(i).TotalWage("", columns, customisedAward, True)

                            ' Applies the budget loading, so a wage of 200 with a 10 percent
                            ' loading becomes 220.
                            wage += wage * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100)

                            data(i, i1) += wage
                            totals(i1) += wage

                        Next

                    End If

                Next

            ElseIf _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then

                For i1 As Integer = 0 To _comodFiles.GarviDex.Departments.Count - 1

                    If InDepartment(row.StaffCode, _comodFiles.GarviDex.Departments(i1).Name) Then

                        For i As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

                            ' Passes the department name so only that department's wage is
                            ' counted. The cost-centre branch passes an empty name instead.
                            Dim wage As Single = row.Days(i).TotalWage(_comodFiles.GarviDex.Departments(i1).Name, columns, customisedAward, True)

                            wage += wage * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100)

                            data(i, i1) += wage
                            totals(i1) += wage

                        Next

                    End If

                Next

            Else

                ' Without a cost-centre or department split, every wage goes into group 0.
                For i As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

                    Dim wage As Single = row.Days(i).TotalWage("", columns, customisedAward, True)

                    wage += wage * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100)

                    data(i, 0) += wage
                    totals(0) += wage

                Next

            End If

        End Sub

    End Module
End Namespace

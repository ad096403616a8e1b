Imports ObsaTo.Core

Namespace WelroDex.TimesheetUtilsv2_0._Shift
    Public Module modAPIShift

        ''' <summary>
        ''' Clears any Paid Splits on the shift for the given department. 
        ''' </summary>
        ''' <param name="ForDepartments">Department to clear paid splits for.</param>
        Public Sub ClearPaidSplits(ByRef Shift As ObsaTo.Core.Timesheet.Shift, ForDepartments As List(Of String))
            ' An empty department list means every department, so all splits are removed, not
            ' none.
            If ForDepartments.Count = 0 Then
                Shift.Splits.Clear()
                Return
            End If
            ' Walks backwards so RemoveAt never shifts a split that has not been checked yet.
            For i = Shift.Splits.Count - 1 To 0 Step -1
                If ForDepartments.Contains(Shift.Splits(i).Department) Then Shift.Splits.RemoveAt(i)
            Next
        End Sub


        ''' <summary>
        ''' Retrieves the total number of paid splits on the shift, for the given department. Paid Spits include any splits with an Optional Payment assigned.
        ''' </summary>
        ''' <param name="Department">Department to retrieve number of paid splits for.</param>
        Public Function PaidSplitsForDepartment(Shift As ObsaTo.Core.Timesheet.Shift, Department As String) As Integer
            Dim Ct = 0
            For i = 0 To Shift.Splits.Count - 1
                ' An empty Department matches every split. Opt is not read here, so every split in
                ' the department is counted.
                If Department = "" OrElse Shift.Splits(i).Department = Department Then Ct += 1
            Next
            Return Ct
        End Function

        ''' <summary>
        ''' Retrieves the total number of paid splits on the shift, for the given departments. Paid Spits include any splits with an Optional Payment assigned.
        ''' </summary>
        ''' <param name="Department">Departments to retrieve number of paid splits for.</param>
        Public Function PaidSplitsForDepartments(Shift As ObsaTo.Core.Timesheet.Shift, Department As List(Of String)) As Integer
            Dim Ct = 0

            For i = 0 To Shift.Splits.Count - 1
                ' An empty list counts every split on the shift.
                If Department.Count = 0 OrElse Department.Contains(Shift.Splits(i).Department) Then Ct += 1
            Next

            Return Ct
        End Function

        ''' <summary>
        ''' Retrieves the total number of paid split minutes on the shift, for the given department. Paid Spits include any splits with an Optional Payment assigned.
        ''' </summary>
        ''' <param name="Department">Department to retrieve number of paid splits minutes for.</param>
        Public Function GetPaidSplitMinutesForDepartment(Shift As ObsaTo.Core.Timesheet.Shift, Department As String, IncludeRoleMinutes As Boolean) As Integer
            Dim Minutes = 0

            For i = 0 To Shift.Splits.Count - 1
                With Shift.Splits(i)
                    If Department = "" OrElse .Department = Department Then

                        ' Role splits are skipped only after the department test, so
                        ' IncludeRoleMinutes never widens the department filter.
                        If Not IncludeRoleMinutes AndAlso .Role <> "" Then Continue For

                        ' TotalMinutes is a Double and is rounded to a whole Integer on each
                        ' addition, half to even. For example, a 90.5 minute split added to 0
                        ' gives 90.
                        Minutes += (.EndTime - .StartTime).TotalMinutes

                    End If
                End With
            Next

            Return Minutes
        End Function

        ''' <summary>
        ''' Retrieves the total number of paid split minutes on the shift, for the given departments. Paid Spits include any splits with an Optional Payment assigned.
        ''' </summary>
        ''' <param name="Departments">Departments to retrieve number of paid splits minutes for.</param>
        Public Function GetPaidSplitMinutesForDepartment(Shift As ObsaTo.Core.Timesheet.Shift, Departments As List(Of String), IncludeRoleMinutes As Boolean) As Integer
            Dim Minutes = 0

            For i = 0 To Shift.Splits.Count - 1
                With Shift.Splits(i)
                    If Departments.Count = 0 OrElse Departments.Contains(.Department) Then

                        ' With IncludeRoleMinutes False, any split with a role is left out, even
                        ' in a listed department.
                        If Not IncludeRoleMinutes AndAlso .Role <> "" Then Continue For

                        Minutes += (.EndTime - .StartTime).TotalMinutes

                    End If
                End With
            Next

            Return Minutes
        End Function

        ''' <summary>
        ''' Retrieves the total minutes for the entire Shift, for the given Departments and Roles. Minutes are specified by Shift Splits. Includes any span days.
        ''' </summary>
        Public Function TotalDepartmentMinutes(Shift As ObsaTo.Core.Timesheet.Shift, Departments As List(Of String), RolesToInclude As List(Of String)) As Long
            Dim Hours As Long = 0

            For i = 0 To Shift.Splits.Count - 1
                With Shift.Splits(i)
                    ' An empty list includes every department.
                    If Departments.Count > 0 AndAlso Not Departments.Contains(.Department) Then Continue For

                    ' Splits with no role are always counted; splits with a role are counted only
                    ' when that role is listed.
                    If .Role <> "" AndAlso Not RolesToInclude.Contains(.Role) Then Continue For

                    ' Each addition rounds the Double minutes to a whole Long.
                    Hours += (.EndTime - .StartTime).TotalMinutes

                End With
            Next

            Return Hours
        End Function

        ''' <summary>
        ''' Retrieves the total minutes for the entire Shift, for the given Department and Roles. Minutes are specified by Shift Splits. Includes any span days.
        ''' </summary>
        Public Function TotalDepartmentMinutes(Shift As ObsaTo.Core.Timesheet.Shift, Department As String, RolesToInclude As List(Of String)) As Long
            Dim Hours As Long = 0

            For i = 0 To Shift.Splits.Count - 1
                With Shift.Splits(i)
                    If Department <> "" AndAlso .Department <> Department Then Continue For

                    If .Role <> "" AndAlso Not RolesToInclude.Contains(.Role) Then Continue For

                    Hours += (.EndTime - .StartTime).TotalMinutes

                End With
            Next

            Return Hours
        End Function


        Public Function TotalDepartmentRoleMinutes(Shift As ObsaTo.Core.Timesheet.Shift, Department As String, RolesToInclude As List(Of String)) As Long
            Dim Hours As Long = 0

            For i = 0 To Shift.Splits.Count - 1
                With Shift.Splits(i)
                    If Department <> "" AndAlso .Department <> Department Then Continue For

                    ' Unlike TotalDepartmentMinutes, splits with no role count here only if
                    ' RolesToInclude contains "".
                    If Not RolesToInclude.Contains(.Role) Then Continue For

                    Hours += (.EndTime - .StartTime).TotalMinutes

                End With
            Next

            Return Hours
        End Function

        ''' <summary>
        ''' Retrieves the total minutes for the entire Shift. Minutes are specified by Shift Splits. Includes any span days.
        ''' </summary>
        Public Function TotalMinutesInclRoles(Shift As ObsaTo.Core.Timesheet.Shift) As Integer
            Dim Hours As Integer = 0
            For i = 0 To Shift.Splits.Count - 1
                ' Counts every split, whatever its department or role.
                Hours += (Shift.Splits(i).EndTime - Shift.Splits(i).StartTime).TotalMinutes
            Next
            Return Hours
        End Function

        ''' <summary>
        ''' Calculates the total cost of a given shift, based on all the splits.
        ''' </summary>
        Public Function TotalWage(Shift As ObsaTo.Core.Timesheet.Shift, ForDepartment As String, Columns As List(Of PayGroup.Column), siteCustomisedAward As ObsaTo.Core.CustomisedAward, Optional IncludeRoles As Boolean = True) As Single
            'Calculates the total cost of a given shift, based on all the splits
            Dim Hours As Single = 0
            For i = 0 To Shift.Splits.Count - 1

                'If we dont want to include roles, skip any splits that have a role specified. 
                If Not IncludeRoles AndAlso Shift.Splits(i).Role <> "" Then Continue For

                'If we have specified a Department to include in total, and the splits department isnt that one, skip this split. 
                If ForDepartment <> "" AndAlso Shift.Splits(i).Department <> ForDepartment Then Continue For


                ' The second argument is the one GetDepartmentWage fills with
                ' IncludeDespiteHideInBudget; here it is always False.
                Hours += TimesheetUtilsv2_0._Split.modAPISplit.TotalWage(Shift.Splits(i), False, Columns, siteCustomisedAward)

            Next

            Return Hours
        End Function

        Public Function TotalWage(Shift As ObsaTo.Core.Timesheet.Shift, ForDepartments As List(Of String), Columns As List(Of PayGroup.Column), siteCustomisedAward As ObsaTo.Core.CustomisedAward, Optional IncludeRoles As Boolean = True) As Single
            'Calculates the total cost of a given shift, based on all the splits
            Dim Hours As Single = 0
            For i = 0 To Shift.Splits.Count - 1

                'If we dont want to include roles, skip any splits that have a role specified. 
                If Not IncludeRoles AndAlso Shift.Splits(i).Role <> "" Then Continue For

                'If we have specified a Department to include in total, and the splits department isnt that one, skip this split. 
                If ForDepartments.Count > 0 AndAlso Not ForDepartments.Contains(Shift.Splits(i).Department) Then Continue For

                ' The second argument is always False here, as in the single department overload.
                Hours += TimesheetUtilsv2_0._Split.modAPISplit.TotalWage(Shift.Splits(i), False, Columns, siteCustomisedAward)

            Next

            Return Hours
        End Function

        ''' <summary>
        ''' Calculates the total cost of a given shift, based on all the splits.
        ''' </summary>
        Public Function GetDepartmentWage(Shift As ObsaTo.Core.Timesheet.Shift, Department As String, IncludeDespiteHideInBudget As Boolean, Columns As List(Of PayGroup.Column), siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
            'Calculates the total cost of a given shift, based on all the splits
            Dim Hours As Single = 0

            For i = 0 To Shift.Splits.Count - 1

                'If we have specified a Department to include in total, and the splits department isnt that one, skip this split. 
                If Department <> "" AndAlso Shift.Splits(i).Department <> Department Then Continue For

                ' Passes the caller's IncludeDespiteHideInBudget through, unlike TotalWage which
                ' always passes False.
                Hours += TimesheetUtilsv2_0._Split.modAPISplit.TotalWage(Shift.Splits(i), IncludeDespiteHideInBudget, Columns, siteCustomisedAward)

            Next

            Return Hours
        End Function

        Public Function GetDepartmentWage(Shift As ObsaTo.Core.Timesheet.Shift, Departments As List(Of String), IncludeDespiteHideInBudget As Boolean, Columns As List(Of PayGroup.Column), siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
            'Calculates the total cost of a given shift, based on all the splits
            Dim Hours As Single = 0
            For i = 0 To Shift.Splits.Count - 1

                'If we have specified a Department to include in total, and the splits department isnt that one, skip this split. 
                If Departments.Count > 0 AndAlso Not Departments.Contains(Shift.Splits(i).Department) Then Continue For

                Hours += TimesheetUtilsv2_0._Split.modAPISplit.TotalWage(Shift.Splits(i), IncludeDespiteHideInBudget, Columns, siteCustomisedAward)
            Next

            Return Hours
        End Function

        ''' <summary>
        ''' Retrieves the splits merged. 
        ''' </summary>
        Public Function GetMergedSplits(Shift As ObsaTo.Core.Timesheet.Shift, Columns As List(Of PayGroup.Column)) As List(Of Timesheet.Split)
            'First we get a copy of our splist
            Dim Splits = New List(Of Timesheet.Split)

            For i = 0 To Shift.Splits.Count - 1
                ' Works on clones so that merging never changes the shift's own splits.
                Splits.Add(_comodMain.Clone(Shift.Splits(i)))
            Next

            'then we iterate backwards through, and if the start time of any split matches the end time of the one before it, is the same dept, role and no optional payments assigned, we merge it. 
            For i = Splits.Count - 1 To 1 Step -1
                ' The loop runs from the end, so after a merge the extended split at i-1 is next
                ' compared with i-2 and chains collapse. For example, 9:00-10:00, 10:00-11:00 and
                ' 11:00-12:00 become one 9:00-12:00 split. Only neighbours in list order whose
                ' times meet exactly are merged.
                If Splits(i).StartTime = Splits(i - 1).EndTime Then
                    ' A split with Opt set to Nothing counts as having no optional payments.
                    Dim haspaids = If(Splits(i).Opt Is Nothing, False, Splits(i).Opt.Count > 0)
                    Dim splitbhaspaids = If(Splits(i - 1).Opt Is Nothing, False, Splits(i - 1).Opt.Count > 0)
                    If Not haspaids AndAlso Not splitbhaspaids AndAlso Splits(i).Department = Splits(i - 1).Department AndAlso Splits(i).Role = Splits(i - 1).Role Then
                        ' The earlier split keeps its start and takes the later split's end.
                        Splits(i - 1).EndTime = Splits(i).EndTime


                        ' TSColumns is read by the same index as Columns. Only manual columns have
                        ' their minutes added; other columns keep the earlier split's values.
                        For ii = 0 To Columns.Count - 1
                            If Columns(ii).IsManual AndAlso (Splits(i - 1).TSColumns.Count > 0 OrElse Splits(i).TSColumns.Count > 0) Then
                                Splits(i - 1).TSColumns(ii).MinsNoSpanTimes1000 += Splits(i).TSColumns(ii).MinsNoSpanTimes1000
                            End If
                        Next

                        ' Removing at i is safe because the loop only moves to lower indexes.
                        Splits.RemoveAt(i)
                    End If
                End If
            Next

            ' Returns the clones; Shift.Splits keeps its original count and times.
            Return Splits
        End Function

    End Module
End Namespace

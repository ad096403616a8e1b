' Works out a day's minute and wage totals by walking the PaidSplits list and adding up figures
' from each split that passes a filter. The filters are: department (a single name where empty
' means every department, or a list where an empty list means every department), role type, the
' site a split was reallocated from, and the overtime flag. Wage totals call each split's own
' TotalWage, TotalWageExcludingLeave, GetWage or GetColumnWage, so this level only decides which
' splits count. Break minutes are the gaps between neighbouring splits, so they depend on
' PaidSplits being in time order. Nothing is cached, and each call walks the list again.
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clSubmitted
   Partial Public Class clDay

      ''' <summary>
      ''' Adds Span.Minutes of each split in the department, role splits included, because RoleType
      ''' is never checked. For example, 240 minutes in "Bar" and 180 in "Kitchen" give 240 for
      ''' "Bar" and 420 for "". Span is read without a Nothing check, so every counted split needs
      ''' one.
      ''' </summary>
      Public ReadOnly Property TotalMinutesInclRoles(Department As String) As Integer
         Get
            TotalMinutesInclRoles = 0
            For i = 0 To PaidSplits.Count - 1
               If Department = "" OrElse PaidSplits(i).Department = Department Then
                  TotalMinutesInclRoles += PaidSplits(i).Span.Minutes
               End If
            Next
         End Get
      End Property

      ''' <summary>
      ''' An empty list selects every split, but a Nothing list is not tested for, so callers pass
      ''' an empty list. List.Contains uses default string equality, so names must match exactly,
      ''' including case.
      ''' </summary>
      Public ReadOnly Property TotalMinutesInclRoles(Departments As List(Of String)) As Integer
         Get
            TotalMinutesInclRoles = 0
            For i = 0 To PaidSplits.Count - 1
               If Departments.Count = 0 OrElse Departments.Contains(PaidSplits(i).Department) Then
                  TotalMinutesInclRoles += PaidSplits(i).Span.Minutes
               End If
            Next
         End Get
      End Property

      ''' <summary>
      ''' Calculates entire day total minutes including role minutes for a particular site.
      ''' </summary>
      Public ReadOnly Property TotalMinutesInclRolesAtSite(Site As String) As Integer
         Get
            ' i is not assigned and starts at zero through VB's default Integer initialisation.
            Dim i As Integer
            Dim ending As Integer
            TotalMinutesInclRolesAtSite = 0
            ' ending is taken once before the loop, so the bound stays fixed at the count seen on
            ' entry.
            ending = PaidSplits.Count - 1
            Do While (i <= ending)
               ' Filters on ReallocatedFrom, not Department, and has no empty-means-all rule: an
               ' empty Site matches only splits whose ReallocatedFrom is empty or Nothing, since
               ' VB's = treats the two alike.
               If (PaidSplits(i).ReallocatedFrom = Site) Then
                  TotalMinutesInclRolesAtSite += PaidSplits(i).Span.Minutes
               End If
               i = (i + 1)
            Loop
         End Get
      End Property

      ''' <summary>
      ''' Each counted split's TotalWage is called with False first, plus the given subColumns and
      ''' award. A split must pass both the role filter and the department filter.
      ''' </summary>
      Public ReadOnly Property TotalWage(ForDepartment As String, subColumns As List(Of clColumn), siteCustomisedAward As CustomisedAward, Optional IncludeRoles As Boolean = True) As Single
         Get
            TotalWage = 0
            For i = 0 To PaidSplits.Count - 1
               ' With IncludeRoles False, only splits with an empty RoleType are kept, which
               ' leaves the wage of role time out of the total.
               If IncludeRoles OrElse PaidSplits(i).RoleType = "" Then
                  If ForDepartment = "" OrElse PaidSplits(i).Department = ForDepartment Then
                     TotalWage += PaidSplits(i).TotalWage(False, subColumns, siteCustomisedAward)
                  End If
               End If
            Next
         End Get
      End Property

      ''' <summary>
      ''' Same as the single-department form, except an empty ForDepartments list means every
      ''' department.
      ''' </summary>
      Public ReadOnly Property TotalWage(ForDepartments As List(Of String), subColumns As List(Of clColumn), siteCustomisedAward As CustomisedAward, Optional IncludeRoles As Boolean = True) As Single
         Get
            TotalWage = 0
            For i = 0 To PaidSplits.Count - 1
               If IncludeRoles OrElse PaidSplits(i).RoleType = "" Then
                  If ForDepartments.Count = 0 OrElse ForDepartments.Contains(PaidSplits(i).Department) Then
                     TotalWage += PaidSplits(i).TotalWage(False, subColumns, siteCustomisedAward)
                  End If
               End If
            Next
         End Get
      End Property

      ''' <summary>
      ''' Uses the same department rule as TotalWage but adds each split's TotalWageExcludingLeave.
      ''' It has no role filter, so role splits always count.
      ''' </summary>
      Public ReadOnly Property TotalWageExcludingLeave(ForDepartment As String, subColumns As List(Of clColumn), siteCustomisedAward As CustomisedAward) As Single
         Get
            TotalWageExcludingLeave = 0
            For i = 0 To PaidSplits.Count - 1
               If ForDepartment = "" OrElse PaidSplits(i).Department = ForDepartment Then
                  TotalWageExcludingLeave += PaidSplits(i).TotalWageExcludingLeave(False, subColumns, siteCustomisedAward)
               End If
            Next
         End Get
      End Property

      ''' <summary>
      ''' List form of the above; an empty list means every department.
      ''' </summary>
      Public ReadOnly Property TotalWageExcludingLeave(ForDepartments As List(Of String), subColumns As List(Of clColumn), siteCustomisedAward As CustomisedAward) As Single
         Get
            TotalWageExcludingLeave = 0
            For i = 0 To PaidSplits.Count - 1
               If ForDepartments.Count = 0 OrElse ForDepartments.Contains(PaidSplits(i).Department) Then
                  TotalWageExcludingLeave += PaidSplits(i).TotalWageExcludingLeave(False, subColumns, siteCustomisedAward)
               End If
            Next
         End Get
      End Property


      ''' <summary>
      ''' Keeps only splits whose RoleType equals RoleName exactly, so RoleName "" picks the
      ''' non-role splits. The result is the part of TotalWage(ForDepartment, ..., True) that
      ''' belongs to that one role.
      ''' </summary>
      Public ReadOnly Property RoleWage(ForDepartment As String, RoleName As String, subColumns As List(Of clColumn), siteCustomisedAward As CustomisedAward) As Single
         Get
            RoleWage = 0
            For i = 0 To PaidSplits.Count - 1
               If PaidSplits(i).RoleType = RoleName Then
                  If ForDepartment = "" OrElse PaidSplits(i).Department = ForDepartment Then
                     RoleWage += PaidSplits(i).TotalWage(False, subColumns, siteCustomisedAward)
                  End If
               End If
            Next
         End Get
      End Property

      ''' <summary>
      ''' Calculates entire day total minutes including role minutes for a particular column index.
      ''' </summary>
      Public Function GetSplitColumnMinutes(ColIndex As Integer, Department As String) As Single
         Dim i As Integer
         Dim ending As Integer
         GetSplitColumnMinutes = 0
         ending = PaidSplits.Count - 1
         Do While (i <= ending)
            If (Department = "" OrElse (PaidSplits(i).Department = Department)) Then
               ' Each split's column entry is cast to clTSCol before rawGetMinutes is read, so a
               ' column object of any other type raises InvalidCastException. The sum is returned
               ' as Single even though it counts minutes.
               GetSplitColumnMinutes += CType(PaidSplits(i).SplitColumnMinutes(ColIndex), clTSCol).rawGetMinutes()
            End If
            i = (i + 1)
         Loop
      End Function

      ''' <summary>
      ''' The day's minutes in one column over every department.
      ''' </summary>
      Public Function GetSplitColumnMinutes(ColIndex As Integer) As Single
         ' Passing "" makes every split count, which gives the same total as the
         ' SplitColumnMinutes property for the same ColIndex.
         Return GetSplitColumnMinutes(ColIndex, "")
      End Function

      ''' <summary>
      ''' Calculates entire day total minutes including role minutes for a particular column index.
      ''' </summary>
      Public Function GetSplitColumnMinutes(ColIndex As Integer, Departments As List(Of String)) As Single
         GetSplitColumnMinutes = 0
         For i = 0 To PaidSplits.Count - 1
            If Departments.Count = 0 OrElse Departments.Contains(PaidSplits(i).Department) Then
               ' Unlike the single-department overload, rawGetMinutes is called directly on what
               ' SplitColumnMinutes returns, without the clTSCol cast.
               GetSplitColumnMinutes += PaidSplits(i).SplitColumnMinutes(ColIndex).rawGetMinutes
            End If
         Next
      End Function

      ''' <summary>
      ''' Calculates day total minutes for a particular department.
      ''' </summary>
      Public Function GetPaidSplitMinutesForDepartment(Department As String, IncludeRoleMinutes As Boolean) As Integer
         Dim i As Integer
         Dim ending As Integer
         Dim paidSplit As clPaidSplit
         GetPaidSplitMinutesForDepartment = 0
         ending = PaidSplits.Count - 1
         Do While (i <= ending)
            paidSplit = PaidSplits(i)
            If (Department = "" OrElse (paidSplit.Department = Department)) Then
               ' A split with no Span is skipped here, so a split without times adds nothing
               ' instead of failing as it would in TotalMinutesInclRoles.
               If (Not (paidSplit.Span) Is Nothing) Then
                  ' For example, 300 plain minutes plus a 60-minute role split in "Bar" give 360
                  ' when IncludeRoleMinutes is True and 300 when it is False.
                  If (IncludeRoleMinutes OrElse (paidSplit.RoleType = "")) Then
                     GetPaidSplitMinutesForDepartment += paidSplit.Span.Minutes
                  End If
               End If
            End If
            paidSplit = Nothing
            i = (i + 1)
         Loop
      End Function

      ''' <summary>
      ''' Calculates day total minutes for a list of departments.
      ''' </summary>
      Public Function GetPaidSplitMinutesForDepartments(Departments As List(Of String), IncludeRoleMinutes As Boolean) As Integer
         GetPaidSplitMinutesForDepartments = 0
         For i = 0 To PaidSplits.Count - 1
            Dim paidSplit As clPaidSplit = PaidSplits(i)
            ' An empty list counts every department; the Span and role checks then work as in the
            ' single-department form.
            If Departments.Count = 0 OrElse Departments.Contains(paidSplit.Department) Then
               If paidSplit.Span IsNot Nothing Then
                  If IncludeRoleMinutes OrElse paidSplit.RoleType = "" Then
                     GetPaidSplitMinutesForDepartments += paidSplit.Span.Minutes
                  End If
               End If
            End If
            paidSplit = Nothing
         Next
      End Function


      ''' <summary>
      ''' Calculates the total break minutes
      ''' </summary>
      Public ReadOnly Property BreakMinutes() As Integer
         Get
            ' Minutes is used here as the loop bound, not as a running total.
            Dim i As Integer, Minutes As Integer
            BreakMinutes = 0
            ' The bound is the last index that still has a following split. With zero or one split
            ' it is below zero, so the loop exits at once and the result is 0.
            Minutes = PaidSplits.Count - 2
            Do While True
               If (i > Minutes) Then
                  Exit Do
               End If
               ' Each gap is the next split's StartTime minus this split's EndTime, so the list
               ' must be ordered by start. In StartTime units, an end at 720 followed by a start
               ' at 750 adds 30, while overlapping splits add a negative amount.
               BreakMinutes = (BreakMinutes +
                          (PaidSplits((i + 1)).Span.StartTime -
                           PaidSplits(i).Span.EndTime))
               i = (i + 1)
            Loop
         End Get
      End Property

      ''' <summary>
      ''' Adds column ColIndex over every split with no department filter, using the same clTSCol
      ''' cast as GetSplitColumnMinutes.
      ''' </summary>
      Public ReadOnly Property SplitColumnMinutes(ColIndex As Integer) As Single
         Get
            Dim wantedRow As Integer
            Dim endingrow As Integer
            SplitColumnMinutes = 0
            endingrow = PaidSplits.Count - 1
            wantedRow = 0
            Do While (wantedRow <= endingrow)
               SplitColumnMinutes += CType(PaidSplits(wantedRow).SplitColumnMinutes(ColIndex), clTSCol).rawGetMinutes()
               wantedRow = (wantedRow + 1)
            Loop
         End Get
      End Property

      Public ReadOnly Property RoleMinutes(RoleType As String, IncludeRolesInOT As Boolean) As Integer
         Get
            Dim paidSplitRowNo As Integer
            Dim ending As Integer
            RoleMinutes = 0
            paidSplitRowNo = 0
            ending = PaidSplits.Count - 1
            Do While (paidSplitRowNo <= ending)
               If (PaidSplits(paidSplitRowNo).RoleType = RoleType) Then
                  ' Role splits flagged IsOT are skipped unless IncludeRolesInOT is True. The
                  ' index must be moved on before Continue Do, or the loop would test the same row
                  ' forever.
                  If (Not (IncludeRolesInOT) AndAlso PaidSplits(paidSplitRowNo).IsOT) Then
                     paidSplitRowNo = (paidSplitRowNo + 1)
                     Continue Do
                  End If
                  RoleMinutes = (RoleMinutes + PaidSplits(paidSplitRowNo).Span.Minutes)
               End If
               paidSplitRowNo = (paidSplitRowNo + 1)
            Loop
         End Get
      End Property

      Public ReadOnly Property RoleMinutes(RoleType As String, Department As String, IncludeRolesInOT As Boolean) As Integer
         Get
            Dim ending As Integer
            Dim paidSplitRowNo As Integer
            RoleMinutes = 0
            paidSplitRowNo = 0
            ending = PaidSplits.Count - 1
            Do While (paidSplitRowNo <= ending)
               If (PaidSplits(paidSplitRowNo).RoleType = RoleType) Then
                  ' An empty Department turns off the department check, so only role type and
                  ' overtime decide.
                  If (Department <> "") Then
                     If (PaidSplits(paidSplitRowNo).Department <> Department) Then
                        ' As in the overtime skip, the index is moved on before Continue Do so the
                        ' loop keeps advancing.
                        paidSplitRowNo = (paidSplitRowNo + 1)
                        Continue Do
                     End If
                  End If
                  If (Not (IncludeRolesInOT) AndAlso PaidSplits(paidSplitRowNo).IsOT) Then
                     paidSplitRowNo = (paidSplitRowNo + 1)
                     Continue Do
                  End If
                  RoleMinutes = (RoleMinutes + PaidSplits(paidSplitRowNo).Span.Minutes)
               End If
               paidSplitRowNo = (paidSplitRowNo + 1)
            Loop
         End Get
      End Property

      Public ReadOnly Property RoleMinutes(RoleType As String, Departments As List(Of String), IncludeRolesInOT As Boolean) As Integer
         Get
            RoleMinutes = 0
            For i = 0 To PaidSplits.Count - 1
               If Departments.Count = 0 OrElse Departments.Contains(PaidSplits(i).Department) Then
                  ' The overtime test comes before the role test here, but both must pass, so the
                  ' result matches the other overloads.
                  If (Not (IncludeRolesInOT) AndAlso PaidSplits(i).IsOT) Then Continue For
                  If PaidSplits(i).RoleType = RoleType Then
                     RoleMinutes += PaidSplits(i).Span.Minutes
                  End If
               End If
            Next
         End Get
      End Property

      Public ReadOnly Property RoleMinutesAtSite(RoleType As String, Site As String, IncludeRolesInOT As Boolean) As Integer
         Get
            Dim paidSplitRowNo As Integer
            Dim ending As Integer
            RoleMinutesAtSite = 0
            paidSplitRowNo = 0
            ending = PaidSplits.Count - 1
            Do While (paidSplitRowNo <= ending)
               If (PaidSplits(paidSplitRowNo).RoleType = RoleType) Then
                  ' ReallocatedFrom must equal Site exactly, and an empty Site is not treated as
                  ' every site. As elsewhere, the index is moved on before each Continue Do.
                  If (PaidSplits(paidSplitRowNo).ReallocatedFrom <> Site) Then
                     paidSplitRowNo = (paidSplitRowNo + 1)
                     Continue Do
                  End If
                  If (Not (IncludeRolesInOT) AndAlso PaidSplits(paidSplitRowNo).IsOT) Then
                     paidSplitRowNo = (paidSplitRowNo + 1)
                     Continue Do
                  End If
                  RoleMinutesAtSite = (RoleMinutesAtSite + PaidSplits(paidSplitRowNo).Span.Minutes)
               End If
               paidSplitRowNo = (paidSplitRowNo + 1)
            Loop
         End Get
      End Property

      ''' <summary>
      ''' Calculates the total wage of the day including all department splits.
      ''' </summary>
      Public Function GetWage(IncludeDespiteHideInBudget As Boolean, subColumns As List(Of clColumn)) As Single
         ' Adds every split's GetWage with no department filter, passing
         ' IncludeDespiteHideInBudget through so each split decides what to leave out. No award is
         ' passed on this path.
         GetWage = 0
         For i = 0 To PaidSplits.Count - 1
            GetWage += PaidSplits(i).GetWage(IncludeDespiteHideInBudget, subColumns)
         Next
      End Function

      ''' <summary>
      ''' Calculates the total wage of the day for a department split.
      ''' </summary>
      Public Function GetDepartmentWage(Department As String, IncludeDespiteHideInBudget As Boolean, subColumns As List(Of clColumn)) As Single
         GetDepartmentWage = 0
         For i = 0 To PaidSplits.Count - 1
            ' An empty Department counts every split, which makes the result equal to GetWage with
            ' the same arguments.
            If (Department = "" OrElse PaidSplits(i).Department = Department) Then
               GetDepartmentWage += PaidSplits(i).GetWage(IncludeDespiteHideInBudget, subColumns)
            End If
         Next
      End Function

      ''' <summary>
      ''' Calculates the total wage of the day for a department split.
      ''' </summary>
      Public Function GetDepartmentWage(Departments As List(Of String), IncludeDespiteHideInBudget As Boolean, subColumns As List(Of clColumn)) As Single
         GetDepartmentWage = 0
         For i = 0 To PaidSplits.Count - 1
            ' An empty list counts every department, but a Nothing list is not tested for here.
            If Departments.Count = 0 OrElse Departments.Contains(PaidSplits(i).Department) Then
               GetDepartmentWage += PaidSplits(i).GetWage(IncludeDespiteHideInBudget, subColumns)
            End If
         Next
      End Function


      ''' <summary>
      ''' Calculates the total wage of the day for a specific department assignment for a specific column
      ''' </summary>
      Public Function GetDepartmentColumnWage(ByVal Department As String, ByVal ColumnIndex As Integer, ByVal IncludeDespiteHideInBudget As Boolean, subColumns As List(Of clColumn), siteCustomisedAward As CustomisedAward) As Single
         GetDepartmentColumnWage = 0
         For i = 0 To PaidSplits.Count - 1
            If (Department = "" OrElse PaidSplits(i).Department = Department) Then
               ' The last argument to each split's GetColumnWage is always False.
               GetDepartmentColumnWage += PaidSplits(i).GetColumnWage(ColumnIndex, IncludeDespiteHideInBudget, subColumns, siteCustomisedAward, False)
            End If
         Next
      End Function

      ''' <summary>
      ''' Calculates the total wage of the day for a specific department assignment for a specific column
      ''' </summary>
      Public Function GetDepartmentColumnWage(ByVal Departments As List(Of String), ByVal ColumnIndex As Integer, ByVal IncludeDespiteHideInBudget As Boolean, subColumns As List(Of clColumn), siteCustomisedAward As CustomisedAward) As Single
         GetDepartmentColumnWage = 0
         For i = 0 To PaidSplits.Count - 1
            ' Unlike the other list overloads, a Nothing Departments is accepted and treated like
            ' an empty list, so every split counts.
            If Departments Is Nothing OrElse Departments.Count = 0 OrElse Departments.Contains(PaidSplits(i).Department) Then
               GetDepartmentColumnWage += PaidSplits(i).GetColumnWage(ColumnIndex, IncludeDespiteHideInBudget, subColumns, siteCustomisedAward, False)
            End If
         Next
      End Function

      ''' <summary>
      ''' Calculates the total wage of the day for a specific column at a specific site.
      ''' </summary>
      Public Function GetLocWage(ByVal ReallocatedFromSiteName As String, ByVal Department As String, ByVal ColumnIndex As Integer, ByVal IncludeDespiteHideInBudget As Boolean, subColumns As List(Of clColumn), siteCustomisedAward As CustomisedAward) As Single
         GetLocWage = 0
         For i = 0 To PaidSplits.Count - 1
            ' A non-empty Department that does not match skips the split. An empty Department
            ' keeps every department, leaving only the site test.
            If Not Department = "" AndAlso Not PaidSplits(i).Department = Department Then Continue For
            ' The site must match ReallocatedFrom exactly, so "" selects only splits that have no
            ' ReallocatedFrom value.
            If ReallocatedFromSiteName = PaidSplits(i).ReallocatedFrom Then
               GetLocWage += PaidSplits(i).GetColumnWage(ColumnIndex, IncludeDespiteHideInBudget, subColumns, siteCustomisedAward, False)
            End If
         Next
      End Function

      ''' <summary>
      ''' Calculates the total wage of the day that includes all department splits for a column index.
      ''' </summary>
      Public Function GetColumnWage(ColIndex As Integer, IncludeDespiteHideOnBudget As Boolean, subColumns As List(Of clColumn), siteCustomisedAward As CustomisedAward, Optional Department As String = "") As Single
         GetColumnWage = 0
         For i = 0 To PaidSplits.Count - 1
            If Department = "" OrElse PaidSplits(i).Department = Department Then
               ' With Department left at its default "", this is the column wage for the whole
               ' day. It passes the same arguments as GetDepartmentColumnWage, so the two agree
               ' for the same department.
               GetColumnWage += PaidSplits(i).GetColumnWage(ColIndex, IncludeDespiteHideOnBudget, subColumns, siteCustomisedAward, False)
            End If
         Next
      End Function

   End Class


End Class
End Namespace

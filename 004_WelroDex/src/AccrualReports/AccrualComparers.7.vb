' Builds the printable accrual-adjustment report sections for one employee or for a whole staff
' list, and checks whether any role allows booking. FillReportSections reloads the staff list,
' picks the employees to report on, and for each one adds a BuildEmployeeSection2 section to the
' first print document and a BuildEmployeeSection section to the second. BuildEmployeeSection
' reads the employee's accruals for the pay group in effect at the end date and emits one
' five-column row per adjustment effective by that date. Both builders share the module-level
' StaffList, which FillReportSections must populate before either is called.
Imports WelroDex
Imports WelroDex.StaffUtilsv2_0

Namespace AccrualReports
Partial Module AccrualComparers

#Region " Timesheets "

    ''' <summary>
    ''' Returns a section whose title carries the staff name and end date. It has one row for each
    ''' adjustment of a matching accrual effective on or before fdEndDate, or a single placeholder
    ''' row when there are none; an empty sAccrualName matches every accrual.
    ''' </summary>
    Public Function BuildEmployeeSection(ByVal foParent As Form, ByVal foStaff As clStaff, ByVal fdStartDate As Date, ByVal fdEndDate As Date, ByRef fsMessage As String, ByVal sAt As String, ByVal sPayGroupCode As String, ByVal sStaffCode As String, ByVal fsStaffName As String, ByVal sAccrualName As String) As clPrintData.SectionDetail

        Dim section As clPrintData.SectionDetail
        Dim header As clPrintData.HeadingRowDetail
        Dim row As clPrintData.RowDetail
        Dim grRow As clPrintData.RowDetail
        Dim oPayGroup As clGroups.clPayGroup

        Dim lsAccrualEntries As List(Of clAccruals.clAccrual)
        Dim oAccruals As clAccruals
        Dim lnEntry As Integer
        Dim lnAccEntIdx As Integer
        Dim loAdjust As clAccruals.clAdjust
        Dim lnAccrualTotal As Integer
        Dim lnAdjustIdx As Integer
        Dim lnAdjusts As Integer
        Dim lnAdjusttype As enmAdjustType

        ' The pay group is taken as at the report end date, so the membership check below uses the
        ' groups in effect on that date.
        oPayGroup = _comodFiles.Groups.GetPayGroupAt(fdEndDate)

        'LIst of accrual entries
        lsAccrualEntries = New List(Of clAccruals.clAccrual)

        ' When the code is not in that pay group, nothing is read and the list stays empty, so the
        ' section ends up with only the placeholder row.
        If oPayGroup.IndexOfGroup(sPayGroupCode) <> -1 Then
            If sAt <> "" Then
                ReadAccrualsForEmployee(foParent, False, sStaffCode, sAt, True, foStaff, oPayGroup, lsAccrualEntries, True, False)
            Else
                ' With no site given, the name of the first configured site is passed instead.
                ReadAccrualsForEmployee(foParent, False, sStaffCode, _comodFiles.GarviDex.Sites(0).SiteName, True, foStaff, oPayGroup, lsAccrualEntries, True, False)
            End If
        End If

        section = New clPrintData.SectionDetail(StringTable.StringTable.GetMessageText(366526) & fsStaffName & CStr(LookupString(514634)) & Format(fdEndDate, CStr(LookupString(247118))), 50, 28, 100, False)

        ' The header defines five columns, so every data row below must add five cells in this
        ' same order.
        header = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        header.Cells.AddText("ACCRUAL ", , , , False, Nothing)
        header.Cells.AddText(("DUE DATE"), , , , False, Nothing)
        header.Cells.AddText(("TYPE"), , , , False, Nothing)
        header.Cells.AddText(("TIME"), , , , False, Nothing)
        header.Cells.AddText(("COMMENT"), , , , False, Nothing)
        section.HeadingRows.Add(header)

        oAccruals = New clAccruals
        ' If the newly created clAccruals holds an entry for this staff code, that entry's accrual
        ' list replaces the one filled above; otherwise the list read for the employee is kept.
        lnAccEntIdx = FindEntryIndex(oAccruals, sStaffCode)
        If lnAccEntIdx <> -1 Then
            lsAccrualEntries = oAccruals.Entries(lnAccEntIdx).Accruals
        End If

        ' With an empty list this is -1, so the loop "0 To -1" runs zero times.
        lnAccrualTotal = lsAccrualEntries.Count - 1

        For lnEntry = 0 To lnAccrualTotal
            If lsAccrualEntries(lnEntry).Name = sAccrualName OrElse sAccrualName = "" Then

                ' Adjustments are sorted by effective order before listing, so rows appear in that
                ' order within each accrual.
                lsAccrualEntries(lnEntry).Adjustments.Sort(AddressOf ComparisonCache.[Default].CompareByEffectiveOrder)
                lnAdjusts = lsAccrualEntries(lnEntry).Adjustments.Count - 1

                For lnAdjustIdx = 0 To lnAdjusts
                    loAdjust = lsAccrualEntries(lnEntry).Adjustments(lnAdjustIdx)

                    ' Adjustments dated after the end date are skipped; with an end date of
                    ' 30-Jun, an adjustment effective 01-Jul adds no row.
                    If fdEndDate >= loAdjust.Effective Then 'We could display it in this section!

                        row = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular) 'Set up a row....
                        row.Cells.AddText(lsAccrualEntries(lnEntry).Name, , , , False, Nothing)
                        row.Cells.AddText(loAdjust.Effective.ToString("dd-MMM-yyyy"), , , , False, Nothing)

                        'TIME
                        lnAdjusttype = loAdjust.Type
                        ' Only these three types add the TYPE and TIME cells; any other type adds
                        ' neither.
                        Select Case lnAdjusttype
                            Case enmAdjustType.ADD_VALUE
                                row.Cells.AddText("Add", , , , False, Nothing)
                                ' Stored minutes are shown as hours with two decimals, e.g. 90
                                ' minutes gives "1.50" and 600 gives "10.00".
                                row.Cells.AddText(Format(loAdjust.Minutes / 60, "###0.00"), , , , False, Nothing)
                            Case enmAdjustType.SUBTRACT_VALUE
                                row.Cells.AddText("Subtract", , , , False, Nothing)
                                row.Cells.AddText(Format(loAdjust.Minutes / 60, "###0.00"), , , , False, Nothing)
                            Case enmAdjustType.SET_TO_VALUE
                                row.Cells.AddText("Set to", , , , False, Nothing)
                                ' A set-to value carries a looked-up text prefix before the hours.
                                row.Cells.AddText(CStr(LookupString(514566)) & Format(loAdjust.Minutes / 60, "###0.00"), , , , False, Nothing)
                        End Select

                        'COMMENT
                        row.Cells.AddText(loAdjust.Comment, , , , False, Nothing)

                        section.Rows.Add(row)

                    End If

                    loAdjust = Nothing
                Next lnAdjustIdx
            End If
        Next

        ' Column styles and borders are applied to columns 0 to 4 only when real rows exist.
        If section.Rows.Count > 0 Then
            section.ApplyColumnStyle(0, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.ALL)
            section.ApplyColumnStyle(1, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.ALL)
            section.ApplyColumnStyle(2, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.ALL)
            section.ApplyColumnStyle(3, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.ALL)
            section.ApplyColumnStyle(4, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular, clPrintData.enumBorders.ALL)
        Else
            ' The placeholder row holds the looked-up text plus four blank cells, padding it to
            ' the header's five columns.
            grRow = New clPrintData.RowDetail(20, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            grRow.Cells.AddText(CStr(LookupString(520870)), , , , False, Nothing)
            grRow.Cells.AddText("", , , , False, Nothing)
            grRow.Cells.AddText("", , , , False, Nothing)
            grRow.Cells.AddText("", , , , False, Nothing)
            grRow.Cells.AddText("", , , , False, Nothing)
            section.Rows.Add(grRow)
        End If

        Return section

    End Function

    ''' <summary>
    ''' Fills foPrintData with BuildEmployeeSection2 sections and foPrintData2 with
    ''' BuildEmployeeSection sections. It returns True when the first document got a non-empty first
    ''' section, and sets foPrintData2 to Nothing for the caller when it received no sections.
    ''' </summary>
    Public Function FillReportSections(ByVal fbSingleStaff As Boolean, ByRef foPrintData As clPrintData, ByRef foPrintData2 As clPrintData, ByVal fdEndDate As Date, ByVal fsStaffCode As String, ByRef fsMessage As String, ByVal fsSite As String, ByVal fbIncludeTerminated As Boolean) As Boolean

        Dim ldStartDate As Date
        Dim loPayGroup As clGroups.clPayGroup
        Dim lnStaffIdx As Integer
        Dim lnLastStaff As Integer
        Dim lnIdx As Integer
        Dim lnGroupIdx As Integer

        ' Now is the fallback start date when a single employee has no start date set.
        ldStartDate = Now
        loPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)

        ' The staff list is reloaded on every call, and the converted StaffList is what all later
        ' lookups and both section builders use.
        ReadStaff(Nothing, _comodMain.gbUsingSiteLevelDepartments, False, fsSite, StaffList, Nothing, _staffList, False, True, True, True, True, False, True, Nothing, False)
        StaffList = modAPIStaffv2_0.ConvertToclStaffForPrinting(_staffList)

        If fbSingleStaff Then
            lnStaffIdx = StaffList.IndexOf(fsStaffCode, True)
            ' The staff code is not checked against the list before the start date and name are
            ' read.
            If StaffList(lnStaffIdx).StartDateSet Then
                ldStartDate = StaffList(lnStaffIdx).StartDate
            End If

            foPrintData.Sections.Add(BuildEmployeeSection2(Nothing, StaffList, ldStartDate, fdEndDate, fsMessage, fsSite, StaffList(lnStaffIdx).PayGroup, fsStaffCode, StaffList(lnStaffIdx).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False), ""))
            foPrintData2.Sections.Add(BuildEmployeeSection(Nothing, StaffList, ldStartDate, fdEndDate, fsMessage, fsSite, StaffList(lnStaffIdx).PayGroup, fsStaffCode, StaffList(lnStaffIdx).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False), ""))

            ' Two sections were just added, so the count test always passes here; the result
            ' depends only on whether the first section is Nothing.
            If foPrintData.Sections(0) Is Nothing Then
                Return False
            ElseIf foPrintData.Sections.Count > 0 Then
                If foPrintData2.Sections.Count = 0 Then
                    foPrintData2 = Nothing
                End If
                Return True
            Else
                Return False
            End If
        End If

        ' Every staff entry is filtered in turn: non-payroll entries, other sites, terminated
        ' staff (unless included) and pay groups without accruals are skipped.
        lnLastStaff = CountStaffEntries(StaffList) - 1

        For lnIdx = 0 To lnLastStaff
            If Not StaffList(lnIdx).IsNonPayrollEntry Then
                ' An empty site, or a site equal to the looked-up text, means no site filtering.
                If fsSite = "" OrElse fsSite = CStr(LookupString(25274)) OrElse StaffList(lnIdx).Sites.Contains(fsSite) Then
                    If fbIncludeTerminated OrElse Not IsEntryTerminated(StaffList(lnIdx)) Then
                        lnGroupIdx = loPayGroup.IndexOfGroup(StaffList(lnIdx).PayGroup)
                        ' IndexOfGroup returns -1 for an unknown group, and AndAlso keeps the
                        ' Groups lookup from running in that case.
                        If lnGroupIdx <> -1 AndAlso loPayGroup.Groups(lnGroupIdx).Accruals.Count > 0 Then
                            ' Staff without a start date are left out of both documents entirely,
                            ' unlike the single-staff path, which falls back to Now.
                            If StaffList(lnIdx).StartDateSet Then
                                foPrintData.Sections.Add(BuildEmployeeSection2(Nothing, StaffList, StaffList(lnIdx).StartDate, fdEndDate, fsMessage, fsSite, StaffList(lnIdx).PayGroup, StaffList(lnIdx).Code, StaffList(lnIdx).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False), ""))
                                foPrintData2.Sections.Add(BuildEmployeeSection(Nothing, StaffList, StaffList(lnIdx).StartDate, fdEndDate, fsMessage, fsSite, StaffList(lnIdx).PayGroup, StaffList(lnIdx).Code, StaffList(lnIdx).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False), ""))
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Returns False when nothing was added; for example, if no staff pass the filters, both
        ' documents stay empty and foPrintData2 is left unchanged.
        If foPrintData.Sections.Count > 0 AndAlso foPrintData.Sections(0) IsNot Nothing Then
            If foPrintData2.Sections.Count = 0 Then
                foPrintData2 = Nothing
            End If
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns True as soon as any role in the pay group in effect now has AllowBook set, and False
    ''' when the group has no roles.
    ''' </summary>
    Public Function AnyRoleAllowsBook() As Boolean

        Dim lbAllowBook As Boolean
        Dim loPayGroup As clGroups.clPayGroup
        Dim lnLastRole As Integer
        Dim lnRoleIndex As Integer

        lbAllowBook = False
        loPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)

        lnLastRole = loPayGroup.Roles.Count - 1
        For lnRoleIndex = 0 To lnLastRole
            If loPayGroup.Roles(lnRoleIndex).AllowBook Then
                lbAllowBook = True
                Exit For
            End If
        Next

        Return lbAllowBook

    End Function

#End Region

End Module
End Namespace

' Builds the rows and grid layout of a staff entitlements report. AddRow turns one staff item into
' a DataRow of StaffDataTable: name with an optional site suffix, codes, gender, age, site,
' department and pay data, plus one column for each entitlement of the staff member's pay group,
' marked as allowed or not allowed. FormatGrid then centres every column named in _columnNames on
' ReportGrid, so rows should be bound to the grid before it runs. The shared functions at the end
' return this form's controls from an Object target, or forward to helpers on other forms.
Imports WelroDex.clsFormWrappers
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGEntitlements
        Inherits frmRGStaffList

        ''' <summary>
        ''' Optional columns are written only when their check box is checked at call time. The row
        ''' reaches StaffDataTable only at the end, and only if the pay group yields entitlements.
        ''' </summary>
        Public Overrides Sub AddRow(StaffItem As ObsaTo.Core.StaffListItem, thisInfo As clsSiteFiles, siteCode1 As String, SavedGarviDex As clGarviDexSettings, SavedAccess As clAccess)

            ' The bounds 0 To 0 make the body run exactly once, so each call builds at most one
            ' row.
            For rowIndex As Integer = 0 To 0
                Dim dr As DataRow = StaffDataTable.NewRow

                If chkShowPayrollcode.Checked Then
                    dr(Global.StringTable.StringTable.GetMessageText(25382)) = StaffItem.ExternalPayrollCode
                End If

                ' GetFirstSurname reaches the radio button through this form. When it is checked
                ' the name reads first name, a space, then surname; otherwise surname, a separator
                ' text and first name.
                If CType(GetFirstSurname(Me), RadioButton).Checked Then
                    dr("Staff/PayGroup") = StaffItem.FirstName & " " & StaffItem.Surname
                Else
                    dr("Staff/PayGroup") = StaffItem.Surname & Global.StringTable.StringTable.GetMessageText(16830) & StaffItem.FirstName
                End If

                If Not chkRestrictToMainSite.Checked Then
                    If StaffItem.Sites.Count > 1 Then
                        ' The site suffix is added only for staff with more than one site whose
                        ' first site is not the report's site.
                        If StaffItem.Sites(0) <> siteCode1 Then
                            ' The site files for the staff member's first listed site are used
                            ' only to get that site's name for the suffix.
                            Dim siteFiles As clsSiteFiles = Global.CompilerShims.RosterHelpers.GetSiteFiles(Me, CStr(StaffItem.Sites(0)), SavedGarviDex, SavedAccess)
                            If siteFiles.SiteName() <> "" Then
                                With dr
                                    ' The wrapped site name is appended to the name cell set
                                    ' above, so the name must be written before this step.
                                    .Item("Staff/PayGroup") = .Item("Staff/PayGroup") & (Global.StringTable.StringTable.GetMessageText(44902) & siteFiles.SiteName() & Global.StringTable.StringTable.GetMessageText(16844))
                                End With
                            End If
                        End If
                    End If
                End If

                ' GetOldStaffCode casts its Object argument to StaffListItem before reading
                ' OldStaffCode.
                dr(Global.StringTable.StringTable.GetMessageText(67442)) = GetOldStaffCode(StaffItem)
                dr(Global.StringTable.StringTable.GetMessageText(320722)) = StaffItem.Gender

                If chkShowBaseRate.Checked Then
                    ' The base rate is formatted with a format string taken from the message
                    ' table.
                    dr(Global.StringTable.StringTable.GetMessageText(321076)) = Format(GetBaseRate(StaffItem), Global.StringTable.StringTable.GetMessageText(185416))
                End If

                'DOB
                Dim age As Integer = 0
                If StaffItem.DOB.Set Then
                    ' The value is checked through its string form, so a set value that does not
                    ' read as a date leaves age at 0 and writes no date of birth.
                    If IsDate(StaffItem.DOB.Value.ToString) Then
                        ' Age is counted in whole calendar years, so the day before the 20th birthday
                        ' gives 19.
                        age = Now.Year - StaffItem.DOB.Value.Year
                        ' AddYears(-age) moves today back by the year difference. If the birth
                        ' date is later than that point, this year's birthday has not come yet, so
                        ' one year is taken off.
                        If StaffItem.DOB.Value.Date > Now.Date.AddYears(-age) Then age -= 1
                        dr(Global.StringTable.StringTable.GetMessageText(513696)) = StaffItem.DOB.Value
                    End If
                End If
                ' Age stays 0 when the date of birth is unset or not a valid date.
                dr(Global.StringTable.StringTable.GetMessageText(354816)) = age

                If StaffItem.TerminationDate.Set Then
                    ' Without a set termination date, the column is not written.
                    dr(Global.StringTable.StringTable.GetMessageText(320686)) = StaffItem.TerminationDate.Value
                End If

                ' The site column uses thisInfo, the site being reported, not the first listed
                ' site used for the name suffix.
                dr(Global.StringTable.StringTable.GetMessageText(319492)) = thisInfo.SiteName()
                dr(Global.StringTable.StringTable.GetMessageText(337080)) = StaffItem.FirstName
                dr(Global.StringTable.StringTable.GetMessageText(586042)) = StaffItem.Surname

                Dim department As String = ""
                ' Only the first department for this site is shown; none gives an empty string.
                If StaffItem.SiteInfo(siteCode1).Departments.Count > 0 Then
                    department = StaffItem.SiteInfo(siteCode1).Departments(0).ToString
                End If
                dr(Global.StringTable.StringTable.GetMessageText(514438)) = department

                dr("Pay Group") = StaffItem.PayGroup
                dr(Global.StringTable.StringTable.GetMessageText(320756)) = StaffItem.PayLevel

                If chkNonPayrollStaff.Checked Then
                    ' A non-payroll staff member gets the same text used below for allowed
                    ' entitlements; everyone else gets an empty string.
                    dr(Global.StringTable.StringTable.GetMessageText(586090)) = If(StaffItem.IsNonPayroll, Global.StringTable.StringTable.GetMessageText(23304), "")
                End If

                ' Entitlements come from the version of the site's pay groups active now.
                Dim entitlements As List(Of clGroups.clEntitle) = CType(PayGroupUtilsv2_0.modAPIPayGroupv2_0.ConvertToOldPayGroupFormat(PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(_comodMain.Clone(Of ObsaTo.Core.PayGroups)(thisInfo.Site_PayGroups(Me)), Now)), clGroups.clPayGroup).GroupEntitlements(StaffItem.PayGroup, True)

                ' An empty entitlement list skips both the entitlement columns and the row itself.
                If entitlements.Count <> 0 Then
                    Dim count As Integer
                    For count = 0 To entitlements.Count - 1
                        ' Every entitlement starts with the allowed text.
                        Dim allowedText As String = Global.StringTable.StringTable.GetMessageText(23304)
                        ' Entitlements listed in NotAllowed get the second text; all others keep
                        ' the default.
                        If StaffItem.NotAllowed.Contains(entitlements(count).Name) Then
                            ' The name match against NotAllowed is exact, via Contains on that
                            ' collection.
                            allowedText = Global.StringTable.StringTable.GetMessageText(23166)
                        End If
                        ' Each entitlement name is used as a column name, so StaffDataTable must
                        ' already have a column for it.
                        dr(entitlements(count).Name) = allowedText
                    Next

                    ' The row is added only when the pay group has at least one entitlement, so
                    ' staff with none never appear in the report.
                    StaffDataTable.Rows.Add(dr)
                End If
            Next

        End Sub


        ''' <summary>
        ''' Each pass turns redraw off, rebuilds the centred style, and aligns the column header and
        ''' its cells. It then autosizes all columns and turns redraw back on, so the grid is
        ''' resized once per listed name.
        ''' </summary>
        Public Sub FormatGrid()

            ' _columnNames must be filled before this is called.
            For count As Integer = 0 To _columnNames.Count - 1
                With ReportGrid
                    .Redraw = False
                    Try
                        ' The style is removed and added again on each pass; errors from Remove
                        ' are ignored.
                        .Styles.Remove("ColumnCentered")
                    Catch ex As Exception
                    End Try
                    ' Adding the style again after the removal gives each pass a fresh
                    ' ColumnCentered style with top-centre alignment.
                    .Styles.Add("ColumnCentered").TextAlign = TextAlignEnum.CenterTop

                    ' A name that is not found gives a negative index. That column is then skipped
                    ' both here and in the cell loop below.
                    Dim Colindex As Integer = .Cols.IndexOf(_columnNames(count))
                    If Not Colindex < 0 Then
                        .Cols(Colindex).TextAlign = TextAlignEnum.CenterTop
                        .Cols(Colindex).TextAlignFixed = TextAlignEnum.CenterTop
                    End If

                    Dim GridRow As Integer
                    ' The loop covers every row from 0, including fixed header rows, so header
                    ' cells that are not node rows also get the centred style.
                    For GridRow = 0 To .Rows.Count - 1
                        ' Node rows keep their own style.
                        If Colindex >= 0 AndAlso Not .Rows(GridRow).IsNode Then
                            .SetCellStyle(GridRow, Colindex, .Styles("ColumnCentered"))
                        End If
                    Next

                    .AutoSizeCols()
                    .Redraw = True
                End With
            Next
        End Sub

        ''' <summary>
        ''' Returns the message text for an id, typed as Object.
        ''' </summary>
        Friend Shared Function GetString4(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function

        ''' <summary>
        ''' Forwards to the date helper of frmRGClockOnDepartmentandRoleMobileOnly.
        ''' </summary>
        Friend Shared Function GetDateValue(ByVal picker As Object) As Date
            Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetDateValue(picker)
        End Function

        Friend Shared Function GetNow() As Date
            Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetNow()
        End Function

        ''' <summary>
        ''' Forwards to the site name helper of frmRGMultiSiteTimeSheet.
        ''' </summary>
        Friend Shared Function GetSiteName(ByVal siteFiles As Object) As Object
            Return Global.WelroDex.frmRGMultiSiteTimeSheet.GetSiteName(siteFiles)
        End Function

        Friend Shared Function HasRestrictedDepartments(ByVal siteFiles As Object) As Boolean
            Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.HasRestrictedDepartments(siteFiles)
        End Function

        ''' <summary>
        ''' Forwards to AdjustForDummySites on frmRGClockOnDepartmentandRoleMobileOnly, passing both
        ''' arguments unchanged.
        ''' </summary>
        Friend Shared Function AdjustForDummySites2(ByVal siteFiles As Object, ByVal value As Object) As Object
            Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.AdjustForDummySites(siteFiles, value)
        End Function

        ''' <summary>
        ''' Control getters like this one use DirectCast, so a target of any other type throws
        ''' InvalidCastException instead of returning Nothing.
        ''' </summary>
        Friend Shared Function GetDobEndPicker(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements).dtpdobend
        End Function

        Friend Shared Function GetDobStartPicker(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements).dtpdobstart
        End Function

        Friend Shared Function GetFirstSurname(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements).rdFirstSurname
        End Function

        Friend Shared Function GetIncludePayrollStaffCheckBox(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements).chkIncludePayrollStaff
        End Function

        Friend Shared Function GetNonPayrollStaffCheckBox(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements).chkNonPayrollStaff
        End Function

        ''' <summary>
        ''' Unlike its neighbours, this getter casts the target to frmRGSiteListSelection.
        ''' </summary>
        Friend Shared Function GetReportAsSubsitesCheckBox(ByVal target As Object) As Object
            Return DirectCast(target, frmRGSiteListSelection).chkReportAsSubsites
        End Function

        Friend Shared Function GetRestrictToMainSiteCheckBox(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements).chkRestrictToMainSite
        End Function

        Friend Shared Function GetShowTerminatedCheckBox(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements).chkShowTerminated
        End Function

        ''' <summary>
        ''' The target here is a StaffListItem, not a form.
        ''' </summary>
        Friend Shared Function GetOldStaffCode(ByVal target As Object) As Object
            Return DirectCast(target, ObsaTo.Core.StaffListItem).OldStaffCode
        End Function

        Friend Shared Function GetStartDateEndPicker(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements).dtpstartdateend
        End Function

        Friend Shared Function GetTermDateCheckBox(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements)._chktermdate
        End Function

        Friend Shared Function GetTermDateEndPicker(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements).dtptermdateend
        End Function

        ''' <summary>
        ''' Works on any CheckBox, such as the controls returned by the getters above, and throws
        ''' InvalidCastException for other types.
        ''' </summary>
        Friend Shared Function IsChecked(ByVal target As Object) As Boolean
            Return DirectCast(target, CheckBox).Checked
        End Function
    End Class
End Class

End Namespace

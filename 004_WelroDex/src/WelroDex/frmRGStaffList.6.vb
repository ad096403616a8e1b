' Builds the data table for a staff list report across every selected site. Working copies of the
' global settings and access data are taken first, handed to the per-site loaders, and written
' back into _comodFiles at the end or on failure. Each site's staff list is run through
' department, termination, payroll and date filters plus IsStaffEligible, and the survivors are
' added with AddRow. The finished table is then filtered and sorted through DataTable.Select, with
' Qualifications reports getting an extra column.
Imports C1.C1Report
Imports ObsaTo.Core
Imports ObsaTo.Common
Imports ObsaTo.Common.Constants
Namespace WelroDex
Partial Public Class frmRGStaffList
    Inherits frmRGBaseReport


#Region " GetData "

    ''' <summary>
    ''' Returns StaffDataTable after MakeDataTable has prepared it and AddRow has filled it; the
    ''' form is unlocked after each site and again at the end.
    ''' </summary>
    Public Overrides Function GetData() As DataTable


        Dim LSet As clGarviDexSettings
        Dim accact As clAccess
        Dim itemCount As Long
        Dim sortOrder, params As String
        Dim max, cnt As Integer
        Dim mSiteKey As String
        Dim mSiteFiles As clsSiteFiles
        Dim mStaffList As StaffList
        Dim includeSubSites As Boolean
        Dim itemMax, rowindex As Integer
        Dim mstaffitm As StaffListItem
        Dim qualified As Boolean
        Dim sStartDate As String, sEndDate As String
        Dim sparms() As DataRow
        Dim userName As String
        Dim d As DateTime

        MakeDataTable()
        ShowTotalsAtTop = True
        userName = Cloud.Session.modSession.Username

        ' These copies are both the inputs passed to each site's loaders and the snapshot put back
        ' into _comodFiles when the report finishes or fails.
        LSet = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        accact = CType(CloneAccess(_comodFiles.Access), clAccess)

        Dim sNoSitesSelected As New SortedList(Of String, String)

        _comodLockForm.ForceReEnableControls(Nothing)

        itemCount = 0
        ' The loop indexes the keys of SelectedSitesList(True), so SRSites(False) serves as their
        ' count; a value of 0 makes max -1 and the loop does not run.
        max = SRSites(False) - 1
        For cnt = 0 To max
            Try
                mSiteKey = SRSites.SelectedSitesList(True).Keys(cnt)

                mSiteFiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, mSiteKey, LSet, accact)
                CompilerShims.RosterHelpers.TryLoadAccount(mSiteKey)
                ' Each site replaces the pay level and qualification copies left in these form
                ' fields by the previous site.
                mPayLevels = _comodMain.Clone(Of clPayLevels)(mSiteFiles.Site_Pay_Levels_V1)
                _qualifications = _comodMain.Clone(Of clQualifications)(mSiteFiles.Site_Pay_Level_Auto_Adjustments_V1)
                IsStringValid(mSiteKey)

                mStaffList = mSiteFiles.Site_Stafflist
                mSiteFiles.SiteName()

                ' Sub-sites are included when both the checkbox and the setting allow it, or
                ' always when this location is the central payroll bureau.
                includeSubSites = SRSites.chkReportAsSubsites.Checked AndAlso _comodFiles.GarviDex.PrintSubSitesSeperatelty
                If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                    includeSubSites = True
                End If

                If includeSubSites Then
                    mStaffList = CType(AdjustForDummySites(mSiteFiles, mSiteFiles.Site_Stafflist), StaffList)
                End If

                itemMax = mStaffList.Items.Count - 1
                For rowindex = 0 To itemMax
                    itemCount += 1
                    ' Progress is reported per site, counted from 1, but refreshed once for every
                    ' staff row.
                    Call ShowProgress(cnt + 1, SRSites(False), CStr(GetLocalizedText(551822)))

                    mstaffitm = mStaffList.Items(rowindex)

                    ' Remove the dept not relate to user access level
                    If Not mSiteFiles.RestrictDepartments OrElse mSiteFiles.AllDepartmentsAccessible OrElse mSiteFiles.EmployeeInAllowedDepts(mstaffitm) Then

                        ' Terminated Flag is handled here
                        qualified = chknonterminated.Checked AndAlso Not mstaffitm.TerminationDate.Set
                        ' If neither the non-terminated nor the terminated box is ticked, no one
                        ' qualifies.
                        qualified = qualified OrElse (chkShowTerminated.Checked And mstaffitm.TerminationDate.Set)

                        ' This narrows the result by payroll status; with both payroll boxes
                        ' unticked every row fails.
                        qualified = qualified And ((mstaffitm.IsNonPayroll AndAlso chkNonPayrollStaff.Checked) Or
                                                   (Not mstaffitm.IsNonPayroll And chkIncludePayrollStaff.Checked))

                        If _chktermdate(False) AndAlso mstaffitm.TerminationDate.Set Then
                            ' The range is inclusive, and staff without a termination date skip
                            ' this check entirely. Example: with a range of 1 to 31 Jan, 15 Jan
                            ' passes and 1 Feb fails. Picker values are cut to midnight by .Date.
                            qualified = (qualified And mstaffitm.TerminationDate.Set) AndAlso DateTime.Compare(mstaffitm.TerminationDate.Value, dtptermdatestart.Value.Date) >= 0
                            qualified = (qualified And mstaffitm.TerminationDate.Set) AndAlso DateTime.Compare(mstaffitm.TerminationDate.Value, dtpTermDateEnd.Value.Date) <= 0
                        End If

                        ' DOB is handled here
                        If DobGroupCheck(False) AndAlso mstaffitm.DOB.Set Then
                            ' The same inclusive range test applies to date of birth, again only
                            ' when one is set.
                            qualified = (qualified And mstaffitm.DOB.Set) AndAlso DateTime.Compare(mstaffitm.DOB.Value, dtpDobStart.Value.Date) >= 0
                            qualified = (qualified And mstaffitm.DOB.Set) AndAlso DateTime.Compare(mstaffitm.DOB.Value, dtpDobEnd.Value.Date) <= 0
                        End If

                        ' Start Date is handled here
                        If _chkStartdate(False) AndAlso mstaffitm.StartDate.Set Then
                            qualified = (qualified And mstaffitm.StartDate.Set) AndAlso DateTime.Compare(mstaffitm.StartDate.Value, dtpstartdatestart.Value.Date) >= 0
                            qualified = (qualified And mstaffitm.StartDate.Set) AndAlso DateTime.Compare(mstaffitm.StartDate.Value, dtpStartDateEnd.Value.Date) <= 0
                        End If

                        ' IsStaffEligible is evaluated before qualified, so it runs for every
                        ' accessible row.
                        If IsStaffEligible(_comodFiles.GarviDex, mstaffitm, mSiteKey, chkRestrictToMainSite.Checked, includeSubSites) AndAlso qualified Then
                            AddRow(mstaffitm, mSiteFiles, mSiteKey, LSet, accact)
                        End If

                    End If
                Next

            Catch ex As Exception
                ' A failure on any site aborts the whole report. The form is unlocked and the
                ' settings snapshot is restored before the exception is raised again.
                CompilerShims.RosterHelpers.UnlockForm(Nothing, userName, True, False)
                _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(LSet)
                _comodFiles.Access = CType(CloneAccess(accact), clAccess)
                Throw ex
            End Try

            ' Unlocks the form after each site that completes normally.
            CompilerShims.RosterHelpers.UnlockForm(Nothing, userName, True, False)
        Next cnt

        sortOrder = ""
        params = ""

        If ReportType = eReportType.Qualifications Then
            sortOrder = CStr(GetLocalizedText(586426))
            If _chkQualExpDate(False) Then
                d = dtExpStart.Value
                sStartDate = d.ToString(CStr(GetLocalizedText(67538)))
                d = dtExpEnd.Value
                sEndDate = d.ToString(CStr(GetLocalizedText(67538)))

                params = CStr(GetLocalizedText(586538))
                ' The row filter is assembled from localized fragments around the two expiry
                ' dates, which are formatted with a localized pattern.
                params = params & StringTable.StringTable.GetMessageText(586582) & sStartDate & CStr(GetLocalizedText(36696))
                params = params & CStr(GetLocalizedText(586618)) & sEndDate & StringTable.StringTable.GetMessageText(36696)

                Dim col As clGRidActions.ClColumnProperties
                ' When filtering by expiry date, the added column is not grouped. Without the
                ' filter, the branch below groups by it.
                col = GridActions.addColumn(CStr(GetLocalizedText(272256)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                col.PageBreak = False
                col.GroupBy = False

                ' Replaces the qualifications sort order set above whenever the expiry filter is
                ' active.
                sortOrder = StringTable.StringTable.GetMessageText(586654)
            Else
                Dim col As clGRidActions.ClColumnProperties
                col = GridActions.addColumn(CStr(GetLocalizedText(272256)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                col.PageBreak = False
                col.GroupBy = True
            End If
        Else
            sortOrder = CStr(GetLocalizedText(537088))
        End If

        If StaffDataTable.Rows.Count > 0 Then
            ' With params left empty, Select keeps every row and only applies the sort.
            sparms = StaffDataTable.Select(params, sortOrder)
            If sparms.Length > 0 Then
                ' CopyToDataTable throws on an empty array, so that case clears the rows instead.
                StaffDataTable = sparms.CopyToDataTable
            Else
                StaffDataTable.Rows.Clear()
            End If
        End If

        SetReportGridactions()

        CompilerShims.RosterHelpers.UnlockForm(Nothing, userName, True, False)

        ' Writes the starting snapshot back, replacing whatever the per-site loading left in the
        ' global settings and access objects.
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(LSet)
        _comodFiles.Access = CType(CloneAccess(accact), clAccess)

        Return StaffDataTable

    End Function

#End Region

End Class
End Namespace

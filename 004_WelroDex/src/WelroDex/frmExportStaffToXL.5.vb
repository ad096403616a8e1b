' Rebuilds the export form's staff table from the sites ticked in grdSites, then shows a filtered
' view of it in grdStaff. For each ticked row, the site part of the row's third column selects
' which site's staff list to load and convert. Each entry not yet in the table for that site
' becomes one row, with its columns filled by matching column names against string-table texts.
' Each alternative rate adds a copied row that carries that rate's column and rate. Rows reach the
' grid through ApplyFiltersTo, which is followed by setting column formats and visibility,
' enabling butSave and selecting the staff tab.
Imports ObsaTo.Core
Imports StrTab = StringTable.StringTable


Namespace WelroDex
Partial Public Class frmExportStaffToXL
    Inherits Form

#Region " Methods "


    ''' <summary>
    ''' Each call discards whatever rows _staffTable held before, so the grid always reflects only
    ''' the sites ticked at the time of the call.
    ''' </summary>
    Sub LoadStaffList()

        ' create the working table if needed, else empty it
        If _staffTable Is Nothing Then
            ' MakeDatatable runs only when no table exists yet; Clear then removes the rows but
            ' keeps the existing columns, so later calls reuse the same column set.
            MakeDatatable()
        End If
        _staffTable.Clear()

        ' setups
        Dim sDefaultSite = App.RosterHelpers.DefaultSiteName
        Dim sMainSite As String = _comodFiles.Access.MainSiteName
        _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        ' oAllStaff gathers every converted entry from all ticked sites, including entries later
        ' skipped as duplicates or as belonging to another site.
        Dim oAllStaff As New clStaff

        ' unused
        Dim r As New Random

        ' drGroup holds the alternative-rate rows of the entry being built; it is cleared for each
        ' new row so one entry's rate rows never follow another's.
        Dim drGroup As New List(Of DataRow)

        ' monitor perm
        Dim lMonitor As Boolean = _comodFiles.Access.Allowed( _
                                         enumUserPerm.SEE_FINANCIALS)


        ' lShowOT and lMonitor are read once here and then decide, for every row and rate row,
        ' whether rate values are written or left as DBNull.
        Dim lShowOT As Boolean = _comodFiles.Access.Allowed( _
                                                      enumUserPerm.SEE_ADMIN_FINANCIALS)

        _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        CloneAccess(_comodFiles.Access)

        Dim nCount As Integer = 0

        ' create staff list object
        Dim oStaffList As New ObsaTo.Core.StaffList()

        ' site
        Dim sSite As String = ""
        Dim sName As String = ""

        Cursor = Cursors.WaitCursor

        Dim oFG As C1.Win.C1FlexGrid.C1FlexGrid = grdSites
        ' Row 0 is treated as the header and skipped; with 5 rows, nLR is 4 and rows 1 to 4 are
        ' visited.
        Dim nLR As Integer = oFG.Rows.Count - 1
        Dim nRow As Integer

        ' base
        Dim oEmp As clStaff
        Dim oSF As clsSiteFiles
        Dim oRes As ObsaTo.Core.StaffList
        Dim oEntry As clStaff.Entry

        ' emp
        Dim sCode As String
        Dim drNew As DataRow
        Dim nCol As Integer
        Dim sFieldName As String
        Dim sDept As String
        Dim nIdx As Integer

        ' alt rates
        Dim drAlt As DataRow
        Dim nRate As Integer
        Dim nField As Integer
        Dim nMaxCount As Integer
        Dim ert As DataRow

        ' grid
        Dim iCol As Integer
        Dim sFormat As String

#Region "Refresh staff list"

        For nRow = 1 To nLR

            ' A non-empty value in column 2 must contain a pipe, and the text after the first pipe
            ' is the site, so "A|North" gives "North". An empty value sets sSite to "", and the
            ' test below then skips the row.
            If String.IsNullOrEmpty(CStr(oFG(nRow, 2))) Then
                sSite = ""
                sName = CStr(oFG(nRow, 1))
            Else
                sSite = oFG(nRow, 2).ToString().Split("|"c)(1)
                sName = CStr(oFG(nRow, 1))
            End If

            ' Column 0 is the tick box; a row is loaded only when it has a site and its tick
            ' converts to True.
            If sSite <> "" And grdSites(nRow, 0) Then

                oEmp = Nothing

                ' load staff
                oSF = CompilerShims.RosterHelpers.GetSiteFiles(Me, sSite, Nothing, Nothing)

                ' A site whose GarviDex settings come back as Nothing contributes no rows.
                If oSF.Site_GarviDex() IsNot Nothing Then

                    oRes = oSF.Site_Stafflist()
                    ' oRes is kept alongside the converted list because the department column is
                    ' read from the raw list by code.
                    oEmp = ConvertToPrintingStaff(oRes)

#Region " Convert Staff to DataTable "

                    For Each oEntry In oEmp

                        oAllStaff.Add(oEntry)

                        ' An entry with no sites gets a placeholder site text, which the step
                        ' below replaces with the site being loaded, so unassigned staff count as
                        ' belonging to this site.
                        If oEntry.Sites.Count = 0 Then
                            oEntry.Sites.Add(StrTab.GetMessageText(25274))
                        End If

                        ' nCount is raised for every entry seen, including entries that the test
                        ' below rejects.
                        nCount += 1

                        ' sCode is the code with one string-table text replaced by another, and it
                        ' is used only inside the Select filter; the Code column still stores the
                        ' unaltered oEntry.Code.
                        sCode = oEntry.Code.Replace(StrTab.GetMessageText(32296), StrTab.GetMessageText(32344))

                        If oEntry.Sites(0) = StrTab.GetMessageText(25274) Then
                            oEntry.Sites(0) = sSite
                        End If

                        ' A row is built only when the filter finds no existing row for this code
                        ' and site, and only when the entry's first site is the current site. An
                        ' entry listed first under another site is therefore left for that site's
                        ' pass.
                        If _staffTable.Select(StrTab.GetMessageText(513626) & sCode & StrTab.GetMessageText(513656) & sSite & StrTab.GetMessageText(32296)).Length = 0 And oEntry.Sites(0) = sSite Then

                            drNew = _staffTable.NewRow()
                            drGroup.Clear()

                            For nCol = 0 To _staffTable.Columns.Count - 1

                                ' Column names are upper-cased and compared with upper-cased
                                ' string-table texts, so matching ignores case. A column that
                                ' matches no case keeps the new row's default value.
                                sFieldName = _staffTable.Columns(nCol).ColumnName.ToUpper()

                                Select Case sFieldName
                                    Case StrTab.GetMessageText(43298).ToUpper()
                                        drNew(sFieldName) = sSite

                                    Case StrTab.GetMessageText(46654).ToUpper()
                                        drNew(sFieldName) = sName

                                    Case StrTab.GetMessageText(67442).ToUpper()
                                        drNew(sFieldName) = oEntry.Code

                                    Case StrTab.GetMessageText(25432).ToUpper()
                                        drNew(sFieldName) = oEntry.Surname

                                    Case StrTab.GetMessageText(25410).ToUpper()
                                        drNew(sFieldName) = oEntry.FirstName

                                    Case StrTab.GetMessageText(320722).ToUpper()
                                        drNew(sFieldName) = oEntry.Gender

                                    Case StrTab.GetMessageText(513696).ToUpper()
                                        ' DOB, start date and termination date are written as
                                        ' DBNull when the entry marks them unknown or unset,
                                        ' rather than as a placeholder date.
                                        If oEntry.UnknownDOB Then
                                            drNew(sFieldName) = DBNull.Value
                                        Else
                                            drNew(sFieldName) = oEntry.DOB
                                        End If

                                    Case StrTab.GetMessageText(26986).ToUpper()
                                        If oEntry.StartDateSet Then
                                            drNew(sFieldName) = oEntry.StartDate
                                        Else
                                            drNew(sFieldName) = DBNull.Value
                                        End If

                                    Case StrTab.GetMessageText(46220).ToUpper()
                                        If oEntry.TermDateSet Then
                                            drNew(sFieldName) = oEntry.TermDate
                                        Else
                                            drNew(sFieldName) = DBNull.Value
                                        End If

                                    Case StrTab.GetMessageText(513706).ToUpper()
                                        ' The empty Catch means a failure here only leaves this
                                        ' column at its default; the row is still built and added.
                                        Try
                                            If oEntry.CentralOverrideEmailSet Then
                                                drNew(sFieldName) = oEntry.CentralOverrideEmailValue
                                            Else
                                                drNew(sFieldName) = RosterRules2.StaffRosterHelpers.GetEntryEmail(oEntry)
                                            End If
                                        Catch ex As Exception
                                        End Try

                                    Case StrTab.GetMessageText(513720).ToUpper()
                                        Try
                                            If oEntry.CentralOverrideMobileSet Then
                                                drNew(sFieldName) = oEntry.CentralOverrideMobileValue
                                            Else
                                                drNew(sFieldName) = RosterRules2.StaffRosterHelpers.GetMobileNo(oEntry)
                                            End If
                                        Catch ex As Exception
                                        End Try

                                    Case StrTab.GetMessageText(26730).ToUpper()
                                        drNew(sFieldName) = oEntry.PayGroup

                                    Case StrTab.GetMessageText(513736).ToUpper()
                                        drNew(sFieldName) = oEntry.ExternalPayrollCode

                                    Case StrTab.GetMessageText(44968).ToUpper()
                                        Try
                                            ' The department is looked up by code in the raw list,
                                            ' and only the first department recorded for the
                                            ' current site is used. A code that is not found gives
                                            ' DBNull, while a missing site entry or an empty
                                            ' department list leaves the default.
                                            nIdx = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(oRes, oEntry.Code, True)
                                            If nIdx = -1 Then
                                                drNew(sFieldName) = DBNull.Value
                                            ElseIf oRes.Items(nIdx).SiteInfo.ContainsKey(sSite) Then
                                                If oRes.Items(nIdx).SiteInfo(sSite).Departments.Count > 0 Then
                                                    sDept = CStr(oRes.Items(nIdx).SiteInfo(sSite).Departments(0))
                                                    drNew(sFieldName) = sDept
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try

                                    Case StrTab.GetMessageText(513762).ToUpper()
                                        drNew(sFieldName) = If(oEntry.IsNonPayrollEntry, StrTab.GetMessageText(12132), StrTab.GetMessageText(12138))

                                    Case StrTab.GetMessageText(513794).ToUpper()
                                        drNew(sFieldName) = oEntry.PayLevel

                                    Case StrTab.GetMessageText(513814).ToUpper()
                                        ' The base row always gets this fixed text in the
                                        ' rate-column field; each alternative-rate row below
                                        ' overwrites it with that rate's column.
                                        drNew(sFieldName) = StrTab.GetMessageText(143210)

                                    Case StrTab.GetMessageText(513840).ToUpper()
                                        Try
                                            ' Under VB precedence this reads lShowOT Or (lMonitor
                                            ' And Not hidden). Admin-financial permission alone
                                            ' shows the rate, whereas financial permission shows
                                            ' it only for entries not hidden from non-admins.
                                            If lShowOT Or lMonitor And Not RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(oEntry) Then
                                                drNew(sFieldName) = oEntry.BaseHourlyRate
                                            Else
                                                drNew(sFieldName) = DBNull.Value
                                            End If
                                        Catch ex As Exception
                                        End Try

                                End Select

                            Next

                            ' one extra row per alternative rate
                            Try
                                ' Each rate row starts as a field-by-field copy of drNew, so an
                                ' entry with two alternative rates yields three rows that differ
                                ' only in the rate column and rate. If an exception occurs partway
                                ' through, the rate rows already added to drGroup are still added
                                ' to the table.
                                If oEntry.AltRates.Count > 0 Then
                                    For nRate = 0 To oEntry.AltRates.Count - 1

                                        drAlt = _staffTable.NewRow()

                                        nMaxCount = _staffTable.Columns.Count - 1
                                        For nField = 0 To nMaxCount
                                            drAlt(nField) = drNew(nField)
                                        Next

                                        drAlt(StrTab.GetMessageText(513814)) = oEntry.AltRates(nRate).Column

                                        If lShowOT Or lMonitor And Not RosterRules2.StaffRosterHelpers.IsHiddenFromNonAdmins(oEntry) Then
                                            drAlt(StrTab.GetMessageText(513840)) = oEntry.AltRates(nRate).Rate
                                        Else
                                            drAlt(StrTab.GetMessageText(513840)) = DBNull.Value
                                        End If

                                        drGroup.Add(drAlt)

                                    Next
                                End If
                            Catch ex As Exception
                            End Try

                            ' The base row is added before its rate rows, so each entry's rows
                            ' stay together in the table.
                            _staffTable.Rows.Add(drNew)

                            If drGroup.Count > 0 Then
                                For Each ert In drGroup
                                    _staffTable.Rows.Add(ert)
                                Next
                            End If

                        End If

                    Next

#End Region

                End If

            End If

        Next

#End Region

        oFG = Nothing

        grdStaff.DataSource = Nothing
        ' DataSource is cleared first so the grid rebinds to the fresh filtered result rather than
        ' keeping the previous binding.
        grdStaff.DataSource = ApplyFiltersTo(_staffTable)

        ' Formats and visibility are applied only when the bound grid has rows.
        If grdStaff.Rows.Count > 0 Then

            For iCol = 0 To grdStaff.Cols.Count - 1

                sFormat = FieldListFormat(grdStaff.Cols(iCol).Name)

                If sFormat <> "" Then
                    grdStaff.Cols(iCol).Format = sFormat
                End If

                grdStaff.Cols(iCol).Visible = ShowOnReport(grdStaff.Cols(iCol).Name)

            Next

            ' The first column is hidden after the loop, overriding whatever ShowOnReport returned
            ' for it.
            grdStaff.Cols(0).Visible = False
            grdStaff.AutoSizeCols()

        End If

        Cursor = Cursors.Default

        ' Saving becomes possible only after a load, since butSave is enabled here.
        butSave.Enabled = True

        SiteTabs.SelectedTab = tpstaff

    End Sub


#End Region

End Class
End Namespace

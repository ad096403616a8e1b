' Sets up the report's table columns, keeps the user's stored pay-comparison entries in step with
' the staff picked on screen, and builds the report data. GetData runs SavePayComparison first and
' GetData_Base second, which fills the shared TimeSheetDT field. It then copies the rows through
' an empty filter and sort, fixes the headings and refreshes the title. The columns depend on the
' user's permissions. Pay columns and starred per-period columns appear only when the user holds
' both SEE_FINANCIALS and SEE_ADMIN_FINANCIALS.
Imports ObsaTo.Core
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGBOOTReport
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Replaces TimeSheetDT with a new table, so the set of columns differs from user to user. If
    ''' either financial permission is missing, the table has no opening pay, closing pay, total
    ''' hours, total pay or starred period columns.
    ''' </summary>
    Public Overridable Sub MakeDataTable()
        TimeSheetDT = New DataTable
        With TimeSheetDT
            .Columns.Add(vbTab)
            .Columns.Add(colRGBaseHeadings.STAFF)
            .Columns.Add(colRGBaseHeadings.STAFFCODE)
            .Columns.Add(colRGBaseHeadings.SITE)
            .Columns.Add(colRGOOT.REPORTDATE, GetType(DateTime))
            .Columns.Add(colRGBaseHeadings.LOADINGPC, GetType(System.Double))
            .Columns.Add(colRGBaseHeadings.LOADINGTOTAL, GetType(System.Double))
            If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                    .Columns.Add(colRGBaseHeadings.OPENINGPAY, GetType(System.Double))
                    .Columns.Add(colRGBaseHeadings.CLOSINGPAY, GetType(System.Double))
                End If
            End If
            .Columns.Add(colRGBaseHeadings.BASEHOURLYRATE, GetType(System.Double))
            If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                    .Columns.Add(colRGBaseHeadings.TOTALHOURS, GetType(System.Double))
                    .Columns.Add(colRGBaseHeadings.TOTALPAY, GetType(System.Double))
                End If
            End If
            ' Adds one numeric column per period, named by its key and captioned with its label.
            ' For users with both financial permissions, each period column is followed by a
            ' key-plus-asterisk column, so keys A and B give A, A*, B, B*.
            For Each Key As String In _periodLabels.Keys
                .Columns.Add(Key, GetType(System.Double))
                .Columns(.Columns.Count - 1).Caption = _periodLabels(Key)
                If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                    If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                        .Columns.Add(Key & "*", GetType(System.Double))
                    End If
                End If
            Next
            ' The DataTable gives columns added with an empty name an automatic name, so the two
            ' trailing blank columns don't clash.
            .Columns.Add("", GetType(System.Double))
            .Columns.Add(colRGBaseHeadings.PAYGROUP)
            .Columns.Add("")
        End With
    End Sub


    ''' <summary>
    ''' Compares each selected site's staff with the stored PayComparison map and writes the
    ''' settings back only on a change. It edits a clone, so gOrigLoginSettings stays as loaded, and
    ''' the writer receives both copies.
    ''' </summary>
    Private Sub SavePayComparison()
        Dim SiteStaff As SortedList(Of String, List(Of clsSelectedStaffInfo)) = SelectedStaff

        Dim refLoginSettings As LoginSettings = BridatoAPIClone(Of LoginSettings)(gOrigLoginSettings)
        ' Creates an empty map when none is stored, so the lookups and removals below always have
        ' a dictionary to work on.
        If (refLoginSettings.Reporting.PayComparison Is Nothing) Then
            refLoginSettings.Reporting.PayComparison = New APIDictionaryList(Of Long, PayComparisonEntry)
        End If

        Dim changed As Boolean = False

        ' First pass. Staff with a positive base rate have their rate and pay group recorded or
        ' updated. Staff with a zero or negative rate are removed from the map.
        For i As Integer = 0 To SiteStaff.Count - 1
            Dim SiteID As String = SiteStaff.Keys(i)

            For j As Integer = 0 To SRSites.SelectedSitesList(False).Count - 1
                If SiteID = SRSites.SelectedSitesList(True).Keys(j) Then

                    For k As Integer = 0 To SiteStaff(SiteID).Count - 1
                        If SiteStaff(SiteID)(k).BaseHourlyRate > 0 Then
                            If Not refLoginSettings.Reporting.PayComparison.ContainsKey(SiteStaff(SiteID)(k).StaffID) Then
                                refLoginSettings.Reporting.PayComparison(SiteStaff(SiteID)(k).StaffID).BaseRate = CSng(SiteStaff(SiteID)(k).BaseHourlyRate)
                                refLoginSettings.Reporting.PayComparison(SiteStaff(SiteID)(k).StaffID).PayGroup = SiteStaff(SiteID)(k).PayGroup
                                changed = True
                            Else
                                ' The rate is stored as a Single through CSng and compared with
                                ' the source rate on each run.
                                If (refLoginSettings.Reporting.PayComparison(SiteStaff(SiteID)(k).StaffID).BaseRate <> SiteStaff(SiteID)(k).BaseHourlyRate) Then
                                    refLoginSettings.Reporting.PayComparison(SiteStaff(SiteID)(k).StaffID).BaseRate = CSng(SiteStaff(SiteID)(k).BaseHourlyRate)
                                    changed = True
                                End If
                                If refLoginSettings.Reporting.PayComparison(SiteStaff(SiteID)(k).StaffID).PayGroup <> SiteStaff(SiteID)(k).PayGroup Then
                                    refLoginSettings.Reporting.PayComparison(SiteStaff(SiteID)(k).StaffID).PayGroup = SiteStaff(SiteID)(k).PayGroup
                                    changed = True
                                End If
                            End If
                        Else
                            If refLoginSettings.Reporting.PayComparison.ContainsKey(SiteStaff(SiteID)(k).StaffID) Then
                                refLoginSettings.Reporting.PayComparison.Remove(SiteStaff(SiteID)(k).StaffID)
                                changed = True
                            End If
                        End If
                    Next

                    ' Site IDs are keys, so one match ends the scan for this site.
                    Exit For
                End If
            Next
        Next

        ' Second pass, walking backwards so Remove does not shift entries still to be visited. An
        ' entry survives only if its ID appears in a selected site's staff list and also among
        ' that site's selected staff.
        For itmIDX As Integer = refLoginSettings.Reporting.PayComparison.Count - 1 To 0 Step -1
            Dim StaffListMongoID As String = CStr(refLoginSettings.Reporting.PayComparison.Keys(itmIDX))

            Dim WasInList As Boolean = False
            For i As Integer = 0 To SRSites.SelectedSitesList(False).Count - 1
                Dim SiteID As String = SRSites.SelectedSitesList(True).Keys(i)

                ' Each selected site's staff list is loaded again for every map entry, so the work
                ' grows with entries times sites.
                Dim refSiteFiles As New clsSiteFiles(SiteID, _comodFiles.GarviDex, _comodFiles.Access, Nothing)
                refSiteFiles.SiteName()
                Dim StaffListSite As StaffList = refSiteFiles.Site_Stafflist()

                Dim FoundStaff As Boolean = False
                For StaffListStaffsIDX As Integer = 0 To StaffListSite.Items.Count - 1
                    Dim StaffMongoID As Long = StaffListSite.Items(StaffListStaffsIDX).Mongo_Id
                    ' The Long key becomes a string and then a Double before comparison, so key 42
                    ' becomes "42", then 42.0, which equals Mongo_Id 42.
                    If CDbl(StaffListMongoID) = StaffMongoID Then
                        If SiteStaff.ContainsKey(SiteID) Then
                            For k As Integer = 0 To SiteStaff(SiteID).Count - 1
                                If (SiteStaff(SiteID)(k).StaffID = CDbl(StaffListMongoID)) Then
                                    FoundStaff = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    If FoundStaff Then Exit For
                Next

                If FoundStaff Then
                    WasInList = True
                    Exit For
                End If
            Next
            If Not WasInList Then
                refLoginSettings.Reporting.PayComparison.Remove(CLng(StaffListMongoID))
                changed = True
            End If
        Next

        If changed Then
            SecurityUtilsv2_0.modAPISecurityv2_0.WriteLoginSettings(Nothing, _comodFiles.Access.UserName, _comodFiles.Access.Password, gOrigLoginSettings, refLoginSettings, False, True)
        End If
    End Sub

    Public Overrides Function GetData() As System.Data.DataTable
        ' Pay comparisons are saved before GetData_Base fills TimeSheetDT.
        SavePayComparison()
        GetData_Base()
        Dim WhereClause As String = ""
        Dim OrderByClause As String = ""
        If TimeSheetDT.Rows.Count > 0 Then
            ' An empty filter and sort select every row in its current order. CopyToDataTable
            ' throws on an empty array, hence the length check and the Clear.
            Dim SelectedRows() As DataRow = TimeSheetDT.Select(WhereClause, OrderByClause)
            If SelectedRows.Length > 0 Then
                TimeSheetDT = SelectedRows.CopyToDataTable()
            Else
                TimeSheetDT.Rows.Clear()
            End If
        End If
        FixHeadings()
        ' Refreshes the title once the table is final.
        TitleValuesChanged(Nothing, Nothing)
        Return TimeSheetDT
    End Function
End Class
End Namespace

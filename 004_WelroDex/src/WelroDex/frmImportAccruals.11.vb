' Converts the rows of a converted-data grid into per-site accrual balances and saves them,
' driving a progress bar along the way. ImportAndShowSummary calls ImportAccrualBalances, which
' works in two passes. The first pass matches each flagged row to a staff record and groups the
' balances by site and staff code. The second pass writes each site's group with a process date
' taken from that site's user settings, then resets the grid and the progress bar. The progress
' helpers share the pbrXero bar, and each pass sets its own range first.
Imports ObsaTo.Core
Imports WelroDex.AccrualUtilsv2_0
Imports WelroDex.UserSettingsUtilsv2_0

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

#Region "Convert Accruals"

#Region "Functions"
    Private Function GetImportStatusText() As String
        Dim statusText As String
        ' The returned text is chosen on two flags: whether a capture is running and whether the
        ' second wizard panel is showing.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            If pnlWizardTwo.Visible Then
                statusText = ""
            Else
                statusText = ""
            End If
        Else
            If pnlWizardTwo.Visible Then
                statusText = ""
            Else
                statusText = ""
            End If
        End If
        Return statusText
    End Function

    Private Sub ImportAndShowSummary()
        Dim importedCount As Integer = 0
        ' The count comes back through ByRef and holds the number of grid rows matched to a staff
        ' record, not the number of distinct balances saved.
        ImportAccrualBalances(importedCount)
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(importedCount) & "", MsgBoxStyle.OkOnly, Nothing)
    End Sub
#End Region

#Region "Events"
    Private Sub HandleFormClosed(sender As Object, e As FormClosedEventArgs)
        ' The no-main-site startup step runs unless the settings hold exactly one site and that
        ' site is named "Default Site".
        If _garviDexSettings.Sites.Count <> 1 OrElse _garviDexSettings.Sites(0).SiteName <> "Default Site" Then
            StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)
        End If
    End Sub
#End Region

#Region "Functions"
    Private Sub ImportAccrualBalances(ByRef importedCount As Integer)
        _adjustedBalances = New SiteAccrualBalances
        Dim originalFileData As New Dictionary(Of String, Dictionary(Of String, List(Of AccrualBalance)))
        Dim staffList As New Dictionary(Of String, clStaff)

        ' The first pass sets the range to the grid row count, and each processed row reports
        ' fileRow + 1 as its value.
        SetProgressRange(UctGridConvertedData.usrRows.Count)

        For fileRow As Integer = 0 To UctGridConvertedData.usrRows.Count - 1
            ' Only rows whose cell in the ErrorCount column converts to True are imported. Other
            ' rows are skipped and do not move the progress bar.
            If CBool(UctGridConvertedData(ErrorCount, fileRow).Value) Then
                Dim siteName As String = ""
                Dim targetSite As String = ""

                ' For these payroll formats each row's Tag names its site. A site whose
                ' SeparatePayrollForMainSite names another known site has its balances filed under
                ' that other site. Every other format uses the site at miSiteIndex for all rows.
                If (_garviDexSettings.PayrollFormat = enmPayrollFormat.TABS AndAlso MultiSiteImport) OrElse _garviDexSettings.PayrollFormat = enmPayrollFormat.ASCENDER OrElse _garviDexSettings.PayrollFormat = 0 Then
                    siteName = CStr(UctGridConvertedData.usrRows(fileRow).Tag)
                    targetSite = siteName
                    Dim siteIndex As Integer = GetSiteIndex(_garviDexSettings.Sites, siteName)
                    If siteIndex >= 0 Then
                        If _garviDexSettings.Sites(siteIndex).SeparatePayrollForMainSite <> "" Then
                            If GetSiteIndex(_garviDexSettings.Sites, _garviDexSettings.Sites(siteIndex).SeparatePayrollForMainSite) >= 0 Then
                                targetSite = _garviDexSettings.Sites(siteIndex).SeparatePayrollForMainSite
                            End If
                        End If
                    End If
                Else
                    ' The default site is looked up under the session username instead of its own
                    ' name.
                    siteName = If(_garviDexSettings.Sites(miSiteIndex).SiteName = "Default Site", Cloud.Session.modSession.Username, _garviDexSettings.Sites(miSiteIndex).SiteName)
                    targetSite = siteName
                End If

                Dim staff As New clStaff
                ' Each site's staff list is fetched once per run and cached in staffList. If the
                ' fetch fails, the row is dropped and the progress bar does not move for it.
                If staffList.ContainsKey(siteName) = False Then

                    REM Read the staff record
                    Dim pasStaffList As New ObsaTo.Core.StaffList
                    If BridaToAPIv2_0.GetStaff(siteName, pasStaffList, Nothing, "") = False Then
                        Continue For
                    End If
                    staff = ConvertStaffListForPrinting(pasStaffList)

                    staffList.Add(siteName, staff)
                End If

                staff = staffList(siteName)

                'store the name to search for in the staff list
                Dim loEntry As New clStaff.Entry With {
                    .Surname = CStr(LateGetMember(UctGridConvertedData(ImportMode, fileRow).Value, Nothing, "", New Object() {}, Nothing, Nothing, Nothing)),
                    .FirstName = CStr(LateGetMember(UctGridConvertedData(ImportStage, fileRow).Value, Nothing, "", New Object() {}, Nothing, Nothing, Nothing))}

                Dim staffIndex As Integer = -1
                ' The data format text decides how a row is matched: by the external payroll code
                ' held in the row Tag, or by the surname and first name read from the grid.
                If cboDataFormat.Text = "" Then
                    Dim rowTag As String = CStr(UctGridConvertedData.usrRows(fileRow).Tag)
                    staffIndex = staff.IndexOfExternalPayrollCode(siteName, rowTag, False)
                Else
                    'get the index of that name in the bridato staff file
                    staffIndex = staff.IndexOfName(loEntry.FullName(False, False, False, False), False, False, siteName)
                End If

                ' When no match is found, the staff in the _staffList field are searched under
                ' each site that sends its payroll to targetSite. On a hit, staff is switched to
                ' _staffList so that the Code lookup below reads from the same list the index came
                ' from.
                If staffIndex < 0 Then
                    For siteRow As Integer = 0 To _garviDexSettings.Sites.Count - 1
                        If _garviDexSettings.Sites(siteRow).SeparatePayrollForMainSite = targetSite Then
                            Dim payrollSiteName As String = _garviDexSettings.Sites(siteRow).SiteName
                            Dim payrollStaffIndex As Integer = _staffList.IndexOfName(loEntry.FullName(False, False, False, False), False, False, payrollSiteName)
                            If payrollStaffIndex <> -1 Then
                                staffIndex = payrollStaffIndex
                                staff = _staffList
                                Exit For
                            End If
                        End If
                    Next
                End If

                If staffIndex <> -1 Then
                    importedCount += 1
                    Dim staffCode As String = staff(staffIndex).Code
                    Dim accrualName As String = CStr(UctGridConvertedData(ValidationStage, fileRow).Value)
                    ' The grid value is scaled by 60 and by 10000 before the late-bound call, and
                    ' the result is divided by 10000. For example, 1.5 is passed as 900000.
                    Dim yearEndBalance As Double = CDbl(LateGetMember(Nothing, GetTypeFromHandle(ResolveTypeHandle(16777376)), "", New Object() {UctGridConvertedData(LoadStage, fileRow).Value * 60 * 10000, 0}, Nothing, Nothing, Nothing) / 10000)

                    ' Balances are nested by target site and then by staff code, and each level is
                    ' created the first time it is needed.
                    If originalFileData.ContainsKey(targetSite) = False Then
                        originalFileData.Add(targetSite, New Dictionary(Of String, List(Of AccrualBalance)))
                    End If
                    If originalFileData(targetSite).ContainsKey(staffCode) = False Then
                        originalFileData(targetSite).Add(staffCode, New List(Of AccrualBalance))
                    End If

                    ' look for the accrual
                    Dim found As Boolean = False
                    For balanceIndex As Integer = 0 To originalFileData(targetSite)(staffCode).Count - 1
                        Dim existingBalance As AccrualBalance = originalFileData(targetSite)(staffCode)(balanceIndex)
                        ' When two rows give the same accrual for the same staff member and site,
                        ' the later row's balance replaces the earlier one instead of adding a
                        ' second entry.
                        If existingBalance.Name = accrualName Then
                            existingBalance.Balance = yearEndBalance
                            found = True
                            Exit For
                        End If
                        existingBalance = Nothing
                    Next

                    If Not found Then
                        originalFileData(targetSite)(staffCode).Add(New AccrualBalance With {.Name = accrualName, .Balance = yearEndBalance})
                    End If
                End If

                SetProgressValue(fileRow + 1)
            End If
        Next

        ' The second pass reuses the bar, with one step per target site.
        SetProgressRange(originalFileData.Count)

        'for each site
        For siteCounter As Integer = 0 To originalFileData.Count - 1
            Dim importSiteName As String = originalFileData.Keys(siteCounter)

            Dim userSettings As New ObsaTo.Core.UserSettings
            ' A site whose user settings cannot be read is skipped, and none of its balances are
            ' saved.
            If modAPIUserSettingsv2_0.Read(Me, importSiteName, userSettings, Nothing, False, False) = False Then
                Continue For
            End If

            ' If no usable last-processed timesheet date is set, the balances are stamped at the
            ' end of today.
            Dim TSProcessDate As New DateTime(Now.Year, Now.Month, Now.Day, 23, 59, 59)

            If userSettings.EndDateOfLastTSProcessedForAccruals.Set Then
                ' A stored date whose formatted text equals this fixed value is treated as unset,
                ' so the end of today is kept.
                If userSettings.EndDateOfLastTSProcessedForAccruals.Value.ToString("") <> "12/31/1999 23:59:59" Then
                    TSProcessDate = userSettings.EndDateOfLastTSProcessedForAccruals.Value

                    ' The time is forced to 23:59:59 so the balances apply as of the end of that
                    ' day.
                    TSProcessDate = New DateTime(TSProcessDate.Year, TSProcessDate.Month, TSProcessDate.Day, 23, 59, 59)
                End If
            End If

            Dim AsAccruals As New SiteAccrualBalances

            'for each staff code
            For staffCodeIndex As Integer = 0 To originalFileData(importSiteName).Count - 1
                Dim staffId As String = originalFileData(importSiteName).Keys(staffCodeIndex)
                ' Staff codes are used as numeric staff ids, so a code that is not numeric makes
                ' CLng throw.
                Dim accBal As New AccrualBalanceList With {.StaffId = CLng(staffId)}
                accBal.Accruals.AddRange(originalFileData(importSiteName)(staffId))
                AsAccruals.Items.Add(accBal)
            Next

            ' The bar only moves when the save succeeds, so a failed site leaves the bar short of
            ' its maximum.
            If AccrualUtilsv2_0.modAPIAccrualv2_0.SetAccrualBalances(Me, importSiteName, TSProcessDate, AsAccruals, False) Then
                SetProgressValue(siteCounter + 1)
            End If
        Next

        ' The grid and progress bar are reset and the startup task runs after all sites are
        ' attempted, whether or not every save succeeded.
        ResetGrid()
        RunStartupTask()
        ResetProgress()

    End Sub

    Private Sub SetProgressRange(maximum As Integer)
        ' A range of zero or less hides the bar instead of setting a maximum of zero.
        If maximum <= 0 Then
            ResetProgress()
        Else
            pbrXero.Value = 0
            pbrXero.Maximum = maximum
            pbrXero.Visible = True
        End If
    End Sub

    Private Sub SetProgressValue(value As Integer)
        ' Updates are ignored while the bar is hidden, and a value above Maximum is clamped to
        ' Maximum, since setting a larger value would throw.
        If pbrXero.Visible Then
            If value <= pbrXero.Maximum Then
                pbrXero.Value = value
            Else
                pbrXero.Value = pbrXero.Maximum
            End If
        End If
    End Sub

    Private Sub ResetProgress()
        pbrXero.Value = 0
        pbrXero.Visible = False
    End Sub
#End Region

#End Region

End Class
End Namespace

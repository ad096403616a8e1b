' Bulk-imports the staff rows checked in a list view into each site's staff list through the staff
' API module. AddToImportStaff groups checked rows that are not red by their Tag, and each row
' becomes a key built from three of its columns. ImportStaff then handles one site at a time: it
' reads the site's staff, matches each imported record by staff code, external payroll code or
' name, updates the match or appends a new one, and writes the site back. The remaining handlers
' check or uncheck rows and start the import.
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports ObsaTo.Core
Imports WelroDex.MessageBox.modMessageBox

Namespace WelroDex
Partial Public Class frmBulkImport_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the sites in sorted key order because staffLine is a SortedList; for example, three
    ''' sites give outer progress values 1, 2 and 3. Each staff record is taken from _importedStaff
    ''' by site and row key, so every key built in AddToImportStaff must exist there.
    ''' </summary>
    Private Sub ImportStaff()
        Dim site, staffKey As String
        Dim staffLine As SortedList(Of String, List(Of String)) = New SortedList(Of String, List(Of String))

        Call AddToImportStaff(staffLine)

        Dim aStaff As StaffListItem
        Dim ExtPayCodeIndex As Integer
        Dim addedCount, updatedCount, terminatedCount As Integer
        Dim masterList, siteStaff As StaffList

        addedCount = 0
        updatedCount = 0
        terminatedCount = 0

        pbStores.Value = 0
        ' The site label is shown regardless, while the site progress bar stays hidden during a
        ' capture.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            pbStores.Visible = True
        End If
        lblSites.Visible = True

        ' Maximum is only changed for a non-empty batch; with zero sites the loop body never runs.
        If staffLine.Keys.Count > 0 Then
            pbStores.Maximum = staffLine.Keys.Count
        End If

        For i As Integer = 0 To staffLine.Keys.Count - 1

            ' Lets the progress bars repaint between sites, because the import runs on the UI
            ' thread.
            Application.DoEvents()
            pbStores.Value = i + 1

            masterList = New StaffList
            siteStaff = New StaffList

            site = staffLine.Keys(i)
            ' The inner loop runs only when the read succeeds; the Write further down runs for
            ' every site either way.
            If StaffUtilsv2_0.modAPIStaffv2_0.Read(Me, site, False, False, False, masterList, siteStaff, True, False, False, False) Then

                pbEmployees.Value = 0
                pbEmployees.Visible = True
                If Not AppSettings.ControlHelpers.CaptureInProgress Then
                    lblStaff.Visible = True
                End If

                If staffLine(site).Count > 0 Then
                    pbEmployees.Maximum = staffLine(site).Count
                End If

                For j As Integer = 0 To staffLine(site).Count - 1

                    Application.DoEvents()
                    pbEmployees.Value = j + 1

                    staffKey = staffLine(site)(j)

                    aStaff = _importedStaff(site)(staffKey)

                    ' -1 means no match, so the record is appended. Staff with a staff code are
                    ' matched on that code; those without one are matched on external payroll
                    ' code, or on first name and surname joined by the value from
                    ' LookupByIndex(4832) when that code is empty.
                    ExtPayCodeIndex = -1
                    If GetStaffCode(aStaff) = "" Then
                        If aStaff.ExternalPayrollCode <> "" Then
                            ExtPayCodeIndex = IndexOfExternalPayrollCode(siteStaff, site, aStaff.ExternalPayrollCode, True, False, False)
                        Else
                            ExtPayCodeIndex = IndexOfName(site, siteStaff, aStaff.FirstName & CStr(LookupByIndex(4832)) & aStaff.Surname, False, True, False, True, "", False)
                        End If
                    Else
                        ExtPayCodeIndex = FindStaffIndex(siteStaff, GetStaffCode(aStaff), True)
                    End If

                    If ExtPayCodeIndex <> -1 Then

                        ' A matched record is counted as terminated if its termination date is
                        ' set, otherwise as updated.
                        If aStaff.TerminationDate.Set Then
                            terminatedCount = terminatedCount + 1
                        Else
                            updatedCount = updatedCount + 1
                        End If

                        ' These fields are copied over unconditionally, so empty values from the
                        ' import overwrite existing ones.
                        siteStaff.Items(ExtPayCodeIndex).ExternalPayrollCode = aStaff.ExternalPayrollCode
                        siteStaff.Items(ExtPayCodeIndex).FirstName = aStaff.FirstName
                        siteStaff.Items(ExtPayCodeIndex).Surname = aStaff.Surname

                        'Update any Pay Group movements.
                        'This allows us to change the Pay Group from "Default" once the staff
                        'have been added

                        If aStaff.PayGroup <> "" Then
                            siteStaff.Items(ExtPayCodeIndex).PayGroup = aStaff.PayGroup
                        End If
                        siteStaff.Items(ExtPayCodeIndex).PayLevel = aStaff.PayLevel

                        siteStaff.Items(ExtPayCodeIndex).BaseHourlyRate = aStaff.BaseHourlyRate

                        siteStaff.Items(ExtPayCodeIndex).MobileNo = aStaff.MobileNo
                        siteStaff.Items(ExtPayCodeIndex).CentralOverrides.Mobile = aStaff.CentralOverrides.Mobile

                        siteStaff.Items(ExtPayCodeIndex).Email = aStaff.Email
                        siteStaff.Items(ExtPayCodeIndex).CentralOverrides.Email = aStaff.CentralOverrides.Email

                        siteStaff.Items(ExtPayCodeIndex).AltRates = aStaff.AltRates
                        siteStaff.Items(ExtPayCodeIndex).NotAllowed = aStaff.NotAllowed

                        siteStaff.Items(ExtPayCodeIndex).TerminationDate.Set = aStaff.TerminationDate.Set
                        siteStaff.Items(ExtPayCodeIndex).TerminationDate.Value = aStaff.TerminationDate.Value

                        siteStaff.Items(ExtPayCodeIndex).StartDate.Set = aStaff.StartDate.Set
                        siteStaff.Items(ExtPayCodeIndex).StartDate.Value = aStaff.StartDate.Value

                        siteStaff.Items(ExtPayCodeIndex).DOB.Set = aStaff.DOB.Set
                        siteStaff.Items(ExtPayCodeIndex).DOB.Value = aStaff.DOB.Value
                        siteStaff.Items(ExtPayCodeIndex).Gender = aStaff.Gender

                        ' Zero fixed hours leaves the existing value unchanged.
                        If aStaff.FixedHours <> 0 Then
                            siteStaff.Items(ExtPayCodeIndex).FixedHours = aStaff.FixedHours
                        End If

                        ' Departments are copied only for one specific session username, and only
                        ' when the import carries at least one department for this site.
                        If Cloud.Session.modSession.Username = "CLOUD\Luke.Vonhoff" Then

                            If aStaff.SiteInfo.ContainsKey(site) Then
                                If aStaff.SiteInfo(site).Departments.Count > 0 Then
                                    siteStaff.Items(ExtPayCodeIndex).SiteInfo(site).Departments = aStaff.SiteInfo(site).Departments
                                End If
                            End If

                        End If

                    Else

                        ' The new record's site list is reset to this site alone before it is
                        ' appended.
                        aStaff.Sites.Clear()
                        aStaff.Sites.Add(site)
                        addedCount = addedCount + 1
                        siteStaff.Items.Add(aStaff)

                    End If

                Next j

            End If

            ' Saves the master list and the site list that Read filled, including any updates and
            ' appends made above.
            StaffUtilsv2_0.modAPIStaffv2_0.Write(Me, site, False, False, False, True, masterList, siteStaff, True)

        Next i

        pbStores.Value = 0
        pbStores.Visible = False
        lblSites.Visible = False
        pbEmployees.Value = 0
        pbEmployees.Visible = False
        lblStaff.Visible = False

        ' The finish time is stamped before the upload. An exception from the upload is caught, so
        ' the completion message still shows.
        If CanUseBulkImport() Then

            Try
                If _importAudit IsNot Nothing Then
                    _importAudit.ProcessFinished = Date.Now

                    _importAudit.UpLoadFile()

                End If
            Catch ex As Exception
            End Try

        End If

        ' The message is built from the three counters, and the form closes once it is dismissed.
        MessageBox.Show(Me, addedCount & " failures, with " & updatedCount & " staff successfully added." & terminatedCount & "", "Process Complete")
        Close()

    End Sub

#Region "Functions"

    ''' <summary>
    ''' Maps each column heading to its position. With duplicate headings the first one wins: for
    ''' columns Name, PrimarySite, Name, "Name" maps to 0.
    ''' </summary>
    Public Sub GetColumnIndexes()

        ColumnHeadingIndexes = New SortedList(Of String, Integer)

        For i As Integer = 0 To lvwStaff.Columns.Count - 1

            If ColumnHeadingIndexes.ContainsKey(lvwStaff.Columns(i).Text) = False Then

                ColumnHeadingIndexes.Add(lvwStaff.Columns(i).Text, i)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Fills outImportedStaff with one entry per distinct row Tag. Each entry lists the keys of
    ''' that Tag's checked rows in checked order, and ImportStaff uses the Tag as the site.
    ''' </summary>
    Public Overridable Sub AddToImportStaff(ByRef outImportedStaff As SortedList(Of String, List(Of String)))

        GetColumnIndexes()

        Dim itmX As ListViewItem

        For iImportCount As Integer = 0 To lvwStaff.CheckedItems.Count - 1

            itmX = lvwStaff.CheckedItems(iImportCount)
            ' Red rows are treated as incomplete and left out even when checked.
            If itmX.BackColor <> Color.Red Then 'Exclude incomplete code

                If itmX.Tag <> "" Then
                    If itmX.Tag IsNot Nothing Then

                        If outImportedStaff.ContainsKey(itmX.Tag) = False Then
                            outImportedStaff.Add(itmX.Tag, New List(Of String))
                        End If

                        ' Each index stays -1 when its heading is missing, so the Name,
                        ' PrimarySite and External Payroll Code headings are needed for the key
                        ' built below.
                        Dim iNameColumn As Integer = -1
                        If ColumnHeadingIndexes.ContainsKey("Name") Then
                            iNameColumn = ColumnHeadingIndexes("Name")
                        End If

                        Dim iSiteColumn As Integer = -1
                        If ColumnHeadingIndexes.ContainsKey("PrimarySite") Then
                            iSiteColumn = ColumnHeadingIndexes("PrimarySite")
                        End If

                        Dim iExtPayPWCode As Integer = -1
                        If ColumnHeadingIndexes.ContainsKey("External Payroll Code") Then
                            iExtPayPWCode = ColumnHeadingIndexes("External Payroll Code")
                        End If

                        ' The key is name, primary site and external payroll code joined by the
                        ' LookupByIndex(4832) value; ImportStaff uses this exact string to find
                        ' the row's record in _importedStaff.
                        outImportedStaff(itmX.Tag).Add(itmX.SubItems(iNameColumn).Text & CStr(LookupByIndex(4832)) & itmX.SubItems(iSiteColumn).Text & CStr(LookupByIndex(4832)) & itmX.SubItems(iExtPayPWCode).Text)

                    End If
                End If

            End If 'end if code is incomplete

            itmX = Nothing
        Next

    End Sub

#End Region

    Private Sub ImportButtonClick(ByVal sender As Object, ByVal e As EventArgs)

        ' Importing with nothing checked would process no sites, so the user is prompted instead.
        If AtLeastOneItemChecked() Then
            Call ImportStaff()
        Else
            Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, "In order to Add Staff you need to check-mark at least one employee's name.", MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

    Public Overridable Function AtLeastOneItemChecked() As Boolean
        Return lvwStaff.CheckedItems.Count > 0
    End Function

    Private Sub CheckAllItems(ByVal sender As Object, ByVal e As EventArgs)

        For i As Integer = 0 To lvwStaff.Items.Count - 1
            lvwStaff.Items(i).Checked = True
        Next

    End Sub

    Private Sub UncheckAllItems(ByVal sender As Object, ByVal e As EventArgs)

        For i As Integer = 0 To lvwStaff.Items.Count - 1
            lvwStaff.Items(i).Checked = False
        Next

    End Sub

    Private Sub ApplyRowColors(ByVal sender As Object, ByVal e As EventArgs)

        For i As Integer = 0 To lvwStaff.Items.Count - 1

            ' Checks exactly the rows with a blue background and unchecks all others.
            lvwStaff.Items(i).Checked = (lvwStaff.Items(i).BackColor = Color.Blue)

        Next

    End Sub

End Class
End Namespace

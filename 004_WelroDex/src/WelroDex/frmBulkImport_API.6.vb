' Compares each imported staff record, grouped by site code, with the payroll staff read for that
' site, and builds a table of proposed changes for the user. A first pass over the configured
' sites finds the pay group batch that governs each site, loads each distinct batch once, and
' collects every group name that uses fixed hours. The main pass reads the payroll staff for each
' imported site and matches each imported employee by external payroll code or by name. It then
' writes back into _importedStaff a new starter, a termination, or the payroll record with the
' imported differences laid over it, and fills one grid row and a ColsChanged entry along the way.
' If a valid new starter falls in a fixed-hours group, a pay group selection dialog runs before
' the sorted table goes to PopulateStaffList.
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0

Namespace WelroDex
    Partial Public Class frmBulkImport_API
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Takes no arguments. Its input is _importedStaff, keyed by site code and then by staff
        ''' key, together with the site list in _comodFiles.GarviDex. Its output is the edited or
        ''' replaced records in _importedStaff, the ColsChanged lists and the table passed to
        ''' PopulateStaffList. Each imported employee of a compared site adds one row, so whatever
        ''' reads _importedStaff after this call sees the proposed payroll state rather than the raw
        ''' import.
        ''' </summary>
        Private Sub ImportStaffChanges()

            ' Loaded pay group data keyed by batch name, filled by the first pass. A batch is read
            ' once through CentralisedReadPayGroups, and the object then held in
            ' _comodFiles.Groups is stored, so sites sharing a batch share one entry.
            Dim payGroupsByBatch As SortedList(Of String, clGroups)
            ' Site name mapped to the pay group batch of the site that runs its payroll, with the
            ' session user name used as the key for the site named LookupByIndex(25274). It is
            ' handed to the selection dialog, and its keys decide whether a fixed-hours new
            ' starter raises needsPayGroupSelection.
            Dim sitePayGroupBatches As SortedList(Of String, String)
            ' Distinct names of the groups, across all loaded batches, whose UsesFixedHours
            ' returns True.
            Dim fixedHoursGroups As List(Of String)
            ' Becomes True at most once per run and is never cleared afterwards.
            Dim needsPayGroupSelection As Boolean
            ' Site names marked by the first pass, with the session user name standing in for the
            ' LookupByIndex(25274) site; the main pass compares only imported site codes found
            ' here.
            Dim processedSites As List(Of String)
            ' Grid data built by BuildHeadingsTable; cells are addressed by heading text, and at
            ' the end the variable is pointed at a sorted table made from its default view.
            Dim tblStaff As DataTable
            ' Index of the site whose batch a configured site uses in the first pass, or -1 when
            ' the named separate payroll site is not in the list.
            Dim payrollSiteIndex As Integer
            Dim batchIndex As Integer
            Dim batchKey As String
            Dim groupIndex As Integer
            Dim storeIndex As Integer
            Dim siteCode As String
            ' Both lists are created fresh for each site and filled by modAPIStaffv2_0.Read; only
            ' payrollEmployees is used afterwards, as the set the imported staff are matched
            ' against.
            Dim payrollDetails As StaffList
            Dim payrollEmployees As StaffList
            Dim siteName As String
            ' siteIndex is the configured site found for the current code; mainSiteIndex is the
            ' site whose batch applies, which differs only when SeparatePayrollForMainSite names a
            ' site FindSiteIndex can find.
            Dim siteIndex As Integer
            Dim mainSiteIndex As Integer
            Dim payGroupBatch As String
            ' Group set valid at the current time in the batch just read; its group names become
            ' validGroupNames and its columns drive the alt-rate and allowance filtering.
            Dim payGroup As clGroups.clPayGroup
            Dim validGroupNames As List(Of String)
            Dim validGroupIndex As Integer
            Dim staffIndex As Integer
            Dim newRow As DataRow
            Dim staffKey As String
            Dim importedEmployee As StaffListItem
            ' Set for an employee without a termination date whose pay group is unknown or whose
            ' first name or surname is blank.
            Dim rowIsInvalid As Boolean
            Dim useExternalCode As Boolean
            Dim payrollEmployeeIndex As Integer
            Dim tempEmployee As StaffListItem
            ' Optional columns used by the employee's group; the allowance cells at the end of
            ' each employee iteration read it, so it is reset for every employee right after the
            ' payroll match.
            Dim allowedColumns As List(Of String)
            ' For a matched employee, rowIsChanged and changeDetails collect whether any field
            ' differed and the readable summary; changeKey names this employee's list of changed
            ' headings in ColsChanged.
            Dim rowIsChanged As Boolean
            Dim changeDetails As String
            Dim changeKey As String
            Dim payrollEmployee As StaffListItem
            Dim deptFound As Boolean
            Dim deptIndex As Integer
            Dim deptName As String
            Dim newDeptIndex As Integer
            Dim newDeptName As String
            ' Alt-rate column names allowed for a matched employee's group; it stays empty when
            ' neither the import nor payroll has a pay group.
            Dim groupAltRates As List(Of String)
            Dim altRateHeaderAdded As Boolean
            Dim altRateGroupName As String
            Dim altColumnIndex As Integer
            Dim altRateColumn As clGroups.clColumn
            Dim altRateName As String
            Dim importedRateIndex As Integer
            Dim importedRateKey As String
            Dim existingRateIndex As Integer
            Dim existingRateKey As String
            Dim rateIndex As Integer
            Dim rateKey As String
            Dim compareRateIndex As Integer
            Dim rateExists As Boolean
            Dim compareRateKey As String
            Dim allowanceHeaderAdded As Boolean
            Dim allowanceGroupName As String
            Dim allowanceColumnIndex As Integer
            Dim allowanceColumn As clGroups.clColumn
            Dim notAllowedIndex As Integer
            Dim allowedIndex As Integer
            Dim mapIndex As Integer
            Dim payrollNotAllowedIndex As Integer
            Dim payrollNotAllowedName As String
            Dim importedNotAllowedIndex As Integer
            Dim importedNotAllowedName As String
            Dim newAltRates As List(Of String)
            Dim newAltRateGroup As String
            Dim newColumnIndex As Integer
            Dim newAltRateColumn As clGroups.clColumn
            Dim newAltRateName As String
            Dim newRateIndex As Integer
            Dim newRateKey As String
            Dim newExistingRateIndex As Integer
            Dim newExistingRateKey As String
            Dim newCopyRateIndex As Integer
            Dim newCopyRateKey As String
            Dim newAllowanceGroup As String
            Dim newAllowanceColumnIndex As Integer
            Dim newAllowanceColumn As clGroups.clColumn
            Dim newNotAllowedIndex As Integer
            Dim newAllowedIndex As Integer
            Dim newMapIndex As Integer
            Dim altRateHeadingIndex As Integer
            Dim allowanceHeadingIndex As Integer
            Dim siteLoopIndex As Integer

            ' With nothing imported the method returns before any progress control is shown or
            ' ColsChanged is reset, so both keep their earlier state.
            If _importedStaff.Count = 0 Then Exit Sub

            ' The site bar is reset and shown; its label is kept hidden while
            ' AppSettings.ControlHelpers.CaptureInProgress is True.
            CType(GetStoresProgressBar(Me), ProgressBar).Value = 0
            CType(GetStoresProgressBar(Me), Control).Visible = True
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                lblSites.Visible = True
            End If
            ' Maximum equals the number of imported site codes, and each site later sets Value to
            ' its position plus one, so the bar is full after the last site; the count label
            ' starts as message 321466 followed by the total.
            If _importedStaff.Keys.Count > 0 Then
                pbStores.Maximum = _importedStaff.Keys.Count
                CType(GetSiteCountLabel(Me), Label).Text = StringTable.StringTable.GetMessageText(321466) & CStr(_importedStaff.Keys.Count)
                CType(GetSiteCountLabel(Me), Control).Visible = True
            End If

            ' Created fresh on every run, so nothing from an earlier import carries into this one.
            payGroupsByBatch = New SortedList(Of String, clGroups)
            sitePayGroupBatches = New SortedList(Of String, String)
            fixedHoursGroups = New List(Of String)
            needsPayGroupSelection = False
            processedSites = New List(Of String)

            ' First pass: for each configured site not yet marked, the payroll site is the site
            ' itself or, when SeparatePayrollForMainSite is set, the site of that name found with
            ' IndexOf. A name not in the list gives -1, and then the site gets no batch entry but
            ' is still marked processed. Example: sites A, B and C, with B naming A, give B the
            ' batch of A.
            For siteLoopIndex = 0 To _comodFiles.GarviDex.Sites.Count - 1
                If Not processedSites.Contains(_comodFiles.GarviDex.Sites(siteLoopIndex).SiteName) Then
                    payrollSiteIndex = siteLoopIndex
                    If _comodFiles.GarviDex.Sites(siteLoopIndex).SeparatePayrollForMainSite <> "" Then
                        payrollSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(siteLoopIndex).SeparatePayrollForMainSite)
                    End If
                    If payrollSiteIndex <> -1 Then
                        ' CentralisedReadPayGroups leaves its result in _comodFiles.Groups, which
                        ' is why the Add follows the read directly. Each distinct batch is read
                        ' once: if A and B use batch X and C uses Y, there are two reads and the
                        ' keys are X and Y.
                        If Not payGroupsByBatch.ContainsKey(_comodFiles.GarviDex.Sites(payrollSiteIndex).PayGroupBatch) Then
                            _comodSerialise.CentralisedReadPayGroups(_comodFiles.GarviDex.Sites(payrollSiteIndex).PayGroupBatch)
                            payGroupsByBatch.Add(_comodFiles.GarviDex.Sites(payrollSiteIndex).PayGroupBatch, _comodFiles.Groups)
                        End If
                        ' The LookupByIndex(25274) site is keyed by the session user name here and
                        ' in processedSites, which lets it match an imported site code equal to
                        ' that user name. The first site with a given key wins, and a later
                        ' duplicate is ignored.
                        Dim batchSiteKey As String = If(_comodFiles.GarviDex.Sites(siteLoopIndex).SiteName = CStr(LookupByIndex(25274)), Cloud.Session.modSession.Username, _comodFiles.GarviDex.Sites(siteLoopIndex).SiteName)
                        If Not sitePayGroupBatches.ContainsKey(batchSiteKey) Then
                            sitePayGroupBatches.Add(batchSiteKey, _comodFiles.GarviDex.Sites(payrollSiteIndex).PayGroupBatch)
                        End If
                    End If
                    ' Meeting the LookupByIndex(25274) site ends the pass, so sites listed after
                    ' it are not marked processed, their batches are not loaded and their imported
                    ' staff are never compared.
                    If _comodFiles.GarviDex.Sites(siteLoopIndex).SiteName <> CStr(LookupByIndex(25274)) Then
                        processedSites.Add(_comodFiles.GarviDex.Sites(siteLoopIndex).SiteName)
                    Else
                        processedSites.Add(Cloud.Session.modSession.Username)
                        Exit For
                    End If
                End If
            Next

            ' Collects fixed-hours group names from the Current group set of every loaded batch; a
            ' name found in several batches is stored once.
            For batchIndex = 0 To payGroupsByBatch.Count - 1
                batchKey = payGroupsByBatch.Keys(batchIndex)
                For groupIndex = 0 To payGroupsByBatch(batchKey).Current.Groups.Count - 1
                    If payGroupsByBatch(batchKey).Current.Groups(groupIndex).UsesFixedHours() Then
                        If Not fixedHoursGroups.Contains(payGroupsByBatch(batchKey).Current.Groups(groupIndex).Name) Then
                            fixedHoursGroups.Add(payGroupsByBatch(batchKey).Current.Groups(groupIndex).Name)
                        End If
                    End If
                Next
            Next

            ' Rebuilt each run, so it names only headings changed in this run; each matched
            ' employee without an imported termination date adds one list, even when nothing
            ' differs.
            ColsChanged = New SortedList(Of String, List(Of String))
            ' Optional columns of this table are only written when mHeadings contains their
            ' heading text.
            tblStaff = BuildHeadingsTable()

            ' Main pass over imported site codes in key order; the count label shows the position,
            ' the LookupByIndex(321480) text and the total.
            For storeIndex = 0 To _importedStaff.Keys.Count - 1
                siteCode = _importedStaff.Keys(storeIndex)
                ProcessPendingEvents()
                CType(GetStoresProgressBar(Me), ProgressBar).Value = storeIndex + 1
                CType(GetSiteCountLabel(Me), Label).Text = CStr(storeIndex + 1) & CStr(LookupByIndex(321480)) & CStr(_importedStaff.Keys.Count)

                ' Codes that are blank or were not marked by the first pass are skipped without
                ' adding any row.
                If siteCode <> "" AndAlso processedSites.Contains(siteCode) Then
                    payrollDetails = New StaffList
                    payrollEmployees = New StaffList
                    ' Read fills payrollEmployees for this site code; the argument storeIndex =
                    ' last index is True only for the last site. When Read returns False the site
                    ' is skipped and none of its employees get a row.
                    If modAPIStaffv2_0.Read(Me, siteCode, False, False, False, payrollDetails, payrollEmployees, storeIndex = _importedStaff.Keys.Count - 1, False, False, False) Then
                        siteName = siteCode
                        ' When the first configured site is the LookupByIndex(25274) site, its
                        ' name replaces the code for the lookup, so every imported code then
                        ' resolves to site 0. Otherwise the code itself is looked up, and a code
                        ' with no matching site (-1) is skipped without rows.
                        If _comodFiles.GarviDex.Sites(0).SiteName = CStr(LookupByIndex(25274)) Then
                            siteName = _comodFiles.GarviDex.Sites(0).SiteName
                        End If
                        siteIndex = FindSiteIndex(_comodFiles.GarviDex.Sites, siteName)
                        If siteIndex <> -1 Then
                            mainSiteIndex = siteIndex
                            ' mainSiteIndex moves to the separate payroll site only when
                            ' FindSiteIndex finds it; otherwise it stays at siteIndex and the
                            ' site's own batch applies.
                            If _comodFiles.GarviDex.Sites(siteIndex).SeparatePayrollForMainSite <> "" Then
                                Dim separateSiteIndex As Integer = FindSiteIndex(_comodFiles.GarviDex.Sites, _comodFiles.GarviDex.Sites(siteIndex).SeparatePayrollForMainSite)
                                If separateSiteIndex <> -1 Then mainSiteIndex = separateSiteIndex
                            End If
                            payGroupBatch = _comodFiles.GarviDex.Sites(mainSiteIndex).PayGroupBatch
                            ' The batch is read again here, which replaces _comodFiles.Groups, and
                            ' GetGroupForDate picks the group set valid now. The payGroupsByBatch
                            ' entries are not consulted in this pass.
                            _comodSerialise.CentralisedReadPayGroups(payGroupBatch)
                            payGroup = CType(GetGroupForDate(_comodFiles.Groups, GetCurrentTime()), clGroups.clPayGroup)
                            validGroupNames = New List(Of String)
                            For validGroupIndex = 0 To payGroup.Groups.Count - 1
                                validGroupNames.Add(payGroup.Groups(validGroupIndex).Name)
                            Next

                            ' The employee bar and labels are reset for each site, with Maximum
                            ' set to this site's staff count, in the same pattern as the site bar.
                            CType(GetEmployeesProgressBar(Me), ProgressBar).Value = 0
                            CType(GetEmployeesProgressBar(Me), Control).Visible = True
                            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                                CType(GetStaffLabel(Me), Control).Visible = True
                            End If
                            If _importedStaff(siteCode).Keys.Count > 0 Then
                                CType(GetEmployeesProgressBar(Me), ProgressBar).Maximum = _importedStaff(siteCode).Keys.Count
                                CType(GetStaffCountLabel(Me), Label).Text = StringTable.StringTable.GetMessageText(321466) & CStr(_importedStaff(siteCode).Keys.Count)
                                CType(GetStaffCountLabel(Me), Control).Visible = True
                            End If

                            ' Each iteration adds its row before any test, so skipped and
                            ' unchanged employees still appear in the grid.
                            For staffIndex = 0 To _importedStaff(siteCode).Keys.Count - 1
                                ProcessPendingEvents()
                                CType(GetEmployeesProgressBar(Me), ProgressBar).Value = staffIndex + 1
                                CType(GetStaffCountLabel(Me), Label).Text = CStr(staffIndex + 1) & CStr(LookupByIndex(321480)) & CStr(_importedStaff(siteCode).Keys.Count)

                                newRow = tblStaff.NewRow()
                                tblStaff.Rows.Add(newRow)
                                staffKey = _importedStaff(siteCode).Keys(staffIndex)
                                ' importedEmployee holds the import as returned by
                                ' BridatoAPIClone. Its AltRates and NotAllowed are trimmed below,
                                ' and the final display cells come from it rather than from the
                                ' merged record.
                                importedEmployee = _comodMain.BridatoAPIClone(Of StaffListItem)(_importedStaff(siteCode)(staffKey))
                                rowIsInvalid = False

                                ' The pay group cell is cleared first and is only filled again
                                ' when the row passes validation.
                                If mHeadings.Contains(CStr(LookupByIndex(319360))) Then
                                    newRow(CStr(LookupByIndex(319360))) = ""
                                End If

                                ' Invalid means a non-blank pay group missing from
                                ' validGroupNames, or a blank first name or surname, and applies
                                ' only to staff without a termination date. Example: PayGroup Z,
                                ' not in the group set and with no termination date, gives an
                                ' unticked row with the LookupByIndex(320414) status; the same row
                                ' with a termination date passes.
                                If ((importedEmployee.PayGroup <> "" AndAlso Not validGroupNames.Contains(importedEmployee.PayGroup)) OrElse importedEmployee.FirstName = "" OrElse importedEmployee.Surname = "") AndAlso Not importedEmployee.TerminationDate.Set Then
                                    rowIsInvalid = True
                                    newRow(CStr(LookupByIndex(322066))) = False
                                    newRow(CStr(LookupByIndex(322082))) = LookupByIndex(320414)
                                Else
                                    If mHeadings.Contains(StringTable.StringTable.GetMessageText(319360)) Then
                                        newRow(CStr(LookupByIndex(319360))) = importedEmployee.PayGroup
                                    End If
                                End If

                                ' An employee is matched by external payroll code when the import
                                ' has one, and otherwise by first name, the LookupByIndex(4832)
                                ' text and surname. A result of -1 means no payroll record
                                ' matched.
                                useExternalCode = True
                                If importedEmployee.ExternalPayrollCode = "" Then
                                    useExternalCode = False
                                End If
                                payrollEmployeeIndex = -1
                                If useExternalCode Then
                                    payrollEmployeeIndex = modAPIStaffv2_0.IndexOfExternalPayrollCode(payrollEmployees, siteCode, importedEmployee.ExternalPayrollCode, True, PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO, False)
                                Else
                                    payrollEmployeeIndex = modAPIStaffv2_0.IndexOfName(siteCode, payrollEmployees, importedEmployee.FirstName & CStr(LookupByIndex(4832)) & importedEmployee.Surname, False, True, _comodMain.UsingXero(RunningParallel), _comodFiles.GarviDex.ThisLocationIsPayrollBureau, "", False)
                                End If

                                ' The stored record is replaced by a BridatoAPIClone result of
                                ' itself before any branch writes to it, and every later write
                                ' targets the object now held under staffKey.
                                tempEmployee = _comodMain.BridatoAPIClone(Of StaffListItem)(_importedStaff(siteCode)(staffKey))
                                _importedStaff(siteCode)(staffKey) = _comodMain.BridatoAPIClone(Of StaffListItem)(tempEmployee)
                                ' Reset here, so the allowance cells at the end see an empty list
                                ' unless the allowance filtering below rebuilds it.
                                allowedColumns = New List(Of String)

                                ' No payroll match: the import is either a new starter or a
                                ' termination for someone payroll does not hold.
                                If payrollEmployeeIndex = -1 Then

                                    ' Invalid rows get no further changes in this branch and keep
                                    ' the status set during validation.
                                    If Not rowIsInvalid Then
                                        ' Terminating someone payroll does not hold changes
                                        ' nothing; the row is unticked with a blank status.
                                        If importedEmployee.TerminationDate.Set Then
                                            newRow(CStr(LookupByIndex(322066))) = False
                                            newRow(StringTable.StringTable.GetMessageText(322082)) = ""
                                        Else
                                            ' A new starter's stored record is linked to its site,
                                            ' and also to the separate payroll site when that
                                            ' differs.
                                            _importedStaff(siteCode)(staffKey).Sites.Add(_comodFiles.GarviDex.Sites(siteIndex).SiteName)
                                            If mainSiteIndex <> siteIndex Then
                                                _importedStaff(siteCode)(staffKey).Sites.Add(_comodFiles.GarviDex.Sites(mainSiteIndex).SiteName)
                                            End If

                                            ' For a new starter, the allowed alt-rate keys are the
                                            ' columns the group uses whose UseAltRate is True.
                                            ' Imported rates outside that set are dropped, stored
                                            ' rates absent from the import are dropped, and only
                                            ' positive imported rates are written. With a blank
                                            ' pay group the first filter is skipped, so imported
                                            ' rates pass unfiltered.
                                            If PayrollFormatSupportsAltRates() Then
                                                newAltRates = New List(Of String)
                                                If importedEmployee.PayGroup <> "" Then
                                                    newAltRateGroup = importedEmployee.PayGroup
                                                    For newColumnIndex = 0 To payGroup.Columns.Count - 1
                                                        newAltRateColumn = payGroup.Columns(newColumnIndex)
                                                        If payGroup.GroupUsesColumn(newAltRateGroup, newAltRateColumn.Name, False) Then
                                                            If newAltRateColumn.UseAltRate Then
                                                                newAltRateName = payGroup.Columns(newColumnIndex).Name
                                                                If Not newAltRates.Contains(newAltRateName) Then
                                                                    newAltRates.Add(newAltRateName)
                                                                End If
                                                            End If
                                                        End If
                                                        newAltRateColumn = Nothing
                                                    Next
                                                    ' Walks backward so that removing a key does not
                                                    ' shift the entries still to be visited.
                                                    For newRateIndex = importedEmployee.AltRates.Count - 1 To 0 Step -1
                                                        newRateKey = importedEmployee.AltRates.Keys(newRateIndex)
                                                        If Not newAltRates.Contains(newRateKey) Then
                                                            importedEmployee.AltRates.Remove(newRateKey)
                                                        End If
                                                    Next
                                                End If
                                                For newExistingRateIndex = _importedStaff(siteCode)(staffKey).AltRates.Count - 1 To 0 Step -1
                                                    newExistingRateKey = _importedStaff(siteCode)(staffKey).AltRates.Keys(newExistingRateIndex)
                                                    If Not importedEmployee.AltRates.ContainsKey(newExistingRateKey) Then
                                                        _importedStaff(siteCode)(staffKey).AltRates.Remove(newExistingRateKey)
                                                    End If
                                                Next
                                                ' A rate of zero or less is never written: an
                                                ' existing stored entry keeps its value and a
                                                ' missing one is not added. Example: an imported
                                                ' rate of 0 for key K leaves K absent when the
                                                ' stored record lacked it.
                                                For newCopyRateIndex = 0 To importedEmployee.AltRates.Count - 1
                                                    newCopyRateKey = importedEmployee.AltRates.Keys(newCopyRateIndex)
                                                    If _importedStaff(siteCode)(staffKey).AltRates.ContainsKey(newCopyRateKey) Then
                                                        If Not (importedEmployee.AltRates(newCopyRateKey).Rate <= 0) Then
                                                            _importedStaff(siteCode)(staffKey).AltRates(newCopyRateKey).Rate = importedEmployee.AltRates(newCopyRateKey).Rate
                                                        End If
                                                    Else
                                                        If Not (importedEmployee.AltRates(newCopyRateKey).Rate <= 0) Then
                                                            _importedStaff(siteCode)(staffKey).AltRates(newCopyRateKey) = importedEmployee.AltRates(newCopyRateKey)
                                                        End If
                                                    End If
                                                Next
                                            End If

                                            ' For a new starter, allowedColumns becomes the
                                            ' optional (IsOpt) columns the group uses, and
                                            ' NotAllowed entries outside it are dropped. An
                                            ' allowed column then stays in NotAllowed only when
                                            ' _altMappings has an employee map for it in the main
                                            ' site's batch with a non-blank EmployeeMap. Example:
                                            ' a column with no map (-1) is removed, so it shows as
                                            ' allowed.
                                            If PayrollFormatSupportsAllowances() Then
                                                allowedColumns = New List(Of String)
                                                If importedEmployee.PayGroup <> "" Then
                                                    newAllowanceGroup = importedEmployee.PayGroup
                                                    For newAllowanceColumnIndex = 0 To payGroup.Columns.Count - 1
                                                        newAllowanceColumn = payGroup.Columns(newAllowanceColumnIndex)
                                                        If payGroup.GroupUsesColumn(newAllowanceGroup, newAllowanceColumn.Name, False) Then
                                                            If newAllowanceColumn.IsOpt Then
                                                                If Not allowedColumns.Contains(newAllowanceColumn.Name) Then
                                                                    allowedColumns.Add(newAllowanceColumn.Name)
                                                                End If
                                                            End If
                                                        End If
                                                        newAllowanceColumn = Nothing
                                                    Next
                                                    For newNotAllowedIndex = importedEmployee.NotAllowed.Count - 1 To 0 Step -1
                                                        If Not allowedColumns.Contains(CStr(importedEmployee.NotAllowed(newNotAllowedIndex))) Then
                                                            importedEmployee.NotAllowed.RemoveAt(newNotAllowedIndex)
                                                        End If
                                                    Next
                                                    For newAllowedIndex = 0 To allowedColumns.Count - 1
                                                        If importedEmployee.NotAllowed.Contains(allowedColumns(newAllowedIndex)) Then
                                                            newMapIndex = MappingUtilsv2_0.modAPIMappingsv2_0.IndexOfEmployeeMap(_altMappings, allowedColumns(newAllowedIndex), _comodFiles.GarviDex.Sites(mainSiteIndex).PayGroupBatch)
                                                            If newMapIndex = -1 Then
                                                                importedEmployee.NotAllowed.Remove(allowedColumns(newAllowedIndex))
                                                            ElseIf _altMappings.DBEmps.Keys(newMapIndex).EmployeeMap = "" Then
                                                                importedEmployee.NotAllowed.Remove(allowedColumns(newAllowedIndex))
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                                ' The stored record takes importedEmployee's
                                                ' NotAllowed list object; with a blank pay group
                                                ' that list is the import's own, unfiltered.
                                                _importedStaff(siteCode)(staffKey).NotAllowed = importedEmployee.NotAllowed
                                            End If

                                            ' Raised by the first valid new starter whose pay
                                            ' group uses fixed hours and whose site code is a key
                                            ' of sitePayGroupBatches; after that, later starters
                                            ' are not tested.
                                            If Not needsPayGroupSelection AndAlso importedEmployee.PayGroup <> "" AndAlso sitePayGroupBatches.ContainsKey(siteCode) AndAlso fixedHoursGroups.Contains(importedEmployee.PayGroup) Then
                                                needsPayGroupSelection = True
                                            End If

                                            ' A valid new starter is ticked with the
                                            ' LookupByIndex(309928) status.
                                            newRow(CStr(LookupByIndex(322066))) = True
                                            newRow(StringTable.StringTable.GetMessageText(322082)) = LookupByIndex(309928)
                                        End If
                                    End If

                                Else

                                    ' Matched employee: the stored record becomes a clone of the
                                    ' payroll record, and only fields the import changes are laid
                                    ' over it, so anything else keeps its payroll value.
                                    _importedStaff(siteCode)(staffKey) = _comodMain.BridatoAPIClone(Of StaffListItem)(payrollEmployees.Items(payrollEmployeeIndex))

                                    ' An imported termination is applied only when payroll has
                                    ' none yet: the date is copied and the row ticked with the
                                    ' LookupByIndex(88870) status. An employee already terminated
                                    ' in payroll gives an unticked row. In both cases no other
                                    ' field is compared and nothing is added to ColsChanged.
                                    If importedEmployee.TerminationDate.Set Then
                                        If payrollEmployees.Items(payrollEmployeeIndex).TerminationDate.Set Then
                                            newRow(StringTable.StringTable.GetMessageText(322066)) = False
                                            newRow(CStr(LookupByIndex(322082))) = ""
                                        Else
                                            _importedStaff(siteCode)(staffKey).TerminationDate.Set = importedEmployee.TerminationDate.Set
                                            _importedStaff(siteCode)(staffKey).TerminationDate.Value = importedEmployee.TerminationDate.Value
                                            newRow(CStr(LookupByIndex(322066))) = True
                                            newRow(CStr(LookupByIndex(322082))) = LookupByIndex(88870)
                                        End If
                                    Else
                                        rowIsChanged = False
                                        changeDetails = ""
                                        ' Key made of the site code, the LookupByIndex(33444) text
                                        ' and the staff key; each change below appends the heading
                                        ' of the column it affects to this list.
                                        changeKey = siteCode & CStr(LookupByIndex(33444)) & staffKey
                                        ColsChanged.Add(changeKey, New List(Of String))
                                        payrollEmployee = payrollEmployees.Items(payrollEmployeeIndex)

                                        ' For a restricted user, an import without a termination
                                        ' date against a terminated payroll record gives an
                                        ' unticked row with a blank status. Continue For then
                                        ' moves on before the site, name and other cells are
                                        ' filled, so the row shows only tick and status and its
                                        ' ColsChanged list stays empty.
                                        If IsRestrictedUser() AndAlso Not importedEmployee.TerminationDate.Set AndAlso payrollEmployee.TerminationDate.Set Then
                                            newRow(StringTable.StringTable.GetMessageText(322066)) = False
                                            newRow(CStr(LookupByIndex(322082))) = ""
                                            Continue For
                                        End If

                                        ' Payroll is terminated but the import is not: copying the
                                        ' import's False Set flag clears the termination on the
                                        ' stored record, logged under the LookupByIndex(320686)
                                        ' heading.
                                        If payrollEmployee.TerminationDate.Set AndAlso Not importedEmployee.TerminationDate.Set Then
                                            _importedStaff(siteCode)(staffKey).TerminationDate.Set = importedEmployee.TerminationDate.Set
                                            rowIsChanged = True
                                            ColsChanged(changeKey).Add(CStr(LookupByIndex(320686)))
                                            changeDetails = changeDetails & CStr(LookupByIndex(322098))
                                        End If

                                        ' Codes compare without regard to case, so ab12 and AB12
                                        ' are equal; a differing code is stored as imported and
                                        ' the summary shows the old and new values.
                                        If payrollEmployee.ExternalPayrollCode.ToUpper() <> importedEmployee.ExternalPayrollCode.ToUpper() Then
                                            _importedStaff(siteCode)(staffKey).ExternalPayrollCode = importedEmployee.ExternalPayrollCode
                                            rowIsChanged = True
                                            ColsChanged(changeKey).Add(StringTable.StringTable.GetMessageText(25382))
                                            changeDetails = changeDetails & StringTable.StringTable.GetMessageText(322200) & payrollEmployee.ExternalPayrollCode & CStr(LookupByIndex(63582)) & importedEmployee.ExternalPayrollCode & CStr(LookupByIndex(322262))
                                        End If

                                        ' Names compare with case, but the stored value is
                                        ' uppercased. Example: payroll SMITH against import Smith
                                        ' counts as a change, so the stored surname is set to
                                        ' SMITH and the summary shows SMITH to Smith.
                                        If payrollEmployee.FirstName <> importedEmployee.FirstName Then
                                            _importedStaff(siteCode)(staffKey).FirstName = importedEmployee.FirstName.ToUpper()
                                            rowIsChanged = True
                                            ColsChanged(changeKey).Add(StringTable.StringTable.GetMessageText(320602))
                                            changeDetails = changeDetails & StringTable.StringTable.GetMessageText(322270) & payrollEmployee.FirstName & CStr(LookupByIndex(63582)) & importedEmployee.FirstName & StringTable.StringTable.GetMessageText(322262)
                                        End If

                                        If payrollEmployee.Surname <> importedEmployee.Surname Then
                                            _importedStaff(siteCode)(staffKey).Surname = importedEmployee.Surname.ToUpper()
                                            rowIsChanged = True
                                            ColsChanged(changeKey).Add(CStr(LookupByIndex(25432)))
                                            changeDetails = changeDetails & StringTable.StringTable.GetMessageText(322328) & payrollEmployee.Surname & CStr(LookupByIndex(63582)) & importedEmployee.Surname & StringTable.StringTable.GetMessageText(322262)
                                        End If

                                        ' A blank imported pay group never replaces the payroll
                                        ' one, and the comparison ignores case.
                                        If importedEmployee.PayGroup <> "" AndAlso payrollEmployee.PayGroup.ToUpper() <> importedEmployee.PayGroup.ToUpper() Then
                                            _importedStaff(siteCode)(staffKey).PayGroup = importedEmployee.PayGroup
                                            rowIsChanged = True
                                            ColsChanged(changeKey).Add(CStr(LookupByIndex(319360)))
                                            changeDetails = changeDetails & CStr(LookupByIndex(322380)) & payrollEmployee.PayGroup & CStr(LookupByIndex(63582)) & importedEmployee.PayGroup & CStr(LookupByIndex(322262))
                                        End If

                                        ' Rates compare after formatting with the 4932 format
                                        ' text, so differences that format to the same text are
                                        ' ignored. Any exception in this block is swallowed, which
                                        ' leaves the rate unchanged and unlogged.
                                        Try
                                            If Format(payrollEmployee.BaseHourlyRate, CStr(LookupByIndex(4932))) <> Format(importedEmployee.BaseHourlyRate, CStr(LookupByIndex(4932))) Then
                                                _importedStaff(siteCode)(staffKey).BaseHourlyRate = importedEmployee.BaseHourlyRate
                                                rowIsChanged = True
                                                ColsChanged(changeKey).Add(StringTable.StringTable.GetMessageText(320626))
                                                changeDetails = changeDetails & StringTable.StringTable.GetMessageText(322434) & CStr(payrollEmployee.BaseHourlyRate) & CStr(LookupByIndex(63582)) & CStr(importedEmployee.BaseHourlyRate) & CStr(LookupByIndex(322262))
                                            End If
                                        Catch
                                        End Try

                                        ' Both alternatives require a non-blank imported level, so
                                        ' a blank import never clears the payroll level. Example:
                                        ' payroll L2 against import l2 counts as equal, while
                                        ' import L3 is a change.
                                        If (payrollEmployee.PayLevel = "" AndAlso importedEmployee.PayLevel <> "") OrElse (payrollEmployee.PayLevel <> "" AndAlso importedEmployee.PayLevel <> "") Then
                                            If payrollEmployee.PayLevel.ToUpper() <> importedEmployee.PayLevel.ToUpper() Then
                                                _importedStaff(siteCode)(staffKey).PayLevel = importedEmployee.PayLevel
                                                rowIsChanged = True
                                                ColsChanged(changeKey).Add(CStr(LookupByIndex(320756)))
                                                changeDetails = changeDetails & StringTable.StringTable.GetMessageText(322504) & payrollEmployee.PayLevel & StringTable.StringTable.GetMessageText(63582) & importedEmployee.PayLevel & CStr(LookupByIndex(322262))
                                            End If
                                        End If

                                        ' Email is taken from the import only when payroll has
                                        ' none or CentralOverrides.Email is already set, and
                                        ' taking it sets that override. With the override on, a
                                        ' blank import clears the stored email. Case is ignored,
                                        ' and the summary shows both values lowercased.
                                        If payrollEmployee.Email = "" OrElse payrollEmployee.CentralOverrides.Email Then
                                            If payrollEmployee.Email.ToUpper() <> importedEmployee.Email.ToUpper() Then
                                                _importedStaff(siteCode)(staffKey).Email = importedEmployee.Email
                                                _importedStaff(siteCode)(staffKey).CentralOverrides.Email = True
                                                rowIsChanged = True
                                                ColsChanged(changeKey).Add(CStr(LookupByIndex(101256)))
                                                changeDetails = changeDetails & CStr(LookupByIndex(322560)) & payrollEmployee.Email.ToLower() & CStr(LookupByIndex(63582)) & importedEmployee.Email.ToLower() & CStr(LookupByIndex(322262))
                                            End If
                                        End If

                                        ' Mobile follows the same override rule as email but
                                        ' compares exactly, so any difference in spacing or
                                        ' characters counts as a change.
                                        If payrollEmployee.MobileNo = "" OrElse payrollEmployee.CentralOverrides.Mobile Then
                                            If payrollEmployee.MobileNo <> importedEmployee.MobileNo Then
                                                _importedStaff(siteCode)(staffKey).MobileNo = importedEmployee.MobileNo
                                                _importedStaff(siteCode)(staffKey).CentralOverrides.Mobile = True
                                                rowIsChanged = True
                                                ColsChanged(changeKey).Add(CStr(LookupByIndex(277082)))
                                                changeDetails = changeDetails & CStr(LookupByIndex(322608)) & payrollEmployee.MobileNo & CStr(LookupByIndex(63582)) & importedEmployee.MobileNo & CStr(LookupByIndex(322262))
                                            End If
                                        End If

                                        ' Together the two alternatives only require that the
                                        ' import has a DOB set. A value that is not a date, or
                                        ' equals the default Date, is skipped. Values compare in
                                        ' the 131112 format, and the summary uses the 12760
                                        ' format, with the 322702 text shown when payroll had no
                                        ' DOB.
                                        If (Not payrollEmployee.DOB.Set AndAlso importedEmployee.DOB.Set) OrElse (payrollEmployee.DOB.Set AndAlso importedEmployee.DOB.Set) Then
                                            If IsDate(importedEmployee.DOB.Value) AndAlso Date.Compare(importedEmployee.DOB.Value, Nothing) <> 0 Then
                                                If payrollEmployee.DOB.Value.ToString(CStr(LookupByIndex(131112))) <> importedEmployee.DOB.Value.ToString(CStr(LookupByIndex(131112))) Then
                                                    _importedStaff(siteCode)(staffKey).DOB.Set = importedEmployee.DOB.Set
                                                    _importedStaff(siteCode)(staffKey).DOB.Value = importedEmployee.DOB.Value
                                                    rowIsChanged = True
                                                    ColsChanged(changeKey).Add(CStr(LookupByIndex(25450)))
                                                    changeDetails = changeDetails & CStr(LookupByIndex(322658)) & If(payrollEmployee.DOB.Set, payrollEmployee.DOB.Value.ToString(StringTable.StringTable.GetMessageText(12760)), CStr(LookupByIndex(322702))) & CStr(LookupByIndex(63582)) & importedEmployee.DOB.Value.ToString(StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(322262)
                                                End If
                                            End If
                                        End If

                                        ' A start date is filled in only when payroll has none, so
                                        ' an existing payroll start date is never replaced by the
                                        ' import.
                                        If Not payrollEmployee.StartDate.Set AndAlso importedEmployee.StartDate.Set AndAlso IsDate(importedEmployee.StartDate.Value) AndAlso Date.Compare(importedEmployee.StartDate.Value, Nothing) <> 0 Then
                                            If payrollEmployee.StartDate.Value.ToString(CStr(LookupByIndex(131112))) <> importedEmployee.StartDate.Value.ToString(CStr(LookupByIndex(131112))) Then
                                                _importedStaff(siteCode)(staffKey).StartDate.Set = importedEmployee.StartDate.Set
                                                _importedStaff(siteCode)(staffKey).StartDate.Value = importedEmployee.StartDate.Value
                                                rowIsChanged = True
                                                ColsChanged(changeKey).Add(CStr(LookupByIndex(320662)))
                                                changeDetails = changeDetails & CStr(LookupByIndex(322724)) & If(payrollEmployee.StartDate.Set, payrollEmployee.StartDate.Value.ToString(CStr(LookupByIndex(12760))), StringTable.StringTable.GetMessageText(322702)) & CStr(LookupByIndex(63582)) & importedEmployee.StartDate.Value.ToString(CStr(LookupByIndex(12760))) & StringTable.StringTable.GetMessageText(322262)
                                            End If
                                        End If

                                        ' A gender is accepted only when its uppercase form equals
                                        ' one of three LookupByIndex texts, and anything else is
                                        ' ignored. The comparison ignores case, and the summary
                                        ' prefixes the old value with the 16286 text only when
                                        ' payroll had one.
                                        If importedEmployee.Gender <> "" Then
                                            If importedEmployee.Gender.ToUpper() = CStr(LookupByIndex(322782)) OrElse importedEmployee.Gender.ToUpper() = CStr(LookupByIndex(322794)) OrElse importedEmployee.Gender.ToUpper() = CStr(LookupByIndex(322810)) Then
                                                If payrollEmployee.Gender.ToUpper() <> importedEmployee.Gender.ToUpper() Then
                                                    _importedStaff(siteCode)(staffKey).Gender = importedEmployee.Gender
                                                    rowIsChanged = True
                                                    ColsChanged(changeKey).Add(CStr(LookupByIndex(320722)))
                                                    changeDetails = changeDetails & CStr(LookupByIndex(322824)) & If(payrollEmployee.Gender = "", "", CStr(LookupByIndex(16286)) & payrollEmployee.Gender) & CStr(LookupByIndex(63582)) & importedEmployee.Gender & CStr(LookupByIndex(322262))
                                                End If
                                            End If
                                        End If

                                        ' Departments are handled only when the session user name
                                        ' equals LookupByIndex(321446). If any trimmed imported
                                        ' department is already in payroll's list for this site,
                                        ' nothing changes; otherwise the stored list is rebuilt
                                        ' from the trimmed imported names. That marks the row
                                        ' changed with no ColsChanged entry or summary text.
                                        ' Example: payroll {Bar} against import {Bar, Kitchen}
                                        ' stays; import {Kitchen} replaces the list.
                                        If Cloud.Session.modSession.Username = CStr(LookupByIndex(321446)) Then
                                            deptFound = False
                                            For deptIndex = 0 To importedEmployee.SiteInfo(siteCode).Departments.Count - 1
                                                deptName = importedEmployee.SiteInfo(siteCode).Departments(deptIndex).ToString().Trim()
                                                If payrollEmployee.SiteInfo(siteCode).Departments.Contains(deptName) Then
                                                    deptFound = True
                                                    Exit For
                                                End If
                                            Next
                                            If Not deptFound Then
                                                _importedStaff(siteCode)(staffKey).SiteInfo(siteCode).Departments = New APIUnorderedUniqueList(Of String)
                                                For newDeptIndex = 0 To importedEmployee.SiteInfo(siteCode).Departments.Count - 1
                                                    newDeptName = importedEmployee.SiteInfo(siteCode).Departments(newDeptIndex).ToString().Trim()
                                                    _importedStaff(siteCode)(staffKey).SiteInfo(siteCode).Departments.Add(newDeptName)
                                                Next
                                                rowIsChanged = True
                                            End If
                                        End If

                                        ' A blank import keeps the payroll pay group, which is
                                        ' also shown in the grid; this runs after the comparisons,
                                        ' so it is not logged as a change.
                                        If importedEmployee.PayGroup = "" AndAlso payrollEmployee.PayGroup <> "" Then
                                            If mHeadings.Contains(CStr(LookupByIndex(319360))) Then
                                                newRow(StringTable.StringTable.GetMessageText(319360)) = payrollEmployee.PayGroup
                                            End If
                                            _importedStaff(siteCode)(staffKey).PayGroup = payrollEmployee.PayGroup
                                        End If

                                        ' Alt rates for a matched employee use the import's pay
                                        ' group, or payroll's when the import's is blank. When
                                        ' both are blank, groupAltRates stays empty and the next
                                        ' loop removes every stored rate.
                                        If PayrollFormatSupportsAltRates() Then
                                            groupAltRates = New List(Of String)
                                            If importedEmployee.PayGroup <> "" OrElse payrollEmployee.PayGroup <> "" Then
                                                altRateGroupName = importedEmployee.PayGroup
                                                If altRateGroupName = "" Then
                                                    altRateGroupName = payrollEmployee.PayGroup
                                                End If
                                                For altColumnIndex = 0 To payGroup.Columns.Count - 1
                                                    altRateColumn = payGroup.Columns(altColumnIndex)
                                                    If payGroup.GroupUsesColumn(altRateGroupName, altRateColumn.Name, False) Then
                                                        If altRateColumn.UseAltRate Then
                                                            altRateName = payGroup.Columns(altColumnIndex).Name
                                                            If Not groupAltRates.Contains(altRateName) Then
                                                                groupAltRates.Add(altRateName)
                                                            End If
                                                        End If
                                                    End If
                                                    altRateColumn = Nothing
                                                Next
                                                For importedRateIndex = importedEmployee.AltRates.Count - 1 To 0 Step -1
                                                    importedRateKey = importedEmployee.AltRates.Keys(importedRateIndex)
                                                    If Not groupAltRates.Contains(importedRateKey) Then
                                                        importedEmployee.AltRates.Remove(importedRateKey)
                                                    End If
                                                Next
                                            End If

                                            ' Stored rates, which came from payroll, are kept only
                                            ' when their column is an alt-rate column of the
                                            ' chosen group.
                                            For existingRateIndex = _importedStaff(siteCode)(staffKey).AltRates.Count - 1 To 0 Step -1
                                                existingRateKey = _importedStaff(siteCode)(staffKey).AltRates.Keys(existingRateIndex)
                                                If Not groupAltRates.Contains(existingRateKey) Then
                                                    _importedStaff(siteCode)(staffKey).AltRates.Remove(existingRateKey)
                                                End If
                                            Next

                                            ' Positive imported rates overwrite or add entries on
                                            ' the stored record, while zero or negative ones leave
                                            ' it alone.
                                            For rateIndex = 0 To importedEmployee.AltRates.Count - 1
                                                rateKey = importedEmployee.AltRates.Keys(rateIndex)
                                                If _importedStaff(siteCode)(staffKey).AltRates.ContainsKey(rateKey) Then
                                                    If importedEmployee.AltRates(rateKey).Rate > 0 Then
                                                        _importedStaff(siteCode)(staffKey).AltRates(rateKey).Rate = importedEmployee.AltRates(rateKey).Rate
                                                    End If
                                                Else
                                                    If importedEmployee.AltRates(rateKey).Rate > 0 Then
                                                        _importedStaff(siteCode)(staffKey).AltRates(rateKey) = importedEmployee.AltRates(rateKey)
                                                    End If
                                                End If
                                            Next

                                            altRateHeaderAdded = False
                                            ' Alt rates are compared with payroll using the 17134
                                            ' format, and the 322862 header is added to the
                                            ' summary at most once. A rate that is equal once
                                            ' formatted is still copied if positive, but it is not
                                            ' logged. The loop stops after the first positive rate
                                            ' that payroll lacks, so rates after it are not
                                            ' compared or logged.
                                            For compareRateIndex = 0 To importedEmployee.AltRates.Count - 1
                                                rateExists = False
                                                compareRateKey = importedEmployee.AltRates.Keys(compareRateIndex)
                                                If payrollEmployee.AltRates.ContainsKey(compareRateKey) Then
                                                    If Format(payrollEmployee.AltRates(compareRateKey).Rate, CStr(LookupByIndex(17134))) <> Format(importedEmployee.AltRates(compareRateKey).Rate, StringTable.StringTable.GetMessageText(17134)) Then
                                                        If importedEmployee.AltRates(compareRateKey).Rate > 0 Then
                                                            _importedStaff(siteCode)(staffKey).AltRates(compareRateKey).Rate = importedEmployee.AltRates(compareRateKey).Rate
                                                            rowIsChanged = True
                                                            ColsChanged(changeKey).Add(compareRateKey)
                                                            If Not altRateHeaderAdded Then
                                                                changeDetails = changeDetails & StringTable.StringTable.GetMessageText(322862)
                                                                altRateHeaderAdded = True
                                                            End If
                                                        End If
                                                    ElseIf Not (importedEmployee.AltRates(compareRateKey).Rate <= 0) Then
                                                        _importedStaff(siteCode)(staffKey).AltRates(compareRateKey).Rate = importedEmployee.AltRates(compareRateKey).Rate
                                                    End If
                                                    rateExists = True
                                                End If
                                                If Not rateExists Then
                                                    If importedEmployee.AltRates(compareRateKey).Rate > 0 Then
                                                        _importedStaff(siteCode)(staffKey).AltRates(compareRateKey) = importedEmployee.AltRates(compareRateKey)
                                                        rowIsChanged = True
                                                        ColsChanged(changeKey).Add(compareRateKey)
                                                        If Not altRateHeaderAdded Then
                                                            changeDetails = changeDetails & StringTable.StringTable.GetMessageText(322862)
                                                            altRateHeaderAdded = True
                                                        End If
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If

                                        ' Allowances for a matched employee follow the new-starter
                                        ' rules, with the group chosen as for alt rates and the
                                        ' batch taken from payGroupBatch. The difference is that
                                        ' an unmapped column stays in NotAllowed when payroll's
                                        ' list already has it.
                                        If PayrollFormatSupportsAllowances() Then
                                            allowedColumns = New List(Of String)
                                            If importedEmployee.PayGroup <> "" OrElse payrollEmployee.PayGroup <> "" Then
                                                allowanceGroupName = importedEmployee.PayGroup
                                                If allowanceGroupName = "" Then
                                                    allowanceGroupName = payrollEmployee.PayGroup
                                                End If
                                                For allowanceColumnIndex = 0 To payGroup.Columns.Count - 1
                                                    allowanceColumn = payGroup.Columns(allowanceColumnIndex)
                                                    If payGroup.GroupUsesColumn(allowanceGroupName, allowanceColumn.Name, False) Then
                                                        If allowanceColumn.IsOpt Then
                                                            If Not allowedColumns.Contains(allowanceColumn.Name) Then
                                                                allowedColumns.Add(allowanceColumn.Name)
                                                            End If
                                                        End If
                                                    End If
                                                    allowanceColumn = Nothing
                                                Next
                                                ' Walks backward so that RemoveAt does not skip the
                                                ' entry that moves into the removed slot.
                                                For notAllowedIndex = importedEmployee.NotAllowed.Count - 1 To 0 Step -1
                                                    If Not allowedColumns.Contains(CStr(importedEmployee.NotAllowed(notAllowedIndex))) Then
                                                        importedEmployee.NotAllowed.RemoveAt(notAllowedIndex)
                                                    End If
                                                Next
                                                For allowedIndex = 0 To allowedColumns.Count - 1
                                                    If importedEmployee.NotAllowed.Contains(allowedColumns(allowedIndex)) Then
                                                        mapIndex = MappingUtilsv2_0.modAPIMappingsv2_0.IndexOfEmployeeMap(_altMappings, allowedColumns(allowedIndex), payGroupBatch)
                                                        If mapIndex = -1 Then
                                                            If Not payrollEmployee.NotAllowed.Contains(allowedColumns(allowedIndex)) Then
                                                                importedEmployee.NotAllowed.Remove(allowedColumns(allowedIndex))
                                                            End If
                                                        ElseIf _altMappings.DBEmps.Keys(mapIndex).EmployeeMap = "" Then
                                                            If Not payrollEmployee.NotAllowed.Contains(allowedColumns(allowedIndex)) Then
                                                                importedEmployee.NotAllowed.Remove(allowedColumns(allowedIndex))
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            ' Assigned even when both pay groups are blank; in
                                            ' that case it is the import's list unfiltered and
                                            ' allowedColumns stays empty.
                                            _importedStaff(siteCode)(staffKey).NotAllowed = importedEmployee.NotAllowed

                                            ' Each name found in only one of the two NotAllowed
                                            ' lists is logged under its own heading. The 322910
                                            ' header goes into the summary once, and the names
                                            ' themselves are not added to the text. Example:
                                            ' payroll {A, B} against import {B, C} logs A and C.
                                            allowanceHeaderAdded = False
                                            For payrollNotAllowedIndex = 0 To payrollEmployee.NotAllowed.Count - 1
                                                payrollNotAllowedName = CStr(payrollEmployee.NotAllowed(payrollNotAllowedIndex))
                                                If Not importedEmployee.NotAllowed.Contains(payrollNotAllowedName) Then
                                                    rowIsChanged = True
                                                    If Not allowanceHeaderAdded Then
                                                        changeDetails = changeDetails & StringTable.StringTable.GetMessageText(322910)
                                                        allowanceHeaderAdded = True
                                                    End If
                                                    ColsChanged(changeKey).Add(payrollNotAllowedName)
                                                End If
                                            Next
                                            For importedNotAllowedIndex = 0 To importedEmployee.NotAllowed.Count - 1
                                                importedNotAllowedName = CStr(importedEmployee.NotAllowed(importedNotAllowedIndex))
                                                If Not payrollEmployee.NotAllowed.Contains(importedNotAllowedName) Then
                                                    rowIsChanged = True
                                                    If Not allowanceHeaderAdded Then
                                                        changeDetails = changeDetails & StringTable.StringTable.GetMessageText(322910)
                                                        allowanceHeaderAdded = True
                                                    End If
                                                    ColsChanged(changeKey).Add(importedNotAllowedName)
                                                End If
                                            Next
                                        End If

                                        ' payrollEmployees still holds this item, which the
                                        ' invalid-row restore below reads by index.
                                        payrollEmployee = Nothing

                                        ' An invalid row keeps its status and the payroll record.
                                        ' Otherwise the row is ticked with the change text only
                                        ' when at least one field differed, and is unticked with
                                        ' an empty status when none did.
                                        If rowIsInvalid Then
                                            _importedStaff(siteCode)(staffKey) = _comodMain.BridatoAPIClone(Of StaffListItem)(payrollEmployees.Items(payrollEmployeeIndex))
                                        ElseIf rowIsChanged Then
                                            newRow(StringTable.StringTable.GetMessageText(322066)) = True
                                            newRow(CStr(LookupByIndex(322082))) = StringTable.StringTable.GetMessageText(320362)
                                            newRow(CStr(LookupByIndex(320738))) = changeDetails
                                        Else
                                            newRow(CStr(LookupByIndex(322066))) = False
                                            newRow(StringTable.StringTable.GetMessageText(322082)) = ""
                                        End If
                                    End If

                                End If

                                ' These common cells show the imported values rather than the
                                ' merged record, plus the full name of siteIndex and the site
                                ' code; rows left by Continue For skip them.
                                newRow(CStr(LookupByIndex(320590))) = _comodFiles.GarviDex.Sites(siteIndex).FullSiteName
                                newRow(CStr(LookupByIndex(43298))) = siteCode
                                newRow(CStr(LookupByIndex(25382))) = importedEmployee.ExternalPayrollCode
                                newRow(CStr(LookupByIndex(320602))) = importedEmployee.FirstName
                                newRow(CStr(LookupByIndex(25432))) = importedEmployee.Surname
                                If mHeadings.Contains(CStr(LookupByIndex(320626))) Then
                                    ' The rate uses the same 4932 format text as the comparison,
                                    ' so equal rates look equal in the grid.
                                    newRow(CStr(LookupByIndex(320626))) = Format(importedEmployee.BaseHourlyRate, StringTable.StringTable.GetMessageText(4932))
                                End If
                                If mHeadings.Contains(CStr(LookupByIndex(320756))) Then
                                    newRow(CStr(LookupByIndex(320756))) = importedEmployee.PayLevel
                                End If
                                If mHeadings.Contains(CStr(LookupByIndex(101256))) Then
                                    newRow(CStr(LookupByIndex(101256))) = importedEmployee.Email
                                End If
                                If mHeadings.Contains(CStr(LookupByIndex(277082))) Then
                                    newRow(CStr(LookupByIndex(277082))) = importedEmployee.MobileNo
                                End If
                                If mHeadings.Contains(StringTable.StringTable.GetMessageText(25450)) Then
                                    ' Dates show blank when unset, not a date or equal to the
                                    ' default Date, and otherwise use the 131112 format.
                                    newRow(CStr(LookupByIndex(25450))) = If(Not importedEmployee.DOB.Set OrElse Not IsDate(importedEmployee.DOB.Value) OrElse Date.Compare(importedEmployee.DOB.Value, Nothing) = 0, "", importedEmployee.DOB.Value.ToString(CStr(LookupByIndex(131112))))
                                End If
                                If mHeadings.Contains(CStr(LookupByIndex(320662))) Then
                                    newRow(StringTable.StringTable.GetMessageText(320662)) = If(importedEmployee.StartDate.Set AndAlso IsDate(importedEmployee.StartDate.Value) AndAlso Date.Compare(importedEmployee.StartDate.Value, Nothing) <> 0, importedEmployee.StartDate.Value.ToString(StringTable.StringTable.GetMessageText(131112)), "")
                                End If
                                If mHeadings.Contains(CStr(LookupByIndex(320686))) Then
                                    newRow(CStr(LookupByIndex(320686))) = If(importedEmployee.TerminationDate.Set AndAlso IsDate(importedEmployee.TerminationDate.Value) AndAlso Date.Compare(importedEmployee.TerminationDate.Value, Nothing) <> 0, importedEmployee.TerminationDate.Value.ToString(CStr(LookupByIndex(131112))), "")
                                End If
                                If mHeadings.Contains(CStr(LookupByIndex(320722))) Then
                                    newRow(StringTable.StringTable.GetMessageText(320722)) = importedEmployee.Gender
                                End If

                                ' Each alt-rate heading from mAltRates that the table has shows
                                ' the import's positive rate, or a blank when the rate is zero,
                                ' negative or absent.
                                If PayrollFormatSupportsAltRates() Then
                                    For altRateHeadingIndex = 0 To mAltRates.Count - 1
                                        If mHeadings.Contains(mAltRates(altRateHeadingIndex)) Then
                                            If importedEmployee.AltRates.ContainsKey(mAltRates(altRateHeadingIndex)) Then
                                                If importedEmployee.AltRates(mAltRates(altRateHeadingIndex)).Rate > 0 Then
                                                    newRow(mAltRates(altRateHeadingIndex)) = importedEmployee.AltRates(mAltRates(altRateHeadingIndex)).Rate
                                                Else
                                                    newRow(mAltRates(altRateHeadingIndex)) = ""
                                                End If
                                            Else
                                                newRow(mAltRates(altRateHeadingIndex)) = ""
                                            End If
                                        End If
                                    Next
                                End If

                                ' Each allowance heading the table has shows False when NotAllowed
                                ' lists it, True when it is in this employee's allowedColumns, and
                                ' False otherwise. Because allowedColumns is empty unless the
                                ' allowance filtering ran, invalid new starters, terminations and
                                ' new starters with a blank group show every allowance as False.
                                If PayrollFormatSupportsAllowances() Then
                                    For allowanceHeadingIndex = 0 To mAllowances.Count - 1
                                        If mHeadings.Contains(mAllowances(allowanceHeadingIndex)) Then
                                            If importedEmployee.NotAllowed.Contains(mAllowances(allowanceHeadingIndex)) Then
                                                newRow(mAllowances(allowanceHeadingIndex)) = False
                                            ElseIf allowedColumns.Contains(mAllowances(allowanceHeadingIndex)) Then
                                                newRow(mAllowances(allowanceHeadingIndex)) = True
                                            Else
                                                newRow(mAllowances(allowanceHeadingIndex)) = False
                                            End If
                                        End If
                                    Next
                                End If

                            Next
                        End If
                    End If
                End If
            Next

            ' Shown once, after all sites, when a valid new starter landed in a fixed-hours group.
            ' The form chosen depends on CaptureInProgress, and either one receives
            ' _importedStaff, mAwardDetails, sitePayGroupBatches and fixedHoursGroups.
            If needsPayGroupSelection Then
                If AppSettings.ControlHelpers.CaptureInProgress Then
                    ShowDialogForOwner(New frmNewLookBulkImportPayGroupSelect(False, _importedStaff, mAwardDetails, sitePayGroupBatches, fixedHoursGroups), Me)
                Else
                    ShowDialogForOwner(New frmBulkImportPayGroupSelect(False, _importedStaff, mAwardDetails, sitePayGroupBatches, fixedHoursGroups), Me)
                End If
            End If

            ' Progress bars and count labels are reset and hidden before the grid is filled.
            CType(GetStoresProgressBar(Me), ProgressBar).Value = 0
            CType(GetStoresProgressBar(Me), Control).Visible = False
            CType(GetSitesLabel(Me), Control).Visible = False
            CType(GetEmployeesProgressBar(Me), ProgressBar).Value = 0
            CType(GetEmployeesProgressBar(Me), Control).Visible = False
            CType(GetStaffLabel(Me), Control).Visible = False
            lblSiteCount.Text = ""
            lblSiteCount.Visible = False
            CType(GetStaffCountLabel(Me), Label).Text = ""
            CType(GetStaffCountLabel(Me), Control).Visible = False

            ' DataView.ToTable returns a new table in the view's sort order, given by the 322980
            ' text, and that table replaces tblStaff.
            With tblStaff.DefaultView
                .Sort = StringTable.StringTable.GetMessageText(322980)
                tblStaff = .ToTable()
            End With
            ' By this point ColsChanged and _importedStaff already hold this run's results, and
            ' the grid is filled from the sorted rows.
            PopulateStaffList(tblStaff)

        End Sub

    End Class
End Namespace

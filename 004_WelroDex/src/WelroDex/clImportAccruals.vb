' Turns payroll accrual exports into per-site, per-employee accrual totals and works out which
' sites take part in a multi-site accrual import. PopulateSiteImportList groups the configured
' sites by the pay-group batch of their main site. It builds one clMultiSiteAccImport for each
' eligible site. GetInfoforSite on each of those then loads balances, staff and settings from the
' service and builds a clsGenericAccrImport. The three CSV readers share one pattern: count the
' lines, read the header row to place the columns, and send each data row through AddToSiteInfo,
' raising UpdateProgress as they go and reporting errors through outError.
Namespace WelroDex
''' <summary>
''' Instances raise UpdateProgress while a reader runs, so a caller wanting progress must attach a
''' handler before calling ReadMicropay, ReadAscender or ReadFromCSV.
''' </summary>
Public Class clImportAccruals
    Public Sub New()
    End Sub
    Partial Public Class clMultiSiteAccImport
        ''' <summary>
        ''' The groupBatches key under which PopulateSiteImportList placed this site; for a
        ''' separate-payroll site this is the main site's batch.
        ''' </summary>
        Public PayGroupBatchID As String
        Public SiteCode As String
        ''' <summary>
        ''' The storeMappings value for the site name; PopulateSiteImportList never builds an
        ''' instance for a site without a mapping.
        ''' </summary>
        Public TabsLocationId As String
        Public PayGroupsForBatch As clGroups.clPayGroup
        ''' <summary>
        ''' Set only by SetAccrualBalancesGarvidexAndStaff after a successful service call, then
        ''' handed to clsGenericAccrImport by GetInfoforSite.
        ''' </summary>
        Public StaffList As clStaff
        Public SiteAccruals As clAccruals
        Public SiteGarviDexSettings As clGarviDexSettings
        Public GenericImport As clsGenericAccrImport
        ''' <summary>
        ''' APIBalances and APIEndDateOfLastTSProcessed are passed into the service call in
        ''' SetAccrualBalancesGarvidexAndStaff and keep their defaults until it runs.
        ''' </summary>
        Public APIBalances As ObsaTo.Core.SiteAccrualBalances
        Public APIEndDateOfLastTSProcessed As Date
        ''' <summary>False where the site's own staff list is not used (central payroll bureau, or rostering by department).</summary>
        Public UseSiteStaff As Boolean

        Private bCancel As Boolean

        ''' <summary>
        ''' Only stores the values; nothing is loaded from the service until GetInfoforSite is
        ''' called.
        ''' </summary>
        Public Sub New(ByVal PayGroupBatchID As String, ByVal SiteCode As String, ByVal UseSiteStaff As Boolean, ByVal TabsLocationId As String, ByVal PayGroupsForBatch As clGroups.clPayGroup)
            Me.PayGroupBatchID = PayGroupBatchID
            Me.SiteCode = SiteCode
            Me.UseSiteStaff = UseSiteStaff
            Me.TabsLocationId = TabsLocationId
            Me.PayGroupsForBatch = PayGroupsForBatch
        End Sub

        ''' <summary>
        ''' Fills APIBalances, APIEndDateOfLastTSProcessed, StaffList and SiteGarviDexSettings from
        ''' the service for the given site. Returns False as soon as the service call fails, leaving
        ''' StaffList and SiteGarviDexSettings unchanged.
        ''' </summary>
        Public Function SetAccrualBalancesGarvidexAndStaff(ByVal siteName As String) As Boolean
            Dim outError As String = ""
            Dim apiStaff As New ObsaTo.Core.StaffList
            Dim apiGarviDexSettings As New ObsaTo.Core.GarviDexSettings
            ' The first argument is passed as Nothing and both trailing flags as False; any
            ' failure returns at once, before either conversion below runs.
            If WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.GetAccrualBalancesAtEndDateOfLastTSProcessedAndStaffAndGarviDexSettings(Nothing, siteName, APIBalances, APIEndDateOfLastTSProcessed, apiStaff, apiGarviDexSettings, False, False) = False Then
                Return False
            End If
            StaffList = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(apiStaff)
            ' The conversion gets an empty Departments collection, so no department data from the
            ' service reaches SiteGarviDexSettings.
            SiteGarviDexSettings = WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.ConvertToOldGarviDexFormat(apiGarviDexSettings, New ObsaTo.Core.Departments)
            Return True
        End Function
        Public Sub GetInfoforSite(format As clsGenericAccrImport.eFormatType, garvidexSettings As clGarviDexSettings,
                                  mappings As clGlobalSettings, fileSource As String,
                                  fileMapping As clsGenericAccrImport.clsFileMapping,
                                  payGroupBatch As String, siteCodeForImport As String)

            ' -1 marks "not resolved"; it stays -1 if SiteCode matches no site, or if the named
            ' main site cannot be found.
            Dim siteIndex As Integer = -1
            For i = 0 To garvidexSettings.Sites.Count - 1
                If garvidexSettings.Sites(i).SiteName = SiteCode Then
                    ' A site paid under another site's payroll resolves to that main site, so
                    ' balances and staff come from the main site. For example, site B with
                    ' SeparatePayrollForMainSite "A" at position 0 gives siteIndex 0, and the
                    ' service is queried for "A".
                    If garvidexSettings.Sites(i).SeparatePayrollForMainSite <> "" Then
                        siteIndex = garvidexSettings.Sites.IndexOf(garvidexSettings.Sites(i).SeparatePayrollForMainSite)
                    Else
                        siteIndex = i
                    End If
                    ' Only the first site whose name equals SiteCode is considered.
                    Exit For
                End If
            Next
            ' Both failure cases (unknown site, or unknown main site) end here and raise an
            ' exception instead of continuing with a bad index.
            If siteIndex = -1 Then
                Throw New Exception("Separate payroll parent site for site code " & SiteCode)
            End If
            SetAccrualBalancesGarvidexAndStaff(garvidexSettings.Sites(siteIndex).SiteName)

            ' The importer takes the payroll format from the garvidexSettings argument, and
            ' StaffList as loaded above; the current time is passed as its timestamp.
            GenericImport = New clsGenericAccrImport(format, fileSource,
                                                     "", garvidexSettings.PayrollFormat, StaffList,
                                                     fileMapping, Now, payGroupBatch, siteCodeForImport, mappings)

        End Sub
    End Class
    ''' <summary>
    ''' Output of the CSV readers: AddToSiteInfo keeps one clsSiteInfo per distinct Site string. For
    ''' ReadAscender, that string is a value read from the file's division column.
    ''' </summary>
    Public Class clsSiteInfo
        Public Site As String
        ''' <summary>
        ''' Created with the object so AddToAccrualEmps can append to it without a null check.
        ''' </summary>
        Public AccrualInfo As New List(Of clImportAccruals.clsAccrualEmps)
        Public Sub New()
        End Sub
        Public Sub New(site As String)
            Me.Site = site
        End Sub
        Public Sub New(site As String, accrualInfo As clImportAccruals.clsAccrualEmps)
            Me.Site = site
            Me.AccrualInfo.Add(accrualInfo)
        End Sub
    End Class
    Partial Public Class clsAccrualEmps
        Public StaffID As String
        Public FirstName As String
        Public Surname As String
        Public Accrual As List(Of clsAccrualStructure)
        Public Sub New(staffID As String, firstName As String, surname As String)
            Me.StaffID = staffID
            Me.FirstName = firstName
            Me.Surname = surname
            Me.Accrual = New List(Of clsAccrualStructure)
        End Sub
        ''' <summary>An employee with a first accrual.</summary>
        Public Sub New(staffID As String, firstName As String, surname As String, accrualCode As String, dateAccrued As Date, hours As Double)
            Me.New(staffID, firstName, surname)
            Me.Accrual.Add(New clsAccrualStructure(accrualCode, dateAccrued, hours))
        End Sub
        Partial Public Class clsAccrualStructure
            Public AccrualCode As String
            Public DateAccrued As Date
            Public Hours As Double
            Public Sub New()
            End Sub
            Public Sub New(accrualCode As String, dateAccrued As Date, hours As Double)
                Me.AccrualCode = accrualCode
                Me.DateAccrued = dateAccrued
                Me.Hours = hours
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Builds the site imports keyed by site name. Only sites that lie in a batch using accruals,
    ''' pass the site filter and have a store mapping are included. Each value is constructed but
    ''' not yet loaded.
    ''' </summary>
    Public Function PopulateSiteImportList(siteListForMultipleSites As List(Of String), garvidexSettings As clGarviDexSettings, groupBatches As SortedList(Of String, clGroups.clPayGroup), storeMappings As SortedList(Of String, String)) As SortedList(Of String, clMultiSiteAccImport)
        Dim siteImports As New SortedList(Of String, clMultiSiteAccImport)
        ' Maps a pay-group batch ID to the site names that fall under it, without duplicate names.
        Dim batchSites As New SortedList(Of String, List(Of String))

        For i = 0 To garvidexSettings.Sites.Count - 1
            With garvidexSettings.Sites(i)
                Dim mainSiteIndex As Integer = i
                Dim siteName As String = .SiteName
                ' A separate-payroll site takes its main site's batch; if the main site is not in
                ' Sites, the child site is left out altogether. For example, with A in batch "B1"
                ' and C separate under A, batchSites("B1") becomes [A, C].
                If .SeparatePayrollForMainSite <> "" Then
                    mainSiteIndex = garvidexSettings.Sites.IndexOf(.SeparatePayrollForMainSite)
                    If mainSiteIndex = -1 Then
                        Continue For
                    End If
                End If
                Dim payGroupBatch As String = garvidexSettings.Sites(mainSiteIndex).PayGroupBatch
                If Not batchSites.ContainsKey(payGroupBatch) Then
                    batchSites.Add(payGroupBatch, New List(Of String))
                End If
                If Not batchSites(payGroupBatch).Contains(siteName) Then
                    batchSites(payGroupBatch).Add(siteName)
                End If
            End With
        Next

        ' SortedList iterates in key order, so batches are visited alphabetically by batch ID.
        For i = 0 To groupBatches.Count - 1
            Dim batchID As String = groupBatches.Keys(i)
            ' Batches whose pay group does not use accruals, or which no site belongs to, produce
            ' no imports.
            If groupBatches(batchID).UsesAccruals AndAlso batchSites.ContainsKey(batchID) Then
                For j = 0 To batchSites(batchID).Count - 1
                    Dim siteName As String = batchSites(batchID)(j)
                    ' An empty filter list means every site in the batch is taken.
                    If siteListForMultipleSites.Count = 0 OrElse siteListForMultipleSites.Contains(siteName) Then
                        If storeMappings.ContainsKey(siteName) Then
                            Dim tabsLocationId As String = storeMappings(siteName)
                            ' Depends only on global settings, so every site gets the same value.
                            ' It is False when this location is the payroll bureau of a
                            ' centralised payroll, or when rostering is by department.
                            Dim useSiteStaff As Boolean = (Not garvidexSettings.CentralisedPayrollBureau OrElse Not garvidexSettings.ThisLocationIsPayrollBureau) AndAlso Not (garvidexSettings.DepartmentOption = modEnums.enmDeptOptions.ROSTER_BY_DEPARTMENT)
                            Dim siteImport As New clMultiSiteAccImport(batchID, siteName, useSiteStaff, tabsLocationId, groupBatches(batchID))
                            ' If a site name turns up under more than one batch, the first batch
                            ' in key order keeps it.
                            If Not siteImports.ContainsKey(siteName) Then
                                siteImports.Add(siteName, siteImport)
                            End If
                        End If
                    End If
                Next
            End If
        Next
        Return siteImports
    End Function

    ''' <summary>
    ''' Linear search for the site's entry by exact string equality. A new clsSiteInfo is appended
    ''' at the end when none matches, and the row is then merged into that entry.
    ''' </summary>
    Private Sub AddToSiteInfo(ByRef siteInfo As List(Of clsSiteInfo), site As String, staffID As String, firstName As String, surname As String, dateAccrued As Date, accrualCode As String, hours As Double)
        For i = 0 To siteInfo.Count - 1
            If siteInfo(i).Site = site Then
                AddToAccrualEmps(siteInfo, i, staffID, firstName, surname, accrualCode, dateAccrued, hours)
                Exit Sub
            End If
        Next
        siteInfo.Add(New clsSiteInfo(site))
        AddToAccrualEmps(siteInfo, siteInfo.Count - 1, staffID, firstName, surname, accrualCode, dateAccrued, hours)
    End Sub

    ''' <summary>
    ''' Merges one accrual value into the site entry at siteIndex. An employee matches only when
    ''' first name, surname and staff ID all match, so the same ID with a differently spelled name
    ''' becomes a second employee. A repeated accrual code adds its hours and keeps the first row's
    ''' DateAccrued: rows of 4 and 2.5 hours for the same code give one entry of 6.5.
    ''' </summary>
    Private Sub AddToAccrualEmps(ByRef siteInfo As List(Of clsSiteInfo), siteIndex As Integer, staffID As String, firstName As String, surname As String, accrualCode As String, dateAccrued As Date, hours As Double)
        For i = 0 To siteInfo(siteIndex).AccrualInfo.Count - 1
            If siteInfo(siteIndex).AccrualInfo(i).FirstName = firstName Then
                If siteInfo(siteIndex).AccrualInfo(i).Surname = surname Then
                    If siteInfo(siteIndex).AccrualInfo(i).StaffID = staffID Then
                        For j = 0 To siteInfo(siteIndex).AccrualInfo(i).Accrual.Count - 1
                            If siteInfo(siteIndex).AccrualInfo(i).Accrual(j).AccrualCode = accrualCode Then
                                siteInfo(siteIndex).AccrualInfo(i).Accrual(j).Hours += hours
                                Exit Sub
                            End If
                        Next
                        siteInfo(siteIndex).AccrualInfo(i).Accrual.Add(New clsAccrualEmps.clsAccrualStructure(accrualCode, dateAccrued, hours))
                        Exit Sub
                    End If
                End If
            End If
        Next
        siteInfo(siteIndex).AccrualInfo.Add(New clsAccrualEmps(staffID, firstName, surname, accrualCode, dateAccrued, hours))
    End Sub

    'Micropay Accruals import
    Public Function ReadMicropay(multiSiteImport As Boolean, fileName As String, APIEndDateOfLastTSProcessed As Date, ByRef outError As String) As List(Of clsSiteInfo)

        ' Returned even after a read error, so the caller receives whatever rows were merged
        ' before the failure.
        Dim siteInfo As New List(Of clsSiteInfo)

        ' An empty file name returns an empty list with outError set, without opening any file.
        If fileName = "" Then
            outError = "File was not selected."
            Dim emptyList As New List(Of clsSiteInfo)
            Return emptyList
        End If

        ' The file is read once here just to count lines, so progress can be given as a percentage
        ' during the second pass.
        Dim totalNumberLines As Integer = TotalNumberOfLinesInCSVFile(fileName)

        Try
            Using reader As New System.IO.StreamReader(fileName)
                Dim idx As Integer = 0

                ' Default column positions, used for any header name that is absent from the first
                ' line.
                Dim siteidx As Integer = 0
                Dim staffIDIdx As Integer = 3
                Dim fnidx As Integer = 1
                Dim snidx As Integer = 2
                Dim availableidx As Integer = 12
                Dim accruedidx As Integer = 13

                Dim s_sname As String = ""
                Do
                    s_sname = reader.ReadLine
                    If Not s_sname Is Nothing Then
                        ' The first line is always taken as the header and never produces data.
                        If idx = 0 Then
                            ' Quotes are removed before splitting on commas, so a quoted field
                            ' that contains a comma becomes two cells and shifts every later
                            ' column.
                            Dim h_cells() = s_sname.Replace("""", "").Split(",")
                            For i = 0 To h_cells.Count - 1
                                Select Case h_cells(i)
                                    Case "Id"
                                        siteidx = i
                                    Case "Hours"
                                        staffIDIdx = i
                                    Case "PayrollCode"
                                        fnidx = i
                                    Case "AccrualBalance1"
                                        snidx = i
                                    Case "LeaveCode2"
                                        availableidx = i
                                    Case "AccrualBalance2"
                                        accruedidx = i
                                End Select
                            Next
                        Else
                            Dim s_cells() = s_sname.Replace("""", "").Split(",")

                            ' A row shorter than the highest column index throws here; the outer
                            ' Catch then stops the whole read.
                            Dim site As String = s_cells(siteidx)
                            Dim staffid As String = s_cells(staffIDIdx)
                            Dim fname As String = s_cells(fnidx)
                            Dim sname As String = s_cells(snidx)
                            Dim availableHrs As String = s_cells(availableidx)
                            Dim accruedHrs As String = s_cells(accruedidx)
                            ' Every row gets the same date: the last processed timesheet day at
                            ' 23:59:59. A last-processed date of the 14th dates all rows on the
                            ' 14th at 23:59:59.
                            Dim endDateLastRosterPeriodProcessed As New Date(APIEndDateOfLastTSProcessed.Year, APIEndDateOfLastTSProcessed.Month, APIEndDateOfLastTSProcessed.Day, 23, 59, 59)
                            ' Each row can yield up to two accruals under fixed codes; a blank or
                            ' non-numeric value just skips that code, so the CDbl call only
                            ' receives numeric text.
                            If WithinSite(multiSiteImport, accruedHrs, site, staffid) = True Then
                                AddToSiteInfo(siteInfo, site, staffid, fname, sname, endDateLastRosterPeriodProcessed, "TotalNumberOfHoursAccrued", CDbl(accruedHrs))
                            End If
                            If WithinSite(multiSiteImport, availableHrs, site, staffid) = True Then
                                AddToSiteInfo(siteInfo, site, staffid, fname, sname, endDateLastRosterPeriodProcessed, "Total Hours Available", CDbl(availableHrs))
                            End If
                        End If
                        idx = idx + 1
                    End If
                    ' idx counts the header too: after 50 of 200 lines the event reports 25. The
                    ' final pass, which reads Nothing, reports 100.
                    If totalNumberLines > 0 Then
                        RaiseEvent UpdateProgress(CInt(idx / totalNumberLines * 100))
                    End If
                Loop Until s_sname Is Nothing
            End Using
        Catch ex As Exception
            outError = "Error encountered reading csv file: " & ex.Message
            Return siteInfo
        End Try
        Return siteInfo
    End Function
    ''' <summary>
    ''' Accepts a value only when the hours are non-blank and numeric and the staff ID is non-blank;
    ''' a blank site is rejected only in a single-site import.
    ''' </summary>
    Private Function WithinSite(ByVal multiSiteImport As Boolean, hours As String, site As String, staffID As String) As Boolean
        If hours = "" Then
            Return False
        End If

        If IsNumeric(hours) = False Then
            Return False
        End If

        If multiSiteImport = False Then
            If site = "" Then
                Return False
            End If
        End If

        If staffID = "" Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns 0 when the file cannot be read, which turns off progress events in the readers and
    ''' avoids dividing by zero.
    ''' </summary>
    Private Function TotalNumberOfLinesInCSVFile(filename As String) As Integer
        Dim idx As Integer = 0
        Try
            Using reader As New System.IO.StreamReader(filename)
                Dim s_sname As String = ""
                Do
                    s_sname = reader.ReadLine
                    If Not s_sname Is Nothing Then
                        idx = idx + 1
                    End If
                Loop Until s_sname Is Nothing
            End Using
        Catch ex As Exception
            Return 0
        End Try
        Return idx
    End Function

    ''' <summary>
    ''' Receives a whole-number percentage of lines read, from 0 to 100.
    ''' </summary>
    Public Delegate Sub UpdateProgressEventHandler(ByVal percentage As Integer)
    Public Event UpdateProgress As UpdateProgressEventHandler

    'Ascender import
    Public Function ReadAscender(siteCode As String, fileName As String, ByRef outError As String) As List(Of clsSiteInfo)

        ' Sites are keyed by the division value read from each row, not by the siteCode argument.
        Dim siteInfo As New List(Of clsSiteInfo)

        If fileName = "" Then
            outError = "File was not selected."
            Dim emptyList As New List(Of clsSiteInfo)
            Return emptyList
        End If

        Dim totalNumberLines As Integer = TotalNumberOfLinesInCSVFile(fileName)

        Try
            Using reader As New System.IO.StreamReader(fileName)
                Dim idx As Integer = 0

                ' Default column positions, used for any header name that is absent from the first
                ' line.
                Dim divisionidx As Integer = 2
                Dim fnidx As Integer = 4
                Dim snidx As Integer = 6
                Dim staffIDIdx As Integer = 3
                Dim dtidx As Integer = 7
                Dim accidx As Integer = 8
                Dim balidx As Integer = 9

                Dim s_sname As String = ""
                Do
                    s_sname = reader.ReadLine
                    If Not s_sname Is Nothing Then
                        If idx = 0 Then
                            Dim h_cells() = s_sname.Replace("""", "").Split(",")
                            For i = 0 To h_cells.Count - 1
                                Select Case h_cells(i)
                                    Case "Division"
                                        ' The division column is moved only for the site codes
                                        ' accepted by inBusinessUnit ("Division") or
                                        ' inLocationUnit ("LocationNo"); any other site code keeps
                                        ' column 2.
                                        If inBusinessUnit(siteCode) Then
                                            divisionidx = i
                                        End If
                                    Case "LocationNo"
                                        If inLocationUnit(siteCode) Then
                                            divisionidx = i
                                        End If
                                    Case "Property"
                                        staffIDIdx = i
                                    Case "EmployeeName"
                                        fnidx = i
                                    Case "IDNo"
                                        snidx = i
                                    Case "PayDate"
                                        dtidx = i
                                    Case "EarningName"
                                        accidx = i
                                    Case "Amount"
                                        balidx = i
                                End Select
                            Next
                        Else
                            Dim s_cells() = s_sname.Replace("""", "").Split(",")
                            Dim divisionNo As String = ""
                            ' A missing division cell becomes an empty string, so the row is
                            ' skipped at the final check rather than stopping the read.
                            Try
                                divisionNo = s_cells(divisionidx)
                            Catch
                                divisionNo = ""
                            End Try

                            Dim staffid As String = ""
                            ' For the business-unit site code, a missing or non-numeric staff ID
                            ' becomes empty and the row is skipped. For other site codes, the cell
                            ' is taken as it is, and a missing cell ends the read.
                            If inBusinessUnit(siteCode) = True Then
                                Try
                                    If IsNumeric(s_cells(staffIDIdx)) = True Then
                                        staffid = s_cells(staffIDIdx)
                                    Else
                                        staffid = ""
                                    End If
                                Catch
                                    staffid = ""
                                End Try

                            Else
                                staffid = s_cells(staffIDIdx)
                            End If

                            Dim fname As String = s_cells(fnidx)
                            Dim sname As String = s_cells(snidx)

                            ' An unreadable date becomes Nothing, which for a Date is its default
                            ' value of 1 January year 1.
                            Dim datePaid As Date = Nothing
                            Try
                                datePaid = CDate(s_cells(dtidx))
                            Catch
                                datePaid = Nothing
                            End Try
                            Dim accrual As String = s_cells(accidx)
                            Dim accrualAmount As Double = 0
                            Try
                                ' Rounds to four decimal places with Math.Round's default
                                ' midpoint-to-even rule: 7.123456 becomes 71234.56, then 71235,
                                ' then 7.1235. Unparseable text gives 0.
                                accrualAmount = Math.Round(10000 * CDbl(s_cells(balidx)), 0) / 10000
                            Catch
                                accrualAmount = 0
                            End Try

                            ' Only rows with both a staff ID and a division are merged; the
                            ' accrual code is the row's own text, so any code in the file is
                            ' accepted.
                            If staffid <> "" AndAlso divisionNo <> "" Then
                                AddToSiteInfo(siteInfo, divisionNo, staffid, fname, sname, datePaid, accrual, accrualAmount)
                            End If
                        End If
                        idx = idx + 1
                    End If
                    If totalNumberLines > 0 Then
                        RaiseEvent UpdateProgress(CInt(idx / totalNumberLines * 100))
                    End If
                Loop Until s_sname Is Nothing
            End Using
        Catch ex As Exception
            outError = "Error encountered reading csv file: " & ex.Message
            Return siteInfo
        End Try
        Return siteInfo
    End Function
    Private Function inBusinessUnit(ByVal siteCode As String) As Boolean
        ' True only for this single fixed site code; it selects the Division column and
        ' numeric-only staff IDs in ReadAscender.
        Return siteCode = "Me1"
    End Function
    Private Function inLocationUnit(ByVal siteCode As String) As Boolean
        ' True only for this single fixed site code; it selects the LocationNo column in
        ' ReadAscender.
        Return siteCode = "pqr"
    End Function

    ''' <summary>
    ''' Reads a fixed layout with no header lookup: column 0 is the first name, 1 the surname, and
    ''' 2, 3 and 4 the used, accrued and earned balances. Every merged value is placed under
    ''' siteCode and dated with the current time.
    ''' </summary>
    Public Function ReadFromCSV(siteCode As String, fileName As String, ByVal StaffAccruals As SortedList(Of String, StaffAccrualInfo), ByVal accrualList As List(Of String), ByRef outError As String) As List(Of clsSiteInfo)

        Dim siteInfo As New List(Of clsSiteInfo)

        If fileName = "" Then
            outError = "File was not selected."
            Dim emptyList As New List(Of clsSiteInfo)
            Return emptyList
        End If

        Dim totalNumberLines As Integer = TotalNumberOfLinesInCSVFile(fileName)

        Try
            Using reader As New System.IO.StreamReader(fileName)
                Dim s_sname As String = ""
                Dim idx = 0
                Dim s_cells As String()
                Do
                    s_sname = reader.ReadLine
                    If Not s_sname Is Nothing Then
                        ' Skips the first line as a header; each later line is processed.
                        If idx > 0 Then
                            s_cells = s_sname.Replace("""", "").Split(",")
                            Dim firstname As String = s_cells(0)
                            Dim surname As String = s_cells(1)
                            ' Employees are looked up by surname, a space, then first name (for
                            ' example "Smith Jo"); people not in StaffAccruals are ignored.
                            If StaffAccruals.ContainsKey(surname & " " & firstname) = True Then
                                For i = 0 To accrualList.Count - 1
                                    ' Only accrual names both in accrualList and in the employee's
                                    ' ApplicableAccruals produce values, and every one of them
                                    ' reads the same row.
                                    If StaffAccruals(surname & " " & firstname).ApplicableAccruals.Contains(accrualList(i)) Then
                                        Dim staffid As String = StaffAccruals(surname & " " & firstname).StaffID
                                        Dim usedBalance As Double = 0
                                        Dim accruedBalance As Double = 0
                                        Dim earnedBalance As Double = 0
                                        ' Each balance is parsed on its own, so an unreadable or
                                        ' missing cell gives 0 for that balance without affecting
                                        ' the others or stopping the read.
                                        Try
                                            usedBalance = Math.Round(10000 * CDbl(s_cells(2)), 0) / 10000
                                        Catch
                                            usedBalance = 0
                                        End Try
                                        Try
                                            accruedBalance = Math.Round(10000 * CDbl(s_cells(3)), 0) / 10000
                                        Catch
                                            accruedBalance = 0
                                        End Try
                                        Try
                                            earnedBalance = Math.Round(10000 * CDbl(s_cells(4)), 0) / 10000
                                        Catch
                                            earnedBalance = 0
                                        End Try

                                        ' The balance is chosen by keywords in the accrual name,
                                        ' checked in this order: USED, then ACCRUED or ACCRUAL,
                                        ' then EARNED or EARNING. "Used Accrual" therefore takes
                                        ' the used balance, and a name with none of these keywords
                                        ' adds nothing.
                                        If (accrualList(i).ToUpper.Contains("USED")) Then
                                            AddToSiteInfo(siteInfo, siteCode, staffid, firstname, surname, Now, accrualList(i), usedBalance)
                                        ElseIf (accrualList(i).ToUpper.Contains("ACCRUED") OrElse (accrualList(i).ToUpper.Contains("ACCRUAL"))) Then
                                            AddToSiteInfo(siteInfo, siteCode, staffid, firstname, surname, Now, accrualList(i), accruedBalance)
                                        ElseIf (accrualList(i).ToUpper.Contains("EARNED") OrElse (accrualList(i).ToUpper.Contains("EARNING"))) Then
                                            AddToSiteInfo(siteInfo, siteCode, staffid, firstname, surname, Now, accrualList(i), earnedBalance)
                                        End If

                                    End If
                                Next
                            End If
                        End If
                        idx = idx + 1
                    End If
                    If totalNumberLines > 0 Then
                        RaiseEvent UpdateProgress(CInt(idx / totalNumberLines * 100))
                    End If
                Loop Until s_sname Is Nothing
            End Using
        Catch ex As Exception
            outError = "Error encountered reading csv file: " & ex.Message
            Return siteInfo
        End Try

        Return siteInfo
    End Function

    ''' <summary>
    ''' Value type for the StaffAccruals lookup in ReadFromCSV; ApplicableAccruals is created with
    ''' the object, so Contains can be called on it straight away.
    ''' </summary>
    Public Class StaffAccrualInfo
        Public StaffID As String
        Public ApplicableAccruals As New List(Of String)
    End Class


End Class
End Namespace

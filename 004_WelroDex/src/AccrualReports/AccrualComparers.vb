' Builds staff reports into a shared print-data object, one call per department or a single call,
' and loads the settings, staff, roster and timesheet data that printing needs. PrintDocketReports
' reads the staff list and stores the report title, creation time, owner form and filter values in
' module fields. PrintDepartmentReports reuses those stored fields, so it depends on
' PrintDocketReports having run first. PrepareRosterData loads each kind of data in a fixed order,
' each step guarded by its flag, and hands results back through ByRef parameters. The short
' functions at the end forward their arguments to helpers in other modules.
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports WelroDex.RosterUtilsv2_0.modAPIRosterv2_0
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0
Namespace AccrualReports
Partial Module AccrualComparers
    ''' <summary>
    ''' Printing-form staff list, replaced by a fresh conversion of _staffList after every ReadStaff
    ''' call and passed to ReadRoster in PrepareRosterData.
    ''' </summary>
    Private StaffList As New clStaff
    Private _extendedStaff As New clStaffExt
    ''' <summary>
    ''' Filled by ReadStaff; it is the source for the StaffList conversion and is handed back to
    ''' callers through allStaff.
    ''' </summary>
    Private _staffList As New ObsaTo.Core.StaffList
    ''' <summary>
    ''' Holds the bPositiveTotalsOnly value from PrintDocketReports, which PrintDepartmentReports
    ''' passes back to BuildStaffReport in the same argument position.
    ''' </summary>
    Private _isDraftMode As Boolean
    ''' <summary>
    ''' Holds sFilteredDepartment; when it is not empty, later runs pass the report name and this
    ''' value as BuildStaffReport's last two arguments.
    ''' </summary>
    Private _secondaryFilter As String
    Private _reportName As String
    ''' <summary>
    ''' Creation time captured by PrintDocketReports, so later department runs print the same date
    ''' as the first run.
    ''' </summary>
    Private _printDate As Date
    Private _ownerForm As Form
    Private _ownerForm2 As Form
    ''' <summary>
    ''' Returns True once every BuildStaffReport call finishes; any exception returns False, and
    ''' module fields already assigned by then keep their new values.
    ''' </summary>
    Public Function PrintDocketReports(ByVal frmMain As Form, ByVal sTitle As String,
                                       ByVal dtAsAt As Date, ByVal bDepartmentsIndividually As Boolean,
                                       ByRef printData As clPrintData, ByVal sReportTitle As String,
                                       ByVal bPositiveTotalsOnly As Boolean, Optional ByVal sFilteredDepartment As String = "") As Boolean
        Dim dtReportCreatedDate As Date
        Dim i As Integer
        Try
            ' ReadStaff fills _staffList; the StaffList object passed in is then replaced by the
            ' conversion on the next line.
            _comodSerialise.ReadStaff(frmMain, _comodMain.gbUsingSiteLevelDepartments, False, sReportTitle, StaffList, Nothing, _staffList, False, False, False, True, True, False, True, _extendedStaff, False)
            StaffList = ConvertToclStaffForPrinting(_staffList)
            ' A single timestamp is taken so every department section built below shares the same
            ' created date.
            dtReportCreatedDate = Now
            _printDate = dtReportCreatedDate
            _ownerForm = frmMain
            _isDraftMode = bPositiveTotalsOnly
            _secondaryFilter = sFilteredDepartment
            _reportName = sReportTitle
            ' With individual departments and site-level departments, site settings are re-read
            ' and one report is built per Depts item, or one undivided report when Depts is not in
            ' use. Without site-level departments, one report is built per GarviDex department.
            ' For example, three site departments give three calls, each passed SiteSettings.
            If bDepartmentsIndividually Then
                If _comodMain.gbUsingSiteLevelDepartments Then
                    _comodSerialise.ReadSiteSettings(frmMain, False, True, True)
                    If _comodFiles.Depts.Use Then
                        For i = 0 To _comodFiles.Depts.Items.Count - 1
                            BuildStaffReport(sReportTitle, _comodFiles.Depts.Items(i).Name, dtReportCreatedDate, printData, _comodFiles.SiteSettings, bPositiveTotalsOnly, "", "")
                        Next
                    Else
                        BuildStaffReport(sReportTitle, "", dtReportCreatedDate, printData, Nothing, bPositiveTotalsOnly, "", "")
                    End If
                Else
                    For i = 0 To _comodFiles.GarviDex.Departments.Count - 1
                        BuildStaffReport(sReportTitle, _comodFiles.GarviDex.Departments(i).Name, dtReportCreatedDate, printData, Nothing, bPositiveTotalsOnly, "", "")
                    Next
                End If
            ElseIf sFilteredDepartment <> "" Then
                ' In the filtered case the department argument stays empty, and the title and
                ' filter value go in the last two arguments.
                BuildStaffReport(sReportTitle, "", dtReportCreatedDate, printData, Nothing, bPositiveTotalsOnly, sReportTitle, sFilteredDepartment)
            Else
                BuildStaffReport(sReportTitle, "", dtReportCreatedDate, printData, Nothing, bPositiveTotalsOnly, "", "")
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works from the fields stored by PrintDocketReports rather than from parameters, apart from
    ''' the department choice.
    ''' </summary>
    Public Sub PrintDepartmentReports(ByRef printData As clPrintData, ByVal bDepartmentsIndividually As Boolean, ByVal listDepartments As List(Of String))
        Dim i As Integer
        ' Because printData is ByRef, a caller passing Nothing receives the newly created object.
        If printData Is Nothing Then printData = New clPrintData
        If bDepartmentsIndividually Then
            If _comodMain.gbUsingSiteLevelDepartments Then
                _comodSerialise.ReadSiteSettings(_ownerForm, False, True, True)
                If _comodFiles.Depts.Use Then
                    For i = 0 To _comodFiles.Depts.Items.Count - 1
                        BuildStaffReport(_reportName, _comodFiles.Depts.Items(i).Name, _printDate, printData, _comodFiles.SiteSettings, _isDraftMode, "", "")
                    Next
                Else
                    BuildStaffReport(_reportName, "", _printDate, printData, Nothing, _isDraftMode, "", "")
                End If
            Else
                For i = 0 To _comodFiles.GarviDex.Departments.Count - 1
                    BuildStaffReport(_reportName, _comodFiles.GarviDex.Departments(i).Name, _printDate, printData, Nothing, _isDraftMode, "", "")
                Next
            End If
        Else
            'create the rows for print data

            If listDepartments IsNot Nothing AndAlso listDepartments.Count > 0 AndAlso listDepartments.Count < _comodFiles.Depts.Items.Count Then
                ' The per-department loop runs only for a non-empty list shorter than Depts.Items.
                ' With 5 departments, a list of 2 gives two calls, while a list of 5 gives one
                ' call with an empty department.
                For i = 0 To listDepartments.Count - 1
                    If _secondaryFilter <> "" Then
                        BuildStaffReport(_reportName, listDepartments(i), _printDate, printData, Nothing, _isDraftMode, _reportName, _secondaryFilter)
                    Else
                        BuildStaffReport(_reportName, listDepartments(i), _printDate, printData, Nothing, _isDraftMode, "", "")
                    End If
                Next
            Else
                If _secondaryFilter <> "" Then
                    BuildStaffReport(_reportName, "", _printDate, printData, Nothing, _isDraftMode, _reportName, _secondaryFilter)
                Else
                    BuildStaffReport(_reportName, "", _printDate, printData, Nothing, _isDraftMode, "", "")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns False as soon as a required step fails, leaving data loaded by earlier steps in
    ''' place, and True when every requested step completes.
    ''' </summary>
    Public Function PrepareRosterData(ByVal frmMain As Form,
                              ByVal bReadGarviDexSettings As Boolean,
                              ByVal bIncludePublicHolidays As Boolean,
                              ByVal bIncludePayGroups As Boolean,
                              ByVal bIncludeWages As Boolean,
                              ByVal bIncludeSuper As Boolean,
                              ByVal bIncludeHourly As Boolean,
                              ByVal bIncludeStaffAvailability As Boolean,
                              ByVal bIncludeDepartments As Boolean,
                              ByVal bIncludeStaff As Boolean,
                              ByVal bIncludeTotalRoster As Boolean,
                              ByVal bIncludeTimesheet As Boolean,
                              Optional ByRef staffInStaffList As clStaff = Nothing,
                              Optional ByRef roster As clRoster = Nothing,
                              Optional ByRef timesheet As clSubmitted = Nothing,
                              Optional ByVal selectedRoster As Date = Nothing,
                              Optional ByVal selectedTimesheet As Date = Nothing,
                              Optional ByVal frmStaffList As Form = Nothing, Optional ByRef allStaff As ObsaTo.Core.StaffList = Nothing) As Boolean
        Dim i As Integer
        Dim us As ObsaTo.Core.UserSettings
        Dim oSet2_0 As ObsaTo.Core.UserSettings
        Dim roster2_0 As ObsaTo.Core.Roster
        Dim timesheet2_0 As ObsaTo.Core.Timesheet
        Dim rosterPrint As clRoster
        If bReadGarviDexSettings Then
            ' Must run before the later steps, which read the bureau flags and Departments from
            ' GarviDex.
            If Not _comodSerialise.ReadGarviDexSettings(True, frmStaffList, _comodFiles.GarviDex, False, modSession.enumStatus.OK, False) Then
                Return False
            End If
        End If
        If bIncludePublicHolidays Then
            _comodSerialise.ReadPubHols(frmStaffList, "", False, True, True, True, True)
        End If
        If bIncludePayGroups Then
            ' Pay groups are read only while frmStaffList is active; otherwise the call stops
            ' before colours and pay levels are reset.
            If IsFormActive(frmStaffList) Then
                ReadPayGroups("")
            Else
                Return False
            End If
        End If
        ' Colours, pay levels, qualifications and availability are replaced with new objects on
        ' every call, whatever the flags.
        _comodFiles.Colours = New clColours
        ApplyColourPalette()
        _comodFiles.PayLevels = New clPayLevels
        ' Batch values are cleared unless this location is the centralised payroll bureau.
        If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            For i = 0 To _comodFiles.PayLevels.Count - 1
                If _comodFiles.PayLevels(i).Batch <> "" Then
                    _comodFiles.PayLevels(i).Batch = ""
                End If
            Next
        End If
        _comodFiles.PayLevelAutoAdjust = New clQualifications
        _comodFiles.Avail = New clAvailability
        _comodSerialise.ReadLocOpts(frmMain, "", "")
        If bIncludeWages Then
            ' The bureau location gets empty site settings. Elsewhere settings are read, and if
            ' they report NotInitialised, the SiteSettingsInitialised flag is written to user
            ' settings when IsFormOpen allows it; otherwise the call returns False.
            If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                _comodFiles.SiteSettings = New clSiteSettings
            ElseIf _comodSerialise.ReadSiteSettings(frmStaffList, False, True, True) Then
                If _comodFiles.SiteSettings.NotInitialised Then
                    If IsFormOpen(Nothing) Then
                        oSet2_0 = New ObsaTo.Core.UserSettings
                        us = New ObsaTo.Core.UserSettings
                        us.SiteSettingsInitialised = True
                        _comodSerialise.WriteUserSettingsAPI2_0(frmStaffList, modSession.Username, oSet2_0, us, True, False)
                    Else
                        Return False
                    End If
                End If
            End If
        End If
        ' Departments are skipped at the payroll bureau location.
        If bIncludeDepartments AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            _comodSerialise.ReadDepartments(frmStaffList, False, True, True)
            If _comodFiles.Depts.Items.Count > 0 Then
                ' Departments are copied into GarviDex only when GarviDex has none, so an existing
                ' list is kept.
                If _comodFiles.GarviDex.Departments.Count = 0 Then
                    _comodFiles.GarviDex.Departments = _comodFiles.Depts.Items
                End If
            End If
        End If
        If bIncludeStaff Then
            ' Reads SiteLevelSalesByDepartment from SiteSettings, so it sees whatever the wages
            ' step or an earlier call left there.
            _comodSerialise.ReadStaff(frmStaffList, _comodFiles.SiteSettings.SiteLevelSalesByDepartment, False, "", StaffList, Nothing, _staffList, False, False, False, True, True, False, True, Nothing, False)
            StaffList = ConvertToclStaffForPrinting(_staffList)
            staffInStaffList = StaffList
            allStaff = _staffList
        End If
        If bIncludeStaffAvailability Then
            _comodSerialise.ReadAvailability(frmStaffList, False, True, True)
        End If
        If bIncludeTotalRoster Then
            rosterPrint = New clRoster
            roster2_0 = New ObsaTo.Core.Roster
            ' ReadRoster fills roster2_0, and the rosterPrint created above is then replaced by
            ' converting roster2_0 for selectedRoster.
            _comodSerialise.ReadRoster(frmStaffList, selectedRoster, StaffList, _staffList, Nothing, Nothing, roster2_0, Nothing, rosterPrint, False, True, False, True, True, False)
            rosterPrint = ConvertToclRosterForPrinting(selectedRoster, roster2_0)
            roster = rosterPrint
        End If
        If bIncludeTimesheet Then
            timesheet2_0 = Nothing
            ' On success the ByRef timesheet is overwritten with a conversion that starts from the
            ' date taken from timesheet2_0; a failed read returns False.
            If _comodSerialise.ReadSubmittedOrTimesheet(frmStaffList, modSession.Username, selectedTimesheet, timesheet2_0, timesheet, False, True, False, False) Then
                timesheet = ConvertToclSubmittedForPrinting(GetTimesheetStartDate(timesheet2_0), timesheet2_0, False, Nothing)
            Else
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' This function and those below pass their arguments unchanged to helpers in other modules,
    ''' which return the result.
    ''' </summary>
    Friend Function LookupString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Function CompareTimes(ByVal first As Object, ByVal second As Object) As Integer
        Return Global.WelroDex.frmSMSSend.CompareTimes(first, second)
    End Function

    Friend Function CountStaffEntries(ByVal entries As Object) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.CountStaffEntries(entries)
    End Function

    Friend Function FindStaffIndex(ByVal staffList As Object, ByVal staffName As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.Availability.Dialogs.AvailabilityForm.FindStaffIndex(staffList, staffName, IncludeTerminated)
    End Function

    Friend Function GetTimesheetStartDate(ByVal timesheet As Object) As Date
        Return Global.WelroDex.clsSiteFiles.GetTimesheetStartDate(timesheet)
    End Function

    Friend Function IsEntryTerminated(ByVal entry As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsEntryTerminated(entry)
    End Function

    Friend Function IsFormOpen(ByVal form As Object) As Boolean
        Return Global.App.RosterHelpers.IsFormOpen(form)
    End Function

    Friend Function IsAllowed(ByVal access As Object, ByVal action As Global.WelroDex.enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, action)
    End Function
End Module
End Namespace

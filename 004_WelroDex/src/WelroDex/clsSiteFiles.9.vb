' Loads one site's timesheets for every timesheet start date in a range and leaves them in
' TimesheetCache. Each period is read from the central payroll store when the site and this
' location allow it, and from the site's own store otherwise. Older submitted data is converted
' when no timesheet exists. Loaded timesheets are normalised: split order, staff codes and
' adjustment keys. Those not taken from central payroll are re-costed against the site's pay
' groups and award. The shared _comodFiles.Groups is swapped for the site's pay groups while
' loading and put back afterwards.
Imports ObsaTo

Imports ObsaTo.Core

Imports C1.C1Zip


Imports Renci.SshNet

Imports System.Xml.Serialization
Imports System.Dynamic
Imports System.ServiceModel
Imports System.Web
Imports System.Reflection
Imports WelroDex.WLCloud

Namespace WelroDex
Partial Public Class clsSiteFiles


#Region "CLASS VARIABELS"

#End Region

#Region "P O P U L A T I N G   T H E   CLASS"
    ''' <summary>
    ''' Fills TimesheetCache with one Timesheet per start date returned by Site_TimeSheetDates; if
    ''' the site code check fails, the cache becomes an empty list.
    ''' </summary>
    Public Sub _GetTimeSheets_ForSite(Form As Form, FromDate As Date, ToDate As Date, DoNotReadCentralPayrollTS As Boolean, Optional bolIncludeSub As Boolean = False)
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        EnsureSiteSettings()

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

        ' Snapshot of the shared groups, taken before they are replaced by the site's pay groups,
        ' so they can be restored once loading ends.
        Dim Groups As clGroups = Clone(_comodFiles.Groups)

        CheckSiteCode(SiteCode)

        Dim lstTimeSheets As New List(Of Timesheet)

        Dim datTimeSheetToDate As Date = ToDate
        Dim datTimeSheetDate As Date
        Dim lstTimeSheetDates As List(Of String) = New List(Of String)
        Dim bolReadFromCentralPayroll As Boolean

        If CheckSiteCode(SiteCode) Then

            ' Start dates come back as strings and are converted implicitly to Date inside the
            ' loop.
            lstTimeSheetDates = Site_TimeSheetDates(FromDate, ToDate, bolIncludeSub)

            CompilerShims.RosterHelpers.TryLoadAccount(SiteCode)

            _comodFiles.Groups = Clone(Site_PayGroups_V1(Form))

            CompilerShims.RosterHelpers.TryLoadAccount(SiteCode)

            ' Period length: 14 days for fortnightly sites, 7 otherwise.
            Dim NumberOfDaysInTimeSheet As Integer = 14

            If Site_GarviDex().FortnightlyTimesheet Then
            Else
                NumberOfDaysInTimeSheet = 7
            End If

#Region "LOOP THROUGH THE TIME SHEET DATES"
            For Each strTimeSheetDate As String In lstTimeSheetDates
                datTimeSheetDate = strTimeSheetDate

                ' The period end is inclusive, so a weekly sheet starting on 1 July ends on 7 July
                ' (start + 6), and a fortnightly one on 14 July.
                datTimeSheetToDate = datTimeSheetDate.AddDays(NumberOfDaysInTimeSheet - 1)

                Dim TimeSheet As Timesheet = Nothing
                Dim CentralTimeSheet As Timesheet = Nothing
                Dim Submitted As clSubmitted = Nothing

                ' The flag can be overridden here and the change carries into later dates. A
                ' request to skip central payroll is dropped when the site is absent from the
                ' access list. A request to read it is dropped when the site is absent from the
                ' configured sites.
                If DoNotReadCentralPayrollTS Then
                    If _comodFiles.Access.IndexOfSiteCode(SiteCode) = -1 Then DoNotReadCentralPayrollTS = False
                Else
                    If GarviDexConfig.Sites.IndexOf(SiteCode) = -1 Then DoNotReadCentralPayrollTS = True
                End If

                ' Central reading also needs the configuration to use a centralised bureau and
                ' this location to be that bureau.
                If (Not DoNotReadCentralPayrollTS AndAlso GarviDexConfig.CentralisedPayrollBureau) And GarviDexConfig.ThisLocationIsPayrollBureau Then
                    _comodFiles.GarviDex = GarviDexConfig

                    bolReadFromCentralPayroll = True

                    CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

                    _comodSerialise.CentralisedReadTimesheet(ParentForm, False, True, SiteCode, datTimeSheetDate, Nothing, Nothing, Submitted, TimeSheet, CentralTimeSheet, False, True, True, False)

                    CheckSiteCode(SiteCode)

                    ' Falls back to the site's own store when the central read returned no
                    ' submission and the timesheet is missing, has no start date, is unsubmitted
                    ' or has no pay group columns; the later re-costing step then runs.
                    If Submitted Is Nothing Then
                        If TimeSheet Is Nothing OrElse TimeSheet.StartDate = Nothing OrElse Not TimeSheet.IsSubmitted OrElse TimeSheet.PayGroups.Columns.Count = 0 Then
                            bolReadFromCentralPayroll = False
                            _comodSerialise.ReadSubmittedOrTimesheet(ParentForm, SiteCode, datTimeSheetDate, TimeSheet, Submitted, False, True, bolReadFromCentralPayroll, False)
                        End If
                    End If
                Else
                    CheckSiteCode(SiteCode)
                    _comodSerialise.ReadSubmittedOrTimesheet(ParentForm, SiteCode, datTimeSheetDate, TimeSheet, Submitted, False, True, bolReadFromCentralPayroll, False)
                End If

                ' With no timesheet, one is built from the submitted data for the period, using
                ' the site staff list.
                If TimeSheet Is Nothing Then
                    TimeSheet = _ConvertV0TimeSheetsToV2(Submitted, datTimeSheetDate, datTimeSheetToDate, Site_Stafflist())
                Else
                    Dim SortTimeSheet As Timesheet = TimeSheet

                    ' Splits within each shift are ordered by start time, but only for days
                    ' between StartDate and EndDate inclusive; keys are cut to their date part
                    ' before the comparison.
                    For intDay As Integer = 0 To SortTimeSheet.Days.Count - 1
                        Dim datDayKey As Date = SortTimeSheet.Days.Items.Keys(intDay)
                        Dim datDay As Date = datDayKey.Date

                        If DateDiff(DateInterval.Day, SortTimeSheet.StartDate, datDay) >= 0 AndAlso DateDiff(DateInterval.Day, datDay, SortTimeSheet.EndDate) >= 0 Then
                            For intShift As Integer = SortTimeSheet.Days(datDay).Shifts.Count - 1 To 0 Step -1
                                SortTimeSheet.Days(datDay).Shifts(intShift).Splits.Sort(AddressOf CompareTimesheetSplitStarts)
                            Next
                        End If
                    Next

                    Dim datTimeSheetDay As Date = TimeSheet.StartDate

                    ' Every shift's staff code is replaced with the ID that GetStaffIDFromOldCode
                    ' maps it to.
                    For intCounter As Integer = 0 To TimeSheet.Days.Count - 1
                        datTimeSheetDay = TimeSheet.Days.Items.Keys(intCounter)

                        Dim Days As Timesheet.Day = TimeSheet.Days(datTimeSheetDay)

                        For intCounter2 As Integer = 0 To Days.Shifts.Count - 1
                            Dim strShiftStaffCode As String = Days.Shifts(intCounter2).StaffCode
                            Dim strNewShiftStaffCode As String = GetStaffIDFromOldCode(Days.Shifts(intCounter2).StaffCode)
                            Days.Shifts(intCounter2).StaffCode = strNewShiftStaffCode
                        Next

                        Days = Nothing
                    Next

                    Dim StaffList As List(Of StaffListItem) = TimeSheet.Staff

                    For intStaff As Integer = 0 To StaffList.Count - 1
                        Dim StaffListitem As StaffListItem = StaffList(intStaff)
                        Dim strStaffcode2 As String = ""
                        Dim strLongStaffCode As String = ""

                        ' When the code equals that message text and an old code is present, the
                        ' old code is the source; otherwise Code is used.
                        If StaffListitem.Code = StringResources2.StringTable.GetMessageText(5324) Then
                            If Not StaffListitem.OldStaffCode = "" Then
                                strStaffcode2 = GetStaffIDFromOldCode(StaffListitem.OldStaffCode)
                                strLongStaffCode = StaffCodeToLongStr(StaffListitem.OldStaffCode)
                            Else
                                strStaffcode2 = GetStaffIDFromOldCode(StaffListitem.Code)
                                strLongStaffCode = StaffCodeToLongStr(StaffListitem.Code)
                            End If
                        Else
                            strStaffcode2 = GetStaffIDFromOldCode(StaffListitem.Code)
                            strLongStaffCode = StaffCodeToLongStr(StaffListitem.Code)
                        End If

                        ' The long form from StaffCodeToLongStr is kept only when the mapped ID
                        ' equals the looked-up value; any other mapped ID replaces it.
                        If strStaffcode2 <> CStr(LookupFunctionValue(114552)) Then strLongStaffCode = strStaffcode2

                        ' The mapping is recorded against the same source code chosen above.
                        If StaffListitem.Code = StringResources2.StringTable.GetMessageText(5324) Then
                            If Not StaffListitem.OldStaffCode = "" Then
                                AddToStaffCodeMappings(StaffListitem.OldStaffCode,
                                                       strLongStaffCode)
                            Else
                                AddToStaffCodeMappings(StaffListitem.Code,
                                                       strLongStaffCode)
                            End If
                        Else
                            AddToStaffCodeMappings(StaffListitem.Code,
                                                   strLongStaffCode)
                        End If

                        ' Writes the long code into a non-public instance field of StaffListItem
                        ' by reflection; if no field of that name exists, GetField returns Nothing
                        ' and SetValue throws.
                        GetType(StaffListItem).GetField(CStr(LookupFunctionValue(16302)), BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(StaffListitem, strLongStaffCode)
                    Next

                    ' Adjustments are rebuilt under the new staff IDs so they match the remapped
                    ' shift codes; each list is cloned, not shared.
                    Dim DictAdjustments As New APIDictionaryList(Of String, List(Of Timesheet.Adjustment))

                    For intCounter3 As Integer = 0 To TimeSheet.Adjustments.Count - 1
                        Dim strOldStaffCode As String = TimeSheet.Adjustments.Keys(intCounter3)

                        Dim strStaffcode3 As String = GetStaffIDFromOldCode(strOldStaffCode)

                        DictAdjustments(strStaffcode3) = Clone(TimeSheet.Adjustments(strOldStaffCode))
                    Next

                    TimeSheet.Adjustments = DictAdjustments
                End If

                ' Only timesheets not taken from central payroll are re-costed. They get the
                ' site's current pay groups and customised award, then the interpreter allocates
                ' paid shifts to pay minutes, passing weekly mode as not fortnightly.
                If Not bolReadFromCentralPayroll Then
                    TimeSheet.PayGroups = Site_PayGroups(Nothing).Current

                    TimeSheet.CustomisedAward = Site_CustomisedAward(Nothing)

                    Dim AwardInterpreter As New AwardUtilsv2_0.modAPIAwardv2_0.Interpreter(TimeSheet)
                    Dim SiteCustomisedAward As CustomisedAward = ApplyCustomisedAward(TimeSheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
                    AwardInterpreter.AllocateAllPaidShiftsToPayMinutes(Form, SiteCode, Site_Stafflist(), datTimeSheetDate, True, Nothing, Nothing, Nothing, False, Not _comodFiles.GarviDex.FortnightlyTimesheet, SiteCustomisedAward, False, True, True)
                End If

                lstTimeSheets.Add(TimeSheet)

            Next
#End Region

        End If

        ' Restores the groups snapshot, undoing the site pay groups set before the loop.
        _comodFiles.Groups = Clone(Groups)

        ' Replaces the cache wholesale rather than appending to it.
        Me.TimesheetCache = lstTimeSheets

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)

    End Sub

#End Region

End Class
End Namespace

' Prints or sends the roster held in mRoster, reloads its leave, and binds shift controls to the
' shifts they should show. ExtSend asks RosterPrintHelper to prepare week data, then opens a modal
' print dialog. On the hours tab that dialog gets ready-made Week1 data. On other tabs it gets
' empty print data and calls back into frmPrint_CheckDepartmentOptions, which rebuilds the print
' data from mRoster for the layout chosen. populateLeave rebuilds LeaveDatesForThisRoster, and
' UpdateRosterControlReferences later hands that list to each bound mroShift control. The class
' fields mRoster, msNewDepartmentFilter, mbSendByDepartment, mbTwoPagesWide and mbRosterByEmployee
' are shared across these paths.
Imports _comodMain
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent
    Implements RosterUi.RosterControls.RosterControl
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget
    Implements ReportLibrary.DayRosterForm.IRosterCopier


    ''' <summary>
    ''' Shows nothing unless a tab is selected and TryBuildRosterReport returns True. The hours tab
    ''' gets a fixed week-one preview. Every other tab gets an interactive dialog whose content is
    ''' produced on demand through the roster-changed handler.
    ''' </summary>
    Public Sub ExtSend(ByVal SendByDepartment As Boolean, ByVal TwoPagesWide As Boolean, Optional ByVal PassedForm As Form = Nothing, Optional ByVal deptList As List(Of String) = Nothing, Optional ByVal ForceShowDepartmentOptions As Boolean = False) Implements RosterUi.RosterControls.RosterControl.ExtSend, RosterForms.RosterForm.ILeaveView.ExtSend
        ' Both objects are handed to TryBuildRosterReport, but only Week1 is passed on to a
        ' dialog, and only on the hours tab.
        Dim Week1 As New clPrintData
        Dim Week2 As New clPrintData

        ' These start empty and are handed to the report builder. The dialogs then receive them as
        ' their first and last date text.
        Dim FirstDate As String = ""
        Dim LastDate As String = ""


        If Not tbcRoster.SelectedTab Is Nothing Then
            ' The report input is a clRoster converted from mRoster for the current roster date.
            ' The comparison against tabHours tells the builder whether the hours view is active.
            If RosterPrinting2.RosterPrintHelper.TryBuildRosterReport(PassedForm, App.RosterHelpers.CurrentStaff, RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(App.RosterHelpers.RosterDate, mRoster), SendByDepartment, TwoPagesWide, Week1, Week2, tbcRoster.SelectedTab.Name = tabHours.Name, App.RosterHelpers.RotationWeek2, App.RosterHelpers.RosterType, App.RosterHelpers.DepartmentFilter, False, False, Nothing, CStr(App.RosterHelpers.RosterDate), msNewDepartmentFilter, FirstDate, LastDate, False) Then
                If tbcRoster.SelectedTab.Name = tabHours.Name Then
                    ' CaptureInProgress chooses PayrollPrinting.PrintOptionsForm over
                    ' RosterPrinting.RosterPrintForm. Both forms are built with the same argument
                    ' list.
                    If AppSettings.ControlHelpers.CaptureInProgress Then
                        Dim frm As New PayrollPrinting.PrintOptionsForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, FirstDate, StringResources2.StringTable.GetMessageText(217854), LastDate, Week1, False, TwoPagesWide, Nothing, Nothing, "", PassedForm, False, False, "", True, True, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)
                        frm.ShowDialog(Me)
                    Else
                        Dim frm As New RosterPrinting.RosterPrintForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, FirstDate, StringResources2.StringTable.GetMessageText(217854), LastDate, Week1, False, TwoPagesWide, Nothing, Nothing, "", PassedForm, False, False, "", True, True, False, False, Nothing, False, "", "", False, modEnums.enumRosterType.NORMAL_ROSTER)
                        frm.ShowDialog(Me)
                    End If
                Else
                    ' Filled only when the roster is laid out by employee. It is then passed with
                    ' the by-employee footer text. In every other case empty strings go to the
                    ' dialog.
                    Dim IxmezoCode As String = ""
                    If Not tbcRoster.SelectedTab Is Nothing OrElse tbcRoster.SelectedTab.Name = tabHours.Name Then
                        If mbRosterByEmployee = True Then
                            IxmezoCode = GetStaffCodeForRosterByEmployee()
                        End If
                    End If

                    If AppSettings.ControlHelpers.CaptureInProgress = True Then
                        ' The main print data starts as a new empty clPrintData. A breaks object
                        ' is supplied only when PrintRosterBreaks is set. The department list and
                        ' its flag are passed only when a filter exists and sending is not by
                        ' department. For example, a filter of two departments with
                        ' SendByDepartment False passes True and the list. With SendByDepartment
                        ' True it passes False and Nothing.
                        Dim frm As New PayrollPrinting.PrintOptionsForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, FirstDate, StringResources2.StringTable.GetMessageText(619104), LastDate, New clPrintData, True, TwoPagesWide, New clPrintData, If(_comodFiles.GarviDex.Custom.PrintRosterBreaks, New clPrintData, Nothing), "", PassedForm, msNewDepartmentFilter.Count > 0 AndAlso Not SendByDepartment, True, StringResources2.StringTable.GetMessageText(1005874), True, True, False, False, If(msNewDepartmentFilter.Count > 0 AndAlso Not SendByDepartment, msNewDepartmentFilter, Nothing), True, If(mbRosterByEmployee, IxmezoCode, ""), If(mbRosterByEmployee, _comodFiles.GlobalSettings.Roster.RosterByEmployeeFooterText, ""), mbRosterByEmployee, App.RosterHelpers.RosterType)
                        ' The dialog calls frmPrint_CheckDepartmentOptions to fill its print data.
                        ' It calls PromptEmployeeRosterSelection when a print is requested.
                        frm.AddRosterChangedHandler(New RosterPrinting.RosterPrintForm.ExportHandler(AddressOf frmPrint_CheckDepartmentOptions))
                        frm.AddPrintRequestHandler(New RosterPrinting.RosterPrintForm.PrintRequestHandler(AddressOf RosterPrinting2.RosterPrintHelper.PromptEmployeeRosterSelection))

                        frm.ShowDialog(Me)
                        ' Each handler attached before ShowDialog is detached once the modal
                        ' dialog closes. This pairs every Add with a Remove.
                        frm.RemoveRosterChangedHandler(New RosterPrinting.RosterPrintForm.ExportHandler(AddressOf frmPrint_CheckDepartmentOptions))
                        frm.RemovePrintRequestHandler(New RosterPrinting.RosterPrintForm.PrintRequestHandler(AddressOf RosterPrinting2.RosterPrintHelper.PromptEmployeeRosterSelection))
                    Else
                        ' Same construction and handler wiring as the capture branch, using
                        ' RosterPrinting.RosterPrintForm instead.
                        Dim frm As New RosterPrinting.RosterPrintForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, FirstDate, StringResources2.StringTable.GetMessageText(619104), LastDate, New clPrintData, True, TwoPagesWide, New clPrintData, If(_comodFiles.GarviDex.Custom.PrintRosterBreaks, New clPrintData, Nothing), "", PassedForm, msNewDepartmentFilter.Count > 0 AndAlso Not SendByDepartment, True, StringResources2.StringTable.GetMessageText(1005874), True, True, False, False, If(msNewDepartmentFilter.Count > 0 AndAlso Not SendByDepartment, msNewDepartmentFilter, Nothing), True, If(mbRosterByEmployee, IxmezoCode, ""), If(mbRosterByEmployee, _comodFiles.GlobalSettings.Roster.RosterByEmployeeFooterText, ""), mbRosterByEmployee, App.RosterHelpers.RosterType)
                        frm.AddRosterChangedHandler(New RosterPrinting.RosterPrintForm.ExportHandler(AddressOf frmPrint_CheckDepartmentOptions))
                        frm.AddPrintRequestHandler(New RosterPrinting.RosterPrintForm.PrintRequestHandler(AddressOf RosterPrinting2.RosterPrintHelper.PromptEmployeeRosterSelection))
                        frm.ShowDialog(Me)
                        frm.RemoveRosterChangedHandler(New RosterPrinting.RosterPrintForm.ExportHandler(AddressOf frmPrint_CheckDepartmentOptions))
                        frm.RemovePrintRequestHandler(New RosterPrinting.RosterPrintForm.PrintRequestHandler(AddressOf RosterPrinting2.RosterPrintHelper.PromptEmployeeRosterSelection))
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Called by the print dialog. It writes the rebuilt data into NewPrintData and may set
    ''' Landscape, both passed ByRef. It also records the department choice in mbSendByDepartment,
    ''' so the setting outlives the dialog.
    ''' </summary>
    Private Sub frmPrint_CheckDepartmentOptions(ByVal IsCompact As Boolean, ByVal IsManagement As Boolean, ByVal SelectedDepartments As List(Of String), ByRef NewPrintData As clPrintData, ByVal DoNotPrintRosterNames As Boolean, ByVal PrintByDepartment As Boolean, ByRef Landscape As Boolean)
        Dim DeptList As New List(Of String)
        mbSendByDepartment = PrintByDepartment
        ' When not printing by department, DeptList points at the msNewDepartmentFilter list
        ' object itself. When printing by department it stays a new empty list.
        If mbSendByDepartment = False Then
            DeptList = msNewDepartmentFilter
        End If

        ' The printable roster is converted again from mRoster on every call, not reused from
        ' ExtSend.
        Dim r As clRoster = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(App.RosterHelpers.RosterDate, mRoster)

        ' There are three layouts. Compact uses ConvertShortRosterData and forces portrait.
        ' Management uses ConvertRosterDataWithBreaksRosterData and forces landscape. Any other
        ' choice uses ConvertRosterData and leaves Landscape as the caller passed it.
        If IsCompact Then
            NewPrintData = ConvertShortRosterData(modSession.Username, App.RosterHelpers.RosterDate, r, DeptList, mbSendByDepartment, True, modSession.Username, _comodFiles.SiteSettings.InternetRosterUsername, _comodFiles.SiteSettings.InternetRosterPassword, _comodFiles.GlobalSettings.Roster.UseDailyNotes, _comodFiles.GlobalSettings.Roster.BreakPrint, _comodFiles.LocOpts.ShowSurnameLast, App.RosterHelpers.RosterType = enumRosterType.ROTATING_ROSTER, App.RosterHelpers.RotationWeek2, App.RosterHelpers.RosterType = enumRosterType.TEMPLATE, App.RosterHelpers.DepartmentFilter, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, mbTwoPagesWide, False, _comodFiles.GlobalSettings.Roster.PrintDailyCount, _comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0, App.RosterHelpers.CurrentStaff, SelectedDepartments, DoNotPrintRosterNames)

            ' For a fortnightly roster, the second week is built from RosterDate plus 7 days and
            ' r.GetWeek2, then appended to the first. The flag after mbTwoPagesWide is False for
            ' week one and True for week two. With week one starting on day 0, week two starts on
            ' day 7.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                NewPrintData.Append(ConvertShortRosterData(modSession.Username, App.RosterHelpers.RosterDate.AddDays(7), r.GetWeek2, DeptList, mbSendByDepartment, True, modSession.Username, _comodFiles.SiteSettings.InternetRosterUsername, _comodFiles.SiteSettings.InternetRosterPassword, _comodFiles.GlobalSettings.Roster.UseDailyNotes, _comodFiles.GlobalSettings.Roster.BreakPrint, _comodFiles.LocOpts.ShowSurnameLast, App.RosterHelpers.RosterType = enumRosterType.ROTATING_ROSTER, App.RosterHelpers.RotationWeek2, App.RosterHelpers.RosterType = enumRosterType.TEMPLATE, App.RosterHelpers.DepartmentFilter, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, mbTwoPagesWide, True, _comodFiles.GlobalSettings.Roster.PrintDailyCount, _comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0, App.RosterHelpers.CurrentStaff, SelectedDepartments, DoNotPrintRosterNames))
            End If

            Landscape = False
        Else
            If IsManagement Then
                ' Same settings as the compact call, routed through the breaks-aware converter.
                NewPrintData = ConvertRosterDataWithBreaksRosterData(modSession.Username, App.RosterHelpers.RosterDate, r, DeptList, mbSendByDepartment, True, modSession.Username, _comodFiles.SiteSettings.InternetRosterUsername, _comodFiles.SiteSettings.InternetRosterPassword, _comodFiles.GlobalSettings.Roster.UseDailyNotes, _comodFiles.GlobalSettings.Roster.BreakPrint, _comodFiles.LocOpts.ShowSurnameLast, App.RosterHelpers.RosterType = enumRosterType.ROTATING_ROSTER, App.RosterHelpers.RotationWeek2, App.RosterHelpers.RosterType = enumRosterType.TEMPLATE, App.RosterHelpers.DepartmentFilter, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, mbTwoPagesWide, False, _comodFiles.GlobalSettings.Roster.PrintDailyCount, _comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0, App.RosterHelpers.CurrentStaff, SelectedDepartments, DoNotPrintRosterNames)

                If _comodFiles.GarviDex.FortnightlyRoster Then
                    NewPrintData.Append(ConvertRosterDataWithBreaksRosterData(modSession.Username, App.RosterHelpers.RosterDate.AddDays(7), r.GetWeek2, DeptList, mbSendByDepartment, True, modSession.Username, _comodFiles.SiteSettings.InternetRosterUsername, _comodFiles.SiteSettings.InternetRosterPassword, _comodFiles.GlobalSettings.Roster.UseDailyNotes, _comodFiles.GlobalSettings.Roster.BreakPrint, _comodFiles.LocOpts.ShowSurnameLast, App.RosterHelpers.RosterType = enumRosterType.ROTATING_ROSTER, App.RosterHelpers.RotationWeek2, App.RosterHelpers.RosterType = enumRosterType.TEMPLATE, App.RosterHelpers.DepartmentFilter, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, mbTwoPagesWide, True, _comodFiles.GlobalSettings.Roster.PrintDailyCount, _comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0, App.RosterHelpers.CurrentStaff, SelectedDepartments, DoNotPrintRosterNames))
                End If

                ' Management output is always landscape. The plain layout below never assigns
                ' Landscape.
                Landscape = True
            Else
                ' Unlike the other two converters, ConvertRosterData takes no leading username
                ' argument. Every later argument lines up with the other calls.
                NewPrintData = ConvertRosterData(App.RosterHelpers.RosterDate, r, DeptList, mbSendByDepartment, True, modSession.Username, _comodFiles.SiteSettings.InternetRosterUsername, _comodFiles.SiteSettings.InternetRosterPassword, _comodFiles.GlobalSettings.Roster.UseDailyNotes, _comodFiles.GlobalSettings.Roster.BreakPrint, _comodFiles.LocOpts.ShowSurnameLast, App.RosterHelpers.RosterType = enumRosterType.ROTATING_ROSTER, App.RosterHelpers.RotationWeek2, App.RosterHelpers.RosterType = enumRosterType.TEMPLATE, App.RosterHelpers.DepartmentFilter, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, mbTwoPagesWide, False, _comodFiles.GlobalSettings.Roster.PrintDailyCount, _comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0, App.RosterHelpers.CurrentStaff, SelectedDepartments, DoNotPrintRosterNames)

                If _comodFiles.GarviDex.FortnightlyRoster Then
                    NewPrintData.Append(ConvertRosterData(App.RosterHelpers.RosterDate.AddDays(7), r.GetWeek2, DeptList, mbSendByDepartment, True, modSession.Username, _comodFiles.SiteSettings.InternetRosterUsername, _comodFiles.SiteSettings.InternetRosterPassword, _comodFiles.GlobalSettings.Roster.UseDailyNotes, _comodFiles.GlobalSettings.Roster.BreakPrint, _comodFiles.LocOpts.ShowSurnameLast, App.RosterHelpers.RosterType = enumRosterType.ROTATING_ROSTER, App.RosterHelpers.RotationWeek2, App.RosterHelpers.RosterType = enumRosterType.TEMPLATE, App.RosterHelpers.DepartmentFilter, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, mbTwoPagesWide, True, _comodFiles.GlobalSettings.Roster.PrintDailyCount, _comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0, App.RosterHelpers.CurrentStaff, SelectedDepartments, DoNotPrintRosterNames))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads leave for the roster's whole span and applies it to mRoster. It then refreshes the
    ''' filtered row count before redrawing, so the redraw sees the new counts.
    ''' </summary>
    Public Sub populateLeave() Implements RosterUi.RosterControls.RosterControl.populateLeave, RosterForms.RosterForm.ILeaveView.populateLeave
        Dim FirstDate As DateTime = App.RosterHelpers.RosterDate
        ' The end date is inclusive. Adding 13 days covers 14 days for a fortnightly roster, and
        ' adding 6 days covers 7 days otherwise.
        Dim LastDate As DateTime = FirstDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

        ' Clearing the field first makes the check below always true. The list is therefore
        ' rebuilt from gLeaveDates on every call.
        LeaveDatesForThisRoster = Nothing

        If LeaveDatesForThisRoster Is Nothing OrElse LeaveDatesForThisRoster.Count = 0 Then
            LeaveDatesForThisRoster = gLeaveDates.MakeFilteredListByDateRange(FirstDate, LastDate)
        End If

        Dim tmpLHandler As clsLeaveHandler

        ' The handler is given mRoster and the freshly filtered leave list, and applies that leave
        ' to mRoster.
        tmpLHandler = New clsLeaveHandler(mRoster, LeaveDatesForThisRoster)
        tmpLHandler.PopulateLeave(Me.ParentForm, App.RosterHelpers.RosterType, False)

        RefreshFilteredRowCount()
        RefreshMe(False, 0, Nothing)
    End Sub


    ''' <summary>
    ''' Points the shift control at ControlIndex to the shift it should display. In by-employee mode
    ''' each control row is a day for one staff member. Otherwise each row is the nth shift of the
    ''' current day that passes the filter.
    ''' </summary>
    Private Sub UpdateRosterControlReferences(ByVal ControlIndex As Integer, ByVal JustSelectedStaffCodes As List(Of String))
        If mRoster Is Nothing Then Exit Sub

        If mbRosterByEmployee Then
            ' With no tab selected, binding continues only while a capture is in progress and the
            ' day strip has items.
            If tbcRoster.SelectedTab Is Nothing AndAlso Not (AppSettings.ControlHelpers.CaptureInProgress AndAlso NewLookDayStrip().ItemCount > 0) Then
                Exit Sub
            End If
            ' The hours tab has no per-shift controls to bind in this mode.
            If tbcRoster.SelectedTab IsNot Nothing AndAlso tbcRoster.SelectedTab.Name = tabHours.Name Then
                Exit Sub
            End If

            Dim IxmezoCode As String
            IxmezoCode = GetStaffCodeForRosterByEmployee()

            Dim adjDate As DateTime = App.RosterHelpers.RosterDate.AddDays(miTopVisibleLine + ControlIndex)

            ' Index is -1 when this staff member has no shift that day. The control then gets
            ' ShiftRef Nothing and Tag -1.
            Dim Index As Integer = Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(mRoster.Days(adjDate), IxmezoCode)
            Dim sh As Roster.Shift = Nothing
            If Index <> -1 Then
                sh = mRoster.Days(adjDate).Shifts(Index)
            End If

            ' The date is set first, then the shift and its index, then leave for that date, then
            ' the department lock.
            mroShift(ControlIndex).UpdateInitDate(adjDate)
            mroShift(ControlIndex).ShiftRef = sh
            mroShift(ControlIndex).Tag = Index
            mroShift(ControlIndex).SetLeaveDates(adjDate, LeaveDatesForThisRoster, LockLeaveSplits)
            mroShift(ControlIndex).SetDeptLock()
        Else
            ' Nothing is bound past the last day of the roster: index 6 for weekly, or 13 for
            ' fortnightly.
            If GetCurrentDayIndex() > IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then Exit Sub

            Dim adjDate As DateTime = App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex)

            ' z counts only the shifts that pass the filter. The control at visible position
            ' miTopVisibleLine + ControlIndex takes the matching shift whose zero-based count
            ' equals that position. For example, top 2 and control 1 take the fourth match. Tag
            ' stores i, the shift's index in the unfiltered Shifts list.
            Dim z As Integer = 0
            For i As Integer = 0 To mRoster.Days(adjDate).Shifts.Count - 1
                Dim sh As Roster.Shift = mRoster.Days(adjDate).Shifts(i)
                If ShiftMatchesFilter(mRoster.Days(adjDate).Shifts(i), JustSelectedStaffCodes) = True Then
                    If miTopVisibleLine + ControlIndex = z Then
                        mroShift(ControlIndex).ShiftRef = mRoster.Days(adjDate).Shifts(i)
                        mroShift(ControlIndex).Tag = i
                        Exit For
                    Else
                        z += 1
                    End If
                End If
            Next

            ' Leave dates and the department lock are applied even when no matching shift was
            ' found. In that case ShiftRef keeps its earlier value.
            mroShift(ControlIndex).SetLeaveDates(adjDate, LeaveDatesForThisRoster, LockLeaveSplits)
            mroShift(ControlIndex).SetDeptLock()
        End If

    End Sub
End Class
End Namespace

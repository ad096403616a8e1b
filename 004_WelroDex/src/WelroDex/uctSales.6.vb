' Rebuilds the sales view of the roster whenever RefreshMe is called. It shows a progress panel,
' then loads the submitted timesheet for the roster week. In the second week of a fortnight it
' merges two reads into one record, then allocates paid shifts to pay minutes and picks the pay
' group in force. It then rebuilds the bottom-left controls, fills a fresh clSubmitted day by day
' and repopulates the grid. The fields mSubmittedInfo, mPayUse, mRoster and mUseSub are shared
' with the grid and total methods, so the grid is cleared and filled only after they and the row
' and column layout from InitialiseSharedState are set. ReleaseGridResources wires the new
' controls' handlers once they exist.
Option Explicit On
Imports System.ServiceModel
Imports C1.C1Zip
Imports ObsaTo
Imports ObsaTo.Core

Imports C1.C1Pdf
Imports C1.Win.C1Report
Imports C1.Win.C1FlexGrid
Imports ObsaTo.enums
Imports WelroDex.Cloud_Basic.Utils
Imports System.Drawing.Text
Imports WelroDex.Cloud
Imports SolriNia
Imports WelroDex.Reports.SalesReport
Imports WelroDex.TimesheetUtilsv2_0

#Region "Start of Main Code"
Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl

#Region "Refresh Function"

    Public Sub RefreshMe()
        Dim bSecondWeek As Boolean
        Dim lastAward As modSubmitted.EightFourTwoWeekBaseTS
        Dim rosterInfo As clSubmitted
        Dim fooTimesheet As ObsaTo.Core.Timesheet
        Dim tempStaff As clStaff
        Dim award As ObsaTo.Core.CustomisedAward
        Dim bHasManual As Boolean
        Dim sort As SortedList(Of String, clStaff.Entry)
        Dim fooSubmitted As clSubmitted
        Dim bDoronClose As Boolean

        ' Stays True while the days are swept below and is cleared once every day has been
        ' updated, so code that reads it can tell the first fill from later changes.
        mbFirstSweep = True
        ' The calculation panel is shown and its progress reset, then DoEvents lets it paint
        ' before the long loading work blocks the UI thread.
        DirectCast(GetCalcPanel(Me), Control).Visible = True
        pbrCalc.Value = 0
        DirectCast(GetCalcProgressBar(Me), Control).Refresh()
        Me.Refresh()
        Application.DoEvents()

        ' Decides whether the roster date falls in the second week of a fortnightly timesheet,
        ' counted from the site's first timesheet start date; that choice picks which read path
        ' runs below.
        bSecondWeek = CheckSecondWeekOfFortnight(_comodFiles.GarviDex.FortnightlyTimesheet, App.RosterHelpers.RosterDate, _
                                                 _comodFiles.SiteSettings.StartDateOfFirstTimesheet)

        'Get the 8/4/2 week award
        lastAward = CType(GetBaseTimesheet(Me.ParentForm, True, "", Not _comodFiles.GarviDex.FortnightlyTimesheet, _
                                           App.RosterHelpers.RosterDate, Nothing, False, False), modSubmitted.EightFourTwoWeekBaseTS)
        rosterInfo = New clSubmitted
        fooTimesheet = Nothing
        tempStaff = App.RosterHelpers.CurrentStaff
        ' Starting award, replaced by UseCustomisedAward once a timesheet has been read on either
        ' path.
        award = _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward

        ' A roster that is not normal skips the timesheet read and the staff filtering, and starts
        ' from an empty submitted record.
        If App.RosterHelpers.RosterType <> modEnums.enumRosterType.NORMAL_ROSTER Then
            mSubmittedInfo = New clSubmitted
        Else
            'Read the submittedinfo
            If bSecondWeek Then
                ' Second week: the roster and timesheet are read one week back, at RosterDate
                ' minus 7, so the fortnight containing this week is loaded.
                rosterInfo = CType(GetRosterForWeek(Me.ParentForm, App.RosterHelpers.RosterDate.AddDays(-7), False), clSubmitted)
                ReadSubmittedOrTimesheet(Me.ParentForm, Global.WelroDex.Cloud.Session.modSession.Username, _
                                         App.RosterHelpers.RosterDate.AddDays(-7), fooTimesheet, mSubmittedInfo, True, True, False, False)
                award = CType(UseCustomisedAward(fooTimesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), _
                              ObsaTo.Core.CustomisedAward)
                mSubmittedInfo = modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(App.RosterHelpers.RosterDate, fooTimesheet, False, Nothing)

                fooSubmitted = Nothing
                ReadSubmittedOrTimesheet(Me.ParentForm, Global.WelroDex.Cloud.Session.modSession.Username, _
                                         App.RosterHelpers.RosterDate.AddDays(7), fooTimesheet, fooSubmitted, True, True, False, False)
                fooSubmitted = modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(App.RosterHelpers.RosterDate, fooTimesheet, False, Nothing)

                ' In the second week the submitted staff list replaces the current staff only when
                ' every day is confirmed and the list is not empty.
                If mSubmittedInfo.AllDaysConfirmed AndAlso mSubmittedInfo.Staff.Count > 0 Then
                    tempStaff = mSubmittedInfo.Staff
                End If

                ' Shifts each row's days 7 to 13 down into slots 0 to 6, so Days(9) becomes
                ' Days(2) and the current week sits first.
                For i As Integer = 0 To mSubmittedInfo.Rows.Count - 1
                    For d As Integer = 0 To 6
                        mSubmittedInfo.Rows(i).Days(d) = _comodMain.Clone(mSubmittedInfo.Rows(i).Days(d + 7))
                    Next
                Next

                ' Rows from the read a week ahead are added when new, and that read's days 7 to 13
                ' fill slots 7 to 13 of the matching row.
                For row As Integer = 0 To fooSubmitted.Rows.Count - 1
                    Dim pr As clSubmitted.clRow = mSubmittedInfo.Rows.AddIfNew(fooSubmitted.Rows(row).StaffCode, fooSubmitted.Rows(row).IsNonPayrollEntry)
                    For d As Integer = 0 To 6
                        pr.Days(d + 7) = _comodMain.Clone(fooSubmitted.Rows(row).Days(d + 7))
                    Next
                Next

                AddHandler mSubmittedInfo.ProgressChanged, AddressOf mSubmittedInfo_ProgressChanged
                ' Allocation runs here only when some day is still unconfirmed; a fully confirmed
                ' fortnight keeps its stored minutes.
                If Not mSubmittedInfo.AllDaysConfirmed Then
                    mSubmittedInfo.AllocateAllPaidShiftsToPayMinutes(Me.ParentForm, Global.WelroDex.Cloud.Session.modSession.Username, _
                                                                     tempStaff, App.RosterHelpers.RosterDate, True, rosterInfo, _
                                                                     CType(ConvertRosterForPrinting(App.RosterHelpers.RosterDate, mRosterAPIv2_0), clRoster), _
                                                                     CType(IIf(App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, lastAward, Nothing), modSubmitted.EightFourTwoWeekBaseTS), _
                                                                     True, Not _comodFiles.GarviDex.FortnightlyTimesheet, award, True)
                End If
            Else
                rosterInfo = CType(GetRosterForWeek(Me.ParentForm, App.RosterHelpers.RosterDate, False), clSubmitted)
                ' Reset before the read and passed into it. The staff rows and the allocation
                ' below run only when it is still False afterwards.
                bDoronClose = False
                ReadSubmittedOrTimesheet(Me.ParentForm, Global.WelroDex.Cloud.Session.modSession.Username, _
                                         App.RosterHelpers.RosterDate, fooTimesheet, mSubmittedInfo, False, True, bDoronClose, False)
                award = CType(UseCustomisedAward(fooTimesheet, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward), _
                              ObsaTo.Core.CustomisedAward)
                mSubmittedInfo = modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(App.RosterHelpers.RosterDate, fooTimesheet, False, Nothing)

                ' The submitted staff list replaces the current staff whenever it is not empty.
                If mSubmittedInfo.Staff.Count > 0 Then
                    tempStaff = mSubmittedInfo.Staff
                End If

                If Not bDoronClose Then
                    For ex As Integer = 0 To tempStaff.Count - 1
                        ' Staff terminated before the roster date get no row.
                        If tempStaff(ex).WasTerminatedBefore(App.RosterHelpers.RosterDate) Then
                            Continue For
                        End If
                        ' The period end is RosterDate plus 13 for a fortnightly timesheet and
                        ' plus 6 for a weekly one; staff who start after that day get no row.
                        ' AddIfNew keeps a code that is already present from being added twice.
                        If Not WillStartAfter(tempStaff(ex), App.RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))) Then
                            mSubmittedInfo.Rows.AddIfNew(tempStaff(ex).Code, tempStaff(ex).IsNonPayrollEntry)
                        End If
                    Next
                End If

                AddHandler mSubmittedInfo.ProgressChanged, AddressOf mSubmittedInfo_ProgressChanged
                If Not bDoronClose Then
                    mSubmittedInfo.AllocateAllPaidShiftsToPayMinutes(Me.ParentForm, Global.WelroDex.Cloud.Session.modSession.Username, _
                                                                     tempStaff, App.RosterHelpers.RosterDate, True, rosterInfo, _
                                                                     CType(ConvertRosterForPrinting(App.RosterHelpers.RosterDate, mRosterAPIv2_0), clRoster), _
                                                                     CType(IIf(App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, lastAward, Nothing), modSubmitted.EightFourTwoWeekBaseTS), _
                                                                     True, Not _comodFiles.GarviDex.FortnightlyTimesheet, award, True)
                End If
            End If

            'Take a snapshot of the staff
            sort = New SortedList(Of String, clStaff.Entry)
            ' SortedList.Add throws on a duplicate key, so this loop needs staff codes to be
            ' unique.
            For i As Integer = 0 To tempStaff.Count - 1
                sort.Add(tempStaff(i).Code, tempStaff(i))
            Next i

            ' Walks the rows backwards so that RemoveAt(i) does not shift the rows still to be
            ' visited.
            For i As Integer = mSubmittedInfo.Rows.Count - 1 To 0 Step -1
                If sort.ContainsKey(mSubmittedInfo.Rows(i).StaffCode) Then
                    Dim staffEntry As clStaff.Entry = sort(mSubmittedInfo.Rows(i).StaffCode)
                    If RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Global.WelroDex.Cloud.Session.modSession.Username, staffEntry, False, False) Then
                        mSubmittedInfo.Rows.RemoveAt(i)
                    End If
                End If
            Next i
        End If

        ' A normal roster uses the pay group in force on the roster date; any other type uses the
        ' group in force now.
        mPayUse = CType(If(App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, _
                           GetGroupAt(_comodFiles.Groups, App.RosterHelpers.RosterDate), _
                           GetGroupAt(_comodFiles.Groups, Now)), clGroups.clPayGroup)

        'Populate the datasets
        If fooTimesheet IsNot Nothing AndAlso fooTimesheet.IsSubmitted AndAlso fooTimesheet.PayGroups IsNot Nothing Then
            ' A submitted timesheet that carries its own pay groups takes precedence over the
            ' group chosen above.
            mPayUse = New clGroups.clPayGroup
            mPayUse = CType(ConvertToLegacyPayGroup(fooTimesheet.PayGroups), clGroups.clPayGroup)
        End If

        InitialiseSharedState()

        ' Unless a capture is running, every child control is removed except the one whose name
        ' matches the string-table entry, so the controls built below start from an empty surface.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            For i As Integer = Me.Controls.Count - 1 To 0 Step -1
                If Me.Controls(i).Name <> StringTable.StringTable.GetMessageText(979462) Then
                    Me.Controls.RemoveAt(i)
                End If
            Next
        End If

        ' The reload-sales button is shown only when all three settings hold; otherwise it stays
        ' hidden.
        If _comodFiles.GarviDex.UsingRalderex AndAlso _comodFiles.GlobalSettings.UsingPOSInterface AndAlso _comodFiles.LocOpts.ProcessSalesOnThisPC Then
            With DirectCast(GetReloadSalesButton(Me), Control)
                .Parent = Me
                ' Placed 95 pixels above the control's bottom, measured from miHeight, at the left
                ' edge.
                .SetBounds(3, miHeight - 95, 100, 50)
                .Name = GetResourceString(1008794)
                .Text = GetResourceString(1008834) & SALES_TXT
                .Visible = True
            End With
            ' Wires the reload button now; the Nothing checks inside let this call run before the
            ' other controls exist.
            ReleaseGridResources(Me)
        Else
            DirectCast(GetReloadSalesButton(Me), Control).Visible = False
        End If

        Dim lblTotal As New Label
        SetTotalBudgetWagesBox(Me, New NumericUpDown)
        SetSpreadEvenlyButton(Me, New Button)
        ' The budget box takes values from 0 to 1,000,000 with two decimals and steps by 1.
        With updTotalBudgetWages
            .Name = GetResourceString(1008870)
            .Parent = Me
            .Left = 240
            .Top = miHeight - 85
            .Maximum = 1000000
            .DecimalPlaces = 2
            .Increment = 1
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        End With
        With DirectCast(GetSpreadEvenlyButton(Me), Control)
            .Name = GetResourceString(1008912)
            .Parent = Me
            ' The spread-evenly button sits 5 pixels to the right of the budget box, so the box
            ' must be placed first.
            .SetBounds(DirectCast(GetBudgetWagesUpDown(Me), Control).Right + 5, miHeight - 95, 100, 50)
            .Text = StringTable.StringTable.GetMessageText(1008960)
            .Visible = True
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        End With
        ' Called again once the budget box and spread button exist; the remove-then-add inside
        ' leaves each handler subscribed once.
        ReleaseGridResources(Me)
        With lblTotal
            .Name = StringTable.StringTable.GetMessageText(1008990)
            .Parent = Me
            .Text = StringTable.StringTable.GetMessageText(1009038) & SALES_TXT
            .Left = 110
            .Top = miHeight - 80
            .Width = 150
            .BackColor = Color.White
            .ForeColor = Color.Black
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        End With

        grdSales = CType(grdSales, C1FlexGrid)

        'Set the staff
        mUseSub = New clSubmitted
        ' mUseSub is rebuilt on every refresh, so its handler is attached to the new instance each
        ' time.
        AddHandler mUseSub.ProgressChanged, AddressOf ProgressChanged
        mUseSub.InitialiseColumns(mPayUse)
        mRoster = CType(ConvertRosterForPrinting(App.RosterHelpers.RosterDate, mRosterAPIv2_0), clRoster)

        ' Covers 14 days (0 to 13) for a fortnightly roster and 7 (0 to 6) otherwise;
        ' public-holiday parts are set only for a normal roster.
        For dayIndex As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
            If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                mUseSub.DayPHParts(dayIndex) = _comodFiles.PubHols.GetDaysParts(App.RosterHelpers.RosterDate.AddDays(dayIndex))
            End If
            mUseSub.UpdateDay(tempStaff, New List(Of String), App.RosterHelpers.RosterDate, dayIndex, mRoster, Nothing, Nothing, True, _
                              _comodFiles.LocOpts.ShowSurnameLast, True, Nothing)
            ' Percent done after each day. For a weekly roster, day 0 gives CInt(1 / 7 * 100) = 14
            ' and day 6 gives 100. For a fortnight, day 6 gives 50.
            UpdateProgress(CInt((dayIndex + 1) / IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) * 100))
        Next

        mbFirstSweep = False
        ' Removing before adding leaves exactly one ProgressChanged subscription on mUseSub.
        RemoveHandler mUseSub.ProgressChanged, AddressOf ProgressChanged
        AddHandler mUseSub.ProgressChanged, AddressOf ProgressChanged

        ' Pay groups come from the submitted record when it has any, otherwise from the group in
        ' force on the roster date.
        If mSubmittedInfo.PayGroups.Groups.Count = 0 Then
            mUseSub.PayGroups = CType(GetGroupAt(_comodFiles.Groups, App.RosterHelpers.RosterDate), clGroups.clPayGroup)
        Else
            mUseSub.PayGroups = mSubmittedInfo.PayGroups
        End If

        ' Staff come from the submitted record when it has any, otherwise from the current roster
        ' staff.
        If mSubmittedInfo.Staff.Count = 0 Then
            mUseSub.Staff = App.RosterHelpers.CurrentStaff
        Else
            mUseSub.Staff = mSubmittedInfo.Staff
        End If

        bHasManual = False
        ' One manual column is enough to require filling the submitted rows before allocation, so
        ' the scan stops at the first match.
        For col As Integer = 0 To mUseSub.Columns.Count - 1
            If mUseSub.Columns(col).IsManual Then
                bHasManual = True
                Exit For
            End If
        Next
        If bHasManual Then
            App.RosterHelpers.FillSubmittedRows(mUseSub)
        End If

        ' Final allocation on the rebuilt record. IIf passes lastAward only for a normal roster
        ' and Nothing otherwise; the flag after it is True for a weekly timesheet.
        mUseSub.AllocateAllPaidShiftsToPayMinutes(Me.ParentForm, Global.WelroDex.Cloud.Session.modSession.Username, tempStaff, _
                                                  App.RosterHelpers.RosterDate, True, rosterInfo, mRoster, _
                                                  CType(IIf(App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, lastAward, Nothing), modSubmitted.EightFourTwoWeekBaseTS), _
                                                  True, Not _comodFiles.GarviDex.FortnightlyTimesheet, award, True)

        ' Sets a grid property by its resource-string name to True, then hides the calculation
        ' panel since loading is done.
        CallByName(grdSales, GetResourceString(29592), CallType.Let, True)
        DirectCast(GetCalcPanel(Me), Control).Visible = False

        'Populate the accounts dropdowns
        Dim tmpPay As New List(Of String)
        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
            tmpPay = _comodMain.Clone(_comodFiles.GarviDex.CostCentres)
        Else
            tmpPay = _comodMain.Clone(_comodFiles.GarviDex.GetAllDepartmentNames())
        End If

        ' The budget wages value is loaded from the roster before the grid is cleared and
        ' refilled, and the total label is shown last, after PopulateGrid.
        SetTotalBudgetWages(Me, CDec(mRosterAPIv2_0.BudgetWages))
        DirectCast(grdSales, C1FlexGrid).Clear()
        PopulateGrid()
        ShowTotalLabel()

    End Sub

    ''' <summary>
    ''' Sets the grid layout every row and total method reads: each sales line takes TOTAL_ROWS
    ''' rows in the order of the row fields (the projected sales row first, the actual sales row
    ''' second, as the edit handler reads them), and the label, seven days, the week one total,
    ''' seven days, the week two total and the grand total make columns 0 to 17.
    ''' </summary>
    Private Sub InitialiseSharedState()
        ' Rows come in threes of projected, actual and variance for sales, wages, wage percent,
        ' hours and sales per labour hour, giving 5 times 3 = 15 rows per sales line, which is
        ' TOTAL_ROWS.
        PROJECTED_SALES_ROW = 0
        ACTUAL_SALES_ROW = 1
        SALES_VARIANCE_ROW = 2
        PROJECTED_WAGES_ROW = 3
        ACTUAL_WAGES_ROW = 4
        WAGES_VARIANCE_ROW = 5
        PROJECTED_WAGE_PERCENT_ROW = 6
        ACTUAL_WAGE_PERCENT_ROW = 7
        WAGE_PERCENT_VARIANCE_ROW = 8
        ROSTERED_HOURS_ROW = 9
        ACTUAL_HOURS_ROW = 10
        HOURS_VARIANCE_ROW = 11
        PROJECTED_SALES_PER_LABOUR_HOUR_ROW = 12
        ACTUAL_SALES_PER_LABOUR_HOUR_ROW = 13
        SALES_PER_LABOUR_HOUR_VARIANCE_ROW = 14
        TOTAL_ROWS = 15

        TOTAL_WEEK1_COL = 8
        TOTAL_WEEK2_COL = 16
        GRAND_TOTAL_COL = 17
    End Sub

    ''' <summary>
    ''' Joins the reload-sales button, the budget wages box and the spread-evenly button that
    ''' RefreshMe has just set up to their handlers. Each handler is removed before it is added, so
    ''' a control set up again, or a second call, leaves one subscription.
    ''' </summary>
    Private Shared Sub ReleaseGridResources(ByVal target As uctSales)
        With target
            ' Each control is wired only when it exists, so this method can be called before all
            ' three controls have been created.
            If .btnReloadSalesData IsNot Nothing Then
                RemoveHandler .btnReloadSalesData.Click, AddressOf .btnReloadSalesData_Click
                AddHandler .btnReloadSalesData.Click, AddressOf .btnReloadSalesData_Click
            End If
            If .updTotalBudgetWages IsNot Nothing Then
                RemoveHandler .updTotalBudgetWages.ValueChanged, AddressOf .updTotalBudgetWages_ValueChanged
                AddHandler .updTotalBudgetWages.ValueChanged, AddressOf .updTotalBudgetWages_ValueChanged
            End If
            If .btnSpreadEvenlyAccross IsNot Nothing Then
                RemoveHandler .btnSpreadEvenlyAccross.Click, AddressOf .btnSpreadEvenlyAccross_Click
                AddHandler .btnSpreadEvenlyAccross.Click, AddressOf .btnSpreadEvenlyAccross_Click
            End If
        End With
    End Sub
#End Region ''Refresh Function
End Class
End Namespace
#End Region ''Start of Main Code

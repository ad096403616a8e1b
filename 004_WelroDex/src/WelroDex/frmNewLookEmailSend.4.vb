' Works out which staff rows in the main publishing grid are visible and ticked for sending, then
' sorts the grid and reports the totals. LoadFilteredList goes through every non-fixed grid row
' and finds its staff record through mHours and the current staff list. It decides whether to
' include each row from the diff-list mode, the advanced-publishing checkbox, and the department
' and pay-group filters at the top of the page. The resulting counts are stored on the grid and
' shown in a label. GetRosterStartDate gives the roster start date, which depends on week-by-week
' mode.
Imports System.ServiceModel
Imports C1.C1Pdf
Imports System.Collections.Generic
Imports WelroDex.Helpers
Imports System.Linq
Imports WelroDex.ServiceHelper

Imports C1.Win.C1FlexGrid
Imports MemCompressor

Imports WelroDex.clStaff

Imports System.Xml.Serialization
Imports WelroDex.Cloud.Session
Imports WelroDex.modRosterPublishing
Imports WelroDex.modParameters
Imports WelroDex.modCloudUtilities
Imports WelroDex.SharedUtilities
Imports WelroDex.c1ReportUtilites
Imports WelroDex.HoursAndRates

Namespace WelroDex
Partial Public Class frmNewLookEmailSend
    Inherits frmEmailRoster


    ''' <summary>
    ''' Rebuilds row visibility and the send tick in column 0 from scratch. Each matched row is
    ''' hidden first and shown again only if the rules below include it, so calling this again after
    ''' a filter change gives a fresh result.
    ''' </summary>
    Public Sub LoadFilteredList()
        Dim row, rowMax As Integer

        Dim PayGroupFilter As Boolean
        Dim DeptFilter As Boolean

        Dim lstAllowedPayGroups As List(Of String)
        Dim allowedDepts As List(Of String)

        Dim StaffCode As String
        Dim FindIndexResult As Integer
        Dim StaffStruc As clStaff.Entry
        Dim StaffDepts As List(Of String)

        Dim IncludeRowAndStaff As Boolean
        Dim RowIsAllZerosFLAG As Boolean

        IsRosterRepublishOptional(modSession.Username)
        Dim AllowPayGrps As New List(Of String)

        Dim TotalShown As Integer = 0
        Dim TotalSelected As Integer = 0
        Dim TotalMod As Integer = 0

        If _comodFiles.Depts.Use Then
            If GetRestrictDepartments(_comodFiles.Access) AndAlso Not CanAccessAllDepartments(_comodFiles.Access) Then
                Dim a = _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments
            Else
                _comodFiles.Depts.GetAllDepartmentNames()
            End If
        End If

        ' Repainting is suspended while many rows change and is switched back on near the end of
        ' the method.
        DirectCast(GetMainGrid2(Me), C1FlexGridBase).Redraw = False
        grdMain.Cols(0).Visible = DirectCast(GetAdvancedPublishingCheckBox(Me), CheckBox).Checked

        ' An empty department list switches department use off, so the department filter is
        ' skipped and the department column is hidden further down.
        If _comodFiles.Depts.Items.Count = 0 Then
            _comodFiles.Depts.Use = False
        End If

        Dim WhatToSend As New List(Of String)

        If _comodFiles.Depts.Use AndAlso PublishedVersionOfRoster IsNot Nothing Then
            WhatToSend.AddRange(_ToList(PublishedVersionOfRoster.PublishedDepts))
        End If

        ' Both filters start off with empty lists. Each one turns on only when its control has at
        ' least one checked item.
        PayGroupFilter = False
        DeptFilter = False

        lstAllowedPayGroups = New List(Of String)
        allowedDepts = New List(Of String)

        'Pay Group filter from TOP OF PAGE - when choosing specific pay group(s)
        If pnlPayGroupfilter.Visible AndAlso cboPayGroupfilter.CheckedItems.Count > 0 Then
            PayGroupFilter = True
            lstAllowedPayGroups = cboPayGroupfilter.CheckedItems
        End If

        'Dept filters from TOP OF PAGE - when choosing specific Dept(s)
        If _comodFiles.Depts.Use AndAlso DirectCast(GetDepartmentsCombo(Me), NewCombo).CheckedItems.Count > 0 Then
            ' The department filter only applies while departments are in use, even if items are
            ' checked in the combo.
            DeptFilter = True
            allowedDepts = DirectCast(GetDepartmentsCombo(Me), NewCombo).CheckedItems
        End If

        ' The named highlight style gets the warning back colour and is added only once. Changed
        ' rows reuse it on later calls.
        If Not DirectCast(GetMainGrid2(Me), C1FlexGridBase).Styles.Contains(Global.StringTable.StringTable.GetMessageText(865756)) Then
            DirectCast(GetMainGrid2(Me), C1FlexGridBase).Styles.Add(CStr(GetResourceString(865756)), Global.StringTable.StringTable.GetMessageText(72544)).BackColor = GetWarningColor()
        End If

        ' Loops from the first non-fixed row to the last row inclusive.
        row = DirectCast(GetMainGrid2(Me), C1FlexGridBase).Rows.Fixed
        rowMax = DirectCast(GetMainGrid2(Me), C1FlexGridBase).Rows.Count - 1

        Do While row <= rowMax

            ' The grid cell holds an index into mHours rows, and the staff code comes from that
            ' row.
            StaffCode = mHours.Rows(CInt(DirectCast(GetMainGrid2(Me), C1FlexGridBase).Item(row, CStr(GetResourceString(768214))))).StaffCode
            FindIndexResult = Global.App.RosterHelpers.CurrentStaff.IndexOf(StaffCode, True)
            StaffStruc = Nothing

            ' If the staff code is not found, the row is left as it is. Its earlier visibility
            ' stays and it is still counted below.
            If FindIndexResult <> -1 Then
                StaffStruc = Global.App.RosterHelpers.CurrentStaff(FindIndexResult)

                ' Hidden by default, and shown again only by the inclusion rules below.
                DirectCast(GetMainGrid2(Me), C1FlexGridBase).Rows(row).Visible = False

                Dim CellText As String = CStr(grdMain(row, CStr(GetResourceString(101256))))

                StaffDepts = CType(DirectCast(GetMainGrid2(Me), C1FlexGridBase).Item(row, Global.StringTable.StringTable.GetMessageText(768246)), List(Of String))
                ' The departments returned by the roster helpers for this user and staff code are
                ' the ones tested against the department filter.
                StaffDepts = Global.RosterRules2.StaffRosterHelpers.GetStaffDepartments(modSession.Username, StaffStruc.Code)

                IncludeRowAndStaff = False

                ' Clears any highlight left from an earlier call, so only rows that are currently
                ' changed keep the warning style.
                If DirectCast(GetMainGrid2(Me), C1FlexGridBase).Rows(row).Style IsNot Nothing Then
                    DirectCast(GetMainGrid2(Me), C1FlexGridBase).Rows(row).Style = Nothing
                End If

                ' In diff mode a changed staff member is always included, whatever the filters
                ' say. The row is highlighted and counted in TotalMod.
                If ShowDiffList AndAlso ListOfChangedStaffCodes.ContainsKey(StaffCode) Then
                    IncludeRowAndStaff = True
                    TotalMod += 1
                    grdMain.Rows(row).Style = DirectCast(GetMainGrid2(Me), C1FlexGridBase).Styles(CStr(GetResourceString(865756)))
                Else
                    ' Example: outside diff mode with advanced publishing unticked, a row is
                    ' included. If the department filter is on and the staff member's departments
                    ' share none with the checked ones, the row is excluded again.
                    If Not ShowDiffList AndAlso Not DirectCast(GetAdvancedPublishingCheckBox(Me), CheckBox).Checked Then
                        IncludeRowAndStaff = True
                    End If

                    If DeptFilter OrElse PayGroupFilter Then
                        IncludeRowAndStaff = True
                    End If

                    If DeptFilter Then
                        IncludeRowAndStaff = IncludeRowAndStaff AndAlso Global.RosterComparisons.RosterComparison.HasCommonItems(allowedDepts, StaffDepts)
                    End If

                    If PayGroupFilter Then
                        IncludeRowAndStaff = IncludeRowAndStaff AndAlso lstAllowedPayGroups.Contains(StaffStruc.PayGroup)
                    End If
                End If

                If IncludeRowAndStaff Then
                    ' In diff mode an included row is shown ticked if the staff member changed, or
                    ' if they have no rostered minutes and the no-shift option is on. Otherwise it
                    ' is shown unticked only under advanced publishing. In any other case it stays
                    ' hidden.
                    If ShowDiffList Then
                        RowIsAllZerosFLAG = False

                        If DirectCast(GetMainGrid2(Me), C1FlexGridBase).Item(row, CStr(GetResourceString(768266))) IsNot Nothing Then
                            ' Passes 13 for a fortnightly roster and 6 otherwise. A row with no
                            ' roster object is also treated as all zeros.
                            If CType(DirectCast(GetMainGrid2(Me), C1FlexGridBase).Item(row, CStr(GetResourceString(768266))), clHoursRoster.clRow).MinutesRosteredTotal(False, If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) = 0 Then
                                RowIsAllZerosFLAG = True
                            End If
                        Else
                            RowIsAllZerosFLAG = True
                        End If

                        If ListOfChangedStaffCodes.ContainsKey(StaffCode) OrElse (chkSendNoShiftToOtherStaff.Checked And RowIsAllZerosFLAG) Then
                            grdMain.Rows(row).Visible = True
                            grdMain(row, CStr(GetResourceString(320574))) = True
                        ElseIf DirectCast(GetAdvancedPublishingCheckBox(Me), CheckBox).Checked Then
                            DirectCast(GetMainGrid2(Me), C1FlexGridBase).Rows(row).Visible = True
                            grdMain(row, CStr(GetResourceString(320574))) = False
                        End If
                    Else
                        DirectCast(GetMainGrid2(Me), C1FlexGridBase).Rows(row).Visible = True
                        grdMain(row, CStr(GetResourceString(320574))) = True
                    End If
                End If
            End If

            ' Counts every visible row, including rows for unmatched staff that kept their earlier
            ' visibility.
            If DirectCast(GetMainGrid2(Me), C1FlexGridBase).Rows(row).Visible Then
                TotalShown += 1
            End If

            ' A row counts as selected only if it is visible and its column 0 cell converts to
            ' True.
            If CBool(DirectCast(GetMainGrid2(Me), C1FlexGridBase).Item(row, 0)) AndAlso grdMain.Rows(row).Visible Then
                TotalSelected += 1
            End If

            row += 1
        Loop

        DirectCast(GetMainGrid2(Me), C1FlexGridBase).AutoSizeCols()
        ' A descending sort on column 0 moves ticked rows above unticked ones when the grid is
        ' sorted by column settings.
        grdMain.Cols(0).Sort = SortFlags.Descending

        Dim SelRange As New CellRange()
        SelRange.r1 = 1
        SelRange.r2 = DirectCast(GetMainGrid2(Me), C1FlexGridBase).Rows.Count - 1
        SelRange.c1 = 0
        SelRange.c2 = DirectCast(GetMainGrid2(Me), C1FlexGridBase).Cols.Count - 1

        DirectCast(GetMainGrid2(Me), C1FlexGridBase).AllowSorting = AllowSortingEnum.SingleColumn
        DirectCast(GetMainGrid2(Me), C1FlexGridBase).Sort(SortFlags.UseColSort, 0, 1)

        ' The department column is shown only while departments are in use.
        grdMain.Cols(CStr(GetResourceString(302606))).Visible = _comodFiles.Depts.Use
        grdMain.Cols(0).Visible = DirectCast(GetAdvancedPublishingCheckBox(Me), CheckBox).Checked

        DirectCast(GetMainGrid2(Me), C1FlexGridBase).Redraw = True

        ' The three totals are stored as user data on cell 0,0, so other code can read them from
        ' the grid.
        Dim LOC_ARRAY As Object = New With {.selected = TotalSelected, .changed = TotalMod, .todo = TotalShown}
        DirectCast(GetMainGrid2(Me), C1FlexGridBase).SetUserData(0, 0, LOC_ARRAY)

        ' Example: 3 selected, 1 changed and 10 shown produce "3", a text piece, "1", a text
        ' piece, "10" and a closing text piece.
        Dim SelCountText As String = TotalSelected.ToString() & CStr(GetResourceString(44902)) & TotalMod.ToString() & CStr(GetResourceString(865768)) & TotalShown.ToString() & Global.StringTable.StringTable.GetMessageText(865808)
        lblStaffSelCount.Text = SelCountText

    End Sub

    ''' <summary>
    ''' In week-by-week mode the start date is parsed from the roster combo text. Otherwise the
    ''' stored _lastActionTime is returned.
    ''' </summary>
    Protected Overrides Function GetRosterStartDate() As Date
        If chkWeekByWeek.Checked Then
            Return CDate(cboRoster.Text)
        Else
            Return _lastActionTime
        End If
    End Function

End Class
End Namespace

' Builds two accrual adjustment reports in a C1FlexGrid from the filters handed to the
' constructor. The first button reads the staff, loads each person's accruals, and writes one row
' per adjustment with a running hour total. It then sorts the grid, blanks repeated names, copies
' the grid into print data and opens the print options dialog. The second button lists only the
' adjustments of the one named accrual for the given staff codes, with their comments. Both
' handlers reset the same grid to five columns and a single header row before filling it, so the
' grid shows whichever report ran last.
Namespace WelroDex
Public Class frmFlexGridReport
    Private msDateStart As Date
    Private msDateFinish As Date
    Private msSites As String = ""
    Private msPayGroups As String = ""
    Private msStaffCodes As String = ""
    Private msFullNames As String = ""
    Private msAccrualNames As String = ""
    ''' <summary>
    ''' Working accrual list; loadGrid overwrites its Accruals for each employee before reading it.
    ''' </summary>
    Private moAccrualsList As clAccruals.clEntry

    ''' <summary>
    ''' Stores the report filters; InitializeComponent must run first so the grid and buttons exist
    ''' before either handler uses them.
    ''' </summary>
    Public Sub New(ByVal startDates As Date, ByVal endDates As Date, ByVal siteNames As String, ByVal payGroups As String, ByVal staffCodes As String, _
                   ByVal fullNames As String, ByVal accrualNames As String, ByVal acrs As clAccruals.clEntry)
        InitializeComponent()

        msDateStart = startDates
        msDateFinish = endDates
        msSites = siteNames
        msPayGroups = payGroups
        msStaffCodes = staffCodes
        msFullNames = fullNames
        msAccrualNames = accrualNames
        moAccrualsList = acrs
    End Sub

    ''' <summary>
    ''' Fills the grid with every adjustment of every accrual for each staff member returned, then
    ''' builds a printable section from the grid and shows it.
    ''' </summary>
    Private Sub loadGrid(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim oStaff As clStaff
        Dim oPayGroup As clGroups.clPayGroup
        Dim oStaffListEntry As ObsaTo.Core.StaffList
        Dim oEntries As clAccruals
        Dim oForageAdjusts As clAccruals.clAdjust
        Dim sAccrualName As String
        Dim sName As String
        Dim sPrevName As String
        Dim sPrevAccrual As String
        Dim oPrintData As clPrintData
        Dim oSection As clPrintData.SectionDetail
        Dim oHeadingRow As clPrintData.HeadingRowDetail
        Dim oRow As clPrintData.RowDetail
        Dim iCount As Integer
        Dim dTotalVal As Single
        Dim iIndex As Integer
        Dim iAdjIdx As Integer
        Dim iAdjustCount As Integer
        Dim iRow As Integer
        Dim iRows As Integer
        Dim iCols As Integer

        oPrintData = New clPrintData
        oStaff = New clStaff
        ' The pay group set is looked up with the finish date, not the start date.
        oPayGroup = _comodFiles.Groups.At(msDateFinish)
        oStaffListEntry = New ObsaTo.Core.StaffList

        'Get staff data for printing
        If Not ReadStaff(Me, gbUsingSiteLevelDepartments, False, msSites, oStaff, Nothing, oStaffListEntry, False, False, False, True, True, False, True, Nothing, False) Then
            ' If staff cannot be read, the grid and print output are left untouched.
            Exit Sub
        End If

        ' The staff object passed to ReadStaff is replaced by the printing list converted from
        ' oStaffListEntry.
        oStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(oStaffListEntry)

        With C1FlexGrid1
            ' One fixed column plus a single row, which is row 0, so data rows start at index 1.
            .Cols.Count = 5
            .Cols.Fixed = 1
            .Cols(0).Caption = ""
            .Cols(1).Caption = ""
            .Cols(2).Caption = ""
            .Cols(3).Caption = ""
            .Cols(4).Caption = ""
            .Rows.Count = 1
        End With

        oEntries = New clAccruals

        For iCount = 0 To oStaff.Count - 1

            ' Staff whose pay group is not found get an empty accrual list and so add no rows.
            If oPayGroup.IndexOfGroup(oStaff(iCount).PayGroup) <> -1 Then
                oPayGroup.AccrualsForGroup(oStaff(iCount).PayGroup)
                ' With no site filter, the first configured site's name is passed instead.
                If msSites = "" Then
                    ReadAccrualsForEmployee(Me, False, oStaff(iCount).Code, _comodFiles.GarviDex.Sites(0).SiteName, True, oStaff, oPayGroup, moAccrualsList.Accruals, True, False)
                Else
                    ReadAccrualsForEmployee(Me, False, oStaff(iCount).Code, msSites, True, oStaff, oPayGroup, moAccrualsList.Accruals, True, False)
                End If
            Else
                moAccrualsList.Accruals = New List(Of clAccruals.clAccrual)
            End If

            ' If oEntries holds an entry for this staff code, its accruals replace the ones just
            ' read.
            iIndex = oEntries.IndexOfEntry(oStaff(iCount).Code)
            If iIndex <> -1 Then
                moAccrualsList.Accruals = oEntries.Entries(iIndex).Accruals
            End If

            ' Running total and current accrual name restart for each employee.
            sAccrualName = ""
            dTotalVal = 0

            'move staff accruals to report
            For iAdjustCount = 0 To moAccrualsList.Accruals.Count - 1

                For iAdjIdx = 0 To moAccrualsList.Accruals(iAdjustCount).Adjustments.Count - 1
                    oForageAdjusts = moAccrualsList.Accruals(iAdjustCount).Adjustments(iAdjIdx)

                    ''Add row to report
                    iRow = C1FlexGrid1.AddItem("").Index

                    ' ShowSurnameLast true gives "First Surname"; false gives "Surname First".
                    sName = If(_comodFiles.LocOpts.ShowSurnameLast, oStaff(iCount).FirstName, oStaff(iCount).Surname) & " " & If(_comodFiles.LocOpts.ShowSurnameLast, oStaff(iCount).Surname, oStaff(iCount).FirstName)
                    C1FlexGrid1(iRow, 0) = sName
                    C1FlexGrid1(iRow, 1) = moAccrualsList.Accruals(iAdjustCount).Name

                    ' Adjustments are totalled per accrual in list order; a change of accrual name
                    ' restarts the total at zero.
                    If sAccrualName <> moAccrualsList.Accruals(iAdjustCount).Name Then
                        sAccrualName = moAccrualsList.Accruals(iAdjustCount).Name
                        dTotalVal = 0
                    End If

                    C1FlexGrid1(iRow, 2) = oForageAdjusts.Effective

                    ' Minutes are shown as hours, so 90 minutes becomes 1.5. SET replaces the
                    ' total, ADD adds and SUBTRACT subtracts: SET 90, ADD 30, SUBTRACT 60 gives
                    ' totals 1.5, 2, 1. Any other type leaves column 3 empty and the total
                    ' unchanged.
                    Select Case oForageAdjusts.Type
                        Case modEnums.enmAdjustType.SET_TO_VALUE
                            C1FlexGrid1(iRow, 3) = "" & Format(oForageAdjusts.Minutes / 60, "")
                            dTotalVal = CSng(Format(oForageAdjusts.Minutes / 60, ""))
                        Case modEnums.enmAdjustType.ADD_VALUE
                            C1FlexGrid1(iRow, 3) = Format(oForageAdjusts.Minutes / 60, "")
                            dTotalVal = dTotalVal + CDbl(Format(oForageAdjusts.Minutes / 60, ""))
                        Case modEnums.enmAdjustType.SUBTRACT_VALUE
                            C1FlexGrid1(iRow, 3) = "" & Format(oForageAdjusts.Minutes / 60, "")
                            dTotalVal = dTotalVal - CDbl(Format(oForageAdjusts.Minutes / 60, ""))
                    End Select

                    ' The total is written before the later sort, so each row keeps the total from
                    ' its insertion order, not from its sorted position.
                    C1FlexGrid1(iRow, 4) = Format(dTotalVal, "")
                    oForageAdjusts = Nothing
                Next
            Next

        Next

        ' With no fixed column, the sort also orders by column 0. It runs once, after every
        ' employee's rows are added, over columns 0 to 2 together.
        C1FlexGrid1.Cols.Fixed = 0
        C1FlexGrid1.Sort(C1.Win.C1FlexGrid.SortFlags.UseColSort, 0, 2)

        ' Sizing runs before blanking, so widths still fit the full names.
        C1FlexGrid1.AutoSizeCols()

        ' Walks the sorted data rows, skipping header row 0, and blanks a name or accrual that
        ' repeats the one above. For rows (Ann, Leave), (Ann, Leave), (Ann, Sick) the second shows
        ' both cells blank and the third shows only Sick.
        sPrevName = ""
        sPrevAccrual = ""
        For iRows = 1 To C1FlexGrid1.Rows.Count - 1
            ' The accrual test runs before the name cell is blanked, so it compares this row's
            ' real name with the last name kept.
            If C1FlexGrid1(iRows, 1) = sPrevAccrual AndAlso C1FlexGrid1(iRows, 0) = sPrevName Then
                C1FlexGrid1(iRows, 1) = ""
            Else
                sPrevAccrual = CStr(C1FlexGrid1(iRows, 1))
            End If

            If C1FlexGrid1(iRows, 0) = sPrevName Then
                C1FlexGrid1(iRows, 0) = ""
            Else
                sPrevName = CStr(C1FlexGrid1(iRows, 0))
            End If
        Next

        oPrintData = New clPrintData
        ' Section title carries the finish date; the print data created at the start is discarded
        ' here.
        oSection = New clPrintData.SectionDetail("" & Format(msDateFinish, ""), 20, 28, 100, False)
        oHeadingRow = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, Drawing.FontStyle.Bold, False)

        ' Heading cells come from grid row 0, which holds the column captions.
        For iCols = 0 To C1FlexGrid1.Cols.Count - 1
            oHeadingRow.Cells.AddText(CStr(C1FlexGrid1(0, iCols)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
        Next
        oSection.HeadingRows.Add(oHeadingRow)

        ' Each data row is copied cell by cell, so the blanked names and accruals print blank too.
        For iRows = 1 To C1FlexGrid1.Rows.Count - 1
            oRow = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, Drawing.FontStyle.Regular)
            oRow.Cells.AddText(CStr(C1FlexGrid1(iRows, 0)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            oRow.Cells.AddText(CStr(C1FlexGrid1(iRows, 1)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            oRow.Cells.AddText(CStr(C1FlexGrid1(iRows, 2)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            oRow.Cells.AddText(CStr(C1FlexGrid1(iRows, 3)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            oRow.Cells.AddText(CStr(C1FlexGrid1(iRows, 4)), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            oSection.Rows.Add(oRow)
        Next

        oPrintData.Sections.Add(oSection)

        ' The dialog is modal, and Using disposes it once it closes.
        Using oPrintOptions As New DepartmentPrinting.PrintOptionsForm("", "", "", oPrintData, New ObsaTo.Core.CustomisedAward(), False, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False)
            oPrintOptions.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Lists the adjustments of the single accrual named in msAccrualNames for msStaffCodes,
    ''' showing hours and the adjustment comment.
    ''' </summary>
    Private Sub loadAccrualDetail(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        Dim oPrintData As clPrintData
        Dim oPayGroup As clGroups.clPayGroup
        Dim oAccruals As List(Of clAccruals.clAccrual)
        Dim oStaff As clStaff
        Dim oStaffListEntry As ObsaTo.Core.StaffList
        Dim oEntries As clAccruals
        Dim oSection As clPrintData.SectionDetail
        Dim oAdjust As clAccruals.clAdjust
        Dim iIndex As Integer
        Dim iAccrual As Integer
        Dim iAdjIdx As Integer
        Dim iRow As Integer

        oPrintData = New clPrintData
        oPayGroup = _comodFiles.Groups.At(msDateFinish)
        oAccruals = New List(Of clAccruals.clAccrual)
        oStaff = New clStaff
        oStaffListEntry = New ObsaTo.Core.StaffList

        'Get staff data for printing
        If Not ReadStaff(Me, gbUsingSiteLevelDepartments, False, msSites, oStaff, Nothing, oStaffListEntry, False, False, False, True, True, False, True, Nothing, False) Then
            Exit Sub
        End If

        oStaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(oStaffListEntry)
        ' Unlike loadGrid, accruals are read once, using the whole staff code filter, into a local
        ' list.
        ReadAccrualsForEmployee(Me, False, msStaffCodes, msSites, True, oStaff, oPayGroup, oAccruals, True, True)

        ' Title combines the full names and finish date.
        oSection = New clPrintData.SectionDetail("Report for: " & msFullNames & "; For " & Format(msDateFinish, ""), 50, 28, 100, False)

        With C1FlexGrid1
            .Cols.Count = 5
            .Cols.Fixed = 1
            .Cols(0).Caption = ""
            .Cols(1).Caption = ""
            .Cols(2).Caption = ""
            .Cols(3).Caption = ""
            .Cols(4).Caption = ""
            .Rows.Count = 1
        End With

        oEntries = New clAccruals
        ' A matching entry in oEntries replaces the accruals just read.
        iIndex = oEntries.IndexOfEntry(msStaffCodes)
        If iIndex <> -1 Then
            oAccruals = oEntries.Entries(iIndex).Accruals
        End If

        ' No fixed column, so column 0 holds the accrual name like any other cell.
        C1FlexGrid1.Cols.Fixed = 0

        For iAccrual = 0 To oAccruals.Count - 1
            ' Only an accrual whose name matches the filter exactly contributes rows; no match
            ' leaves just the header row.
            If oAccruals(iAccrual).Name = msAccrualNames Then

                For iAdjIdx = 0 To oAccruals(iAccrual).Adjustments.Count - 1
                    oAdjust = oAccruals(iAccrual).Adjustments(iAdjIdx)

                    ''Add row to report
                    iRow = C1FlexGrid1.AddItem("").Index
                    C1FlexGrid1(iRow, 0) = msAccrualNames
                    C1FlexGrid1(iRow, 1) = oAdjust.Effective

                    ' Column 2 is cleared and column 3 shows hours (Minutes / 60) for all three
                    ' known types; no running total is kept here.
                    Select Case oAdjust.Type
                        Case modEnums.enmAdjustType.SET_TO_VALUE
                            C1FlexGrid1(iRow, 2) = ""
                            C1FlexGrid1(iRow, 3) = "" & Format(oAdjust.Minutes / 60, "")
                        Case modEnums.enmAdjustType.ADD_VALUE
                            C1FlexGrid1(iRow, 2) = ""
                            C1FlexGrid1(iRow, 3) = Format(oAdjust.Minutes / 60, "")
                        Case modEnums.enmAdjustType.SUBTRACT_VALUE
                            C1FlexGrid1(iRow, 2) = ""
                            C1FlexGrid1(iRow, 3) = "" & Format(oAdjust.Minutes / 60, "")
                    End Select

                    C1FlexGrid1(iRow, 4) = oAdjust.Comment
                    oAdjust = Nothing
                Next

            End If
        Next

        ' Rows stay in adjustment order, since this handler neither sorts nor blanks repeats.
        C1FlexGrid1.AutoSizeCols()
    End Sub
End Class
End Namespace

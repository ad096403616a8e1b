' Commits the end-of-day screen to the day's timesheet data and checks it before submission.
' SaveDayDetails addresses the current day as mtTimesheetStartDate plus miDayIndexBase14 days, and
' msDepartmentFilter decides which department entries receive the bookmark and notes.
' SaveDayDetails copies the staff bookmark, the sales grid's first row, the lock state and the
' notes into that day's DepartmentInfo entries. ValidateShiftSplits strips splits in unknown
' departments and rejects overlaps between filtered and unfiltered departments. ValidateAccruals
' adds accrued amounts to the timesheet and lets the user confirm or cancel the result.
Imports App
Imports MessageDialogs
Imports WelroDex.TimesheetUtilsv2_0
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

#Region " Submitting the end of day "

    ''' <summary>
    ''' Passing True for pbAllowConfirmationOfDay leaves DayIsConfirmed False. With no department
    ''' filter, the bookmark and notes are stored under the empty-string department key.
    ''' </summary>
    Private Sub SaveDayDetails(ByVal pbAllowConfirmationOfDay As Boolean, ByVal ptDate As Date)

        Dim sDept As String
        Dim iIndex As Integer
        Dim sStaffCode As String
        Dim lIndex As Integer
        Dim sDepartment As String
        Dim iAgencyStaffIndex As Integer
        Dim sCentralCostCentre As String
        Dim lNext As Single

        DayIsConfirmed = Not pbAllowConfirmationOfDay

        ' sDept is the first filtered department, or empty when no filter is set. Notes are stored
        ' only under this one key, even when several departments are filtered.
        sDept = ""
        If msDepartmentFilter.Count > 0 Then
            sDept = msDepartmentFilter(0)
        End If

        If mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts.Count > 0 Then

            ' Count is above zero here, so iIndex points at the day's last shift, and that shift's
            ' staff code is the fallback bookmark.
            iIndex = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts.Count - 1

            sStaffCode = ""
            If iIndex >= 0 Then
                sStaffCode = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts(iIndex).StaffCode
            End If

            ' The first roster strip's shift takes precedence over the last shift when it carries
            ' a non-empty staff code.
            If _rosterStrips(0).ShiftRef IsNot Nothing Then
                If Not String.IsNullOrEmpty(CStr(_rosterStrips(0).ShiftRef.StaffCode)) Then
                    sStaffCode = CStr(_rosterStrips(0).ShiftRef.StaffCode)
                End If
            End If

            ' Each filtered department gets the same bookmark staff code.
            If msDepartmentFilter.Count > 0 Then
                For lIndex = 0 To msDepartmentFilter.Count - 1
                    sDepartment = msDepartmentFilter(lIndex)
                    mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(sDepartment).Bookmark.StaffCode = sStaffCode
                Next lIndex
            Else
                mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(sDept).Bookmark.StaffCode = sStaffCode
            End If

        End If

        ' Each column of the sales grid holds one sales figure. Only row 0 is read, and the column
        ' header text names the department or cost centre that the figure belongs to.
        For iAgencyStaffIndex = 0 To grdSales.Columns.Count - 1

            sCentralCostCentre = grdSales.Columns(iAgencyStaffIndex).HeaderText

            ' A missing, empty or non-numeric cell leaves the figure at 0. For example, a blank
            ' cell stores ActualSales = 0 rather than keeping an earlier value.
            lNext = 0
            If grdSales.Rows(0).Cells(iAgencyStaffIndex).Value IsNot Nothing Then
                If grdSales.Rows(0).Cells(iAgencyStaffIndex).Value.ToString <> "" Then
                    ' Cell text that CSng cannot convert counts as 0.
                    If IsNumeric(grdSales.Rows(0).Cells(iAgencyStaffIndex).Value) Then
                        lNext = CSng(grdSales.Rows(0).Cells(iAgencyStaffIndex).Value)
                    End If
                End If
            End If

            ' The header is kept as the key only when cost centres are both used and forced, or
            ' when sales are kept by department at site level. Otherwise every column writes to
            ' the empty key, so the last column's value overwrites all the others.
            If Not _comodFiles.GarviDex.UseCostCentres OrElse Not _comodFiles.GarviDex.ForceSalesByCostCentre Then
                If Not _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                    sCentralCostCentre = ""
                End If
            End If

            ' With ShowXLottoFigures on, the last column is stored under a key looked up by index
            ' instead of under its header text.
            If iAgencyStaffIndex = grdSales.Columns.Count - 1 Then
                If _comodFiles.GarviDex.ShowXLottoFigures Then
                    sCentralCostCentre = CStr(GetObjectByIndex(189624))
                End If
            End If

            'Load the sales into the roster
            mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(sCentralCostCentre).ActualSales = lNext

        Next iAgencyStaffIndex

        ' The lock state comes from comparing the lock button's caption with a string-table
        ' message, so that caption must stay in step with SetDayLocked.
        SetDayLocked(btnLockDay.Text <> StringTable.StringTable.GetMessageText(619590))

        ' The replacement repeats until the searched text no longer appears in the notes. This
        ' catches occurrences that a single pass would leave or produce again.
        While InStr(txtNotes.Text, CStr(GetObjectByIndex(30732)), CompareMethod.Binary) > 0
            txtNotes.Text = txtNotes.Text.Replace(CStr(GetObjectByIndex(4824)), StringTable.StringTable.GetMessageText(12150)).Replace(CStr(GetObjectByIndex(30732)), CStr(GetObjectByIndex(12150)))
        End While

        While InStr(txtNotes.Text, StringTable.StringTable.GetMessageText(25286), CompareMethod.Binary) > 0
            txtNotes.Text = Strings.Replace(txtNotes.Text, CStr(GetObjectByIndex(25286)), CStr(GetObjectByIndex(4832)))
        End While

        ' The notes are saved only when GetTextBoxFlag returns False for the notes box.
        If Not GetTextBoxFlag(txtNotes) Then
            mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(sDept).Notes = txtNotes.Text
        End If

    End Sub

    ''' <summary>
    ''' Returns False at the first overlap found, after showing a message and running
    ''' RunPendingUpdate. True means every shift on pdtShift passed. Splits in unknown departments
    ''' are removed from the shift data as a side effect, even when validation later fails.
    ''' </summary>
    Private Function ValidateShiftSplits(ByVal pdtShift As Date) As Boolean
        Dim oActiveShift As Timesheet.Shift
        Dim lIndex As Integer
        Dim lEndIndex As Integer
        Dim lDateSplit As Integer
        Dim lDeptSplit As Integer
        Dim lCount As Integer
        Dim lStaffIndex As Integer
        Dim vDepartments As List(Of String)

        vDepartments = _comodFiles.GarviDex.GetAllDepartmentNames()

        lCount = mTimesheetAPIv2_0.Days(pdtShift).Shifts.Count - 1

        For lIndex = 0 To lCount

            oActiveShift = mTimesheetAPIv2_0.Days(pdtShift).Shifts(lIndex)

            ' Walking the splits backwards lets RemoveAt drop an entry without skipping any,
            ' because only already-visited indices shift down.
            For lDateSplit = oActiveShift.Splits.Count - 1 To 0 Step -1

                If Not vDepartments.Contains(oActiveShift.Splits(lDateSplit).Department) Then

                    oActiveShift.Splits.RemoveAt(lDateSplit)

                ElseIf Not msDepartmentFilter.Contains(oActiveShift.Splits(lDateSplit).Department) Then

                    ' A split outside the filter is compared with every other split that belongs
                    ' to a filtered department. For example, with filter {A}, a split in B is
                    ' checked against each split in A, and a non-zero OverlapMinutes result ends
                    ' validation.
                    lEndIndex = oActiveShift.Splits.Count - 1

                    For lDeptSplit = 0 To lEndIndex

                        If lDeptSplit <> lDateSplit Then

                            If msDepartmentFilter.Contains(oActiveShift.Splits(lDeptSplit).Department) Then

                                If WelroDex.TimesheetUtilsv2_0._Split.modAPISplit.OverlapMinutes(oActiveShift.Splits(lDateSplit), oActiveShift.Splits(lDeptSplit)) <> 0 Then

                                    ' The staff name for the message is found by looking up the
                                    ' shift's staff code in RosterHelpers.CurrentStaff.
                                    lStaffIndex = RosterHelpers.CurrentStaff.IndexOf(oActiveShift.StaffCode, False)

                                    MessageBoxCompat.ShowMessage(Me, RosterHelpers.CurrentStaff(lStaffIndex).FullName(False, True, False, False) & " is split for another department for " & oActiveShift.Splits(lDeptSplit).Department & " " _
                                            & _comodMain.ShortTime(oActiveShift.Splits(lDateSplit).StartTime, False) & " - " _
                                            & _comodMain.ShortTime(oActiveShift.Splits(lDateSplit).EndTime, False) & " under ", MsgBoxStyle.OkOnly, Nothing)

                                    RunPendingUpdate()

                                    Return False

                                End If

                            End If

                        End If

                    Next lDeptSplit

                End If

            Next lDateSplit

            oActiveShift = Nothing

        Next lIndex

        Return True

    End Function

    ''' <summary>
    ''' True means the timesheet may proceed. Having no pay group at mtTimesheetStartDate, or a site
    ''' that does not use accruals, skips the check entirely.
    ''' </summary>
    Private Function ValidateAccruals(ByVal ptTimesheet As Timesheet) As Boolean
        Dim objAccruals As clAccruals
        Dim objPayGroup As clGroups.clPayGroup
        Dim sLastTimesheetSave As String
        Dim sMessage As String
        Dim bResult As Boolean

        objPayGroup = _comodFiles.Groups.GetPayGroupAt(mtTimesheetStartDate)

        If objPayGroup Is Nothing Then
            Return True
        End If

        If _comodFiles.GarviDex.SiteDoesNotUseAccruals = True Then
            Return True
        End If

        'Get the Accruals
        objAccruals = GetAccrualBalancesAtStartDateOfRoster(Me, Cloud.Session.modSession.Username, Me.mtTimesheetStartDate, RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, True)

        ' AddAccruedAmountsInTimesheet fills these two strings. A non-empty sLastTimesheetSave
        ' signals a failed save, and sMessage describes what was accrued.
        sLastTimesheetSave = ""
        sMessage = ""

        AddAccruedAmountsInTimesheet(objAccruals, objPayGroup, RosterHelpers.CurrentStaff, ptTimesheet, mtTimesheetStartDate, miDayIndexBase14, sLastTimesheetSave, sMessage, msDepartmentFilter)

        If sLastTimesheetSave <> "" Then
            'save failed
            MessageBoxCompat.ShowMessage(Me, My.Resources.AccrualsNotSaved & sLastTimesheetSave, MsgBoxStyle.OkOnly, Nothing)
            bResult = False
        Else
            If sMessage = "" Then
                bResult = True
            Else
                ' Cancel is the default button, so the result is True only when the user
                ' explicitly presses OK.
                bResult = MessageBoxCompat.ShowMessage(Me, My.Resources.AccrualsSaved & sMessage & My.Resources.ClickOKToConfirmClickCancelToCancel, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.OK
            End If
        End If

        Return bResult

    End Function

#End Region

#Region " Sales Cost Centre row "

#End Region

End Class
End Namespace

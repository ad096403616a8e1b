' Writes the on-screen end-of-day entries back into the timesheet day found by start date plus day
' index, and checks two conditions before the day is committed. SaveDayDetails copies the bookmark
' staff code, per-column sales, lock state and notes into that day's department records.
' HasOverlappingSplits prunes splits for unknown departments and rejects the day when a split
' outside the department filter overlaps one inside it. ConfirmAccrualUpdate works out accruals
' for the timesheet and then blocks, asks or passes silently.
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmEndOfDay_API_Faster
    Inherits Form

    '==========================
    '== Properties & Methods ==
    '==========================

#Region "Declarations"

#End Region

    Private Sub SaveDayDetails(ByVal abUnconfirmed As Boolean, ByVal adDay As Date)
        Dim lsDepartmentName As String
        Dim liLastShiftIndex As Integer
        Dim lsStaffCode As String
        Dim lsBookmarkDepartment As String
        Dim lsColumnHeader As String
        Dim lrSales As Single

        ' Confirmation is the inverse of the flag, so passing True stores an unconfirmed day.
        DayIsConfirmed = Not abUnconfirmed

        lsDepartmentName = ""
        ' Notes are stored under the first filtered department, or under the empty key when no
        ' filter is set.
        If msDepartmentFilter.Count > 0 Then
            lsDepartmentName = msDepartmentFilter.Item(0)
        End If

        ' The bookmark is only touched when the day has shifts; otherwise the stored bookmark
        ' stays as it was.
        If mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts.Count > 0 Then
            liLastShiftIndex = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts.Count - 1
            lsStaffCode = ""
            If liLastShiftIndex >= 0 Then
                lsStaffCode = mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).Shifts(liLastShiftIndex).StaffCode
            End If

            'Bookmark on saving grid
            If _rosterStrips(0).ShiftRef IsNot Nothing Then
                ' A non-empty value read by name from the first roster strip's shift reference
                ' replaces the last shift's staff code as the bookmark.
                If Not String.IsNullOrEmpty(CStr(CallByName(_rosterStrips(0).ShiftRef, StringTable.StringTable.GetMessageText(67442), CallType.Get))) Then
                    lsStaffCode = CStr(CallByName(_rosterStrips(0).ShiftRef, StringTable.StringTable.GetMessageText(67442), CallType.Get))
                End If
            End If

            ' With a filter, every filtered department gets the same bookmark; without one, only
            ' the empty-key record is updated.
            If msDepartmentFilter.Count > 0 Then
                For liDeptIndex As Integer = 0 To msDepartmentFilter.Count - 1
                    lsBookmarkDepartment = msDepartmentFilter.Item(liDeptIndex)
                    mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(lsBookmarkDepartment).Bookmark.StaffCode = lsStaffCode
                Next
            Else
                mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(lsDepartmentName).Bookmark.StaffCode = lsStaffCode
            End If
        End If

        'Update the Sales
        For liSalesColumnIndex As Integer = 0 To grdSales.ColumnCount - 1
            lsColumnHeader = grdSales.Columns(liSalesColumnIndex).HeaderText

            'get the dollar amount from the first row
            lrSales = 0
            ' An empty or non-numeric first-row cell is saved as zero sales.
            If IsNumeric(grdSales.Rows(0).Cells(liSalesColumnIndex).Value) Then
                lrSales = CSng(grdSales.Rows(0).Cells(liSalesColumnIndex).Value)
            End If

            ' Headers act as department keys only when sales are forced by cost centre or the site
            ' records sales by department; otherwise columns share the empty key and each
            ' overwrites the one before, e.g. columns of 120 and 80 leave 80, unless the last
            ' column is renamed below.
            If _comodFiles.GarviDex.UseCostCentres = False OrElse _comodFiles.GarviDex.ForceSalesByCostCentre = False Then
                If _comodFiles.SiteSettings.SiteLevelSalesByDepartment = False Then
                    lsColumnHeader = ""
                End If
            End If

            ' When lotto figures are shown, the last column is stored under its own fixed key
            ' instead of its header, keeping it apart from the departmental sales.
            If liSalesColumnIndex = grdSales.ColumnCount - 1 Then
                If _comodFiles.GarviDex.ShowXLottoFigures = True Then
                    lsColumnHeader = StringTable.StringTable.GetMessageText(189624)
                End If
            End If

            mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(lsColumnHeader).ActualSales = lrSales
        Next

        ' The day counts as locked whenever the lock button's caption is anything other than this
        ' one message text.
        DayIsLocked = (btnLockDay.Text <> StringTable.StringTable.GetMessageText(619590))

        'Update The Notes
        If InStr(txtNotes.Text, vbCr) > 0 Then
            ' Carriage returns are turned into line feeds before the notes are stored.
            txtNotes.Text = txtNotes.Text.Replace(vbCr, vbLf)
        End If
        ' Replacement repeats until no occurrence remains, because a single Replace pass can leave
        ' new matches formed from the surrounding text.
        Do While InStr(txtNotes.Text, StringTable.StringTable.GetMessageText(25286)) > 0
            txtNotes.Text = txtNotes.Text.Replace(StringTable.StringTable.GetMessageText(25286), StringTable.StringTable.GetMessageText(4832))
        Loop

        ' The cleaned text is also left in the text box, since it was edited in place.
        mTimesheetAPIv2_0.Days(mtTimesheetStartDate.AddDays(miDayIndexBase14)).DepartmentInfo(lsDepartmentName).Notes = txtNotes.Text

    End Sub

    ''' <summary>
    ''' Returns False, after telling the user, as soon as a split in a department outside the filter
    ''' overlaps a split in a filtered department on the same shift; True means none was found.
    ''' While scanning, splits whose department is unknown are removed from the timesheet.
    ''' </summary>
    Private Function HasOverlappingSplits(ByVal adDate As Date) As Boolean
        Dim ShiftCounter As Integer
        Dim DayShift As Timesheet.Shift
        Dim ii As Integer
        Dim iFinish As Integer
        Dim iFinishJ As Integer
        Dim lbReturn As Boolean
        Dim GetAllDepartmentNames As List(Of String)
        Dim k As Integer
        Dim liStaffIndex As Integer

        GetAllDepartmentNames = _comodFiles.GarviDex.GetAllDepartmentNames()
        iFinish = mTimesheetAPIv2_0.Days(adDate).Shifts.Count - 1
        For ShiftCounter = 0 To iFinish
            DayShift = mTimesheetAPIv2_0.Days(adDate).Shifts(ShiftCounter)
            ' Walking the splits backwards lets RemoveAt drop the current one without shifting the
            ' indices still to visit.
            For ii = DayShift.Splits.Count - 1 To 0 Step -1
                If GetAllDepartmentNames.Contains(DayShift.Splits.Item(ii).Department) = False Then
                    DayShift.Splits.RemoveAt(ii)
                ElseIf msDepartmentFilter.Contains(DayShift.Splits.Item(ii).Department) = False Then
                    ' this department is not in the current range so check it against the splits that are
                    iFinishJ = DayShift.Splits.Count - 1
                    For k = 0 To iFinishJ
                        If k <> ii Then
                            If msDepartmentFilter.Contains(DayShift.Splits.Item(k).Department) Then
                                ' Any non-zero result from the overlap count is treated as a
                                ' clash.
                                If TimesheetUtilsv2_0._Split.modAPISplit.OverlapMinutes(DayShift.Splits.Item(ii), DayShift.Splits.Item(k)) <> 0 Then
                                    liStaffIndex = FindStaffIndex(App.RosterHelpers.CurrentStaff, DayShift.StaffCode, False)
                                    ' The message names the staff member, the filtered department
                                    ' and the times of the split outside the filter.
                                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, App.RosterHelpers.CurrentStaff(liStaffIndex).FullName(False, True, False, False) & " on " & DayShift.Splits.Item(k).Department & " from " & _comodMain.ShortTime(DayShift.Splits.Item(ii).StartTime, False) & " to " & _comodMain.ShortTime(DayShift.Splits.Item(ii).EndTime, False) & ".", MsgBoxStyle.OkOnly, Nothing)
                                    RunStaticAction()
                                    ' Returning here leaves the remaining splits and shifts
                                    ' unchecked and unpruned.
                                    lbReturn = False
                                    Return lbReturn
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            DayShift = Nothing
        Next

        lbReturn = True
        Return lbReturn
    End Function

    ''' <summary>
    ''' Returns True when saving may go on: the pay group has no accruals, the site does not use
    ''' them, there is nothing to report, or the user presses OK.
    ''' </summary>
    Private Function ConfirmAccrualUpdate(ByVal aTimesheet As Timesheet) As Boolean
        Dim lAccs As clAccruals
        Dim PayGroup As clGroups.clPayGroup
        Dim asSaveTo As String
        Dim asSaveThis As String

        PayGroup = _comodFiles.Groups.Item(BaseDate)

        'There are no accruals to update
        If PayGroup.UsesAccruals() = False Then Return True

        If _comodFiles.GarviDex.SiteDoesNotUseAccruals = True Then Return True

        ' Balances are taken at the roster start date so that this timesheet's amounts can be
        ' added on top.
        lAccs = modAccruals.GetAccrualBalancesAtStartDateOfRoster(Me, modSession.Username, BaseDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, True)

        asSaveTo = ""
        asSaveThis = ""

        ' Text left in asSaveTo blocks the save outright, while text left in asSaveThis is shown
        ' to the user for confirmation.
        modAccruals.AddAccruedAmountsInTimesheet(lAccs, PayGroup, App.RosterHelpers.CurrentStaff, aTimesheet, BaseDate, miDayIndexBase14, asSaveTo, asSaveThis, msDepartmentFilter)

        If asSaveTo <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(623630) & asSaveTo, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        If asSaveThis = "" Then Return True

        ' Cancel is the default button, so pressing Enter refuses the update.
        Return MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(623788) & asSaveThis & StringTable.StringTable.GetMessageText(623936), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.OK

    End Function

End Class
End Namespace

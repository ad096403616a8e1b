' Builds and shows a per-date calendar of staff availability restrictions, keeps the department
' checklist and the staff filter combo in step, prints the requests grid and sorts the
' availability list view. A checklist change rewrites _accessibleDepartments, and LoadStaffCombo
' then rebuilds cboFilter from those departments and refreshes the list. BuildAvailabilityCalendar
' reads the cboFilter selection to decide which entries go on the calendar. The calendar form is
' held in _calendarForm and reused until it is disposed.
Namespace WelroDex
Partial Public Class frmAvailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

    ''' <summary>
    ''' Walks every availability entry and expands each kept entry into one text line per day, keyed
    ''' by date. An entry is kept when its start or end date is today or later; days before today
    ''' within a kept entry are still added. For example, a Monday to Wednesday entry gives a
    ''' DateDiff of 2, so the loop visits three days.
    ''' </summary>
    Private Sub BuildAvailabilityCalendar(sender As System.Object, e As System.EventArgs)
        Dim theDates As SortedList(Of Date, List(Of String))
        Dim tmpDate As Date
        Dim theDaysOfWeek As List(Of String)
        Dim sd As Date
        Dim currAvail As clAvailability.Entry
        Dim theStaffCode As String
        Dim daysBetween As Integer
        Dim nextBlock As String
        Dim dayIdx As Integer
        Dim theStaffName As String
        Dim staffIdx As Integer

        ' A new calendar form is created only when none exists or the old one was closed, so
        ' repeated calls refresh one window.
        If _calendarForm Is Nothing OrElse _calendarForm.IsDisposed Then
            _calendarForm = New frmAvailabilityCalendar
        End If

        theDates = New SortedList(Of Date, List(Of String))
        tmpDate = Now.Date

        theDaysOfWeek = New List(Of String)
        ' Weekday names are stored in the system's first-day order, so positions 0 to 6 follow
        ' that order.
        For i As Integer = 1 To 7
            theDaysOfWeek.Add(WeekdayName(i, False, FirstDayOfWeek.System))
        Next

        _calendarForm._calMain._StartDate = tmpDate

        For move As Integer = 0 To _comodFiles.Avail.Count - 1
            currAvail = _comodFiles.Avail(move)

            theStaffCode = ""
            ' The filter is read for each entry, but its value is the same throughout the loop.
            ' Choosing the entry that LoadStaffCombo appends last clears the key, and every staff
            ' member is then included.
            If cboFilter(False) >= 0 Then
                theStaffCode = CStr(cboFilter.SelectedKey)
                If theStaffCode = CStr(LookupResource(750446)) Then
                    theStaffCode = ""
                End If
            End If

            If currAvail.StartDate.Date >= tmpDate Or currAvail.EndDate.Date >= tmpDate Then
                If theStaffCode = "" Or theStaffCode = currAvail.StaffCode Then
                    sd = currAvail.StartDate.Date
                    daysBetween = CInt(DateDiff(DateInterval.Day, currAvail.StartDate.Date, currAvail.EndDate.Date, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))

                    For dayCtr As Integer = 0 To daysBetween
                        nextBlock = ""
                        ' dayIdx is where sd's formatted weekday name sits in theDaysOfWeek, and
                        ' it is used to index currAvail for that day's setting.
                        dayIdx = theDaysOfWeek.IndexOf(Format(sd, CStr(LookupResource(219136))))
                        theStaffName = _comodMain.StaffName(App.RosterHelpers.CurrentStaff, False, False, currAvail.StaffCode, False, False, "", False).ToString()
                        staffIdx = IndexOfStaff(App.RosterHelpers.CurrentStaff, currAvail.StaffCode, True)

                        ' Days of terminated staff add nothing, not even an empty date key.
                        If Not App.RosterHelpers.CurrentStaff(staffIdx).IsTerminated Then
                            ' A date key is created before the type is checked, so a day whose
                            ' setting gives no text still shows up with an empty list.
                            If Not theDates.ContainsKey(sd.Date) Then
                                theDates.Add(sd.Date, New List(Of String))
                            End If

                            Select Case currAvail(dayIdx).AvailabilityType
                                Case modEnums.enmAvailTypes.ANY_TIME
                                    nextBlock = ""
                                Case modEnums.enmAvailTypes.NOT_AT_ALL
                                    nextBlock = CStr(LookupResource(751276))
                                Case modEnums.enmAvailTypes.BEFORE
                                    nextBlock = CStr(LookupResource(751328)) & CStr(FormatTimeText(currAvail(dayIdx).Span.StartTime)) & CStr(LookupResource(16844))
                                Case modEnums.enmAvailTypes.AFTER
                                    nextBlock = CStr(LookupResource(751310)) & CStr(FormatTimeText(currAvail(dayIdx).Span.StartTime)) & CStr(LookupResource(16844))
                                Case modEnums.enmAvailTypes.BETWEEN
                                    nextBlock = CStr(LookupResource(751348)) & CStr(FormatTimeText(currAvail(dayIdx).Span.StartTime)) & CStr(LookupResource(125730)) & CStr(FormatTimeText(currAvail(dayIdx).Span.EndTime)) & CStr(LookupResource(16844))
                                Case modEnums.enmAvailTypes.OUTSIDE
                                    nextBlock = CStr(LookupResource(751370)) & CStr(FormatTimeText(currAvail(dayIdx).Span.StartTime)) & CStr(LookupResource(125730)) & CStr(FormatTimeText(currAvail(dayIdx).Span.EndTime)) & CStr(LookupResource(16844))
                                Case Else
                                    nextBlock = ""
                            End Select

                            If nextBlock <> "" Then
                                ' Each line is prefixed with the staff name. An identical line
                                ' already present for the date is not added again.
                                nextBlock = theStaffName & CStr(LookupResource(4832)) & nextBlock
                                If Not theDates(sd.Date).Contains(nextBlock) Then
                                    theDates(sd.Date).Add(nextBlock)
                                End If
                            End If
                        End If

                        sd = sd.AddDays(1)
                    Next
                End If
            End If
        Next

        ' Cells are filled before Show, so a form that is already open displays the new data.
        _calendarForm.populateLeaveCells(theDates)
        _calendarForm.Show()
    End Sub

    ''' <summary>
    ''' Item 0 acts as a master toggle for items 1 onward. Other items rebuild
    ''' _accessibleDepartments from the checked items, leaving out the changed item and adding it
    ''' back only when it is being checked.
    ''' </summary>
    Private Sub OnStaffItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        Dim itemsTotal As Integer
        Dim checkCount As Integer
        Dim checkedTotal As Integer

        If e.Index = 0 Then
            ' The handler is detached while the other items are set, so those changes do not
            ' re-enter this method. CBool maps Unchecked to False and any other state to True.
            RemoveHandler UctComboboxChecklist1.ItemCheck, AddressOf OnStaffItemCheck
            itemsTotal = UctComboboxChecklist1.Items.Count - 1
            For item As Integer = 1 To itemsTotal
                UctComboboxChecklist1.SetItemChecked(item, CBool(e.NewValue))
            Next
            AddHandler UctComboboxChecklist1.ItemCheck, AddressOf OnStaffItemCheck

            _accessibleDepartments.Clear()
            ' Unchecking the master item leaves _accessibleDepartments empty.
            If e.NewValue = CheckState.Checked Then
                checkCount = UctComboboxChecklist1.CheckedItems.Count - 1
                For myIdx As Integer = 0 To checkCount
                    If Not _accessibleDepartments.Contains(CStr(UctComboboxChecklist1.CheckedItems(myIdx))) Then
                        _accessibleDepartments.Add(CStr(UctComboboxChecklist1.CheckedItems(myIdx)))
                    End If
                Next
            End If
        Else
            _accessibleDepartments.Clear()
            checkedTotal = UctComboboxChecklist1.CheckedItems.Count - 1
            For idx As Integer = 0 To checkedTotal
                ' CheckedItems may not yet reflect e.NewValue, so the changed item is judged by
                ' e.NewValue alone.
                If CStr(UctComboboxChecklist1.CheckedItems(idx)) <> CStr(UctComboboxChecklist1.Items(e.Index)) Then
                    If Not _accessibleDepartments.Contains(CStr(UctComboboxChecklist1.CheckedItems(idx))) Then
                        _accessibleDepartments.Add(CStr(UctComboboxChecklist1.CheckedItems(idx)))
                    End If
                End If
            Next

            If e.Index <> 0 AndAlso e.NewValue = CheckState.Checked Then
                If Not _accessibleDepartments.Contains(CStr(UctComboboxChecklist1.Items(e.Index))) Then
                    _accessibleDepartments.Add(CStr(UctComboboxChecklist1.Items(e.Index)))
                End If
            End If
        End If

        LoadStaffCombo()
    End Sub

    ''' <summary>
    ''' Lists non-terminated staff whose department passes IsDepartmentAccessible. It then appends
    ''' the catch-all entry, selects it and reloads the availability list. Any earlier staff
    ''' selection is therefore reset.
    ''' </summary>
    Private Sub LoadStaffCombo()
        cboFilter.Clear()

        For ctr As Integer = 0 To _currentStaff.Count - 1
            If Not _currentStaff(ctr).IsTerminated Then
                If IsDepartmentAccessible(_currentStaff(ctr).Code) Then
                    cboFilter.Add(_currentStaff(ctr).FullName(False, False, False, False), _currentStaff(ctr).FullName(False, False, False, False), _currentStaff(ctr).Code, False)
                End If
            End If
        Next

        cboFilter.Add(LookupResource(750446), CStr(LookupResource(750446)), StringTable.StringTable.GetMessageText(750446), False)
        cboFilter.SelectByKey(StringTable.StringTable.GetMessageText(750446), True, False)

        PopulateAvailabilityList()
    End Sub

    Private Sub OnRequestsViewChanged(sender As Object, e As System.EventArgs)
        ' The column is hidden only while clGridPrint prints and is shown again afterwards.
        grdRequests.Cols(StringTable.StringTable.GetMessageText(750984)).Visible = False
        Call New clGridPrint(grdRequests, App.RosterHelpers.DefaultSiteName & CStr(LookupResource(685884)), CStr(LookupResource(685938)), True, True, Nothing, _comodFiles.Colours.Standard.AlternateRowBackColour, 1, Integer.MaxValue, True, 0).Print()
        grdRequests.Cols(StringTable.StringTable.GetMessageText(750984)).Visible = True
    End Sub

    Private Sub OnRefreshClick(sender As Object, e As System.EventArgs)
        PopulateAvailabilityList()
    End Sub

    ''' <summary>
    ''' Sorts on column 1, descending when the ReverseAvailability option is on and ascending
    ''' otherwise.
    ''' </summary>
    Private Sub SortAvailabilityList()
        If _comodFiles.LocOpts.Control.ReverseAvailability Then
            _lvwAvailability.Sorting = SortOrder.Descending
            _lvwAvailability.ListViewItemSorter = New ListViewItemComparer(1, _lvwAvailability.Sorting)
        Else
            _lvwAvailability.Sorting = SortOrder.Ascending
            _lvwAvailability.ListViewItemSorter = New ListViewItemComparer(1, _lvwAvailability.Sorting)
        End If
        _lvwAvailability.Sort()
    End Sub

    ''' <summary>
    ''' Sorts ascending on column 3 when entry order is checked and on column 1 otherwise.
    ''' ReverseAvailability is not consulted here.
    ''' </summary>
    Private Sub ApplyListSorting(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If chkEntryOrder.Checked Then
            _lvwAvailability.Sorting = SortOrder.Ascending
            _lvwAvailability.ListViewItemSorter = New ListViewItemComparer(3, _lvwAvailability.Sorting)
        Else
            _lvwAvailability.Sorting = SortOrder.Ascending
            _lvwAvailability.ListViewItemSorter = New ListViewItemComparer(1, _lvwAvailability.Sorting)
        End If

        _lvwAvailability.Sort()
    End Sub
End Class
End Namespace

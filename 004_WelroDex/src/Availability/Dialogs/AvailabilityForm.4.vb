' Constructor for the availability dialog, which runs in one of three modes: adding an entry built
' from a type code and availability item, editing a copy of an existing entry, or starting a blank
' entry where staff can be picked. Every mode first sets default dates, builds the tabs and reads
' the staff list, and closes the form early when the staff read fails or no active staff remain.
' The entry modes fix the staff combo to one person and widen the day array to a fortnight, and
' all modes that finish end with the same radio, day-tab and busy-state refresh.
Imports C1.Win.C1Command
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace Availability.Dialogs
Partial Friend Class AvailabilityForm
    Inherits System.Windows.Forms.Form

    Private _busy As Boolean = False

    Private _pageTabsByName As New clUnSortedList(Of String, C1DockingTabPage)
    Private _pageTabsById As New clUnSortedList(Of Integer, C1DockingTabPage)

    Public IsCopyMode As Boolean = False
    ''' <summary>
    ''' Decides the default span set below: True gives start plus 6 days (one week), False would
    ''' give start plus 13 (two weeks).
    ''' </summary>
    Private IsStartDateLocked As Boolean = True

    Public WithEvents cboStaff As uctSortedCombo

    Public Sub New(ByRef aeditentry As AvailabilityUpdater, _
            adding As Boolean, _
            Optional ByVal userdata As Object = Nothing, _
            Optional ByVal sStaffCode As String = "", _
            Optional ByVal sType As String = "", _
            Optional ByVal mycode As ObsaTo.Core.AvailabilityItem = Nothing, _
            Optional ByRef lOut_rawEntry As clAvailability.Entry = Nothing _
            )

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        IsReadOnly = adding

        Dim dtWeekStart As Date = Now
        ' Weekday with a Monday-first week minus 1 gives 0 for Monday through 6 for Sunday, and
        ' the loop stops on the day before the configured starting weekday. Example: index 0 gives
        ' target 6, so a Wednesday advances to Sunday and the next line makes Monday the start.
        ' Start always lands 1 to 7 days after today.
        Do While Weekday(dtWeekStart, FirstDayOfWeek.Monday) - 1 <> (_comodFiles.GarviDex.StartingWeekDayIndex + 6) Mod 7
            dtWeekStart = dtWeekStart.AddDays(1)
        Loop

        dteStart.Value = dtWeekStart.AddDays(1)
        dteEnd.Value = dteStart.Value.AddDays(If(IsStartDateLocked, 6, 13))

        PopulateTabs()

        Dim oStaffList As New ObsaTo.Core.StaffList()
        Dim oStaff As New clStaff()

        ' On failure the constructor stops here and closes the form before any entry is loaded.
        If Not _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, "", oStaff, Nothing, oStaffList, False,
                           False, False, True, True, False, True, Nothing, False) Then
            Close()
            Return
        End If

        oStaff = DirectCast(ConvertStaffForPrinting(oStaffList), clStaff)

        _availabilityUpdater = aeditentry

        ' Only staff who are not terminated count; with none left there is nothing to assign
        ' availability to.
        If CountStaffEntries(oStaff) - oStaff.CountTerminated() = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(DecodeString(677764)), MsgBoxStyle.Exclamation, Nothing)
            Close()
            Return
        End If

        SetGroupBoxText(GetStaffGroup(Me), DecodeString(439140))

        _currentEntry = New clAvailability.Entry()

        If adding Then
            Text = CStr(DecodeString(677892))
            _pendingSelection = userdata

            ' Adding mode starts from an entry converted from the type code and item, not from the
            ' blank entry made just above.
            _currentEntry = DirectCast(ConvertAvailabilityEntry(CLng(sType), mycode), clAvailability.Entry)

            With _currentEntry
                Dim sStaff As String
                sStaff = _comodMain.StaffName(oStaff, False, _comodFiles.LocOpts.ShowSurnameLast, .StaffCode, False, False, "", False)

                ' The combo holds only this entry's staff member and is disabled, so the staff
                ' member cannot change.
                cboStaff.Add(sStaff, sStaff, .StaffCode, False)
                cboStaff.SelectFirstItem(False)
                cboStaff.Enabled = False

                dteStart.Value = .StartDate
                SetBusy(False)
                dteEnd.Value = .EndDate

                If .FortnightlyCycle Then
                    rdFortnight.Checked = True
                    rdWeekly.Checked = False
                Else
                    rdFortnight.Checked = False
                    rdWeekly.Checked = True
                End If
            End With

            ' ReDim to upper bound 13 gives 14 slots, one per fortnight day. Each second-week day
            ' is filled from the Clone of the day seven slots earlier, e.g. slot 9 from slot 2.
            If _currentEntry.rawDays.Length < 13 Then
                ReDim Preserve _currentEntry.rawDays(13)
                For iDay As Integer = 7 To 13
                    _currentEntry.rawDays(iDay) = _comodMain.Clone(Of clAvailability.clDay)(_currentEntry.rawDays(iDay - 7))
                Next
            End If

            ' Opens on the first day tab so the shown availability matches the selected tab.
            _tbDays.SelectedTab = _tbDays.TabPages(0)
            RefreshRosterTabs()
            ShowAvailability(_tbDays.TabPages(0))

        ElseIf lOut_rawEntry IsNot Nothing Then
            Text = CStr(DecodeString(677946))

            dteEnd.Value = lOut_rawEntry.EndDate
            dteStart.Value = lOut_rawEntry.StartDate

            ' A negative index means the entry's staff code is not in the list that was read.
            Dim iStaff As Integer = FindStaffIndex(oStaffList, lOut_rawEntry.StaffCode, True)

            If iStaff < 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(DecodeString(678012)), MsgBoxStyle.OkOnly, Nothing)
                Close()
                Return
            End If

            If modAPIStaffListItem.IsTerminated(oStaffList.Items(iStaff)) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(678082), MsgBoxStyle.OkOnly, Nothing)
                Close()
                Return
            End If

            Dim sListStaff As String = modAPIStaffListItem.FullName(modSession.Username, oStaffList.Items(iStaff),
                                False, False, _comodMain.UsingXero(False), IsPayrollMode(), False, False, False, False)

            ' This item keyed by the list id is added before the StaffCode-keyed one below, so
            ' SelectFirstItem picks it.
            cboStaff.Add(sListStaff, sListStaff, oStaffList.Items(iStaff).Mongo_Id, False)

            ' Edits are made on the result of _comodMain.Clone of the passed entry rather than on
            ' the passed object.
            _currentEntry = _comodMain.Clone(Of clAvailability.Entry)(lOut_rawEntry)

            With _currentEntry
                Dim sStaff As String
                sStaff = _comodMain.StaffName(oStaff, False, _comodFiles.LocOpts.ShowSurnameLast, .StaffCode, False, False, "", False)

                cboStaff.Add(sStaff, sStaff, .StaffCode, False)
                cboStaff.SelectFirstItem(False)
                cboStaff.Enabled = False

                dteStart.Value = .StartDate
                SetBusy(False)
                dteEnd.Value = .EndDate

                If .FortnightlyCycle Then
                    rdFortnight.Checked = True
                    rdWeekly.Checked = False
                Else
                    rdFortnight.Checked = False
                    rdWeekly.Checked = True
                End If
            End With

            ' Same fortnight widening as in adding mode: slots 7 to 13 are filled from slots 0 to
            ' 6.
            If _currentEntry.rawDays.Length < 13 Then
                ReDim Preserve _currentEntry.rawDays(13)
                For iDay As Integer = 7 To 13
                    _currentEntry.rawDays(iDay) = _comodMain.Clone(Of clAvailability.clDay)(_currentEntry.rawDays(iDay - 7))
                Next
            End If

            _tbDays.SelectedTab = _tbDays.TabPages(0)
            RefreshRosterTabs()
            ShowAvailability(_tbDays.TabPages(0))

        Else
            Text = CStr(DecodeString(678168))
            _pendingSelection = Nothing

            Dim myid As Integer = oStaffList.Items.Count - 1

            ' Offers only staff who are not terminated, keyed by their list id; the loop does
            ' nothing on an empty list.
            For SI As Integer = 0 To myid
                If Not modAPIStaffListItem.IsTerminated(oStaffList.Items(SI)) Then
                    Dim sStaff As String = modAPIStaffListItem.FullName(modSession.Username, oStaffList.Items(SI),
                                 False, False, _comodMain.UsingXero(False), IsPayrollMode(), False, False, False, False)

                    cboStaff.Add(sStaff, sStaff, oStaffList.Items(SI).Mongo_Id, False)
                End If
            Next

            ' A given staff code preselects by key; otherwise selection falls to position 0.
            If sStaffCode <> "" Then
                cboStaff.SelectByKey(sStaffCode, True, False)
            Else
                cboStaff(False) = 0
            End If

            ' A blank entry defaults to the first type and to the not-at-all option.
            cboType.SelectedIndex = 0
            _radNotAtAll.Checked = True
        End If

        ' Runs for every mode that got this far, after the dates, staff and radios are set.
        UpdateRadioColors()
        RefreshDayTabs()
        SetBusy(True)
    End Sub

End Class
End Namespace

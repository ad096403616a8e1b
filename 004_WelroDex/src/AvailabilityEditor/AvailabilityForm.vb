' Dialog for adding or editing one staff member's weekly availability, then handing the entry back
' to the calling DayViewState. The constructor picks a default start date, labels the seven day
' tabs and reads the staff list. When bIncludeTerminated is True it loads an existing entry and
' locks the staff choice; otherwise it lists staff who are not terminated. The OK handler saves
' the visible day, checks every tab's time span, copies staff and dates into _availabilityDays and
' passes it to _dayState.ExtUpdateAvailability. _dateSyncEnabled is held False whenever the code
' itself sets dteEnd.
Imports WelroDex
Imports ObsaTo.Core

Namespace AvailabilityEditor
Partial Friend Class AvailabilityForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays False through setup and while dteEnd is assigned in code; the constructor turns it on
    ''' only as its last step.
    ''' </summary>
    Private _dateSyncEnabled As Boolean = False
    ''' <summary>
    ''' Holds tab pages taken out of tbcDays; RebuildDayTabs puts each back at the index stored in
    ''' its Tag.
    ''' </summary>
    Private _dayTabs As New System.Windows.Forms.TabControl()
    Private _isUpdating As Boolean = False

#Region " Controls "

#End Region

#Region " constructor "

    Public Sub New(ByRef aCallingForm As DayViewState, _
                          ByVal bIncludeTerminated As Boolean, _
                          Optional ByVal vTag As Object = Nothing, _
                          Optional ByVal sDefaultStaffKey As String = "", _
                          Optional ByVal sDefaultStaffSurnameCommaFirstname As String = "", _
                          Optional ByVal oNewAvailabilityItem As AvailabilityItem = Nothing)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _hasChanges = bIncludeTerminated

        Dim dDate As Date
        Dim colStaff As StaffList
        Dim oStaff As clStaff
        Dim sStaffName As String
        Dim sName As String
        Dim iDayIndex As Integer
        Dim iStaffIndex As Integer

        ' Steps forward from today until the Monday-based index (Monday = 0) equals the day before
        ' the configured week start, then starts the next day. With StartingWeekDayIndex 0 the
        ' target is 6 (Sunday), so the start becomes the coming Monday. If today is already the
        ' target day, it does not advance.
        dDate = Now()
        While Weekday(dDate, FirstDayOfWeek.Monday) - 1 <> (_comodFiles.GarviDex.StartingWeekDayIndex + 6) Mod 7
            dDate = dDate.AddDays(1)
        End While
        ' Assigning dteStart fires OnStartDateChanged, which sets dteEnd six days later and
        ' rebuilds the tabs.
        Me.dteStart.Value = dDate.AddDays(1)

        For iDayIndex = 0 To 6
            Me.tbcDays.TabPages(iDayIndex).Text = _comodMain.GetWeekdayNameFromGarviDexDayIndex(iDayIndex, False)
            ' RebuildDayTabs reads this Tag to restore each page's position.
            Me.tbcDays.TabPages(iDayIndex).Tag = iDayIndex
        Next

        '--- READ STAFF FILE ---
        colStaff = New StaffList()
        oStaff = New clStaff()
        ' If reading fails, the form closes and the rest of the setup is skipped.
        If _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, "", oStaff, Nothing, colStaff, False, False, False, True, True, False, True, Nothing, False) = False Then
            Me.Close()
            Exit Sub
        End If
        oStaff = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(colStaff)

        _dayState = aCallingForm

        ' When every entry is terminated or the list is empty, there is no one to choose, so a
        ' warning is shown and the dialog closes.
        If GetEntryCount(oStaff) - oStaff.CountTerminated() = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(677764), MsgBoxStyle.Exclamation, Nothing)
            Close()
            Exit Sub
        End If

        grpStaff.Text = StringTable.StringTable.GetMessageText(439140)
        _availabilityDays = New clAvailability.Entry()

        If bIncludeTerminated Then
            Me.Text = StringTable.StringTable.GetMessageText(751934)
            _currentTag = vTag

            Dim aTag As frmAvailability.clsTag
            aTag = CType(vTag, frmAvailability.clsTag)

            ' In edit mode the entry is built from oNewAvailabilityItem, and the staff id is read
            ' as a number from sDefaultStaffSurnameCommaFirstname.
            _availabilityDays = CType(ConvertAvailabilityEntry(CLng(sDefaultStaffSurnameCommaFirstname), oNewAvailabilityItem), clAvailability.Entry)

            With _availabilityDays
                sStaffName = _comodMain.StaffName(oStaff, False, _comodFiles.LocOpts.ShowSurnameLast, .StaffCode, False, False, "", False)
                cboStaff.Add(sStaffName, sStaffName, .StaffCode, False)
                Me.cboStaff.SelectFirstItem(False)
                cboStaff.Enabled = False
                ' Setting dteStart here re-enables sync through OnStartDateChanged and resets
                ' dteEnd to start plus six, so sync is cleared again before the stored EndDate is
                ' written.
                Me.dteStart.Value = .StartDate
                _dateSyncEnabled = False
                Me.dteEnd.Value = .EndDate
            End With

            LoadDay()
        Else
            Me.Text = StringTable.StringTable.GetMessageText(678168)
            _currentTag = Nothing

            ' Add mode lists only staff who are not terminated, each keyed by its Mongo_Id, which
            ' later becomes StaffCode.
            For iStaffIndex = 0 To colStaff.Items.Count - 1
                If Not IsStaffTerminated(colStaff.Items(iStaffIndex)) Then
                    sName = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(WelroDex.Cloud.Session.modSession.Username, colStaff.Items(iStaffIndex), _
                        False, False, _comodMain.UsingXero(False), IsPayrollMode(), False, False, False, False)

                    cboStaff.Add(sName, sName, colStaff.Items(iStaffIndex).Mongo_Id, False)
                End If
            Next

            Me.cboStaff.SelectByKey(sDefaultStaffKey, True, False)
            ' New entries default to the first availability type with "not at all" checked.
            CType(GetTypeComboBox(Me), System.Windows.Forms.ComboBox).SelectedIndex = 0
            Me._radNotAtAll.Checked = True
        End If

        UpdateButtonColours()
        RefreshDayLabels2()
        ' Enabled last so the date assignments made during setup are not treated as user edits.
        _dateSyncEnabled = True
    End Sub

#End Region

#Region " OK button "

    Private Sub SaveAvailabilityClick(objSender As Object, objEventArgs As System.EventArgs) Handles btnOK.Click
        Dim iWeekdayNumber As Integer
        Dim iHigh As Integer
        Dim oAvail As clAvailability.clDay

        ' Commits the open tab's edits first, so the check below sees current values.
        SaveDayAvailability()

        iHigh = Me.tbcDays.TabCount - 1
        For iWeekdayNumber = 0 To iHigh
            oAvail = _availabilityDays(iWeekdayNumber)
            ' Only BETWEEN and OUTSIDE carry a time span. A span such as 17:00 to 09:00 is
            ' rejected with a message naming the day, and the dialog stays open.
            If oAvail.AvailabilityType = modEnums.enmAvailTypes.BETWEEN OrElse oAvail.AvailabilityType = modEnums.enmAvailTypes.OUTSIDE Then
                If oAvail.Span.StartTime > oAvail.Span.EndTime Then
                    WelroDex.MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(678216) & _comodMain.GetWeekdayNameFromGarviDexDayIndex(iWeekdayNumber, False) & StringTable.StringTable.GetMessageText(678296), StringTable.StringTable.GetMessageText(676450))
                    Exit Sub
                End If
            End If
            oAvail = Nothing
        Next

        'Update the new entry with the start and end dates
        With _availabilityDays
            ' The selected key, which is the Mongo_Id in add mode, becomes StaffCode.
            .StaffCode = CStr(Me.cboStaff.SelectedKey)
            .StartDate = Me.dteStart.Value
            .EndDate = Me.dteEnd.Value
        End With

        ' _currentTag is Nothing in add mode, so both branches pass the same value in that case.
        If _currentTag Is Nothing Then
            _dayState.ExtUpdateAvailability(_availabilityDays, Nothing)
        Else
            _dayState.ExtUpdateAvailability(_availabilityDays, _currentTag)
        End If
        Me.Close()
    End Sub

#End Region

#Region " day availability text "
    ''' <summary>
    ''' Returns the label and sets c through ByRef: BETWEEN is green, NOT_AT_ALL is red, and every
    ''' other type, OUTSIDE included, is orange.
    ''' </summary>
    Private Function GetAvailabilityLabel(ByVal Availability As modEnums.enmAvailTypes, ByRef c As System.Drawing.Color) As String
        Dim sAvailability As String

        Select Case Availability
            Case modEnums.enmAvailTypes.BETWEEN
                c = Color.Green
                sAvailability = StringTable.StringTable.GetMessageText(23304)

            Case modEnums.enmAvailTypes.NOT_AT_ALL
                c = Color.Red
                sAvailability = StringTable.StringTable.GetMessageText(23166)

            Case Else
                c = Color.Orange
                sAvailability = StringTable.StringTable.GetMessageText(595628)

        End Select
        Return sAvailability
    End Function

#End Region

#Region " Start date "
    Private Sub OnPeriodChanged(objSender As Object, objEventArgs As System.EventArgs)
        ' Closes without saving anything.
        Me.Close()
    End Sub

    Private Sub OnStartDateChanged(objSender As Object, objEventArgs As System.EventArgs) Handles dteStart.ValueChanged
        ' Forces a one-week span, so a start on the 3rd gives an end on the 9th; sync is off while
        ' this assignment happens.
        _dateSyncEnabled = False
        Me.dteEnd.Value = Me.dteStart.Value.AddDays(6)
        _dateSyncEnabled = True
        RebuildDayTabs()
    End Sub

    Private Sub RebuildDayTabs()
        Dim iPage As Integer
        Dim iDay As Integer
        Dim iIndex As Integer

        ' Nothing was removed, so nothing needs restoring.
        If _dayTabs.TabPages.Count <= 0 Then Exit Sub

        ' Walks the stored pages from last to first, inserting each at its Tag index and rewriting
        ' the Tag.
        For iPage = _dayTabs.TabPages.Count - 1 To 0 Step -1
            iIndex = CInt(_dayTabs.TabPages(iPage).Tag)
            Me.tbcDays.TabPages.Insert(iIndex, _dayTabs.TabPages(iPage))
            Me.tbcDays.TabPages(iIndex).Tag = iIndex
        Next

        For iDay = 0 To 6
            ' Makes visible the seven controls whose names are a message-table prefix followed by
            ' the day number 0 to 6.
            Me.Controls(StringTable.StringTable.GetMessageText(751970) & CStr(iDay)).Visible = True
        Next
    End Sub

#End Region

    Friend Shared Function ConvertAvailabilityEntry(ByVal StaffId As Long, ByVal item As Object) As Object
        ' Forwards to the shared routine of Availability.Dialogs.AvailabilityForm; the same holds
        ' for the next two helpers.
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertAvailabilityEntry(StaffId, item)
    End Function

    Friend Shared Function IsPayrollMode() As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsPayrollMode()
    End Function

    Friend Shared Function IsStaffTerminated(ByVal item As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsStaffTerminated(item)
    End Function

    Friend Shared Function GetTypeComboBox(ByVal target As Object) As Object
        ' The target must be an AvailabilityForm, or DirectCast throws.
        Return DirectCast(target, AvailabilityForm).cboType
    End Function

    Friend Shared Function GetEntryCount(ByVal list As Object) As Integer
        ' The list must implement ICollection; it is used here to count staff entries.
        Return DirectCast(list, ICollection).Count
    End Function
End Class
End Namespace

' Edits the holiday list for one area and saves it back through _comodSerialise. In bureau mode (a
' centralised payroll bureau exists and this location is not it), area holidays are shown greyed
' beside this location's own holidays, and only the local ones can be deleted or saved. On first
' show, both sets are read and each entry is wrapped in a HolidayRow kept in _holidays. Add,
' download, delete and the hide checkbox change _holidays and then call PopulateList, which sorts
' it newest-first and redraws the list view. OK reads the list view rows, not _holidays, so every
' change must be followed by PopulateList.
Option Explicit On
Imports ObsaTo
Imports ObsaTo.Core
Namespace WelroDex
Partial Public Class frmPubHols
    ''' <summary>
    ''' ExtCreatePubHol turns each value into at most one day part; FULL_DAY adds none.
    ''' </summary>
    Public Enum HolidayType
        FULL_DAY
        PART_DAY_BEFORE_TIME ' ends at time1
        PART_DAY_AFTER_TIME ' starts at time1
        PART_DAY_BETWEEN_TIMES 'starts at time1, ends at time2
    End Enum

    ''' <summary>
    ''' Local is True for rows from the location list and False for area rows; PopulateList and
    ''' btnDelete_Click use it in bureau mode.
    ''' </summary>
    Private Class HolidayRow
        Public Entry As clPubHols.Entry
        Public Local As Boolean
        Public Sub New()
        End Sub
        Public Sub New(ByVal Entry As clPubHols.Entry, ByVal Local As Boolean)
            Me.Entry = Entry
            Me.Local = Local
        End Sub

    End Class

    Private _AreaName As String
    Private blnIsDirty As Boolean = False
    ''' <summary>
    ''' PopulateList sorts this list in place, so its order matches the list view's rows whenever no
    ''' row is hidden.
    ''' </summary>
    Private _holidays As New List(Of HolidayRow)
    ''' <summary>
    ''' These four objects are passed to the read calls in Form_Load; FillApiPubHols clears and
    ''' refills the full-day object of the matching pair just before each write in btnOK_Click.
    ''' </summary>
    Private m_area_pubhols_dayparts As ObsaTo.Core.PubHols
    Private m_area_pubhols_fulldays As ObsaTo.Core.PubHols
    Private m_loc_pubhols_dayparts As ObsaTo.Core.PubHols
    Private m_loc_pubhols_fulldays As ObsaTo.Core.PubHols

    ''' <summary>
    ''' _AreaName stays unset here, so the area read and the write both get no area name.
    ''' </summary>
    Protected Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal AreaName As String)
        InitializeComponent()

        _AreaName = AreaName
        ' An empty area name keeps the generic title; the Return skips the area-specific title.
        If _AreaName = "" Then
            Me.Text = "Holidays"
            Return
        End If

        Me.Text = "Area Holidays - " & _AreaName

    End Sub

    ''' <summary>
    ''' Despite its name, this handles Shown, so it runs once the form is first displayed; a failed
    ''' read closes the form before anything is listed.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If

        If _comodSerialise.ReadPubHolsAPI2_0(Me, _AreaName, m_area_pubhols_dayparts, m_area_pubhols_fulldays, True) = False Then
            Me.Close()
            Exit Sub
        End If

        ' Bureau mode also loads local holidays, hides Download and leaves Delete disabled until a
        ' non-grey row is selected.
        If _comodFiles.GarviDex.CentralisedPayrollBureau = True AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
            If _comodSerialise.ReadLocHolsAPI2_0(Me, m_loc_pubhols_dayparts, m_loc_pubhols_fulldays, True) = False Then
                Me.Close()
                Exit Sub
            End If

            btnDownload.Visible = False
            btnDelete.Enabled = False
            chkHideAll.Visible = True
            grpKey.Visible = True
        Else
            ' Outside bureau mode LocHols is replaced with an empty list, so only area holidays
            ' are loaded below.
            _comodFiles.LocHols = New clPubHols
            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                Me.Size = New System.Drawing.Size(400, 381)
            End If
        End If

        _comodFiles.PubHols.Sort(False)
        _comodFiles.LocHols.Sort(False)

        For i As Integer = 0 To _comodFiles.PubHols.Count - 1
            Dim x As New HolidayRow
            x.Local = False
            x.Entry = _comodFiles.PubHols(i)
            _holidays.Add(x)
        Next

        For j As Integer = 0 To _comodFiles.LocHols.Count - 1
            Dim x As New HolidayRow
            x.Local = True
            x.Entry = _comodFiles.LocHols(j)
            _holidays.Add(x)
        Next

        PopulateList(_holidays)
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub PopulateList(ByVal rows As List(Of HolidayRow))
        lvwPubHols.Items.Clear()
        ' Newest first: with 1 Jan and 25 Dec of one year, 25 Dec becomes row 0. btnAdd_Click and
        ' btnOK_Click rely on row 0 holding the latest date.
        rows.Sort(Function(x, y) y.Entry.DateValue.CompareTo(x.Entry.DateValue))

        For i As Integer = 0 To rows.Count - 1
            ' When the checkbox is ticked, only local rows are drawn, so list indexes no longer
            ' match _holidays indexes.
            If Me.chkHideAll.Checked = False OrElse rows(i).Local = True Then
                Dim tmp As String = rows(i).Entry.DateValue.ToLongDateString
                ' Only the first day part is described, and only its hours are tested. For
                ' example, 09:00–13:00 gives " (09:00 - 13:00)", 00:00–13:00 gives " (Before
                ' 13:00)", and 14:00–24:00 gives " (After 14:00)". A start of 00:30 counts as a
                ' midnight start.
                If rows(i).Entry.rawDayParts.Count > 0 Then
                    If rows(i).Entry.rawDayParts(0).StartTime.Hour <> 0 AndAlso rows(i).Entry.rawDayParts(0).EndTime.Hour <> 24 Then
                        tmp = tmp & " (" & Format(rows(i).Entry.rawDayParts(0).StartTime.ToDate(Now, False), "HH:mm") & " - " & Format(rows(i).Entry.rawDayParts(0).EndTime.ToDate(Now, False), "HH:mm") & ")"
                    ElseIf rows(i).Entry.rawDayParts(0).StartTime.Hour <> 0 Then
                        tmp = tmp & " (After " & Format(rows(i).Entry.rawDayParts(0).StartTime.ToDate(Now, False), "HH:mm") & ")"
                    ElseIf rows(i).Entry.rawDayParts(0).EndTime.Hour <> 24 Then
                        tmp = tmp & " (Before " & Format(rows(i).Entry.rawDayParts(0).EndTime.ToDate(Now, False), "HH:mm") & ")"
                    End If
                End If
                Dim li As ListViewItem = lvwPubHols.Items.Add(tmp)

                ' Grey is the only marker of area rows: delete, OK, FillApiPubHols and the
                ' selection handler all test BackColor = Color.Gray.
                If _comodFiles.GarviDex.CentralisedPayrollBureau = True AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False AndAlso rows(i).Local = False Then
                    li.BackColor = Color.Gray
                    li.ForeColor = Color.White
                End If
                ' The Tag holds the same Entry object as the HolidayRow, which lets IndexOfPubHol
                ' match rows by reference.
                li.Tag = rows(i).Entry
            End If
        Next i


    End Sub

    ''' <summary>
    ''' The add dialog opens on the latest listed date, or today if the list is empty. In capture
    ''' mode this form must really be a frmNewLookSettingsPublicHolidays, or the DirectCast throws.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim frm As frmPubHolsAdd
        If lvwPubHols.Items.Count = 0 Then
            If AppSettings.ControlHelpers.CaptureInProgress Then
                frm = New frmNewLookPubHolsAdd(DirectCast(CObj(Me), frmNewLookSettingsPublicHolidays), Now())
            Else
                frm = New frmPubHolsAdd(Me, Now())
            End If
        ElseIf AppSettings.ControlHelpers.CaptureInProgress Then
            frm = New frmNewLookPubHolsAdd(DirectCast(CObj(Me), frmNewLookSettingsPublicHolidays), CType(lvwPubHols.Items(0).Tag, clPubHols.Entry).DateValue)
        Else
            frm = New frmPubHolsAdd(Me, CType(lvwPubHols.Items(0).Tag, clPubHols.Entry).DateValue)
        End If
        frm.ShowDialog(Me)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim i As Integer
        Dim found As Integer
        If lvwPubHols.SelectedIndices.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No Holiday selected." & vbCrLf & vbCrLf & "Cannot Delete." & vbCrLf, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Delete " & IIf(lvwPubHols.SelectedIndices.Count = 1, "the ", "all ") & lvwPubHols.SelectedIndices.Count & " selected holiday" & IIf(lvwPubHols.SelectedIndices.Count = 1, "", "s") & "?", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.OK Then
            ' The loop runs backwards so each RemoveAt only shifts entries that have already been
            ' checked.
            For i = lvwPubHols.Items.Count - 1 To 0 Step -1
                If _comodFiles.GarviDex.CentralisedPayrollBureau = True AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
                    'Company holidays are shown in grey and cannot be deleted here
                    If lvwPubHols.Items.Item(i).BackColor = Color.Gray Then Continue For

                    ' In bureau mode rows may be hidden, so the entry is located by reference
                    ' instead of by list index.
                    If lvwPubHols.Items.Item(i).Selected Then
                        found = IndexOfPubHol(CType(lvwPubHols.Items.Item(i).Tag, clPubHols.Entry))
                        If found <> -1 Then
                            _holidays.RemoveAt(found)
                        End If
                    End If
                ElseIf _holidays(i).Entry.DateValue = CType(lvwPubHols.Items(i).Tag, clPubHols.Entry).DateValue Then
                    If lvwPubHols.Items.Item(i).Selected Then
                        _holidays.RemoveAt(i)
                    End If
                End If
            Next
        End If

        ' The list is redrawn even when the user cancels the confirmation.
        PopulateList(_holidays)
    End Sub

    ''' <summary>
    ''' Builds one holiday from the given type and times. For example, PART_DAY_AFTER_TIME with
    ''' Time1 14:30 gives the period 14:30–24:00, shown as "(After 14:30)". Time2 is used only for
    ''' PART_DAY_BETWEEN_TIMES.
    ''' </summary>
    Public Sub ExtCreatePubHol(ByVal ForDate As DateTime, ByVal Type As HolidayType, ByVal Time1 As DateTime, ByVal Time2 As DateTime)

        Dim nPubHol As New clPubHols.Entry
        nPubHol.DateValue = ForDate
        Dim dayParts As List(Of clPeriod) = New List(Of clPeriod)

        Select Case Type
            Case HolidayType.PART_DAY_BEFORE_TIME
                dayParts.Add(New clPeriod(0, 0, Time1.Hour, Time1.Minute))
                nPubHol.SetDayParts(dayParts)
            Case HolidayType.PART_DAY_AFTER_TIME
                dayParts.Add(New clPeriod(Time1.Hour, Time1.Minute, 24, 0))
                nPubHol.SetDayParts(dayParts)
            Case HolidayType.PART_DAY_BETWEEN_TIMES
                dayParts.Add(New clPeriod(Time1.Hour, Time1.Minute, Time2.Hour, Time2.Minute))
                nPubHol.SetDayParts(dayParts)
            Case Else
        End Select

        Dim e As New HolidayRow

        'Changed so that new holidays are always local if they are not payroll bureau
        e.Local = (_comodFiles.GarviDex.CentralisedPayrollBureau = True AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False)
        e.Entry = nPubHol

        ' The new row is appended, and PopulateList then sorts it into date order.
        _holidays.Add(e)
        PopulateList(_holidays)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' In bureau mode, only non-grey rows are cloned into LocHols and written as location holidays,
    ''' then pushed to the portal if this site uses it. Otherwise every row goes to PubHols.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If _comodFiles.GarviDex.CentralisedPayrollBureau = True AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
            _comodFiles.LocHols.Clear()
            For i As Integer = 0 To lvwPubHols.Items.Count - 1
                If lvwPubHols.Items(i).BackColor = Color.Gray Then
                    Continue For
                End If
                _comodFiles.LocHols.Add(_comodMain.Clone(lvwPubHols.Items(i).Tag))
            Next

            FillApiPubHols(True, m_loc_pubhols_fulldays)
            _comodSerialise.WriteLocHolsAPI2_0(Me, True, m_loc_pubhols_dayparts, m_loc_pubhols_fulldays, True)

            If modSportal.SiteUsingPortal(modSportal.SiteCodeForSportal) Then
                modSportal.Send_PublicHolidaysToSportal(modSportal.SiteCodeForSportal, Cloud.Session.modSession.DisableChangesToDataOnServer)
            End If
        Else
            ' Saving is refused when the list is empty or its first row, which is the latest date
            ' after the sort, is before today.
            If lvwPubHols.Items.Count = 0 OrElse CType(lvwPubHols.Items(0).Tag, clPubHols.Entry).DateValue < Now.Date Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "The Portal is not enabled for this site.", MsgBoxStyle.Exclamation, Nothing)
                Exit Sub
            End If

            ' The area list is rebuilt from clones of every listed row, so later edits to the Tag
            ' objects do not reach the saved list.
            _comodFiles.PubHols.Clear()
            For j As Integer = 0 To lvwPubHols.Items.Count - 1
                _comodFiles.PubHols.Add(_comodMain.Clone(lvwPubHols.Items(j).Tag))
            Next

            FillApiPubHols(False, m_area_pubhols_fulldays)
            _comodSerialise.WritePubHolsAPI2_0(Me, False, _AreaName, m_area_pubhols_dayparts, m_area_pubhols_fulldays, True)

            If modSportal.SiteUsingPortal(modSportal.SiteCodeForSportal) Then
                modSportal.Send_PublicHolidaysToSportal(modSportal.SiteCodeForSportal, Cloud.Session.modSession.DisableChangesToDataOnServer)
            End If
        End If

        Me.Close()


    End Sub

    ''' <summary>
    ''' Each listed entry's day parts are copied by hour and minute into new Period objects, filed
    ''' under the entry's date. An entry with no day parts adds nothing. For example, 24 Dec with
    ''' 00:00–13:00 adds one Period 0:00–13:00 under 24 Dec.
    ''' </summary>
    Private Sub FillApiPubHols(ByVal skipGreyItems As Boolean, ByRef target As ObsaTo.Core.PubHols)
        Dim listIndex, rawIndex As Integer
        Dim lastIndex, lastRawIndex As Integer
        Dim rawDayParts As List(Of clPeriod)
        Dim pubhol As clPubHols.Entry
        Dim pubholDayPart As ObsaTo.Core.Period

        ' Clearing first means target holds only the current rows and never leftovers from the
        ' read.
        target.Items.Clear()
        lastIndex = lvwPubHols.Items.Count - 1

        For listIndex = 0 To lastIndex
            If skipGreyItems = True Then
                If lvwPubHols.Items(listIndex).BackColor = Color.Gray Then
                    Continue For
                End If
            End If

            pubhol = CType(lvwPubHols.Items(listIndex).Tag, clPubHols.Entry)
            rawDayParts = pubhol.rawGetDaysParts
            lastRawIndex = rawDayParts.Count - 1

            rawIndex = 0
            While rawIndex <= lastRawIndex
                pubholDayPart = New ObsaTo.Core.Period
                With pubholDayPart
                    .StartTime.Hour = rawDayParts(rawIndex).StartTime.Hour
                    .StartTime.Minute = rawDayParts(rawIndex).StartTime.Minute
                    .EndTime.Hour = rawDayParts(rawIndex).EndTime.Hour
                    .EndTime.Minute = rawDayParts(rawIndex).EndTime.Minute
                End With

                target.Items(pubhol.DateValue.Date).Items.Add(pubholDayPart)
                rawIndex += 1
            End While
            pubhol = Nothing
        Next
    End Sub

    ''' <summary>
    ''' A completed download replaces every row with non-local rows; cancelling keeps the list. The
    ''' button is hidden in bureau mode, so this runs only outside it.
    ''' </summary>
    Private Sub btnDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        Dim i As Integer
        Dim lastIndex As Integer
        Dim retDlg As frmPubHolsDownload

        If AppSettings.ControlHelpers.CaptureInProgress Then
            retDlg = New frmNewLookPubHolsDownload(_AreaName)
        Else
            retDlg = New frmPubHolsDownload(_AreaName)
        End If
        retDlg.ShowDialog(Me)

        If retDlg.retCancelled = True Then
            Exit Sub
        End If

        _holidays.Clear()
        lastIndex = retDlg.retPH.Count - 1
        For i = 0 To lastIndex
            _holidays.Add(New HolidayRow(retDlg.retPH(i), False))
        Next i
        PopulateList(_holidays)
    End Sub

    ''' <summary>
    ''' Every row is cloned, grey ones included, into a new sorted clPubHols that shares no entries
    ''' with the list view.
    ''' </summary>
    Private Function GetPubHolsFromList() As clPubHols
        Dim lastIndex As Integer
        Dim listIndex As Integer

        GetPubHolsFromList = New clPubHols
        lastIndex = lvwPubHols.Items.Count - 1

        For listIndex = 0 To lastIndex
            GetPubHolsFromList.Add(_comodMain.Clone(CType(lvwPubHols.Items(listIndex).Tag, clPubHols.Entry)))
        Next
        GetPubHolsFromList.Sort(False)
    End Function

    ''' <summary>
    ''' Only the first selected item decides whether Delete is enabled, and clearing the selection
    ''' leaves the button as it was.
    ''' </summary>
    Private Sub lvwPubHols_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwPubHols.SelectedIndexChanged
        If lvwPubHols.SelectedItems.Count > 0 Then
            If lvwPubHols.SelectedItems(0).BackColor <> Color.Gray Then
                btnDelete.Enabled = True
            Else
                btnDelete.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redrawing applies or removes the local-only filter.
    ''' </summary>
    Private Sub chkHideAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHideAll.CheckedChanged
        PopulateList(_holidays)
    End Sub

    ''' <summary>
    ''' Uses Is on the day-part lists, so a match means the very same entry object, not just an
    ''' equal date. Returns -1 when nothing matches, and btnDelete_Click then skips the removal.
    ''' </summary>
    Function IndexOfPubHol(ByVal PubHol As clPubHols.Entry) As Integer
        Dim lastIndex As Integer
        Dim listIndex As Integer
        Dim found As Integer

        found = -1
        lastIndex = _holidays.Count - 1

        For listIndex = 0 To lastIndex
            If _holidays.Item(listIndex).Entry.rawDayParts Is PubHol.rawDayParts Then
                found = listIndex
                Exit For
            End If
        Next
        Return found
    End Function
End Class
End Namespace

' Moves the start dates of existing rosters by a chosen number of days, and rebuilds each shifted
' roster from the day rows of the rosters around it. Changing the first date picker calls
' GetRosterDates, which loads the roster file list into mFiles and keeps in mRosterDates the
' recent or upcoming start dates whose weekday matches the second picker. The OK button measures
' the offset from the earliest kept date to the first picker. It then copies rows day by day into
' new rosters and writes only those whose start date has no file yet. mRosterDates stays Nothing
' until the first picker changes, so OK reports an error before then.
Namespace WelroDex
Public Class frmChangeRosterDates

    ''' <summary>
    ''' Filled by ReadStaff on load and passed, with mStaffList, to every ReadRoster call.
    ''' </summary>
    Private mStaff As clStaff = Nothing
    Private mStaffList As ObsaTo.Core.StaffList

    ''' <summary>
    ''' Candidate start dates from GetRosterDates; Nothing until the first picker changes.
    ''' </summary>
    Private mRosterDates As List(Of Date)
    ''' <summary>
    ''' Roster file dates as text, shared between GetRosterDates and the OK handler. The OK handler
    ''' checks it so that rosters which already exist are not written over.
    ''' </summary>
    Private mFiles As List(Of String)

    Private Sub frmChangeRosterDates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim frm As System.Windows.Forms.Form = Me

        ' If staff or departments cannot be read, the load stops early and the form is shown
        ' without skinning.
        If ReadStaff(Nothing, _comodMain.gbUsingSiteLevelDepartments, False, Cloud.Session.modSession.Username, mStaff, mStaffList, Nothing, False, True, True, True, True, False, False, Nothing, False) = False Then
            Exit Sub
        End If

        If ReadDepartments(Nothing, False, False, True) = False Then
            Exit Sub
        End If

        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)

    End Sub

    Private Function GetRosterDates() As List(Of Date)

        Dim rv As List(Of Date) = New List(Of Date)
        Dim dtToday As DateTime

        mFiles = GetRosterFileDates(Nothing, App.RosterHelpers.RosterDate, App.RosterHelpers.IsLocked, False, False, True, Cloud.Session.modSession.enumStatus.All, True, False, Nothing)

        dtToday = Now
        ' Truncating to midnight makes a period that starts today count as current.
        dtToday = New Date(dtToday.Year, dtToday.Month, dtToday.Day)

        For i As Integer = 0 To mFiles.Count - 1

            Dim dtStart As Date = CDate(mFiles(i))
            Dim dtEnd As Date = CDate(mFiles(i)).AddDays(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))

            ' Current period: kept when its weekday matches the second picker.
            If dtToday >= dtStart And dtToday < dtEnd Then

                If dtStart.DayOfWeek = DateTimePicker2.Value.DayOfWeek Then
                    rv.Add(dtStart)
                End If

            ElseIf dtToday > dtStart Then

                ' Past period: kept only when it started less than two periods ago. Weekly, a
                ' start 10 days back gives 10 < 14 and stays, while one 14 days back is dropped.
                If CInt((dtToday - dtStart).TotalDays) < IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) * 2 Then

                    If dtStart.DayOfWeek = DateTimePicker2.Value.DayOfWeek Then
                        rv.Add(dtStart)
                    End If

                End If

            Else

                ' Future periods are kept whenever the weekday matches.
                If dtStart.DayOfWeek = DateTimePicker2.Value.DayOfWeek Then
                    rv.Add(dtStart)
                End If

            End If

        Next

        Return rv

    End Function

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        mRosterDates = GetRosterDates()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim lstEndDates As List(Of Date)
        Dim dtFirst As Date
        Dim dtNow As Date
        Dim dtToday As Date
        Dim iOffset As Integer
        Dim dtNewDate As Date
        Dim sDates As String
        Dim oNewRoster, oCurrent, oPrevious, oNext, oSource, oExtra As clRoster
        Dim dtNewStart, dtExtraStart As Date

        If mRosterDates Is Nothing Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If mRosterDates.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' Sorting makes index 0 the earliest start and lets i-1 and i+1 below refer to the
        ' neighbouring rosters.
        mRosterDates.Sort()

        lstEndDates = New List(Of Date)

        If MessageBox.Show(Me, "" & DateTimePicker1.Value.Date.ToString("") & "" & If(_comodFiles.GarviDex.FortnightlyRoster, "", "") & "", "Change Roster End Date", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        dtFirst = mRosterDates(0).Date
        dtNow = Now
        dtToday = New Date(dtNow.Year, dtNow.Month, dtNow.Day)

        ' When the earliest roster has already started within the last two periods, the offset is
        ' measured from the period after it. Fortnightly, with the first start 5 days ago, dtFirst
        ' moves to 9 days ahead.
        If dtToday > dtFirst Then
            If CInt((dtToday - dtFirst).TotalDays) < IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) * 2 Then
                dtFirst = dtFirst.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
            End If
        End If

        iOffset = CInt(DateDiff(DateInterval.Day, dtFirst.Date, DateTimePicker1.Value.Date))

        ' Shifts of more than 14 days either way are refused.
        If Math.Abs(iOffset) > 14 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        For i As Integer = 0 To mRosterDates.Count - 1

            ' Only rosters whose last day falls on or after the chosen date are affected. The
            ' writing loop below repeats this same test.
            If mRosterDates(i).AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)).Date >= DateTimePicker1.Value.Date Then

                dtNewDate = mRosterDates(i).AddDays(iOffset)

                ' Collects shifted dates that clash with an existing file. Those dates are listed
                ' for confirmation and later skipped rather than overwritten.
                If mFiles.Contains(dtNewDate.ToString("")) Then
                    lstEndDates.Add(CDate(dtNewDate.ToString("")))
                End If

            End If

        Next

        If lstEndDates.Count > 0 Then

            sDates = ""

            For i As Integer = 0 To lstEndDates.Count - 1

                If sDates <> "" Then
                    sDates &= ""
                End If

                sDates &= lstEndDates(i).Date.ToString("")

            Next

            If MessageBox.Show(Me, "The following Staff will have their roster end dated Fortnightlies on " & sDates, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If

        End If

        For i As Integer = 0 To mRosterDates.Count - 1

            If mRosterDates(i).AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)).Date >= DateTimePicker1.Value.Date Then

                oNewRoster = New clRoster
                oCurrent = New clRoster
                oPrevious = New clRoster
                oNext = New clRoster

                ' A failed read of the current roster stops the whole run, and any rosters already
                ' written stay in place. Neighbour reads ignore failure, so an unread neighbour
                ' stays a blank clRoster.
                If ReadRoster(Nothing, mRosterDates(i), mStaff, mStaffList, Nothing, Nothing, Nothing, Nothing, oCurrent, False, True, False, True, True, False) = False Then
                    Exit Sub
                End If

                If i + 1 <= mRosterDates.Count - 1 Then
                    ReadRoster(Nothing, mRosterDates(i + 1), mStaff, mStaffList, Nothing, Nothing, Nothing, Nothing, oNext, False, True, False, True, True, False)
                End If

                If i <> 0 Then
                    ReadRoster(Nothing, mRosterDates(i - 1), mStaff, mStaffList, Nothing, Nothing, Nothing, Nothing, oPrevious, False, True, False, True, True, False)
                End If

                dtNewStart = mRosterDates(i).AddDays(iOffset)
                oNewRoster.RosterStartDate = dtNewStart

                For iDay As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

                    oSource = oCurrent

                    ' Days before the current period come from the previous roster, and days past
                    ' its last index come from the next one.
                    If iOffset + iDay < 0 Then
                        oSource = oPrevious
                    End If

                    If iOffset + iDay > If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                        oSource = oNext
                    End If

                    For iSourceDay As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

                        ' Days are matched by calendar date rather than by index, so a neighbour
                        ' that is not exactly one period away, or was not read, leaves the day
                        ' empty. Weekly with offset -3, new day 0 falls on day 4 of a previous
                        ' roster that started 7 days earlier.
                        If oSource.RosterStartDate.AddDays(iSourceDay) = dtNewStart.AddDays(iDay) Then

                            For iRow As Integer = 0 To oSource.Days(iSourceDay).Rows.Count - 1
                                oNewRoster.Days(iDay).Rows.Add(oSource.Days(iSourceDay).Rows(iRow), False)
                            Next

                            Exit For

                        End If

                    Next

                Next

                ' Skipped when a file already exists at the new start.
                If mFiles.Contains(dtNewStart.ToString("")) = False Then
                    WriteRoster(Me, dtNewStart, Nothing, Nothing, False, _comodFiles.StaffAPI, Nothing, Nothing, oNewRoster, True, True, True)
                End If

                If i = mRosterDates.Count - 1 Then

                    oExtra = New clRoster

                    ' Only the last roster can leave days uncovered at its end, and that happens
                    ' when the shift moves the start earlier. Weekly with offset -3 from start S,
                    ' the new roster ends at S+3. An extra roster from S+4 then takes S+4 to S+6
                    ' from the current one and leaves its remaining days empty.
                    If mRosterDates(i).AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)).Date > dtNewStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)) Then

                        dtExtraStart = dtNewStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))

                        For iExtraDay As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

                            For iCurrentDay As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

                                If oCurrent.RosterStartDate.AddDays(iCurrentDay) = dtExtraStart.AddDays(iExtraDay) Then

                                    For iExtraRow As Integer = 0 To oCurrent.Days(iCurrentDay).Rows.Count - 1
                                        oExtra.Days(iExtraDay).Rows.Add(oCurrent.Days(iCurrentDay).Rows(iExtraRow), False)
                                    Next

                                    Exit For

                                End If

                            Next

                        Next

                        ' As with the shifted roster, the extra one is written only where no file
                        ' exists for its start date.
                        If mFiles.Contains(dtExtraStart.ToString("")) = False Then
                            WriteRoster(Me, dtExtraStart, Nothing, Nothing, False, _comodFiles.StaffAPI, Nothing, Nothing, oExtra, True, True, True)
                        End If

                    End If

                End If

            End If

        Next

        ' Reports success to the caller once every affected roster has been processed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

End Class
End Namespace

' Reloads the POS sales total for the displayed day into the first cell of the sales grid, and
' maps left clicks on a day's clock strip to a clock time to split. ReloadSales first builds a
' system name for the configured POS interface type. When department sales are enabled and the
' interface supports them, it hands off to LoadSalesbyDepartment. Otherwise it loads the total for
' BaseDate plus _dayOffset, writes it back only when it differs, and sets mbChanged.
' HandleClockMouseDown passes the chosen strip, clock index and date to ClockTimeToSplit, using
' one of two clock-time sets.
Namespace WelroDex
Partial Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    Private Sub ReloadSales()
        Dim lsSystemName As String
        Dim lePAYS As enmSalesType
        Dim lrGridTotal As Single
        Dim lrNewTotal As Single
        Dim laDailySales() As Double
        Dim laReloadedSales() As Double

        Try
            ' Sets a fallback name so that interface types with no matching Case still give the
            ' confirmation prompt a system name.
            lsSystemName = StringTable.StringTable.GetMessageText(188930) ' default

            lePAYS = _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType

            Select Case lePAYS
                Case enmSalesType.RALDEREX
                    lsSystemName = LookupById(188930)
                Case enmSalesType.Z_SOFTWARE
                    lsSystemName = LookupById(188946)
                Case enmSalesType.BRIDATO_API
                    lsSystemName = LookupById(188970)
                Case enmSalesType.BLUIZE
                    lsSystemName = StringTable.StringTable.GetMessageText(188998)
                Case enmSalesType.MYOB
                    lsSystemName = LookupById(149172)
                Case enmSalesType.Z_SOFTWARE Or enmSalesType.MYOB, enmSalesType.BRIDATO_API Or enmSalesType.MYOB
                Case enmSalesType.DOSHII
                    lsSystemName = LookupById(189014)
                Case enmSalesType.LOTS
                    lsSystemName = LookupById(624888)
                Case enmSalesType.HANDL
                    lsSystemName = StringTable.StringTable.GetMessageText(189050)
            End Select

            ' Either the GarviDex setting or the site-level setting turns this on, but the
            ' hand-off also needs the current sales source to support the interface type; if not,
            ' it falls through to the single-total reload.
            If _comodFiles.GarviDex.SeparateSalesByDepartment OrElse _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                If App.RosterHelpers.CurrentSales.SupportsSalesByDeptartment(_comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType) Then
                    LoadSalesbyDepartment()
                    Return
                End If
            End If

            lrGridTotal = 0
            ' A blank or non-numeric cell makes CSng throw; the failure is swallowed and the total
            ' stays 0, so the reload runs without asking for confirmation.
            Try
                lrGridTotal = CSng(GetSalesGrid(Me).Rows(0).Cells(0).Value)
            Catch exRead As Exception
            End Try

            ' Starting from the grid value means that choosing No at the prompt leaves both totals
            ' equal, so the grid is not touched.
            lrNewTotal = lrGridTotal

            If lrGridTotal <> 0 Then
                ' a total is already entered, so ask before replacing it
                If MessageBox.modMessageBox.Show(Me, LookupById(624908) &
                                                 lsSystemName & LookupById(4832) &
                                                 If(_comodFiles.SiteSettings.UseSales, LookupById(191182), LookupById(622112)) &
                                                 LookupById(624972) &
                                                 If(_comodFiles.SiteSettings.UseSales, LookupById(191182), LookupById(622112)) &
                                                 StringTable.StringTable.GetMessageText(625044), LookupById(143256), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then

                    laReloadedSales = LoadSalesForDay(App.RosterHelpers.CurrentSales, _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType, BaseDate.AddDays(_dayOffset), 0)

                    ' A Nothing result counts as no sales, so a total already in the grid is
                    ' replaced by 0.
                    If laReloadedSales Is Nothing Then
                        lrNewTotal = 0
                    Else
                        lrNewTotal = CSng(laReloadedSales(0))
                    End If
                End If
            Else
                laDailySales = LoadSalesForDay(App.RosterHelpers.CurrentSales, _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType, BaseDate.AddDays(_dayOffset), 0)

                If laDailySales Is Nothing Then
                    lrNewTotal = 0
                Else
                    lrNewTotal = CSng(laDailySales(0))
                End If
            End If

            ' totals are the same.. don't update
            If Not Math.Round(lrNewTotal, 4) = Math.Round(lrGridTotal, 4) Then
                ' Both sides are rounded to four places before comparing, so float noise does not
                ' count as a change; for example, 125.5 against a loaded 125.50004 compares equal
                ' and nothing is written.
                GetSalesGrid(Me).Rows(0).Cells(0).Value = Math.Round(lrNewTotal, 4)
                mbChanged = True
            End If

            grdSales.Refresh()
            Return
        Catch ex As Exception
            ' Any failure in the reload is reported to the user and then emailed with the
            ' exception text and session username; a failure to send the mail is swallowed so it
            ' cannot escape the handler.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(625084), MsgBoxStyle.OkOnly, Nothing)
            Try
                modSportal.SendEmailViaCloud(StringTable.StringTable.GetMessageText(6004), LookupById(12578), LookupById(625254) & Cloud.Session.modSession.Username, ex.ToString(), Nothing)
            Catch exMail As Exception
            End Try
        End Try
        Return
    End Sub

    Public Sub btnReloadSales_Click(sender As Object, e As EventArgs)
        ReloadSales()
    End Sub

    Private Sub HandleClockMouseDown(sender As Object, e As MouseEventArgs)
        Dim lsSelectedDate As String
        Dim iro As RosterStripAPIv2_0
        Dim lnClockIndex As Integer
        Dim lnDayIndex As Integer
        Dim loControl As Control

        ' Clicks do nothing unless SnapPaid is enabled and the left button is used.
        If Not _comodFiles.SiteSettings.SnapPaid Then Exit Sub
        If e.Button <> MouseButtons.Left Then Exit Sub

        lsSelectedDate = ""
        iro = Nothing

        ' Check for mouse over a day's strip
        For lnDayIndex = 0 To SHIFT_SELECTOR_COUNT - 1
            loControl = GetTimesPanel(Me).Controls(LookupById(236304) & CStr(lnDayIndex))

            ' A strip is picked when Y lies in the 36-pixel band from its bottom edge inclusive;
            ' for a bottom of 200, Y from 200 to 236 matches. The first day that matches wins.
            If e.Y >= GetControlBottom(loControl) Then
                If e.Y <= GetControlBottom(loControl) + 36 Then
                    lsSelectedDate = CStr(ClockLabels(lnDayIndex).Tag)
                    iro = GetTimesPanel(Me).Controls(LookupById(236304) & lnDayIndex.ToString())
                    Exit For
                End If
            End If

            loControl = Nothing
        Next lnDayIndex

        If iro Is Nothing Then Exit Sub

        ' X is shifted left by 120 before the strip is asked which clock it is over; -1 means no
        ' clock and the click is ignored.
        lnClockIndex = iro.PointIsOverClockIndex(e.X - 120)
        If lnClockIndex = -1 Then Exit Sub

        ' A fortnightly timesheet with a day index above 6 uses ClockTimesAlternate; every other
        ' case uses _clockTimes.
        If IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) AndAlso miDayIndexBase14 > 6 Then
            ClockTimeToSplit(lsSelectedDate, lnClockIndex, iro, ClockTimesAlternate)
        Else
            ClockTimeToSplit(lsSelectedDate, lnClockIndex, iro, _clockTimes)
        End If
    End Sub

End Class
End Namespace

' Reloads one day's sales total from the configured point-of-sale interface into the sales grid,
' and turns left clicks just below a shift row in the times panel into clock times applied to
' split shifts. The reload picks an interface label for its prompt, then either hands off to
' department-level loading or compares the first grid cell with a freshly loaded value. It asks
' before replacing a non-zero figure, and marks the form changed only when the rounded value
' differs. Failures show a message and are emailed with the exception text and user name.
Imports WelroDex.modEnums

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form

    '===========================================================================================

    Private Sub ReloadSalesData()
        Dim psGridSales As Single, psSales As Single
        Dim pnInterfaceType As enmSalesType
        Dim padSales() As Double, padNewSales() As Double
        Try
            ' Default label, kept when the interface type matches none of the cases below.
            Dim pcInterface As String = CStr(GetObjectByIndex(188930))

            pnInterfaceType = _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType
            Select Case pnInterfaceType
                Case enmSalesType.RALDEREX
                    pcInterface = StringTable.StringTable.GetMessageText(188930)
                Case enmSalesType.Z_SOFTWARE
                    pcInterface = CStr(GetObjectByIndex(188946))
                Case enmSalesType.BRIDATO_API
                    pcInterface = CStr(GetObjectByIndex(188970))
                Case enmSalesType.BLUIZE
                    pcInterface = CStr(GetObjectByIndex(188998))
                Case enmSalesType.MYOB
                    pcInterface = StringTable.StringTable.GetMessageText(149172)
                Case enmSalesType.DOSHII
                    pcInterface = StringTable.StringTable.GetMessageText(189014)
                Case enmSalesType.LOTS
                    pcInterface = CStr(GetObjectByIndex(624888))
                Case enmSalesType.HANDL
                    pcInterface = CStr(GetObjectByIndex(189050))
            End Select

            ' Department loading needs both a department setting and interface support; the early
            ' return leaves the single-total grid untouched.
            If _comodFiles.GarviDex.SeparateSalesByDepartment OrElse _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
                If App.RosterHelpers.CurrentSales.SupportsSalesByDeptartment(_comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType) Then
                    LoadSalesbyDepartment()
                    Return
                End If
            End If

            psGridSales = 0
            ' A missing, empty or non-numeric first cell leaves psGridSales at 0, which takes the
            ' no-prompt branch below.
            Try
                psGridSales = CSng(grdSales.Rows(0).Cells(0).Value)
            Catch
            End Try
            ' Starting from the grid value means a "No" answer leaves psSales equal, so the
            ' comparison below writes nothing.
            psSales = psGridSales

            ' A non-zero figure is already present, so the user must confirm before it is
            ' replaced.
            If psGridSales <> 0 Then
                If MessageBox.modMessageBox.Show(Me, CStr(GetObjectByIndex(624908)) & pcInterface & CStr(GetObjectByIndex(4832)) & _
                        If(_comodFiles.SiteSettings.UseSales, StringTable.StringTable.GetMessageText(191182), CStr(GetObjectByIndex(622112))) & _
                        StringTable.StringTable.GetMessageText(624972) & _
                        If(_comodFiles.SiteSettings.UseSales, StringTable.StringTable.GetMessageText(191182), CStr(GetObjectByIndex(622112))) & _
                        StringTable.StringTable.GetMessageText(625044), _
                        CStr(GetObjectByIndex(143256)), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                    ' Loads for BaseDate plus the current day offset; only element 0 of the
                    ' returned array is used, and Nothing counts as zero sales.
                    padNewSales = DirectCast(uctSales.LoadSalesForDay(App.RosterHelpers.CurrentSales, _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType, BaseDate.AddDays(_currentDayIndex), 0), Double())
                    If padNewSales IsNot Nothing Then
                        psSales = CSng(padNewSales(0))
                    Else
                        psSales = 0
                    End If
                End If
            Else
                padSales = DirectCast(uctSales.LoadSalesForDay(App.RosterHelpers.CurrentSales, _comodFiles.GlobalSettings.POSInterfaceSettings.PosInterfaceType, BaseDate.AddDays(_currentDayIndex), 0), Double())
                If padSales IsNot Nothing Then
                    psSales = CSng(padSales(0))
                Else
                    psSales = 0
                End If
            End If

            ' Compares at four decimals, so a loaded 1234.5 against a grid 1234.5 writes nothing
            ' and leaves mbChanged as it was, while a loaded 0 replacing 1234.5 is written and
            ' flags a change.
            If Math.Round(psSales, 4) <> Math.Round(psGridSales, 4) Then
                grdSales.Rows(0).Cells(0).Value = Math.Round(psSales, 4)
                mbChanged = True
            End If
            grdSales.Refresh()

        Catch ex As Exception
            ' Any failure, including grid access, is shown to the user and then emailed; a failed
            ' email is swallowed so the handler does not raise.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(625084), MsgBoxStyle.OkOnly, Nothing)
            Try
                modSportal.SendEmailViaCloud(StringTable.StringTable.GetMessageText(6004), StringTable.StringTable.GetMessageText(12578), CStr(GetObjectByIndex(625254)) & Cloud.Session.modSession.Username, ex.ToString(), Nothing)
            Catch exMail As Exception
            End Try
        End Try
    End Sub 'ReloadSalesData

    ''' <summary>
    ''' Delegates to ReloadSalesData.
    ''' </summary>
    Public Sub btnReloadSales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ReloadSalesData()
    End Sub 'btnReloadSales_Click

    Private Sub HandleTimesMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim pcSection As String
        Dim pnSelectedControlNo As Integer
        Dim poShift As RosterStripAPIv2_0
        Dim poCntrl As Control
        Dim I As Integer

        ' Clicks are ignored entirely unless the SnapPaid site setting is on.
        If Not _comodFiles.SiteSettings.SnapPaid Then
            Return
        End If

        If e.Button = MouseButtons.Left Then

            pcSection = ""
            poShift = Nothing
            ' Takes the first shift control whose bottom edge lies up to 36 pixels above the
            ' click, so Bottom 100 matches Y from 100 to 136; each control named shift0 to
            ' shift(SHIFT_SELECTOR_COUNT - 1) is expected in the panel.
            For I = 0 To SHIFT_SELECTOR_COUNT - 1
                poCntrl = _pnlTimes.Controls("shift" & CStr(I))
                If e.Y >= poCntrl.Bottom Then
                    If e.Y <= poCntrl.Bottom + 36 Then
                        ' The section key comes from the Tag of the header label with the same
                        ' index.
                        pcSection = CStr(HeaderLabels(I).Tag)
                        poShift = _pnlTimes.Controls("shift" & I.ToString())
                        Exit For
                    End If
                End If
                poCntrl = Nothing
            Next

            If poShift IsNot Nothing Then
                ' The X position is shifted left by 120 before hit-testing clocks; -1 means no
                ' clock was hit.
                pnSelectedControlNo = poShift.PointIsOverClockIndex(e.X - 120)
                If pnSelectedControlNo <> -1 Then
                    If IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate) Then
                        ' In a fortnightly timesheet, day indexes above 6 use _clockTimes and
                        ' return so the default times are not also applied; all other days use
                        ' _defaultClockTimes.
                        If miDayIndexBase14 > 6 Then
                            ApplyClockTimeToSplits(pcSection, pnSelectedControlNo, poShift, _clockTimes)
                            Return
                        End If
                    End If
                    ApplyClockTimeToSplits(pcSection, pnSelectedControlNo, poShift, _defaultClockTimes)
                End If
            End If
        End If
    End Sub 'HandleTimesMouseDown

End Class 'frmEndOfDay_API
End Namespace

' Drives a payroll export form. It decides for each payroll format whether an output-path button
' is shown, picks a default week-ending date when the form loads, and rebuilds the store list
' whenever the ending date changes. On a date change the chosen weekday is checked against the set
' of week-ending days, which holds the global one plus any site overrides. The sites whose week
' and fortnight match are then listed, checked, with each site index kept in the item's Tag. Each
' listed site is then resolved to its own name or its main site's name, and both name lists go to
' UpdateStoreStatus. Weekday indices throughout run from 0 = Monday to 6 = Sunday, computed as
' Weekday(date, Monday) - 1.
Namespace WelroDex
Partial Public Class frmPayroll_API

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a payroll format to whether the output-path button should appear. Any format not named
    ''' here falls to Case Else and hides the button.
    ''' </summary>
    Protected Function ShowOutputPathButton(ByVal PayrollFormat As modEnums.enmPayrollFormat) As Boolean
        Select Case PayrollFormat
            Case modEnums.enmPayrollFormat.ADP_PAYFORCE
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.DATAPAY
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.RECKON
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.SYBIZ
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.SYMPAC
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.RECKON_ONE
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.MYOB_CLOUD
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.MYOB_TEXT_FILE
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.TALDETEC
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.ROCKFAST
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.NORVOTOR
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.ACCENTIS
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.PAY_FOCUS
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.COMPANION_SOFTWARE
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.HR3_TEXT_FILE
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.PAYS_ONLINE
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.WAGEEASY
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.MICROPAY_DRALATOR
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.MYOB_ACE
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.E_PAYROLL_CSV
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.PAY_SAUCE_CSV
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.IPAYROLL
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.MYOB_IMS
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.SMARTLY
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.RECKON_IIF_FILE
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.MYOB_EXO
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.FLAREHR
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.SMOOTHPAY
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.ASCENDER
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.INFINET_CLOUD
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.CLOCK_ON
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.HR3
                ShowOutputPathButton = True
            Case modEnums.enmPayrollFormat.PAYTEK
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.MICROSOFT_NAV
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.SAPPHIRE_ONE
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.REDCAT
                ShowOutputPathButton = False
            Case modEnums.enmPayrollFormat.PAY_PACK
                ShowOutputPathButton = False
            Case Else
                ShowOutputPathButton = False
        End Select
    End Function

    ''' <summary>
    ''' Load handler. It skins the form, records session details, sets the accruals button and week
    ''' label, and then sets the default ending date. Setting that date is what triggers the first
    ''' store-list build.
    ''' </summary>
    Private Sub LoadForm(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The designer also runs load code. Leaving here keeps session and settings lookups from
        ' running at design time.
        If Me.DesignMode Then
            Exit Sub
        End If

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        ' The export prefix is the logged-in session username.
        _centralExportPrefix = Cloud.Session.modSession.Username

        ' Administrator status is granted only when the session username matches one of a fixed
        ' set of names.
        _isAdministrator = (Cloud.Session.modSession.Username = "support.user1" OrElse Cloud.Session.modSession.Username = "support.user2" OrElse Cloud.Session.modSession.Username = "support.user3")

        InitialiseButtons()

        ' Uses the pay group in effect right now, so the accruals button reflects the current
        ' group rather than the selected week.
        Dim objGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)

        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            btnPrintStaffAccruals.Visible = objGroup.UsesAccruals()
        End If

        ' Only weekly timesheets change this label. Fortnightly setups keep the label text set
        ' elsewhere.
        If Not _comodFiles.GarviDex.FortnightlyTimesheet Then
            lblWeekFN.Text = "End Week"
        End If

        Dim dtmEndingOn As Date = Now

        ' Walks back from today to the most recent last day of the week, which is the day before
        ' the start day. For example, with StartingWeekDayIndex 2 (Wednesday), (2+6) Mod 7 = 1, so
        ' the loop stops on the latest Tuesday. If today is already that day, the loop does not
        ' step at all.
        While (Weekday(dtmEndingOn, FirstDayOfWeek.Monday) - 1) <> ((_comodFiles.GarviDex.StartingWeekDayIndex + 6) Mod 7)
            dtmEndingOn = dtmEndingOn.AddDays(-1)
        End While

        ' Assigning the picker value raises dtpEndingOn_ValueChanged when the value actually
        ' changes, and that handler fills the store list.
        dtpEndingOn.Value = dtmEndingOn

    End Sub

    Private Sub CloseForm(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks every store in the list. Each Checked assignment can raise the list view's item-check
    ''' events.
    ''' </summary>
    Private Sub SelectAllStores(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lngStore As Integer = 0

        For lngStore = 0 To lvwStores.Items.Count - 1
            lvwStores.Items.Item(lngStore).Checked = True
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every store. It mirrors SelectAllStores but is wired through a Handles clause.
    ''' </summary>
    Private Sub DeselectAllStores(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelNone.Click
        Dim lngLastStore As Integer = 0, lngStore As Integer = 0

        lngLastStore = lvwStores.Items.Count - 1

        For lngStore = 0 To lngLastStore
            lvwStores.Items.Item(lngStore).Checked = False
        Next lngStore
    End Sub

    ''' <summary>
    ''' Rebuilds the store list for the picked ending date. The list is cleared first, so an invalid
    ''' weekday leaves it empty.
    ''' </summary>
    Public Sub dtpEndingOn_ValueChanged(sender As Object, e As EventArgs)
        Dim strHeading As String
        Dim flgEndingDayMatches As Boolean
        Dim LastDayIndices As List(Of Integer)
        Dim intStoreIndex, intLastLastDayIndex, intLastDayIndex, intDayIndex As Integer
        Dim GarviDexSiteIndices As List(Of Integer)

        lvwStores.Items.Clear()

        LastDayIndices = New List(Of Integer)
        ' Starts with the global last day of the week, then adds each distinct override last day.
        ' Override values are stored as index + 1, so 0 means no override. (value + 5) Mod 7
        ' equals (index + 6) Mod 7, the same formula as the global one. For example, a stored 4
        ' (index 3) gives 9 Mod 7 = 2.
        LastDayIndices.Add((_comodFiles.GarviDex.StartingWeekDayIndex + 6) Mod 7)
        intLastLastDayIndex = _comodFiles.GarviDex.Sites.Count - 1

        For intStoreIndex = 0 To intLastLastDayIndex
            If _comodFiles.GarviDex.Sites(intStoreIndex).OverrideStartingWeekDayIndexPlusOne > 0 Then
                intLastDayIndex = (_comodFiles.GarviDex.Sites(intStoreIndex).OverrideStartingWeekDayIndexPlusOne + 5) Mod 7
                If LastDayIndices.Contains(intLastDayIndex) = False Then
                    LastDayIndices.Add(intLastDayIndex)
                End If
            End If
        Next intStoreIndex

        ' Sorting puts the day names in the heading in Monday-first order.
        LastDayIndices.Sort()

        flgEndingDayMatches = False

        strHeading = WeekdayName(LastDayIndices(0) + 1, False, FirstDayOfWeek.Monday)

        If Weekday(Me.dtpEndingOn.Value, FirstDayOfWeek.Monday) - 1 = LastDayIndices(0) Then
            flgEndingDayMatches = True
        End If

        For intDayIndex = 1 To LastDayIndices.Count - 1
            ' Joins the names with commas, using " and " before the last one. Three days would
            ' read, for example, "Monday, Wednesday and Sunday".
            strHeading &= IIf(intDayIndex = LastDayIndices.Count - 1, " and ", ", ") & WeekdayName(LastDayIndices(intDayIndex) + 1, False, FirstDayOfWeek.Monday)
            If Weekday(Me.dtpEndingOn.Value, FirstDayOfWeek.Monday) - 1 = LastDayIndices(intDayIndex) Then
                flgEndingDayMatches = True
            End If
        Next intDayIndex

        ' During a capture the panel toggling and the early exit are skipped, so the list is built
        ' even when the weekday does not match.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            If flgEndingDayMatches = False Then
                Me.pnlMain.Visible = False
                Me.lblMessage.Text = CStr(LookupString(340034)) & strHeading & StringTable.StringTable.GetMessageText(17374)
                Me.pnlMessage.Visible = True
                Exit Sub
            End If

            Me.pnlMain.Visible = True
            Me.pnlMessage.Visible = False
        End If

        GarviDexSiteIndices = GetSiteIndicesForWeek()

        FillStoreList(GarviDexSiteIndices)

        ' During a capture a waiting overlay is shown while colours and status are worked out. It
        ' is disposed even if FixStoreColours throws.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            Dim objWaitingOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me.ParentForm)

            Try
                Me.FixStoreColours(True)
            Finally
                If objWaitingOverlay IsNot Nothing Then objWaitingOverlay.Dispose()
            End Try
        Else
            Me.FixStoreColours(True)
        End If
    End Sub

    ''' <summary>
    ''' Returns the indices of the sites whose pay period ends on the selected date. An empty list
    ''' means the date falls before centralised payroll began.
    ''' </summary>
    Private Function GetSiteIndicesForWeek() As List(Of Integer)
        Dim GarviDexSiteIndices As New List(Of Integer)
        ' Offset between the weekday the selected period starts on (6 days back, or 13 for
        ' fortnights) and the global start day. For example, with a Monday start and a Wednesday
        ' end in weekly mode, the date 6 days back is a Thursday, giving 3 - 0 = 3. Zero means the
        ' date is a normal global week end. The value can be negative.
        Dim intDayOffset As Integer = Weekday(Me.dtpEndingOn.Value.AddDays(-IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)), FirstDayOfWeek.Monday) - 1 - _comodFiles.GarviDex.StartingWeekDayIndex
        Dim flgAlternateFortnight As Boolean = False
        Dim dtmEndingOn As Date = CDate(Format(Me.dtpEndingOn.Value, StringTable.StringTable.GetMessageText(17108)))
        ' First period end after the centralised start date, shifted by the offset so that it
        ' lands on the same weekday as the selected date.
        Dim dtmCentralEndingOn As Date = CDate(Format(_comodFiles.GarviDex.CentralisedPayrollStartDate.AddDays(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6) + intDayOffset), StringTable.StringTable.GetMessageText(17108)))

        If dtmCentralEndingOn > dtmEndingOn Then
            Return GarviDexSiteIndices
        End If

        If _comodFiles.GarviDex.FortnightlyTimesheet Then
            ' Steps forward whole fortnights until it reaches or passes the selected date. Landing
            ' exactly on it marks a main fortnight, and passing it marks an alternate one. For
            ' example, if the first end is 7 days before the selected date, one step passes it by
            ' 7, so the period is alternate.
            While dtmCentralEndingOn < dtmEndingOn
                dtmCentralEndingOn = dtmCentralEndingOn.AddDays(14)
            End While
            flgAlternateFortnight = (dtmCentralEndingOn <> dtmEndingOn)
        End If

        For tsiSite As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
            Dim flgProcessSite As Boolean = False

            ' On a global week end only sites without an override qualify. Otherwise only
            ' overridden sites whose own last day matches the selected weekday qualify, so sites
            ' without an override drop out.
            If intDayOffset = 0 Then
                flgProcessSite = (_comodFiles.GarviDex.Sites(tsiSite).OverrideStartingWeekDayIndexPlusOne = 0)
            ElseIf _comodFiles.GarviDex.Sites(tsiSite).OverrideStartingWeekDayIndexPlusOne > 0 Then
                ' since this site has an over-ride, the PayendingDate List is adjusted from 0 = Sunday to 0 = Monday (via the "+5" and "mod 7)"
                flgProcessSite = ((Weekday(Me.dtpEndingOn.Value, FirstDayOfWeek.Monday) - 1) = ((_comodFiles.GarviDex.Sites(tsiSite).OverrideStartingWeekDayIndexPlusOne + 5) Mod 7))
            End If

            If flgProcessSite Then
                flgProcessSite = False
                ' Fortnightly filter. Weekly-processing sites always pass, alternate-fortnight
                ' sites pass only in alternate periods, and all other sites pass only in main
                ' periods. In weekly mode every weekday match passes.
                If _comodFiles.GarviDex.FortnightlyTimesheet Then
                    If _comodFiles.GarviDex.Sites(tsiSite).ProcessWeekly Then
                        flgProcessSite = True
                    ElseIf _comodFiles.GarviDex.Sites(tsiSite).ProcessOnAlternateFortnights Then
                        flgProcessSite = flgAlternateFortnight
                    Else
                        flgProcessSite = Not flgAlternateFortnight
                    End If
                Else
                    flgProcessSite = True
                End If
            End If

            If flgProcessSite Then
                GarviDexSiteIndices.Add(tsiSite)
            End If
        Next tsiSite

        Return GarviDexSiteIndices
    End Function

    ''' <summary>
    ''' Lists each chosen site by full name, checked, with the site index stored in Tag for later
    ''' lookups. Overridable, so derived forms can build the list differently.
    ''' </summary>
    Protected Overridable Sub FillStoreList(ByVal GarviDexSiteIndices As List(Of Integer))
        Dim objListViewItem As ListViewItem

        Me.lvwStores.Items.Clear()

        For stores As Integer = 0 To GarviDexSiteIndices.Count - 1
            objListViewItem = Me.lvwStores.Items.Add(_comodFiles.GarviDex.Sites(GarviDexSiteIndices(stores)).FullSiteName)
            objListViewItem.Tag = GarviDexSiteIndices(stores)
            objListViewItem.Checked = True
            objListViewItem.ForeColor = Color.White
        Next
    End Sub

    ''' <summary>
    ''' Reads the site indices back from the item Tags, in list order. This includes unchecked
    ''' items.
    ''' </summary>
    Protected Overridable Function GetListOfGarviDexSiteIndicesForStatusCheck() As List(Of Integer)
        Dim GarviDexSiteIndicesCheck As New List(Of Integer)
        Dim garviDexSiteIndex As Integer

        For itemIndex = 0 To Me.lvwStores.Items.Count - 1
            garviDexSiteIndex = CInt(Me.lvwStores.Items(itemIndex).Tag)
            GarviDexSiteIndicesCheck.Add(garviDexSiteIndex)
        Next
        Return GarviDexSiteIndicesCheck
    End Function

    ''' <summary>
    ''' Collects site names for the listed stores and passes them to UpdateStoreStatus with the
    ''' normalised ending date.
    ''' </summary>
    Public Sub FixStoreColours(ByVal ReEnableControlsOnSuccess As Boolean)

        Dim dtmEndingOn As Date = CDate(Format(dtpEndingOn.Value, LookupString(17108)))
        Dim lstOverridenEndingOnNamesAndMainSiteName As New List(Of String)
        Dim lstOverridenEndingOnNamesOnly As New List(Of String)
        Dim listGarviDexSiteIndicesForStatus As List(Of Integer) = GetListOfGarviDexSiteIndicesForStatusCheck()
        Dim intLastStoreIndex As Integer = listGarviDexSiteIndicesForStatus.Count - 1
        Dim intLiveGarviDexSiteIndex As Integer
        Dim strMSite As String

        For intListIndex = 0 To intLastStoreIndex
            intLiveGarviDexSiteIndex = listGarviDexSiteIndicesForStatus.Item(intListIndex)

            Dim iEndingOn As Integer = intLiveGarviDexSiteIndex
            Dim currentSite As clGarviDexSettings.clSite = New clGarviDexSettings.clSite

            ' A non-empty value names a main site whose payroll this site is paid under. Status is
            ' then taken from that main site rather than from this one.
            strMSite = _comodFiles.GarviDex.Sites(intLiveGarviDexSiteIndex).SeparatePayrollForMainSite

            If (strMSite = "") Then
                currentSite = _comodMain.Clone(_comodFiles.GarviDex.Sites(intLiveGarviDexSiteIndex))
            Else
                ' The main site is looked up by the name held in SeparatePayrollForMainSite. If it
                ' is not found, an error is shown and the method leaves before any status update.
                iEndingOn = _comodFiles.GarviDex.Sites.IndexOf(strMSite)
                If iEndingOn = -1 Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "error account error: please check the  'Payroll ending date' for the " _
                           & strMSite & "'s linked site: '" _
                           & _comodFiles.GarviDex.Sites(intLiveGarviDexSiteIndex).SiteName _
                           & "'.", MsgBoxStyle.Critical, Nothing)
                    Exit Sub
                Else
                    currentSite = _comodMain.Clone(_comodFiles.GarviDex.Sites(iEndingOn))
                End If
            End If

            ' This list holds each distinct resolved name, meaning the main site's name or the
            ' site's own name.
            If lstOverridenEndingOnNamesAndMainSiteName.Contains(currentSite.SiteName) = False Then
                lstOverridenEndingOnNamesAndMainSiteName.Add(currentSite.SiteName)
            End If

            If lstOverridenEndingOnNamesOnly.Contains(currentSite.SiteName) = False Then
                lstOverridenEndingOnNamesOnly.Add(currentSite.SiteName)
            End If

            ' The second list also gets the listed site's own name, so a linked site appears
            ' together with its main site. Both lists stay free of duplicates.
            If lstOverridenEndingOnNamesOnly.Contains(_comodFiles.GarviDex.Sites(intLiveGarviDexSiteIndex).SiteName) = False Then
                lstOverridenEndingOnNamesOnly.Add(_comodFiles.GarviDex.Sites(intLiveGarviDexSiteIndex).SiteName)
            End If
        Next intListIndex

        ' UpdateStoreStatus is skipped when no stores are listed.
        If lstOverridenEndingOnNamesAndMainSiteName.Count > 0 Then
            Me.UpdateStoreStatus(dtmEndingOn, lstOverridenEndingOnNamesAndMainSiteName, lstOverridenEndingOnNamesOnly)
        End If
    End Sub
End Class
End Namespace
